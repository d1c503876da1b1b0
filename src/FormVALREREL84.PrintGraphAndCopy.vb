' Prints, graphs and copies the schedule shown in ListView1, using module-level state (salPage,
' MLV, the progress-bar flags and the font list) that each routine resets when it finishes.
' psubPrintListView creates a thread on psubPrintListViewThreadStart and hands it to
' qsubPBarStartoThread. That start routine wraps psubPrintListViewThread, which turns the column
' headers and rows into salPage lines and format strings, then calls qsubPrintDocument or opens
' the REPORTVIEW form. psubF11 builds alGraph from almRecords only when alGraph is empty, as a
' header, one row per record and a totals row, then opens FormGraphInput. psubCopyListView copies
' the list into salPage, saves it to a file and loads the clipboard from that file.
Partial Public Class FormVALREREL84
    Inherits MasterForm

    ''' <summary>
    ''' Has an effect only together with bField46Active, and then widens the print layout from 14 to
    ''' 16 columns.
    ''' </summary>
    Dim bField47Active As Boolean
    ''' <summary>
    ''' When set, the print layout has 14 columns instead of 12 and every header and row may take a
    ''' second output line.
    ''' </summary>
    Dim bField46Active As Boolean
    ''' <summary>
    ''' Above 1, the graph header uses the full text of column 3; otherwise it uses the first six
    ''' characters plus " Inc/Exp".
    ''' </summary>
    Dim iSecondPeriodMonths As Integer
    ''' <summary>
    ''' Passed to the report as smFormReportViewTotals while printing.
    ''' </summary>
    Dim sScheduleTotalLines As String
    ''' <summary>
    ''' Number of trailing MLV entries removed before output, but only when MLV holds more entries
    ''' than this.
    ''' </summary>
    Dim iAmScheduleTotalLines As Integer
    ''' <summary>
    ''' Cutoff used when RB9 is checked: records whose field 3 month comes after this date are left
    ''' out of the graph data.
    ''' </summary>
    Dim sParAmortizeThruDate As String
    ''' <summary>
    ''' Set by psubPrintListView because the parameterless thread routine has no other way to learn
    ''' whether to print or to open the report view.
    ''' </summary>
    Dim bUseReportView As Boolean
    ''' <summary>
    ''' Set True only when more than 30 items were copied. For example, 30 items give False and 31
    ''' give True.
    ''' </summary>
    Dim bLVwasCopied As Boolean

    Private Sub psubPrintListView(ByVal buseRV As Boolean)
        Me.bUseReportView = buseRV
        Me.Cursor = Cursors.WaitCursor
        bmCancelPBar = False
        ' The thread runs the parameterless wrapper, and the form is handed to
        ' qsubPBarStartoThread. The steps after that call reset the report width, fonts, salPage
        ' and the cancel flag for later use.
        oThread = New System.Threading.Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Print schedule")
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        salPage = New ArrayList
        bmCancelPBar = False
        qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Runs the print worker between the progress-bar begin and end calls. Any exception goes to
    ''' qsubThreadExError and does not escape the thread, and imError is cleared on both paths.
    ''' </summary>
    Private Sub psubPrintListViewThreadStart()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubPrintListViewThread()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        imError = 0
    End Sub
    Private Sub psubPrintListViewThread()
        Dim num, X, I As Integer
        num = Me.ListView1.Items.Count
        ' The first call passes -1 and the row total. Later calls pass the running row number, and
        ' the call at AllDone passes num + 1.
        qsubPBar(-1, num, "Formatting " & CStr(num) & " rows ....")
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        ' MLVText starts with the title line and an "as of" line taken from the column 3 header.
        MLVText = modfunUSCname(smUSCchoice) & smFeed
        MLVText = MLVText & "Calculation and Balances as of " & Me.ListView1.Columns(3).Text & smFeed
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & CStr(cmPageNumber))
        ' Four title lines are cmLineOne, the title, the underline and one header line. With
        ' bField46Active a second header line makes five.
        imTitleLines = 4
        Try
            ' Column count: 12 by default, 14 with bField46Active, and 16 when bField47Active is
            ' also set. RF and RD are sized to match.
            If bField46Active Then
                ReDim RF(13)
                ReDim RD(13)
                imTitleLines += 1
                If bField47Active Then
                    ReDim RF(15)
                    ReDim RD(15)
                End If
            Else
                ReDim RF(11)
                ReDim RD(11)
            End If
            ' Each column gets a format code. The codes are appended in this order to
            ' smFormReportViewSortStuff.
            RF(0) = "L17"
            RF(1) = "R07"
            RF(2) = "R13"
            RF(3) = "R13"
            RF(4) = "R13"
            RF(5) = "R13"
            RF(6) = "R14"
            RF(7) = "R14"
            RF(8) = "R08"
            RF(9) = "R08"
            RF(10) = "R07"
            RF(11) = "R02"
            If bField46Active Then
                RF(12) = "R13"
                RF(13) = "R13"
                If bField47Active Then
                    RF(14) = "R13"
                    RF(15) = "R13"
                End If
            End If
            smFormReportViewSortStuff = ""
            ' Reads ListView1.Columns up to UBound(RD), so the list must have at least 12, 14 or
            ' 16 columns. Otherwise the exception reaches the outer Catch.
            For X = 0 To UBound(RD)
                RD(X) = Trim$(ListView1.Columns(X).Text)
                smFormReportViewSortStuff = smFormReportViewSortStuff & RF(X) & cmChar 'Format the data to be used in report view
            Next X
            ' Two header lines: the "C" join is replaced by a join of columns 0 to 11, the
            ' underline follows, and a second join carries the extra headers.
            If bField46Active Then
                salPage.Add(modfunListViewJoin("C"))
                salPage.Add("<Underline>")
                ' Count - 2 points at the "C" join, because "<Underline>" was added just after it.
                salPage(salPage.Count - 2) = modfunListViewJoinSalPageOnly(0, 11)
                RD(0) = "  "
                RD(1) = " "
                RD(2) = " "
                RD(3) = " "
                RD(4) = ""
                RD(5) = ""
                RD(6) = ""
                RD(7) = ""
                RD(8) = ""
                RD(9) = ""
                RD(10) = ""
                RD(11) = ""
                ' Headers 12 and 13 move into slots 4 and 5, and 14 and 15 into 6 and 7, so they
                ' print under those columns on the second line. The other slots are blanked.
                If bField46Active Then
                    RD(4) = RD(12)
                    RD(5) = RD(13)
                    RD(12) = ""
                    RD(13) = ""
                    If bField47Active Then
                        RD(6) = RD(14)
                        RD(7) = RD(15)
                        RD(14) = ""
                        RD(15) = ""
                    End If
                End If
                salPage.Add(modfunListViewJoinSalPageOnly(0, 11))
            Else
                salPage.Add("<Underline>")
                salPage.Add(modfunListViewJoin("C"))
            End If
            Dim smSort As String
            ' The 12 base entries get two more ",4" entries per active flag, so the list has 12,
            ' 14 or 16 entries and matches the RF count.
            smSort = "9,4,5,8,24,25,26,27,3,22,29,10"
            If bField46Active Then
                smSort &= ",4,4"
            End If
            If bField46Active AndAlso bField47Active Then
                smSort &= ",4,4"
            End If
            smFormReportViewSortStuff = smFormReportViewSortStuff & smSort
            smFormReportViewTotals = sScheduleTotalLines
            Dim bHit As Boolean
            ' Every 25th row, progress is reported (X = 24 reports 25) and cancel is checked.
            ' Cancelling jumps to AllDone, which skips output but still runs cleanup.
            For X = 0 To Me.ListView1.Items.Count - 1
                If ((X + 1) Mod 25) = 0 Then
                    qsubPBar((X + 1), 0, " ")
                    If bmCancelPBar Then GoTo AllDone
                End If
                ' Each item needs UBound(RD) + 1 subitems. RD is refilled from them before the
                ' join for this row.
                For I = 0 To UBound(RD)
                    RD(I) = Trim$(ListView1.Items(X).SubItems(I).Text)
                Next I
                ' Rows whose first cell contains "RECAP FOR" switch RF(0) to RF(4) to other codes.
                ' The changed codes stay in RF for every later row in this pass.
                If RD(0) <> "" AndAlso (InStr(UCase$(RD(0)), "RECAP FOR") > 0) Then
                    RF(0) = "L35"
                    RF(1) = "R01"
                    RF(2) = "R01"
                    RF(3) = "R13"
                    RF(4) = "R13"
                End If
                ' Each row adds one line. With extra columns that line is rebuilt from columns 0
                ' to 11, and a second line is added only if any extra cell is non-blank. For
                ' example, RD(13) = "5.00" appears in slot 5 of that line.
                salPage.Add(modfunListViewJoin("Y"))
                If bField46Active Then
                    salPage(salPage.Count - 1) = modfunListViewJoinSalPageOnly(0, 11)
                    bHit = False
                    If Trim$(CStr(RD(12))) <> "" Or Trim$(CStr(RD(13))) <> "" Then bHit = True
                    If bField47Active Then
                        If Trim$(CStr(RD(14))) <> "" Or Trim$(CStr(RD(15))) <> "" Then bHit = True
                    End If
                    If bHit Then
                        RD(0) = ""
                        RD(1) = ""
                        RD(2) = ""
                        RD(3) = ""
                        RD(4) = ""
                        RD(5) = ""
                        RD(6) = ""
                        RD(7) = ""
                        RD(8) = ""
                        RD(9) = ""
                        RD(10) = ""
                        RD(11) = ""
                        If bField46Active Then
                            RD(4) = RD(12)
                            RD(5) = RD(13)
                            RD(12) = ""
                            RD(13) = ""
                            If bField47Active Then
                                RD(6) = RD(14)
                                RD(7) = RD(15)
                                RD(14) = ""
                                RD(15) = ""
                            End If
                        End If
                        salPage.Add(modfunListViewJoinSalPageOnly(0, 11))
                    End If
                End If
            Next X
            '************************************************************************
            Try
                ' Removes the last iAmScheduleTotalLines entries from MLV. For example, 3 total
                ' lines and 10 entries leave 7. Errors here are ignored.
                If iAmScheduleTotalLines > 0 Then
                    If MLV.Count > iAmScheduleTotalLines Then
                        For X = 0 To iAmScheduleTotalLines - 1
                            MLV.RemoveAt(MLV.Count - 1)
                        Next X
                    End If
                End If
            Catch
            End Try
            '************************************************************************
            Dim bSave As Boolean
            ' Output always runs landscape and not on the report printer. Both settings are put
            ' back below, even when an exception is raised.
            bSave = bmReportPrinter
            Dim bSaveL As Boolean
            bSaveL = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            Try
                ' False sends the lines to qsubPrintDocument with imTitleLines. True opens the
                ' REPORTVIEW form with temporary settings that are reset after it returns.
                If bUseReportView = False Then
                    qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
                Else
                    bmAllowFormListViewToRebuildSalPage = False
                    imRVWidthReportNumber = 10
                    bmAllowPBarToCancel = True
                    smReportViewBigTitle = "Record Listing"
                    ' One letter for each of the 12 base columns.
                    smPopulateExcelWithColorColumnFormats = "A,R,M,M,M,M,M,M,D,D,M,D"
                    qfunOpenAForm(FPBarForm, "REPORTVIEW")
                    smReportViewBigTitle = ""
                    imRVWidthReportNumber = 1
                    bmCancelPBar = False
                End If
            Finally
                bmReportPrinter = bSave
                bmLandscape = bSaveL
            End Try
        Catch ex As Exception
            ' Shows the error and then falls through to AllDone, so the shared state is still
            ' reset.
            Dim sErr As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qsubOK(sErr & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try
' Reached on normal completion, after an error and on cancel. It clears the report settings,
' restores ListView1 fonts, sends the final progress value and empties the shared lists.
AllDone:
        bmAllowPBarToCancel = False
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""
        bmAllowFormListViewToRebuildSalPage = True
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        qsubPBar(num + 1, 0, " ")
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = MLVText & ""
        salPage = New ArrayList
    End Sub
    ''' <summary>
    ''' Builds graph data only when alGraph is empty, so later calls reuse it. Only smUSCchoice 13,
    ''' 40 and 44 build rows; other values still open the dialog with alGraph as it is.
    ''' </summary>
    Private Sub psubF11()
        Me.Cursor = Cursors.WaitCursor
        Dim X As Integer
        psubInitializealProgressBar()
        imGraphInputLV2Highlight = 4
        '******************************************************************************
        If alGraph.Count = 0 Then
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)
            Dim smB As String
            smB = ""
            ' Header layout: "C", then 17 backslash-separated grouping names, then "Desc", "Count"
            ' and eight value column names, all separated by cmChar.
            Select Case smUSCchoice
                Case "13", "40", "44"
                    smB = "C"
                    smB &= cmChar & "Maturity Month"
                    smB &= "\" & "Begin Month"
                    smB &= "\" & "PD  Premium or Discount code"

                    ' bmVALREREL53IsActive changes only the names of the six general ledger
                    ' grouping fields, not how many there are.
                    If bmVALREREL53IsActive = False Then
                        smB &= "\" & "GL Income Account"
                        smB &= "\" & "GL Expense Account"
                        smB &= "\" & "Net Income/Expense"
                        smB &= "\" & "GL Liability Account"
                        smB &= "\" & "GL Asset Account"
                        smB &= "\" & "Net Liability/Asset"
                    Else
                        smB &= "\" & "N/A - General ledger module Income Account"
                        smB &= "\" & "N/A - General ledger module Expense Account"
                        smB &= "\" & "N/A - General ledger module Net Income/Expense"
                        smB &= "\" & "N/A - General ledger module Liability Account"
                        smB &= "\" & "N/A - General ledger module Asset Account"
                        smB &= "\" & "N/A - General ledger module Net Liability/Asset"
                    End If

                    smB &= "\" & "ID Record"
                    smB &= "\" & "Coupon Rate"
                    smB &= "\" & "Effective (EIR) Rate"
                    smB &= "\" & "Coupon Rate, rounded .25"
                    smB &= "\" & "Effective (EIR) Rate, rounded .25"
                    If bmVALREREL53IsActive = False Then smB &= "\" & "RH-Row Headger Group"
                    If bmVALREREL53IsActive = True Then smB &= "\" & "N/A - General ledger module RH Group"
                    smB &= "\" & "Group"
                    smB &= "\" & "Maturity year"

                    smB &= cmChar & "Desc" & cmChar & "Count"
                    smB &= cmChar & Me.ListView1.Columns(2).Text
                    Dim sField22 As String
                    ' Needs a column 3 header of at least six characters. Otherwise Substring
                    ' throws, and this method does not catch it.
                    sField22 = Me.ListView1.Columns(3).Text.Substring(0, 6)
                    If iSecondPeriodMonths > 1 Then
                        smB &= cmChar & Me.ListView1.Columns(3).Text
                    Else
                        smB &= cmChar & sField22 & " Inc/Exp"
                    End If
                    smB &= cmChar & sField22 & " Accumulated"
                    smB &= cmChar & sField22 & saFName(26)
                    smB &= cmChar & Me.ListView1.Columns(6).Text
                    smB &= cmChar & sField22 & "CostBasis"
                    smB &= cmChar & "$Weighted Coupon Rate"
                    smB &= cmChar & "$Weighted EIR"

                    alGraph.Add(smB)
                    '******************************************************************************
                    Dim aR(8) As Double
                    For X = 0 To almRecords.Count - 1
                        ' A loop that runs once, so the Exit For below skips only the current
                        ' record.
                        For I As Integer = 1 To 1
                            If (X + 1) Mod 50 = 0 Then
                                psubmodLVUpdatePbar(2, "", X, 1)
                            End If
                            modUnpack(CStr(almRecords.Item(X)))
                            ' With RB9 checked, records whose field 3 month, compared through
                            ' modDateYYMM, is later than sParAmortizeThruDate are left out.
                            If RB9.Checked = True Then
                                If modDateYYMM(CStr(samRecord(3))) > modDateYYMM(sParAmortizeThruDate) Then Exit For 'only for the month end date
                            End If
                            ' Maturity date precedence: field 22, replaced by field 43 when that
                            ' is non-blank, then by trimmed field 31 when that is non-blank, so
                            ' field 31 wins.
                            smB = "1" : sField22 = CStr(samRecord(22))
                            'For revolving credit 43-46
                            If Trim$(CStr(samRecord(43))) <> "" Then sField22 = CStr(samRecord(43))
                            'No variable today
                            If Trim$(CStr(samRecord(31))) <> "" Then sField22 = Trim$(CStr(samRecord(31)))
                            ' Keeps the raw chosen date so the maturity year can be taken from it
                            ' later.
                            Dim sG31 As String
                            sG31 = sField22
                            ' Needs at least 10 characters, with the year at 6 to 9 and the month
                            ' at 0 to 1. "03/15/2030" gives "2030-03 " followed by
                            ' modFunGetAlphaMonth's result.
                            If sField22 <> "" Then
                                sField22 = sField22.Substring(6, 4) & "-" & sField22.Substring(0, 2) & " " & modFunGetAlphaMonth(sField22)
                            Else
                                sField22 = "<blank value>"
                            End If
                            smB = smB & CStr(cmChar) & sField22
                            sField22 = CStr(samRecord(3))
                            If sField22 <> "" Then
                                sField22 = sField22.Substring(6, 4) & "-" & sField22.Substring(0, 2) & " " & modFunGetAlphaMonth(sField22)
                            Else
                                sField22 = "<blank value>"
                            End If
                            smB = smB & "\" & sField22
                            smB = smB & "\" & UCase$(CStr(samRecord(6)))
                            ' PD "D" puts field 9 in the income slot and field 10 in the liability
                            ' slot, with SKIP in the expense and asset slots; other codes do the
                            ' reverse.
                            If UCase$(CStr(samRecord(6))) = "D" Then
                                smB = smB & "\" & CStr(samRecord(9))
                                smB = smB & "\" & "SKIP"
                                smB = smB & "\" & "Net Income"
                                smB = smB & "\" & CStr(samRecord(10))
                                smB = smB & "\" & "SKIP"
                                smB = smB & "\" & "Net Liability"
                            Else
                                smB = smB & "\" & "SKIP"
                                smB = smB & "\" & CStr(samRecord(9))
                                smB = smB & "\" & "Net Expense"
                                smB = smB & "\" & "SKIP"
                                smB = smB & "\" & CStr(samRecord(10))
                                smB = smB & "\" & "Net Asset"
                            End If
                            smB = smB & "\" & CStr(samRecord(30))
                            smB = smB & "\" & CStr(samRecord(1))
                            smB = smB & "\" & CStr(samRecord(16))
                            ' The two rounded-rate grouping fields are left empty.
                            smB = smB & "\" & ""
                            smB = smB & "\" & ""
                            smB = smB & "\" & CStr(samRecord(32))
                            smB = smB & "\" & CStr(samRecord(41))
                            smB = smB & "\" & If(sG31 <> "", sG31.Substring(6, 4), "<blank value>")
                            ' Adds an empty Desc field, then a Count of 1 for this record.
                            smB = smB & CStr(cmChar)
                            smB = smB & cmChar & "1"
                            ' For PD "D", signed amounts are negated. A field 8 value of 100 then
                            ' shows as "-100.00" and subtracts 100 from aR(1).
                            Dim dOne As Decimal = 1
                            If UCase$(CStr(samRecord(6))) = "D" Then
                                dOne = -1
                            End If
                            Dim iField As Integer = 0
                            ' K maps to fields 1→8, 2→24, 3→25, 4→26, 5→42, 6→29, 7→1, 8→16.
                            ' Fields 42, 1 and 16 are not sign-flipped, and bCred is reset for
                            ' each K.
                            For K As Integer = 1 To UBound(aR)
                                Dim bCred As Boolean = True
                                Select Case K
                                    Case 1
                                        iField = 8
                                    Case 2
                                        iField = 24
                                    Case 3
                                        iField = 25
                                    Case 4
                                        iField = 26
                                    Case 5
                                        iField = 42 : bCred = False
                                    Case 6
                                        iField = 29
                                    Case 7
                                        iField = 1 : bCred = False
                                    Case 8
                                        iField = 16 : bCred = False
                                End Select
                                ' K 7 and 8 are appended as raw text and summed as Double. Fields
                                ' must convert to numbers, or CDec and CDbl throw.
                                If K <> 7 And K <> 8 Then
                                    If bCred = True Then
                                        smB = smB & cmChar & Format(CDec(samRecord(iField)) * dOne, "#,##0.00")
                                        aR(K) = aR(K) + CDec(CDec(samRecord(iField)) * dOne)
                                    Else
                                        smB = smB & cmChar & Format(CDec(samRecord(iField)), "#,##0.00")
                                        aR(K) = aR(K) + CDec(CDec(samRecord(iField)))
                                    End If
                                Else
                                    smB = smB & cmChar & samRecord(iField)
                                    aR(K) = aR(K) + CDbl(samRecord(iField))
                                End If
                            Next K
                            alGraph.Add(smB)
                        Next I
                    Next X
                    ' Totals row: "T", two empty fields, then the number of records graphed, which
                    ' leaves out any records skipped by RB9.
                    smB = "T" & cmChar & cmChar & cmChar & CStr(alGraph.Count - 1)
                    ' Columns 1 to 6 use two decimals and 7 and 8 use five. For example, aR(7) =
                    ' 12.5 prints "12.50000".
                    For X = 1 To UBound(aR)
                        If X <> 7 And X <> 8 Then
                            smB = smB & cmChar & Format(aR(X), "#,##0.00")
                        Else
                            smB = smB & cmChar & Format(aR(X), "#0.00000")
                        End If
                    Next X
                    alGraph.Add(smB)
                    '*********************************************************************************
                    imGraphInputLV2Highlight = 4
                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)
            End Select
        End If
        '******************************************************************************
        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)
        ' Shallow snapshot, restored in Finally, so the next call finds the same rows even if
        ' alGraph was replaced or changed while the dialog was open.
        Dim aGr As New ArrayList
        aGr.AddRange(alGraph)
        ' The graph flags are set for FormGraphInput and set back in Finally.
        bmGraphIsTHRIFTYPstuff = False
        bmGraphisFASBBondsLoans = True
        bmGraphCountIsZero = False
        Dim formX As New FormGraphInput
        Try
            formX.ShowDialog(Me)
        Catch EX As Exception
            Dim ii As Integer
            ii = alGraph.Count
            Dim PP As String
            PP = EX.ToString & smFeed
        Finally
            formX.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            bmGraphisFASBBondsLoans = False
            bmGraphIsTHRIFTYPstuff = True
            ' If restoring alGraph fails, LabelF6 is hidden.
            Try
                alGraph = New ArrayList
                alGraph.AddRange(aGr)
            Catch
                LabelF6.Visible = False
            End Try
            smHelpDescription = ""
            imError = 0
        End Try
        ' Errors while closing the progress bar are ignored.
        Try
            psubmodLVUpdatePbar(3, "", 0, 0)
            alProgressBar = New ArrayList
        Catch
        End Try
        ' Restores the same report width and ListView1 fonts as the print path.
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub psubCopyListView()
        Me.Cursor = Cursors.WaitCursor
        Dim X As Integer, smOpg As String
        smOpg = "The report can be copied in its current format or columns and rows can be switched." & smFeed
        smOpg &= smFeed
        smOpg &= "Yes = Current format" & smFeed
        smOpg &= "No  = Switch columns and rows" & smFeed
        smOpg &= smFeed
        Dim sChoice As String
        sChoice = "Y"
        Refresh()
        If sChoice <> "C" Then
            qsubDoing(True, "Copying schedule")
            Me.Cursor = Cursors.WaitCursor
            salPage = New ArrayList
            If sChoice = "Y" Then
                salPage = modfunListViewCopyRegular(Me.ListView1, False)
            Else
                salPage = modfunListViewCopySwitch(Me.ListView1, 2, False)
            End If
            ' Records whether the list had more than 30 items when copied.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If
            Try
                ' The file is written first, and the clipboard is then loaded from that same file,
                ' so both hold the same data.
                modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)
                ' Counts salPage lines rather than list items. A count of 1 gets " row was ", and
                ' any other count gets " rows were ".
                Dim rCount As Integer = salPage.Count
                smOpg = CStr(rCount) & modfunPlural(rCount, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                smOpg &= modDocfunHowToPaste()
                smOpg &= smFeed
                smOpg &= "The same data was also saved in this tab delimited file:" & smFeed
                smOpg &= ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                smOpg &= smFeed
                smOpg &= smFeed
                qsubOK(smOpg & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                Dim sb As String = ""
                sb = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubOK(sb & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
            qsubDoing(False, "")
        End If
        ' Emptied so later print or copy calls do not start from these lines.
        salPage = New ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

End Class
