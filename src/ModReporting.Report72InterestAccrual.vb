' Builds the accrued interest report one section per call, adding lines to the shared page list
' and the message text. Section 1 resets the counters and totals and sets up the twelve columns.
' Section 3 turns one record into a detail row and adds its amounts to the running totals.
' Sections 4 to 10 print subtotal, total and report-total rows from the totals table. The column
' arrays and counters set in section 1 are module-level and reused by later calls, so section 1
' must run first; warnings counted on detail rows are reported in section 10's legend.
Partial Module ModReporting
#Disable Warning IDE0051 ' Remove unused private members
    ''' <summary>
    ''' isection picks the part to build: 1 headings, 3 one detail record, 4 to 9 subtotal levels,
    ''' 10 report totals; 2 matches no case and fails the isection &gt; 2 test, so it produces
    ''' nothing.
    ''' </summary>
    Private Sub psubVALREREL72INTERESTACCRUAL(ByVal isection As Integer)
#Enable Warning IDE0051 ' Remove unused private members
        Dim iReportLines As Integer = 0
        Dim sSectionTitle As String = ""
        ' False suppresses this call's printed rows, while amounts already added to the totals
        ' stay counted.
        Dim bWriteLine As Boolean = True  'turn of reporting lines per a control break
        Dim bNoPrinter As Boolean = False 'used to suppress Page Totals
        Dim sPartCount As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Dim sPartAccrualDate As String = ""
        Dim sPartCouponPaymentDate As String = ""
        Dim sPartMaturityDate As String = ""
        Dim sPartBeginDate As String = ""
        Dim sPartCouponFrequency As String = ""

        Select Case isection
            Case 1 'page format and headings
                ' Both counters are only read in section 10, where a nonzero value adds a warning
                ' or legend line.
                dVariable1 = 0.0#  'initalize subcount of *warning counts, for Missing or equal to 0.00
                dvariable2 = 0.0#  'initalize subcount of records with matured date equal to accrue period
                ' Rows are indexed by section, 0 to 10; row 3 holds the current record. Columns 1
                ' to 5 feed the Earned, period Accrual, Running Accrued, Purchased Interest and
                ' Total Accrued cells.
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

                imTitleLines = 4
                If sReportTitleLine2 <> "" Then
                    'sReportTitleLine2 equals Run or Accrual Monthly Totals, Quarterly Total, Annual Total
                    salPage.Add(sReportTitleLine2)
                    imTitleLines += 1
                End If

                ' The reporting month must be at least ten characters long with a four-character
                ' year at positions 6 to 9, or Substring throws.
                salPage.Add("ACCRUED INTEREST REPORT for " & modFunGetAlphaFullMonth(smVALREREL72AccrualReportingMonth) & ", " & smVALREREL72AccrualReportingMonth.Substring(6, 4))
                imTitleLines += 1
                salPage.Add("<Underline>")

                ' RF holds a format code and RD the text for each of the 12 columns, indexes 0 to
                ' 11; later sections overwrite RD and reuse RF.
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

                ' The full headings are joined first; two are then shortened and only the last
                ' page line is rebuilt, so the page shows the short forms.
                salPage.Add(modfunListViewJoin("C"))
                RD(4) = "Purchased Int"
                RD(10) = "Earn-Accr"  'Works here instead of a second line.
                Dim s = modfunListViewJoinSalPageOnly(0, 11)
                salPage(salPage.Count - 1) = s
            Case 3 'detail line
                ' Fields of samRecord(13) split on smdot: 0 is the accrue-from date, 5 the period
                ' accrual, 6 the running accrued, 7 the line type and 8 the amount earned.
                Dim sData() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)

                sDetail1 = sData(7) 'cmLineType
                Dim bPurchasedInterest = False
                ' A trailing "*" on the record label marks purchased interest; it is checked
                ' before the warning text below is appended to the same label.
                If Len(samRecord(30)) > 0 AndAlso samRecord(30).Substring(Len(samRecord(30)) - 1, 1) = "*" Then bPurchasedInterest = True

                daTotals(3, 1) = CDec(sData(8))
                daTotals(3, 2) = CDec(sData(5))  'Current PMT
                daTotals(3, 3) = CDec(sData(6))  'Total Accrue
                ' An empty samRecord(57), the value that later sets the PPY column, zeroes the
                ' three record amounts, counts the record for the section 10 warning and tags its
                ' label.
                If samRecord(57) = "" Then
                    dVariable1 += 1     'Missing or 0.00 coupon payment
                    samRecord(30) &= " *WARNING: Accrual = 0.00"
                    daTotals(3, 1) = 0
                    daTotals(3, 2) = 0
                    daTotals(3, 3) = 0
                End If
                ' Worked example: earned 120, accrual 40, running 300 and purchased 50 give a
                ' total accrued of 350; with purchased interest the accrual becomes 0, so
                ' Earned-Accrual shows 120.
                If bPurchasedInterest Then daTotals(3, 2) = 0   'no current PMT

                daTotals(3, 4) = CDec(samRecord(58))
                daTotals(3, 5) = daTotals(3, 3) + daTotals(3, 4)
                ' If samRecord(17) does not convert, column 6 keeps whatever value row 3 already
                ' held; that column is never printed.
                Try
                    daTotals(3, 6) = CDec(samRecord(17))
                Catch
                End Try
                ' Totals are added before the detail switch is tested, so subtotals include
                ' records even when detail rows are hidden.
                psubaddtotals()

                If bmReportDetail = False Then bWriteLine = False : Exit Select

                sPartCount = samRecord(30)

                ' samRecord(59) is an end date and samRecord(60) its kind; both are appended to
                ' the record label when present.
                If samRecord(59) <> "" Then sPartCount += " " & samRecord(60) & " " & moddata.ShowAnyDate(samRecord(59))

                sPartAccrualDate = moddata.ShowAnyDate(sData(0))
                sPartCouponPaymentDate = moddata.ShowAnyDate(samRecord(61))
                sPartMaturityDate = moddata.ShowAnyDate(samRecord(3))
                sPartBeginDate = moddata.ShowAnyDate(samRecord(12)) 'cmBeginDate
                sPartCouponFrequency = pfunModReportSwitchVALREREL72CouponFrequency(samRecord(57))
                ' A frequency of "0" means accrue only, as the PPY legend line states.
                If sPartCouponFrequency = "0" Then sPartCouponPaymentDate = "AccrueOnly"

                ' With an end date, Next Due shows "*", the first letter of the kind and the date.
                ' That text also replaces Accrue From when the reporting month is past the end
                ' month, e.g. April against March, or when the accrue-from month is not before the
                ' reporting month.
                If bPurchasedInterest Then  'overrides samRecord() and sData() values
                    If samRecord(59) <> "" Then
                        dvariable2 += 1     'Matured date equal or less than accrual date
                        sPartCouponPaymentDate = "*"
                        If samRecord(60) <> "" Then sPartCouponPaymentDate &= samRecord(60).Substring(0, 1)
                        sPartCouponPaymentDate &= moddata.ShowAnyDate(samRecord(59))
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
                ' A positive iSubs(iSubTotal) means this subtotal level is active; otherwise no
                ' row is written.
                If iSubs(iSubTotal) > 0 Then
                    iSubTotalRunningCount += 1
                    sSectionTitle = Trim(sTotalBreak(iSubTotal))
                    sPartCount = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")

                    ' A blank-value break gets an empty title; if that group holds every work
                    ' record, the row is skipped and the running subtotal number restarts.
                    If UCase(sSectionTitle) = "<BLANK VALUE>" Then sSectionTitle = "" : If iaIDCount(isection) = salWorkRecords.Count Then bWriteLine = False : iSubTotalRunningCount = 0  'print title line 1 time

                    'MAKE JV for MLV 
                    If iSubs(iSubTotal) = 9 Or iSubs(iSubTotal) = 10 Then
                        ' Levels 9 and 10 post a journal entry for the period accrual subtotal,
                        ' credit for section 4 and debit for section 5, skipped when it is zero;
                        ' the row title then reads "AccrualCredit: " or "AccrualDebit: " plus the
                        ' group.
                        Dim sTitleACname = "" : Dim sTitleDC = ""
                        sTitleDC = "I"
                        Dim sTitleDesc = "Interest Accrual"
                        If isection = 4 Then
                            sTitleACname = "AccrualCredit"
                            sTitleDesc &= " Credit"
                        Else
                            sTitleACname = "AccrualDebit"
                            sTitleDesc &= " Debit"
                        End If
                        Dim amount As Decimal = daTotals(isection, 2)
                        If amount <> 0D Then psubMakeJV(isection, sTitleDC, sSectionTitle, sTitleDesc, amount, iSubTotalRunningCount)
                        sTitleACname &= ": " & sSectionTitle
                        sSectionTitle = sTitleACname
                    End If 'MAKE JV for MLV 

                Else
                    bWriteLine = False
                End If

            Case 6
                If iSubs(iSubTotal) > 0 Then
                    sPartCount = "Total count=" & Format(iaIDCount(isection), "#,##0")
                    bNoPrinter = True   'cmSubTotal (no .Printer line)
                    ' The level 11 title comes from the line type of the last detail record read
                    ' before this break, since sDetail1 is only set in section 3.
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
                ' Unlike sections 4 and 5, the subtotal number advances here even when the level
                ' is inactive.
                iSubTotalRunningCount += 1
                sPartCount = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")

                If iSubs(iSubTotal) > 0 Then
                    sSectionTitle = Trim(sTotalBreak(iSubTotal))
                Else
                    bWriteLine = False
                End If
            Case 10 'report totals
                sPartCount = "Total count=" & Format(iaIDCount(isection), "#,##0")
                sSectionTitle = "Report Totals"
        End Select

        ' Every row shares one layout: amounts come from the row of daTotals for this section, and
        ' Earned-Accrual is column 1 minus column 2; the date cells stay empty outside section 3.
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
            RD(9) = Format(daTotals(isection, 1), "#,##0.00")
            RD(10) = Format(daTotals(isection, 1) - daTotals(isection, 2), "#,##0.00")
            RD(11) = sPartCouponFrequency


            If bWriteLine = True Then
                ' The joined row's page line is replaced by the label text alone, then the figures
                ' follow on a second line with an empty first cell.
                salPage.Add(modfunListViewJoin("Y"))
                If isection > 3 Then sPartCount &= " for " & sSectionTitle
                salPage(salPage.Count - 1) = sPartCount : sPartCount = ""
                RD(0) = ""
                salPage.Add(modfunListViewJoinSalPageOnly(0, 11))
            End If

            ' Subtotal sections then build a title row with only the first cell filled; sections 4
            ' to 6 are also colored and boxed.
            If isection > 3 Then
                For iReportLines = 0 To UBound(RD)
                    RD(iReportLines) = ""
                Next
                RD(0) = sSectionTitle

                If bWriteLine = True Then
                    modfunListViewJoin("Y")
                    RD(0) = ""
                    If isection > 3 And isection < 7 Then
                        psubAddColor(isection)
                        salPage = moddatasubInsertBox(salPage, 2, 0)
                    End If

                    ' bNoPrinter is only set in section 6, which ends with a blank line.
                    If bNoPrinter Then modfunListViewJoin("Y") : salPage.Add(" ") 'for a blank line
                End If
            End If

            ' The legend is skipped when bmMarketing is set; each of the 12 passes puts one line
            ' on the page and in the message text, and pass 0 adds a blank line.
            If isection = 10 Then
                If bmMarketing = False Then

                    For iReportLines = 0 To 11
                        Select Case iReportLines
                            Case 0 : RD(0) = ""
                            Case 1 : RD(0) = "ACCRUED INTEREST REPORT for " & modFunGetAlphaFullMonth(smVALREREL72AccrualReportingMonth) & ", " & smVALREREL72AccrualReportingMonth.Substring(6, 4) 'smVALREREL72AccruingMonth used for monthly param here
                            Case 2
                                ' Pass 2 can add the zero-accrual warning and the end-date key
                                ' before its own line, only when the matching counter from the
                                ' detail rows is above zero.
                                If dVariable1 > 0 Then
                                    RD(0) = "* WARNING: Accrual is 0.00 for " & CStr(dVariable1) & modfunPlural(CInt(dVariable1), " record", " records") & " missing spreadsheet column R, Coupon payment date."
                                    salPage.Add(modfunListViewJoin("Y"))
                                    salPage(salPage.Count - 1) = RD(0)
                                    MLVText &= RD(0) & smFeed
                                End If

                                If dvariable2 > 0 Then
                                    RD(0) = "*M=Matured date, *S=Sold date, *C=Called date, *P=Paydowns, Par to zero date, *Other"
                                    salPage.Add(modfunListViewJoin("Y"))
                                    salPage(salPage.Count - 1) = RD(0)
                                    MLVText &= RD(0) & smFeed
                                End If

                                RD(0) = sReportTitleLine & " Accrual = this month's accrual for posting to general ledger"
                            Case 3 : RD(0) = "Running Accrued is prior accrued plus this month's accrual"
                            Case 4 : RD(0) = "Total Accrued = Running Accrued + Purchased Interest"
                            Case 5 : RD(0) = "     Total Accrued should tie to Receivable accounts (after posting)"
                            Case 6 : RD(0) = "     Purchased interest would have been posted to a Receivable account outside of this system."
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

End Module
