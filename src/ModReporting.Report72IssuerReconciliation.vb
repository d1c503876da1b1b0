' Builds a reconciliation report for VALREREL 72, one section code per call. Code 1 sets up the
' titles, the column headers and a fresh totals array. Code 3 turns one record into a detail row,
' 4 to 9 emit subtotal rows and break labels, and 10 emits the report total. Each call fills the
' shared RD array, then modfunListViewJoin joins it into a row for the list view and for the page
' list salPage; daTotals keeps one row of amounts per section, indexed like RD, so section 1 must
' run before any other. Choice 40 gets an extra trailing list column, and some totals are followed
' by balance-sheet, P&L and issue-cost recaps.
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Module ModReporting

    Private Sub psubVALREREL72ReconciliationReportForIssuers(ByVal isection As Integer)

        Dim i As Integer = 0
        Dim s As String = ""
        ' l decides whether this call writes any row; it is cleared when bmReportDetail is off for
        ' detail records or when the break level is inactive (iSubs(iSubTotal) not above 0).
        Dim l As Boolean = True
        Dim LastPage As Boolean = False
        ' Footer ends up in RD(0), the first cell of the row; every path that leaves l True
        ' replaces this default.
        Dim Footer As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Dim OutDate1 As String = ""
        Dim outdate2 As String = ""
        Dim Rate As String = ""
        Dim RateType As String = ""
        Dim Rate2 As String = ""
        ' These default to a blank so that VALREREL 40 total rows get an empty trailing column.
        Dim s56 = " "
        Dim s57 = " "
        Select Case isection

            Case 1 ' sort
                ' These two sums start at zero here and grow only in the detail section for choice
                ' 44.
                dVariable1 = 0
                dvariable2 = 0
                ' Rows 0 to 10 match the section codes and columns 0 to 23 match RD, so row 3
                ' holds the current record and rows 4 to 10 are printed by the total sections.
                daTotals = New Decimal(10, 23) {}

                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList

                ' MLVText is the list view's heading: the USC name, the balance date and, when
                ' more reports follow, a hint to move on.
                MLVText = modfunUSCname(smUSCchoice) & smFeed
                MLVText += "Ending balances as of " & sReportTitleLine
                If bmMoreReportsAreComing Then
                    MLVText += "    Click ""Finished F4"" for the next report." & smFeed
                Else
                    MLVText += smFeed
                End If

                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)

                imTitleLines = 4
                salPage.Add("Reconciliation Report " & sReportTitleLine2)
                imTitleLines += 1 'Add a line to the title's length
                salPage.Add("<Underline>")

                ' RF and RD have 24 slots, one per daTotals column; RF gets a code for each
                ' column, and RD gets the header text here and the cell values on later calls.
                RF = New String(23) {}
                RD = New String(23) {}

                RF(0) = "L17"
                RD(0) = "Reconciliation for " & sReportTitleLine

                Dim j As Integer = 0
                For j = 1 To 14
                    RF(j) = "R13"
                    Select Case j
                        Case 1 : RD(j) = "Par Begin"
                        Case 2 : RD(j) = "Premium Begin"
                        Case 3 : RD(j) = "Discount Begin"
                        Case 4 : RD(j) = "Book Value Begin"
                        Case 5 : RD(j) = "Par New"
                        Case 6 : RD(j) = "Premium New"
                        Case 7 : RD(j) = "Discount New"
                        Case 8 : RD(j) = "Par Repaid"
                        Case 9 : RD(j) = "Premium Income"
                        Case 10 : RD(j) = "Discount Expense"
                        Case 11 : RD(j) = "Par End"
                        Case 12 : RD(j) = "Premium End"
                        Case 13 : RD(j) = "Discount End"
                        Case 14 : RD(j) = "Book Value End"
                    End Select
                Next
                RF(15) = "R08" : RD(15) = "Begin Date"
                RF(16) = "R08" : RD(16) = "Maturity"
                RF(17) = "R07" : RD(17) = "EIR"
                RF(18) = "R07" : RD(18) = "Rate"
                ' Column 19 is headed PD but carries RateType (samRecord(11)) on every row, not a
                ' daTotals value.
                RF(19) = "R02" : RD(19) = "PD"
                RF(20) = "R13" : RD(20) = "Issue Cost Begin"
                RF(21) = "R13" : RD(21) = "Issue Cost New"
                RF(22) = "R13" : RD(22) = "Issue Cost Expense"
                RF(23) = "R13" : RD(23) = "Issue Cost End"

                ' The header row ("C") is joined only after all 24 headers are set.
                salPage.Add(modfunListViewJoin("C"))

            Case 3 ' detail

                ' save this record for later use
                s56 = samRecord(7)
                s57 = samRecord(30)
                ' sDetail1 is the record's type letter and outlives this call, so the break
                ' sections that follow take their P&L titles and total labels from the last detail
                ' seen.
                sDetail2 = samRecord(30)
                sDetail1 = UCase(samRecord(11))
                Dim saParse As String()
                ' samRecord(13) holds smdot-separated amounts: 0 par, 1 premium or discount, 2
                ' book value, 4 and 5 issued par and premium/discount, 6 interest expense, 7 issue
                ' cost, 8 issue cost end.
                saParse = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                ' A record that began before the span's first month opens with balances (columns 1
                ' to 4 and 20); later records count as new (columns 5 to 7 and 21). Only type "P"
                ' goes to the premium columns; any other letter goes to the discount columns.
                If modDateYYMM(samRecord(3)) < modDateYYMM(smVALREREL72ReportSpanBeginMonth) Then
                    daTotals(3, 1) = saParse(0)
                    If sDetail1 = "P" Then
                        daTotals(3, 2) = saParse(1)
                    Else
                        daTotals(3, 3) = saParse(1)
                    End If
                    daTotals(3, 4) = saParse(2)
                    daTotals(3, 20) = saParse(7)
                Else
                    daTotals(3, 5) = saParse(0)
                    If sDetail1 = "P" Then
                        daTotals(3, 6) = saParse(1)
                    Else
                        daTotals(3, 7) = saParse(1)
                    End If
                    daTotals(3, 21) = saParse(7)
                End If
                ' Issued amounts are added in both cases, so a record begun inside the period
                ' shows its start value plus its issues in the New columns.
                daTotals(3, 5) += saParse(4) 'issued
                If sDetail1 = "P" Then
                    daTotals(3, 6) += saParse(5) 'issued
                Else
                    daTotals(3, 7) += saParse(5) 'issued
                End If
                daTotals(3, 11) = samRecord(42)
                If sDetail1 = "P" Then
                    daTotals(3, 12) = samRecord(26)
                Else
                    daTotals(3, 13) = samRecord(26)
                End If
                daTotals(3, 14) = samRecord(17)
                ' Par Repaid is begin plus new minus end: with 1,000 begin, 500 new and 1,200 end,
                ' (1,200 - 1,500) * -1 gives 300.
                daTotals(3, 8) = (daTotals(3, 11) - (daTotals(3, 1) + daTotals(3, 5))) * -1
                If sDetail1 = "P" Then
                    daTotals(3, 9) = samRecord(24)
                Else
                    daTotals(3, 10) = samRecord(24)
                End If
                ' Only records with samRecord(59) empty enter the weighted rates, each weighted by
                ' its Par End. A rate that fails to convert leaves the rest of the block unrun, so
                ' that record adds nothing to the weighted sums or the denominator.
                If samRecord(59) = "" Then ' not paid off early
                    Try
                        daTotals(3, 15) = daTotals(3, 11) * samRecord(16) 'Begin EIR weighted Amount
                        daTotals(3, 16) = daTotals(3, 11) * samRecord(15) 'Begin Rate weighted Amount
                        daTotals(3, 17) += daTotals(3, 11) 'weighted amount denominator
                    Catch
                        daTotals(3, 15) = 0
                        daTotals(3, 16) = 0
                    End Try
                End If

                ' For VALREREL 44 only, record book values are accumulated into dVariable1 for "D" and
                ' dvariable2 for "P".
                If smUSCchoice = "44" Then
                    Select Case UCase(samRecord(11))
                        Case Is = "D" : dVariable1 += daTotals(isection, 4)
                        Case Is = "P" : dvariable2 += daTotals(isection, 4)
                    End Select
                End If

                ' Column 18 is the interest expense that the P&L recap's Net Expense line starts
                ' from.
                daTotals(3, 18) = saParse(6)
                Try
                    ' Column 19 is never printed by this report, since RD(19) takes RateType.
                    daTotals(3, 19) = samRecord(36)
                    If daTotals(3, 19) <> 0 Then
                        Dim iDummy As Double = samRecord(46)
                    End If
                Catch
                End Try
                daTotals(3, 22) = samRecord(55)
                daTotals(3, 23) = saParse(8)

                ' psubaddtotals runs before the bmReportDetail check, so every record reaches it
                ' even when detail rows are hidden; Exit Select then leaves with l False and no
                ' detail row is written.
                psubaddtotals()
                If Not bmReportDetail Then l = False : Exit Select
                Footer = samRecord(30)
                ' A record paid off early (samRecord(59) set) gets samRecord(60) and that date
                ' appended to its label.
                If samRecord(59) <> "" Then
                    Footer = Footer & " " & samRecord(60) & " " & ShowAnyDate(samRecord(59))
                End If
                ' These strings fill RD 15 to 19 on the detail row; total sections reset Rate and
                ' Rate2 and relabel outdate2 below.
                OutDate1 = ShowAnyDate(samRecord(3))
                outdate2 = ShowAnyDate(samRecord(12))
                Rate = samRecord(16)
                Rate2 = samRecord(15)
                RateType = samRecord(11)
            Case 4, 5
                ' An inactive break level (iSubs(iSubTotal) not above 0) writes nothing.
                If iSubs(iSubTotal) > 0 Then
                    iSubTotalRunningCount += 1
                    s = Trim(sTotalBreak(iSubTotal))
                    Footer = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                    If iSubs(iSubTotal) = 9 Or iSubs(iSubTotal) = 10 Then
                        Dim PLTitle As String = ""
                        Dim IEorDE As String = ""
                        If sDetail1 = "D" Or sDetail1 = "I" Then
                            IEorDE = "I"
                            If isection = 4 Then
                                Select Case smUSCchoice
                                    Case Is = "13", "40", "44", "49" : PLTitle = "DiscountP&L"
                                    Case Else : PLTitle = "DeferralP&L"
                                End Select
                            Else
                                PLTitle = "Offset"
                            End If
                        End If
                        If sDetail1 = "P" Or sDetail1 = "E" Then
                            IEorDE = "E"
                            If isection = 4 Then
                                Select Case smUSCchoice
                                    Case Is = "13", "40", "44", "49" : PLTitle = "PremiumP&L"
                                    Case Else : PLTitle = "DeferralP&L"
                                End Select
                            End If
                        End If
                        ' For VALREREL 44 the title is always blank. Combined with the check below,
                        ' this leaves just the break name.
                        If smUSCchoice = "44" Then PLTitle = ""

                        If smUSCchoice = "13" Or smUSCchoice = "44" Or smUSCchoice = "49" Then ' these have different PL titles
                            ' A blank title gets no colon. VALREREL 13 in section 4 with type "P"
                            ' gives "PremiumP&L: " followed by the break name.
                            If PLTitle <> "" Then PLTitle &= ": "
                        Else
                            ' For example, VALREREL 40 in section 4 with type "D" gives "DiscountP&L
                            ' GL: " followed by the break name.
                            PLTitle &= " GL: "
                        End If
                        PLTitle &= s
                        s = PLTitle
                    End If
                Else
                    l = False : Exit Select
                End If

            Case 6
                If iSubs(iSubTotal) > 0 Then
                    ' The footer ends in "for" because the label in s is written on the next row,
                    ' e.g. "Total count=1,234 for" above "All Discounts".
                    Footer = "Total count=" & Format(iaIDCount(isection), "#,##0") & " for"
                    ' LastPage makes the end of this call add the blank separator rows.
                    LastPage = True
                    Select Case iSubs(iSubTotal)
                        ' Level 11 labels the total by the last type letter; an unlisted letter
                        ' falls back to the break name.
                        Case Is = 11
                            Select Case UCase(sDetail1)
                                Case Is = "D" : s = "All Discounts"
                                Case Is = "E" : s = "Fee Expense"
                                Case Is = "I" : s = "Fee Income"
                                Case Is = "P" : s = "All Premiums"
                                Case Is = "N" : s = "Neither"
                                Case Else : s = Trim(sTotalBreak(iSubTotal))
                            End Select
                        Case Else
                            s = Trim(sTotalBreak(iSubTotal))
                    End Select
                Else
                    l = False : Exit Select
                End If
            Case 7, 8, 9
                ' Unlike sections 4 and 5, the subtotal counter advances here even when the level
                ' is inactive and nothing is written.
                iSubTotalRunningCount += 1
                Footer = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    s = Trim(sTotalBreak(iSubTotal))
                Else
                    l = False
                End If
            Case 10
                Footer = "Total count=" & Format(iaIDCount(isection), "#,##0")
                ' Section 10 writes no separate label row, so "Report" is not shown; its total row
                ' and recap follow.
                s = "Report"

        End Select
        If isection > 2 Then

            If isection > 3 Then
                ' has to be here bc it calculates values for later use
                Try

                    ' Total sections replace the record's rates with dollar-weighted averages,
                    ' column 15 over 17 for Rate and column 16 over 17 for Rate2. With 140,000 in
                    ' column 15 and 40,000 in column 17, Rate becomes 3.50000; both stay 0.00000
                    ' when column 15 is zero, and "$Weighted:" in the Maturity column marks them.
                    Rate = "0.00000"
                    Rate2 = "0.00000"
                    If daTotals(isection, 15) <> 0 Then

                        If daTotals(isection, 17) <> 0 Then
                            Rate = Format(daTotals(isection, 15) / daTotals(isection, 17), "#0.00000")
                        End If
                        If daTotals(isection, 16) <> 0 Then
                            Rate2 = Format(daTotals(isection, 16) / daTotals(isection, 17), "#0.00000")
                        End If
                    End If
                    outdate2 = "$Weighted:"
                Catch

                End Try
            End If

            ' RD is refilled from row isection of daTotals, with amounts shown to two decimals
            ' with thousands separators; columns 15 to 19 take the strings prepared above.
            RD(0) = Footer : RD(1) = Format(daTotals(isection, 1), "#,##0.00") : RD(2) = Format(daTotals(isection, 2), "#,##0.00") : RD(3) = Format(daTotals(isection, 3), "#,##0.00") : RD(4) = Format(daTotals(isection, 4), "#,##0.00")
            RD(5) = Format(daTotals(isection, 5), "#,##0.00") : RD(6) = Format(daTotals(isection, 6), "#,##0.00") : RD(7) = Format(daTotals(isection, 7), "#,##0.00") : RD(8) = Format(daTotals(isection, 8), "#,##0.00")
            RD(9) = Format(daTotals(isection, 9), "#,##0.00") : RD(10) = Format(daTotals(isection, 10), "#,##0.00") : RD(11) = Format(daTotals(isection, 11), "#,##0.00") : RD(12) = Format(daTotals(isection, 12), "#,##0.00") : RD(13) = Format(daTotals(isection, 13), "#,##0.00") : RD(14) = Format(daTotals(isection, 14), "#,##0.00")
            RD(15) = OutDate1 : RD(16) = outdate2 : RD(17) = Rate : RD(18) = Rate2 : RD(19) = RateType
            RD(20) = Format(daTotals(isection, 20), "#,##0.00") : RD(21) = Format(daTotals(isection, 21), "#,##0.00") : RD(22) = Format(daTotals(isection, 22), "#,##0.00") : RD(23) = Format(daTotals(isection, 23), "#,##0.00")
            If l Then
                salPage.Add(modfunListViewJoin("Y"))
                ' For VALREREL 40 the row just added to the list is rewritten with one extra trailing
                ' column. That column holds samRecord(7) on detail rows and a blank on total rows.
                ' On detail rows, the first column also shows samRecord(30) in place of the
                ' footer.
                Select Case smUSCchoice
                    Case "40"
                        Dim c = CStr(MLV(MLV.Count - 1))
                        If isection = 3 Then
                            ' Only the list-view copy changes; salPage keeps the row as joined. So
                            ' when a payoff note was appended to Footer, the list view drops it.
                            RD(0) = s57
                        End If

                        MLV(MLV.Count - 1) = Join(RD, cmChar) & cmChar & s56
                End Select
            End If
            If isection > 3 Then
                ' RD is now reused for the break label, which total sections write in the first
                ' cell after their total row.
                For i = 0 To UBound(RD)
                    RD(i) = ""
                Next
                RD(0) = s
                If l = True Then
                    If isection <> 10 Then
                        ' The joined row's return value is dropped and only the plain label goes
                        ' to salPage, so the page shows one text line while the list view gets a
                        ' full row.
                        modfunListViewJoin("Y")
                        salPage.Add(RD(0))
                        Select Case smUSCchoice
                            Case "40"
                                Dim c = CStr(MLV(MLV.Count - 1))
                                s56 = " " 'forceIt
                                MLV(MLV.Count - 1) = Join(RD, cmChar) & cmChar & s56
                        End Select
                    End If

                    RD(0) = ""
                    ' Sections 4 and 5 get color and a box inserted into salPage; section 6 colors
                    ' only its first column.
                    If isection > 3 And isection < 7 Then
                        If isection <> 6 Then
                            psubAddColor(isection)
                            salPage = moddata.moddatasubInsertBox(salPage, 2, 0)
                        Else
                            psubAddColorFirstColumn(7)
                        End If
                    End If

                    Dim bNewRecord As Boolean = False

                    ' When a total row is written, recaps follow it for sections 5 and 10, and for
                    ' section 4 only outside the business version.
                    If isection = 5 Or isection = 10 Then bNewRecord = True
                    If isection = 4 Or isection = 5 Then
                        If Not bmVALREREL72BusinessVersion Then bNewRecord = True
                    End If

                    If bNewRecord Then
                        For i = 0 To UBound(RD)
                            RD(i) = ""
                        Next
                        salPage.Add(modfunListViewJoin("Y"))
                        RD(0) = "For the period " & sReportTitleLine
                        RD(1) = "BALANCE SHEET RECAP" : RD(2) = "PAR" : RD(3) = "" : RD(4) = "PREMIUMS" : RD(5) = "" : RD(6) = "DISCOUNTS" : RD(7) = "" : RD(8) = "BOOK VALUE"
                        salPage.Add(modfunListViewJoin("Y"))
                        ' The book value column stacks Par End + Premium End - Discount End = Book
                        ' Value End, then subtracts Book Value Begin to give the change.
                        RD(0) = "" : RD(1) = "Par Begin" : RD(2) = Format(daTotals(isection, 1), "#,##0.00") : RD(3) = "Premium Begin" : RD(4) = Format(daTotals(isection, 2), "#,##0.00") : RD(5) = "Discount Begin" : RD(6) = Format(daTotals(isection, 3), "#,##0.00") : RD(7) = "Par End" : RD(8) = Format(daTotals(isection, 11), "#,##0.00")
                        salPage.Add(modfunListViewJoin("Y"))
                        RD(0) = "" : RD(1) = "Par New +" : RD(2) = Format(daTotals(isection, 5), "#,##0.00") : RD(3) = "Premium New +" : RD(4) = Format(daTotals(isection, 6), "#,##0.00") : RD(5) = "Discount New +" : RD(6) = Format(daTotals(isection, 7), "#,##0.00") : RD(7) = "Premium End +" : RD(8) = Format(daTotals(isection, 12), "#,##0.00")
                        salPage.Add(modfunListViewJoin("Y"))
                        RD(0) = "" : RD(1) = "Par Repaid -" : RD(2) = Format(daTotals(isection, 8), "#,##0.00") : RD(3) = "Premium Income -" : RD(4) = Format(daTotals(isection, 9), "#,##0.00") : RD(5) = "Discount Expense -" : RD(6) = Format(daTotals(isection, 10), "#,##0.00") : RD(7) = "Discount End -" : RD(8) = Format(daTotals(isection, 13), "#,##0.00")
                        salPage.Add(modfunListViewJoin("Y"))
                        RD(0) = "" : RD(1) = "Par End =" : RD(2) = Format(daTotals(isection, 11), "#,##0.00") : RD(3) = "Premium End =" : RD(4) = Format(daTotals(isection, 12), "#,##0.00") : RD(5) = "Discount End =" : RD(6) = Format(daTotals(isection, 13), "#,##0.00") : RD(7) = "Book Value End =" : RD(8) = Format(daTotals(isection, 14), "#,##0.00")
                        salPage.Add(modfunListViewJoin("Y"))
                        RD(0) = "" : RD(1) = "" : RD(2) = "" : RD(3) = "" : RD(4) = "" : RD(5) = "" : RD(6) = "" : RD(7) = "Book Value Begin -" : RD(8) = Format(daTotals(isection, 4), "#,##0.00")
                        salPage.Add(modfunListViewJoin("Y"))
                        ' Each change is end minus begin: par of 1,000 at start and 800 at end
                        ' gives -200.00.
                        RD(0) = "" : RD(1) = "Par Change =" : RD(2) = Format(daTotals(isection, 11) - daTotals(isection, 1), "#,##0.00") : RD(3) = "Premium Change =" : RD(4) = Format(daTotals(isection, 12) - daTotals(isection, 2), "#,##0.00") : RD(5) = "Discount Change =" : RD(6) = Format(daTotals(isection, 13) - daTotals(isection, 3), "#,##0.00") : RD(7) = "Book Value Change =" : RD(8) = Format(daTotals(isection, 14) - daTotals(isection, 4), "#,##0.00")
                        salPage.Add(modfunListViewJoin("Y"))
                        For i = 0 To UBound(RD)
                            RD(i) = ""
                        Next
                        salPage.Add(modfunListViewJoin("Y"))
                        ' Rate2 here is the weighted coupon computed above for this section's
                        ' totals.
                        RD(0) = "$Dollar weighted coupon rate: " & Rate2 : RD(1) = "P&L RECAP" : RD(2) = "" : RD(3) = "" : RD(4) = "ISSUE COST RECAP"
                        salPage.Add(modfunListViewJoin("Y"))
                        RD(0) = "" : RD(1) = "Interest Expense" : RD(2) = Format(daTotals(isection, 18), "#,##0.00") : RD(3) = "" : RD(4) = "Issue Cost Begin" : RD(5) = Format(daTotals(isection, 20), "#,##0.00")
                        salPage.Add(modfunListViewJoin("Y"))
                        RD(0) = "(the report excludes records finalized" : RD(1) = "Premium Income -" : RD(2) = Format(daTotals(isection, 9), "#,##0.00") : RD(3) = "" : RD(4) = "Issue Cost New +" : RD(5) = Format(daTotals(isection, 21), "#,##0.00")
                        salPage.Add(modfunListViewJoin("Y"))
                        RD(0) = "prior to the beginning of the period" : RD(1) = "Discount Expense +" : RD(2) = Format(daTotals(isection, 10), "#,##0.00") : RD(3) = "" : RD(4) = "Issue Cost Expense -" : RD(5) = Format(daTotals(isection, 22), "#,##0.00")
                        salPage.Add(modfunListViewJoin("Y"))
                        RD(0) = "and records having a Begin Date" : RD(1) = "Issue Cost Expense +" : RD(2) = Format(daTotals(isection, 22), "#,##0.00") : RD(3) = "" : RD(4) = "Issue Cost End =" : RD(5) = Format(daTotals(isection, 23), "#,##0.00")
                        salPage.Add(modfunListViewJoin("Y"))
                        RD(3) = "" : RD(4) = "" : RD(5) = ""
                        ' Net Expense = interest expense - premium income + discount expense +
                        ' issue cost expense; e.g. 5,000 - 300 + 200 + 100 gives 5,000.00.
                        RD(0) = "after the end of the period)" : RD(1) = "Net Expense =" : RD(2) = Format(daTotals(isection, 18) - daTotals(isection, 9) + daTotals(isection, 10) + daTotals(isection, 22), "#,##0.00")
                        salPage.Add(modfunListViewJoin("Y"))
                        ' Section 5 adds one more blank row after its recap.
                        If isection = 5 Then
                            For i = 0 To UBound(RD)
                                RD(i) = ""
                            Next
                            salPage.Add(modfunListViewJoin("Y"))
                        End If
                    End If


                    ' Blank rows separate the final section 6 total from what follows. VALREREL 40 gets
                    ' two blank page lines.
                    If LastPage Then
                        For i = 0 To UBound(RD)
                            RD(i) = ""
                        Next

                        ' As with the label row, this blank row goes only to the list view;
                        ' salPage gets plain " " lines instead.
                        modfunListViewJoin("Y")
                        Select Case smUSCchoice
                            Case "40"
                                Dim c = CStr(MLV(MLV.Count - 1))
                                s56 = " " 'forceIt
                                MLV(MLV.Count - 1) = Join(RD, cmChar) & cmChar & s56
                                salPage.Add(" ")
                        End Select
                        salPage.Add(" ")
                    End If
                End If
            End If
        End If

    End Sub


End Module
