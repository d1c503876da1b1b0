' Handles three jobs for the loan screen: a row double-click that computes one record's payment
' stream and writes its schedule to Excel, a cash flow report built in an off-screen ListView and
' exported to Excel, and a file import that reads the year and month from the file name and loads
' prior-month history. Each long job follows the same order: a Start routine resets shared state
' and assigns oThread, qsubPBarStartoThread takes the form and a caption, and a wrapper runs the
' work between qsubPBarBeginoThread and qsubPBarEndoThread. The jobs share alFASBErrors, whose
' entry 0 is a header line, and bmCancelPBar, which every job checks to stop early.
' sFileImportDate, set by the import, drives the report's month check and headings.
Imports System.IO
Imports System.Threading

Partial Public Class FormVALREREL141
    Inherits MasterForm

    ''' <summary>
    ''' Set by the import as "MM/01/YYYY" from the first six characters of the loan file name. The
    ''' cash flow report reads it for its month check, its headings and its month-by-month dates.
    ''' </summary>
    Private sFileImportDate As String
    ''' <summary>
    ''' Becomes True only when the prior history file exists and holds at least one line. While it
    ''' is False, the import asks the user whether to go on.
    ''' </summary>
    Private bWeHaveaPriorMonthMasterFile As Boolean  '2022.07.26

    ''' <summary>
    ''' A row's double-click: the record's pool schedule, written to the workbook by the Excel thread.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick

        ' Passed to the Excel routine as the schedule selector. Resetting it here makes every
        ' double-click start from schedule 0.
        iRetroViewWhichSchedule = 0
        If ListView1.Items.Count = 0 Then Exit Sub
        qsubGetListViewIndex(ListView1)
        Dim iindex As Integer
        ' alindex maps the list row to a record index; "No" (total rows) opens nothing.
        Try
            ' A "No" in any letter case marks a row with no record. A non-numeric entry makes CInt
            ' throw, and so does a qIndex outside alindex; the catch below turns either case into
            ' a quiet exit.
            If UCase(CStr(alindex(qIndex))) = "NO" Then Exit Sub
            iindex = CInt(alindex(qIndex))
        Catch ex As Exception
            Exit Sub
        End Try
        ' Keeps a stale alindex entry from reading past almRecords, which the import replaces with
        ' a new list.
        If iindex < 0 OrElse iindex >= almRecords.Count Then Exit Sub

        ' The stream routine gets a one-element list, so only the double-clicked record is
        ' computed.
        Dim alpaymentstream As New ArrayList
        alpaymentstream.Add(almRecords(iindex))
        ModFASBUSCLoans141.modfunFASBLoanPaymentStream141(sCalcDate, False, alpaymentstream, 0, smVALREREL502FileImportDate)
        ' Entry 0 of alFASBErrors is the header, so a count below 2 means the stream routine
        ' recorded no error.
        If alFASBErrors.Count < 2 Then
            ' oThread has to be assigned before qsubPBarStartoThread is called, because
            ' psubOpenExcelThreadStart is the work it runs.
            oThread = New Thread(AddressOf psubOpenExcelThreadStart)
            qsubPBarStartoThread(Me, "Populate Excel")
        Else
            Dim sMsg As String = smFeed
            ' The loop starts at 1 so the header entry is left out of the message.
            For i As Integer = 1 To alFASBErrors.Count - 1
                sMsg &= alFASBErrors(i) & smFeed
            Next
            qsubOK(sMsg, "Unable to produce schedule")
        End If
        ' Replaced with an empty list, without a header, so this record's messages do not carry
        ' into the next action.
        alFASBErrors = New ArrayList

    End Sub

    ''' <summary>
    ''' Runs on the worker thread. The catch sends exceptions to qsubThreadExError instead of
    ''' letting them escape the thread, which in .NET would end the process.
    ''' </summary>
    Private Sub psubOpenExcelThreadStart()
        Try

            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubOpenExcelThread()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        imError = 0

    End Sub
    Private Sub psubOpenExcelThread()

        ModListView.bmAllowPBarToCancel = True

        ModExcelFormulas.modExcelVALREREL141(samRecord, "No Par or Principal", iRetroViewWhichSchedule, smVALREREL502FileImportDate, sCalcDate)
        Dim alReportViewKeys As New ArrayList

        qsubPBar((UBound(dRetroArray) + 11), 0, " ")
        ModListView.bmAllowPBarToCancel = False

    End Sub
    Private Sub LabelF8_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF8.VisibleChanged
        ' As on the sibling screens: the menus that report on or copy this screen are enabled only
        ' while LabelF8 is visible (after a calculation). Each menu system holds only its own items.
        For Each mi As MenuItem In New MenuItem() {mmenuF8, mMenuF2, mmenucash}
            If mi IsNot Nothing Then mi.Enabled = LabelF8.Visible
        Next
        For Each tsmi As ToolStripMenuItem In New ToolStripMenuItem() {menuReportsThisScreen, menuReportsReportList, menuCashFlow, menuFileCopy}
            If tsmi IsNot Nothing Then tsmi.Enabled = LabelF8.Visible
        Next
    End Sub

    Private Sub CashFlowReport_click(sender As Object, e As EventArgs)

        ' Only year and month are compared. For example, 03/01/2024 and 03/31/2024 agree, but a
        ' calculation date in April stops the report.
        If modDateYYMM(sFileImportDate) <> modDateYYMM(sCalcDate) Then

            Dim FEED As String = smFeed
            FEED &= "Calendar Calculation month must equal File Import month."
            qsubOK(FEED, "Months do not agree")
            Exit Sub

        End If

        Dim ExcelWorkbook As String = "BELTERA-PopulateExcel.xlsx"
        ExcelWorkbook = modfungetVALRERELUserFolderpath() + ExcelWorkbook

        ' When the busy check reports the target workbook as busy, the report is not started.
        If moddatafunIsFileBusy(ExcelWorkbook) = True Then
            bmCancelPBar = False
            Exit Sub
        End If

        psubCashFlowReportStartThread()

    End Sub

    Private Sub psubCashFlowReportStartThread()
        'This sets up the PBar. The real work is then done by subroutine psubCashFlowReportStep2Thread which in turn calls
        'the routine which puts together the report.

        alFASBErrors = New ArrayList
        ' Starts the error list with its header, so later checks can treat a count above 1 as an
        ' error.
        alFASBErrors.Add("Error:")
        smHelpDescription = ""
        alFormOptionArray = New ArrayList
        oThread = New Thread(AddressOf psubCashFlowReportStep2Thread)

        ' The bond key lists below are reset once qsubPBarStartoThread returns.
        qsubPBarStartoThread(Me, "Cash Flow Report")
        qsubPBarEndoThread()
        alVALREREL72ReportViewBondKeys = New ArrayList
        alVALREREL72ReportViewBondSamRecords = New ArrayList

    End Sub

    ''' <summary>
    ''' Same wrapper as the Excel one. On an exception it also sets bmCancelPBar to True, so later
    ''' checks of the flag stop.
    ''' </summary>
    Private Sub psubCashFlowReportStep2Thread()
        Try

            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubCashFlowReport()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0
    End Sub

    ''' <summary>
    ''' Builds a 13-column ListView that is never shown. It adds one row per included record, a
    ''' totals row, a 24-month pool cash flow table summed over all records, and three note rows,
    ''' then passes the whole list to modLVfunPopulateExcel. dWeightAve links the per-record loop to
    ''' the monthly table.
    ''' </summary>
    Private Sub psubCashFlowReport()

        qsubPBar(-1, almRecords.Count + 2, "Creating Cash Flow Report")

        Dim sIndexItemHeadingTitle As String = ""
        Try
            Dim lv As New ListView
            Dim lvi As ListViewItem
            With lv

                For igo = 0 To 12

                    Select Case igo
                        Case 0
                            sIndexItemHeadingTitle = "Remaining Terms as of " & modfunMonthYearDateShort(sFileImportDate)
                        Case 1
                            ' Column 1 takes its heading from column 8 of the on-screen list, so
                            ' the report follows whatever that column is titled.
                            sIndexItemHeadingTitle = ListView1.Columns.Item(8).Text
                        Case 2
                            sIndexItemHeadingTitle = "Original Pool"
                        Case 3
                            sIndexItemHeadingTitle = "Current Pool"
                        Case 4
                            sIndexItemHeadingTitle = "Pool Reduction"
                        Case 5
                            sIndexItemHeadingTitle = "Pool P&I"
                        Case 6
                            sIndexItemHeadingTitle = "Pool Term To Go"
                        Case 7
                            sIndexItemHeadingTitle = "CPR Balance"
                        Case 8
                            sIndexItemHeadingTitle = "CPR Term To Go"
                        Case 9
                            sIndexItemHeadingTitle = "G - I"
                        Case 10
                            sIndexItemHeadingTitle = "Earnings Rate"
                        Case 11
                            sIndexItemHeadingTitle = "CPR Rate"
                        Case 12
                            sIndexItemHeadingTitle = "IRR"
                    End Select

                    .Columns.Add(sIndexItemHeadingTitle)
                    lv.Columns(igo).TextAlign = HorizontalAlignment.Center

                Next
            End With

            Dim dOrigBal As Double = 0
            Dim dCurBal As Double = 0
            Dim dPoolReduction As Double = 0
            Dim dCPRBalance As Double = 0
            Dim dPITotal As Double = 0
            ' Rows 1 to 24 are months and row 0 is never filled. Column 1 sums principal, column 2
            ' sums interest, and column 4 sums the balances left after payment, across all
            ' records.
            Dim dWeightAve(24, 4) As Double
            ' Only indexes 1 to 3 are used. They hold the CPR-balance-weighted sums of the
            ' Earnings, CPR and IRR rates.
            Dim dTotals(3) As Double

            For igo = 0 To almRecords.Count - 1

                ' Progress and the cancel check run every fifth record. A cancel therefore takes
                ' effect at records 5, 10, 15 and so on, and it exits before anything is exported.
                If (igo + 1) Mod 5 = 0 Then
                    qsubPBar(igo + 1, 0, " ")
                    If bmCancelPBar = True Then
                        Exit Sub
                    End If
                End If
                Dim dOrigPool As Double = 0
                Dim dGminusI As Double = 0
                Dim dCount As Double = 0
                Dim dCPRTermToGo As Double = 0
                Dim dCPRPmt As Double = 0
                Dim dOrigPrincipal As Double = 0
                Dim dCurBalance As Double = 0

                modUnpack(almRecords(igo))

                ' Only records with an empty field 36 get a row. The closing note describes the
                ' excluded records as those with an Early Payoff Date.
                If samRecord(36) = "" Then

                    lvi = pfunLVNewWHITEFiller(samRecord(30))

                    With lvi
                        .SubItems.Add((modfunMonthYearDateShort(samRecord(3))))
                        ' Field 1 is used as an annual percentage rate, not a principal. Dividing
                        ' by 1200 gives the monthly rate, and dividing by 100 gives the Earnings
                        ' Rate column.
                        dOrigPrincipal = samRecord(1)
                        .SubItems.Add(samRecord(38))
                        dOrigPool = samRecord(38)
                        dOrigBal += dOrigPool
                        .SubItems.Add(samRecord(46))
                        dCurBalance = samRecord(46)
                        dCurBal += dCurBalance
                        ' This is the pool reduction, original pool minus current pool. For
                        ' example, 100,000 and 92,000 give 8,000.00 in the Pool Reduction column.
                        dGminusI = (samRecord(38) - samRecord(46))
                        dPoolReduction += dGminusI
                        .SubItems.Add(Format(dGminusI, "#,##0.00"))

                        dCPRTermToGo = CDbl(samRecord(70))
                        dCPRPmt = samRecord(69)
                        ' When a term is given but no payment, the code computes a level payment
                        ' on the current balance. For example, 10,000 at 6% gives a monthly rate
                        ' of 0.005 over 12 months, so Pmt returns about -860.66, which is negated
                        ' to 860.66.
                        If dCPRTermToGo > 0 And dCPRPmt = 0 Then
                            dCPRPmt = Pmt(dOrigPrincipal / 1200, dCPRTermToGo, dCurBalance, 0, DueDate.EndOfPeriod)
                            dCPRPmt = Math.Round(dCPRPmt * -1, 2)
                        End If
                        If dCPRTermToGo = 0 And dCPRPmt <> 0 Then
                            If dCPRPmt > 0 Then
                                Try
                                    dCPRTermToGo = modfunFASBCalculateRemainingTerm(dCurBalance, dOrigPrincipal, dCPRPmt, "12", "360")
                                    dCount = Math.Round(dCount, 0)
                                    If dCPRTermToGo < 0 Then
                                        dCPRTermToGo = 0
                                    End If
                                Catch BlewOut As Exception
                                    dCPRPmt = 0
                                End Try
                            End If
                        End If
                        dPITotal += dCPRPmt
                        .SubItems.Add((Format(dCPRPmt, "#,##0.00")))
                        .SubItems.Add(Format(dCPRTermToGo, "#0"))
                        .SubItems.Add(samRecord(19))
                        dCPRBalance += samRecord(19)
                        .SubItems.Add(samRecord(28))
                        Dim dDiff As Double = dCPRTermToGo - samRecord(28)
                        .SubItems.Add(Format(dDiff, "#0"))
                        ' Rates are stored as percent numbers. Dividing by 100 with a % format
                        ' shows 6.25 as "6.25000%".
                        .SubItems.Add(Format(samRecord(1) / 100, "#0.00000%"))
                        .SubItems.Add(Format(samRecord(48) / 100, "#0.00000%"))
                        .SubItems.Add(Format(samRecord(16) / 100, "#0.00000%"))
                        ' Each rate is weighted by the record's CPR balance (field 19) and later
                        ' divided by the total. For example, 1,000 at 5 and 3,000 at 7 give (5,000
                        ' + 21,000) / 4,000 = 6.5.
                        dTotals(1) += samRecord(19) * samRecord(1)
                        dTotals(2) += samRecord(19) * samRecord(48)
                        dTotals(3) += samRecord(19) * samRecord(16)
                        'New CF Rpt: 

                        Dim iCount2 As Integer = 0
                        ' A record is amortized only when its payment, balance and term are all
                        ' positive. It runs for at most 24 months, whatever its term, and stops
                        ' early once a month repays no principal.
                        If dCPRPmt > 0 And dCurBalance > 0 And dCPRTermToGo > 0 Then
                            iCount2 = 1

                            Do

                                Try
                                    'Expand the CPR balance in terms of Pool months:
                                    Dim dCPRInt As Double = Format(dCurBalance * (dOrigPrincipal / 1200), "#,##0.00")
                                    Dim dCPRPrinRepayment As Double = Math.Round(dCPRPmt - dCPRInt, 2)
                                    ' In the last month, principal is capped at the balance, so
                                    ' the balance reaches exactly zero. The next month then has a
                                    ' zero principal and ends the loop.
                                    If dCPRPrinRepayment > dCurBalance Then
                                        dCPRPrinRepayment = dCurBalance
                                    End If

                                    dCPRPrinRepayment = Math.Round(dCPRPrinRepayment, 2)
                                    dCPRInt = Math.Round(dCPRInt, 2)
                                    dCurBalance -= Math.Round(dCPRPrinRepayment, 2)
                                    dCurBalance = Math.Round(dCurBalance, 2)
                                    dWeightAve(iCount2, 1) += Math.Round(dCPRPrinRepayment, 2)
                                    dWeightAve(iCount2, 2) += Math.Round(dCPRInt, 2)
                                    dWeightAve(iCount2, 3) = Math.Round(dCPRPrinRepayment + dCPRInt, 2)
                                    If dCPRPrinRepayment > 0 Then
                                        ' Only months that repaid principal add to the Pool
                                        ' Balances column. The month with zero principal exits
                                        ' before anything is added.
                                        dWeightAve(iCount2, 4) += dCurBalance
                                    Else
                                        Exit Do
                                    End If
                                Catch ex As Exception
                                End Try
                                ' If a month throws, the empty catch above skips that month's sums
                                ' and the loop moves on to the next month.
                                iCount2 = iCount2 + 1
                            Loop Until iCount2 > 24

                        End If

                    End With

                    Call ModInvokeDelegates.ModInvokeListViewAddItem(lv, pfunLVBlue(lvi, 0, "0", False))

                End If

            Next igo

            'Average the Totals: 
            If dCPRBalance <> 0 Then
                dTotals(1) = dTotals(1) / dCPRBalance
                dTotals(2) = dTotals(2) / dCPRBalance
                dTotals(3) = dTotals(3) / dCPRBalance
            End If
            lvi = pfunLVNewWHITEFiller("Totals.  $Weighted rates use CPR Balance")
            lvi.BackColor = ModColorST3

            With lvi
                .SubItems.Add("")
                .SubItems.Add(Format(dOrigBal, "#,###.00"))
                .SubItems.Add(Format(dCurBal, "#,###.00"))
                .SubItems.Add(Format(dPoolReduction, "#,###.00"))
                .SubItems.Add(Format(dPITotal, "#,###.00"))
                .SubItems.Add("")
                .SubItems.Add(Format(dCPRBalance, "#,###.00"))
                .SubItems.Add("")
                .SubItems.Add("")
                ' These are the averaged rates divided by 100 and written without a % sign, for
                ' example 6.5 becomes "0.06500". The last three codes in sFormatString are %, one
                ' for each of these columns.
                .SubItems.Add(Format(dTotals(1) / 100, "#0.00000"))
                .SubItems.Add(Format(dTotals(2) / 100, "#0.00000"))
                .SubItems.Add(Format(dTotals(3) / 100, "#0.00000"))
            End With

            Call ModInvokeDelegates.ModInvokeListViewAddItem(lv, pfunLVBlue(lvi, 3, "3", False))
            lvi = pfunLVNewWHITEFiller("")
            Call ModInvokeDelegates.ModInvokeListViewAddItem(lv, pfunLVBlue(lvi, 0, "0", False))

            lvi = pfunLVNewWHITEFiller("Pool Cash Flow @ Earnings Rate as of " & modfunMonthYearDateShort(sFileImportDate))
            lvi.BackColor = ModColorST3

            With lvi                'insert the Pool Title: 
                .SubItems.Add("Principal")
                .SubItems.Add("Interest")
                .SubItems.Add("P + I")
                .SubItems.Add("Pool Balances")
                .SubItems.Add("Running Cash")
            End With

            Call ModInvokeDelegates.ModInvokeListViewAddItem(lv, pfunLVBlue(lvi, 3, "3", False))
            Dim dFileDate As Date = modGetDate(sFileImportDate, True)
            ' These totals are reused for the monthly table: dOrigBal sums principal, dCurBal sums
            ' interest, and dPoolReduction sums P + I.
            dOrigBal = 0
            dCurBal = 0
            dPoolReduction = 0
            Dim dRunningCash As Double = 0

            For igo = 1 To 24


                ' The date is stepped before the first row, so row 1 is already one step past the
                ' import month.
                dFileDate = modAddTime(dFileDate, 1, 1)

                lvi = pfunLVNewWHITEFiller(igo & "   " & modfunMonthYearDateShort(ChangeDateToMDY(dFileDate)))

                With lvi
                    dWeightAve(igo, 1) = Math.Round(dWeightAve(igo, 1), 2)
                    .SubItems.Add(Format(dWeightAve(igo, 1), "#,##0.00"))
                    dOrigBal += Math.Round(dWeightAve(igo, 1), 2)

                    dWeightAve(igo, 2) = Math.Round(dWeightAve(igo, 2), 2)
                    ' Running cash is cumulative principal plus interest. Two months of 860.66
                    ' show 860.66 and then 1,721.32.
                    dRunningCash += Math.Round(dWeightAve(igo, 1), 2) + Math.Round(dWeightAve(igo, 2), 2)
                    Dim sdum1 As String = Format(dWeightAve(igo, 2), "#,##0.00")
                    .SubItems.Add(sdum1)
                    dCurBal += Math.Round(dWeightAve(igo, 2), 2)
                    .SubItems.Add(Format(dWeightAve(igo, 1) + dWeightAve(igo, 2), "#,##0.00"))
                    dPoolReduction += (dWeightAve(igo, 1) + dWeightAve(igo, 2))
                    .SubItems.Add(Format(dWeightAve(igo, 4), "#,##0.00"))
                    .SubItems.Add(Format(dRunningCash, "#,##0.00"))

                End With

                Call ModInvokeDelegates.ModInvokeListViewAddItem(lv, pfunLVBlue(lvi, 0, "0", False))

            Next

            lvi = pfunLVNewWHITEFiller("Totals")
            lvi.BackColor = ModColorST3

            With lvi
                .SubItems.Add(Format(dOrigBal, "#,##0.00"))
                Dim sdum1 As String = Format(dCurBal, "#,##0.00")
                .SubItems.Add(sdum1)
                .SubItems.Add(Format(dOrigBal + dCurBal, "#,##0.00"))
            End With

            Call ModInvokeDelegates.ModInvokeListViewAddItem(lv, pfunLVBlue(lvi, 3, "3", False))

            sIndexItemHeadingTitle = "Each record was amortized for all months.  The above rows represent the sum of all individual records."
            lvi = pfunLVNewWHITEFiller(sIndexItemHeadingTitle)
            Call ModInvokeDelegates.ModInvokeListViewAddItem(lv, pfunLVBlue(lvi, 0, "0", False))
            sIndexItemHeadingTitle = "Records having an Early Payoff Date were excluded from this report."
            lvi = pfunLVNewWHITEFiller(sIndexItemHeadingTitle)
            Call ModInvokeDelegates.ModInvokeListViewAddItem(lv, pfunLVBlue(lvi, 0, "0", False))
            sIndexItemHeadingTitle = "This report's accuracy is dependent upon import file Pool values being current."
            lvi = pfunLVNewWHITEFiller(sIndexItemHeadingTitle)
            Call ModInvokeDelegates.ModInvokeListViewAddItem(lv, pfunLVBlue(lvi, 0, "0", False))

            ' There is one code per report column, in column order, 13 in all to match the 13
            ' headings.
            Dim sFormatString As String = "A,A,M,M,M,M,N,M,N,N,%,%,%"
            smPopulateExcelWithColorColumnFormats = ""

            Dim msg As String = modLVfunPopulateExcel(Me, samCompanies(0, 15), lv, True, 0, 0, sFormatString, lblDark)

            If msg = "" Then
            End If

        Catch ex As Exception
            ' This catch reports the error itself, so exceptions from building the report do not
            ' reach the wrapper's qsubThreadExError.
            Dim msgtxt As String = "Unable to produce Cash Flow Report." & smFeed
            msgtxt &= ex.ToString
            qsubOK(msgtxt, "Could not generate report")
        End Try

    End Sub

    ''' <summary>
    ''' Clears the list, text box and file name label before the worker starts, so a failed import
    ''' does not leave the previous file's rows on screen.
    ''' </summary>
    Private Sub psubImportAFileStartThread()

        alFASBErrors = New ArrayList
        alFASBErrors.Add("Error:")
        ListView1.Items.Clear()
        RTB2.Text = ""
        LabelFileName.Text = ""
        smHelpDescription = ""
        alFormOptionArray = New ArrayList
        oThread = New Thread(AddressOf psubImportAFileStep2Thread)

        qsubPBarStartoThread(Me, "Import a file")

        alVALREREL72ReportViewBondKeys = New ArrayList
        alVALREREL72ReportViewBondSamRecords = New ArrayList

    End Sub
    Private Sub psubImportAFileStep2Thread()
        Try

            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False

            psubImportAFileStep3Thread()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0

    End Sub

    Private Sub psubImportAFileStep3Thread()
        Try

            Dim iCountFiles As Integer = 0
            ' The loop runs only once. It exists so that each Exit For can skip the remaining
            ' steps and still reach the imError reset at the end.
            For iCountFiles = 1 To 1

                ' Only the text before the first dot is kept, so "202403Loans.v2.xlsx" yields
                ' "202403Loans".
                ' The platform's separator first: the file dialog gives a path of its own kind.
                Dim sSplitSelectedFiles() As String = Split(System.IO.Path.GetFileName(sExcelReportFileNameOpened), "\", -1, CompareMethod.Text)
                ' Keeps the segment after the last backslash, which is the bare file name.
                sLoanFileNameOnly = sSplitSelectedFiles(UBound(sSplitSelectedFiles))
                sSplitSelectedFiles = Split(sLoanFileNameOnly, ".", -1, CompareMethod.Text)
                sLoanFileNameOnly = sSplitSelectedFiles(0)


                ' Returns the rows taken from the import file and records any row errors in
                ' alFASBErrors.
                alPastedArray = modfunVALREREL141ModifyImportFile(sExcelReportFileNameOpened, alPastedArray, Me, sLoanFileNameOnly)

                ' The error list always starts with a header entry, so more than one entry means
                ' an error was recorded: the rows in error are shown and the import goes on, the
                ' stream leaving them out of the list.
                If alFASBErrors.Count > 1 Then
                    Dim sVerifyErrors As String = smFeed
                    For iError As Integer = 1 To alFASBErrors.Count - 1
                        sVerifyErrors &= alFASBErrors(iError) & smFeed
                    Next
                    qsubOK(sVerifyErrors, "Import errors")
                End If

                ' With no rows and no recorded errors, the import stops and the message is added
                ' to alFASBErrors.
                If alPastedArray.Count = 0 And alFASBErrors.Count < 2 Then
                    alFASBErrors.Add("No valid records detected in import file")
                    Exit For
                End If

                If bmCancelPBar = True Then
                    Exit For
                End If

                ' Resets the list to its header. Because of this, only the cancel flag can make
                ' the check below exit the loop.
                alFASBErrors = New ArrayList
                alFASBErrors.Add("Error:")
                Dim alPRAllLines As New ArrayList

                Dim alSelectedFilesList As New ArrayList

                If alFASBErrors.Count > 1 OrElse bmCancelPBar = True Then
                    Exit For
                End If

                bWeHaveaPriorMonthMasterFile = False   '2022.07.26
                alFASBErrors = New ArrayList
                ' The new header labels any later entries as prior-month reading errors.
                alFASBErrors.Add("Error with reading prior month Master file:")
                ' The loan file name must begin with the year and month as YYYYMM, so
                ' "202403Loans" gives "03/01/2024". A shorter name throws, and the outer handler
                ' reports it and sets bmCancelPBar.
                sFileImportDate = sLoanFileNameOnly.Substring(4, 2) & "/01/" & sLoanFileNameOnly.Substring(0, 4)
                Dim PRmessage As String = ""
                ' The master file is named after the current file's name, so finding it means this
                ' month was already imported. Any answer other than "Y" cancels, and "N" is the
                ' default.
                Dim sPriorMonthMasterFileName As String = qfunGetWorkingFolder(smProgram) & "\" & smVALREREL310ExcelMasterFilesFolder & "\" & "Master" & sLoanFileNameOnly & ".txt"
                If File.Exists(sPriorMonthMasterFileName) = True Then
                    'THIS WOULD MEAN THAT THE CURRENT LOADED MONTH'S FILE ALREADY EXISTS. IF WE CONTINUE THEN THE MASTER FILE IS REWRITTEN.
                    PRmessage = smFeed
                    PRmessage &= cmRed & "Caution:" & smFeed
                    PRmessage &= "It appears this File has already been imported." & smFeed
                    PRmessage &= "     A Master File containing History postings already exists for: " & modfunMonthYearDate(sFileImportDate) & smFeed
                    PRmessage &= "If you continue, the existing Master File will be replaced with current month postings." & smFeed
                    PRmessage &= smFeed
                    PRmessage &= "Do you want to continue and overwrite the existing Master File?  Y/N" & smFeed
                    PRmessage &= smFeed
                    PRmessage &= smFeed
                    PRmessage &= smFeed
                    PRmessage &= smFeed
                    Dim response As String = qfunMsgBox(PRmessage & qfunPadForBiggerMsgBox(400), "File has already been imported", "YN", "N", "")
                    Me.Refresh()
                    If response <> "Y" Then
                        bmCancelPBar = True
                        Exit For
                    End If
                End If
                Dim dPriorMonth As Date = modAddTime(sFileImportDate, -1, 1)

                ' almRecords is replaced with an empty list at this point, so the double-click and
                ' the report see no records until the list is filled again. The two history lists
                ' stay parallel, with entry i of one matching entry i of the other.
                almRecords = New ArrayList
                alHistoryIDPriorMonth = New ArrayList
                alHistoryAmountPriorMonth = New ArrayList
                Dim bDidItRunOK As Boolean = False
                Dim alPriorHistoriesArray As New ArrayList
                ' The history file name comes from smVALREREL584PriorHistoryMonthFileName and is
                ' not built from the import month.
                Dim sFolderForHistoryFiles As String = ModForm.qfunGetWorkingFolder(smProgram) & "\" & smVALREREL310ExcelMasterFilesFolder & "\" & smVALREREL584PriorHistoryMonthFileName
                If File.Exists(sFolderForHistoryFiles) Then
                    ModForm.qsubPBar(-1, 100, "Reading History File.  Please wait ....")
                    alPriorHistoriesArray = modDataFunReadAnyFile(sFolderForHistoryFiles, "Reading Histories")
                    If alPriorHistoriesArray.Count > 0 Then
                        Dim iCount As Integer = 0
                        For iCount = 0 To alPriorHistoriesArray.Count - 1

                            Try
                                ' Each line is split on smdot into an ID and an amount. A line
                                ' with fewer than two fields throws before either list gets an
                                ' entry, so the empty catch skips it and the lists stay parallel.
                                Dim sFileFieldArray() As String = Split(alPriorHistoriesArray.Item(iCount), smdot, -1, CompareMethod.Text)
                                Dim sAmount As String = sFileFieldArray(1)
                                alHistoryIDPriorMonth.Add(sFileFieldArray(0))
                                alHistoryAmountPriorMonth.Add(sAmount)
                            Catch ex As Exception

                            End Try

                        Next
                        ' Set once the file has any lines, even if every line was skipped above.
                        bWeHaveaPriorMonthMasterFile = True   '2022.07.26
                    Else
                        ' Marks a history file that exists but is empty. This picks the "contains
                        ' no records" wording in the prompt below.
                        bDidItRunOK = True
                    End If
                End If

                If bmCancelPBar = True Then    '2023.05.04
                    Exit For
                End If

                alPriorHistoriesArray = New ArrayList

                PRmessage = ""
                ' Warns that no usable prior-month history was found and asks whether to continue.
                ' The first-import and later-import cases are explained in the message text.
                If bWeHaveaPriorMonthMasterFile = False Then  '2022.07.26
                    If qfunTrialDemo() Then
                        PRmessage = smFeed
                        PRmessage &= "Demo note:" & smFeed
                        PRmessage &= "When the system is unable to find a file for the previous month against which comparisons can be made, the system will display a warning message." & smFeed
                        PRmessage &= smFeed
                        PRmessage &= "By design, this demo system does not contain a comparison file." & smFeed
                        PRmessage &= smFeed
                        PRmessage &= "When the next screen opens, please select ""Y"" to continue." & smFeed
                        PRmessage &= smFeed
                    End If
                    PRmessage = smFeed
                    If bDidItRunOK = True Then
                        PRmessage &= cmBold & cmRed & "File exists but contains no records" & smFeed
                        PRmessage &= "The system was unable to find any records in the prvious month's History File which are required in order to compare last month to this month and determine what postings have occurred." & smFeed
                        PRmessage &= "     File contains 0 records:" & smFeed
                    Else
                        PRmessage &= cmBold & cmRed & "Unable to find previous month History FIle" & smFeed
                        PRmessage &= "The system was unable to find a Master File for the previous month which is required in order to compare this month to last month to determine what postings have occurred." & smFeed
                        PRmessage &= "     Unable to find:" & smFeed
                    End If
                    PRmessage &= "     " & sFolderForHistoryFiles & smFeed
                    PRmessage &= smFeed
                    PRmessage &= cmBold & "1)  If this is the FIRST time or earliest date for which a file is being imported," & smFeed
                    PRmessage &= "         a History File for the previous month will not exist." & smFeed
                    PRmessage &= "         Select ""Y"" to continue." & smFeed
                    PRmessage &= "              The system will amortize records through the file date month beginning with each record's first payment dates.  The system will also create a History File for this month against which next month's import will be compared for changes." & smFeed
                    PRmessage &= smFeed
                    PRmessage &= cmBold & "2)  If this is NOT the first time a file is being imported," & smFeed
                    PRmessage &= "         then quite likely, something is wrong.  Perhaps the file being imported has an incorrect Description name.  Or something has happened to the folder where Master Files are stored.  Or something else.  Regardless of the reason, the problem must be rectified before proceeding." & smFeed
                    PRmessage &= "         Select ""N"" to cancel the process" & smFeed
                    ' The extra warning about incorrect comparison values appears only when the
                    ' history file is missing, not when it is empty.
                    If bDidItRunOK = False Then
                        PRmessage &= "         (not selecting ""N"" will create a History File most likely containing incorrect comparison values for next month)." & smFeed
                    End If
                    PRmessage &= smFeed
                    PRmessage &= "Y/N to continue with the import?" & smFeed
                    PRmessage &= smFeed
                    PRmessage &= smFeed
                    PRmessage &= smFeed

                    Dim response As String = qfunMsgBox(PRmessage & qfunPadForBiggerMsgBox(400), "Previous month Master File", "YN", "N", "")
                    Me.Refresh()
                    ' Any answer other than "Y" sets bmCancelPBar and ends the import. "N" is the
                    ' default.
                    If response <> "Y" Then
                        bmCancelPBar = True
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            ' Catches errors such as a file name shorter than six characters. It reports them and
            ' sets bmCancelPBar, so the import does not go on.
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0

    End Sub

End Class
