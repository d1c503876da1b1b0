' Builds three outputs from the schedule shown in ListView1: a printed or on-screen report, rows
' for the graph input screen, and a clipboard copy. For printing, psubPrintListView records
' whether the report view is wanted and hands psubPrintListViewThreadStart to the progress-bar
' thread helpers. The thread body fills the shared salPage, MLV, RF and RD state, then prints or
' opens the report view, and clears that state when it finishes. After that call returns,
' psubPrintListView resets the fonts and page state on the calling side. psubF11 builds alGraph
' rows, opens the graph input dialog, and then puts back the alGraph contents it had before the
' dialog. psubCopyListView writes the list view rows to the copy file and loads that file onto the
' clipboard.
Option Strict On
Option Explicit On

Imports System.Threading
Imports RENLAVO.ModListView
Imports RENLAVO.moddata

Partial Public Class FormVALREREL80
    Inherits RENLAVO.MasterForm

    ''' <summary>
    ''' When True the print layout has 14 columns (0-13) instead of 12, and each row's cells 12 and
    ''' 13 print on a second line under slots 4 and 5.
    ''' </summary>
    Private bField47Active As Boolean
    ''' <summary>
    ''' Only read when bField46Active is also True; then columns 14 and 15 are added as well and
    ''' print on the second line under slots 6 and 7.
    ''' </summary>
    Private bField46Active As Boolean
    ''' <summary>
    ''' Above 1, the graph's Inc/Exp column title is the full column 3 header; otherwise it is the
    ''' first six characters of that header plus " Inc/Exp".
    ''' </summary>
    Private iSecondPeriodMonths As Integer
    ''' <summary>
    ''' Copied into smFormReportViewTotals for the report routines during a print, and cleared again
    ''' when the print ends.
    ''' </summary>
    Private sScheduleTotalLines As String
    ''' <summary>
    ''' Number of trailing MLV entries removed before printing; zero or less removes none.
    ''' </summary>
    Private iAmScheduleTotalLines As Integer
    ''' <summary>
    ''' Cutoff compared through modDateYYMM with each record's field 3 when RB9 is checked; records
    ''' past it are left out of the graph rows and totals.
    ''' </summary>
    Private sParAmortizeThruDate As String
    ''' <summary>
    ''' Set by psubPrintListView before the worker thread runs, and read by that thread to choose
    ''' between direct printing and the REPORTVIEW form.
    ''' </summary>
    Private bUseReportView As Boolean
    ''' <summary>
    ''' True when the last copy was taken from more than 30 list view rows.
    ''' </summary>
    Private bLVwasCopied As Boolean

    ''' <summary>
    ''' Runs on the calling thread; everything after the qsubPBarStartoThread call puts back the
    ''' font, page and cursor state that the print changed.
    ''' </summary>
    Private Sub psubPrintListView(ByVal buseRV As Boolean)
        bUseReportView = buseRV

        Cursor = Cursors.WaitCursor
        bmCancelPBar = False
        ' The worker's entry point is psubPrintListViewThreadStart; it is stored in the shared
        ' oThread field before qsubPBarStartoThread is called with the progress title.
        oThread = New Thread(New ThreadStart(AddressOf psubPrintListViewThreadStart))
        qsubPBarStartoThread(Me, "Print schedule")

        imRVWidthReportNumber = 1 'because REPORTVIEWForm gets reset to 1 after closing.
        alModColorChangeFontsForTheseForms = New ArrayList  'This causes fonts to change for the ReportView at the start, and to clear at the end.
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        ' Cleared here as well as by the worker's own cleanup, so no page lines carry over to the
        ' next print or copy.
        salPage = New ArrayList 'this is so old info isn't on the page
        bmCancelPBar = False
        qsubDoing(False, "")
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Wraps the worker body so that any exception goes to qsubThreadExError instead of escaping
    ''' the thread; imError is reset to 0 on both paths.
    ''' </summary>
    Private Sub psubPrintListViewThreadStart()
        Try

            qsubPBarBeginoThread(Me) 'started a second thread and need to call this again!
            imError = 0
            bmCancelPBar = False
            psubPrintListViewThread()
            ' Skipped when psubPrintListViewThread throws, so the progress-bar end call runs only
            ' after a normal finish.
            qsubPBarEndoThread()

        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)

        End Try
        imError = 0
    End Sub


    ''' <summary>
    ''' Builds the page lines and column state from ListView1 and hands them to qsubPrintDocument or
    ''' the REPORTVIEW form. A cancel or a handled error still reaches the cleanup at the end, which
    ''' empties the MLV lists and salPage and clears the report-view strings.
    ''' </summary>
    Private Sub psubPrintListViewThread()
        Dim ik As Integer
        Dim iMaxRows As Integer
        Dim imTempAmoFields As Integer
        Dim smScheduleTotalsVariable As String
        ' First capture of the printer and orientation flags; they are captured again just before
        ' being changed.
        Dim bOldReportPrinter As Boolean = bmReportPrinter
        Dim bOldLandscape As Boolean = bmLandscape

        iMaxRows = ListView1.Items.Count
        ' The bar's maximum is the row count; row progress is reported every 25 rows further down.
        qsubPBar(-1, iMaxRows, "Formatting " & CStr(iMaxRows) & " rows ....")

        alMLVColumnNames = New ArrayList 'So MLV knows.
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = modfunUSCname(smUSCchoice) & smFeed
        ' The column 3 header supplies the as-of wording in the report text.
        MLVText = MLVText & "Calculation and Balances as of " & ListView1.Columns(3).Text & smFeed
        salPage = New ArrayList 'this is so old info isn't on the page
        salPage.Add(cmLineOne) 'used by Menu print. Need here when printing directly.
        salPage.Add(modfunUSCname(smUSCchoice) & CStr(cmPageNumber))
        ' Four title lines, plus one when bField46Active for the extra header line added below;
        ' the total is passed to qsubPrintDocument.
        imTitleLines = 4 'see below

        Try
            ' RF and RD get one slot per list view column used: 12 (0-11) by default, 14 with
            ' bField46Active, and 16 when bField47Active is also set. bField47Active on its own
            ' leaves 12 slots.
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
            ' RF holds one format code per column. Each code, followed by cmChar, is also written
            ' into smFormReportViewSortStuff in the loop below.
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
            ' Each RD slot takes the trimmed header of the matching ListView1 column, so ListView1
            ' must have at least UBound(RD)+1 columns.
            For ik = 0 To UBound(RD)  'Reset Listview Column widths and column header names and widths
                RD(ik) = Trim(ListView1.Columns(ik).Text)
                smFormReportViewSortStuff = smFormReportViewSortStuff & RF(ik) & cmChar
            Next ik

            If bField46Active Then  'I created this special print process so that the title column isn't printed twice
                ' The "C" join is added first and then overwritten with a join of slots 0-11, so
                ' the first header line holds only the twelve main columns.
                salPage.Add(modfunListViewJoin("C"))
                salPage.Add("<Underline>")
                salPage(salPage.Count - 2) = modfunListViewJoinSalPageOnly(0, 11)
                ' The main header slots are blanked and the extra headers (12-13, and 14-15) are
                ' moved into slots 4-7. The second header line then shows them under those
                ' columns, with the other slots blank.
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
                ' Without extra columns, the underline comes before the single header line.
                salPage.Add("<Underline>")
                salPage.Add(modfunListViewJoin("C"))
            End If
            'Total Fields for a report to know what to add up on the last line.
            smScheduleTotalsVariable = "9,4,5,8,24,25,26,27,3,22,29,10"
            ' One total code per column: twelve by default, then two more for each extra column
            ' pair. This matches the RF count of 14 or 16.
            If bField46Active Then
                smScheduleTotalsVariable = smScheduleTotalsVariable & ",4,4"
            End If
            If bField46Active AndAlso bField47Active Then
                smScheduleTotalsVariable = smScheduleTotalsVariable & ",4,4"
            End If
            ' The total codes follow the RF codes, so the string holds every format code, each
            ' ending in cmChar, followed by the comma-separated list.
            smFormReportViewSortStuff = smFormReportViewSortStuff & smScheduleTotalsVariable
            smFormReportViewTotals = sScheduleTotalLines  'this will come from the insertion box in the Schedule Screen. 4 is for Dr and Cr Amount.

            For imTempAmoFields = 0 To (ListView1.Items.Count - 1)

                ' Rows 25, 50 and so on update the bar and check for cancel. Exit Try jumps past
                ' printing to the cleanup, before the printer flags have been changed.
                If (imTempAmoFields + 1) Mod 25 = 0 Then
                    qsubPBar(imTempAmoFields + 1, 0, " ")
                    If bmCancelPBar Then Exit Try
                End If
                Dim ik1 As Integer
                ik1 = 0
                For ik1 = 0 To UBound(RD)  'Enter the info from the listview into the page with the tabs as it's own arrary.
                    RD(ik1) = Trim(ListView1.Items(imTempAmoFields).SubItems(ik1).Text)
                Next ik1
                ' A row whose first cell contains "RECAP FOR" in any case switches the first five
                ' formats. RF is not reset afterwards, so the new codes apply to that row and
                ' every later row.
                If RD(0) <> "" Then
                    If InStr(UCase(RD(0)), "RECAP FOR") > 0 Then
                        RF(0) = "L35"
                        RF(1) = "R01"
                        RF(2) = "R01"
                        RF(3) = "R13"
                        RF(4) = "R13"
                    End If
                End If

                salPage.Add(modfunListViewJoin("Y")) 'so data is merged with previous records.

                If bField46Active Then
                    'If the added tabs are empty it used to put in a lot of commas for the empty rows. This 
                    'removes that but adds extra code.
                    salPage(salPage.Count - 1) = modfunListViewJoinSalPageOnly(0, 11) 'This changes the last row with the extra columns to salpage only.
                    ' A second line is added only when at least one extra cell has text, so rows
                    ' with blank extra cells print on one line.
                    Dim bAdded46 As Boolean
                    bAdded46 = False
                    If Trim(RD(12)) <> "" Or Trim(RD(13)) <> "" Then bAdded46 = True
                    If bField47Active Then
                        If Trim(RD(14)) <> "" Or Trim(RD(15)) <> "" Then bAdded46 = True
                    End If

                    If bAdded46 Then
                        RD(0) = "" 'This is moved back to where it was and the second row 
                        RD(1) = "" '(end of the first part of the formatting) is added at the same time.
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
                        ' Same slot move as for the header: extra cells 12-13 go to slots 4-5 and
                        ' 14-15 to slots 6-7, and all other slots are blank.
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
                        salPage.Add(modfunListViewJoinSalPageOnly(0, 11)) 'Adds the init second line for the header at the end.

                    End If
                End If
            Next imTempAmoFields
            Try
                If iAmScheduleTotalLines > 0 Then  'This take away non total lines. Because it's not working below when using just the array
                    ' Removes the last iAmScheduleTotalLines entries only when MLV holds more than
                    ' that; for example, 40 entries and 3 total lines leave 37. Any error here is
                    ' ignored and printing continues.
                    If MLV.Count > iAmScheduleTotalLines Then
                        For imTempAmoFields = 0 To iAmScheduleTotalLines - 1
                            MLV.RemoveAt(MLV.Count - 1)
                        Next

                    End If
                End If
            Catch

            End Try

            ' Captured again so that the values restored after printing are the ones in force just
            ' before landscape and non-report-printer are forced.
            bOldReportPrinter = bmReportPrinter
            bOldLandscape = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            ' Prints directly when bUseReportView is False; bmReportPrinter is False at this
            ' point, so that is the value passed.
            If bUseReportView = False Then
                qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Else
                ' The report view path changes several shared flags and title values; the width
                ' number and the title are put back as soon as the form returns.
                bmAllowFormListViewToRebuildSalPage = False
                imRVWidthReportNumber = 10
                bmAllowPBarToCancel = True
                smReportViewBigTitle = "Record Listing"
                Call qfunOpenAForm(FPBarForm, "REPORTVIEW")
                smReportViewBigTitle = ""
                imRVWidthReportNumber = 1
                bmCancelPBar = False

            End If

            bmReportPrinter = bOldReportPrinter
            bmLandscape = bOldLandscape
        Catch ex As Exception
            ' Both paths restore the printer and orientation flags; the error text combines
            ' Err.Description with the full exception text.
            bmReportPrinter = bOldReportPrinter
            bmLandscape = bOldLandscape
            Dim strError As String
            strError = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qsubOK(strError & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try
        ' Runs after success, cancel or a handled error. It clears the report-view sort and totals
        ' strings, allows salPage rebuilding again, reapplies the list view fonts, and empties the
        ' MLV lists and salPage.
        bmAllowPBarToCancel = False
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""
        bmAllowFormListViewToRebuildSalPage = True
        alModColorChangeFontsForTheseForms = New ArrayList  'This causes fonts to change for the ReportView at the start, and to clear at the end.
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        qsubPBar(iMaxRows + 1, 0, " ") 'This will clear the progress bar.

        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        If MLVText Is Nothing Then MLVText = ""
        salPage = New ArrayList
    End Sub
    ''' <summary>
    ''' Each alGraph line is cmChar-separated: a "C" header row, one "1" row per record, and a
    ''' closing "T" totals row. The graph dialog opens whether or not rows were built.
    ''' </summary>
    Private Sub psubF11()
        Cursor = Cursors.WaitCursor

        Dim ik As Integer
        ik = 0
        psubInitializealProgressBar()
        imGraphInputLV2Highlight = 4 'use Inc/Add as a default for bl.
        ' The graph data is built only while alGraph is empty, and only for VALREREL choices 13, 40 and
        ' 44. For any other choice the graph screen still opens with whatever alGraph holds.
        If alGraph.Count = 0 Then  'only do the first time unless you print without graph
            Dim Total() As Double
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)
            Dim smline As String
            smline = ""
            Select Case smUSCchoice
                Case "13", "40", "44" 'This is the FASB sub set on screen and 40 has this one's sceen
                    'Decide what the individual series will be.
                    smline = "C"

                    ' The second field is a backslash-separated list of 17 series names; every
                    ' record row below supplies 17 backslash-separated values in the same field.
                    smline = smline & cmChar & "Maturity Month"
                    smline = smline & "\Begin Month"
                    smline = smline & "\PD  Premium or Discount code"
                    ' When bmVALREREL53IsActive is True, the six general ledger series keep their
                    ' places but get N/A labels, so the count stays 17.
                    If bmVALREREL53IsActive = False Then
                        smline = smline & "\GL Income Account"
                        smline = smline & "\GL Expense Account"
                        smline = smline & "\Net Income/Expense"
                        smline = smline & "\GL Liability Account"
                        smline = smline & "\GL Asset Account"
                        smline = smline & "\Net Liability/Asset"
                    Else
                        smline = smline & "\N/A - General ledger module Income Account"
                        smline = smline & "\N/A - General ledger module Expense Account"
                        smline = smline & "\N/A - General ledger module Net Income/Expense"
                        smline = smline & "\N/A - General ledger module Liability Account"
                        smline = smline & "\N/A - General ledger module Asset Account"
                        smline = smline & "\N/A - General ledger module Net Liability/Asset"
                    End If
                    smline = smline & "\ID Record"
                    smline = smline & "\Coupon Rate"
                    smline = smline & "\Effective (EIR) Rate"
                    smline = smline & "\Coupon Rate, rounded .25"
                    smline = smline & "\Effective (EIR) Rate, rounded .25"
                    If bmVALREREL53IsActive = False Then
                        smline = smline & "\RH-Row Headger Group"
                    Else
                        smline = smline & "\N/A - General ledger module RH Group"
                    End If

                    smline = smline & "\Group"
                    smline = smline & "\Maturity year"
                    smline = smline & cmChar & "Desc" & cmChar & "Count"
                    smline = smline & cmChar & ListView1.Columns(2).Text 'Face
                    'These are the headers
                    Dim smGraphHeaderThisQY As String
                    ' The first six characters of the column 3 header prefix several column
                    ' titles; the header must be at least six characters long or Substring throws.
                    smGraphHeaderThisQY = ListView1.Columns(3).Text.Substring(0, 6)
                    If iSecondPeriodMonths > 1 Then
                        smline = smline & cmChar & ListView1.Columns(3).Text '"MMM-YY Inc/Exp" this was decided that it's easier to read if the item getting sorted is first.
                    Else
                        smline = smline & cmChar & smGraphHeaderThisQY & " Inc/Exp"
                    End If
                    smline = smline & cmChar & smGraphHeaderThisQY & " Accumulated"
                    smline = smline & cmChar & smGraphHeaderThisQY & saFName(26) '"MMM-YY Expense"
                    smline = smline & cmChar & ListView1.Columns(6).Text '"Period Amort"
                    smline = smline & cmChar & smGraphHeaderThisQY & "CostBasis"
                    smline = smline & cmChar & "$Weighted Coupon Rate" '"RateWG"
                    smline = smline & cmChar & "$Weighted EIR" '"RateEIRWG"
                    alGraph.Add(smline)
                    ' Total(1) to Total(8) collect one sum per amount column; Total(0) is not
                    ' used.
                    ReDim Total(8)
                    For ik = 0 To almRecords.Count - 1
                        ' The single-pass inner loop lets Exit For skip the current record and
                        ' carry on with the next one.
                        For ij As Integer = 1 To 1
                            ' Progress is reported every 50 records.
                            If (ik + 1) Mod 50D = 0 Then
                                psubmodLVUpdatePbar(2, "", ik, 1)
                            End If


                            ' modUnpack fills samRecord with the fields of one stored record.
                            modUnpack((CStr(almRecords(ik))))
                            ' With RB9 checked, records whose field 3 falls in a later year-month
                            ' than sParAmortizeThruDate are left out of both the rows and the
                            ' totals.
                            If RB9.Checked Then
                                'Added this because the rule changed and needs this fix right away.
                                If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then Exit For
                            End If

                            smline = "1"

                            ' The first date uses field 22, which is replaced by field 43 and then
                            ' by field 31 when those are non-blank, so field 31 wins when present.
                            smGraphHeaderThisQY = samRecord(22) 'purchase date
                            If Trim(samRecord(43)) <> "" Then smGraphHeaderThisQY = samRecord(43) 'End amortize date
                            If Trim(samRecord(31)) <> "" Then smGraphHeaderThisQY = Trim(samRecord(31)) '"MMM-YY Next EOM"
                            Dim smNextEOM As String
                            smNextEOM = smGraphHeaderThisQY
                            If smGraphHeaderThisQY <> "" Then
                                ' Rearranges the text as characters 6-9, a dash, characters 0-1
                                ' and modFunGetAlphaMonth's result, so values sort by those
                                ' leading characters. A non-blank value shorter than 10 characters
                                ' makes Substring throw.
                                smGraphHeaderThisQY = smGraphHeaderThisQY.Substring(6, 4) & "-" & smGraphHeaderThisQY.Substring(0, 2) & " " & modFunGetAlphaMonth(smGraphHeaderThisQY)

                            Else
                                smGraphHeaderThisQY = "<blank value>"
                            End If
                            smline = smline & cmChar & smGraphHeaderThisQY


                            smGraphHeaderThisQY = samRecord(3) 'Maturity Date
                            If smGraphHeaderThisQY <> "" Then
                                smGraphHeaderThisQY = smGraphHeaderThisQY.Substring(6, 4) & "-" & smGraphHeaderThisQY.Substring(0, 2) & " " & modFunGetAlphaMonth(smGraphHeaderThisQY)
                            Else
                                smGraphHeaderThisQY = "<blank value>"
                            End If
                            smline = smline & "\" & smGraphHeaderThisQY

                            smline = smline & "\" & UCase(samRecord(6))
                            ' For code "D", fields 9 and 10 fill the first and fourth general
                            ' ledger positions; for any other code they move to the second and
                            ' fifth positions. SKIP fills the positions they leave.
                            If UCase(samRecord(6)) = "D" Then
                                smline = smline & "\" & samRecord(9)
                                smline = smline & "\SKIP" '"Net Income"
                                smline = smline & "\Net Income"
                                smline = smline & "\" & samRecord(10)
                                smline = smline & "\SKIP" '"Net Liability"
                                smline = smline & "\Net Liability"
                            Else
                                smline = smline & "\SKIP" 'samrecord(9) second has a negative Number put in (1*-1)
                                smline = smline & "\" & samRecord(9)
                                smline = smline & "\Net Expense"

                                smline = smline & "\SKIP" 'samRecord(10) second amount put in.
                                smline = smline & "\" & samRecord(10)
                                smline = smline & "\Net Asset"
                            End If
                            smline = smline & "\" & samRecord(30)  'RH group
                            smline = smline & "\" & samRecord(1) 'Group SORT
                            smline = smline & "\" & samRecord(16) 'Desc  ( cost basis)
                            ' Two empty values fill the 13th and 14th positions of the 17-value
                            ' list.
                            smline = smline & "\"
                            smline = smline & "\"
                            smline = smline & "\" & samRecord(32) '1st payment
                            smline = smline & "\" & samRecord(41) 'Eff Int Rate
                            If smNextEOM <> "" Then
                                smline = smline & "\" & smNextEOM.Substring(6, 4) 'Year
                            Else
                                smline = smline & "\<blank value>"
                            End If
                            ' Leaves the Desc field empty and puts 1 in the Count field.
                            smline = smline & cmChar
                            smline = smline & cmChar & "1"
                            Dim decOpposite As Decimal
                            ' decOpposite is -1 for code "D" and 1 otherwise; it flips the sign of
                            ' amount columns 1-4 and 6.
                            decOpposite = 1
                            If UCase(samRecord(6)) = "D" Then
                                decOpposite = -1
                            End If
                            Dim StartColumn As Integer
                            Dim EndColumn As Integer
                            StartColumn = 0
                            EndColumn = UBound(Total)
                            ' Column 1 reads field 8, 2 reads 24, 3 reads 25, 4 reads 26 and 6
                            ' reads 29, all sign-flipped; 5 reads 42 unflipped; 7 and 8 copy
                            ' fields 1 and 16 as text. For example, field 8 = 1500 with code D
                            ' gives "-1,500.00" and adds -1500 to Total(1).
                            For ID As Integer = 1 To EndColumn
                                Dim bSubtractTotals As Boolean
                                'These are the columns that change the amounts based on D(ebit) or C(ratit). Rate and - signs are not affected
                                bSubtractTotals = True
                                Select Case ID
                                    Case 1
                                        StartColumn = 8
                                    Case 2
                                        StartColumn = 24
                                    Case 3
                                        StartColumn = 25
                                    Case 4
                                        StartColumn = 26
                                    Case 5
                                        StartColumn = 42
                                        bSubtractTotals = False
                                    Case 6
                                        StartColumn = 29
                                    Case 7
                                        StartColumn = 1
                                        bSubtractTotals = False
                                    Case 8
                                        StartColumn = 16
                                        bSubtractTotals = False
                                End Select
                                ' Columns 7 and 8 keep the raw text, but CDbl must be able to
                                ' convert it to a number or the build stops with an exception.
                                If ID = 7 Or ID = 8 Then
                                    smline = smline & cmChar & samRecord(StartColumn)
                                    Total(ID) += CDbl(samRecord(StartColumn))
                                Else
                                    If bSubtractTotals Then
                                        smline = smline & cmChar & Format(CDec(samRecord(StartColumn)) * decOpposite, "#,##0.00")
                                        Total(ID) += (CDec(samRecord(StartColumn)) * decOpposite)
                                    Else
                                        smline = smline & cmChar & Format(CDec(samRecord(StartColumn)), "#,##0.00")
                                        Total(ID) += (CDec(samRecord(StartColumn)))
                                    End If
                                End If
                            Next
                            alGraph.Add(smline)

                        Next
                    Next
                    ' The totals row has empty series and Desc fields and puts the number of
                    ' record rows (alGraph.Count less the header) in Count; a header plus 120 rows
                    ' gives 120.
                    smline = "T" & cmChar & cmChar & cmChar & (alGraph.Count - 1)
                    'Find the TOTALS
                    For ik = 1 To UBound(Total)
                        If ik = 7 Or ik = 8 Then
                            smline = smline & cmChar & Format(Total(ik), "#0.00000") 'rates only for f7 and f8
                        Else
                            smline = smline & cmChar & Format(Total(ik), "#,##0.00")
                        End If
                    Next
                    alGraph.Add(smline)

                    imGraphInputLV2Highlight = 4
                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)
            End Select
        End If

        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)
        Dim alFOrmGraphSaveAlist As ArrayList
        alFOrmGraphSaveAlist = New ArrayList
        ' The copy is taken before the dialog and put back in Finally, so any change the dialog
        ' makes to alGraph is undone and the next call reuses these rows without rebuilding them.
        alFOrmGraphSaveAlist.AddRange(alGraph)

        ' These flags are set for the dialog and switched back in Finally: FASB to False and
        ' THRIFTYP to True.
        bmGraphIsTHRIFTYPstuff = False
        bmGraphisFASBBondsLoans = True
        bmGraphCountIsZero = False
        Dim FormGraphInput1 As New FormGraphInput
        Try
            FormGraphInput1.ShowDialog(Me)
        Catch bupupbup As Exception
            Dim ikAl As Integer
            ikAl = alGraph.Count
            Dim ex As String
            ex = bupupbup.ToString & smFeed
            qsubOK(ex & qfunPadForBiggerMsgBox(100), "An error occurred")

        Finally
            FormGraphInput1.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100) 'This is to make it close
            qBoxGraph.Visible = False
            bmGraphisFASBBondsLoans = False
            bmGraphIsTHRIFTYPstuff = True
            ' If restoring alGraph fails, LabelF6 is hidden and the method continues.
            Try
                alGraph = New ArrayList
                alGraph.AddRange(alFOrmGraphSaveAlist)
            Catch print_exception As Exception
                LabelF6.Visible = False
            End Try
            smHelpDescription = ""
            imError = 0


        End Try

        Try
            ' Errors while closing the progress bar are ignored.
            psubmodLVUpdatePbar(3, "", 0, 0) 'get rid of this.
            alProgressBar = New ArrayList
        Catch

        End Try
        imRVWidthReportNumber = 1 'because REPORTVIEWForm gets reset to 1 after closing.
        alModColorChangeFontsForTheseForms = New ArrayList  'This causes fonts to change for the ReportView at the start, and to clear at the end.
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Copies ListView1 to the clipboard by way of the copy file; rows come from
    ''' modfunListViewCopyRegular when responsecopy is "Y" and from modfunListViewCopySwitch
    ''' otherwise.
    ''' </summary>
    Private Sub psubCopyListView()
        Dim responsecopy As String
        Cursor = Cursors.WaitCursor

        Dim smmessage As String
        smmessage = "The report can be copied in its current format or columns and rows can be switched." & smFeed
        smmessage = smmessage & smFeed
        smmessage = smmessage & "Yes = Current format" & smFeed
        smmessage = smmessage & "No  = Switch columns and rows" & smFeed
        smmessage = smmessage & smFeed
        Me.Refresh()
        ' responsecopy is "Y" here, so the copy runs and keeps the current row and column layout.
        responsecopy = "Y"
        If responsecopy <> "C" Then
            qsubDoing(True, "Copying schedule")
            Cursor = Cursors.WaitCursor
            Dim imresposncopy As Integer
            salPage = New ArrayList
            If responsecopy = "Y" Then
                salPage = modfunListViewCopyRegular(Me.ListView1, False)
            Else
                salPage = modfunListViewCopySwitch(Me.ListView1, 2, False) '2= starting row.
            End If
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If


            Try
                ' The rows are written to smUSCcopyfile first and the clipboard data is then
                ' loaded from that file, so a save failure skips the clipboard step and goes to
                ' the error message.
                modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)
                ' The reported count is salPage's line count; for example, 1 gives "1 row was" and
                ' 45 gives "45 rows were".
                imresposncopy = salPage.Count

                smmessage = CStr(imresposncopy) & modfunPlural(imresposncopy, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                smmessage = smmessage & modDocfunHowToPaste()
                smmessage = smmessage & smFeed
                smmessage = smmessage & "The same data was also saved in this tab delimited file:" & smFeed
                smmessage = smmessage & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                smmessage = smmessage & smFeed
                smmessage = smmessage & smFeed
                qsubOK(smmessage & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                Dim strError As String
                strError = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubOK(strError & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
            qsubDoing(False, "")
        End If


        ' salPage is cleared whether or not the copy succeeded.
        salPage = New ArrayList
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

End Class
