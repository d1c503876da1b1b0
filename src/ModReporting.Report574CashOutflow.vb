' Builds the cash outflow projection report, one call per report section, as cmChar-delimited rows
' added to salPage. Section 1 builds the month-by-month headers, Excel column formats and colors,
' and sizes every per-month accumulator. Section 3 spreads each detail record's smdot-separated
' month groups into daTotals and into the module-level month totals. Sections 4 to 10 emit group,
' subtotal and total rows from the same daTotals layout. Section 10 also appends footer notes and
' a per-month graph table with a recap row. The module fields are reset only in section 1, so
' section 1 must run before any other section of the same report.
Imports RENLAVO.ModListView
Imports RENLAVO.moddata

Partial Module ModReporting
    ''' <summary>
    ''' Set True when a detail record's begin date falls after the last report month; reset to False
    ''' in section 1.
    ''' </summary>
    Private bTrueOrFalse As Boolean
    ''' <summary>
    ''' Per month, indexed from 0: (m,1) sums cash out and (m,2) sums running totals, fed only by
    ''' detail rows (section 3).
    ''' </summary>
    Private dMoreTotals(,) As Double
    ''' <summary>
    ''' Per month, the sum over detail records of the third field in each month group of
    ''' samRecord(13).
    ''' </summary>
    Private dBalanceTotals() As Double
    ''' <summary>
    ''' Per month, the sum over detail records of the fourth field in each month group.
    ''' </summary>
    Private dNewParThisMonthTotals() As Double
    ''' <summary>
    ''' Per-month sums of the reductions column (daTotals column counter-2) over detail rows; read
    ''' back when the graph table is built in section 10.
    ''' </summary>
    Private dGraphMonthlyReductionsToPar() As Double
    ''' <summary>
    ''' Per-month sums of the interest column (daTotals column counter-1) over detail rows.
    ''' </summary>
    Private dGraphMonthlyCashInterestOut() As Double

    ''' <summary>
    ''' isection chooses the work: 1 sets up headers, 3 handles a detail record, 4 to 9 handle group
    ''' breaks and subtotals, and 10 handles grand totals; every section above 2 then shares the
    ''' row-building code after the Select.
    ''' </summary>
    Private Sub psubVALREREL574CASHOUTFLOWREPORT(ByVal isection As Integer)
        Dim icounter As Integer
        Dim sT1 As String = ""
        Dim z As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Select Case isection
            Case 1
                bTrueOrFalse = False
                dVariable1 = 0
                dvariable2 = 0
                svariable1 = ""
                ReDim daTotals(10, 8)
                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList
                MLVText = modfunUSCname(ModDocVALREREL.smUSCchoice) & smFeed
                If sReportTitleLine2 <> "" Then
                    MLVText = MLVText & sReportTitleLine2 & smFeed
                End If

                ' sReportTitleLine must hold three smdot-separated parts: title, starting YYMM and
                ' month count. With fewer parts, indexing RDArray fails.
                Dim RDArray() As String = Split(sReportTitleLine, smdot, -1, CompareMethod.Text)
                sReportTitleLine = RDArray(0)
                Dim sensitiveYYMM As String = RDArray(1)
                svariable1 = sensitiveYYMM
                ' dVariable1 is the month count from here on. It sizes every month array and
                ' bounds every month loop, and CInt fails if the third part is not numeric.
                dVariable1 = CInt(RDArray(2))

                MLVText = MLVText & sReportTitleLine & smFeed
                Dim srecord As String = ""
                ReDim RF(1)
                salPage = New ArrayList
                alGraph = New ArrayList
                Dim GraphTitle As String = ""
                ' Upper bound dVariable1 gives dVariable1 + 1 slots, but months use only 0 to
                ' dVariable1-1. ReDim also clears totals left over from a previous report.
                ReDim dMoreTotals(dVariable1, 2)
                ReDim dBalanceTotals(dVariable1)
                ReDim dNewParThisMonthTotals(dVariable1)
                ReDim dGraphMonthlyReductionsToPar(dVariable1)
                ReDim dGraphMonthlyCashInterestOut(dVariable1)

                srecord = sReportTitleLine2 & " for " & sReportTitleLine & Space(52)
                srecord = srecord & cmChar & "  Begin Date"
                srecord = srecord & cmChar & "  Maturity Date"
                srecord = srecord & cmChar & " Beginning " & ModDocVALREREL.sDebt
                ' Counts header columns: 4 leading columns, plus 4 per month, plus 3 trailing.
                ' With 3 months: 4 + 12 + 3 = 19.
                Dim splusThisMonthDebt As Integer = 4

                smPopulateExcelWithColorColumnFormats = "A,D,D,M"
                smPopulateExcelWithColumnColors = ",,,,"

                ' dDate starts at the starting month and moves forward one month per loop pass, so
                ' each month header names the next calendar month.
                Dim dDate As Date = modGetDate(sensitiveYYMM, True)
                icounter = 0
                Dim shadeStart As String = "2"
                Dim shadeEnd As String = "1"
                Dim sMTHCOLUMN As String = ""
                smColumnHeadersForGraphs = ""
                Dim noPrintColumns As Integer = 0
                For icounter = 1 To dVariable1

                    sMTHCOLUMN = modfunGetAlphaMonthTickYear(ChangeDateToMDY(dDate))
                    ' In four-column mode the reductions and interest columns get headers.
                    ' Otherwise they still exist in daTotals but are counted as no-print, and the
                    ' row loop skips them.
                    If bmCashFlowProjectionIsFourColumns = True Then
                        srecord = srecord & cmChar & ModDocVALREREL.sDebt & " Reductions "
                        srecord = srecord & cmChar & "Plus Interest ="
                        smPopulateExcelWithColorColumnFormats = smPopulateExcelWithColorColumnFormats & ",M,M,M,M"
                    Else
                        noPrintColumns = noPrintColumns + 2
                        smPopulateExcelWithColorColumnFormats = smPopulateExcelWithColorColumnFormats & ",M,M"
                    End If

                    srecord = srecord & cmChar & sMTHCOLUMN & " Cash Out"
                    GraphTitle = sMTHCOLUMN & " Cash Out" & cmChar
                    srecord = srecord & cmChar & "Month " & icounter & " Running"
                    GraphTitle = GraphTitle & "Month " & icounter & " Running"
                    alGraph.Add(GraphTitle)
                    splusThisMonthDebt = splusThisMonthDebt + 4
                    ' On the last month, svariable1 is replaced by that month's date, which
                    ' section 3 compares begin dates against. It no longer holds the starting YYMM
                    ' after this.
                    If icounter = CInt(dVariable1) Then
                        svariable1 = ChangeDateToMDY(dDate)
                    End If

                    dDate = modAddTime(dDate, 1, 1)
                    ' Adds four color entries per month, so the color list stays aligned with the
                    ' four data columns of each month.
                    smPopulateExcelWithColumnColors = smPopulateExcelWithColumnColors & ",," & shadeStart & "," & shadeEnd & ","
                Next

                srecord = srecord & cmChar & sMTHCOLUMN & " Ending " & ModDocVALREREL.sDebt
                srecord = srecord & cmChar & "Ending Rate"
                srecord = srecord & cmChar & "  Row"
                ' A one-month report gets two extra underscore header columns.
                If dVariable1 = 1 Then
                    srecord = srecord & cmChar & "__________________________________"
                    srecord = srecord & cmChar & "__________________________________"
                End If
                smPopulateExcelWithColorColumnFormats = smPopulateExcelWithColorColumnFormats & ",M,R,A"
                smPopulateExcelWithColumnColors = smPopulateExcelWithColumnColors & ",,,"
                'blank before rate, blank before Act inlude, blank before row
                splusThisMonthDebt = splusThisMonthDebt + 3
                ' With 3 months and not four-column mode: 19 - (6 + 1) = 12.
                iFormReportViewNoPrintColumnClick = splusThisMonthDebt - (noPrintColumns + 1)
                'form changes split correct based on noprint

                ReDim daTotals(10, splusThisMonthDebt)
                ' daTotals rows are section numbers 1 to 10, and its columns match the header
                ' column count. RD holds the text cells of the current row.
                ReDim RD(splusThisMonthDebt)
                ReportViewRowToClick = splusThisMonthDebt - 1
                salPage.Add(srecord)
                ' The header fields after the first are trimmed and each is prefixed with cmChar,
                ' so smColumnHeadersForGraphs begins with cmChar.
                Dim RecordArray() As String = Split(srecord, cmChar, -1, CompareMethod.Text)
                Dim xRecords As Integer = UBound(RecordArray)
                For icounter = 1 To xRecords
                    smColumnHeadersForGraphs = smColumnHeadersForGraphs & cmChar & Trim(RecordArray(icounter))
                Next

            Case 3 'detail records
                ' samRecord(13) holds, by smdot: index 1 the beginning balance, then from index 2
                ' one group of four per month: reductions, interest, balance, new amount.
                Dim detailArray() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                sT1 = samRecord(13)
                RD(2) = ShowAnyDate(samRecord(3))
                RD(3) = ShowAnyDate(samRecord(22))
                ' A record whose begin month is after the last report month gets a label, a style
                ' prefix on its begin date and zeroed samRecord(42) and samRecord(1). Its trailing
                ' rate and weighted columns are then zero.
                If modDateYYMM(samRecord(3)) > modDateYYMM(svariable1) Then
                    bTrueOrFalse = True
                    samRecord(30) = samRecord(30) & " (Future Begin Date)"
                    samRecord(42) = "0.00"
                    samRecord(1) = "0.00000"
                    Dim newROW As String = "13" & cmfullRow & RD(2)
                    RD(2) = newROW
                End If
                RD(1) = samRecord(30)
                daTotals(isection, 1) = detailArray(1)
                Dim dReductionsToPar(dVariable1) As Double
                Dim iDetailNUMERICcounter As Integer = 0
                Dim iColumn As Integer = 2
                Dim iDaTotalsColumn As Integer = 2
                Dim dRunningTotal As Decimal = 0
                Dim iMonthIndex As Integer = 0
                Dim dTemp As Double = 0
                dTemp = samRecord(42)
                ' Each month fills four daTotals columns from column 2: reductions, interest, cash
                ' out (their sum) and running cash out. Example: 100 and 20, then 50 and 15, gives
                ' 100, 20, 120, 120, 50, 15, 65, 185.
                For iDetailNUMERICcounter = 1 To dVariable1
                    ' A month whose group of four is incomplete gets zeros, and the running total
                    ' carries forward unchanged. iColumn still advances by 4, so the fields stay
                    ' aligned.
                    If UBound(detailArray) >= iColumn + 3 Then
                        ' iMonthIndex counts months from 0 for the module-level arrays, while
                        ' iColumn walks the detail fields.
                        dBalanceTotals(iMonthIndex) = dBalanceTotals(iMonthIndex) + CDec(detailArray(iColumn + 2))
                        dTemp = dBalanceTotals(iMonthIndex)
                        dNewParThisMonthTotals(iMonthIndex) = dNewParThisMonthTotals(iMonthIndex) + CDec(detailArray(iColumn + 3))
                        iMonthIndex = iMonthIndex + 1
                        daTotals(isection, iDaTotalsColumn) = detailArray(iColumn)
                        iDaTotalsColumn = iDaTotalsColumn + 1
                        iColumn = iColumn + 1
                        daTotals(isection, iDaTotalsColumn) = detailArray(iColumn)
                        iDaTotalsColumn = iDaTotalsColumn + 1
                        iColumn = iColumn + 3
                        daTotals(isection, iDaTotalsColumn) = daTotals(isection, iDaTotalsColumn - 2) + daTotals(isection, iDaTotalsColumn - 1)
                        'this makes it so that the reductions are plus add the interest
                        dRunningTotal = dRunningTotal + daTotals(isection, iDaTotalsColumn)
                        iDaTotalsColumn = iDaTotalsColumn + 1
                        daTotals(isection, iDaTotalsColumn) = dRunningTotal
                        iDaTotalsColumn = iDaTotalsColumn + 1
                    Else
                        dBalanceTotals(iMonthIndex) = dBalanceTotals(iMonthIndex) + 0
                        dNewParThisMonthTotals(iMonthIndex) = dNewParThisMonthTotals(iMonthIndex) + 0
                        iMonthIndex = iMonthIndex + 1
                        daTotals(isection, iDaTotalsColumn) = 0
                        iDaTotalsColumn = iDaTotalsColumn + 1
                        iColumn = iColumn + 1
                        daTotals(isection, iDaTotalsColumn) = 0
                        iDaTotalsColumn = iDaTotalsColumn + 1
                        iColumn = iColumn + 3
                        daTotals(isection, iDaTotalsColumn) = 0
                        dRunningTotal = dRunningTotal + daTotals(isection, iDaTotalsColumn)
                        iDaTotalsColumn = iDaTotalsColumn + 1
                        daTotals(isection, iDaTotalsColumn) = dRunningTotal
                        iDaTotalsColumn = iDaTotalsColumn + 1
                    End If
                Next
                ' iDaTotalsColumn is now 2 + 4 × months. This is the column the row builder reads
                ' as xColumns + 1.
                daTotals(isection, iDaTotalsColumn) = samRecord(42) 'running interest rate accumulator and NEXT COLUMN
                iDaTotalsColumn = iDaTotalsColumn + 1
                ' Descriptions containing "*" contribute 0 to the product column that feeds the
                ' weighted average.
                If InStr(samRecord(30), "*") > 0 Then
                    daTotals(isection, iDaTotalsColumn) = 0
                Else
                    daTotals(isection, iDaTotalsColumn) = CDec(samRecord(1)) * CDec(samRecord(42)) 'par times rate for weighted average
                End If
                RD(4) = samRecord(52)
                ' Called only after every daTotals(3, ...) column for this record is filled.
                psubaddtotals()

            Case 4 To 6 'group 1
                ' Group header text is built only when a subtotal field is selected. Otherwise
                ' RD(1) stays empty.
                If iSubs(iSubTotal) > 0 Then
                    saFName(41) = "GROUP"
                    saFName(10) = "Excel column H: General Ledger Account"
                    sT1 = sTotalBreak(iSubTotal)
                    If iSubs(iSubTotal) = 41 Then
                        If sT1 = "<blank value>" Then
                            If UCase(sT1) = "GROUP" Then
                                sT1 = "(Excel Column A has no Group rows)"
                            End If
                        Else
                            If UCase(sT1) = "GROUP" Then
                                sT1 = sT1 & " (Excel Column A Group Description is blank)"
                            End If
                        End If
                    End If

                    ' For field 10, the break value is passed through ModForm.qfunXApp instead of
                    ' being shown raw.
                    If iSubs(iSubTotal) = 10 Then
                        sT1 = ModForm.qfunXApp(10, sTotalBreak(iSubTotal))
                    End If
                    ' Only sections 4 and 5 set RD(1), each with its own style prefix and count.
                    ' Section 6 leaves RD(1) as it is.
                    Select Case isection
                        Case 4
                            RD(1) = "1" & cmfullRow & sT1 & " Count=" & Format(iaIDCount(isection), "#,##0")
                            smSubDescriptionName(4) = saFName(iSubs(iSubTotal))
                        Case 5
                            RD(1) = "2" & cmfullRow & sT1 & " Count=" & Format(iaIDCount(isection), "#,##0")
                            smSubDescriptionName(5) = saFName(iSubs(iSubTotal))
                    End Select
                End If

            Case 7 To 9
                ' Sections 7 to 9 only advance the subtotal counter and read the break value here.
                ' Their row is built below from daTotals of that section.
                iSubTotalRunningCount = iSubTotalRunningCount + 1 ' just for subtotal count
                z = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    sT1 = Trim(sTotalBreak(iSubTotal))
                End If


            Case 10 'totals
                RD(1) = "4" & cmfullRow & "Total count= " & Format(iaIDCount(isection), "#,##0")
                sT1 = "Report Totals"
        End Select
        ' Every section above 2 builds one row from daTotals(isection, ...): detail, group,
        ' subtotal and total rows share this layout.
        If isection > 2 Then 'group 1
            Dim dAveragingRate As Double = 0
            ' On the totals row, column 1 is the summed beginning balance. It is kept for the
            ' graph recap's first month and its starting figure.
            If isection = 10 Then
                dAveragingRate = daTotals(isection, 1)
            End If
            Dim [strING] As String
            [strING] = RD(1) & cmChar
            [strING] = [strING] & RD(2) & cmChar
            [strING] = [strING] & RD(3) & cmChar
            Dim counter As Integer
            ' xColumns is the last month column: 4 × months + 1, so 13 for 3 months.
            Dim xColumns As Integer = CInt(dVariable1) * 4
            xColumns = xColumns + 1
            [strING] = [strING] & Format((daTotals(isection, 1)), "#,##0.00") & cmChar

            Dim ndropBlankColumns As Integer = 5
            Dim iblankAccouncaterColumn As Integer = 2
            Dim bTogglePrintSwitch As Boolean = False

            Dim iGraphCounter As Integer = 0
            For counter = 2 To xColumns
                ' Cash out columns are 4, 8, 12 and so on, and running columns are 5, 9, 13 and so
                ' on. Only detail rows feed the graph totals, so subtotal and total rows are not
                ' counted twice.
                If counter Mod 4 = 0 Then
                    [strING] = [strING] & "P" & cmfullRow
                    ' counter - 2 and counter - 1 are that month's reductions and interest
                    ' columns.
                    If isection = 3 Then
                        dMoreTotals(iGraphCounter, 1) = dMoreTotals(iGraphCounter, 1) + daTotals(isection, counter)
                        dMoreTotals(iGraphCounter, 2) = dMoreTotals(iGraphCounter, 2) + daTotals(isection, counter + 1)
                        dGraphMonthlyReductionsToPar(iGraphCounter) = dGraphMonthlyReductionsToPar(iGraphCounter) + daTotals(isection, counter - 2)
                        dGraphMonthlyCashInterestOut(iGraphCounter) = dGraphMonthlyCashInterestOut(iGraphCounter) + daTotals(isection, counter - 1)
                        iGraphCounter = iGraphCounter + 1
                    End If
                End If
                If counter = ndropBlankColumns Then
                    [strING] = [strING] & "10" & cmfullRow
                    ndropBlankColumns = ndropBlankColumns + 4
                End If
                ' Without four-column mode, columns 2, 3, 6, 7, 10, 11 and so on are left out: the
                ' target advances +1, then +3, alternately.
                If bmCashFlowProjectionIsFourColumns = False And counter = iblankAccouncaterColumn Then
                    If counter = iblankAccouncaterColumn Then
                        If bTogglePrintSwitch = False Then
                            iblankAccouncaterColumn = iblankAccouncaterColumn + 1
                            bTogglePrintSwitch = True
                        Else
                            iblankAccouncaterColumn = iblankAccouncaterColumn + 3
                            bTogglePrintSwitch = False
                        End If
                    End If
                Else
                    [strING] = [strING] & modbracketsBlank(daTotals(isection, counter)) & cmChar
                End If
            Next
            ' Column xColumns + 1 holds samRecord(42) for a detail row, printed under the Ending
            ' header.
            [strING] = [strING] & modbracketsBlank(daTotals(isection, xColumns + 1)) & cmChar
            Dim dBTotal As Double
            dBTotal = daTotals(isection, xColumns + 1)
            ' The product column is divided by column xColumns + 1. For a detail row this gives
            ' back samRecord(1). For summed rows it is a weighted average: 1,000 at 5 and 3,000 at
            ' 3 gives 14,000 / 4,000 = 3.5.
            If daTotals(isection, xColumns + 1) <> 0 And daTotals(isection, xColumns + 2) <> 0 Then
                Try
                    daTotals(isection, xColumns + 2) = daTotals(isection, xColumns + 2) / daTotals(isection, xColumns + 1)
                Catch ex As Exception
                    ex.ToString()
                End Try
            End If
            ' After this increment, xColumns + 1 is the quotient column, shown with five decimals
            ' under Ending Rate.
            xColumns = xColumns + 1
            [strING] = [strING] & Format((daTotals(isection, xColumns + 1)), "#0.00000") & cmChar

            'save weight rate flag
            If isection > 3 Then
                RD(4) = "$Wtd"
            End If

            ' Quick synopsis keeps rows off salPage, but subtotal rows are still passed on below.
            If bmCashFlowQuickSynopsis = False Then
                [strING] = [strING] & RD(4)
                salPage.Add([strING])
            End If

            If isection > 3 Then 'group 1
                psubAddSubtotalsToEachArrayList(isection, [strING])
            End If

            ' RD is cleared so the next section call starts with empty cells.
            For icounter = 0 To UBound(RD)
                RD(icounter) = ""
            Next
            If isection = 10 Then
                If Not bmCashFlowQuickSynopsis Then
                    psubAddRecapTotalsToSalPage(False)
                    ' The two exclusion notes are added only when the second title line does not
                    ' contain "MATUR" in any case.
                    If InStr(UCase(sReportTitleLine2), "MATUR") = 0 Then
                        salPage.Add("14" & cmHalfRow & "This report EXCLUDES records with " & ModDocVALREREL.sDebt & " balance of 0.00 prior to first reporting month.")
                        salPage.Add("13" & cmHalfRow & "This report EXCLUDES records with a Begin Date later than report period ending month.")
                    End If
                    salPage.Add("$Wtd in column " & """Row"" means Rate is a $Dollar Weighted Average")
                    salPage.Add("Double click any record on a white row to view a detail schedule.")
                    salPage.Add("")
                Else
                    [strING] = "RECAP ONLY" & smFeed
                    salPage.Add("RECAP ONLY")
                End If
                Try
                    ' The graph table has one row per month from the detail-only accumulators,
                    ' followed by a recap row.
                    If alGraph.Count > 0 Then
                        Dim iCounter3 As Integer = 0
                        Dim dTotalBeginDebt As Double = 0
                        Dim dTotalInterest As Double = 0
                        Dim sHeaderBreak As String = ""
                        Dim sHeaderLookAt As String = ""
                        Dim sBeginDeb As String = Format(dAveragingRate, "#,##0.00")
                        ' Leading empty cells shift the graph table right: three separators, five
                        ' in four-column mode, one in quick synopsis.
                        Dim sGraphRow As String = cmChar & cmChar
                        sGraphRow = sGraphRow & cmChar
                        If bmCashFlowProjectionIsFourColumns = True Then
                            sGraphRow = sGraphRow & cmChar & cmChar
                        End If
                        If bmCashFlowQuickSynopsis Then
                            sGraphRow = cmChar & ""
                        End If
                        salPage.Add(ModFunHowToGraphInExcel() & sGraphRow & "LG" & cmfullRow & "Month" & cmChar & "P" & cmfullRow & "Cash Out" & cmChar & "10" & cmfullRow & "Running Totals" & cmChar & "11" & cmfullRow & "Begin Debt" & cmChar & "11" & cmfullRow & "New " & ModDocVALREREL.sDebt & cmChar & "11" & cmfullRow & "Reductions" & cmChar & "11" & cmfullRow & "Ending " & ModDocVALREREL.sDebt & cmChar & "14" & cmfullRow & "Interest Out")
                        For iCounter3 = 0 To CInt(dVariable1) - 1 'cashout - debt difference adds to debt
                            ' The month label is the first word of the first field of that month's
                            ' graph title, that is, the sMTHCOLUMN text.
                            sHeaderLookAt = Split(Split(alGraph(iCounter3), cmChar, -1, CompareMethod.Text)(0), " ", -1, CompareMethod.Text)(0)
                            If bmCashFlowQuickSynopsis Then
                                sGraphRow = "" & cmChar
                            End If
                            sHeaderBreak = sGraphRow & "LG" & cmfullRow & sHeaderLookAt & cmChar & "P" & cmfullRow & Format(dMoreTotals(iCounter3, 1), "#,##0.00") & cmChar & "10" & cmfullRow & Format(dMoreTotals(iCounter3, 2), "#,##0.00") & cmChar & "11" & cmfullRow & sBeginDeb & cmChar & "11" & cmfullRow & Format(dNewParThisMonthTotals(iCounter3), "#,##0.00") & cmChar & "11" & cmfullRow & Format(dGraphMonthlyReductionsToPar(iCounter3), "#,##0.00") & cmChar & "11" & cmfullRow & Format(dBalanceTotals(iCounter3), "#,##0.00") & cmChar & "14" & cmfullRow & Format(dGraphMonthlyCashInterestOut(iCounter3), "#,##0.00")
                            salPage.Add(sHeaderBreak)
                            ' The beginning balance appears only on the first month's row.
                            sBeginDeb = ""
                            dTotalBeginDebt = dTotalBeginDebt + dNewParThisMonthTotals(iCounter3)
                            dTotalInterest = dTotalInterest + dGraphMonthlyCashInterestOut(iCounter3)
                        Next
                        Dim dTotalGraphMCDebt As Double = 0
                        Dim dTotalGraphMCInterest As Double = 0
                        For iCounter3 = 0 To CInt(dVariable1) - 1
                            dTotalGraphMCDebt = dTotalGraphMCDebt + dGraphMonthlyReductionsToPar(iCounter3)
                            dTotalGraphMCInterest = dTotalGraphMCInterest + dGraphMonthlyCashInterestOut(iCounter3)
                        Next
                        sGraphRow = sGraphRow & cmChar & cmChar
                        If bmCashFlowQuickSynopsis Then
                            sGraphRow = cmChar & "" & cmChar & cmChar
                        End If
                        sBeginDeb = Format(dAveragingRate, "#,##0.00")
                        ' Ending = beginning + summed new amounts - summed reductions. Example:
                        ' 10,000 + 2,000 - 3,000 = 9,000.
                        Dim sCalculateEndingDebt As String = Format(dAveragingRate + dTotalBeginDebt - dTotalGraphMCDebt, "#,##0.00")
                        sHeaderBreak = sGraphRow & "12" & cmfullRow & ModDocVALREREL.sDebt & " Recap" & cmChar & "12" & cmfullRow & sBeginDeb & cmChar & "12" & cmfullRow & Format(dTotalBeginDebt, "#,##0.00") & cmChar & "12" & cmfullRow & Format(dTotalGraphMCDebt, "#,##0.00") & cmChar & "12" & cmfullRow & sCalculateEndingDebt & cmChar & "14" & cmfullRow & Format(dTotalGraphMCInterest, "#,##0.00")
                        salPage.Add(sHeaderBreak)
                        ' alGraph is emptied so the table is emitted once. Only section 1 refills
                        ' it.
                        alGraph = New ArrayList
                    End If
                Catch ex As Exception
                    ex.ToString()
                End Try
            End If
        End If
    End Sub

End Module
