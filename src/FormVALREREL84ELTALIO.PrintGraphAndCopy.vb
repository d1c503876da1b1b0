' Turns the schedule shown in ListView1 into a printed or report-view page list, a graph data set,
' or a clipboard copy. Printing runs a worker thread body that fills the shared salPage list row
' by row from two parallel arrays, RF (column format codes) and RD (cell texts), then either
' prints or opens the report view. Every exit path from that body then resets the shared report
' state. The graph routine builds alGraph once from almRecords as a header line, one line per
' record and a totals line, then opens the graph input screen modally and restores alGraph from a
' copy afterwards. The copy routine saves a page list to a file and fills the clipboard from that
' file.
Partial Public Class FormVALREREL84ELTALIO
    Inherits MasterForm

    ''' <summary>
    ''' Takes effect only together with bField46Active; the two flags widen the printed columns from
    ''' 12 to 14 to 16.
    ''' </summary>
    Dim bField47Active As Boolean
    Dim bField46Active As Boolean
    ''' <summary>
    ''' Set to True when the copied list had more than 30 rows, otherwise False.
    ''' </summary>
    Dim bLVwasCopied As Boolean

    ''' <summary>
    ''' Stores the print-or-report-view choice in bUseReportView for the thread body, then passes
    ''' the progress-bar helper this form. The font, page-list and cursor resets below run once that
    ''' call returns.
    ''' </summary>
    Private Sub psubPrintListView(ByVal buseRV As Boolean)
        bUseReportView = buseRV
        Me.Cursor = Cursors.WaitCursor
        bmCancelPBar = False
        oThread = New System.Threading.Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Print schedule")
        ' The report-view path sets this to 10 and puts it back to 1.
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
    ''' Thread entry. Any exception goes to qsubThreadExError, which skips qsubPBarEndoThread;
    ''' imError is cleared on both paths.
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

#Region "sub print list view thread"
    ''' <summary>
    ''' Builds salPage as title lines, one or two header lines and one or two lines per row, along
    ''' with a sort string and the totals setting, then prints it or shows it in the report view.
    ''' </summary>
    Private Sub psubPrintListViewThread()

        Dim i As Integer
        Dim k As Integer
        ' The row count is captured once; it sizes the progress bar and gives the final tick of l
        ' + 1.
        Dim l As Integer = ListView1.Items.Count


        qsubPBar(-1, l, "Formatting " & l & " rows ....")

        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        ' MLVText gets two title lines: the name for the current choice and "Calculation and
        ' Balances as of" followed by the heading of column 3.
        MLVText = modfunUSCname(smVALRERELChoice) & smFeed
        MLVText = MLVText & "Calculation and Balances as of " & ListView1.Columns(3).Text & smFeed

        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smVALRERELChoice) & cmPageNumber)

        ' There are 4 title lines, or 5 when the extra columns add a second header line. Field 47
        ' adds no further line because its headings share that same line.
        imTitleLines = 4
        Try
            ' RF and RD hold 12 entries (0 to 11), 14 with field 46, and 16 with fields 46 and 47.
            ' Field 47 without 46 is ignored.
            If bField46Active Then
                ReDim RF(13) : ReDim RD(13)
                imTitleLines += 1
                If bField47Active Then
                    ReDim RF(15) : ReDim RD(15)
                End If
            Else
                ReDim RF(11) : ReDim RD(11)
            End If

            ' RF(k) is the format code for column k. The same codes are copied into the sort
            ' string below.
            RF(0) = "L17"
            RF(1) = "R07" ''sub from count
            RF(2) = "R13" 'inc/exp
            RF(3) = "R13" '024 incexp
            RF(4) = "R13" ' 024 accumulate
            RF(5) = "R13" ' 024 cost basis
            RF(6) = "R14" '' rate actual
            RF(7) = "R14" 'rate EIR
            RF(8) = "R08" ' Premium discount code
            RF(9) = "R08" 'as of date
            RF(10) = "R07" 'days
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
            ' RD takes the trimmed column headings, and the sort string gets each column's RF code
            ' followed by cmChar.
            For k = 0 To UBound(RD)
                RD(k) = Trim(ListView1.Columns(k).Text)
                smFormReportViewSortStuff = smFormReportViewSortStuff & RF(k) & cmChar
            Next k

            ' With extra columns the header takes two lines: columns 0 to 11 first, the underline,
            ' then the extra headings.
            If bField46Active Then
                salPage.Add(modfunListViewJoin("C"))
                salPage.Add("<Underline>")
                ' Overwrites the "C" join just added at Count - 2 with a join of columns 0 to 11
                ' only, so the extra headings stay off the first header line.
                salPage(salPage.Count - 2) = modfunListViewJoinSalPageOnly(0, 11)
                ' Blanks the base columns, then moves headings 12 and 13 into slots 4 and 5, and
                ' 14 and 15 into 6 and 7, so the extras print under columns 4 to 7.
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

            ' Twelve numbers cover columns 0 to 11, and each active extra pair adds two. With both
            ' flags the list has 16 entries, matching RD.
            Dim Sortstuff As String = "9,4,5,8,24,25,26,27,3,22,29,10"
            If bField46Active Then Sortstuff = Sortstuff & ",4,4"
            If bField46Active AndAlso bField47Active Then Sortstuff = Sortstuff & ",4,4"
            smFormReportViewSortStuff = smFormReportViewSortStuff & Sortstuff
            smFormReportViewTotals = sScheduleTotalLines


            For i = 0 To ListView1.Items.Count - 1
                ' Every 25th row updates the bar; for example i = 24 reports 25. On cancel, Exit
                ' Try skips the remaining rows and the printing, and goes straight to the cleanup
                ' at the end.
                If (i + 1) Mod 25 = 0 Then
                    qsubPBar(i + 1, 0, " ")
                    If bmCancelPBar Then Exit Try
                End If


                For k = 0 To UBound(RD)
                    RD(k) = Trim(ListView1.Items(i).SubItems(k).Text)
                Next k

                ' A row whose first cell contains "RECAP FOR" in any case switches the formats of
                ' columns 0 to 4. RF is never reset, so every later row keeps the switched
                ' formats.
                If RD(0) <> "" Then
                    If InStr(UCase(RD(0)), "RECAP FOR") > 0 Then
                        RF(0) = "L35"
                        RF(1) = "R01"
                        RF(2) = "R01"
                        RF(3) = "R13"
                        RF(4) = "R13"
                    End If
                End If

                ' With extra columns, the full join is replaced by a join of columns 0 to 11. The
                ' extras then go on their own line only when needed.
                salPage.Add(modfunListViewJoin("Y"))
                If bField46Active Then
                    salPage(salPage.Count - 1) = modfunListViewJoinSalPageOnly(0, 11)


                    ' A second line is added only when at least one extra cell is non-blank; for
                    ' example, RD(12) blank and RD(13) "1,000.00" keeps it.
                    Dim bKeep As Boolean = False
                    If Trim(RD(12)) <> "" Or Trim(RD(13)) <> "" Then bKeep = True
                    If bField47Active Then
                        If Trim(RD(14)) <> "" Or Trim(RD(15)) <> "" Then bKeep = True
                    End If

                    If bKeep Then
                        ' The base cells are blanked and the extra values moved into slots 4 to 7,
                        ' the same layout as the second header line.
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
            Next i

            Try
                ' Drops the last iAmScheduleTotalLines entries of MLV, but only when MLV holds
                ' more than that. For example, 3 total lines and 10 entries leave 7. Any error
                ' here is ignored.
                If iAmScheduleTotalLines > 0 Then
                    If MLV.Count > iAmScheduleTotalLines Then
                        For i = 0 To iAmScheduleTotalLines - 1
                            MLV.RemoveAt(MLV.Count - 1)
                        Next i
                    End If
                End If
            Catch
            End Try

            ' The printer and landscape settings are saved so they can be put back after the
            ' report is forced to landscape without the report printer, even when it fails.
            Dim bm As Boolean = bmReportPrinter
            Dim bl As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            Try
                ' The report-view path sets shared report settings just before opening the view
                ' and puts several of them back right after it closes.
                If Not bUseReportView Then
                    qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
                Else
                    ' Stops the report view from rebuilding salPage; it is set back to True in the
                    ' final cleanup.
                    bmAllowFormListViewToRebuildSalPage = False
                    imRVWidthReportNumber = 10
                    bmAllowPBarToCancel = True
                    smReportViewBigTitle = "Record Listing"
                    ' One letter per base column, 12 in all.
                    smPopulateExcelWithColorColumnFormats = "A,R,M,M,M,M,M,M,D,D,M,D"




                    qfunOpenAForm(FPBarForm, "REPORTVIEW")


                    smReportViewBigTitle = ""
                    imRVWidthReportNumber = 1
                    bmCancelPBar = False
                End If
            Finally
                bmReportPrinter = bm
                bmLandscape = bl
            End Try

        Catch ex As Exception
            ' Shows the error text and the full exception in a message box instead of passing the
            ' error on.
            Dim s As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qsubOK(s & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try

        ' Cleanup runs after success, cancel or error, so the next report starts from empty shared
        ' lists.
        bmAllowPBarToCancel = False
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""
        bmAllowFormListViewToRebuildSalPage = True
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ' A value of l + 1 is one past the row total, which completes the bar.
        qsubPBar(l + 1, 0, " ")
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = MLVText & ""
        salPage = New ArrayList
    End Sub
#End Region

    Dim bUseReportView As Boolean

    ''' <summary>
    ''' Passed as the report totals setting; iAmScheduleTotalLines is the number of MLV entries
    ''' trimmed after the rows are built.
    ''' </summary>
    Dim sScheduleTotalLines As String
    Dim iAmScheduleTotalLines As Integer
    ''' <summary>
    ''' Cut-off month for the graph filter, used when RB9 is checked.
    ''' </summary>
    Dim sParAmortizeThruDate As String
    ''' <summary>
    ''' Above 1, the graph's second value heading is the full column 3 heading instead of a short
    ''' date plus " Inc/Exp".
    ''' </summary>
    Dim iSecondPeriodMonths As Integer

    ''' <summary>
    ''' Graph data is built only while alGraph is empty, and only for VALREREL choices 13, 40 and 44. For
    ''' any other choice the graph screen opens with whatever alGraph already holds.
    ''' </summary>
    Private Sub psubF11()
        Me.Cursor = Cursors.WaitCursor
        Dim k As Integer = 0

        psubInitializealProgressBar()

        ' Set again after the data is built.
        ModListView.imGraphInputLV2Highlight = 4


        ' A non-empty alGraph is reused as is, because the routine restores it after the graph
        ' screen closes.
        If alGraph.Count = 0 Then
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)

            Dim sGheader As String = ""
            Select Case smVALRERELChoice
                Case "13", "40", "44"

                    ' The header line is "C", cmChar, 17 backslash-separated grouping titles, then
                    ' "Desc" and "Count", then 8 value titles, each after a cmChar. Record lines
                    ' use the same layout, so field positions line up.
                    sGheader = "C" & cmChar & "Maturity Month"
                    sGheader = sGheader & "\" & "Begin Month"
                    sGheader = sGheader & "\" & "PD  Premium or Discount code"

                    ' The flag only relabels the six GL titles and the RH title; record lines
                    ' still fill those positions.
                    If Not bmVALREREL53IsActive Then
                        sGheader = sGheader & "\" & "GL Income Account"
                        sGheader = sGheader & "\" & "GL Expense Account"
                        sGheader = sGheader & "\" & "Net Income/Expense"
                        sGheader = sGheader & "\" & "GL Liability Account"
                        sGheader = sGheader & "\" & "GL Asset Account"
                        sGheader = sGheader & "\" & "Net Liability/Asset"
                    Else
                        sGheader = sGheader & "\" & "N/A - General ledger module Income Account"
                        sGheader = sGheader & "\" & "N/A - General ledger module Expense Account"
                        sGheader = sGheader & "\" & "N/A - General ledger module Net Income/Expense"
                        sGheader = sGheader & "\" & "N/A - General ledger module Liability Account"
                        sGheader = sGheader & "\" & "N/A - General ledger module Asset Account"
                        sGheader = sGheader & "\" & "N/A - General ledger module Net Liability/Asset"
                    End If

                    sGheader = sGheader & "\" & "ID Record"
                    sGheader = sGheader & "\" & "Coupon Rate"
                    sGheader = sGheader & "\" & "Effective (EIR) Rate"
                    sGheader = sGheader & "\" & "Coupon Rate, rounded .25"
                    sGheader = sGheader & "\" & "Effective (EIR) Rate, rounded .25"


                    If Not bmVALREREL53IsActive Then
                        sGheader = sGheader & "\" & "RH-Row Headger Group"
                    Else
                        sGheader = sGheader & "\" & "N/A - General ledger module RH Group"

                    End If


                    sGheader = sGheader & "\" & "Group"
                    sGheader = sGheader & "\" & "Maturity year"
                    sGheader = sGheader & cmChar & "Desc" & cmChar & "Count"
                    sGheader = sGheader & cmChar & ListView1.Columns(2).Text '1 loan count
                    ' Takes the first six characters of the column 3 heading; a heading shorter
                    ' than that throws.
                    Dim sAmortizeThruDate As String = ListView1.Columns(3).Text.Substring(0, 6)
                    If iSecondPeriodMonths > 1 Then
                        sGheader = sGheader & cmChar & ListView1.Columns(3).Text '2 0 inc/exp"
                    Else
                        sGheader = sGheader & cmChar & sAmortizeThruDate & " Inc/Exp" '2 0 inc/exp"
                    End If
                    sGheader = sGheader & cmChar & sAmortizeThruDate & " Accumulated" '3 "006 accumulated"
                    sGheader = sGheader & cmChar & sAmortizeThruDate & saFName(26) '4 "006 cost basis"
                    sGheader = sGheader & cmChar & ListView1.Columns(6).Text '5 "006 accumulated"
                    sGheader = sGheader & cmChar & sAmortizeThruDate & "CostBasis" '5 "006 accumulated"
                    sGheader = sGheader & cmChar & "$Weighted Coupon Rate" '6 "006 cost basis"
                    sGheader = sGheader & cmChar & "$Weighted EIR" '6 "006 cost basis"


                    alGraph.Add(sGheader)

                    ' dTotal(1) to dTotal(8) add up the eight value columns; index 0 is never
                    ' used.
                    Dim dTotal(8) As Double

                    For imRec = 0 To almRecords.Count - 1
                        Dim sGrecord As String = ""
                        ' Single-pass loop, so Exit For below skips just this record.
                        For kk = 1 To 1
                            '=========================================
                            'GO THROUGH RECORDS
                            '=========================================

                            If (imRec + 1) Mod 50 = 0 Then
                                psubmodLVUpdatePbar(2, "", imRec, 1)
                            End If
                            modUnpack(almRecords(imRec))
                            ' With RB9 checked, a record whose samRecord(3) month comes after
                            ' sParAmortizeThruDate is left out. Both are compared as YYMM values.
                            If RB9.Checked AndAlso modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                                '' this line is to amortize the balance thru this date
                                Exit For
                            End If



                            ' "1" marks a detail line, next to the "C" header and the "T" totals
                            ' line.
                            sGrecord = "1"


                            ' The key date is samRecord(31) when non-blank, else samRecord(43)
                            ' when non-blank, else samRecord(22).
                            Dim sTest As String = samRecord(22)
                            If Trim(samRecord(43)) <> "" Then
                                sTest = samRecord(43)
                            End If
                            '' key first
                            If Trim(samRecord(31)) <> "" Then
                                sTest = Trim(samRecord(31))
                            End If
                            Dim sKey As String = sTest
                            '' USE NEXT PMT DATE HERE
                            If sTest <> "" Then
                                ' Reorders a date laid out like "06/15/2031" into "2031-06 "
                                ' followed by modFunGetAlphaMonth's text. It needs at least 10
                                ' characters.
                                sTest = sTest.Substring(6, 4) & "-" & sTest.Substring(0, 2) & " " & modFunGetAlphaMonth(sTest)
                            Else
                                sTest = "<blank value>"
                            End If
                            sGrecord = sGrecord & cmChar & sTest
                            sTest = samRecord(3)
                            If sTest <> "" Then
                                sTest = sTest.Substring(6, 4) & "-" & sTest.Substring(0, 2) & " " & modFunGetAlphaMonth(sTest)
                            Else
                                sTest = "<blank value>"
                            End If
                            sGrecord = sGrecord & "\" & sTest '' as of date here


                            ' For "D" records samRecord(9) and samRecord(10) go into the income
                            ' and liability positions; otherwise they go into expense and asset.
                            ' The unused position gets "SKIP".
                            sGrecord = sGrecord & "\" & UCase(samRecord(6))
                            If UCase(samRecord(6)) = "D" Then
                                sGrecord = sGrecord & "\" & samRecord(9)  ''6 0inc/exp"
                                sGrecord = sGrecord & "\" & "SKIP"
                                sGrecord = sGrecord & "\" & "Net Income"
                                sGrecord = sGrecord & "\" & samRecord(10)  ''4 "006 accumulated"
                                sGrecord = sGrecord & "\" & "SKIP"
                                sGrecord = sGrecord & "\" & "Net Liability"
                            Else
                                sGrecord = sGrecord & "\" & "SKIP"
                                sGrecord = sGrecord & "\" & samRecord(9)  ''2 0inc/exp"
                                sGrecord = sGrecord & "\" & "Net Expense"
                                sGrecord = sGrecord & "\" & "SKIP"
                                sGrecord = sGrecord & "\" & samRecord(10)  ''2 "006 cost basis"
                                sGrecord = sGrecord & "\" & "Net Asset"
                            End If
                            sGrecord = sGrecord & "\" & samRecord(30) '' premium discount code
                            sGrecord = sGrecord & "\" & samRecord(1) '' ID record
                            sGrecord = sGrecord & "\" & samRecord(16) '' coupon rate actual
                            sGrecord = sGrecord & "\" '' coupon rate actual rounded second call
                            sGrecord = sGrecord & "\" '' rate EIR
                            sGrecord = sGrecord & "\" & samRecord(32) '' coupon rate actual rounded second call
                            sGrecord = sGrecord & "\" & samRecord(41) '' Group
                            ' The year is characters 7 to 10 of the raw key date, before any
                            ' reformatting.
                            If sKey <> "" Then
                                sGrecord = sGrecord & "\" & sKey.Substring(6, 4) ''Year
                            Else
                                sGrecord = sGrecord & "\"
                            End If
                            sGrecord = sGrecord & cmChar '' desc
                            sGrecord = sGrecord & cmChar & "1" '' count

                            ' The sign is -1 for "D" records and flips the shown value columns
                            ' below.
                            Dim dEIRsign As Decimal = 1
                            If UCase(samRecord(6)) = "D" Then dEIRsign = -1

                            Dim iModLoc As Integer = 0
                            ' Maps each value column to a record field: 1→8, 2→24, 3→25, 4→26,
                            ' 5→42, 6→29, 7→1, 8→16.
                            For imT = 1 To UBound(dTotal)
                                Dim bmShowMe As Boolean = True
                                Select Case imT
                                    Case 1
                                        iModLoc = 8 ''003 0inc/exp"
                                    Case 2
                                        iModLoc = 24 ''2 0 inc/exp"
                                    Case 3
                                        iModLoc = 25 ''3 "006 accumulated"
                                    Case 4
                                        iModLoc = 26 ''4 "006 cost basis"
                                    Case 5
                                        iModLoc = 42
                                        bmShowMe = False ''5 "006 accumulated"
                                    Case 6
                                        iModLoc = 29
                                    Case 7
                                        iModLoc = 1
                                        bmShowMe = False
                                    Case 8
                                        iModLoc = 16
                                        bmShowMe = False
                                End Select
                                Select Case imT
                                    ' Columns 7 and 8 are appended and summed without formatting
                                    ' or sign. The others all appear, signed when bmShowMe is set
                                    ' (columns 1 to 4 and 6). For example, a "D" record with
                                    ' samRecord(24) "250.5" shows "-250.50" and adds -250.5.
                                    Case 7, 8
                                        sGrecord = sGrecord & cmChar & samRecord(iModLoc)
                                        dTotal(imT) += samRecord(iModLoc)
                                    Case Else
                                        If bmShowMe Then
                                            sGrecord = sGrecord & cmChar & Format(CDec(samRecord(iModLoc)) * dEIRsign, "#,##0.00")
                                            dTotal(imT) += CDec(samRecord(iModLoc)) * dEIRsign
                                        Else
                                            sGrecord = sGrecord & cmChar & Format(CDec(samRecord(iModLoc)), "#,##0.00")
                                            dTotal(imT) += CDec(samRecord(iModLoc))
                                        End If
                                End Select
                            Next imT
                            alGraph.Add(sGrecord)
                        Next kk
                    Next imRec
                    ' The totals line starts with "T", then two empty fields, then the number of
                    ' records graphed.
                    sGheader = "T" & cmChar & cmChar & cmChar & (alGraph.Count - 1)
                    For imC = 1 To UBound(dTotal)
                        Select Case imC
                            Case 7, 8
                                ' Totals for columns 7 and 8 keep five decimals; the others use
                                ' two with thousands separators.
                                sGheader = sGheader & cmChar & Format(dTotal(imC), "#0.00000")
                            Case Else
                                sGheader = sGheader & cmChar & Format(dTotal(imC), "#,##0.00")
                        End Select

                    Next imC
                    alGraph.Add(sGheader)
                    ModListView.imGraphInputLV2Highlight = 4
                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)
                Case Else
            End Select

        End If
        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)

        ' A copy is taken before the graph screen opens so alGraph can be put back afterwards.
        Dim alGraphBack As New ArrayList
        alGraphBack.AddRange(alGraph)
        ' These flags select the graph screen's mode and are reversed in Finally.
        bmGraphIsTHRIFTYPstuff = False
        bmGraphisFASBBondsLoans = True
        bmGraphCountIsZero = False
        Dim fG As System.Windows.Forms.Form = New FormGraphInput
        Try

            fG.ShowDialog(Me)

        Catch ex As Exception
            Dim iG As Integer = alGraph.Count
            Dim sg As String = ex.ToString & smFeed
        Finally
            fG.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            bmGraphisFASBBondsLoans = False
            bmGraphIsTHRIFTYPstuff = True
            Try

                ' alGraph becomes a new list holding the saved entries, so any change the graph
                ' screen made is dropped and the next call skips the rebuild.
                alGraph = New ArrayList
                alGraph.AddRange(alGraphBack)

            Catch
                LabelF6.Visible = False
            End Try
            smHelpDescription = ""
            imError = 0
        End Try

        ' Progress-bar teardown errors are ignored.
        Try
            psubmodLVUpdatePbar(3, "", 0, 0)
            alProgressBar = New ArrayList
        Catch

        End Try
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

#Region "psub F8 copy list view"
    Private Sub psubCopyListView()
        Me.Cursor = Cursors.WaitCursor
        ' The prompt text is replaced by the result message before it is shown.
        Dim ss As String = "The report can be copied in its current format or columns and rows can be switched." & smFeed
        ss = ss & smFeed
        ss = ss & "Yes = Current format" & smFeed
        ss = ss & "No  = Switch columns and rows" & smFeed
        ss = ss & smFeed
        ' sC is fixed to "Y", so the current-format copy runs and the switch path is not reached.
        Dim sC As String = "Y"
        Me.Refresh()
        If sC <> "C" Then
            qsubDoing(True, "Copying schedule")
            Me.Cursor = Cursors.WaitCursor
            salPage = New ArrayList
            If sC = "Y" Then
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                salPage = modfunListViewCopySwitch(ListView1, 2, False)
            End If
            ' Lists of more than 30 rows set bLVwasCopied.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If
            Try


                ' The page list is saved to the copy file first, and the clipboard is then filled
                ' from that same file, so both hold the same data.
                modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)
                ' The reported count is the number of lines in salPage.
                Dim imLines As Integer = salPage.Count
                ss = imLines & modfunPlural(imLines, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                ss = ss & modDocfunHowToPaste()
                ss = ss & smFeed
                ss = ss & "The same data was also saved in this tab delimited file:" & smFeed
                ss = ss & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                ss = ss & smFeed
                ss = ss & smFeed

                qsubOK(ss & qfunPadForBiggerMsgBox(100), "Copy complete")

            Catch ex As Exception
                Dim s As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubOK(s & qfunPadForBiggerMsgBox(100), "An error occurred")

            End Try
            qsubDoing(False, "")
        End If
        ' Emptied so the copied lines do not stay in the shared page list.
        salPage = New ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
#End Region

End Class
