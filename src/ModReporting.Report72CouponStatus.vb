' Builds the coupon interest status report one section at a time: section 1 sets up titles, column
' headers and counters, section 3 computes and prints one bond record, sections 4 to 9 print
' subtotal lines, and section 10 prints grand totals followed by a legend. Each call writes to two
' outputs at once: page lines go into ModCustomer.salPage, and list view rows are produced through
' ModListView.RD and modfunListViewJoin. Amounts live in daTotals, indexed by section and column,
' and the module-level counters dVariable1 and dvariable2 carry across calls. Section 1 must run
' before any other section, because it sizes daTotals and stores the column names in svariable1
' that section 10 reads back.
Imports System.Math
Imports System.Environment


Partial Module ModReporting
    'bonds with interest amounts = 0.00 are not valid

    Private Sub psubVALREREL72COUPONSTATUSREPORT(ByVal isection As Integer)
        Dim i As Integer = 0
        Dim sBreakName As String = ""
        Dim bShowLine As Boolean = True
        Dim bAddBlank As Boolean = False
        ' Every path that ends up showing a line replaces this default, so it only remains when
        ' bShowLine is False.
        Dim sLabel As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        ' The due, begin, maturity and payment-per-year strings are only filled for section 3, so
        ' subtotal and total lines leave those columns blank.
        Dim sDueFrom As String = ""
        Dim sNextDue As String = ""
        Dim sBegin As String = ""
        Dim sMature As String = ""
        Dim sPPY As String = ""
        Dim saColumnNames() As String

        ' Section 2 matches no case here and also fails the isection > 2 test below, so a call
        ' with 2 does nothing.
        Select Case isection
            Case 1
                ' dVariable1 counts records whose coupon frequency is blank and dvariable2 counts
                ' finalized records that carry a date; section 10 reads both to decide which
                ' warning and legend lines to print.
                dVariable1 = 0
                dvariable2 = 0
                ' Rows 0 to 10 are indexed by section number and columns 1 to 7 hold the amounts.
                ' Redimensioning here wipes all running totals from any earlier report.
                ReDim daTotals(10, 8)
                ModListView.alMLVColumnNames = New ArrayList
                ModListView.MLVColumns = New ArrayList
                ModListView.MLV = New ArrayList
                ' The list view text starts with the chosen name. When more reports follow, it
                ' also gets a prompt line.
                ModListView.MLVText = ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & moddata.smFeed
                svariable1 = ""
                If moddata.bmMoreReportsAreComing Then
                    ModListView.MLVText = ModListView.MLVText & "Click ""Finished F4"" for the next report." & moddata.smFeed
                End If
                ModCustomer.salPage = New ArrayList
                ModCustomer.salPage.Add(moddata.cmLineOne)
                ModCustomer.salPage.Add(ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & moddata.cmPageNumber)
                ' The count starts at 4, gains 1 when a second title line exists and 2 after the
                ' main title, so it ends at 6 or 7.
                moddata.imTitleLines = 4
                If sReportTitleLine2 <> "" Then
                    ModCustomer.salPage.Add(sReportTitleLine2)
                    moddata.imTitleLines += 1
                End If
                ' The reporting month string must be at least 10 characters long, with the year in
                ' characters 6 to 9. A shorter string makes Substring throw.
                ModCustomer.salPage.Add("COUPON INTEREST STATUS REPORT for " & moddata.modFunGetAlphaFullMonth(ModFASB.smVALREREL72AccrualReportingMonth) & ", " & ModFASB.smVALREREL72AccrualReportingMonth.Substring(6, 4))
                moddata.imTitleLines += 2
                ' Both arrays hold 13 entries, indexes 0 to 12. The format in RF(n) pairs with the
                ' text in RD(n), and every later write assumes this size.
                ModListView.RF = New String(12) {}
                ModListView.RD = New String(12) {}
                ModListView.RF(0) = "L16"
                ModListView.RD(0) = "ID   Reporting for: " & sReportTitleLine
                ModListView.RF(1) = "R12"
                ModListView.RD(1) = "Due from"
                ModListView.RF(2) = "R12"
                ModListView.RD(2) = "Prior month total"
                ModListView.RF(3) = "R12"
                ModListView.RD(3) = "- Prior due this month"
                ModListView.RF(4) = "R12"
                ModListView.RD(4) = "+ " & sReportTitleLine & " Earned"
                ModListView.RF(5) = "R11"
                ModListView.RD(5) = "- Due this month"
                ModListView.RF(6) = "R12"
                ModListView.RD(6) = "Memo: " & sReportTitleLine & " Still Due"
                ModListView.RF(7) = "R11"
                ModListView.RD(7) = "+ Purchased Interest (new)"
                ModListView.RF(8) = "R12"
                ModListView.RD(8) = "Equals Total Still Due"
                ModListView.RF(9) = "R09"
                ModListView.RD(9) = "Next Due"
                ModListView.RF(10) = "R09"
                ModListView.RD(10) = "Begin"
                ModListView.RF(11) = "R09"
                ModListView.RD(11) = "Mature"
                ModListView.RF(12) = "R04"
                ModListView.RD(12) = "PPY"
                ModCustomer.salPage.Add(ModListView.modfunListViewJoin("C"))
                ' The long column names are saved joined by smdot. In section 10, saColumnNames(1)
                ' to (12) are split back out of this string to name the columns in the legend.
                svariable1 = Join(ModListView.RD, moddata.smdot)
                ModListView.RD(0) = "ID   Reporting for: " & sReportTitleLine
                ModListView.RD(1) = "Due from"
                ModListView.RD(2) = "Prior month"
                ModListView.RD(3) = "Minus Prior"
                ModListView.RD(4) = "Plus " & sReportTitleLine
                ModListView.RD(5) = "Minus Due"
                ModListView.RD(6) = "Memo: " & sReportTitleLine
                ModListView.RD(7) = "Plus Purchased"
                ModListView.RD(8) = "Equal Total"
                ModListView.RD(9) = "Next Due"
                ModListView.RD(10) = "Begin"
                ModListView.RD(11) = "Maturity"
                ModListView.RD(12) = "PPY"
                ' The line added just above from the long names is replaced on the page by this
                ' shorter first header row. The list view keeps the long names.
                Dim sLine As String = ModListView.modfunListViewJoinSalPageOnly(1, 12)
                ModCustomer.salPage(ModCustomer.salPage.Count - 1) = sLine
                ' The marker goes between the two header rows; this code only adds it and does not
                ' read it back.
                ModCustomer.salPage.Add("<Underline>")
                ModListView.RD(0) = ""
                ModListView.RD(1) = "Date"
                ModListView.RD(2) = "total"
                ModListView.RD(3) = "due this month"
                ModListView.RD(4) = "Earned"
                ModListView.RD(5) = "this month"
                ModListView.RD(6) = "Still Due"
                ModListView.RD(7) = "Interest (new)"
                ModListView.RD(8) = "Still Due"
                ModListView.RD(9) = "Date"
                ModListView.RD(10) = "Date"
                ModListView.RD(11) = "Date"
                ModListView.RD(12) = "PPY"
                sLine = ModListView.modfunListViewJoinSalPageOnly(1, 12)
                ModCustomer.salPage.Add(sLine)
            Case 3
                ' Field 13 is itself a smdot-separated list. Elements 0, 5, 7 and 8 are read
                ' below, so it must split into at least 9 parts.
                Dim saRec13() As String = Split(moddata.samRecord(13), moddata.smdot, -1, CompareMethod.Text)
                ' The code is kept at module level so that a later section 6 call can name its
                ' group with it. That group name comes from the last detail record processed
                ' before the break.
                sDetail1 = saRec13(7)
                Dim bFinalized As Boolean = False
                ' A record counts as finalized when field 30 ends in "*", or when field 59 is
                ' non-empty. Because of AndAlso, an empty field 30 means not finalized even if
                ' field 59 is set.
                If Len(moddata.samRecord(30)) > 0 AndAlso (moddata.samRecord(30).Substring(Len(moddata.samRecord(30)) - 1, 1) = "*" Or moddata.samRecord(59) <> "") Then
                    bFinalized = True
                End If
                ' Row 3 holds the current record: column 1 is earned this month, 2 is still due
                ' (memo), and 3 is the prior month total. Columns 4 to 7 are filled below.
                daTotals(3, 1) = CDec(saRec13(8))
                daTotals(3, 2) = CDec(saRec13(5))
                daTotals(3, 3) = CDec(moddata.samRecord(62))
                ' A blank field 57 (the coupon frequency passed to the PPY lookup below) zeroes
                ' the amounts, counts the record, and tags its label text. The finalized test has
                ' already run, so this tag cannot change it.
                If moddata.samRecord(57) = "" Then
                    dVariable1 += 1
                    moddata.samRecord(30) &= " *WARNING: Interest = 0.00"
                    daTotals(3, 1) = 0
                    daTotals(3, 2) = 0
                    daTotals(3, 3) = 0
                    daTotals(3, 6) = 0
                End If
                ' For a finalized record the whole prior total is due this month and nothing stays
                ' still due. Zeroing column 2 before the next line means all earned interest
                ' becomes due this month.
                If bFinalized Then
                    daTotals(3, 7) = daTotals(3, 3)
                    daTotals(3, 2) = 0
                ElseIf moddata.modDateYYMM(saRec13(0)) = moddata.modDateYYMM(ModFASB.smVALREREL72AccrualReportingMonth) Then
                    daTotals(3, 7) = daTotals(3, 3)
                End If
                ' Due this month is earned minus still due. For example, earned 300.00 with 200.00
                ' still due gives 100.00.
                daTotals(3, 6) = daTotals(3, 1) - daTotals(3, 2)
                ' Purchased interest only applies when the record begins in the reporting month. A
                ' non-zero amount is taken out of both the prior total and the prior due, so it is
                ' not counted twice.
                If moddata.modDateYYMM(moddata.samRecord(3)) = moddata.modDateYYMM(ModFASB.smVALREREL72AccrualReportingMonth) Then
                    daTotals(3, 4) = CDec(moddata.samRecord(58))
                    If CDbl(moddata.samRecord(58)) <> 0 Then
                        Dim decPurchased As Decimal = CDec(moddata.samRecord(58))
                        daTotals(3, 3) -= decPurchased
                        daTotals(3, 7) -= decPurchased
                    End If
                End If
                ' Because column 1 minus column 6 equals column 2, this is prior total minus prior
                ' due plus still due plus purchased. Example: 500 - 500 + 300 - 100 + 50 = 250.00.
                daTotals(3, 5) = daTotals(3, 3) - daTotals(3, 7) + daTotals(3, 1) - daTotals(3, 6) + daTotals(3, 4)
                ' Runs after every column of row 3 is computed, and before the detail switch is
                ' checked, so totals accumulate even when detail lines are hidden.
                psubaddtotals()
                If Not ModCustomer.bmReportDetail Then
                    bShowLine = False
                Else
                    sLabel = moddata.samRecord(30)
                    If moddata.samRecord(59) <> "" Then
                        ' When a finalize date exists, the label also gets field 60 and that date.
                        sLabel = sLabel & " " & moddata.samRecord(60) & " " & moddata.ShowAnyDate(moddata.samRecord(59))
                    End If
                    sDueFrom = moddata.ShowAnyDate(saRec13(0))
                    sNextDue = moddata.ShowAnyDate(moddata.samRecord(61))
                    sBegin = moddata.ShowAnyDate(moddata.samRecord(3))
                    sMature = moddata.ShowAnyDate(moddata.samRecord(12))
                    sPPY = pfunModReportSwitchVALREREL72CouponFrequency(moddata.samRecord(57))
                    ' A frequency of "0" means accrue only, so no next due date is shown.
                    If sPPY = "0" Then
                        sNextDue = "AccrueOnly"
                    End If
                    ' Finalized records with a date show "*", the first character of field 60 and
                    ' the date; the legend in section 10 explains these letters. Finalized records
                    ' without a date show Done in both date columns.
                    If bFinalized Then
                        If moddata.samRecord(59) <> "" Then
                            dvariable2 += 1
                            sNextDue = "*"
                            If moddata.samRecord(60) <> "" Then
                                sNextDue &= moddata.samRecord(60).Substring(0, 1)
                            End If
                            sNextDue &= moddata.ShowAnyDate(moddata.samRecord(59))
                            ' The marker also replaces the due-from date when the finalize month
                            ' is before the reporting month, or when the due-from month is not
                            ' before the reporting month.
                            If moddata.modDateYYMM(ModFASB.smVALREREL72AccrualReportingMonth) > moddata.modDateYYMM(moddata.samRecord(59)) Then
                                sDueFrom = sNextDue
                            ElseIf moddata.modDateYYMM(saRec13(0)) >= moddata.modDateYYMM(ModFASB.smVALREREL72AccrualReportingMonth) Then
                                sDueFrom = sNextDue
                            End If
                        Else
                            sDueFrom = "Done"
                            sNextDue = "Done"
                        End If
                    End If
                End If
            Case 4, 5
                ' A zero in iSubs for the current subtotal level suppresses the line entirely.
                If iSubs(iSubTotal) > 0 Then
                    iSubTotalRunningCount += 1
                    sBreakName = Trim(sTotalBreak(iSubTotal))
                    sLabel = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                    ' A break on a blank value prints an empty group name. If that group covers
                    ' every work record, the subtotal would repeat the grand total, so it is
                    ' hidden and the running number restarts.
                    If UCase(sBreakName) = "<BLANK VALUE>" Then
                        sBreakName = ""
                        If iaIDCount(isection) = salWorkRecords.Count Then
                            bShowLine = False
                            iSubTotalRunningCount = 0
                        End If
                    End If
                    ' Only section 4 adds a blank separator after its subtotal.
                    If isection = 4 Then
                        bAddBlank = True
                    End If
                Else
                    bShowLine = False
                End If
            Case 6
                If iSubs(iSubTotal) > 0 Then
                    sLabel = "Total count=" & Format(iaIDCount(isection), "#,##0")
                    bAddBlank = True
                    ' At subtotal level 11, the group is named from the single-letter code kept in
                    ' sDetail1. Any other code falls back to the break text.
                    If iSubs(iSubTotal) = 11 Then
                        Select Case UCase(sDetail1)
                            Case "D"
                                sBreakName = "Discounts"
                            Case "P"
                                sBreakName = "Premiums"
                            Case "N"
                                sBreakName = "Neither"
                            Case "E"
                                sBreakName = "Expense"
                            Case "I"
                                sBreakName = "Income"
                            Case Else
                                sBreakName = Trim(sTotalBreak(iSubTotal))
                        End Select
                    Else
                        sBreakName = Trim(sTotalBreak(iSubTotal))
                    End If
                Else
                    bShowLine = False
                End If
            Case 7, 8, 9
                ' The running number advances even when the line ends up hidden, so visible
                ' subtotal numbers can skip.
                iSubTotalRunningCount += 1
                sLabel = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    sBreakName = Trim(sTotalBreak(iSubTotal))
                Else
                    bShowLine = False
                End If
            Case 10
                sLabel = "Total count=" & Format(iaIDCount(isection), "#,##0")
                sBreakName = "Report Totals"
        End Select

        ' Display order differs from storage order: page columns 2 to 8 show row columns 3, 7, 1,
        ' 6, 2, 4 and 5, matching the header names set in section 1.
        If isection > 2 Then
            ModListView.RD(0) = sLabel
            ModListView.RD(1) = sDueFrom
            ModListView.RD(2) = Format(daTotals(isection, 3), "#,##0.00")
            ModListView.RD(3) = Format(daTotals(isection, 7), "#,##0.00")
            ModListView.RD(4) = Format(daTotals(isection, 1), "#,##0.00")
            ModListView.RD(5) = Format(daTotals(isection, 6), "#,##0.00")
            ModListView.RD(6) = Format(daTotals(isection, 2), "#,##0.00")
            ModListView.RD(7) = Format(daTotals(isection, 4), "#,##0.00")
            ModListView.RD(8) = Format(daTotals(isection, 5), "#,##0.00")
            ModListView.RD(9) = sNextDue
            ModListView.RD(10) = sBegin
            ModListView.RD(11) = sMature
            ModListView.RD(12) = sPPY
            If bShowLine Then
                ' The full row goes to the list view. Its page line is then replaced by the label
                ' alone, and the amounts follow on a second page line without the label column.
                ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                If isection > 3 Then
                    ' Subtotal and total labels gain the group name; detail labels do not.
                    sLabel = sLabel & " for " & sBreakName
                End If
                ModCustomer.salPage(ModCustomer.salPage.Count - 1) = sLabel
                sLabel = ""
                ModListView.RD(0) = ""
                ModCustomer.salPage.Add(ModListView.modfunListViewJoinSalPageOnly(1, 12))
            End If
            If isection > 3 Then
                For i = 0 To UBound(ModListView.RD)
                    ModListView.RD(i) = ""
                Next
                ModListView.RD(0) = sBreakName
                If bShowLine Then
                    ' The break name row goes only to the list view. The returned string is not
                    ' added to the page.
                    ModListView.modfunListViewJoin("Y")
                    ModListView.RD(0) = ""
                    ' Sections 4 to 6 also get a colored row and a box inserted into the page
                    ' list.
                    If isection > 3 And isection < 7 Then
                        psubAddColorOneRow(isection)
                        ModCustomer.salPage = moddata.moddatasubInsertBox(ModCustomer.salPage, 2, 0)
                    End If
                    ' The blank row appears in both outputs: an empty list view row and a
                    ' single-space page line.
                    If bAddBlank Then
                        ModListView.modfunListViewJoin("Y")
                        ModCustomer.salPage.Add(" ")
                    End If
                End If
                ' Marketing output skips the whole legend. Each legend line follows the same three
                ' steps: add a list view row, overwrite its page line with the plain text, and
                ' append the text to MLVText.
                If isection = 10 AndAlso Not ModCustomer.bmMarketing Then
                    ModListView.RD(0) = ""
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ModListView.RD(0) = "COUPON INTEREST END OF MONTH STATUS REPORT for " & moddata.modFunGetAlphaFullMonth(ModFASB.smVALREREL72AccrualReportingMonth) & ", " & ModFASB.smVALREREL72AccrualReportingMonth.Substring(6, 4)
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    If dVariable1 > 0 Then
                        ' CInt converts the counter because the plural helper is passed an
                        ' Integer. One record reads " record" and more read " records".
                        ModListView.RD(0) = "* WARNING: Interest is 0.00 for " & dVariable1 & moddata.modfunPlural(CInt(dVariable1), " record", " records") & " missing spreadsheet column R, Coupon payment date."
                        ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                        ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                        ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    End If
                    If dvariable2 > 0 Then
                        ' Printed only when at least one finalized record showed a date marker.
                        ModListView.RD(0) = "*M=Matured date, *S=Sold date, *C=Called date, *P=Paydowns, Par to zero date, *Other"
                        ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                        ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                        ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    End If
                    ' This blank line goes only into the list view text, not onto the page.
                    ModListView.MLVText &= moddata.smFeed
                    ModListView.RD(0) = "COLUMN CONTENTS:"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ' Needs svariable1 from section 1 of the same report with all 13 names;
                    ' otherwise the indexes 1 to 12 below are out of range.
                    saColumnNames = Split(svariable1, moddata.smdot, -1, CompareMethod.Text)
                    ModListView.RD(0) = UCase(saColumnNames(1)) & " = the date from which current interest due is being calculated"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ModListView.RD(0) = UCase(saColumnNames(2)) & " = the amount which was due through the end of the prior month"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ' Indented notes like this one continue the column description printed just
                    ' before them.
                    ModListView.RD(0) = " Includes any Purchased Interest for new bonds this month with a payment due this month"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ModListView.RD(0) = UCase(saColumnNames(3)) & " = the previous amount due minus the amount being paid month"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ModListView.RD(0) = " Includes any Purchased Interest for new bonds this month with a payment due this month"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ModListView.RD(0) = UCase(saColumnNames(4)) & " = total interest earned for this month, the entire month"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ModListView.RD(0) = UCase(saColumnNames(5)) & " = the amount of interest earned this month which is due this month"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ModListView.RD(0) = "     When due dates are other than the 1st, this column might include a partial amount due this month"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ModListView.RD(0) = UCase(saColumnNames(6)) & " = interest earned this month being carried forward to next month because it is not yet due"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ' The memo amount is already part of the earned column, so adding both would
                    ' count it twice; this line names that column from saColumnNames(4).
                    ModListView.RD(0) = "     This is a Memo item because it is already included in column " & saColumnNames(4)
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ModListView.RD(0) = UCase(saColumnNames(7)) & " = Purchased Interest for new bonds this month unless a payment was also due this month (see Prior Month total)"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ModListView.RD(0) = " In subsequent months, Purchased Interest that has not been received will be included in Prior Month total"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ModListView.RD(0) = UCase(saColumnNames(8)) & " = all interest earned since a prior coupon due date, whether being received this month or in the future"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ModListView.RD(0) = UCase(saColumnNames(9)) & " = The date a next payment will be due"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ModListView.RD(0) = UCase(saColumnNames(10)) & " = The record's Begin date"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ModListView.RD(0) = UCase(saColumnNames(11)) & " = The record's Maturity date"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ' This legend entry matches the AccrueOnly text that section 3 shows for a
                    ' zero payment frequency.
                    ModListView.RD(0) = UCase(saColumnNames(12)) & " = Payments per year.  0 = Accrue only, never a receivable, nothing will ever be collected prior to a finalized date"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ModListView.MLVText &= moddata.smFeed
                    ModListView.RD(0) = "GENERAL NOTES"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                    ' This note is printed as text only; nothing in this routine filters records
                    ' by begin date.
                    ModListView.RD(0) = "Records with a Begin Date later than the report month are excluded from this report"
                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                    ModCustomer.salPage(ModCustomer.salPage.Count - 1) = ModListView.RD(0)
                    ModListView.MLVText = ModListView.MLVText & ModListView.RD(0) & moddata.smFeed
                End If
            End If
        End If
    End Sub

End Module
