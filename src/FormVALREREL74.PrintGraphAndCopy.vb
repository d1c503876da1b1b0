' Builds three outputs from the schedule in ListView1: a printed or report-view listing, a graph
' data set, and a clipboard and file copy. For printing, psubPrintListViewThreadStart is handed to
' a progress-bar helper and wraps psubPrintListViewThread. That method fills the shared salPage,
' RF, RD and report-view globals, passes them to qsubPrintDocument or opens the REPORTVIEW form,
' then clears them again. psubF11 fills alGraph once from almRecords, lets FormGraphInput work on
' it, and afterwards puts back the rows it held before the dialog. psubCopyListView asks for a
' layout, turns the list into salPage rows, and writes them to the copy file and clipboard outside
' web mode.
Partial Public Class FormVALREREL74

    Inherits MasterForm

    ''' <summary>
    ''' In psubF11, a value above 1 keeps column 3's full heading as a graph column name; otherwise
    ''' a short "Inc/Exp" label is built from it.
    ''' </summary>
    Dim iSecondPeriodMonths As Integer
    ''' <summary>
    ''' Copied into smFormReportViewTotals for the length of a print run.
    ''' </summary>
    Dim sScheduleTotalLines As String
    ''' <summary>
    ''' Number of trailing MLV entries removed before the schedule is printed.
    ''' </summary>
    Dim iAmScheduleTotalLines As Integer
    ''' <summary>
    ''' Compared with each record's begin month in psubF11 when RB9 is checked.
    ''' </summary>
    Dim sParAmortizeThruDate As String
    ''' <summary>
    ''' Set by psubPrintListView and read by the worker thread, whose entry method takes no
    ''' arguments, to choose report view over printing.
    ''' </summary>
    Dim bUseReportView As Boolean
    ''' <summary>
    ''' True only when the copied list had more than 30 rows.
    ''' </summary>
    Dim bLVwasCopied As Boolean

    ''' <summary>
    ''' Clears dGroupTotals rows 0-3, columns 0-14, and columns 1-3 of rows 1-3 in
    ''' dGroupTotalExtensions; row 0 and column 0 of the extensions are left as they are.
    ''' </summary>
    Private Sub psubZeroTheGroupTotals()

        Dim i As Integer
        Dim j As Integer

        For i = 0 To 3
            For j = 0 To 14
                dGroupTotals(i, j) = 0
            Next
        Next

        For i = 1 To 3
            dGroupTotalExtensions(i, 1) = 0
            dGroupTotalExtensions(i, 2) = 0
            dGroupTotalExtensions(i, 3) = 0
        Next

    End Sub

    Private Sub psubPrintListView(ByVal buseRV As Boolean)

        ' Stored before the thread is created, because psubPrintListViewThreadStart has no
        ' parameters and reads this field instead.
        bUseReportView = buseRV

        Me.Cursor = Cursors.WaitCursor

        bmCancelPBar = False
        oThread = New System.Threading.Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Print schedule")

        ' Everything from here on resets the form: report-width number back to 1, ListView1's font
        ' sizes, an empty salPage, the cancel flag and the cursor.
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
    ''' Any exception from the print work is caught and passed to qsubThreadExError with both the
    ''' message and the full text; in that case qsubPBarEndoThread is skipped. imError is zeroed
    ''' before the work and again afterwards, whether it failed or not.
    ''' </summary>
    Private Sub psubPrintListViewThreadStart()

        Try

            qsubPBarBeginoThread(Me)    '   this is here for ThreadException handling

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

        ' The starting row count sets the progress maximum and is used again, plus one, for the
        ' final progress update after cleanup.
        Dim i As Integer = ListView1.Items.Count

        qsubPBar(-1, i, "Formatting " & CStr(i) & " rows ....")

        alMLVColumnNames = New ArrayList()
        MLVColumns = New ArrayList()
        MLV = New ArrayList()

        ' MLVText starts with the USC name, then a line naming column 3's heading, each ended by
        ' smFeed.
        MLVText = modfunUSCname(smUSCchoice) & smFeed

        MLVText = MLVText & "Calculation and Balances as of " & ListView1.Columns(3).Text & smFeed

        salPage = New ArrayList
        ' imTitleLines counts every salPage entry added before the first data row. Two titles, an
        ' "<Underline>" marker and one heading give 4; the second heading line used when field 46
        ' is active makes 5.
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        imTitleLines = 4
        ' Saved because landscape and the report printer are forced below; both are written back
        ' after output and in the Catch.
        Dim bSaveReportPrinter As Boolean = bmReportPrinter
        Dim bSaveLandscape As Boolean = bmLandscape

        Try

            ' RF and RD get 12 slots (0-11) normally, 14 when field 46 is active, and 16 when
            ' fields 46 and 47 are both active; field 47 alone changes nothing.
            If bField46Active Then

                ReDim RF(13)
                ReDim RD(13)

                imTitleLines = imTitleLines + 1

                If bField47Active Then
                    ReDim RF(15)
                    ReDim RD(15)
                End If

            Else

                ReDim RF(11)
                ReDim RD(11)

            End If

            RF(0) = "L17"               '   Group desc
            RF(1) = "R07"               '   ttl cnt

            RF(2) = "R13"               '   eop $
            RF(3) = "R13"               '   amortization
            RF(4) = "R13"               '   accrual
            RF(5) = "R13"               '   accumulated amort
            RF(6) = "R14"               '   extension
            RF(7) = "R14"               '   cost basis

            RF(8) = "R08"               '   coupon rate
            RF(9) = "R08"               '   eir rate
            RF(10) = "R07"              '   gap

            RF(11) = "R02"              '   group number

            If bField46Active Then
                RF(12) = "R13"              '   eop $
                RF(13) = "R13"              '  amortization
                If bField47Active Then
                    RF(14) = "R13"              '   eop $
                    RF(15) = "R13"              '  amortization
                End If
            End If

            smFormReportViewSortStuff = ""

            Dim j As Integer
            Dim s As String
            Dim m As Integer

            ' Copies the heading of each column 0 to UBound(RD) into RD and builds the sort string
            ' from the RF entries, each followed by cmChar. ListView1 must have at least that many
            ' columns.
            For j = 0 To UBound(RD)
                RD(j) = Trim(ListView1.Columns(j).Text)
                smFormReportViewSortStuff = smFormReportViewSortStuff & RF(j) & cmChar
            Next

            If bField46Active Then

                ' With field 46 active the heading takes two lines. The first, a join of columns
                ' 0-11, overwrites the entry just added; the second is built below.
                salPage.Add(modfunListViewJoin("C"))
                salPage.Add("<Underline>")
                salPage(salPage.Count - 2) = modfunListViewJoinSalPageOnly(0, 11)

                ' Columns 0-11 are blanked and the headings of columns 12-15 move into slots 4-7,
                ' so the second heading line shows the extra columns' titles there. With both
                ' fields active, column 14's heading prints in slot 6.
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

            ' The list has 12 comma-separated values, and ",4,4" is added once for field 46 and
            ' again for 47. Its count therefore matches RF: 12, 14 or 16.
            s = "9,4,5,8,24,25,26,27,3,22,29,10"

            If bField46Active Then
                s = s & ",4,4"
            End If

            If bField46Active AndAlso bField47Active Then
                s = s & ",4,4"
            End If

            smFormReportViewSortStuff = smFormReportViewSortStuff & s
            smFormReportViewTotals = sScheduleTotalLines

            For m = 0 To ListView1.Items.Count - 1

                ' Progress advances, and cancel is checked, only on rows 25, 50, 75 and so on.
                ' Exit Try leaves before the printer and landscape flags are touched, so only the
                ' cleanup after End Try runs.
                If (m + 1) Mod 25 = 0 Then
                    qsubPBar((m + 1), 0, " ")
                    If bmCancelPBar = True Then
                        Exit Try
                    End If
                End If

                Dim k As Integer
                For k = 0 To UBound(RD)
                    ' Every row must have at least UBound(RD)+1 subitems.
                    RD(k) = Trim(ListView1.Items(m).SubItems(k).Text)
                Next

                '   "U", "RECAP FOR    2020"
                If Not RD(0) = "" Then
                    ' A row whose first cell contains "RECAP FOR" switches RF(0) to RF(4) to the
                    ' recap layout. Nothing switches them back, so every later row in this run
                    ' uses that layout too.
                    If InStr(UCase(RD(0)), "RECAP FOR") > 0 Then
                        RF(0) = "L35"   '   Group desc
                        RF(1) = "R01"   '   eop date 
                        RF(2) = "R01"   '   eop date
                        RF(3) = "R13"   '   eop $
                        RF(4) = "R13"   '   extension
                    End If
                End If

                salPage.Add(modfunListViewJoin("Y"))

                ' The joined row is replaced by a join of columns 0-11. If any of columns 12-15
                ' has text, a second line follows with those values in slots 4-7 and blanks
                ' elsewhere, as for the headings. A row with text only in column 13 gets a second
                ' line carrying it in slot 5.
                If bField46Active Then
                    salPage(salPage.Count - 1) = modfunListViewJoinSalPageOnly(0, 11)
                    Dim bPrint As Boolean = False
                    If Trim(RD(12)) <> "" Or Trim(RD(13)) <> "" Then
                        bPrint = True
                    End If
                    If bField47Active Then
                        If Trim(RD(14)) <> "" Or Trim(RD(15)) <> "" Then
                            bPrint = True
                        End If
                    End If
                    If bPrint = True Then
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

            Next

            Try
                ' Removes the last iAmScheduleTotalLines entries from MLV only when MLV holds more
                ' than that. For example, 3 with 10 entries leaves 7, while 3 with 3 entries
                ' leaves all 3. Any error here is ignored.
                If iAmScheduleTotalLines > 0 Then
                    If MLV.Count > iAmScheduleTotalLines Then
                        For m = 0 To iAmScheduleTotalLines - 1
                            MLV.RemoveAt(MLV.Count - 1)
                        Next
                    End If
                End If

            Catch ex As Exception
                '   ok if error
            End Try

            ' This run always prints landscape and never on the report printer; the saved values
            ' are put back below.
            bmLandscape = True

            bmReportPrinter = False

            If bUseReportView = False Then
                qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Else
                ' While the REPORTVIEW form is open, page rebuild is off, the width number is 10
                ' and cancel is allowed. Title, width number and cancel flag are reset once
                ' qfunOpenAForm returns.
                bmAllowFormListViewToRebuildSalPage = False
                imRVWidthReportNumber = 10
                bmAllowPBarToCancel = True
                smReportViewBigTitle = "Bond Listing"
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                smReportViewBigTitle = ""
                imRVWidthReportNumber = 1
                bmCancelPBar = False
            End If

            bmReportPrinter = bSaveReportPrinter
            bmLandscape = bSaveLandscape

        Catch ex As Exception

            ' On error the saved flags are restored first, then the error description and
            ' exception text are shown.
            bmReportPrinter = bSaveReportPrinter
            bmLandscape = bSaveLandscape
            Dim msg As String
            msg = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qsubOK(msg & qfunPadForBiggerMsgBox(100), "An error occurred")

        End Try

        ' Runs after success, error or cancel alike: clears the report-view sort and totals
        ' strings, allows page rebuild again, resets ListView1's font sizes, and empties the MLV
        ' lists and salPage.
        bmAllowPBarToCancel = False
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""
        bmAllowFormListViewToRebuildSalPage = True
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        qsubPBar((i + 1), 0, " ")

        alMLVColumnNames = New ArrayList()
        MLVColumns = New ArrayList()
        MLV = New ArrayList()
        MLVText = MLVText & ""
        salPage = New ArrayList

    End Sub
    ''' <summary>
    ''' Graph rows are built only when alGraph is empty, and only for USC choices "13", "40" and
    ''' "44". For any other choice the graph input form still opens with alGraph unchanged.
    ''' </summary>
    Private Sub psubF11()

        Me.Cursor = Cursors.WaitCursor

        Dim imRecord As Integer = 0
        Dim alGraphInput As ArrayList
        Dim FormGrInput As Form
        Dim i As Integer
        Dim j As Integer
        Dim imReportLine As Integer = 0
        Dim Group() As Double

        psubInitializealProgressBar()

        imGraphInputLV2Highlight = 4
        '   just set this so ctrl-F11 wont come up

        If alGraph.Count = 0 Then

            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)

            Dim smText As String = ""

            Select Case smUSCchoice
                Case "13", "40", "44"

                    '   C  Maturity Month                       ml mm  aoCl Number 7  MMxxxxxxxxxllllllllllllllllllxxxxxxxxxxxxxxxxRRRRRRRRRRRRRRx
                    smText = "C"
                    ' The header row starts with "C". The row-group choices are joined by "\"
                    ' inside one cmChar field, followed by Desc, Count and eight separate data
                    ' column names, one for each Group slot.
                    smText = smText & cmChar & "Maturity Month"
                    smText = smText & "\" & "Begin Month"
                    smText = smText & "\" & "PD  Premium or Discount code"
                    ' With bmVALREREL53IsActive set, the six account choices are labelled "N/A"
                    ' but keep their places. The same holds for the row-header choice, so choice
                    ' count and order stay the same.
                    If bmVALREREL53IsActive = False Then
                        smText = smText & "\" & "GL Income Account"
                        smText = smText & "\" & "GL Expense Account"
                        smText = smText & "\" & "Net Income/Expense"
                        smText = smText & "\" & "GL Liability Account"
                        smText = smText & "\" & "GL Asset Account"
                        smText = smText & "\" & "Net Liability/Asset"
                    Else
                        smText = smText & "\" & "N/A - General ledger module Income Account"
                        smText = smText & "\" & "N/A - General ledger module Expense Account"
                        smText = smText & "\" & "N/A - General ledger module Net Income/Expense"
                        smText = smText & "\" & "N/A - General ledger module Liability Account"
                        smText = smText & "\" & "N/A - General ledger module Asset Account"
                        smText = smText & "\" & "N/A - General ledger module Net Liability/Asset"
                    End If
                    smText = smText & "\" & "ID Record"
                    smText = smText & "\" & "Coupon Rate"
                    smText = smText & "\" & "Effective (EIR) Rate"
                    smText = smText & "\" & "Coupon Rate, rounded .25"
                    smText = smText & "\" & "Effective (EIR) Rate, rounded .25"
                    '   us53. Schg rh group, then group. Need an input value, Maturity Year, for the group id of 4.
                    If bmVALREREL53IsActive = False Then
                        smText = smText & "\" & "RH-Row Headger Group"
                    Else
                        smText = smText & "\" & "N/A - General ledger module RH Group"
                    End If
                    smText = smText & "\" & "Group"
                    smText = smText & "\" & "Maturity year"
                    smText = smText & cmChar & "Desc" & cmChar & "Count"
                    smText = smText & cmChar & ListView1.Columns(2).Text
                    ' The first six characters of column 3's heading prefix several column names,
                    ' so that heading must be at least six characters long.
                    Dim sPText As String = ListView1.Columns(3).Text.Substring(0, 6)
                    ' For example, iSecondPeriodMonths = 3 uses column 3's full heading, while 1
                    ' or less gives the six-character prefix plus " Inc/Exp".
                    If iSecondPeriodMonths > 1 Then
                        smText = smText & cmChar & ListView1.Columns(3).Text
                    Else
                        smText = smText & cmChar & sPText & " Inc/Exp"
                    End If
                    smText = smText & cmChar & sPText & " Accumulated"
                    smText = smText & cmChar & sPText & saFName(26)
                    smText = smText & cmChar & ListView1.Columns(6).Text
                    smText = smText & cmChar & sPText & "CostBasis"
                    smText = smText & cmChar & "$Weighted Coupon Rate"
                    smText = smText & cmChar & "$Weighted EIR"

                    alGraph.Add(smText)

                    ' Group(1) to Group(8) accumulate the eight data columns for the T line;
                    ' Group(0) is not used.
                    ReDim Group(8)

                    Dim sText As String

                    For imRecord = 0 To almRecords.Count - 1

                        ' This inner loop runs once per record, so the Exit For below skips just
                        ' that record.
                        For imReportLine = 1 To 1

                            ' Progress is updated every 50 records.
                            If ((imRecord + 1) Mod 50) = 0 Then
                                psubmodLVUpdatePbar(2, "", imRecord, 1)
                            End If

                            modUnpack(almRecords(imRecord))

                            ' With RB9 checked, records whose begin month is later than the
                            ' amortize-thru date are left out of the detail rows and of the T
                            ' line's count below.
                            If RB9.Checked AndAlso _
                                    modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                                Exit For
                            End If

                            smText = "1"

                            '   maturity month

                            sText = samRecord(22)
                            ' Maturity date source: samRecord(22) by default, replaced by
                            ' samRecord(43) when that is not blank. Trimmed samRecord(31) replaces
                            ' both when it is not blank, so 31 wins over 43 and 43 over 22.
                            If Not Trim(samRecord(43)) = "" Then
                                sText = samRecord(43)
                            End If
                            If Not Trim(samRecord(31)) = "" Then
                                sText = Trim(samRecord(31))
                            End If
                            ' sText2 keeps the raw date for the maturity-year choice at the end of
                            ' the row, which takes its characters 6-9 the same way.
                            Dim sText2 = sText
                            If Not sText = "" Then
                                ' Characters 6-9 and 0-1 are taken, so a value such as
                                ' "03/15/2025" becomes "2025-03" followed by modFunGetAlphaMonth's
                                ' text. A non-blank value shorter than 10 characters throws here.
                                sText = sText.Substring(6, 4) & "-" & sText.Substring(0, 2) & " " & modFunGetAlphaMonth(sText)
                            Else
                                sText = "<blank value>"
                            End If

                            smText = smText & cmChar & sText

                            '   begin month

                            sText = samRecord(3)
                            If Not sText = "" Then
                                sText = sText.Substring(6, 4) & "-" & sText.Substring(0, 2) & " " & modFunGetAlphaMonth(sText)
                            Else
                                sText = "<blank value>"
                            End If
                            smText = smText & "\" & sText '   begin month
                            smText = smText & "\" & UCase(samRecord(6))  '   PD

                            ' For PD "D", the account numbers go in the Income and Liability
                            ' slots, with "Net Income" and "Net Liability" labels. Otherwise they
                            ' go in the Expense and Asset slots. Unused slots hold "SKIP", so each
                            ' row keeps six account entries.
                            If UCase(samRecord(6)) = "D" Then
                                smText = smText & "\" & samRecord(9)    '   gl income acct
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & "Net Income"
                                smText = smText & "\" & samRecord(10)    '   gl asset
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & "Net Liability"
                            Else
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & samRecord(9)    '   gl income acct
                                smText = smText & "\" & "Net Expense"
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & samRecord(10)    '   gl asset
                                smText = smText & "\" & "Net Asset"
                            End If

                            smText = smText & "\" & samRecord(30)      '   group
                            '   row header group
                            smText = smText & "\" & samRecord(1)    '   rec
                            smText = smText & "\" & samRecord(16)    '   prm
                            ' The two rounded-rate choices are left empty.
                            smText = smText & "\" & ""    '   prm
                            smText = smText & "\" & ""    '   prm
                            smText = smText & "\" & samRecord(32)      '   group
                            smText = smText & "\" & samRecord(41)   '   YY
                            '   mat year
                            smText = smText & "\" & If(sText2 = "", "<blank value>", sText2.Substring(6, 4))

                            ' Desc stays empty and Count is "1" for each record; the T line later
                            ' carries the real count.
                            smText = smText & cmChar
                            smText = smText & cmChar & "1"

                            '   accumulate sum 
                            Dim c As Decimal = 1
                            ' PD "D" flips the sign of income, amortization, accrual, accumulated
                            ' amortization and cost basis; extension and both rates keep their
                            ' sign. For example, samRecord(24) "250" on a D record is written as
                            ' "-250.00" and subtracts 250 from Group(2).
                            If UCase(samRecord(6)) = "D" Then
                                c = -1
                            End If

                            Dim v As Integer

                            v = 0
                            For i = 1 To UBound(Group)
                                '   group amount fields
                                Dim DoMinusOne As Boolean = True
                                Select Case i

                                    Case 1
                                        '   income
                                        v = 8
                                    Case 2
                                        '   amort
                                        v = 24

                                    Case 3
                                        '   accrual
                                        v = 25

                                    Case 4
                                        '   accu amort
                                        v = 26

                                    Case 5
                                        '   extension
                                        v = 42
                                        DoMinusOne = False

                                    Case 6
                                        '   cost basis
                                        v = 29

                                    Case 7
                                        '   col rate%
                                        v = 1
                                        DoMinusOne = False

                                    Case 8
                                        '   eir rate%
                                        v = 16
                                        DoMinusOne = False

                                End Select

                                ' Rates are written exactly as stored and summed as Double.
                                ' Amounts are written with "#,##0.00" and summed from their
                                ' Decimal value.
                                Select Case i
                                    '   col rate
                                    '   eir rate
                                    Case 7, 8
                                        smText = smText & cmChar & samRecord(v)
                                        Group(i) = Group(i) + CDbl(samRecord(v))

                                    Case Else
                                        If DoMinusOne Then
                                            smText = smText & cmChar & Format(CDec(samRecord(v)) * c, "#,##0.00")
                                            Group(i) = Group(i) + CDbl(CDec(samRecord(v)) * c)
                                        Else
                                            smText = smText & cmChar & Format(CDec(samRecord(v)), "#,##0.00")
                                            Group(i) = Group(i) + CDbl(CDec(samRecord(v)))
                                        End If
                                End Select

                            Next

                            alGraph.Add(smText)

                        Next imReportLine

                    Next imRecord

                    ' The T line leaves Desc empty and puts the detail row count under Count.
                    ' alGraph held only the header before the loop, so Count - 1 is the rows
                    ' added: 5 added rows give 6 entries and a count of 5.
                    smText = "T" & cmChar & cmChar & cmChar & (alGraph.Count - 1)

                    Dim Ubnd As Integer
                    Ubnd = UBound(Group)
                    ' Rate sums (slots 7 and 8) use five decimals; amount sums use two, with
                    ' thousands separators.
                    For i = 1 To Ubnd
                        Select Case i
                            Case 7, 8
                                smText = smText & cmChar & Format(Group(i), "#0.00000")
                            Case Else
                                smText = smText & cmChar & Format(Group(i), "#,##0.00")
                        End Select
                    Next

                    alGraph.Add(smText)

                    imGraphInputLV2Highlight = 4

                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)

            End Select

        End If

        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)

        '   even though we are leaving this alone (this data cannot
        '   have column headings in Excel mode), we preserve this data
        '   from being modified

        alGraphInput = New ArrayList
        ' alGraphInput holds a copy of alGraph's rows before the dialog opens. Finally rebuilds
        ' alGraph from it, so changes the graph screen makes to alGraph's list do not carry over.
        alGraphInput.AddRange(alGraph)

        ' Set for the dialog only; Finally puts FASB back to False and THRIFTY to True whatever
        ' the dialog does.
        bmGraphIsTHRIFTYPstuff = False
        bmGraphisFASBBondsLoans = True

        bmGraphCountIsZero = False

        FormGrInput = New FormGraphInput()

        ' An exception from the dialog is shown in a message box. Either way, Finally disposes the
        ' form, hides the progress box and restores alGraph.
        Try
            FormGrInput.ShowDialog(Me)
        Catch ex As Exception
            Dim i1 As Integer = alGraph.Count
            Dim s As String = ex.ToString & smFeed
            qsubOK(s & qfunPadForBiggerMsgBox(100), "An error occurred")
        Finally
            FormGrInput.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)

            qBoxGraph.Visible = False
            bmGraphisFASBBondsLoans = False
            bmGraphIsTHRIFTYPstuff = True
            Try
                ' If restoring fails, LabelF6 is hidden instead.
                alGraph = New ArrayList
                alGraph.AddRange(alGraphInput)
                '   reset to original
            Catch ex As Exception
                LabelF6.Visible = False
            End Try
            smHelpDescription = ""
            imError = 0
        End Try

        ' Errors in progress-bar cleanup are ignored.
        Try
            psubmodLVUpdatePbar(3, "", 0, 0)
            alProgressBar = New ArrayList
        Catch ex As Exception
        End Try

        imRVWidthReportNumber = 1

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Yes keeps the list's layout, No swaps rows and columns, and Cancel skips the copy; all three
    ''' reach the cleanup at the end.
    ''' </summary>
    Private Sub psubCopyListView()

        Me.Cursor = Cursors.WaitCursor

        '   get user inputs

        Dim smMsg As String = "The report can be copied in its current format or columns and rows can be switched." & smFeed
        smMsg = smMsg & smFeed
        smMsg = smMsg & "Yes = Current format" & smFeed
        smMsg = smMsg & "No  = Switch columns and rows" & smFeed
        smMsg = smMsg & smFeed
        Dim smRetVal As String = qfunMsgBox(smMsg, "Output format?", "YNC", "Y", "")

        Me.Refresh()
        If smRetVal <> "C" Then

            qsubDoing(True, "Copying schedule")

            Me.Cursor = Cursors.WaitCursor
            salPage = New ArrayList

            If smRetVal = "Y" Then
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                salPage = modfunListViewCopySwitch(ListView1, 2, False)
            End If

            ' Records only whether more than 30 rows were in the list; 30 or fewer gives False.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If

            Try

                ' In web mode nothing is written to the copy file or set on the clipboard, but the
                ' row-count message below is still shown.
                If bmWeb = False Then

                    '   write the tab delimited copy file
                    modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)

                    qsubSetDataObjectFromAFile(smUSCcopyfile)

                End If

                ' The count comes from salPage, the copied rows, not from ListView1's items.
                Dim i2 As Integer = salPage.Count

                smMsg = CStr(i2) & modfunPlural(i2, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                smMsg = smMsg & modDocfunHowToPaste()
                smMsg = smMsg & smFeed
                smMsg = smMsg & "The same data was also saved in this tab delimited file:" & smFeed
                smMsg = smMsg & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                smMsg = smMsg & smFeed
                smMsg = smMsg & smFeed
                qsubOK(smMsg & qfunPadForBiggerMsgBox(100), "Copy complete")

            Catch ex As Exception

                Dim msg As String
                msg = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubOK(msg & qfunPadForBiggerMsgBox(100), "An error occurred")

            End Try

            qsubDoing(False, "")

        End If

        ' salPage is emptied whether the copy ran, failed or was cancelled.
        salPage = New ArrayList
        ' The list takes the keyboard back from the copy's question and note, so F8 and F3 are heard again.
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub

End Class
