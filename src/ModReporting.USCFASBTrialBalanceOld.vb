' Builds a trial-balance listing one section at a time. The caller passes a section number: 1 sets
' up titles and column headers, 3 handles one detail record, 4 to 9 handle subtotal breaks, and 10
' handles the report total. Detail rows, total rows and title lines are appended to the shared
' page list salPage. ModListView's text, column and row lists receive the same content.
' Module-level state carries values between calls: daTotals, dVariable1/dvariable2,
' sDetail1/sDetail2 and iSubTotalRunningCount. Because of this, section 1 must run before any
' section 3 call, and subtotal and total calls read what the detail calls left behind.
Partial Module ModReporting
    ''' <summary>
    ''' The Select on isection fills the local column strings and decides bPrintLine. The shared
    ''' block after it only runs for sections above 2 and turns daTotals row isection plus those
    ''' strings into one listing row. Section 2 has no Case, so a call with 2 does nothing, and
    ''' section 1 only builds headers. Sections 4 to 6 print nothing unless iSubs(iSubTotal) is
    ''' positive, and section 10 always prints.
    ''' </summary>
    Private Sub psubUSCFASBTBold(ByVal isection As Integer)
        'Print: total and subtotal headers
        'modifed Feb 2021 to remove all accumulations: and add new subs
        Dim i As Int32 = 0
        Dim sTB As String = ""
        Dim bPrintLine As Boolean = True
        Dim bResetColor As Boolean = False
        ' This default label is only kept when no Case replaces it. Sections 4, 5 and 7 to 10
        ' overwrite it, and so does section 3 with detail on.
        Dim sCol1 As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Dim sCol2 As String = ""
        Dim sCol3 As String = ""
        Dim sCol4 As String = ""
        Dim saCol2 As String = ""
        Dim sDate As String = ""
        Dim sCol5 As String = ""
        ' sWARate and sFoot1 hold a single space rather than empty text. Choice "40" writes them
        ' into a row slot and a trailing field, so an unassigned slot still holds one character.
        Dim sWARate As String = " "
        Dim sFoot1 As String = " "

        Select Case isection
            Case 1
                ' Both accumulators are only added to by detail records under choice "44" and only
                ' read by the section 10 net line. Resetting them here keeps one report's premium
                ' and discount sums out of the next.
                dVariable1 = 0
                dvariable2 = 0
                'variable1 = discount total
                'variable2 = premium total

                ReDim daTotals(10, 9)
                'Total report totals must be initialized before using psubaddtotals.
                ModListView.alMLVColumnNames = New ArrayList
                ModListView.MLVColumns = New ArrayList
                ModListView.MLV = New ArrayList
                ModListView.MLVText = modfunUSCname(ModDocVALREREL.smUSCchoice) & smFeed

                ' If more reports follow, the title line ends with the F4 prompt instead of a bare
                ' line feed. The prompt string supplies its own trailing smFeed.
                ModListView.MLVText = ModListView.MLVText & "Calculation, Accumulated And Balances As Of " & sReportTitleLine
                If bmMoreReportsAreComing = True Then
                    ModListView.MLVText = ModListView.MLVText & "    Click " & Chr(34) & "Finished F4" & Chr(34) & " For the Next report." & smFeed
                Else
                    ModListView.MLVText = ModListView.MLVText & smFeed
                End If

                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(ModDocVALREREL.smUSCchoice) & cmPageNumber)
                ' imTitleLines starts at 4 and counts one more for each optional title line added
                ' below. In issue-cost mode the count still grows for a second title line that is
                ' never added to the text or to salPage.
                imTitleLines = 4
                If ModFASB.bmVALREREL72DoingIssueCosts = True Then
                    If sReportTitleLine2 <> "" Then imTitleLines += 1
                Else
                    If sReportTitleLine2 <> "" Then
                        ModListView.MLVText = ModListView.MLVText & "Trial Balance " & sReportTitleLine2 & smFeed
                        salPage.Add("Trial Balance " & sReportTitleLine2)
                        imTitleLines += 1
                    End If
                End If

                'Do we have a multiple fee import line one?
                If ModDocVALREREL.bmVALREREL10ImportMultipleFees = True Then
                    If ModDocVALREREL.smVALREREL10ImportMultipleFeesTheirColumnHeaders <> "" Then
                        ModListView.MLVText = ModListView.MLVText & ModDocVALREREL.smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
                        salPage.Add(ModDocVALREREL.smVALREREL10ImportMultipleFeesTheirColumnHeaders)
                        imTitleLines += 1
                    End If
                End If

                ' Choice "80" gets a warning line appended, unless the VALREREL82 flag is set. The
                ' warning explains that recognition can look inflated near renewal or modification
                ' days.
                If ModDocVALREREL.smUSCchoice = "80" Then
                    If ModFASBClients.bmVALREREL80isVALREREL82 = False Then
                        Dim s As String = sReportTitleLine & " recognition can appear inflated due To recognition within a month prior To a Renewal Or Modification day"
                        ModListView.MLVText = ModListView.MLVText & s & smFeed
                        salPage.Add(s)
                        imTitleLines += 1
                    End If
                End If
                salPage.Add("<Underline>")

                'Build the array RF() and RD()
                ReDim ModListView.RF(11)
                ReDim ModListView.RD(11)
                ModListView.RF(0) = "L17"
                ModListView.RD(0) = "Reporting For: " & sReportTitleLine
                ModListView.RF(1) = "R13"
                ' Column 1's header depends on the choice code. Codes "13", "44" and "49" read
                ' "Prem/Disc". Other codes use the imported deferral description when one exists,
                ' otherwise "Deferral". Issue-cost-only mode then overrides either result with
                ' "Issue Cost".
                Select Case ModDocVALREREL.smUSCchoice
                    Case "13", "44", "49"
                        ModListView.RD(1) = "Prem/Disc"
                    Case Else
                        If ModDocVALREREL.smVALREREL10DeferralDescription <> "" Then
                            ModListView.RD(1) = ModDocVALREREL.smVALREREL10DeferralDescription
                        Else
                            ModListView.RD(1) = "Deferral"
                        End If
                End Select
                If ModFASB.bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = True Then ModListView.RD(1) = "Issue Cost"
                ModListView.RF(2) = "R13"
                ModListView.RD(2) = sReportTitleLine
                ModListView.RF(3) = "R13"
                ModListView.RD(3) = "Accumulated"

                ModListView.RF(4) = "R13"
                Select Case ModDocVALREREL.smUSCchoice
                    Case "13", "44", "49"
                        ModListView.RD(4) = "P/D Balance"
                    Case "80", "84"
                        ModListView.RD(4) = "DeferralBalance"
                    Case Else
                        ModListView.RD(4) = "Balance"
                End Select
                If ModFASB.bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = True Then ModListView.RD(4) = "Balance"

                ModListView.RF(5) = "R14"
                ModListView.RD(5) = "Par"

                ModListView.RF(6) = "R14"
                ModListView.RD(6) = saShortFName(29)
                ModListView.RF(7) = "R08"
                ModListView.RD(7) = "Begin"
                ModListView.RF(8) = "R08"
                ModListView.RD(8) = "Maturity"
                ModListView.RF(9) = "R07"
                ModListView.RD(9) = "EIR"
                ModListView.RF(10) = "R07"
                ModListView.RD(10) = "Rate"
                ModListView.RF(11) = "R02"
                ' This Select overrides the default headers per choice code. For example, under
                ' "80" with the VALREREL82 flag off, column 10 reads "Days". That matches the
                ' detail row, which then shows record column 21 instead of column 15 in that slot.
                Select Case ModDocVALREREL.smUSCchoice
                    Case "13", "44", "49"
                        ModListView.RD(11) = "PD"
                        ModListView.RD(10) = "Coupon"
                        Select Case ModDocVALREREL.smUSCchoice
                            Case "49"
                                ModListView.RD(9) = "OrigRate"
                        End Select
                    Case "40"
                        ModListView.RD(11) = "PD"
                        ModListView.RD(0) = saShortFName(30)
                        ModListView.RD(5) = saShortFName(2)
                        ModListView.RD(7) = saShortFName(1)
                        ModListView.RD(8) = saShortFName(22)
                        ModListView.RD(7) = saShortFName(3)
                    Case "80", "84"
                        ModListView.RD(11) = "EI"
                        ModListView.RD(8) = "Maturity"
                        ModListView.RD(5) = "FaceValue"
                        ModListView.RD(6) = "BookValue"
                        If ModFASBClients.bmVALREREL80isVALREREL82 = False Then
                            ModListView.RD(10) = "Days"
                        End If
                    Case "500"
                        ModListView.RD(5) = "Pool Principal"
                        ModListView.RD(6) = "Carrying Amount"
                        ModListView.RD(8) = "Term"
                        ModListView.RD(11) = "PD"
                    Case Else
                        ModListView.RD(11) = "EI"
                        ModListView.RD(8) = "Term"
                        ModListView.RD(5) = "Principal"
                        ModListView.RD(6) = "BookValue"
                        ModListView.RD(9) = "EIR"
                        If bmVALREREL501Retro = True Then
                            ModListView.RD(9) = "EIR"
                            ModListView.RD(5) = saFName(19)
                            ModListView.RD(6) = "Book Value"
                        End If
                End Select

                ' The header line built from RF/RD is added to salPage with code "C". This must
                ' happen after every RD override above, or the page would show the defaults.
                salPage.Add(modfunListViewJoin("C"))

                Select Case ModDocVALREREL.smUSCchoice
                        'Dec 2012 figure out data on these if not first and add: row - IA, Row - PD, Row - EI
                    Case "40"
                        ' For choice "40", the last entry in MLVColumns gets an extra column
                        ' appended, joined with LB, using code "R04" and the title "Row". Choice
                        ' "40" detail rows also carry one extra trailing field, so the column
                        ' count matches.
                        saCol2 = ModListView.MLVColumns(ModListView.MLVColumns.Count - 1)
                        saCol2 = saCol2 & LB & "R04" & LB & "Row"
                        ModListView.MLVColumns(ModListView.MLVColumns.Count - 1) = saCol2
                End Select

            Case 3
                'total head
                'Move Right
                'CHECK!!!!!, these substitutions have a purpose so dont forget to remove if no purpose!
                sFoot1 = samRecord(7)
                sWARate = samRecord(30)

                ' sDetail1 and sDetail2 stay in module state after this call. The subtotal and
                ' total sections read them later, so the labels there reflect the last detail
                ' record processed.
                sDetail2 = samRecord(30)
                sDetail1 = UCase(samRecord(11))

                'Create running subtotals And same accumulated (but we will report only running accumulated) so same the computations
                daTotals(3, 1) = samRecord(4)      'running par - add 1 to each following column for correct total
                daTotals(3, 2) = samRecord(24)      'running recognized 
                daTotals(3, 3) = samRecord(25)      'running daily
                daTotals(3, 4) = samRecord(26)      'running BAL/Deferral
                daTotals(3, 5) = samRecord(14)      'running Principal

                'Jan 2024 get what we are showing as BV
                daTotals(3, 6) = samRecord(17)      'Book Value


                'prior to 2021 we didnt know to sigle or double (eip).  So we have to figure out amount of bv change and amount not change.
                If samRecord(30) <> "" Then
                    If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
                        Try
                            daTotals(3, 7) = daTotals(3, 5) * CDec(samRecord(15))
                            ' Choice "49" weights column 8 by record column 40. Every other code
                            ' uses column 16, the same source the detail row shows under column 9.
                            Select Case ModDocVALREREL.smUSCchoice
                                Case "49"
                                    daTotals(3, 8) = daTotals(3, 5) * CDec(samRecord(40))

                                Case Else
                                    daTotals(3, 8) = daTotals(3, 5) * CDec(samRecord(16))
                            End Select
                            daTotals(3, 9) += daTotals(3, 5)
                        Catch
                            daTotals(3, 7) = 0
                            daTotals(3, 8) = 0
                        End Try
                    End If
                End If
                ' Under choice "44", each record's balance (column 4) is added to dVariable1 when
                ' the record's code is "D" and to dvariable2 when it is "P". Other codes leave
                ' both untouched.
                If ModDocVALREREL.smUSCchoice = "44" Then
                    Select Case UCase(samRecord(11))
                        Case "D"
                            dVariable1 += CDbl(daTotals(isection, 4)) 'discount = - amounts from running balance (daTotals is + so reverse)
                        Case "P"
                            dvariable2 += CDbl(daTotals(isection, 4))    'premium = amounts from running balance
                    End Select
                End If

                ' psubaddtotals is called for every record, before the detail check. So records
                ' still reach the totals when bmReportDetail is False and no detail line is
                ' printed.
                Call psubaddtotals() 'you cant take the total 'cause it is not computed yet so add it here
                Select Case bmReportDetail
                    Case False
                        bPrintLine = False
                    Case True
                        sCol1 = samRecord(30)
                        sDate = ShowAnyDate(samRecord(3))

                        ' For these choice codes the second text column shows the date in record
                        ' column 12. Choice "500" shows record column 72 instead, and all other
                        ' codes show record column 7.
                        If ModDocVALREREL.smUSCchoice = "13" Or ModDocVALREREL.smUSCchoice = "40" Or ModDocVALREREL.smUSCchoice = "44" Or ModDocVALREREL.smUSCchoice = "49" Or ModDocVALREREL.smUSCchoice = "80" Or ModDocVALREREL.smUSCchoice = "84" Then
                            sCol2 = ShowAnyDate(samRecord(12))
                            If ModDocVALREREL.smUSCchoice = "44" Then

                                ' Under choice "44" with VALREREL53 active, a non-empty date in
                                ' column 59 is appended to the first cell together with column 60.
                                ' The cell then reads "<col30> <col60> <date>".
                                If bmVALREREL53IsActive = True Then
                                    If samRecord(59) <> "" Then
                                        sCol1 = sCol1 & " " & samRecord(60) & " " & ShowAnyDate(samRecord(59))
                                    End If
                                End If

                            End If

                        ElseIf ModDocVALREREL.smUSCchoice = "500" Then
                            sCol2 = samRecord(72)

                        Else
                            sCol2 = samRecord(7)
                        End If
                        If ModDocVALREREL.smUSCchoice = "40" Then
                            sCol1 = samRecord(30) & ",R#" & samRecord(7)
                        End If
                        If ModDocVALREREL.smUSCchoice = "49" Then
                            sCol3 = samRecord(40)
                        Else
                            sCol3 = samRecord(16)
                        End If

                        ' The rate is shown with five decimals, so 0.05 becomes "0.05000". A value
                        ' that does not convert to Double stays as its raw text, because the
                        ' exception is swallowed.
                        Try
                            sCol3 = Format(CDbl(sCol3), "#0.00000")
                        Catch ex As Exception

                        End Try

                        sCol4 = samRecord(15)
                        If ModDocVALREREL.smUSCchoice = "80" Or ModDocVALREREL.smUSCchoice = "84" Then
                            If ModFASBClients.bmVALREREL80isVALREREL82 = False Then
                                sCol4 = samRecord(21)
                            End If
                        End If
                        ' Column 11 holds the record's single-letter code. The subtotal and total
                        ' labels later branch on the same value, read through sDetail1.
                        sCol5 = samRecord(11)

                End Select

            Case 4, 5
                ' The journal-entry and label logic below only runs when the current subtotal
                ' level in iSubs is positive. Otherwise the row is suppressed, and unlike sections
                ' 7 to 9 the running count is not advanced.
                If iSubs(iSubTotal) > 0 Then
                    'We  use RD(5) as a visual row(count - nothing to do with computations of average InvestmentDays
                    iSubTotalRunningCount += 1
                    sTB = Trim(sTotalBreak(iSubTotal))
                    sCol1 = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")

                    ' Subtotal levels 9 and 10 build a P&L or offset label. Codes "D" and "I" set
                    ' the journal side to "I", while "P" and "E" set it to "E". Section 4 uses a
                    ' P&L name and section 5 uses "Offset". Any other code leaves sDatel empty,
                    ' which skips psubMakeJV.
                    If iSubs(iSubTotal) = 9 Or iSubs(iSubTotal) = 10 Then
                        Dim sPL As String = "", sDatel As String = ""
                        '(1)If Detail1 = D OR I  then sgl may be Discount/Premium; Do not add ending background color
                        '(2)If Detail1 = P OR E then sgl = premium/discount; Add ending background color
                        If sDetail1 = "D" Or sDetail1 = "I" Then
                            sDatel = "I"

                            If isection = 4 Then
                                Select Case ModDocVALREREL.smUSCchoice
                                    Case "13", "40", "44", "49"
                                        sPL = "DiscountP&L"
                                    Case Else
                                        sPL = "DeferralP&L"
                                End Select
                            Else
                                sPL = "Offset"
                            End If
                        End If
                        If sDetail1 = "P" Or sDetail1 = "E" Then
                            sDatel = "E"

                            If isection = 4 Then
                                Select Case ModDocVALREREL.smUSCchoice
                                    Case "13", "40", "44", "49"
                                        sPL = "PremiumP&L"
                                    Case Else
                                        sPL = "DeferralP&L"
                                End Select
                            Else
                                sPL = "Offset"
                            End If
                        End If
                        ' Choice "44" blanks the P&L prefix. Because "44" also falls in the group
                        ' at the end of this block, its label becomes just the break text.
                        If ModDocVALREREL.smUSCchoice = "44" Then
                            sPL = ""
                        End If


                        If sDatel <> "" Then
                            Dim sTitle As String = ""
                            Dim dTotal As Decimal = 0
                            ' If the second title line contains "COLUMN O" (compared in upper
                            ' case), the title is "Costs" whatever the code. Otherwise the title
                            ' follows sDetail1, with the retro flag shortening fee titles to
                            ' "Income" or "Expense".
                            If InStr(UCase(sReportTitleLine2), "COLUMN O") > 0 Then
                                sTitle = "Costs"
                            Else
                                Select Case sDetail1
                                    Case "D"
                                        sTitle = "Discount"
                                    Case "P"
                                        sTitle = "Premium"
                                    Case "I"
                                        sTitle = "Fee income"
                                        If bmVALREREL501Retro = True Then
                                            sTitle = "Income"
                                        End If
                                    Case "E"
                                        sTitle = "Fee expense"
                                        If bmVALREREL501Retro = True Then
                                            sTitle = "Expense"
                                        End If
                                End Select
                            End If
                            If ModFASB.bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = True Then
                                Select Case sDetail1
                                    Case "D"
                                        sTitle = "Issue cost"
                                    Case "P"
                                        sTitle = "Issue cost"
                                End Select
                            End If
                            '6/26/23 - imporant not to omit the discount or premium here
                            If sTitle <> "" Then
                                sTitle = sTitle & " recognition"

                                If isection = 5 Then
                                    If ModFASBConvertibleCostBasis.bmVALREREL72isVALREREL72 = False Then
                                        sTitle = sTitle & " offset"
                                    End If
                                End If
                            End If

                            ' The total passed on is the recognized column of this section's row.
                            ' For one client code, a title line containing "NEW RECORDS REPORT"
                            ' switches it to the par column, with the title "New loans".
                            dTotal = daTotals(isection, 2)      'Running Total!!!!!!!!

                            'set new loan recognition 4/3/23
                            If sFASBClientCode = "DORNETEC" Then
                                If InStr(UCase(sReportTitleLine2), "NEW RECORDS REPORT") > 0 Then
                                    dTotal = daTotals(isection, 1)
                                    sTitle = "New loans"
                                End If
                            End If


                            ' With multiple-fee import and a header line present, the title starts
                            ' as that header line. The import header columns can then override it,
                            ' depending on how the fee column number compares with 4 (5 for
                            ' choices "80"/"84").
                            If bmVALREREL10ImportMultipleFees = True Then
                                If ModDocVALREREL.smVALREREL10ImportMultipleFeesTheirColumnHeaders <> "" Then
                                    sTitle = ModDocVALREREL.smVALREREL10ImportMultipleFeesTheirColumnHeaders
                                    If bmVALREREL10ImportMultipleFees = True Then

                                        Dim imColumnNumber As Integer = 4        'column to find their name in import headers line ;               Beyond 1 = eip +1 eie +2 Eip +3  EIE + 4
                                        If ModDocVALREREL.smUSCchoice = "80" Or ModDocVALREREL.smUSCchoice = "84" Then
                                            imColumnNumber = 5
                                        End If
                                        Try
                                            ' Below the limit, the header at the next index is
                                            ' used if it is longer than three characters and does
                                            ' not start with "FEE". Under retro with column number
                                            ' 0, the title comes from saFName(4) for code "I" or
                                            ' saFName(5) for code "E".
                                            If imVALREREL10ImportMultipleFeesColumnNumber < imColumnNumber Then
                                                If Len(smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1)) > 3 Then
                                                    If UCase(smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1).Substring(0, 3)) <> "FEE" Then
                                                        sTitle = smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1)
                                                    End If
                                                End If
                                                If bmVALREREL501Retro = True Then
                                                    If imVALREREL10ImportMultipleFeesColumnNumber = 0 Then
                                                        Select Case sDetail1
                                                            Case "I"
                                                                sTitle = saFName(4)
                                                            Case "E"
                                                                sTitle = saFName(5)
                                                        End Select
                                                    End If
                                                End If
                                            Else
                                                If imVALREREL10ImportMultipleFeesColumnNumber = imColumnNumber Then
                                                    Try
                                                        ' At the limit, sDetail2 is split on smdiamond. The
                                                        ' number of separators selects the header, so two
                                                        ' pieces give UBound 1 and header index 1. Choice
                                                        ' "10" with at least two pieces uses the second
                                                        ' piece itself. Any indexing failure leaves the
                                                        ' earlier title unchanged.
                                                        Dim saTitles() As String = Split(sDetail2, smdiamond, , vbTextCompare)
                                                        sTitle = Trim(smVALREREL10ColumnHeadersPTX(UBound(saTitles)))
                                                        If ModDocVALREREL.smUSCchoice = "10" And UBound(saTitles) > 0 Then
                                                            sTitle = Trim(saTitles(1))
                                                        End If

                                                    Catch ex As Exception

                                                    End Try


                                                End If
                                            End If

                                        Catch ex As Exception

                                        End Try
                                    End If

                                End If
                            End If

                            ' psubMakeJV receives the section, the I/E side, the raw break text,
                            ' the title, the chosen total and the running subtotal number. It is
                            ' called before sTB is rewritten below, so it sees the break text
                            ' without the P&L prefix.
                            psubMakeJV(isection, sDatel, sTB, sTitle, dTotal, iSubTotalRunningCount)
                        End If

                        ' For codes "13", "44" and "49" the prefix is joined with ": ". For
                        ' example, "PremiumP&L" and break "A1" give "PremiumP&L: A1". Other codes
                        ' insert " GL: ", giving "DeferralP&L GL: A1". When the prefix is empty,
                        ' that becomes " GL: A1".
                        If ModDocVALREREL.smUSCchoice = "13" Or ModDocVALREREL.smUSCchoice = "44" Or ModDocVALREREL.smUSCchoice = "49" Then
                            If sPL <> "" Then sPL = sPL & ": "
                        Else
                            sPL = sPL & " GL: "
                        End If
                        sPL = sPL & sTB
                        sTB = sPL

                    End If
                Else
                    bPrintLine = False
                End If

            Case 6
                If iSubs(iSubTotal) > 0 Then

                    ' Section 6 turns on bResetColor, so after its label row it adds an extra
                    ' joined row and a blank page line.
                    sCol1 = "Total count=" & Format(iaIDCount(isection), "#,##0") & " for"
                    bResetColor = True
                    ' Level 11 names the group after the last detail code: "All Discounts", "All
                    ' Premiums", "Neither", or fee income or expense (shortened under retro). Any
                    ' other code falls back to the trimmed break text.
                    If iSubs(iSubTotal) = 11 Then
                        Select Case UCase(sDetail1)
                            Case "D"
                                sTB = "All Discounts"
                            Case "E"
                                sTB = "Fee Expense"
                                If bmVALREREL501Retro = True Then
                                    sTB = "Expense"
                                End If
                            Case "I"
                                sTB = "Fee Income"
                                If bmVALREREL501Retro = True Then
                                    sTB = "Income"
                                End If
                            Case "P"
                                sTB = "All Premiums"
                            Case "N"
                                sTB = "Neither"
                            Case Else
                                sTB = Trim(sTotalBreak(iSubTotal))
                        End Select
                    Else
                        sTB = Trim(sTotalBreak(iSubTotal))
                    End If
                Else
                    bPrintLine = False
                End If

            Case 7, 8, 9
                'iSubTotalRunningCount += 1 for all
                iSubTotalRunningCount += 1
                sCol1 = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    sTB = Trim(sTotalBreak(iSubTotal))
                Else
                    bPrintLine = False
                End If


            Case 10
                ' The grand total row is never suppressed and always uses the label "Report".
                sCol1 = "Total count=" & Format(iaIDCount(isection), "#,##0")
                sTB = "Report"

        End Select

        If isection > 2 Then

            ' For subtotal and total rows, the rate columns become weighted averages: column 7
            ' divided by column 9, and column 8 divided by column 9. For example, 26 over 400
            ' gives "0.06500". A zero denominator or zero numerator leaves "0.00000".
            If isection > 3 Then
                Try
                    sCol3 = "0.00000"
                    sCol4 = "0.00000"
                    If daTotals(isection, 9) <> 0 Then
                        If daTotals(isection, 7) <> 0 Then
                            sCol4 = Format(daTotals(isection, 7) / daTotals(isection, 9), "#0.00000")
                        End If
                        If daTotals(isection, 8) <> 0 Then
                            sCol3 = Format(daTotals(isection, 8) / daTotals(isection, 9), "#0.00000")
                        End If
                    End If
                    sCol2 = "$Weighted:"
                    ' Choices "80"/"84" without the VALREREL82 flag blank the weighted cells.
                    ' Their columns 9 and 10 hold other values there, such as days.
                    If ModDocVALREREL.smUSCchoice = "80" Or ModDocVALREREL.smUSCchoice = "84" Then
                        If ModFASBClients.bmVALREREL80isVALREREL82 = False Then
                            sCol2 = ""
                            sCol3 = ""
                            sCol4 = ""
                        End If
                    End If
                Catch
                    'these report columns are blank catch - these will come out 0.00000
                    sCol2 = ""
                    sCol3 = ""
                    sCol4 = ""
                End Try
            End If

            ' The same twelve RD slots that held the headers are refilled for this row. The six
            ' amount columns come from daTotals row isection and are formatted with two decimals,
            ' so 1234.5 becomes "1,234.50".
            ModListView.RD(0) = sCol1
            ModListView.RD(1) = Format(daTotals(isection, 1), "#,##0.00")
            ModListView.RD(2) = Format(daTotals(isection, 2), "#,##0.00")
            ModListView.RD(3) = Format(daTotals(isection, 3), "#,##0.00")
            'Red Detail Balance
            ModListView.RD(4) = Format(daTotals(isection, 4), "#,##0.00")
            ModListView.RD(5) = Format(daTotals(isection, 5), "#,##0.00")
            ModListView.RD(6) = Format(daTotals(isection, 6), "#,##0.00")
            ModListView.RD(7) = sDate
            ModListView.RD(8) = sCol2
            ModListView.RD(9) = sCol3
            ModListView.RD(10) = sCol4
            ModListView.RD(11) = sCol5


            ' The joined row is added to salPage only when printing is on. For choice "40" the
            ' last MLV entry is then rebuilt with the extra trailing field, and detail rows put
            ' sWARate in place of the first cell.
            If bPrintLine Then
                salPage.Add(modfunListViewJoin("Y"))

                Select Case ModDocVALREREL.smUSCchoice
                        '12/2012 if not first and add: row - IA, Row - PD, Row - EI
                    Case "40"
                        saCol2 = ModListView.MLV(ModListView.MLV.Count - 1)
                        'overwrite to near blank
                        If isection = 3 Then ModListView.RD(0) = sWARate
                        ModListView.MLV(ModListView.MLV.Count - 1) = Join(ModListView.RD, cmChar) & cmChar & sFoot1
                End Select
            End If

            ' Subtotal and total sections add a second row holding only the label sTB, built after
            ' every RD slot is blanked. The joined result is not used here, and salPage receives
            ' just the label text.
            If isection > 3 Then
                'blank ListView.RD
                For i = 0 To UBound(ModListView.RD)
                    ModListView.RD(i) = ""
                Next
                ModListView.RD(0) = sTB
                If bPrintLine = True Then
                    modfunListViewJoin("Y")
                    'must do once for jv $ sal
                    salPage.Add(ModListView.RD(0))
                    Select Case ModDocVALREREL.smUSCchoice
                            '12/2012 if not first and add: row - IA, Row - PD, Row - EI
                        Case "40"
                            saCol2 = ModListView.MLV(ModListView.MLV.Count - 1)
                            sFoot1 = " "
                            ModListView.MLV(ModListView.MLV.Count - 1) = Join(ModListView.RD, cmChar) & cmChar & sFoot1
                    End Select
                    'Here, ModListView.RD is totally blanked out.
                    ModListView.RD(0) = ""

                    ' Sections 4 and 5 call psubAddColor and rebuild salPage through
                    ' moddatasubInsertBox. Section 6 colors only the first column with argument 7.
                    ' Sections 7 to 10 add no color.
                    If isection > 3 And isection < 7 Then
                        If isection <> 6 Then
                            Call psubAddColor(isection)
                            salPage = moddata.moddatasubInsertBox(salPage, 2, 0)
                        Else
                            Call psubAddColorFirstColumn(7)
                        End If
                    End If
                    ' This extra blank joined row is only added for section 6. For choice "40" it
                    ' adds a second blank page line.
                    If bResetColor Then
                        modfunListViewJoin("Y")

                        Select Case ModDocVALREREL.smUSCchoice
                                '12/2012 if not first and add: row - IA, Row - PD, Row - EI
                            Case "40"
                                saCol2 = ModListView.MLV(ModListView.MLV.Count - 1)
                                sFoot1 = " "
                                ModListView.MLV(ModListView.MLV.Count - 1) = Join(ModListView.RD, cmChar) & cmChar & sFoot1
                                salPage.Add(" ")
                        End Select

                        salPage.Add(" ")
                    End If
                    'MAR 2010 if the balance sheet is portion header make the jv header
                    If isection = 10 Then
                        Select Case ModDocVALREREL.smUSCchoice
                            Case "44"
                                'must blank out ModListView.RD otherwise this sal will be same as head for concurency 
                                For i = 0 To UBound(ModListView.RD)
                                    ModListView.RD(i) = ""
                                Next

                                'in bmPostPart3 we used dtotals(isection,5) as: +=  = -->dDiscountSince + daTotals(isection, 4)
                                'and dtotals(5,4) is to be 3,4
                                'dvariable1 = + discount and dvariable2 = +Premium.  Variable(4,4)from discount = -1xvariable1 or -1xvariable2
                                'dDiscountSince is the difference between premium and balance so we call it premium so we add minus variable 1 and minus minus variable 2.
                                'Dec 2019 no more the formula par +premium - discount in the balance sheet.
                                'We need par before premium and discount so we must blank Par
                                ModListView.RD(0) = "Net: Premium - Discount, then plus Par"
                                ModListView.RD(4) = Format(dvariable2 - dVariable1, "#,##0.00")

                                ModListView.RD(5) = Format(dvariable2 - dVariable1 + daTotals(isection, 5), "#,##0.00")
                                salPage.Add(modfunListViewJoin("Y"))
                        End Select

                    End If
                End If
            End If
        End If
    End Sub
End Module
