' Builds the rows of the 584 trial-balance history report one section at a time, writing into
' module-level state shared with the rest of ModReporting. Section 1 must run first: it clears the
' totals grid, starts salPage and the listview lists, and sizes RF and RD, the per-column code and
' text arrays. Section 3 runs per detail record, loading samRecord fields into row 3 of daTotals
' before calling psubaddtotals. Sections 4 through 10 then emit subtotal, total and report rows
' from the daTotals row whose index equals the section number. Subtotal breaks of kind 9 or 10
' also post a journal line through psubMakeJV, using the sDetail1 left by the last detail record.
Partial Module ModReporting
#Region "subs containing lines to come back to"
    Private Sub psubVALREREL584TBHistories(ByVal isection As Integer)
        Dim iPlace As Integer
        Dim sSubTotal As String = ""
        Dim bAddThis As Boolean = True
        Dim bAddTotalsCount As Boolean = False 'fake the false to make a new page per subtotal
        Dim sCount As String
        Dim sAmount As String
        Dim sFeeAccrual As String = ""
        Dim sVB6Code As String = ""
        Dim sImportDate As String = ""
        Dim sFutureEtc As String = ""
        Dim sFinalPmt As String = ""
        Dim sChangeAttribute As String = ""
        Dim sCDefAmort As String = ""
        Dim dAmount As Decimal
        Dim sOrderedBy As String = ""
        ' Default count text; sections 4 and above replace it in the shared row step below, and
        ' section 3 replaces it with field 30 only in detail mode.
        sCount = "ST count " & Format$(iaIDCount(isection), "#,##0")
        Select Case isection
            Case 1
                dVariable1 = 0
                dvariable2 = 0
                ' Rows 0 to 10 and columns 0 to 9; the row read is the section number, so section
                ' 7 reads daTotals(7, n). ReDim without Preserve zeroes every running total at the
                ' start of the report.
                ReDim daTotals(10, 9)
                'New code for listview displays items in columns clean.
                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList
                MLVText = modfunUSCname(smUSCchoice) & smFeed
                MLVText = MLVText & "Calculation, Accumulated and Balances as of " & sReportTitleLine
                If bmMoreReportsAreComing Then
                    MLVText = MLVText & "    Click ""Finished F4"" for the next report." & smFeed
                Else
                    MLVText = MLVText & smFeed
                End If
                ' salPage collects the page's lines in order; header lines come first and
                ' imTitleLines counts them, 4 by default plus one for each optional title line
                ' added below.
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(smUSCchoice) & CStr(cmPageNumber))
                imTitleLines = 4
                If sReportTitleLine2 <> "" Then
                    MLVText = MLVText & "Trial Balance " & sReportTitleLine2 & smFeed
                    salPage.Add("Trial Balance " & sReportTitleLine2)
                    imTitleLines = imTitleLines + 1
                End If
                If bmVALREREL10ImportMultipleFees Then
                    If smVALREREL10ImportMultipleFeesTheirColumnHeaders <> "" Then
                        MLVText = MLVText & smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
                        salPage.Add(smVALREREL10ImportMultipleFeesTheirColumnHeaders)
                        imTitleLines = imTitleLines + 1
                    End If
                End If
                salPage.Add("<Underline>")
                ' RF and RD are parallel 14-slot arrays, index 0 to 13; each RF entry pairs a
                ' letter with a two-digit number, and the RD entry at the same index holds that
                ' column's text.
                ReDim RF(13)
                ReDim RD(13)
                RF(0) = "L15"
                RD(0) = "Reporting for: " & sReportTitleLine & ".  File Import Date: " & modfunGetAlphaMonthTickYear(smVALREREL502FileImportDate)
                RF(1) = "R09"
                RD(1) = "Effective Rate"
                RF(2) = "R06"
                RD(2) = "% Owned"
                RF(3) = "R09"
                RD(3) = sReportTitleLine
                RF(4) = "R09"
                RD(4) = "This Month"
                RF(5) = "R09"
                RD(5) = "Accumulated"
                RF(6) = "R09"
                RD(6) = "Balance"
                RF(7) = "R09"
                RD(7) = "Face Value"
                RF(8) = "R14"
                RD(8) = "Carrying Balance"
                RF(9) = "R08"
                RD(9) = "First Pay"
                RF(10) = "R08"
                RD(10) = "Final Pay"
                RF(11) = "R02"
                RD(11) = "EI"
                RF(12) = "R07"
                RD(12) = "Row"
                RF(13) = "R13"
                RD(13) = "Adjustment"
                ' The labels just set for columns 1 to 13 are replaced by entries 1 to 13 of
                ' alFASBErrors, so that list must hold at least 14 items here or the loop throws;
                ' afterwards it is replaced by an empty list.
                For iPlace = 1 To 13
                    RD(iPlace) = CStr(alFASBErrors(iPlace))
                Next iPlace
                alFASBErrors = New ArrayList
                ' The header row is joined with argument "C", whereas data rows below use "Y".
                salPage.Add(modfunListViewJoin("C"))
            Case 3
                ' sDetail1 and sDetail2 outlive this call: the subtotal sections read them to
                ' choose income or expense and to split fee names, so they reflect the last detail
                ' record before the break. sDetail1 is upper-cased here, which is why the later
                ' tests compare only against "I" and "E".
                sCDefAmort = samRecord(7)
                sOrderedBy = samRecord(30)
                sDetail2 = samRecord(30)
                sDetail1 = UCase(samRecord(11))
                'Beginning balance
                daTotals(3, 1) = CDec(samRecord(4))
                'This month balance
                daTotals(3, 2) = CDec(samRecord(24))
                'Accumulated balance
                daTotals(3, 3) = CDec(samRecord(25))
                'Balance
                daTotals(3, 4) = CDec(samRecord(14))
                'Carrying balance
                daTotals(3, 5) = CDec(samRecord(26))
                'Originally planned to show fee accrual, (here) will do so when change in fee is here. 
                'This will be original or change in fee based on date conditions.
                daTotals(3, 6) = CDec(samRecord(17))
                'Face value only originally loaded on change in fee, now load on all
                daTotals(3, 7) = CDec(samRecord(38))
                ' psubaddtotals is called before the detail check, so every record reaches it even
                ' when bmReportDetail is off and no detail row is shown. CDec throws on an empty
                ' or non-numeric field in any of the seven columns above.
                psubaddtotals()
                ' With detail off, bAddThis stays False and the shared step below fills RD but
                ' adds nothing to salPage.
                If Not bmReportDetail Then
                    bAddThis = False
                Else
                    'line 1 Pool  plus no sale text
                    sCount = samRecord(30)
                    'line 2 Life of loan
                    sImportDate = ShowAnyDate(samRecord(3))
                    ' sFutureEtc, shown in RD(10), comes from field 65 unless field 66 is
                    ' non-empty.
                    sFutureEtc = ShowAnyDate(samRecord(65))
                    If samRecord(66) <> "" Then sFutureEtc = ShowAnyDate(samRecord(66)) 'Will only fill when something earlier in the month, something in session 
                    sFinalPmt = samRecord(16)
                    'line 3
                    sChangeAttribute = samRecord(64)
                    sVB6Code = samRecord(11)
                    sFeeAccrual = samRecord(54)
                End If
            Case 4, 5
                'Sub total
                If iSubs(iSubTotal) > 0 Then
                    iSubTotalRunningCount += 1
                    sSubTotal = Trim(sTotalBreak(iSubTotal))
                    sCount = "ST" & CStr(iSubTotalRunningCount) & " Count=" & Format$(iaIDCount(isection), "#,##0")
                    ' Break kinds 9 and 10 post a journal line. Section 4 is labelled
                    ' "DeferralP&L" and section 5 "Offset"; a detail code other than "I" or "E"
                    ' leaves the label empty, so no journal is made and the row reads " GL: " plus
                    ' the break text.
                    If iSubs(iSubTotal) = 9 Or iSubs(iSubTotal) = 10 Then
                        Dim sJVSubTotal As String = "" 'slot to hold gl start text
                        Dim sJVExpenseIncome As String = ""
                        Dim dJVAmount As Decimal
                        Select Case sDetail1
                            Case "I"
                                sJVExpenseIncome = "I"
                                If isection = 4 Then sJVSubTotal = "DeferralP&L" Else sJVSubTotal = "Offset"
                            Case "E"
                                sJVExpenseIncome = "E"
                                If isection = 4 Then sJVSubTotal = "DeferralP&L" Else sJVSubTotal = "Offset"
                        End Select
                        If sJVExpenseIncome <> "" Then
                            Dim sJVDescription As String = ""
                            Select Case sDetail1
                                Case "I"
                                    sJVDescription = "Fee income"
                                    If bmVALREREL501Retro Then
                                        sJVDescription = "Deferral P&L Income"
                                        If isection = 5 Then sJVDescription = sJVDescription & " Offset"
                                    End If
                                Case "E"
                                    sJVDescription = "Fee expense"
                                    If bmVALREREL501Retro Then
                                        sJVDescription = "Deferral P&L Expense"
                                        If isection = 5 Then sJVDescription = sJVDescription & " Offset"
                                    End If
                            End Select
                            ' Worked example: section 5 with Retro on and code "I" gives "Deferral
                            ' P&L Income Offset recognition"; without Retro it gives "Fee income
                            ' recognition".
                            If sJVDescription <> "" Then sJVDescription = sJVDescription & " recognition"
                            ' The amount is This Month, for example 120.00. Face Value is
                            ' totalled but never shown as a column.
                            dJVAmount = daTotals(isection, 2)
                            ' With multiple fee imports and a non-empty header line, that header
                            ' replaces the description, and the narrower rules below may replace
                            ' it again; any exception in them is swallowed, leaving the last value
                            ' assigned.
                            If bmVALREREL10ImportMultipleFees Then
                                If smVALREREL10ImportMultipleFeesTheirColumnHeaders <> "" Then
                                    sJVDescription = smVALREREL10ImportMultipleFeesTheirColumnHeaders
                                    If bmVALREREL10ImportMultipleFees Then
                                        Dim iMaxFeesTD As Integer = 4
                                        ' Fee columns run 0 to iMaxFeesTD - 1, and a column number
                                        ' equal to iMaxFeesTD selects the combined column; USC
                                        ' choices "80" and "84" get one more fee column, so their
                                        ' combined column is 5 instead of 4.
                                        If smUSCchoice = "80" Or smUSCchoice = "84" Then iMaxFeesTD = 5
                                        Try
                                            If imVALREREL10ImportMultipleFeesColumnNumber < iMaxFeesTD Then
                                                ' A header of four or more characters is used unless
                                                ' it starts with "FEE" in any case: for column 0,
                                                ' header 1 "Servicing" replaces the description,
                                                ' "Fee A" leaves the header line, and "ABC" is
                                                ' ignored for being too short.
                                                If Len(smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1)) > 3 Then
                                                    If UCase(smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1).Substring(0, 3)) = "FEE" Then
                                                        'OK
                                                    Else
                                                        sJVDescription = smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1)
                                                    End If
                                                End If
                                                'changing 111 with more than 1 fee.  Change description to be Expense/Income for Retro, but per fee if only 1 fee
                                                If bmVALREREL501Retro Then
                                                    ' On Retro runs only fee column 0 is renamed from
                                                    ' saFName, slot 4 for income and 5 for expense, then
                                                    ' suffixed by section: 4 adds " P&L", 5 adds "
                                                    ' Balance Sheet Offset".
                                                    If imVALREREL10ImportMultipleFeesColumnNumber = 0 Then
                                                        Select Case sDetail1
                                                            Case "I"
                                                                sJVDescription = saFName(4)
                                                            Case "E"
                                                                sJVDescription = saFName(5)
                                                        End Select
                                                        If isection = 4 Then
                                                            sJVDescription = sJVDescription & " P&L"
                                                        Else
                                                            sJVDescription = sJVDescription & " Balance Sheet Offset"
                                                        End If
                                                    End If
                                                End If

                                            ElseIf imVALREREL10ImportMultipleFeesColumnNumber = iMaxFeesTD Then ' for Total feed, other
                                                Try
                                                    Dim sArray() As String
                                                    ' sDetail2 is split on smdiamond and the header is
                                                    ' chosen by the last piece's index, so three pieces
                                                    ' select header 2; for USC choice "10" with at least
                                                    ' two pieces the trimmed second piece wins. An index
                                                    ' past the headers lands in the Catch and keeps the
                                                    ' earlier description.
                                                    sArray = Split(sDetail2, smdiamond, -1, CompareMethod.Text)
                                                    sJVDescription = Trim(smVALREREL10ColumnHeadersPTX(UBound(sArray, 1)))
                                                    'showing TD table broken, but TT and T5 having right name
                                                    If smUSCchoice = "10" And UBound(sArray, 1) > 0 Then sJVDescription = Trim(sArray(1))
                                                Catch ex As Exception
                                                End Try
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If
                                End If
                            End If

                            ' Reached only for codes "I" and "E"; the amount passed is the This
                            ' Month total of the current section row.
                            psubMakeJV(isection, sJVExpenseIncome, sSubTotal, sJVDescription, dJVAmount, iSubTotalRunningCount)
                        End If
                        ' The break text gets the journal label as a prefix, for example "Offset
                        ' GL: " followed by the trimmed break text.
                        sJVSubTotal = sJVSubTotal & " GL: "
                        sJVSubTotal = sJVSubTotal & sSubTotal
                        sSubTotal = sJVSubTotal
                    End If
                Else
                    bAddThis = False
                End If
            Case 6
                'Totals
                If iSubs(iSubTotal) > 0 Then
                    ' Total rows set bAddTotalsCount, which later appends a single-space spacer
                    ' line after the row.
                    sCount = "Total count=" & Format$(iaIDCount(isection), "#,##0") & " for"
                    bAddTotalsCount = True
                    ' Break kind 11 splits totals by the last detail code: "E" and "I" name the
                    ' fee side, shortened to "Expense" or "Income" on Retro runs, "N" gives
                    ' "Neither", and any other code falls back to the break text.
                    If iSubs(iSubTotal) = 11 Then
                        Select Case UCase(sDetail1)
                            Case "E" 'Fee Expense
                                sSubTotal = "Fee Expense"
                                If bmVALREREL501Retro Then sSubTotal = "Expense"
                            Case "I" 'Fee Income
                                sSubTotal = "Fee Income"
                                If bmVALREREL501Retro Then sSubTotal = "Income"
                            Case "N"
                                sSubTotal = "Neither"
                            Case Else
                                sSubTotal = Trim$(sTotalBreak(iSubTotal))
                        End Select
                    Else
                        sSubTotal = Trim$(sTotalBreak(iSubTotal))
                    End If
                Else
                    bAddThis = False
                End If
            Case 7, 8, 9
                'totals Report
                iSubTotalRunningCount += 1
                sCount = "ST" & CStr(iSubTotalRunningCount) & " Count=" & Format$(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    sSubTotal = Trim$(sTotalBreak(iSubTotal))
                Else
                    bAddThis = False
                End If
            Case 10
                'Report row is story of factors
                sCount = "Total count=" & Format$(iaIDCount(isection), "#,##0")
                sSubTotal = "Report"
        End Select
        ' Sections 1 and 2 add no data row, and section 2 changes nothing at all. Sections 4 and
        ' up clear the date and attribute columns and restate the count as "count for label", such
        ' as "1,234 for Offset GL: 4000".
        If isection > 2 Then
            If isection > 3 Then
                Try
                    sCount = Format$(iaIDCount(isection), "#,##0") & " for " & sSubTotal
                    sFinalPmt = ""
                    sChangeAttribute = ""
                    If daTotals(isection, 9) <> 0 Then
                        If daTotals(isection, 8) <> 0 Then
                        End If
                    End If
                    sFutureEtc = ""
                Catch ex As Exception
                    sFutureEtc = ""
                    sFinalPmt = ""
                    sChangeAttribute = ""
                End Try
            End If
            RD(0) = sCount
            RD(1) = sFinalPmt
            RD(2) = sChangeAttribute
            ' Totals columns 1 to 6 fill RD(3) to RD(8) with two decimals, so 1234.5 shows as
            ' "1,234.50".
            RD(3) = Format$(daTotals(isection, 1), "#,##0.00")
            RD(4) = Format$(daTotals(isection, 2), "#,##0.00")
            RD(5) = Format$(daTotals(isection, 3), "#,##0.00")
            RD(6) = Format$(daTotals(isection, 4), "#,##0.00")
            RD(7) = Format$(daTotals(isection, 5), "#,##0.00")
            RD(8) = Format$(daTotals(isection, 6), "#,##0.00")
            RD(9) = sImportDate
            RD(10) = sFutureEtc
            RD(11) = sVB6Code
            RD(12) = sFeeAccrual
            RD(13) = ""
            ' Only bAddThis rows reach salPage; RD is filled regardless, so it holds this
            ' section's values until the next call overwrites it.
            If bAddThis Then salPage.Add(modfunListViewJoin("Y"))
            If isection > 3 Then
                ' After a subtotal or total row RD is blanked so values do not carry into the next
                ' row; RD(0) takes the label but is cleared again whenever the row was added.
                For iPlace = 0 To UBound(RD)
                    RD(iPlace) = ""
                Next iPlace
                RD(0) = sSubTotal
                If bAddThis Then
                    RD(0) = ""
                    ' Sections 4 and 5 colour the row and reassign salPage to the result of
                    ' moddatasubInsertBox with 1 and 0; section 6 calls psubAddColorFirstColumn
                    ' with 7 instead. Sections 7 to 10 get neither call.
                    If isection > 3 And isection < 7 Then
                        If isection <> 6 Then
                            psubAddColorOneRow(isection)
                            salPage = moddatasubInsertBox(salPage, 1, 0)
                        Else
                            psubAddColorFirstColumn(7)
                        End If
                    End If
                    If bAddTotalsCount Then
                        modfunListViewJoin("Y")
                        salPage.Add(" ")
                    End If
                End If
            End If
        End If
    End Sub
#End Region
End Module
