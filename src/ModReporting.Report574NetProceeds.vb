' Builds the net proceeds summary report one section at a time: each call receives a section
' number and either sets up headings, takes in one record, or emits a subtotal or grand total.
' Section 1 resets the shared state (daTotals, the MLV lists, the pink and brown legend flags) and
' writes the column headers. Section 3 loads one record into row 3 of daTotals and, in detail
' mode, writes its row. Sections 4 and 6 through 10 turn the matching daTotals row into a labelled
' subtotal, followed by cost, premium and discount rows when present. Rows are staged in
' ModListView.RD using the twelve-column layout fixed in section 1, so section 1 must run first;
' section 10 also prints the notes and legends, using flags raised while records were processed.
Partial Module ModReporting

    Private Sub psubVALREREL574NETPROCEEDSSUMMARYREPORT(ByVal isection As Integer)
        Dim I As Integer = 0
        Dim sSubCaption As String = ""
        Dim bDoSub As Boolean = True
        Dim bPrintSubPage As Boolean = False

        ' Default first-column text for the section. Detail rows and sections above 3 overwrite
        ' it, so it survives only where no later branch assigns column D.
        Dim sDetailColumnD As String = "ST count " & Format(iaIDCount(isection), "#,##0")

        Dim sDetailColumnM As String = ""
        Dim sDetailColumnP As String = ""
        Dim sDetailColumnQ As String = ""
        Dim sDetailColumnR As String = ""

        Select Case isection

            Case 1
                dVariable1 = 0
                dvariable2 = 0
                bShowPink = False
                bShowBrown = False
                ' Rows 0 to 10 are indexed by section number and columns 0 to 22 by measure: 1 to
                ' 4 amounts, 5 rate, 6 net present value, 8 LTD interest, 9 rate times balance, 10
                ' balance, 11 to 14 costs, 15 cost count, 16 debt count, 17 to 20 premium/discount
                ' amounts, 21 and 22 counts of N records flagged "P" and "D".
                ReDim daTotals(10, 22)
                ModListView.alMLVColumnNames = New ArrayList
                ModListView.MLVColumns = New ArrayList
                ModListView.MLV = New ArrayList
                ' MLVText is the on-screen caption. Its lines are joined with smFeed, and the same
                ' titles are mirrored into salPage for the printed page.
                ModListView.MLVText = ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & moddata.smFeed
                ModListView.MLVText = ModListView.MLVText & ModDocVALREREL.sDebt & " Reduction, Accumulated and Balances as of " & sReportTitleLine
                If moddata.bmMoreReportsAreComing Then
                    ModListView.MLVText = ModListView.MLVText & "    Click ""Finished F4"" for the next report." & moddata.smFeed
                Else
                    ModListView.MLVText &= moddata.smFeed
                End If
                ' salPage collects the printed lines. imTitleLines starts at 4 and grows by one
                ' for the optional second title and one for the column legend.
                ModCustomer.salPage = New ArrayList
                ModCustomer.salPage.Add(moddata.cmLineOne)
                ModCustomer.salPage.Add(ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & moddata.cmPageNumber)
                moddata.imTitleLines = 4
                If sReportTitleLine2 <> "" Then
                    ModListView.MLVText = ModListView.MLVText & ModDocVALREREL.sDebt & ", Costs, Premiums, Discounts Summary report " & sReportTitleLine2 & moddata.smFeed
                    ModCustomer.salPage.Add(ModDocVALREREL.sDebt & ", Costs, Premiums, Discounts Summary report " & sReportTitleLine2)
                    moddata.imTitleLines += 1
                End If
                ' This legend explains column Q, which is later filled as the record code, "|",
                ' then a description.
                svariable1 = "Column ""DC|C"" contains Codes and ""|"" followed by ""Cost""."
                ModListView.MLVText = ModListView.MLVText & svariable1 & moddata.smFeed
                ModCustomer.salPage.Add(svariable1)
                moddata.imTitleLines += 1
                ModCustomer.salPage.Add("<Underline>")
                ' RF holds a format code per column and RD its text, in twelve slots numbered 0 to
                ' 11. Every later row reuses RD in this same order, so adding or moving a column
                ' means changing every RD assignment below.
                ReDim ModListView.RF(11)
                ReDim ModListView.RD(11)
                ModListView.RF(0) = "L13"
                ModListView.RD(0) = "Costs, Premiums, Discounts Summary report: " & sReportTitleLine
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
                ModListView.RD(10) = "DCN|CN"
                ModListView.RF(11) = "R05"
                ModListView.RD(11) = "Row"
                ' The header row is joined with "C"; every data, subtotal and note row below is
                ' joined with "Y".
                ModCustomer.salPage.Add(ModListView.modfunListViewJoin("C"))

            Case 3

                ' Column Q starts as the record code from field 64; the description is appended
                ' after "|" once the record type has been handled.
                sDetailColumnQ = moddata.samRecord(64)
                Dim sRow As String = ""
                Dim sRowOriginal As String = moddata.samRecord(64)


                Select Case sRowOriginal
                    Case "D"
                        ' D records are counted in column 16, and their amounts come from fields
                        ' 2, 24, 25 and 42.
                        daTotals(3, 16) += 1
                        daTotals(3, 1) = moddata.samRecord(2)
                        daTotals(3, 2) = moddata.samRecord(24)
                        daTotals(3, 3) = moddata.samRecord(25)
                        daTotals(3, 4) = moddata.samRecord(42)
                        ' A zero in field 50 makes the net present value fall back to the balance.
                        If moddata.samRecord(50) = 0 Then '2024/02/06
                            daTotals(3, 6) = daTotals(3, 4)
                        Else
                            daTotals(3, 6) = moddata.samRecord(50)
                        End If
                        daTotals(3, 8) = moddata.samRecord(45)
                        sRow = ModDocVALREREL.sDebt
                        daTotals(3, 5) = moddata.samRecord(1)
                        ' Column 9 holds rate times balance and column 10 the balance, so 9
                        ' divided by 10 later gives the rate. For one record at rate 4 with
                        ' balance 2,000, column 9 is 8,000 and the quotient is 4.
                        daTotals(3, 9) = CDec(moddata.samRecord(1)) * daTotals(3, 4)
                        daTotals(3, 10) = daTotals(3, 4)
                    Case Else

                        Dim dMultiplier As Double = 1

                        ' For records other than D, dMultiplier sets the sign of the copied
                        ' amounts.
                        Select Case moddata.samRecord(64)
                            Case "C"
                                ' A C record flagged "D" in field 6 has its cost amounts negated.
                                If moddata.samRecord(6) = "D" Then
                                    dMultiplier = -1
                                End If

                                daTotals(3, 15) += 1
                                daTotals(3, 11) = CDec(moddata.samRecord(8)) * dMultiplier
                                daTotals(3, 12) = CDec(moddata.samRecord(24)) * dMultiplier
                                daTotals(3, 13) = CDec(moddata.samRecord(25)) * dMultiplier
                                daTotals(3, 14) = CDec(moddata.samRecord(26)) * dMultiplier
                                daTotals(3, 6) = 0  '  amortization
                                ' Cost records never print a row of their own; their amounts
                                ' appear only in the "plus Costs" subtotal lines.
                                bDoSub = False
                            Case "N"
                                ' N records fill both columns 1 to 4 and 17 to 20. "P" in field 6
                                ' makes 1 to 4 negative and 17 to 20 positive, "D" does the
                                ' reverse, and any other value leaves both positive. For example,
                                ' field 8 = 100 with "P" gives column 1 = -100 and column 17 =
                                ' 100.
                                If moddata.samRecord(6) = "P" Then
                                    dMultiplier = -1
                                    daTotals(3, 21) += 1
                                End If
                                daTotals(3, 1) = CDec(moddata.samRecord(8)) * dMultiplier
                                daTotals(3, 2) = CDec(moddata.samRecord(24)) * dMultiplier
                                daTotals(3, 3) = CDec(moddata.samRecord(25)) * dMultiplier
                                daTotals(3, 4) = CDec(moddata.samRecord(26)) * dMultiplier
                                ' A zero rate prints as a blank Rate cell further down.
                                daTotals(3, 5) = 0  '  0 rate
                                daTotals(3, 6) = 0  '  amortization

                                ' The multiplier is reset so the second block's sign depends only
                                ' on the "D" test.
                                dMultiplier = 1
                                If moddata.samRecord(6) = "D" Then
                                    dMultiplier = -1
                                    daTotals(3, 22) += 1
                                End If
                                daTotals(3, 17) = CDec(moddata.samRecord(8)) * dMultiplier
                                daTotals(3, 18) = CDec(moddata.samRecord(24)) * dMultiplier
                                daTotals(3, 19) = CDec(moddata.samRecord(25)) * dMultiplier
                                daTotals(3, 20) = CDec(moddata.samRecord(26)) * dMultiplier

                                daTotals(3, 6) = 0  '  amortization
                        End Select
                        ' LTD interest is cleared for every record that is not D.
                        daTotals(3, 8) = 0  '  coupon zero

                        sRow = ModVALRERELPar2.pfunGetPremiumDiscountDescription(moddata.samRecord(64), moddata.samRecord(6))  '  Premium, discount, cost

                End Select

                sDetailColumnQ = sDetailColumnQ & "|" & sRow

                ' Runs once per record after row 3 is filled, whether or not a detail row is
                ' printed. Totals therefore include records whose rows are suppressed in
                ' summary-only mode.
                psubaddtotals()

                ' Keeps the last D record's field 30 as the caption for section 4, plus a packed
                ' copy of the record for summary-only mode.
                If moddata.samRecord(64) = "D" Then
                    svariable2 = moddata.samRecord(30)
                    svariable3 = moddata.modPack()
                End If

                ' In summary-only mode no detail row is written, so loading the display columns is
                ' skipped.
                If bmReportDetail = False Then
                    bDoSub = False
                    GoTo SkipAddingRecordToAUSCPrintSubPage
                End If

                'LOAD SUB

                Select Case moddata.samRecord(64)
                    ' D records are shown flush left, and their cost and N records are indented
                    ' four spaces beneath them.
                    Case "D"
                        sDetailColumnD = moddata.samRecord(30)
                    Case Else
                        sDetailColumnD = "    " & moddata.samRecord(30)
                End Select

                ' The action date is field 51, or field 73 when 51 is blank. A date whose
                ' modDateYYMM value is past the final calculation month gets the "13" colour
                ' prefix and raises bShowPink, so section 10 prints the matching legend.
                If moddata.samRecord(51) <> "" Then
                    sDetailColumnM = moddata.ShowAnyDate(moddata.samRecord(51))
                    If moddata.modDateYYMM(moddata.samRecord(51)) > moddata.modDateYYMM(smModReportingFinalCalculationMonth) Then
                        bShowPink = True
                        sDetailColumnM = "13" & moddata.cmCellOnly & moddata.ShowAnyDate(moddata.samRecord(51))
                        ModListView.bmSetOneCellToAColorInFormReportView = True
                    End If
                Else
                    sDetailColumnM = moddata.ShowAnyDate(moddata.samRecord(73))
                    If moddata.modDateYYMM(moddata.samRecord(73)) > moddata.modDateYYMM(smModReportingFinalCalculationMonth) Then
                        bShowPink = True
                        sDetailColumnM = "13" & moddata.cmCellOnly & moddata.ShowAnyDate(moddata.samRecord(73))
                        ModListView.bmSetOneCellToAColorInFormReportView = True
                    End If
                End If

                ' Column P appears under the "Maturity" header and column R under "Row".
                sDetailColumnP = moddata.ShowAnyDate(moddata.samRecord(22))

                sDetailColumnR = moddata.samRecord(52)

SkipAddingRecordToAUSCPrintSubPage:

            Case 4, 5

                ' A debt subtotal is produced only for section 4 with an active break level.
                ' Section 5 always falls to the Else branch, which suppresses its row and zeroes
                ' its subtotal count.
                If iSubs(iSubTotal) > 0 And isection = 4 Then
                    sSubCaption = svariable2
                    ' A debt without any cost records gets a note on its caption.
                    If daTotals(isection, 15) = 0 Then sSubCaption = sSubCaption & " (has no Costs)"

                    sDetailColumnQ = "D"
                    If bmReportDetail = False Then
                        sDetailColumnQ = "D+N"
                        ' Summary-only mode takes the display columns from the packed copy of the
                        ' last D record. Prepending " " & cmChar creates a blank element at index
                        ' 0, so the packed fields begin at index 1.
                        Dim aDetail() As String = Split(" " & moddata.cmChar & svariable3, moddata.cmChar, , vbText)
                        sDetailColumnD = aDetail(30)
                        sDetailColumnM = moddata.ShowAnyDate(aDetail(3))
                        sDetailColumnP = moddata.ShowAnyDate(aDetail(22))
                        sDetailColumnR = aDetail(52)
                    End If

                Else
                    bDoSub = False
                    iSubTotalsCount(isection) = 0
                End If

            Case 6, 7

                ' For sections 6 and 7 the caption comes from sTotalBreak for the current break
                ' level. Codes 75 and 41 are mapped below to SUBGROUP and GROUP.
                If iSubs(iSubTotal) > 0 Then
                    sSubCaption = sTotalBreak(iSubTotal)
                    Select Case iSubs(iSubTotal)
                        Case 75

                            ' A SUBGROUP break directly followed by a GROUP break turns on
                            ' bmCashFlowQuickSynopsis. That flag later copies these subtotals into
                            ' list 8 as well.
                            If iSubs(iSubTotal + 1) = 41 Then bmCashFlowQuickSynopsis = True

                            ' A trimmed caption shorter than 9 characters gets the blank note.
                            ' "<blank value>" is longer than that, so it reaches the ElseIf and is
                            ' replaced outright.
                            If Len(Trim(sSubCaption)) < 9 Then
                                sSubCaption = sSubCaption & " (Column A SUBGROUP description is blank)"
                            ElseIf sSubCaption = "<blank value>" Then
                                sSubCaption = "(Column A is missing SUBGROUP)"
                            End If

                        Case 41
                            ' For GROUP the blank threshold is 6 characters.
                            If Len(Trim(sSubCaption)) < 6 Then
                                sSubCaption = sSubCaption & " (Column A GROUP Description is blank)"
                            ElseIf sSubCaption = "<blank value>" Then
                                sSubCaption = "(Column A is missing GROUP)"
                            End If
                    End Select

                    sDetailColumnR = "$Wtd"

                Else
                    bDoSub = False
                End If

            Case 8, 9

                ' Counts every call for sections 8 and 9, including those whose row is suppressed.
                iSubTotalRunningCount += 1
                If iSubs(iSubTotal) > 0 Then
                    sSubCaption = Trim(sTotalBreak(iSubTotal))
                Else
                    bDoSub = False
                End If

            Case 10

                sSubCaption = "Report"

        End Select

        ' Only sections 3, 4 and 6 to 10 produce output; sections 1, 2 and 5 stop here.
        If isection > 2 And isection <> 5 Then


            Dim sSubCaption16 As String = ""
            ' Debt count text that is appended to the subtotal label for sections above 4.
            Dim sSub As String = " " & ModDocVALREREL.sDebt & " Count: " & Format(daTotals(isection, 16), "#,##0")

            If isection > 3 Then
                ' Any exception while building the caption clears columns P and Q instead.
                Try

                    sDetailColumnD = "Net Proceeds for " & sSubCaption


                    sSubCaption16 = sSubCaption

                    If isection > 4 Then
                        sDetailColumnD = sDetailColumnD & "  " & ModDocVALREREL.sDebt & " Count: " & Format(daTotals(isection, 16), "#,##0")
                    End If

                    ' Detail-mode subtotals leave Maturity and Row blank. Summary-only mode keeps
                    ' the values copied from the last D record in section 4.
                    If bmReportDetail Then
                        sDetailColumnP = ""
                        sDetailColumnR = ""
                    End If
                Catch
                    sDetailColumnP = ""
                    sDetailColumnQ = ""
                End Try

            End If

            ' sTotalBreakColumn is read only for sections 6 and 7, where it names the row colour
            ' and, through CInt, sets iColorNumber. SUBGROUP gives 16 and GROUP gives 1.
            Dim sTotalBreakColumn As String = "2"
            If isection > 3 Then
                Select Case isection
                    Case 6, 7
                        Select Case iSubs(iSubTotal)
                            Case 75
                                sTotalBreakColumn = "16"
                                smSubDescriptionName(isection) = "SUBGROUP"
                            Case 41
                                sTotalBreakColumn = "1"
                                smSubDescriptionName(isection) = "GROUP"
                        End Select

                End Select

                ' Subtotal rows show the debt name in column Q instead of a record code.
                sDetailColumnQ = ModDocVALREREL.sDebt

                ' Guarding both columns avoids dividing by zero. When the columns hold sums, the
                ' result is a balance-weighted rate: rate 5 on 1,000 plus rate 3 on 3,000 gives
                ' 14,000 / 4,000 = 3.5, which is why "$Wtd" marks the Row column.
                If daTotals(isection, 9) <> 0 And daTotals(isection, 10) <> 0 Then

                    Try
                        daTotals(isection, 5) = daTotals(isection, 9) / daTotals(isection, 10)
                        If isection > 4 Then
                            sDetailColumnR = "$Wtd"
                        End If
                    Catch ex As Exception
                        ex.ToString()
                    End Try

                End If
            End If

            ModListView.RD(0) = sDetailColumnD
            ModListView.RD(1) = Format(daTotals(isection, 1), "#,##0.00")
            ModListView.RD(2) = Format(daTotals(isection, 2), "#,##0.00")
            ModListView.RD(3) = Format(daTotals(isection, 3), "#,##0.00")
            ModListView.RD(4) = Format(daTotals(isection, 4), "#,##0.00")

            ' A printed record row with a zero balance gets the "14" colour prefix and raises
            ' bShowBrown for the matured-records legend.
            If (isection = 3 And bDoSub = True) Then
                If (daTotals(isection, 4) = 0) Then
                    bShowBrown = True
                    ModListView.RD(4) = "14" & moddata.cmCellOnly & Format(daTotals(isection, 4), "#,##0.00")
                    ModListView.bmSetOneCellToAColorInFormReportView = True

                End If
            End If

            ' The rate is shown with five decimals, so 3.5 becomes "3.50000%"; a zero rate leaves
            ' the cell blank.
            If daTotals(isection, 5) <> 0 Then
                ModListView.RD(5) = Format(daTotals(isection, 5), "#0.00000") & "%"
            Else
                ModListView.RD(5) = ""
            End If
            ModListView.RD(6) = pfunFormatBlank(daTotals(isection, 6))
            ModListView.RD(7) = sDetailColumnM
            ModListView.RD(8) = pfunFormatBlank(daTotals(isection, 8))
            ModListView.RD(9) = sDetailColumnP
            ModListView.RD(10) = sDetailColumnQ
            ModListView.RD(11) = sDetailColumnR

            ' Snapshot of the main row taken before RD is cleared. Its columns 5 to 11 are later
            ' copied into the subtotal label entry.
            Dim sDetail As String = Join(ModListView.RD, moddata.cmChar)

            If bDoSub = True Then
                ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
            End If

            ' Clearing RD lets the extra cost and premium rows start empty.
            If isection > 3 Then
                For I = 0 To UBound(ModListView.RD)
                    ModListView.RD(I) = ""
                Next I
            End If

            If isection > 3 Then

                ModListView.RD(0) = sSubCaption
                Dim sDetailD As String = ""

                If bDoSub = True Then

                    ModListView.RD(0) = ""

                    Dim sColorName As String = "15"

                    ' Colours the row just added and boxes it on the page. Section 4 uses colour
                    ' "15", sections 6 and 7 use the break column, and section 10 uses colour 7.
                    If isection > 3 And isection < 8 Then
                        If isection = 4 Then
                            psubAddColorOneRowMyColor(sColorName)
                            ModCustomer.salPage = moddata.moddatasubInsertBox(ModCustomer.salPage, 1, 0)
                        End If

                        If isection = 6 Or isection = 7 Then

                            sSubCaption16 = sSubCaption & ":"

                            psubAddColorOneRowMyColor(sTotalBreakColumn)

                            ModCustomer.salPage = moddata.moddatasubInsertBox(ModCustomer.salPage, 1, 0)

                        End If
                    End If


                    If isection = 10 Then
                        sSubCaption16 = sSubCaption & ":"
                        psubAddColorOneRow(7)
                        ModCustomer.salPage = moddata.moddatasubInsertBox(ModCustomer.salPage, 1, 0)
                    End If

                    ' iColorNumber colours the extra rows: 15 for section 4, the break column for
                    ' sections 6 and 7, 4 for section 10, and 15 otherwise.
                    Dim iColorNumber As Integer = 15

                    Select Case isection
                        Case 4
                            iColorNumber = 15
                        Case 6, 7
                            iColorNumber = CInt(sTotalBreakColumn)
                        Case 10
                            iColorNumber = 4
                    End Select


                    ' Extra rows appear only when the section covers more than one ID and at least
                    ' one cost, premium or discount count is non-zero.
                    If iaIDCount(isection) > 1 Then
                        If daTotals(isection, 15) <> 0 Or daTotals(isection, 21) <> 0 Or daTotals(isection, 22) <> 0 Then
                            If daTotals(isection, 15) <> 0 Then

                                ' modfunPlural chooses between " Cost" and " Costs" based on the
                                ' cost count.
                                ModListView.RD(0) = "plus" & moddata.modfunPlural(CInt(daTotals(isection, 15)), " Cost", " Costs") & " Count: " & Format(daTotals(isection, 15), "#,##0")

                                ' sSubCaption16 tracks the label of the last row emitted; it later
                                ' becomes the text of the subtotal entry after cmfullRow.
                                sSubCaption16 = sSubCaption & " " & ModListView.RD(0)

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


                                If bDoSub = True Then
                                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                                    psubAddColorOneRowMyColor(CStr(iColorNumber))
                                    ModCustomer.salPage = moddata.moddatasubInsertBox(ModCustomer.salPage, 1, 0)
                                End If

                                For I = 0 To UBound(ModListView.RD)
                                    ModListView.RD(I) = ""
                                Next I

                                ModListView.RD(0) = "Net Proceeds + Costs"

                                sSubCaption16 = sSubCaption & " " & ModListView.RD(0)

                                ' The columns are summed one by one: an original amount of
                                ' 1,000.00 with costs of -25.00 shows 975.00.
                                ModListView.RD(1) = Format(daTotals(isection, 1) + daTotals(isection, 11), "#,##0.00")
                                ModListView.RD(2) = Format(daTotals(isection, 2) + daTotals(isection, 12), "#,##0.00")
                                ModListView.RD(3) = Format(daTotals(isection, 3) + daTotals(isection, 13), "#,##0.00")
                                ModListView.RD(4) = Format(daTotals(isection, 4) + daTotals(isection, 14), "#,##0.00")
                                ModListView.RD(5) = ""
                                ModListView.RD(6) = ""
                                ModListView.RD(7) = ""
                                ModListView.RD(8) = ""
                                ModListView.RD(9) = ""
                                ModListView.RD(10) = "Costs"
                                ModListView.RD(11) = ""


                                If bDoSub = True Then

                                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                                    psubAddColorOneRowMyColor(CStr(iColorNumber))

                                    ModCustomer.salPage = moddata.moddatasubInsertBox(ModCustomer.salPage, 1, 0)

                                End If


                            End If

                            For I = 0 To UBound(ModListView.RD)
                                ModListView.RD(I) = ""
                            Next I


                            ' Adds a line including premiums and discounts when any N record was
                            ' flagged "P" or "D".
                            If daTotals(isection, 21) <> 0 Or daTotals(isection, 22) <> 0 Then

                                Dim ssMore As String = ""

                                ' The outer test guarantees at least one count is non-zero. When
                                ' only one is non-zero, exactly one of these two tests sets the
                                ' suffix, with a plural "s" above section 4; when both are
                                ' non-zero, the combined wording wins.
                                If daTotals(isection, 22) = 0 Then
                                    ssMore = " + Discount"
                                    If isection > 4 Then
                                        ssMore = ssMore & "s"
                                    End If
                                End If

                                If daTotals(isection, 21) = 0 Then
                                    ssMore = " - Premium"
                                    If isection > 4 Then
                                        ssMore = ssMore & "s"
                                    End If
                                End If

                                If daTotals(isection, 21) <> 0 And daTotals(isection, 22) <> 0 Then
                                    ssMore = " + Discounts - Premiums"
                                End If

                                Dim sPremiumDiscount As String = ssMore
                                ' The label mentions Costs only when cost records exist, matching
                                ' the previous row.
                                If daTotals(isection, 15) = 0 Then

                                    ModListView.RD(0) = "Net Proceeds" & sPremiumDiscount

                                Else

                                    ModListView.RD(0) = "Net Proceeds + Costs" & sPremiumDiscount

                                End If

                                ' Column 17 is signed, so the absolute value shows only the size
                                ' of the premium or discount amount.
                                ModListView.RD(0) = ModListView.RD(0) & " " & Format(Math.Abs(daTotals(isection, 17)), "#,##0.00")

                                sSubCaption16 = sSubCaption & " " & ModListView.RD(0)

                                ' Each column is net proceeds plus costs plus the premium/discount
                                ' amounts.
                                ModListView.RD(1) = Format(daTotals(isection, 1) + daTotals(isection, 11) + daTotals(isection, 17), "#,##0.00")
                                ModListView.RD(2) = Format(daTotals(isection, 2) + daTotals(isection, 12) + daTotals(isection, 18), "#,##0.00")
                                ModListView.RD(3) = Format(daTotals(isection, 3) + daTotals(isection, 13) + daTotals(isection, 19), "#,##0.00")
                                ModListView.RD(4) = Format(daTotals(isection, 4) + daTotals(isection, 14) + daTotals(isection, 20), "#,##0.00")
                                ModListView.RD(5) = ""
                                ModListView.RD(6) = ""
                                ModListView.RD(7) = ""
                                ModListView.RD(8) = ""
                                ModListView.RD(9) = ""
                                ModListView.RD(10) = "CN"
                                ModListView.RD(11) = ""

                                If bDoSub = True Then

                                    ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
                                    psubAddColorOneRowMyColor(CStr(iColorNumber))

                                    ModCustomer.salPage = moddata.moddatasubInsertBox(ModCustomer.salPage, 1, 0)

                                End If

                                For I = 0 To UBound(ModListView.RD)
                                    ModListView.RD(I) = ""
                                Next I

                            Else

                                ' With no premiums or discounts, only the label changes; no extra
                                ' row is written.
                                ModListView.RD(0) = "Net Proceeds:"

                                sSubCaption16 = sSubCaption & " " & ModListView.RD(0)

                            End If

                        End If

                    End If

                    Dim sDetailSubBreak As String = ""

                    If bPrintSubPage Then

                        sDetailSubBreak = ModListView.modfunListViewJoin("Y")
                        ModCustomer.salPage.Add(" ")

                    End If


                    ' Rewrites the last MLV entry into the subtotal record that is passed on for
                    ' section totals.
                    If isection > 3 And isection <> 5 Then
                        Dim aLabel() As String = Split(CStr(ModListView.MLV.Item(ModListView.MLV.Count - 1)), moddata.cmChar, , vbText)

                        ' Keeps the text before cmfullRow and replaces everything after it with
                        ' the latest label.
                        Dim aLabelSplit() As String = Split(aLabel(0), moddata.cmfullRow, , vbText)
                        aLabel(0) = aLabelSplit(0) & moddata.cmfullRow & sSubCaption16

                        Dim aDetailSplit() As String = Split(sDetail, moddata.cmChar, , vbText)

                        ' Columns 5 to 11 come from the main subtotal row snapshot, while columns
                        ' 1 to 4 keep the values already in the MLV entry.
                        For I = 5 To UBound(ModListView.RD)
                            aLabel(I) = aDetailSplit(I)
                        Next I

                        If isection > 4 Then aLabel(0) = aLabel(0) & sSub

                        ' The section number selects which subtotal list receives the entry.
                        psubAddSubtotalsToEachArrayList(isection, Join(aLabel, moddata.cmChar))


                        If isection > 3 Then ' Collection top level subs totals
                            ' In quick-synopsis mode, sections 6 to 9 are also copied into list 8
                            ' under the combined SUBGROUP-within-GROUP heading.
                            If bmCashFlowQuickSynopsis Then
                                If isection > 5 Then
                                    If isection < 10 Then
                                        psubAddSubtotalsToEachArrayList(8, Join(aLabel, moddata.cmChar))
                                        smSubDescriptionName(8) = "SUBGROUP within GROUP"
                                    End If
                                End If
                            End If
                        End If

                    End If


                    If isection = 10 Then

                        ' Section 10 empties list 5 and its count before printing the recap.
                        alSubPrint5 = New ArrayList
                        iSubTotalsCount(5) = 0

                        ' The recap heading for list 4 labels its entries as debt records.
                        smSubDescriptionName(4) = ModDocVALREREL.sDebt & " Records:"
                        psubAddRecapTotalsToSalPage(True)

                        ' Summary-only mode adds a notice that each record already combines the
                        ' debt and its costs.
                        If bmReportDetail = False Then

                            ModListView.RD(0) = "SUBTOTALS ONLY:"
                            Dim sLine As String = ModListView.modfunListViewJoin("Y")
                            ModCustomer.salPage.Add(sLine)

                            ModListView.RD(0) = "   Each " & ModDocVALREREL.sDebt & " record includes " & ModDocVALREREL.sDebt & " plus Costs (a schedule can not be provided)."
                            sLine = ModListView.modfunListViewJoin("Y")
                            ModCustomer.salPage.Add(sLine)

                        End If

                        ModListView.RD(0) = "   Total Reductions = " & ModDocVALREREL.sDebt & " reductions plus Costs amortization"
                        Dim sLineNote As String = ModListView.modfunListViewJoin("Y")
                        ModCustomer.salPage.Add(sLineNote)


                        ModListView.RD(0) = svariable1
                        sLineNote = ModListView.modfunListViewJoin("Y")
                        ModCustomer.salPage.Add(svariable1)

                        ' The code descriptions are split on smFeed. The loop stops one short of
                        ' the last element, so nothing after the final feed is printed.
                        Dim aCPRMeanings() As String = Split(ModVALRERELPar2.pfunGetCPRcodeDescriptions("DCNV"), moddata.smFeed, , vbText)
                        Dim iCPR As Integer = 0
                        For iCPR = 0 To UBound(aCPRMeanings) - 1
                            ModListView.RD(0) = aCPRMeanings(iCPR)
                            sLineNote = ModListView.modfunListViewJoin("Y")
                            ModCustomer.salPage.Add(aCPRMeanings(iCPR))
                        Next iCPR

                        ModListView.RD(0) = "Action Dates are the Action Date or, if blank, the Begin Date."
                        sLineNote = ModListView.modfunListViewJoin("Y")
                        If bShowPink Then
                            ' The "13" prefix matches the colour given to late action dates in
                            ' section 3.
                            ModListView.RD(0) = "13" & moddata.cmHalfRow & "Calculations haven't begun for Begin Dates later than " & moddata.modfunMonthYearDate(smModReportingFinalCalculationMonth)
                            sLineNote = ModListView.modfunListViewJoin("Y")
                        End If


                        If bShowBrown Then
                            ' The "14" prefix matches the colour given to zero-balance rows.
                            ModListView.RD(0) = "14" & moddata.cmHalfRow & "Records have matured or otherwise been reconized in full."
                            sLineNote = ModListView.modfunListViewJoin("Y")
                        End If

                        ModListView.RD(0) = "Report " & moddata.smReportViewBigTitle
                        sLineNote = ModListView.modfunListViewJoin("Y")
                        ModCustomer.salPage.Add(ModListView.RD(0))

                        If bmReportDetail Then
                            ' Explains the "$Wtd" marker placed in column R for weighted-rate
                            ' subtotals.
                            ModListView.RD(0) = "$Wtd in column ""Row"" means Rate is a $Dollar Weighted Average"
                            sLineNote = ModListView.modfunListViewJoin("Y")
                            ModCustomer.salPage.Add(ModListView.RD(0))

                            ModListView.RD(0) = "Double click any record on a white row to view a detail schedule."
                            sLineNote = ModListView.modfunListViewJoin("Y")
                            ModCustomer.salPage.Add("")
                        End If

                    End If

                End If

            End If

        End If

    End Sub


End Module
