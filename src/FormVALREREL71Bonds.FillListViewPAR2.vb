' Builds the bond schedule in ListView1. It sets display flags from samRecord, writes a header
' row, and asks modfunFASBConvertibleBondPaymentStream for one delimited line per period. Each
' line becomes a detail row, preceded by any rate-change, paydown, increase-to-par, coupon-payment
' and KNOWN-event rows. Per-period amounts move through the adSchedNumbers slots. Running totals
' feed psubQuarterlyTotals, a closing totals row, a report-only recap block and a fixed CASH RECON
' / RECAP grid. alGraph is rebuilt alongside it as a header line, one line per period copied from
' the last row added, and a closing totals line. The method reads and writes the shared samRecord
' array, and on normal completion it restores the cursor, F-key labels and menus.
Partial Public Class FormVALREREL71Bonds
    Inherits MasterForm

    ''' <summary>
    ''' Date strings here are cut with Substring(0,2), Substring(3,2) and Substring(6,4), so the
    ''' code expects an MM/DD/YYYY layout where characters 3-4 are the day. A value shorter than
    ''' these cuts throws, and each throw is caught by whichever Try encloses it, so a malformed
    ''' date usually drops a row or leaves a default rather than stopping the method.
    ''' </summary>
    Private Sub psubFillListViewPAR2()
        ' Both flags are cleared first so a previous call cannot leave them set. If Substring
        ' throws on a short samRecord(56), the Try skips the rest of this block and both stay
        ' False.
        bDueDateIsTheFirst = False
        bShowColumnKasNotApplicable = False
        Try
            If samRecord(56) <> "" Then
                ' A due date whose day is "01" sets two things. It sets bDueDateIsTheFirst, which
                ' later moves the period's F residual into column C on payment periods. It also
                ' makes column K read "not the 1st" in the header.
                If samRecord(56).Substring(3, 2) = "01" Then
                    bDueDateIsTheFirst = True
                    bShowColumnKasNotApplicable = True
                End If
            End If

            ' Column K is also marked not applicable when there is no due date at all, or when
            ' samRecord(57) is "0", the same value that selects the accrual-only path further
            ' down.
            If samRecord(56) = "" Or samRecord(57) = "0" Then bShowColumnKasNotApplicable = True
        Catch ex As Exception
        End Try

        ' Cleared here and rebuilt only by the closing totals row, where it holds the fee total
        ' for convertible or bmVALRERELPar2 schedules.
        sConvertibleValue = ""
        ' Holds the date whose month marks a payment period. It starts empty, is seeded from
        ' samRecord(61) on the first period, and is reset to samRecord(61) each time a period
        ' matches it.
        Dim sAccruedInterestHeaderDate As String = ""
        Dim dDueDateAccrueD As Double = 0.0
        Try
            ' Purchased interest. It is added once to the running column D on the first period and
            ' shown in a separate "Purchased Interest:" row after the totals. A value that will
            ' not convert, such as an empty string, leaves 0.
            dDueDateAccrueD = samRecord(45)
        Catch ex As Exception
            dDueDateAccrueD = 0.0
        End Try

        ' Paired with the reset to Cursors.Default at the very end of the method.
        Me.Cursor = Cursors.WaitCursor

        ' Paired with ModInvokeListViewEndUpdate near the end. Every row added between the two
        ' calls is painted once, when updates resume.
        ModInvokeListViewBeginUpdate(ListView1)

        ' Paired with qsubDoing(False, "") after EndUpdate.
        qsubDoing(True, "Calculating")
        ' Lets the "Changing to:" row appear at most once per call, even when several periods meet
        ' its conditions.
        Dim bIShowedResetEIRMessage As Boolean = False

        bDoingAConvertibleBond = False
        ' A non-empty samRecord(37) marks a convertible bond. Its value is the conversion date,
        ' compared month by month against each period's date to place the "To Convertible" row.
        If samRecord(37) <> "" Then
            bDoingAConvertibleBond = True
            ' Under straight-line mode the narrow-column-F notice is treated as already shown.
            If bmVALREREL72DoingStraightLine = True Then
                bIShowedColumnFNarrowWidthMessage = True
            End If

            If bIShowedColumnFNarrowWidthMessage = False Then
                Dim iTempColumnFwidth As Integer = 0
                iTempColumnFwidth = ListView1.Columns.Item(5).Width
            End If
        End If

        ' Column headers must be set before the graph header reads rows 0-1 (or 1-2), and before
        ' the EIR check reads Columns(7).Text for "H=Par+G" or "H=Par-G".
        psubSetLV1ColumnNames()

        ' Ensures the "(Red: Opposite of typical)" note is written into row 2 only once, on the
        ' first period with a negative column 3 value.
        Dim bIClearedTypicalParRecapString As Boolean = False
        Dim i As Integer = 0

        'graph section
        alGraph = New ArrayList

        ' Graph lines are cmChar-delimited strings. The first field is "C" for the column header
        ' line, "1" for each period line and "T" for the totals line.
        Dim sGraphLine As String = ""

        Dim iStartGraphRow As Integer = 0

        ' In report mode the header rows sit one row lower, so the graph header reads rows 1 and 2
        ' instead of 0 and 1.
        If bIWasCalledByReports = True Then iStartGraphRow = 1

        ' The header line takes the first cell of the second header row, then the fixed labels
        ' "Desc", "Count" and "Net". Both header rows must already exist, or Item() throws outside
        ' any Try.
        sGraphLine = "C" & cmChar & ListView1.Items.Item(iStartGraphRow + 1).SubItems(0).Text & cmChar & "Desc" & cmChar & "Count"

        sGraphLine = sGraphLine & cmChar & "Net"

        ' For columns 2 to 7 the two header rows are joined with a space, so this header line ends
        ' with six combined labels, for 11 fields in all.
        For i = 2 To 7
            sGraphLine = sGraphLine & cmChar & ListView1.Items.Item(iStartGraphRow).SubItems(i).Text
            sGraphLine = sGraphLine & " " & ListView1.Items.Item(iStartGraphRow + 1).SubItems(i).Text
        Next

        alGraph.Add(sGraphLine)

        imGraphInputLV2Highlight = 5

        Dim sStartingPrincipal As String = "(" & Format(dprincipal + dexpense - dincome, "#,##0.00") & ")"

        Dim sBegginingPrincipal As String = " "

        ' Outside report mode the rate key prefix is blanked. The KNOWN rate and paydown lookups
        ' then search for keys that are just smdot followed by YYYYMM.
        If bIWasCalledByReports = False Then samRecord(30) = ""

        Dim lviWHITEFillerItem As ListViewItem
        lviWHITEFillerItem = pfunLVNewWHITEFiller("")

        Dim sCallGain As String = ""
        Dim bColorCellC As Boolean = False

        Dim slistviewItemColumnFDesc As String = ""

        ' A non-blank samRecord(43) means a call is present. The header's first cell then shows
        ' the call amount next to par instead of par alone.
        If Trim(samRecord(43)) <> "" Then

            ' samRecord(44) acts as a percentage of principal. With 102 and a principal of
            ' 100,000.00, the gain is 102,000.00 - 100,000.00 = 2,000.00, shown as "CallGain:
            ' 2,000.00". At exactly 100 there is no gain, so "Call: " with the principal is shown
            ' instead.
            If samRecord(44) <> 100 Then
                Try
                    Dim dPremiumDiscount As Double = (samRecord(44) / 100 * dprincipal) - dprincipal
                    sCallGain = "CallGain: " & Format$(dPremiumDiscount, "#,##0.00")
                    ' Marks header cell 0 for the ST3 highlight once a call gain has been
                    ' formatted.
                    bColorCellC = True
                    If CDbl(samRecord(29)) >= CDbl(samRecord(2)) Then dPremiumDiscount = dPremiumDiscount - samRecord(5)
                    If CDbl(samRecord(29)) < CDbl(samRecord(2)) Then dPremiumDiscount = dPremiumDiscount + samRecord(4)
                    If dPremiumDiscount <> 0.0 Then slistviewItemColumnFDesc = ""

                Catch ex As Exception
                    ' If conversion fails before the label is built, the header text starts with
                    ' just "  Par: ". If the failure comes after bColorCellC was set, the cell is
                    ' still highlighted.
                    sCallGain = ""
                End Try
            Else
                sCallGain = "Call: " & Format$(dprincipal, "#,##0.00")
            End If
            ' Produces, for example, "CallGain: 2,000.00  Par: 100,000.00", which becomes the
            ' first cell of the header row.
            sBegginingPrincipal = sCallGain & "  Par: " & Format$(dprincipal, "#,##0.00")
        Else
            sBegginingPrincipal = "Par: " & Format$(dprincipal, "#,##0.00")
        End If
        ' This header row sits directly under the column header rows. Row 2, which the
        ' negative-discount note overwrites later, is counted from the top of the list.
        lviWHITEFillerItem = pfunLVNewWHITEFiller(sBegginingPrincipal)

        With lviWHITEFillerItem
            ' Header subitem layout: 1 "equals NET", 2 blank, 3 column F description, 4 and 5
            ' blank, 6 par, 7 deferral, 8 book value, 9 note rate, 10 EIR, 11 samRecord(39) rate,
            ' then the accrual mode, purpose, column K note and the K, L and M captions.
            .SubItems.Add("equals NET")
            'colC
            .SubItems.Add("")

            .SubItems.Add(slistviewItemColumnFDesc)

            .SubItems.Add("")
            .SubItems.Add("")
            'ParDL
            .SubItems.Add(Format(dprincipal, "#,##0.00"))
            'dlpar

            .SubItems.Add(Format(ddeferral, "#,##0.00"))
            'dldef
            .SubItems.Add(Format(dadjustedprincipal, "#,##0.00"))
            'book value
            .SubItems.Add(Format(dnoterate, "#.00000") & "%")
            'rate
            .SubItems.Add(Format(Format(dEIR, "#.00000") & "%", ""))
            'EIRrestate

            .SubItems.Add(Format(samRecord(39) & "%", ""))
            'const rate
            If samRecord(57) = "0" Then
                ' samRecord(57) of "0" is the accrual-only marker used throughout. Here it labels
                ' the mode column.
                .SubItems.Add("Accrue only")
            Else
                .SubItems.Add("earned interest")
            End If

            'purpose
            .SubItems.Add("")

            If bShowColumnKasNotApplicable = True Then
                .SubItems.Add("not the 1st")

            Else
                .SubItems.Add("next month J")
            End If

            .SubItems.Add("payment ")
            'colK
            .SubItems.Add("date")
            'colL
            .SubItems.Add("interest")
            'colM

            If bmVALREREL72DoingStraightLine = True Then
                ' Straight-line mode overwrites subitems 3 to 5, which were already added above,
                ' so the indexes exist when this runs.
                lviWHITEFillerItem.SubItems.Item(3).Text = "Straight Line"
                lviWHITEFillerItem.SubItems.Item(4).Text = "info"
                lviWHITEFillerItem.SubItems.Item(5).Text = "info"

            End If

        End With

        ' Without this, WinForms draws every cell with the item's own style and ignores the
        ' per-cell BackColor set next. The same setting comes before every per-cell color below.
        lviWHITEFillerItem.UseItemStyleForSubItems = False
        If bColorCellC = True Then lviWHITEFillerItem.SubItems.Item(0).BackColor = ModColorST3

        ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

        ' Accumulates the accelerated recognition (detail field 4) of every paydown. It drives the
        ' report-only "Due to Par reductions:" block.
        Dim dColumnD As Double = 0.0
        ' Accumulates paydown detail field 5. It is shown as an absolute value in the "Call
        ' Reduction(s)" row.
        Dim dColumnF As Double = 0.0
        ' The dTotal* set covers the whole schedule and feeds the closing totals row. Unlike the
        ' Accum and Year sets below, it is never reset.
        Dim dTotalPar As Double = 0.0
        Dim dTotalCost As Double = 0.0
        Dim dTotalDisc As Double = 0.0
        Dim dTotalPrevInt As Double = 0.0
        Dim dTotalFee As Double = 0.0
        ' Summed gross interest for the totals row. The accrual-only and no-due-date paths zero it
        ' on every period, so those schedules show 0.00 there.
        Dim dTotalGrossInterest As Double = 0.0

        ' Per-period working slots. Slot 0 is column C for the period and slot 1 a running column
        ' D that carries across periods. Slot 2 is the F residual left after a payment and slot 3
        ' column G, the amount recognized on a payment period. Slot 5 is a cumulative column E.
        ' Slots 4 and 6 are not touched here.
        Dim adSchedNumbers As Double() = New Double(6) {}

        Dim alSchedEarnInt As New ArrayList

        Dim bOnlyAccreteAPortion As Boolean = False
        Dim DateOfScheduleTermination As String = ""

        Dim sTillDate As String = ""
        sTillDate = Trim(samRecord(31))

        ' Accum totals are zeroed whenever psubQuarterlyTotals returns True. Year totals are
        ' zeroed when a period's month equals iEndingFiscalMonth.
        Dim dTotalAccumPar As Decimal = 0
        Dim dTotalAccumCost As Decimal = 0
        Dim dTotalAccumDisc As Decimal = 0
        Dim dTotalAccumPrevInt As Decimal = 0
        Dim dTotalAccumFee As Decimal = 0
        Dim dTotalIncome As Decimal = 0
        Dim dYearPar As Decimal = 0
        Dim dYearCost As Decimal = 0
        Dim dYearDisc As Decimal = 0
        Dim dYearPrevInt As Decimal = 0
        Dim dYearFee As Decimal = 0
        Dim dYearIncome As Decimal = 0
        ' Recap values are copied from the year totals each period before the fiscal-year reset,
        ' so after the loop they hold the year to date through the final period.
        Dim dRecapPar As Decimal = 0
        Dim dRecapInterest As Decimal = 0
        Dim dRecapRecognition As Decimal = 0

        Dim bDoingAnAccrualOnlyBond As Boolean = False

        ' A due date combined with samRecord(57) = "0" selects the accrual-only path. Columns F
        ' and G are then zeroed and C comes from detail field 17.
        If samRecord(56) <> "" Then
            If samRecord(57) = "0" Then bDoingAnAccrualOnlyBond = True
        End If

        ' Cleared so that any message found after the stream call came from this call. A non-blank
        ' message replaces the whole schedule with a single red row.
        smRecalculatingCostBasisEIRerrormessage = ""

        If bDoingAnAccrualOnlyBond = False Then
            ' Returns one cmChar-delimited line per period. Field 0 is the date and field 8 the
            ' day count. Fields 14, 16 and 19 hold backslash-delimited paydown, rate-reset and
            ' increase-to-par details, and field 20 is the note rate.
            alSchedEarnInt = modfunFASBConvertibleBondPaymentStream(bOnlyAccreteAPortion, "", sTillDate)
        Else
            '''''''''''''''
            bmCalculatingBondInterestAccrual = True
            '''''''''''''''

            alSchedEarnInt = modfunFASBConvertibleBondPaymentStream(bOnlyAccreteAPortion, "", sTillDate)

            '''''''''''''''
            bmCalculatingBondInterestAccrual = False
            '''''''''''''''
        End If

        ' When no till date is given, a zero line may be appended. It repeats the last period's
        ' layout with every amount zeroed and is dated on the maturity or call date.
        Try
            If alSchedEarnInt.Count > 0 Then
                If samRecord(31) = "" Then
                    Dim bAddZeroLine As Boolean = False
                    Dim sDateToAddToZeroesLine As String = ""
                    ' A samRecord(22) date falling on the 1st gets a zero row at that date.
                    If samRecord(22).Substring(3, 2) = "01" Then
                        bAddZeroLine = True
                        sDateToAddToZeroesLine = samRecord(22)
                    End If

                    ' A call date replaces the samRecord(22) decision entirely. The zero row comes
                    ' back only if the call date is also on the 1st and
                    ' bmACalledCallableBondRequiresASaleDate is False.
                    If samRecord(43) <> "" Then
                        bAddZeroLine = False

                        If samRecord(43).Substring(3, 2) = "01" Then

                            If bmACalledCallableBondRequiresASaleDate = False Then
                                bAddZeroLine = True

                                sDateToAddToZeroesLine = samRecord(43)
                            End If

                        End If
                    End If

                    ' In report mode, a non-empty samRecord(59) together with a samRecord(60)
                    ' starting with "P" suppresses the zero row.
                    If bIWasCalledByReports = True Then
                        If samRecord(59) <> "" Then
                            If samRecord(60).Substring(0, 1) = "P" Then bAddZeroLine = False
                        End If
                    End If

                    If bAddZeroLine = True Then
                        ' Copies the last stream line so the zero row has the same field count.
                        ' This keeps later index checks such as UBound > 18 behaving the same.
                        Dim sArray() As String = Split(alSchedEarnInt.Item(alSchedEarnInt.Count - 1), cmChar)

                        sArray(0) = sDateToAddToZeroesLine
                        Dim k As Integer = 0
                        For k = 1 To UBound(sArray)
                            Select Case k
                                ' Blanking fields 14, 16 and 19 means the zero row produces no
                                ' paydown, rate-change or increase rows.
                                Case 14, 16, 19
                                    sArray(k) = ""
                                ' Field 8 becomes "0" so the row reads "0 days" and adds nothing
                                ' to dTotalDays. Every other field becomes "0.00", which displays
                                ' as blank.
                                Case 8, 9
                                    sArray(k) = "0"
                                Case Else
                                    sArray(k) = "0.00"
                            End Select
                        Next

                        alSchedEarnInt.Add(Join(sArray, cmChar))

                    End If

                End If
            End If

        Catch ex As Exception
        End Try

        bIShowedScheduleTerminationMessage = False

        Dim sFirstTransactionDate As String = ""

        ' dParDue keeps the last non-zero detail field 5 seen. It shows as "Par Due:" in the CASH
        ' RECON grid.
        Dim dParDue As Double = 0.0
        Dim dInterestDue As Double = 0.0
        ' Collects the amounts split off into a final "Coupon payment" row. They are added back
        ' into Interest Due on regular bonds.
        Dim dQuarterlyPurchaseIntTotals As Double = 0.0
        Dim sDueDateMDY As String = ""
        Dim dCashInterestDL As Decimal = 0
        Dim dPremiumDiscount2 As Decimal = 0
        ' Sum of paydown gains. Any non-zero value switches CASH RECON rows 3 to 5 to the
        ' subtotal, gain and total form.
        Dim dTotalGainOrLossCallSale As Decimal = 0

        ' Set when a mid-schedule coupon row is emitted. The last period uses it to decide whether
        ' to split its G amount into a separate coupon row.
        Dim sNextCouponDate As String = ""

        Dim sFASBLine As String = ""

        ' If the stream call left an error message, only the header row and the error row are added.
        If Trim(smRecalculatingCostBasisEIRerrormessage) = "" Then

            ' Sum of detail field 8. It is printed in the totals row with the "#" format, so a
            ' zero total shows as an empty count.
            Dim dTotalDays As Double = 0.0
            Dim sAccruedWords() As String = Nothing

            Dim dGainOrLossExempt As Decimal = 0

            Try
                ' A non-numeric samRecord(36) is rewritten as "0.00". The later CDbl and CDec
                ' calls on it in the recap and the CASH RECON grid then succeed.
                dGainOrLossExempt = CDec(samRecord(36))
            Catch ex As Exception
                dGainOrLossExempt = 0
                samRecord(36) = "0.00"
            End Try

            ' The state captured here is restored at the top of every period. Each period's rate
            ' calculation therefore starts from the same state, not from whatever the previous
            ' period left.
            Dim iSaveiNextFreeMem As String = modPack()

            ' Baselines for change detection. A period whose field 5 or note rate differs from the
            ' previous one gets cells 6 to 9 highlighted with ST1.
            Dim SaveNoteRate As Double = dnoterate
            Dim SavePrincipal As Double = dprincipal

            Dim iCanBeDoubleMatchingParStraightline As Integer = alSchedEarnInt.Count - 1
            ' The body is wrapped in one Try per period. A failure drops that period's rows, and
            ' the loop moves on to the next line.
            For i = 0 To iCanBeDoubleMatchingParStraightline

                Try

                    modUnpack(iSaveiNextFreeMem)

                    ' dEIR is recomputed every period from the restored state. samRecord(16) and
                    ' samRecord(34) are then overwritten with it to five decimals.
                    dEIR = modfunFASBBondCalculateRate()

                    samRecord(16) = Format(dEIR, "#0.00000")
                    samRecord(34) = samRecord(16)

                    dConstantRate = samRecord(39)

                    Dim dAccrueAmountGross As Double = 0.0
                    Dim dAccrueAmount As Double = 0.0

                    sAccruedWords = Split(alSchedEarnInt.Item(i), cmChar)

                    Dim slistViewItemColumnF As String = ""

                    Try
                        ' sDueDateMDY ends up holding the last parsed period date and is printed
                        ' beside "CASH RECON". A zero field 5 leaves dParDue unchanged.
                        sDueDateMDY = modfunGetAlphaMonthTickYear(sAccruedWords(0))
                        Dim sDueDateYYYY As String = sAccruedWords(0).Substring(6, 4)

                        If sAccruedWords(5) <> 0 Then dParDue = sAccruedWords(5)

                    Catch ex As Exception
                        Dim sTemp As String = ex.ToString
                        sTemp = sTemp
                    End Try

                    ' Overwritten every period, so after the loop this holds the date of the last
                    ' line processed. Its year titles the report recap.
                    sFirstTransactionDate = sAccruedWords(0)

                    Try
                        dTotalDays = dTotalDays + CDbl(sAccruedWords(8))
                    Catch ex As Exception
                        Dim sTemp As String = ex.ToString
                    End Try

                    ' Builds the detail row's first cell, for example "30 days, " followed by the
                    ' modfunGetAlphaMonthTickYear form of the date. CInt here is outside any inner
                    ' Try, so a non-numeric day count abandons the period through the outer catch.
                    slistViewItemColumnF = sAccruedWords(8) & " " & modfunPlural(CInt(sAccruedWords(8)), "day", "days") & ", " & modfunGetAlphaMonthTickYear(sAccruedWords(0))

                    Try
                        ' Field 1 is rebuilt from fields 2 and 3. With field 2 = 1,000.00 and
                        ' field 3 = 50.00 it becomes 950.00 when samRecord(5) exceeds
                        ' samRecord(4), and 1,050.00 otherwise.
                        If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
                            sAccruedWords(1) = Format$(CDbl(sAccruedWords(2)) - CDbl(sAccruedWords(3)), "#,##0.00")
                        Else
                            sAccruedWords(1) = Format$(CDbl(sAccruedWords(2)) + CDbl(sAccruedWords(3)), "#,##0.00")
                        End If
                    Catch ex As Exception
                        Dim sTest As String = sAccruedWords(2)
                    End Try

                    ' Only for a call below or above 100. The row announces that column H is
                    ' switching sign, using the current header text of column 7 to tell which
                    ' direction applies.
                    If bIShowedResetEIRMessage = False Then

                        If Trim(samRecord(43)) <> "" Then

                            If samRecord(44) <> 100 Then

                                Dim sListViewColumnCMSG As String = ""

                                If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then

                                    ' When samRecord(5) exceeds samRecord(4) and the book value
                                    ' (field 7) falls below field 5 while the header still says
                                    ' "H=Par+G", the row offers "H=Par-G". The block for
                                    ' samRecord(4) above samRecord(5) is the mirror case.
                                    If CDbl(sAccruedWords(7)) < CDbl(sAccruedWords(5)) Then

                                        If ListView1.Columns.Item(7).Text = "H=Par+G" Then

                                            sListViewColumnCMSG = "H=Par-G"
                                            bIShowedResetEIRMessage = True

                                        End If

                                    End If
                                End If

                                If CDbl(samRecord(4)) > CDbl(samRecord(5)) Then

                                    If CDbl(sAccruedWords(7)) > CDbl(sAccruedWords(5)) Then

                                        If ListView1.Columns.Item(7).Text = "H=Par-G" Then

                                            sListViewColumnCMSG = "H=Par+G"
                                            bIShowedResetEIRMessage = True

                                        End If

                                    End If
                                End If

                                If sListViewColumnCMSG <> "" Then

                                    lviWHITEFillerItem = pfunLVNewWHITEFiller("")
                                    With lviWHITEFillerItem
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        ' "Changing to:" goes in subitem 7 and the new label in
                                        ' subitem 8. Cells 0 to 7 are then tinted with the label
                                        ' background.
                                        .SubItems.Add("Changing to:")
                                        .SubItems.Add(sListViewColumnCMSG)

                                    End With

                                    lviWHITEFillerItem.UseItemStyleForSubItems = False
                                    Dim i_8SubItems As Integer = 0
                                    For i_8SubItems = 0 To 7

                                        lviWHITEFillerItem.SubItems.Item(i_8SubItems).BackColor = FColors.LblControl.BackColor

                                    Next

                                    ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                                End If
                            End If
                        End If
                    End If

                    ' The flag suppresses the conversion row for one call only, because it is set
                    ' back to False at the end of the method.
                    If bmKillConvertibleDateMessageOnSchedule = False Then
                        If Trim(samRecord(37)) <> "" Then
                            ' Matches on modDateYYMM, so the row appears in the period that falls
                            ' in the conversion month, whatever the day.
                            If modDateYYMM(sAccruedWords(0)) = modDateYYMM(samRecord(37)) Then
                                ' Title format: alpha month, the day without a leading zero
                                ' (Format of CDbl("05") with "#" gives "5"), the year, then " To
                                ' Convertible". Subitem 2 shows samRecord(38) as the new rate with
                                ' five decimals.
                                lviWHITEFillerItem = pfunLVNewWHITEFiller(modFunGetAlphaMonth(samRecord(37)) & " " & Format$(CDbl(samRecord(37).Substring(3, 2)), "#") & ", " & samRecord(37).Substring(6) & " To Convertible")
                                lviWHITEFillerItem.UseItemStyleForSubItems = False
                                With lviWHITEFillerItem
                                    .SubItems.Item(0).BackColor = FColors.LblControl.BackColor
                                    .SubItems.Add("Change: ")
                                    .SubItems.Item(1).BackColor = FColors.LblControl.BackColor
                                    .SubItems.Add("New " & Format$(CDbl(samRecord(38)), "#.00000") & "%")
                                    .SubItems.Item(2).BackColor = FColors.LblControl.BackColor
                                    ' A conversion on any day other than the 1st adds the
                                    ' "Interest is pro-rated" note in subitem 3.
                                    If samRecord(37).Substring(3, 2) <> "01" Then
                                        .SubItems.Add("Interest is pro-rated")
                                        .SubItems.Item(3).BackColor = FColors.LblControl.BackColor
                                    Else
                                        .SubItems.Add("")
                                    End If
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                End With
                                ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)
                            End If

                        End If
                    End If

                    Dim alActionList As New ArrayList
                    Dim sResetChangeDate As String = ""
                    Dim ssplitRateChange() As String = Nothing
                    If UBound(sAccruedWords) > 15 Then
                        ' In the rate-reset detail, part 0 starts with the date followed by a
                        ' space. Only the first space-separated token is converted with
                        ' ChangeToMDY.
                        ssplitRateChange = Split(sAccruedWords(16), "\")
                        If Trim(ssplitRateChange(0)) <> "" Then
                            Dim ssplitDateChange() As String = Nothing
                            ssplitDateChange = Split(ssplitRateChange(0), " ", , CompareMethod.Binary)
                            sResetChangeDate = ChangeToMDY(ssplitDateChange(0))

                            Dim sKnownResetDate As String = sResetChangeDate.Substring(6, 4) & sResetChangeDate.Substring(0, 2) & sResetChangeDate.Substring(3, 2) & "R"

                            alActionList.Add(sKnownResetDate)
                        End If
                    End If

                    Dim sPaydownDate As String = ""
                    Dim ssplitPaydown() As String = Nothing
                    If UBound(sAccruedWords) > 13 Then
                        ssplitPaydown = Split(sAccruedWords(14), "\")
                        If Trim(ssplitPaydown(0)) <> "" Then
                            ' In the paydown detail the event date is part 1. Part 0 only has to
                            ' be non-blank for the event to count.
                            sPaydownDate = ChangeToMDY(ssplitPaydown(1))
                            Dim sKnownPaydownDate As String = sPaydownDate.Substring(6, 4) & sPaydownDate.Substring(0, 2) & sPaydownDate.Substring(3, 2) & "P"

                            alActionList.Add(sKnownPaydownDate)
                        End If
                    End If

                    Dim sIncreaseToParDate As String = ""
                    Dim ssplitIncrease() As String = Nothing
                    If UBound(sAccruedWords) > 18 Then
                        ssplitIncrease = Split(sAccruedWords(19), "\")
                        If Trim(ssplitIncrease(0)) <> "" Then
                            ' The increase detail needs at least two parts, because its date also
                            ' sits in part 1.
                            If UBound(ssplitIncrease) > 0 Then
                                sIncreaseToParDate = ChangeToMDY(ssplitIncrease(1))
                                Dim sKnownParDate As String = sIncreaseToParDate.Substring(6, 4) & sIncreaseToParDate.Substring(0, 2) & sIncreaseToParDate.Substring(3, 2) & "I"
                                alActionList.Add(sKnownParDate)
                            End If
                        End If
                    End If

                    Dim li01 As Integer = 0
                    Dim li02 As Integer = 0

                    If alActionList.Count > 0 Then
                        ' Sorting puts events in date order. Because the letter follows the eight
                        ' date digits, events on the same day come out in I, P, R order.
                        alActionList.Sort()

                        li01 = 0
                        li02 = alActionList.Count - 1

                        For li01 = 0 To li02

                            Dim sKnownDate As String = alActionList.Item(li01)
                            ' Index 8 is the letter after the eight date digits, and it selects
                            ' which handler below runs. Each field contributes at most one key per
                            ' period.
                            Dim sLetter As String = sKnownDate.Substring(8, 1)

                            If UBound(sAccruedWords) > 15 And sLetter = "R" Then

                                Try
                                    If sAccruedWords(16) <> "" Then

                                        Dim ssplitRateResetDate() As String = Nothing

                                        ssplitRateResetDate = Split(sAccruedWords(16), "\")

                                        If Trim(ssplitRateResetDate(0)) <> "" Then
                                            ' The title is part 0 plus " Rate change", with part 4
                                            ' appended when the detail has more than four parts.
                                            lviWHITEFillerItem = pfunLVNewWHITEFiller(ssplitRateResetDate(0) & " Rate change")

                                            If UBound(ssplitRateResetDate) > 3 Then

                                                lviWHITEFillerItem.SubItems.Item(0).Text += ssplitRateResetDate(4)

                                            End If

                                            lviWHITEFillerItem.UseItemStyleForSubItems = False

                                            With lviWHITEFillerItem
                                                .SubItems.Item(0).BackColor = FColors.LblControl.BackColor
                                                .SubItems.Add("")

                                                ' A reset whose part 3 date falls on the 1st gets
                                                ' one extra blank cell. This shifts the two "% New"
                                                ' cells from subitems 8-9 to 9-10. A part 3 shorter
                                                ' than five characters throws here, and the catch
                                                ' skips the row.
                                                If ssplitRateResetDate(3).Substring(3, 2) = "01" Then
                                                    .SubItems.Add("")
                                                End If
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add(ssplitRateResetDate(1) & "% New ")
                                                .SubItems.Add(ssplitRateResetDate(2) & "% New ")

                                            End With

                                            ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)
                                        End If
                                    End If

                                Catch ex As Exception
                                    Dim sTemp As String = ex.ToString
                                    sTemp = sTemp
                                End Try

                            End If

                            If UBound(sAccruedWords) > 13 And sLetter = "P" Then

                                If Trim(sAccruedWords(14)) <> "" Then
                                    Try

                                        Dim ssplitPaydownDetail() As String

                                        ssplitPaydownDetail = Split(sAccruedWords(14), "\")

                                        Dim sDummy As String = ""
                                        sDummy = ssplitPaydownDetail(1) & "  " & ssplitPaydownDetail(0) & "   " &
                                                          "ReductionToPar:" & ssplitPaydownDetail(2) & "   " &
                                                          "NewPar:" & ssplitPaydownDetail(3) & "   " &
                                                          "AcceleratedRecognition:" & ssplitPaydownDetail(4)

                                        ' The "Inner month balances" row appears only when part 7
                                        ' is non-blank. It shows "as of:" part 6 in subitem 6 and
                                        ' parts 7 and 8 in subitems 7 and 8, with only cell 0
                                        ' tinted.
                                        If Trim(ssplitPaydownDetail(7)) <> "" Then
                                            lviWHITEFillerItem = pfunLVNewWHITEFiller("Inner month balances")

                                            lviWHITEFillerItem.UseItemStyleForSubItems = False
                                            With lviWHITEFillerItem

                                                .SubItems.Add("")
                                                .SubItems.Add("")

                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")

                                                .SubItems.Add("as of: " & ssplitPaydownDetail(6))
                                                .SubItems.Add(ssplitPaydownDetail(7))
                                                .SubItems.Add(ssplitPaydownDetail(8))

                                                Dim i_7SubItems As Integer = 0
                                                For i_7SubItems = 0 To 0
                                                    .SubItems.Item(i_7SubItems).BackColor = FColors.LblControl.BackColor
                                                Next

                                            End With

                                            ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                                        End If

                                        Dim sToDate As String = ssplitPaydownDetail(0)

                                        ' The reduction row title is part 1, part 0 and "
                                        ' Reduction", with part 15 appended when present. Subitem
                                        ' 2 shows part 9 and subitem 6 shows part 2 " Reduction To
                                        ' Par".
                                        Dim sTitle As String = ssplitPaydownDetail(1) & " " & sToDate & " Reduction"

                                        lviWHITEFillerItem = pfunLVNewWHITEFiller(sTitle)

                                        If UBound(ssplitPaydownDetail) > 14 Then

                                            lviWHITEFillerItem.SubItems.Item(0).Text += ssplitPaydownDetail(15)

                                        End If

                                        lviWHITEFillerItem.UseItemStyleForSubItems = False

                                        With lviWHITEFillerItem
                                            .SubItems.Item(0).BackColor = FColors.LblControl.BackColor
                                            .SubItems.Add("")

                                            .SubItems.Add(ssplitPaydownDetail(9))

                                            ' Part 4 is the accelerated recognition. It is shown
                                            ' only when non-zero, and part 4 is summed into
                                            ' dColumnD after the row is added.
                                            If CDbl(ssplitPaydownDetail(4)) <> 0 Then
                                                .SubItems.Add(ssplitPaydownDetail(4) & " Accelerated Recognition")

                                            Else
                                                .SubItems.Add("")

                                            End If

                                            'column D
                                            .SubItems.Add("")
                                            .SubItems.Add("")

                                            .SubItems.Add(ssplitPaydownDetail(2) & " Reduction To Par")

                                            Dim dCashInterest As Double = 0.0
                                            Dim dFeeIncome As Double = 0.0

                                            Dim dListViewGainOrLoss As Double = 0.0
                                            ' Parts 10, 11, 12 and 14 are the gross accrual, cash
                                            ' interest, fee income and gain. If any one fails to
                                            ' convert, including a missing part 14, all four are
                                            ' zeroed together.
                                            If UBound(ssplitPaydownDetail) > 12 Then
                                                Try
                                                    dAccrueAmountGross = CDbl(ssplitPaydownDetail(10))
                                                    dCashInterest = CDbl(ssplitPaydownDetail(11))
                                                    dFeeIncome = CDbl(ssplitPaydownDetail(12))
                                                    dListViewGainOrLoss = CDbl(ssplitPaydownDetail(14))

                                                Catch ex As Exception
                                                    Dim sTemp As String = ex.ToString
                                                    dAccrueAmountGross = 0.0
                                                    dCashInterest = 0.0
                                                    dFeeIncome = 0.0
                                                    dListViewGainOrLoss = 0.0

                                                End Try
                                            End If

                                            ' A non-zero gain is appended to the title as ". Gain=
                                            ' " and added to dTotalGainOrLossCallSale.
                                            If dListViewGainOrLoss <> 0 Then
                                                .SubItems.Item(0).Text += ". Gain= " & ssplitPaydownDetail(14)

                                                dTotalGainOrLossCallSale = dTotalGainOrLossCallSale + CDec(dListViewGainOrLoss)
                                            End If

                                            ' With gross 100.00, cash 20.00 and fee 5.00 the total
                                            ' is 125.00. It goes into dTotalIncome, dYearIncome
                                            ' and dTotalGrossInterest, and gross becomes 120.00
                                            ' for display and for the later reduction of column D.
                                            Dim dTotalPaydown As Double = dAccrueAmountGross + dCashInterest + dFeeIncome
                                            If dTotalPaydown > 0 Then
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                dAccrueAmountGross = dAccrueAmountGross + dCashInterest
                                                .SubItems.Add("")
                                                dTotalIncome = dTotalIncome + CDec(dTotalPaydown)
                                                dYearIncome = dYearIncome + CDec(dTotalPaydown)
                                                dTotalGrossInterest = dTotalGrossInterest + dTotalPaydown

                                                Dim bIncludePaydownInRecap As Boolean = True
                                                ' The paydown is left out of the recap only when its
                                                ' part 6 date and the current payment-period header
                                                ' date have the same modDateYYMM and the header's
                                                ' modDateYYYY is smaller.
                                                If modDateYYMM(sAccruedInterestHeaderDate) = modDateYYMM(ssplitPaydownDetail(6)) Then

                                                    If modDateYYYY(sAccruedInterestHeaderDate) < modDateYYYY(ssplitPaydownDetail(6)) Then

                                                        bIncludePaydownInRecap = False
                                                    End If
                                                End If

                                                If bIncludePaydownInRecap = False Then

                                                    .SubItems.Add("")

                                                Else

                                                    If dAccrueAmountGross <> 0.0 Then
                                                        ' An included paydown shows its gross-plus-cash
                                                        ' amount negated in subitem 10, for example -120.00.
                                                        .SubItems.Add(Format(dAccrueAmountGross * -1.0, "#,##0.00"))
                                                    Else
                                                        .SubItems.Add("")
                                                    End If

                                                End If

                                                If bIncludePaydownInRecap = False Then
                                                    If dFeeIncome <> 0 Then
                                                        ' An excluded paydown shows the negated fee instead.
                                                        ' When the header date is on the 1st, the fee
                                                        ' overwrites the last cell (subitem 10) and a blank
                                                        ' follows. Otherwise the fee lands in subitem 11.
                                                        If sAccruedInterestHeaderDate.Substring(3, 2) = "01" Then
                                                            lviWHITEFillerItem.SubItems.Item(lviWHITEFillerItem.SubItems.Count - 1).Text = Format$(dFeeIncome * -1.0, "#,##0.00")
                                                            .SubItems.Add("")
                                                        Else
                                                            .SubItems.Add(Format$(dFeeIncome * -1.0, "#,##0.00"))
                                                        End If
                                                    Else
                                                        .SubItems.Add("")
                                                    End If
                                                Else
                                                    .SubItems.Add("")
                                                End If

                                                If dTotalPaydown <> 0.0 Then
                                                    ' Subitems 12 to 14 carry the paydown total, its
                                                    ' date (part 1) and part 13 as "[Actual= ...]".
                                                    .SubItems.Add(Format(dTotalPaydown, "#,##0.00"))

                                                    .SubItems.Add(ShowAnyDate(ssplitPaydownDetail(1)))
                                                    .SubItems.Add("[Actual= " & ssplitPaydownDetail(13) & "]")

                                                Else
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                End If

                                                ' For an excluded paydown the fee becomes
                                                ' dAccrueAmount and gross is zeroed. Column D is
                                                ' then not reduced, and the period's F residual is
                                                ' reduced by the fee instead.
                                                If bIncludePaydownInRecap = False Then
                                                    dAccrueAmount = dFeeIncome
                                                    dAccrueAmountGross = 0.0
                                                End If

                                            Else
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                            End If

                                        End With

                                        ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                                        Try
                                            ' These run after the row is added. A conversion
                                            ' failure here keeps the row but leaves dColumnD and
                                            ' dColumnF without this paydown's amounts.
                                            dColumnD += CDbl(ssplitPaydownDetail(4))
                                            dColumnF = dColumnF + CDbl(ssplitPaydownDetail(5))
                                        Catch ex As Exception
                                            Dim sTemp As String = ex.ToString
                                        End Try

                                    Catch ex As Exception
                                        Dim sTemp As String = ex.ToString
                                    End Try

                                End If
                            End If

                            'Increase to Par
                            If UBound(sAccruedWords) > 18 And sLetter = "I" Then

                                If Trim(sAccruedWords(19)) <> "" Then
                                    Try

                                        Dim ssplitIncreaseDetail() As String

                                        ssplitIncreaseDetail = Split(sAccruedWords(19), "\")

                                        Dim sDummy As String = ""
                                        sDummy = ssplitIncreaseDetail(1) & "  " & ssplitIncreaseDetail(0) & "   " &
                                                          "IncreaseToPar:" & ssplitIncreaseDetail(2) & "   " &
                                                          "NewPar:" & ssplitIncreaseDetail(3) & "   " &
                                                          "AcceleratedRecognition:" & ssplitIncreaseDetail(4)

                                        ' The increase detail uses a different layout from the
                                        ' paydown. Part 5 goes in subitem 1, "as of:" part 6 in
                                        ' subitem 5, and parts 9 and 10 in subitems 6 and 7.
                                        If Trim(ssplitIncreaseDetail(9)) <> "" Then
                                            lviWHITEFillerItem = pfunLVNewWHITEFiller("Inner month balances")

                                            lviWHITEFillerItem.UseItemStyleForSubItems = False
                                            With lviWHITEFillerItem

                                                .SubItems.Add(ssplitIncreaseDetail(5))

                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")

                                                .SubItems.Add("as of: " & ssplitIncreaseDetail(6))
                                                .SubItems.Add(ssplitIncreaseDetail(9))
                                                .SubItems.Add(ssplitIncreaseDetail(10))

                                                Dim i_7SubItems As Integer = 0
                                                For i_7SubItems = 0 To 0
                                                    .SubItems.Item(i_7SubItems).BackColor = FColors.LblControl.BackColor
                                                Next
                                            End With

                                            ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                                        End If

                                        If UBound(ssplitIncreaseDetail) > 12 Then

                                            Try

                                                ' A non-blank part 13 adds a "New fee" row showing
                                                ' "NewFee:" part 13 in subitem 5, then parts 12 and
                                                ' 14.
                                                If Trim(ssplitIncreaseDetail(13)) <> "" Then

                                                    Dim sResetName As String = ssplitIncreaseDetail(0)
                                                    ' When bmBondsCanHaveCHANGES is set, "#" characters
                                                    ' are stripped from the name in part 0 before it is
                                                    ' shown.
                                                    If bmBondsCanHaveCHANGES = True Then
                                                        sResetName = ssplitIncreaseDetail(0).Replace("#", "")
                                                    End If

                                                    lviWHITEFillerItem = pfunLVNewWHITEFiller(ssplitIncreaseDetail(1) & " " & sResetName & " New fee")

                                                    lviWHITEFillerItem.UseItemStyleForSubItems = False

                                                    With lviWHITEFillerItem
                                                        .SubItems.Item(0).BackColor = FColors.LblControl.BackColor
                                                        .SubItems.Add("")
                                                        .SubItems.Add("")
                                                        .SubItems.Add("")
                                                        .SubItems.Add("")
                                                        .SubItems.Add("NewFee:" & ssplitIncreaseDetail(13))

                                                        .SubItems.Add(ssplitIncreaseDetail(12))
                                                        .SubItems.Add(ssplitIncreaseDetail(14))

                                                    End With

                                                    ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                                                End If
                                            Catch ex As Exception
                                                Dim sTemp As String = ex.ToString
                                            End Try
                                        End If

                                        'increase to par
                                        Dim sResetName2 As String = ssplitIncreaseDetail(0)
                                        If bmBondsCanHaveCHANGES = True Then
                                            sResetName2 = ssplitIncreaseDetail(0).Replace("#", "")

                                        End If

                                        ' The increase row title is part 1, the name and " to
                                        ' Par", plus part 15 when present. Subitem 2 shows part 9
                                        ' and subitem 6 shows part 2 " Increase To Par".
                                        lviWHITEFillerItem = pfunLVNewWHITEFiller(ssplitIncreaseDetail(1) & " " & sResetName2 & " to Par")

                                        If UBound(ssplitIncreaseDetail) > 14 Then

                                            lviWHITEFillerItem.SubItems.Item(0).Text += ssplitIncreaseDetail(15)

                                        End If

                                        lviWHITEFillerItem.UseItemStyleForSubItems = False

                                        With lviWHITEFillerItem
                                            .SubItems.Item(0).BackColor = FColors.LblControl.BackColor
                                            .SubItems.Add("")

                                            .SubItems.Add(ssplitIncreaseDetail(9))

                                            .SubItems.Add("")

                                            .SubItems.Add("")

                                            .SubItems.Add("")

                                            .SubItems.Add(ssplitIncreaseDetail(2) & " Increase To Par")

                                        End With

                                        ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                                    Catch ex As Exception
                                        Dim sTemp As String = ex.ToString
                                    End Try

                                End If

                            End If
                        Next
                    End If

                    ' Stays 0 except on the accrual-only path, where it is read from detail field
                    ' 17 and becomes column C.
                    Dim dListViewColumnF As Double = 0.0

                    Dim sEarnedButNotAccruedDateYYMM As String = ""

                    ' Slots 0, 2 and 3 restart each period. Slots 1 and 5 are deliberately carried
                    ' over, so D and E keep running.
                    adSchedNumbers(0) = 0.0
                    adSchedNumbers(2) = 0.0
                    adSchedNumbers(3) = 0.0

                    Dim sAccrueFromDate As String = ""
                    Dim bIAddedPeriodDiscount As Boolean = False

                    ' Compared as text, so "0" and an empty value skip this block. Any code that
                    ' sorts after "0", such as "1" or "12", enters it.
                    If samRecord(57) > "0" Then
                        ' A second state snapshot, restored at the end of this block. The accrual
                        ' helpers called here then leave no state behind for the rest of the
                        ' period.
                        Dim iSaveiNextFreeMemA As String = modPack()

                        If samRecord(57) = "0" Then
                            adSchedNumbers(0) = dListViewColumnF
                        Else

                            ' The return value becomes the accrue-from date shown on payment
                            ' periods. It is also used in the first-period check further down.
                            sEarnedButNotAccruedDateYYMM = pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(sAccruedWords(0))

                            If i = 0 Then
                                ' The first period seeds the payment-period header date from
                                ' samRecord(61).
                                sAccruedInterestHeaderDate = samRecord(61)
                            End If

                            Try
                                adSchedNumbers(0) = modfunVALREREL72GetOneMonthEarnedButNotAccruedInterest(sAccruedWords(0))
                            Catch ex As Exception
                                Dim sTemp As String = ex.ToString
                            End Try

                        End If

                        Try
                            ' A period in the same modDateYYMM month as the header date is a
                            ' payment period. It shows its accrue-from date, recognizes G and
                            ' resets the header date to samRecord(61).
                            If modDateYYMM(sAccruedWords(0)) = modDateYYMM(sAccruedInterestHeaderDate) Then
                                bIAddedPeriodDiscount = True
                                sAccrueFromDate = sEarnedButNotAccruedDateYYMM
                                sAccruedInterestHeaderDate = samRecord(61)

                            End If
                        Catch ex As Exception
                            Dim sTempMsg As String = ex.ToString
                        End Try

                        ' The last period is treated as a payment period in every case. Its column
                        ' C becomes the full field 2 amount and its residual is cleared.
                        If i = alSchedEarnInt.Count - 1 Then
                            bIAddedPeriodDiscount = True
                            sAccrueFromDate = samRecord(61)

                            adSchedNumbers(0) = sAccruedWords(2)
                            adSchedNumbers(2) = 0.0
                        End If

                        modUnpack(iSaveiNextFreeMemA)

                    End If

                    If i = 0 Then
                        ' Purchased interest enters the running column D only once, on the first
                        ' period.
                        adSchedNumbers(1) += dDueDateAccrueD
                    End If

                    adSchedNumbers(1) += adSchedNumbers(0)

                    ' A paydown's gross-plus-cash amount comes off the running D. For example, D
                    ' of 500.00 after a 120.00 paydown becomes 380.00.
                    If dAccrueAmountGross > 0.0 Then
                        adSchedNumbers(1) -= dAccrueAmountGross
                    End If

                    ' The residual is field 2 minus C. For field 2 = 500.00 and C = 300.00, dColC
                    ' is 200.00, and an excluded 5.00 fee leaves slot 2 at 195.00.
                    adSchedNumbers(2) = CDbl(sAccruedWords(2)) - adSchedNumbers(0)
                    Dim dColC As Double = adSchedNumbers(2)
                    adSchedNumbers(2) -= dAccrueAmount

                    If bIAddedPeriodDiscount = True Then
                        ' On a payment period G takes the whole running D. It is added to gross
                        ' interest only when the schedule has more than one line.
                        adSchedNumbers(3) = adSchedNumbers(1)

                        If alSchedEarnInt.Count > 1 Then dTotalGrossInterest += adSchedNumbers(3)

                        ' With the due date on the 1st, the residual moves into C. Using the
                        ' example above, C becomes 500.00 and D restarts at 200.00, and column F
                        ' shows blank.
                        If bDueDateIsTheFirst = True Then
                            adSchedNumbers(0) += dColC
                            adSchedNumbers(1) = dColC
                            dColC = 0.0
                        End If

                    End If

                    Dim bCompleteBlankRow As Boolean = False
                    ' Column E is cumulative field 2 across all periods, so it never restarts.
                    adSchedNumbers(5) += CDbl(sAccruedWords(2))

                    If i = 0 Then

                        ' A first period that already matches the accrue-from month, in a later
                        ' year than samRecord(3), is treated as a payment period. C plus purchased
                        ' interest is added to G (when there is more than one line) and to gross
                        ' interest.
                        If modDateYYMM(sEarnedButNotAccruedDateYYMM) = modDateYYMM(sAccruedWords(0)) Then
                            If modDateYYYY(sEarnedButNotAccruedDateYYMM) > modDateYYYY(samRecord(3)) Then

                                bIAddedPeriodDiscount = True
                                sAccrueFromDate = sEarnedButNotAccruedDateYYMM

                                Dim dColumnC As Double = CDbl(sAccruedWords(2))

                                If alSchedEarnInt.Count > 1 Then adSchedNumbers(3) = adSchedNumbers(3) + (adSchedNumbers(0) + dDueDateAccrueD)
                                dTotalGrossInterest += adSchedNumbers(0) + dDueDateAccrueD
                            End If

                        End If

                    End If

                    If bDoingAnAccrualOnlyBond = True Then

                        Try
                            ' Accrual-only: column C is field 17, D accumulates it, and F and G
                            ' are zeroed. Zeroing dTotalGrossInterest each period leaves the
                            ' totals row at 0.00.
                            dListViewColumnF = sAccruedWords(17)

                        Catch ex As Exception
                            Dim sTemp As String = ex.ToString
                            dListViewColumnF = 0.0
                        End Try
                        adSchedNumbers(0) = dListViewColumnF
                        adSchedNumbers(1) = adSchedNumbers(1) + dListViewColumnF

                        dColC = 0.0
                        adSchedNumbers(2) = 0.0
                        adSchedNumbers(3) = 0.0
                        dTotalGrossInterest = 0.0

                    End If

                    If samRecord(56) = "" Then
                        ' Without a due date, C is simply field 2 and D accumulates field 2. F and
                        ' G are zeroed, as on the accrual-only path.
                        adSchedNumbers(0) = CDbl(CDec(sAccruedWords(2)))
                        adSchedNumbers(1) = adSchedNumbers(1) + CDbl(CDec(sAccruedWords(2)))

                        dColC = 0.0
                        adSchedNumbers(2) = 0.0
                        adSchedNumbers(3) = 0.0
                        dTotalGrossInterest = 0.0

                    End If

                    If i = alSchedEarnInt.Count - 1 Then

                        ' On the last line the residual is dropped. A regular bond with more than
                        ' one line then shows its accumulated G in column D as well.
                        adSchedNumbers(2) = 0.0

                        If bDoingAnAccrualOnlyBond = False Then
                            If samRecord(56) <> "" Then
                                If samRecord(57) <> "0" Then

                                    If alSchedEarnInt.Count > 1 Then adSchedNumbers(1) = adSchedNumbers(3)
                                End If

                            End If

                        End If

                        ' A paid-off date, when present, replaces the last period's accrue-from
                        ' date.
                        If smVALREREL72BondWasPaidOffDate <> "" Then
                            sAccrueFromDate = smVALREREL72BondWasPaidOffDate
                        End If

                    End If

                    ' G is the recognized income for the period. Quarterly and yearly income pick
                    ' it up before the quarter and fiscal-year checks below.
                    dTotalIncome = dTotalIncome + CDec(adSchedNumbers(3))
                    dYearIncome = dYearIncome + CDec(adSchedNumbers(3))

                    ' Each displayed amount is formatted with thousand separators and two
                    ' decimals. A zero becomes an empty cell, so the check strings are "" whenever
                    ' the slot is 0.
                    Dim sColumnC_Check As String = Format$(adSchedNumbers(0), "#,##0.00")
                    If adSchedNumbers(0) = 0.0 Then sColumnC_Check = ""

                    Dim sColumnD_Check As String = Format$(adSchedNumbers(1), "#,##0.00")
                    If adSchedNumbers(1) = 0.0 Then sColumnD_Check = ""

                    Dim sColumnF_Check As String = Format$(dColC, "#,##0.00")
                    If dColC = 0.0 Then sColumnF_Check = ""

                    Dim sColumnG_Check As String = Format$(adSchedNumbers(3), "#,##0.00")
                    If adSchedNumbers(3) = 0.0 Then sColumnG_Check = ""

                    Dim sColumnE_check As String = Format$(adSchedNumbers(5), "#,##0.00")
                    If adSchedNumbers(5) = 0.0 Then sColumnE_check = ""

                    ' Only periods with a recognized G can produce a separate "Coupon payment"
                    ' row.
                    If sColumnG_Check <> "" Then
                        If i < alSchedEarnInt.Count - 1 Then
                            Try
                                ' Mid-schedule with a due date on the 1st, G moves into its own
                                ' row: amount in subitem 15, accrue-from date in subitem 16. The
                                ' detail row then shows a blank G.
                                If samRecord(56).Substring(3, 2) = "01" Then
                                    lviWHITEFillerItem = pfunLVNewWHITEFiller("Coupon payment")
                                    With lviWHITEFillerItem
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        'cost basis
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        'Outstanding princ
                                        .SubItems.Add("")
                                        'paydownDateA
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(sColumnG_Check)
                                        .SubItems.Add(ShowAnyDate(sAccrueFromDate))
                                        .SubItems.Add("")

                                    End With

                                    sColumnG_Check = ""

                                    Dim iterm02 As Integer = CInt(samRecord(57))

                                    ' The next coupon date is the accrue-from date advanced by
                                    ' samRecord(57) through modAddTime. The accrue-from date is
                                    ' then blanked so the detail row shows no date.
                                    sNextCouponDate = ChangeDateToMDY(modAddTime(modGetDate(sAccrueFromDate, True), iterm02, 1))
                                    sAccrueFromDate = ""

                                    ' In totals-only mode the coupon row is not added, but the
                                    ' split of G and the next coupon date still take effect.
                                    If bTotalsOnly = False Then
                                        ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)
                                    End If
                                End If

                            Catch ex As Exception
                                Dim sTemp As String = ex.ToString
                            End Try

                        Else

                            If samRecord(56).Substring(3, 2) = "01" Then
                                If sNextCouponDate <> "" Then
                                    ' On the last line, when it falls in the next coupon month
                                    ' with C > 0 and G > C, the excess is split off. G of 900.00
                                    ' with C of 300.00 yields a 600.00 coupon row, and the detail
                                    ' row shows 300.00 in both D and G.
                                    If modDateYYMM(sNextCouponDate) = modDateYYMM(sAccruedWords(0)) Then
                                        If adSchedNumbers(0) > 0.0 Then
                                            If adSchedNumbers(3) > adSchedNumbers(0) Then

                                                Dim DueDateAccrueD2 As Double = CDbl(sAccruedWords(2))
                                                adSchedNumbers(3) = adSchedNumbers(3) - adSchedNumbers(0)

                                                lviWHITEFillerItem = pfunLVNewWHITEFiller("Coupon payment")

                                                With lviWHITEFillerItem
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    'cost basis
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    'Outstanding princ
                                                    .SubItems.Add("")
                                                    'paydownDateA
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add(Format(adSchedNumbers(3), "#,##0.00"))
                                                    .SubItems.Add(ShowAnyDate(sNextCouponDate))
                                                    .SubItems.Add("")

                                                End With

                                                If bTotalsOnly = False Then
                                                    ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)
                                                End If

                                                ' The split amount is kept so Interest Due can
                                                ' include it in the CASH RECON grid.
                                                dQuarterlyPurchaseIntTotals += adSchedNumbers(3)
                                                adSchedNumbers(3) = adSchedNumbers(0)
                                                sColumnG_Check = Format$(adSchedNumbers(3), "#,##0.00")

                                                adSchedNumbers(1) = adSchedNumbers(0)
                                                sColumnD_Check = Format$(adSchedNumbers(1), "#,##0.00")

                                            End If
                                        End If

                                    End If

                                End If

                            End If
                        End If

                    End If

                    Dim dateVal As Date = modGetDate(Trim(sAccruedWords(0)), True)
                    Dim sRateKeyA As String = samRecord(30)
                    Dim iCurrentPos As Integer = 0

                    If alFASBUSCPar2RateChangeNumbers.Count > 0 Then
                        Dim sRateKey2 As String = sRateKeyA
                        ' The lookup key is samRecord(30), smdot, the four-digit year and the
                        ' two-digit month of the period. IndexOf returns the first match, and the
                        ' parallel Rates list at that index supplies the row text.
                        sRateKey2 += smdot & Format$(dateVal.Year, "0000") & Format$(dateVal.Month, "00")
                        iCurrentPos = alFASBUSCPar2RateChangeNumbers.IndexOf(sRateKey2)

                        If iCurrentPos >= 0 Then
                            Dim sSplitArray() As String = Split(alFASBUSCPar2RateChangeRates.Item(iCurrentPos), smdot)

                            ' The parallel entry splits on smdot into part 1 " KNOWN " part 0 for
                            ' the title, with part 2 plus "%" placed in subitem 9 after eight
                            ' blanks.
                            lviWHITEFillerItem = pfunLVNewWHITEFiller(sSplitArray(1) & " KNOWN " & sSplitArray(0))

                            Dim k As Integer = 0
                            For k = 1 To 8
                                lviWHITEFillerItem.SubItems.Add("")
                            Next
                            lviWHITEFillerItem.SubItems.Add(sSplitArray(2) & "%")

                            ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                        End If
                    End If

                    If alFASBUSCPar2PaydownNumbers.Count > 0 Then
                        Dim sPaydownKey_2 As String = sRateKeyA
                        ' Same key form as the rate lookup. The paydown amount (part 2) lands in
                        ' subitem 6 after five blanks.
                        sPaydownKey_2 += smdot & Format$(dateVal.Year, "0000") & Format$(dateVal.Month, "00")
                        Dim iOfPosI As Integer = alFASBUSCPar2PaydownNumbers.IndexOf(sPaydownKey_2)

                        If iOfPosI >= 0 Then
                            Dim sSplitArray As String() = Split(alFASBUSCPar2PaydownAmounts.Item(iOfPosI), smdot)

                            lviWHITEFillerItem = pfunLVNewWHITEFiller(sSplitArray(1) & " KNOWN " & sSplitArray(0))

                            Dim k As Integer = 0
                            For k = 1 To 5
                                lviWHITEFillerItem.SubItems.Add("")
                            Next
                            lviWHITEFillerItem.SubItems.Add(sSplitArray(2))

                            ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)
                        End If
                    End If

                    ' Detail row layout: 1 to 4 are fields 1 to 4 (blank when zero), 5 is field 13
                    ' and 6 is field 5. Then 7 and 8 are fields 6 and 7, and 9 to 11 are fields
                    ' 20, 21 and 15 as percentages. C, D, F, G, the accrue-from date and E follow
                    ' in 12 to 17.
                    lviWHITEFillerItem = pfunLVNewWHITEFiller(slistViewItemColumnF)

                    With lviWHITEFillerItem
                        ' CDec runs outside any inner Try, so a non-numeric field 1 to 4 abandons
                        ' the period through the outer catch before the row is added.
                        If CDec(sAccruedWords(1)) <> 0 Then
                            .SubItems.Add(sAccruedWords(1))
                        Else
                            .SubItems.Add("")
                        End If
                        If CDec(sAccruedWords(2)) <> 0 Then
                            .SubItems.Add(sAccruedWords(2))
                        Else
                            .SubItems.Add("")
                        End If
                        If CDec(sAccruedWords(3)) <> 0 Then
                            .SubItems.Add(sAccruedWords(3))
                        Else
                            .SubItems.Add("")
                        End If
                        If CDec(sAccruedWords(4)) <> 0 Then
                            .SubItems.Add(sAccruedWords(4))
                        Else
                            .SubItems.Add("")
                        End If

                        .SubItems.Add(Format$(CDbl(sAccruedWords(13)), "#,##0.00"))

                        .SubItems.Add(sAccruedWords(5)) 'Convertible value

                        Try
                            Dim dConvertibleValue As Double = sAccruedWords(5)

                            ' A change in field 5 from the previous period highlights cells 6 to 9
                            ' with ST1, and the new value becomes the baseline.
                            If dConvertibleValue <> SavePrincipal Then
                                bCompleteBlankRow = True
                                SavePrincipal = dConvertibleValue
                            End If
                        Catch ex As Exception
                            Dim sTemp As String = ex.ToString
                        End Try

                        If bDoingAConvertibleBond = True Then
                            If CDec(sAccruedWords(5)) <> 0 Then
                            End If

                        Else
                            sConvertibleValue = ""
                        End If

                        ' Straight-line mode blanks subitems 4 and 5. They exist by now because
                        ' subitems 1 to 6 have already been added.
                        If bmVALREREL72DoingStraightLine = True Then
                            lviWHITEFillerItem.SubItems.Item(4).Text = ""
                            lviWHITEFillerItem.SubItems.Item(5).Text = ""
                        End If

                        If CDec(sAccruedWords(6)) <> 0 Then
                            .SubItems.Add(sAccruedWords(6))
                        Else
                            .SubItems.Add("")
                        End If
                        If CDec(sAccruedWords(7)) <> 0 Then
                            .SubItems.Add(sAccruedWords(7))
                        Else
                            .SubItems.Add("")
                        End If

                        .SubItems.Add(sAccruedWords(20) & "%")
                        'colI

                        Try
                            Dim dNoteRate As Double = sAccruedWords(20)
                            ' A change in the note rate (field 20) also highlights cells 6 to 9.
                            If dNoteRate <> SaveNoteRate Then
                                bCompleteBlankRow = True
                                SaveNoteRate = dNoteRate
                            End If

                        Catch ex As Exception
                            Dim sTemp As String = ex.ToString
                        End Try

                        .SubItems.Add(sAccruedWords(21) & "%")

                        .SubItems.Add(sAccruedWords(15) & "%")
                        .SubItems.Add(sColumnC_Check)
                        .SubItems.Add(sColumnD_Check)
                        .SubItems.Add(sColumnF_Check)
                        .SubItems.Add(sColumnG_Check)
                        'princ

                        .SubItems.Add(ShowAnyDate(sAccrueFromDate))
                        .SubItems.Add(sColumnE_check)

                        Try

                            ' Interest Due for the CASH RECON grid. Without a due date it sums
                            ' field 2 plus samRecord(58) once. A regular bond takes this period's
                            ' G plus the split coupon amounts, and an accrual-only bond takes D.
                            ' The final period's value is the one printed.
                            If samRecord(56) = "" Then
                                'paydownDateB
                                dInterestDue = dInterestDue + CDbl(CDec(sAccruedWords(2)))
                                If i = 0 Then
                                    dInterestDue = dInterestDue + CDbl(CDec(samRecord(58)))
                                End If
                            Else
                                If bDoingAnAccrualOnlyBond = False Then
                                    dInterestDue = adSchedNumbers(3)
                                    dInterestDue = dInterestDue + dQuarterlyPurchaseIntTotals
                                Else
                                    dInterestDue = adSchedNumbers(1)

                                End If

                            End If
                        Catch ex As Exception
                            Dim sTemp As String = ex.ToString
                        End Try

                        ' Done after the row's strings were built. Column D for the next period
                        ' restarts from the residual, for example 195.00, rather than from the
                        ' amount just recognized.
                        If bIAddedPeriodDiscount = True Then
                            adSchedNumbers(1) = 0.0
                            adSchedNumbers(1) += adSchedNumbers(2)
                        End If

                        Try
                            ' Overwritten every period, so after the loop these hold the last
                            ' period's deferral (field 6) and book value (field 7).
                            dQuarterlyDeferralBalance = CDbl(sAccruedWords(6))
                            dQuarterlyBookValue = CDbl(sAccruedWords(7))

                            dAnnualDeferralBalance = CDbl(sAccruedWords(6))
                            dAnnualBookValue = CDbl(sAccruedWords(7))

                        Catch ex As Exception
                            Dim sTemp45 As String = ex.ToString
                        End Try

                    End With

                    Try

                        ' A negative field 3 is tinted with the error color. The first such period
                        ' also writes the red explanation into row 2, column 3. A positive
                        ' non-zero field 3 gets ST3 instead.
                        If CDbl(sAccruedWords(3)) < 0.0 Then
                            lviWHITEFillerItem.UseItemStyleForSubItems = False
                            lviWHITEFillerItem.SubItems.Item(3).BackColor = FColors.LblError.BackColor
                            If bIClearedTypicalParRecapString = False Then
                                Try
                                    ListView1.Items.Item(2).SubItems.Item(3).Text = "(Red: Opposite of typical)"
                                Catch ex As Exception
                                    Dim sTemp As String = ex.ToString
                                End Try
                                bIClearedTypicalParRecapString = True
                            End If

                        Else
                            If CDec(sAccruedWords(3)) <> 0 Then
                                lviWHITEFillerItem.UseItemStyleForSubItems = False
                                lviWHITEFillerItem.SubItems.Item(3).BackColor = ModColorST3
                            End If
                        End If

                    Catch ex As Exception
                        Dim sTemp As String = ex.ToString
                    End Try

                    ' In totals-only mode the detail row is not added, yet every total below is
                    ' still accumulated.
                    If bTotalsOnly = False Then

                        If bCompleteBlankRow = True Then
                            Try
                                lviWHITEFillerItem.UseItemStyleForSubItems = False
                                Dim imax99 As Integer = 0
                                For imax99 = 6 To 9
                                    lviWHITEFillerItem.SubItems.Item(imax99).BackColor = ModColorST1
                                Next

                            Catch ex As Exception
                                Dim sTemp As String = ex.ToString
                            End Try

                        End If

                        ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)
                    End If

                    ' Both the quarter and the year accumulators take the same period values.
                    ' Their resets differ, as noted at the declarations.
                    dTotalAccumPar = dTotalAccumPar + CDec(sAccruedWords(1))
                    dTotalAccumCost = dTotalAccumCost + CDec(sAccruedWords(2))
                    dTotalAccumDisc = dTotalAccumDisc + CDec(sAccruedWords(3))
                    dTotalAccumPrevInt = dTotalAccumPrevInt + CDec(sAccruedWords(4))
                    dTotalAccumFee = dTotalAccumFee + CDec(sAccruedWords(13))
                    dTotalIncome = dTotalIncome + CDec(0)

                    dYearPar = dYearPar + CDec(sAccruedWords(1))
                    dYearCost = dYearCost + CDec(sAccruedWords(2))
                    dYearDisc = dYearDisc + CDec(sAccruedWords(3))
                    dYearPrevInt = dYearPrevInt + CDec(sAccruedWords(4))
                    dYearFee = dYearFee + CDec(sAccruedWords(13))
                    dYearIncome = dYearIncome + CDec(0)

                    ' The graph label is "YYYY-MM", a space, the modFunGetAlphaFullMonth text,
                    ' then "/" and the day count.
                    Dim sLastGoodGraphLine As String = sAccruedWords(0).Substring(6, 4) & "-" & sAccruedWords(0).Substring(0, 2) & " " & modFunGetAlphaFullMonth(sAccruedWords(0))
                    sLastGoodGraphLine = sLastGoodGraphLine & "/" & sAccruedWords(8)

                    ' The period graph line copies the first eight cells of whatever row was added
                    ' last. That is normally this period's detail row, but in totals-only mode it
                    ' is an earlier row.
                    Dim sUseThisLineForScheduleEndGraphInfo As String = ListView1.Items.Item(ListView1.Items.Count - 1).SubItems(0).Text

                    sGraphLine = "1" & cmChar & sLastGoodGraphLine & cmChar & sUseThisLineForScheduleEndGraphInfo & cmChar & "0"

                    Dim j As Integer = 0
                    For j = 1 To 7
                        sGraphLine = sGraphLine & cmChar & ListView1.Items.Item(ListView1.Items.Count - 1).SubItems(j).Text

                    Next

                    alGraph.Add(sGraphLine)

                    Dim jpar2 As Integer = 0

                    ' Blank or non-decimal fields 1 to 4 are forced to "0" before they are summed
                    ' as Double into the schedule totals.
                    For jpar2 = 1 To 4

                        If Trim(sAccruedWords(jpar2)) = "" Then

                            sAccruedWords(jpar2) = "0"

                        Else

                            Try
                                Dim dCheckValue As Decimal = CDec(sAccruedWords(jpar2))

                            Catch ex As Exception
                                Dim stemp As String = ex.ToString

                                sAccruedWords(jpar2) = "0"

                            End Try

                        End If

                    Next

                    dTotalPar += CDbl(sAccruedWords(1))
                    dTotalCost += CDbl(sAccruedWords(2))
                    dTotalDisc += CDbl(sAccruedWords(3))
                    dTotalPrevInt += CDbl(sAccruedWords(4))
                    dTotalFee += CDbl(sAccruedWords(13))

                    ' The last period tells psubQuarterlyTotals to use its end-of-schedule
                    ' coloring.
                    Dim bShowColorE As Boolean = False
                    If i = alSchedEarnInt.Count - 1 Then
                        bShowColorE = True
                    End If

                    ' Recap values copy the year totals before the fiscal-year reset below, so a
                    ' year-end period is still included. Premium/discount and cash interest feed
                    ' the CASH RECON grid.
                    dRecapPar = dYearPar
                    dRecapInterest = dYearCost
                    dRecapRecognition = dYearDisc
                    dPremiumDiscount2 = dYearDisc
                    dCashInterestDL = dYearIncome

                    Try
                        ' A True return means quarter totals were emitted, so the Accum set is
                        ' zeroed for the next quarter.
                        If psubQuarterlyTotals(bShowQuarterlyTotals, ListView1, bShowColorE, iEndingFiscalMonth, sAccruedWords(0), dTotalAccumPar, dTotalAccumCost, dTotalAccumDisc, dTotalAccumPrevInt, dTotalAccumFee, dTotalIncome, dYearPar, dYearCost, dYearDisc, dYearPrevInt, dYearFee, dYearIncome) Then
                            dTotalAccumPar = 0
                            dTotalAccumCost = 0
                            dTotalAccumDisc = 0
                            dTotalAccumPrevInt = 0
                            dTotalAccumFee = 0
                            dTotalIncome = 0
                        End If

                        ' When the period's two-digit month equals iEndingFiscalMonth (for example
                        ' 06 with a value of 6), the year totals start over.
                        If iEndingFiscalMonth = CInt(sAccruedWords(0).Substring(0, 2)) Then
                            dYearPar = 0
                            dYearCost = 0
                            dYearDisc = 0
                            dYearPrevInt = 0
                            dYearFee = 0
                            dYearIncome = 0
                        End If
                    Catch ex As Exception
                        Dim sTemp As String = ex.ToString
                    End Try

                    If i = alSchedEarnInt.Count - 1 Then

                        ' Totals row layout: subitems 1 to 4 hold the totals of fields 1 to 4,
                        ' subitem 5 the fee total or blank, subitem 15 gross interest. Cells 0 to
                        ' 13 are tinted ST2.
                        lviWHITEFillerItem = pfunLVNewWHITEFiller("Totals: Days " & Format$(dTotalDays, "#"))
                        lviWHITEFillerItem.UseItemStyleForSubItems = False

                        With lviWHITEFillerItem
                            .SubItems.Add(Format$(dTotalPar, "#,##0.00"))
                            .SubItems.Add(Format$(dTotalCost, "#,##0.00"))
                            .SubItems.Add(Format$(dTotalDisc, "#,##0.00"))
                            .SubItems.Add(Format$(dTotalPrevInt, "#,##0.00"))

                            ' The fee total is shown only for convertible or bmVALRERELPar2
                            ' schedules. It is also kept in sConvertibleValue.
                            If bDoingAConvertibleBond = True Or bmVALRERELPar2 Then
                                sConvertibleValue = Format$(dTotalFee, "#,##0.00")
                            Else
                                sConvertibleValue = ""
                            End If

                            .SubItems.Add(sConvertibleValue)

                            'gain/loss

                            .SubItems.Add("")

                            If bmVALREREL72DoingStraightLine = True Then
                                lviWHITEFillerItem.SubItems.Item(4).Text = ""
                                lviWHITEFillerItem.SubItems.Item(5).Text = ""
                            End If

                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")

                            .SubItems.Add(Format$(dTotalGrossInterest, "#,##0.00"))

                            .SubItems.Add("")
                            .SubItems.Add("")
                            Dim imax10 As Integer = 0

                            For imax10 = 0 To 13
                                lviWHITEFillerItem.SubItems(imax10).BackColor = ModColorST2
                            Next

                            Try

                                ' A negative discount total is tinted with the error color, as
                                ' negative period values are.
                                If dTotalDisc < 0.0 Then
                                    lviWHITEFillerItem.SubItems.Item(3).BackColor = FColors.LblError.BackColor
                                End If

                            Catch ex As Exception
                                Dim sTemp As String = ex.ToString
                            End Try

                        End With

                        ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                        'purchased interest
                        If dDueDateAccrueD <> 0.0 Then

                            lviWHITEFillerItem = pfunLVNewWHITEFiller("Purchased Interest:")
                            With lviWHITEFillerItem
                                .SubItems.Add("")
                                ' The purchased-interest row shows samRecord(45) as stored, not
                                ' the converted dDueDateAccrueD.
                                .SubItems.Add(samRecord(45))
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")

                            End With

                            ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)
                        End If

                        Try

                            ' The schedule termination date comes from field 12 of the last line,
                            ' when present.
                            If UBound(sAccruedWords) > 11 Then
                                DateOfScheduleTermination = ShowAnyDate(sAccruedWords(12))
                            End If

                        Catch ex As Exception
                            Dim sdummy As String = ex.ToString
                            DateOfScheduleTermination = ""
                        End Try

                        ' Leaves the loop after the totals row, so anything after the last line is
                        ' ignored.
                        Exit For

                    End If

                Catch ex As Exception
                    Dim sTemp As String = ex.ToString

                    ' A failure in any period resets the graph data and hides LabelF6. Later
                    ' periods then start filling a fresh list, so the closing graph line needs at
                    ' least three entries added after the last failure.
                    alGraph = New ArrayList
                    LabelF6.Visible = False
                End Try

            Next

            If bIWasCalledByReports = True Then

                Try

                    Dim sColumnHTotals As String = ""

                    Dim bSomethingWasPaidOff As Boolean = False

                    Dim iShowRecap As Integer = 0
                    ' samRecord(47) must convert here, or the catch below skips the whole report
                    ' block.
                    Dim dBondWasPaidOff As Double = CDbl(samRecord(47))

                    If iShowRecap = 0 Then

                        ' Under cost-basis accounting none of the report rows below are added.
                        If Not bmCostBasisAccounting Then

                            If dGainOrLossExempt <> 0.0 Then

                                Dim sGainDescription As String = "+ GainOnSale"

                                ' A non-zero samRecord(46) turns the label into "Net Sale: " plus
                                ' that amount plus " -Col H".
                                If samRecord(46) <> 0 Then
                                    If samRecord(46) <> 0 Then
                                        sGainDescription = "Net Sale: " & samRecord(46) & " -Col H"
                                    End If
                                End If

                                ' This label is reused by the CASH RECON grid's gain row, which
                                ' stays blank outside report mode.
                                slistviewItemColumnFDesc = sGainDescription
                                lviWHITEFillerItem = pfunLVNewWHITEFiller(sGainDescription)
                                lviWHITEFillerItem.UseItemStyleForSubItems = False
                                With lviWHITEFillerItem

                                    .SubItems.Add(samRecord(36))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    lviWHITEFillerItem.SubItems.Item(0).BackColor = ModColorST2
                                    lviWHITEFillerItem.SubItems.Item(1).BackColor = ModColorST2
                                    lviWHITEFillerItem.SubItems.Item(2).BackColor = ModColorST2
                                    lviWHITEFillerItem.SubItems.Item(3).BackColor = ModColorST2
                                    lviWHITEFillerItem.SubItems.Item(4).BackColor = ModColorST2
                                    lviWHITEFillerItem.SubItems.Item(5).BackColor = ModColorST2
                                    lviWHITEFillerItem.SubItems.Item(6).BackColor = ModColorST2
                                    lviWHITEFillerItem.SubItems.Item(7).BackColor = ModColorST2
                                End With

                                ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)
                                lviWHITEFillerItem = pfunLVNewWHITEFiller("Totals + Net Sale")
                                lviWHITEFillerItem.UseItemStyleForSubItems = False
                                With lviWHITEFillerItem

                                    ' Adds the gain from samRecord(36) to total par. A 250.00 gain
                                    ' on a 100,000.00 par total prints 100,250.00.
                                    .SubItems.Add(Format$(dGainOrLossExempt + dTotalPar, "#,##0.00"))

                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    lviWHITEFillerItem.SubItems.Item(0).BackColor = ModColorST2
                                    lviWHITEFillerItem.SubItems.Item(1).BackColor = ModColorST2
                                    lviWHITEFillerItem.SubItems.Item(2).BackColor = ModColorST2
                                    lviWHITEFillerItem.SubItems.Item(3).BackColor = ModColorST2
                                    lviWHITEFillerItem.SubItems.Item(4).BackColor = ModColorST2
                                    lviWHITEFillerItem.SubItems.Item(5).BackColor = ModColorST2
                                    lviWHITEFillerItem.SubItems.Item(6).BackColor = ModColorST2
                                    lviWHITEFillerItem.SubItems.Item(7).BackColor = ModColorST2
                                End With

                                ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                            End If

                            ' The par-reduction block appears only when some paydown carried
                            ' accelerated recognition.
                            If dColumnD <> 0.0 Then
                                lviWHITEFillerItem = pfunLVNewWHITEFiller("Due to Par reductions:")
                                With lviWHITEFillerItem

                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                    .SubItems.Add("")

                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                End With
                                ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                                lviWHITEFillerItem = pfunLVNewWHITEFiller("   Accelerated Recognition")
                                With lviWHITEFillerItem
                                    'Colum             D
                                    .SubItems.Add(Format$(dColumnD, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                                If dColumnF <> 0.0 Then
                                    ' dColumnF is shown as an absolute value, so -250.00 prints as
                                    ' 250.00.
                                    If dColumnF < 0.0 Then dColumnF = dColumnF * -1.0
                                    lviWHITEFillerItem = pfunLVNewWHITEFiller("   Call Reduction(s)")
                                    With lviWHITEFillerItem
                                        'Colum             D
                                        .SubItems.Add(Format$(dColumnF, "#,##0.00"))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With
                                    ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)
                                End If

                            End If

                            If dGainOrLossExempt <> 0.0 Or bSomethingWasPaidOff Then

                                Dim sTempRecapDescription As String = "     Year to date Recap"
                                Try
                                    ' The recap title uses the year of the last processed period.
                                    ' If that date is too short, the "     Year to date Recap"
                                    ' default is kept.
                                    sTempRecapDescription = "Recap for " & sFirstTransactionDate.Substring(6, 4)

                                    If bSomethingWasPaidOff = True Then
                                        sTempRecapDescription = "Accrual Basis Recap for " & sFirstTransactionDate.Substring(6, 4) & sColumnHTotals
                                    End If

                                Catch ex As Exception
                                End Try

                                lviWHITEFillerItem = New ListViewItem(sTempRecapDescription)
                                lviWHITEFillerItem.UseItemStyleForSubItems = False
                                lviWHITEFillerItem.SubItems(0).BackColor = ModColorST5

                                With lviWHITEFillerItem
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                End With
                                ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                                ' Column C recap is the year-to-date total of field 2 (dYearCost).
                                ' Column D recap is the year-to-date total of field 3.
                                lviWHITEFillerItem = New ListViewItem("Column C Monthly Earned Interest")
                                With lviWHITEFillerItem
                                    'Colum             D
                                    .SubItems.Add(Format$(dRecapInterest, "#,##0.00"))

                                    .SubItems.Add("")

                                    .SubItems.Add("")

                                    .SubItems.Add("")

                                    .SubItems.Add("")

                                    .SubItems.Add("")

                                    .SubItems.Add("")

                                End With
                                ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                                lviWHITEFillerItem = New ListViewItem("Column D Recognition")
                                With lviWHITEFillerItem
                                    'Colum             D
                                    .SubItems.Add(Format$(dRecapRecognition, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                    .SubItems.Add("")

                                    .SubItems.Add("")

                                    .SubItems.Add("")

                                    .SubItems.Add("")

                                End With
                                ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                                ' The par recap row is labelled with the current text of column
                                ' header 1.
                                lviWHITEFillerItem = New ListViewItem("Column " & ListView1.Columns.Item(1).Text)
                                With lviWHITEFillerItem
                                    'Colum             D
                                    .SubItems.Add(Format$(dRecapPar, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                End With
                                ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                                If dGainOrLossExempt <> 0.0 Then

                                    Dim sGainDescription As String = "+ GainOnSale"

                                    If samRecord(46) <> 0 Then
                                        sGainDescription = "Net Sale: " & samRecord(46) & " -Col H"
                                    End If

                                    slistviewItemColumnFDesc = sGainDescription
                                    lviWHITEFillerItem = New ListViewItem(sGainDescription)

                                    With lviWHITEFillerItem
                                        .SubItems.Add(samRecord(36))

                                        .SubItems.Add("")
                                        .SubItems.Add("")

                                        .SubItems.Add("")

                                        .SubItems.Add("")

                                        .SubItems.Add("")

                                        .SubItems.Add("")

                                    End With

                                    ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                                    lviWHITEFillerItem = New ListViewItem("Column B + Net Sale")

                                    With lviWHITEFillerItem

                                        ' Adds the gain to the year-to-date par recap rather than
                                        ' to the schedule total.
                                        .SubItems.Add(Format$(dRecapPar + CDec(samRecord(36)), "#,##0.00"))

                                        .SubItems.Add("")
                                        .SubItems.Add("")

                                        .SubItems.Add("")

                                        .SubItems.Add("")

                                        .SubItems.Add("")

                                        .SubItems.Add("")

                                    End With

                                    ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

                                End If

                            End If

                        End If

                    Else

                        Dim sTermination As String = "Recap"
                        Try
                            sTermination = sTermination & " for " & saFName(47).Substring(9, 4)
                        Catch ex As Exception
                        End Try

                    End If

                Catch ex As Exception

                End Try

            End If

            ' A period label built from samRecord(3) and samRecord(22) through ShowAnyDate.
            sFASBLine = ShowAnyDate(samRecord(3)) & " to " & _
                                ShowAnyDate(samRecord(22))

            lviWHITEFillerItem = New ListViewItem(sFASBLine)

            With lviWHITEFillerItem

                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")

            End With

            Dim iTempGridStartRow As Integer = 0

            ' Fourteen summary rows. Column 0 shows a form label and its control text, subitems 1
            ' to 11 are blank, subitem 12 holds the caption and subitem 13 the value.
            For iTempGridStartRow = 0 To 13
                Select Case iTempGridStartRow
                    Case 0
                        lviWHITEFillerItem = New ListViewItem("BOND VALUES")
                    Case 1

                        lviWHITEFillerItem = New ListViewItem(Trim(LabelPrincipal.Text) & ": " & Trim(TboxPrincipal.Text))

                    Case 2
                        lviWHITEFillerItem = New ListViewItem(Trim(LabelRate.Text) & ": " & Trim(TboxRate.Text))

                    Case 3
                        lviWHITEFillerItem = New ListViewItem(Trim(LabelPayment.Text) & ": " & Trim(TboxPayment.Text))

                    Case 4
                        lviWHITEFillerItem = New ListViewItem(Trim(LabelTerm.Text) & ": " & Trim(TboxTerm.Text))

                    Case 5
                        lviWHITEFillerItem = New ListViewItem(Trim(LabelIncome.Text) & ": " & Trim(TboxIncome.Text))

                    Case 6
                        lviWHITEFillerItem = New ListViewItem(Trim(LblNewCallDate.Text) & ": " & Trim(TboxNewCallDate.Text))

                    Case 7
                        lviWHITEFillerItem = New ListViewItem(Trim(LblNewCallPrice.Text) & ": " & Trim(TboxNewCallPrice.Text))

                    Case 8
                        lviWHITEFillerItem = New ListViewItem(Trim(LabelConvertibleDate.Text) & ": " & Trim(TBoxConvertibleDate.Text))
                    Case 9
                        lviWHITEFillerItem = New ListViewItem(Trim(LabelConvertibleRate.Text) & ": " & Trim(TBoxConvertibleRate.Text))
                    Case 10
                        lviWHITEFillerItem = New ListViewItem(Trim(LabelCallDate.Text) & ": " & Trim(TBoxCallDate.Text))

                    Case 11
                        lviWHITEFillerItem = New ListViewItem(Trim(LabelAnyDueDate.Text) & ": " & Trim(TBoxAnyDueDate.Text))

                    Case 12
                        lviWHITEFillerItem = New ListViewItem(Trim(LabelPaymentsPerYear.Text) & ": " & Trim(CBPaymentsPerYear.Text))

                    Case 13
                        lviWHITEFillerItem = New ListViewItem(Trim(LabelPurchasedInterest.Text) & ": " & Trim(TBoxPurchasedInterest.Text))

                End Select

                With lviWHITEFillerItem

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
                    .SubItems.Add("")
                    Select Case iTempGridStartRow
                        Case 0
                            .SubItems.Add("CASH RECON")
                            .SubItems.Add(sDueDateMDY)

                        Case 1
                            .SubItems.Add("Par Due:")
                            .SubItems.Add(Format$(dParDue, "#,##0.00"))

                        Case 2
                            .SubItems.Add("Interest Due:")
                            .SubItems.Add(Format$(dInterestDue, "#,##0.00"))

                        Case 3
                            ' With no call or sale gain, row 3 is the final "Total Due:".
                            ' Otherwise it becomes a subtotal, row 4 shows the gain and row 5 the
                            ' grand total.
                            If dTotalGainOrLossCallSale = 0 Then
                                .SubItems.Add("Total Due:")
                            Else
                                .SubItems.Add("Subtotal Due:")
                            End If

                            .SubItems.Add(Format$(dParDue + dInterestDue, "#,##0.00"))

                        Case 4
                            If dTotalGainOrLossCallSale = 0 Then
                                .SubItems.Add("")
                                .SubItems.Add("")
                            Else
                                .SubItems.Add("Gain or -Loss on sale")
                                .SubItems.Add(Format$(dTotalGainOrLossCallSale, "#,##0.00"))

                            End If
                        Case 5
                            If dTotalGainOrLossCallSale = 0 Then
                                .SubItems.Add("")
                                .SubItems.Add("")
                            Else
                                .SubItems.Add("Total due:")
                                ' With par due 100,000.00, interest 1,500.00 and a 250.00 gain,
                                ' the subtotal is 101,500.00 and the total 101,750.00.
                                .SubItems.Add(Format$(dParDue + dInterestDue + dTotalGainOrLossCallSale, "#,##0.00"))

                            End If

                        Case 6
                            .SubItems.Add("")
                            .SubItems.Add("")
                        Case 7
                            .SubItems.Add("RECAP")
                            .SubItems.Add("")
                        Case 8

                            .SubItems.Add("Cash Interest")
                            .SubItems.Add(Format$(dCashInterestDL, "#,##0.00"))
                        Case 9
                            ' A premium is shown negated. Because this row runs before row 11, the
                            ' Recap Total uses the negated value.
                            If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
                                .SubItems.Add("minus Premium")
                                dPremiumDiscount2 = dPremiumDiscount2 * -1
                            Else
                                .SubItems.Add("plus Discount")
                            End If

                            .SubItems.Add(Format$(dPremiumDiscount2, "#,##0.00"))

                        Case 10
                            If CDbl(samRecord(36)) <> 0.0 Then
                                .SubItems.Add(slistviewItemColumnFDesc)
                                .SubItems.Add(samRecord(36))
                            Else
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End If
                        Case 11
                            .SubItems.Add("Recap Total")
                            ' Sum of cash interest, premium or discount, and the gain. For example
                            ' 1,200.00 + (-40.00) + 0.00 = 1,160.00.
                            .SubItems.Add(Format$(dCashInterestDL + dPremiumDiscount2 + CDbl(samRecord(36)), "#,##0.00"))

                        Case Else
                            .SubItems.Add("")
                            .SubItems.Add("")

                    End Select
                    .SubItems.Add("")
                    .SubItems.Add("")
                End With

                ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)

            Next

            ' More than two graph lines means the header plus at least two periods. Only then is a
            ' totals line added.
            If alGraph.Count > 2 Then
                sGraphLine = "T" & cmChar & "Totals"
                sGraphLine = sGraphLine & cmChar & " "
                sGraphLine = sGraphLine & cmChar & "0"

                Dim iLoadTotalsAsGraphInput As Integer = 0

                For iLoadTotalsAsGraphInput = 1 To 7

                    Dim sUseThisLineForScheduleEndGraphInfo As String = ""
                    ' Cells 1 to 5 come from the last row in the list, which at this point is the
                    ' final grid row. Cells 6 and 7 come from row 3 with "SKIPT" appended.
                    If iLoadTotalsAsGraphInput > 5 Then
                        sUseThisLineForScheduleEndGraphInfo = ListView1.Items.Item(3).SubItems(iLoadTotalsAsGraphInput).Text & "SKIPT"

                    Else
                        sUseThisLineForScheduleEndGraphInfo = ListView1.Items.Item(ListView1.Items.Count - 1).SubItems(iLoadTotalsAsGraphInput).Text

                    End If
                    sGraphLine = sGraphLine & cmChar & sUseThisLineForScheduleEndGraphInfo
                Next

                alGraph.Add(sGraphLine)

                ' While either worker thread is running, the graph data is cleared and LabelF6 is
                ' hidden. LabelF6 is shown only when bmVALRERELPar2 is False.
                If qfunIsEitherThreadAlive() = False Then
                    If bmVALRERELPar2 = False Then LabelF6.Visible = True

                Else
                    alGraph = New ArrayList
                    LabelF6.Visible = False
                End If

            End If

        Else
            ' smFeed characters are removed so the message fits a single cell. The cell is tinted
            ' with the error color.
            smRecalculatingCostBasisEIRerrormessage = smRecalculatingCostBasisEIRerrormessage.Replace(smFeed, "")
            lviWHITEFillerItem = New ListViewItem(smRecalculatingCostBasisEIRerrormessage)
            lviWHITEFillerItem.UseItemStyleForSubItems = False
            With lviWHITEFillerItem
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")

                lviWHITEFillerItem.SubItems.Item(0).BackColor = FColors.LblError.BackColor

            End With
            ModInvokeListViewAddItem(ListView1, lviWHITEFillerItem)
        End If

        ' Runs after either branch, so the list resumes painting whether the schedule or the error
        ' row was added.
        ModInvokeListViewEndUpdate(ListView1)

        qsubDoing(False, "")
        psubListViewSetHorizontalBar(ListView1, LBar2)

        ' Ends the one-call suppression of the convertible-date row.
        bmKillConvertibleDateMessageOnSchedule = False

        ModForm.qsubMoveCursor(alMoveCursorArray)
        ' The F2/F3 labels, their menu items and File Open/Copy are enabled once the schedule is
        ' in place.
        LabelF2.Visible = True
        LabelF3.Visible = True
        mMenuF2.Enabled = True
        mMenuF3.Enabled = True

        menuFileOpen.Enabled = True
        menuFileCopy.Enabled = True

        Me.Cursor = Cursors.Default

    End Sub 'psubFillListViewPAR2

End Class
