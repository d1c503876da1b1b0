' Builds the cash due report one section per call. Section 1 resets the shared report state and
' writes the title and column headings. Section 3 turns one record in samRecord into interest, par
' and gain amounts. Sections 4 to 9 emit subtotal rows, and section 10 emits the report total and
' a closing legend. Module-level state links the calls: daTotals keeps one row of amounts per
' section, RD and RF hold the current row's cells and formats, svariable1 keeps the headings, and
' dVariable1 and dvariable2 count records for the closing notes. Section 1 must run first, because
' it sizes daTotals, RD and RF and stores the headings that later sections split back out.
Option Compare Text

Partial Module ModReporting

    ''' <summary>
    ''' isection chooses the work: 1 is the title, 3 is one detail record, 4 to 9 are subtotal
    ''' levels and 10 is the report total. Section 2 has no case here, and only sections above 2
    ''' produce rows. Because of Option Compare Text, every string comparison here ignores case.
    ''' </summary>
    Private Sub psubVALREREL72CASHDUEREPORT(isection As Integer)

        Dim isub As Integer = 0
        Dim sTotalLevel As String = ""
        ' bnewrecord starts True, and each section clears it to suppress that row's page output.
        ' Totals still flow through psubaddtotals when it is cleared.
        Dim bnewrecord As Boolean = True
        ' Set only for section 4, so that level's subtotal is followed by an extra blank line.
        Dim bLineRepeatId As Boolean = False

        ' Default ID cell text. Every section that reaches the output block replaces it, except a
        ' detail record in summary mode, where bnewrecord is False and it is never shown.
        Dim sStMLVLine As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Dim s3 As String = ""
        Dim s4 As String = ""
        Dim s5 As String = ""
        Dim s6 As String = ""
        Dim s7 As String = ""
        Dim s8 As String = ""
        Dim s9 As String = ""
        Dim s10 As String = ""
        Dim s11 As String = ""
        Dim s12 As String = ""
        Dim s13 As String = ""
        Dim s14 As String = ""
        Dim s15 As String = ""

        'Title and column headings
        Select Case isection
            Case 1 'Title
                ' Zero the two counters that drive the closing warning and legend lines of section
                ' 10, so they count only this report's records.
                dVariable1 = 0
                dvariable2 = 0
                svariable1 = ""
                ' Rows 0 to 10 match the isection values and columns 0 to 8 hold the amount slots,
                ' so isection must not exceed 10.
                ReDim daTotals(10, 8)
                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList
                MLVText = modfunUSCname(smUSCchoice) & smFeed
                If bmMoreReportsAreComing = True Then
                    MLVText &= "Click " & Chr(34) & "Finished F4" & Chr(34) & " for the next report." & smFeed
                End If
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
                ' Header line count ends at 4 or 5: 4 minus 1 is 3, plus 1 if a second title line
                ' exists, plus 1 for the cash due title.
                imTitleLines = 4 'reset total report header lines

                imTitleLines -= 1 'reset total report header lines

                If sReportTitleLine2 <> "" Then
                    salPage.Add(sReportTitleLine2)
                    imTitleLines += 1
                End If

                salPage.Add("<Underline>")
                ' Characters 6 to 9 of the reporting month are read as the year, which assumes an
                ' MM/DD/YYYY shape. A shorter string makes Substring throw.
                salPage.Add("CASH DUE REPORT for " & modFunGetAlphaFullMonth(smVALREREL72AccrualReportingMonth) & ", " & smVALREREL72AccrualReportingMonth.Substring(6, 4))
                imTitleLines += 1

                ' RF holds each column's alignment and width code and RD holds its text. Index
                ' positions must stay matched with the RD fill and the saLabelLine lookups further
                ' down.
                ReDim RF(13)
                ReDim RD(13)
                'Repeats for each line of all listviews on this page.
                RF(0) = "L16"
                RD(0) = "ID   Reporting for: " & sReportTitleLine

                RF(1) = "R09"
                RD(1) = "Due Date"
                RF(2) = "R09"
                RD(2) = "Prior Due date"
                RF(3) = "R12"
                RD(3) = "Interest: Prior months"
                RF(4) = "R12"
                RD(4) = "Interest: Current Month"
                RF(5) = "R11"
                RD(5) = "Purchased Interest"
                RF(6) = "R12"
                RD(6) = "Total Interest Due"
                RF(7) = "R12"
                RD(7) = "Par Due"
                RF(8) = "R12"
                RD(8) = "Gain or -Loss"
                RF(9) = "R12"
                RD(9) = "TOTAL DUE"
                RF(10) = "R09"
                RD(10) = "Begin"
                RF(11) = "R09"
                RD(11) = "Mature"
                RF(12) = "R09"
                RD(12) = "Next Due"
                RF(13) = "R04"
                RD(13) = "PPY"

                ' The joined heading row is added and then removed. The page keeps only the title
                ' lines, and the headings live on in svariable1, joined by smdot, for later label
                ' lines and the column notes.
                salPage.Add(modfunListViewJoin("C"))
                svariable1 = Join(RD, smdot)
                salPage.RemoveAt(salPage.Count - 1)
            Case 3 'repeats for each line of all listviews on this page.

                Dim sMonth As String
                Dim s6s() As String

                Dim bStar As Boolean = False
                ' bStar is set when the ID text ends in "*". It later swaps the due and next due
                ' cells for a finalized-date marker or "Done".
                If Len(samRecord(30)) > 0 Then
                    If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) = "*" Then
                        'must also have a method (coupon frequency)
                        bStar = True
                    End If
                End If
                ' sMonth is computed but nothing in this routine reads it.
                sMonth = ChangeDateToMDY(modAddTime(modGetDate(smVALREREL72AccrualReportingMonth, True), -1, 1))
                ' samRecord(13) is a smdot-joined list. Element 0 is the prior due date and
                ' element 6 the prior-months interest, so it needs at least 7 elements. Element 9,
                ' the gain or loss, is read only when the list is longer than 9.
                s6s = Split(samRecord(13), smdot)
                daTotals(isection, 1) = s6s(6)
                ' Slot 3 takes samRecord(58). Slot 1 already holds the prior-months interest, and
                ' slot 2 is filled later in detail mode.
                daTotals(isection, 3) = samRecord(58) 'a=3.  This is prior saved calc through month.  Current is next column, a=4 or daTotals(isection, 4)  accrual is [1]
                Dim bAccrueCurrentMonth As Boolean
                ' An empty samRecord(57) zeroes interest slots 1 to 3 and tags the ID. It also
                ' counts the record in dVariable1, which adds the accrual warning line at the
                ' report total.
                If samRecord(57) = "" Then
                    dVariable1 += 1
                    samRecord(30) &= " *WARNING: Accrual = 0.00"
                    daTotals(isection, 1) = 0
                    daTotals(isection, 2) = 0
                    daTotals(isection, 3) = 0
                End If
                daTotals(isection, 4) = 0
                bAccrueCurrentMonth = True
                ' A finalize date in samRecord(59) with a type code starting M, S, C or P loads
                ' par due into slot 5 and samRecord(36) into slot 6. The gain or loss is then
                ' added to par. Example: 1,000.00 par with a gain of 12.50 gives 1,012.50 in slot
                ' 5.
                If samRecord(59) <> "" Then
                    If samRecord(60) <> "" Then
                        Select Case UCase(samRecord(60).Substring(0, 1))
                            Case "M", "S", "C", "P"
                                Dim s39 As Double = samRecord(42)
                                daTotals(isection, 5) = samRecord(42) 'payoff
                                daTotals(isection, 6) = samRecord(36) 'purchased interest

                                'Add in Gains/-Loss
                                If UBound(s6s) > 8 Then
                                    Dim d9 As Decimal = s6s(9)
                                    If d9 <> 0 Then
                                        daTotals(isection, 5) += d9
                                    End If
                                End If
                        End Select
                    End If
                Else
                    'Gains / -Loss only QUIT
                    If UBound(s6s) > 8 Then
                        Dim d9 As Decimal = s6s(9)
                        If d9 <> 0 Then
                            daTotals(isection, 5) = d9 'Gains / -Loss only
                            samRecord(30) &= " * Reduction to Par"
                            If modDateYYMM(samRecord(61)) <> modDateYYMM(smVALREREL72AccrualReportingMonth) Then
                                daTotals(isection, 1) = 0
                                daTotals(isection, 2) = 0
                                daTotals(isection, 3) = 0
                                bAccrueCurrentMonth = False
                            End If
                        End If
                    End If
                End If
                ' Slots 4 and 7 are overwritten by the sums in the output block, so these zero
                ' assignments do not reach the page.
                daTotals(isection, 7) = 0 'Par due from sales

                ' Summary mode shows no detail rows. The current-month estimate sits inside the
                ' detail branch, so slot 2 is filled only when detail is on.
                If bmReportDetail = False Then
                    bnewrecord = False
                Else

                    'ID = coupon rate
                    sStMLVLine = samRecord(30)
                    If samRecord(59) <> "" Then
                        sStMLVLine &= " " & samRecord(60) & " " & ShowAnyDate(samRecord(59))
                    End If
                    s3 = ShowAnyDate(samRecord(61))
                    s4 = ShowAnyDate(s6s(0))
                    s11 = ShowAnyDate(samRecord(3))
                    s12 = ShowAnyDate(samRecord(12))
                    ' The payments-per-year value comes from samRecord(57). A value of "0" means
                    ' accrue only, so the due date cell shows "Accrue Only" in place of a date.
                    s15 = pfunModReportSwitchVALREREL72CouponFrequency(samRecord(57))
                    If s15 = "0" Then 'this is coupon frq
                        s14 = "Accrue Only"
                        s3 = s14
                    End If
                    ' This return value is discarded at once. The Next Due cell ends up as the
                    ' date in samRecord(61) unless the star branch below replaces it.
                    s14 = pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(smVALREREL72AccrualReportingMonth)
                    s14 = ShowAnyDate(samRecord(61))
                    'interest due
                    If bAccrueCurrentMonth = True Then
                        ' Any exception from the one-month estimate is swallowed, which leaves
                        ' slot 2 at whatever value it already held.
                        Try
                            'estimate a full month interest.  This is budget forcast style estimate
                            daTotals(isection, 2) = modfunVALREREL72GetOneMonthEarnedButNotAccruedInterest(smVALREREL72AccrualReportingMonth)
                        Catch
                        End Try
                    End If
                    ' For starred records with a finalize date, Due Date and Next Due both show
                    ' "*", the first letter of the type code, and the finalize date. Example: type
                    ' "Sold" gives "*S" followed by the date. These records are counted in
                    ' dvariable2, which adds the legend line. Starred records without that date
                    ' show "Done".
                    If bStar Then
                        If samRecord(59) <> "" Then
                            dvariable2 += 1
                            s14 = "*"
                            If samRecord(60) <> "" Then
                                s14 &= samRecord(60).Substring(0, 1)
                            End If
                            s14 &= ShowAnyDate(samRecord(59))
                            s3 = s14
                        Else
                            s4 = "Done"
                            s14 = "Done"
                        End If
                    End If
                End If
                ' psubaddtotals runs for every detail record, whether or not its row is shown.
                psubaddtotals()

            Case 4, 5, 6 'subtotals
                ' iSubs(iSubTotal) must be above 0 for this level to print. Otherwise the row is
                ' suppressed and the running subtotal number is not advanced.
                If iSubs(iSubTotal) > 0 Then
                    iSubTotalRunningCount += 1
                    sTotalLevel = Trim(sTotalBreak(iSubTotal))
                    sStMLVLine = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                    ' A blank break value whose count equals every work record would repeat the
                    ' report total. In that case the row is suppressed and the subtotal numbering
                    ' restarts.
                    If UCase(sTotalLevel) = "<BLANK VALUE>" Then
                        sTotalLevel = ""
                        If iaIDCount(isection) = salWorkRecords.Count Then
                            bnewrecord = False
                            iSubTotalRunningCount = 0
                        End If
                    End If
                    If isection = 4 Then bLineRepeatId = True
                Else
                    bnewrecord = False
                End If
            Case 7, 8, 9 'subtotals
                ' At levels 7 to 9 the running subtotal number advances even when the level is
                ' inactive and its row is suppressed.
                iSubTotalRunningCount += 1
                sStMLVLine = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    sTotalLevel = Trim(sTotalBreak(iSubTotal))
                Else
                    bnewrecord = False
                End If
            Case 10 'report total
                sStMLVLine = "Total count=" & Format(iaIDCount(isection), "#,##0")
                sTotalLevel = "Report Totals"
        End Select

        ' Every section from 3 up formats its own daTotals row into the fixed columns. The results
        ' feed both the RD row and the label lines.
        If isection > 2 Then

            s6 = Format(daTotals(isection, 1), "#,##0.00") 'Interest prior months
            s7 = Format(daTotals(isection, 2), "#,##0.00") 'Interest current month
            s8 = Format(daTotals(isection, 3), "#,##0.00") 'Purchased interest
            ' Slot 4, total interest, is slots 1+2+3. Slot 7, total due, is slots 4+5+6. Example:
            ' 100 + 50 + 25 gives 175.00, and then 175 + 1,000 + 0 gives 1,175.00. Because both
            ' sums are recomputed here, subtotal and total rows derive them from their own slots.
            daTotals(isection, 4) = daTotals(isection, 1) + daTotals(isection, 2) + daTotals(isection, 3)
            s9 = Format(daTotals(isection, 4), "#,##0.00")
            s10 = Format(daTotals(isection, 5), "#,##0.00") 'payoff
            s5 = Format(daTotals(isection, 6), "#,##0.00") 'Gain or -Loss
            daTotals(isection, 7) = daTotals(isection, 4) + daTotals(isection, 5) + daTotals(isection, 6)
            s13 = Format(daTotals(isection, 7), "#,##0.00")

            'Fill listview
            RD(0) = sStMLVLine
            RD(1) = s3
            RD(2) = s4 'prior due date
            RD(3) = s6 'interest prior months
            RD(4) = s7 'int current month
            RD(5) = s8 'purchased inteerst
            RD(6) = s9
            RD(7) = s10
            RD(8) = s5
            RD(9) = s13
            RD(10) = s11
            RD(11) = s12
            RD(12) = s14
            RD(13) = s15

            Dim saLabelLine() As String
            ' saLabelLine splits the headings back out of svariable1, so its indexes equal the RD
            ' column indexes.
            saLabelLine = Split(svariable1, smdot)

            If bnewrecord Then
                ' The joined row is added and then replaced on the page by the ID text, with " for
                ' " and the break value appended on subtotal and total rows.
                salPage.Add(modfunListViewJoin("Y"))
                If isection > 3 Then
                    sStMLVLine &= " for " & sTotalLevel
                End If
                salPage(salPage.Count - 1) = sStMLVLine

                Dim slabelline1 As String = ""

                Dim sLabels() As String
                'move coupon rate to first position - ID 
                If isection = 3 Then
                    ' Label and value format codes alternate in pairs. The six pairs carry Due
                    ' Date, Prior Due, Begin, Mature, Next Due and PPY for a detail record.
                    sLabels = Split("L10,L10,R16,L10,R10,L10,R10,L10,R10,L10,R05,L05", ",")
                    ' 0   1       2   3      4   5      6   7       8  9      10
                    slabelline1 = sLabels(0) & LB & saLabelLine(1) _
                        & LB & sLabels(1) & LB & s3 & LB
                    slabelline1 &= sLabels(2) & LB & saLabelLine(2) _
                        & LB & sLabels(3) & LB & s4 & LB
                    slabelline1 &= sLabels(4) & LB & saLabelLine(10) _
                        & LB & sLabels(5) & LB & s11 & LB
                    slabelline1 &= sLabels(6) & LB & saLabelLine(11) _
                        & LB & sLabels(7) & LB & s12 & LB
                    slabelline1 &= sLabels(8) & LB & saLabelLine(12) _
                        & LB & sLabels(9) & LB & s14 & LB
                    slabelline1 &= sLabels(10) & LB & saLabelLine(13) _
                        & LB & sLabels(11) & LB & s15
                    salPage.Add(slabelline1)
                End If

                'Interest and Par only
                slabelline1 = "L18" & LB & saLabelLine(3) _
                    & LB & "L13" & LB & s6 & LB
                slabelline1 &= "L20" & LB & saLabelLine(4) _
                    & LB & "L13" & LB & s7 & LB
                slabelline1 &= "L15" & LB & saLabelLine(5) _
                    & LB & "L13" & LB & s8 & LB
                slabelline1 &= "L15" & LB & saLabelLine(6) _
                    & LB & "L13" & LB & s9
                salPage.Add(slabelline1)

                'G/L and Total Due
                slabelline1 = "L18" & LB & LB & "L13" & LB & LB
                slabelline1 &= "L20" & LB & saLabelLine(7) _
                    & LB & "L13" & LB & s10 & LB
                slabelline1 &= "L15" & LB & saLabelLine(8) _
                    & LB & "L13" & LB & s5 & LB
                slabelline1 &= "L15" & LB & saLabelLine(9) _
                    & LB & "L13" & LB & s13
                salPage.Add(slabelline1)

                ' Only the subtotal levels 4 to 9 pass through moddatasubInsertBox. Detail rows
                ' and the report total do not.
                If isection > 3 And isection < 10 Then
                    salPage = moddatasubInsertBox(salPage, 3, 0)
                End If
                ' An empty entry separates this block from the next one on the page.
                salPage.Add("")
            End If

            If isection > 3 Then
                'subtotal
                For isub = 0 To UBound(RD)
                    RD(isub) = ""
                Next
                RD(0) = sTotalLevel

                If bnewrecord Then
                    ' The joined row is built, and the page entry added alongside it is removed
                    ' right away, so the page itself is unchanged by this step.
                    modfunListViewJoin("Y")
                    salPage.Add(RD(0))
                    salPage.RemoveAt(salPage.Count - 1)
                    sStMLVLine = ""
                    RD(0) = ""
                    ' Add sub or total color
                    If isection > 3 And isection < 7 Then 'sub
                        psubAddColorOneRow(isection)
                    End If
                    If bLineRepeatId Then
                        modfunListViewJoin("Y")
                        salPage.Add(" ")
                    End If
                End If

                If isection = 10 Then
                    ' The closing notes are skipped when bmMarketing is set. Each note line
                    ' repeats the same steps: set RD(0), add a joined row, replace its page text
                    ' with RD(0), and append the text to MLVText.
                    If bmMarketing = False Then
                        RD(0) = "" 'clear the spreadsheet heading
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = "CASH DUE REPORT for " & modFunGetAlphaFullMonth(smVALREREL72AccrualReportingMonth) & ", " & smVALREREL72AccrualReportingMonth.Substring(6, 4)
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        ' This warning appears only if some detail record had an empty
                        ' samRecord(57), which zeroed its accrual.
                        If dVariable1 > 0 Then
                            RD(0) = " *WARNING: Accrual set to 0.00 for " & dVariable1 & modfunPlural(dVariable1, " record", " records") & " missing spreadsheet column R, Coupon payment date."
                            salPage.Add(modfunListViewJoin("Y"))
                            salPage(salPage.Count - 1) = RD(0)
                            MLVText &= RD(0) & smFeed
                        End If
                        ' This legend appears only if some starred record showed a finalize marker
                        ' in its due cells.
                        If dvariable2 > 0 Then
                            RD(0) = "*M=Matured date, *S=Sold date, *C=Called date, *P=Paydowns, Par to zero date, *Other"
                            salPage.Add(modfunListViewJoin("Y"))
                            salPage(salPage.Count - 1) = RD(0)
                            MLVText &= RD(0) & smFeed
                        End If
                        'blank line
                        MLVText &= smFeed
                        'Column contents
                        RD(0) = "COLUMN CONTENTS:"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        ' Column names in these notes come from the saved headings in upper case,
                        ' so a heading renamed in section 1 changes the note as well.
                        RD(0) = UCase(saLabelLine(1)) & " = records with a coupon payment due this month or which have finalized due to maturity, call, sale or payoff/early recall"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = UCase(saLabelLine(2)) & " = the date from which current interest due is being calculated"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = UCase(saLabelLine(3)) & " = interest calculated through prior month end"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = UCase(saLabelLine(4)) & " = interest earned this month which is to be included this month"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = "     When due dates are other than the 1st, this column might include a partial amount due this month"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = UCase(saLabelLine(5)) & " = any Purchased Interest which has not been paid"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = UCase(saLabelLine(6)) & " = the sum of all interest plus Purchased Interest which was not included in a prior due date"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = UCase(saLabelLine(7)) & " = any Par due as the result of maturity, sale, call or partial paydown"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = UCase(saLabelLine(8)) & " = any Gain or -Loss based on either spreadsheet column M, Gain on Sale value"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = "      or column O, Sale Proceeds minus Par"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = UCase(saLabelLine(9)) & " = Total of all due"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = UCase(saLabelLine(10)) & " = The record's Begin date"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = UCase(saLabelLine(11)) & " = The record's Maturity date"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = UCase(saLabelLine(12)) & " = The date a next payment will be due or the date finalized due to maturity, call, sale or payoff/early recall"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        ' This note explains the PPY value "0", the same value that makes a detail
                        ' row show "Accrue Only".
                        RD(0) = UCase(saLabelLine(13)) & " = Payments per year.  0 = Accrue only, never a receivable, nothing will ever be collected prior to a finalized date"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        'blank line
                        MLVText &= smFeed

                        ' The general notes follow the column notes, separated by the blank line
                        ' added to MLVText just above.
                        RD(0) = "GENERAL NOTES"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = "Print this report or export to a spreadsheet for use as a receivables " & Chr(34) & "tick off" & Chr(34) & " list"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = "     There is no need to update the system with cash receipts"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        RD(0) = "     Additionally, the system will " & Chr(34) & "move" & Chr(34) & " Due Dates accordingly based on the calendar calculation month"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed

                        ' This last note closes the footer, and only MLVText received the blank
                        ' lines between groups.
                        RD(0) = "Records with a Begin Date later than the report month are excluded from this report"
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText &= RD(0) & smFeed
                    End If
                End If
            End If
        End If
    End Sub


End Module
