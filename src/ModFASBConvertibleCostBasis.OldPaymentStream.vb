' Builds a month-by-month cost-basis schedule for the convertible bond held in the shared
' samRecord array. The carrying value (dCB) moves from its cost toward par by the difference
' between interest at the effective rate and interest on par at the stated rate. A first pass
' turns the start and end dates into per-month day counts. A second pass walks those months,
' switching to a day-by-day loop whenever a loan paydown, a loan rate change or a reset called
' date falls in the month, and asking
' modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR for a new effective rate after a
' rate change. Each month appends one cmChar-delimited row, and a named sCalcMonth writes that
' month's figures back into samRecord and returns at once.
Imports System.Math
Imports System.Data.OleDb
Partial Module ModFASBConvertibleCostBasis
    ''' <summary>
    ''' Returns rows of 17 cmChar-separated fields: month date, interest shown, interest on par,
    ''' movement of the carrying value for the period, effective-rate interest, outstanding par, gap
    ''' between dCB and par, dCB, days counted, month length (30 on a 360 basis), cumulative accrued
    ''' interest, year basis, sale date, cost interest, paydown detail (sCBC), an empty field and
    ''' rate-change detail (sCBLL). sEarly is a sale or early-redeem date in a form modGetDate
    ''' accepts, and blank means none.
    ''' </summary>
    Friend Function OLDOLDmodfunFASBConvertibleBondPaymentStreamCostBasis(ByVal bBumpYIELD As Boolean, ByVal sCalcMonth As String, ByVal sEarly As String) As ArrayList
        ' Both module-level values are cleared on every call. A non-empty error message later
        ' stops the month walk. The flag is raised only when a loan rate change cancels the called
        ' date during a full schedule, that is, with a blank sCalcMonth.
        smRecalculatingCostBasisEIRerrormessage = ""
        bmKillConvertibleDateMessageOnSchedule = False
        Dim sCBLL As String = ""
        Dim sCBC As String = ""
        ' samRecord(42) starts at par and is rewritten with the remaining par as paydowns reduce
        ' it; each row writes the par it ends with.
        samRecord(42) = samRecord(2) 'init Book value
        Try
            ' A nonzero samRecord(46) clears samRecord(36), so only a sale month can fill it
            ' again, as samRecord(46) minus dCB. An unparsable samRecord(46) leaves samRecord(36)
            ' as it was.
            If CDbl(samRecord(46)) <> 0.0# Then samRecord(36) = "0.00"
        Catch
        End Try

        Dim dtCBsale As Date
        ' When bmCalculatingBondInterestAccrual is set, sStart is the date from which interest
        ' accrual is counted: the first smdot-separated part of samRecord(13). If it equals the
        ' schedule start, no days need suppressing and the module flag is cleared at once.
        Dim sStart As String = samRecord(3)
        If bmCalculatingBondInterestAccrual = True Then
            sStart = Split(samRecord(13), smdot, -1, CompareMethod.Text)(0)
            If sStart = samRecord(3) Then
                bmCalculatingBondInterestAccrual = False
            End If
        End If

        bBumpYIELD = False

        Dim alReturn As New ArrayList
        ' dtDate is the month cursor for the second pass. dtDateEnd defaults to samRecord(22), but
        ' a samRecord(43) entry replaces it below. dCB is the opening carrying value and the
        ' running balance that the whole schedule moves.
        Dim dtDate As Date = modGetDate(samRecord(3), True)
        Dim dtDateEnd As Date = modGetDate(samRecord(22), True)
        Dim dOriginalPar As Double = CDbl(samRecord(2))
        Dim dCouponRate As Double = CDbl(samRecord(8))
        Dim dCouponRateOriginal As Double = dCouponRate
        Dim dCB As Double = CDbl(samRecord(29))
        Dim dtempSaleAlreadyAccumulated As Double = 0.0#
        Dim sEarlyOriginal As String = sEarly
        Dim inttemp As Integer = 0
        ' An early date in the same year as, or later than, the samRecord(43) date (as modDateYYYY
        ' compares them) is dropped, because the schedule already ends at that date.
        If Trim(sEarly) <> "" Then
            If Trim(samRecord(43)) <> "" Then
                If modDateYYYY(sEarly) >= modDateYYYY(samRecord(43)) Then
                    sEarly = ""
                End If
            End If
        End If
        Dim dPaydownAdjustedPaydown As Double = 0.0#
        ' With a samRecord(43) date, the term ends there. When
        ' bmACalledCallableBondRequiresASaleDate is set and no earlier early date was given, that
        ' date also becomes the sale date, so the schedule closes out in that month.
        If Trim(samRecord(43)) <> "" Then
            dtDateEnd = modGetDate(samRecord(43), True)
            If (sEarlyOriginal = "") Or (modDateYYYY(sEarly) > modDateYYYY(samRecord(43))) Then
                If ModFASB.bmACalledCallableBondRequiresASaleDate Then sEarly = samRecord(43)
            End If
            If bmUseCostBasis = True Then
                If CDbl(samRecord(44)) <> 100.0# Then
                    ' This applies only in cost-basis mode. When the samRecord(44) percentage
                    ' differs from 100, dPaydownAdjustedPaydown is the shift that percentage
                    ' applies to par, and the close-out drives dCB to par plus this amount.
                    ' Example: par 100,000 at 98 gives 98,000 - 100,000 = -2,000. Later paydowns
                    ' shrink it pro rata.
                    dPaydownAdjustedPaydown = dOriginalPar * CDbl(samRecord(44)) / 100.0# - dOriginalPar
                End If
            End If
        End If
        ' samRecord(40) supplies the stated rate for interest on par. samRecord(1) mirrors
        ' whichever rate is current and is overwritten when a called-date rate or a loan rate
        ' takes over.
        samRecord(1) = samRecord(40)
        Dim dRateUnchanged As Double = CDbl(samRecord(1))
        Dim sCalledDate As String = Trim(samRecord(37))
        Dim dEIRmissing As Double = 0.0#
        Dim dCBLL_ORIGINALPARIF_TEMP As Double = 0.0#
        ' The sale date is parsed once. If modGetDate throws, the date is treated as absent and
        ' sCBsale becomes blank, so no month is matched as the sale month.
        Dim sCBsale As String = Trim(sEarly)
        Dim blnCBsaleOk As Boolean = False
        If Trim(sCBsale) <> "" Then
            Try
                dtCBsale = modGetDate(sCBsale, True)
                blnCBsaleOk = True
            Catch
                blnCBsaleOk = False
                sCBsale = ""
            End Try
        End If
        ' The effective rate comes from samRecord(34) and is copied into samRecord(16). A blank,
        ' unparsable or zero value falls back to the stated rate.
        samRecord(16) = samRecord(34)
        Try
            dEIRmissing = CDbl(samRecord(16))
        Catch
            dEIRmissing = 0.0#
        End Try
        If dEIRmissing = 0.0# Then dEIRmissing = dRateUnchanged
        ' A calculation month before the start month gets a single row of zero amounts that
        ' carries par, samRecord(8) (copied into samRecord(26)) and samRecord(29). The zeroed
        ' samRecord(24) and (25) tell the caller that nothing has moved yet.
        If Trim(sCalcMonth) <> "" Then
            If modDateYYMM(sCalcMonth) < modDateYYMM(samRecord(3)) Then
                samRecord(24) = "0.00"
                samRecord(25) = "0.00"
                samRecord(26) = samRecord(8)
                alReturn.Add(sCalcMonth & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(2) & cmChar & samRecord(26) & cmChar & samRecord(29) & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & cmChar & "0" & cmChar & sCBC & cmChar & cmChar & sCBLL)
                Return alReturn
            End If
        End If

        Try
            ' This loop runs exactly once. The Exit For on a sale month or zero par ends the inner
            ' month walk, not this loop.
            For iLOOPperiod As Integer = 1 To 1
                Dim dDaysToCalculateSum As Double = 0.0#

                ' blnDaysNormal sets the direction of the schedule. True means dCB rises toward
                ' par, with effective interest minus par interest added. False means dCB falls,
                ' with par interest minus effective interest subtracted. Under smUSCchoice "40",
                ' samRecord(6) of "D" keeps it True, and dCouponRate becomes the gap between par
                ' and dCB taken in that direction. Otherwise, samRecord(5) above samRecord(4)
                ' makes it False.
                Dim iYearBasis As Integer = CInt(samRecord(21))
                Dim blnDaysNormal As Boolean = True
                Dim uscchoice As String = smUSCchoice
                Select Case uscchoice
                    Case "40"
                        If samRecord(6) <> "D" Then
                            blnDaysNormal = False
                            dCouponRate = dCB - dOriginalPar
                        Else
                            dCouponRate = dOriginalPar - dCB
                        End If
                    Case Else
                        If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
                            blnDaysNormal = False
                        End If
                End Select

                ' At 1.0, every month posts its movement to dCB. Other values would post only on
                ' every n-th month, counted back from the last row.
                Dim dwriteoffAmortAccumMonthly As Double = 1.0 'always
                Dim alShows As New ArrayList

                ' The modCalcTime count between the two dates, plus one, is the number of monthly
                ' periods scanned, so both the start month and the end month are included.
                Dim dPeriodsInTermTotalPaymentPeriods As Long = modCalcTime(dtDate, dtDateEnd, 1)
                dPeriodsInTermTotalPaymentPeriods += 1
                Dim iDayEndMonthly As Integer = dtDateEnd.Day
                Dim iDayStartMonthly As Integer = dtDate.Day
                Dim dtDateRunMonthly As Date = dtDate
                Dim iLOOP As Integer
                ' Each period contributes its day count, its year basis and its full month length.
                ' Example on a 365 basis, start Jan 15, end Mar 10, three periods: January gives
                ' 31 + 1 - 15 = 17 days, February 28, and March 10 - 1 = 9, because the end day
                ' itself is not counted.
                For iLOOP = 1 To CInt(dPeriodsInTermTotalPaymentPeriods)
                    Dim dDaysPeriod As Integer = 30
                    Dim dDaysPeriodCurrentYear As Double = 30.0#
                    ' On a 360 basis every month counts as 30 days and dtDateRunMonthly stays at
                    ' the start date. Otherwise the calendar month length is used, with February
                    ' fixed at 28 on a 365 basis so a leap day is never counted.
                    If (iYearBasis <> 360) Then
                        dtDateRunMonthly = modAddTime(dtDate, iLOOP - 1, 1)
                        dDaysPeriod = Date.DaysInMonth(dtDateRunMonthly.Year, dtDateRunMonthly.Month)
                        If (iYearBasis = 365) AndAlso (dtDateRunMonthly.Month = 2) Then dDaysPeriod = 28
                        dDaysPeriodCurrentYear = dDaysPeriod
                    End If
                    Dim dYearBasis As Double = iYearBasis
                    ' Basis codes 361 and 366 count calendar days, since they pass the test above,
                    ' but they change the divisor. 361 divides by 360. 366 divides by 366 in years
                    ' divisible by 4 and by 365 otherwise, judged on the current period's year.
                    Select Case dYearBasis
                        Case 366.0#, 361.0#
                            If dYearBasis = 361.0# Then
                                dYearBasis = 360.0#
                            Else
                                Dim dCurrentYear As Double = dtDateRunMonthly.Year
                                If (dCurrentYear = 2000.0#) Or ((dCurrentYear Mod 4.0#) = 0.0#) Then
                                    dYearBasis = 366.0#
                                Else
                                    dYearBasis = 365.0#
                                End If
                            End If
                    End Select

                    ' The first month counts from the start day inclusive. On a 360 basis, a start
                    ' day of 31 exceeds the 30-day month, so iAdjust becomes 2 and the month gives
                    ' 30 + 2 - 31 = 1 day. A start on the 15th gives 30 + 1 - 15 = 16.
                    If iLOOP = 1 Then
                        Dim iAdjust As Integer = 1

                        If (iYearBasis = 360) AndAlso (iDayStartMonthly > dDaysPeriod) Then
                            If dDaysPeriod < 30 Then
                                iAdjust += (30 - dDaysPeriod)
                            Else
                                iAdjust += 1
                            End If
                        End If

                        dDaysPeriod = dDaysPeriod + iAdjust - iDayStartMonthly
                    End If
                    ' The last month stops the day before the end day. When start and end share
                    ' one month, the count is end minus start: start 5 and end 20 give 20 - 5 + 1
                    ' = 16, then 15. An end day beyond the month length is cut to that length
                    ' first.
                    If iLOOP = CInt(dPeriodsInTermTotalPaymentPeriods) Then
                        If iLOOP = 1 Then
                            If iDayEndMonthly > CInt(dDaysPeriodCurrentYear) Then iDayEndMonthly = CInt(dDaysPeriodCurrentYear)
                            iDayEndMonthly -= iDayStartMonthly
                            iDayEndMonthly += 1
                        ElseIf dDaysPeriod < iDayEndMonthly Then
                            iDayEndMonthly = dDaysPeriod 'last month of recal period or term (not early term)
                        End If
                        dDaysPeriod = iDayEndMonthly - 1
                    End If
                    ' A period with no days, such as one ending on the 1st, adds no entry. So
                    ' alShows can hold fewer entries than the period count, and the rows follow
                    ' alShows, not the calendar periods.
                    If dDaysPeriod > 0 Then
                        dDaysToCalculateSum += dDaysPeriod
                        alShows.Add(Format(dDaysPeriod, "#0") & cmChar & Format(dYearBasis, "#0") & cmChar & Format(dDaysPeriodCurrentYear, "#0"))
                    End If
                Next

                Dim dtempSale As Double = 0.0#
                Dim dInterest_TEMP As Double = 0.0#
                Dim dAmort_TEMP As Double = 0.0#

                Dim dtDateTemp As Date = dtDate
                ' samRecord(39) is the rate used for cost interest when samRecord(37) holds a
                ' called date. A loan rate change replaces it for the rest of the schedule.
                Dim dCostBasisRate As Double = CDbl(samRecord(39))

                Dim blnNewCostBasisYield As Boolean = True

                ' This text is handed to the effective-rate recalculation and lists each loan rate
                ' change. It is cleared after a successful recalculation, so the next one reports
                ' only later changes.
                Dim sTempRateHistory As String = samRecord(30) & " as of "

                For iLOOP = 0 To alShows.Count - 1
                    Dim dLoanRate As Double = 0.0#
                    Dim blnLoanRate As Boolean = False
                    Dim sLoanHistory() As String = Nothing
                    Dim dLoanRateToUse As Double = 0.0#
                    Dim sLoanRateDate As String = ""
                    Dim sArray() As String = Split(CStr(alShows(iLOOP)), cmChar, -1, CompareMethod.Text)
                    Dim dPeriodMonthsInCostBasisCurrentMonth As Double = CDbl(sArray(0))
                    Dim dYearBasisTemp As Double = CDbl(sArray(1))
                    Dim blnFirstMonthCBL As Boolean = False
                    'check to see if sale occurs this month and it is not a sale... if so, don't override dPeriodMonths because it prorates interest correctly
                    If (blnCBsaleOk = True) AndAlso (modDateYYMM(ChangeDateToMDY(dtDate)) = modDateYYMM(ChangeDateToMDY(dtCBsale))) Then
                        Dim blnFirstMonthCBLsaleOkay As Boolean = True
                        Try
                            If samRecord(43) <> "" Then
                                If modDateYYYY(ChangeDateToMDY(dtCBsale)) > modDateYYYY(samRecord(43)) Then blnFirstMonthCBLsaleOkay = False
                            End If
                        Catch
                        End Try
                        If blnFirstMonthCBLsaleOkay = True Then
                            blnFirstMonthCBL = True
                            If dPeriodMonthsInCostBasisCurrentMonth > 0.0# Then
                                Dim idaysCB As Double = dtCBsale.Day
                                If iLOOP = 0 Then
                                    dPeriodMonthsInCostBasisCurrentMonth = idaysCB - dtDate.Day
                                Else
                                    idaysCB -= 1.0#
                                    If dPeriodMonthsInCostBasisCurrentMonth > idaysCB Then dPeriodMonthsInCostBasisCurrentMonth = idaysCB
                                End If
                                If dPeriodMonthsInCostBasisCurrentMonth < 0.0# Then dPeriodMonthsInCostBasisCurrentMonth = 0.0#
                            End If
                        End If
                    End If
                    ' dEIRperiodMathInput holds the days at the rate in force before a called-date
                    ' change, and dDaysAfterRateChange holds the days at the new rate. Both start
                    ' with the whole month at the old rate.
                    Dim dEIRperiodMathInput As Double = dPeriodMonthsInCostBasisCurrentMonth
                    Dim dDaysAfterRateChange As Double = 0.0#
                    Dim dRateNew As Double = dRateUnchanged

                    ' dtDateTemp steps one month per row from the start date through modAddTime
                    ' and supplies the year-month keys for the lookups below. dtDate advances in
                    ' step through AddMonths at the end of each row.
                    If iLOOP > 0 Then dtDateTemp = modAddTime(dtDateTemp, 1, 1)
                    Dim sDateTemp As String = ChangeDateToMDY(dtDateTemp)
                    Dim blnEIRdeferValueResetOnSingleMonth As Boolean = False
                    Dim dEIRdeferValueSingleMonth As Double = 0.0#
                    ' During an effective-rate recalculation, the called date is ignored for the
                    ' rest of the run and paydowns and loan rate changes are skipped below, so the
                    ' schedule uses only the opening rates.
                    If bmRecalculatingCostBasisEIR = True Then
                        sCalledDate = ""
                    End If

                    Dim blnrateSinglePeriodUse As Boolean = False
                    ' In the called date's month, its day becomes the switch day for the
                    ' samRecord(38) rate. If this is also a sale month and the called month is not
                    ' before the sale month, the month is worked day by day through
                    ' blnEIRdeferValueResetOnSingleMonth instead of being split in two.
                    If (Trim(sCalledDate) <> "") AndAlso (modDateYYMM(sDateTemp) = modDateYYMM(sCalledDate)) Then
                        dEIRdeferValueSingleMonth = CDbl(sCalledDate.Substring(3, 2))
                        blnrateSinglePeriodUse = True
                        If (blnFirstMonthCBL = True) AndAlso (modDateYYMM(sCalledDate) >= modDateYYMM(ChangeDateToMDY(dtCBsale))) Then
                            blnrateSinglePeriodUse = False
                            blnEIRdeferValueResetOnSingleMonth = True
                        End If
                    End If
                    ' sCBC and sCBLL are reset on each row, so paydown and rate-change details
                    ' appear only on the row where they happen.
                    sCBC = ""
                    sCBLL = ""
                    Dim dInterest_TEMP1 As Double = 0.0#
                    Dim dCTemp2 As Double = 0.0#
                    Dim dCost_TEMP1 As Double = 0.0#
                    Dim sCurrentInterestOnly As String = "0.00"
                    Dim sCurrentAmortOnly As String = "0.00"
                    Dim sCurrentBondDebt As String = "0.00"
                    Dim blnLastCalcThisMonth As Boolean = False
                    Dim dInterestAccrued As Double = 0.0#
                    Dim dPaydownConstantAmount As Double = 0.0#
                    Dim dPaydownDay As Double = 0.0#
                    Dim dExcessPrincipalInterest As Double = 0.0#
                    Dim sPaydown() As String = Nothing
                    Dim sDateActualPrincipal As String = ""
                    'LOAN PAYDOWN
                    If bmRecalculatingCostBasisEIR = False Then
                        If alFASBLoanPaydownNumbers.Count > 0 Then
                            Try
                                Dim sCheckCostBasisPaydownLoanNumber As String = samRecord(30)
                                ' The key is the loan number from samRecord(30), then smdot, then
                                ' the four-digit year and two-digit month cut from this row's MDY
                                ' date string. If the number ends in "*", every "*" in it is
                                ' removed.
                                If sCheckCostBasisPaydownLoanNumber.Substring(Len(sCheckCostBasisPaydownLoanNumber) - 1, 1) = "*" Then sCheckCostBasisPaydownLoanNumber = sCheckCostBasisPaydownLoanNumber.Replace(sCheckCostBasisPaydownLoanNumber.Substring(Len(sCheckCostBasisPaydownLoanNumber) - 1, 1), "")
                                sCheckCostBasisPaydownLoanNumber &= smdot & sDateTemp.Substring(6, 4) & sDateTemp.Substring(0, 2)
                                Dim iPaydownIndex As Integer = alFASBLoanPaydownNumbers.IndexOf(sCheckCostBasisPaydownLoanNumber)
                                If iPaydownIndex >= 0 Then
                                    ' The matching entry splits on smdot into a label, the paydown
                                    ' date (its day read from characters 3 and 4) and the amount.
                                    sPaydown = Split(CStr(alFASBLoanPaydownAmounts.Item(iPaydownIndex)), smdot, -1, CompareMethod.Text)
                                    dPaydownConstantAmount = CDbl(sPaydown(2))
                                    If dPaydownConstantAmount <> 0.0# Then
                                        blnEIRdeferValueResetOnSingleMonth = True
                                        dPaydownDay = CDbl(sPaydown(1).Substring(3, 2))
                                        sDateActualPrincipal = ShowAnyDate(sPaydown(1))
                                    End If
                                End If
                            Catch
                                dExcessPrincipalInterest = 0.0#
                                dPaydownConstantAmount = 0.0#
                                dPaydownDay = 0.0#
                            End Try
                        End If
                    End If

                    'LOAN RATE CHANGE
                    If (bmRecalculatingCostBasisEIR = False) AndAlso (bmCostBasisRateChangeOkay = True) Then
                        If alFASBLoanRateChangeNumbers.Count > 0 Then
                            Try
                                Dim sCheckCostBasisLoanNumber As String = samRecord(30)
                                If sCheckCostBasisLoanNumber.Substring(Len(sCheckCostBasisLoanNumber) - 1, 1) = "*" Then sCheckCostBasisLoanNumber = sCheckCostBasisLoanNumber.Replace(sCheckCostBasisLoanNumber.Substring(Len(sCheckCostBasisLoanNumber) - 1, 1), "")
                                sCheckCostBasisLoanNumber &= smdot & sDateTemp.Substring(6, 4) & sDateTemp.Substring(0, 2)
                                Dim iRateIndex As Integer = alFASBLoanRateChangeNumbers.IndexOf(sCheckCostBasisLoanNumber)
                                If iRateIndex >= 0 Then
                                    sLoanHistory = Split(CStr(alFASBLoanRateChangeRates.Item(iRateIndex)), smdot, -1, CompareMethod.Text)
                                    dLoanRate = CDbl(sLoanHistory(2))
                                    blnLoanRate = True
                                    dLoanRateToUse = CDbl(sLoanHistory(1).Substring(3, 2))
                                    sLoanRateDate = sLoanHistory(1)
                                    sTempRateHistory &= " " & ShowAnyDate(sLoanRateDate) & ", new rate of " & sLoanHistory(2)
                                    ' A change in the same year as, or earlier than, the called
                                    ' date (as modDateYYYY compares them) cancels the called date
                                    ' for the rest of this call. In a full schedule it also raises
                                    ' bmKillConvertibleDateMessageOnSchedule.
                                    If sCalledDate <> "" Then
                                        If modDateYYYY(sLoanRateDate) <= modDateYYYY(sCalledDate) Then
                                            sCalledDate = ""
                                            If sCalcMonth = "" Then
                                                bmKillConvertibleDateMessageOnSchedule = True
                                            End If
                                        End If
                                    End If
                                End If
                            Catch
                                dLoanRate = 0.0#
                                blnLoanRate = False
                                dLoanRateToUse = 0.0#
                                sLoanRateDate = ""
                            End Try
                        End If
                    End If

                    ' The month is split at the called day unless a loan rate has already taken
                    ' over (blnNewCostBasisYield False). Example: a first row starting on the 15th
                    ' with 17 days and a called day of 20 gives 17 + 15 - 20 = 12 days at the new
                    ' rate and 5 at the old. A called day on or before the first counted day puts
                    ' the whole month at the new rate.
                    If (blnrateSinglePeriodUse = True) And (blnNewCostBasisYield = True) Then
                        dRateNew = CDbl(samRecord(38))
                        samRecord(1) = samRecord(38)
                        Dim dCalledDay As Double = CDbl(sCalledDate.Substring(3, 2))
                        Dim dFirstCountedDay As Double = 1.0#
                        If iLOOP = 0 Then dFirstCountedDay = CDbl(dtDate.Day)
                        If dCalledDay > dFirstCountedDay Then
                            dDaysAfterRateChange = dEIRperiodMathInput + dFirstCountedDay - dCalledDay
                            If dDaysAfterRateChange < 0.0# Then dDaysAfterRateChange = 0.0#
                            dEIRperiodMathInput -= dDaysAfterRateChange
                        Else
                            dDaysAfterRateChange = dEIRperiodMathInput
                            dEIRperiodMathInput = 0.0#
                        End If
                    End If
                    dtempSale = 0.0#

                    ' This is the day-by-day path, used when a paydown, a loan rate change or a
                    ' reset called date falls in the month. It accrues one day at a time, so par,
                    ' the rates and the carrying value can change on the exact day, and then it
                    ' rounds the month's totals.
                    If (blnEIRdeferValueResetOnSingleMonth = True) Or (blnLoanRate = True) Then
                        Dim dNewExcessTimeZero As Double = 0.0#
                        Dim iLOOP2 As Integer
                        Dim inum As Integer = 1
                        Dim iPeriodNumberTemp As Integer = CInt(dPeriodMonthsInCostBasisCurrentMonth)
                        ' Days run from inum to iPeriodNumberTemp. On the first row, they run from
                        ' the start day (characters 3 and 4 of samRecord(3)) to the full month
                        ' length. In a sale month they run to start day + counted days - 1, so
                        ' start 15 with 7 days covers 15 to 21. Other rows run from day 1 to the
                        ' counted days.
                        If iLOOP = 0 Then
                            inum = CInt(samRecord(3).Substring(3, 2))
                            If blnFirstMonthCBL = False Then
                                iPeriodNumberTemp = CInt(sArray(2))
                            Else
                                Try
                                    iPeriodNumberTemp = inum + iPeriodNumberTemp - 1
                                    ' A paydown dated on or after the sale day is dropped, because
                                    ' the bond is gone by then.
                                    If dtCBsale.Day <= dPaydownDay Then
                                        dPaydownConstantAmount = 0.0#
                                    End If
                                Catch
                                End Try
                            End If
                        Else
                            If blnFirstMonthCBL = True Then
                                Try
                                    If dtCBsale.Day <= dPaydownDay Then
                                        dPaydownConstantAmount = 0.0#
                                    End If
                                Catch
                                End Try
                            End If
                        End If
                        'work math from input rate to original effective rate or last changed rate
                        dPeriodMonthsInCostBasisCurrentMonth = 0.0#
                        ' dOutstandingPreviousDATE is the carrying value on which daily effective
                        ' interest is charged. It changes only at a paydown, where it takes up the
                        ' accrual so far and is then reduced pro rata.
                        Dim dOutstandingPreviousDATE As Double = dCB
                        ' dPeriodMonthsInCostBasisCurrentMonth is recounted here as the number of
                        ' days actually walked, and that count is what the row reports.
                        For iLOOP2 = inum To iPeriodNumberTemp
                            dPeriodMonthsInCostBasisCurrentMonth += 1.0#
                            ' On the called day, the samRecord(38) rate takes over from that day
                            ' onward, unless a loan rate change has already replaced the yield.
                            If iLOOP2 = CInt(dEIRdeferValueSingleMonth) Then
                                If blnNewCostBasisYield = True Then
                                    dRateNew = CDbl(samRecord(38))
                                    samRecord(1) = samRecord(38)
                                    dRateUnchanged = dRateNew
                                End If
                            End If
                            ' On the paydown day, and only for a positive amount, the carrying
                            ' value, its gap to par, the remaining time-zero adjustment and
                            ' dCouponRate are each reduced by the paydown's share of par, and then
                            ' par itself drops.
                            If iLOOP2 = CInt(dPaydownDay) Then
                                If dPaydownConstantAmount > 0.0# Then
                                    Try
                                        ' This brings the carrying value up to date with the
                                        ' effective interest minus cost interest accrued so far
                                        ' this month, so the pro-rata cut applies to the balance
                                        ' on the paydown day.
                                        dOutstandingPreviousDATE += dCTemp2 - dCost_TEMP1
                                        Dim dexcess As Double = 0.0#
                                        Dim blnTime0CanMoreThanCB As Boolean = True
                                        If CDbl(samRecord(44)) < 100.0# Then blnTime0CanMoreThanCB = False
                                        ' dexcess is the gap between the carrying value and par,
                                        ' signed so that it is positive in the schedule's normal
                                        ' direction: carrying value minus par when dCB falls, and
                                        ' par minus carrying value when it rises.
                                        If blnDaysNormal = False Then
                                            If dOutstandingPreviousDATE >= dOriginalPar Then
                                                If blnTime0CanMoreThanCB = True Then
                                                    dexcess = dOutstandingPreviousDATE - dOriginalPar
                                                Else
                                                    dexcess = dOutstandingPreviousDATE - dOriginalPar
                                                End If
                                            Else
                                                dexcess = dOutstandingPreviousDATE - dOriginalPar
                                            End If
                                        Else
                                            If dOutstandingPreviousDATE <= dOriginalPar Then
                                                If blnTime0CanMoreThanCB = True Then
                                                    dexcess = dOriginalPar - dOutstandingPreviousDATE
                                                Else
                                                    dexcess = dOriginalPar - dOutstandingPreviousDATE
                                                End If
                                            Else
                                                dexcess = dOriginalPar - dOutstandingPreviousDATE
                                            End If
                                        End If

                                        'whenever we get a change called excessprincipal, we want the schedule to show the State of the books BEFORE the process in terms of running total, deficit or excess interest and counters and that point
                                        Dim dExcessPrincipalPaydown As Double = dPaydownConstantAmount

                                        ' The share is paydown over par, with the paydown capped
                                        ' at par. Example: par 100,000, carrying value 98,000 and
                                        ' rising, paydown 25,000. dexcess is 2,000 and the share
                                        ' is 0.25, so 500.00 of the gap is released with the
                                        ' paydown. The carrying value falls by 0.25 x 98,000 =
                                        ' 24,500 to 73,500.
                                        If dExcessPrincipalPaydown > dOriginalPar Then dExcessPrincipalPaydown = dOriginalPar
                                        dExcessPrincipalInterest = 0.0#
                                        Dim sExcessPrincipalInterest As String = Format(System.Math.Abs(dexcess * 1.0#), "#,##0.00")
                                        Dim sCurrentBondDebtCBDOI As String = Format(dOutstandingPreviousDATE, "#,##0.00")
                                        ' On day 1 there is no earlier balance in the month to
                                        ' show, so the excess text and the carrying-value text
                                        ' stay blank.
                                        If iLOOP2 = 1 Then sExcessPrincipalInterest = "" : sCurrentBondDebtCBDOI = ""
                                        If dexcess <> 0.0# Then
                                            dExcessPrincipalInterest = (dExcessPrincipalPaydown / dOriginalPar) * dexcess
                                            dExcessPrincipalInterest = CDbl(Format(dExcessPrincipalInterest, "#,##0.00"))
                                        End If

                                        ' dCB is reset to the reduced carrying value less this
                                        ' month's accrual so far, because that accrual is added to
                                        ' dCB again at month end through dtempSale.
                                        If dOutstandingPreviousDATE > 0.0# Then
                                            Dim dNewExcessInterestTimeZero As Double = (dExcessPrincipalPaydown / dOriginalPar) * dOutstandingPreviousDATE
                                            dNewExcessInterestTimeZero = CDbl(Format(dNewExcessInterestTimeZero, "#,##0.00"))
                                            dOutstandingPreviousDATE -= dNewExcessInterestTimeZero
                                            dCB = dOutstandingPreviousDATE
                                            dCB -= (dCTemp2 - dCost_TEMP1)
                                        End If

                                        ' dCouponRate is cut by the paydown's share of the gap
                                        ' after removing the time-zero adjustment. A zero or
                                        ' negative value is left unchanged.
                                        If dCouponRate > 0.0# Then
                                            Dim dNewExcessInterestTimeZero As Double = (dExcessPrincipalPaydown / dOriginalPar) * Abs(dexcess - dPaydownAdjustedPaydown)
                                            dNewExcessInterestTimeZero = CDbl(Format(dNewExcessInterestTimeZero, "#,##0.00"))
                                            dCouponRate -= dNewExcessInterestTimeZero
                                        End If

                                        Try
                                            'adjust time 0 amortization and accretion amounts to eliminate precalculated part of those factors on original Par
                                            If dPaydownAdjustedPaydown <> 0.0# Then
                                                dNewExcessTimeZero = (dExcessPrincipalPaydown / dOriginalPar) * dPaydownAdjustedPaydown
                                                dNewExcessTimeZero = CDbl(Format(dNewExcessTimeZero, "#,##0.00"))
                                                dPaydownAdjustedPaydown -= dNewExcessTimeZero
                                                dexcess -= dNewExcessTimeZero
                                                If dexcess < 0.0# Then dexcess *= -1.0#
                                                If dNewExcessTimeZero > 0.0# And dPaydownAdjustedPaydown < 0.0# Then dPaydownAdjustedPaydown = 0.0#
                                                If dNewExcessTimeZero < 0.0# And dPaydownAdjustedPaydown > 0.0# Then dPaydownAdjustedPaydown = 0.0#
                                            End If
                                        Catch
                                        End Try

                                        'math section
                                        Dim sExcessCB As String = Format(dExcessPrincipalInterest, "#,##0.00")
                                        ' A paydown at or above the remaining par is treated as a
                                        ' full payoff: it is capped at par and no released gap is
                                        ' shown. A full payoff or a sale month also blanks the
                                        ' excess text, and a full payoff outside a sale month
                                        ' drops one day from the reported count.
                                        If dPaydownConstantAmount >= dOriginalPar Then
                                            dPaydownConstantAmount = dOriginalPar
                                            sExcessCB = "0.00"
                                        End If
                                        If (dOriginalPar - dPaydownConstantAmount <= 0.0#) Or (blnFirstMonthCBL = True) Then
                                            If blnFirstMonthCBL = False Then
                                                dPeriodMonthsInCostBasisCurrentMonth -= 1.0#
                                            End If
                                            sExcessPrincipalInterest = ""
                                        End If
                                        Try
                                            If dPaydownConstantAmount > 0.0# Then
                                                ' sCBC holds backslash-separated fields. They are
                                                ' the label (its own backslashes turned into spaces
                                                ' so the split stays aligned), the paydown date, the
                                                ' amount, the par left, the released gap and the
                                                ' time-zero adjustment. Then come the actual
                                                ' principal date, the excess text, the carrying
                                                ' value before the paydown, and a note that interest
                                                ' is pro-rated when anything had accrued before the
                                                ' paydown.
                                                sCBC = sPaydown(0).Replace("\", " ") & "\" & ShowAnyDate(sPaydown(1)) & "\" & Format(dPaydownConstantAmount, "#,##0.00") & "\" & Format(dOriginalPar - dPaydownConstantAmount, "#,##0.00") & "\" & sExcessCB
                                                sCBC &= "\" & Format(dNewExcessTimeZero, "#,##0.00")
                                                sCBC &= "\" & sDateActualPrincipal & "\" & sExcessPrincipalInterest & "\" & sCurrentBondDebtCBDOI
                                                If (dCTemp2 = 0.0#) And (dCost_TEMP1 = 0.0#) Then
                                                    sCBC &= "\"
                                                Else
                                                    sCBC &= "\Interest is pro-rated"
                                                End If
                                            End If
                                        Catch
                                        End Try
                                    Catch
                                        dExcessPrincipalInterest = 0.0#
                                    End Try
                                End If
                                ' Par is reduced even when the share calculations failed. If par
                                ' reaches exactly zero while samRecord(31) holds a sale or
                                ' early-redeem date, an error is recorded, and that error stops
                                ' the walk.
                                dOriginalPar -= dPaydownConstantAmount
                                If dOriginalPar = 0.0# Then
                                    If samRecord(31) <> "" Then
                                        smRecalculatingCostBasisEIRerrormessage &= "Bond has an Sale/EarlyRedeem date but Paydown is driving Par to zero beforehand.  Remove the date or alter the Paydown." & smFeed
                                    End If
                                End If
                                samRecord(42) = Format(dOriginalPar, "#,##0.00")
                                dPaydownConstantAmount = 0.0#
                            End If
                            ' On the rate-change day, the new rate becomes the stated rate, the
                            ' cost-basis rate and the current rate from that day on.
                            ' blnNewCostBasisYield is cleared so the called-date rate can no
                            ' longer apply, and dLoanRateToUse is zeroed so the month-end step
                            ' does not apply the change again. Nothing happens when the rate is
                            ' unchanged or par is gone.
                            If iLOOP2 = CInt(dLoanRateToUse) Then
                                If dRateUnchanged <> dLoanRate Then
                                    If dOriginalPar > 0.0# Then
                                        dRateUnchanged = dLoanRate
                                        dCostBasisRate = dRateUnchanged
                                        dRateNew = dRateUnchanged
                                        samRecord(1) = Format(dRateUnchanged, "#0.00000")
                                        dLoanRateToUse = 0.0#
                                        blnNewCostBasisYield = False

                                        If inttemp = 0 Then
                                            Dim alPeriodicAmortAccretResult As Double = 0.0#
                                            Dim dOutstandingDATE As Double = dCB
                                            dOutstandingDATE += dCTemp2 - dCost_TEMP1
                                            ' The effective rate is recalculated from the rate
                                            ' history, the new rate, the current par, the carrying
                                            ' value brought up to date with this month's accrual,
                                            ' and the remaining adjustment.
                                            alPeriodicAmortAccretResult = modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR(sTempRateHistory, sLoanRateDate, dRateNew, dOriginalPar, dOutstandingDATE, dPaydownAdjustedPaydown)
                                            ' A result below -9999 signals failure: par is zeroed,
                                            ' which ends the schedule at this row. Otherwise the
                                            ' new effective rate is stored in samRecord(16), and
                                            ' sCBLL records the date and label, the stated rate,
                                            ' the effective rate and the raw change date,
                                            ' separated by backslashes.
                                            If alPeriodicAmortAccretResult < -9999.0# Then
                                                dOriginalPar = 0.0# 'triggers the end of the calc
                                            Else
                                                sTempRateHistory = ""
                                                dEIRmissing = alPeriodicAmortAccretResult
                                                samRecord(16) = Format(dEIRmissing, "#0.00000")
                                                sCBLL = ShowAnyDate(sLoanRateDate) & " " & sLoanHistory(0).Replace("\", " ")
                                                sCBLL &= "\" & Format(dRateUnchanged, "#0.00000")
                                                sCBLL &= "\" & Format(dEIRmissing, "#0.00000")
                                                sCBLL &= "\" & sLoanRateDate
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            ' Each day adds one day of stated-rate interest on the current par,
                            ' both to the month's interest and to the accrued-interest figure.
                            If dOriginalPar > 0.0# Then
                                dInterest_TEMP1 += dOriginalPar * (dRateUnchanged / 100.0#) * 1.0# / dYearBasisTemp
                                dInterestAccrued += dOriginalPar * (dRateUnchanged / 100.0#) * 1.0# / dYearBasisTemp
                                ' For accrual reporting, the running accrued total is zeroed on
                                ' every day before sStart. The first day on or after sStart clears
                                ' the flag and lets the total build from there.
                                If bmCalculatingBondInterestAccrual = True Then 'used for temp interest accrued for UI
                                    Dim sCheckDate As String = sDateTemp.Substring(0, 3) & Format(iLOOP2, "00") & sDateTemp.Substring(5, 5)
                                    If modDateYYYY(sStart) > modDateYYYY(sCheckDate) Then
                                        dInterestAccrued = 0.0# 'this is pre dating the start date
                                    Else
                                        bmCalculatingBondInterestAccrual = False
                                    End If
                                End If
                                ' Cost interest uses dCostBasisRate when samRecord(37) holds a
                                ' called date, and the stated rate otherwise.
                                If Trim(samRecord(37)) <> "" Then
                                    dCost_TEMP1 += dOriginalPar * (dCostBasisRate / 100.0#) * 1.0# / dYearBasisTemp 'INTEREST
                                Else
                                    dCost_TEMP1 += dOriginalPar * (dRateUnchanged / 100.0#) * 1.0# / dYearBasisTemp
                                End If
                            End If
                            ' Effective-rate interest accrues daily on the carrying value as of
                            ' the last paydown, not on dCB, which changes only at month end.
                            If dCB > 0.0# Then
                                dCTemp2 += dOutstandingPreviousDATE * (dEIRmissing / 100.0#) * 1.0# / dYearBasisTemp
                            End If
                            ' Zero par or a recorded error ends the daily walk early, and the
                            ' remaining days of the month are not accrued.
                            If dOriginalPar <= 0.0# Then
                                dEIRdeferValueSingleMonth = 0.0#
                                dLoanRateToUse = 0.0#
                                Exit For
                            End If
                            If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                                dLoanRateToUse = 0.0#
                                Exit For
                            End If
                        Next
                        ' A rate change whose day falls outside the walked days, such as one after
                        ' a sale day, is applied at month end with the same recalculation, so it
                        ' still governs the following months.
                        If (dLoanRateToUse > 0.0#) AndAlso (dRateUnchanged <> dLoanRate) Then
                            If dOriginalPar > 0.0# Then
                                dRateUnchanged = dLoanRate
                                dCostBasisRate = dRateUnchanged
                                dRateNew = dRateUnchanged
                                samRecord(1) = Format(dRateUnchanged, "#0.00000")
                                dLoanRateToUse = 0.0#
                                blnNewCostBasisYield = False

                                If inttemp = 0 Then
                                    Dim alPeriodicAmortAccretResult As Double = 0.0#
                                    Dim dOutstandingDATE As Double = dCB
                                    dOutstandingDATE += dCTemp2 - dCost_TEMP1
                                    alPeriodicAmortAccretResult = modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR(sTempRateHistory, sLoanRateDate, dRateNew, dOriginalPar, dOutstandingDATE, dPaydownAdjustedPaydown)
                                    If alPeriodicAmortAccretResult < -9999.0# Then
                                        dOriginalPar = 0.0# 'triggers the end of the calc
                                    Else
                                        sTempRateHistory = ""
                                        dEIRmissing = alPeriodicAmortAccretResult
                                        samRecord(16) = Format(dEIRmissing, "#0.00000")
                                        sCBLL = ShowAnyDate(sLoanRateDate) & " " & sLoanHistory(0).Replace("\", " ")
                                        sCBLL &= "\" & Format(dRateUnchanged, "#0.00000")
                                        sCBLL &= "\" & Format(dEIRmissing, "#0.00000")
                                        sCBLL &= "\" & sLoanRateDate
                                    End If
                                End If
                            End If
                        End If
                        ' Once a loan rate has replaced the yield, the called-date switch is void.
                        ' Otherwise the called-date rate stays in force from the next month,
                        ' whether or not its day was reached in the walk.
                        If (blnNewCostBasisYield = False) Then
                            dEIRdeferValueSingleMonth = 0.0#
                        End If
                        If dEIRdeferValueSingleMonth > 0.0# Then
                            'the called date's rate takes effect in this month
                            dRateNew = CDbl(samRecord(38))
                            samRecord(1) = samRecord(38)
                            dRateUnchanged = dRateNew
                            dEIRdeferValueSingleMonth = 0.0#
                        End If
                        ' A paydown whose day was not reached in the walk, such as one dated
                        ' beyond the counted days, is applied at month end with the same pro-rata
                        ' steps.
                        If dPaydownConstantAmount > 0.0# Then
                            Try
                                dOutstandingPreviousDATE += dCTemp2 - dCost_TEMP1
                                Dim dexcess As Double = 0.0#
                                Dim blnTime0CanMoreThanCB As Boolean = True
                                If CDbl(samRecord(44)) < 100.0# Then blnTime0CanMoreThanCB = False
                                If blnDaysNormal = False Then
                                    If dOutstandingPreviousDATE >= dOriginalPar Then
                                        If blnTime0CanMoreThanCB = True Then
                                            dexcess = dOutstandingPreviousDATE - dOriginalPar
                                        Else
                                            dexcess = dOutstandingPreviousDATE - dOriginalPar
                                        End If
                                    Else
                                        dexcess = dOutstandingPreviousDATE - dOriginalPar
                                    End If
                                Else
                                    If dOutstandingPreviousDATE <= dOriginalPar Then
                                        If blnTime0CanMoreThanCB = True Then
                                            dexcess = dOriginalPar - dOutstandingPreviousDATE
                                        Else
                                            dexcess = dOriginalPar - dOutstandingPreviousDATE
                                        End If
                                    Else
                                        dexcess = dOriginalPar - dOutstandingPreviousDATE
                                    End If
                                End If

                                'whenever we get a change called excessprincipal, we want the schedule to show the State of the books BEFORE the process in terms of running total, deficit or excess interest and counters and that point
                                Dim dExcessPrincipalPaydown As Double = dPaydownConstantAmount

                                If dExcessPrincipalPaydown > dOriginalPar Then dExcessPrincipalPaydown = dOriginalPar
                                dExcessPrincipalInterest = 0.0#
                                Dim sExcessPrincipalInterest As String = Format(System.Math.Abs(dexcess * 1.0#), "#,##0.00")
                                Dim sCurrentBondDebtCBDOI As String = Format(dOutstandingPreviousDATE, "#,##0.00")
                                If iLOOP2 = 1 Then sExcessPrincipalInterest = "" : sCurrentBondDebtCBDOI = ""
                                If dexcess <> 0.0# Then
                                    dExcessPrincipalInterest = (dExcessPrincipalPaydown / dOriginalPar) * dexcess
                                    dExcessPrincipalInterest = CDbl(Format(dExcessPrincipalInterest, "#,##0.00"))
                                End If

                                If dOutstandingPreviousDATE > 0.0# Then
                                    Dim dNewExcessInterestTimeZero As Double = (dExcessPrincipalPaydown / dOriginalPar) * dOutstandingPreviousDATE
                                    dNewExcessInterestTimeZero = CDbl(Format(dNewExcessInterestTimeZero, "#,##0.00"))
                                    dOutstandingPreviousDATE -= dNewExcessInterestTimeZero
                                    dCB = dOutstandingPreviousDATE
                                    dCB -= (dCTemp2 - dCost_TEMP1)
                                End If

                                If dCouponRate > 0.0# Then
                                    Dim dNewExcessInterestTimeZero As Double = (dExcessPrincipalPaydown / dOriginalPar) * Abs(dexcess - dPaydownAdjustedPaydown)
                                    dNewExcessInterestTimeZero = CDbl(Format(dNewExcessInterestTimeZero, "#,##0.00"))
                                    dCouponRate -= dNewExcessInterestTimeZero
                                End If

                                Try
                                    'adjust time 0 amortization and accretion amounts to eliminate precalculated part of those factors on original Par
                                    If dPaydownAdjustedPaydown <> 0.0# Then
                                        dNewExcessTimeZero = (dExcessPrincipalPaydown / dOriginalPar) * dPaydownAdjustedPaydown
                                        dNewExcessTimeZero = CDbl(Format(dNewExcessTimeZero, "#,##0.00"))
                                        dPaydownAdjustedPaydown -= dNewExcessTimeZero
                                        dexcess -= dNewExcessTimeZero
                                        If dexcess < 0.0# Then dexcess *= -1.0#
                                        If dNewExcessTimeZero > 0.0# And dPaydownAdjustedPaydown < 0.0# Then dPaydownAdjustedPaydown = 0.0#
                                        If dNewExcessTimeZero < 0.0# And dPaydownAdjustedPaydown > 0.0# Then dPaydownAdjustedPaydown = 0.0#
                                    End If
                                Catch
                                End Try

                                'math section
                                Dim sExcessCB As String = Format(dExcessPrincipalInterest, "#,##0.00")
                                ' In this month-end version, the payoff check itself records the
                                ' sale-date error, and the pro-rated note is never added.
                                If dPaydownConstantAmount >= dOriginalPar Then
                                    dPaydownConstantAmount = dOriginalPar
                                    sExcessCB = "0.00"
                                    If samRecord(31) <> "" Then
                                        smRecalculatingCostBasisEIRerrormessage &= "Bond has an Sale/EarlyRedeem date but Paydown is driving Par to zero beforehand.  Remove the date or alter the Paydown." & smFeed
                                    End If
                                End If
                                If (dOriginalPar - dPaydownConstantAmount <= 0.0#) Or (blnFirstMonthCBL = True) Then
                                    If blnFirstMonthCBL = False Then
                                        dPeriodMonthsInCostBasisCurrentMonth -= 1.0#
                                    End If
                                    sExcessPrincipalInterest = ""
                                End If
                                Try
                                    If dPaydownConstantAmount > 0.0# Then
                                        sCBC = sPaydown(0).Replace("\", " ") & "\" & ShowAnyDate(sPaydown(1)) & "\" & Format(dPaydownConstantAmount, "#,##0.00") & "\" & Format(dOriginalPar - dPaydownConstantAmount, "#,##0.00") & "\" & sExcessCB
                                        sCBC &= "\" & Format(dNewExcessTimeZero, "#,##0.00")
                                        sCBC &= "\" & sDateActualPrincipal & "\" & sExcessPrincipalInterest & "\" & sCurrentBondDebtCBDOI
                                        sCBC &= "\"
                                    End If
                                Catch
                                End Try

                            Catch
                                dExcessPrincipalInterest = 0.0#
                            End Try

                            dOriginalPar -= dPaydownConstantAmount
                            samRecord(42) = Format(dOriginalPar, "#,##0.00")
                            dPaydownConstantAmount = 0.0#
                        End If
                        ' The month's totals are rounded to cents through Format and CDbl before
                        ' the movement is derived, so the row's columns reconcile to the cent.
                        sCurrentInterestOnly = Format(dInterest_TEMP1, "#,###.00")
                        dInterest_TEMP1 = CDbl(sCurrentInterestOnly)
                        sCurrentAmortOnly = Format(dCTemp2, "#,###.00")
                        dCTemp2 = CDbl(sCurrentAmortOnly)
                        sCurrentBondDebt = Format(dCost_TEMP1, "#,###.00")
                        dCost_TEMP1 = CDbl(sCurrentBondDebt)

                        dtempSale = CDbl(Format(dtempSale, "#,##0.00"))
                        ' dtempSale is the month's movement of dCB: cost interest minus effective
                        ' interest when dCB falls, and the reverse when it rises.
                        If blnDaysNormal = False Then
                            dtempSale += dCost_TEMP1 - dCTemp2
                        Else
                            dtempSale += dCTemp2 - dCost_TEMP1
                        End If
                        Dim dTESTpennyNow As Double = 0.0#
                        dTESTpennyNow = Abs(dtempSale)
                        ' On the last row, the movement is forced to whatever closes dCB onto par
                        ' plus the time-zero adjustment. The effective-interest column is then
                        ' restated so it still differs from cost interest by that amount. Example
                        ' for a rising schedule: par 100,000 and dCB 99,990.50 give 9.50. With
                        ' cost interest of 500.00 below effective interest, effective interest
                        ' becomes 500.00 + 9.50 = 509.50.
                        If iLOOP = alShows.Count - 1 Then
                            If blnDaysNormal = True Then
                                dtempSale = dOriginalPar + dPaydownAdjustedPaydown - dCB
                            Else
                                dtempSale = dCB - dPaydownAdjustedPaydown - dOriginalPar
                            End If
                            If Abs(dtempSale) <> dTESTpennyNow Then
                                If dCost_TEMP1 < dCTemp2 Then
                                    If dtempSale < 0.0# Then
                                        dCTemp2 = Abs(dCost_TEMP1 - dtempSale)
                                    Else
                                        dCTemp2 = Abs(dCost_TEMP1 + dtempSale)
                                    End If
                                ElseIf dCost_TEMP1 > dCTemp2 Then
                                    If dtempSale < 0.0# Then
                                        dCTemp2 = Abs(Abs(dtempSale) - dCost_TEMP1) * Sign(dCTemp2)
                                    Else
                                        dCTemp2 = Abs(Abs(dtempSale) - dCost_TEMP1) * Sign(dCTemp2)
                                    End If
                                End If
                            End If

                            sCurrentAmortOnly = Format(dCTemp2, "#,###.00")
                            dCTemp2 = CDbl(sCurrentAmortOnly)
                            blnLastCalcThisMonth = True

                        End If
                        If dOriginalPar <= 0.0# Then
                            blnFirstMonthCBL = True
                        End If
                        ' In a sale month, or once par is zero, the whole remaining gap between
                        ' par and dCB is taken unless bmBrivatiaTax or
                        ' bmBondTakeFinalBalanceIfSold is set. Either way, the row posts to dCB.
                        If blnFirstMonthCBL = True Then
                            If (ModFASB.bmBrivatiaTax = False) And (ModFASB.bmBondTakeFinalBalanceIfSold = False) Then
                                If blnDaysNormal = True Then
                                    dtempSale = dOriginalPar - dCB
                                Else
                                    dtempSale = dCB - dOriginalPar
                                End If
                            End If

                            blnLastCalcThisMonth = True
                        End If

                    End If

                    ' This is the whole-month path. Interest is charged at the old rate for the
                    ' days before the called day and at the new rate for the days after it.
                    ' Effective interest is charged on dCB at the current effective rate. Each
                    ' part is rounded to cents as it is added.
                    If (blnEIRdeferValueResetOnSingleMonth = False) And (blnLoanRate = False) Then
                        Dim dRateBeforeChange As Double = dRateUnchanged
                        If dEIRperiodMathInput > 0.0# Then
                            dInterest_TEMP1 += dOriginalPar * (dRateUnchanged / 100.0#) * dEIRperiodMathInput / dYearBasisTemp
                            sCurrentInterestOnly = Format(dInterest_TEMP1, "#,###.00")
                            dInterest_TEMP1 = CDbl(sCurrentInterestOnly)
                            dCTemp2 += dCB * (dEIRmissing / 100.0#) * dEIRperiodMathInput / dYearBasisTemp
                            sCurrentAmortOnly = Format(dCTemp2, "#,###.00")
                            dCTemp2 = CDbl(sCurrentAmortOnly)
                        End If
                        ' The new rate carries into later months once the split is done.
                        dRateUnchanged = dRateNew

                        If dDaysAfterRateChange > 0.0# Then
                            dInterest_TEMP1 += dOriginalPar * (dRateUnchanged / 100.0#) * dDaysAfterRateChange / dYearBasisTemp
                            sCurrentInterestOnly = Format(dInterest_TEMP1, "#,###.00")
                            dInterest_TEMP1 = CDbl(sCurrentInterestOnly)
                            dCTemp2 += dCB * (dEIRmissing / 100.0#) * dDaysAfterRateChange / dYearBasisTemp
                            sCurrentAmortOnly = Format(dCTemp2, "#,###.00")
                            dCTemp2 = CDbl(sCurrentAmortOnly)
                        End If
                        dInterestAccrued = dInterest_TEMP1
                        ' For accrual reporting, only the sStart month yields a figure. It counts
                        ' days from the sStart day through the counted days, at the old rate,
                        ' switching to the new one from the called day. Earlier months report
                        ' zero, and the flag is cleared in the sStart month.
                        If bmCalculatingBondInterestAccrual = True Then
                            dInterestAccrued = 0.0#
                            If modDateYYMM(sStart) = modDateYYMM(sDateTemp) Then
                                If dPeriodMonthsInCostBasisCurrentMonth > 0.0# Then
                                    Dim iADD As Integer = CInt(sStart.Substring(3, 2))
                                    If iADD <= CInt(dPeriodMonthsInCostBasisCurrentMonth) Then
                                        dRateUnchanged = dRateBeforeChange
                                        For iADDxxx As Integer = iADD To CInt(dPeriodMonthsInCostBasisCurrentMonth)
                                            If (dEIRdeferValueSingleMonth > 0.0#) AndAlso (iADDxxx >= dEIRdeferValueSingleMonth) Then
                                                dRateUnchanged = dRateNew
                                            End If
                                            dInterestAccrued += dOriginalPar * (dRateUnchanged / 100.0#) * 1.0# / dYearBasisTemp
                                        Next
                                    End If
                                End If
                                If dEIRdeferValueSingleMonth > 0.0# Then
                                    dRateUnchanged = dRateNew
                                End If
                                bmCalculatingBondInterestAccrual = False
                            End If
                        End If

                        ' Cost interest equals par interest unless a called date is on record. In
                        ' that case it uses dCostBasisRate over the same day count.
                        dCost_TEMP1 = dInterest_TEMP1
                        If Trim(samRecord(37)) <> "" Then
                            'if we use amount received then this amount is different
                            dCost_TEMP1 = dOriginalPar * (dCostBasisRate / 100.0#) * (dEIRperiodMathInput + dDaysAfterRateChange) / dYearBasisTemp 'INTEREST
                        End If

                        sCurrentBondDebt = Format(dCost_TEMP1, "#,###.00")
                        dCost_TEMP1 = CDbl(sCurrentBondDebt)

                        ' The same direction rule and last-row close-out apply as in the
                        ' day-by-day path. The effective-interest column is restated only when the
                        ' forced amount differs from the computed one.
                        If blnDaysNormal = False Then
                            dtempSale = dCost_TEMP1 - dCTemp2
                        Else
                            dtempSale = dCTemp2 - dCost_TEMP1
                        End If
                        Dim dTESTpenny As Double = 0.0#
                        dTESTpenny = Abs(dtempSale)
                        If iLOOP = alShows.Count - 1 Then
                            If blnDaysNormal = True Then
                                dtempSale = dOriginalPar + dPaydownAdjustedPaydown - dCB
                            Else
                                dtempSale = dCB - dPaydownAdjustedPaydown - dOriginalPar
                            End If
                            If Abs(dtempSale) <> dTESTpenny Then
                                If dCost_TEMP1 < dCTemp2 Then
                                    If dtempSale < 0.0# Then
                                        dCTemp2 = Abs(dCost_TEMP1 - dtempSale)
                                    Else
                                        dCTemp2 = Abs(dCost_TEMP1 + dtempSale)
                                    End If
                                ElseIf dCost_TEMP1 > dCTemp2 Then
                                    If dtempSale < 0.0# Then
                                        dCTemp2 = Abs(Abs(dtempSale) - dCost_TEMP1) * Sign(dCTemp2)
                                    Else
                                        dCTemp2 = Abs(Abs(dtempSale) - dCost_TEMP1) * Sign(dCTemp2)
                                    End If
                                End If
                                sCurrentAmortOnly = Format(dCTemp2, "#,###.00")
                                dCTemp2 = CDbl(sCurrentAmortOnly)
                            End If
                            blnLastCalcThisMonth = True
                        End If
                        If blnFirstMonthCBL = True Then
                            If (ModFASB.bmBrivatiaTax = False) And (ModFASB.bmBondTakeFinalBalanceIfSold = False) Then
                                If blnDaysNormal = True Then
                                    dtempSale = dOriginalPar - dCB
                                Else
                                    dtempSale = dCB - dOriginalPar
                                End If
                            End If
                            blnLastCalcThisMonth = True
                        End If
                        dtempSale = CDbl(Format(dtempSale, "#,##0.00"))
                        ' A movement that rounds to zero becomes 0.01 when dCB is still at least
                        ' 0.0099 away from par, the row is not a closing row and there is no
                        ' time-zero adjustment, so the balance keeps moving.
                        If dtempSale = 0.0# Then
                            If (blnLastCalcThisMonth = False) AndAlso (dPaydownAdjustedPaydown = 0.0#) AndAlso ((dOriginalPar - dCB >= 0.0099) Or (dCB - dOriginalPar >= 0.0099)) Then
                                'floor to pennies
                                dtempSale = 0.01
                            End If
                        End If
                    End If

                    ' A recorded error ends the month walk before this row is added, and the
                    ' caller receives the rows built so far.
                    If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                        Exit For
                    End If

                    ' The cumulative accrued-interest column adds this row's accrual, which is
                    ' zero before sStart while accrual reporting is on.
                    dCBLL_ORIGINALPARIF_TEMP += dInterestAccrued
                    If blnLastCalcThisMonth = False Then
                        If dwriteoffAmortAccumMonthly = 1.0# Then
                            blnLastCalcThisMonth = True
                        Else
                            If (CDbl(alShows.Count - 1) - iLOOP) Mod dwriteoffAmortAccumMonthly = 0.0# Then
                                blnLastCalcThisMonth = True
                            End If
                        End If
                    End If
                    ' The running total of movements is capped at dCouponRateOriginal, the
                    ' samRecord(8) value saved before the smUSCchoice "40" case reassigned
                    ' dCouponRate, plus the size of the time-zero adjustment. Example: with a cap
                    ' of 1,200, 1,195 already taken and 10 due, only 5 is taken.
                    If dtempSale + dtempSaleAlreadyAccumulated > dCouponRateOriginal + Abs(dPaydownAdjustedPaydown) Then
                        dtempSale = dCouponRateOriginal + Abs(dPaydownAdjustedPaydown) - dtempSaleAlreadyAccumulated
                    End If

                    ' dCB moves only on posting rows, and with the factor at 1 every row posts.
                    If blnLastCalcThisMonth = True Then
                        If blnDaysNormal = False Then
                            dCB -= dtempSale
                        Else
                            dCB += dtempSale
                        End If
                    End If

                    Dim sInterestThisMonth As String = sCurrentInterestOnly
                    ' Outside cost-basis mode, the final row or the sale row shows interest plus
                    ' the remaining par, and par is zeroed so the row reports nothing outstanding.
                    If ((iLOOP = alShows.Count - 1) Or (blnFirstMonthCBL = True)) AndAlso (bmUseCostBasis = False) Then
                        sInterestThisMonth = Format(dInterest_TEMP1 + dOriginalPar, "#,##0.00")
                        dOriginalPar = 0.0#
                    End If

                    Dim sOutstandingOnTimeZeroPaydownStream As String = Format(dOriginalPar, "#,##0.00")
                    ' The period's movement includes any gap released by a paydown, and it feeds
                    ' the cumulative figure written back for sCalcMonth.
                    Dim sSalePricingAmortThisPeriod As String = Format(dtempSale + dExcessPrincipalInterest, "#,##0.00")

                    dtempSaleAlreadyAccumulated += CDbl(sSalePricingAmortThisPeriod)
                    'math
                    Dim sCBAmount As String = "0.00"
                    Dim sCBCurrent As String = Format(dCB, "#,##0.00")
                    ' The gap column is the unsigned distance between dCB and par.
                    If dCB > dOriginalPar Then sCBAmount = Format(dCB - dOriginalPar, "#,##0.00")
                    If dOriginalPar > dCB Then sCBAmount = Format(dOriginalPar - dCB, "#,##0.00")

                    Dim sCurrentDate As String = ChangeDateToMDY(dtDate)
                    Dim dtempMonthlyCount As String = Format(dCBLL_ORIGINALPARIF_TEMP, "#,##0.00")

                    'assignments
                    samRecord(42) = sOutstandingOnTimeZeroPaydownStream
                    ' In a sale month with par left, samRecord(36) becomes samRecord(46) minus the
                    ' closing dCB.
                    If blnFirstMonthCBL = True Then
                        Try
                            If (CDbl(samRecord(46)) <> 0.0#) AndAlso (dOriginalPar > 0.0#) Then
                                samRecord(36) = Format(CDbl(samRecord(46)) - dCB, "#,##0.00")
                            End If
                        Catch
                        End Try
                    End If
                    ' With bmVALRERELPar2 set, the yield, the gap and dCB columns come from ModVALRERELPar2
                    ' and row iLOOP of ModFASBUSCLoans501.dRetroArray. A read failure keeps the
                    ' computed values.
                    If ModFASB.bmVALRERELPar2 = True Then
                        Try
                            samRecord(16) = Format(ModVALRERELPar2.dPar2EIRonBV2, "#0.00000")
                            sCBAmount = Format(ModFASBUSCLoans501.dRetroArray(iLOOP, 8), "#,##0.00")
                            sCBCurrent = Format(ModFASBUSCLoans501.dRetroArray(iLOOP, 6), "#,##0.00")
                        Catch ex As Exception
                            ex.ToString()
                        End Try
                    End If
                    alReturn.Add(sCurrentDate & cmChar & sInterestThisMonth & cmChar & sCurrentInterestOnly & cmChar & sSalePricingAmortThisPeriod & cmChar & sCurrentAmortOnly & cmChar & sOutstandingOnTimeZeroPaydownStream & cmChar & sCBAmount & cmChar & sCBCurrent & cmChar & dPeriodMonthsInCostBasisCurrentMonth & cmChar & sArray(2) & cmChar & dtempMonthlyCount & cmChar & dYearBasisTemp & cmChar & sCBsale & cmChar & sCurrentBondDebt & cmChar & sCBC & cmChar & cmChar & sCBLL)
                    ' When this row's month is sCalcMonth, samRecord(24), (25), (26) and (29) take
                    ' its movement, the cumulative movement, the gap and the carrying value. The
                    ' function then returns with rows through this month.
                    If (Trim(sCalcMonth) <> "") AndAlso (modDateYYMM(sCalcMonth) = modDateYYMM(ChangeDateToMDY(dtDate))) Then
                        samRecord(24) = sSalePricingAmortThisPeriod
                        samRecord(25) = Format(dtempSaleAlreadyAccumulated, "#,##0.00")
                        samRecord(26) = sCBAmount
                        samRecord(29) = sCBCurrent
                        Return alReturn
                    End If
                    dInterest_TEMP += dInterest_TEMP1
                    dAmort_TEMP += dCTemp2
                    ' A sale month or zero par makes this the last row, and dtDate takes dtCBsale
                    ' for the check below.
                    If (blnFirstMonthCBL = True) Or (dOriginalPar = 0.0#) Then
                        dtDate = dtCBsale
                        Exit For
                    Else
                        dtDate = dtDate.AddMonths(1)
                    End If
                Next
                ' An sCalcMonth on or after the month that follows the last row, or on or after
                ' the sale date, gets a closing row of zeros with the cumulative movement and
                ' accrued interest. samRecord is set to show nothing outstanding.
                If (Trim(sCalcMonth) <> "") AndAlso (modDateYYMM(sCalcMonth) >= modDateYYMM(ChangeDateToMDY(dtDate))) Then
                    'there are no more records
                    samRecord(42) = "0.00"
                    samRecord(24) = "0.00"
                    samRecord(25) = Format(dtempSaleAlreadyAccumulated, "#,##0.00")
                    samRecord(26) = "0.00"
                    samRecord(29) = "0.00"
                    If bmUseCostBasis = True Then
                        samRecord(26) = "0.00"
                    End If
                    alReturn.Add(sCalcMonth & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(24) & cmChar & "0.00" & cmChar & samRecord(42) & cmChar & samRecord(26) & cmChar & "0.00" & cmChar & "0" & cmChar & "0" & cmChar & Format(dCBLL_ORIGINALPARIF_TEMP, "#,##0.00") & cmChar & "0" & cmChar & sCBsale & cmChar & "0" & cmChar & sCBC & cmChar & cmChar & sCBLL)
                    Return alReturn
                End If

            Next
        Catch
            ' Any unhandled exception discards the partial rows and returns an empty list.
            alReturn = New ArrayList
        End Try
        Return alReturn

    End Function
End Module
