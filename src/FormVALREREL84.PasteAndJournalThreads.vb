' Runs two background jobs for the form, each framed by the threaded progress bar begin and end
' calls and sharing the module's imError and bmCancelPBar flags. The bonds job rereads the index
' and rate worksheets, can expand each pasted row into one record per nonzero fee slot, fills the
' list view, and writes out graph rows once a multi-month graph period is complete. bmCancelPBar
' is the switch the later bonds stages check, so a failure or user cancel in the index read or fee
' expansion skips the list fill and graph. The journal job only wraps psubF8ThreadSub in the same
' progress and error handling.
Option Explicit On

Imports System.Windows.Forms
Imports System.IO
Imports System.TimeSpan
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Threading.Timer
Partial Public Class FormVALREREL84
    Inherits MasterForm

    ''' <summary>
    ''' Passed with ListView1 at the end of the bonds job to set the list view's horizontal bar.
    ''' </summary>
    Friend WithEvents LBar2 As System.Windows.Forms.Label

    ''' <summary>
    ''' Read straight after each row check in the fee expansion loop; when True the row is copied
    ''' through unchanged and never split into fee records.
    ''' </summary>
    Private bIAmAGroupRow As Boolean
    ''' <summary>
    ''' True only while pfunIsSamRecordOkayForBonds runs inside the fee loop, and set False at the
    ''' start of each bonds run.
    ''' </summary>
    Private bJustTestingIfMultipleFeesAreGood As Boolean
    ''' <summary>
    ''' Compared with imGraphPeriodInMonths; the graph is produced only on the run where the two are
    ''' equal.
    ''' </summary>
    Private iPass1LoopCounter As Integer
    ''' <summary>
    ''' Set True before the index worksheets are read and cleared if that read fails.
    ''' </summary>
    Private bShowImportErrorCancellationBox As Boolean


    ''' <summary>
    ''' Emptied together with almRecords once the expanded rows replace the paste.
    ''' </summary>
    Private alIDNumbers As ArrayList

    ''' <summary>
    ''' Collects text for the RTB2 box; it is cleared before the fee loop, and having text after a
    ''' rejected row is what marks a missing fee.
    ''' </summary>
    Private sRTB2 As String
    Private bFirstRowPastedOkay As Boolean
    ''' <summary>
    ''' Pasted rows with columns joined by cmChar; element 0 is the header row and is never
    ''' validated or expanded.
    ''' </summary>
    Private alPastedArray As ArrayList
    ''' <summary>
    ''' Defaults to True, so the import and fee expansion block runs unless this is cleared.
    ''' </summary>
    Private bTheyPasted As Boolean = True

    Private Sub psubF6ThreadForBonds()

        Try


            bJustTestingIfMultipleFeesAreGood = False
            qsubPBarBeginoThread(Me)

            imError = 0
            bmCancelPBar = False

            If bTheyPasted = True Then

                alEltaLioFiveLoanFeeKeys = New ArrayList
                alEltaLioFiveLoanFeeBalances = New ArrayList
                alVALREREL80InvestorSam = New ArrayList
                alVALREREL80InvestorRenewals = New ArrayList

                ' The list's entries are copied here and put back into a fresh list once
                ' psubGetIndexesAndRates returns, so the earlier files and sheets are what remain
                ' whatever that call leaves in the field.
                Dim al As New ArrayList
                If alExcelFileNamesAndSheets.Count > 0 Then
                    al.AddRange(alExcelFileNamesAndSheets)
                End If

                bShowImportErrorCancellationBox = True
                qsubPBar(-1, 100, "Reading Index file worksheets.  Please wait ....")
                Dim b As Boolean
                b = psubGetIndexesAndRates()
                qsubPBar(3, 100, "Done")

                If al.Count > 0 Then
                    alExcelFileNamesAndSheets = New ArrayList
                    alExcelFileNamesAndSheets.AddRange(al)
                Else
                    alExcelFileNamesAndSheets = New ArrayList
                End If

                ' A failed index read restores the cursor and sets the cancel flag, which skips
                ' the fee expansion, list fill and graph below.
                If b = False Then
                    Me.Cursor = Cursors.Default
                    qsubMoveCursor(alMoveCursorArray)

                    bShowImportErrorCancellationBox = False

                    bmCancelPBar = True
                End If

                Try
                    ' Needs at least one data row besides the header; And does not short-circuit,
                    ' so alPastedArray must exist even when the job is already cancelled.
                    If bmCancelPBar = False And _
                        alPastedArray.Count > 1 Then

                        If bmCancelPBar = False Then
                            If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then

                                ReDim Group(14)


                                ' The column number is 0 during expansion and is set to 5
                                ' afterwards on both the success and the error path.
                                imVALREREL10ImportMultipleFeesColumnNumber = 0
                                Dim al23 As New ArrayList
                                ' The header row goes first so the rebuilt list keeps the same
                                ' layout as the paste.
                                al23.Add(alPastedArray(0))


                                Dim bMissingFee As Boolean
                                bMissingFee = False


                                qsubPBar(-1, alPastedArray.Count, "Creating multiple Fee records ....")

                                sRTB2 = ""
                                For i28 As Integer = 1 To alPastedArray.Count - 1

                                    ' Progress and cancel checks happen every tenth row: i28 = 9,
                                    ' 19, 29 report 10, 20, 30.
                                    If (i28 + 1) Mod 10 = 0 Then
                                        qsubPBar(i28 + 1, 0, " ")
                                        If bmCancelPBar = True Then Exit For
                                    End If


                                    ' Each row is validated with the test flag on and the multiple
                                    ' fee flag off, and both are restored before the next row, so
                                    ' the early Exit For at the cancel check never leaves them
                                    ' swapped.
                                    bJustTestingIfMultipleFeesAreGood = True
                                    ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = False

                                    Dim bSamRecordOkay As Boolean

                                    bSamRecordOkay = pfunIsSamRecordOkayForBonds(i28 + 1, alPastedArray(i28), i28)

                                    bJustTestingIfMultipleFeesAreGood = False
                                    ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True

                                    If bIAmAGroupRow = True Then
                                        al23.Add(alPastedArray(i28))
                                        bSamRecordOkay = False
                                    End If

                                    If bSamRecordOkay = True Then

                                        Dim sDataArray() As String
                                        sDataArray = Split(alPastedArray(i28), cmChar, -1, CompareMethod.Text)


                                        Dim sThisRowHouseholdName As String
                                        sThisRowHouseholdName = sDataArray(0)

                                        ' The first record keeps the whole row and tags the
                                        ' trimmed name with one smDiamond and header 1.
                                        sDataArray(0) = Trim(sThisRowHouseholdName) & smDiamond & smVALREREL10ColumnHeadersPTX(1)

                                        al23.Add(Join(sDataArray, cmChar))

                                        ' Fee slots 1 to 4 read purchase and sale columns 15/16,
                                        ' 19/20, 23/24 and 27/28; a blank cell counts as 0, and
                                        ' text CDbl cannot read throws into the Catch below. Each
                                        ' slot with either value nonzero adds a copy whose name
                                        ' carries i30 + 1 diamonds and header i30 + 1; only column
                                        ' 0 changes between copies. Example: column 19 = "250" and
                                        ' column 20 blank give a record named name, three
                                        ' diamonds, header 3.
                                        For i30 As Integer = 1 To 4

                                            Dim bIAmHappyWithOnlyOneOfThese As Boolean
                                            bIAmHappyWithOnlyOneOfThese = False
                                            Select Case i30
                                                Case 1
                                                    Dim dPurchase As Double
                                                    dPurchase = 0
                                                    If Trim(sDataArray(15)) <> "" Then
                                                        dPurchase = CDbl(sDataArray(15))
                                                    End If

                                                    Dim dSale As Double
                                                    dSale = 0
                                                    If Trim(sDataArray(16)) <> "" Then
                                                        dSale = CDbl(sDataArray(16))
                                                    End If

                                                    If dPurchase = 0 And dSale = 0 Then
                                                        bIAmHappyWithOnlyOneOfThese = False
                                                    Else
                                                        bIAmHappyWithOnlyOneOfThese = True
                                                        sDataArray(0) = Trim(sThisRowHouseholdName) & smDiamond & smDiamond & smVALREREL10ColumnHeadersPTX(i30 + 1)
                                                    End If

                                                Case 2
                                                    Dim dPurchase As Double
                                                    dPurchase = 0
                                                    If Trim(sDataArray(19)) <> "" Then
                                                        dPurchase = CDbl(sDataArray(19))
                                                    End If

                                                    Dim dSale As Double
                                                    dSale = 0
                                                    If Trim(sDataArray(20)) <> "" Then
                                                        dSale = CDbl(sDataArray(20))
                                                    End If

                                                    If dPurchase = 0 And dSale = 0 Then
                                                        bIAmHappyWithOnlyOneOfThese = False
                                                    Else
                                                        bIAmHappyWithOnlyOneOfThese = True
                                                        sDataArray(0) = Trim(sThisRowHouseholdName) & smDiamond & smDiamond & smDiamond & smVALREREL10ColumnHeadersPTX(i30 + 1)
                                                    End If

                                                Case 3
                                                    Dim dPurchase As Double
                                                    dPurchase = 0
                                                    If Trim(sDataArray(23)) <> "" Then
                                                        dPurchase = CDbl(sDataArray(23))
                                                    End If
                                                    Dim dSale As Double
                                                    dSale = 0
                                                    If Trim(sDataArray(24)) <> "" Then dSale = CDbl(sDataArray(24))
                                                    If dPurchase = 0 And dSale = 0 Then
                                                        bIAmHappyWithOnlyOneOfThese = False
                                                    Else
                                                        bIAmHappyWithOnlyOneOfThese = True
                                                        sDataArray(0) = Trim(sThisRowHouseholdName) & smDiamond & smDiamond & smDiamond & smDiamond & smVALREREL10ColumnHeadersPTX(i30 + 1)
                                                    End If

                                                Case 4
                                                    Dim dPurchase As Double
                                                    dPurchase = 0
                                                    If Trim(sDataArray(27)) <> "" Then
                                                        dPurchase = CDbl(sDataArray(27))
                                                    End If
                                                    Dim dSale As Double
                                                    dSale = 0
                                                    If Trim(sDataArray(28)) <> "" Then
                                                        dSale = CDbl(sDataArray(28))
                                                    End If
                                                    If dPurchase = 0 And dSale = 0 Then
                                                        bIAmHappyWithOnlyOneOfThese = False
                                                    Else
                                                        bIAmHappyWithOnlyOneOfThese = True
                                                        sDataArray(0) = Trim(sThisRowHouseholdName) & smDiamond & smDiamond & smDiamond & smDiamond & smDiamond & smVALREREL10ColumnHeadersPTX(i30 + 1)
                                                    End If
                                            End Select

                                            If bIAmHappyWithOnlyOneOfThese = True Then
                                                al23.Add(Join(sDataArray, cmChar))
                                            End If
                                        Next

                                    Else

                                        ' A rejected row counts as missing a fee only when sRTB2
                                        ' has text; a rejected row with sRTB2 empty is simply left
                                        ' out of the expanded list.
                                        If sRTB2 <> "" Then
                                            bMissingFee = True
                                        End If

                                    End If

                                Next


                                qsubPBar(3, alPastedArray.Count + 1, "Done")

                                alIDindex = New ArrayList

                                imVALREREL10ImportMultipleFeesColumnNumber = 5


                                ' Only a pass with no missing fee replaces the paste with the
                                ' expanded rows; otherwise the paste is kept, the job is cancelled
                                ' and the collected sRTB2 text is shown in RTB2.
                                If bMissingFee = False Then

                                    alPastedArray = New ArrayList
                                    alPastedArray.AddRange(al23)

                                    almRecords = New ArrayList
                                    alIDNumbers = New ArrayList

                                Else

                                    bmCancelPBar = True
                                    ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
                                End If

                            End If

                        End If

                    End If

                Catch ex As Exception
                    ' Any exception in the expansion, including a fee cell CDbl cannot convert,
                    ' lands here: the message is shown, the column number set back to 5 and the
                    ' job cancelled.
                    sRTB2 = ""
                    Dim sError As String = smFeed
                    sError &= "An error occurred trying to create multiple Fee records." & smFeed
                    sError &= smFeed
                    sError &= "Error:" & smFeed
                    sError &= ex.ToString & smFeed
                    qsubOK(sError, "Error creating multiple records.")

                    imVALREREL10ImportMultipleFeesColumnNumber = 5

                    bmCancelPBar = True
                End Try

            End If

            If bmCancelPBar = False Then


                psubFillListViewForBonds()

            End If

            If bmCancelPBar = False Then
                ' Graph output needs a period longer than one month whose length matches the pass
                ' counter.
                If imGraphPeriodInMonths > 1 Then
                    If imGraphPeriodInMonths = iPass1LoopCounter Then
                        Dim alF6Graph As New ArrayList
                        Dim iMultiplier As Double
                        Dim sNetFeeLabel As String
                        iMultiplier = 1
                        sNetFeeLabel = "Net Fee income: "
                        ' A negative total flips the label to expense and the sign of every
                        ' monthly figure; e.g. a total of -1234.5 and a month of -100 give "Net
                        ' Fee expense: 1,234.50" and 100.00.
                        If imGraphMonthlyAmounts(0) < 0 Then
                            iMultiplier = -1
                            sNetFeeLabel = "Net Fee expense: "
                            imGraphMonthlyAmounts(0) *= iMultiplier
                        End If
                        alF6Graph.Add(cmChar & sNetFeeLabel & Format(imGraphMonthlyAmounts(0), "#,##0.00"))
                        Dim i65 As Integer
                        For i65 = 1 To imGraphPeriodInMonths
                            ' Rows 1 to imGraphPeriodInMonths pair a description with its amount,
                            ' separated by cmChar; the first row has an empty description.
                            alF6Graph.Add(smGraphRowDescriptions(i65) & cmChar & Format(imGraphMonthlyAmounts(i65) * iMultiplier, "#,##0.00"))
                        Next
                        Dim sTitle As String
                        ' Company entry (0, 15) is used as the saved file's title.
                        sTitle = samCompanies(0, 15)
                        ' The graph rows go to that file and the clipboard, and the user is told how
                        ' to graph them in Excel.
                        moddata.modDatasubSaveAnyFileNew(sTitle, "ReportView", alF6Graph, True)
                        qsubSetDataObjectFromAFile(sTitle)
                        qsubOK(moddatafunHowToCreateAGraph() & qfunPadForBiggerMsgBox(200), "Open Excel and view a graph")


                        ' Accumulation is switched off and both arrays are redimensioned without
                        ' Preserve, clearing them to two empty slots for the next period.
                        bmGraphAccumulateData = False
                        imGraphPeriodInMonths = 0
                        ReDim imGraphMonthlyAmounts(1)
                        ReDim smGraphRowDescriptions(1)


                    End If
                End If


            End If

            qsubPBarEndoThread()
            ' The horizontal bar is set through ModInvokeFormStep with the form rather than
            ' directly from this thread.
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ModListView.psubListViewSetHorizontalBar(ListView1, LBar2))


        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        ' imError is reset whether the job finished or failed.
        imError = 0

    End Sub

    Private Sub psubF8ThreadForJV()
        Try

            qsubPBarBeginoThread(Me)

            imError = 0
            bmCancelPBar = False

            ' All journal work is in psubF8ThreadSub; this wrapper only frames it with the
            ' progress bar and error reporting.
            psubF8ThreadSub()

            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)

            ' The error path leaves at once, so bmCalculatingBondInterestAccrual is cleared only
            ' when psubF8ThreadSub completes.
            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try

        bmCalculatingBondInterestAccrual = False
        imError = 0

    End Sub


End Class
