' Two report handlers for the bond issuer's accrued interest and its reversal, each called once
' per report section number. Section 1 resets the module's totals, warning counters, list view
' collections and page heading; it must run first because it sizes RD, RF and daTotals and creates
' salPage. Section 3 handles one detail record: it splits field 13 on smdot into accrual parts and
' loads row 3 of daTotals before calling psubaddtotals. Sections 4 to 9 write control break lines,
' and sections 4 and 5 also make a journal entry when the break is on field 9 or 10. Section 10
' writes the report totals and, unless bmMarketing is set, a block of explanatory footnotes.
Option Strict Off
Option Explicit On

Partial Module ModReporting
    ' The interest accrual and its reversal for the bond issuer (VALREREL 574): the records and
    ' columns of the VALREREL 72 pair (field 13 dot parts: accrue-from date, the interest expense
    ' and interest payable GL accounts, then the calculated accrual parts), posted as interest
    ' expense against interest payable.

    Private Sub psubVALREREL574INTERESTACCRUAL(ByVal isection As Integer)
        Dim iReportLines As Integer = 0
        Dim sSectionTitle As String = ""
        Dim bWriteLine As Boolean = True  'turn of reporting lines per a control break
        Dim bNoPrinter As Boolean = False 'used to suppress Page Totals
        ' Default text for the first column; the detail and break sections overwrite it with their
        ' own label before the row is built.
        Dim sPartCount As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        ' These date and frequency parts are filled only in the detail section, so break and total
        ' rows leave those columns blank.
        Dim sPartAccrualDate As String = ""
        Dim sPartCouponPaymentDate As String = ""
        Dim sPartMaturityDate As String = ""
        Dim sPartBeginDate As String = ""
        Dim sPartCouponFrequency As String = ""

        Select Case isection
            Case 1 'page format and headings
                ' dVariable1 and dvariable2 count through the whole run and are read only by
                ' section 10 to decide whether the warning and legend footnotes are printed.
                dVariable1 = 0.0#  'initalize subcount of *warning counts, for Missing or equal to 0.00
                dvariable2 = 0.0#  'initalize subcount of records with matured date equal to accrue period
                ' Rows 0 to 10 are indexed by section number. Columns used are 1 earned, 2 this
                ' period's accrual, 3 running accrued, 4 purchased interest, 5 total accrued and 6
                ' days.
                ReDim daTotals(10, 8)

                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList
                MLVText = ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & smFeed
                If bmMoreReportsAreComing Then
                    MLVText = MLVText & "Click ""Finished F4"" for the next report." & smFeed
                End If
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & cmPageNumber)

                ' imTitleLines counts the heading lines and grows by one for each optional or
                ' added title line, so it stays in step with what is added to salPage.
                imTitleLines = 4
                If sReportTitleLine2 <> "" Then
                    'sReportTitleLine2 equals Run or Accrual Monthly Totals, Quarterly Total, Annual Total
                    salPage.Add(sReportTitleLine2)
                    imTitleLines += 1
                End If

                ' The year is read from the seventh to tenth characters of the reporting month
                ' string, so that string must be at least ten characters long or Substring throws.
                salPage.Add("ACCRUED INTEREST REPORT for " & modFunGetAlphaFullMonth(smVALREREL72AccrualReportingMonth) & ", " & smVALREREL72AccrualReportingMonth.Substring(6, 4))
                imTitleLines += 1
                salPage.Add("<Underline>")

                ' Twelve columns, 0 to 11. Every later section writes all of RD(0) to RD(11), so
                ' these sizes must match the indexes used below.
                ReDim RF(11)
                ReDim RD(11)

                RF(0) = "L16" : RD(0) = "ID   Reporting for: " & sReportTitleLine
                RF(1) = "R12" : RD(1) = "Accrue From"
                RF(2) = "R12" : RD(2) = sReportTitleLine & " Accrual"
                RF(3) = "R12" : RD(3) = "Running Accrued"
                RF(4) = "R11" : RD(4) = "Purchased Interest"
                RF(5) = "R12" : RD(5) = "Total Accrued"
                RF(6) = "R09" : RD(6) = "Next Due"
                RF(7) = "R09" : RD(7) = "Begin"
                RF(8) = "R09" : RD(8) = "Mature"
                RF(9) = "R12" : RD(9) = sReportTitleLine & " Earned"
                RF(10) = "R11" : RD(10) = "Earned-Accrual"
                RF(11) = "R04" : RD(11) = "PPY"

                ' The heading row is first joined from the full titles; RD(4) and RD(10) are then
                ' shortened and the last salPage entry is replaced by a join of the shorter texts.
                salPage.Add(modfunListViewJoin("C"))
                RD(4) = "Purchased Int"
                RD(10) = "Earn-Accr"  'Works here instead of a second line.
                salPage(salPage.Count - 1) = modfunListViewJoinSalPageOnly(0, 11)
            Case 3 'detail line
                ' The code below reads parts 0, 5, 6, 7 and 8, so field 13 needs at least nine
                ' dot-separated parts or the indexing throws.
                Dim sData() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)

                ' sDetail1 is module level and keeps the last detail record's line type; section 6
                ' reads it to name the Discounts, Premiums and similar totals.
                sDetail1 = sData(7) 'cmLineType
                Dim bPurchasedInterest = False
                ' A trailing "*" on field 30 marks purchased interest. The length test comes first
                ' because Substring on an empty string would throw.
                If Len(samRecord(30)) > 0 AndAlso samRecord(30).Substring(Len(samRecord(30)) - 1, 1) = "*" Then bPurchasedInterest = True

                daTotals(3, 1) = CDec(sData(8))
                daTotals(3, 2) = CDec(sData(5))  'Current PMT
                daTotals(3, 3) = CDec(sData(6))  'Total Accrue
                ' With no coupon payment value in field 57, all three accrual amounts are zeroed
                ' and a warning is appended to field 30, which becomes this row's label below.
                If samRecord(57) = "" Then
                    dVariable1 += 1     'Missing or 0.00 coupon payment
                    samRecord(30) &= " *WARNING: Accrual = 0.00"
                    daTotals(3, 1) = 0
                    daTotals(3, 2) = 0
                    daTotals(3, 3) = 0
                End If
                ' This runs after the zeroing, so a purchased-interest record shows no current
                ' accrual whatever its dot parts hold; the running accrued in column 3 is kept.
                If bPurchasedInterest Then daTotals(3, 2) = 0   'no current PMT

                daTotals(3, 4) = CDec(samRecord(58))
                ' Total accrued is running accrued plus purchased interest; for example 1,200.00
                ' running and 300.00 purchased gives 1,500.00.
                daTotals(3, 5) = daTotals(3, 3) + daTotals(3, 4)
                ' CDec of field 58 above throws on non-numeric text, but a days value CDec cannot
                ' convert is ignored here and daTotals(3,6) keeps what it held before.
                Try
                    daTotals(3, 6) = CDec(samRecord(17))
                Catch
                End Try
                ' Row 3 is complete before this call, and it is made before the detail check
                ' below, so totals are gathered even when detail lines are not printed.
                psubaddtotals()

                If bmReportDetail = False Then bWriteLine = False : Exit Select

                sPartCount = samRecord(30)

                ' When field 59 holds a date, the label gains field 60 and that date after the
                ' record's own text.
                If samRecord(59) <> "" Then sPartCount += " " & samRecord(60) & " " & moddata.ShowAnyDate(samRecord(59))

                sPartAccrualDate = moddata.ShowAnyDate(sData(0))
                sPartCouponPaymentDate = moddata.ShowAnyDate(samRecord(61))
                sPartMaturityDate = moddata.ShowAnyDate(samRecord(3))
                sPartBeginDate = moddata.ShowAnyDate(samRecord(12)) 'cmBeginDate
                sPartCouponFrequency = pfunModReportSwitchVALREREL72CouponFrequency(samRecord(57))
                ' A frequency of "0" means accrue only, so the Next Due column shows "AccrueOnly"
                ' instead of a date.
                If sPartCouponFrequency = "0" Then sPartCouponPaymentDate = "AccrueOnly"

                ' For purchased interest with a date in field 59, Next Due becomes "*", then the
                ' first letter of field 60, then the date; field 60 "Matured" gives "*M" and that
                ' date, matching the legend in section 10. Without that date both columns read
                ' "Done".
                If bPurchasedInterest Then  'overrides samRecord() and sData() values
                    If samRecord(59) <> "" Then
                        dvariable2 += 1     'Matured date equal or less than accrual date
                        sPartCouponPaymentDate = "*"
                        If samRecord(60) <> "" Then sPartCouponPaymentDate &= samRecord(60).Substring(0, 1)
                        sPartCouponPaymentDate &= moddata.ShowAnyDate(samRecord(59))
                        ' The Accrue From column takes the same starred text when the reporting
                        ' month's year-month is later than the field 59 date's, or else when the
                        ' accrue-from part is in or after the reporting month; otherwise it keeps
                        ' its formatted date.
                        If modDateYYMM(smVALREREL72AccrualReportingMonth) > modDateYYMM(samRecord(59)) Then
                            sPartAccrualDate = sPartCouponPaymentDate
                        Else
                            If modDateYYMM(sData(0)) >= modDateYYMM(smVALREREL72AccrualReportingMonth) Then
                                sPartAccrualDate = sPartCouponPaymentDate
                            End If
                        End If
                    Else
                        sPartAccrualDate = "Done"
                        sPartCouponPaymentDate = "Done"
                    End If
                End If

            Case 4, 5 'VALREREL or DIA subtotal Balance Sheet or P&L book value with control break
                ' A break level with iSubs of zero has no break field, so its row is suppressed;
                ' the counts still come from iaIDCount for this section.
                If iSubs(iSubTotal) > 0 Then
                    iSubTotalRunningCount += 1
                    sSectionTitle = Trim(sTotalBreak(iSubTotal))
                    sPartCount = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")

                    ' In this single-line If, everything after Then belongs to it: the title is
                    ' cleared only for a blank break value, and when that blank group holds every
                    ' work record the row is suppressed and the running count reset.
                    If UCase(sSectionTitle) = "<BLANK VALUE>" Then sSectionTitle = "" : If iaIDCount(isection) = salWorkRecords.Count Then bWriteLine = False : iSubTotalRunningCount = 0  'print title line 1 time

                    'MAKE JV for MLV 
                    If iSubs(iSubTotal) = 9 Or iSubs(iSubTotal) = 10 Then
                        ' sTitleDC is always "E" here; only the account name and the description
                        ' change between the two sections.
                        Dim sTitleACname = "" : Dim sTitleDC = ""
                        sTitleDC = "E"
                        Dim sTitleDesc = "Interest Expense Accrual"
                        ' The issuer's accrual is an expense: section 4 posts the debit (interest
                        ' expense) side and section 5 the credit (interest payable) side.
                        If isection = 4 Then
                            sTitleACname = "AccrualDebit"
                            sTitleDesc &= " Debit"
                        Else
                            sTitleACname = "AccrualCredit"
                            sTitleDesc &= " Credit"
                        End If
                        ' The journal amount is column 2, this period's accrual for the break
                        ' group; a group that sums to zero makes no journal entry.
                        Dim amount As Decimal = daTotals(isection, 2)
                        If amount <> 0D Then psubMakeJV(isection, sTitleDC, sSectionTitle, sTitleDesc, amount, iSubTotalRunningCount)
                        ' The row title becomes the account name, a colon and the break value, for
                        ' example "AccrualDebit: " followed by the value.
                        sTitleACname &= ": " & sSectionTitle
                        sSectionTitle = sTitleACname
                    End If 'MAKE JV for MLV 

                Else
                    bWriteLine = False
                End If

            ' Section 6 prints a count total and sets bNoPrinter so a blank line follows it.
            Case 6
                If iSubs(iSubTotal) > 0 Then
                    sPartCount = "Total count=" & Format(iaIDCount(isection), "#,##0")
                    bNoPrinter = True   'cmSubTotal (no .Printer line)
                    ' For break 11 the title comes from sDetail1, the line type of the last detail
                    ' record processed, and falls back to the break text for any other code.
                    If iSubs(iSubTotal) = 11 Then  '(many sTotalbreaks with same eq., in pfunModReportAssignSubTotalBreaks)
                        Select Case UCase(sDetail1) 'cmLineType
                            Case "D" : sSectionTitle = "Discounts"
                            Case "P" : sSectionTitle = "Premiums"
                            Case "N" : sSectionTitle = "Neither"
                            Case "E" : sSectionTitle = "Expense"
                            Case "I" : sSectionTitle = "Income"
                            Case Else : sSectionTitle = Trim(sTotalBreak(iSubTotal))
                        End Select
                    Else
                        sSectionTitle = Trim(sTotalBreak(iSubTotal))
                    End If
                Else
                    bWriteLine = False
                End If

            Case 7, 8, 9
                ' Unlike sections 4 and 5, the running subtotal number grows here even when the
                ' row is later suppressed.
                iSubTotalRunningCount += 1
                sPartCount = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")

                If iSubs(iSubTotal) > 0 Then
                    sSectionTitle = Trim(sTotalBreak(iSubTotal))
                Else
                    bWriteLine = False
                End If
            Case 10 'report totals
                ' The report total row uses the same column layout as the detail rows, filled from
                ' row 10 of daTotals.
                sPartCount = "Total count=" & Format(iaIDCount(isection), "#,##0")
                sSectionTitle = "Report Totals"
        End Select

        ' Section 1 returns with only the heading built; every later section fills the twelve
        ' columns from its own daTotals row.
        If isection > 2 Then
            RD(0) = sPartCount
            RD(1) = sPartAccrualDate
            RD(2) = Format(daTotals(isection, 2), "#,##0.00")
            RD(3) = Format(daTotals(isection, 3), "#,##0.00")
            RD(4) = Format(daTotals(isection, 4), "#,##0.00")
            RD(5) = Format(daTotals(isection, 5), "#,##0.00")
            RD(6) = sPartCouponPaymentDate
            RD(7) = sPartBeginDate
            RD(8) = sPartMaturityDate
            ' The Earned column shows column 1, and the next column is earned less accrual; for
            ' example 500.00 earned and 350.00 accrued shows 150.00.
            RD(9) = Format(daTotals(isection, 1), "#,##0.00")
            RD(10) = Format(daTotals(isection, 1) - daTotals(isection, 2), "#,##0.00")
            RD(11) = sPartCouponFrequency


            ' The joined row is added, then that entry is overwritten with the count label alone,
            ' and the figures follow as a second page line with an empty first column.
            If bWriteLine = True Then
                salPage.Add(modfunListViewJoin("Y"))
                ' Break rows name their group after the count, as in "ST2 Count=14 for" and the
                ' break title.
                If isection > 3 Then sPartCount &= " for " & sSectionTitle
                salPage(salPage.Count - 1) = sPartCount : sPartCount = ""
                RD(0) = ""
                salPage.Add(modfunListViewJoinSalPageOnly(0, 11))
            End If

            ' For breaks and totals, RD is then cleared and refilled with only the section title
            ' before it is joined again.
            If isection > 3 Then
                For iReportLines = 0 To UBound(RD)
                    RD(iReportLines) = ""
                Next
                RD(0) = sSectionTitle

                If bWriteLine = True Then
                    modfunListViewJoin("Y")
                    RD(0) = ""
                    ' Colour and the box are added only for the balance sheet, P&L and section 6
                    ' breaks, not for sections 7 to 10.
                    If isection > 3 And isection < 7 Then
                        psubAddColor(isection)
                        salPage = moddatasubInsertBox(salPage, 2, 0)
                    End If

                    If bNoPrinter Then modfunListViewJoin("Y") : salPage.Add(" ") 'for a blank line
                End If
            End If

            If isection = 10 Then
                If bmMarketing = False Then

                    ' Each of the twelve footnote lines goes both to salPage and to MLVText; case
                    ' 2 may add the warning and the legend before its own text.
                    For iReportLines = 0 To 11
                        Select Case iReportLines
                            Case 0 : RD(0) = ""
                            Case 1 : RD(0) = "ACCRUED INTEREST REPORT for " & modFunGetAlphaFullMonth(smVALREREL72AccrualReportingMonth) & ", " & smVALREREL72AccrualReportingMonth.Substring(6, 4) 'smVALREREL72AccruingMonth used for monthly param here
                            Case 2
                                If dVariable1 > 0 Then
                                    ' The warning counts the records zeroed in the detail section
                                    ' because field 57 was empty; modfunPlural picks "record" or
                                    ' "records" from that count.
                                    RD(0) = "* WARNING: Accrual is 0.00 for " & CStr(dVariable1) & modfunPlural(CInt(dVariable1), " record", " records") & " missing spreadsheet column R, Coupon payment date."
                                    salPage.Add(modfunListViewJoin("Y"))
                                    salPage(salPage.Count - 1) = RD(0)
                                    MLVText &= RD(0) & smFeed
                                End If

                                If dvariable2 > 0 Then
                                    ' Printed only when at least one purchased-interest record
                                    ' carried an event date, which is when the starred letters
                                    ' appear in the Next Due column.
                                    RD(0) = "*M=Matured date, *S=Sold date, *C=Called date, *P=Paydowns, Par to zero date, *Other"
                                    salPage.Add(modfunListViewJoin("Y"))
                                    salPage(salPage.Count - 1) = RD(0)
                                    MLVText &= RD(0) & smFeed
                                End If

                                RD(0) = sReportTitleLine & " Accrual = this month's accrual for posting to general ledger"
                            Case 3 : RD(0) = "Running Accrued is prior accrued plus this month's accrual"
                            Case 4 : RD(0) = "Total Accrued = Running Accrued + Purchased Interest"
                            Case 5 : RD(0) = "     Total Accrued should tie to Payable accounts (after posting)"
                            Case 6 : RD(0) = "     Purchased interest would have been posted to a Payable account outside of this system."
                            Case 7 : RD(0) = sReportTitleLine & " Earned = interest earned for the entire month"
                            Case 8 : RD(0) = "Earned - Accrual = Interest due this month which was not, nor will be accrued"
                            Case 9 : RD(0) = "     This is partial month's interest in the month a payment is due"
                            Case 10 : RD(0) = "PPY = Payments per year.  0 = Accrue only, no Reversals"
                            Case 11 : RD(0) = "Records with a Begin Date later than Accrual month are excluded from this report"
                        End Select

                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0)
                        MLVText &= smFeed
                    Next

                End If
            End If
        End If
    End Sub




#Region "VALREREL574 Interest Accrual Reversal"

    ''' <summary>
    ''' Reports the reversal of the prior accruals. It follows the same section order as the accrual
    ''' report, with ten columns and a journal amount taken from the total accrued.
    ''' </summary>
    Private Sub psubVALREREL574INTERESTACCRUALREVERSAL(ByVal isection As Integer)
        Dim ii As Integer = 0
        Dim sBreakText As String = ""
        Dim bAllowReport As Boolean = True
        Dim bAllowAddition As Boolean = False
        ' Default first-column text; detail and break rows replace it.
        Dim sIDCount As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Dim sDateMat As String = ""
        Dim sSold As String = ""
        Dim sAccrueFromDateCurrent As String = ""
        Dim sNextInt As String = ""
        Dim sNextDue As String = ""
        Dim sPPY As String = ""

        Select Case isection
            Case 1 'Initialize
                dVariable1 = 0
                dvariable2 = 0
                ReDim daTotals(10, 8)
                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList
                MLVText = modfunUSCname(smUSCchoice) & smFeed
                If bmMoreReportsAreComing = True Then
                    MLVText = MLVText & "Click ""Finished F4"" for the next report." & smFeed
                End If
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
                imTitleLines = 4
                If sReportTitleLine2 <> "" Then
                    salPage.Add(sReportTitleLine2)
                    imTitleLines = imTitleLines + 1
                End If
                salPage.Add("ACCRUAL REVERSAL REPORT for " & modFunGetAlphaFullMonth(smVALREREL72AccrualReportingMonth) & ", " & smVALREREL72AccrualReportingMonth.Substring(6, 4))
                imTitleLines = imTitleLines + 1
                ' sLastDay is the date one month before the reporting month, used to title the
                ' accrued-through column with the previous month.
                Dim sLastDay As String = ChangeDateToMDY(modAddTime(modGetDate(smVALREREL72AccrualReportingMonth, True), -1, 1)) 'add negative 1 month before this one
                salPage.Add("<Underline>")
                ' Ten columns, 0 to 9; all later sections write RD(0) to RD(9).
                ReDim RF(9)
                ReDim RD(9)
                RF(0) = "L20"
                RD(0) = "ID   Reporting for: " & sReportTitleLine
                RF(1) = "R10"
                RD(1) = "Due Date"
                RF(2) = "R12"
                RD(2) = "Accrued From"
                RF(3) = "R20"
                RD(3) = "Accrued thru " & modfunGetAlphaMonthTickYear(sLastDay)
                RF(4) = "R14"
                RD(4) = "Purchased Interest"
                RF(5) = "R14"
                RD(5) = "Reversal"
                RF(6) = "R10"
                RD(6) = "Begin"
                RF(7) = "R10"
                RD(7) = "Mature"
                RF(8) = "R11"
                RD(8) = "Next Due"
                RF(9) = "R04"
                RD(9) = "PPY"
                salPage.Add(modfunListViewJoin("C"))
                RD(4) = "Purchased Int"

                salPage(salPage.Count - 1) = modfunListViewJoinSalPageOnly(0, 9)
            Case 3 'detail


                ' The code below reads parts 0, 5, 6, 7 and 8 of field 13, so at least nine dot
                ' parts are needed.
                Dim aFields() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text) 'spreadsheet start seq 57 sorted

                sDetail1 = aFields(7)

                Dim bIsFDICBrokeredDeposit As Boolean = False
                ' A trailing "*" on field 30 sets this flag; the outer length test keeps Substring
                ' off an empty string.
                If Len(samRecord(30)) > 0 Then
                    If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) = "*" Then
                        bIsFDICBrokeredDeposit = True
                    End If
                End If

                ' With Option Strict Off these string parts are converted to Decimal on
                ' assignment, so a non-numeric part throws here.
                daTotals(3, 1) = aFields(8) 'PurchIntBAMTR
                daTotals(3, 2) = aFields(5) 'CalcAmountBAMTR
                daTotals(3, 3) = aFields(6) 'CalcTotalToDueDate
                ' An empty field 57 zeroes all three amounts and adds the warning to the label;
                ' this reversal warning text has no leading "*".
                If samRecord(57) = "" Then 'spreadsheets Coupon/Int payment date
                    dVariable1 = dVariable1 + 1
                    samRecord(30) = samRecord(30) & " WARNING: Accrual = 0.00"
                    daTotals(3, 1) = 0 'PurchIntBAMTR
                    daTotals(3, 2) = 0 'CalcAmountBAMTR
                    daTotals(3, 3) = 0 'CalcTotalToDueDate
                End If
                ' This runs after the zeroing, so only column 2 is cleared for a flagged record,
                ' while column 3 feeds the total below.
                If bIsFDICBrokeredDeposit = True Then
                    daTotals(3, 2) = 0 'CalcAmountBAMTR
                End If
                'daTotals(3, 3) is needed below
                daTotals(3, 4) = samRecord(58) 'reversal, Prin amount fromSpreadsheet
                ' Column 5 is the reversal amount, column 3 plus column 4; for example 1,200.00
                ' accrued and 300.00 purchased reverses 1,500.00.
                daTotals(3, 5) = daTotals(3, 3) + daTotals(3, 4)
                ' Unlike the accrual report, this days assignment has no Try, so a non-numeric
                ' field 17 throws.
                daTotals(3, 6) = samRecord(17) 'Days
                psubaddtotals()

                ' Totals were already gathered above, so turning detail off hides rows without
                ' changing the totals.
                If bmReportDetail = False Then
                    bAllowReport = False
                Else
                    sIDCount = samRecord(30)
                    If samRecord(59) <> "" Then
                        sIDCount = sIDCount & " " & samRecord(60) & " " & ShowAnyDate(samRecord(59))
                    End If
                    sDateMat = ShowAnyDate(samRecord(61)) 'Matur or next int can be called; sell, or next int can be mat on or next int can be even a paydownmonth int
                    sSold = ShowAnyDate(aFields(0)) 'left column
                    sAccrueFromDateCurrent = ShowAnyDate(samRecord(3)) 'Lastintdue date
                    sNextDue = ShowAnyDate(samRecord(12))
                    sNextInt = pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(smVALREREL72AccrualReportingMonth)
                    sNextInt = ShowAnyDate(samRecord(61))  'spreadsheet R

                    ' PPY here comes from ModCouponPayFreq of field 57.
                    sPPY = ModCouponPayFreq(samRecord(57))

                    ' When field 59 holds a date, Next Due becomes "*", the first letter of field
                    ' 60 and that date, and the Due Date column takes the same text; without that
                    ' date both read "Done".
                    If bIsFDICBrokeredDeposit = True Then 'highlight difference that an FDIC Brokered deposit is not aamortized
                        If samRecord(59) <> "" Then
                            dvariable2 = dvariable2 + 1
                            sNextInt = "*"
                            If samRecord(60) <> "" Then
                                sNextInt = sNextInt & samRecord(60).Substring(0, 1)
                            End If
                            sNextInt = sNextInt & ShowAnyDate(samRecord(59))
                            sDateMat = sNextInt
                            If modDateYYMM(smVALREREL72AccrualReportingMonth) > modDateYYMM(samRecord(59)) Then
                                sDateMat = sNextInt 'moded for right column, no interval
                            End If
                        Else
                            sNextInt = "Done"
                            sDateMat = sNextInt
                        End If
                    End If
                End If
            Case 4, 5 'Break logic 
                If iSubs(iSubTotal) > 0 Then
                    iSubTotalRunningCount = iSubTotalRunningCount + 1
                    sBreakText = Trim(sTotalBreak(iSubTotal))
                    sIDCount = "ST" & CStr(iSubTotalRunningCount) & " Count=" & Format(iaIDCount(isection), "#,##0")
                    ' A blank break value clears the title; if that blank group holds every work
                    ' record, the row is suppressed and the running count reset.
                    If UCase(sBreakText) = "<BLANK VALUE>" Then
                        sBreakText = ""
                        If iaIDCount(isection) = salWorkRecords.Count Then 'if all are blank
                            bAllowReport = False
                            iSubTotalRunningCount = 0
                        End If
                    End If
                    If iSubs(iSubTotal) = 9 Or iSubs(iSubTotal) = 10 Then 'Sell Folder Fund
                        Dim sGenLedCode As String = ""
                        Dim sja As String = ""
                        ' The issuer reverses an expense accrual: section 4 the expense, section 5
                        ' the interest payable.
                        sja = "E"
                        Dim sGLDes As String
                        ' The descriptions are the reverse of the accrual report's: section 4 is
                        ' labelled the reversal credit and section 5 the reversal debit.
                        If isection = 4 Then
                            sGenLedCode = "AccrualDebit"
                            sGLDes = "Interest Expense Accrual Reversal Credit"
                        Else
                            sGenLedCode = "AccrualCredit"
                            sGLDes = "Interest Expense Accrual Reversal Debit"
                        End If
                        ' The reversal journal uses column 5, the total accrued including
                        ' purchased interest, with its sign flipped; a group total of 1,500.00
                        ' posts -1,500.00, and zero posts nothing.
                        Dim dTotal As Decimal = daTotals(isection, 5)
                        dTotal = dTotal * -1 'swap it
                        If dTotal <> 0 Then
                            psubMakeJV(isection, sja, sBreakText, sGLDes, dTotal, iSubTotalRunningCount)
                        End If
                        ' The row title becomes the account name, a colon and the break value.
                        sGenLedCode = sGenLedCode & ": " & sBreakText
                        sBreakText = sGenLedCode
                    End If
                Else
                    bAllowReport = False
                End If

            Case 6 'Break logic 
                If iSubs(iSubTotal) > 0 Then
                    sIDCount = "Total count=" & Format(iaIDCount(isection), "#,##0")
                    ' bAllowAddition adds a blank line after section 6 total rows.
                    bAllowAddition = True
                    ' For break 11 the title comes from sDetail1, the last detail record's line
                    ' type.
                    If iSubs(iSubTotal) = 11 Then
                        Select Case UCase(sDetail1) 'is the Ntype field code
                            Case "D"
                                sBreakText = "Discounts"
                            Case "P"
                                sBreakText = "Premiums"
                            Case "N"
                                sBreakText = "Neither"
                            Case "E"
                                sBreakText = "Expense"
                            Case "I"
                                sBreakText = "Income"
                            Case Else
                                sBreakText = Trim(sTotalBreak(iSubTotal))
                        End Select
                    Else
                        sBreakText = Trim(sTotalBreak(iSubTotal))
                    End If
                Else
                    bAllowReport = False
                End If
            Case 7, 8, 9 'JV break logic all JV here
                ' The running subtotal number grows even when the row is suppressed.
                iSubTotalRunningCount = iSubTotalRunningCount + 1
                sIDCount = "ST" & CStr(iSubTotalRunningCount) & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    sBreakText = Trim(sTotalBreak(iSubTotal))
                Else
                    bAllowReport = False
                End If
            Case 10
                sIDCount = "Total count=" & Format(iaIDCount(isection), "#,##0")
                sBreakText = "Report Totals"
        End Select
        ' Column 3 shows accrued through the prior month, column 4 purchased interest and column 5
        ' the reversal; the other columns stay empty except on detail rows.
        If isection > 2 Then
            RD(0) = sIDCount
            RD(1) = sDateMat
            RD(2) = sSold
            RD(3) = Format(daTotals(isection, 3), "#,##0.00") '"Accrual"
            RD(4) = Format(daTotals(isection, 4), "#,##0.00")
            RD(5) = Format(daTotals(isection, 5), "#,##0.00") '"Reversal"
            RD(6) = sAccrueFromDateCurrent
            RD(7) = sNextDue
            RD(8) = sNextInt
            RD(9) = sPPY

            ' The joined row is added and then overwritten by the count label, and the figures
            ' follow as a separate line with an empty first column.
            If bAllowReport = True Then
                salPage.Add(modfunListViewJoin("Y"))
                If isection > 3 Then
                    sIDCount = sIDCount & " for " & sBreakText
                End If
                salPage(salPage.Count - 1) = sIDCount
                sIDCount = ""
                RD(0) = ""
                salPage.Add(modfunListViewJoinSalPageOnly(0, 9))
            End If

            ' For breaks and totals, RD is cleared and refilled with the break title alone before
            ' it is joined again.
            If isection > 3 Then
                For ii = 0 To UBound(RD)
                    RD(ii) = ""
                Next
                RD(0) = sBreakText
                If bAllowReport = True Then
                    modfunListViewJoin("Y")
                    RD(0) = ""
                    ' Colour and box are added only for sections 4 to 6.
                    If isection > 3 And isection < 7 Then
                        psubAddColor(isection)
                        salPage = moddatasubInsertBox(salPage, 2, 0) 'puts the color in
                    End If
                    If bAllowAddition = True Then
                        modfunListViewJoin("Y")
                        salPage.Add(" ")
                    End If
                End If

                ' This test sits inside the isection > 3 block, which section 10 always passes.
                If isection = 10 Then 'grand totals Report total
                    If bmMarketing = False Then
                        For ii = 0 To 11
                            Select Case ii
                                Case 0
                                    RD(0) = ""

                                Case 1
                                    RD(0) = "ACCRUAL REVERSAL REPORT for " & modFunGetAlphaFullMonth(smVALREREL72AccrualReportingMonth) & ", " & smVALREREL72AccrualReportingMonth.Substring(6, 4)
                                Case 2
                                    If dVariable1 > 0 Then
                                        ' Counts the records whose amounts were zeroed because
                                        ' field 57 was empty.
                                        RD(0) = "WARNING: Accrual set to 0.00 for " & CStr(dVariable1) & modfunPlural(CInt(dVariable1), " record", " records") & " missing spreadsheet column R, Coupon payment date."
                                        salPage.Add(modfunListViewJoin("Y"))
                                        salPage(salPage.Count - 1) = RD(0)
                                        MLVText = MLVText & RD(0) & smFeed
                                    End If
                                    ' Shown only when a flagged record carried an event date,
                                    ' explaining the starred letters in the Next Due column.
                                    If dvariable2 > 0 Then
                                        RD(0) = "*M=Matured date, *S=Sold date, *C=Called date, *P=Paydowns, Par to zero date"
                                        salPage.Add(modfunListViewJoin("Y"))
                                        salPage(salPage.Count - 1) = RD(0)
                                        MLVText = MLVText & RD(0) & smFeed
                                    End If
                                    ' Recomputes the month before the reporting month so the
                                    ' footnote names the same month as the column heading.
                                    Dim sLastDay As String = ChangeDateToMDY(modAddTime(modGetDate(smVALREREL72AccrualReportingMonth, True), -1, 1)) 'add negative 1 month before this one
                                    RD(0) = "Accrued thru " & modfunGetAlphaMonthTickYear(sLastDay) & " = the sum of prior accruals"
                                Case 3
                                    RD(0) = "Reversal = Prior month accruals + Purchased Interest, the general ledger posting amount"
                                Case 4
                                    RD(0) = "     Purchased interest would have been posted to a Payable account outside of this system."
                                Case 5
                                    RD(0) = "PPY = Payments per year"
                                Case 6
                                    RD(0) = "A record appears on this report because:"
                                Case 7
                                    RD(0) = "     The record has a coupon payment due this month"
                                Case 8
                                    RD(0) = "     The record matured this month"
                                Case 9
                                    RD(0) = "     The record has a call date this month and was, in fact, called"
                                Case 10
                                    RD(0) = "     The record was sold this month"
                                Case 11
                                    RD(0) = "     Par went to 0.00 due to partial calls, redemptions or other reasons"
                            End Select

                            ' Each footnote line goes both to salPage and to MLVText.
                            salPage.Add(modfunListViewJoin("Y"))
                            salPage(salPage.Count - 1) = RD(0)
                            MLVText = MLVText & RD(0)
                            MLVText = MLVText & smFeed
                        Next
                    End If
                End If
            End If
        End If
    End Sub
#End Region


End Module
