' Builds a month-by-month amortization schedule for the bond record held in the shared samRecord
' array and returns it as cmChar-delimited rows; a second function computes a par-weighted time to
' maturity. The schedule first turns the span from field 3 to the end date into a list of day
' counts, one per row. It then walks that list, folding in paydowns, par increases and rate
' changes found in ModFASBClients lists, and re-deriving the effective rate through
' ModFASBConvertibleCostBasis when terms change. It reads and writes flags and messages in ModFASB
' and ModFASBConvertibleCostBasis and writes results back into samRecord, so samRecord and those
' flags must be set before a call.
Option Strict Off
Option Explicit On
''' <summary>
''' Both functions are Friend, so only code in the same assembly can call them; the module declares
''' no fields and works through module-level values declared elsewhere.
''' </summary>
Module ModFASBConvertibleCyleVia

    ''' <summary>
    ''' Returns the schedule rows for the record in samRecord. With sCalcMonth the walk stops at
    ''' that month and leaves its compounding figures in fields 24, 25, 26 and 29, and a month
    ''' before field 3 yields one all-zero row. sEarly, when it parses as a date, ends the schedule
    ''' in its month. Exceptions while parsing the opening fields propagate to the caller, but any
    ''' exception inside the period walk is swallowed and an empty list is returned, so an empty
    ''' result means failure rather than a bond with no periods.
    ''' </summary>
    Friend Function modfunFASBConvertibleBondPaymentStreamCyleVia(ByVal bBumpYIELD As Boolean, ByVal sCalcMonth As String, ByVal sEarly As String) As System.Collections.ArrayList
        Dim dtEarlyDate As Date
        ' These module-level results are cleared per call so values from a previous record cannot
        ' leak into this one: the partial-call flag, the paid-off date, the error message that
        ' later doubles as the signal to stop walking, and the flag that hides the
        ' convertible-date message.
        ModFASBConvertibleCostBasis.bmThisRecordHadPartialCallInterestReversal = False
        If ModFASB.bmVALREREL72DoingStraightLine Then
        End If

        ModFASBConvertibleCostBasis.smVALREREL72BondWasPaidOffDate = ""
        ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
        ModFASBConvertibleCostBasis.bmKillConvertibleDateMessageOnSchedule = False
        Dim sRateChangeDoc As String = ""
        Dim sPaydownDoc As String = ""
        ' Field 42 carries the running par: it starts as field 2 and is rewritten after each
        ' increase, each paydown and each finished row.
        samRecord(42) = samRecord(2)
        Dim sIncreaseDoc As String = ""
        Try
            ' When field 46 holds a nonzero amount, field 36 is cleared here and only filled again
            ' in the row where an early date takes effect. A non-numeric field 46 makes CDbl
            ' throw, which is ignored, so field 36 keeps its value.
            If CDbl(samRecord(46)) <> 0 Then
                samRecord(36) = "0.00"
            End If
        Catch
        End Try

        Dim smREADthruDate As String
        smREADthruDate = samRecord(3)
        ' In interest-accrual mode the read-through date is the part of field 13 before the first
        ' smdot, but never earlier than field 3's date key; the day-by-day and bulk paths below
        ' zero month interest before it.
        If ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual Then
            smREADthruDate = Split(samRecord(13), smdot, -1, CompareMethod.Text)(0)
            If smREADthruDate = samRecord(3) Then
            End If
            If modDateYYYY(smREADthruDate) < modDateYYYY(samRecord(3)) Then
                smREADthruDate = samRecord(3)
            End If
        End If
        bBumpYIELD = False
        Dim s101 As New System.Collections.ArrayList
        ' dtIssueDate starts at field 3 but is reused as the date of the row being built: it is
        ' advanced after each row and becomes the early date when the walk ends on an early call.
        Dim dtIssueDate As Date = modGetDate(samRecord(3), True)
        Dim dtFirstPayDate As Date = modGetDate(samRecord(22), True)
        ' Par, premium or discount, and carrying come from fields 2, 8 and 29; dPremDiscOriginal
        ' keeps field 8's amount and later bounds the total accretion.
        Dim dPar As Double = CDbl(samRecord(2))
        Dim dPremDisc As Double = CDbl(samRecord(8))
        Dim dPremDiscOriginal As Double = dPremDisc
        Dim dCarrying As Double = CDbl(samRecord(29))
        Dim dTotalAccreted As Double = 0
        Dim sDoDiscountCalc As String = ""
        Dim sEarlyGlobal As String = sEarly
        Dim iMonthsAfterCall As Integer = 0
        ' A supplied early date on or after the field 43 date key is dropped from sEarly, while
        ' sEarlyGlobal keeps the caller's value for the checks that follow.
        If Trim(sEarly) <> "" AndAlso Trim(samRecord(43)) <> "" Then
            If modDateYYYY(sEarly) >= modDateYYYY(samRecord(43)) Then
                sEarly = ""
            End If
        End If

        Dim dImpactOfFirstAccrualCalc As Double = 0
        ' With a field 43 date, the end of the schedule depends on
        ' ModFASB.bmACalledCallableBondRequiresASaleDate. When that flag is set and no EIR
        ' recalculation is running, sDoDiscountCalc takes the field 43 date if there is no early
        ' date or the early date is not before it; that date marks the row where iMonthsAfterCall
        ' starts counting. Without the flag, the first pay date, and with it the last row, moves
        ' to the field 43 date.
        If Trim(samRecord(43)) <> "" Then
            If ModFASB.bmACalledCallableBondRequiresASaleDate And Not ModFASBConvertibleCostBasis.bmRecalculatingCostBasisEIR Then
                If sEarlyGlobal = "" Or modDateYYYY(sEarlyGlobal) >= modDateYYYY(samRecord(43)) Then
                    sDoDiscountCalc = samRecord(43)
                    ' A field 43 date on day 01 is stepped back one unit with modAddTime, the same
                    ' unit-1 call that advances dtLineDate by one row below, so the counting
                    ' starts in the row before.
                    If sDoDiscountCalc.Substring(3, 2) = "01" Then
                        sDoDiscountCalc = ChangeDateToMDY(modAddTime(modGetDate(sDoDiscountCalc, True), -1, 1))
                    End If
                End If
                ' sEarly gets the caller's value back here, undoing the clearing above; under this
                ' flag an early date past field 43 is still honoured in the row loop.
                sEarly = sEarlyGlobal
                ' When field 44 is not 100 and the early date has the same date key as field 43,
                ' the counting marker and the early date are both dropped and the schedule simply
                ' runs to the field 43 date.
                If CDbl(samRecord(44)) <> 100 Then
                    If modDateYYYY(samRecord(43)) = modDateYYYY(sEarly) Then
                        sDoDiscountCalc = ""
                        sEarly = ""
                        dtFirstPayDate = modGetDate(samRecord(43), True)
                    End If
                End If
            Else
                dtFirstPayDate = modGetDate(samRecord(43), True)
            End If

            ' With cost basis on and field 44 not 100, dImpactOfFirstAccrualCalc is the par
            ' difference at field 44 percent: par 1,000,000 with field 44 at 102 gives 20,000, and
            ' 98 gives -20,000. Final true-ups aim carrying at par plus this amount, and paydowns
            ' shrink it pro rata.
            If bmUseCostBasis Then
                If CDbl(samRecord(44)) <> 100 Then
                    dImpactOfFirstAccrualCalc = dPar * CDbl(samRecord(44)) / 100 - dPar
                End If
            End If
        End If

        ' Field 1 is reset from field 40 so the yield starts from the same source on every call;
        ' rate changes, increases and convertible switches below overwrite field 1 as they take
        ' effect.
        samRecord(1) = samRecord(40)
        Dim dYieldToUse As Double = CDbl(samRecord(1))
        Dim sConvertibleChangeDate As String = Trim(samRecord(37))
        Dim dEffectiveRate As Double = 0
        Dim dInterestIncomeTotal As Double = 0
        ' sLossReverseCompare keeps the trimmed early date text and is copied into each row; if it
        ' does not parse as a date it is blanked and all early-date handling is off for this call.
        Dim sLossReverseCompare As String = Trim(sEarly)
        Dim bContinueLossReverseCompare As Boolean = False
        If Trim(sLossReverseCompare) <> "" Then
            Try
                dtEarlyDate = modGetDate(sLossReverseCompare, True)
                bContinueLossReverseCompare = True
            Catch
                bContinueLossReverseCompare = False
                sLossReverseCompare = ""
            End Try
        End If
        ' The effective rate comes from field 34, copied into field 16; a blank, unparsable or
        ' zero value falls back to the yield, so a blank field 34 with a yield of 5 runs the
        ' schedule at an effective rate of 5.
        samRecord(16) = samRecord(34)
        Try
            dEffectiveRate = CDbl(samRecord(16))
        Catch
            dEffectiveRate = 0
        End Try
        If dEffectiveRate = 0 Then
            dEffectiveRate = dYieldToUse
        End If
        ' A calc month before the field 3 month produces a single row with zero interest and
        ' accretion, par from field 2 and carrying from field 29; fields 24 and 25 are zeroed,
        ' field 16 takes the yield and field 26 takes field 8 first.
        If Trim(sCalcMonth) <> "" AndAlso modDateYYMM(sCalcMonth) < modDateYYMM(samRecord(3)) Then
            samRecord(24) = "0.00"
            samRecord(25) = "0.00"
            If samRecord(26) <> samRecord(8) Then
                Dim sCarryingVersusPurchase As String = samRecord(26) & "  |  " & samRecord(8)
            End If
            samRecord(16) = samRecord(1)
            samRecord(26) = samRecord(8)
            ' This row uses the same 24 cmChar positions as the rows built in the walk, so readers
            ' of the list parse it the same way.
            s101.Add(sCalcMonth & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(2) & cmChar & samRecord(26) & cmChar & samRecord(29) & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & cmChar & "0" & cmChar & sPaydownDoc & cmChar & cmChar & sRateChangeDoc & cmChar & "0.00" & cmChar & "0.00" & cmChar & sIncreaseDoc & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(2))
            modfunFASBConvertibleBondPaymentStreamCyleVia = s101
            Exit Function
        End If

        Dim dMonthInterest As Double = 0
        Dim dInterestCumulative As Double = 0
        Dim dCompoundInterest As Double = 0
        Dim dCompoundAccumulated As Double = 0
        Dim dCompoundApplied As Double = 0
        ' dCompoundPar starts at par and grows by applied compound interest; its excess over par
        ' is what a paydown retires first.
        Dim dCompoundPar As Double = dPar
        Dim iRun As Integer = 0
        Try
            For iRun = 1 To 1
                Dim dTotalDays As Double = 0
                ' Field 21 chooses the day basis: 360 gives 30-day months over a 360-day year; 361
                ' gives actual month lengths over 360; 365 gives actual lengths with February
                ' fixed at 28 over 365; 366 gives actual lengths over 365 or 366 by year. Any
                ' other number uses actual month lengths over that many days, and a non-numeric
                ' value throws and empties the result.
                Dim iDayBasis As Integer = CInt(samRecord(21))
                Dim bVALREREL72Accruing As Boolean = True
                ' bVALREREL72Accruing True means carrying value rises toward par, the discount side.
                ' False means it falls, the premium side. Under choice "40", field 6 decides the
                ' side and the premium or discount is re-derived from carrying value.
                Select Case ModDocVALREREL.smUSCchoice
                    Case "40"
                        If samRecord(6) <> "D" Then
                            bVALREREL72Accruing = False
                            dPremDisc = dCarrying - dPar
                        Else
                            dPremDisc = dPar - dCarrying
                        End If
                    Case Else
                        ' Outside choice "40", the premium side is chosen when field 5 exceeds
                        ' field 4; equal values stay on the discount side.
                        If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
                            bVALREREL72Accruing = False
                        End If
                End Select

                Dim dCompoundFrequency As Double = 1
                Dim vDateRange101 As New ArrayList
                Dim lMonthCount101 As Long
                ' The row count is the modCalcTime result from field 3's date to the first pay
                ' date, plus one; a result of 0 gives a single row that is both first and last and
                ' is trimmed at both ends.
                lMonthCount101 = modCalcTime(dtIssueDate, dtFirstPayDate, 1)
                lMonthCount101 += 1
                Dim iHoldDayOfMonthEnd101 As Integer = dtFirstPayDate.Day
                Dim iHoldDayOfMonthStart101 As Integer = dtIssueDate.Day
                Dim dtMonth101 As Date = dtIssueDate
                Dim iMonth101 As Integer
                For iMonth101 = 1 To CInt(lMonthCount101)
                    Dim iDaysInPeriod101 As Integer = 30
                    Dim dDaysInMonth101 As Double = 30
                    ' Outside the 360 basis, each row's month is field 3's date stepped forward by
                    ' modAddTime, and its length is that month's actual day count.
                    If iDayBasis <> 360 Then
                        dtMonth101 = modAddTime(dtIssueDate, iMonth101 - 1, 1)
                        iDaysInPeriod101 = Date.DaysInMonth(dtMonth101.Year, dtMonth101.Month)
                        If iDayBasis = 365 AndAlso dtMonth101.Month = 2 Then
                            iDaysInPeriod101 = 28
                        End If
                        dDaysInMonth101 = iDaysInPeriod101
                    End If
                    Dim dDaysInYear101 As Double = iDayBasis
                    ' On the 366 basis the year length is 366 in a year divisible by four and 365
                    ' otherwise; 361 becomes 360 while months keep their actual lengths.
                    If dDaysInYear101 = 366 Or dDaysInYear101 = 361 Then
                        If dDaysInYear101 = 361 Then
                            dDaysInYear101 = 360
                        Else
                            Dim dYear101 As Double = dtMonth101.Year
                            If dYear101 = 2000 Or dYear101 Mod 4 = 0 Then
                                dDaysInYear101 = 366
                            Else
                                dDaysInYear101 = 365
                            End If
                        End If
                    End If
                    ' The first row counts from the start day through the end of its month: a
                    ' 31-day month entered on the 15th gives 31 + 1 - 15 = 17 days. On the 360
                    ' basis each month counts 30, and a start day of 31 adds one more to the
                    ' adjustment, giving 30 + 2 - 31 = 1 day rather than 0.
                    If iMonth101 = 1 Then
                        Dim iStartAdjust As Integer = 1
                        If iDayBasis = 360 AndAlso iHoldDayOfMonthStart101 > iDaysInPeriod101 Then
                            If iDaysInPeriod101 < 30 Then
                                iStartAdjust += 30 - iDaysInPeriod101
                            Else
                                iStartAdjust += 1
                            End If
                        End If
                        iDaysInPeriod101 = iDaysInPeriod101 + iStartAdjust - iHoldDayOfMonthStart101
                    End If
                    ' The last row runs up to the day before the first pay day, so a pay day on
                    ' the 15th gives 14 days. With a single row the pay day is capped at the month
                    ' length and the span is pay day minus start day: start on the 10th and pay on
                    ' the 25th gives 15 days.
                    If iMonth101 = CInt(lMonthCount101) Then
                        If iMonth101 = 1 Then
                            If iHoldDayOfMonthEnd101 > CInt(dDaysInMonth101) Then
                                iHoldDayOfMonthEnd101 = CInt(dDaysInMonth101)
                            End If
                            iHoldDayOfMonthEnd101 = iHoldDayOfMonthEnd101 - iHoldDayOfMonthStart101
                            iHoldDayOfMonthEnd101 = iHoldDayOfMonthEnd101 + 1
                        ElseIf iDaysInPeriod101 < iHoldDayOfMonthEnd101 Then
                            iHoldDayOfMonthEnd101 = iDaysInPeriod101
                        End If
                        iDaysInPeriod101 = iHoldDayOfMonthEnd101 - 1
                    End If
                    ' Rows with no days, such as a last row whose pay day is the 1st, are left
                    ' out, so the list can hold fewer entries than the row count.
                    If iDaysInPeriod101 > 0 Then
                        dTotalDays += iDaysInPeriod101
                        ' Each entry stores days in the row, days in the year and days in the
                        ' month, joined by cmChar; the walk reads them back by position.
                        vDateRange101.Add(Format(iDaysInPeriod101, "#0") & cmChar & Format(dDaysInYear101, "#0") & cmChar & Format(dDaysInMonth101, "#0"))
                    End If
                Next

                Dim dPeriodAccretion As Double = 0
                Dim dTotalCouponInterest As Double = 0
                Dim dTotalEffectiveInterest As Double = 0
                Dim dtLineDate As Date = dtIssueDate
                ' dConvertibleRate starts from field 39 and is the stated-interest rate whenever
                ' field 37 is not blank. bConvertibleRateActive lives across rows; once a rate
                ' change or par increase clears it, no later convertible switch is applied.
                Dim dConvertibleRate As Double = CDbl(samRecord(39))
                Dim bConvertibleRateActive As Boolean = True
                ' sResetFirstLine starts with field 30 and grows with each rate change's date and
                ' rate; it is handed to the EIR recalculation and emptied once a recalculation
                ' succeeds.
                Dim sResetFirstLine As String = samRecord(30) & " as of "
                Dim sCompoundInterest As String = "0.00"
                Dim sCompoundAccumulated As String = "0.00"
                Dim sCompoundApplied As String = "0.00"
                Dim sCompoundPar As String = Format(dCompoundPar, "#,##0.00")
                ' Each pass builds one row from one entry: it trims days for an early date, looks
                ' up the month's events, accrues interest either day by day when an event falls in
                ' the month or in bulk otherwise, works out accretion and carrying, and appends
                ' the row.
                For iMonth101 = 0 To vDateRange101.Count - 1
                    ' iMonthsAfterCall becomes 1 in the row whose month matches sDoDiscountCalc;
                    ' in each later row it grows by one, the convertible and effective rates are
                    ' set to zero, and the checks for values above 1 zero stated interest.
                    If iMonthsAfterCall > 0 Then
                        iMonthsAfterCall += 1
                        dConvertibleRate = 0
                        dEffectiveRate = dConvertibleRate
                    End If
                    If sDoDiscountCalc <> "" AndAlso modDateYYMM(sDoDiscountCalc) = modDateYYMM(ChangeDateToMDY(dtIssueDate)) Then
                        iMonthsAfterCall = 1
                    End If
                    Dim dNewRate As Double = 0
                    Dim bBondRateChangeNEW As Boolean = False
                    Dim sChangeBondRateDocLine() As String = Nothing
                    Dim dRateChangeDay As Double = 0
                    Dim sRateChangeDate As String = ""
                    Dim dAddToPar As Double = 0
                    Dim dBookValueIncrease As Double = 0
                    Dim bIncreaseToPar As Boolean = False
                    Dim dIncreaseDay As Double = 0
                    Dim sIncreaseToParDate As String = ""
                    Dim sIncreaseToParDocLine() As String = Nothing
                    Dim bConvertibleSwitched As Boolean = False
                    ' The entry splits back into days in the row, days in the year and days in the
                    ' month; the first two drive interest, while the third bounds the day loop and
                    ' the accrual loop.
                    Dim sDateRangeLine() As String = Split(CStr(vDateRange101(iMonth101)), CStr(cmChar), -1, CompareMethod.Text)
                    Dim dDaysThisLine As Double = CDbl(sDateRangeLine(0))
                    Dim dDaysInYear As Double = CDbl(sDateRangeLine(1))
                    Dim bEarlyCallDetected As Boolean = False
                    ' The early date takes effect only in the row whose month key matches it. With
                    ' ModFASB.bmACalledCallableBondRequiresASaleDate off, an early date later than
                    ' the field 43 date key is ignored; a failure in that check is swallowed and
                    ' the early date still applies.
                    If bContinueLossReverseCompare AndAlso modDateYYMM(ChangeDateToMDY(dtIssueDate)) = modDateYYMM(ChangeDateToMDY(dtEarlyDate)) Then
                        Dim bUseEarlyDate As Boolean = True
                        Try
                            If Not ModFASB.bmACalledCallableBondRequiresASaleDate AndAlso samRecord(43) <> "" AndAlso modDateYYYY(ChangeDateToMDY(dtEarlyDate)) > modDateYYYY(samRecord(43)) Then
                                bUseEarlyDate = False
                            End If
                        Catch
                        End Try
                        If bUseEarlyDate Then
                            bEarlyCallDetected = True
                            If dDaysThisLine > 0 Then
                                Dim dEarlyDay As Double = dtEarlyDate.Day
                                ' The row's days stop before the early date: in the first row they
                                ' are the early day minus the start day (start on the 5th, early
                                ' on the 20th gives 15), in later rows at most the early day minus
                                ' one (19 for the 20th). Negative results become 0.
                                If iMonth101 = 0 Then
                                    dDaysThisLine = dEarlyDay - dtIssueDate.Day
                                Else
                                    dEarlyDay -= 1
                                    If dDaysThisLine > dEarlyDay Then
                                        dDaysThisLine = dEarlyDay
                                    End If
                                End If
                                If dDaysThisLine < 0 Then
                                    dDaysThisLine = 0
                                End If
                            End If
                        End If
                    End If
                    ' dDaysBeforeSwitch and dDaysAfterSwitch split the row at a convertible
                    ' switch; without a switch all days stay before it and dSwitchRate equals the
                    ' current yield, so the bulk path charges one rate.
                    Dim dDaysBeforeSwitch As Double = dDaysThisLine
                    Dim dDaysOriginal As Double = dDaysThisLine
                    Dim dDaysAfterSwitch As Double = 0
                    Dim dSwitchRate As Double = dYieldToUse
                    ' dtLineDate steps one unit per row with modAddTime and supplies the month
                    ' keys for event lookups, while dtIssueDate supplies the row's printed date.
                    If iMonth101 > 0 Then
                        dtLineDate = modAddTime(dtLineDate, 1, 1)
                    End If
                    Dim sLineDate As String = ChangeDateToMDY(dtLineDate)
                    Dim bPaydownPending As Boolean = False
                    Dim dConvertibleSwitchDay As Double = 0
                    ' During an EIR recalculation the convertible date is ignored, and the
                    ' paydown, increase and rate change lookups below are skipped too, so none of
                    ' those events enter the recalculated stream.
                    If ModFASBConvertibleCostBasis.bmRecalculatingCostBasisEIR Then
                        sConvertibleChangeDate = ""
                    End If
                    Dim dPremiumPaydown As Double = 0
                    Dim bConvertibleThisMonth As Boolean = False
                    ' The switch day is the day part of field 37. If an early date is detected in
                    ' this row and the switch month is on or after the early month, no switch
                    ' happens; bPaydownPending instead forces the day-by-day path although no
                    ' paydown has been found.
                    If Trim(sConvertibleChangeDate) <> "" AndAlso modDateYYMM(sLineDate) = modDateYYMM(sConvertibleChangeDate) Then
                        dConvertibleSwitchDay = CDbl(sConvertibleChangeDate.Substring(3, 2))
                        bConvertibleThisMonth = True
                        If bEarlyCallDetected AndAlso modDateYYMM(sConvertibleChangeDate) >= modDateYYMM(ChangeDateToMDY(dtEarlyDate)) Then
                            bConvertibleThisMonth = False
                            bPaydownPending = True
                            dConvertibleSwitchDay = 0
                        End If
                    End If
                    ' Event texts are cleared per row so a paydown, rate change or increase
                    ' appears only in the row of its month.
                    sPaydownDoc = ""
                    sRateChangeDoc = ""
                    sIncreaseDoc = ""
                    Dim dCouponInterest As Double = 0
                    dCompoundInterest = 0
                    Dim dEffectiveInterest As Double = 0
                    Dim dStatedInterest As Double = 0
                    Dim sCouponInterest As String = "0.00"
                    Dim sEffectiveInterest As String = "0.00"
                    Dim sStatedInterest As String = "0.00"
                    Dim bApplyAccretion As Boolean = False
                    sCompoundInterest = Format(dCompoundInterest, "#,###.00")
                    sCompoundAccumulated = Format(dCompoundAccumulated, "#,##0.00")
                    sCompoundApplied = Format(dCompoundApplied, "#,##0.00")
                    sCompoundPar = Format(dCompoundPar, "#,##0.00")
                    dMonthInterest = 0
                    ' In the month named by ModFASB.smOIDFirstAmortizationMonth, effective minus
                    ' coupon interest for the days before its day is stored once in
                    ' dmOIDFirstMonthReductionAmount. Days count from the purchase day when field
                    ' 3 is in that month: day 16 with purchase on the 10th gives 6 days, otherwise
                    ' day 16 gives 15. The marker is cleared after use or on error, and the
                    ' Finally block zeroes the interim amounts so the row's own interest starts
                    ' from zero.
                    If ModFASB.smOIDFirstAmortizationMonth <> "" AndAlso modDateYYMM(sLineDate) = modDateYYMM(ModFASB.smOIDFirstAmortizationMonth) Then
                        Try
                            Dim dOIDDays As Double = CDbl(ModFASB.smOIDFirstAmortizationMonth.Substring(3, 2))
                            If dOIDDays > 1 Then
                                If modDateYYMM(samRecord(3)) = modDateYYMM(ModFASB.smOIDFirstAmortizationMonth) Then
                                    Dim dPurchaseDay As Double = CDbl(samRecord(3).Substring(3, 2))
                                    If dPurchaseDay < dOIDDays Then
                                        dOIDDays -= dPurchaseDay
                                    Else
                                        dOIDDays = 0
                                    End If
                                Else
                                    dOIDDays -= 1
                                End If
                                If dOIDDays > 0 Then
                                    dCouponInterest = dPar * (dYieldToUse / 100) * dOIDDays / dDaysInYear
                                    sCouponInterest = Format(dCouponInterest, "#,###.00")
                                    dCouponInterest = CDbl(sCouponInterest)
                                    dEffectiveInterest = dCarrying * (dEffectiveRate / 100) * dOIDDays / dDaysInYear
                                    sEffectiveInterest = Format(dEffectiveInterest, "#,###.00")
                                    dEffectiveInterest = CDbl(sEffectiveInterest)
                                    ModFASB.dmOIDFirstMonthReductionAmount = CDbl(Format(dEffectiveInterest - dCouponInterest, "#,##0.00"))
                                End If
                                ModFASB.smOIDFirstAmortizationMonth = ""
                            End If
                        Catch
                            ModFASB.smOIDFirstAmortizationMonth = ""
                            ModFASB.dmOIDFirstMonthReductionAmount = 0
                        Finally
                            dCouponInterest = 0
                            dEffectiveInterest = 0
                        End Try
                    End If
                    Dim dPaydownAmount As Double = 0
                    Dim dPaydownDay As Double = 0
                    Dim dPaydownReduction As Double = 0
                    Dim sParValueReductionPDown() As String = Nothing
                    Dim sPaydownDate As String = ""
                    ' Event lookups key on field 30 up to the first smdiamond, with asterisks
                    ' removed, followed by smdot and the row's year and month, taken from
                    ' positions 6-9 and 0-1 of the row date text.
                    Dim sVALREREL72DiscountLine As String = samRecord(30)
                    If InStr(sVALREREL72DiscountLine, smdiamond) > 0 Then
                        sVALREREL72DiscountLine = Split(sVALREREL72DiscountLine, smdiamond, -1, CompareMethod.Text)(0)
                    End If
                    Dim dDeferredLoss As Double = 0
                    Dim dDEFERREDPay As Double = 0

                    ' Paydowns are skipped when only partial-call interest is being calculated or
                    ' an EIR recalculation is running. A found entry, split on smdot, gives the
                    ' label in element 0, the date in element 1 (day at positions 3-4), the amount
                    ' in element 2, and optional deferred amounts in elements 3 and 4.
                    If Not ModFASBConvertibleCostBasis.bmOnlyCalculatingInterestOnPartialCall Then
                        If Not ModFASBConvertibleCostBasis.bmRecalculatingCostBasisEIR Then
                            If ModFASBClients.alFASBLoanPaydownNumbers.Count > 0 Then
                                Try
                                    Dim sPullBACKkey As String
                                    sPullBACKkey = sVALREREL72DiscountLine
                                    If sPullBACKkey.Substring(Len(sPullBACKkey) - 1, 1) = "*" Then
                                        sPullBACKkey = sPullBACKkey.Replace(sPullBACKkey.Substring(Len(sPullBACKkey) - 1, 1), "")
                                    End If
                                    sPullBACKkey = sPullBACKkey & smdot & sLineDate.Substring(6, 4) & sLineDate.Substring(0, 2)
                                    Dim iThisPaydownNUM As Integer
                                    iThisPaydownNUM = ModFASBClients.alFASBLoanPaydownNumbers.IndexOf(sPullBACKkey)
                                    If iThisPaydownNUM >= 0 Then
                                        sParValueReductionPDown = Split(CStr(ModFASBClients.alFASBLoanPaydownAmounts(iThisPaydownNUM)), smdot, -1, CompareMethod.Text)
                                        dPaydownAmount = CDbl(sParValueReductionPDown(2))
                                        If dPaydownAmount <> 0 Then
                                            bPaydownPending = True
                                            dPaydownDay = CDbl(sParValueReductionPDown(1).Substring(3, 2))
                                            sPaydownDate = ShowAnyDate(sParValueReductionPDown(1))
                                            Dim dParDifference As Double
                                            ' When compound par exceeds par, the paydown first
                                            ' retires that excess as dPremiumPaydown: compound par
                                            ' 1,010,000 over par 1,000,000 with a 50,000 paydown
                                            ' gives a premium part of 10,000 and 40,000 left to
                                            ' reduce par, while a 6,000 paydown is taken wholly as
                                            ' premium.
                                            dParDifference = dCompoundPar - dPar
                                            If dParDifference > 0 Then
                                                If dPaydownAmount >= dParDifference Then
                                                    dPremiumPaydown = dParDifference
                                                    dPaydownAmount -= dPremiumPaydown
                                                Else
                                                    dPremiumPaydown = dPaydownAmount
                                                    dPaydownAmount = 0
                                                End If
                                            End If
                                            Try
                                                If UBound(sParValueReductionPDown) > 2 Then
                                                    dDeferredLoss = CDbl(sParValueReductionPDown(3))
                                                    dDEFERREDPay = CDbl(sParValueReductionPDown(4))
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    End If
                                Catch
                                    ' A failure in the lookup, such as a key too short for the
                                    ' substrings or a bad amount, cancels this month's paydown
                                    ' amount instead of stopping the schedule.
                                    dPaydownReduction = 0
                                    dPaydownAmount = 0
                                    dPaydownDay = 0
                                End Try
                            End If
                        End If
                    End If

                    ' Par increases use the same key form. Element 2 is the amount added to par,
                    ' element 4 a book value change, element 1 the date, element 3 an optional new
                    ' yield, and element 0 the label handed to the EIR recalculation; a zero
                    ' amount leaves the month unaffected.
                    If Not ModFASBConvertibleCostBasis.bmRecalculatingCostBasisEIR Then
                        If ModFASBClients.alFASBLoanIncreaseNumbers.Count > 0 Then
                            Try
                                Dim sIncreaseKey As String
                                sIncreaseKey = sVALREREL72DiscountLine
                                If sIncreaseKey.Substring(Len(sIncreaseKey) - 1, 1) = "*" Then
                                    sIncreaseKey = sIncreaseKey.Replace(sIncreaseKey.Substring(Len(sIncreaseKey) - 1, 1), "")
                                End If
                                sIncreaseKey = sIncreaseKey & smdot & sLineDate.Substring(6, 4) & sLineDate.Substring(0, 2)
                                Dim iThisIncreaseLoanNUM As Integer
                                iThisIncreaseLoanNUM = ModFASBClients.alFASBLoanIncreaseNumbers.IndexOf(sIncreaseKey)
                                If iThisIncreaseLoanNUM >= 0 Then
                                    sIncreaseToParDocLine = Split(CStr(ModFASBClients.alFASBLoanIncreaseAmounts(iThisIncreaseLoanNUM)), smdot, -1, CompareMethod.Text)
                                    dAddToPar = CDbl(sIncreaseToParDocLine(2))
                                    If dAddToPar <> 0 Then
                                        bIncreaseToPar = True
                                        dBookValueIncrease = CDbl(sIncreaseToParDocLine(4))
                                        dIncreaseDay = CDbl(sIncreaseToParDocLine(1).Substring(3, 2))
                                        sIncreaseToParDate = ShowAnyDate(sIncreaseToParDocLine(1))
                                    End If
                                End If
                            Catch
                                dPaydownReduction = 0
                                dPaydownAmount = 0
                                dIncreaseDay = 0
                                dBookValueIncrease = 0
                            End Try
                        End If
                    End If

                    If Not ModFASBConvertibleCostBasis.bmRecalculatingCostBasisEIR Then
                        ' Rate changes are looked up only while
                        ' ModFASBClients.bmCostBasisRateChangeOkay is set. Element 2 is the new
                        ' yield, element 1 the date and element 0 the label for the rate change
                        ' text; the date and rate are also appended to sResetFirstLine.
                        If ModFASBClients.bmCostBasisRateChangeOkay Then
                            If ModFASBClients.alFASBLoanRateChangeNumbers.Count > 0 Then
                                Try
                                    Dim sThisRateChangeLoanKey As String
                                    sThisRateChangeLoanKey = sVALREREL72DiscountLine
                                    If sThisRateChangeLoanKey.Substring(Len(sThisRateChangeLoanKey) - 1, 1) = "*" Then
                                        sThisRateChangeLoanKey = sThisRateChangeLoanKey.Replace(sThisRateChangeLoanKey.Substring(Len(sThisRateChangeLoanKey) - 1, 1), "")
                                    End If
                                    sThisRateChangeLoanKey = sThisRateChangeLoanKey & smdot & sLineDate.Substring(6, 4) & sLineDate.Substring(0, 2)
                                    Dim iFound1 As Integer
                                    iFound1 = ModFASBClients.alFASBLoanRateChangeNumbers.IndexOf(sThisRateChangeLoanKey)
                                    If iFound1 >= 0 Then
                                        sChangeBondRateDocLine = Split(CStr(ModFASBClients.alFASBLoanRateChangeRates(iFound1)), smdot, -1, CompareMethod.Text)
                                        dNewRate = CDbl(sChangeBondRateDocLine(2))
                                        bBondRateChangeNEW = True
                                        dRateChangeDay = CDbl(sChangeBondRateDocLine(1).Substring(3, 2))
                                        sRateChangeDate = sChangeBondRateDocLine(1)
                                        sResetFirstLine = sResetFirstLine & " " & ShowAnyDate(sRateChangeDate) & ", new rate of " & sChangeBondRateDocLine(2)
                                        ' A rate change dated on or before the convertible date
                                        ' cancels the convertible switch for the rest of the walk;
                                        ' on a run without a calc month the flag that hides the
                                        ' convertible-date message is raised as well.
                                        If sConvertibleChangeDate <> "" Then
                                            If modDateYYYY(sRateChangeDate) <= modDateYYYY(sConvertibleChangeDate) Then
                                                sConvertibleChangeDate = ""
                                                If sCalcMonth = "" Then
                                                    ModFASBConvertibleCostBasis.bmKillConvertibleDateMessageOnSchedule = True
                                                End If
                                            End If
                                        End If
                                    End If
                                Catch
                                    dNewRate = 0
                                    bBondRateChangeNEW = False
                                    dRateChangeDay = 0
                                    sRateChangeDate = ""
                                End Try
                            End If
                        End If
                    End If

                    ' In the bulk path the switch takes effect from its day: the rate becomes
                    ' field 38, field 1 follows, and a switch on day 1 moves all of the row's days
                    ' to the new rate.
                    If bConvertibleThisMonth And bConvertibleRateActive Then
                        bConvertibleSwitched = True
                        dSwitchRate = CDbl(samRecord(38))
                        samRecord(1) = samRecord(38)
                        Dim dSwitchDay As Double = CDbl(sConvertibleChangeDate.Substring(3, 2))
                        ' A switch after day 1 splits the days at the switch day: 30 days with a
                        ' switch on the 11th gives 30 + 1 - 11 = 20 days after and 10 before.
                        If dSwitchDay > 1 Then
                            dDaysAfterSwitch = dDaysBeforeSwitch + 1 - dSwitchDay
                            dDaysBeforeSwitch -= dDaysAfterSwitch
                        Else
                            dDaysAfterSwitch = dDaysBeforeSwitch
                            dDaysBeforeSwitch = 0
                        End If
                    End If
                    dPeriodAccretion = 0

                    ' A paydown, increase or rate change in the month, or the forced case above,
                    ' sends the row through a day-by-day loop so each event lands on its own day
                    ' and interest after it uses the new par, rate or carrying.
                    If bPaydownPending Or bBondRateChangeNEW Or bIncreaseToPar Then
                        Dim dDeferredReduction As Double = 0
                        Dim iStartDay As Integer = 1
                        Dim iEndDay As Integer = CInt(dDaysThisLine)
                        ' In the first row the loop runs from field 3's day through the month
                        ' length stored in the entry; with an early date it runs from that day for
                        ' the trimmed count, so a start on the 10th with 10 days ends on the 19th.
                        ' Later rows run from day 1 through the row's day count.
                        If iMonth101 = 0 Then
                            iStartDay = CInt(samRecord(3).Substring(3, 2))
                            If Not bEarlyCallDetected Then
                                iEndDay = CInt(sDateRangeLine(2))
                            Else
                                Try
                                    iEndDay = iStartDay + iEndDay - 1
                                    ' A paydown whose day is on or after the early day is dropped.
                                    If dtEarlyDate.Day <= dPaydownDay Then
                                        dPaydownAmount = 0
                                    End If
                                Catch
                                End Try
                            End If
                        ElseIf bEarlyCallDetected Then
                            Try
                                If dtEarlyDate.Day <= dPaydownDay Then
                                    dPaydownAmount = 0
                                End If
                            Catch
                            End Try
                            Try
                                Dim dEarlyDayNumber As Double = dtEarlyDate.Day
                            Catch
                            End Try
                        End If
                        ' dDaysThisLine is recounted as days actually visited, so an exit for zero
                        ' par or an error leaves it at the last day handled. dRunningCarrying
                        ' starts at carrying and absorbs events; effective interest accrues on it,
                        ' while dCarrying is kept net of the interest accrued so far in the month.
                        dDaysThisLine = 0
                        Dim dRunningCarrying As Double = dCarrying
                        Dim iDay As Integer
                        For iDay = iStartDay To iEndDay
                            dDaysThisLine += 1
                            ' On the switch day, unless a rate change or increase has disabled
                            ' switching, the yield moves to field 38 for that day and the rest of
                            ' the row.
                            If iDay = CInt(dConvertibleSwitchDay) Then
                                If bConvertibleRateActive Then
                                    dSwitchRate = CDbl(samRecord(38))
                                    samRecord(1) = samRecord(38)
                                    dYieldToUse = dSwitchRate
                                End If
                            End If
                            ' An increase dated past the loop's last day is moved onto that last
                            ' day: an increase on the 31st in a row ending on the 30th is applied
                            ' on the 30th.
                            If dIncreaseDay > iEndDay AndAlso iDay = iEndDay Then
                                dIncreaseDay = iDay
                            End If
                            If iDay = CInt(dPaydownDay) Or iDay = CInt(dIncreaseDay) Then
                                If iDay = dIncreaseDay AndAlso dAddToPar > 0 Then
                                    Try
                                        ' Carrying is first brought up to date with the
                                        ' effective-minus-stated interest accrued so far in the
                                        ' row, so the before-figures in the increase text include
                                        ' this month's accrual to date.
                                        dRunningCarrying += dEffectiveInterest - dStatedInterest
                                        Dim dPremDiscNow As Double = 0
                                        Dim bAtPar As Boolean = True
                                        If CDbl(samRecord(44)) < 100 Then
                                            bAtPar = False
                                        End If
                                        ' dPremDiscNow is carrying minus par on the premium side
                                        ' and par minus carrying on the discount side, whatever
                                        ' field 44 holds; a negative value means carrying has
                                        ' crossed par.
                                        If Not bVALREREL72Accruing Then
                                            If dRunningCarrying >= dPar Then
                                                If bAtPar Then
                                                    dPremDiscNow = dRunningCarrying - dPar
                                                Else
                                                    dPremDiscNow = dRunningCarrying - dPar
                                                End If
                                            Else
                                                dPremDiscNow = dRunningCarrying - dPar
                                            End If
                                        ElseIf dRunningCarrying <= dPar Then
                                            If bAtPar Then
                                                dPremDiscNow = dPar - dRunningCarrying
                                            Else
                                                dPremDiscNow = dPar - dRunningCarrying
                                            End If
                                        Else
                                            dPremDiscNow = dPar - dRunningCarrying
                                        End If
                                        Dim sCarryingBefore As String = Format(dRunningCarrying, "#,##0.00")
                                        Dim sPremDiscBefore As String = Format(dPremDiscNow, "#,##0.00")
                                        dCarrying += dAddToPar
                                        dRunningCarrying += dAddToPar
                                        Dim sPremDiscAfter As String = ""
                                        Dim sBookValueIncrease As String = ""
                                        Dim sCarryingBeforeIncrease As String = ""
                                        ' A book value change raises the premium or discount and
                                        ' its original amount, and moves carrying away from par:
                                        ' up on the premium side, down on the discount side. A
                                        ' 1,000 change on the discount side lowers carrying after
                                        ' the par add by 1,000 and grows the discount by 1,000.
                                        If dBookValueIncrease <> 0 Then
                                            sBookValueIncrease = Format(dBookValueIncrease, "#,##0.00")
                                            dPremDiscNow += dBookValueIncrease
                                            sPremDiscAfter = Format(dPremDiscNow, "#,##0.00")
                                            dPremDisc += dBookValueIncrease
                                            dPremDiscOriginal += dBookValueIncrease
                                            If Not bVALREREL72Accruing Then
                                                sCarryingBeforeIncrease = Format(dRunningCarrying - dAddToPar + dBookValueIncrease, "#,##0.00")
                                                dCarrying += dBookValueIncrease
                                                dRunningCarrying += dBookValueIncrease
                                            Else
                                                sCarryingBeforeIncrease = Format(dRunningCarrying - dAddToPar - dBookValueIncrease, "#,##0.00")
                                                dCarrying -= dBookValueIncrease
                                                dRunningCarrying -= dBookValueIncrease
                                            End If
                                        End If
                                        Dim sPremDiscAbs As String = Format(Math.Abs(dPremDiscNow * 1), "#,##0.00")
                                        Dim sCarryingAfter As String = Format(dRunningCarrying, "#,##0.00")
                                        If iDay = 1 Then
                                            sCarryingBefore = ""
                                            sPremDiscBefore = ""
                                        End If
                                        Dim sCompoundNote As String = "0.00"
                                        If bEarlyCallDetected Then
                                            If Not bEarlyCallDetected Then
                                                dDaysThisLine -= 1
                                            End If
                                            sPremDiscAbs = ""
                                        End If
                                        ' While par is positive, the increase also resets the
                                        ' yield, to element 3 when it is given and otherwise to
                                        ' the current yield. Any pending rate change day is
                                        ' cancelled, and convertible switching stops for the rest
                                        ' of the walk.
                                        If dPar > 0 Then
                                            dNewRate = dYieldToUse
                                            If Trim(sIncreaseToParDocLine(3)) <> "" Then
                                                dNewRate = CDbl(sIncreaseToParDocLine(3))
                                            End If
                                            dYieldToUse = dNewRate
                                            dConvertibleRate = dYieldToUse
                                            dSwitchRate = dYieldToUse
                                            samRecord(1) = Format(dYieldToUse, "#0.00000")
                                            dRateChangeDay = 0
                                            bConvertibleRateActive = False
                                            ' Before the counting row, the effective rate is
                                            ' re-derived for the enlarged par, starting from
                                            ' carrying plus the accrued net interest and the
                                            ' remaining dImpactOfFirstAccrualCalc.
                                            If iMonthsAfterCall = 0 Then
                                                Dim dNewEffective As Double = 0
                                                Dim dCarryingForRecalc As Double = dCarrying
                                                dCarryingForRecalc += dEffectiveInterest - dStatedInterest
                                                dNewEffective = ModFASBConvertibleCostBasis.modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR(sIncreaseToParDocLine(0), sIncreaseToParDate, dSwitchRate, dPar + dAddToPar, dCarryingForRecalc, dImpactOfFirstAccrualCalc)
                                                ' A result below -9999 is the failure signal: the
                                                ' old effective rate is kept and a message is
                                                ' appended, which ends both the day loop and the row
                                                ' loop at their error checks.
                                                If dNewEffective < -9999 Then
                                                    dNewEffective = dEffectiveRate
                                                    ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage & "Unable to calculate new Effective Rate for Increase to Par on " & ShowAnyDate(sIncreaseToParDate) & smFeed
                                                Else
                                                    sResetFirstLine = ""
                                                    dEffectiveRate = dNewEffective
                                                    samRecord(16) = Format(dEffectiveRate, "#0.00000")
                                                End If
                                            End If
                                        End If
                                        ' Compound par grows by the added par too, so compounding
                                        ' continues on the enlarged amount.
                                        dCompoundPar += dAddToPar
                                        sCompoundNote = "0.00"
                                        sCompoundNote = sCompoundNote & "|" & Format(dCompoundPar, "#,##0.00")
                                        Try
                                            If dAddToPar > 0 Then
                                                ' The increase text is backslash-separated: label,
                                                ' shown date, amount added, new par, the compound
                                                ' note, a blank, the raw date, premium or discount
                                                ' now, carrying after, the before-figures, the
                                                ' pro-rating note, premium or discount after a book
                                                ' change, the book change, and carrying before it.
                                                ' Backslashes in the label become spaces so they
                                                ' cannot shift fields; the before-figures are blank
                                                ' on day 1 and the premium or discount is blank in
                                                ' an early-date row.
                                                sIncreaseDoc = sIncreaseToParDocLine(0).Replace("\", " ") & "\" & ShowAnyDate(sIncreaseToParDocLine(1)) & "\" & Format(dAddToPar, "#,##0.00") & "\" & Format(dPar + dAddToPar, "#,##0.00") & "\" & sCompoundNote
                                                sIncreaseDoc &= "\"
                                                sIncreaseDoc = sIncreaseDoc & "\" & sIncreaseToParDate & "\" & sPremDiscAbs & "\" & sCarryingAfter
                                                sIncreaseDoc = sIncreaseDoc & "\" & sPremDiscBefore & "\" & sCarryingBefore
                                                If dEffectiveInterest = 0 And dStatedInterest = 0 Then
                                                    sIncreaseDoc &= "\"
                                                Else
                                                    sIncreaseDoc &= "\Interest is pro-rated"
                                                End If
                                                sIncreaseDoc = sIncreaseDoc & "\" & sPremDiscAfter
                                                sIncreaseDoc = sIncreaseDoc & "\" & sBookValueIncrease & "\" & sCarryingBeforeIncrease
                                            End If
                                        Catch
                                        End Try
                                    Catch
                                        dAddToPar = 0
                                    End Try
                                    ' Par and field 42 take the increase here; a failure in the
                                    ' block above zeroes the amount first, leaving par unchanged.
                                    dPar += dAddToPar
                                    samRecord(42) = Format(dPar, "#,##0.00")
                                    dAddToPar = 0
                                End If
                                If iDay = dPaydownDay Then
                                    ' A paydown reduces compound par by both its parts; then
                                    ' carrying, premium or discount, and the first-accrual impact
                                    ' are cut by the share of par repaid, with the repaid amount
                                    ' capped at par.
                                    If dPaydownAmount > 0 Or dPremiumPaydown > 0 Then
                                        dCompoundPar -= dPremiumPaydown + dPaydownAmount
                                        Try
                                            dRunningCarrying = dCarrying
                                            dRunningCarrying += dEffectiveInterest - dStatedInterest
                                            Dim dPaydownPremDisc As Double = 0
                                            Dim bPaydownAtPar As Boolean = True
                                            If CDbl(samRecord(44)) < 100 Then
                                                bPaydownAtPar = False
                                            End If
                                            If Not bVALREREL72Accruing Then
                                                If dRunningCarrying >= dPar Then
                                                    If bPaydownAtPar Then
                                                        dPaydownPremDisc = dRunningCarrying - dPar
                                                    Else
                                                        dPaydownPremDisc = dRunningCarrying - dPar
                                                    End If
                                                Else
                                                    dPaydownPremDisc = dRunningCarrying - dPar
                                                End If
                                            ElseIf dRunningCarrying <= dPar Then
                                                If bPaydownAtPar Then
                                                    dPaydownPremDisc = dPar - dRunningCarrying
                                                Else
                                                    dPaydownPremDisc = dPar - dRunningCarrying
                                                End If
                                            Else
                                                dPaydownPremDisc = dPar - dRunningCarrying
                                            End If
                                            Dim dPaydownCapped As Double = dPaydownAmount
                                            If dPaydownCapped > dPar Then
                                                dPaydownCapped = dPar
                                            End If
                                            dPaydownReduction = 0
                                            Dim sPaydownPremDisc As String = Format(Math.Abs(dPaydownPremDisc * 1), "#,##0.00")
                                            Dim sPaydownCarrying As String = Format(dRunningCarrying, "#,##0.00")
                                            If iDay = 1 Then
                                                sPaydownPremDisc = ""
                                                sPaydownCarrying = ""
                                            End If
                                            ' Each reduction is the repaid share of par times the
                                            ' balance, rounded to cents: par 1,000,000, running
                                            ' carrying 980,000, a discount of 20,000 and a 250,000
                                            ' paydown give a 5,000 discount reduction and a
                                            ' 245,000 carrying reduction.
                                            If dPaydownPremDisc <> 0 Then
                                                dPaydownReduction = dPaydownCapped / dPar * dPaydownPremDisc
                                                dPaydownReduction = CDbl(Format(dPaydownReduction, "#,##0.00"))
                                            End If
                                            If dRunningCarrying > 0 Then
                                                Dim dCarryingReduction As Double = dPaydownCapped / dPar * dRunningCarrying
                                                dCarryingReduction = CDbl(Format(dCarryingReduction, "#,##0.00"))
                                                dRunningCarrying -= dCarryingReduction
                                                dCarrying = dRunningCarrying
                                                ' Taking the accrued net interest back out keeps
                                                ' dCarrying as the balance without this month's
                                                ' accrual, matching how the daily steps use it.
                                                dCarrying -= dEffectiveInterest - dStatedInterest
                                            End If
                                            ' dPremDisc is cut by the repaid share of the gap
                                            ' between the premium or discount and the
                                            ' first-accrual impact, and only while it is still
                                            ' positive.
                                            If dPremDisc > 0 Then
                                                Dim dPremDiscReduction As Double = Math.Abs(dPaydownPremDisc - dImpactOfFirstAccrualCalc)
                                                dPremDiscReduction = dPaydownCapped / dPar * Math.Abs(dPaydownPremDisc - dImpactOfFirstAccrualCalc)
                                                dPremDiscReduction = CDbl(Format(dPremDiscReduction, "#,##0.00"))
                                                dPremDisc -= dPremDiscReduction
                                            End If
                                            Try
                                                ' The impact is cut by the same share, so 20,000
                                                ' with a quarter of par repaid drops by 5,000 to
                                                ' 15,000. A reduction that would flip its sign
                                                ' leaves it at zero, and the shown premium or
                                                ' discount is made non-negative.
                                                If dImpactOfFirstAccrualCalc <> 0 Then
                                                    dDeferredReduction = dPaydownCapped / dPar * dImpactOfFirstAccrualCalc
                                                    dDeferredReduction = CDbl(Format(dDeferredReduction, "#,##0.00"))
                                                    dImpactOfFirstAccrualCalc -= dDeferredReduction
                                                    dPaydownPremDisc -= dDeferredReduction
                                                    If dPaydownPremDisc < 0 Then
                                                        dPaydownPremDisc *= -1
                                                    End If
                                                    If dDeferredReduction > 0 And dImpactOfFirstAccrualCalc < 0 Then
                                                        dImpactOfFirstAccrualCalc = 0
                                                    End If
                                                    If dDeferredReduction < 0 And dImpactOfFirstAccrualCalc > 0 Then
                                                        dImpactOfFirstAccrualCalc = 0
                                                    End If
                                                End If
                                            Catch
                                            End Try
                                            Dim sPaydownNote As String = Format(dPaydownReduction, "#,##0.00")
                                            ' A paydown at or above par is capped at par. A row
                                            ' that pays par off, or an early-date row, shows no
                                            ' premium or discount in the text, and without an
                                            ' early date it counts one day fewer.
                                            If dPaydownAmount >= dPar Then
                                                dPaydownAmount = dPar
                                                sPaydownNote = "0.00"
                                            End If
                                            If dPar - dPaydownAmount <= 0 Or bEarlyCallDetected Then
                                                If Not bEarlyCallDetected Then
                                                    dDaysThisLine -= 1
                                                End If
                                                sPaydownPremDisc = ""
                                            End If
                                            sPaydownNote = Format(dPremiumPaydown, "#,##0.00")
                                            sPaydownNote = sPaydownNote & "|" & Format(dCompoundPar, "#,##0.00")
                                            Try
                                                If dPaydownAmount > 0 Or dPremiumPaydown > 0 Then
                                                    ' The paydown text is backslash-separated: label,
                                                    ' shown date, amount, remaining par, the premium
                                                    ' part with compound par after a pipe, the impact
                                                    ' reduction, the shown date again, premium or
                                                    ' discount, carrying, the pro-rating note, and the
                                                    ' accrual reduction from
                                                    ' modfunVALREREL72AccrualReductionDueToPartialCall.
                                                    sPaydownDoc = sParValueReductionPDown(0).Replace("\", " ") & "\" & ShowAnyDate(sParValueReductionPDown(1)) & "\" & Format(dPaydownAmount, "#,##0.00") & "\" & Format(dPar - dPaydownAmount, "#,##0.00") & "\" & sPaydownNote
                                                    sPaydownDoc = sPaydownDoc & "\" & Format(dDeferredReduction, "#,##0.00")
                                                    sPaydownDoc = sPaydownDoc & "\" & sPaydownDate & "\" & sPaydownPremDisc & "\" & sPaydownCarrying
                                                    If dEffectiveInterest = 0 And dStatedInterest = 0 Then
                                                        sPaydownDoc &= "\"
                                                    Else
                                                        sPaydownDoc &= "\Interest is pro-rated"
                                                    End If
                                                    sPaydownDoc = sPaydownDoc & "\" & ModFASBConvertibleCostBasis.modfunVALREREL72AccrualReductionDueToPartialCall(sParValueReductionPDown(1), dPaydownAmount, dDeferredLoss, dDEFERREDPay, sEarly)
                                                End If
                                            Catch
                                            End Try
                                        Catch
                                            dPaydownReduction = 0
                                        End Try
                                    End If
                                    ' Par drops by the paydown. When it reaches zero the paydown
                                    ' date is recorded as the paid-off date, and if field 31 is
                                    ' not blank a message is appended, which stops the walk.
                                    dPar -= dPaydownAmount
                                    If dPar = 0 Then
                                        ModFASBConvertibleCostBasis.smVALREREL72BondWasPaidOffDate = sParValueReductionPDown(1)
                                        If samRecord(31) <> "" Then
                                            ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage & "Bond has a Sale/EarlyRedeem date but Paydown is driving Par to zero beforehand.  Remove the date or alter the Paydown." & smFeed
                                        End If
                                    End If
                                    samRecord(42) = Format(dPar, "#,##0.00")
                                    dPaydownAmount = 0
                                    dPremiumPaydown = 0
                                End If
                            End If
                            ' A rate change on this day that alters the yield while par remains
                            ' replaces the yield and, before the counting row, triggers an EIR
                            ' recalculation from carrying plus accrued net interest. A failed
                            ' recalculation sets par to zero, which ends the loop; a successful
                            ' one writes the rate change text with date, new yield and new
                            ' effective rate.
                            If iDay = CInt(dRateChangeDay) AndAlso dYieldToUse <> dNewRate AndAlso dPar > 0 Then
                                dYieldToUse = dNewRate
                                dConvertibleRate = dYieldToUse
                                dSwitchRate = dYieldToUse
                                samRecord(1) = Format(dYieldToUse, "#0.00000")
                                dRateChangeDay = 0
                                bConvertibleRateActive = False
                                If iMonthsAfterCall = 0 Then
                                    Dim dRateChangeEffective As Double = 0
                                    Dim dRateChangeCarrying As Double = dCarrying
                                    dRateChangeCarrying += dEffectiveInterest - dStatedInterest
                                    dRateChangeEffective = ModFASBConvertibleCostBasis.modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR(sResetFirstLine, sRateChangeDate, dSwitchRate, dPar, dRateChangeCarrying, dImpactOfFirstAccrualCalc)
                                    If dRateChangeEffective < -9999 Then
                                        dPar = 0
                                    Else
                                        sResetFirstLine = ""
                                        dEffectiveRate = dRateChangeEffective
                                        samRecord(16) = Format(dEffectiveRate, "#0.00000")
                                        sRateChangeDoc = ShowAnyDate(sRateChangeDate) & " " & sChangeBondRateDocLine(0).Replace("\", " ")
                                        sRateChangeDoc = sRateChangeDoc & "\" & Format(dYieldToUse, "#0.00000")
                                        sRateChangeDoc = sRateChangeDoc & "\" & Format(dEffectiveRate, "#0.00000")
                                        sRateChangeDoc = sRateChangeDoc & "\" & sRateChangeDate
                                    End If
                                End If
                            End If
                            ' Each day with par outstanding adds one day's coupon at par, compound
                            ' interest at compound par, and month interest, using the year length
                            ' from the entry: 1,000,000 at 5% on a 360 basis earns 138.89 a day.
                            If dPar > 0 Then
                                dCouponInterest += dPar * (dYieldToUse / 100) * 1 / dDaysInYear
                                dCompoundInterest += dCompoundPar * (dYieldToUse / 100) * 1 / dDaysInYear
                                dMonthInterest += dPar * (dYieldToUse / 100) * 1 / dDaysInYear
                                ' In accrual mode month interest is zeroed for each day before the
                                ' read-through date; on the first day at or after it the shared
                                ' mode flag is cleared, so later days and rows accrue normally.
                                If ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual Then
                                    Dim sDayDate As String = sLineDate.Substring(0, 3) & Format(iDay, "00") & sLineDate.Substring(5, 5)
                                    If modDateYYYY(smREADthruDate) > modDateYYYY(sDayDate) Then
                                        dMonthInterest = 0
                                    Else
                                        ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual = False
                                    End If
                                End If
                                ' Month interest is also dropped in months on or after the field
                                ' 59 date, when imMaxFields exceeds 58 and field 59 is not blank.
                                If dMonthInterest <> 0 AndAlso imMaxFields > 58 AndAlso samRecord(59) <> "" AndAlso modDateYYMM(samRecord(59)) <= modDateYYMM(sLineDate) Then
                                    dMonthInterest = 0
                                End If
                                ' Stated interest uses the convertible rate whenever field 37 is
                                ' not blank, including after a switch, and the yield otherwise.
                                If Trim(samRecord(37)) <> "" Then
                                    dStatedInterest += dPar * (dConvertibleRate / 100) * 1 / dDaysInYear
                                Else
                                    dStatedInterest += dPar * (dYieldToUse / 100) * 1 / dDaysInYear
                                End If
                                If iMonthsAfterCall > 1 Then
                                    dStatedInterest = 0
                                End If
                            End If
                            ' Effective interest accrues on the running carrying, so a paydown or
                            ' increase earlier in the month changes the interest for the days
                            ' after it.
                            If dCarrying > 0 Then
                                dEffectiveInterest += dRunningCarrying * (dEffectiveRate / 100) * 1 / dDaysInYear
                            End If
                            ' Zero par or a pending error message ends the day loop; the pending
                            ' switch and rate change are cancelled so the steps after the loop do
                            ' not apply them.
                            If dPar <= 0 Then
                                dConvertibleSwitchDay = 0
                                dRateChangeDay = 0
                                Exit For
                            End If
                            If Trim(ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage) <> "" Then
                                dRateChangeDay = 0
                                Exit For
                            End If
                        Next
                        ' A rate change whose day the loop never reached is applied after the loop
                        ' by the same steps. When sEarly falls on the 1st of that month the new
                        ' rate is set to the current yield, so nothing changes.
                        If dRateChangeDay > 0 Then
                            If sEarly <> "" AndAlso modDateYYMM(sEarly) = modDateYYMM(sRateChangeDate) AndAlso sEarly.Substring(3, 2) = "01" Then
                                dNewRate = dYieldToUse
                            End If
                            If dYieldToUse <> dNewRate AndAlso dPar > 0 Then
                                dYieldToUse = dNewRate
                                dConvertibleRate = dYieldToUse
                                dSwitchRate = dYieldToUse
                                samRecord(1) = Format(dYieldToUse, "#0.00000")
                                dRateChangeDay = 0
                                bConvertibleRateActive = False
                                If iMonthsAfterCall = 0 Then
                                    Dim dLateRateChangeEffective As Double = 0
                                    Dim dLateRateChangeCarrying As Double = dCarrying
                                    dLateRateChangeCarrying += dEffectiveInterest - dStatedInterest
                                    dLateRateChangeEffective = ModFASBConvertibleCostBasis.modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR(sResetFirstLine, sRateChangeDate, dSwitchRate, dPar, dLateRateChangeCarrying, dImpactOfFirstAccrualCalc)
                                    If dLateRateChangeEffective < -9999 Then
                                        dPar = 0
                                    Else
                                        sResetFirstLine = ""
                                        dEffectiveRate = dLateRateChangeEffective
                                        samRecord(16) = Format(dEffectiveRate, "#0.00000")
                                        sRateChangeDoc = ShowAnyDate(sRateChangeDate) & " " & sChangeBondRateDocLine(0).Replace("\", " ")
                                        sRateChangeDoc = sRateChangeDoc & "\" & Format(dYieldToUse, "#0.00000")
                                        sRateChangeDoc = sRateChangeDoc & "\" & Format(dEffectiveRate, "#0.00000")
                                        sRateChangeDoc = sRateChangeDoc & "\" & sRateChangeDate
                                    End If
                                End If
                            End If
                        End If
                        ' An increase or rate change in this row disables any switch still
                        ' pending.
                        If Not bConvertibleRateActive Then
                            dConvertibleSwitchDay = 0
                        End If
                        ' A convertible switch the loop did not reach still moves the yield to
                        ' field 38 for the following rows.
                        If dConvertibleSwitchDay > 0 Then
                            dSwitchRate = CDbl(samRecord(38))
                            samRecord(1) = samRecord(38)
                            dYieldToUse = dSwitchRate
                            dConvertibleSwitchDay = 0
                        End If
                        ' A paydown left over after the loop, such as one dated past the last
                        ' visited day, goes through the same proportional steps. A 30-day row that
                        ' pays par off without an early date first gets one extra day, which the
                        ' payoff step then removes again.
                        If dPaydownAmount > 0 Or dPremiumPaydown > 0 Then
                            dCompoundPar -= dPremiumPaydown + dPaydownAmount
                            Try
                                If dDaysOriginal = 30 AndAlso dDaysThisLine = 30 AndAlso dPar - dPaydownAmount <= 0 AndAlso Not bEarlyCallDetected Then
                                    dDaysThisLine += 1
                                End If
                                dRunningCarrying += dEffectiveInterest - dStatedInterest
                                Dim dEndPaydownPremDisc As Double = 0
                                Dim bEndPaydownAtPar As Boolean = True
                                If CDbl(samRecord(44)) < 100 Then
                                    bEndPaydownAtPar = False
                                End If
                                If Not bVALREREL72Accruing Then
                                    If dRunningCarrying >= dPar Then
                                        If bEndPaydownAtPar Then
                                            dEndPaydownPremDisc = dRunningCarrying - dPar
                                        Else
                                            dEndPaydownPremDisc = dRunningCarrying - dPar
                                        End If
                                    Else
                                        dEndPaydownPremDisc = dRunningCarrying - dPar
                                    End If
                                ElseIf dRunningCarrying <= dPar Then
                                    If bEndPaydownAtPar Then
                                        dEndPaydownPremDisc = dPar - dRunningCarrying
                                    Else
                                        dEndPaydownPremDisc = dPar - dRunningCarrying
                                    End If
                                Else
                                    dEndPaydownPremDisc = dPar - dRunningCarrying
                                End If
                                Dim dEndPaydownCapped As Double = dPaydownAmount
                                If dEndPaydownCapped > dPar Then
                                    dEndPaydownCapped = dPar
                                End If
                                dPaydownReduction = 0
                                Dim sEndPaydownPremDisc As String = Format(Math.Abs(dEndPaydownPremDisc * 1), "#,##0.00")
                                Dim sEndPaydownCarrying As String = Format(dRunningCarrying, "#,##0.00")
                                If iDay = 1 Then
                                    sEndPaydownPremDisc = ""
                                    sEndPaydownCarrying = ""
                                End If
                                If dEndPaydownPremDisc <> 0 Then
                                    dPaydownReduction = dEndPaydownCapped / dPar * dEndPaydownPremDisc
                                    dPaydownReduction = CDbl(Format(dPaydownReduction, "#,##0.00"))
                                End If
                                If dRunningCarrying > 0 Then
                                    Dim dEndCarryingReduction As Double = dEndPaydownCapped / dPar * dRunningCarrying
                                    dEndCarryingReduction = CDbl(Format(dEndCarryingReduction, "#,##0.00"))
                                    dRunningCarrying -= dEndCarryingReduction
                                    dCarrying = dRunningCarrying
                                    dCarrying -= dEffectiveInterest - dStatedInterest
                                End If
                                If dPremDisc > 0 Then
                                    Dim dEndPremDiscReduction As Double = dEndPaydownCapped / dPar * Math.Abs(dEndPaydownPremDisc - dImpactOfFirstAccrualCalc)
                                    dEndPremDiscReduction = CDbl(Format(dEndPremDiscReduction, "#,##0.00"))
                                    dPremDisc -= dEndPremDiscReduction
                                End If
                                Try
                                    If dImpactOfFirstAccrualCalc <> 0 Then
                                        dDeferredReduction = dEndPaydownCapped / dPar * dImpactOfFirstAccrualCalc
                                        dDeferredReduction = CDbl(Format(dDeferredReduction, "#,##0.00"))
                                        dImpactOfFirstAccrualCalc -= dDeferredReduction
                                        dEndPaydownPremDisc -= dDeferredReduction
                                        If dEndPaydownPremDisc < 0 Then
                                            dEndPaydownPremDisc *= -1
                                        End If
                                        If dDeferredReduction > 0 And dImpactOfFirstAccrualCalc < 0 Then
                                            dImpactOfFirstAccrualCalc = 0
                                        End If
                                        If dDeferredReduction < 0 And dImpactOfFirstAccrualCalc > 0 Then
                                            dImpactOfFirstAccrualCalc = 0
                                        End If
                                    End If
                                Catch
                                End Try
                                Dim sEndPaydownNote As String = Format(dPaydownReduction, "#,##0.00")
                                If dPaydownAmount >= dPar Then
                                    dPaydownAmount = dPar
                                    sEndPaydownNote = "0.00"
                                    ModFASBConvertibleCostBasis.smVALREREL72BondWasPaidOffDate = sParValueReductionPDown(1)
                                    If samRecord(31) <> "" Then
                                        ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage & "Bond has a Sale/EarlyRedeem date but Paydown is driving Par to zero beforehand.  Remove the date or alter the Paydown." & smFeed
                                    End If
                                End If
                                If dPar - dPaydownAmount <= 0 Or bEarlyCallDetected Then
                                    If Not bEarlyCallDetected Then
                                        dDaysThisLine -= 1
                                    End If
                                    sEndPaydownPremDisc = ""
                                End If
                                sEndPaydownNote = Format(dPremiumPaydown, "#,##0.00")
                                sEndPaydownNote = sEndPaydownNote & "|" & Format(dCompoundPar, "#,##0.00")
                                Try
                                    If dPaydownAmount > 0 Or dPremiumPaydown > 0 Then
                                        sPaydownDoc = sParValueReductionPDown(0).Replace("\", " ") & "\" & ShowAnyDate(sParValueReductionPDown(1)) & "\" & Format(dPaydownAmount, "#,##0.00") & "\" & Format(dPar - dPaydownAmount, "#,##0.00") & "\" & sEndPaydownNote
                                        sPaydownDoc = sPaydownDoc & "\" & Format(dDeferredReduction, "#,##0.00")
                                        sPaydownDoc = sPaydownDoc & "\" & sPaydownDate & "\" & sEndPaydownPremDisc & "\" & sEndPaydownCarrying
                                        sPaydownDoc &= "\"
                                        sPaydownDoc = sPaydownDoc & "\" & ModFASBConvertibleCostBasis.modfunVALREREL72AccrualReductionDueToPartialCall(sParValueReductionPDown(1), dPaydownAmount, dDeferredLoss, dDEFERREDPay, sEarly)
                                    End If
                                Catch
                                End Try
                            Catch
                                dPaydownReduction = 0
                            End Try
                            dPar -= dPaydownAmount
                            samRecord(42) = Format(dPar, "#,##0.00")
                            dPaydownAmount = 0
                            dPremiumPaydown = 0
                        End If
                        ' Interest sums are rounded to cents by formatting and parsing back, so
                        ' row figures and later totals agree with the printed amounts.
                        sCouponInterest = Format(dCouponInterest, "#,###.00")
                        dCouponInterest = CDbl(sCouponInterest)
                        sCompoundInterest = Format(dCompoundInterest, "#,##0.00")
                        dCompoundInterest = CDbl(sCompoundInterest)
                        sEffectiveInterest = Format(dEffectiveInterest, "#,###.00")
                        dEffectiveInterest = CDbl(sEffectiveInterest)
                        If iMonthsAfterCall > 1 Then
                            dStatedInterest = 0
                        End If
                        sStatedInterest = Format(dStatedInterest, "#,###.00")
                        dStatedInterest = CDbl(sStatedInterest)
                        dPeriodAccretion = CDbl(Format(dPeriodAccretion, "#,##0.00"))
                        ' Accretion is the gap between effective and stated interest: stated minus
                        ' effective on the premium side, effective minus stated on the discount
                        ' side, matching the direction carrying is moved below.
                        If Not bVALREREL72Accruing Then
                            dPeriodAccretion += dStatedInterest - dEffectiveInterest
                        Else
                            dPeriodAccretion += dEffectiveInterest - dStatedInterest
                        End If
                        Dim dAccretionBeforeTrueUp As Double = 0
                        dAccretionBeforeTrueUp = Math.Abs(dPeriodAccretion)
                        ' In the last row accretion is set to whatever closes carrying onto par
                        ' plus the first-accrual impact, and effective interest is rebuilt as
                        ' stated plus that accretion: par 1,000,000, carrying 999,700, no impact,
                        ' stated 4,000 and effective 4,250 give accretion 300 and effective 4,300.
                        If iMonth101 = vDateRange101.Count - 1 Then
                            If bVALREREL72Accruing Then
                                dPeriodAccretion = dPar + dImpactOfFirstAccrualCalc - dCarrying
                            Else
                                dPeriodAccretion = dCarrying - dImpactOfFirstAccrualCalc - dPar
                            End If
                            If Math.Abs(dPeriodAccretion) <> dAccretionBeforeTrueUp Then
                                If dStatedInterest < dEffectiveInterest Then
                                    If dPeriodAccretion < 0 Then
                                        dEffectiveInterest = Math.Abs(dStatedInterest - dPeriodAccretion)
                                    Else
                                        dEffectiveInterest = Math.Abs(dStatedInterest + dPeriodAccretion)
                                    End If
                                ElseIf dStatedInterest > dEffectiveInterest Then
                                    If dPeriodAccretion < 0 Then
                                        dEffectiveInterest = Math.Abs(Math.Abs(dPeriodAccretion) - dStatedInterest) * Math.Sign(dEffectiveInterest)
                                    Else
                                        dEffectiveInterest = Math.Abs(Math.Abs(dPeriodAccretion) - dStatedInterest) * Math.Sign(dEffectiveInterest)
                                    End If
                                End If
                            End If
                            sEffectiveInterest = Format(dEffectiveInterest, "#,###.00")
                            dEffectiveInterest = CDbl(sEffectiveInterest)
                            bApplyAccretion = True
                        End If
                        ' A row that leaves par at zero is treated as an early-date row from here
                        ' on, so it closes the gap to par, applies all gathered compounding and
                        ' ends the walk.
                        If dPar <= 0 Then
                            bEarlyCallDetected = True
                        End If
                        ' In the early-call month the accretion takes the whole remaining gap to
                        ' par unless either the BrivatiaTax or the BondTakeFinalBalanceIfSold flag
                        ' is set.
                        If bEarlyCallDetected Then
                            If Not ModFASB.bmBrivatiaTax And Not ModFASB.bmBondTakeFinalBalanceIfSold Then
                                If bVALREREL72Accruing Then
                                    dPeriodAccretion = dPar - dCarrying
                                Else
                                    dPeriodAccretion = dCarrying - dPar
                                End If
                            End If
                            bApplyAccretion = True
                        End If
                    End If

                    ' Without events the row is charged in bulk: coupon, compound and effective
                    ' interest for the days before the switch at the old yield, then for the days
                    ' after at dSwitchRate, each rounded to cents; effective interest uses the
                    ' opening carrying and effective rate for both parts.
                    If Not bPaydownPending And Not bBondRateChangeNEW And Not bIncreaseToPar Then
                        Dim dRateBeforeSwitch As Double = dYieldToUse
                        If dDaysBeforeSwitch > 0 Then
                            dCouponInterest += dPar * (dYieldToUse / 100) * dDaysBeforeSwitch / dDaysInYear
                            sCouponInterest = Format(dCouponInterest, "#,###.00")
                            dCouponInterest = CDbl(sCouponInterest)
                            dCompoundInterest += dCompoundPar * (dYieldToUse / 100) * dDaysBeforeSwitch / dDaysInYear
                            sCompoundInterest = Format(dCompoundInterest, "#,##0.00")
                            dCompoundInterest = CDbl(sCompoundInterest)
                            dEffectiveInterest += dCarrying * (dEffectiveRate / 100) * dDaysBeforeSwitch / dDaysInYear
                            sEffectiveInterest = Format(dEffectiveInterest, "#,###.00")
                            dEffectiveInterest = CDbl(sEffectiveInterest)
                        End If
                        ' The yield stays at dSwitchRate after this, which is how a bulk-path
                        ' switch carries into later rows.
                        dYieldToUse = dSwitchRate
                        If dDaysAfterSwitch > 0 Then
                            dCouponInterest += dPar * (dYieldToUse / 100) * dDaysAfterSwitch / dDaysInYear
                            sCouponInterest = Format(dCouponInterest, "#,###.00")
                            dCouponInterest = CDbl(sCouponInterest)
                            dCompoundInterest += dCompoundPar * (dYieldToUse / 100) * dDaysAfterSwitch / dDaysInYear
                            sCompoundInterest = Format(dCompoundInterest, "#,##0.00")
                            dCompoundInterest = CDbl(sCompoundInterest)
                            dEffectiveInterest += dCarrying * (dEffectiveRate / 100) * dDaysAfterSwitch / dDaysInYear
                            sEffectiveInterest = Format(dEffectiveInterest, "#,###.00")
                            dEffectiveInterest = CDbl(sEffectiveInterest)
                        End If
                        dMonthInterest = dCouponInterest
                        ' In accrual mode month interest is zero until the read-through month.
                        ' There it counts from the read-through day, or from the row's first day
                        ' if later, to the month end: read-through on the 10th in a full 30-day
                        ' row counts days 10 to 30, and in a 16-day first row days 15 to 30. The
                        ' field 59 cutoff empties it, and the shared mode flag is cleared
                        ' afterward.
                        If ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual Then
                            dMonthInterest = 0
                            If modDateYYMM(smREADthruDate) = modDateYYMM(sLineDate) Then
                                If imMaxFields > 58 AndAlso samRecord(59) <> "" AndAlso modDateYYMM(samRecord(59)) <= modDateYYMM(sLineDate) AndAlso samRecord(59) <> "" Then
                                    dDaysThisLine = 0
                                End If
                                If dDaysThisLine > 0 Then
                                    Dim iLastDay As Integer = CInt(sDateRangeLine(2))
                                    Dim iFirstAccrualDay As Integer = CInt(smREADthruDate.Substring(3, 2))
                                    If iFirstAccrualDay <= iLastDay Then
                                        If iFirstAccrualDay <= iLastDay + 1 - CInt(dDaysThisLine) Then
                                            iFirstAccrualDay = iLastDay + 1 - CInt(dDaysThisLine)
                                        End If
                                        dYieldToUse = dRateBeforeSwitch
                                        Dim iAccrualDay As Integer = 0
                                        For iAccrualDay = iFirstAccrualDay To iLastDay
                                            If dConvertibleSwitchDay > 0 AndAlso iAccrualDay >= dConvertibleSwitchDay Then
                                                dYieldToUse = dSwitchRate
                                            End If
                                            dMonthInterest += dPar * (dYieldToUse / 100) * 1 / dDaysInYear
                                        Next
                                    End If
                                End If
                                If dConvertibleSwitchDay > 0 Then
                                    dYieldToUse = dSwitchRate
                                End If
                                ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual = False
                            End If
                        End If
                        ' Stated interest equals the coupon, except that with field 37 set it is
                        ' par times the convertible rate over the row's days: 1,000,000 at 4% over
                        ' 30 days of a 360-day year gives 3,333.33.
                        dStatedInterest = dCouponInterest
                        If Trim(samRecord(37)) <> "" Then
                            dStatedInterest = dPar * (dConvertibleRate / 100) * (dDaysBeforeSwitch + dDaysAfterSwitch) / dDaysInYear
                        End If
                        If iMonthsAfterCall > 1 Then
                            dStatedInterest = 0
                        End If
                        sStatedInterest = Format(dStatedInterest, "#,###.00")
                        dStatedInterest = CDbl(sStatedInterest)
                        If bConvertibleSwitched Then
                            Dim dSwitchDifference As Double = Math.Abs(dStatedInterest) - Math.Abs(dEffectiveInterest)
                        End If
                        If Not bVALREREL72Accruing Then
                            dPeriodAccretion = dStatedInterest - dEffectiveInterest
                        Else
                            dPeriodAccretion = dEffectiveInterest - dStatedInterest
                        End If
                        Dim dAccretionBeforeFinalTrueUp As Double = 0
                        dAccretionBeforeFinalTrueUp = Math.Abs(dPeriodAccretion)
                        ' The bulk-path true-up also runs in the counting row (iMonthsAfterCall =
                        ' 1), so carrying reaches its target there before later rows run at zero
                        ' rates.
                        If iMonth101 = vDateRange101.Count - 1 Or iMonthsAfterCall = 1 Then
                            If bVALREREL72Accruing Then
                                dPeriodAccretion = dPar + dImpactOfFirstAccrualCalc - dCarrying
                            Else
                                dPeriodAccretion = dCarrying - dImpactOfFirstAccrualCalc - dPar
                            End If
                            If Math.Abs(dPeriodAccretion) <> dAccretionBeforeFinalTrueUp Then
                                If dStatedInterest < dEffectiveInterest Then
                                    If dPeriodAccretion < 0 Then
                                        dEffectiveInterest = Math.Abs(dStatedInterest - dPeriodAccretion)
                                    Else
                                        dEffectiveInterest = Math.Abs(dStatedInterest + dPeriodAccretion)
                                    End If
                                ElseIf dStatedInterest > dEffectiveInterest Then
                                    If dPeriodAccretion < 0 Then
                                        dEffectiveInterest = Math.Abs(Math.Abs(dPeriodAccretion) - dStatedInterest) * Math.Sign(dEffectiveInterest)
                                    Else
                                        dEffectiveInterest = Math.Abs(Math.Abs(dPeriodAccretion) - dStatedInterest) * Math.Sign(dEffectiveInterest)
                                    End If
                                End If
                                sEffectiveInterest = Format(dEffectiveInterest, "#,###.00")
                                dEffectiveInterest = CDbl(sEffectiveInterest)
                            End If
                            bApplyAccretion = True
                        End If
                        ' Bulk rows follow the same early-date rule as the event path.
                        If bEarlyCallDetected Then
                            If Not ModFASB.bmBrivatiaTax And Not ModFASB.bmBondTakeFinalBalanceIfSold Then
                                If bVALREREL72Accruing Then
                                    dPeriodAccretion = dPar - dCarrying
                                Else
                                    dPeriodAccretion = dCarrying - dPar
                                End If
                            End If
                            bApplyAccretion = True
                        End If
                        dPeriodAccretion = CDbl(Format(dPeriodAccretion, "#,##0.00"))
                        ' When accretion rounds to zero in an ordinary row with no first-accrual
                        ' impact but carrying still differs from par by at least 0.0099, one cent
                        ' is booked so a small residual keeps shrinking: a gap of 0.40 with a
                        ' computed accretion of 0.004 moves 0.01.
                        If dPeriodAccretion = 0 AndAlso Not bApplyAccretion AndAlso dImpactOfFirstAccrualCalc = 0 AndAlso (dPar - dCarrying >= 0.0099 Or dCarrying - dPar >= 0.0099) Then
                            dPeriodAccretion = 0.01
                        End If
                    End If
                    If bEarlyCallDetected Then
                        Try
                            Dim dSaleAmount As Double = CDbl(samRecord(46))
                        Catch
                        End Try
                    End If
                    ' An error message raised during the row stops the walk before the row is
                    ' added, so the list ends at the last completed row.
                    If Trim(ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage) <> "" Then
                        Exit For
                    End If
                    ' Month interest is rounded to cents before it joins the running interest
                    ' total shown in each row.
                    dMonthInterest = CDbl(Format(dMonthInterest, "#,##0.00"))
                    dInterestIncomeTotal += dMonthInterest
                    ' With dCompoundFrequency fixed at 1, every row that reaches here applies its
                    ' accretion; the modulo branch would apply it only on rows whose distance from
                    ' the last row is a multiple of the frequency.
                    If Not bApplyAccretion Then
                        If dCompoundFrequency = 1 Then
                            bApplyAccretion = True
                        ElseIf (CDbl(vDateRange101.Count - 1) - CDbl(iMonth101)) Mod dCompoundFrequency = 0 Then
                            bApplyAccretion = True
                        End If
                    End If
                    ' Accretion is clipped when it would carry the running total past the starting
                    ' premium or discount plus the size of the impact, and the paydown reduction
                    ' is then taken off: with 20,000 to accrete, 19,990 done and 25 computed, the
                    ' row takes 10 less any paydown reduction.
                    If dPeriodAccretion + dTotalAccreted > dPremDiscOriginal + Math.Abs(dImpactOfFirstAccrualCalc) Then
                        dPeriodAccretion = dPremDiscOriginal + Math.Abs(dImpactOfFirstAccrualCalc) - dTotalAccreted
                        dPeriodAccretion -= dPaydownReduction
                    End If
                    ' Carrying moves by the accretion: down on the premium side, up on the
                    ' discount side.
                    If bApplyAccretion Then
                        If Not bVALREREL72Accruing Then
                            dCarrying -= dPeriodAccretion
                        Else
                            dCarrying += dPeriodAccretion
                        End If
                    End If
                    Dim sInterestColumn As String = sCouponInterest
                    ' Without cost basis, the last row and an early-date row show par plus coupon
                    ' in the interest column and report par as zero: coupon 4,166.67 on 1,000,000
                    ' shows 1,004,166.67.
                    If (iMonth101 = vDateRange101.Count - 1 Or bEarlyCallDetected) AndAlso Not bmUseCostBasis Then
                        sInterestColumn = Format(dCouponInterest + dPar, "#,##0.00")
                        dPar = 0
                    End If
                    Dim sParColumn As String = Format(dPar, "#,##0.00")
                    ' The accretion column adds back the paydown reduction; the OID first-month
                    ' amount is taken out of it once, then moved to
                    ' dmOIDFirstMonthReductionForSchedule and cleared.
                    Dim sAccretionColumn As String = Format(dPeriodAccretion + dPaydownReduction, "#,##0.00")
                    If ModFASB.dmOIDFirstMonthReductionAmount <> 0 Then
                        sAccretionColumn = Format(CDbl(sAccretionColumn) - ModFASB.dmOIDFirstMonthReductionAmount, "#,##0.00")
                        ModFASB.dmOIDFirstMonthReductionForSchedule = ModFASB.dmOIDFirstMonthReductionAmount
                        ModFASB.dmOIDFirstMonthReductionAmount = 0
                    End If
                    dTotalAccreted += CDbl(sAccretionColumn)
                    ' The premium or discount column is the absolute gap between carrying and par,
                    ' and 0.00 when they match.
                    Dim sPremDiscColumn As String = "0.00"
                    Dim sCarryingColumn As String = Format(dCarrying, "#,##0.00")
                    If dCarrying > dPar Then
                        sPremDiscColumn = Format(dCarrying - dPar, "#,##0.00")
                    End If
                    If dPar > dCarrying Then
                        sPremDiscColumn = Format(dPar - dCarrying, "#,##0.00")
                    End If
                    ' The row date is field 3's date in the first row and field 3 plus whole
                    ' months after that.
                    Dim sMonthDate As String = ChangeDateToMDY(dtIssueDate)
                    Dim sInterestTotalColumn As String = Format(dInterestIncomeTotal, "#,##0.00")
                    Try
                        ' With graph accumulation on for a period longer than one month, rows
                        ' whose modCalcTime offset to sCalcMonth is below imGraphPeriodInMonths
                        ' add month interest (when calendar interest is included) and accretion to
                        ' slot period minus offset and to the total in slot 0. Accretion counts
                        ' negative when field 6 is "P" in any case. Failures, such as an offset
                        ' outside the arrays, are swallowed.
                        If bmGraphAccumulateData AndAlso imGraphPeriodInMonths > 1 Then
                            Dim iGraphOffset As Integer = CInt(modCalcTime(modGetDate(sMonthDate, True), modGetDate(sCalcMonth, True), 1))
                            If iGraphOffset < imGraphPeriodInMonths Then
                                If ModFASBConvertibleCostBasis.bmIncludeCalendarGraphInterest Then
                                    imGraphMonthlyAmounts(imGraphPeriodInMonths - iGraphOffset) += dMonthInterest
                                    imGraphMonthlyAmounts(0) += dMonthInterest
                                End If
                                Select Case UCase(samRecord(6))
                                    Case "P"
                                        imGraphMonthlyAmounts(imGraphPeriodInMonths - iGraphOffset) -= CDbl(sAccretionColumn)
                                        imGraphMonthlyAmounts(0) -= CDbl(sAccretionColumn)
                                    Case Else
                                        imGraphMonthlyAmounts(imGraphPeriodInMonths - iGraphOffset) += CDbl(sAccretionColumn)
                                        imGraphMonthlyAmounts(0) += CDbl(sAccretionColumn)
                                End Select
                                If smGraphRowDescriptions(imGraphPeriodInMonths - iGraphOffset) = "" Then
                                    ' An empty slot gets a label from the row date: year, month
                                    ' number and the month name from modFunGetAlphaMonth.
                                    smGraphRowDescriptions(imGraphPeriodInMonths - iGraphOffset) = sMonthDate.Substring(6, 4) & "-" & sMonthDate.Substring(0, 2) & "-" & modFunGetAlphaMonth(sMonthDate)
                                End If
                            End If
                        End If
                    Catch
                    End Try
                    samRecord(42) = sParColumn
                    ' In an early-date row with par left and a nonzero field 46, field 36 becomes
                    ' field 46 less carrying when ModFASB.bmBondTakeFinalBalanceIfSold is set, or
                    ' less par otherwise: 1,005,000 against par 1,000,000 gives 5,000.
                    If bEarlyCallDetected Then
                        Try
                            If CDbl(samRecord(46)) <> 0 AndAlso dPar > 0 Then
                                If ModFASB.bmBondTakeFinalBalanceIfSold Then
                                    samRecord(36) = Format(CDbl(samRecord(46)) - dCarrying, "#,##0.00")
                                Else
                                    samRecord(36) = Format(CDbl(samRecord(46)) - dPar, "#,##0.00")
                                End If
                            End If
                        Catch
                        End Try
                    End If
                    Dim bCompoundAppliedThisMonth As Boolean = False
                    ' Field 67 gets the yield used for compounding: fields 40 and 42 on a run
                    ' without a calc month, or the current yield and par with one; the code in
                    ' field 66 may then replace it with a compounded figure.
                    Dim dYieldForCompounding As Double = CDbl(samRecord(40))
                    Dim dParForCompounding As Double = CDbl(samRecord(42))
                    If Trim(sCalcMonth) <> "" Then
                        dYieldForCompounding = dYieldToUse
                        dParForCompounding = dPar
                    End If
                    samRecord(67) = Format(dYieldForCompounding, "#0.00000")
                    Select Case samRecord(66)
                        Case "QC", "MC", "YC"
                            Try
                                Dim dQuarterCompound As Double = 0
                                ' The compounded annual yield is shown in field 67, using quarters
                                ' of 90, 91, 92 and 92 days over 365. For example, 5% compounds to
                                ' about 5.0945%. A par of zero, or any failure, makes field 67
                                ' fall back to field 40.
                                dQuarterCompound = (dParForCompounding + dQuarterCompound) * dYieldForCompounding / 100 * 90 / 365
                                dQuarterCompound += (dParForCompounding + dQuarterCompound) * dYieldForCompounding / 100 * 91 / 365
                                dQuarterCompound += (dParForCompounding + dQuarterCompound) * dYieldForCompounding / 100 * 92 / 365
                                dQuarterCompound += (dParForCompounding + dQuarterCompound) * dYieldForCompounding / 100 * 92 / 365
                                If dParForCompounding = 0 Then
                                    samRecord(67) = samRecord(40)
                                Else
                                    samRecord(67) = Format(dQuarterCompound / dParForCompounding * 100, "#0.00000")
                                End If
                                Dim sQuarterlyYield As String = samRecord(67)
                            Catch ex As Exception
                                samRecord(67) = samRecord(40)
                            End Try
                            ' Codes QC, MC and YC gather each row's compound interest; the last
                            ' row and an early-date row add everything gathered to compound par
                            ' and swap the check date for the DONOTDO marker, whose "DO" prefix
                            ' matches no month, so that row is not compounded twice.
                            dCompoundAccumulated += dCompoundInterest
                            Dim sCompoundCheckDate As String = sMonthDate
                            If iMonth101 = vDateRange101.Count - 1 Or bEarlyCallDetected Then
                                bCompoundAppliedThisMonth = True
                                dCompoundApplied = dCompoundAccumulated
                                dCompoundPar += dCompoundApplied
                                sCompoundCheckDate = "DONOTDO"
                            End If
                            Dim bCompoundThisMonth As Boolean = False
                            Select Case samRecord(66)
                                Case "QC"
                                    ' QC compounds in rows dated March, June, September and
                                    ' December.
                                    Select Case sCompoundCheckDate.Substring(0, 2)
                                        Case "03", "06", "09", "12"
                                            bCompoundThisMonth = True
                                    End Select
                                Case "MC"
                                    ' MC compounds in each row before the last and rewrites field
                                    ' 67 with a yield compounded over twelve months of 31, 28 or
                                    ' 30 days on a 365-day year.
                                    If sCompoundCheckDate <> "DONOTDO" Then
                                        Dim dMonthlyCompound As Double = 0
                                        Dim iCompoundMonth As Integer = 0
                                        Dim iCompoundDays As Integer = 31
                                        For iCompoundMonth = 1 To 12
                                            Select Case iCompoundMonth
                                                Case 1, 3, 5, 7, 8, 10, 12
                                                    iCompoundDays = 31
                                                Case 2
                                                    iCompoundDays = 28
                                                Case Else
                                                    iCompoundDays = 30
                                            End Select
                                            If iCompoundDays = 1 Then
                                                dMonthlyCompound = (dParForCompounding + dMonthlyCompound) * dYieldForCompounding / 100 * iCompoundDays / 365
                                            Else
                                                dMonthlyCompound += (dParForCompounding + dMonthlyCompound) * dYieldForCompounding / 100 * iCompoundDays / 365
                                            End If
                                        Next
                                        bCompoundThisMonth = True
                                        samRecord(67) = Format(dMonthlyCompound / dParForCompounding * 100, "#0.00000")
                                        Dim sMonthlyYield As String = samRecord(67)
                                    End If
                                ' YC reports field 40 in field 67 and compounds in rows whose
                                ' month matches field 3's month.
                                Case "YC"
                                    samRecord(67) = samRecord(40)
                                    If sCompoundCheckDate.Substring(0, 2) = samRecord(3).Substring(0, 2) Then
                                        bCompoundThisMonth = True
                                    End If
                            End Select
                            If bCompoundThisMonth Then
                                bCompoundAppliedThisMonth = True
                                dCompoundApplied = dCompoundAccumulated
                                dCompoundPar += dCompoundApplied
                            End If
                        ' Any other code turns compounding off: compound figures reset and
                        ' compound par follows par, which keeps the premium part of later paydowns
                        ' at zero.
                        Case Else
                            dCompoundInterest = 0
                            dCompoundAccumulated = 0
                            dCompoundApplied = 0
                            dCompoundPar = dPar
                    End Select
                    sCompoundInterest = Format(dCompoundInterest, "#,##0.00")
                    dCompoundInterest = 0
                    sCompoundAccumulated = Format(dCompoundAccumulated, "#,##0.00")
                    sCompoundApplied = Format(dCompoundApplied, "#,##0.00")
                    sCompoundPar = Format(dCompoundPar, "#,##0.00")
                    ' Gathered and applied amounts are cleared only after being formatted for this
                    ' row, so the row shows what was applied and the next row gathers from zero.
                    If bCompoundAppliedThisMonth Then
                        dCompoundAccumulated = 0
                        dCompoundApplied = 0
                    End If
                    ' Each row has 24 cmChar fields: date, interest column, coupon, accretion,
                    ' effective interest, par, premium or discount, carrying, days used, days in
                    ' month, interest total, days in year, early-date text, stated interest,
                    ' paydown text, an empty field, rate change text, month interest, prior
                    ' cumulative month interest, increase text, compound interest, gathered,
                    ' applied and compound par.
                    s101.Add(sMonthDate & cmChar & sInterestColumn & cmChar & sCouponInterest & cmChar & sAccretionColumn & cmChar & sEffectiveInterest & cmChar & sParColumn & cmChar & sPremDiscColumn & cmChar & sCarryingColumn & cmChar & dDaysThisLine & cmChar & sDateRangeLine(2) & cmChar & sInterestTotalColumn & cmChar & dDaysInYear & cmChar & sLossReverseCompare & cmChar & sStatedInterest & cmChar & sPaydownDoc & cmChar & cmChar & sRateChangeDoc & cmChar & Format(dMonthInterest, "#,##0.00") & cmChar & Format(dInterestCumulative, "#,##0.00") & cmChar & sIncreaseDoc & cmChar & sCompoundInterest & cmChar & sCompoundAccumulated & cmChar & sCompoundApplied & cmChar & sCompoundPar)
                    ' Cumulative interest grows only by positive month interest and only after the
                    ' row is written, so each row shows the total through the previous row.
                    If dMonthInterest > 0 Then
                        dInterestCumulative += dMonthInterest
                    End If
                    dMonthInterest = 0
                    ' When the row is the calc month, its compound figures go into fields 24, 25,
                    ' 26 and 29 and the rows so far are returned, leaving later months unbuilt.
                    If Trim(sCalcMonth) <> "" AndAlso modDateYYMM(sCalcMonth) = modDateYYMM(ChangeDateToMDY(dtIssueDate)) Then
                        samRecord(24) = sCompoundInterest
                        samRecord(25) = sCompoundAccumulated
                        samRecord(26) = sCompoundApplied
                        samRecord(29) = sCompoundPar
                        modfunFASBConvertibleBondPaymentStreamCyleVia = s101
                        Exit Function
                    End If
                    dTotalCouponInterest += dCouponInterest
                    dTotalEffectiveInterest += dEffectiveInterest
                    ' An early-date or paid-off row ends the walk and leaves dtIssueDate at the
                    ' early date for the calc-month test below.
                    If bEarlyCallDetected Or dPar = 0 Then
                        dtIssueDate = dtEarlyDate
                        Exit For
                    End If
                    ' The next row date is recomputed from field 3 plus whole months rather than
                    ' stepped from the last row, so AddMonths clamping does not drift: a start on
                    ' the 31st gives the last day of February and then the 31st of March again.
                    dtIssueDate = modGetDate(samRecord(3), True).AddMonths(iMonth101 + 1)
                Next
                ' A calc month at or past dtIssueDate's month, which after a normal finish is the
                ' month after the last row, gets a closing row with zero par, carrying and
                ' compounding; field 25 receives the total accretion and field 42 reads zero.
                If Trim(sCalcMonth) <> "" AndAlso modDateYYMM(sCalcMonth) >= modDateYYMM(ChangeDateToMDY(dtIssueDate)) Then
                    samRecord(42) = "0.00"
                    samRecord(24) = "0.00"
                    samRecord(25) = Format(dTotalAccreted, "#,##0.00")
                    samRecord(26) = "0.00"
                    samRecord(29) = "0.00"
                    If bmUseCostBasis Then
                        samRecord(26) = "0.00"
                    End If
                    sCompoundInterest = "0.00"
                    dCompoundInterest = 0
                    sCompoundAccumulated = "0.00"
                    sCompoundApplied = "0.00"
                    s101.Add(sCalcMonth & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(24) & cmChar & "0.00" & cmChar & samRecord(42) & cmChar & samRecord(26) & cmChar & "0.00" & cmChar & "0" & cmChar & "0" & cmChar & Format(dInterestIncomeTotal, "#,##0.00") & cmChar & "0" & cmChar & sLossReverseCompare & cmChar & "0" & cmChar & sPaydownDoc & cmChar & cmChar & sRateChangeDoc & cmChar & Format(dMonthInterest, "#,##0.00") & cmChar & Format(dInterestCumulative, "#,##0.00") & cmChar & sIncreaseDoc & cmChar & sCompoundInterest & cmChar & sCompoundAccumulated & cmChar & sCompoundApplied & cmChar & sCompoundPar)
                    modfunFASBConvertibleBondPaymentStreamCyleVia = s101
                    Exit Function
                End If
            Next
        Catch
            s101 = New System.Collections.ArrayList
        End Try
        modfunFASBConvertibleBondPaymentStreamCyleVia = s101
    End Function

    ''' <summary>
    ''' Returns par multiplied by one less than the modCalcTime span, with unit 3, from the last day
    ''' of sFromDate's month to the bond's end date. It returns 0 when the end date is not after
    ''' sFromDate, when any step throws, or when the result is not positive. Par 1,000 with a span
    ''' of 100 gives 99,000.
    ''' </summary>
    Friend Function pfunGetDollarWeightedDaysToMaturity(ByVal dPar As Double, ByVal sFromDate As String, ByVal sMaturity As String, ByVal scalldate As String, ByVal sFinalizedDate As String) As Double
        Dim dReturn As Double = 0
        Try
            Dim bYesCalc As Boolean = True

            ' A maturity on or before the from date ends the calculation at 0 before the other
            ' dates are looked at.
            If modDateYYYY(sMaturity) <= modDateYYYY(sFromDate) Then
                bYesCalc = False
            End If

            If bYesCalc Then
                If scalldate <> "" Then 'calldate overrides the Maturity assuming it is LATER than the Purchase date
                    ' With ModFASB.bmACalledCallableBondRequiresASaleDate set, the call date is
                    ' ignored entirely, neither replacing the maturity nor forcing 0.
                    If modDateYYYY(scalldate) <= modDateYYYY(sFromDate) And Not ModFASB.bmACalledCallableBondRequiresASaleDate Then
                        bYesCalc = False
                    Else
                        If Not ModFASB.bmACalledCallableBondRequiresASaleDate Then
                            sMaturity = scalldate
                        End If
                    End If
                End If
            End If

            If bYesCalc Then
                ' A finalized date takes precedence over both maturity and call date, and one on
                ' or before the from date forces 0.
                If sFinalizedDate <> "" Then
                    If modDateYYYY(sFinalizedDate) <= modDateYYYY(sFromDate) Then
                        bYesCalc = False
                    Else
                        sMaturity = sFinalizedDate
                    End If
                End If
            End If

            If bYesCalc Then
                Dim dtFromDate As Date
                Dim lvalueInit As Long
                dtFromDate = modGetDate(sFromDate, True)
                ' The from date moves to the last day of its month by replacing the day text at
                ' positions 3-4: the 10th of a 30-day month becomes the 30th.
                lvalueInit = Date.DaysInMonth(dtFromDate.Year, dtFromDate.Month)
                sFromDate = sFromDate.Substring(0, 3) & Format(lvalueInit, "00") & sFromDate.Substring(5)
                dtFromDate = modGetDate(sFromDate, True)
                Dim dtTodateDate As Date
                dtTodateDate = modGetDate(sMaturity, True)
                dReturn = modCalcTime(dtFromDate, dtTodateDate, 3)
                dReturn -= 1
                dReturn *= dPar
            End If
        Catch ex As Exception
            dReturn = 0
        End Try
        ' Negative results, such as from a negative par or a span under one, are floored at 0.
        If dReturn <= 0 Then
            dReturn = 0
        End If
        pfunGetDollarWeightedDaysToMaturity = dReturn
    End Function
End Module
