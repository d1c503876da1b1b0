Option Strict Off
Option Explicit On

Partial Module ModReporting

    ''' <summary>
    ''' Par Amortization report of the FASB calculators (sorted 3,9,10, subtotals 9,10). Each record
    ''' was calculated for its par (field 4) over the calendar period: 24 this period's par
    ''' amortization, 25 accumulated, 26 par balance, 27 term, 29 months to go; fields 9 and 10 hold
    ''' the two par GL accounts of field 13 (dot parts 3 and 4), whose subtotals post the journal:
    ''' section 4 credits field 9's account, section 5 debits field 10's.
    ''' </summary>
    Private Sub psubUSCPARAMORTIZATION(ByVal isection As Integer)
        ' sPartCount starts as a generic subtotal label, and most sections below replace it. Every
        ' row written from section 3 upward uses this string as its first column.
        Dim iReportLines As Integer = 0
        Dim sSectionTitle As String = ""
        Dim bWriteLine As Boolean = True
        Dim bNoPrinter As Boolean = False
        Dim sPartCount As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Dim sPartBeginDate As String = ""
        Dim sPartMaturityDate As String = ""
        Dim sPartTerm As String = ""
        Dim sPartToGo As String = ""
        Dim sPartType As String = ""

        Select Case isection
            Case 1 'page format and headings
                ' Rows are sections (0-10); columns 1 par, 2 this period, 3 accumulated, 4 balance.
                ReDim daTotals(10, 8)

                ' The three list-view collections are replaced with new ones, so rows from an
                ' earlier report are not carried into this one.
                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList
                MLVText = modfunUSCname(smUSCchoice) & smFeed
                MLVText = MLVText & "Par Amortization, Accumulated and Par Balances as of " & sReportTitleLine
                If bmMoreReportsAreComing Then
                    MLVText = MLVText & "    Click ""Finished F4"" for the next report." & smFeed
                Else
                    MLVText = MLVText & smFeed
                End If
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
                ' imTitleLines counts the heading lines put on each page. It starts at 4 and grows
                ' by one when the second title line is present, so it must change whenever a
                ' header line is added before the underline.
                imTitleLines = 4
                If sReportTitleLine2 <> "" Then
                    MLVText = MLVText & sReportTitleLine2 & smFeed
                    salPage.Add(sReportTitleLine2)
                    imTitleLines += 1
                End If
                salPage.Add("<Underline>")

                ' RF and RD have ten entries, 0 to 9. The row block below fills RD(0) to RD(9) and
                ' passes 0 and 9 to modfunListViewJoinSalPageOnly, so a new column means changing
                ' all three.
                ReDim RF(9)
                ReDim RD(9)
                RF(0) = "L16" : RD(0) = "ID   Reporting for: " & sReportTitleLine
                RF(1) = "R14" : RD(1) = "Par"
                ' The header of the this-period column is the period text itself, so it changes
                ' with the reporting period.
                RF(2) = "R13" : RD(2) = sReportTitleLine
                RF(3) = "R13" : RD(3) = "Accumulated"
                RF(4) = "R14" : RD(4) = "Par Balance"
                RF(5) = "R09" : RD(5) = "Begin"
                RF(6) = "R09" : RD(6) = "Mature"
                RF(7) = "R05" : RD(7) = "Term"
                RF(8) = "R05" : RD(8) = "ToGo"
                RF(9) = "R02" : RD(9) = "PD"
                ' The "C" join is used only for this header row. Data rows and total rows use "Y".
                salPage.Add(modfunListViewJoin("C"))

            Case 3 'detail line
                sDetail1 = UCase(samRecord(11))
                ' daTotals row 3 is overwritten, not added to, for each record. CDec throws on a
                ' non-numeric field, and nothing here catches it.
                daTotals(3, 1) = CDec(samRecord(4))
                daTotals(3, 2) = CDec(samRecord(24))
                daTotals(3, 3) = CDec(samRecord(25))
                daTotals(3, 4) = CDec(samRecord(26))
                ' Totals are added before the detail check, so subtotals stay whole without
                ' detail lines.
                psubaddtotals()

                ' Exit Select leaves the date, term and type strings empty. The row block still
                ' fills RD, but bWriteLine keeps the row off the page.
                If bmReportDetail = False Then bWriteLine = False : Exit Select

                sPartCount = samRecord(30)
                ' When field 59 is set, the ID gets field 60 and that date appended after it.
                If samRecord(59) <> "" Then sPartCount += " " & samRecord(60) & " " & ShowAnyDate(samRecord(59))
                sPartBeginDate = ShowAnyDate(samRecord(3))
                sPartMaturityDate = ShowAnyDate(samRecord(12))
                sPartTerm = samRecord(27)
                sPartToGo = samRecord(29)
                sPartType = samRecord(11)

            Case 4, 5 'par GL subtotals with their journal lines
                ' iSubs(iSubTotal) of 0 or less means this break level is inactive, so the line is
                ' suppressed. The running subtotal number is not advanced in that case.
                If iSubs(iSubTotal) > 0 Then
                    iSubTotalRunningCount += 1
                    sSectionTitle = Trim(sTotalBreak(iSubTotal))
                    sPartCount = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                    ' In this single-line If, the nested If and the counter reset both depend on
                    ' the blank test. A blank break value prints without a title. If that blank
                    ' group holds every work record, the subtotal repeats the report total, so it
                    ' is hidden and numbering restarts at 0.
                    If UCase(sSectionTitle) = "<BLANK VALUE>" Then sSectionTitle = "" : If iaIDCount(isection) = salWorkRecords.Count Then bWriteLine = False : iSubTotalRunningCount = 0

                    ' Only breaks on field 9 or 10, the par GL accounts, post a journal line.
                    ' Breaks on other fields print a plain subtotal.
                    If iSubs(iSubTotal) = 9 Or iSubs(iSubTotal) = 10 Then
                        Dim sTitleACname As String
                        Dim sTitleDesc As String = "Par Amortization"
                        If isection = 4 Then
                            sTitleACname = "ParCredit"
                            sTitleDesc &= " Credit"
                        Else
                            sTitleACname = "ParDebit"
                            sTitleDesc &= " Debit"
                        End If
                        ' The journal amount is column 2, this period's amortization. For example,
                        ' a subtotal whose column 2 is 1,250.00 posts 1,250.00, while a zero
                        ' subtotal posts nothing.
                        Dim amount As Decimal = daTotals(isection, 2)
                        If amount <> 0D Then psubMakeJV(isection, "I", sSectionTitle, sTitleDesc, amount, iSubTotalRunningCount)
                        ' The "ParCredit: " or "ParDebit: " prefix is added only after psubMakeJV
                        ' has run, so the journal receives the bare account text.
                        sSectionTitle = sTitleACname & ": " & sSectionTitle
                    End If
                Else
                    bWriteLine = False
                End If

            Case 6
                If iSubs(iSubTotal) > 0 Then
                    sPartCount = "Total count=" & Format(iaIDCount(isection), "#,##0")
                    ' bNoPrinter makes the row block add an extra blank line after this total.
                    bNoPrinter = True
                    sSectionTitle = Trim(sTotalBreak(iSubTotal))
                Else
                    bWriteLine = False
                End If

            Case 7, 8, 9
                ' The number advances before the iSubs check, so suppressed totals in sections 7
                ' to 9 still use up a subtotal number.
                iSubTotalRunningCount += 1
                sPartCount = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    sSectionTitle = Trim(sTotalBreak(iSubTotal))
                Else
                    bWriteLine = False
                End If

            Case 10 'report totals
                ' bWriteLine stays True here, so the report total line is always written.
                sPartCount = "Total count=" & Format(iaIDCount(isection), "#,##0")
                sSectionTitle = "Report Totals"
        End Select

        ' Rows read row isection of daTotals. For section 3 these are the values just set from the
        ' record. Total rows leave the date, term, to-go and type columns empty because those
        ' locals stay "".
        If isection > 2 Then
            RD(0) = sPartCount
            RD(1) = Format(daTotals(isection, 1), "#,##0.00")
            RD(2) = Format(daTotals(isection, 2), "#,##0.00")
            RD(3) = Format(daTotals(isection, 3), "#,##0.00")
            RD(4) = Format(daTotals(isection, 4), "#,##0.00")
            RD(5) = sPartBeginDate
            RD(6) = sPartMaturityDate
            RD(7) = sPartTerm
            RD(8) = sPartToGo
            RD(9) = sPartType

            If bWriteLine Then
                salPage.Add(modfunListViewJoin("Y"))
                ' Total labels gain the section title, for example "ST2 Count=14 for ParCredit: "
                ' followed by the account.
                If isection > 3 Then sPartCount &= " for " & sSectionTitle
                ' The ID or count goes on a line of its own, the amounts on the next.
                salPage(salPage.Count - 1) = sPartCount : sPartCount = ""
                ' RD(0) is cleared so that the amounts line built next carries no label.
                RD(0) = ""
                salPage.Add(modfunListViewJoinSalPageOnly(0, 9))
            End If

            If isection > 3 Then
                ' RD is emptied so the title row shows only the section title.
                For iReportLines = 0 To UBound(RD)
                    RD(iReportLines) = ""
                Next
                RD(0) = sSectionTitle
                If bWriteLine Then
                    ' The result of this join is not added to salPage here.
                    modfunListViewJoin("Y")
                    RD(0) = ""
                    ' All three of sections 4, 5 and 6 get colour and a box in this report.
                    If isection > 3 And isection < 7 Then
                        psubAddColor(isection)
                        salPage = moddatasubInsertBox(salPage, 2, 0)
                    End If
                    If bNoPrinter Then modfunListViewJoin("Y") : salPage.Add(" ")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Accrued interest report of the FASB bond calculators (sorted 3,9,10, subtotals 9,10). Field
    ''' 13 holds dot parts 0 the accrue-from date, 1 and 2 the interest GL accounts (also in fields
    ''' 9 and 10), 5 the interest accrued over the calendar period, 6 the accrued interest balance
    ''' at its end. The subtotals of fields 9 and 10 post the accrual: section 4 credits field 9's
    ''' account, section 5 debits field 10's.
    ''' </summary>
    Private Sub psubUSCBONDACCRUAL(ByVal isection As Integer)
        Dim iReportLines As Integer = 0
        Dim sSectionTitle As String = ""
        Dim bWriteLine As Boolean = True
        Dim bNoPrinter As Boolean = False
        Dim sPartCount As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Dim sPartAccrualDate As String = ""
        Dim sPartBeginDate As String = ""
        Dim sPartMaturityDate As String = ""
        Dim sPartRate As String = ""
        Dim sPartType As String = ""

        Select Case isection
            Case 1 'page format and headings
                ' Columns 1 accrued this period, 2 accrued interest balance, 3 par.
                ReDim daTotals(10, 8)

                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList
                MLVText = modfunUSCname(smUSCchoice) & smFeed
                MLVText = MLVText & "Accrued Interest as of " & sReportTitleLine
                If bmMoreReportsAreComing Then
                    MLVText = MLVText & "    Click ""Finished F4"" for the next report." & smFeed
                Else
                    MLVText = MLVText & smFeed
                End If
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
                imTitleLines = 4
                If sReportTitleLine2 <> "" Then
                    MLVText = MLVText & sReportTitleLine2 & smFeed
                    salPage.Add(sReportTitleLine2)
                    imTitleLines += 1
                End If
                salPage.Add("ACCRUED INTEREST REPORT for " & sReportTitleLine)
                imTitleLines += 1
                salPage.Add("<Underline>")

                ' Nine columns, 0 to 8. The row block and the call to
                ' modfunListViewJoinSalPageOnly(0, 8) must stay in step with this size.
                ReDim RF(8)
                ReDim RD(8)
                RF(0) = "L16" : RD(0) = "ID   Reporting for: " & sReportTitleLine
                RF(1) = "R12" : RD(1) = "Accrue From"
                ' The period text heads the accrual column, as in the par report.
                RF(2) = "R13" : RD(2) = sReportTitleLine & " Accrual"
                RF(3) = "R13" : RD(3) = "Accrued Balance"
                RF(4) = "R14" : RD(4) = "Par"
                RF(5) = "R09" : RD(5) = "Begin"
                RF(6) = "R09" : RD(6) = "Mature"
                RF(7) = "R07" : RD(7) = "Rate"
                RF(8) = "R02" : RD(8) = "PD"
                salPage.Add(modfunListViewJoin("C"))

            Case 3 'detail line
                ' Field 13 is split on smdot into its dot parts. The -1 count keeps every part.
                Dim sData() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                sDetail1 = UCase(samRecord(11))
                ' daTotals row 3 is reused for each record. Without this reset, a record missing
                ' part 5 or 6 would show the previous record's amounts.
                daTotals(3, 1) = 0
                daTotals(3, 2) = 0
                ' The UBound checks let a record with fewer than six or seven parts keep 0 instead
                ' of failing on the index. Blank parts also stay 0.
                If UBound(sData) >= 5 AndAlso Trim(sData(5)) <> "" Then daTotals(3, 1) = CDec(sData(5))
                If UBound(sData) >= 6 AndAlso Trim(sData(6)) <> "" Then daTotals(3, 2) = CDec(sData(6))
                ' Par comes from field 14. A value that cannot be converted gives 0, so the record
                ' is still reported.
                Try
                    daTotals(3, 3) = CDec(samRecord(14))
                Catch
                    daTotals(3, 3) = 0
                End Try
                psubaddtotals()

                If bmReportDetail = False Then bWriteLine = False : Exit Select

                sPartCount = samRecord(30)
                If samRecord(59) <> "" Then sPartCount += " " & samRecord(60) & " " & ShowAnyDate(samRecord(59))
                sPartAccrualDate = ShowAnyDate(sData(0))
                sPartBeginDate = ShowAnyDate(samRecord(3))
                sPartMaturityDate = ShowAnyDate(samRecord(12))
                sPartRate = samRecord(15)
                Try
                    ' A numeric rate is shown with five decimals, for example 4.5 becomes 4.50000.
                    ' Text that cannot be converted is shown as it is.
                    sPartRate = Format(CDbl(sPartRate), "#0.00000")
                Catch
                End Try
                sPartType = samRecord(11)

            Case 4, 5 'interest GL subtotals with their journal lines
                If iSubs(iSubTotal) > 0 Then
                    iSubTotalRunningCount += 1
                    sSectionTitle = Trim(sTotalBreak(iSubTotal))
                    sPartCount = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                    ' This works as in the par report: a blank break covering every work record
                    ' hides the subtotal and resets the numbering.
                    If UCase(sSectionTitle) = "<BLANK VALUE>" Then sSectionTitle = "" : If iaIDCount(isection) = salWorkRecords.Count Then bWriteLine = False : iSubTotalRunningCount = 0

                    If iSubs(iSubTotal) = 9 Or iSubs(iSubTotal) = 10 Then
                        Dim sTitleACname As String
                        Dim sTitleDesc As String = "Interest Accrual"
                        If isection = 4 Then
                            sTitleACname = "AccrualCredit"
                            sTitleDesc &= " Credit"
                        Else
                            sTitleACname = "AccrualDebit"
                            sTitleDesc &= " Debit"
                        End If
                        ' The journal amount is column 1, the interest accrued this period, not
                        ' the accrued balance in column 2.
                        Dim amount As Decimal = daTotals(isection, 1)
                        If amount <> 0D Then psubMakeJV(isection, "I", sSectionTitle, sTitleDesc, amount, iSubTotalRunningCount)
                        ' The prefix is applied after the journal call, so psubMakeJV receives
                        ' only the account text.
                        sSectionTitle = sTitleACname & ": " & sSectionTitle
                    End If
                Else
                    bWriteLine = False
                End If

            Case 6
                If iSubs(iSubTotal) > 0 Then
                    sPartCount = "Total count=" & Format(iaIDCount(isection), "#,##0")
                    ' Section 6 totals are followed by a blank line, added at the end of the row
                    ' block.
                    bNoPrinter = True
                    sSectionTitle = Trim(sTotalBreak(iSubTotal))
                Else
                    bWriteLine = False
                End If

            Case 7, 8, 9
                ' The counter advances even when the line is suppressed, so numbering can skip.
                iSubTotalRunningCount += 1
                sPartCount = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    sSectionTitle = Trim(sTotalBreak(iSubTotal))
                Else
                    bWriteLine = False
                End If

            Case 10 'report totals
                ' Report totals are always written, because no branch here clears bWriteLine.
                sPartCount = "Total count=" & Format(iaIDCount(isection), "#,##0")
                sSectionTitle = "Report Totals"
        End Select

        If isection > 2 Then
            ' Column 1 shows the accrue-from date only on detail rows. On total rows
            ' sPartAccrualDate stays "".
            RD(0) = sPartCount
            RD(1) = sPartAccrualDate
            RD(2) = Format(daTotals(isection, 1), "#,##0.00")
            RD(3) = Format(daTotals(isection, 2), "#,##0.00")
            RD(4) = Format(daTotals(isection, 3), "#,##0.00")
            RD(5) = sPartBeginDate
            RD(6) = sPartMaturityDate
            RD(7) = sPartRate
            RD(8) = sPartType

            If bWriteLine Then
                salPage.Add(modfunListViewJoin("Y"))
                ' The label is extended, for example "ST3 Count=8 for AccrualDebit: " followed by
                ' the account.
                If isection > 3 Then sPartCount &= " for " & sSectionTitle
                salPage(salPage.Count - 1) = sPartCount : sPartCount = ""
                RD(0) = ""
                salPage.Add(modfunListViewJoinSalPageOnly(0, 8))
            End If

            If isection > 3 Then
                ' RD is blanked so the following title row carries only the section title.
                For iReportLines = 0 To UBound(RD)
                    RD(iReportLines) = ""
                Next
                RD(0) = sSectionTitle
                If bWriteLine Then
                    modfunListViewJoin("Y")
                    RD(0) = ""
                    ' Sections 4, 5 and 6 get colour and a box.
                    If isection > 3 And isection < 7 Then
                        psubAddColor(isection)
                        salPage = moddatasubInsertBox(salPage, 2, 0)
                    End If
                    If bNoPrinter Then modfunListViewJoin("Y") : salPage.Add(" ")
                End If
            End If

            ' The column legend is added only after the report totals, and only when bmMarketing
            ' is False.
            If isection = 10 AndAlso bmMarketing = False Then
                For iReportLines = 0 To UBound(RD)
                    RD(iReportLines) = ""
                Next
                For iReportLines = 0 To 2
                    Select Case iReportLines
                        ' The first pass writes an empty line, which separates the legend from the
                        ' totals above.
                        Case 0 : RD(0) = ""
                        Case 1 : RD(0) = sReportTitleLine & " Accrual = interest accrued for the period, for posting to general ledger"
                        Case 2 : RD(0) = "Accrued Balance = interest accrued since the last coupon payment as of " & sReportTitleLine
                    End Select
                    salPage.Add(modfunListViewJoin("Y"))
                    ' The joined row is replaced by the plain legend text, so the legend line is
                    ' not split into columns. MLVText also gets the text.
                    salPage(salPage.Count - 1) = RD(0)
                    MLVText &= RD(0) & smFeed
                Next
            End If
        End If
    End Sub

End Module
