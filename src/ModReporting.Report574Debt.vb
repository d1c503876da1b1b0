' Builds a debt balance report one section at a time: the same routine is called with a section
' number for the heading (1), each detail record (3), subtotal bands (4 to 9) and the grand total
' (10). The heading resets the per-report state, and each later call reads the current record or
' the accumulated daTotals row for its section. Each call fills ModListView.RD, joins it into the
' list view and adds the same text to salPage for printing. The pink and brown flags are set by
' detail and zero-balance rows and read at the grand total to add footnotes, so the heading must
' run first and the grand total last.
Partial Module ModReporting
    ''' <summary>
    ''' Set when any detail row's Begin date falls after the final calculation month; it triggers
    ''' the matching footnote under the grand total.
    ''' </summary>
    Private bShowPink As Boolean
    ''' <summary>
    ''' Set when any detail row shows a zero balance; it triggers the "matured" footnote under the
    ''' grand total.
    ''' </summary>
    Private bShowBrown As Boolean
    ''' <summary>
    ''' Month compared through modDateYYMM against each detail row's begin date, and shown in the
    ''' pink footnote through modfunMonthYearDate.
    ''' </summary>
    Friend smModReportingFinalCalculationMonth As String

    'reportingscenery

#Region "RUNNING c reports"
    Private Sub psubVALREREL574DEBTREPORT(ByVal isection As Integer)
        'this report shows debt instruments with their balances and net present value


        Dim i As Integer
        Dim smTotalBreak As String = ""
        Dim strey As String
        Dim blShow As Boolean
        Dim bShowSubTotalGapLines As Boolean
        ' Default label for column 0. Subtotal and total sections replace it, and detail rows
        ' replace it with the record's description when detail is shown.
        strey = "ST count " & Format(iaIDCount(isection), "#,##0")

        ' blShow decides whether the built row is added to salPage, and for sections above 3
        ' whether colouring, subtotal arrays and footers run.
        blShow = True
        bShowSubTotalGapLines = False


        Dim datter As String = ""
        Dim smMat As String = ""
        Dim smPrem As String = ""
        Dim sType As String = ""

        Select Case isection
            Case 1 'heading
                dVariable1 = 0
                dvariable2 = 0
                bShowPink = False
                bShowBrown = False
                ' Rows 0 to 10 match the section numbers used as the first index below, and
                ' columns 0 to 9 hold the amount columns. Redimensioning here clears every total
                ' from a previous report.
                ReDim daTotals(10, 9)
                ModListView.alMLVColumnNames = New System.Collections.ArrayList()
                ModListView.MLVColumns = New System.Collections.ArrayList()
                ModListView.MLV = New System.Collections.ArrayList()
                ModListView.MLVText = modfunUSCname(ModDocVALREREL.smUSCchoice) & moddata.smFeed
                ModListView.MLVText = ModListView.MLVText & sDebt & " Reduction, Accumulated and Balances as of " & sReportTitleLine
                ' When more reports follow, the title tells the user how to move on; otherwise it
                ' just ends the line.
                If bmMoreReportsAreComing = True Then 'print does a finished so reports don't say the next report
                    ModListView.MLVText = ModListView.MLVText & "    Click ""Finished F4"" for the next report." & moddata.smFeed
                Else
                    ModListView.MLVText = ModListView.MLVText & moddata.smFeed
                End If
                salPage = New System.Collections.ArrayList
                salPage.Add(moddata.cmLineOne)
                salPage.Add(modfunUSCname(ModDocVALREREL.smUSCchoice) & cmPageNumber)
                ' The title count starts at 4 and grows by one for the optional second title and
                ' one for the legend line, so it matches the lines added to salPage.
                moddata.imTitleLines = 4
                If sReportTitleLine2 <> "" Then
                    ModListView.MLVText = ModListView.MLVText & "Debt Balance Report " & sReportTitleLine2 & moddata.smFeed
                    salPage.Add("Debt Balance Report " & sReportTitleLine2)
                    moddata.imTitleLines = moddata.imTitleLines + 1
                End If
                ' svariable1 keeps this legend text, and the grand total section reprints it as a
                ' footnote.
                svariable1 = "Column ""D|PD contains " & sDebt & " Code D, ""|"" and""PD"" indicating Premium Or Discount"
                ModListView.MLVText = ModListView.MLVText & svariable1 & moddata.smFeed
                salPage.Add(svariable1)
                moddata.imTitleLines = moddata.imTitleLines + 1

                salPage.Add("<Underline>")

                ' RF and RD each hold 12 entries, one per report column, and RD's indices 0 to 11
                ' are filled in that order for every later row.
                ModListView.RF = New String() {"L13", _
                                   "R13", _
                                   "R13", _
                                   "R13", _
                                   "R13", _
                                   "R14", _
                                   "R14", _
                                   "R08", _
                                   "R12", _
                                   "R07", _
                                   "R05", _
                                   "R05"}
                ModListView.RD = New String() {sDebt & " Balance And Net Present Value (Book Value) " & sReportTitleLine, _
                                   "Original " & sDebt, _
                                   sReportTitleLine, _
                                   "Total Reductions", _
                                   sDebt & " Balance", _
                                   "Prem/Disc Balance", _
                                   "Net Present Value", _
                                   "Begin", _
                                   "LTD Interest", _
                                   "Maturity", _
                                   "D|Prem/Disc", _
                                   "Row"}
                salPage.Add(ModListView.modfunListViewJoin("C"))


            Case 3 ' 3 is detail
                'totals
                daTotals(3, 1) = samRecord(2)
                daTotals(3, 2) = samRecord(24)
                daTotals(3, 3) = samRecord(25)
                daTotals(3, 4) = samRecord(42)
                daTotals(3, 5) = samRecord(26)
                daTotals(3, 8) = samRecord(45)
                smPrem = samRecord(64)
                Dim smPremiumDiscount As String
                smPremiumDiscount = ModVALRERELPar2.pfunGetPremiumDiscountDescription("N", samRecord(6))
                ' Net present value is the balance minus the prem/disc balance when field 6 is
                ' "P", and the balance plus it otherwise. With a balance of 1,000.00 and prem/disc
                ' of 50.00, "P" gives 950.00 and any other code gives 1,050.00. A zero prem/disc
                ' gives the balance either way.
                If samRecord(6) = "P" Then
                    daTotals(3, 6) = CDec(daTotals(3, 4) - daTotals(3, 5))
                Else
                    If daTotals(3, 5) = 0 Then
                        daTotals(3, 6) = daTotals(3, 4)
                    Else
                        daTotals(3, 6) = CDec(daTotals(3, 4) + daTotals(3, 5))
                    End If
                End If
                ' The D|Prem/Disc column shows field 64 and the description looked up from field
                ' 6, joined by "|".
                smPrem = smPrem & "|" & smPremiumDiscount

                psubaddtotals()

                'detail lines
                If bmReportDetail = False Then
                    blShow = False 'show only subtotals and totals
                Else
                    strey = samRecord(30)
                    ' Code "D" records take their begin date from field 3. Other records use field
                    ' 51, or field 73 when 51 is empty.
                    If samRecord(64) = "D" Then
                        'current code used debt instrument change date field
                        If modDateYYMM(samRecord(3)) > modDateYYMM(smModReportingFinalCalculationMonth) Then
                            datter = "13" & cmCellOnly & ShowAnyDate(samRecord(3))
                            bmSetOneCellToAColorInFormReportView = True
                            bShowPink = True
                        Else
                            datter = ShowAnyDate(samRecord(3))
                        End If
                    Else
                        If samRecord(51) <> "" Then
                            datter = ShowAnyDate(samRecord(51))
                        Else
                            datter = ShowAnyDate(samRecord(73))
                        End If

                        ' Here datter is already formatted by ShowAnyDate, and it is passed
                        ' through ShowAnyDate again when the colour prefix is added.
                        If modDateYYMM(datter) > modDateYYMM(smModReportingFinalCalculationMonth) Then
                            datter = "13" & cmCellOnly & ShowAnyDate(datter)
                            bmSetOneCellToAColorInFormReportView = True
                            bShowPink = True
                        End If

                    End If

                    smMat = ShowAnyDate(samRecord(22))

                    If samRecord(59) <> "" Then
                        'blis maturity value
                    End If
                    sType = samRecord(52)
                End If

            Case 4, 5 ' Not 4(banks) 5 subtotal 6 is group, 7 and below other
                ' Subtotal sections print only when iSubs shows subtotals at the current level;
                ' otherwise blShow hides the row and skips its footers.
                If iSubs(iSubTotal) > 0 Then 'there are subtotals
                    iSubTotalRunningCount = iSubTotalRunningCount + 1
                    smTotalBreak = sTotalBreak(iSubTotal)
                    Dim smTotalBre As String
                    'SECTION BREAK SUBS could be different for details within subs
                    smTotalBre = ModForm.qfunXApp(9, sTotalBreak(iSubTotal))
                    Dim il As Integer
                    il = 0
                    If smTotalBre <> "" Then
                        il = Len(sTotalBreak(iSubTotal))
                    End If
                    ' If the looked-up name differs from the break name, ignoring case, it becomes
                    ' the label. Its text after the first il characters is kept in smTotalBre, and
                    ' an exception from Substring when il runs past the end is swallowed.
                    If UCase(smTotalBreak) <> UCase(smTotalBre) Then
                        smTotalBreak = smTotalBre
                        Try
                            If il > 0 Then
                                smTotalBre = Trim(smTotalBre.Substring(il))
                            End If

                        Catch ex As Exception
                            ex.ToString()
                        End Try
                    Else
                        smTotalBre = ""
                    End If
                    strey = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                Else
                    blShow = False
                End If
            Case 6
                ' subtotal band header
                If iSubs(iSubTotal) > 0 Then 'there are subtotals
                    smTotalBreak = sTotalBreak(iSubTotal)
                    ' A break on GROUP gets a note that this band collects records whose column A
                    ' group description is blank.
                    If UCase(smTotalBreak) = "GROUP" Then
                        smTotalBreak = smTotalBreak & " (Column A Group Description is blank)"
                    End If
                Else
                    blShow = False
                End If
            Case 7, 8, 9

                iSubTotalRunningCount = iSubTotalRunningCount + 1
                strey = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then 'there are subtotals
                    smTotalBreak = Trim(sTotalBreak(iSubTotal))
                Else
                    blShow = False
                End If

            ' The grand total always shows and is labelled "Report".
            Case 10 'grandtotal 10
                strey = "Total count: " & Format(iaIDCount(isection), "#,##0")
                smTotalBreak = "Report"
        End Select

        ' Section 2 and the heading stop here. Every section from 3 on writes one row of amounts
        ' from daTotals at its own section index.
        If isection > 2 Then 'totals lines and gap

            ' For any subtotal or total, column 0 becomes the break label plus the count,
            ' replacing the strey set in the Select Case, and the maturity and type columns are
            ' blanked.
            If isection > 3 Then
                Try
                    strey = smTotalBreak & " Count: " & Format(iaIDCount(isection), "#,##0")
                    smMat = ""
                    sType = ""
                Catch
                    smMat = ""
                    smPrem = ""
                End Try
            End If

            ModListView.RD(0) = strey
            ModListView.RD(1) = Format(daTotals(isection, 1), "#,##0.00")
            ModListView.RD(2) = Format(daTotals(isection, 2), "#,##0.00")
            ModListView.RD(3) = Format(daTotals(isection, 3), "#,##0.00")
            ModListView.RD(4) = Format(daTotals(isection, 4), "#,##0.00")  ' balance
            ' Only detail rows get the "14" colour prefix for a zero balance. Zero subtotals print
            ' normally.
            If isection = 3 Then
                If daTotals(isection, 4) = 0 Then
                    bShowBrown = True
                    ModListView.RD(4) = "14" & cmCellOnly & Format(daTotals(isection, 4), "#,##0.00")  ' balance
                    bmSetOneCellToAColorInFormReportView = True

                End If
            End If
            ModListView.RD(5) = Format(daTotals(isection, 5), "#,##0.00")  'prem/disc
            ModListView.RD(6) = Format(daTotals(isection, 6), "#,##0.00")  'nav
            ' datter stays empty except on detail rows, so totals leave Begin blank.
            ModListView.RD(7) = datter  'begin
            ModListView.RD(8) = Format(daTotals(isection, 8), "#,##0.00")  ' LTD interest
            ModListView.RD(9) = smMat
            ModListView.RD(10) = smPrem
            ModListView.RD(11) = sType
            If blShow = True Then
                salPage.Add(ModListView.modfunListViewJoin("Y"))
            End If

            ' After a total row, RD is cleared so the follow-up lines written through
            ' modfunListViewJoin do not repeat the amounts.
            If isection > 3 Then
                i = 0
                Dim uBoundItem As Integer
                uBoundItem = UBound(ModListView.RD)
                For i = 0 To uBoundItem
                    ModListView.RD(i) = ""
                Next
                ModListView.RD(0) = smTotalBreak
                If blShow = True Then
                    'Subtotals to salPage

                    ModListView.RD(0) = ""

                    ' Sections 4 and 5 colour the row and insert a box into salPage, section 6
                    ' colours only the first column, and the grand total does the same as 4 and 5
                    ' using colour 7.
                    If (isection > 3) And (isection < 7) Then 'colors one row
                        If isection <> 6 Then
                            psubAddColorOneRow(isection)
                            salPage = moddatasubInsertBox(salPage, 1, 0)
                        Else
                            psubAddColorFirstColumn(7) 'color one column
                        End If
                    End If
                    If isection = 10 Then
                        psubAddColorOneRow(7)
                        salPage = moddatasubInsertBox(salPage, 1, 0)
                    End If
                    If isection > 3 Then
                        ' The row just joined is the last entry of ModListView.MLV, and that entry
                        ' is passed on as the subtotal text for this section.
                        psubAddSubtotalsToEachArrayList(isection, CStr(ModListView.MLV(ModListView.MLV.Count - 1)))
                    End If
                    If bShowSubTotalGapLines = True Then
                        ModListView.modfunListViewJoin("Y")
                        salPage.Add(" ")
                    End If

                    If isection = 10 Then
                        ' The grand total footers follow in order: recap totals, the column legend
                        ' from the heading, the debt code descriptions, the report title, the pink
                        ' and brown footnotes when flagged, then the double-click hint.
                        psubAddRecapTotalsToSalPage(True)
                        ModListView.RD(0) = svariable1
                        ModListView.modfunListViewJoin("Y")
                        salPage.Add(svariable1)

                        Dim strba() As String
                        ' The loop stops one short of the last piece. A description text like "A"
                        ' feed "B" feed splits into "A", "B" and "", and only "A" and "B" are
                        ' printed.
                        strba = Split(ModVALRERELPar2.pfunGetCPRcodeDescriptions("D"), moddata.smFeed, -1, CompareMethod.Text)
                        Dim ib As Integer
                        ib = 0
                        For ib = 0 To UBound(strba) - 1
                            ModListView.RD(0) = strba(ib)
                            ModListView.modfunListViewJoin("Y")
                            salPage.Add(strba(ib))
                        Next ib
                        ModListView.RD(0) = "Report " & smReportViewBigTitle
                        ModListView.modfunListViewJoin("Y")
                        salPage.Add(ModListView.RD(0))
                        ' The pink and brown footnotes and the double-click hint go only to the
                        ' list view, and salPage gets a blank line instead.
                        If bShowPink = True Then
                            ModListView.RD(0) = "13" & cmHalfRow & "Calculations haven't begun for Begin Dates later than " & modfunMonthYearDate(smModReportingFinalCalculationMonth)
                            ModListView.modfunListViewJoin("Y")
                        End If
                        If bShowBrown = True Then
                            ModListView.RD(0) = "14" & cmHalfRow & "Records have matured or otherwise been reconized in full."
                            ModListView.modfunListViewJoin("Y")
                        End If
                        ModListView.RD(0) = "Double click any record on a white row to view a detail schedule."
                        ModListView.modfunListViewJoin("Y")
                        salPage.Add("")
                    End If

                End If

            End If

        End If

    End Sub

#End Region
End Module
