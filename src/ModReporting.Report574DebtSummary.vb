' Builds one debt-and-costs summary report, one section per call. Section 1 sets up the page and
' column headings. Section 3 loads one record into row 3 of the shared daTotals array. Sections 4
' to 10 turn a subtotal or grand-total row into ListView cells and page lines. The calls share
' module state: daTotals, salPage, ModListView.RF/RD and flags such as bShowPink and bShowBrown.
' Section 1 has to run first because it sizes daTotals and RD and creates salPage. A D record has
' to pass through section 3 before the section 4 and 5 subtotals that read its saved name and
' packed fields.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel

Partial Module ModReporting

    ''' <summary>
    ''' Called once per section number. The Select fills values for that section, then the shared
    ''' block below formats and writes a row for any section above 2. Section 2 has no case, so it
    ''' writes nothing. An exception in the shared block is caught at the end, and the rest of that
    ''' call is skipped.
    ''' </summary>
    Private Sub psubVALREREL574DEBTSUMMARYREPORT(ByVal isection As Integer)
        '------------------------------------------------------------------
        ' Debt summary report with subtotals
        '------------------------------------------------------------------
        '-----------------------------------------------------------------
        'THRIFTY CODES
        '-----------------------------------------------------------------
        Dim imBreakLine As Integer
        ' Text for the first cell of the row. Total sections replace it with smTotalName plus
        ' count wording.
        Dim smLineName As String
        Dim smTotalName As String
        Dim column21Cell15 As String
        Dim sMaturity As String
        Dim sActionDate As String
        Dim sBeginDt As String
        Dim sRow As String

        Dim sDCC As String
        '------------------------
        ' BALL CODE TABLE CODES
        '------------------------
        Dim I As Integer
        Dim smOutput As String
        '-----------------------------------------------------------------
        ' THRIFTY VARIABLES


        Dim bmAddToArray As Boolean
        Dim smTempSingle As String
        ' Starts True on every call. Cases set it False when a row should not be written, but its
        ' values are still computed and formatted.
        Dim bmTotalRecord As Boolean

        Dim smColumn19Cell10 As String

        imBreakLine = 0
        sDCC = ""
        bmTotalRecord = True
        bmAddToArray = False
        ' Default label. It survives only for section 3 with detail off, where the row is
        ' suppressed anyway. Sections above 3 overwrite it with smTotalName.
        smLineName = "ST count " & Format(iaIDCount(isection), "#,##0")

        smTotalName = ""
        column21Cell15 = ""
        sMaturity = ""
        sActionDate = ""
        sBeginDt = ""
        sRow = ""

        Select Case isection
            Case 1
                ' Report Title 1
                ' ===============================================================================
                dVariable1 = 0.0#
                dvariable2 = 0.0#
                bShowPink = False
                bShowBrown = False
                ' Rows 0 to 10 are addressed by section number. Columns 1 to 4 hold the four
                ' amounts, 5 the rate, 6 and 8 the cells under the NPV and LTD Interest headings,
                ' 9 and 10 rate times balance and balance, 11 to 14 the cost share of 1 to 4, 15
                ' the cost count and 16 the debt count. ReDim without Preserve zeroes every total.
                ReDim daTotals(10, 16)

                ' Fresh lists drop any columns and rows left from an earlier report.
                ModListView.alMLVColumnNames = New ArrayList
                ModListView.MLVColumns = New ArrayList
                ModListView.MLV = New ArrayList

                ModListView.MLVText = modfunUSCname(smUSCchoice) & smFeed
                ModListView.MLVText = ModListView.MLVText & sDebt & " Reduction, Accumulated And Balances As Of " & sReportTitleLine


                ' Is there another report coming so show Click the button for Done HERE??????????? AND AT ALL ROADBLOCKS
                If bmMoreReportsAreComing = True Then
                    ModListView.MLVText = ModListView.MLVText & "    Click ""Finished F4"" For the Next report." & smFeed
                Else
                    ModListView.MLVText = ModListView.MLVText & smFeed
                End If

                ' salPage collects the printable lines. The first two are cmLineOne and the chosen
                ' name joined with the page number text.
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)

                ' Counts heading lines: 4 to start, plus 1 for an optional second title and 1 for
                ' the legend, so the result is 5 or 6.
                imTitleLines = 4

                If sReportTitleLine2 <> "" Then
                    ModListView.MLVText = ModListView.MLVText & sDebt & " " & sReportTitleLine2 & smFeed

                    salPage.Add(sDebt & " " & sReportTitleLine2)
                    imTitleLines = imTitleLines + 1
                End If

                ' The same legend text is reprinted in the section 10 footer.
                svariable1 = "Column ""DC|C"" Codes And ""|"" followed by ""Cost""."
                ModListView.MLVText = ModListView.MLVText & svariable1 & smFeed
                salPage.Add(svariable1)
                imTitleLines = imTitleLines + 1
                salPage.Add("<Underline>")

                ' ===============================================================================
                ' Message fields for ListView
                ' ===============================================================================
                ReDim ModListView.RF(11)
                ReDim ModListView.RD(11)

                ModListView.RF(0) = "L13"

                ModListView.RD(0) = sDebt & " And Costs Summary Report: " & sReportTitleLine
                ModListView.RF(1) = "R13"
                ModListView.RD(1) = "Original Amount"
                ModListView.RF(2) = "R13"
                ModListView.RD(2) = sReportTitleLine
                ModListView.RF(3) = "R13"
                ModListView.RD(3) = "Total Reductions"
                ModListView.RF(4) = "R13"
                ModListView.RD(4) = "Balance"
                ModListView.RF(5) = "R14"
                ModListView.RD(5) = "Rate"
                ModListView.RF(6) = "R14"
                ModListView.RD(6) = "Net Present Value"
                ModListView.RF(7) = "R08"
                ModListView.RD(7) = "Action Date"
                ModListView.RF(8) = "R12"
                ModListView.RD(8) = "LTD Interest"
                ModListView.RF(9) = "R07"
                ModListView.RD(9) = "Maturity"
                ModListView.RF(10) = "R05"
                ModListView.RD(10) = "DC|C"
                ModListView.RF(11) = "R05"
                ModListView.RD(11) = "Row"

                ' The headings just placed in RD are joined and added after the underline marker
                ' as the column heading line.
                salPage.Add(modfunListViewJoin("C"))
                ' EACH SECTION CALLS FROM THE BEGINNING
                ' ===============================================================================
            Case 3
                ' SINGLE RECORD SUMMARY VALUES
                ' ===============================================================================
                sDCC = samRecord(64)
                smTempSingle = ""
                Select Case samRecord(64)
                    Case "D"        ' Debt
                        ' --------------------------------------------------
                        daTotals(3, 16) = daTotals(3, 16) + 1
                        daTotals(3, 1) = samRecord(2) '   Column E cell 13
                        daTotals(3, 2) = samRecord(24) '   Column Y cell 13
                        daTotals(3, 3) = samRecord(25)   '  Column Z cell 13
                        daTotals(3, 4) = samRecord(42)   '  Column AP cell 13
                        ' The NPV cell falls back to the balance when field 50 is zero. A balance
                        ' of 4,000 with field 50 at 0 shows 4,000.
                        If samRecord(50) = 0 Then '   Column AX cell 14
                            daTotals(3, 6) = daTotals(3, 4)
                        Else
                            daTotals(3, 6) = samRecord(50)
                        End If
                        daTotals(3, 8) = samRecord(45)   '  Column AS cell 39
                        smTempSingle = sDebt

                        ' AVERAGE
                        '      Rate = principal amt X rate / total principal amt
                        daTotals(3, 5) = samRecord(1) ' rate
                        ' Stores the weighting pair for the dollar-weighted rate. A rate of 5 on a
                        ' balance of 1,000 puts 5,000 in column 9 and 1,000 in column 10.
                        daTotals(3, 9) = CDec(samRecord(1)) * daTotals(3, 4)  ' Principal amount X Rate
                        daTotals(3, 10) = daTotals(3, 4) ' principal amount
                        ' --------------------------------------------------
                    Case Else
                        ' (c, n Or blank)
                        ' --------------------------------------------------
                        Dim dMultiply As Double = 1.0#
                        Select Case samRecord(64)

                            Case "C"
                                'These 2 must remain in the same order due to debit/credit variable reassignment
                                ' --------------------------------------------------
                                If samRecord(6) = "D" Then
                                    dMultiply = -1
                                End If
                                daTotals(3, 15) = daTotals(3, 15) + 1
                                ' --------------------------------------------------
                            Case "N"
                                'These 2 must remain in the same order due to debit/credit variable reassignment

                                ' --------------------------------------------------
                                If samRecord(6) = "D" Then
                                    dMultiply = -1
                                End If
                                daTotals(3, 15) = daTotals(3, 15) + 1
                                ' --------------------------------------------------
                        End Select

                        ' (c, n Or blank)
                        ' --------------------------------------------------
                        daTotals(3, 1) = CDec(samRecord(8)) * dMultiply
                        daTotals(3, 2) = CDec(samRecord(24)) * dMultiply
                        daTotals(3, 3) = CDec(samRecord(25)) * dMultiply
                        daTotals(3, 4) = CDec(samRecord(26)) * dMultiply   ' amount accumulated
                        daTotals(3, 5) = 0 ' Rate
                        ' --------------------------------------------------
                        daTotals(3, 11) = daTotals(3, 1) ' principal
                        daTotals(3, 12) = daTotals(3, 2) ' costs
                        daTotals(3, 13) = daTotals(3, 3) ' received
                        daTotals(3, 14) = daTotals(3, 4) ' amortization
                        ' --------------------------------------------------
                        If samRecord(64) = "N" Then
                            ' Both branches give zero, so cost and N records add nothing to the
                            ' NPV or LTD Interest cells.
                            daTotals(3, 6) = 0 '    Column AX cell 14
                        Else
                            daTotals(3, 6) = 0  ' no 'due date for C-record
                        End If
                        daTotals(3, 8) = 0
                        ' grand total percentages not calculated for cost and 0 due dates for totals
                        smTempSingle = pfunGetPremiumDiscountDescription(samRecord(64), samRecord(6))

                End Select

                ' GET DC AND GC CODES
                sDCC = sDCC & "|" & smTempSingle
                ' DD DD MM ADD TO GREAT TOTALS FOR SUMARY REPORTS
                psubaddtotals()
                ' ----------------------------------------------------------------
                ' SHOW DETAIL IF CHOSE DETAIL
                ' ----------------------------------------------------------------
                If samRecord(64) = "D" Then
                    svariable2 = samRecord(30)
                    svariable3 = modPack()
                End If

                ' Without detail, single-record rows are formatted but not written. Only the
                ' totals show.
                If bmReportDetail = False Then
                    bmTotalRecord = False
                Else
                    ' Cost and N records are indented four spaces so they read as lines under
                    ' their debt.
                    Select Case samRecord(64)

                        Case "D"
                            smLineName = samRecord(30) ' debt name    Column F cell 07
                        Case Else
                            smLineName = "    " & samRecord(30) ' debt name    Column F cell 07
                    End Select
                    ' -------------------------------------------------------
                    If samRecord(51) <> "" Then
                        sActionDate = ShowAnyDate(samRecord(51)) ' AD   Column AZ cell 16
                        ' Month-level comparison against the final calculation month. A later date
                        ' gets the "13" cell prefix for colouring, and bShowPink turns on the pink
                        ' footer note.
                        If modDateYYMM(samRecord(51)) > modDateYYMM(smModReportingFinalCalculationMonth) Then
                            bShowPink = True
                            sActionDate = "13" & cmCellOnly & ShowAnyDate(samRecord(51))
                            bmSetOneCellToAColorInFormReportView = True
                        End If
                    Else
                        ' -------------------------------------------------------
                        sActionDate = ShowAnyDate(samRecord(73)) ' BD Column BU cell 16
                        If modDateYYMM(samRecord(73)) > modDateYYMM(smModReportingFinalCalculationMonth) Then
                            bShowPink = True
                            sActionDate = "13" & cmCellOnly & ShowAnyDate(samRecord(73))
                            bmSetOneCellToAColorInFormReportView = True
                        End If
                    End If

                    sMaturity = ShowAnyDate(samRecord(22)) ' Maturity   Column W cell 07
                    If samRecord(59) <> "" Then  ' LTD
                    End If
                    sRow = samRecord(52) ' column S 
                End If
                ' -------------------------------------------------------
            Case 4, 5
                ' SUBTOTALS
                ' ===============================================================================
                Dim dBreakSubtotal As Decimal = 0
                dBreakSubtotal = iSubs(iSubsCount)
                ' A positive break code means this subtotal level is in use. Otherwise the row is
                ' suppressed.
                If iSubs(iSubTotal) > 0 Then
                    smTotalName = svariable2
                    sDCC = "D"
                    If bmReportDetail = False Then
                        sDCC = "D+C"
                        ' Prepending a space and the separator adds one leading element, so each
                        ' index is one higher than its position in the packed string.
                        Dim strDC2() As String = VB.Split(" " & cmChar & svariable3, cmChar, -1, CompareMethod.Text)
                        smLineName = strDC2(30)
                        sActionDate = ShowAnyDate(strDC2(3)) ' column D cell 7
                        sMaturity = ShowAnyDate(strDC2(22))   ' column W cell 07
                        sRow = strDC2(52)                ' Ordinary Rte column S
                    End If
                Else
                    bmTotalRecord = False ' Don't want to print variables set to zero
                End If
            Case 6, 7
                ' Where do subtotal line names start               ==========================================
                If iSubs(iSubTotal) > 0 Then
                    smTotalName = sTotalBreak(iSubTotal)
                    Select Case iSubs(iSubTotal)
                        Case eopar2.eoGROUPDESCRIPTION
                            ' A label shorter than 6 characters after trimming gets the blank note
                            ' appended, so "Ab" becomes "Ab (Column A GROUP Description is
                            ' blank)". "<blank value>" is longer than 6 characters, so it falls
                            ' through to the ElseIf test and is replaced.
                            If Len(Trim(smTotalName)) < 6 Then
                                smTotalName = smTotalName & " (Column A GROUP Description is blank)"
                            ElseIf smTotalName = "<blank value>" Then
                                smTotalName = "(Column A is missing GROUP)"
                            End If

                        Case eopar2.eoSUBGROUPDESCRIPTION
                            bmCashFlowQuickSynopsis = True
                            If Len(Trim(smTotalName)) < 9 Then
                                smTotalName = smTotalName & " (Column A SUBGROUP description is blank)"
                            ElseIf smTotalName = "<blank value>" Then
                                smTotalName = "(Column A is missing SUBGROUP)"
                            End If

                    End Select
                    sRow = "$Wtd"
                Else
                    bmTotalRecord = False ' Don't want to print variables set to zero
                End If
                '----------------------------------------------------------
            Case 8, 9
                ' Incremented on every section 8 or 9 call, including calls whose row is
                ' suppressed.
                iSubTotalRunningCount = iSubTotalRunningCount + 1
                If iSubs(iSubTotal) > 0 Then
                    smTotalName = Trim(sTotalBreak(iSubTotal))
                Else
                    bmTotalRecord = False ' Don't want to print variables set to zero
                End If
                '----------------------------------------------------------
            Case 10
                ' legal count                          ==========================================
                smLineName = "Total count: " & Format(iaIDCount(isection), "#,##0")
                smTotalName = "Report"
                sRow = "$Wtd"

        End Select
        ' ===================================
        ' ROW HEADERS FOR yes detail AND no detail             ==========================================
        ' ===================================

        Try
            ' Sections 1 and 2 stop here. Headings and setup need no data row.
            If isection > 2 Then

                If isection > 3 Then
                    Try
                        ' ------------------------------------------------' row header description
                        smLineName = smTotalName
                        ' The debt count wording goes only on sections 5 and up. Section 4 gets
                        ' cost wording only.
                        If daTotals(isection, 16) > 0 Then
                            If isection > 4 Then
                                smLineName = smLineName & "  " & sDebt & " plus Costs. " & sDebt & " Count: " & Format(daTotals(isection, 16), "#,##0")
                            End If
                        End If

                        If daTotals(isection, 15) > 0 Then ' column A ROW HEADER
                            ' ------------------------------------------------ DESCRIPTION
                            If bmReportDetail = True Then
                                ' The plural choice and the number printed both use the cost count
                                ' in column 15.
                                smLineName = smLineName & " plus" & modfunPlural(daTotals(isection, 15), " Cost", " Costs") & " Count: " & Format(daTotals(isection, 15), "#,##0") & " for " & Format(daTotals(isection, 11), "#,##0.00")
                            Else
                                If isection = 4 Then
                                    smLineName = smLineName & " plus Costs"
                                End If
                            End If
                        Else
                            If isection = 4 Then
                                smLineName = smLineName & " had no costs"
                            End If
                        End If

                        If bmReportDetail = True Then
                            sMaturity = ""
                            sRow = ""
                        End If
                    Catch
                        sMaturity = ""
                        sDCC = ""
                    End Try
                End If
                If isection > 3 Then
                    ' Every total row shows sDebt plus "+Costs" in the DC|C cell, replacing "D" or
                    ' "D+C" from sections 4 and 5.
                    sDCC = sDebt & "+Costs"
                    ' Both sums must be nonzero before dividing, so a total with no weighted
                    ' balance keeps its rate of zero and shows blank. If these two columns hold
                    ' summed pairs, debts of 1,000 at 5 and 3,000 at 7 give 26,000 / 4,000 = 6.5.
                    If daTotals(isection, 9) <> 0 And daTotals(isection, 10) <> 0 Then
                        '  Rate = principal amt X rate / total principal amt
                        Dim daTempLine5 As Decimal = daTotals(isection, 9) ' Principal amount X Rate
                        Dim daTempLine4 As Decimal = daTotals(isection, 10) ' principal amount
                        Try
                            daTotals(isection, 5) = daTempLine5 / daTempLine4       ' rate percentage
                            If isection > 4 Then
                                sRow = "$Wtd"
                            End If

                        Catch ex As Exception
                            Dim sFailed As String = ex.ToString
                        End Try
                    End If
                End If

                ' FILL ARRAY           ==========================================
                ModListView.RD(0) = smLineName ' Account
                ' Amounts fill cells 1 to 4 in heading order, with two decimals and thousands
                ' separators.
                ModListView.RD(1) = Format(daTotals(isection, 1), "#,##0.00")
                ModListView.RD(2) = Format(daTotals(isection, 2), "#,##0.00")
                ModListView.RD(3) = Format(daTotals(isection, 3), "#,##0.00")
                ModListView.RD(4) = Format(daTotals(isection, 4), "#,##0.00")
                ' Only a single record with a zero balance gets the "14" brown cell prefix.
                ' bShowBrown later shows the matching footer note.
                If isection = 3 AndAlso daTotals(isection, 4) = 0 Then
                    bShowBrown = True
                    ModListView.RD(4) = "14" & cmCellOnly & Format(daTotals(isection, 4), "#,##0.00")
                    bmSetOneCellToAColorInFormReportView = True
                End If

                ' The rate prints with five decimals and a percent sign, so 6.5 becomes
                ' "6.50000%". Zero prints as an empty cell.
                If daTotals(isection, 5) <> 0 Then
                    ModListView.RD(5) = Format(daTotals(isection, 5), "#0.00000")
                    ModListView.RD(5) = ModListView.RD(5) & "%"
                Else
                    ModListView.RD(5) = ""
                End If
                ModListView.RD(6) = pfunFormatBlank(daTotals(isection, 6))
                ModListView.RD(7) = sActionDate
                ModListView.RD(8) = pfunFormatBlank(daTotals(isection, 8))

                ModListView.RD(9) = sMaturity
                ModListView.RD(10) = sDCC
                ModListView.RD(11) = sRow

                ' The row is written only if no case suppressed it.
                If bmTotalRecord = True Then   '      Don't want to print variables set to zero
                    salPage.Add(modfunListViewJoin("Y")) ' write each line
                End If

                ' Total rows clear every cell after writing, so the box, subtotal and portion
                ' lines below start empty.
                If isection > 3 Then
                    For I = 0 To UBound(ModListView.RD)
                        ModListView.RD(I) = ""
                    Next

                End If
                ' cells
                If isection > 3 Then
                    ' Colour code for the box around the total: 2 by default, 1 for GROUP, 16 for
                    ' SUBGROUP and 7 for section 10.
                    column21Cell15 = "2"
                    Select Case isection
                        Case 6, 7
                            Select Case iSubs(iSubTotal)
                                Case eopar2.eoGROUPDESCRIPTION
                                    column21Cell15 = "1"
                                    smSubDescriptionName(isection) = "GROUP subtotals"
                                Case eopar2.eoSUBGROUPDESCRIPTION
                                    column21Cell15 = "16"
                                    smSubDescriptionName(isection) = "SUBGROUP subtotals"
                            End Select
                        Case 10
                            ' legal all records
                            column21Cell15 = "7"
                        Case Else
                    End Select

                    ModListView.RD(0) = smTotalName
                    smOutput = ""

                    If bmTotalRecord = True Then
                        ModListView.RD(0) = "" ' just use column B instead of column A
                        ' ---------------------------------------------------------
                        ' single record INSERT BOX IF TOTAL or subtotal
                        If isection > 3 And isection < 8 Then
                            If isection = 4 Then
                                ' Add a color cell for each section, right after the date is put into ListView.MLV
                                psubAddColorOneRowMyColor("15")
                                salPage = moddatasubInsertBox(salPage, 1, 0)
                            End If
                            If isection = 6 Or isection = 7 Then ' total
                                psubAddColorOneRowMyColor(column21Cell15)
                                salPage = moddatasubInsertBox(salPage, 1, 0)
                            End If
                        End If
                        If isection = 10 Then
                            ' total recap
                            psubAddColorOneRow(7)
                            salPage = moddatasubInsertBox(salPage, 1, 0)
                        End If

                        If isection > 3 Then
                            ' ADD SUBTOTALS TO EACH ARRAYLIST
                            psubAddSubtotalsToEachArrayList(isection, ModListView.MLV(ModListView.MLV.Count - 1))
                            ' THESE NEXT 3 lines are only for subtotals in legals
                            If bmCashFlowQuickSynopsis = True And isection > 5 AndAlso isection < 10 Then

                                psubAddSubtotalsToEachArrayList(8, ModListView.MLV(ModListView.MLV.Count - 1))
                                smSubDescriptionName(8) = "SUBGROUP subtotals within GROUP subtotals"

                            End If
                            ' ----------------------------------------------------------
                            If bmReportDetail = False AndAlso iaIDCount(isection) > 1 Then
                                ' subsub total
                                ' ----------------------------------------------------------

                                'Print subsub totals
                                ModListView.RD(0) = "     " & sDebt & " portion"
                                ModListView.RD(1) = Format(daTotals(isection, 1) - daTotals(isection, 11), "#,##0.00")
                                ModListView.RD(2) = Format(daTotals(isection, 2) - daTotals(isection, 12), "#,##0.00")
                                ModListView.RD(3) = Format(daTotals(isection, 3) - daTotals(isection, 13), "#,##0.00")
                                ModListView.RD(4) = Format(daTotals(isection, 4) - daTotals(isection, 14), "#,##0.00")
                                ModListView.RD(5) = ""
                                ModListView.RD(6) = ""
                                ModListView.RD(7) = ""
                                ModListView.RD(8) = ""
                                ModListView.RD(9) = ""
                                ModListView.RD(10) = sDebt
                                ModListView.RD(11) = ""

                                If bmTotalRecord = True Then   '      Don't want to print variables set to zero
                                    salPage.Add(modfunListViewJoin("Y")) ' write each line
                                End If

                                ' COSTS
                                ModListView.RD(0) = "    " & modfunPlural(daTotals(isection, 15), " Cost", " Costs") & " portion.  Count: " & Format(daTotals(isection, 15), "#,##0") & " for " & Format(daTotals(isection, 11), "#,##0.00") ' legal 
                                ModListView.RD(1) = Format(daTotals(isection, 11), "#,##0.00")
                                ModListView.RD(2) = Format(daTotals(isection, 12), "#,##0.00")
                                ModListView.RD(3) = Format(daTotals(isection, 13), "#,##0.00")
                                ModListView.RD(4) = Format(daTotals(isection, 14), "#,##0.00")
                                ModListView.RD(5) = ""
                                ModListView.RD(6) = ""
                                ModListView.RD(7) = ""
                                ModListView.RD(8) = ""
                                ModListView.RD(9) = ""
                                ModListView.RD(10) = "Costs"
                                ModListView.RD(11) = ""

                                If bmTotalRecord = True Then   '      Don't want to print variables set to zero
                                    salPage.Add(modfunListViewJoin("Y")) ' write each line
                                End If
                                ' BLANK LINE COMPLETE ARRAY
                                ' ----------------------------------------------------------
                                For I = 0 To UBound(ModListView.RD)
                                    ModListView.RD(I) = ""
                                Next
                                ' ----------------------------------------------------------
                            End If
                        End If

                        If bmAddToArray = True Then
                            smOutput = modfunListViewJoin("Y")
                            salPage.Add(" ")
                        End If

                        ' Only the grand total appends the recap and footer notes.
                        If isection = 10 Then

                            ' Label used for list 4 when the recap totals are added.
                            smSubDescriptionName(4) = sDebt & " Records + Costs"
                            psubAddRecapTotalsToSalPage(True)
                            If bmReportDetail = False Then
                                ModListView.RD(0) = "SUBTOTALS ONLY:"
                                smOutput = modfunListViewJoin("Y")
                                salPage.Add(smOutput)
                                ModListView.RD(0) = "   Each " & sDebt & " record includes " & sDebt & " plus Costs (a schedule can not be provided)."

                                smOutput = modfunListViewJoin("Y")
                                salPage.Add(smOutput)
                            End If

                            ModListView.RD(0) = "   Total Reductions = " & sDebt & " reductions plus Costs amortization"
                            smOutput = modfunListViewJoin("Y")
                            salPage.Add(smOutput)
                            ModListView.RD(0) = svariable1
                            smOutput = modfunListViewJoin("Y")
                            salPage.Add(svariable1)

                            ' Splitting on smFeed leaves an empty last element when the text ends
                            ' with a feed. The loop stops one short, so "A", feed, "B", feed
                            ' prints A and B.
                            Dim saFind() As String = VB.Split(pfunGetCPRcodeDescriptions("DCV"), smFeed, -1, CompareMethod.Text)

                            For I = 0 To UBound(saFind) - 1
                                ModListView.RD(0) = saFind(I)
                                smOutput = modfunListViewJoin("Y")
                                salPage.Add(saFind(I))
                            Next

                            ModListView.RD(0) = "Action Dates are the Action Date or, if blank, the Begin Date."
                            smOutput = modfunListViewJoin("Y")
                            salPage.Add(ModListView.RD(0))

                            If bShowPink = True Then
                                ModListView.RD(0) = "13" & cmHalfRow & "Calculations haven't begun for Begin Dates later than " & modfunMonthYearDate(smModReportingFinalCalculationMonth)
                                smOutput = modfunListViewJoin("Y")
                            End If

                            If bShowBrown = True Then
                                ModListView.RD(0) = "14" & cmHalfRow & "Records have matured or otherwise been reconized in full."
                                smOutput = modfunListViewJoin("Y")
                            End If
                            ModListView.RD(0) = "Report " & smReportViewBigTitle
                            smOutput = modfunListViewJoin("Y")
                            salPage.Add(ModListView.RD(0))
                            ModListView.RD(0) = "$Wtd in column ""Row"" means Rate is a $Dollar Weighted Average using ending " & sDebt & " balance (no Costs)."
                            smOutput = modfunListViewJoin("Y")
                            If bmReportDetail = True Then
                                ModListView.RD(0) = "Double click any record on a white row to view a detail schedule."
                                smOutput = modfunListViewJoin("Y")
                                salPage.Add("")
                            Else
                                ModListView.RD(0) = "Detail schedules can not be produced."
                                smOutput = modfunListViewJoin("Y")
                                salPage.Add("")
                            End If

                        End If

                    End If

                End If
            End If
            '=======================================================================================
        Catch ex As Exception
            Dim sFailed As String = ex.ToString

        End Try

    End Sub


    ''' <summary>
    ''' Set by subgroup rows in sections 6 and 7. When True, subtotals for sections 6 to 9 are also
    ''' added to list 8.
    ''' </summary>
    Friend bmCashFlowQuickSynopsis As Boolean
    ' ===============================================================================
    ' SUMMARY MAIN REPORT
    ' ===============================================================================
    Friend smSubDescriptionName() As String
    ' ================================================================================
    ' Summary Report variables
    ' ================================================================================
    Private svariable2 As String
    ''' <summary>
    ''' Packed fields of the last debt record. Sections 4 and 5 split them on cmChar to fill the
    ''' no-detail subtotal row.
    ''' </summary>
    Private svariable3 As String
    ''' <summary>
    ''' Index into iSubs, read in sections 4 and 5.
    ''' </summary>
    Private iSubsCount As Integer

End Module
