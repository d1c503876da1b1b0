' Builds a month-by-month cost-basis schedule for the bond held in the shared samRecord array,
' returning each month as a cmChar-delimited row of par, coupon, amortization, effective interest
' and cost basis. Module flags can route the work to the SL1976 or VALRERELPar2 routines instead.
' Otherwise the holding period is split into per-month day counts and walked month by month.
' Months with a paydown, par increase or rate change from the alFASBLoan lists accrue day by day
' and may re-solve the yield through the RecalculateEIR function; other months accrue in one step.
' Given sCalcMonth, the walk stops at that month and writes its figures back into samRecord.
Partial Module ModFASBConvertibleCostBasis
    ''' <summary>
    ''' A blank sCalcMonth produces the full schedule. A date in sCalcMonth stops the walk at that
    ''' month, or returns a single zero-activity row if it falls before purchase. sEarly is a sale
    ''' or early-redemption date that cuts accrual partway through its month. Errors inside the
    ''' schedule loop give an empty list.
    ''' </summary>
    Friend Function modfunFASBConvertibleBondPaymentStreamCostBasis(ByVal bBumpYIELD As Boolean, ByVal sCalcMonth As String, ByVal sEarly As String) As ArrayList
        Dim alReturn As ArrayList
        Dim dtCurrentDate As Date
        Try

            ' Reset on every call because it is a module flag, so one record does not inherit
            ' another record's partial-call reversal state.
            bmThisRecordHadPartialCallInterestReversal = False

            ' Straight-line records are computed by a separate routine. Exit Try jumps straight to
            ' the final Return with that result, so none of the record state below is touched.
            If bmVALREREL72DoingStraightLine = True Then

                alReturn = modfunFASBConvertibleBondPaymentStreamCostBasisSL1976(bBumpYIELD, sCalcMonth, sEarly)

                Exit Try

            End If

            ' Cleared before the Par2 branch and before the walk. Text appended later, from a
            ' failed EIR re-solve or a paydown that clashes with a sale date, ends the month loop
            ' and is left in the field for the caller to read.
            smRecalculatingCostBasisEIRerrormessage = ""
            If bmVALRERELPar2 = True Then
                alReturn = modfunVALRERELPar2(bBumpYIELD, sCalcMonth, sEarly)
                Exit Try
            End If
            ' Only a paydown that drives par to zero sets this field. Clearing it here keeps a
            ' previous record's payoff date from carrying over.
            smVALREREL72BondWasPaidOffDate = ""

            ' Set later only when a rate change falls on or before the effective-interest-rate
            ' date while building a full schedule (blank sCalcMonth).
            bmKillConvertibleDateMessageOnSchedule = False

            Dim sReturnInterest As String = ""
            Dim sReturnInterest2 As String = ""

            ' samRecord(42) tracks remaining par as paydowns and increases are applied. It starts
            ' at the full par and is rewritten after each event and at the end of each month.
            samRecord(42) = samRecord(2) 'RemainingPar

            Dim sReturnStringUSCpolice As String = ""
            Dim sDateToUse As String
            Dim alOutput As ArrayList
            Dim dtFirstOfME As Date
            Dim dtFirstOfMS As Date
            Dim dRemainingPar As Double
            Dim dDiscountOrPremium As Double
            Dim dDiscountOrPremiumTotal As Double
            Dim dCostBasis As Double
            Dim dAccumulatedAmortization As Double
            Dim sCalledDate As String
            Dim sEarlyOriginal As String
            Dim iElapsedMonths As Integer
            Dim dSaleAdjustment As Double
            Dim dXACalcEarlyRedeemRatePercentage As Double
            Dim sEffectiveInterestRateDate As String
            Dim dYIELD As Double
            Dim dInterestTotal As Double
            Dim sRateForward As String
            Dim bSAMPRecordFound As Boolean
            Dim dInterestAccrual As Double
            Dim dInterestAccrualTotal As Double
            Dim lLoop As Integer

            Try
                ' A nonzero samRecord(46) zeroes the book gain/loss, which the sale month
                ' recomputes further down. The Try absorbs a non-numeric samRecord(46).
                If samRecord(46) <> 0 Then samRecord(36) = "0.00" 'BookGainOrLossOnSale
            Catch ex As Exception
                ex.ToString()
            End Try

            ' sDateToUse is the date from which interest accrual is counted. It is the purchase
            ' date, or, while bmCalculatingBondInterestAccrual is set, a date from samRecord(13)
            ' that is never earlier than purchase.
            sDateToUse = samRecord(3) 'PurchaseDate
            If bmCalculatingBondInterestAccrual = True Then
                ' Only the text before the first smdot in samRecord(13) is used.
                sDateToUse = Split(samRecord(13), smdot, -1, CompareMethod.Text)(0)
                If modDateYYYY(sDateToUse) < modDateYYYY(samRecord(3)) Then
                    sDateToUse = samRecord(3)
                End If
            End If

            bBumpYIELD = False
            alOutput = New ArrayList
            ' dtFirstOfME is the month cursor of the walk and starts at purchase. dtFirstOfMS is
            ' the end of the period, taken from samRecord(22) unless a call date below replaces
            ' it.
            dtFirstOfME = modGetDate(samRecord(3), True) 'PurchaseDate
            dtFirstOfMS = modGetDate(samRecord(22), True)
            dRemainingPar = samRecord(2)
            ' dDiscountOrPremiumTotal keeps the starting discount/premium as the ceiling for
            ' accumulated amortization, together with any sale adjustment. dDiscountOrPremium
            ' itself shrinks as paydowns are applied.
            dDiscountOrPremium = samRecord(8)
            dDiscountOrPremiumTotal = dDiscountOrPremium
            dCostBasis = samRecord(29)
            dAccumulatedAmortization = 0
            sCalledDate = ""
            ' sEarlyOriginal keeps the caller's sale date because sEarly may be blanked just below
            ' and is then restored in the called-bond branch.
            sEarlyOriginal = sEarly
            iElapsedMonths = 0

            ' A sale date on or after the call date in samRecord(43) is dropped, so the call ends
            ' the schedule instead.
            If Trim(sEarly) <> "" AndAlso Trim(samRecord(43)) <> "" AndAlso modDateYYYY(sEarly) >= modDateYYYY(samRecord(43)) Then
                sEarly = ""
            End If

            dSaleAdjustment = 0
            ' When a call date exists, the schedule either runs to the call as a called month
            ' (sCalledDate) or simply ends at the call date.
            If Trim(samRecord(43)) <> "" Then
                ' Called-bond mode needs bmACalledCallableBondRequiresASaleDate and is skipped
                ' while the EIR is being re-solved. In that mode sCalledDate marks the month after
                ' which coupons stop. In every other case the call date just becomes the period
                ' end.
                If bmACalledCallableBondRequiresASaleDate And Not bmRecalculatingCostBasisEIR Then
                    If sEarlyOriginal = "" Or modDateYYYY(sEarlyOriginal) >= modDateYYYY(samRecord(43)) Then
                        sCalledDate = samRecord(43)
                        ' Date strings are read with the month at characters 0-1, the day at 3-4
                        ' and the year at 6-9. A call on the 1st is moved back one month with
                        ' modAddTime, so the previous month is treated as the called month.
                        If sCalledDate.Substring(3, 2) = "01" Then
                            sCalledDate = ChangeDateToMDY(modAddTime(modGetDate(sCalledDate, True), -1, 1))
                        End If
                    End If
                    ' sEarly is restored here, so in called-bond mode a sale date after the call
                    ' is kept.
                    sEarly = sEarlyOriginal
                    ' When the call price in samRecord(44) is not 100 and the call falls on the
                    ' sale date, the call is handled as a plain end date instead. Both markers are
                    ' cleared and the period ends at samRecord(43).
                    If samRecord(44) <> 100 AndAlso modDateYYYY(samRecord(43)) = modDateYYYY(sEarly) Then
                        sCalledDate = ""
                        sEarly = ""
                        dtFirstOfMS = modGetDate(samRecord(43), True)
                    End If
                Else
                    dtFirstOfMS = modGetDate(samRecord(43), True)
                End If
                ' Under cost basis, a call price other than 100 creates a sale adjustment that is
                ' folded into the final amortization. Example: par 100,000 called at 102 gives
                ' 100,000 × 102 / 100 − 100,000 = 2,000; called at 98 it gives −2,000.
                If bmUseCostBasis = True AndAlso samRecord(44) <> 100 Then
                    dSaleAdjustment = dRemainingPar * samRecord(44) / 100 - dRemainingPar 'negative of this, to sentence the gain
                End If
            End If

            ' samRecord(40) seeds the coupon rate in samRecord(1).
            ' dXACalcEarlyRedeemRatePercentage is the working coupon rate, which rate changes, par
            ' increases and the cost-basis switch can later replace.
            samRecord(1) = samRecord(40)

            dXACalcEarlyRedeemRatePercentage = samRecord(1)

            ' sEffectiveInterestRateDate, taken from samRecord(37), marks the month where the
            ' coupon switches to samRecord(38). A non-blank samRecord(37) also makes coupon
            ' received use dPaymentRate rather than the coupon rate.
            sEffectiveInterestRateDate = Trim(samRecord(37))
            dYIELD = 0
            dInterestTotal = 0

            ' sRateForward carries the early date into every row. If that date does not parse,
            ' both sRateForward and the early-month handling are dropped.
            sRateForward = Trim(sEarly)
            bSAMPRecordFound = False
            If Trim(sRateForward) <> "" Then
                Try
                    dtCurrentDate = modGetDate(sRateForward, True)
                    bSAMPRecordFound = True
                Catch ex As Exception
                    ex.ToString()
                    bSAMPRecordFound = False
                    sRateForward = ""
                End Try
            End If
            ' The yield is copied from samRecord(34) into samRecord(16). A zero or unreadable
            ' yield falls back to the coupon rate, so a bond with a 5% coupon and no yield is run
            ' at a 5% yield.
            samRecord(16) = samRecord(34) 'SaleNetPriceYield
            Try

                dYIELD = samRecord(16) 'SaleNetPriceYield
            Catch ex As Exception
                ex.ToString()
                dYIELD = 0
            End Try
            If dYIELD = 0 Then
                dYIELD = dXACalcEarlyRedeemRatePercentage
            End If

            ' A calc month before purchase produces one row with no activity, showing the record's
            ' opening par, unamortized amount and cost basis. samRecord(26) is reset to the full
            ' discount/premium.
            If Trim(sCalcMonth) <> "" AndAlso modDateYYMM(sCalcMonth) < modDateYYMM(samRecord(3)) Then 'purchasedate
                samRecord(24) = "0.00" 'ACCRETION
                samRecord(25) = "0.00" 'ACCUMULATEDACCRETION
                samRecord(26) = samRecord(8)
                ' This row uses the same 20-field layout as the monthly rows. The event-text
                ' fields are empty here because the walk never ran.
                alOutput.Add(sCalcMonth & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(2) & cmChar & samRecord(26) & cmChar & samRecord(29) & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & cmChar & "0" & cmChar & sReturnInterest2 & cmChar & cmChar & sReturnInterest & cmChar & "0.00" & cmChar & "0.00" & cmChar & sReturnStringUSCpolice)
                Return alOutput 'we still never got to the month that was being calculated
            End If

            dInterestAccrual = 0
            dInterestAccrualTotal = 0

            Try

                For lLoop = 1 To 1

                    Dim dTotalDaysThroughoutPeriod As Double = 0

                    ' Day-count basis from samRecord(21). 360 uses 30-day months. 365 uses actual
                    ' month lengths with February held at 28. 366 switches between 366 and 365 by
                    ' year. 361 uses actual month lengths over a 360-day year. Any other number
                    ' uses actual month lengths, with that number as the year length.
                    Dim dDaysInMonthCalculation As Integer = samRecord(21) '"360" "ACTUAL" "365"

                    ' bAMORTFlag True means the cost basis rises toward par (discount). False
                    ' means it falls toward par (premium). This flag flips the sign of every
                    ' amortization and difference computed below.
                    Dim bAMORTFlag As Boolean = True

                    Dim dPurchGross As Double
                    Dim sPeriodMonthsCalcWithDays As ArrayList
                    Dim lMonths As Long
                    Dim lEndDay As Integer
                    Dim lSTARTDate As Integer
                    Dim lCounter As Integer
                    Dim dNewDate As Date
                    Dim dAmortThisPeriod As Double 'AmortThisPeriod
                    Dim dCouponInterestTotal As Double
                    Dim dEffectiveInterestTotal As Double
                    Dim dtTargetDate As Date
                    Dim dPaymentRate As Double
                    Dim bCostBasisRatePending As Boolean
                    Dim sRateChangeDescription As String

                    Select Case smUSCchoice

                        ' Choice 40 takes the direction from samRecord(6) and resets
                        ' dDiscountOrPremium to the gap between cost basis and par. Other choices
                        ' treat the bond as a premium when samRecord(5) exceeds samRecord(4), and
                        ' keep samRecord(8) as the gap.
                        Case "40" 'DISCOUNTED AMORTIZATION SCHEDULE COST BASIS

                            If samRecord(6) <> "D" Then 'PremDisc
                                bAMORTFlag = False
                                dDiscountOrPremium = dCostBasis - dRemainingPar
                            Else
                                dDiscountOrPremium = dRemainingPar - dCostBasis
                            End If

                        Case Else

                            If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
                                bAMORTFlag = False
                            End If

                    End Select

                    ' A dPurchGross of 1 makes each month apply its amortization in the check that
                    ' follows the monthly branches.
                    dPurchGross = 1

                    sPeriodMonthsCalcWithDays = New ArrayList

                    ' The month count is modCalcTime's result plus one, so both the purchase month
                    ' and the end month get a day-count entry.
                    lMonths = modCalcTime(dtFirstOfME, dtFirstOfMS, 1)

                    lMonths = lMonths + 1

                    ' lEndDay and lSTARTDate are the day-of-month values of the end date and the
                    ' purchase date. They are used to trim the last and first months.
                    lEndDay = dtFirstOfMS.Day 'MaturityDate
                    lSTARTDate = dtFirstOfME.Day 'PurchaseDate

                    dNewDate = dtFirstOfME

                    Dim lDaysInMonth As Integer
                    Dim dDaysInMonth As Double
                    Dim dDaysInYear As Double
                    Dim lSTARTDateMetrics As Integer

                    ' Each entry is stored as days to accrue, year days and month length, joined
                    ' by cmChar. Months whose trimmed count is zero or less get no entry, so the
                    ' month loop can run fewer passes than lMonths.
                    For lCounter = 1 To lMonths

                        lDaysInMonth = 30
                        dDaysInMonth = 30.0#
                        ' Under the 360 basis every month counts 30 days. Otherwise the month is
                        ' found by stepping lCounter − 1 months from purchase with modAddTime, and
                        ' its real length is used.
                        If dDaysInMonthCalculation <> 360 Then
                            dNewDate = modAddTime(dtFirstOfME, lCounter - 1, 1)
                            lDaysInMonth = DateTime.DaysInMonth(dNewDate.Year, dNewDate.Month)
                            If dDaysInMonthCalculation = 365 Then
                                If dNewDate.Month = 2 Then lDaysInMonth = 28
                            End If
                            dDaysInMonth = lDaysInMonth
                        End If

                        dDaysInYear = dDaysInMonthCalculation

                        ' Example for the 366 basis: a month in 2024 gets 366 year days and a
                        ' month in 2023 gets 365. dNewDate is the month being built.
                        Select Case dDaysInYear
                            Case 366.0#, 361.0#
                                If dDaysInYear = 361 Then
                                    dDaysInYear = 360.0
                                Else
                                    If dNewDate.Year = 2000 Or dNewDate.Year Mod 4 = 0 Then
                                        dDaysInYear = 366.0
                                    Else
                                        dDaysInYear = 365
                                    End If
                                End If

                        End Select
                        ' The first month counts from the purchase day inclusive, as length + 1 −
                        ' purchase day. A purchase on the 10th of a 31-day month gives 22 days. On
                        ' the 360 basis a purchase on the 31st gets one extra metric day, giving
                        ' 30 + 2 − 31 = 1.
                        If lCounter = 1 Then
                            lSTARTDateMetrics = 1
                            If dDaysInMonthCalculation = 360 Then
                                If lSTARTDate > lDaysInMonth Then
                                    If lDaysInMonth < 30 Then
                                        lSTARTDateMetrics = lSTARTDateMetrics + (30 - lDaysInMonth)
                                    Else
                                        lSTARTDateMetrics = lSTARTDateMetrics + 1
                                    End If
                                End If
                            End If
                            lDaysInMonth = lDaysInMonth + lSTARTDateMetrics - lSTARTDate  'adjusted/getting PARTIALS
                        End If

                        ' The last month stops the day before the end date. With several months,
                        ' an end on the 15th gives 14 days, and an end day past the month length
                        ' is capped first. With a single month, purchase on the 5th and end on the
                        ' 20th gives (20 − 5 + 1) − 1 = 15 days.
                        If lCounter = lMonths Then
                            If lCounter = 1 Then
                                If lEndDay > dDaysInMonth Then
                                    lEndDay = dDaysInMonth 'adjusted
                                End If
                                lEndDay = lEndDay - lSTARTDate
                                lEndDay = lEndDay + 1
                            ElseIf lDaysInMonth < lEndDay Then
                                lEndDay = lDaysInMonth
                            End If
                            lDaysInMonth = lEndDay - 1 'adjusted
                        End If

                        ' Only positive counts get an entry, so in a multi-month period an end
                        ' date on the 1st leaves its month out.
                        If lDaysInMonth > 0 Then
                            dTotalDaysThroughoutPeriod = dTotalDaysThroughoutPeriod + lDaysInMonth
                            sPeriodMonthsCalcWithDays.Add(Format(lDaysInMonth, "#0") & cmChar & Format(dDaysInYear, "#0") & cmChar & Format(dDaysInMonth, "#0"))
                        End If

                    Next

                    ' Per-period state for the walk. dtTargetDate steps one month per entry and
                    ' feeds the lookup keys. dPaymentRate from samRecord(39) drives coupon
                    ' received when samRecord(37) is set. bCostBasisRatePending stays True until a
                    ' rate change or par increase sets a new coupon.
                    dAmortThisPeriod = 0
                    dCouponInterestTotal = 0
                    dEffectiveInterestTotal = 0
                    dtTargetDate = dtFirstOfME
                    dPaymentRate = samRecord(39)
                    bCostBasisRatePending = True
                    ' Description prefix passed to the EIR re-solve for a rate change. It is
                    ' cleared after a successful re-solve, so text for later changes no longer
                    ' carries this prefix.
                    sRateChangeDescription = samRecord(30) & " as of "

                    ' Main walk, one pass per day-count entry. dtFirstOfME names the row month.
                    ' dtTargetDate is advanced at the start of each later pass and builds the
                    ' lookup keys. Both start at purchase.
                    For lCounter = 0 To sPeriodMonthsCalcWithDays.Count - 1

                        ' Each month after the called month counts up and zeroes the payment rate
                        ' and the yield. The called month itself keeps its rates and has
                        ' iElapsedMonths = 1, which triggers the closing amortization.
                        If iElapsedMonths > 0 Then 'called a bond
                            iElapsedMonths = iElapsedMonths + 1
                            dPaymentRate = 0
                            dYIELD = dPaymentRate
                        End If

                        ' The called month is found by comparing sCalledDate with the current row
                        ' month under modDateYYMM.
                        If sCalledDate <> "" AndAlso modDateYYMM(sCalledDate) = modDateYYMM(ChangeDateToMDY(dtFirstOfME)) Then
                            iElapsedMonths = 1
                        End If

                        Dim dNewRate As Double = 0
                        Dim bRateChange As Boolean = False
                        Dim sRateChangeArray As String() = Nothing
                        Dim dRateChangeDay As Double = 0
                        Dim sRateChangeDate As String = ""
                        Dim dParIncrease As Double = 0
                        Dim dParIncreaseCost As Double = 0
                        Dim bParIncrease As Boolean = False
                        Dim dParIncreaseDay As Double = 0
                        Dim sParIncreaseDate As String = ""
                        Dim sParIncreaseArray As String() = Nothing
                        ' Unpacks this month's entry. sMonthParts(2) holds the month length, which
                        ' serves as the last day in the day loops.
                        Dim sMonthParts As String() = Split(CStr(sPeriodMonthsCalcWithDays(lCounter)), cmChar, -1, CompareMethod.Text)
                        Dim dDaysToAccrue As Double = sMonthParts(0)
                        Dim dYearDays As Double = sMonthParts(1)
                        Dim bEarlyMonth As Boolean = False
                        Dim dDaysAtOldRate As Double
                        Dim dDaysInPeriod As Double
                        Dim dDaysAtNewRate As Double
                        Dim dNewCouponRate As Double
                        Dim sLocalCallDate As String
                        Dim bPaydown As Boolean
                        Dim dCostBasisRateDay As Double
                        Dim bDoCostBasisEIRParAdjustmentAtTimeofEarlycall As Boolean
                        Dim dCouponInterest As Double
                        Dim dEffectiveInterest As Double
                        Dim dCouponReceived As Double
                        Dim sCouponInterest As String
                        Dim sEffectiveInterest As String
                        Dim sCouponReceived As String
                        Dim bApplyAmortization As Boolean
                        Dim dPaydownAmount As Double
                        Dim dPaydownDay As Double
                        Dim dPaydownAdjustment As Double
                        Dim sLoanPaymentArray As String()
                        Dim sPaydownDate As String
                        Dim sBondId As String
                        Dim dPaydownField3 As Double
                        Dim dPaydownField4 As Double
                        Dim sParReceived As String
                        Dim sRemainingPar As String
                        Dim sAmortization As String
                        Dim sUnamortized As String
                        Dim sCostBasis As String
                        Dim sMonthDate As String
                        Dim sInterestTotal As String

                        ' In the early (sale) month, days are cut at the sale date. In the first
                        ' month the count becomes sale day − purchase day. In later months it is
                        ' at most sale day − 1, so a sale on the 12th leaves 11 days. Negative
                        ' results become 0.
                        If bSAMPRecordFound AndAlso modDateYYMM(ChangeDateToMDY(dtFirstOfME)) = modDateYYMM(ChangeDateToMDY(dtCurrentDate)) Then
                            Dim bUseEarlyDate As Boolean = True
                            Try
                                ' Unless called-bond mode is on, a sale after the call date is
                                ' ignored here, so the call rather than the sale ends accrual.
                                If Not bmACalledCallableBondRequiresASaleDate AndAlso samRecord(43) <> "" AndAlso modDateYYYY(ChangeDateToMDY(dtCurrentDate)) > modDateYYYY(samRecord(43)) Then
                                    bUseEarlyDate = False
                                End If
                            Catch ex As Exception
                                ex.ToString()
                            End Try
                            If bUseEarlyDate Then
                                bEarlyMonth = True
                                If dDaysToAccrue > 0 Then
                                    Dim dEarlyDay As Double = dtCurrentDate.Day
                                    If lCounter = 0 Then
                                        dDaysToAccrue = dEarlyDay - dtFirstOfME.Day
                                    Else
                                        dEarlyDay = dEarlyDay - 1
                                        If dDaysToAccrue > dEarlyDay Then
                                            dDaysToAccrue = dEarlyDay
                                        End If
                                    End If
                                    If dDaysToAccrue < 0 Then
                                        dDaysToAccrue = 0
                                    End If
                                End If
                            End If
                        End If

                        ' By default every day accrues at the current coupon. The cost-basis
                        ' switch below may move some of those days to dNewCouponRate.
                        dDaysAtOldRate = dDaysToAccrue
                        dDaysInPeriod = dDaysToAccrue
                        dDaysAtNewRate = 0
                        dNewCouponRate = dXACalcEarlyRedeemRatePercentage

                        ' sLocalCallDate is this pass's date string. It supplies the year and
                        ' month in each lookup key.
                        If lCounter > 0 Then dtTargetDate = modAddTime(dtTargetDate, 1, 1)
                        sLocalCallDate = ChangeDateToMDY(dtTargetDate)

                        bPaydown = False
                        dCostBasisRateDay = 0

                        ' While bmRecalculatingCostBasisEIR is set, the switch date is blanked for
                        ' every month, so no switch to samRecord(38) happens during that pass.
                        If bmRecalculatingCostBasisEIR = True Then sEffectiveInterestRateDate = ""

                        bDoCostBasisEIRParAdjustmentAtTimeofEarlycall = False

                        ' In the switch month, dCostBasisRateDay takes the day of the switch date.
                        ' If this is also the sale month and the switch falls in or after it, the
                        ' month is sent down the day-by-day path (bPaydown) with no old/new split.
                        If Trim(sEffectiveInterestRateDate) <> "" AndAlso modDateYYMM(sLocalCallDate) = modDateYYMM(sEffectiveInterestRateDate) Then

                            dCostBasisRateDay = CDbl(sEffectiveInterestRateDate.Substring(3, 2)) 'COST BASIS RECALCULATION DATE DAY
                            bDoCostBasisEIRParAdjustmentAtTimeofEarlycall = True

                            If bEarlyMonth = True AndAlso modDateYYMM(sEffectiveInterestRateDate) >= modDateYYMM(ChangeDateToMDY(dtCurrentDate)) Then 'bond has already been called
                                bDoCostBasisEIRParAdjustmentAtTimeofEarlycall = False
                                bPaydown = True
                            End If

                        End If
                        ' Event texts and interest figures are reset for each month, so a row only
                        ' carries text from its own events.
                        sReturnInterest2 = ""
                        sReturnInterest = ""
                        sReturnStringUSCpolice = ""

                        dCouponInterest = 0
                        dEffectiveInterest = 0
                        dCouponReceived = 0
                        sCouponInterest = "0.00"
                        sEffectiveInterest = "0.00"
                        sCouponReceived = "0.00"
                        bApplyAmortization = False
                        dInterestAccrual = 0

                        ' In the first OID amortization month, a one-off reduction is computed as
                        ' effective interest minus coupon for the days before the OID day.
                        ' Example: OID day 10 with purchase in an earlier month gives 9 days. Par
                        ' 100,000 at 6% on 360 gives 150.00; cost 98,000 at 7% gives 171.50. The
                        ' reduction is 21.50.
                        If smOIDFirstAmortizationMonth <> "" AndAlso modDateYYMM(sLocalCallDate) = modDateYYMM(smOIDFirstAmortizationMonth) Then
                            Try
                                Dim dOIDDays As Double = CDbl(smOIDFirstAmortizationMonth.Substring(3, 2))
                                If dOIDDays > 1 Then
                                    ' When the bond was bought in the OID month, only the days
                                    ' from purchase to the OID day count. Otherwise days 1 through
                                    ' OID day − 1 count.
                                    If modDateYYMM(samRecord(3)) = modDateYYMM(smOIDFirstAmortizationMonth) Then
                                        Dim dPurchaseDay As Double = CDbl(samRecord(3).Substring(3, 2))
                                        If dPurchaseDay < dOIDDays Then
                                            dOIDDays = dOIDDays - dPurchaseDay
                                        Else
                                            dOIDDays = 0
                                        End If
                                    Else
                                        dOIDDays = dOIDDays - 1
                                    End If
                                    If dOIDDays > 0 Then
                                        dCouponInterest = dRemainingPar * (dXACalcEarlyRedeemRatePercentage / 100) * dOIDDays / dYearDays
                                        sCouponInterest = Format(dCouponInterest, "#,###.00")
                                        dCouponInterest = CDbl(sCouponInterest)
                                        dEffectiveInterest = dCostBasis * (dYIELD / 100) * dOIDDays / dYearDays
                                        sEffectiveInterest = Format(dEffectiveInterest, "#,###.00")
                                        dEffectiveInterest = CDbl(sEffectiveInterest)
                                        dmOIDFirstMonthReductionAmount = CDbl(Format(dEffectiveInterest - dCouponInterest, "#,##0.00"))
                                    End If
                                    ' Clearing the field means the reduction is computed only
                                    ' once. The Finally zeroes both interest figures so this side
                                    ' calculation does not add into the month's own accrual.
                                    smOIDFirstAmortizationMonth = ""
                                End If
                            Catch ex As Exception
                                ex.ToString()
                                smOIDFirstAmortizationMonth = ""
                                dmOIDFirstMonthReductionAmount = 0
                            Finally
                                dCouponInterest = 0
                                dEffectiveInterest = 0
                            End Try
                        End If

                        dPaydownAmount = 0
                        dPaydownDay = 0
                        dPaydownAdjustment = 0
                        sLoanPaymentArray = Nothing
                        sPaydownDate = ""
                        ' Lookup keys are built from the bond id in samRecord(30), cut at
                        ' smdiamond, followed by smdot and then year and month, for example the
                        ' id, smdot and 202403.
                        sBondId = samRecord(30)
                        If InStr(sBondId, smdiamond) > 0 Then
                            sBondId = Split(sBondId, smdiamond, -1, CompareMethod.Text)(0)
                        End If
                        dPaydownField3 = 0
                        dPaydownField4 = 0

                        ' Paydowns are skipped while only computing partial-call interest or
                        ' re-solving the EIR. The stored entry splits on smdot into description,
                        ' date, amount and optional fields 3 and 4, which go to the
                        ' accrual-reduction call.
                        If Not bmOnlyCalculatingInterestOnPartialCall AndAlso Not bmRecalculatingCostBasisEIR AndAlso alFASBLoanPaydownNumbers.Count > 0 Then
                            Try
                                Dim sPaydownKey As String = sBondId
                                ' Replace removes every '*' in the id, not only the trailing one.
                                If sPaydownKey.Substring(Len(sPaydownKey) - 1, 1) = "*" Then
                                    sPaydownKey = sPaydownKey.Replace(sPaydownKey.Substring(Len(sPaydownKey) - 1, 1), "")
                                End If
                                sPaydownKey = sPaydownKey & smdot & sLocalCallDate.Substring(6, 4) & sLocalCallDate.Substring(0, 2)
                                Dim iPaydownIndex As Integer = alFASBLoanPaydownNumbers.IndexOf(sPaydownKey)
                                If iPaydownIndex >= 0 Then
                                    sLoanPaymentArray = Split(CStr(alFASBLoanPaydownAmounts(iPaydownIndex)), smdot, -1, CompareMethod.Text)
                                    dPaydownAmount = CDbl(sLoanPaymentArray(2))
                                    ' A zero amount is not treated as a paydown. dPaydownDay is
                                    ' the day of the month on which the day loop fires.
                                    If dPaydownAmount <> 0 Then
                                        bPaydown = True
                                        dPaydownDay = CDbl(sLoanPaymentArray(1).Substring(3, 2))
                                        sPaydownDate = ShowAnyDate(sLoanPaymentArray(1))
                                        Try
                                            If UBound(sLoanPaymentArray) > 2 Then
                                                dPaydownField3 = CDbl(sLoanPaymentArray(3))
                                                dPaydownField4 = CDbl(sLoanPaymentArray(4))
                                            End If
                                        Catch ex As Exception
                                            ex.ToString()
                                        End Try
                                    End If
                                End If
                            Catch ex As Exception
                                ex.ToString()
                                dPaydownAdjustment = 0
                                dPaydownAmount = 0
                                dPaydownDay = 0
                            End Try
                        End If

                        ' Par-increase entries split on smdot into description, date, amount, an
                        ' optional new coupon rate (field 3) and a cost (field 4).
                        If Not bmRecalculatingCostBasisEIR AndAlso alFASBLoanIncreaseNumbers.Count > 0 Then
                            Try
                                Dim sIncreaseKey As String = sBondId
                                If sIncreaseKey.Substring(Len(sIncreaseKey) - 1, 1) = "*" Then
                                    sIncreaseKey = sIncreaseKey.Replace(sIncreaseKey.Substring(Len(sIncreaseKey) - 1, 1), "")
                                End If
                                sIncreaseKey = sIncreaseKey & smdot & sLocalCallDate.Substring(6, 4) & sLocalCallDate.Substring(0, 2)
                                Dim iIncreaseIndex As Integer = alFASBLoanIncreaseNumbers.IndexOf(sIncreaseKey)
                                If iIncreaseIndex >= 0 Then
                                    sParIncreaseArray = Split(CStr(alFASBLoanIncreaseAmounts(iIncreaseIndex)), smdot, -1, CompareMethod.Text)
                                    dParIncrease = CDbl(sParIncreaseArray(2))
                                    If dParIncrease <> 0 Then
                                        bParIncrease = True
                                        dParIncreaseCost = CDbl(sParIncreaseArray(4))
                                        dParIncreaseDay = CDbl(sParIncreaseArray(1).Substring(3, 2))
                                        sParIncreaseDate = ShowAnyDate(sParIncreaseArray(1))
                                    End If
                                End If
                            Catch ex As Exception
                                ex.ToString()
                                dPaydownAdjustment = 0
                                dPaydownAmount = 0
                                dParIncreaseDay = 0
                                dParIncreaseCost = 0
                            End Try
                        End If

                        ' Rate changes also need bmCostBasisRateChangeOkay, and field 2 holds the
                        ' new coupon rate. A change on or before the switch date cancels the
                        ' samRecord(38) switch. In a full schedule it also sets
                        ' bmKillConvertibleDateMessageOnSchedule.
                        If Not bmRecalculatingCostBasisEIR AndAlso bmCostBasisRateChangeOkay AndAlso alFASBLoanRateChangeNumbers.Count > 0 Then
                            Try
                                Dim sRateChangeKey As String = sBondId
                                If sRateChangeKey.Substring(Len(sRateChangeKey) - 1, 1) = "*" Then
                                    sRateChangeKey = sRateChangeKey.Replace(sRateChangeKey.Substring(Len(sRateChangeKey) - 1, 1), "")
                                End If
                                sRateChangeKey = sRateChangeKey & smdot & sLocalCallDate.Substring(6, 4) & sLocalCallDate.Substring(0, 2)
                                Dim iRateChangeIndex As Integer = alFASBLoanRateChangeNumbers.IndexOf(sRateChangeKey)
                                If iRateChangeIndex >= 0 Then
                                    sRateChangeArray = Split(CStr(alFASBLoanRateChangeRates(iRateChangeIndex)), smdot, -1, CompareMethod.Text)
                                    dNewRate = CDbl(sRateChangeArray(2))
                                    bRateChange = True
                                    dRateChangeDay = CDbl(sRateChangeArray(1).Substring(3, 2))
                                    sRateChangeDate = sRateChangeArray(1)
                                    sRateChangeDescription = sRateChangeDescription & " " & ShowAnyDate(sRateChangeDate) & ", new rate of " & sRateChangeArray(2)
                                    If sEffectiveInterestRateDate <> "" AndAlso modDateYYYY(sRateChangeDate) <= modDateYYYY(sEffectiveInterestRateDate) Then
                                        sEffectiveInterestRateDate = ""
                                        If sCalcMonth = "" Then
                                            bmKillConvertibleDateMessageOnSchedule = True
                                        End If
                                    End If
                                End If
                            Catch ex As Exception
                                ex.ToString()
                                dNewRate = 0
                                bRateChange = False
                                dRateChangeDay = 0
                                sRateChangeDate = ""
                            End Try
                        End If

                        ' Splits a month with no events at the switch day. In a later 30-day month
                        ' with the switch on the 16th, new-rate days are 30 + 1 − 16 = 15 and
                        ' old-rate days are 15. A switch on or before the first accrual day puts
                        ' every day at the new rate.
                        If bDoCostBasisEIRParAdjustmentAtTimeofEarlycall And bCostBasisRatePending Then
                            dNewCouponRate = samRecord(38)
                            samRecord(1) = samRecord(38)
                            Dim dCostBasisDay As Double = CDbl(sEffectiveInterestRateDate.Substring(3, 2))
                            Dim dFirstAccrualDay As Double = 1
                            If lCounter = 0 Then dFirstAccrualDay = dtFirstOfME.Day
                            If dCostBasisDay > dFirstAccrualDay Then
                                dDaysAtNewRate = dDaysAtOldRate + dFirstAccrualDay - dCostBasisDay
                                dDaysAtOldRate = dDaysAtOldRate - dDaysAtNewRate
                            Else
                                dDaysAtNewRate = dDaysAtOldRate
                                dDaysAtOldRate = 0
                            End If
                        End If

                        dAmortThisPeriod = 0
                        ' Event months accrue one day at a time so that par, coupon and cost basis
                        ' can change on the exact day. Each day adds par × rate / year days to the
                        ' coupon, and daily basis × yield / year days to effective interest.
                        If bPaydown Or bRateChange Or bParIncrease Then
                            Dim dSaleAdjustmentReduction As Double = 0
                            Dim iDay As Integer
                            Dim iStartDay As Integer = 1
                            Dim iEndDay As Integer = CInt(dDaysToAccrue)
                            Dim dDailyCostBasis As Double
                            Dim dAmortCheck As Double
                            ' The first month starts at the purchase day and runs to the month
                            ' length, or to the day before the sale in an early month. A paydown
                            ' on or after the sale day is dropped.
                            If lCounter = 0 Then
                                iStartDay = CInt(samRecord(3).Substring(3, 2))
                                If Not bEarlyMonth Then
                                    iEndDay = CInt(sMonthParts(2))
                                Else
                                    Try
                                        iEndDay = iStartDay + iEndDay - 1
                                        If dtCurrentDate.Day <= dPaydownDay Then
                                            dPaydownAmount = 0
                                        End If
                                    Catch ex As Exception
                                        ex.ToString()
                                    End Try
                                End If
                            ElseIf bEarlyMonth Then
                                Try
                                    If dtCurrentDate.Day <= dPaydownDay Then
                                        dPaydownAmount = 0
                                    End If
                                Catch ex As Exception
                                    ex.ToString()
                                End Try
                            End If
                            ' The loop recounts dDaysToAccrue. dDailyCostBasis is the basis that
                            ' interest runs on, and only events change it.
                            dDaysToAccrue = 0
                            dDailyCostBasis = dCostBasis
                            For iDay = iStartDay To iEndDay
                                dDaysToAccrue = dDaysToAccrue + 1
                                ' A cost-basis switch inside an event month moves the coupon to
                                ' samRecord(38) from this day on, provided the switch is still
                                ' pending.
                                If iDay = CInt(dCostBasisRateDay) Then
                                    If bCostBasisRatePending Then
                                        dNewCouponRate = samRecord(38)
                                        samRecord(1) = samRecord(38)
                                        dXACalcEarlyRedeemRatePercentage = dNewCouponRate
                                    End If
                                End If
                                ' An increase dated after the last accrual day is pulled onto the
                                ' last day, so it still applies this month.
                                If dParIncreaseDay > iEndDay AndAlso iDay = iEndDay Then
                                    dParIncreaseDay = iDay
                                End If
                                If iDay = CInt(dPaydownDay) Or iDay = CInt(dParIncreaseDay) Then
                                    ' For a par increase, the basis first takes the net interest
                                    ' accrued so far. The gap to par is then noted for the report,
                                    ' and par and basis both rise by the increase.
                                    If iDay = dParIncreaseDay AndAlso dParIncrease > 0 Then
                                        Try
                                            dDailyCostBasis += dEffectiveInterest - dCouponReceived
                                            Dim dIncreaseDifference As Double = 0
                                            Dim bIncreaseAtOrAbovePar As Boolean = True
                                            If samRecord(44) < 100 Then
                                                bIncreaseAtOrAbovePar = False
                                            End If
                                            ' The gap is daily basis minus par for a premium and
                                            ' par minus daily basis for a discount. Its absolute
                                            ' value is what gets reported.
                                            If Not bAMORTFlag Then
                                                If dDailyCostBasis >= dRemainingPar Then
                                                    If bIncreaseAtOrAbovePar Then
                                                        dIncreaseDifference = dDailyCostBasis - dRemainingPar
                                                    Else
                                                        dIncreaseDifference = dDailyCostBasis - dRemainingPar
                                                    End If
                                                Else
                                                    dIncreaseDifference = dDailyCostBasis - dRemainingPar
                                                End If
                                            ElseIf dDailyCostBasis <= dRemainingPar Then
                                                If bIncreaseAtOrAbovePar Then
                                                    dIncreaseDifference = dRemainingPar - dDailyCostBasis
                                                Else
                                                    dIncreaseDifference = dRemainingPar - dDailyCostBasis
                                                End If
                                            Else
                                                dIncreaseDifference = dRemainingPar - dDailyCostBasis
                                            End If
                                            Dim sCostBasisBefore As String = Format(dDailyCostBasis, "#,##0.00")
                                            Dim sDifferenceBefore As String = Format(dIncreaseDifference, "#,##0.00")
                                            dCostBasis += dParIncrease
                                            dDailyCostBasis += dParIncrease
                                            Dim sDifferenceAfter As String = ""
                                            Dim sIncreaseCost As String = ""
                                            Dim sCostBasisAfterCost As String = ""
                                            ' A cost for the increase widens both the
                                            ' discount/premium and its cap. For a premium the
                                            ' basis rises by the cost; for a discount it falls.
                                            If dParIncreaseCost <> 0 Then
                                                sIncreaseCost = Format(dParIncreaseCost, "#,##0.00")
                                                dIncreaseDifference += dParIncreaseCost
                                                sDifferenceAfter = Format(dIncreaseDifference, "#,##0.00")
                                                dDiscountOrPremium += dParIncreaseCost
                                                dDiscountOrPremiumTotal += dParIncreaseCost
                                                If Not bAMORTFlag Then
                                                    sCostBasisAfterCost = Format(dDailyCostBasis - dParIncrease + dParIncreaseCost, "#,##0.00")
                                                    dCostBasis += dParIncreaseCost
                                                    dDailyCostBasis += dParIncreaseCost
                                                Else
                                                    sCostBasisAfterCost = Format(dDailyCostBasis - dParIncrease - dParIncreaseCost, "#,##0.00")
                                                    dCostBasis -= dParIncreaseCost
                                                    dDailyCostBasis -= dParIncreaseCost
                                                End If
                                            End If
                                            Dim sIncreaseDifference As String = Format(Math.Abs(dIncreaseDifference * 1), "#,##0.00")
                                            Dim sCostBasisAfter As String = Format(dDailyCostBasis, "#,##0.00")
                                            ' On day 1 the before figures are blanked because
                                            ' nothing has accrued yet.
                                            If iDay = 1 Then
                                                sCostBasisBefore = ""
                                                sDifferenceBefore = ""
                                            End If
                                            Dim sRateText As String = "0.00"
                                            If bEarlyMonth Then
                                                If Not bEarlyMonth Then
                                                    dDaysToAccrue = dDaysToAccrue - 1
                                                End If
                                                sIncreaseDifference = ""
                                            End If
                                            ' While par remains, the coupon becomes field 3 of the
                                            ' entry, or stays the same if that field is blank.
                                            ' Outside a called period the yield is re-solved on
                                            ' par plus the increase and on the interest-adjusted
                                            ' basis. A result below −9999 means the re-solve
                                            ' failed: the old yield is kept and error text is
                                            ' added, which ends the walk.
                                            If dRemainingPar > 0 Then
                                                dNewRate = dXACalcEarlyRedeemRatePercentage
                                                If Trim(sParIncreaseArray(3)) <> "" Then
                                                    dNewRate = CDbl(sParIncreaseArray(3))
                                                End If
                                                dXACalcEarlyRedeemRatePercentage = dNewRate
                                                dPaymentRate = dXACalcEarlyRedeemRatePercentage
                                                dNewCouponRate = dXACalcEarlyRedeemRatePercentage
                                                ' samRecord(1) and samRecord(16) keep the latest
                                                ' coupon and yield to five decimals. They feed the
                                                ' rate text and later rows.
                                                samRecord(1) = Format(dXACalcEarlyRedeemRatePercentage, "#0.00000")
                                                dRateChangeDay = 0
                                                bCostBasisRatePending = False
                                                If iElapsedMonths = 0 Then
                                                    Dim dNewEIRIncrease As Double = 0
                                                    Dim dCostBasisForIncreaseEIR As Double = dCostBasis
                                                    dCostBasisForIncreaseEIR += dEffectiveInterest - dCouponReceived
                                                    dNewEIRIncrease = modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR(sParIncreaseArray(0), sParIncreaseDate, dNewCouponRate, dRemainingPar + dParIncrease, dCostBasisForIncreaseEIR, dSaleAdjustment)
                                                    If dNewEIRIncrease < -9999 Then
                                                        dNewEIRIncrease = dYIELD
                                                        smRecalculatingCostBasisEIRerrormessage = smRecalculatingCostBasisEIRerrormessage & "Unable to calculate new Effective Rate for Increase to Par on " & ShowAnyDate(sParIncreaseDate) & smFeed
                                                    Else
                                                        sRateChangeDescription = ""
                                                        dYIELD = dNewEIRIncrease
                                                        samRecord(16) = Format(dYIELD, "#0.00000")
                                                    End If
                                                End If
                                            End If
                                            ' sReturnStringUSCpolice is backslash-separated:
                                            ' description, shown date, increase, new par, rate
                                            ' text, empty, raw date, difference, basis after,
                                            ' difference before, basis before, pro-rated note,
                                            ' difference after cost, cost, basis after cost.
                                            ' Backslashes in the description become spaces so the
                                            ' field split holds.
                                            sRateText = "Rate:" & samRecord(1) & "%   EIR:" & samRecord(16) & "%"
                                            Try
                                                If dParIncrease > 0 Then
                                                    sReturnStringUSCpolice = sParIncreaseArray(0).Replace("\", " ") & "\" & ShowAnyDate(sParIncreaseArray(1)) & "\" & Format(dParIncrease, "#,##0.00") & "\" & Format(dRemainingPar + dParIncrease, "#,##0.00") & "\" & sRateText
                                                    sReturnStringUSCpolice &= "\"
                                                    sReturnStringUSCpolice = sReturnStringUSCpolice & "\" & sParIncreaseDate & "\" & sIncreaseDifference & "\" & sCostBasisAfter
                                                    sReturnStringUSCpolice = sReturnStringUSCpolice & "\" & sDifferenceBefore & "\" & sCostBasisBefore
                                                    If dEffectiveInterest = 0 And dCouponReceived = 0 Then
                                                        sReturnStringUSCpolice &= "\"
                                                    Else
                                                        sReturnStringUSCpolice &= "\Interest is pro-rated"
                                                    End If
                                                    sReturnStringUSCpolice = sReturnStringUSCpolice & "\" & sDifferenceAfter
                                                    sReturnStringUSCpolice = sReturnStringUSCpolice & "\" & sIncreaseCost & "\" & sCostBasisAfterCost
                                                End If
                                            Catch ex As Exception
                                                ex.ToString()
                                            End Try
                                        Catch ex As Exception
                                            ex.ToString()
                                            dParIncrease = 0
                                        End Try
                                        ' Par grows only after the report text is built. If
                                        ' anything in the block fails, the increase is zeroed and
                                        ' par stays unchanged.
                                        dRemainingPar += dParIncrease
                                        samRecord(42) = Format(dRemainingPar, "#,##0.00")
                                        dParIncrease = 0
                                    End If
                                    ' For a paydown, the basis plus accrued net interest is
                                    ' compared with par. The called amount, capped at par, removes
                                    ' a proportional share of the gap, the basis, the
                                    ' discount/premium and the sale adjustment.
                                    If iDay = dPaydownDay Then
                                        If dPaydownAmount > 0 Then
                                            Try
                                                dDailyCostBasis = dCostBasis
                                                dDailyCostBasis += dEffectiveInterest - dCouponReceived
                                                Dim dPaydownDifference As Double = 0
                                                Dim bPaydownAtOrAbovePar As Boolean = True
                                                If samRecord(44) < 100 Then
                                                    bPaydownAtOrAbovePar = False
                                                End If
                                                If Not bAMORTFlag Then
                                                    If dDailyCostBasis >= dRemainingPar Then
                                                        If bPaydownAtOrAbovePar Then
                                                            dPaydownDifference = dDailyCostBasis - dRemainingPar
                                                        Else
                                                            dPaydownDifference = dDailyCostBasis - dRemainingPar
                                                        End If
                                                    Else
                                                        dPaydownDifference = dDailyCostBasis - dRemainingPar
                                                    End If
                                                ElseIf dDailyCostBasis <= dRemainingPar Then
                                                    If bPaydownAtOrAbovePar Then
                                                        dPaydownDifference = dRemainingPar - dDailyCostBasis
                                                    Else
                                                        dPaydownDifference = dRemainingPar - dDailyCostBasis
                                                    End If
                                                Else
                                                    dPaydownDifference = dRemainingPar - dDailyCostBasis
                                                End If
                                                ' Worked example: par 100,000, discount basis
                                                ' 98,000, paydown 25,000. The gap is 2,000 and the
                                                ' adjustment is 25,000 / 100,000 × 2,000 = 500. The
                                                ' basis drops by 24,500 to 73,500, and the accrued
                                                ' net interest is then taken back out of dCostBasis.
                                                Dim dCalledAmount As Double = dPaydownAmount
                                                If dCalledAmount > dRemainingPar Then
                                                    dCalledAmount = dRemainingPar
                                                End If
                                                dPaydownAdjustment = 0
                                                Dim sPaydownDifference As String = Format(Math.Abs(dPaydownDifference * 1), "#,##0.00")
                                                Dim sPaydownCostBasis As String = Format(dDailyCostBasis, "#,##0.00")
                                                If iDay = 1 Then
                                                    sPaydownDifference = ""
                                                    sPaydownCostBasis = ""
                                                End If
                                                If dPaydownDifference <> 0 Then
                                                    dPaydownAdjustment = dCalledAmount / dRemainingPar * dPaydownDifference
                                                    dPaydownAdjustment = CDbl(Format(dPaydownAdjustment, "#,##0.00"))
                                                End If
                                                Dim sPaydownAdjustment As String
                                                If dDailyCostBasis > 0 Then
                                                    ' dCostBasis gets the reduced basis without the
                                                    ' month's net interest, because that interest
                                                    ' reaches the basis later through the month's
                                                    ' amortization.
                                                    Dim dCostBasisReduction As Double = dCalledAmount / dRemainingPar * dDailyCostBasis
                                                    dCostBasisReduction = CDbl(Format(dCostBasisReduction, "#,##0.00"))
                                                    dDailyCostBasis -= dCostBasisReduction
                                                    dCostBasis = dDailyCostBasis
                                                    dCostBasis -= dEffectiveInterest - dCouponReceived
                                                End If
                                                ' The discount/premium falls by the called share of
                                                ' the gap net of the sale adjustment. In the example
                                                ' above, with no sale adjustment, that is 500.
                                                If dDiscountOrPremium > 0 Then
                                                    Dim dDiscountReduction As Double = dCalledAmount / dRemainingPar * Math.Abs(dPaydownDifference - dSaleAdjustment)
                                                    dDiscountReduction = CDbl(Format(dDiscountReduction, "#,##0.00"))
                                                    dDiscountOrPremium -= dDiscountReduction
                                                End If
                                                ' The sale adjustment also shrinks in proportion. If
                                                ' rounding pushes it past zero it is set to zero,
                                                ' and the reported gap is made positive.
                                                Try
                                                    If dSaleAdjustment <> 0 Then
                                                        dSaleAdjustmentReduction = dCalledAmount / dRemainingPar * dSaleAdjustment
                                                        dSaleAdjustmentReduction = CDbl(Format(dSaleAdjustmentReduction, "#,##0.00"))
                                                        dSaleAdjustment -= dSaleAdjustmentReduction
                                                        dPaydownDifference -= dSaleAdjustmentReduction
                                                        If dPaydownDifference < 0 Then
                                                            dPaydownDifference *= -1
                                                        End If
                                                        If dSaleAdjustmentReduction > 0 And dSaleAdjustment < 0 Then
                                                            dSaleAdjustment = 0
                                                        End If
                                                        If dSaleAdjustmentReduction < 0 And dSaleAdjustment > 0 Then
                                                            dSaleAdjustment = 0
                                                        End If
                                                    End If
                                                Catch ex As Exception
                                                    ex.ToString()
                                                End Try
                                                sPaydownAdjustment = Format(dPaydownAdjustment, "#,##0.00")
                                                ' On a full payoff the amount is capped at par and
                                                ' no adjustment is reported.
                                                If dPaydownAmount >= dRemainingPar Then
                                                    dPaydownAmount = dRemainingPar
                                                    sPaydownAdjustment = "0.00"
                                                End If
                                                ' On a payoff in a normal month, one accrual day is
                                                ' taken off the count. The difference text is
                                                ' blanked on payoff or in a sale month.
                                                If dRemainingPar - dPaydownAmount <= 0 Or bEarlyMonth Then
                                                    If Not bEarlyMonth Then
                                                        dDaysToAccrue = dDaysToAccrue - 1
                                                    End If
                                                    sPaydownDifference = ""
                                                End If
                                                Try
                                                    If dPaydownAmount > 0 Then
                                                        ' sReturnInterest2 is backslash-separated:
                                                        ' description, shown date, amount paid, par after,
                                                        ' adjustment, sale-adjustment reduction, raw date,
                                                        ' difference, basis, pro-rated note, then the text
                                                        ' returned by
                                                        ' modfunVALREREL72AccrualReductionDueToPartialCall.
                                                        sReturnInterest2 = sLoanPaymentArray(0).Replace("\", " ") & "\" & ShowAnyDate(sLoanPaymentArray(1)) & "\" & Format(dPaydownAmount, "#,##0.00") & "\" & Format(dRemainingPar - dPaydownAmount, "#,##0.00") & "\" & sPaydownAdjustment
                                                        sReturnInterest2 = sReturnInterest2 & "\" & Format(dSaleAdjustmentReduction, "#,##0.00")
                                                        sReturnInterest2 = sReturnInterest2 & "\" & sPaydownDate & "\" & sPaydownDifference & "\" & sPaydownCostBasis
                                                        If dEffectiveInterest = 0 And dCouponReceived = 0 Then
                                                            sReturnInterest2 &= "\"
                                                        Else
                                                            sReturnInterest2 &= "\Interest is pro-rated"
                                                        End If
                                                        sReturnInterest2 = sReturnInterest2 & "\" & modfunVALREREL72AccrualReductionDueToPartialCall(sLoanPaymentArray(1), dPaydownAmount, dPaydownField3, dPaydownField4, sEarly)
                                                    End If
                                                Catch ex As Exception
                                                    ex.ToString()
                                                End Try
                                            Catch ex As Exception
                                                ex.ToString()
                                                dPaydownAdjustment = 0
                                            End Try
                                        End If
                                        ' Par drops only after the text is built. If it reaches
                                        ' zero, the paydown date is stored as the payoff date, and
                                        ' an error is added when samRecord(31) holds a sale/early
                                        ' date, which ends the walk.
                                        dRemainingPar -= dPaydownAmount
                                        If dRemainingPar = 0 Then
                                            smVALREREL72BondWasPaidOffDate = sLoanPaymentArray(1)
                                            If samRecord(31) <> "" Then
                                                smRecalculatingCostBasisEIRerrormessage = smRecalculatingCostBasisEIRerrormessage & "Bond has a Sale/EarlyRedeem date but Paydown is driving Par to zero beforehand.  Remove the date or alter the Paydown." & smFeed
                                            End If
                                        End If
                                        samRecord(42) = Format(dRemainingPar, "#,##0.00")
                                        dPaydownAmount = 0
                                    End If
                                End If
                                ' On the day of a rate change, the new coupon applies from then on
                                ' and the yield is re-solved on current par and the
                                ' interest-adjusted basis. A failed re-solve (below −9999) sets
                                ' par to zero, which ends the day loop.
                                If iDay = CInt(dRateChangeDay) AndAlso dXACalcEarlyRedeemRatePercentage <> dNewRate AndAlso dRemainingPar > 0 Then
                                    dXACalcEarlyRedeemRatePercentage = dNewRate
                                    dPaymentRate = dXACalcEarlyRedeemRatePercentage
                                    dNewCouponRate = dXACalcEarlyRedeemRatePercentage
                                    samRecord(1) = Format(dXACalcEarlyRedeemRatePercentage, "#0.00000")
                                    dRateChangeDay = 0
                                    bCostBasisRatePending = False
                                    If iElapsedMonths = 0 Then
                                        Dim dNewEIRRate As Double = 0
                                        Dim dCostBasisForRateEIR As Double = dCostBasis
                                        dCostBasisForRateEIR += dEffectiveInterest - dCouponReceived
                                        dNewEIRRate = modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR(sRateChangeDescription, sRateChangeDate, dNewCouponRate, dRemainingPar, dCostBasisForRateEIR, dSaleAdjustment)
                                        If dNewEIRRate < -9999 Then
                                            dRemainingPar = 0
                                        Else
                                            sRateChangeDescription = ""
                                            dYIELD = dNewEIRRate
                                            samRecord(16) = Format(dYIELD, "#0.00000")
                                            ' sReturnInterest is backslash-separated: shown date
                                            ' with description, new coupon, new yield, raw date.
                                            sReturnInterest = ShowAnyDate(sRateChangeDate) & " " & sRateChangeArray(0).Replace("\", " ")
                                            sReturnInterest = sReturnInterest & "\" & Format(dXACalcEarlyRedeemRatePercentage, "#0.00000")
                                            sReturnInterest = sReturnInterest & "\" & Format(dYIELD, "#0.00000")
                                            sReturnInterest = sReturnInterest & "\" & sRateChangeDate
                                        End If
                                    End If
                                End If
                                ' Daily accrual at today's par and rate. Example: par 100,000 at
                                ' 5% on the 360 basis adds about 13.89 to coupon interest per day.
                                If dRemainingPar > 0 Then
                                    dCouponInterest += dRemainingPar * (dXACalcEarlyRedeemRatePercentage / 100) * 1 / dYearDays
                                    dInterestAccrual += dRemainingPar * (dXACalcEarlyRedeemRatePercentage / 100) * 1 / dYearDays
                                    ' In accrual mode the accrual is zeroed until the day reaches
                                    ' sDateToUse. From that day the flag is cleared and later days
                                    ' accrue.
                                    If bmCalculatingBondInterestAccrual Then
                                        Dim sAccrualDate As String = sLocalCallDate.Substring(0, 3) & Format(iDay, "00") & sLocalCallDate.Substring(5, 5)
                                        If modDateYYYY(sDateToUse) > modDateYYYY(sAccrualDate) Then
                                            dInterestAccrual = 0
                                        Else
                                            bmCalculatingBondInterestAccrual = False
                                        End If
                                    End If
                                    ' Accrual stops once the month reaches samRecord(59), which is
                                    ' only checked when the record has more than 58 fields.
                                    If dInterestAccrual <> 0 AndAlso imMaxFields > 58 AndAlso samRecord(59) <> "" AndAlso modDateYYMM(samRecord(59)) <= modDateYYMM(sLocalCallDate) Then
                                        dInterestAccrual = 0
                                    End If
                                    ' Coupon received uses dPaymentRate when samRecord(37) is set
                                    ' and the coupon rate otherwise. Nothing is received after the
                                    ' called month.
                                    If Trim(samRecord(37)) <> "" Then
                                        dCouponReceived += dRemainingPar * (dPaymentRate / 100) * 1 / dYearDays
                                    Else
                                        dCouponReceived += dRemainingPar * (dXACalcEarlyRedeemRatePercentage / 100) * 1 / dYearDays
                                    End If
                                    If iElapsedMonths > 1 Then
                                        dCouponReceived = 0
                                    End If
                                End If
                                ' Effective interest runs on dDailyCostBasis at the current yield.
                                If dCostBasis > 0 Then
                                    dEffectiveInterest += dDailyCostBasis * (dYIELD / 100) * 1 / dYearDays
                                End If
                                ' A par of zero or less clears the pending switch day and
                                ' rate-change day and ends the day loop. Error text clears the
                                ' rate-change day and ends the day loop as well.
                                If dRemainingPar <= 0 Then
                                    dCostBasisRateDay = 0
                                    dRateChangeDay = 0
                                    Exit For
                                End If
                                If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                                    dRateChangeDay = 0
                                    Exit For
                                End If
                            Next
                            ' A rate change whose day was not reached in the loop is applied at
                            ' month end with the same re-solve. If the sale date is the 1st of the
                            ' change's month, the old rate is kept.
                            If dRateChangeDay > 0 Then
                                If sEarly <> "" AndAlso modDateYYMM(sEarly) = modDateYYMM(sRateChangeDate) AndAlso sEarly.Substring(3, 2) = "01" Then
                                    dNewRate = dXACalcEarlyRedeemRatePercentage
                                End If
                                If dXACalcEarlyRedeemRatePercentage <> dNewRate AndAlso dRemainingPar > 0 Then
                                    dXACalcEarlyRedeemRatePercentage = dNewRate
                                    dPaymentRate = dXACalcEarlyRedeemRatePercentage
                                    dNewCouponRate = dXACalcEarlyRedeemRatePercentage
                                    samRecord(1) = Format(dXACalcEarlyRedeemRatePercentage, "#0.00000")
                                    dRateChangeDay = 0
                                    bCostBasisRatePending = False
                                    If iElapsedMonths = 0 Then
                                        Dim dNewEIRLate As Double = 0
                                        Dim dCostBasisForLateEIR As Double = dCostBasis
                                        dCostBasisForLateEIR += dEffectiveInterest - dCouponReceived
                                        dNewEIRLate = modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR(sRateChangeDescription, sRateChangeDate, dNewCouponRate, dRemainingPar, dCostBasisForLateEIR, dSaleAdjustment)
                                        If dNewEIRLate < -9999 Then
                                            dRemainingPar = 0
                                        Else
                                            sRateChangeDescription = ""
                                            dYIELD = dNewEIRLate
                                            samRecord(16) = Format(dYIELD, "#0.00000")
                                            sReturnInterest = ShowAnyDate(sRateChangeDate) & " " & sRateChangeArray(0).Replace("\", " ")
                                            sReturnInterest = sReturnInterest & "\" & Format(dXACalcEarlyRedeemRatePercentage, "#0.00000")
                                            sReturnInterest = sReturnInterest & "\" & Format(dYIELD, "#0.00000")
                                            sReturnInterest = sReturnInterest & "\" & sRateChangeDate
                                        End If
                                    End If
                                End If
                            End If
                            ' A coupon already set by a rate change or increase overrides the
                            ' samRecord(38) switch. Otherwise a switch day that was not reached
                            ' still applies the new coupon going forward.
                            If Not bCostBasisRatePending Then
                                dCostBasisRateDay = 0
                            End If
                            If dCostBasisRateDay > 0 Then
                                dNewCouponRate = samRecord(38)
                                samRecord(1) = samRecord(38)
                                dXACalcEarlyRedeemRatePercentage = dNewCouponRate
                                dCostBasisRateDay = 0
                            End If
                            ' A paydown whose day was not reached in the loop is applied at month
                            ' end using the same proportional math. When a 30-day month was fully
                            ' accrued, it is counted as one extra day.
                            If dPaydownAmount > 0 Then
                                Try
                                    If dDaysInPeriod = 30 AndAlso dDaysToAccrue = 30 Then
                                        dDaysToAccrue = dDaysToAccrue + 1
                                    End If
                                    dDailyCostBasis += dEffectiveInterest - dCouponReceived
                                    Dim dLateDifference As Double = 0
                                    Dim bLateAtOrAbovePar As Boolean = True
                                    If samRecord(44) < 100 Then
                                        bLateAtOrAbovePar = False
                                    End If
                                    If Not bAMORTFlag Then
                                        If dDailyCostBasis >= dRemainingPar Then
                                            If bLateAtOrAbovePar Then
                                                dLateDifference = dDailyCostBasis - dRemainingPar
                                            Else
                                                dLateDifference = dDailyCostBasis - dRemainingPar
                                            End If
                                        Else
                                            dLateDifference = dDailyCostBasis - dRemainingPar
                                        End If
                                    ElseIf dDailyCostBasis <= dRemainingPar Then
                                        If bLateAtOrAbovePar Then
                                            dLateDifference = dRemainingPar - dDailyCostBasis
                                        Else
                                            dLateDifference = dRemainingPar - dDailyCostBasis
                                        End If
                                    Else
                                        dLateDifference = dRemainingPar - dDailyCostBasis
                                    End If
                                    Dim dLateCalledAmount As Double = dPaydownAmount
                                    If dLateCalledAmount > dRemainingPar Then
                                        dLateCalledAmount = dRemainingPar
                                    End If
                                    dPaydownAdjustment = 0
                                    Dim sLateDifference As String = Format(Math.Abs(dLateDifference * 1), "#,##0.00")
                                    Dim sLateCostBasis As String = Format(dDailyCostBasis, "#,##0.00")
                                    If iDay = 1 Then
                                        sLateDifference = ""
                                        sLateCostBasis = ""
                                    End If
                                    If dLateDifference <> 0 Then
                                        dPaydownAdjustment = dLateCalledAmount / dRemainingPar * dLateDifference
                                        dPaydownAdjustment = CDbl(Format(dPaydownAdjustment, "#,##0.00"))
                                    End If
                                    Dim sLatePaydownAdjustment As String
                                    If dDailyCostBasis > 0 Then
                                        Dim dLateCostBasisReduction As Double = dLateCalledAmount / dRemainingPar * dDailyCostBasis
                                        dLateCostBasisReduction = CDbl(Format(dLateCostBasisReduction, "#,##0.00"))
                                        dDailyCostBasis -= dLateCostBasisReduction
                                        dCostBasis = dDailyCostBasis
                                        dCostBasis -= dEffectiveInterest - dCouponReceived
                                    End If
                                    If dDiscountOrPremium > 0 Then
                                        Dim dLateDiscountReduction As Double = dLateCalledAmount / dRemainingPar * Math.Abs(dLateDifference - dSaleAdjustment)
                                        dLateDiscountReduction = CDbl(Format(dLateDiscountReduction, "#,##0.00"))
                                        dDiscountOrPremium -= dLateDiscountReduction
                                    End If
                                    Try
                                        If dSaleAdjustment <> 0 Then
                                            dSaleAdjustmentReduction = dLateCalledAmount / dRemainingPar * dSaleAdjustment
                                            dSaleAdjustmentReduction = CDbl(Format(dSaleAdjustmentReduction, "#,##0.00"))
                                            dSaleAdjustment -= dSaleAdjustmentReduction
                                            dLateDifference -= dSaleAdjustmentReduction
                                            If dLateDifference < 0 Then
                                                dLateDifference *= -1
                                            End If
                                            If dSaleAdjustmentReduction > 0 And dSaleAdjustment < 0 Then
                                                dSaleAdjustment = 0
                                            End If
                                            If dSaleAdjustmentReduction < 0 And dSaleAdjustment > 0 Then
                                                dSaleAdjustment = 0
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ex.ToString()
                                    End Try
                                    sLatePaydownAdjustment = Format(dPaydownAdjustment, "#,##0.00")
                                    ' On this path the payoff date and the sale-date clash are
                                    ' checked before par is reduced, because the per-day payoff
                                    ' check did not run.
                                    If dPaydownAmount >= dRemainingPar Then
                                        dPaydownAmount = dRemainingPar
                                        sLatePaydownAdjustment = "0.00"
                                        smVALREREL72BondWasPaidOffDate = sLoanPaymentArray(1)
                                        If samRecord(31) <> "" Then
                                            smRecalculatingCostBasisEIRerrormessage = smRecalculatingCostBasisEIRerrormessage & "Bond has a Sale/EarlyRedeem date but Paydown is driving Par to zero beforehand.  Remove the date or alter the Paydown." & smFeed
                                        End If
                                    End If
                                    If dRemainingPar - dPaydownAmount <= 0 Or bEarlyMonth Then
                                        If Not bEarlyMonth Then
                                            dDaysToAccrue = dDaysToAccrue - 1
                                        End If
                                        sLateDifference = ""
                                    End If
                                    Try
                                        If dPaydownAmount > 0 Then
                                            sReturnInterest2 = sLoanPaymentArray(0).Replace("\", " ") & "\" & ShowAnyDate(sLoanPaymentArray(1)) & "\" & Format(dPaydownAmount, "#,##0.00") & "\" & Format(dRemainingPar - dPaydownAmount, "#,##0.00") & "\" & sLatePaydownAdjustment
                                            sReturnInterest2 = sReturnInterest2 & "\" & Format(dSaleAdjustmentReduction, "#,##0.00")
                                            sReturnInterest2 = sReturnInterest2 & "\" & sPaydownDate & "\" & sLateDifference & "\" & sLateCostBasis
                                            sReturnInterest2 &= "\"
                                            sReturnInterest2 = sReturnInterest2 & "\" & modfunVALREREL72AccrualReductionDueToPartialCall(sLoanPaymentArray(1), dPaydownAmount, dPaydownField3, dPaydownField4, sEarly)
                                        End If
                                    Catch ex As Exception
                                        ex.ToString()
                                    End Try
                                Catch ex As Exception
                                    ex.ToString()
                                    dPaydownAdjustment = 0
                                End Try
                                ' Par falls by the month-end paydown, and the record's remaining
                                ' par is updated to match.
                                dRemainingPar -= dPaydownAmount
                                samRecord(42) = Format(dRemainingPar, "#,##0.00")
                                dPaydownAmount = 0
                            End If
                            ' Month totals are rounded to cents. Coupon received is zeroed after
                            ' the called month.
                            sCouponInterest = Format(dCouponInterest, "#,###.00")
                            dCouponInterest = CDbl(sCouponInterest)
                            sEffectiveInterest = Format(dEffectiveInterest, "#,###.00")
                            dEffectiveInterest = CDbl(sEffectiveInterest)
                            If iElapsedMonths > 1 Then
                                dCouponReceived = 0
                            End If
                            sCouponReceived = Format(dCouponReceived, "#,###.00")
                            dCouponReceived = CDbl(sCouponReceived)
                            ' Amortization is the gap between effective interest and coupon
                            ' received, signed by direction. A discount adds effective − received;
                            ' a premium adds received − effective.
                            dAmortThisPeriod = CDbl(Format(dAmortThisPeriod, "#,##0.00"))
                            If Not bAMORTFlag Then
                                dAmortThisPeriod += dCouponReceived - dEffectiveInterest
                            Else
                                dAmortThisPeriod += dEffectiveInterest - dCouponReceived
                            End If
                            dAmortCheck = 0
                            dAmortCheck = Math.Abs(dAmortThisPeriod)
                            ' The last month forces amortization to close the remaining gap,
                            ' including the sale adjustment. Effective interest is then reset so
                            ' that coupon received plus or minus amortization matches. Example for
                            ' a discount: received 500, forced amortization 25, so effective
                            ' becomes |500 + 25| = 525.
                            If lCounter = sPeriodMonthsCalcWithDays.Count - 1 Then
                                If bAMORTFlag Then
                                    dAmortThisPeriod = dRemainingPar + dSaleAdjustment - dCostBasis
                                Else
                                    dAmortThisPeriod = dCostBasis - dSaleAdjustment - dRemainingPar
                                End If
                                If Math.Abs(dAmortThisPeriod) <> dAmortCheck Then
                                    If dCouponReceived < dEffectiveInterest Then
                                        If dAmortThisPeriod < 0 Then
                                            dEffectiveInterest = Math.Abs(dCouponReceived - dAmortThisPeriod)
                                        Else
                                            dEffectiveInterest = Math.Abs(dCouponReceived + dAmortThisPeriod)
                                        End If
                                    ElseIf dCouponReceived > dEffectiveInterest Then
                                        If dAmortThisPeriod < 0 Then
                                            ' When coupon received exceeds effective interest,
                                            ' effective interest becomes the distance between the
                                            ' forced amortization and coupon received, keeping its
                                            ' original sign.
                                            dEffectiveInterest = Math.Abs(Math.Abs(dAmortThisPeriod) - dCouponReceived) * Math.Sign(dEffectiveInterest)
                                        Else
                                            dEffectiveInterest = Math.Abs(Math.Abs(dAmortThisPeriod) - dCouponReceived) * Math.Sign(dEffectiveInterest)
                                        End If
                                    End If
                                End If
                                sEffectiveInterest = Format(dEffectiveInterest, "#,###.00")
                                dEffectiveInterest = CDbl(sEffectiveInterest)
                                bApplyAmortization = True
                            End If
                            ' A payoff is handled like a sale month. Unless bmBrivatiaTax or
                            ' bmBondTakeFinalBalanceIfSold is set, the full remaining
                            ' difference to par is amortized.
                            If dRemainingPar <= 0 Then
                                bEarlyMonth = True
                            End If
                            ' Unlike the last-month closing above, this gap to par leaves the sale
                            ' adjustment out.
                            If bEarlyMonth Then
                                If Not bmBrivatiaTax And Not bmBondTakeFinalBalanceIfSold Then
                                    If bAMORTFlag Then
                                        dAmortThisPeriod = dRemainingPar - dCostBasis
                                    Else
                                        dAmortThisPeriod = dCostBasis - dRemainingPar
                                    End If
                                End If
                                bApplyAmortization = True
                            End If
                        End If
                        ' Months with no events accrue in one step: days at the old coupon, then
                        ' days at the new coupon, each rounded to cents. Example: par 100,000 at
                        ' 5% for 30 days on 360 gives 416.67, and a basis of 102,000 at 4.5% gives
                        ' 382.50 effective. As a premium, amortization is 34.17.
                        If Not bPaydown And Not bRateChange And Not bParIncrease Then
                            ' The old coupon is kept so the accrual-mode loop can restart from it
                            ' after the switch below.
                            Dim dRateBeforeChange As Double = dXACalcEarlyRedeemRatePercentage
                            If dDaysAtOldRate > 0 Then
                                dCouponInterest += dRemainingPar * (dXACalcEarlyRedeemRatePercentage / 100) * dDaysAtOldRate / dYearDays
                                sCouponInterest = Format(dCouponInterest, "#,###.00")
                                dCouponInterest = CDbl(sCouponInterest)
                                dEffectiveInterest += dCostBasis * (dYIELD / 100) * dDaysAtOldRate / dYearDays
                                sEffectiveInterest = Format(dEffectiveInterest, "#,###.00")
                                dEffectiveInterest = CDbl(sEffectiveInterest)
                            End If
                            dXACalcEarlyRedeemRatePercentage = dNewCouponRate
                            If dDaysAtNewRate > 0 Then
                                dCouponInterest += dRemainingPar * (dXACalcEarlyRedeemRatePercentage / 100) * dDaysAtNewRate / dYearDays
                                sCouponInterest = Format(dCouponInterest, "#,###.00")
                                dCouponInterest = CDbl(sCouponInterest)
                                dEffectiveInterest += dCostBasis * (dYIELD / 100) * dDaysAtNewRate / dYearDays
                                sEffectiveInterest = Format(dEffectiveInterest, "#,###.00")
                                dEffectiveInterest = CDbl(sEffectiveInterest)
                            End If
                            ' Interest accrual normally equals coupon interest. In accrual mode it
                            ' is zero except in the month of sDateToUse.
                            dInterestAccrual = dCouponInterest
                            Dim dAmortCheckFinal As Double
                            If bmCalculatingBondInterestAccrual Then
                                dInterestAccrual = 0
                                If modDateYYMM(sDateToUse) = modDateYYMM(sLocalCallDate) Then
                                    If imMaxFields > 58 AndAlso samRecord(59) <> "" AndAlso modDateYYMM(samRecord(59)) <= modDateYYMM(sLocalCallDate) AndAlso samRecord(59) <> "" Then
                                        dDaysToAccrue = 0
                                    End If
                                    ' In the accrual-mode month, interest accrues daily from the
                                    ' later of sDateToUse's day and the first accrued day, through
                                    ' the month length, switching rate at the switch day. Example:
                                    ' with 31 days accrued and sDateToUse on the 20th, days 20 to
                                    ' 31 accrue, which is twelve days.
                                    If dDaysToAccrue > 0 Then
                                        Dim iLastDay As Integer = CInt(sMonthParts(2))
                                        Dim iFirstDay As Integer = CInt(sDateToUse.Substring(3, 2))
                                        If iFirstDay <= iLastDay Then
                                            If iFirstDay <= iLastDay + 1 - CInt(dDaysToAccrue) Then
                                                iFirstDay = iLastDay + 1 - CInt(dDaysToAccrue)
                                            End If
                                            dXACalcEarlyRedeemRatePercentage = dRateBeforeChange
                                            Dim iAccrualDay As Integer = 0
                                            For iAccrualDay = iFirstDay To iLastDay
                                                If dCostBasisRateDay > 0 AndAlso iAccrualDay >= dCostBasisRateDay Then
                                                    dXACalcEarlyRedeemRatePercentage = dNewCouponRate
                                                End If
                                                dInterestAccrual += dRemainingPar * (dXACalcEarlyRedeemRatePercentage / 100) * 1 / dYearDays
                                            Next
                                        End If
                                    End If
                                    If dCostBasisRateDay > 0 Then
                                        dXACalcEarlyRedeemRatePercentage = dNewCouponRate
                                    End If
                                    ' The flag is cleared after its month, so the following months
                                    ' use normal accrual.
                                    bmCalculatingBondInterestAccrual = False
                                End If
                            End If
                            ' Coupon received equals coupon interest, or par × dPaymentRate over
                            ' the accrued days when samRecord(37) is set.
                            dCouponReceived = dCouponInterest
                            If Trim(samRecord(37)) <> "" Then
                                dCouponReceived = dRemainingPar * (dPaymentRate / 100) * (dDaysAtOldRate + dDaysAtNewRate) / dYearDays
                            End If
                            If iElapsedMonths > 1 Then
                                dCouponReceived = 0
                            End If
                            sCouponReceived = Format(dCouponReceived, "#,###.00")
                            dCouponReceived = CDbl(sCouponReceived)
                            If Not bAMORTFlag Then
                                dAmortThisPeriod = dCouponReceived - dEffectiveInterest
                            Else
                                dAmortThisPeriod = dEffectiveInterest - dCouponReceived
                            End If
                            dAmortCheckFinal = 0
                            dAmortCheckFinal = Math.Abs(dAmortThisPeriod)
                            ' The closing amortization also runs in the called month
                            ' (iElapsedMonths = 1). Effective interest is re-derived only when the
                            ' forced figure differs from the computed one.
                            If lCounter = sPeriodMonthsCalcWithDays.Count - 1 Or iElapsedMonths = 1 Then
                                If bAMORTFlag Then
                                    dAmortThisPeriod = dRemainingPar + dSaleAdjustment - dCostBasis
                                Else
                                    dAmortThisPeriod = dCostBasis - dSaleAdjustment - dRemainingPar
                                End If
                                If Math.Abs(dAmortThisPeriod) <> dAmortCheckFinal Then
                                    If dCouponReceived < dEffectiveInterest Then
                                        If dAmortThisPeriod < 0 Then
                                            dEffectiveInterest = Math.Abs(dCouponReceived - dAmortThisPeriod)
                                        Else
                                            dEffectiveInterest = Math.Abs(dCouponReceived + dAmortThisPeriod)
                                        End If
                                    ElseIf dCouponReceived > dEffectiveInterest Then
                                        If dAmortThisPeriod < 0 Then
                                            dEffectiveInterest = Math.Abs(Math.Abs(dAmortThisPeriod) - dCouponReceived) * Math.Sign(dEffectiveInterest)
                                        Else
                                            dEffectiveInterest = Math.Abs(Math.Abs(dAmortThisPeriod) - dCouponReceived) * Math.Sign(dEffectiveInterest)
                                        End If
                                    End If
                                    sEffectiveInterest = Format(dEffectiveInterest, "#,###.00")
                                    dEffectiveInterest = CDbl(sEffectiveInterest)
                                End If
                                bApplyAmortization = True
                            End If
                            If bEarlyMonth Then
                                If Not bmBrivatiaTax And Not bmBondTakeFinalBalanceIfSold Then
                                    If bAMORTFlag Then
                                        dAmortThisPeriod = dRemainingPar - dCostBasis
                                    Else
                                        dAmortThisPeriod = dCostBasis - dRemainingPar
                                    End If
                                End If
                                bApplyAmortization = True
                            End If
                            ' If rounding leaves zero amortization while basis and par still
                            ' differ by at least 0.0099 and there is no sale adjustment, one cent
                            ' is booked instead.
                            dAmortThisPeriod = CDbl(Format(dAmortThisPeriod, "#,##0.00"))
                            If dAmortThisPeriod = 0 AndAlso Not bApplyAmortization AndAlso dSaleAdjustment = 0 AndAlso (dRemainingPar - dCostBasis >= 0.0099 Or dCostBasis - dRemainingPar >= 0.0099) Then
                                dAmortThisPeriod = 0.01
                            End If
                        End If

                        ' Any error text ends the walk, and the rows written so far are returned.
                        If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                            Exit For
                        End If
                        ' The accrual is rounded to cents and added to the running interest total
                        ' reported in each row.
                        dInterestAccrual = CDbl(Format(dInterestAccrual, "#,##0.00"))
                        dInterestTotal += dInterestAccrual
                        ' With dPurchGross at 1, any month not already applying amortization
                        ' applies it here. With other values, only months a multiple of
                        ' dPurchGross from the end would.
                        If Not bApplyAmortization Then
                            If dPurchGross = 1 Then
                                bApplyAmortization = True
                            ElseIf (CDbl(sPeriodMonthsCalcWithDays.Count - 1) - lCounter) Mod dPurchGross = 0 Then
                                bApplyAmortization = True
                            End If
                        End If
                        ' Caps accumulated amortization at the starting discount/premium plus the
                        ' absolute sale adjustment. Example: cap 2,000, accumulated 1,950, this
                        ' month 80: amortization becomes 50, less any paydown adjustment.
                        If dAmortThisPeriod + dAccumulatedAmortization > dDiscountOrPremiumTotal + Math.Abs(dSaleAdjustment) Then
                            dAmortThisPeriod = dDiscountOrPremiumTotal + Math.Abs(dSaleAdjustment) - dAccumulatedAmortization
                            dAmortThisPeriod -= dPaydownAdjustment
                        End If
                        ' Amortization moves the basis toward par: it is subtracted for a premium
                        ' and added for a discount.
                        If bApplyAmortization Then
                            If Not bAMORTFlag Then
                                dCostBasis -= dAmortThisPeriod
                            Else
                                dCostBasis += dAmortThisPeriod
                            End If
                        End If
                        sParReceived = sCouponInterest
                        ' Without bmUseCostBasis, the last month or sale month reports coupon plus
                        ' the whole par as received, and par drops to zero.
                        If (lCounter = sPeriodMonthsCalcWithDays.Count - 1 Or bEarlyMonth) AndAlso Not bmUseCostBasis Then
                            sParReceived = Format(dCouponInterest + dRemainingPar, "#,##0.00")
                            dRemainingPar = 0
                        End If
                        sRemainingPar = Format(dRemainingPar, "#,##0.00")
                        ' Reported amortization includes the paydown adjustment. The OID reduction
                        ' is subtracted once and kept in dmOIDFirstMonthReductionForSchedule.
                        sAmortization = Format(dAmortThisPeriod + dPaydownAdjustment, "#,##0.00")
                        If dmOIDFirstMonthReductionAmount <> 0 Then
                            sAmortization = Format(CDbl(sAmortization) - dmOIDFirstMonthReductionAmount, "#,##0.00")
                            dmOIDFirstMonthReductionForSchedule = dmOIDFirstMonthReductionAmount
                            dmOIDFirstMonthReductionAmount = 0
                        End If
                        dAccumulatedAmortization += CDbl(sAmortization)
                        ' Unamortized is the absolute gap between basis and par, and 0.00 when
                        ' they match.
                        sUnamortized = "0.00"
                        sCostBasis = Format(dCostBasis, "#,##0.00")
                        If dCostBasis > dRemainingPar Then
                            sUnamortized = Format(dCostBasis - dRemainingPar, "#,##0.00")
                        End If
                        If dRemainingPar > dCostBasis Then
                            sUnamortized = Format(dRemainingPar - dCostBasis, "#,##0.00")
                        End If
                        sMonthDate = ChangeDateToMDY(dtFirstOfME)
                        sInterestTotal = Format(dInterestTotal, "#,##0.00")
                        Try
                            ' Graph buckets: iGraphMonth is modCalcTime between this row and
                            ' sCalcMonth. Rows with iGraphMonth below the period go to slot period
                            ' − iGraphMonth, and slot 0 collects the total; for example, period 12
                            ' and iGraphMonth 3 give slot 9. Amortization is subtracted for a
                            ' premium ('P') and added otherwise.
                            If bmGraphAccumulateData AndAlso imGraphPeriodInMonths > 1 Then
                                Dim iGraphMonth As Integer = CInt(modCalcTime(modGetDate(sMonthDate, True), modGetDate(sCalcMonth, True), 1))
                                If iGraphMonth < imGraphPeriodInMonths Then
                                    Dim sPremDisc As String
                                    If bmIncludeCalendarGraphInterest Then
                                        imGraphMonthlyAmounts(imGraphPeriodInMonths - iGraphMonth) += dInterestAccrual
                                        imGraphMonthlyAmounts(0) += dInterestAccrual
                                    End If
                                    sPremDisc = UCase(samRecord(6))
                                    If sPremDisc = "P" Then
                                        imGraphMonthlyAmounts(imGraphPeriodInMonths - iGraphMonth) -= CDbl(sAmortization)
                                        imGraphMonthlyAmounts(0) -= CDbl(sAmortization)
                                    Else
                                        imGraphMonthlyAmounts(imGraphPeriodInMonths - iGraphMonth) += CDbl(sAmortization)
                                        imGraphMonthlyAmounts(0) += CDbl(sAmortization)
                                    End If
                                    If smGraphRowDescriptions(imGraphPeriodInMonths - iGraphMonth) = "" Then
                                        smGraphRowDescriptions(imGraphPeriodInMonths - iGraphMonth) = sMonthDate.Substring(6, 4) & "-" & sMonthDate.Substring(0, 2) & "-" & modFunGetAlphaMonth(sMonthDate)
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ex.ToString()
                        End Try
                        samRecord(42) = sRemainingPar
                        ' In the sale month, the gain/loss in samRecord(36) is samRecord(46) less
                        ' the basis when bmBondTakeFinalBalanceIfSold is set, and samRecord(46)
                        ' less par otherwise. It is skipped once par is zero.
                        If bEarlyMonth Then
                            Try
                                If samRecord(46) <> 0 AndAlso dRemainingPar > 0 Then
                                    If bmBondTakeFinalBalanceIfSold Then
                                        samRecord(36) = Format(CDbl(samRecord(46)) - dCostBasis, "#,##0.00")
                                    Else
                                        samRecord(36) = Format(CDbl(samRecord(46)) - dRemainingPar, "#,##0.00")
                                    End If
                                End If
                            Catch ex As Exception
                                ex.ToString()
                            End Try
                        End If
                        ' Row layout, cmChar-separated: month date, par received, coupon interest,
                        ' amortization, effective interest, remaining par, unamortized, cost
                        ' basis, days accrued, month length, interest total, year days, early
                        ' date, coupon received, paydown text, empty, rate-change text, interest
                        ' accrual, accrual total, par-increase text.
                        alOutput.Add(sMonthDate & cmChar & sParReceived & cmChar & sCouponInterest & cmChar & sAmortization & cmChar & sEffectiveInterest & cmChar & sRemainingPar & cmChar & sUnamortized & cmChar & sCostBasis & cmChar & dDaysToAccrue & cmChar & sMonthParts(2) & cmChar & sInterestTotal & cmChar & dYearDays & cmChar & sRateForward & cmChar & sCouponReceived & cmChar & sReturnInterest2 & cmChar & cmChar & sReturnInterest & cmChar & Format(dInterestAccrual, "#,##0.00") & cmChar & Format(dInterestAccrualTotal, "#,##0.00") & cmChar & sReturnStringUSCpolice)
                        ' The accrual total written in a row leaves out that row's own accrual,
                        ' which is added only after the row is written.
                        If dInterestAccrual > 0 Then
                            dInterestAccrualTotal += dInterestAccrual
                        End If
                        dInterestAccrual = 0
                        ' When the requested month is reached, its amortization, accumulated
                        ' amortization, unamortized amount and basis are written back into
                        ' samRecord, and the rows up to this month are returned.
                        If Trim(sCalcMonth) <> "" AndAlso modDateYYMM(sCalcMonth) = modDateYYMM(ChangeDateToMDY(dtFirstOfME)) Then
                            samRecord(24) = sAmortization 'ACCRETION
                            samRecord(25) = Format(dAccumulatedAmortization, "#,##0.00") 'ACCUMULATEDACCRETION
                            samRecord(26) = sUnamortized
                            samRecord(29) = sCostBasis
                            Return alOutput
                        End If
                        dCouponInterestTotal += dCouponInterest
                        dEffectiveInterestTotal += dEffectiveInterest
                        ' A sale or payoff ends the walk. dtFirstOfME takes the sale date so the
                        ' check after the loop compares against it.
                        If bEarlyMonth Or dRemainingPar = 0 Then
                            dtFirstOfME = dtCurrentDate
                            Exit For
                        End If
                        ' The next row month is the purchase date plus lCounter + 1 months, so row
                        ' dates keep the purchase day, with AddMonths clamping it in short months.
                        dtFirstOfME = modGetDate(samRecord(3), True).AddMonths(lCounter + 1)
                    Next
                    ' A calc month at or after dtFirstOfME gets a closing row with zero par, basis
                    ' and unamortized amount. Only accumulated amortization, the totals and the
                    ' event texts carry over.
                    If Trim(sCalcMonth) <> "" AndAlso modDateYYMM(sCalcMonth) >= modDateYYMM(ChangeDateToMDY(dtFirstOfME)) Then
                        samRecord(42) = "0.00"
                        samRecord(24) = "0.00"
                        samRecord(25) = Format(dAccumulatedAmortization, "#,##0.00")
                        samRecord(26) = "0.00"
                        samRecord(29) = "0.00"
                        If bmUseCostBasis Then
                            samRecord(26) = "0.00"
                        End If
                        alOutput.Add(sCalcMonth & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(24) & cmChar & "0.00" & cmChar & samRecord(42) & cmChar & samRecord(26) & cmChar & "0.00" & cmChar & "0" & cmChar & "0" & cmChar & Format(dInterestTotal, "#,##0.00") & cmChar & "0" & cmChar & sRateForward & cmChar & "0" & cmChar & sReturnInterest2 & cmChar & cmChar & sReturnInterest & cmChar & Format(dInterestAccrual, "#,##0.00") & cmChar & Format(dInterestAccrualTotal, "#,##0.00") & cmChar & sReturnStringUSCpolice)
                        Return alOutput
                    End If
                Next

            Catch ex As Exception
                ex.ToString()
                ' Any exception inside the walk discards every row and returns an empty list.
                alOutput = New ArrayList
            End Try
            alReturn = alOutput

        Catch ex As Exception
            ex.ToString()
        End Try

        ' If an exception escapes before alReturn is set, Nothing is returned.
        Return alReturn
    End Function

End Module
