' Builds the bond amortization schedule in ListView1 for the record held in samRecord.
' psubFillListView asks modfunFASBConvertibleBondPaymentStreamCyleVia for one cmChar-delimited
' string per period and splits each one. For every period it adds a month row, plus optional rows
' for conversion, call reduction, increase to par and new fees. While doing so it keeps period,
' quarterly and schedule totals and hands them to psubQuarterlyTotals, and it adds one alGraph
' entry per record. On report runs it then adds accrual or cash-basis recap rows chosen by
' saFName(c47TaxYear), followed by footer rows that echo the form's inputs. If the stream leaves
' an error message, only that message is shown.
Partial Public Class FormVALREREL71CyleVia
    Inherits MasterForm

    ''' <summary>
    ''' Rebuilds the rows of ListView1 from samRecord and form-level settings. The order is: flag
    ''' setup, a par header row, the payment stream call, a per-record loop that adds rows and
    ''' totals, optional report recaps, footer rows and the closing graph record. Every row is added
    ''' through ModInvokeDelegates.
    ''' </summary>
    Private Sub psubFillListView()
        ' This reads from Record arrays and populates the ListView sorted.
        Dim iyear As Integer
        ' The wait cursor set here is put back to Cursors.Default as the last step of the method.
        Me.Cursor = Cursors.WaitCursor
        ' Starts a batched update of ListView1, which ModInvokeListViewEndUpdate near the end of
        ' the method closes.
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        ' Shows the "Calculating" status; qsubDoing(False, "") near the end clears it.
        qsubDoing(True, "Calculating")
        Dim bKillerBuggedConvertibleAlert As Boolean = False
        ' Reset on every fill so that a previous record's convertible state cannot carry over. It
        ' is set again only when samRecord(c37ConvertibleDate) is non-empty. Later it decides
        ' whether the totals row shows the column F sum.
        bDoingAConvertibleBond = False
        If samRecord(c37ConvertibleDate) <> "" Then
            bDoingAConvertibleBond = True
            ' In straight-line mode the narrow-column flag is set up front, which skips the width
            ' check below. This method only sets the flag; it raises no message here.
            If ModFASB.bmVALREREL72DoingStraightLine Then
                bIShowedColumnFNarrowWidthMessage = True
            End If
            If Not bIShowedColumnFNarrowWidthMessage Then
                ' Index 5 is the sixth column, which holds sa(21) on each schedule row; a width
                ' under 75 pixels marks the flag.
                If ListView1.Columns(5).Width < 75 Then
                    bIShowedColumnFNarrowWidthMessage = True
                End If
            End If
        End If
        ' Headers are set after the convertible flag is decided. The recap later compares
        ' ListView1.Columns(1).Text with "B=C-D" to choose between "Minus premium" and "Plus
        ' discount".
        psubSetLV1ColumnNames()
        Dim bIShowedOneTimeOnlyFirstCompoundingDateMessage As Boolean = False
        Dim i As Integer
        Dim iPaymentCount As Integer = 0
        ' alGraph restarts on each fill, and its first entry is the single letter "C". The closing
        ' check alGraph.Count > 2 therefore needs that entry plus at least two records.
        alGraph = New ArrayList
        Dim sGraphRecord As String = ""
        Dim bKeepScaleForCounter As Boolean
        sGraphRecord = "C" 'Set the color of the graph, will replace with date.
        alGraph.Add(sGraphRecord)
        imGraphInputLV2Highlight = 5
        Dim sFootNote As String = "(" & Format(dprincipal + dexpense - dincome, "#,##0.00") & ")"
        sFootNote = " "
        ' Outside report runs the investor name in the record is blanked; report runs keep it.
        If Not bIWasCalledByReports Then
            samRecord(c30InvestorName) = ""
        End If
        Dim sLine As ListViewItem = pfunLVNewWHITEFiller("")

        Dim sAmount As String = ""
        Dim bShowedCallGainMessage As Boolean = False
        Dim sCallDate As String = ""
        ' With a call date present, a call percent other than 100 leads to a gain computation;
        ' otherwise the text reads "Call:" with par. Both branches then append "  Par:" and the
        ' par amount.
        If Trim(samRecord(c43CallDate)) <> "" Then
            If samRecord(c44CallPercent) <> 100 Then
                Try
                    ' The gain is the call price above par. Example: c44CallPercent 102 and
                    ' dprincipal 1,000 give 1.02 * 1,000 - 1,000 = 20.00. The annual premium is
                    ' then subtracted when the BO discount is at least the BO premium; otherwise
                    ' the annual discount is added.
                    Dim dGain As Double = samRecord(c44CallPercent) / 100 * dprincipal - dprincipal
                    sAmount = "CallGain: " & Format(dGain, "#,##0.00")
                    bShowedCallGainMessage = True
                    If CDbl(samRecord(c29BO_Discount)) >= CDbl(samRecord(c02BO_Premium)) Then
                        dGain -= samRecord(c05Annual_Premium)
                    End If
                    If CDbl(samRecord(c29BO_Discount)) < CDbl(samRecord(c02BO_Premium)) Then
                        dGain += samRecord(c04Annual_Discount)
                    End If

                    If dGain <> 0 Then
                        sCallDate = ""
                    End If
                Catch
                    sAmount = ""
                End Try
            Else
                sAmount = "Call: " & Format(dprincipal, "#,##0.00")
            End If
            sAmount = sAmount & "  Par: " & Format(dprincipal, "#,##0.00")
        Else
            sAmount = "Par: " & Format(dprincipal, "#,##0.00")
        End If
        ' Whatever the call branch produced, the label is set here to the par text alone. The
        ' header row therefore shows it in its first and last cells. Example: dprincipal 25000
        ' gives "Par: 25,000.00".
        sAmount = "Par: " & Format(dprincipal, "#,##0.00")
        sLine = pfunLVNewWHITEFiller(sAmount)
        With sLine
            .SubItems.Add("")
            ' The note rate appears in the third and fifth cells with five decimals. The "#.00000"
            ' format drops a leading zero, so 5.25 prints "at 5.25000%" and 0.5 prints "at
            ' .50000%".
            .SubItems.Add("at " & Format(dnoterate, "#.00000") & "%")
            .SubItems.Add("")
            .SubItems.Add("at " & Format(dnoterate, "#.00000") & "%")
            .SubItems.Add("")
            .SubItems.Add("")  'Book Value
            .SubItems.Add(sAmount)

        End With

        ' With UseItemStyleForSubItems False, WinForms uses each subitem's own BackColor; every
        ' coloured row below depends on this being set.
        sLine.UseItemStyleForSubItems = False
        If Trim(sCallDate) = "" Then
        End If
        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
        Dim dOIDdeferral As Double = 0
        Dim dOIDsimpleinterest As Double = 0
        Dim dSubtotalAcceleratedRecognition As Double = 0
        Dim dCallReduction As Double = 0
        Dim dOIDcompounding As Double = 0
        Dim dOIDcashinterest As Double = 0
        Dim dOIDdiscount As Double = 0
        Dim alRecords As New ArrayList
        Dim bOneMonthOnly As Boolean = False
        Dim sScheduleStartMonth As String = ""   '??skiip/or noskip
        Dim sOIDcostBasisStartMonth As String = ""   '??skiip/or noskip
        ' The trimmed cost-basis start month is passed to the payment stream as its third
        ' argument, with bOneMonthOnly False and an empty second argument.
        sOIDcostBasisStartMonth = Trim(samRecord(c31CostBasis))

        Dim dhSimpleSubTotal As Decimal = 0
        Dim dhAccelerationSubTotal As Decimal = 0
        Dim dhDiscountSubTotal As Decimal = 0
        Dim dhPremiumSubTotal As Decimal = 0
        Dim dhRecognitionSubTotal As Decimal = 0
        Dim dhQuarterlyColumnBSubTotal As Decimal = 0
        Dim dhQuarterlyColumnCSubTotal As Decimal = 0
        Dim dhQuarterlyColumnDSubTotal As Decimal = 0
        Dim dhQuarterlyDiscountSubtotal As Decimal = 0
        Dim dhQuarterlyPremiumSubTotal As Decimal = 0
        Dim dhSubTotalColumnBBAnnual As Decimal = 0
        Dim dhSubTotalColumnCCAnnual As Decimal = 0
        Dim dhSubTotalColumnDDAnnual As Decimal = 0


        ' Cleared before the stream is built so that a message left from an earlier fill cannot
        ' send this run to the error branch. A non-empty value after the call replaces the whole
        ' schedule with that message.
        smRecalculatingCostBasisEIRerrormessage = ""
        ' Each alRecords entry is one period's fields joined by cmChar. Field 0 is a date read by
        ' position as month, day and year, and 8 is the day count. Fields 1 to 3 and 20 to 23 are
        ' amounts, and 12 is a date shown after the totals. Fields 14, 16 and 19 are optional
        ' event strings split on a backslash.
        alRecords = modfunFASBConvertibleBondPaymentStreamCyleVia(bOneMonthOnly, "", sOIDcostBasisStartMonth)
        ' In this method the flag is set only by the report cash-basis stop in the loop; when it
        ' is set, the recap titles get a " through" note.
        bIShowedScheduleTerminationMessage = False
        Dim sLastPaymentDate As String = ""
        ' An empty message means the normal schedule. Otherwise everything up to the Else is
        ' skipped and a single error row is shown.
        If Trim(smRecalculatingCostBasisEIRerrormessage) = "" Then

            Dim dOIDtotalPeriods As Double = 0
            Dim sa() As String = Nothing
            Dim dhExpense As Decimal = 0
            ' dhExpense takes the c36PercentorAnnual field, which the recap shows as the gain or
            ' net-sale amount. A non-numeric value both zeroes it and rewrites the record field to
            ' "0.00", so later rows that print that field show 0.00. A non-zero dhExpense is what
            ' brings in the gain rows.
            Try
                dhExpense = samRecord(c36PercentorAnnual)
            Catch
                dhExpense = 0
                samRecord(c36PercentorAnnual) = "0.00"
            End Try
            For i = 0 To alRecords.Count - 1
                Try
                    ' sa holds one period's fields; CompareMethod.Text only affects the letter
                    ' case used when matching the delimiter.
                    sa = Split(alRecords(i), cmChar, -1, CompareMethod.Text)
                    Dim sLineMonthName As String = ""
                    ' Kept after the loop for the recap year and the " through" month text. It
                    ' holds the date of the last record reached, even when the loop stops early.
                    sLastPaymentDate = sa(0)
                    Try
                        ' Day counts add up to the total shown on the totals row; a non-numeric
                        ' sa(8) is skipped without abandoning the record.
                        dOIDtotalPeriods += sa(8)
                    Catch
                    End Try
                    ' The row label is the day count followed by modfunGetAlphaMonthTickYear's
                    ' text for the record date.
                    sLineMonthName = sa(8) & " days, " & modfunGetAlphaMonthTickYear(sa(0))
                    Try
                        ' Column B, sa(1), is rebuilt from the stream's sa(2) and sa(3). It is
                        ' their difference when the annual premium exceeds the annual discount,
                        ' and their sum otherwise. Example: sa(2) 100.00 and sa(3) 12.50 give
                        ' 87.50 or 112.50. This uses sa(3) as received; sa(3) itself is replaced
                        ' further down.
                        If CDbl(samRecord(c05Annual_Premium)) > CDbl(samRecord(c04Annual_Discount)) Then
                            sa(1) = Format(CDbl(sa(2)) - CDbl(sa(3)), "#,##0.00")
                        Else
                            sa(1) = Format(CDbl(sa(2)) + CDbl(sa(3)), "#,##0.00")
                        End If
                    Catch
                    End Try

                    ' bmKillConvertibleDateMessageOnSchedule suppresses the conversion marker row
                    ' for one fill only, because the method resets it to False at its end.
                    If Not bmKillConvertibleDateMessageOnSchedule Then

                        If Trim(samRecord(c37ConvertibleDate)) <> "" Then
                            'Not odds/or evens
                            Dim sComaInConvertibleDate As String = ""
                            ' Matches the record to the conversion by year and month, so the
                            ' marker row lands just before that month's schedule row.
                            If modDateYYMM(sa(0)) = modDateYYMM(samRecord(c37ConvertibleDate)) Then
                                'needs quotes too!!
                                sLine = pfunLVNewWHITEFiller(modFunGetAlphaMonth(samRecord(c37ConvertibleDate)) & " " & Format(CType(samRecord(c37ConvertibleDate).Substring(3, 2), Double), "#") & ", " & samRecord(c37ConvertibleDate).Substring(6) & " To Convertible")
                                sLine.UseItemStyleForSubItems = False
                                With sLine
                                    .SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
                                    .SubItems.Add("Change: ")
                                    .SubItems(1).BackColor = ModColor.FColors.LblControl.BackColor
                                    .SubItems.Add("New " & Format(CDbl(samRecord(c38ConvertibleRate)), "#.00000") & "%")
                                    .SubItems(2).BackColor = ModColor.FColors.LblControl.BackColor
                                    ' A conversion that does not fall on the first of the month is
                                    ' flagged as pro-rated in the fourth cell.
                                    If samRecord(c37ConvertibleDate).Substring(3, 2) <> "01" Then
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
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                            End If
                        End If
                    End If

                    ' Field 16 is read only when sa has more than 16 entries. Its backslash parts
                    ' are: 0 the row label, 1 and 2 the new rates, and 3 a date whose day decides
                    ' the pro-rated note. Any failure in this block, such as too few parts, leaves
                    ' the row out without a message.
                    If UBound(sa) > 15 Then
                        Try 'Doubled entry for conversion!!
                            If sa(16) <> "" Then
                                Dim saa() As String = Split(sa(16), "\", -1, CompareMethod.Text)
                                If Trim(saa(0)) <> "" Then
                                    sLine = pfunLVNewWHITEFiller(saa(0))
                                    sLine.UseItemStyleForSubItems = False
                                    With sLine
                                        .SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
                                        .SubItems.Add("")
                                        .SubItems(1).BackColor = ModColor.FColors.LblControl.BackColor
                                        .SubItems.Add("New " & saa(1) & "%")
                                        .SubItems(2).BackColor = ModColor.FColors.LblControl.BackColor
                                        If saa(3).Substring(3, 2) <> "01" Then
                                            .SubItems.Add("Interest is pro-rated")
                                            .SubItems(3).BackColor = ModColor.FColors.LblControl.BackColor
                                        Else

                                            .SubItems.Add("")
                                        End If
                                        ' The fifth cell gets part 2 and the sixth part 1, each as
                                        ' "New ...%"; the third cell repeats part 1.
                                        .SubItems.Add("New " & saa(2) & "%")
                                        .SubItems(4).BackColor = ModColor.FColors.LblControl.BackColor
                                        .SubItems.Add("New " & saa(1) & "%")
                                        .SubItems(5).BackColor = ModColor.FColors.LblControl.BackColor
                                        .SubItems.Add("")
                                        .SubItems.Add("") 'Compound code
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                                End If
                            End If
                        Catch
                        End Try
                    End If

                    ' Field 14 is a par-reduction event. Parts 0 and 1 are label text, 2 is the
                    ' par reduction and 3 the resulting par. Part 4 is the compounded-interest
                    ' reduction, optionally followed by "|" and the compounded par. Part 5 is
                    ' summed into dCallReduction, 6 to 8 are inner-month balances, and 9 is the
                    ' third-cell text.
                    If UBound(sa) > 13 Then
                        If Trim(sa(14)) <> "" Then
                            Try
                                Dim saa() As String = Split(sa(14), "\", -1, CompareMethod.Text)
                                Dim sCompoundedPar As String = "0.00"
                                Try
                                    ' If part 4 has no "|", sab(1) throws after saa(4) has already
                                    ' been trimmed. The reduction amount therefore survives and
                                    ' the compounded par stays "0.00".
                                    Dim sab() As String = Split(saa(4), "|", -1, CompareMethod.Text)
                                    saa(4) = Trim(sab(0))
                                    sCompoundedPar = Trim(sab(1))
                                Catch ex As Exception

                                End Try
                                ' Example: ReduceParBy 5,000 and a compounded reduction of 125.50
                                ' give TotalReduction 5,125.50. Both parts must be numeric, or the
                                ' whole event block is skipped.
                                Dim sTotalReduction As String = Format(CDbl(saa(2)) + CDbl(saa(4)), "#,##0.00")

                                Dim sCounter As String = saa(1) & "  " & saa(0) & "   Total Reduction:" & sTotalReduction & "   ReduceParBy:" & saa(2) & "   Par:" & saa(3) & "   ReduceCompoundedInterestBy:" & saa(4) & "  CompoundPar:" & sCompoundedPar
                                sCounter = sCounter & "   Interest is pro-rated."

                                ' The inner-month balance row precedes the event only when part 7
                                ' is non-blank. All eight cells get the label colour, which works
                                ' only once the seven subitems are in.
                                If Trim(saa(7)) <> "" Then
                                    sLine = pfunLVNewWHITEFiller("Inner month balances")
                                    sLine.UseItemStyleForSubItems = False
                                    With sLine
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("as of: " & saa(6))
                                        .SubItems.Add(saa(7))
                                        .SubItems.Add(saa(8))
                                        For ijj = 0 To 7
                                            .SubItems(ijj).BackColor = ModColor.FColors.LblControl.BackColor
                                        Next
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                                End If

                                ' Event row: the label is parts 1 and 0. The following cells hold
                                ' part 9, the total reduction, the par reduction and the resulting
                                ' par, and the first six cells are coloured.
                                sLine = pfunLVNewWHITEFiller(saa(1) & " " & saa(0))
                                sLine.UseItemStyleForSubItems = False
                                With sLine
                                    .SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
                                    .SubItems.Add("")
                                    .SubItems(1).BackColor = ModColor.FColors.LblControl.BackColor
                                    .SubItems.Add(saa(9))
                                    .SubItems(2).BackColor = ModColor.FColors.LblControl.BackColor
                                    .SubItems.Add("TotalReduction:" & sTotalReduction)
                                    .SubItems(3).BackColor = ModColor.FColors.LblControl.BackColor
                                    .SubItems.Add("ReduceParBy:" & saa(2))
                                    .SubItems(4).BackColor = ModColor.FColors.LblControl.BackColor
                                    .SubItems.Add("Par:" & saa(3))
                                    .SubItems(5).BackColor = ModColor.FColors.LblControl.BackColor
                                    ' Part 4 is compared with 0 through VB's string-to-number
                                    ' conversion; a zero reduction leaves the last two cells
                                    ' blank.
                                    If saa(4) <> 0 Then
                                        .SubItems.Add("ReduceCompoundedInterestBy:" & saa(4))
                                        .SubItems.Add("CompoundedPar:" & sCompoundedPar)
                                    Else
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End If
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                                Try
                                    ' Par-reduction amounts are summed across records for the
                                    ' recap; a non-numeric part 5 is skipped.
                                    dCallReduction += saa(5)
                                Catch
                                End Try
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                    ' Field 19 is an increase-to-par event packed like field 14. Parts 0 and 1 are
                    ' the label, 2 the increase, 3 the new par, and 4 an amount optionally
                    ' followed by "|" and the compounded par. Part 5 and parts 9 to 10 are
                    ' inner-month values dated by part 6, and an optional part 13 is a new fee.
                    If UBound(sa) > 18 Then
                        If Trim(sa(19)) <> "" Then
                            Try
                                Dim saa() As String = Split(sa(19), "\", -1, CompareMethod.Text)
                                Dim sCounter As String = saa(1) & "  " & saa(0) & "   IncreaseToPar:" & saa(2) & "   NewPar:" & saa(3) & "   AcceleratedRecognition:" & saa(4)
                                sCounter = sCounter & "   Interest is pro-rated."
                                Dim sCompoundedPar As String = "0.00"
                                Try
                                    Dim sab() As String = Split(saa(4), "|", -1, CompareMethod.Text)
                                    saa(4) = Trim(sab(0))
                                    sCompoundedPar = Trim(sab(1))
                                Catch ex As Exception

                                End Try
                                If Trim(saa(9)) <> "" Then
                                    sLine = pfunLVNewWHITEFiller("Inner month balances")
                                    sLine.UseItemStyleForSubItems = False
                                    With sLine
                                        .SubItems.Add(saa(5))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("as of: " & saa(6))
                                        .SubItems.Add(saa(9))
                                        .SubItems.Add(saa(10))
                                        ' Only the first cell of this inner-month row is coloured,
                                        ' unlike the par-reduction row, which colours all eight.
                                        For ijj = 0 To 0
                                            .SubItems(ijj).BackColor = ModColor.FColors.LblControl.BackColor
                                        Next
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                                End If
                                '?? is below correct?
                                If UBound(saa) > 12 Then
                                    ' The fee row is added only when part 13 exists and is
                                    ' non-blank. Its failure is caught locally, so the "to Par"
                                    ' row still follows.
                                    Try
                                        If Trim(saa(13)) <> "" Then
                                            Dim scC As String
                                            scC = saa(0)
                                            ' With bmBondsCanHaveCHANGES set, "#" characters are
                                            ' removed from the label before display.
                                            If bmBondsCanHaveCHANGES Then
                                                scC = saa(0).Replace("#", "")
                                            End If
                                            sLine = pfunLVNewWHITEFiller(saa(1) & " " & scC & " New fee")
                                            sLine.UseItemStyleForSubItems = False
                                            With sLine
                                                .SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("NewFee:" & saa(13))
                                                .SubItems.Add("")
                                                .SubItems.Add(sCompoundedPar)
                                            End With
                                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)

                                        End If
                                    Catch ex As Exception

                                    End Try

                                End If

                                Dim scH As String
                                scH = saa(0)
                                If bmBondsCanHaveCHANGES Then
                                    scH = saa(0).Replace("#", "")
                                End If
                                ' Increase-to-par row: E shows the increase, F the new par and H
                                ' the compounded par. H stays "0.00" when part 4 had no "|".
                                sLine = pfunLVNewWHITEFiller(saa(1) & " " & scH & " to Par")
                                sLine.UseItemStyleForSubItems = False
                                With sLine
                                    .SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("IncreaseParBy:" & saa(2))
                                    .SubItems.Add("NewPar:" & saa(3))
                                    .SubItems.Add("")
                                    .SubItems.Add("CompoundedPar:" & sCompoundedPar)
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)

                            Catch ex As Exception

                            End Try
                        End If
                    End If


                    Dim sGroup As String = sa(20) & "|" & sa(21) & "|" & sa(22) & "|" & sa(23)  '??possible semiannual problem
                    ' Main schedule row: A is the month label, B blank, C sa(2), D the interest, E
                    ' sa(20), F sa(21), G sa(22) and H sa(23).
                    sLine = pfunLVNewWHITEFiller(sLineMonthName)
                    With sLine
                        .SubItems.Add("")
                        .SubItems.Add(sa(2)) 'possible EDouble for this whole routine??
                        ' Column D is recomputed as sa(20) minus sa(2) and written back to sa(3),
                        ' so the subtotals and totals below use this value. Example: sa(20) 130.00
                        ' and sa(2) 100.00 give 30.00. When sa(20) is 0, sa(3) becomes "0.00" and
                        ' the cell shows the c66CompoundingCash code with "=No compound".
                        Dim dInterest As Decimal = CDec(sa(20)) - CDec(sa(2))
                        If CDec(sa(20)) = 0 Then
                            'This is what on earth?? semi-annual?
                            sa(3) = "0.00"
                            .SubItems.Add("Code:" & samRecord(c66CompoundingCash) & "=No compound")
                        Else
                            sa(3) = Format(dInterest, "#,##0.00")
                            .SubItems.Add(sa(3))
                        End If
                        .SubItems.Add(sa(20))  '2005
                        Dim bPuttingInAccretion As Boolean = False
                        If bDoingAConvertibleBond Then
                        End If
                        '??? will be a convertible problem?
                        .SubItems.Add(sa(21))  '2006
                        ' Straight-line mode blanks E and F on screen only; the sums below still
                        ' add sa(20) and sa(21).
                        If ModFASB.bmVALREREL72DoingStraightLine Then
                            sLine.SubItems(4).Text = ""
                            sLine.SubItems(5).Text = ""
                        End If
                        .SubItems.Add(sa(22))
                        .SubItems.Add(sa(23))
                        Try
                            ' These form-level deferral and book value fields are overwritten on
                            ' each record. After the loop they hold the last record whose G and H
                            ' parsed as numbers.
                            dQuarterlyDeferralBalance = CDbl(sa(22))
                            dQuarterlyBookValue = CDbl(sa(23))
                            dAnnualDeferralBalance = CDbl(sa(22))
                            dAnnualBookValue = CDbl(sa(23))

                        Catch ex As Exception

                        End Try


                    End With

                    Try
                        With sLine
                            .UseItemStyleForSubItems = False
                            ' Column D of each schedule row gets ModColorST3.
                            .SubItems(3).BackColor = ModColor.ModColorST3
                        End With
                    Catch
                    End Try

                    ' In totals-only mode the month row is built but not added. The graph record
                    ' below still reads the list's last item, which is then whatever row was added
                    ' before it.
                    If Not bTotalsOnly Then
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                    End If

                    If bImportRecordisOID Then
                        If smOIDscheduleActualBeginDate <> "" Then
                            Try
                                If smOIDscheduleActualBeginDate.Substring(3, 2) <> "01" Then


                                    If (Not (sa(3) = 0)) Then


                                        If modDateYYMM(sa(0)) = modDateYYMM(smOIDscheduleActualBeginDate) Then       'Put up the change, a negative amount obviously.
                                            If modDateYYYY(samRecord(c03BO_Date)) < modDateYYYY(smOIDscheduleActualBeginDate) Then       '??whoops! caught late
                                                'did someone call just in time the very first month?
                                                If samRecord(c67CodeForTotalAtImport) <> 0 Then
                                                    sLine = pfunLVNewWHITEFiller(sa(3) & " reduced by " & samRecord(c67CodeForTotalAtImport) & " during Begin Date of " & ShowAnyDate(smOIDscheduleActualBeginDate))
                                                    With sLine
                                                        .SubItems.Add("")
                                                        .SubItems.Add("")
                                                        .SubItems.Add("")
                                                        .SubItems.Add("")
                                                        .SubItems.Add("")
                                                        .SubItems.Add("")
                                                        .SubItems.Add("")

                                                        .SubItems.Add(Format("", ""))
                                                        .SubItems.Add(Format("", ""))
                                                    End With
                                                    If bTotalsOnly Then
                                                    Else
                                                    End If

                                                End If
                                            End If
                                        End If

                                    End If

                                End If
                            Catch ex As Exception

                            End Try

                        End If
                    End If


                    ' The period subtotals restart when psubQuarterlyTotals returns True, and the
                    ' quarterly ones at the fiscal year-end month. A blank or non-numeric field
                    ' throws here and sends the record to the outer Catch. That skips its graph
                    ' entry, its normalisation and its totals.
                    dhSimpleSubTotal += CType(sa(1), Decimal)
                    dhDiscountSubTotal += CType(sa(2), Decimal)
                    dhPremiumSubTotal += CType(sa(3), Decimal)
                    dhRecognitionSubTotal += CType(sa(20), Decimal)
                    dhAccelerationSubTotal += CType(sa(21), Decimal)  'BUG for convertibleBond?

                    dhQuarterlyColumnBSubTotal += CType(sa(1), Decimal)
                    dhQuarterlyColumnCSubTotal += CType(sa(2), Decimal)
                    dhQuarterlyColumnDSubTotal += CType(sa(3), Decimal)
                    dhQuarterlyPremiumSubTotal += CType(sa(20), Decimal)
                    dhQuarterlyDiscountSubtotal += CType(sa(21), Decimal)

                    ''sa(0) is DATE!!
                    sLineMonthName = sa(0)
                    ' Sort key for the graph. Example: "03/31/2011" with 31 days becomes "2011-03
                    ' ", the modFunGetAlphaFullMonth text, then "/31".
                    Dim sComaInDate As String = sa(0).Substring(6, 4) & "-" & sa(0).Substring(0, 2) & " " & modFunGetAlphaFullMonth(sa(0))
                    sComaInDate = sComaInDate & "/" & sa(8)  'DDays
                    ' Graph fields are "1", the key, the last row's first cell, "0", then cells 1
                    ' to 7 of that row. A row with fewer than eight cells throws, and the outer
                    ' Catch clears the graph.
                    Dim sIC As String = ListView1.Items(ListView1.Items.Count - 1).SubItems(0).Text  'Last available bal
                    sGraphRecord = "1" & cmChar & sComaInDate & cmChar & sIC & cmChar & "0"
                    Dim counter As Integer = 0
                    For counter = 1 To 7
                        sGraphRecord = sGraphRecord & cmChar & ListView1.Items(ListView1.Items.Count - 1).SubItems(counter).Text
                    Next
                    alGraph.Add(sGraphRecord)

                    Dim ji As Integer
                    ' Blank or non-Decimal values in sa(1) to sa(4) become "0" before the Double
                    ' totals. This runs after the Decimal subtotals above, so it guards only the
                    ' running totals that follow.
                    For ji = 1 To 4
                        If Trim(sa(ji)) = "" Then
                            sa(ji) = "0"
                        Else
                            Try
                                Dim d As Decimal = CDec(sa(ji))
                            Catch
                                sa(ji) = "0"
                            End Try

                        End If
                    Next
                    ' Schedule-wide totals: sa(1) feeds the column B figure used in "Totals + Net
                    ' Sale". sa(2), sa(3), sa(20) and sa(21) feed columns C to F of the totals
                    ' row.
                    dOIDdeferral += sa(1)
                    dOIDsimpleinterest += sa(2)
                    dOIDcompounding += sa(3)
                    dOIDcashinterest += sa(20)
                    dOIDdiscount += sa(21)

                    'TESTING MIDDLE LINES QuarterlySummationSubtotal
                    Dim bLastRecordQuarterlyFinalPrintOne As Boolean = False
                    ' On the final record psubQuarterlyTotals is told to print its closing
                    ' subtotal.
                    If i = alRecords.Count - 1 Then
                        bLastRecordQuarterlyFinalPrintOne = True
                    End If

                    ' Snapshot of the quarterly B, C and D sums, taken before this record's reset.
                    ' After the loop they hold the sums since the last fiscal year-end reset,
                    ' including the final record. The recap shows them as the annual figures.
                    dhSubTotalColumnBBAnnual = dhQuarterlyColumnBSubTotal
                    dhSubTotalColumnCCAnnual = dhQuarterlyColumnCSubTotal
                    dhSubTotalColumnDDAnnual = dhQuarterlyColumnDSubTotal
                    Try
                        ' When psubQuarterlyTotals returns True, the five period subtotals restart
                        ' at zero for the next period.
                        If psubQuarterlyTotals(bShowQuarterlyTotals, ListView1, bLastRecordQuarterlyFinalPrintOne, iEndingFiscalMonth, sa(0), dhSimpleSubTotal, dhDiscountSubTotal, dhPremiumSubTotal, dhRecognitionSubTotal, dhAccelerationSubTotal, dhQuarterlyColumnBSubTotal, dhQuarterlyColumnCSubTotal, dhQuarterlyColumnDSubTotal, dhQuarterlyPremiumSubTotal, dhQuarterlyDiscountSubtotal) Then
                            dhSimpleSubTotal = 0
                            dhDiscountSubTotal = 0
                            dhPremiumSubTotal = 0
                            dhRecognitionSubTotal = 0
                            dhAccelerationSubTotal = 0
                        End If
                        ' Quarterly sums restart after the record whose month equals
                        ' iEndingFiscalMonth. Example: with 12, the "12/31/2011" record is still
                        ' counted and January starts from zero. A failure here is swallowed.
                        If iEndingFiscalMonth = CInt(sa(0).Substring(0, 2)) Then
                            dhQuarterlyColumnBSubTotal = 0
                            dhQuarterlyColumnCSubTotal = 0
                            dhQuarterlyColumnDSubTotal = 0
                            dhQuarterlyPremiumSubTotal = 0
                            dhQuarterlyDiscountSubtotal = 0
                        End If
                    Catch
                    End Try
                    '' end from middle lines

                    If i = alRecords.Count - 1 Then
                        ' The totals row is added only on the last record. Example: twelve monthly
                        ' periods summing to 365 days give "Totals: Days 365".
                        sLine = pfunLVNewWHITEFiller("Totals: Days " & Format(dOIDtotalPeriods, "#"))
                        sLine.UseItemStyleForSubItems = False

                        With sLine
                            .SubItems.Add("")
                            .SubItems.Add(Format(dOIDsimpleinterest, "#,##0.00"))
                            .SubItems.Add(Format(dOIDcompounding, "#,##0.00"))
                            .SubItems.Add(Format(dOIDcashinterest, "#,##0.00"))

                            ' The column F total appears only for convertible bonds, and
                            ' straight-line mode then blanks E and F as on the month rows.
                            If bDoingAConvertibleBond Then
                                .SubItems.Add(Format(dOIDdiscount, "#,##0.00"))
                            Else
                                .SubItems.Add(Format(" ", ""))
                            End If
                        End With
                        If ModFASB.bmVALREREL72DoingStraightLine Then
                            sLine.SubItems(4).Text = ""
                            sLine.SubItems(5).Text = ""
                        End If

                        With sLine
                            .SubItems.Add(Format(" ", ""))
                            .SubItems.Add(Format(" ", ""))
                        End With

                        With sLine
                            ' Eight cells are coloured, so the row needs the label plus seven
                            ' subitems added above.
                            .SubItems(0).BackColor = ModColor.ModColorST2
                            .SubItems(1).BackColor = ModColor.ModColorST2
                            .SubItems(2).BackColor = ModColor.ModColorST2
                            .SubItems(3).BackColor = ModColor.ModColorST2
                            .SubItems(4).BackColor = ModColor.ModColorST2
                            .SubItems(5).BackColor = ModColor.ModColorST2
                            .SubItems(6).BackColor = ModColor.ModColorST2
                            .SubItems(7).BackColor = ModColor.ModColorST2
                        End With

                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)


                        Try
                            ' When the last record carries field 12, its date text is kept for the
                            ' sold or redeemed note; a conversion failure leaves it empty.
                            If UBound(sa) > 11 Then
                                sScheduleStartMonth = ShowAnyDate(sa(12))

                            End If

                        Catch ex As Exception
                            sScheduleStartMonth = ""

                        End Try
                        ' Exit For ends the loop from inside the Try, so the report cash-basis
                        ' check below does not run for the final record.
                        Exit For
                    End If

                Catch
                    ' Any failure in a record discards all graph data gathered so far and hides
                    ' LabelF6. The loop continues with the next record, whose graph entry starts a
                    ' new list without the leading "C".
                    alGraph = New ArrayList
                    LabelF6.Visible = False
                End Try

                If bIWasCalledByReports Then
                    Try
                        ' what if they by chance have already called it at the END. AND then used their own Discount figure??
                        If Len(saFName(c47TaxYear)) >= Len("CashBasisYYMM") Then
                            If UCase(saFName(c47TaxYear).Substring(0, 9)) = "CASHBASIS" Then
                                If modDateYYMM(sa(0)) = saFName(c47TaxYear).Substring(9, 6) Then   ''Put up the change, a negative amount obviously.
                                    ' On a match before the last record, dhExpense is zeroed so no
                                    ' gain rows appear, and the termination flag is set. Either
                                    ' way the loop exits. Because the totals row is added only on
                                    ' the last record, a schedule stopped here ends without it.
                                    If i < alRecords.Count - 1 Then
                                        'if call happened midyear we still truncate even though we add Recognition above
                                        dhExpense = 0
                                        If bIShowedScheduleTerminationMessage Then
                                        Else
                                            bIShowedScheduleTerminationMessage = True
                                        End If
                                    End If
                                    Exit For
                                End If
                            End If
                        End If
                    Catch
                    End Try
                End If


            Next

            If bIWasCalledByReports Then
                Try
                    Dim ScheduleTerminationMessage As String = ""
                    Dim bCaseIsCashBasis As Boolean = False
                    Dim bnorecap As Boolean = False
                    ' bCaseIsCashBasis is set when the tax-year name starts with "CASHBASIS", and
                    ' bnorecap when it contains "NORECAP" anywhere. A name shorter than nine
                    ' characters sets neither.
                    If Len(saFName(c47TaxYear)) >= Len("CashBasis") Then
                        If UCase(saFName(c47TaxYear).Substring(0, 9)) = "CASHBASIS" Then
                            bCaseIsCashBasis = True

                        End If
                        If InStr(UCase(saFName(c47TaxYear)), "NORECAP") > 0 Then
                            bnorecap = True
                        End If
                        'Fails fine if no cashbasisYYYYpPERIODmm
                        Try
                            ' Characters 10 to 13 of the name are compared with the year in
                            ' smDate. When they match and the loop stopped early, the recap titles
                            ' get " through" and the last payment month.
                            Dim sYearCashBasis As String = saFName(c47TaxYear).Substring(9, 4)
                            Dim syearNow As String = smDate.Substring(6, 4)
                            If sYearCashBasis = syearNow Then  '?? can be scheduletermination now!! because of abs fix!
                                'da date is correct if paid monthly
                                If bIShowedScheduleTerminationMessage Then 'was just true
                                    'because CB imports could be a range prior to the schedule termination.
                                    ScheduleTerminationMessage = " through " & modFunGetAlphaFullMonth(sLastPaymentDate) & ", Import screen ending month"
                                End If 'bIShowedScheduleTerminationMessage Then
                            End If 'sYearCashBasis = syearNow Then
                        Catch ex As Exception

                        End Try
                    End If
                    Dim dTotalCashInterest As Double
                    ' Year-to-date cash interest comes from the c47CodeForFootnote field,
                    ' converted to Double; a non-numeric value throws and the recap Catch ends the
                    ' recap.
                    dTotalCashInterest = samRecord(c47CodeForFootnote)
                    ' Without NORECAP, accrual rows appear unless bmCostBasisAccounting is set,
                    ' followed by cash-basis rows when the name starts with CASHBASIS. With
                    ' NORECAP a short cash recap is shown instead.
                    If Not bnorecap Then    'This is for reducing interest retro filing cases.
                        If Not bmCostBasisAccounting Then
                            'BUG! This can't be done if would go negative!
                            'Can't take more than the original then at any time.
                            'If the total summary will be negative when the Reduced Interest is added, then just don't do it.
                            If Not dhExpense = 0 Then


                                Dim sGainOnSaleLabel As String = "+ GainOnSale"
                                ' The label becomes "Net Sale: <amount> -Col H" when c46NetSale is
                                ' non-zero; the amount in the next cell comes from
                                ' c36PercentorAnnual.
                                If samRecord(c46NetSale) <> 0 Then
                                    If samRecord(c46NetSale) <> 0 Then
                                        sGainOnSaleLabel = "Net Sale: " & samRecord(c46NetSale) & " -Col H"
                                    End If
                                End If

                                sLine = pfunLVNewWHITEFiller(sGainOnSaleLabel)
                                sLine.UseItemStyleForSubItems = False
                                With sLine
                                    .SubItems.Add(samRecord(c36PercentorAnnual))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems(0).BackColor = ModColor.ModColorST2
                                    .SubItems(1).BackColor = ModColor.ModColorST2
                                    .SubItems(2).BackColor = ModColor.ModColorST2
                                    .SubItems(3).BackColor = ModColor.ModColorST2
                                    .SubItems(4).BackColor = ModColor.ModColorST2
                                    .SubItems(5).BackColor = ModColor.ModColorST2
                                    .SubItems(6).BackColor = ModColor.ModColorST2
                                    .SubItems(7).BackColor = ModColor.ModColorST2
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)

                                sLine = pfunLVNewWHITEFiller("Totals + Net Sale")
                                sLine.UseItemStyleForSubItems = False
                                With sLine
                                    ' Example: dhExpense 150.00 and a column B total
                                    ' (dOIDdeferral) of 1,200.00 give 1,350.00.
                                    .SubItems.Add(Format(CDbl(dhExpense) + dOIDdeferral, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems(0).BackColor = ModColor.ModColorST2
                                    .SubItems(1).BackColor = ModColor.ModColorST2
                                    .SubItems(2).BackColor = ModColor.ModColorST2
                                    .SubItems(3).BackColor = ModColor.ModColorST2
                                    .SubItems(4).BackColor = ModColor.ModColorST2
                                    .SubItems(5).BackColor = ModColor.ModColorST2
                                    .SubItems(6).BackColor = ModColor.ModColorST2
                                    .SubItems(7).BackColor = ModColor.ModColorST2
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                            End If
                            ' Accelerated recognition and call reduction rows are added only when
                            ' dSubtotalAcceleratedRecognition is non-zero.
                            If dSubtotalAcceleratedRecognition <> 0 Then
                                sLine = pfunLVNewWHITEFiller("Due to Par reductions:")
                                With sLine
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                                sLine = pfunLVNewWHITEFiller("   Accelerated Recognition")
                                With sLine
                                    .SubItems.Add(Format(dSubtotalAcceleratedRecognition, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                                If dCallReduction <> 0 Then
                                    ' Call reductions are shown as a positive amount whatever the
                                    ' sign of their sum. Example: -2,500 prints 2,500.00.
                                    If dCallReduction < 0 Then
                                        dCallReduction = dCallReduction * -1
                                    End If
                                    sLine = pfunLVNewWHITEFiller("   Call Reduction(s)")
                                    With sLine
                                        .SubItems.Add(Format(dCallReduction, "#,##0.00"))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                                End If
                            End If
                            If samRecord(c45Purchased_Interest) <> 0 Then
                                If Not bCaseIsCashBasis Then
                                    'Error in Credit to Premium, the credit to discount is wrong as well?
                                    'BUG?? Since we are updating the Premium we must update the PREMIUM!
                                    sLine = pfunLVNewWHITEFiller("Memo item: Purchased Interest:")
                                    With sLine
                                        .SubItems.Add(samRecord(c45Purchased_Interest))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With
                                End If
                            End If
                            ' The year recap appears when a gain amount is present or in
                            ' cash-basis mode. Its title takes the year from the last payment
                            ' date, and the default title stays if that text is too short.
                            If Not (dhExpense = 0) Or bCaseIsCashBasis Then
                                Dim RecapName As String = "     Year to date Recap"
                                Try
                                    RecapName = "Recap for " & sLastPaymentDate.Substring(6, 4)
                                    If bCaseIsCashBasis Then
                                        RecapName = "Accrual Basis Recap for " & sLastPaymentDate.Substring(6, 4) & ScheduleTerminationMessage
                                    End If

                                Catch em As Exception
                                End Try
                                sLine = New ListViewItem(RecapName)
                                sLine.UseItemStyleForSubItems = False
                                sLine.SubItems(0).BackColor = ModColor.ModColorST5
                                With sLine
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                                sLine = New ListViewItem("Column C Monthly coupon Interest")
                                With sLine
                                    ' The C, D and B lines use the snapshots taken from the
                                    ' quarterly sums, not the full-schedule totals on the Totals
                                    ' row.
                                    .SubItems.Add(Format(dhSubTotalColumnCCAnnual, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)

                                sLine = New ListViewItem("Column D Recognition")
                                With sLine
                                    .SubItems.Add(Format(dhSubTotalColumnDDAnnual, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)

                                ' This line is labelled with the current header of the second
                                ' column rather than a fixed name.
                                sLine = New ListViewItem("Column " & ListView1.Columns(1).Text)
                                With sLine
                                    .SubItems.Add(Format(dhSubTotalColumnBBAnnual, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)

                                If Not (dhExpense = 0) Then
                                    Dim sGainOnSaleLabel As String = "+ GainOnSale"
                                    If samRecord(c46NetSale) <> 0 Then
                                        sGainOnSaleLabel = "Net Sale: " & samRecord(c46NetSale) & " -Col H"
                                    End If
                                    sLine = New ListViewItem(sGainOnSaleLabel)
                                    With sLine
                                        .SubItems.Add(samRecord(c36PercentorAnnual))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)

                                    sLine = New ListViewItem("Column B + Net Sale")
                                    With sLine
                                        ' Example: a column B annual figure of 900.00 plus
                                        ' c36PercentorAnnual 150 gives 1,050.00. A non-numeric
                                        ' field throws into the recap Catch.
                                        .SubItems.Add(Format(dhSubTotalColumnBBAnnual + CDec(samRecord(c36PercentorAnnual)), "#,##0.00"))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                                End If
                            End If
                        End If 'are bmCostBasisAccounting

                        ' Cash-basis recap: cash interest, purchased interest, the column D annual
                        ' figure and the gain amount combine into NetCashBasis.
                        If bCaseIsCashBasis Then
                            Dim RecapName As String = "     Year to date Recap"
                            Try
                                RecapName = "Cash Basis Recap for " & sLastPaymentDate.Substring(6, 4) & ScheduleTerminationMessage
                            Catch
                            End Try
                            sLine = New ListViewItem(RecapName)
                            sLine.UseItemStyleForSubItems = False
                            sLine.SubItems(0).BackColor = ModColor.ModColorST5
                            With sLine
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)

                            sLine = New ListViewItem("CashInterestYTD")
                            With sLine
                                .SubItems.Add(Format(CDbl(dTotalCashInterest), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                            Dim dPurchasedInterest As Double = samRecord(c45Purchased_Interest)
                            ' Purchased interest counts only when cash interest is non-zero, and
                            ' then it is negated. Otherwise it is reset to 0 and leaves
                            ' NetCashBasis unchanged.
                            If dPurchasedInterest <> 0 Then
                                If dTotalCashInterest <> 0 Then
                                    dPurchasedInterest = dPurchasedInterest * -1
                                    sLine = New ListViewItem("Minus Purchased Interest")
                                    With sLine
                                        .SubItems.Add(Format(dPurchasedInterest, "#,##0.00"))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With
                                Else
                                    sLine = New ListViewItem("Memo item: Purchased Interest= " & Format(CDbl(dPurchasedInterest), "#,##0.00"))
                                    dPurchasedInterest = 0
                                    With sLine
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With
                                End If
                            End If 'dPurchasedInterest 

                            Dim ddplus As String = "Plus discount"
                            Dim dCashDiscount As Double = CDbl(dhSubTotalColumnDDAnnual)
                            ' When the second column is headed "B=C-D", the column D figure is
                            ' treated as premium and negated.
                            If ListView1.Columns(1).Text = "B=C-D" Then
                                ddplus = "Minus premium"
                                dCashDiscount = dCashDiscount * -1
                            End If
                            sLine = New ListViewItem(ddplus)
                            With sLine
                                .SubItems.Add(Format(CDbl(dCashDiscount), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")

                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)

                            Dim sGainOnSaleLabel As String = "plus GainOnSale"
                            If samRecord(c46NetSale) <> 0 Then
                                sGainOnSaleLabel = "Plus Net Sale: " & samRecord(c46NetSale) & " -Col H"
                            End If

                            '?? Here to serve??
                            If Not (dhExpense = 0) Then
                                sLine = New ListViewItem(sGainOnSaleLabel)
                                With sLine
                                    .SubItems.Add(samRecord(c36PercentorAnnual))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                            End If

                            sLine = New ListViewItem("NetCashBasis")
                            With sLine
                                ' Example: cash interest 1,000.00, purchased interest -50.00,
                                ' discount 30.00 and gain 0 give 980.00.
                                .SubItems.Add(Format(dTotalCashInterest + dPurchasedInterest + dCashDiscount + CDbl(dhExpense), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                        End If
                    Else
                        ' NORECAP path: the title year comes from characters 10 to 13 of the
                        ' tax-year name, and stays plain "Recap" if the name is too short.
                        Dim sNoRecapName As String = "Recap"
                        Try
                            sNoRecapName = sNoRecapName & " for " & saFName(c47TaxYear).Substring(9, 4)
                        Catch
                        End Try
                        sLine = New ListViewItem(sNoRecapName)
                        sLine.UseItemStyleForSubItems = False
                        sLine.SubItems(0).BackColor = ModColor.ModColorST5
                        With sLine
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)

                        sLine = New ListViewItem("CashInterestYTD")
                        With sLine
                            .SubItems.Add(Format(dTotalCashInterest, "#,##0.00"))
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                        End With
                        ' Here purchased interest is negated whatever the cash interest is, unlike
                        ' the cash-basis path.
                        Dim dNoRecapPurchasedInterest As Double = samRecord(c45Purchased_Interest)
                        If dNoRecapPurchasedInterest <> 0 Then
                            dNoRecapPurchasedInterest = dNoRecapPurchasedInterest * -1
                        End If
                        sLine = New ListViewItem("Minus Purchased Interest")
                        With sLine
                            .SubItems.Add(Format(dNoRecapPurchasedInterest, "#,##0.00"))
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                        End With
                        sLine = New ListViewItem("NetCashBasis")
                        With sLine
                            ' Example: cash interest 1,000.00 and purchased interest 50 give
                            ' NetCashBasis 950.00.
                            .SubItems.Add(Format(dTotalCashInterest + dNoRecapPurchasedInterest, "#,##0.00"))
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
                    End If
                Catch ex As Exception

                End Try

            End If

            sFootNote = ShowAnyDate(samRecord(c03BO_Date)) & " to " & ShowAnyDate(samRecord(c22Income_Accrual))
            sLine = New ListViewItem(sFootNote)
            With sLine
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
            End With
            If Not sScheduleStartMonth = "" Then
                sLine = New ListViewItem("Sold/Redeemed: " & sScheduleStartMonth)
                With sLine
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                End With

            End If
            Dim footerCounter As Integer
            ' Eleven footer rows echo the form's labels and text boxes, each padded to eight
            ' cells. Case 3 shows the c67CodeForTotalAtImport field instead of a text box.
            For footerCounter = 0 To 10
                'Title, Principal, Rate, Coupons?, Term, NextCallDate, Next Call Price
                Select Case footerCounter
                    Case 0
                        sLine = New ListViewItem("Bond values:")
                    Case 1
                        sLine = New ListViewItem(Trim(LabelPrincipal.Text) & ": " & Trim(TboxPrincipal.Text))
                    Case 2
                        sLine = New ListViewItem(Trim(LabelRate.Text) & ": " & Trim(TboxRate.Text))
                    Case 3
                        sLine = New ListViewItem("Compounded: " & samRecord(c67CodeForTotalAtImport))  '?? should this be F1-Call?, maybe not.
                    Case 4
                        sLine = New ListViewItem(Trim(LabelTerm.Text) & ": " & Trim(TboxTerm.Text))
                    Case 5
                        sLine = New ListViewItem(Trim(LabelIncome.Text) & ": " & Trim(TboxIncome.Text))
                    Case 6
                        sLine = New ListViewItem(Trim(LblNewCallDate.Text) & ": " & Trim(TboxNewCallDate.Text))

                    Case 7
                        sLine = New ListViewItem(Trim(LblNewCallPrice.Text) & ": " & Trim(TboxNewCallPrice.Text))

                    Case 8
                        sLine = New ListViewItem(Trim(LabelConvertibleDate.Text) & ": " & Trim(TBoxConvertibleDate.Text))
                    Case 9
                        sLine = New ListViewItem(Trim(LabelConvertibleRate.Text) & ": " & Trim(TBoxConvertibleRate.Text))


                    Case 10
                        sLine = New ListViewItem(Trim(LabelCallDate.Text) & ": " & Trim(TBoxCallDate.Text))
                End Select

                With sLine

                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")

                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                    .SubItems.Add("")
                End With
                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)
            Next

            ' Graph totals are added only when alGraph holds more than two entries. That means the
            ' leading "C" plus at least two records, or three records after a Catch restarted the
            ' list.
            If alGraph.Count > 2 Then
                sGraphRecord = "T" & cmChar & "Totals"
                sGraphRecord = sGraphRecord & cmChar & " " 'leave this line alone!!
                sGraphRecord = sGraphRecord & cmChar & "0"
                Dim sns As String
                Dim iii As Integer = 1
                For iii = 1 To 7
                    If iii > 5 Then
                        ' Columns 6 and 7 come from the fourth row of the list with "SKIPT"
                        ' appended. Columns 1 to 5 come from the last row, which at this point is
                        ' the final footer row added above.
                        sns = ListView1.Items(3).SubItems(iii).Text & "SKIPT"
                    Else
                        sns = ListView1.Items(ListView1.Items.Count - 1).SubItems(iii).Text
                    End If
                    sGraphRecord = sGraphRecord & cmChar & sns
                Next
                alGraph.Add(sGraphRecord)
                ' LabelF6 is hidden only when qfunIsEitherThreadAlive returns False; otherwise its
                ' visibility is left as it was.
                If qfunIsEitherThreadAlive() Then
                Else
                    LabelF6.Visible = False
                End If

            Else

                ' With too few records for a graph, the list is emptied and LabelF6 hidden.
                alGraph = New ArrayList
                LabelF6.Visible = False

            End If

        Else
            ' Error branch: smFeed sequences are removed before the message becomes the text of a
            ' single row, whose first cell gets the error label colour.
            smRecalculatingCostBasisEIRerrormessage = smRecalculatingCostBasisEIRerrormessage.Replace(smFeed, "")
            sLine = New ListViewItem(smRecalculatingCostBasisEIRerrormessage)
            sLine.UseItemStyleForSubItems = False
            With sLine

                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")

                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
            End With
            sLine.SubItems(0).BackColor = ModColor.FColors.LblError.BackColor
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, sLine)

        End If

        ' Closes the batched update begun at the top and repaints the list before the status text
        ' is cleared.
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        Me.ListView1.Refresh()
        qsubDoing(False, "")

        ' The horizontal bar is synced to the finished list through ModListView.
        ModListView.psubListViewSetHorizontalBar(ListView1, LBar2)
        ' Resets the one-shot suppression of the conversion marker row, so the next fill shows it
        ' again.
        bmKillConvertibleDateMessageOnSchedule = False
        ModForm.qsubMoveCursor(alMoveCursorArray)
        ' The F2 and F3 labels and menu items are made available only after the list is complete.
        LabelF2.Visible = True
        LabelF3.Visible = True
        mMenuF2.Enabled = True
        mMenuF3.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub


End Class
