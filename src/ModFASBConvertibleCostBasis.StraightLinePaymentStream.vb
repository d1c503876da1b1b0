' Builds a bond's month-by-month amortization schedule from the shared record array samRecord and
' returns it as a list of delimited text lines. It first works out the gap to amortize from
' purchase price, face and an optional cost-basis premium or discount, then splits the term into
' day-counted periods. It then walks each period, computing interest and an even daily share of
' the remaining amortization pool, and applies paydowns, rate changes and a conversion date looked
' up in module-level lists. Face, price, running totals and the remaining pool carry from one
' period to the next and are written back into samRecord. Given sCalcMonth, it stops at that month
' and leaves that month's figures in samRecord.
Partial Module ModFASBConvertibleCostBasis

    ''' <summary>
    ''' Each returned entry holds 17 fields joined by cmChar: line date, line interest, interest,
    ''' amortization, period amortization, face, premium or discount, price, billing days, month
    ''' length, accrued interest total, year basis, early-date text, cost-basis interest, paydown
    ''' detail, remaining amortization and rate-change detail. The method reads and writes samRecord
    ''' and several module-level flags, so callers must load samRecord for one bond before calling.
    ''' Any exception inside the main block yields an empty list, but samRecord changes made before
    ''' the failure remain.
    ''' </summary>
    Friend Function modfunFASBConvertibleBondStraightLinePaymentStreamCostBasis(ByVal bBumpYIELD As Boolean, ByVal sCalcMonth As String, ByVal sEarly As String) As System.Collections.ArrayList
        'Return schedule arraylist for the bond... this is instead of using the bond table
        Dim dtTemp As Date
        ' Reset on every call. It is set again only when a rate change on or before the conversion
        ' date cancels the conversion while building a full schedule (no sCalcMonth).
        bmKillConvertibleDateMessageOnSchedule = False
        Dim sPaydownDetermineLine As String = ""
        Dim sRateChangeDetermineLine As String = ""
        Dim dAccumAmortAmount As Double = 0.0

        ' Field 42 tracks the current face. It starts at the original face and is overwritten
        ' after each paydown and with each line's face.
        samRecord(42) = samRecord(2)
        Try
            ' A nonzero numeric field 46 forces field 36 to zero here. A non-numeric field 46
            ' throws, the exception is swallowed, and field 36 stays as it was. Early-date lines
            ' later refill field 36 from field 46.
            If CDbl(samRecord(46)) <> 0 Then
                samRecord(36) = "0.00"
            End If
        Catch
        End Try

        ' Accrual tracking starts at the part of samRecord(13) before smdot. If that equals the
        ' start date, no catch-up is needed, so the module-level flag is cleared. Otherwise
        ' interest is not counted until the schedule reaches that date.
        Dim smAccrualStartingMonth As String = samRecord(3)
        If bmCalculatingBondInterestAccrual Then
            smAccrualStartingMonth = Split(samRecord(13), smdot, , CompareMethod.Text)(0)
            If smAccrualStartingMonth = samRecord(3) Then
                bmCalculatingBondInterestAccrual = False
            End If
        End If

        Dim alReturnSchedule As New System.Collections.ArrayList
        Dim startDate As Date = modGetDate(samRecord(3), True)
        Dim maturitydate As Date = modGetDate(samRecord(22), True)
        ' CDbl on these fields throws on non-numeric text before the Try block, so the exception
        ' reaches the caller instead of yielding an empty list.
        Dim faceamount As Double = CDbl(samRecord(2))
        Dim availabletoamortize As Double = CDbl(samRecord(8))
        Dim purchaseprice As Double = CDbl(samRecord(29))
        Dim amortizableamount As Double = availabletoamortize
        Dim cbTotalAccumulatedAmortization As Double = 0.0
        Dim cbAmortSincePaydown As Double = 0.0

        ' An early date whose modDateYYYY value is not before the date in field 43 is dropped. The
        ' schedule then runs to the field-43 date without an early write-off line.
        If Trim(sEarly) <> "" Then
            If Trim(samRecord(43)) <> "" Then
                If modDateYYYY(sEarly) >= modDateYYYY(samRecord(43)) Then
                    sEarly = ""
                End If
            End If
        End If
        Dim dOrigCostBasisPremiumOrDiscountAmount As Double = 0.0
        ' A date in field 43 replaces the maturity date. With cost basis on and a field-44 price
        ' other than 100, the cost-basis premium or discount is face times field 44 over 100 minus
        ' face. Face 1000 at 102 gives 20; at 98 it gives -20.
        If Trim(samRecord(43)) <> "" Then
            maturitydate = modGetDate(samRecord(43), True)
            If bmUseCostBasis AndAlso CDbl(samRecord(44)) <> 100 Then
                dOrigCostBasisPremiumOrDiscountAmount = (faceamount * CDbl(samRecord(44)) / 100) - faceamount
            End If
        End If

        ' Both branches evaluate to price minus face minus the cost-basis amount. With price 1050,
        ' face 1000 and cost-basis 20, the result is 30. With price 950 and cost-basis -20, it is
        ' -30.
        If purchaseprice > faceamount Then
            availabletoamortize = purchaseprice - faceamount - (dOrigCostBasisPremiumOrDiscountAmount + faceamount - faceamount)
        Else
            availabletoamortize = purchaseprice - faceamount + (faceamount - (dOrigCostBasisPremiumOrDiscountAmount + faceamount))
        End If
        Dim workingamount As Double = 1.0
        ' A discount (negative gap) flips workingamount to -1 and makes the gap positive. From
        ' here on, workingamount is the sign that decides whether price moves down or up toward
        ' face. A gap of -30 becomes 30 with workingamount -1.
        If availabletoamortize < 0 Then
            workingamount = workingamount * -1
            availabletoamortize = availabletoamortize * workingamount
        End If
        ' This is the pool spread evenly over the remaining days. Each paydown shrinks it by the
        ' share of face repaid, and at the last paydown or an early end it drops to zero.
        Dim AmortizationRemainingAmount As Double = availabletoamortize
        ' The current rate in field 1 starts from field 40. Conversions and rate changes overwrite
        ' field 1 as the schedule moves through time.
        samRecord(1) = samRecord(40)
        Dim rate As Double = CDbl(samRecord(1))
        ' The conversion date is read with characters 3-4 as the day, so the code expects it as
        ' month/day/year text.
        Dim lhamortdate As String = Trim(samRecord(37))
        Dim originalrate As Double = 0.0
        Dim dAccruedInterestTotal As Double = 0.0
        Dim sTemp As String = Trim(sEarly)

        Dim bHaveEarlyDate As Boolean = False
        ' An early date that modGetDate cannot parse is dropped. sTemp is cleared so the
        ' early-date column in every line stays blank.
        If Trim(sTemp) <> "" Then
            Try
                dtTemp = modGetDate(sTemp, True)
                bHaveEarlyDate = True
            Catch
                bHaveEarlyDate = False
                sTemp = ""
            End Try
        End If

        Try
            originalrate = CDbl(samRecord(16))
        Catch
            originalrate = 0.0
        End Try
        ' With no usable original rate in field 16, the starting rate stands in. This value is
        ' only echoed in rate-change detail text.
        If originalrate = 0.0 Then originalrate = rate

        ' Asking for a month before the bond's start returns one placeholder line. It has zero
        ' interest and amortization and carries the stored face, remaining amount (field 8) and
        ' price. Fields 24 and 25 are zeroed and field 26 is set from field 8.
        If Trim(sCalcMonth) <> "" Then
            If modDateYYMM(sCalcMonth) < modDateYYMM(samRecord(3)) Then
                samRecord(24) = "0.00"
                samRecord(25) = "0.00"
                Dim sTemp6 As String = Format(AmortizationRemainingAmount, "#,##0.00")
                samRecord(26) = samRecord(8)
                alReturnSchedule.Add(sCalcMonth & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(2) & cmChar & samRecord(26) & cmChar & samRecord(29) & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & cmChar & "0" & cmChar & sPaydownDetermineLine & cmChar & sTemp6 & cmChar & sRateChangeDetermineLine)
                Return alReturnSchedule
            End If
        End If

        Dim RepeatLoop As Integer
        Try
            ' This loop runs exactly once. The Returns inside it end the method directly, and any
            ' exception falls to the Catch that returns an empty list.
            For RepeatLoop = 1 To 1

                Dim dDaysToIntDistribute As Double = 0.0
                ' Field 21 picks the day-count rule used below: 360, 365, 366 and 361 are handled
                ' specially. CInt throws on non-numeric text, which ends in an empty schedule.
                Dim deferreddays As Integer = CInt(samRecord(21))
                Dim bAccruals As Boolean = True

                ' bAccruals chooses the sign handling when price is adjusted. With choice "40" it
                ' is true only when field 6 is "D". Otherwise it is false whenever field 5 exceeds
                ' field 4.
                Select Case smUSCchoice
                    Case "40"
                        If samRecord(6) <> "D" Then
                            bAccruals = False
                            availabletoamortize = purchaseprice - faceamount
                        Else
                            availabletoamortize = faceamount - purchaseprice
                        End If
                    Case Else
                        If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then bAccruals = False
                End Select
                Dim amortizationmonths As Double = 1
                Dim schedulevalues As New System.Collections.ArrayList
                ' One more than modCalcTime's month count, so both the start month and the
                ' maturity month get a period.
                Dim monthly As Long = modCalcTime(startDate, maturitydate, 1)
                monthly = monthly + 1

                Dim maturityday As Integer = maturitydate.Day
                Dim startday As Integer = startDate.Day
                Dim starting As Date = startDate
                Dim iPeriod As Integer
                Dim dDaysInYear As Double
                ' The first pass builds one text entry per period: days counted, year basis and
                ' month length. The second pass reads these back. dDaysToIntDistribute sums all
                ' the days as the denominator for straight-line amortization.
                For iPeriod = 1 To CInt(monthly)
                    ' entering the months
                    Dim ddatt As Integer = 30
                    Dim dMaxDaysInYear As Double = 30.0
                    ' On a 360 basis every month counts 30 days. Otherwise the month's real length
                    ' is used, except that February is fixed at 28 when the basis is 365.
                    If deferreddays <> 360 Then
                        starting = modAddTime(startDate, iPeriod - 1, 1)
                        ddatt = DateTime.DaysInMonth(starting.Year, starting.Month)
                        If deferreddays = 365 Then
                            'Feb. month
                            If starting.Month = 2 Then ddatt = 28
                        End If
                        dMaxDaysInYear = ddatt
                    End If
                    dDaysInYear = deferreddays
                    ' Basis 361 counts actual days per month over a 360-day year. Basis 366 uses
                    ' 366 in years divisible by 4 and 365 otherwise.
                    If dDaysInYear = 366 Or dDaysInYear = 361 Then
                        If dDaysInYear = 361 Then
                            dDaysInYear = 360
                        Else
                            Dim dYear As Double = starting.Year
                            If dYear = 2000 Or dYear Mod 4 = 0 Then
                                dDaysInYear = 366
                            Else
                                dDaysInYear = 365
                            End If
                        End If
                    End If

                    ' The first period counts from the start day through month end. On 30/360,
                    ' starting on the 15th gives 30+1-15 = 16 days; starting on the 31st gives
                    ' 30+2-31 = 1 day. On actual days, starting the 15th of a 31-day month gives
                    ' 17.
                    If iPeriod = 1 Then
                        Dim firstdate As Integer = 1
                        If deferreddays = 360 Then
                            If startday > ddatt Then
                                If ddatt < 30 Then
                                    firstdate = firstdate + (30 - ddatt)
                                Else
                                    firstdate = firstdate + 1
                                End If
                            End If
                        End If
                        ddatt = ddatt + firstdate - startday
                    End If
                    ' The last period excludes the maturity day. Starting the 5th and maturing the
                    ' 20th of the same month gives 20-5+1-1 = 15 days. In a later month, maturing
                    ' on the 20th gives 19 days, with the maturity day capped at the month length.
                    If iPeriod = CInt(monthly) Then
                        If iPeriod = 1 Then
                            If maturityday > CInt(dMaxDaysInYear) Then
                                maturityday = CInt(dMaxDaysInYear)
                            End If
                            maturityday = maturityday - startday
                            maturityday = maturityday + 1
                        Else
                            If ddatt < maturityday Then
                                maturityday = ddatt
                            End If
                        End If
                        ddatt = maturityday - 1
                    End If
                    ' Periods with zero or negative days are left out, so the schedule can have
                    ' fewer lines than months. Each kept entry adds its days to the amortization
                    ' denominator.
                    If ddatt > 0 Then
                        dDaysToIntDistribute = dDaysToIntDistribute + ddatt
                        schedulevalues.Add(Format(ddatt, "#0") & cmChar & Format(dDaysInYear, "#0") & cmChar & Format(dMaxDaysInYear, "#0"))
                    End If
                Next

                ' The second pass produces one output line per kept period. acctdate and startDate
                ' both advance one month per line; the paydown and rate-change keys are built from
                ' acctdate.
                Dim dAmortAmount As Double = 0.0
                Dim acctdate As Date = startDate
                Dim dDaysSincePaydown As Double = 0.0
                Dim bHavePaydown As Boolean = False
                Dim bFirstRate As Boolean = True
                Dim sTempRateChangeInfo As String = samRecord(30) & " as of "
                For iPeriod = 0 To schedulevalues.Count - 1

                    Dim cbRateChangingAccrualRate As Double = 0.0
                    Dim bjRateChangeLoop As Boolean = False
                    Dim aryFASBLoanRateChangeInfo() As String = Nothing
                    Dim ciRateChangeDate As Double = 0.0
                    Dim sRateChangeDate As String = ""
                    ' Index 0 is days counted, 1 is the year basis and 2 is the month length from
                    ' the first pass.
                    Dim aryScheduleValues() As String = Split(CStr(schedulevalues(iPeriod)), CStr(cmChar), , CompareMethod.Text)
                    Dim billingdays As Double = CDbl(aryScheduleValues(0))
                    Dim dDaysInYearForPeriod As Double = CDbl(aryScheduleValues(1))
                    Dim bFirstNonPeriodAmort As Boolean = False

                    ' An early date in the same month as the schedule start marks this line as the
                    ' final early line. Its days are cut to stop at the early date: on the first
                    ' line, start day 10 and early day 25 give 15 days; on a later line, early day
                    ' 25 allows at most 24 days.
                    If bHaveEarlyDate AndAlso modDateYYMM(ChangeDateToMDY(startDate)) = modDateYYMM(ChangeDateToMDY(dtTemp)) Then
                        Dim bHaveIt As Boolean = True
                        Try
                            ' An early date whose year value falls after the field-43 date does
                            ' not end the schedule early. Parse failures here are ignored.
                            If samRecord(43) <> "" AndAlso modDateYYYY(ChangeDateToMDY(dtTemp)) > modDateYYYY(samRecord(43)) Then
                                bHaveIt = False
                            End If
                        Catch
                        End Try
                        If bHaveIt Then
                            bFirstNonPeriodAmort = True
                            If billingdays > 0 Then
                                Dim dEarlyDay As Double = dtTemp.Day
                                If iPeriod = 0 Then
                                    billingdays = dEarlyDay - startDate.Day
                                Else
                                    dEarlyDay -= 1
                                    If billingdays > dEarlyDay Then billingdays = dEarlyDay
                                End If
                                If billingdays < 0 Then billingdays = 0.0
                            End If
                        End If
                    End If

                    ' Days split between the current rate and a new rate. Only a conversion on the
                    ' normal path moves days to the new rate.
                    Dim dDaysAtRate As Double = billingdays
                    Dim dDaysAtNewRate As Double = 0.0
                    Dim dNewRate As Double = rate
                    If iPeriod > 0 Then
                        acctdate = modAddTime(acctdate, 1, 1)
                    End If
                    Dim sAcctDate As String = ChangeDateToMDY(acctdate)
                    Dim bDoPaydownLoop As Boolean = False
                    Dim dConvertibleDay As Double = 0.0
                    Dim bConvertibleThisMonth As Boolean = False
                    ' In the conversion month, the conversion day is taken from the date. On an
                    ' early line whose early month is not after the conversion month, the split is
                    ' skipped and the day-by-day path is forced instead.
                    If Trim(lhamortdate) <> "" AndAlso modDateYYMM(sAcctDate) = modDateYYMM(lhamortdate) Then
                        dConvertibleDay = CDbl(lhamortdate.Substring(3, 2))
                        bConvertibleThisMonth = True
                        If bFirstNonPeriodAmort AndAlso modDateYYMM(lhamortdate) >= modDateYYMM(ChangeDateToMDY(dtTemp)) Then
                            bConvertibleThisMonth = False
                            bDoPaydownLoop = True
                        End If
                    End If
                    sPaydownDetermineLine = ""
                    sRateChangeDetermineLine = ""
                    Dim dInterestAmount As Double = 0.0
                    Dim dPeriodAmortAmount As Double = 0.0
                    Dim dCostBasisInterest As Double = 0.0
                    Dim sInterestAmount As String = "0.00"
                    Dim sPeriodAmortAmount As String = "0.00"
                    Dim sCostBasisInterest As String = "0.00"
                    Dim lBalanceAmount As Boolean = False
                    Dim dAccruedInterest As Double = 0.0
                    Dim dPaydownAmt As Double = 0.0
                    Dim ciLoopPaydownEffectiveDate As Double = 0.0
                    Dim cbPaydownEffectiveBalanceAmount As Double = 0.0
                    Dim aryTempPaydownData() As String = Nothing
                    Dim sLoopPaydownEffectiveDate As String = ""

                    ' Paydowns are found by key: the field-30 id with its trailing star removed,
                    ' then smdot, then year and month from the account date (MM/DD/YYYY gives
                    ' YYYYMM). The matching amounts entry holds a description, an effective date
                    ' with its day at characters 3-4, and the amount. Parse errors leave the line
                    ' without a paydown.
                    If alFASBLoanPaydownNumbers.Count > 0 Then
                        Try
                            Dim sAmortYYMM As String = samRecord(30)
                            If sAmortYYMM.Substring(Len(sAmortYYMM) - 1, 1) = "*" Then
                                sAmortYYMM = sAmortYYMM.Replace(sAmortYYMM.Substring(Len(sAmortYYMM) - 1, 1), "")
                            End If
                            sAmortYYMM = sAmortYYMM & smdot & sAcctDate.Substring(6, 4) & sAcctDate.Substring(0, 2)
                            Dim iPaydownLine As Integer = alFASBLoanPaydownNumbers.IndexOf(sAmortYYMM)
                            If iPaydownLine >= 0 Then
                                aryTempPaydownData = Split(CStr(alFASBLoanPaydownAmounts(iPaydownLine)), smdot, , CompareMethod.Text)
                                dPaydownAmt = CDbl(aryTempPaydownData(2))
                                If dPaydownAmt <> 0 Then
                                    bDoPaydownLoop = True
                                    ciLoopPaydownEffectiveDate = CDbl(aryTempPaydownData(1).Substring(3, 2))
                                    sLoopPaydownEffectiveDate = ShowAnyDate(aryTempPaydownData(1))
                                End If
                            End If
                        Catch
                            cbPaydownEffectiveBalanceAmount = 0.0
                            dPaydownAmt = 0.0
                            ciLoopPaydownEffectiveDate = 0.0
                        End Try
                    End If

                    ' Rate changes use the same key scheme, unless cost-basis EIR is being
                    ' recalculated or rate changes are turned off. A change whose year value is on
                    ' or before the conversion date cancels the conversion for the rest of the
                    ' schedule.
                    If Not bmRecalculatingCostBasisEIR AndAlso bmCostBasisRateChangeOkay AndAlso alFASBLoanRateChangeNumbers.Count > 0 Then
                        Try
                            Dim lhRateChangeParmsLine As String = samRecord(30)
                            If lhRateChangeParmsLine.Substring(Len(lhRateChangeParmsLine) - 1, 1) = "*" Then
                                lhRateChangeParmsLine = lhRateChangeParmsLine.Replace(lhRateChangeParmsLine.Substring(Len(lhRateChangeParmsLine) - 1, 1), "")
                            End If
                            lhRateChangeParmsLine = lhRateChangeParmsLine & smdot & sAcctDate.Substring(6, 4) & sAcctDate.Substring(0, 2)
                            Dim workingyymmrate As Integer = alFASBLoanRateChangeNumbers.IndexOf(lhRateChangeParmsLine)
                            If workingyymmrate >= 0 Then
                                aryFASBLoanRateChangeInfo = Split(CStr(alFASBLoanRateChangeRates(workingyymmrate)), smdot, , CompareMethod.Text)
                                cbRateChangingAccrualRate = CDbl(aryFASBLoanRateChangeInfo(2))
                                bjRateChangeLoop = True
                                ciRateChangeDate = CDbl(aryFASBLoanRateChangeInfo(1).Substring(3, 2))
                                sRateChangeDate = aryFASBLoanRateChangeInfo(1)
                                sTempRateChangeInfo = sTempRateChangeInfo & "  " & ShowAnyDate(sRateChangeDate) & "  " & aryFASBLoanRateChangeInfo(2)
                                If lhamortdate <> "" AndAlso modDateYYYY(sRateChangeDate) <= modDateYYYY(lhamortdate) Then
                                    lhamortdate = ""
                                    If sCalcMonth = "" Then
                                        bmKillConvertibleDateMessageOnSchedule = True
                                    End If
                                End If
                            End If
                        Catch
                            cbRateChangingAccrualRate = 0.0
                            bjRateChangeLoop = False
                            ciRateChangeDate = 0.0
                            sRateChangeDate = ""
                        End Try
                    End If

                    ' On the normal path, a conversion splits the month at the conversion day. In
                    ' a 30-day month converting on the 11th, 20 days accrue at the new rate and 10
                    ' at the old. Converting on day 1 puts all days at the new rate. Once a rate
                    ' change has occurred, bFirstRate blocks this.
                    If bConvertibleThisMonth And bFirstRate Then
                        dNewRate = CDbl(samRecord(38))
                        samRecord(1) = samRecord(38)
                        Dim dConvertDay As Double = CDbl(lhamortdate.Substring(3, 2))

                        If dConvertDay > 1 Then
                            dDaysAtNewRate = dDaysAtRate + 1 - dConvertDay
                            dDaysAtRate -= dDaysAtNewRate
                        Else
                            dDaysAtNewRate = dDaysAtRate
                            dDaysAtRate = 0.0
                        End If
                    End If
                    dAmortAmount = 0.0
                    ' A paydown or rate change in this month switches to a day-by-day loop so each
                    ' event takes effect on its exact day. dAmortAmount was zeroed above, so it
                    ' ends up holding only this period's amount.
                    If bDoPaydownLoop Or bjRateChangeLoop Then
                        If dPaydownAmt > 0 Then bHavePaydown = True

                        Dim dCostBasisPaydown As Double = 0.0
                        Dim j As Integer
                        Dim lhstart As Integer = 1
                        Dim newendrange As Integer = CInt(billingdays)
                        ' The first line walks from the start day, read from characters 3-4 of
                        ' field 3, to the month length. On an early line it stops after the
                        ' counted days. If the early day is on or before the paydown effective
                        ' day, that paydown is dropped.
                        If iPeriod = 0 Then
                            lhstart = CInt(samRecord(3).Substring(3, 2))
                            If Not bFirstNonPeriodAmort Then
                                newendrange = CInt(aryScheduleValues(2))
                            Else
                                Try
                                    newendrange = lhstart + newendrange - 1
                                    If dtTemp.Day <= ciLoopPaydownEffectiveDate Then dPaydownAmt = 0.0
                                Catch
                                End Try
                            End If
                        ElseIf bFirstNonPeriodAmort Then
                            Try
                                If dtTemp.Day <= ciLoopPaydownEffectiveDate Then dPaydownAmt = 0.0
                            Catch
                            End Try
                        End If
                        ' billingdays is recounted as the loop advances, so an early exit leaves
                        ' the actual number of days walked.
                        billingdays = 0.0
                        Dim transaction As Double = purchaseprice
                        For j = lhstart To newendrange
                            billingdays = billingdays + 1
                            If j = CInt(dConvertibleDay) Then
                                If bFirstRate Then
                                    dNewRate = CDbl(samRecord(38))
                                    samRecord(1) = samRecord(38)
                                    rate = dNewRate
                                End If
                            End If
                            ' On the paydown's effective day, transaction is the price adjusted by
                            ' the amortization accrued so far this period, rounded to cents.
                            ' original_purchase_price keeps that accrued part so it can be added
                            ' back after the proportional cut. originalpremiumamount is the signed
                            ' gap to face at that moment.
                            If j = CInt(ciLoopPaydownEffectiveDate) AndAlso dPaydownAmt > 0 Then
                                Try
                                    If bAccruals = False Then
                                        If workingamount >= 0.0 Then
                                            transaction = transaction - dPeriodAmortAmount
                                        Else
                                            transaction = transaction + dPeriodAmortAmount
                                        End If
                                    ElseIf workingamount < 0.0 Then
                                        transaction = transaction + dPeriodAmortAmount
                                    Else
                                        transaction = transaction - dPeriodAmortAmount
                                    End If
                                    transaction = CDbl(Format(transaction, "#,##0.00"))
                                    Dim original_purchase_price As Double = purchaseprice - transaction
                                    Dim originalpremiumamount As Double = 0.0
                                    Dim iscbfirstline As Boolean = True
                                    If CDbl(samRecord(44)) < 100 Then
                                        iscbfirstline = False
                                    End If
                                    If bAccruals = False Then
                                        If transaction >= faceamount Then
                                            If iscbfirstline Then
                                                originalpremiumamount = transaction - faceamount
                                            Else
                                                originalpremiumamount = transaction - faceamount
                                            End If
                                        Else
                                            originalpremiumamount = transaction - faceamount
                                        End If
                                    ElseIf transaction <= faceamount Then
                                        If iscbfirstline Then
                                            originalpremiumamount = faceamount - transaction
                                        Else
                                            originalpremiumamount = faceamount - transaction
                                        End If
                                    Else
                                        originalpremiumamount = faceamount - transaction
                                    End If

                                    ' The paydown cannot retire more than the current face.
                                    Dim cbActualPaydownAmount As Double = dPaydownAmt
                                    If cbActualPaydownAmount > faceamount Then cbActualPaydownAmount = faceamount

                                    cbPaydownEffectiveBalanceAmount = 0.0
                                    Dim sPremiumAmount As String = Format(Math.Abs(originalpremiumamount * 1), "#,##0.00")
                                    Dim stransaction As String = Format(transaction, "#,##0.00")
                                    If j = 1 Then
                                        sPremiumAmount = ""
                                        stransaction = ""
                                    End If
                                    ' The paid-down share of the gap is released on this line.
                                    ' Repaying 200 of 1000 face with a 30 premium releases 6.00,
                                    ' which is later added into the line's amortization.
                                    If originalpremiumamount <> 0.0 Then
                                        cbPaydownEffectiveBalanceAmount = cbActualPaydownAmount / faceamount * originalpremiumamount
                                        cbPaydownEffectiveBalanceAmount = CDbl(Format(cbPaydownEffectiveBalanceAmount, "#,##0.00"))
                                    End If
                                    Dim snewamortamt As String = ""
                                    ' The pool first loses the amortization taken since the last
                                    ' paydown plus this period's part, which is shown as the new
                                    ' amount. It then shrinks by the repaid share. Remaining 30
                                    ' with 5 already taken leaves 25, and a 20% paydown leaves 20.
                                    If AmortizationRemainingAmount <> 0.0 Then
                                        AmortizationRemainingAmount -= cbAmortSincePaydown + dPeriodAmortAmount
                                        snewamortamt = Format(AmortizationRemainingAmount, "#,##0.00")
                                        AmortizationRemainingAmount -= cbActualPaydownAmount / faceamount * AmortizationRemainingAmount
                                        If AmortizationRemainingAmount < 0 Then AmortizationRemainingAmount = 0.0
                                        AmortizationRemainingAmount = CDbl(Format(AmortizationRemainingAmount, "#,##0.00"))
                                    End If
                                    ' Price shrinks by the repaid share, then this period's
                                    ' accrued part is added back. Transaction 1030 with a 20%
                                    ' paydown becomes 824.
                                    If transaction > 0.0 Then
                                        Dim dTransPaydown As Double = cbActualPaydownAmount / faceamount * transaction
                                        dTransPaydown = CDbl(Format(dTransPaydown, "#,##0.00"))
                                        transaction -= dTransPaydown
                                        purchaseprice = transaction
                                        purchaseprice += original_purchase_price
                                    End If
                                    ' The since-paydown counter restarts at minus this period's
                                    ' part. When the whole period's amount is added below, the
                                    ' counter then holds only the days after the paydown.
                                    cbAmortSincePaydown = 0.0
                                    cbAmortSincePaydown -= dPeriodAmortAmount
                                    Try
                                        ' The cost-basis amount shrinks by the repaid share. If
                                        ' the reduction flips its sign, it is clamped to zero.
                                        If dOrigCostBasisPremiumOrDiscountAmount <> 0.0 Then
                                            'Computing using cost basis PD
                                            dCostBasisPaydown = cbActualPaydownAmount / faceamount * dOrigCostBasisPremiumOrDiscountAmount
                                            dCostBasisPaydown = CDbl(Format(dCostBasisPaydown, "#,##0.00"))
                                            dOrigCostBasisPremiumOrDiscountAmount -= dCostBasisPaydown
                                            originalpremiumamount -= dCostBasisPaydown
                                            If dCostBasisPaydown > 0 And dOrigCostBasisPremiumOrDiscountAmount < 0 Then
                                                dOrigCostBasisPremiumOrDiscountAmount = 0.0
                                            End If
                                            If dCostBasisPaydown < 0 And dOrigCostBasisPremiumOrDiscountAmount > 0 Then
                                                dOrigCostBasisPremiumOrDiscountAmount = 0.0
                                            End If
                                        End If
                                    Catch
                                    End Try
                                    If dPaydownAmt > faceamount Then
                                        dPaydownAmt = faceamount
                                        cbPaydownEffectiveBalanceAmount = originalpremiumamount
                                    End If
                                    If faceamount = 0 AndAlso samRecord(31) <> "" Then
                                        smRecalculatingCostBasisEIRerrormessage = smRecalculatingCostBasisEIRerrormessage & "Bond has an Sale/EarlyRedeem date but Paydown is driving Par to zero beforehand.  Remove the date or alter the Paydown." & smFeed
                                    End If
                                    ' A paydown that retires the whole face, or one on an early
                                    ' line, drops the last counted day on normal lines. It also
                                    ' clears the released gap unless the line is early and field
                                    ' 46 is nonzero.
                                    If faceamount - dPaydownAmt <= 0.0 Or bFirstNonPeriodAmort Then
                                        If bFirstNonPeriodAmort = False Then
                                            billingdays = billingdays - 1
                                        End If
                                        Dim lhTest As Boolean = False
                                        If bFirstNonPeriodAmort Then
                                            Try
                                                If CDbl(samRecord(46)) <> 0 Then
                                                    lhTest = True
                                                End If
                                            Catch
                                            End Try
                                        End If
                                        If lhTest = False Then
                                            cbPaydownEffectiveBalanceAmount = 0.0
                                            sPremiumAmount = ""
                                        End If
                                    End If
                                    Try
                                        ' Days used since the last paydown come off the
                                        ' denominator. The remaining pool is then spread only over
                                        ' the days still to come.
                                        If dPaydownAmt > 0.0 Then
                                            dDaysToIntDistribute -= dDaysSincePaydown
                                            dDaysSincePaydown = 0.0
                                            ' Paydown detail uses backslash-separated fields:
                                            ' description, effective date, amount, face after,
                                            ' released gap, cost-basis reduction, effective date
                                            ' text, premium, transaction, a pro-rated note and the
                                            ' new remaining pool.
                                            sPaydownDetermineLine = aryTempPaydownData(0) & "\" & ShowAnyDate(aryTempPaydownData(1)) & "\" & Format(dPaydownAmt, "#,##0.00") & "\" & Format(faceamount - dPaydownAmt, "#,##0.00") & "\" & Format(cbPaydownEffectiveBalanceAmount, "#,###.00")
                                            sPaydownDetermineLine = sPaydownDetermineLine & "\" & Format(dCostBasisPaydown, "#,##0.00")
                                            sPaydownDetermineLine = sPaydownDetermineLine & "\" & sLoopPaydownEffectiveDate & "\" & sPremiumAmount & "\" & stransaction
                                            If dPeriodAmortAmount = 0.0 And dCostBasisInterest = 0.0 Then
                                                sPaydownDetermineLine = sPaydownDetermineLine & "\"
                                            Else
                                                sPaydownDetermineLine = sPaydownDetermineLine & "\Interest is pro-rated"
                                            End If
                                            sPaydownDetermineLine = sPaydownDetermineLine & "\" & snewamortamt
                                        End If
                                    Catch
                                    End Try
                                Catch
                                    cbPaydownEffectiveBalanceAmount = 0.0
                                End Try
                                ' Face is reduced after the detail text is built, so the text
                                ' shows face minus the paydown, computed from the face before
                                ' reduction.
                                faceamount -= dPaydownAmt
                                If faceamount = 0.0 AndAlso samRecord(31) <> "" Then
                                    smRecalculatingCostBasisEIRerrormessage = smRecalculatingCostBasisEIRerrormessage & "Bond has an Sale/EarlyRedeem date but Paydown is driving Par to zero beforehand.  Remove the date or alter the Paydown." & smFeed
                                End If
                                samRecord(42) = Format(faceamount, "#,##0.00")
                                dPaydownAmt = 0.0
                            End If

                            ' A rate change takes effect on its day only if the rate actually
                            ' differs and face remains. Clearing ciRateChangeDate stops it from
                            ' being applied again after the loop, and clearing bFirstRate blocks
                            ' any later conversion.
                            If j = CInt(ciRateChangeDate) AndAlso rate <> cbRateChangingAccrualRate AndAlso faceamount > 0.0 Then
                                rate = cbRateChangingAccrualRate
                                dNewRate = rate
                                samRecord(1) = Format(rate, "#0.00000")
                                ciRateChangeDate = 0.0
                                bFirstRate = False
                                sRateChangeDetermineLine = ShowAnyDate(sRateChangeDate) & " " & aryFASBLoanRateChangeInfo(0).Replace("\", " ")
                                sRateChangeDetermineLine = sRateChangeDetermineLine & "\" & Format(rate, "#0.00000")
                                sRateChangeDetermineLine = sRateChangeDetermineLine & "\" & Format(originalrate, "#0.00000")
                                sRateChangeDetermineLine = sRateChangeDetermineLine & "\" & sRateChangeDate
                            End If
                            ' Interest accrues one day at a time as face × rate/100 ÷ year basis.
                            ' 1000 at 5% on a 360 basis earns about 0.1389 per day.
                            If faceamount > 0.0 Then
                                dInterestAmount += faceamount * (rate / 100) * 1 / dDaysInYearForPeriod
                                dAccruedInterest += faceamount * (rate / 100) * 1 / dDaysInYearForPeriod
                                ' While catching up to the accrual start, accrued interest is
                                ' thrown away until the day being walked reaches that date. After
                                ' that, the flag is cleared for the rest of the schedule.
                                If bmCalculatingBondInterestAccrual Then
                                    'add in only if past or equal date
                                    Dim sTemp2 As String = sAcctDate.Substring(0, 3) & Format(j, "00") & sAcctDate.Substring(5, 5)
                                    If modDateYYYY(smAccrualStartingMonth) > modDateYYYY(sTemp2) Then
                                        dAccruedInterest = 0
                                    Else
                                        bmCalculatingBondInterestAccrual = False 'we have caught up to the date after the entered month
                                    End If
                                End If
                            End If

                            ' Each day takes pool ÷ days left as straight-line amortization. A
                            ' pool of 25 over 500 days gives 0.05 per day.
                            If purchaseprice > 0.0 Then
                                dPeriodAmortAmount += AmortizationRemainingAmount / dDaysToIntDistribute
                            End If
                            ' Once face is fully repaid, the day loop stops and any pending
                            ' conversion is dropped.
                            If faceamount <= 0.0 Then
                                dConvertibleDay = 0.0
                                Exit For
                            End If

                            dDaysSincePaydown += 1
                        Next
                        ' A rate change whose day the loop never reached, such as a day past the
                        ' month length or one cut off by an early end, is applied at period end so
                        ' it affects later periods.
                        If ciRateChangeDate > 0.0 AndAlso rate <> cbRateChangingAccrualRate AndAlso faceamount > 0.0 Then
                            rate = cbRateChangingAccrualRate
                            dNewRate = rate
                            samRecord(1) = Format(rate, "#0.00000")
                            ciRateChangeDate = 0.0
                            bFirstRate = False
                            sRateChangeDetermineLine = ShowAnyDate(sRateChangeDate) & " " & aryFASBLoanRateChangeInfo(0).Replace("\", " ")
                            sRateChangeDetermineLine = sRateChangeDetermineLine & "\" & Format(rate, "#0.00000")
                            sRateChangeDetermineLine = sRateChangeDetermineLine & "\" & Format(originalrate, "#0.00000")
                            sRateChangeDetermineLine = sRateChangeDetermineLine & "\" & sRateChangeDate
                        End If
                        If Not bFirstRate Then
                            dConvertibleDay = 0.0
                        End If
                        ' A conversion still pending at period end switches the rate for following
                        ' periods.
                        If dConvertibleDay > 0.0 Then
                            dNewRate = CDbl(samRecord(38))
                            samRecord(1) = samRecord(38)
                            rate = dNewRate
                        End If
                        ' A paydown whose effective day the loop never reached is applied at
                        ' period end using the same proportional steps as inside the loop. This
                        ' path adds no error message and does not check field 46.
                        If dPaydownAmt > 0.0 Then
                            Try
                                If bAccruals = False Then
                                    If workingamount >= 0.0 Then
                                        transaction = transaction - dPeriodAmortAmount
                                    Else
                                        transaction = transaction + dPeriodAmortAmount
                                    End If
                                ElseIf workingamount < 0.0 Then
                                    transaction = transaction + dPeriodAmortAmount
                                Else
                                    transaction = transaction - dPeriodAmortAmount
                                End If
                                transaction = CDbl(Format(transaction, "#,##0.00"))
                                Dim original_purchase_price As Double = purchaseprice - transaction
                                Dim originalpremiumamount As Double = 0.0
                                Dim iscbfirstline As Boolean = True
                                If CDbl(samRecord(44)) < 100 Then
                                    iscbfirstline = False
                                End If
                                If bAccruals = False Then
                                    If transaction >= faceamount Then
                                        If iscbfirstline Then
                                            originalpremiumamount = transaction - faceamount
                                        Else
                                            originalpremiumamount = transaction - faceamount
                                        End If
                                    Else
                                        originalpremiumamount = transaction - faceamount
                                    End If
                                ElseIf transaction <= faceamount Then
                                    If iscbfirstline Then
                                        originalpremiumamount = faceamount - transaction
                                    Else
                                        originalpremiumamount = faceamount - transaction
                                    End If
                                Else
                                    originalpremiumamount = faceamount - transaction
                                End If

                                Dim cbActualPaydownAmount As Double = dPaydownAmt
                                If cbActualPaydownAmount > faceamount Then cbActualPaydownAmount = faceamount

                                cbPaydownEffectiveBalanceAmount = 0.0
                                Dim sPremiumAmount As String = Format(Math.Abs(originalpremiumamount * 1), "#,##0.00")
                                Dim stransaction As String = Format(transaction, "#,##0.00")
                                If j = 1 Then
                                    sPremiumAmount = ""
                                    stransaction = ""
                                End If
                                If originalpremiumamount <> 0.0 Then
                                    cbPaydownEffectiveBalanceAmount = cbActualPaydownAmount / faceamount * originalpremiumamount
                                    cbPaydownEffectiveBalanceAmount = CDbl(Format(cbPaydownEffectiveBalanceAmount, "#,##0.00"))
                                End If
                                Dim snewamortamt As String = ""
                                If AmortizationRemainingAmount <> 0.0 Then
                                    AmortizationRemainingAmount -= cbAmortSincePaydown + dPeriodAmortAmount
                                    snewamortamt = Format(AmortizationRemainingAmount, "#,##0.00")
                                    AmortizationRemainingAmount -= cbActualPaydownAmount / faceamount * AmortizationRemainingAmount
                                    If AmortizationRemainingAmount < 0 Then AmortizationRemainingAmount = 0.0
                                    AmortizationRemainingAmount = CDbl(Format(AmortizationRemainingAmount, "#,##0.00"))
                                End If
                                If transaction > 0.0 Then
                                    Dim dTransPaydown As Double = cbActualPaydownAmount / faceamount * transaction
                                    dTransPaydown = CDbl(Format(dTransPaydown, "#,##0.00"))
                                    transaction -= dTransPaydown
                                    purchaseprice = transaction
                                    purchaseprice += original_purchase_price
                                End If
                                cbAmortSincePaydown = 0.0
                                cbAmortSincePaydown -= dPeriodAmortAmount
                                Try
                                    If dOrigCostBasisPremiumOrDiscountAmount <> 0.0 Then
                                        'Computing using cost basis PD
                                        dCostBasisPaydown = cbActualPaydownAmount / faceamount * dOrigCostBasisPremiumOrDiscountAmount
                                        dCostBasisPaydown = CDbl(Format(dCostBasisPaydown, "#,##0.00"))
                                        dOrigCostBasisPremiumOrDiscountAmount -= dCostBasisPaydown
                                        originalpremiumamount -= dCostBasisPaydown
                                        If dCostBasisPaydown > 0 And dOrigCostBasisPremiumOrDiscountAmount < 0 Then
                                            dOrigCostBasisPremiumOrDiscountAmount = 0.0
                                        End If
                                        If dCostBasisPaydown < 0 And dOrigCostBasisPremiumOrDiscountAmount > 0 Then
                                            dOrigCostBasisPremiumOrDiscountAmount = 0.0
                                        End If
                                    End If
                                Catch
                                End Try
                                If dPaydownAmt > faceamount Then
                                    dPaydownAmt = faceamount
                                    cbPaydownEffectiveBalanceAmount = originalpremiumamount
                                End If
                                If faceamount - dPaydownAmt <= 0.0 Or bFirstNonPeriodAmort Then
                                    If bFirstNonPeriodAmort = False Then
                                        billingdays = billingdays - 1
                                    End If
                                    cbPaydownEffectiveBalanceAmount = 0.0
                                    sPremiumAmount = ""
                                End If
                                Try
                                    If dPaydownAmt > 0.0 Then
                                        dDaysToIntDistribute -= dDaysSincePaydown
                                        dDaysSincePaydown = 0.0
                                        sPaydownDetermineLine = aryTempPaydownData(0) & "\" & ShowAnyDate(aryTempPaydownData(1)) & "\" & Format(dPaydownAmt, "#,##0.00") & "\" & Format(faceamount - dPaydownAmt, "#,##0.00") & "\" & Format(cbPaydownEffectiveBalanceAmount, "#,###.00")
                                        sPaydownDetermineLine = sPaydownDetermineLine & "\" & Format(dCostBasisPaydown, "#,##0.00")
                                        sPaydownDetermineLine = sPaydownDetermineLine & "\" & sLoopPaydownEffectiveDate & "\" & sPremiumAmount & "\" & stransaction
                                        If dPeriodAmortAmount = 0.0 And dCostBasisInterest = 0.0 Then
                                            sPaydownDetermineLine = sPaydownDetermineLine & "\"
                                        Else
                                            sPaydownDetermineLine = sPaydownDetermineLine & "\Interest is pro-rated"
                                        End If
                                        sPaydownDetermineLine = sPaydownDetermineLine & "\" & snewamortamt
                                    End If
                                Catch
                                End Try
                            Catch
                                cbPaydownEffectiveBalanceAmount = 0.0
                            End Try
                            faceamount -= dPaydownAmt
                            samRecord(42) = Format(faceamount, "#,##0.00")
                            dPaydownAmt = 0.0
                        End If
                        ' Values are rounded through text so later sums use the cents shown on the
                        ' line. The "#,###.00" pattern writes zero as ".00", which CDbl still
                        ' reads as 0.
                        sInterestAmount = Format(dInterestAmount, "#,###.00")
                        dInterestAmount = CDbl(sInterestAmount)
                        sPeriodAmortAmount = Format(dPeriodAmortAmount, "#,###.00")
                        dPeriodAmortAmount = CDbl(sPeriodAmortAmount)
                        sCostBasisInterest = Format(dCostBasisInterest, "#,###.00")
                        dCostBasisInterest = CDbl(sCostBasisInterest)
                        dAmortAmount = CDbl(Format(dAmortAmount, "#,##0.00"))
                        If bAccruals = False Then
                            dAmortAmount += dPeriodAmortAmount
                        Else
                            dAmortAmount += dPeriodAmortAmount
                        End If

                        ' The last line of the schedule
                        If iPeriod = schedulevalues.Count - 1 Then
                            Dim dRemaining As Double = AmortizationRemainingAmount
                            Dim dSincePaydown As Double = cbAmortSincePaydown
                            Dim X2TOT As Double = dRemaining - dSincePaydown
                            If dAmortAmount <> CDbl(Format(X2TOT, "#,##0.00")) Then
                                dAmortAmount = CDbl(Format(Math.Abs(dRemaining - dSincePaydown), "#,##0.00"))
                            End If
                            If purchaseprice < faceamount Then
                                dAmortAmount = (purchaseprice + Math.Abs(dOrigCostBasisPremiumOrDiscountAmount) - faceamount) * workingamount
                            Else
                                dAmortAmount = (purchaseprice - Math.Abs(dOrigCostBasisPremiumOrDiscountAmount) - faceamount) * workingamount
                            End If
                            lBalanceAmount = True
                        End If
                        ' A fully repaid face is handled like an early end: the remaining gap is
                        ' written off on this line.
                        If faceamount <= 0.0 Then bFirstNonPeriodAmort = True

                        If bFirstNonPeriodAmort Then
                            ' On an early-date line or a line where face reaches zero, the whole
                            ' remaining gap between price and face is written off. This does not
                            ' happen when bmBrivatiaTax or bmBondTakeFinalBalanceIfSold is set.
                            If Not bmBrivatiaTax And Not bmBondTakeFinalBalanceIfSold Then
                                If bAccruals Then
                                    dAmortAmount = (purchaseprice - faceamount) * workingamount
                                Else
                                    dAmortAmount = (purchaseprice - faceamount) * workingamount
                                End If
                            End If
                            ' The cost-basis amount is cleared here, so the cap below uses only
                            ' the amortizable amount.
                            dOrigCostBasisPremiumOrDiscountAmount = 0.0
                            lBalanceAmount = True
                        End If

                        dAmortAmount = CDbl(Format(dAmortAmount, "#,##0.00"))
                    End If

                    ' On the normal path, the period's share of the pool is pool × days ÷ days
                    ' left. A pool of 30, 31 days and 1000 days left gives 0.93. Interest is
                    ' computed separately for old-rate and new-rate days, rounding after each
                    ' part.
                    If Not bDoPaydownLoop And Not bjRateChangeLoop Then
                        dDaysSincePaydown += dDaysAtRate + dDaysAtNewRate
                        dPeriodAmortAmount = AmortizationRemainingAmount * (dDaysAtRate + dDaysAtNewRate) / dDaysToIntDistribute
                        sPeriodAmortAmount = Format(dPeriodAmortAmount, "#,###.00")
                        dPeriodAmortAmount = CDbl(sPeriodAmortAmount)

                        Dim dSaveRate As Double = rate
                        If dDaysAtRate > 0.0 Then
                            dInterestAmount += faceamount * (rate / 100) * dDaysAtRate / dDaysInYearForPeriod
                            sInterestAmount = Format(dInterestAmount, "#,###.00")
                            dInterestAmount = CDbl(sInterestAmount)
                        End If
                        rate = dNewRate
                        If dDaysAtNewRate > 0.0 Then
                            dInterestAmount += faceamount * (rate / 100) * dDaysAtNewRate / dDaysInYearForPeriod
                            sInterestAmount = Format(dInterestAmount, "#,###.00")
                            dInterestAmount = CDbl(sInterestAmount)
                        End If

                        dAccruedInterest = dInterestAmount
                        ' In the accrual start month, accrued interest counts only from the start
                        ' day through the last counted day, switching rate at the conversion day.
                        ' Earlier months add nothing. The flag then clears, so later months accrue
                        ' in full.
                        If bmCalculatingBondInterestAccrual Then
                            dAccruedInterest = 0
                            If modDateYYMM(smAccrualStartingMonth) = modDateYYMM(sAcctDate) Then
                                If billingdays > 0 Then
                                    Dim iTempForEndDateCheck As Integer = CInt(smAccrualStartingMonth.Substring(3, 2))
                                    If iTempForEndDateCheck <= CInt(billingdays) Then
                                        rate = dSaveRate
                                        For iDay As Integer = iTempForEndDateCheck To CInt(billingdays)
                                            If dConvertibleDay > 0 AndAlso iDay >= dConvertibleDay Then rate = dNewRate
                                            dAccruedInterest += faceamount * (rate / 100) * 1 / dDaysInYearForPeriod
                                        Next
                                    End If
                                End If
                                If dConvertibleDay > 0 Then rate = dNewRate
                                bmCalculatingBondInterestAccrual = False
                            End If
                        End If
                        ' When a conversion date exists, cost-basis interest uses the field-39
                        ' rate over all of the period's days instead of the schedule interest.
                        dCostBasisInterest = dInterestAmount
                        If Trim(samRecord(37)) <> "" Then
                            Dim dCostBasisRate As Double = CDbl(samRecord(39))
                            dCostBasisInterest = faceamount * (dCostBasisRate / 100) * (dDaysAtRate + dDaysAtNewRate) / dDaysInYearForPeriod
                        End If
                        sCostBasisInterest = Format(dCostBasisInterest, "#,###.00")
                        dCostBasisInterest = CDbl(sCostBasisInterest)
                        If bAccruals = False Then
                            dAmortAmount = dPeriodAmortAmount
                        Else
                            dAmortAmount = dPeriodAmortAmount
                        End If

                        ' The last line of the schedule
                        If iPeriod = schedulevalues.Count - 1 Then
                            Dim dRemaining As Double = AmortizationRemainingAmount
                            Dim dSincePaydown As Double = cbAmortSincePaydown
                            Dim X2TOT As Double = dRemaining - dSincePaydown
                            If dAmortAmount <> CDbl(Format(X2TOT, "#,##0.00")) Then
                                dAmortAmount = CDbl(Format(Math.Abs(dRemaining - dSincePaydown), "#,##0.00"))
                            End If
                            If purchaseprice < faceamount Then
                                dAmortAmount = (purchaseprice + Math.Abs(dOrigCostBasisPremiumOrDiscountAmount) - faceamount) * workingamount
                            Else
                                dAmortAmount = (purchaseprice - Math.Abs(dOrigCostBasisPremiumOrDiscountAmount) - faceamount) * workingamount
                            End If
                            lBalanceAmount = True
                        End If

                        If bFirstNonPeriodAmort Then
                            If Not bmBrivatiaTax And Not bmBondTakeFinalBalanceIfSold Then
                                If bAccruals Then
                                    dAmortAmount = (purchaseprice - faceamount) * workingamount
                                Else
                                    dAmortAmount = (purchaseprice - faceamount) * workingamount
                                End If
                            End If
                            dOrigCostBasisPremiumOrDiscountAmount = 0.0
                            lBalanceAmount = True
                        End If
                        ' If rounding drove an ordinary line's amortization to zero while a gap of
                        ' about a cent or more remains, one cent is still taken. This keeps price
                        ' moving toward face.
                        If dAmortAmount = 0.0 AndAlso Not lBalanceAmount AndAlso dOrigCostBasisPremiumOrDiscountAmount = 0.0 AndAlso (faceamount - purchaseprice >= 0.0099 Or purchaseprice - faceamount >= 0.0099) Then
                            dAmortAmount = 0.01
                        End If

                        dAmortAmount = CDbl(Format(dAmortAmount, "#,##0.00"))
                    End If
                    dAccruedInterestTotal += dAccruedInterest
                    ' amortizationmonths is 1, so every line is posted against price and the
                    ' running totals.
                    If Not lBalanceAmount Then
                        If amortizationmonths = 1 Then
                            lBalanceAmount = True
                        ElseIf (schedulevalues.Count - 1 - iPeriod) Mod amortizationmonths = 0 Then
                            lBalanceAmount = True
                        End If
                    End If

                    ' An early line with a nonzero field 46 posts no amortization against price.
                    If bFirstNonPeriodAmort Then
                        Try
                            If CDbl(samRecord(46)) <> 0 Then
                                dAmortAmount = 0.0
                            End If
                        Catch
                        End Try
                    End If
                    If lBalanceAmount Then
                        ' Cumulative amortization is capped at the amortizable amount plus the
                        ' absolute cost-basis amount. With 30 allowed, 29.50 taken and 0.80 due,
                        ' only 0.50 is posted.
                        If dAmortAmount + cbTotalAccumulatedAmortization > amortizableamount + Math.Abs(dOrigCostBasisPremiumOrDiscountAmount) Then
                            dAmortAmount = amortizableamount + Math.Abs(dOrigCostBasisPremiumOrDiscountAmount) - cbTotalAccumulatedAmortization
                        End If
                        cbTotalAccumulatedAmortization += dAmortAmount
                        cbAmortSincePaydown += dAmortAmount
                        ' Price moves toward face: down for a premium, up for a discount. The
                        ' stored amount is negated for a premium when bAccruals is true and for a
                        ' discount when it is false. That sign is what the line shows.
                        If bAccruals = False Then
                            If workingamount >= 0.0 Then
                                purchaseprice = purchaseprice - dAmortAmount
                            Else
                                purchaseprice = purchaseprice + dAmortAmount
                                dAmortAmount = dAmortAmount * workingamount
                            End If
                        ElseIf workingamount < 0.0 Then
                            purchaseprice = purchaseprice + dAmortAmount
                        Else
                            purchaseprice = purchaseprice - dAmortAmount
                            dAmortAmount = dAmortAmount * -1
                        End If
                    End If

                    Dim sLineInterest As String = sInterestAmount
                    ' On the last or early line without cost basis, the line interest column shows
                    ' interest plus face as the redemption amount, and face drops to zero for the
                    ' rest of the line.
                    If (iPeriod = schedulevalues.Count - 1 Or bFirstNonPeriodAmort) AndAlso Not bmUseCostBasis Then
                        sLineInterest = Format(dInterestAmount + faceamount, "#,##0.00")
                        faceamount = 0.0
                    End If
                    Dim sFaceAmount As String = Format(faceamount, "#,##0.00")
                    ' The line's amortization includes any gap released by a paydown this period.
                    Dim sAmortAmount As String = Format(dAmortAmount + cbPaydownEffectiveBalanceAmount, "#,##0.00")
                    dAmortAmount = CDbl(sAmortAmount)
                    Dim sPremiumDiscount As String = "0.00"
                    Dim sPurchasePrice As String = Format(purchaseprice, "#,##0.00")
                    purchaseprice = CDbl(Format(purchaseprice, "#,##0.00"))
                    ' The premium/discount column is always the unsigned gap between rounded price
                    ' and face.
                    If purchaseprice > faceamount Then
                        sPremiumDiscount = Format(purchaseprice - faceamount, "#,##0.00")
                    End If
                    If faceamount > purchaseprice Then
                        sPremiumDiscount = Format(faceamount - purchaseprice, "#,##0.00")
                    End If
                    cbTotalAccumulatedAmortization = CDbl(Format(cbTotalAccumulatedAmortization, "#,##0.00"))

                    ' On an early line after any paydown, both branches set the amount so that
                    ' total amortization equals field 8. With field 8 at 30 and 27 already taken,
                    ' 3.00 is posted.
                    If bFirstNonPeriodAmort Then
                        If bHavePaydown Then
                            Dim dAmortAvailable As Double = CDbl(samRecord(8))
                            Dim dOverAmort As Double = CDbl(Format(dAccumAmortAmount + dAmortAmount - dAmortAvailable, "#,##0.00"))
                            If dOverAmort > 0 Then
                                dAmortAmount -= dOverAmort
                            ElseIf dOverAmort < 0 Then
                                dAmortAmount -= dOverAmort
                            End If
                        End If
                    End If
                    ' With field 46 nonzero, an early line reports only the gap released by a
                    ' paydown, or zero.
                    If bFirstNonPeriodAmort Then
                        Try
                            If CDbl(samRecord(46)) <> 0 Then
                                dAmortAmount = 0.0
                                If cbPaydownEffectiveBalanceAmount <> 0.0 Then
                                    dAmortAmount = cbPaydownEffectiveBalanceAmount
                                End If
                            End If
                        Catch
                        End Try
                    End If
                    ' On the last line after any paydown, amortization is trued up so the total
                    ' equals field 8 plus the remaining price-to-face gap. The pool and the
                    ' since-paydown counter are zeroed.
                    If iPeriod = schedulevalues.Count - 1 Then
                        If bHavePaydown Then
                            Dim dAmortAvailable As Double = CDbl(samRecord(8))
                            Dim dAmortWithThisPeriod As Double = dAccumAmortAmount + dAmortAmount
                            Dim dAmortDifference As Double = 0.0
                            Dim dAmortExpected As Double = 0.0
                            If bAccruals = False Then
                                dAmortExpected = dAmortAvailable + (faceamount - purchaseprice)
                                dAmortDifference = dAmortWithThisPeriod - dAmortExpected
                                If dAmortDifference <> 0 Then
                                    dAmortAmount -= dAmortDifference
                                End If
                            Else
                                dAmortExpected = dAmortAvailable + (purchaseprice - faceamount)
                                dAmortDifference = dAmortWithThisPeriod - dAmortExpected
                                If dAmortDifference <> 0 Then
                                    dAmortAmount -= dAmortDifference
                                End If
                            End If
                            AmortizationRemainingAmount = 0.0
                            cbAmortSincePaydown = 0.0
                            ' Price is then nudged a cent at a time, at most 10 steps, until price
                            ' minus the cost-basis amount equals face. Price 1000.03 with no
                            ' cost-basis amount and face 1000 takes three steps. The price and
                            ' premium columns are then rewritten.
                            If purchaseprice - dOrigCostBasisPremiumOrDiscountAmount > faceamount Then
                                If dOrigCostBasisPremiumOrDiscountAmount <> 0 Then
                                    dOrigCostBasisPremiumOrDiscountAmount = CDbl(Format(Math.Abs(dOrigCostBasisPremiumOrDiscountAmount), "#,##0.00"))
                                End If
                                If purchaseprice > faceamount Then
                                    For iAdjust As Integer = 1 To 10
                                        If purchaseprice - dOrigCostBasisPremiumOrDiscountAmount > faceamount Then
                                            purchaseprice -= 0.01
                                        ElseIf purchaseprice - dOrigCostBasisPremiumOrDiscountAmount < faceamount Then
                                            purchaseprice += 0.01
                                        End If
                                        If purchaseprice - dOrigCostBasisPremiumOrDiscountAmount = faceamount Then
                                            Exit For
                                        End If
                                    Next
                                    sPurchasePrice = Format(purchaseprice, "#,##0.00")
                                    sPremiumDiscount = Format(purchaseprice - faceamount, "#,##0.00")
                                ElseIf purchaseprice < faceamount Then
                                    For iAdjust As Integer = 1 To 10
                                        If purchaseprice + dOrigCostBasisPremiumOrDiscountAmount > faceamount Then
                                            purchaseprice -= 0.01
                                        ElseIf purchaseprice + dOrigCostBasisPremiumOrDiscountAmount < faceamount Then
                                            purchaseprice += 0.01
                                        End If
                                        If purchaseprice - dOrigCostBasisPremiumOrDiscountAmount = faceamount Then
                                            Exit For
                                        End If
                                    Next
                                    sPurchasePrice = Format(purchaseprice, "#,##0.00")
                                    sPremiumDiscount = Format(faceamount - purchaseprice, "#,##0.00")
                                End If
                            End If
                        End If
                    End If
                    dAccumAmortAmount += dAmortAmount
                    sAmortAmount = Format(dAmortAmount, "#,##0.00")
                    Dim sLineDate As String = ChangeDateToMDY(startDate)
                    Dim sAccruedInterestTotal As String = Format(dAccruedInterestTotal, "#,##0.00")
                    Try
                        ' For graphs, the line's accrued interest and amortization go into the
                        ' bucket for its distance back from sCalcMonth, plus the total in slot 0.
                        ' For a field-6 type of "P", amortization is subtracted. Index or date
                        ' errors are swallowed, so the schedule is unaffected.
                        If bmGraphAccumulateData AndAlso imGraphPeriodInMonths > 1 Then
                            Dim iMonthsBack As Integer = CInt(modCalcTime(modGetDate(sLineDate, True), modGetDate(sCalcMonth, True), 1))
                            If iMonthsBack < imGraphPeriodInMonths Then
                                imGraphMonthlyAmounts(imGraphPeriodInMonths - iMonthsBack) += dAccruedInterest
                                imGraphMonthlyAmounts(0) += dAccruedInterest
                                Select Case UCase(samRecord(6))
                                    Case "P"
                                        imGraphMonthlyAmounts(imGraphPeriodInMonths - iMonthsBack) -= CDbl(sAmortAmount)
                                        imGraphMonthlyAmounts(0) -= CDbl(sAmortAmount)
                                    Case Else
                                        imGraphMonthlyAmounts(imGraphPeriodInMonths - iMonthsBack) += CDbl(sAmortAmount)
                                        imGraphMonthlyAmounts(0) += CDbl(sAmortAmount)
                                End Select
                                If smGraphRowDescriptions(imGraphPeriodInMonths - iMonthsBack) = "" Then
                                    smGraphRowDescriptions(imGraphPeriodInMonths - iMonthsBack) = sLineDate.Substring(6, 4) & "-" & sLineDate.Substring(0, 2) & "-" & modFunGetAlphaMonth(sLineDate)
                                End If
                            End If
                        End If
                    Catch
                    End Try
                    samRecord(42) = sFaceAmount
                    If bFirstNonPeriodAmort Then
                        Try
                            ' On an early line with face left, field 36 becomes field 46 minus the
                            ' adjusted price.
                            If CDbl(samRecord(46)) <> 0 AndAlso faceamount > 0 Then
                                samRecord(36) = Format(CDbl(samRecord(46)) - purchaseprice, "#,##0.00")
                            End If
                        Catch
                        End Try
                    End If
                    ' After an early write-off the pool is used up, so the remaining-amortization
                    ' column shows zero. This does not happen under bmBrivatiaTax or
                    ' bmBondTakeFinalBalanceIfSold.
                    If bFirstNonPeriodAmort AndAlso (Not bmBrivatiaTax And Not bmBondTakeFinalBalanceIfSold) Then
                        AmortizationRemainingAmount = 0.0
                        cbAmortSincePaydown = 0.0
                    End If
                    Dim sRemainingAmort As String = Format(AmortizationRemainingAmount - cbAmortSincePaydown, "#,##0.00")
                    alReturnSchedule.Add(sLineDate & cmChar & sLineInterest & cmChar & sInterestAmount & cmChar & sAmortAmount & cmChar & sPeriodAmortAmount & cmChar & sFaceAmount & cmChar & sPremiumDiscount & cmChar & sPurchasePrice & cmChar & billingdays & cmChar & aryScheduleValues(2) & cmChar & sAccruedInterestTotal & cmChar & dDaysInYearForPeriod & cmChar & sTemp & cmChar & sCostBasisInterest & cmChar & sPaydownDetermineLine & cmChar & sRemainingAmort & cmChar & sRateChangeDetermineLine)
                    ' In single-month mode, the method returns at the requested month. It leaves
                    ' that month's amortization, cumulative amortization, remaining pool and price
                    ' in fields 24, 25, 26 and 29.
                    If Trim(sCalcMonth) <> "" AndAlso modDateYYMM(sCalcMonth) = modDateYYMM(ChangeDateToMDY(startDate)) Then
                        samRecord(24) = sAmortAmount
                        samRecord(25) = Format(dAccumAmortAmount, "#,##0.00")
                        samRecord(26) = sRemainingAmort
                        samRecord(29) = sPurchasePrice
                        Return alReturnSchedule
                    End If

                    ' An early line or a fully repaid face ends the schedule. startDate becomes
                    ' the early date so the check after the loop compares against it.
                    If bFirstNonPeriodAmort Or faceamount = 0 Then
                        startDate = dtTemp
                        Exit For
                    End If
                    startDate = startDate.AddMonths(1)
                Next

                ' If the requested month is at or after the schedule's end, a closing line with
                ' zero face and price is added. Fields 42, 24, 26 and 29 are zeroed and only the
                ' cumulative amortization is kept.
                If Trim(sCalcMonth) <> "" AndAlso modDateYYMM(sCalcMonth) >= modDateYYMM(ChangeDateToMDY(startDate)) Then
                    samRecord(42) = "0.00"
                    samRecord(24) = "0.00"
                    samRecord(25) = Format(dAccumAmortAmount, "#,##0.00")
                    samRecord(26) = "0.00"
                    samRecord(29) = "0.00"
                    If bmUseCostBasis Then
                        samRecord(26) = "0.00"
                    End If
                    alReturnSchedule.Add(sCalcMonth & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(24) & cmChar & "0.00" & cmChar & samRecord(42) & cmChar & samRecord(26) & cmChar & "0.00" & cmChar & "0" & cmChar & "0" & cmChar & Format(dAccruedInterestTotal, "#,##0.00") & cmChar & "0" & cmChar & sTemp & cmChar & "0" & cmChar & sPaydownDetermineLine & cmChar & "0.00" & cmChar & sRateChangeDetermineLine)
                    Return alReturnSchedule
                End If
            Next
        Catch
            ' Any failure, including non-numeric fields or bad date text, discards every line
            ' built so far, and the caller gets an empty list.
            alReturnSchedule = New System.Collections.ArrayList
        End Try

        Return alReturnSchedule
    End Function

End Module
