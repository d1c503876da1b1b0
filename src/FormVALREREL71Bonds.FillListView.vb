' Fills ListView1 with a month-by-month bond interest schedule and a closing cash reconciliation,
' and fills alGraph with matching graph rows. psubFillListView hands off to psubFillListViewPAR2
' when bmVALRERELPar2 is set. Otherwise it reads the bond from samRecord, gets one
' cmChar-delimited row per month from modfunFASBConvertibleBondPaymentStream, and walks those rows
' once. Each month may add rate-change, par-reduction and par-increase rows, then its own row,
' while running sums go to psubQuarterlyTotals. The last row adds totals, report recaps and a
' fourteen-row bond values block, and form fields such as bDueDateIsTheFirst, sConvertibleValue
' and dQuarterlyBookValue keep their values after the call.
Partial Public Class FormVALREREL71Bonds
    Inherits MasterForm


#Region "Methods"

#Region "Private"


    ''' <summary>
    ''' Appends rows to ListView1 without clearing it, so the caller must already have placed the
    ''' header rows. The graph header reads rows 0 and 1, or rows 1 and 2 when bIWasCalledByReports
    ''' is set. The negative column D note rewrites row 2, and the graph totals read row 3. Every
    ''' path below the PAR2 hand-off must reach the end of the method, where the update bracket,
    ''' status text, cursor and menus are restored.
    ''' </summary>
    Private Sub psubFillListView()


        ' The PAR2 schedule is built elsewhere. Leaving here skips every flag reset, the wait
        ' cursor and the list update bracket below, so none of them take effect on that path.
        If bmVALRERELPar2 Then
            psubFillListViewPAR2()
            Exit Sub
        End If

        ' Both flags are form fields, so they are cleared on every fill before samRecord(56) and
        ' samRecord(57) decide them again; otherwise one bond's settings would carry into the next
        ' fill.
        bDueDateIsTheFirst = False
        bShowColumnKasNotApplicable = False


        Try
            ' samRecord(56) is read as an MM/DD/YYYY string, so characters 3 and 4 are the day,
            ' and a day of 01 sets both flags. A value shorter than five characters throws here,
            ' and the empty Catch also skips the samRecord(57) test below, leaving both flags
            ' False.
            If samRecord(56) <> "" AndAlso samRecord(56).Substring(3, 2) = "01" Then

                '    (3) 1st day of month Due Date means you can NOT accrue interest the month before J
                'and interest is zero in column K, November amount is October + November interest.
                bDueDateIsTheFirst = True

                bShowColumnKasNotApplicable = True
            End If
            ' Uses Or, so both sides are evaluated. An empty samRecord(56) or a samRecord(57) of
            ' "0" makes the key row caption column 10 as "not the 1st" instead of "next month J".
            If samRecord(56) = "" Or samRecord(57) = "0" Then
                bShowColumnKasNotApplicable = True
            End If
        Catch ex As Exception


        End Try


        ' sConvertibleValue is a form field. It is cleared here, and only the totals row sets it
        ' again, to the column F total when the bond is convertible.
        sConvertibleValue = ""


        ' Holds the MM/DD/YYYY date against which each row's month is compared to decide where the
        ' due-date amount goes. It is seeded from samRecord(61) on the first row and read again
        ' from samRecord(61) each time a due-date row is placed.
        Dim sPreviousColJPmtDate As String = ""


        ' An empty or nonnumeric samRecord(45) becomes 0. The amount is added once to the running
        ' column 9 figure on the first row. It is added to column J when the first row is a
        ' due-date row, and it is shown in the key row and, when nonzero, in a Purchased Interest
        ' row after the totals.
        Dim dPurchasedInterest As Double = 0

        Try
            dPurchasedInterest = CDbl(samRecord(45))
        Catch ex As Exception
            dPurchasedInterest = 0
        End Try

        ' These three steps pair with ModInvokeListViewEndUpdate, qsubDoing(False, "") and
        ' Cursors.Default at the end of the method, so rows added in between are shown together
        ' when the update ends.
        Cursor = Cursors.WaitCursor
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        qsubDoing(True, "Calculating")

        ' Limits the column H sign-change notice to one row per fill, even when many month rows
        ' meet its condition.
        Dim bIShowedCallDateMessage As Boolean = False


        ' A nonempty samRecord(37) marks a convertible bond. Column F is then filled: with the
        ' constant rate in the key row, field 13 in month rows and the total in the totals row.
        ' For other bonds column F stays blank.
        bDoingAConvertibleBond = False
        If samRecord(37) <> "" Then
            bDoingAConvertibleBond = True
            ' bIShowedColumnFNarrowWidthMessage is not reset in this method, so the narrow-column
            ' prompt appears at most once while the flag stays set. Straight-line mode sets the
            ' flag first, so the prompt never appears; that mode blanks column 5 in every month
            ' row anyway.
            If bmVALREREL72DoingStraightLine Then bIShowedColumnFNarrowWidthMessage = True
            If Not bIShowedColumnFNarrowWidthMessage Then
                ' The prompt fires only while column 5 is narrower than 75 pixels.
                If ListView1.Columns(5).Width < 75 Then
                    qsubOK(smFeed & "This appears to be a Convertible bond." & smFeed & "You may want to expand column F width in order to view interest calculations at the Constant rate.", "Convertible bond")
                    bIShowedColumnFNarrowWidthMessage = True
                End If
            End If

        End If

        ' Column headers must be set before the loop. The column H notice compares
        ' ListView1.Columns(7).Text with "H=Par+G" and "H=Par-G", and a recap row takes its label
        ' from Columns(1).Text.
        psubSetLV1ColumnNames()


        Dim KeyItem As System.Windows.Forms.ListViewItem

        Dim bIShowedAJEMessage60 As Boolean = False

        Dim i As Integer = 0


        ' alGraph gets this header row, one row per month row and a totals row at the end, with
        ' fields joined by cmChar. A failed month row replaces it with a new empty list and hides
        ' LabelF6.
        alGraph = New System.Collections.ArrayList()
        Dim sGraphData As String = ""
        Dim iAdjust As Integer = 0

        If bIWasCalledByReports Then iAdjust = 1

        ' The header row is "C", the first cell of the second header row, "Desc", "Count" and
        ' "Net", then six cells for columns 2 through 7. Each of those joins the two header rows'
        ' texts with a space. With bIWasCalledByReports, iAdjust = 1 shifts both reads one row
        ' down.
        sGraphData = "C" & cmChar & ListView1.Items(iAdjust + 1).SubItems(0).Text _
                                  & cmChar & "Desc" _
                                  & cmChar & "Count"

        sGraphData = sGraphData & cmChar & "Net"
        i = 2

        ' i takes 2 through 7, six passes. The same variable is reused later as the month row
        ' index.
        Do While i <= 2 + 5
            sGraphData = sGraphData & cmChar & ListView1.Items(iAdjust).SubItems(i).Text
            sGraphData = sGraphData & " " & ListView1.Items(iAdjust + 1).SubItems(i).Text
            i += 1
        Loop

        alGraph.Add(sGraphData)

        imGraphInputLV2Highlight = 5

        Dim sIncome As String = "(" & Format(dprincipal + (dexpense) - dincome, "#,##0.00") & ")"

        sIncome = " "

        ' samRecord(30) is cleared for on-screen fills, while report fills leave it as the caller
        ' set it.
        If Not bIWasCalledByReports Then samRecord(30) = ""

        KeyItem = pfunLVNewWHITEFiller("")
        Dim sCall As String = ""


        Dim bThereIsACallGain As Boolean = False

        Dim sBond1stDaysInterest As String = ""

        ' Builds the key row's first cell. With a call date in samRecord(43) and a call price in
        ' samRecord(44) other than 100, the gain is price/100 × principal − principal. Price 102
        ' on principal 10,000 gives 10,200 − 10,000 = 200, shown as "CallGain: 200.00  Par:
        ' 10,000.00". A price of exactly 100 gives "Call: …  Par: …", and no call date gives "Par:
        ' …" alone.
        If Trim(samRecord(43)) <> "" Then
            If CDbl(samRecord(44)) <> 100 Then
                Try
                    Dim dCallGain As Double = (CDbl(samRecord(44)) / 100 * dprincipal) - dprincipal
                    sCall = "CallGain: " & Format(dCallGain, "#,##0.00")
                    bThereIsACallGain = True

                    ' The gain is then adjusted by samRecord(5) or samRecord(4), depending on
                    ' whether samRecord(29) has reached samRecord(2). The adjusted value only
                    ' decides whether sBond1stDaysInterest is cleared; the text already built does
                    ' not change.
                    If CDbl(samRecord(29)) >= CDbl(samRecord(2)) Then
                        dCallGain -= CDbl(samRecord(5))
                    End If

                    If CDbl(samRecord(29)) < CDbl(samRecord(2)) Then
                        dCallGain += CDbl(samRecord(4))
                    End If


                    If dCallGain <> 0 Then
                        sBond1stDaysInterest = ""
                    End If

                Catch

                    ' A failed conversion in the Try leaves only "  Par: …" after the append
                    ' below. bThereIsACallGain stays True only if the failure came after it was
                    ' set.
                    sCall = ""

                End Try
            Else
                sCall = "Call: " & Format(dprincipal, "#,##0.00")
            End If
            sCall = sCall & "  Par: " & Format(dprincipal, "#,##0.00")
        Else
            sCall = "Par: " & Format(dprincipal, "#,##0.00")
        End If

        KeyItem = pfunLVNewWHITEFiller(sCall)


        ' Key row columns: 1 "equals NET", 2 the note rate, 3 sBond1stDaysInterest, 4 the
        ' effective rate, 5 the constant rate (convertible only), 6 deferral and 7 adjusted
        ' principal. Then come six caption cells for columns 8 to 13, which head the accrual cells
        ' the month rows fill. Rates use "#.00000": five decimals, with no leading zero for values
        ' below 1.
        With KeyItem

            .SubItems.Add("equals NET")
            .SubItems.Add("at " & Format(dnoterate, "#.00000") & "%")

            .SubItems.Add(sBond1stDaysInterest)

            .SubItems.Add("at " & Format(dEIR, "#.00000") & "%")

            If Not bDoingAConvertibleBond Then
                .SubItems.Add("")
            Else
                .SubItems.Add("at " & Format(dConstantRate, "#.00000") & "%")
            End If

            .SubItems.Add(Format(ddeferral, "#,##0.00"))

            .SubItems.Add(Format(dadjustedprincipal, "#,##0.00"))


            ' The same samRecord(57) = "0" test, combined with a nonempty samRecord(56), selects
            ' sale handling further down. It also selects the not-applicable caption for column
            ' 10.
            If samRecord(57) = "0" Then
                .SubItems.Add("Accrue only")
            Else
                .SubItems.Add("earned interest")
            End If


            .SubItems.Add("purchased interest " & Format(dPurchasedInterest, "#,##0.00"))

            If bShowColumnKasNotApplicable Then
                .SubItems.Add("not the 1st")
            Else
                .SubItems.Add("next month J")
            End If

            .SubItems.Add("payment ")
            .SubItems.Add("date")
            .SubItems.Add("interest")

            ' Straight-line mode overwrites the captions of columns 3 to 5 after they are added.
            ' Month rows and the totals row blank columns 4 and 5 to match.
            If bmVALREREL72DoingStraightLine Then
                KeyItem.SubItems(3).Text = "Straight Line"
                KeyItem.SubItems(4).Text = "info"
                KeyItem.SubItems(5).Text = "info"

            End If


        End With

        ' The ListView ignores per-cell BackColor unless UseItemStyleForSubItems is False, so
        ' every row here that colors single cells sets it first.
        KeyItem.UseItemStyleForSubItems = False

        KeyItem.SubItems(6).BackColor = ModColorST3

        If bThereIsACallGain Then
            KeyItem.SubItems(0).BackColor = ModColorST3
        End If

        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)

        ' Whole-schedule sums. The B to F totals on the totals row come from fields 1 to 5 of each
        ' month row. Column J sums due-date amounts and par reduction totals. The first two feed
        ' the report rows for par reductions.
        Dim dTotalAcceleratedRecognition As Double = 0

        Dim dTotalCallReduction As Double = 0

        Dim dTotalColB As Double = 0

        Dim dTotalColC As Double = 0

        Dim dTotalColD As Double = 0

        Dim dTotalColE As Double = 0

        Dim dTotalColF As Double = 0

        Dim dTotalColJAccruedInterest As Double = 0

        ' Seven working cells reused on each month row. Index 0 is the month's earned amount in
        ' column 8, 1 the running amount in column 9, 2 the carry into the next period, 3 the
        ' due-date amount in column 11, and 5 the running sum of field 2 in column 13. Indexes 0,
        ' 2 and 3 are cleared at the start of each row; 1 and 5 run across rows.
        Dim dArrColsBJK(6) As Double

        Dim alJ As New System.Collections.ArrayList

        Dim bNoEcho As Boolean = False


        Dim sFirstDaysInterestPaymentDate As String = ""


        ' The trimmed samRecord(31) is passed as the third argument to the stream builder. An
        ' empty samRecord(31) also allows the closing row that may be appended after the call.
        Dim sSettlementHoldingYYYYMM As String = ""

        sSettlementHoldingYYYYMM = Trim(samRecord(31))

        ' dD to dI are quarter sums, cleared whenever psubQuarterlyTotals returns True. dJ to dS
        ' are fiscal-year sums, cleared after the row whose month equals iEndingFiscalMonth. Both
        ' sets add fields 1 to 5 of each row. dI and dS also add due-date amounts and par
        ' reduction totals.
        Dim dD As Decimal = 0
        Dim dE As Decimal = 0
        Dim dF As Decimal = 0
        Dim dG As Decimal = 0
        Dim dH As Decimal = 0
        Dim dI As Decimal = 0

        Dim dJ As Decimal = 0
        Dim [dO] As Decimal = 0
        Dim dP As Decimal = 0
        Dim dQ As Decimal = 0
        Dim dR As Decimal = 0
        Dim dS As Decimal = 0

        ' Copies of the fiscal-year sums, taken on every row before the year-end reset. After the
        ' loop they hold the figures from the last fiscal year-end through the final row.
        Dim dRecapColB As Decimal = 0
        Dim dRecapColC As Decimal = 0
        Dim dRecapColD As Decimal = 0


        ' Sale handling applies when samRecord(56) is set and samRecord(57) is "0". It changes how
        ' the month's accrual cells are filled and how Interest Due is figured.
        Dim bImDoingASale As Boolean = False


        If samRecord(56) <> "" AndAlso samRecord(57) = "0" Then
            bImDoingASale = True
        End If

        ' The stream builder may write a message here. A nonempty message after the call skips the
        ' whole schedule and shows the message as a single red row instead.
        smRecalculatingCostBasisEIRerrormessage = ""
        If Not bImDoingASale Then

            alJ = modfunFASBConvertibleBondPaymentStream(bNoEcho, "", sSettlementHoldingYYYYMM)

        Else

            ' In sale mode bmCalculatingBondInterestAccrual is raised only for the duration of the
            ' stream call, so code reached during that call sees it set and code after it does
            ' not.
            bmCalculatingBondInterestAccrual = True

            alJ = modfunFASBConvertibleBondPaymentStream(bNoEcho, "", sSettlementHoldingYYYYMM)

            bmCalculatingBondInterestAccrual = False

        End If
        ' When the stream has rows and samRecord(31) is empty, a closing row may be appended. The
        ' choice follows the day of samRecord(22), or, when a call date exists, the day of
        ' samRecord(43), unless bmACalledCallableBondRequiresASaleDate is set. Report fills
        ' suppress it when samRecord(59) is set and samRecord(60) starts with "P". Any exception
        ' here, such as a date shorter than five characters, skips the closing row.
        Try
            If alJ.Count > 0 Then

                If samRecord(31) = "" Then

                    Dim bIAmAsale As Boolean = False

                    Dim sCombinedDate As String = ""
                    If samRecord(22).Substring(3, 2) = "01" Then
                        bIAmAsale = True
                        sCombinedDate = samRecord(22)
                    End If

                    ' A call date overrides the samRecord(22) choice entirely. With a call date
                    ' not on the 1st, no closing row is added even when samRecord(22) falls on the
                    ' 1st.
                    If samRecord(43) <> "" Then
                        bIAmAsale = False
                        If samRecord(43).Substring(3, 2) = "01" Then
                            If Not bmACalledCallableBondRequiresASaleDate Then
                                bIAmAsale = True
                                sCombinedDate = samRecord(43)
                            End If
                        End If
                    End If

                    If bIWasCalledByReports Then

                        If samRecord(59) <> "" Then

                            If samRecord(60).Substring(0, 1) = "P" Then


                                bIAmAsale = False

                            End If

                        End If


                    End If

                    If bIAmAsale Then
                        'Set balance to zero at end of this interest accrual process.
                        'Change date and principal and interest amount.
                        Dim arData() As String = Split(alJ(alJ.Count - 1), cmChar, -1, CompareMethod.Text)

                        ' The copy of the last row keeps only its length. Field 0 becomes the
                        ' chosen date; change fields 14, 16 and 19 become empty so no change rows
                        ' repeat; fields 8 and 9 become "0"; all others become "0.00". A 20-field
                        ' row becomes: date, seven "0.00", "0", "0", four "0.00", "", "0.00", "",
                        ' two "0.00", "". Being last, it is the row on which the totals are
                        ' written.
                        arData(0) = sCombinedDate

                        Dim iField As Integer = 0


                        For iField = 1 To UBound(arData)

                            Select Case iField
                                Case 14, 16, 19
                                    arData(iField) = ""
                                Case 8, 9
                                    arData(iField) = "0"
                                Case Else

                                    arData(iField) = "0.00"

                            End Select
                        Next

                        alJ.Add(Join(arData, cmChar))


                    End If

                End If


            End If

        Catch ex As Exception


        End Try


        bIShowedScheduleTerminationMessage = False

        Dim sRowDate As String = ""

        ' Cash reconciliation inputs. dParDue keeps the last nonzero field 5 seen, and
        ' dInterestDue is recomputed on every row so that the last row's value is what the bond
        ' values block shows.
        Dim dParDue As Double = 0
        Dim dInterestDue As Double = 0
        Dim dCouponPaid As Double = 0

        Dim sConvertibleDate As String = ""

        ' Set from dS and dP on every row and shown in the RECAP part of the bond values block.
        ' dGainOnSale sums gains carried on par reduction rows and, when nonzero, splits Total Due
        ' into subtotal, gain and total rows.
        Dim dRecapCashInterest As Decimal = 0

        Dim dRecapPremiumDiscount As Decimal = 0

        Dim dGainOnSale As Decimal = 0

        Dim sComparedTo As String = ""

        Dim sNextCouponDate As String = ""

        If Trim(smRecalculatingCostBasisEIRerrormessage) = "" Then

            ' Sums field 8 of every row, shown as "Totals: Days n" on the totals row.
            Dim dMonthsBlackDays As Double = 0


            Dim arStr() As String = Nothing


            ' samRecord(36) is rewritten to "0.00" when it cannot be read as Decimal. This lets
            ' the later CDbl and CDec calls on it in the recap rows and the bond values block
            ' convert it.
            Dim cBFirstDaysInterest As Decimal = 0

            Try
                cBFirstDaysInterest = CDec(samRecord(36))
            Catch ex As Exception
                cBFirstDaysInterest = 0
                samRecord(36) = "0.00"
            End Try


            Dim iXPos As Integer

            ' Walks the stream rows in order. Each row is cmChar-delimited, with field 0 an
            ' MM/DD/YYYY date. The loop ends with Exit For on the row at index alJ.Count − 1,
            ' after the totals are written.
            For i = 0 To alJ.Count - 1
                ' A failure anywhere in a row abandons the rest of that row, discards the graph
                ' data and hides LabelF6, then moves to the next row. Sums updated before the
                ' failure keep their values.
                Try


                    ' Set only by a par reduction in this row, and both start at zero for each
                    ' row. dColDSum is taken off the running column 9 amount, and dColCSum off the
                    ' carry in index 2.
                    Dim dColDSum As Double = 0

                    Dim dColCSum As Double = 0


                    arStr = Split(alJ(i), cmChar, -1, CompareMethod.Text)

                    Dim mycolB As String = ""

                    Try


                        sConvertibleDate = modfunGetAlphaMonthTickYear(arStr(0))

                        Dim sRowYear As String = arStr(0).Substring(6, 4)

                        ' Only nonzero field 5 values update dParDue. This read happens before
                        ' field 5 is replaced by field 13 further down the row.
                        If CDbl(arStr(5)) <> 0 Then
                            dParDue = arStr(5)
                        End If

                    Catch ex As Exception

                    End Try

                    sRowDate = arStr(0)

                    Try
                        dMonthsBlackDays += arStr(8)
                    Catch ex As Exception
                    End Try


                    ' First cell of the month row: for example "30 days, " followed by the month
                    ' text from modfunGetAlphaMonthTickYear. modfunPlural picks the singular or
                    ' plural word from field 8.
                    mycolB = arStr(8) & " " & modfunPlural(arStr(8), "day", "days") & ", " & modfunGetAlphaMonthTickYear(arStr(0))

                    ' Field 1 is recomputed from fields 2 and 3. When samRecord(5) exceeds
                    ' samRecord(4) it is field 2 − field 3, otherwise field 2 + field 3. With
                    ' field 2 = 500.00 and field 3 = 20.00 that gives 480.00 or 520.00. If either
                    ' field is not numeric, field 1 stays as the stream supplied it.
                    Try
                        If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then 'Premium
                            arStr(1) = Format(CDbl(arStr(2)) - CDbl(arStr(3)), "#,##0.00")
                        Else
                            arStr(1) = Format(CDbl(arStr(2)) + CDbl(arStr(3)), "#,##0.00")
                        End If
                    Catch ex As Exception
                    End Try

                    ' With a call date and a call price other than 100, a one-time notice row is
                    ' added when field 7 crosses field 5 against the current column 7 header. A
                    ' premium with field 7 below field 5 under "H=Par+G" gives "H=Par-G", and the
                    ' reverse case gives "H=Par+G". The header text itself is not changed here.
                    If Not bIShowedCallDateMessage AndAlso Trim(samRecord(43)) <> "" AndAlso CDbl(samRecord(44)) <> 100 Then

                        Dim sNewColumnH As String = ""

                        If CDbl(samRecord(5)) > CDbl(samRecord(4)) AndAlso CDbl(arStr(7)) < CDbl(arStr(5)) AndAlso ListView1.Columns(7).Text = "H=Par+G" Then
                            sNewColumnH = "H=Par-G"
                            bIShowedCallDateMessage = True
                        End If

                        If CDbl(samRecord(4)) > CDbl(samRecord(5)) AndAlso CDbl(arStr(7)) > CDbl(arStr(5)) AndAlso ListView1.Columns(7).Text = "H=Par-G" Then
                            sNewColumnH = "H=Par+G"
                            bIShowedCallDateMessage = True
                        End If

                        If sNewColumnH <> "" Then
                            KeyItem = pfunLVNewWHITEFiller("")
                            With KeyItem
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("Changing to:")
                                .SubItems.Add(sNewColumnH)
                                KeyItem.UseItemStyleForSubItems = False
                                Dim iColor As Integer
                                ' Colors columns 0 through 7, all eight cells the notice row
                                ' holds.
                                For iColor = 0 To 7
                                    .SubItems(iColor).BackColor = ModColor.FColors.LblControl.BackColor
                                Next
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)
                        End If

                    End If

                    ' A convertible-date row is added in a month whose modDateYYMM matches that of
                    ' samRecord(37), unless bmKillConvertibleDateMessageOnSchedule is set. That
                    ' flag is cleared at the end of every fill, so it suppresses the row for one
                    ' fill only.
                    If Not bmKillConvertibleDateMessageOnSchedule AndAlso Trim(samRecord(37)) <> "" AndAlso modDateYYMM(arStr(0)) = modDateYYMM(samRecord(37)) Then

                        ' Format(CDbl(day), "#") drops a leading zero, so day 05 prints as 5. The
                        ' label is the text from modFunGetAlphaMonth, the day, the year and " To
                        ' Convertible".
                        KeyItem = pfunLVNewWHITEFiller(modFunGetAlphaMonth(samRecord(37)) & " " & Format(CDbl(samRecord(37).Substring(3, 2)), "#") & ", " & samRecord(37).Substring(6) & " To Convertible")
                        KeyItem.UseItemStyleForSubItems = False
                        With KeyItem
                            .SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
                            .SubItems.Add("Change: ")
                            .SubItems(1).BackColor = ModColor.FColors.LblControl.BackColor
                            ' Column 2 shows the new rate from samRecord(38). Column 3 notes
                            ' pro-rating when the convertible date is not the 1st.
                            .SubItems.Add("New " & Format(CDbl(samRecord(38)), "#.00000") & "%")
                            .SubItems(2).BackColor = ModColor.FColors.LblControl.BackColor
                            If samRecord(37).Substring(3, 2) <> "01" Then
                                .SubItems.Add("Interest is pro-rated")
                                .SubItems(3).BackColor = ModColor.FColors.LblControl.BackColor
                            Else
                                .SubItems.Add("")
                            End If
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)

                    End If

                    Dim alChanges As New System.Collections.ArrayList

                    If UBound(arStr) > 15 Then
                        Dim arRate() As String = Split(arStr(16), "\", -1, CompareMethod.Text)
                        If Trim(arRate(0)) <> "" Then
                            Dim sRateDate As String = ChangeToMDY(Split(arRate(0), " ")(0))
                            ' Substring(6,4), (0,2) and (3,2) rearrange MM/DD/YYYY into year,
                            ' month and day, so the keys sort by date as plain strings.
                            Dim sRateKey As String = sRateDate.Substring(6, 4) & sRateDate.Substring(0, 2) & sRateDate.Substring(3, 2) & "R"
                            alChanges.Add(sRateKey)
                        End If
                    End If

                    If UBound(arStr) > 13 Then
                        Dim arReduction() As String = Split(arStr(14), "\", -1, CompareMethod.Text)
                        If Trim(arReduction(0)) <> "" Then
                            Dim sReductionDate As String = ChangeToMDY(arReduction(1))
                            Dim sReductionKey As String = sReductionDate.Substring(6, 4) & sReductionDate.Substring(0, 2) & sReductionDate.Substring(3, 2) & "P"
                            alChanges.Add(sReductionKey)
                        End If
                    End If

                    If UBound(arStr) > 17 Then
                        Dim arIncrease() As String = Split(arStr(18), "\", -1, CompareMethod.Text)
                        If Trim(arIncrease(0)) <> "" AndAlso UBound(arIncrease) > 0 Then
                            Dim sIncreaseDate As String = ChangeToMDY(arIncrease(1))
                            Dim sIncreaseKey As String = sIncreaseDate.Substring(6, 4) & sIncreaseDate.Substring(0, 2) & sIncreaseDate.Substring(3, 2) & "I"
                            alChanges.Add(sIncreaseKey)
                        End If
                    End If

                    If alChanges.Count > 0 Then

                        ' Sorting lists the change rows in date order within the month, and on the
                        ' same date the letters order them increase, reduction, rate. For example,
                        ' a P key for day 10 and an R key for day 15 list the reduction first.
                        alChanges.Sort()

                        Dim iChange As Integer = 0

                        For iChange = 0 To alChanges.Count - 1

                            ' Character 8, after the eight date digits, is the type letter that
                            ' picks which block below renders the change.
                            Dim sChangeType As String = CStr(alChanges(iChange)).Substring(8, 1)

                            ' Rate change row. Part 0 names the change, with # removed when
                            ' bmBondsCanHaveCHANGES is set. Part 1 is the new rate for column 2
                            ' and, for a convertible bond, column 5. Part 2 is the rate for column
                            ' 4, and part 3 is a date whose day decides the pro-rated note. A
                            ' descriptor with fewer than four parts throws into the empty Catch,
                            ' and no row is added.
                            If UBound(arStr) > 15 And sChangeType = "R" Then
                                Try
                                    If arStr(16) <> "" Then
                                        Dim arRateChange() As String = Split(arStr(16), "\", -1, CompareMethod.Text)
                                        If Trim(arRateChange(0)) <> "" Then
                                            Dim sRateChangeName As String = arRateChange(0)
                                            If bmBondsCanHaveCHANGES Then
                                                sRateChangeName = arRateChange(0).Replace("#", "")
                                            End If
                                            KeyItem = pfunLVNewWHITEFiller(sRateChangeName & " Rate change")
                                            KeyItem.UseItemStyleForSubItems = False
                                            With KeyItem
                                                .SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
                                                .SubItems.Add("")
                                                .SubItems.Add("New " & arRateChange(1) & "%")
                                                If arRateChange(3).Substring(3, 2) <> "01" Then
                                                    .SubItems.Add("Interest is pro-rated")
                                                Else
                                                    .SubItems.Add("")
                                                End If
                                                .SubItems.Add("New " & arRateChange(2) & "%")
                                                If bDoingAConvertibleBond Then
                                                    .SubItems.Add("New " & arRateChange(1) & "%")
                                                Else
                                                    .SubItems.Add("")
                                                End If
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                            End With
                                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            End If

                            ' Par reduction parts: 0 name, 1 date, 2 reduction to par, 3 new par,
                            ' 4 accelerated recognition, 5 call reduction, 6 as-of date, 7 and 8
                            ' inner month balances, 9 column 2 text. Parts 10 to 14 are the column
                            ' D sum, interest, carry, actual amount and gain. An inner month
                            ' balances row comes first when part 7 is not blank.
                            If UBound(arStr) > 13 And sChangeType = "P" AndAlso Trim(arStr(14)) <> "" Then
                                Try
                                    Dim arPar() As String = Split(arStr(14), "\", -1, CompareMethod.Text)
                                    Dim sReductionText As String = arPar(1) & "  " & arPar(0) & "   ReductionToPar:" & arPar(2) & "   NewPar:" & arPar(3) & "   AcceleratedRecognition:" & arPar(4) & "   Interest is pro-rated."

                                    If Trim(arPar(7)) <> "" Then
                                        KeyItem = pfunLVNewWHITEFiller("Inner month balances")
                                        KeyItem.UseItemStyleForSubItems = False
                                        With KeyItem
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("as of: " & arPar(6))
                                            .SubItems.Add(arPar(7))
                                            .SubItems.Add(arPar(8))
                                            Dim iColor As Integer
                                            For iColor = 0 To 0
                                                .SubItems(iColor).BackColor = ModColor.FColors.LblControl.BackColor
                                            Next
                                        End With
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)
                                    End If

                                    Dim sReductionName As String = arPar(0)
                                    If bmBondsCanHaveCHANGES Then
                                        sReductionName = arPar(0).Replace("#", "")
                                    End If

                                    KeyItem = pfunLVNewWHITEFiller(arPar(1) & " " & sReductionName & " Reduction")
                                    KeyItem.UseItemStyleForSubItems = False
                                    With KeyItem
                                        .SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
                                        .SubItems.Add("")
                                        .SubItems.Add(arPar(9))
                                        If CDbl(arPar(4)) <> 0 Then
                                            .SubItems.Add("AcceleratedRecognition:" & arPar(4))
                                        Else
                                            .SubItems.Add("")
                                        End If
                                        .SubItems.Add("ReductionToPar:" & arPar(2))
                                        .SubItems.Add("NewPar:" & arPar(3))

                                        Dim dReductionInterest As Double = 0
                                        Dim dReductionCarry As Double = 0
                                        Dim dReductionGain As Double = 0

                                        ' The four amounts are read together. Any missing part or
                                        ' nonnumeric value resets all four to zero, which leaves
                                        ' the reduction row without accrual cells.
                                        If UBound(arPar) > 12 Then
                                            Try
                                                dColDSum = CDbl(arPar(10))
                                                dReductionInterest = CDbl(arPar(11))
                                                dReductionCarry = CDbl(arPar(12))
                                                dReductionGain = CDbl(arPar(14))
                                            Catch ex As Exception
                                                dColDSum = 0
                                                dReductionInterest = 0
                                                dReductionCarry = 0
                                                dReductionGain = 0
                                            End Try
                                        End If

                                        ' A nonzero gain is appended to the row's first cell and
                                        ' added to dGainOnSale, which later splits Total Due in
                                        ' the bond values block.
                                        If dReductionGain <> 0 Then
                                            KeyItem.SubItems(0).Text &= ". Gain= " & arPar(14)
                                            dGainOnSale += CDec(dReductionGain)
                                        End If

                                        ' The reduction total is D sum + interest + carry. Only a
                                        ' positive total fills columns 6 to 13 and adds to dI, dS
                                        ' and the column J total. For example, 100 + 20 + 5 puts
                                        ' 125.00 in column 11, the date in column 12 and the
                                        ' actual amount in column 13.
                                        Dim dReductionTotal As Double = dColDSum + dReductionInterest + dReductionCarry

                                        If dReductionTotal > 0 Then
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            ' After the total is taken, interest is folded into
                                            ' dColDSum. With 100 and 20, column 9 shows -120.00,
                                            ' and 120 is later taken off the running column 9
                                            ' amount.
                                            dColDSum += dReductionInterest
                                            .SubItems.Add("")

                                            dI += CDec(dReductionTotal)
                                            dS += CDec(dReductionTotal)
                                            dTotalColJAccruedInterest += dReductionTotal

                                            ' The acceleration is hidden when modDateYYMM matches
                                            ' for sPreviousColJPmtDate and the as-of date while
                                            ' modDateYYYY of the former is smaller. Column 9 is
                                            ' then blank, and the carry shows instead. It goes in
                                            ' column 9 when the previous payment date falls on the
                                            ' 1st, leaving column 10 blank, and in column 10
                                            ' otherwise.
                                            Dim bShowAcceleration As Boolean = True
                                            If modDateYYMM(sPreviousColJPmtDate) = modDateYYMM(arPar(6)) AndAlso modDateYYYY(sPreviousColJPmtDate) < modDateYYYY(arPar(6)) Then
                                                bShowAcceleration = False
                                            End If

                                            If Not bShowAcceleration Then
                                                .SubItems.Add("")
                                            ElseIf dColDSum <> 0 Then
                                                .SubItems.Add(Format(dColDSum * -1, "#,##0.00"))
                                            Else
                                                .SubItems.Add("")
                                            End If

                                            If Not bShowAcceleration Then
                                                If dReductionCarry <> 0 Then
                                                    If sPreviousColJPmtDate.Substring(3, 2) = "01" Then
                                                        KeyItem.SubItems(KeyItem.SubItems.Count - 1).Text = Format(dReductionCarry * -1, "#,##0.00")
                                                        .SubItems.Add("")
                                                    Else
                                                        .SubItems.Add(Format(dReductionCarry * -1, "#,##0.00"))
                                                    End If
                                                Else
                                                    .SubItems.Add("")
                                                End If
                                            Else
                                                .SubItems.Add("")
                                            End If

                                            If dReductionTotal <> 0 Then
                                                .SubItems.Add(Format(dReductionTotal, "#,##0.00"))
                                                .SubItems.Add(ShowAnyDate(arPar(1)))
                                                .SubItems.Add("[Actual= " & arPar(13) & "]")
                                            Else
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                            End If

                                            ' In the hidden case the carry, not the D sum, comes
                                            ' off the row's figures: dColCSum takes the carry and
                                            ' dColDSum is zeroed, so index 2 is reduced instead of
                                            ' index 1.
                                            If Not bShowAcceleration Then
                                                dColCSum = dReductionCarry
                                                dColDSum = 0
                                            End If

                                        Else
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                        End If
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)

                                    ' These sums feed only the report rows for par reductions. A
                                    ' nonnumeric part 4 skips both additions.
                                    Try
                                        dTotalAcceleratedRecognition += CDbl(arPar(4))
                                        dTotalCallReduction += CDbl(arPar(5))
                                    Catch ex As Exception
                                    End Try

                                Catch ex As Exception
                                End Try
                            End If

                            ' Par increase parts: 0 name, 1 date, 2 increase, 3 new par, 4 column
                            ' 3, 5 inner row column 1, 6 as-of date, 8 column 7, 9 and 10 inner
                            ' balances, 11 column 2, 12 column 6. Parts 13 and 14 serve an
                            ' optional new fee row.
                            If UBound(arStr) > 18 And sChangeType = "I" AndAlso Trim(arStr(19)) <> "" Then
                                Try
                                    Dim arPar() As String = Split(arStr(19), "\", -1, CompareMethod.Text)
                                    Dim sIncreaseText As String = arPar(1) & "  " & arPar(0) & "   IncreaseToPar:" & arPar(2) & "   NewPar:" & arPar(3) & "   AcceleratedRecognition:" & arPar(4) & "   Interest is pro-rated."

                                    If Trim(arPar(9)) <> "" Then
                                        KeyItem = pfunLVNewWHITEFiller("Inner month balances")
                                        KeyItem.UseItemStyleForSubItems = False
                                        With KeyItem
                                            .SubItems.Add(arPar(5))
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("as of: " & arPar(6))
                                            .SubItems.Add(arPar(9))
                                            .SubItems.Add(arPar(10))
                                            Dim iColor As Integer
                                            For iColor = 0 To 0
                                                .SubItems(iColor).BackColor = ModColor.FColors.LblControl.BackColor
                                            Next
                                        End With
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)
                                    End If

                                    ' A fee row needs at least 14 parts and a nonblank part 13. It
                                    ' shows the fee in column 5, part 12 in column 6 and part 14
                                    ' in column 7, and a failure here skips only the fee row.
                                    If UBound(arPar) > 12 Then
                                        Try
                                            If Trim(arPar(13)) <> "" Then
                                                Dim sFeeName As String = arPar(0)
                                                If bmBondsCanHaveCHANGES Then
                                                    sFeeName = arPar(0).Replace("#", "")
                                                End If
                                                KeyItem = pfunLVNewWHITEFiller(arPar(1) & " " & sFeeName & " New fee")
                                                KeyItem.UseItemStyleForSubItems = False
                                                With KeyItem
                                                    .SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add("NewFee:" & arPar(13))
                                                    .SubItems.Add(arPar(12))
                                                    .SubItems.Add(arPar(14))
                                                End With
                                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If

                                    Dim sIncreaseName As String = arPar(0)
                                    If bmBondsCanHaveCHANGES Then
                                        sIncreaseName = arPar(0).Replace("#", "")
                                    End If

                                    KeyItem = pfunLVNewWHITEFiller(arPar(1) & " " & sIncreaseName & " to Par")
                                    KeyItem.UseItemStyleForSubItems = False
                                    With KeyItem
                                        .SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
                                        .SubItems.Add("")
                                        .SubItems.Add(arPar(11))
                                        .SubItems.Add(arPar(4))
                                        .SubItems.Add("IncreaseToPar:" & arPar(2))
                                        .SubItems.Add("NewPar:" & arPar(3))
                                        .SubItems.Add(arPar(12))
                                        .SubItems.Add(arPar(8))
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)

                                Catch ex As Exception
                                End Try
                            End If

                        Next

                    End If

                    ' Per-row reset of indexes 0, 2 and 3. Index 1 keeps running from earlier
                    ' rows, and index 5 keeps its sum.
                    Dim dColBPremiumDiscount As Double = 0

                    Dim sNextDueDate As String = ""

                    dArrColsBJK(0) = 0

                    dArrColsBJK(2) = 0

                    dArrColsBJK(3) = 0

                    Dim sColJPaymentDate As String = ""

                    Dim bPutDueDateRowHere As Boolean = False


                    ' This is a string comparison, so an empty samRecord(57) or "0" skips the
                    ' accrual block and leaves index 0 at zero for the row.
                    If samRecord(57) > "0" Then

                        ' modPack and modUnpack bracket the VALREREL72 helper calls so their
                        ' changes to shared state are undone. Nothing between them may leave
                        ' the block; the Try with Finally keeps exceptions from skipping the restore.
                        Dim sSavePack As String = modPack()
                        Try

                            If samRecord(57) = "0" Then
                                dArrColsBJK(0) = dColBPremiumDiscount
                            Else

                                ' The next due date and the month's earned amount come from the
                                ' VALREREL72 helpers, keyed by the row date.
                                sNextDueDate = ModReporting.pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(arStr(0))

                                ' On the first row the previous payment date starts from
                                ' samRecord(61). It is read inside the bracket, before modUnpack
                                ' runs.
                                If i = 0 Then
                                    sPreviousColJPmtDate = samRecord(61)

                                End If

                                dArrColsBJK(0) = modfunVALREREL72GetOneMonthEarnedButNotAccruedInterest(arStr(0)) 'oct is sept J + accrue sept for october

                            End If

                            Try
                                ' When this row's month matches the previous payment date, the
                                ' running column 9 amount becomes the due-date amount in column
                                ' 11, dated by sNextDueDate. The previous date is then read again
                                ' from samRecord(61) for the next match. A blank or short previous
                                ' date throws into the empty Catch, and no due-date row is marked.
                                If modDateYYMM(arStr(0)) = modDateYYMM(sPreviousColJPmtDate) Then

                                    bPutDueDateRowHere = True
                                    sColJPaymentDate = sNextDueDate

                                    sPreviousColJPmtDate = samRecord(61)

                                End If

                            Catch ex As Exception

                            End Try

                            ' The last row is always a due-date row dated samRecord(61). Its
                            ' earned amount becomes the whole of field 2, and its carry becomes
                            ' zero.
                            If i = alJ.Count - 1 Then
                                bPutDueDateRowHere = True
                                sColJPaymentDate = samRecord(61)
                                dArrColsBJK(0) = CDbl(arStr(2))
                                dArrColsBJK(2) = 0

                            End If

                        Finally
                            modUnpack(sSavePack)
                        End Try


                    End If

                    ' Column 9 is a running sum. It takes purchased interest once on the first
                    ' row, then each row's earned amount, less any positive par reduction D sum.
                    If i = 0 Then

                        dArrColsBJK(1) += dPurchasedInterest
                    End If

                    dArrColsBJK(1) += dArrColsBJK(0)


                    If dColDSum > 0 Then

                        dArrColsBJK(1) -= dColDSum
                    End If

                    ' Index 2 is field 2 minus the earned amount, kept as the book value before
                    ' the par reduction carry comes off. Field 2 = 500 with 300 earned gives a
                    ' book value of 200, and a carry of 50 then leaves index 2 at 150.
                    dArrColsBJK(2) = CDbl(arStr(2)) - dArrColsBJK(0)

                    Dim dBookValueX As Double = dArrColsBJK(2)

                    dArrColsBJK(2) -= dColCSum


                    ' On a due-date row the running column 9 amount becomes the column 11 amount.
                    ' It is added to the column J total only when the stream has more than one
                    ' row.
                    If bPutDueDateRowHere Then

                        dArrColsBJK(3) = dArrColsBJK(1)

                        If alJ.Count > 1 Then
                            dTotalColJAccruedInterest += dArrColsBJK(3)
                        End If

                        ' With a due date on the 1st, the book amount moves into this row. Earned
                        ' 300 and book 200 give earned 500, column 9 = 200 and a blank book cell.
                        If bDueDateIsTheFirst Then
                            dArrColsBJK(0) += dBookValueX
                            dArrColsBJK(1) = dBookValueX
                            dBookValueX = 0
                        End If


                    End If

                    dArrColsBJK(5) += CDbl(arStr(2))


                    ' First-row case: when sNextDueDate falls in the first row's month and its
                    ' year is after that of samRecord(3), the first row also becomes a due-date
                    ' row. Its earned amount plus purchased interest is added to column 11 (only
                    ' when there is more than one row) and to the column J total.
                    If i = 0 Then
                        If modDateYYMM(sNextDueDate) = modDateYYMM(arStr(0)) Then

                            If modDateYYYY(sNextDueDate) > modDateYYYY(samRecord(3)) Then
                                bPutDueDateRowHere = True
                                sColJPaymentDate = sNextDueDate
                                If alJ.Count > 1 Then
                                    dArrColsBJK(3) += dArrColsBJK(0) + (dPurchasedInterest)
                                End If
                                dTotalColJAccruedInterest += dArrColsBJK(0) + (dPurchasedInterest)
                            End If
                        End If

                    End If

                    ' Sale handling: the earned amount is field 17, or 0 when it is missing or not
                    ' numeric, and it is added to running column 9. Book, carry, column 11 and the
                    ' column J total are all zeroed, so no due-date amount appears.
                    If bImDoingASale Then

                        Try

                            dColBPremiumDiscount = CDbl(arStr(17))
                        Catch
                            dColBPremiumDiscount = 0
                        End Try

                        dArrColsBJK(0) = dColBPremiumDiscount

                        dArrColsBJK(1) += (dColBPremiumDiscount)
                        dBookValueX = 0
                        dArrColsBJK(2) = 0
                        dArrColsBJK(3) = 0

                        dTotalColJAccruedInterest = 0


                    End If

                    ' With no samRecord(56), each month's whole field 2 counts as earned and is
                    ' added to column 9. Book, carry, column 11 and the column J total are zeroed.
                    If samRecord(56) = "" Then

                        dArrColsBJK(0) = CDec(arStr(2))

                        dArrColsBJK(1) += CDec(arStr(2))

                        dBookValueX = 0
                        dArrColsBJK(2) = 0
                        dArrColsBJK(3) = 0

                        dTotalColJAccruedInterest = 0

                    End If

                    ' On the last row the carry is zeroed. In the normal multi-row case column 9
                    ' shows the column 11 amount. A paid-off date in
                    ' smVALREREL72BondWasPaidOffDate replaces the date in column 12.
                    If i = alJ.Count - 1 Then
                        dArrColsBJK(2) = 0


                        If Not bImDoingASale Then
                            If samRecord(56) <> "" Then
                                If samRecord(57) <> "0" Then
                                    If alJ.Count > 1 Then

                                        'Table one - Payments stream, with accrue numbers

                                        dArrColsBJK(1) = dArrColsBJK(3)

                                    End If


                                End If
                            End If
                        End If
                        If smVALREREL72BondWasPaidOffDate <> "" Then
                            sColJPaymentDate = smVALREREL72BondWasPaidOffDate

                        End If

                    End If


                    ' Due-date amounts also count toward the quarter and fiscal-year sums dI and
                    ' dS, and dS becomes Cash Interest in the recap.
                    dI += CDec(dArrColsBJK(3))

                    dS += CDec(dArrColsBJK(3))


                    ' Zero amounts print as blank cells rather than 0.00.
                    Dim sCell_3_J_Earned As String = Format(dArrColsBJK(0), "#,##0.00")
                    If dArrColsBJK(0) = 0 Then sCell_3_J_Earned = ""
                    Dim sCell_2_All As String = Format(dArrColsBJK(1), "#,##0.00")
                    If dArrColsBJK(1) = 0 Then sCell_2_All = ""
                    Dim sCell_4_Book As String = Format(dBookValueX, "#,##0.00")
                    If dBookValueX = 0 Then sCell_4_Book = ""
                    Dim sCell_5_Principal As String = Format(dArrColsBJK(3), "#,##0.00")
                    If dArrColsBJK(3) = 0 Then sCell_5_Principal = ""


                    Dim sCell_6_Amortized As String = Format(dArrColsBJK(5), "#,##0.00")
                    If dArrColsBJK(5) = 0 Then sCell_6_Amortized = ""

                    If sCell_5_Principal <> "" Then
                        If i < alJ.Count - 1 Then
                            Try
                                If samRecord(56).Substring(3, 2) = "junk" Then
                                    KeyItem = pfunLVNewWHITEFiller("Coupon payment")
                                    With KeyItem
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")


                                        .SubItems.Add(sCell_5_Principal)


                                        .SubItems.Add(ShowAnyDate(sColJPaymentDate))
                                        .SubItems.Add("")

                                    End With
                                    sCell_5_Principal = ""
                                    Dim iMonths As Integer = CInt(samRecord(57))
                                    sNextCouponDate = ChangeDateToMDY(modAddTime(modGetDate(sColJPaymentDate, True), iMonths, 1))

                                    sColJPaymentDate = ""
                                    If bTotalsOnly = False Then
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)
                                    End If

                                End If

                            Catch ex As Exception

                            End Try

                        Else
                            If samRecord(56).Substring(3, 2) = "01" Then

                                If sNextCouponDate <> "" AndAlso modDateYYMM(sNextCouponDate) = modDateYYMM(arStr(0)) AndAlso dArrColsBJK(0) > 0 AndAlso dArrColsBJK(3) > dArrColsBJK(0) Then

                                    dArrColsBJK(3) -= dArrColsBJK(0)

                                    KeyItem = pfunLVNewWHITEFiller("Coupon payment")
                                    With KeyItem
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")


                                        .SubItems.Add(Format(dArrColsBJK(3), "#,##0.00"))

                                        .SubItems.Add(ShowAnyDate(sNextCouponDate))

                                        .SubItems.Add("")

                                    End With
                                    If bTotalsOnly = False Then
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)
                                    End If

                                    dCouponPaid += CDbl(dArrColsBJK(3))

                                    dArrColsBJK(3) = dArrColsBJK(0)

                                    sCell_5_Principal = Format(dArrColsBJK(3), "#,##0.00")

                                    dArrColsBJK(1) = dArrColsBJK(0)

                                    sCell_2_All = Format(dArrColsBJK(1), "#,##0.00")


                                End If

                            End If

                        End If

                    End If

                    ' Month row: columns 1 to 4 are fields 1 to 4, and column 5 is field 13 for a
                    ' convertible bond. Columns 6 and 7 are fields 6 and 7. Columns 8 to 13 are
                    ' the earned, running, book, due-date, date and running field 2 cells, and
                    ' zero fields print blank.
                    KeyItem = pfunLVNewWHITEFiller(mycolB)

                    With KeyItem

                        If CDec(arStr(1)) <> 0 Then
                            .SubItems.Add(arStr(1))
                        Else
                            .SubItems.Add("")
                        End If


                        If CDec(arStr(2)) <> 0 Then
                            .SubItems.Add(arStr(2))
                        Else
                            .SubItems.Add("")
                        End If

                        If CDec(arStr(3)) <> 0 Then
                            .SubItems.Add(arStr(3))
                        Else
                            .SubItems.Add("")
                        End If


                        If CDec(arStr(4)) <> 0 Then
                            .SubItems.Add(arStr(4))
                        Else
                            .SubItems.Add("")
                        End If


                        ' Field 5 is replaced by field 13 in the array, so dH, dR and the column F
                        ' total below sum field 13, while dParDue was taken from the original
                        ' field 5 earlier in the row.
                        arStr(5) = arStr(13)
                        If bDoingAConvertibleBond Then
                            If CDec(arStr(5)) <> 0 Then
                                .SubItems.Add(arStr(5))
                            Else
                                .SubItems.Add("")
                            End If

                        Else
                            sConvertibleValue = ""
                            .SubItems.Add(sConvertibleValue)
                        End If

                        If bmVALREREL72DoingStraightLine Then

                            KeyItem.SubItems(4).Text = ""
                            KeyItem.SubItems(5).Text = ""

                        End If


                        If CDec(arStr(6)) <> 0 Then
                            .SubItems.Add(arStr(6))
                        Else
                            .SubItems.Add("")
                        End If

                        If CDec(arStr(7)) <> 0 Then
                            .SubItems.Add(arStr(7))
                        Else
                            .SubItems.Add("")
                        End If


                        .SubItems.Add(sCell_3_J_Earned)
                        .SubItems.Add(sCell_2_All)
                        .SubItems.Add(sCell_4_Book)
                        .SubItems.Add(sCell_5_Principal)
                        .SubItems.Add(ShowAnyDate(sColJPaymentDate))
                        .SubItems.Add(sCell_6_Amortized)


                        ' Interest Due for the cash reconciliation. With no samRecord(56) it sums
                        ' field 2 over all rows, plus samRecord(58) once on the first row.
                        ' Otherwise it is replaced on every row: by column 11 plus dCouponPaid
                        ' normally, or by running column 9 in sale handling. The last row's value
                        ' is what remains.
                        Try
                            If samRecord(56) = "" Then

                                dInterestDue += CDec(arStr(2))
                                If i = 0 Then
                                    dInterestDue += CDec(samRecord(58))

                                End If
                            Else
                                If bImDoingASale = False Then

                                    dInterestDue = dArrColsBJK(3)
                                    dInterestDue += dCouponPaid

                                Else
                                    dInterestDue = dArrColsBJK(1)

                                End If

                            End If


                        Catch ex As Exception

                        End Try


                        ' After a due-date row, the running column 9 amount restarts from the
                        ' carry. A carry of 150 makes the next row start at 150 before its earned
                        ' amount is added.
                        If bPutDueDateRowHere Then
                            dArrColsBJK(1) = 0
                            dArrColsBJK(1) += dArrColsBJK(2)
                        End If


                        ' Form-level quarterly and annual balances are overwritten with fields 6
                        ' and 7 on every row. They hold the latest row's values when
                        ' psubQuarterlyTotals runs and after the loop.
                        Try
                            dQuarterlyDeferralBalance = CDbl(arStr(6))
                            dQuarterlyBookValue = CDbl(arStr(7))

                            dAnnualDeferralBalance = CDbl(arStr(6))
                            dAnnualBookValue = CDbl(arStr(7))

                        Catch ex As Exception

                        End Try

                    End With


                    ' A negative field 3 colors column 3 red and, once per fill, replaces the text
                    ' of row 2, column 3 with an explanation of the red. A positive nonzero field
                    ' 3 gets the ModColorST3 highlight.
                    Try
                        If CDbl(arStr(3)) < 0 Then
                            KeyItem.UseItemStyleForSubItems = False
                            KeyItem.SubItems(3).BackColor = ModColor.FColors.LblError.BackColor
                            If Not bIShowedAJEMessage60 Then
                                Try
                                    ListView1.Items(2).SubItems(3).Text = "(Red: Opposite of typical)"
                                Catch ex As Exception

                                End Try

                                bIShowedAJEMessage60 = True
                            End If

                        Else

                            If CDec(arStr(3)) <> 0 Then
                                KeyItem.UseItemStyleForSubItems = False
                                KeyItem.SubItems(3).BackColor = ModColorST3
                            End If
                        End If

                    Catch ex As Exception

                    End Try
                    ' With bTotalsOnly the month row is not added, but the sums below are still
                    ' updated.
                    If bTotalsOnly = False Then
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)
                    End If

                    ' Quarter and fiscal-year sums both take fields 1 to 5 here. dI and dS receive
                    ' due-date amounts elsewhere and nothing at this point.
                    dD += CDec(arStr(1))

                    dE += CDec(arStr(2))

                    dF += CDec(arStr(3))

                    dG += CDec(arStr(4))

                    dH += CDec(arStr(5))

                    dI += CDec(0)

                    dJ += CDec(arStr(1))

                    [dO] += CDec(arStr(2))

                    dP += CDec(arStr(3))

                    dQ += CDec(arStr(4))

                    dR += CDec(arStr(5))

                    dS += CDec(0)


                    mycolB = arStr(0)

                    Dim sYearSlashMonth As String = ""

                    Dim sIDColIAndTwoSpaces As String


                    ' Graph row: "1", then the year, month number and full month name with the day
                    ' count after a slash. After that come the first cell and columns 1 to 7 of
                    ' the last row in the list.
                    sYearSlashMonth = arStr(0).Substring(6, 4) & "-" & arStr(0).Substring(0, 2) & " " & modFunGetAlphaFullMonth(arStr(0))
                    sYearSlashMonth = sYearSlashMonth & "/" & arStr(8)

                    ' Reads the last row in the list, which is the month row just added unless
                    ' bTotalsOnly kept it out.
                    sIDColIAndTwoSpaces = (Me.ListView1.Items(Me.ListView1.Items.Count - 1).SubItems(0).Text)

                    sGraphData = "1" & cmChar & sYearSlashMonth _
                                          & cmChar & sIDColIAndTwoSpaces _
                                          & cmChar & "0"

                    Dim ir As Integer = 0

                    For ir = 1 To 7
                        sGraphData = sGraphData & cmChar & Me.ListView1.Items((Me.ListView1.Items.Count - 1)).SubItems(ir).Text
                    Next

                    alGraph.Add(sGraphData)

                    ' Fields 1 to 4 that are blank or not Decimal become "0", so the Double totals
                    ' below do not throw on them.
                    Dim x2 As Integer = 0
                    x2 = 1
                    Do While x2 <= 4
                        If Trim(arStr(x2)) = "" Then
                            arStr(x2) = "0"
                        Else
                            Try
                                Dim vx As Decimal = arStr(x2)
                            Catch ex As Exception
                                arStr(x2) = "0"
                            End Try

                        End If
                        x2 += 1
                    Loop

                    dTotalColB += arStr(1)

                    dTotalColC += arStr(2)

                    dTotalColD += arStr(3)

                    dTotalColE += arStr(4)

                    dTotalColF += arStr(5)

                    ' Passed to psubQuarterlyTotals as True only on the last row.
                    Dim bEndOfYear As Boolean = False

                    If i = alJ.Count - 1 Then
                        bEndOfYear = True

                    End If

                    dRecapColB = dJ
                    dRecapColC = [dO]
                    dRecapColD = dP

                    ' The recap takes the fiscal-year column D sum as premium or discount and dS
                    ' as cash interest, both captured before the possible reset below.
                    dRecapPremiumDiscount = dP
                    dRecapCashInterest = dS

                    Try
                        ' psubQuarterlyTotals receives every sum, and a True result clears the
                        ' quarter sums. Separately, a row whose month equals iEndingFiscalMonth
                        ' clears the fiscal-year sums after they were passed. With
                        ' iEndingFiscalMonth 6, the month 06 row is the last in that year's sums.
                        If psubQuarterlyTotals(bShowQuarterlyTotals, ListView1, bEndOfYear, iEndingFiscalMonth, arStr(0), dD, dE, dF, dG, dH, dI, dJ, [dO], dP, dQ, dR, dS) Then
                            dD = 0
                            dE = 0
                            dF = 0
                            dG = 0
                            dH = 0
                            dI = 0

                        End If


                        If iEndingFiscalMonth = CInt(arStr(0).Substring(0, 2)) Then
                            dJ = 0
                            [dO] = 0
                            dP = 0
                            dQ = 0
                            dR = 0
                            dS = 0
                        End If

                    Catch ex As Exception


                    End Try


                    If i = alJ.Count - 1 Then
                        ' Totals row, on the last row only. Columns 1 to 5 are the B to F totals
                        ' (F only for a convertible bond), and column 11 is the column J total.
                        ' All fourteen cells take ModColorST2, and column 3 turns red when the
                        ' column D total is negative.
                        KeyItem = pfunLVNewWHITEFiller("Totals: Days " & Format(dMonthsBlackDays, "#"))
                        KeyItem.UseItemStyleForSubItems = False
                        With KeyItem

                            .SubItems.Add(Format(dTotalColB, "#,##0.00"))
                            .SubItems.Add(Format(dTotalColC, "#,##0.00"))
                            .SubItems.Add(Format(dTotalColD, "#,##0.00"))
                            .SubItems.Add(Format(dTotalColE, "#,##0.00"))

                            If bDoingAConvertibleBond Then
                                sConvertibleValue = Format(dTotalColF, "#,##0.00")
                            Else
                                sConvertibleValue = ""
                            End If
                            .SubItems.Add(sConvertibleValue)

                            If bmVALREREL72DoingStraightLine Then

                                KeyItem.SubItems(4).Text = ""
                                KeyItem.SubItems(5).Text = ""

                            End If


                            .SubItems.Add(Format(" ", ""))
                            .SubItems.Add(Format(" ", ""))
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add(Format(dTotalColJAccruedInterest, "#,##0.00"))
                            .SubItems.Add("")
                            .SubItems.Add("")


                        End With

                        Dim item As Integer = 0

                        For item = 0 To 13

                            KeyItem.SubItems(item).BackColor = ModColorST2

                        Next

                        Try
                            If dTotalColD < 0 Then
                                KeyItem.SubItems(3).BackColor = ModColor.FColors.LblError.BackColor
                            End If
                        Catch ex As Exception

                        End Try

                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)


                        ' Shows samRecord(45) as entered, in column 2, when the purchased interest
                        ' read at the start is nonzero.
                        If dPurchasedInterest <> 0 Then

                            KeyItem = pfunLVNewWHITEFiller("Purchased Interest:")
                            With KeyItem

                                .SubItems.Add("")
                                .SubItems.Add(samRecord(45))
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)


                        End If

                        ' Field 12 of the last row becomes sFirstDaysInterestPaymentDate when that
                        ' field exists.
                        Try
                            If UBound(arStr) > 11 Then
                                sFirstDaysInterestPaymentDate = ShowAnyDate(arStr(12))
                            End If
                        Catch ex As Exception
                            sFirstDaysInterestPaymentDate = ""

                        End Try

                        ' Ends the loop on the last row, which is the appended closing row when
                        ' one was added.
                        Exit For

                    End If

                Catch ex As Exception
                    alGraph = New System.Collections.ArrayList()
                    LabelF6.Visible = False
                End Try

            Next

            ' Report fills add recap rows after the schedule. Converting samRecord(47) comes
            ' first, so a nonnumeric value there skips every recap row through the outer empty
            ' Catch. With bmCostBasisAccounting set, no recap rows are added.
            If bIWasCalledByReports Then

                Try

                    Dim sAccrualTerminationDate As String = ""

                    Dim bThereIsATerminationOnLoss As Boolean = False

                    Dim iStop As Integer = 0
                    Dim dSaleYearValue As Double = CDbl(samRecord(47))

                    If iStop = 0 Then

                        If Not bmCostBasisAccounting Then

                            ' A nonzero samRecord(36) adds the sale rows. First comes a label row
                            ' showing samRecord(36), labeled "Net Sale: …" when samRecord(46) is
                            ' nonzero. Then "Totals + Net Sale" adds samRecord(36) to the column B
                            ' total, e.g. 300.00 + 1,200.00 = 1,500.00. The label is also kept in
                            ' sComparedTo for the RECAP part.
                            If cBFirstDaysInterest <> 0 Then

                                Dim sEName As String = "+ GainOnSale"


                                If CDbl(samRecord(46)) <> 0 AndAlso CDbl(samRecord(46)) <> 0 Then
                                    sEName = "Net Sale: " & samRecord(46) & " -Col H"
                                End If

                                sComparedTo = sEName

                                KeyItem = pfunLVNewWHITEFiller(sEName)

                                KeyItem.UseItemStyleForSubItems = False

                                With KeyItem
                                    .SubItems.Add(samRecord(36))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With

                                KeyItem.SubItems(0).BackColor = ModColorST2
                                KeyItem.SubItems(1).BackColor = ModColorST2

                                KeyItem.SubItems(2).BackColor = ModColorST2

                                KeyItem.SubItems(3).BackColor = ModColorST2
                                KeyItem.SubItems(4).BackColor = ModColorST2

                                KeyItem.SubItems(5).BackColor = ModColorST2
                                KeyItem.SubItems(6).BackColor = ModColorST2
                                KeyItem.SubItems(7).BackColor = ModColorST2


                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)


                                KeyItem = pfunLVNewWHITEFiller("Totals + Net Sale")
                                KeyItem.UseItemStyleForSubItems = False


                                With KeyItem
                                    .SubItems.Add(Format(cBFirstDaysInterest + dTotalColB, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With

                                KeyItem.SubItems(0).BackColor = ModColorST2
                                KeyItem.SubItems(1).BackColor = ModColorST2
                                KeyItem.SubItems(2).BackColor = ModColorST2

                                KeyItem.SubItems(3).BackColor = ModColorST2
                                KeyItem.SubItems(4).BackColor = ModColorST2

                                KeyItem.SubItems(5).BackColor = ModColorST2
                                KeyItem.SubItems(6).BackColor = ModColorST2
                                KeyItem.SubItems(7).BackColor = ModColorST2


                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)


                            End If


                            ' Par reduction rows appear only when accelerated recognition was
                            ' recorded. The call reduction row follows when its total is nonzero,
                            ' shown without sign.
                            If dTotalAcceleratedRecognition <> 0 Then

                                KeyItem = pfunLVNewWHITEFiller("Due to Par reductions:")
                                With KeyItem

                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)


                                KeyItem = pfunLVNewWHITEFiller("   Accelerated Recognition")
                                With KeyItem

                                    .SubItems.Add(Format(dTotalAcceleratedRecognition, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)

                                If dTotalCallReduction <> 0 Then
                                    If dTotalCallReduction < 0 Then
                                        dTotalCallReduction = dTotalCallReduction * -1
                                    End If

                                    KeyItem = pfunLVNewWHITEFiller("   Call Reduction(s)")
                                    With KeyItem

                                        .SubItems.Add(Format(dTotalCallReduction, "#,##0.00"))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")

                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)


                                End If


                            End If

                            ' The year recap is titled with the year from the last row's date. It
                            ' lists the fiscal-year copies of columns C, D and B, then the sale
                            ' amount and column B plus the sale when samRecord(36) is nonzero.
                            If cBFirstDaysInterest <> 0 Or bThereIsATerminationOnLoss Then


                                Dim sKeyItemText As String = "     Year to date Recap"


                                Try
                                    sKeyItemText = "Recap for " & sRowDate.Substring(6, 4)

                                    If bThereIsATerminationOnLoss Then

                                        sKeyItemText = "Accrual Basis Recap for " & sRowDate.Substring(6, 4) & sAccrualTerminationDate

                                    End If


                                Catch ex As Exception

                                End Try

                                ' Recap rows are plain ListViewItems rather than
                                ' pfunLVNewWHITEFiller rows. Only the title cell is colored
                                ' ModColorST5.
                                KeyItem = New System.Windows.Forms.ListViewItem(sKeyItemText)
                                KeyItem.UseItemStyleForSubItems = False
                                KeyItem.SubItems(0).BackColor = ModColorST5

                                With KeyItem

                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With

                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)

                                KeyItem = New System.Windows.Forms.ListViewItem("Column C Monthly Earned Interest")
                                With KeyItem
                                    .SubItems.Add(Format(dRecapColC, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With

                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)


                                KeyItem = New System.Windows.Forms.ListViewItem("Column D Recognition")
                                With KeyItem
                                    .SubItems.Add(Format(dRecapColD, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                End With


                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)


                                ' The third recap row takes its label from the header text of
                                ' column 1 rather than from a fixed letter.
                                KeyItem = New System.Windows.Forms.ListViewItem("Column " & ListView1.Columns(1).Text)
                                With KeyItem
                                    .SubItems.Add(Format(dRecapColB, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With

                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)

                                If cBFirstDaysInterest <> 0 Then

                                    Dim sSaleName As String = "+ GainOnSale"

                                    If CDbl(samRecord(46)) <> 0 Then
                                        sSaleName = "Net Sale: " & samRecord(46) & " -Col H"
                                    End If

                                    sComparedTo = sSaleName

                                    KeyItem = New System.Windows.Forms.ListViewItem(sSaleName)
                                    With KeyItem
                                        .SubItems.Add(samRecord(36))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With

                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)

                                    KeyItem = New System.Windows.Forms.ListViewItem("Column B + Net Sale")
                                    With KeyItem

                                        ' Column B plus sale adds samRecord(36) to the fiscal-year
                                        ' column B copy, not to the whole-schedule total used in
                                        ' "Totals + Net Sale".
                                        .SubItems.Add(Format(dRecapColB + CDec(samRecord(36)), "#,##0.00"))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")

                                    End With

                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)

                                End If

                            End If

                        End If

                    Else

                        Dim sRecap As String = "Recap"
                        Try
                            sRecap = sRecap & " for " & saFName(47).Substring(9, 4)
                        Catch ex As Exception

                        End Try

                    End If

                Catch

                End Try

            End If

            sIncome = ShowAnyDate(samRecord(3)) & " to " & ShowAnyDate(samRecord(22))

            KeyItem = New System.Windows.Forms.ListViewItem(sIncome)
            With KeyItem
                .SubItems.Add("") : .SubItems.Add("") : .SubItems.Add("") : .SubItems.Add("")
                .SubItems.Add("") : .SubItems.Add("") : .SubItems.Add("")
            End With

            iXPos = 0

            ' Bond values block of 14 rows. Column 0 holds each form label with its entry, columns
            ' 1 to 9 are blank, and columns 10 and 11 hold the cash reconciliation and RECAP
            ' labels and values. Two blank cells end each row.
            For iXPos = 0 To 13

                Select Case iXPos

                    Case 0

                        KeyItem = New System.Windows.Forms.ListViewItem("BOND VALUES")

                    Case 1

                        KeyItem = New System.Windows.Forms.ListViewItem(Trim(LabelPrincipal.Text) & ": " & Trim(TboxPrincipal.Text))

                    Case 2

                        KeyItem = New System.Windows.Forms.ListViewItem(Trim(LabelRate.Text) & ": " & Trim(TboxRate.Text))

                    Case 3

                        KeyItem = New System.Windows.Forms.ListViewItem(Trim(LabelPayment.Text) & ": " & Trim(TboxPayment.Text))

                    Case 4

                        KeyItem = New System.Windows.Forms.ListViewItem(Trim(LabelTerm.Text) & ": " & Trim(TboxTerm.Text))

                    Case 5

                        KeyItem = New System.Windows.Forms.ListViewItem(Trim(LabelIncome.Text) & ": " & Trim(TboxIncome.Text))

                    Case 6

                        KeyItem = New System.Windows.Forms.ListViewItem(Trim(LblNewCallDate.Text) & ": " & Trim(TboxNewCallDate.Text))

                    Case 7

                        KeyItem = New System.Windows.Forms.ListViewItem(Trim(LblNewCallPrice.Text) & ": " & Trim(TboxNewCallPrice.Text))

                    Case 8

                        KeyItem = New System.Windows.Forms.ListViewItem(Trim(LabelConvertibleDate.Text) & ": " & Trim(TBoxConvertibleDate.Text))

                    Case 9

                        KeyItem = New System.Windows.Forms.ListViewItem(Trim(LabelConvertibleRate.Text) & ": " & Trim(TBoxConvertibleRate.Text))

                    Case 10

                        KeyItem = New System.Windows.Forms.ListViewItem(Trim(LabelCallDate.Text) & ": " & Trim(TBoxCallDate.Text))

                    Case 11

                        KeyItem = New System.Windows.Forms.ListViewItem(Trim(LabelAnyDueDate.Text) & ": " & Trim(TBoxAnyDueDate.Text))

                    Case 12

                        KeyItem = New System.Windows.Forms.ListViewItem(Trim(LabelPaymentsPerYear.Text) & ": " & Trim(CBPaymentsPerYear.Text))

                    Case 13

                        KeyItem = New System.Windows.Forms.ListViewItem(Trim(LabelPurchasedInterest.Text) & ": " & Trim(TBoxPurchasedInterest.Text))


                End Select
                With KeyItem
                    .SubItems.Add("") : .SubItems.Add("") : .SubItems.Add("")
                    .SubItems.Add("") : .SubItems.Add("") : .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("") : .SubItems.Add("")


                    Select Case iXPos

                        Case 0

                            .SubItems.Add("CASH RECON")
                            .SubItems.Add(sConvertibleDate)

                        Case 1

                            .SubItems.Add("Par Due:")
                            .SubItems.Add(Format(dParDue, "#,##0.00"))

                        Case 2
                            .SubItems.Add("Interest Due:")
                            .SubItems.Add(Format(dInterestDue, "#,##0.00"))


                        ' Total Due is par plus interest. With a nonzero dGainOnSale it becomes
                        ' Subtotal Due, and the next two rows add the gain and the full total,
                        ' e.g. 10,000.00 + 250.00 + 40.00 = 10,290.00.
                        Case 3

                            If dGainOnSale = 0 Then
                                .SubItems.Add("Total Due:")
                            Else
                                .SubItems.Add("Subtotal Due:")
                            End If

                            .SubItems.Add(Format(dParDue + dInterestDue, "#,##0.00"))


                        Case 4

                            If dGainOnSale = 0 Then
                                .SubItems.Add("")
                                .SubItems.Add("")

                            Else

                                .SubItems.Add("Gain or -Loss on sale")
                                .SubItems.Add(Format(dGainOnSale, "#,##0.00"))
                            End If


                        Case 5

                            If dGainOnSale = 0 Then
                                .SubItems.Add("")
                                .SubItems.Add("")

                            Else

                                .SubItems.Add("Total due:")
                                .SubItems.Add(Format(dParDue + dInterestDue + dGainOnSale, "#,##0.00"))

                            End If

                        Case 6

                            .SubItems.Add("")
                            .SubItems.Add("")

                        Case 7

                            .SubItems.Add("RECAP")
                            .SubItems.Add("")

                        Case 8

                            .SubItems.Add("Cash Interest")
                            .SubItems.Add(Format(dRecapCashInterest, "#,##0.00"))

                        Case 9

                            ' A premium (samRecord(5) above samRecord(4)) negates the column D
                            ' figure here, and Recap Total adds that signed value. This row must
                            ' therefore come before Recap Total. Cash 1,000.00 with 50.00 gives
                            ' 950.00 for a premium and 1,050.00 for a discount, before
                            ' samRecord(36) is added.
                            If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then

                                .SubItems.Add("minus Premium")

                                dRecapPremiumDiscount *= -1

                            Else
                                .SubItems.Add("plus Discount")
                            End If
                            .SubItems.Add(Format(dRecapPremiumDiscount, "#,##0.00"))


                        Case 10

                            ' Shows sComparedTo and samRecord(36) only when samRecord(36) is
                            ' nonzero. sComparedTo stays empty unless a report fill set it.
                            If CDbl(samRecord(36)) <> 0 Then
                                .SubItems.Add(sComparedTo)
                                .SubItems.Add(samRecord(36))

                            Else
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End If

                        Case 11
                            .SubItems.Add("Recap Total")

                            .SubItems.Add(Format(dRecapCashInterest + dRecapPremiumDiscount + CDbl(samRecord(36)), "#,##0.00"))

                        Case Else

                            .SubItems.Add("")
                            .SubItems.Add("")

                    End Select

                    .SubItems.Add("") : .SubItems.Add("")


                End With

                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)

            Next iXPos


            ' The graph totals row is added only when alGraph has more than two rows. It holds
            ' "T", "Totals", a blank and "0", then columns 1 to 5 from the last list row, and
            ' columns 6 and 7 from row 3 with "SKIPT" appended.
            If alGraph.Count > 2 Then
                sGraphData = "T" & cmChar & "Totals"
                sGraphData = sGraphData & cmChar & " "
                sGraphData = sGraphData & cmChar & "0"

                Dim iCol As Integer

                Dim sFDate As String

                For iCol = 1 To 7

                    If iCol > 5 Then

                        sFDate = Me.ListView1.Items(3).SubItems(iCol).Text & "SKIPT"

                    Else

                        sFDate = Me.ListView1.Items((Me.ListView1.Items.Count - 1)).SubItems(iCol).Text

                    End If

                    sGraphData = sGraphData & cmChar & sFDate

                Next
                alGraph.Add(sGraphData)

                ' LabelF6 is shown only when qfunIsEitherThreadAlive reports no running thread and
                ' the fill is not PAR2. Otherwise the graph data is discarded and the label
                ' hidden.
                If qfunIsEitherThreadAlive() = False Then

                    If Not bmVALRERELPar2 Then
                        LabelF6.Visible = True
                    End If

                Else
                    alGraph = New System.Collections.ArrayList()
                    LabelF6.Visible = False

                End If

            End If

        Else

            ' The error message has smFeed removed so it fits one cell. It is shown in red in
            ' column 0 in place of the schedule.
            smRecalculatingCostBasisEIRerrormessage = smRecalculatingCostBasisEIRerrormessage.Replace(smFeed, "")

            KeyItem = New System.Windows.Forms.ListViewItem(smRecalculatingCostBasisEIRerrormessage)

            With KeyItem

                .UseItemStyleForSubItems = False

                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")



                .SubItems(0).BackColor = ModColor.FColors.LblError.BackColor

            End With

            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, KeyItem)

        End If

        ' Closes the update bracket opened before the first row, so the list redraws once with
        ' every added row, then clears the status text.
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)


        qsubDoing(False, "")


        ModListView.psubListViewSetHorizontalBar(ListView1, LBar2)

        ' Clearing this flag limits its effect on the convertible-date row to the fill just
        ' finished.
        bmKillConvertibleDateMessageOnSchedule = False

        ModForm.qsubMoveCursor(alMoveCursorArray)


        ' The F2 and F3 labels and menus, File Open and File Copy are enabled at the end of every
        ' fill that reaches this point, on both the schedule and the error paths.
        LabelF2.Visible = True
        LabelF3.Visible = True
        mMenuF2.Enabled = True
        mMenuF3.Enabled = True
        menuFileOpen.Enabled = True
        menuFileCopy.Enabled = True

        Cursor = Cursors.Default
    End Sub



#End Region

#End Region


End Class
