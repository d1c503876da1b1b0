' Produces, for the bond record held in the shared samRecord array, a month-by-month straight-line
' amortization schedule returned as an ArrayList of cmChar-delimited rows. The function first
' fixes the amortization window, direction and daily amount from record fields and module flags.
' It then builds a table of counted days per month and walks that table, applying any paydowns and
' rate changes found in the ModFASBClients lookup lists and calling the EIR recalculation and
' partial-call accrual helpers as they occur. It reads and rewrites samRecord fields and several
' module-level flags and totals, so the record must be loaded before the call and its updated
' fields read back afterwards.
Partial Module ModFASBConvertibleCostBasis
    ''' <summary>
    ''' With sCalcMonth empty the whole schedule is returned. With sCalcMonth set, the walk stops at
    ''' that month, writes that month's figures into samRecord 24, 25, 26 and 29, and returns the
    ''' rows built so far. A month before the start yields a single zero row. sEarly is a freeze
    ''' (early redemption) date that cuts the schedule short. Any exception inside the main Try
    ''' yields an empty list.
    ''' </summary>
    Friend Function modfunFASBConvertibleBondPaymentStreamCostBasisSL1976(ByVal bBumpYIELD As Boolean, ByVal sCalcMonth As String, ByVal sEarly As String) As ArrayList
        Dim dtFreezeEIRDate As Date

        ' These module-level outputs are reset on every call so that a payoff date or error text
        ' from a previous record cannot carry into this one; the paydown code below sets them
        ' again when needed.
        smVALREREL72BondWasPaidOffDate = ""
        smRecalculatingCostBasisEIRerrormessage = ""
        bmKillConvertibleDateMessageOnSchedule = False

        Dim sPayDownLine2 As String = ""
        Dim sPayDownLine3 As String = ""

        ' Field 42 carries the running par balance shown to callers. It is seeded with the
        ' original par and rewritten after every paydown and every emitted row.
        samRecord(42) = samRecord(2)

        Try
            ' A non-zero field 46 clears field 36 here, and field 36 is rebuilt later for a
            ' partial call as field 46 minus par or book value. A non-numeric field 46 is
            ' swallowed by the Catch and field 36 is left alone.
            If CDbl(samRecord(46)) <> 0 Then samRecord(36) = "0.00"
        Catch
        End Try

        ' sAmortizationDate is the first date from which interest accrual is reported. While
        ' bmCalculatingBondInterestAccrual is set, it comes from the text before the first smdot
        ' in field 13, but it is pulled back up to the record start (field 3) when it compares
        ' earlier under modDateYYYY.
        Dim sAmortizationDate As String = samRecord(3)
        If bmCalculatingBondInterestAccrual = True Then
            sAmortizationDate = Split(samRecord(13), smdot, -1, CompareMethod.Text)(0)
            If modDateYYYY(sAmortizationDate) < modDateYYYY(samRecord(3)) Then
                sAmortizationDate = samRecord(3)
            End If
        End If

        bBumpYIELD = False

        Dim aAmortLine As New ArrayList
        ' dtAmortDate is the month currently being emitted, starting at field 3. dtCallDate is the
        ' end of amortization, taken from field 22 unless a sale date in field 43 replaces it
        ' below.
        Dim dtAmortDate As Date = modGetDate(samRecord(3), True)
        Dim dtCallDate As Date = modGetDate(samRecord(22), True)
        Dim dblPAR As Double = samRecord(2)

        ' dblBALANCETOPAY is the amount still to be amortized and shrinks at each paydown. The
        ' untouched copy in dblBALANCETOPAYmain is the ceiling for cumulative amortization checked
        ' near the end of each month.
        Dim dblBALANCETOPAY As Double = samRecord(8)
        Dim dblBALANCETOPAYmain As Double = dblBALANCETOPAY

        ' dblStatedAvg is the running book value. It starts from field 29, moves by each month's
        ' amortization, and is reset pro rata at paydowns; the last-month true-ups steer it to
        ' par.
        Dim dblStatedAvg As Double = samRecord(29)

        Dim dblAmortAccumTotal As Double = 0
        Dim dblDailyAmort As Double = 0
        Dim dblTotalDays As Double = 0
        Dim dblMonthAmort As Double = 0
        Dim iLineCount As Integer = 0
        Dim sSaleDate As String = ""
        ' The caller's early date is kept here because sEarly itself may be cleared just below
        ' when the sale date takes precedence.
        Dim sStartSaleDate As String = sEarly

        ' Counter for the sale month: 0 before it, set to 1 in the month matching sSaleDate, then
        ' incremented every later month. Any value above 0 zeroes the coupon, EIR rate and daily
        ' amount; a value above 1 also zeroes stated interest.
        Dim iIETAmortAlreadyDone As Integer = 0
        ' An early date on or after the sale date in field 43 is dropped so that the sale date
        ' governs where amortization ends.
        If Trim(sEarly) <> "" Then
            If Trim(samRecord(43)) <> "" Then
                If modDateYYYY(sEarly) >= modDateYYYY(samRecord(43)) Then sEarly = ""
            End If
        End If
        Dim dblEVENT32ADJUSTMENT As Double = 0
        ' Field 43 holds a sale or early-redeem date. When
        ' ModFASB.bmACalledCallableBondRequiresASaleDate is set and no EIR recalculation is
        ' running, the date becomes sSaleDate, marking the month after which amortization stops.
        ' Otherwise the amortization end date itself is moved to field 43.
        If Trim(samRecord(43)) <> "" Then
            'eliminate oct 2021 changes to out tax early redeen dates.
            If ModFASB.bmACalledCallableBondRequiresASaleDate = True And bmRecalculatingCostBasisEIR = False Then
                ' The sale date is used when there is no early date or the early date is not
                ' before it. Characters 3–4 are the day in the MM/DD/YYYY layout produced by
                ' ChangeDateToMDY. A sale on day 01 is moved back one month, using the same unit 1
                ' that steps the month table, so the sale falls in the last month that actually
                ' has days.
                If sStartSaleDate = "" Or modDateYYYY(sStartSaleDate) >= modDateYYYY(samRecord(43)) Then
                    sSaleDate = samRecord(43)
                    If sSaleDate.Substring(3, 2) = "01" Then
                        sSaleDate = ChangeDateToMDY(modAddTime(modGetDate(sSaleDate, True), -1, 1))
                    End If
                End If
                ' In this path sEarly gets back the caller's value even if it was cleared above,
                ' so the freeze handling below still sees it.
                sEarly = sStartSaleDate
                ' When field 44 is not 100 and the early date matches the sale date, both markers
                ' are dropped. The amortization end moves to the sale date instead, so
                ' amortization runs all the way to that date.
                If CDbl(samRecord(44)) <> 100 Then
                    If modDateYYYY(samRecord(43)) = modDateYYYY(sEarly) Then
                        sSaleDate = ""
                        sEarly = ""
                        'ioct2021  - push EIR amort to this date!
                        dtCallDate = modGetDate(samRecord(43), True)
                    End If
                End If
            Else
                dtCallDate = modGetDate(samRecord(43), True)
            End If

            ' Only under cost basis, the adjustment is par times field 44 percent minus par. For
            ' example, par 10,000 and field 44 of 98 give 9,800 − 10,000 = −200. It shifts the
            ' amount amortized and the target that book value is trued up to.
            If bmUseCostBasis = True Then
                If CDbl(samRecord(44)) <> 100 Then
                    dblEVENT32ADJUSTMENT = (dblPAR * CDbl(samRecord(44)) / 100) - dblPAR
                End If
            End If
        End If

        ' Field 1 is overwritten with field 40, and that value becomes the coupon rate in percent
        ' used for every day's coupon interest until a coupon or rate change replaces it.
        samRecord(1) = samRecord(40)
        Dim dblSTATEDYIELD2 As Double = samRecord(1)

        ' Field 37 is the date on which the coupon switches to the field 38 rate. It is cleared
        ' when recalculating the EIR or when a rate change on or before it is found.
        Dim sConvertibleAmortizationEIRdate As String = Trim(samRecord(37))
        Dim dblORIGINAL_EIR_TOUSETOCOMPARE As Double = 0
        Dim dblINTERESTACCRUALAccumTotal As Double = 0
        ' The freeze date is parsed once. An unparseable value disables the partial-call handling
        ' and blanks the freeze column written to every row, rather than failing the whole
        ' schedule.
        Dim sFreezeEiRdate As String = Trim(sEarly)
        Dim bFreezeEiRdateGood As Boolean = False
        If Trim(sFreezeEiRdate) <> "" Then
            Try
                dtFreezeEIRDate = modGetDate(sFreezeEiRdate, True)
                bFreezeEiRdateGood = True
            Catch
                bFreezeEiRdateGood = False
                sFreezeEiRdate = ""
            End Try
        End If

        ' Field 16 takes the value of field 34 and is the EIR used for EIR interest. When it is
        ' zero or unparseable, the stated coupon rate stands in, so EIR and stated interest then
        ' match.
        samRecord(16) = samRecord(34)
        Try
            dblORIGINAL_EIR_TOUSETOCOMPARE = samRecord(16)
        Catch
            dblORIGINAL_EIR_TOUSETOCOMPARE = 0
        End Try
        If dblORIGINAL_EIR_TOUSETOCOMPARE = 0 Then
            dblORIGINAL_EIR_TOUSETOCOMPARE = dblSTATEDYIELD2
        End If
        ' A calculation month before the record's start gets no amortization. The month figures
        ' are zeroed, field 26 takes the field 8 balance, and one placeholder row is returned with
        ' the same 19 columns as the main rows.
        If Trim(sCalcMonth) <> "" Then
            If modDateYYMM(sCalcMonth) < modDateYYMM(samRecord(3)) Then
                samRecord(24) = "0.00"
                samRecord(25) = "0.00"
                If samRecord(26) <> samRecord(8) Then
                    Dim sTest As String = samRecord(26) & "  |  " & samRecord(8)
                End If
                samRecord(26) = samRecord(8)

                aAmortLine.Add(sCalcMonth & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(2) & cmChar & samRecord(26) & cmChar & samRecord(29) & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & cmChar & "0" & cmChar & sPayDownLine2 & cmChar & cmChar & sPayDownLine3 & cmChar & "0.00" & cmChar & "0.00")
                modfunFASBConvertibleBondPaymentStreamCostBasisSL1976 = aAmortLine
                Exit Function
            End If
        End If

        Dim dblINTERESTACCRUAL As Double = 0
        Dim dblInterestAccrualCarried As Double = 0
        Dim i As Integer = 0

        Try
            ' This loop body runs exactly once; leaving early is done with Return statements.
            For i = 1 To 1
                Dim dblDaysAccum As Double = 0
                ' Field 21 selects the day-count basis. 360 gives 30-day months. 365 uses actual
                ' month lengths but always treats February as 28 days. 366 and 361 are adjusted
                ' per month below.
                Dim iDaysPerYear As Integer = samRecord(21)
                ' bAddOneDayToLastCalc sets the direction. True means book value rises toward par
                ' (amortization added); false means it falls toward par (amortization subtracted).
                ' Under smUSCchoice "40" it also redefines the balance as book minus par, or par
                ' minus book when field 6 is "D".
                Dim bAddOneDayToLastCalc As Boolean = True

                Select Case ModDocVALREREL.smUSCchoice
                    Case "40"
                        If samRecord(6) <> "D" Then
                            bAddOneDayToLastCalc = False
                            dblBALANCETOPAY = dblStatedAvg - dblPAR
                        Else
                            dblBALANCETOPAY = dblPAR - dblStatedAvg
                        End If
                    Case Else
                        ' Outside choice "40", the direction turns downward when field 5 exceeds
                        ' field 4; both are compared as numbers.
                        If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then bAddOneDayToLastCalc = False
                End Select

                Dim dblMonthsPerCoupon As Double = 1

                Dim aDaysInMonth As New ArrayList

                ' Months from start to end by modCalcTime unit 1, plus one so that both the start
                ' month and the end month get a row.
                Dim lTotalMonthsSinceOriginalDate As Long = modCalcTime(dtAmortDate, dtCallDate, 1)

                lTotalMonthsSinceOriginalDate = lTotalMonthsSinceOriginalDate + 1
                ' The end date's day limits the last month and the start date's day limits the
                ' first, giving partial first and last months.
                Dim iDueDateDayHolder As Integer = dtCallDate.Day
                Dim iPaymentDay As Integer = dtAmortDate.Day
                Dim dtWorkDate As Date = dtAmortDate
                For k As Integer = 1 To lTotalMonthsSinceOriginalDate
                    Dim iDim As Integer = 30
                    Dim dDim As Double = 30
                    ' Only non-360 bases use real month lengths; on a 360 basis every month stays
                    ' at 30 days.
                    If iDaysPerYear <> 360 Then
                        dtWorkDate = modAddTime(dtAmortDate, k - 1, 1)
                        iDim = Date.DaysInMonth(dtWorkDate.Year, dtWorkDate.Month)
                        If iDaysPerYear = 365 Then
                            If dtWorkDate.Month = 2 Then
                                iDim = 28
                            End If
                        End If
                        dDim = iDim
                    End If
                    ' Per-month year divisor. 361 divides by 360 while months keep actual lengths.
                    ' 366 divides by 366 in years divisible by 4 and by 365 otherwise. For
                    ' example, a 31-day month at 5% on par 10,000 in such a year accrues 10,000 ×
                    ' 0.05 × 31 / 366.
                    Dim iDaysInYear As Double = iDaysPerYear
                    If iDaysInYear = 366 Or iDaysInYear = 361 Then
                        If iDaysInYear = 361 Then
                            iDaysInYear = 360
                        Else
                            Dim dblYear As Double = dtWorkDate.Year
                            If dblYear = 2000 Or dblYear Mod 4 = 0 Then
                                iDaysInYear = 366
                            Else
                                iDaysInYear = 365
                            End If
                        End If
                    End If
                    ' The first month counts from the start day to month end inclusive. For
                    ' example, a 31-day month starting on day 10 gives 31 + 1 − 10 = 22 days. On a
                    ' 360 basis, a start on day 31 gets an extra day so the month still counts one
                    ' day (30 + 2 − 31 = 1).
                    If k = 1 Then
                        'on 30 day convention last month of Feb is missing 2 days so add them.
                        Dim iFirstMonthAdustmentDays As Integer = 1
                        If iDaysPerYear = 360 Then
                            If iPaymentDay > iDim Then
                                If iDim < 30 Then
                                    iFirstMonthAdustmentDays = iFirstMonthAdustmentDays + (30 - iDim)
                                Else
                                    iFirstMonthAdustmentDays = iFirstMonthAdustmentDays + 1
                                End If
                            End If
                        End If
                        iDim = iDim + iFirstMonthAdustmentDays - iPaymentDay
                    End If
                    ' The last month counts days up to but not including the end day, with that
                    ' day capped at the month length. When start and end share one month, the
                    ' count is the end day minus the start day; for example, day 10 to day 25
                    ' gives 15.
                    If k = CInt(lTotalMonthsSinceOriginalDate) Then
                        If k = 1 Then
                            If iDueDateDayHolder > CInt(dDim) Then iDueDateDayHolder = CInt(dDim)
                            iDueDateDayHolder = iDueDateDayHolder - iPaymentDay
                            iDueDateDayHolder = iDueDateDayHolder + 1
                        Else
                            If iDim < iDueDateDayHolder Then iDueDateDayHolder = iDim
                        End If
                        iDim = iDueDateDayHolder - 1
                    End If

                    ' Months that come out at zero or fewer days get no row, so the table can be
                    ' shorter than the month count. Each row is "counted days | year divisor |
                    ' month length", and the running sum becomes the total-days denominator.
                    If iDim > 0 Then
                        dblDaysAccum = dblDaysAccum + iDim
                        dblTotalDays = dblDaysAccum
                        aDaysInMonth.Add(Format(iDim, "#0") & cmChar & Format(iDaysInYear, "#0") & cmChar & Format(dDim, "#0"))
                    End If

                Next k

                ' iLineCount is the row index whose month absorbs any rounding left in the
                ' amortization amount; a sale date below can move it.
                iLineCount = aDaysInMonth.Count - 1
                ' The amount to amortize is the balance adjusted by the field 44 adjustment, with
                ' the sign set by direction. For example, with balance 500 and adjustment −200, an
                ' upward schedule amortizes 300 and a downward one 700.
                Dim dblPAMCompDenominatorAmount As Double = dblBALANCETOPAY

                Try
                    If bAddOneDayToLastCalc = True Then
                        If dblEVENT32ADJUSTMENT > 0 Then
                            dblPAMCompDenominatorAmount += dblEVENT32ADJUSTMENT
                        Else
                            dblPAMCompDenominatorAmount = dblBALANCETOPAY - Math.Abs(dblEVENT32ADJUSTMENT)
                        End If
                    Else
                        If dblEVENT32ADJUSTMENT > 0 Then
                            dblPAMCompDenominatorAmount = dblBALANCETOPAY - Math.Abs(dblEVENT32ADJUSTMENT)
                        Else
                            dblPAMCompDenominatorAmount += dblEVENT32ADJUSTMENT * -1
                        End If
                    End If

                    ' With a sale date, the denominator is recomputed by pfunCalculateADenominator
                    ' from start to sale. The residual row becomes the months elapsed minus one,
                    ' plus one more when the sale is not on day 01. The daily amount is then
                    ' amount over days; for example, 300 over 600 days is 0.50 a day.
                    If dblPAMCompDenominatorAmount <> 0 And dblTotalDays <> 0 Then
                        If samRecord(43) <> "" Then
                            'this is a sale.  Calc to Sale date.
                            dblTotalDays = pfunCalculateADenominator(samRecord(3), samRecord(43), iDaysPerYear)
                            Dim lDays As Long = modCalcTime(dtAmortDate, modGetDate(samRecord(43), True), 1)
                            If lDays > 0 Then
                                lDays = lDays - 1
                            End If
                            iLineCount = lDays
                            If samRecord(43).Substring(3, 2) <> "01" Then
                                iLineCount = iLineCount + 1
                            End If
                        End If
                        dblDailyAmort = dblPAMCompDenominatorAmount / dblTotalDays
                    End If

                    ' Made positive because each month's absolute amortization is subtracted from
                    ' it, leaving the remainder that the last row absorbs.
                    If dblPAMCompDenominatorAmount < 0 Then dblPAMCompDenominatorAmount = dblPAMCompDenominatorAmount * -1
                Catch ex As Exception
                    ' Any failure here leaves the daily amount at zero; rows are still produced,
                    ' but with no straight-line amortization.
                    dblDailyAmort = 0
                End Try

                Dim dblTotalDiscountAmortChange As Double = 0
                Dim dblCouponInterestTotal As Double = 0
                Dim dblEIRInterestTotal As Double = 0
                ' dtBreakDown steps one month per row from the start, and its MM/DD/YYYY text keys
                ' the paydown and rate-change lookups and the coupon-change and accrual
                ' comparisons.
                Dim dtBreakDown As Date = dtAmortDate
                ' Field 39 is the pass-through coupon used for stated interest when a field 37
                ' change date exists. It is zeroed after the sale month and replaced at a rate
                ' change.
                Dim dblValueArrayEVENT6PassThroughCoupon As Double = samRecord(39)
                Dim bGo As Boolean = True
                ' Message text passed to the EIR recalculation. Every rate change found appends
                ' its date and new rate, and the text is cleared only after a successful
                ' recalculation.
                Dim sRateDateMessage As String = samRecord(30) & " as of "
                For m As Integer = 0 To aDaysInMonth.Count - 1

                    dblMonthAmort = 0

                    ' Every month after the sale month carries no coupon rate, no EIR rate and no
                    ' straight-line amount, so only true-ups can move book value.
                    If iIETAmortAlreadyDone > 0 Then
                        iIETAmortAlreadyDone = iIETAmortAlreadyDone + 1
                        dblValueArrayEVENT6PassThroughCoupon = 0
                        dblORIGINAL_EIR_TOUSETOCOMPARE = dblValueArrayEVENT6PassThroughCoupon
                        dblDailyAmort = 0
                    End If

                    ' The month matching the sale date is flagged, which also triggers the final
                    ' true-up for that month in the no-event path.
                    If sSaleDate <> "" Then
                        If modDateYYMM(sSaleDate) = modDateYYMM(ChangeDateToMDY(dtAmortDate)) Then
                            iIETAmortAlreadyDone = 1
                        End If
                    End If

                    Dim dblNewIETPassThroughRate As Double = 0
                    Dim bThereIsARateChange As Boolean = False
                    Dim sRateRecHas_rate_month_balThatShouldBe As String() = Nothing
                    Dim dblRateChangeDay As Double = 0
                    Dim sRateRecHas_rate_date As String = ""
                    Dim bEVENT43THERE As Boolean = False
                    Dim asDaysLine As String() = Split(CStr(aDaysInMonth(m)), cmChar, -1, CompareMethod.Text)
                    Dim dblDaysThisMonth As Double = asDaysLine(0)
                    Dim dblDaysInYear As Double = asDaysLine(1)
                    Dim bThereIsAPartialCall As Boolean = False

                    ' In the freeze month the days are cut at the freeze date: in the first row to
                    ' the freeze day minus the start day, in later rows to the freeze day minus
                    ' one (for example, day 16 gives 15). The month loop ends after this row. It
                    ' is skipped when no sale date is required and the freeze date falls after the
                    ' sale date.
                    If bFreezeEiRdateGood = True Then
                        If modDateYYMM(ChangeDateToMDY(dtAmortDate)) = modDateYYMM(ChangeDateToMDY(dtFreezeEIRDate)) Then
                            Dim bProceed As Boolean = True
                            Try
                                If ModFASB.bmACalledCallableBondRequiresASaleDate = False Then
                                    If samRecord(43) <> "" Then
                                        If modDateYYYY(ChangeDateToMDY(dtFreezeEIRDate)) > modDateYYYY(samRecord(43)) Then
                                            bProceed = False
                                        End If
                                    End If
                                End If
                            Catch
                            End Try
                            If bProceed = True Then
                                bThereIsAPartialCall = True
                                If dblDaysThisMonth > 0 Then
                                    Dim dblImportDay As Double = dtFreezeEIRDate.Day
                                    If m = 0 Then
                                        dblDaysThisMonth = dblImportDay - dtAmortDate.Day
                                    Else
                                        dblImportDay = dblImportDay - 1
                                        If dblDaysThisMonth > dblImportDay Then
                                            dblDaysThisMonth = dblImportDay
                                        End If
                                    End If
                                    If dblDaysThisMonth < 0 Then dblDaysThisMonth = 0
                                End If
                            End If
                        End If
                    End If

                    ' The month's days are split around a field 37 coupon change; with no change
                    ' in this month, every day stays on the "before" side. The original count is
                    ' kept for the paydown step after the daily loop.
                    Dim dblDaysBeforeCouponChange As Double = dblDaysThisMonth
                    Dim dblDaysThisMonthOrig As Double = dblDaysThisMonth
                    Dim dblDaysAfterCouponChange As Double = 0
                    Dim dblValueArrayEVENT38NewPassThroughCoupon As Double = dblSTATEDYIELD2
                    ' The first row uses the start date as is; each later row advances the
                    ' breakdown date by one month.
                    If m > 0 Then
                        dtBreakDown = modAddTime(dtBreakDown, 1, 1)
                    End If
                    Dim sBreakDownDate As String = ChangeDateToMDY(dtBreakDown)
                    Dim bThereIsAPaydown As Boolean = False
                    Dim dblCouponChangeDay As Double = 0
                    ' While recalculating the EIR, the field 37 coupon change is ignored for every
                    ' remaining month, because the variable stays cleared.
                    If bmRecalculatingCostBasisEIR = True Then
                        sConvertibleAmortizationEIRdate = ""
                    End If
                    Dim bCouponChangeThisMonth As Boolean = False
                    ' A field 37 change in this month records its day. When the freeze month is at
                    ' or before the change month, the month takes the day-by-day path instead of a
                    ' split, so the partial call is handled with its daily figures.
                    If Trim(sConvertibleAmortizationEIRdate) <> "" Then
                        If modDateYYMM(sBreakDownDate) = modDateYYMM(sConvertibleAmortizationEIRdate) Then
                            dblCouponChangeDay = CDbl(sConvertibleAmortizationEIRdate.Substring(3, 2))
                            bCouponChangeThisMonth = True
                            If bThereIsAPartialCall = True Then
                                If modDateYYMM(sConvertibleAmortizationEIRdate) >= modDateYYMM(ChangeDateToMDY(dtFreezeEIRDate)) Then
                                    bCouponChangeThisMonth = False
                                    bThereIsAPaydown = True
                                End If
                            End If
                        End If
                    End If
                    sPayDownLine2 = ""
                    sPayDownLine3 = ""
                    Dim dblCouponInterest As Double = 0
                    Dim dblEIRInterest As Double = 0
                    Dim dblStatedInterest As Double = 0
                    Dim sCouponInterest As String = "0.00"
                    Dim sEIRInterest As String = "0.00"
                    Dim sStatedInterest As String = "0.00"
                    Dim bForceLine As Boolean = False
                    dblINTERESTACCRUAL = 0

                    ' In the OID first-amortization month, the amortization for days before the
                    ' first amortization day is computed and later taken off this row. For
                    ' example, a start on day 5, first day 12 and 0.50 a day give 7 × 0.50 = 3.50.
                    ' The month string is cleared so this happens only once, and errors clear both
                    ' values.
                    If ModFASB.smOIDFirstAmortizationMonth <> "" Then
                        If modDateYYMM(sBreakDownDate) = modDateYYMM(ModFASB.smOIDFirstAmortizationMonth) Then
                            Try
                                Dim dblFirstAmortDay As Double = CDbl(ModFASB.smOIDFirstAmortizationMonth.Substring(3, 2))
                                If dblFirstAmortDay > 1 Then
                                    If modDateYYMM(samRecord(3)) = modDateYYMM(ModFASB.smOIDFirstAmortizationMonth) Then
                                        Dim dblStartDay As Double = CDbl(samRecord(3).Substring(3, 2))
                                        If dblStartDay < dblFirstAmortDay Then
                                            dblFirstAmortDay -= dblStartDay
                                        Else
                                            dblFirstAmortDay = 0
                                        End If
                                    Else
                                        dblFirstAmortDay -= 1
                                    End If
                                    If dblFirstAmortDay > 0 Then
                                        ModFASB.dmOIDFirstMonthReductionAmount = CDbl(Format(dblDailyAmort * dblFirstAmortDay, "#,##0.00"))
                                    End If
                                    ModFASB.smOIDFirstAmortizationMonth = ""
                                End If
                            Catch
                                ModFASB.smOIDFirstAmortizationMonth = ""
                                ModFASB.dmOIDFirstMonthReductionAmount = 0
                            Finally
                                dblCouponInterest = 0
                                dblEIRInterest = 0
                            End Try
                        End If
                    End If

                    Dim dblPartialPayAmountToReduceParBy As Double = 0
                    Dim dblPaydownDay As Double = 0
                    Dim dblGainAccum As Double = 0
                    Dim sPayDown_Amount_Month_balThatShouldBe As String() = Nothing
                    Dim sPaydownDate As String = ""
                    Dim dblpaydownCHUNK As Double = 0
                    Dim dblPayDownInterestAccrual As Double = 0
                    ' Paydowns are looked up only in a normal run. The key is field 30 with "*"
                    ' characters removed, then smdot, then the year and month of the breakdown
                    ' date. The matching entry splits on smdot into description, date, amount, and
                    ' optionally a chunk and an interest accrual for the partial-call helper.
                    If bmOnlyCalculatingInterestOnPartialCall = False Then
                        If bmRecalculatingCostBasisEIR = False Then
                            If ModFASBClients.alFASBLoanPaydownNumbers.Count > 0 Then
                                Try
                                    Dim sNewKEY As String = samRecord(30)
                                    If sNewKEY.Substring(Len(sNewKEY) - 1, 1) = "*" Then
                                        sNewKEY = sNewKEY.Replace(sNewKEY.Substring(Len(sNewKEY) - 1, 1), "")
                                    End If
                                    sNewKEY = sNewKEY & smdot & sBreakDownDate.Substring(6, 4) & sBreakDownDate.Substring(0, 2)
                                    Dim x As Integer = ModFASBClients.alFASBLoanPaydownNumbers.IndexOf(sNewKEY)
                                    If x >= 0 Then
                                        sPayDown_Amount_Month_balThatShouldBe = Split(CStr(ModFASBClients.alFASBLoanPaydownAmounts(x)), smdot, -1, CompareMethod.Text)
                                        dblPartialPayAmountToReduceParBy = sPayDown_Amount_Month_balThatShouldBe(2)
                                        If dblPartialPayAmountToReduceParBy <> 0 Then
                                            bThereIsAPaydown = True
                                            dblPaydownDay = sPayDown_Amount_Month_balThatShouldBe(1).Substring(3, 2)
                                            ' Formatted paydown date kept for the paydown detail
                                            ' text.
                                            sPaydownDate = ShowAnyDate(sPayDown_Amount_Month_balThatShouldBe(1))
                                            ' The paydown is applied when the daily loop reaches
                                            ' day 1. A first row starting later than day 01 never
                                            ' reaches it inside the loop, so that paydown is
                                            ' applied by the block after the loop instead.
                                            dblPaydownDay = 1
                                            Try
                                                If UBound(sPayDown_Amount_Month_balThatShouldBe) > 2 Then
                                                    dblpaydownCHUNK = sPayDown_Amount_Month_balThatShouldBe(3)
                                                    dblPayDownInterestAccrual = sPayDown_Amount_Month_balThatShouldBe(4)
                                                End If
                                            Catch ex As Exception
                                                dblpaydownCHUNK = 0
                                                dblPayDownInterestAccrual = 0
                                            End Try
                                        End If
                                    End If
                                Catch
                                    dblGainAccum = 0
                                    dblPartialPayAmountToReduceParBy = 0
                                    dblPaydownDay = 0
                                End Try
                            End If
                        End If
                    End If

                    ' Rate changes are looked up with the same key form and only when
                    ' ModFASBClients.bmCostBasisRateChangeOkay is set. Each entry splits on smdot
                    ' into description, date and new rate. A rate change dated on or before the
                    ' field 37 date cancels that coupon change, and in full-schedule mode also
                    ' hides its note on the schedule.
                    If bmRecalculatingCostBasisEIR = False Then
                        If ModFASBClients.bmCostBasisRateChangeOkay = True Then
                            If ModFASBClients.alFASBLoanRateChangeNumbers.Count > 0 Then
                                Try
                                    Dim sNewKEY As String = samRecord(30)
                                    If sNewKEY.Substring(Len(sNewKEY) - 1, 1) = "*" Then
                                        sNewKEY = sNewKEY.Replace(sNewKEY.Substring(Len(sNewKEY) - 1, 1), "")
                                    End If

                                    sNewKEY = sNewKEY & smdot & sBreakDownDate.Substring(6, 4) & sBreakDownDate.Substring(0, 2)
                                    Dim x As Integer = ModFASBClients.alFASBLoanRateChangeNumbers.IndexOf(sNewKEY)
                                    If x >= 0 Then
                                        sRateRecHas_rate_month_balThatShouldBe = Split(CStr(ModFASBClients.alFASBLoanRateChangeRates(x)), smdot, -1, CompareMethod.Text)
                                        dblNewIETPassThroughRate = sRateRecHas_rate_month_balThatShouldBe(2)
                                        bThereIsARateChange = True
                                        dblRateChangeDay = sRateRecHas_rate_month_balThatShouldBe(1).Substring(3, 2)
                                        sRateRecHas_rate_date = sRateRecHas_rate_month_balThatShouldBe(1)
                                        sRateDateMessage = sRateDateMessage & " " & ShowAnyDate(sRateRecHas_rate_date) & ", new rate of " & sRateRecHas_rate_month_balThatShouldBe(2)
                                        If sConvertibleAmortizationEIRdate <> "" Then
                                            If modDateYYYY(sRateRecHas_rate_date) <= modDateYYYY(sConvertibleAmortizationEIRdate) Then
                                                sConvertibleAmortizationEIRdate = ""
                                                If sCalcMonth = "" Then
                                                    'kill the message note above - datepast the threhold.
                                                    bmKillConvertibleDateMessageOnSchedule = True
                                                End If
                                            End If
                                        End If
                                    End If
                                Catch
                                    dblNewIETPassThroughRate = 0
                                    bThereIsARateChange = False
                                    dblRateChangeDay = 0
                                    sRateRecHas_rate_date = ""
                                End Try
                            End If
                        End If
                    End If

                    ' In the split path, a coupon change on day d of a month with n counted days
                    ' puts n + 1 − d days after the change; for example, 31 days with d = 10 gives
                    ' 22 after and 9 before. A change on day 1 puts every day after. This is
                    ' skipped once a rate change has been applied, since bGo is then false.
                    If bCouponChangeThisMonth = True And bGo = True Then
                        bEVENT43THERE = True
                        dblValueArrayEVENT38NewPassThroughCoupon = samRecord(38)
                        samRecord(1) = samRecord(38)

                        Dim dblCouponChangeDayNumber As Double = CDbl(sConvertibleAmortizationEIRdate.Substring(3, 2))
                        If dblCouponChangeDayNumber > 1 Then
                            dblDaysAfterCouponChange = dblDaysBeforeCouponChange + 1 - dblCouponChangeDayNumber
                            dblDaysBeforeCouponChange = dblDaysBeforeCouponChange - dblDaysAfterCouponChange
                        Else
                            dblDaysAfterCouponChange = dblDaysBeforeCouponChange
                            dblDaysBeforeCouponChange = 0
                        End If
                    End If

                    dblTotalDiscountAmortChange = 0
                    ' Paydown or rate-change months are walked one day at a time so that par,
                    ' rate, book value and EIR can change mid-month. The first row runs from the
                    ' start day to the month length, or for a partial call to the start day plus
                    ' the counted days minus one. Other rows run from day 1 to the counted days.
                    If bThereIsAPaydown = True Or bThereIsARateChange = True Then
                        Dim dblEVENT32ADJUSTMENTTurner As Double = 0
                        Dim iIETpaydownAmortCycle As Integer
                        Dim iFirstDay As Integer = 1
                        Dim iLastDay As Integer = CInt(dblDaysThisMonth)
                        If m = 0 Then
                            iFirstDay = CInt(samRecord(3).Substring(3, 2))
                            If bThereIsAPartialCall = False Then
                                iLastDay = CInt(asDaysLine(2))
                            Else
                                Try
                                    iLastDay = iFirstDay + iLastDay - 1
                                    ' In a freeze month, a paydown on or after the freeze day is
                                    ' dropped because the bond is already out by then.
                                    If dtFreezeEIRDate.Day <= dblPaydownDay Then
                                        dblPartialPayAmountToReduceParBy = 0
                                    End If
                                Catch
                                End Try
                            End If
                        Else
                            If bThereIsAPartialCall = True Then
                                Try
                                    If dtFreezeEIRDate.Day <= dblPaydownDay Then
                                        dblPartialPayAmountToReduceParBy = 0
                                    End If
                                Catch
                                End Try
                            End If
                        End If
                        ' Reset so it counts the days actually walked, which is the value written
                        ' to the row.
                        dblDaysThisMonth = 0
                        ' Book value carried through the daily loop. EIR interest accrues on it
                        ' each day, and a paydown first brings it forward by the amortization
                        ' accumulated so far this month.
                        Dim dblMinusBalAccrul As Double = dblStatedAvg
                        For iIETpaydownAmortCycle = iFirstDay To iLastDay

                            dblDaysThisMonth = dblDaysThisMonth + 1
                            ' The field 38 coupon takes over from the change day onward, unless a
                            ' rate change has already set the rate.
                            If iIETpaydownAmortCycle = CInt(dblCouponChangeDay) Then
                                If bGo = True Then
                                    dblValueArrayEVENT38NewPassThroughCoupon = samRecord(38)
                                    samRecord(1) = samRecord(38)
                                    dblSTATEDYIELD2 = dblValueArrayEVENT38NewPassThroughCoupon
                                End If
                            End If

                            If iIETpaydownAmortCycle = CInt(dblPaydownDay) Then
                                If dblPartialPayAmountToReduceParBy > 0 Then
                                    Try
                                        ' The book value is brought up to date, up or down
                                        ' according to direction, before the gain on the paid-down
                                        ' portion is measured.
                                        If bAddOneDayToLastCalc = True Then
                                            dblMinusBalAccrul = dblMinusBalAccrul + dblMonthAmort
                                        Else
                                            dblMinusBalAccrul = dblMinusBalAccrul - dblMonthAmort
                                        End If

                                        Dim dblGainPayDown As Double = 0

                                        Dim bHolderForAmortiziationFlipFlop As Boolean = True
                                        If CDbl(samRecord(44)) < 100 Then
                                            bHolderForAmortiziationFlipFlop = False
                                        End If
                                        ' The gain is the gap between book value and par, measured
                                        ' book minus par on a downward schedule and par minus book
                                        ' on an upward one, whichever side of par the book value
                                        ' sits.
                                        If bAddOneDayToLastCalc = False Then
                                            If dblMinusBalAccrul >= dblPAR Then
                                                If bHolderForAmortiziationFlipFlop = True Then
                                                    dblGainPayDown = dblMinusBalAccrul - dblPAR
                                                Else
                                                    dblGainPayDown = dblMinusBalAccrul - dblPAR
                                                End If
                                            Else
                                                dblGainPayDown = dblMinusBalAccrul - dblPAR
                                            End If
                                        Else
                                            If dblMinusBalAccrul <= dblPAR Then
                                                If bHolderForAmortiziationFlipFlop = True Then
                                                    dblGainPayDown = dblPAR - dblMinusBalAccrul
                                                Else
                                                    dblGainPayDown = dblPAR - dblMinusBalAccrul
                                                End If
                                            Else
                                                dblGainPayDown = dblPAR - dblMinusBalAccrul
                                            End If
                                        End If
                                        ' The amount paid down can never exceed the remaining par.
                                        Dim dblPayDownParReduce As Double = dblPartialPayAmountToReduceParBy
                                        If dblPayDownParReduce > dblPAR Then dblPayDownParReduce = dblPAR
                                        dblGainAccum = 0

                                        ' Gain and book-value display texts for the paydown
                                        ' detail; both stay blank when the paydown is on day 1.
                                        Dim sGainAccumType As String = Format(Math.Abs(dblGainPayDown * 1), "#,##0.00")
                                        Dim sGain2 As String = Format(dblMinusBalAccrul, "#,##0.00")
                                        If iIETpaydownAmortCycle = 1 Then
                                            sGainAccumType = ""
                                            sGain2 = ""
                                        End If

                                        ' The gain is taken pro rata and rounded to cents. For
                                        ' example, par 10,000, a paydown of 2,500 and a gap of 400
                                        ' give 2,500 / 10,000 × 400 = 100.
                                        If dblGainPayDown <> 0 Then
                                            dblGainAccum = dblPayDownParReduce / dblPAR * dblGainPayDown
                                            dblGainAccum = Format(dblGainAccum, "#,##0.00")
                                        End If
                                        Dim sDiscountAccum As String
                                        ' The daily amount shrinks by the paid fraction, so later
                                        ' days amortize only the remaining par. For example, 0.50
                                        ' with 25% paid becomes 0.375.
                                        Try
                                            Dim dblDailyAmortTurner As Double = dblPayDownParReduce / dblPAR * dblDailyAmort
                                            dblDailyAmort = dblDailyAmort - dblDailyAmortTurner
                                        Catch ex As Exception
                                        End Try
                                        ' Book value is cut by the same fraction, rounded to
                                        ' cents, and becomes the running book value net of this
                                        ' month's EIR-over-stated difference so far.
                                        If dblMinusBalAccrul > 0 Then
                                            Dim dblMinusBalAccrulTurner As Double = dblPayDownParReduce / dblPAR * dblMinusBalAccrul
                                            dblMinusBalAccrulTurner = Format(dblMinusBalAccrulTurner, "#,##0.00")
                                            dblMinusBalAccrul = dblMinusBalAccrul - dblMinusBalAccrulTurner
                                            dblStatedAvg = dblMinusBalAccrul
                                            dblStatedAvg -= dblEIRInterest - dblStatedInterest
                                        End If
                                        ' The remaining amount to amortize is cut by the paid
                                        ' fraction of the gain net of the field 44 adjustment,
                                        ' rounded to cents.
                                        If dblBALANCETOPAY > 0 Then
                                            Dim dblBALANCETOPAYTurner As Double = Math.Abs(dblGainPayDown - dblEVENT32ADJUSTMENT)
                                            dblBALANCETOPAYTurner = dblPayDownParReduce / dblPAR * Math.Abs(dblGainPayDown - dblEVENT32ADJUSTMENT)
                                            dblBALANCETOPAYTurner = Format(dblBALANCETOPAYTurner, "#,##0.00")
                                            dblBALANCETOPAY = dblBALANCETOPAY - dblBALANCETOPAYTurner
                                        End If

                                        ' The adjustment is reduced by the paid fraction as well.
                                        ' If that flips its sign, it is set to zero so it cannot
                                        ' reverse direction.
                                        Try
                                            If dblEVENT32ADJUSTMENT <> 0 Then
                                                dblEVENT32ADJUSTMENTTurner = dblPayDownParReduce / dblPAR * dblEVENT32ADJUSTMENT
                                                dblEVENT32ADJUSTMENTTurner = Format(dblEVENT32ADJUSTMENTTurner, "#,##0.00")
                                                dblEVENT32ADJUSTMENT = dblEVENT32ADJUSTMENT - dblEVENT32ADJUSTMENTTurner
                                                dblGainPayDown = dblGainPayDown - dblEVENT32ADJUSTMENTTurner

                                                If dblGainPayDown < 0 Then dblGainPayDown = dblGainPayDown * -1

                                                If dblEVENT32ADJUSTMENTTurner > 0 And dblEVENT32ADJUSTMENT < 0 Then dblEVENT32ADJUSTMENT = 0
                                                If dblEVENT32ADJUSTMENTTurner < 0 And dblEVENT32ADJUSTMENT > 0 Then dblEVENT32ADJUSTMENT = 0
                                            End If
                                        Catch
                                        End Try

                                        sDiscountAccum = Format(dblGainAccum, "#,##0.00")

                                        ' When the paydown clears all par, no gain is shown. When
                                        ' par hits zero without a partial call, the payoff day is
                                        ' not counted as an interest day.
                                        If dblPartialPayAmountToReduceParBy >= dblPAR Then
                                            dblPartialPayAmountToReduceParBy = dblPAR
                                            sDiscountAccum = "0.00"
                                        End If
                                        If (dblPAR - dblPartialPayAmountToReduceParBy) <= 0 Or bThereIsAPartialCall = True Then
                                            If bThereIsAPartialCall = False Then
                                                dblDaysThisMonth = dblDaysThisMonth - 1
                                            End If
                                            sGainAccumType = ""
                                        End If
                                        ' sPayDownLine2 is a backslash-delimited detail in this
                                        ' order: description, date, amount, remaining par, gain,
                                        ' adjustment share, date, gain size, book value, a
                                        ' pro-ration note when interest has already accrued this
                                        ' month, and the partial-call accrual reduction.
                                        ' Backslashes in the description are replaced by spaces so
                                        ' they cannot add fields.
                                        Try
                                            If dblPartialPayAmountToReduceParBy > 0 Then
                                                sPayDownLine2 = sPayDown_Amount_Month_balThatShouldBe(0).Replace("\", " ") & "\" & ShowAnyDate(sPayDown_Amount_Month_balThatShouldBe(1)) & "\" & Format(dblPartialPayAmountToReduceParBy, "#,##0.00") & "\" & Format(dblPAR - dblPartialPayAmountToReduceParBy, "#,##0.00") & "\" & sDiscountAccum
                                                sPayDownLine2 = sPayDownLine2 & "\" & Format(dblEVENT32ADJUSTMENTTurner, "#,##0.00")
                                                sPayDownLine2 = sPayDownLine2 & "\" & sPaydownDate & "\" & sGainAccumType & "\" & sGain2

                                                If dblEIRInterest = 0 And dblStatedInterest = 0 Then
                                                    sPayDownLine2 = sPayDownLine2 & "\"
                                                Else
                                                    sPayDownLine2 = sPayDownLine2 & "\Interest is pro-rated"
                                                End If

                                                sPayDownLine2 = sPayDownLine2 & "\" & modfunVALREREL72AccrualReductionDueToPartialCall(sPayDown_Amount_Month_balThatShouldBe(1), dblPartialPayAmountToReduceParBy, dblpaydownCHUNK, dblPayDownInterestAccrual, sEarly)

                                            End If
                                        Catch

                                        End Try

                                    Catch
                                        dblGainAccum = 0
                                    End Try
                                End If

                                ' Par drops on the paydown day, so coupon interest for the rest of
                                ' the month runs on the reduced par.
                                dblPAR = dblPAR - dblPartialPayAmountToReduceParBy

                                ' A paydown to zero records the payoff date. If field 31 also
                                ' holds a date, an error is added, and that error stops both the
                                ' daily loop and the month loop.
                                If dblPAR = 0 Then
                                    smVALREREL72BondWasPaidOffDate = sPayDown_Amount_Month_balThatShouldBe(1)
                                    If samRecord(31) <> "" Then
                                        smRecalculatingCostBasisEIRerrormessage = smRecalculatingCostBasisEIRerrormessage & "Bond has a Sale/EarlyRedeem date but Paydown is driving Par to zero beforehand.  Remove the date or alter the Paydown." & smFeed
                                    End If
                                End If

                                samRecord(42) = Format(dblPAR, "#,##0.00")

                                ' Cleared so the block after the loop does not apply the same
                                ' paydown a second time.
                                dblPartialPayAmountToReduceParBy = 0
                            End If

                            ' On its day, a rate change that actually differs replaces both the
                            ' coupon and the pass-through rate and writes field 1. Setting bGo to
                            ' false blocks any later field 38 coupon switch for the rest of the
                            ' call.
                            If iIETpaydownAmortCycle = CInt(dblRateChangeDay) AndAlso dblSTATEDYIELD2 <> dblNewIETPassThroughRate AndAlso dblPAR > 0 Then
                                dblSTATEDYIELD2 = dblNewIETPassThroughRate
                                dblValueArrayEVENT6PassThroughCoupon = dblSTATEDYIELD2
                                dblValueArrayEVENT38NewPassThroughCoupon = dblSTATEDYIELD2
                                samRecord(1) = Format(dblSTATEDYIELD2, "#0.00000")
                                dblRateChangeDay = 0
                                bGo = False

                                ' Before the sale month, a new EIR is solved from the new rate,
                                ' the remaining par and the current book value (adjusted by this
                                ' month's EIR-over-stated difference). A result below −9999
                                ' signals failure: par is zeroed to end the loop, and the helper's
                                ' error text ends the schedule. On success, field 16 and
                                ' sPayDownLine3 (date and description, rate, EIR, raw date) are
                                ' updated.
                                If iIETAmortAlreadyDone = 0 Then
                                    Dim dblRecalculatedEIR As Double = 0
                                    Dim dblAccumOffBalPlusDisc As Double = dblStatedAvg
                                    dblAccumOffBalPlusDisc += dblEIRInterest - dblStatedInterest
                                    dblRecalculatedEIR = modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR(sRateDateMessage, sRateRecHas_rate_date, dblValueArrayEVENT38NewPassThroughCoupon, dblPAR, dblAccumOffBalPlusDisc, dblEVENT32ADJUSTMENT)
                                    If dblRecalculatedEIR < -9999 Then
                                        'error.  do nothing;  the errormessage string is returned form the recalculate function.
                                        dblPAR = 0
                                    Else
                                        sRateDateMessage = ""
                                        dblORIGINAL_EIR_TOUSETOCOMPARE = dblRecalculatedEIR
                                        samRecord(16) = Format(dblORIGINAL_EIR_TOUSETOCOMPARE, "#0.00000")
                                        sPayDownLine3 = ShowAnyDate(sRateRecHas_rate_date) & " " & sRateRecHas_rate_month_balThatShouldBe(0).Replace("\", " ")

                                        sPayDownLine3 = sPayDownLine3 & "\" & Format(dblSTATEDYIELD2, "#0.00000")

                                        sPayDownLine3 = sPayDownLine3 & "\" & Format(dblORIGINAL_EIR_TOUSETOCOMPARE, "#0.00000")

                                        sPayDownLine3 = sPayDownLine3 & "\" & sRateRecHas_rate_date

                                    End If
                                End If
                            End If

                            ' Each day adds par × rate / 100 / year days; for example, 10,000 at
                            ' 5% on a 365 basis gives about 1.37 a day. Interest stops once par is
                            ' zero.
                            If dblPAR > 0 Then
                                dblCouponInterest += dblPAR * (dblSTATEDYIELD2 / 100) * 1 / dblDaysInYear
                                dblINTERESTACCRUAL += dblPAR * (dblSTATEDYIELD2 / 100) * 1 / dblDaysInYear

                                ' Accrual stays at zero until the day built from this month and
                                ' the loop day reaches the accrual start date. From that day on
                                ' the flag is cleared and accrual counts normally.
                                If bmCalculatingBondInterestAccrual = True Then
                                    Dim sCachedAccurulMonth As String = sBreakDownDate.Substring(0, 3) & Format(iIETpaydownAmortCycle, "00") & sBreakDownDate.Substring(5, 5)
                                    If modDateYYYY(sAmortizationDate) > modDateYYYY(sCachedAccurulMonth) Then
                                        dblINTERESTACCRUAL = 0
                                    Else
                                        bmCalculatingBondInterestAccrual = False
                                    End If
                                End If

                                ' When the record has more than 58 fields and field 59 holds a
                                ' month at or before this one, no interest accrual is reported.
                                If dblINTERESTACCRUAL <> 0 AndAlso imMaxFields > 58 AndAlso samRecord(59) <> "" AndAlso modDateYYMM(samRecord(59)) <= modDateYYMM(sBreakDownDate) Then
                                    dblINTERESTACCRUAL = 0
                                End If

                                ' With a field 37 change date, stated interest uses the
                                ' pass-through coupon from field 39 rather than the current
                                ' coupon.
                                If Trim(samRecord(37)) <> "" Then
                                    dblStatedInterest += dblPAR * (dblValueArrayEVENT6PassThroughCoupon / 100) * 1 / dblDaysInYear
                                Else
                                    dblStatedInterest += dblPAR * (dblSTATEDYIELD2 / 100) * 1 / dblDaysInYear
                                End If

                                If iIETAmortAlreadyDone > 1 Then
                                    dblStatedInterest = 0
                                End If
                            End If
                            ' EIR interest accrues daily on the running book value at the current
                            ' EIR, and only while the book value is positive.
                            If dblStatedAvg > 0 Then
                                dblEIRInterest += dblMinusBalAccrul * (dblORIGINAL_EIR_TOUSETOCOMPARE / 100) * 1 / dblDaysInYear
                            End If

                            ' The straight-line amount is summed day by day, so a daily amount
                            ' reduced by a paydown affects only the days that follow it.
                            dblMonthAmort += dblDailyAmort

                            If dblPAR <= 0 Then
                                dblCouponChangeDay = 0
                                dblRateChangeDay = 0
                                Exit For
                            End If

                            If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                                dblRateChangeDay = 0
                                Exit For
                            End If
                        Next iIETpaydownAmortCycle

                        ' A rate change whose day was not reached by the loop is applied at the
                        ' end of the month in the same way. The next month then starts on the new
                        ' rate with the EIR already recalculated.
                        If dblRateChangeDay > 0 AndAlso dblSTATEDYIELD2 <> dblNewIETPassThroughRate AndAlso dblPAR > 0 Then
                            dblSTATEDYIELD2 = dblNewIETPassThroughRate
                            dblValueArrayEVENT6PassThroughCoupon = dblSTATEDYIELD2
                            dblValueArrayEVENT38NewPassThroughCoupon = dblSTATEDYIELD2
                            samRecord(1) = Format(dblSTATEDYIELD2, "#0.00000")
                            dblRateChangeDay = 0
                            bGo = False

                            If iIETAmortAlreadyDone = 0 Then
                                Dim dblRecalculatedEIR As Double = 0
                                Dim dblAccumOffBalPlusDisc As Double = dblStatedAvg
                                dblAccumOffBalPlusDisc += dblEIRInterest - dblStatedInterest
                                dblRecalculatedEIR = modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR(sRateDateMessage, sRateRecHas_rate_date, dblValueArrayEVENT38NewPassThroughCoupon, dblPAR, dblAccumOffBalPlusDisc, dblEVENT32ADJUSTMENT)
                                If dblRecalculatedEIR < -9999 Then
                                    'error.  do nothing;  the errormessage string is returned form the recalculate function.
                                    dblPAR = 0
                                Else
                                    sRateDateMessage = ""
                                    dblORIGINAL_EIR_TOUSETOCOMPARE = dblRecalculatedEIR
                                    samRecord(16) = Format(dblORIGINAL_EIR_TOUSETOCOMPARE, "#0.00000")
                                    sPayDownLine3 = ShowAnyDate(sRateRecHas_rate_date) & " " & sRateRecHas_rate_month_balThatShouldBe(0).Replace("\", " ")

                                    sPayDownLine3 = sPayDownLine3 & "\" & Format(dblSTATEDYIELD2, "#0.00000")

                                    sPayDownLine3 = sPayDownLine3 & "\" & Format(dblORIGINAL_EIR_TOUSETOCOMPARE, "#0.00000")

                                    sPayDownLine3 = sPayDownLine3 & "\" & sRateRecHas_rate_date

                                End If
                            End If
                        End If

                        ' A field 38 coupon change not reached in the loop is still applied for
                        ' later months, unless a rate change has taken over.
                        If bGo = False Then dblCouponChangeDay = 0

                        If dblCouponChangeDay > 0 Then
                            dblValueArrayEVENT38NewPassThroughCoupon = samRecord(38)
                            samRecord(1) = samRecord(38)
                            dblSTATEDYIELD2 = dblValueArrayEVENT38NewPassThroughCoupon
                            dblCouponChangeDay = 0
                        End If

                        ' A paydown the loop did not reach (a first row starting after day 01) is
                        ' applied after the loop with the same pro-rata arithmetic. Here the
                        ' payoff check runs before par is reduced, and the detail text carries no
                        ' pro-ration note.
                        If dblPartialPayAmountToReduceParBy > 0 Then
                            Try
                                If dblDaysThisMonthOrig = 30 And dblDaysThisMonth = 30 Then
                                    dblDaysThisMonth = dblDaysThisMonth + 1
                                End If

                                If bAddOneDayToLastCalc = True Then
                                    dblMinusBalAccrul = dblMinusBalAccrul + dblMonthAmort
                                Else
                                    dblMinusBalAccrul = dblMinusBalAccrul - dblMonthAmort
                                End If

                                Dim dblGainPayDown As Double = 0

                                Dim bHolderForAmortiziationFlipFlop As Boolean = True
                                If CDbl(samRecord(44)) < 100 Then
                                    bHolderForAmortiziationFlipFlop = False
                                End If
                                If bAddOneDayToLastCalc = False Then
                                    If dblMinusBalAccrul >= dblPAR Then
                                        If bHolderForAmortiziationFlipFlop = True Then
                                            dblGainPayDown = dblMinusBalAccrul - dblPAR
                                        Else
                                            dblGainPayDown = dblMinusBalAccrul - dblPAR
                                        End If
                                    Else
                                        dblGainPayDown = dblMinusBalAccrul - dblPAR
                                    End If
                                Else
                                    If dblMinusBalAccrul <= dblPAR Then
                                        If bHolderForAmortiziationFlipFlop = True Then
                                            dblGainPayDown = dblPAR - dblMinusBalAccrul
                                        Else
                                            dblGainPayDown = dblPAR - dblMinusBalAccrul
                                        End If
                                    Else
                                        dblGainPayDown = dblPAR - dblMinusBalAccrul
                                    End If
                                End If
                                Dim dblPayDownParReduce As Double = dblPartialPayAmountToReduceParBy
                                If dblPayDownParReduce > dblPAR Then dblPayDownParReduce = dblPAR
                                dblGainAccum = 0

                                Dim sGainAccumType As String = Format(Math.Abs(dblGainPayDown * 1), "#,##0.00")
                                Dim sGain2 As String = Format(dblMinusBalAccrul, "#,##0.00")
                                If iIETpaydownAmortCycle = 1 Then
                                    sGainAccumType = ""
                                    sGain2 = ""
                                End If

                                If dblGainPayDown <> 0 Then
                                    dblGainAccum = dblPayDownParReduce / dblPAR * dblGainPayDown
                                    dblGainAccum = Format(dblGainAccum, "#,##0.00")
                                End If
                                Dim sDiscountAccum As String

                                Try
                                    Dim dblDailyAmortTurner As Double = dblPayDownParReduce / dblPAR * dblDailyAmort
                                    dblDailyAmort = dblDailyAmort - dblDailyAmortTurner
                                Catch ex As Exception
                                End Try
                                If dblMinusBalAccrul > 0 Then
                                    Dim dblMinusBalAccrulTurner As Double = dblPayDownParReduce / dblPAR * dblMinusBalAccrul
                                    dblMinusBalAccrulTurner = Format(dblMinusBalAccrulTurner, "#,##0.00")
                                    dblMinusBalAccrul = dblMinusBalAccrul - dblMinusBalAccrulTurner
                                    dblStatedAvg = dblMinusBalAccrul
                                    dblStatedAvg -= dblEIRInterest - dblStatedInterest
                                End If

                                If dblBALANCETOPAY > 0 Then
                                    Dim dblBALANCETOPAYTurner As Double = dblPayDownParReduce / dblPAR * Math.Abs(dblGainPayDown - dblEVENT32ADJUSTMENT)
                                    dblBALANCETOPAYTurner = Format(dblBALANCETOPAYTurner, "#,##0.00")
                                    dblBALANCETOPAY = dblBALANCETOPAY - dblBALANCETOPAYTurner
                                End If

                                Try
                                    If dblEVENT32ADJUSTMENT <> 0 Then
                                        dblEVENT32ADJUSTMENTTurner = dblPayDownParReduce / dblPAR * dblEVENT32ADJUSTMENT
                                        dblEVENT32ADJUSTMENTTurner = Format(dblEVENT32ADJUSTMENTTurner, "#,##0.00")
                                        dblEVENT32ADJUSTMENT = dblEVENT32ADJUSTMENT - dblEVENT32ADJUSTMENTTurner
                                        dblGainPayDown = dblGainPayDown - dblEVENT32ADJUSTMENTTurner

                                        If dblGainPayDown < 0 Then dblGainPayDown = dblGainPayDown * -1

                                        If dblEVENT32ADJUSTMENTTurner > 0 And dblEVENT32ADJUSTMENT < 0 Then dblEVENT32ADJUSTMENT = 0
                                        If dblEVENT32ADJUSTMENTTurner < 0 And dblEVENT32ADJUSTMENT > 0 Then dblEVENT32ADJUSTMENT = 0
                                    End If
                                Catch
                                End Try

                                sDiscountAccum = Format(dblGainAccum, "#,##0.00")

                                If dblPartialPayAmountToReduceParBy >= dblPAR Then
                                    dblPartialPayAmountToReduceParBy = dblPAR
                                    sDiscountAccum = "0.00"
                                    smVALREREL72BondWasPaidOffDate = sPayDown_Amount_Month_balThatShouldBe(1)
                                    If samRecord(31) <> "" Then
                                        smRecalculatingCostBasisEIRerrormessage = smRecalculatingCostBasisEIRerrormessage & "Bond has a Sale/EarlyRedeem date but Paydown is driving Par to zero beforehand.  Remove the date or alter the Paydown." & smFeed
                                    End If

                                End If
                                If (dblPAR - dblPartialPayAmountToReduceParBy) <= 0 Or bThereIsAPartialCall = True Then
                                    If bThereIsAPartialCall = False Then
                                        dblDaysThisMonth = dblDaysThisMonth - 1
                                    End If
                                    sGainAccumType = ""
                                End If

                                Try
                                    If dblPartialPayAmountToReduceParBy > 0 Then
                                        sPayDownLine2 = sPayDown_Amount_Month_balThatShouldBe(0).Replace("\", " ") & "\" & ShowAnyDate(sPayDown_Amount_Month_balThatShouldBe(1)) & "\" & Format(dblPartialPayAmountToReduceParBy, "#,##0.00") & "\" & Format(dblPAR - dblPartialPayAmountToReduceParBy, "#,##0.00") & "\" & sDiscountAccum
                                        sPayDownLine2 = sPayDownLine2 & "\" & Format(dblEVENT32ADJUSTMENTTurner, "#,##0.00")
                                        sPayDownLine2 = sPayDownLine2 & "\" & sPaydownDate & "\" & sGainAccumType & "\" & sGain2
                                        sPayDownLine2 = sPayDownLine2 & "\"

                                        sPayDownLine2 = sPayDownLine2 & "\" & modfunVALREREL72AccrualReductionDueToPartialCall(sPayDown_Amount_Month_balThatShouldBe(1), dblPartialPayAmountToReduceParBy, dblpaydownCHUNK, dblPayDownInterestAccrual, sEarly)

                                    End If
                                Catch

                                End Try

                            Catch
                                dblGainAccum = 0
                            End Try
                            dblPAR = dblPAR - dblPartialPayAmountToReduceParBy
                            samRecord(42) = Format(dblPAR, "#,##0.00")
                            dblPartialPayAmountToReduceParBy = 0
                        End If

                        ' Interest figures are rounded to cents by formatting and reparsing. The
                        ' "#,###.00" format drops a leading zero, so amounts under 1 appear as,
                        ' for example, ".45" in the row.
                        sCouponInterest = Format(dblCouponInterest, "#,###.00")
                        dblCouponInterest = sCouponInterest
                        sEIRInterest = Format(dblEIRInterest, "#,###.00")
                        dblEIRInterest = sEIRInterest
                        If iIETAmortAlreadyDone > 1 Then
                            dblStatedInterest = 0
                        End If
                        sStatedInterest = Format(dblStatedInterest, "#,###.00")
                        dblStatedInterest = sStatedInterest

                        dblTotalDiscountAmortChange = Format(dblTotalDiscountAmortChange, "#,##0.00")
                        If bAddOneDayToLastCalc = False Then
                            dblTotalDiscountAmortChange += dblStatedInterest - dblEIRInterest
                        Else
                            dblTotalDiscountAmortChange += dblEIRInterest - dblStatedInterest
                        End If
                        ' In the day-by-day path, the month's amortization is the daily sum built
                        ' in the loop.
                        dblTotalDiscountAmortChange = dblMonthAmort

                        Dim dblTestTotal As Double = 0
                        dblTestTotal = Math.Abs(dblTotalDiscountAmortChange)
                        ' In the last row, amortization is replaced by the amount that lands book
                        ' value exactly on par plus the adjustment. For example, upward, par
                        ' 10,000, no adjustment and book 9,990 give 10. EIR interest is then reset
                        ' to stated interest plus or minus that true-up so the two columns
                        ' reconcile.
                        If m = aDaysInMonth.Count - 1 Then
                            If bAddOneDayToLastCalc = True Then
                                dblTotalDiscountAmortChange = dblPAR + dblEVENT32ADJUSTMENT - dblStatedAvg
                            Else
                                dblTotalDiscountAmortChange = dblStatedAvg - dblEVENT32ADJUSTMENT - dblPAR
                            End If

                            If Math.Abs(dblTotalDiscountAmortChange) <> dblTestTotal Then
                                If dblStatedInterest < dblEIRInterest Then
                                    If dblTotalDiscountAmortChange < 0 Then
                                        dblEIRInterest = Math.Abs(dblStatedInterest - dblTotalDiscountAmortChange)
                                    Else
                                        dblEIRInterest = Math.Abs(dblStatedInterest + dblTotalDiscountAmortChange)
                                    End If
                                ElseIf dblStatedInterest > dblEIRInterest Then
                                    If dblTotalDiscountAmortChange < 0 Then
                                        dblEIRInterest = Math.Abs(Math.Abs(dblTotalDiscountAmortChange) - dblStatedInterest) * Math.Sign(dblEIRInterest)
                                    Else
                                        dblEIRInterest = Math.Abs(Math.Abs(dblTotalDiscountAmortChange) - dblStatedInterest) * Math.Sign(dblEIRInterest)
                                    End If
                                End If
                            End If
                            sEIRInterest = Format(dblEIRInterest, "#,###.00")
                            dblEIRInterest = sEIRInterest
                            bForceLine = True
                        End If
                        ' Par at zero is handled like a partial call. Unless ModFASB.bmBrivatiaTax
                        ' or bmBondTakeFinalBalanceIfSold is set, the whole remaining gap between
                        ' par and book value is taken in this row.
                        If dblPAR <= 0 Then bThereIsAPartialCall = True
                        If bThereIsAPartialCall = True Then
                            If ModFASB.bmBrivatiaTax = False And ModFASB.bmBondTakeFinalBalanceIfSold = False Then
                                If bAddOneDayToLastCalc = True Then
                                    dblTotalDiscountAmortChange = dblPAR - dblStatedAvg
                                Else
                                    dblTotalDiscountAmortChange = dblStatedAvg - dblPAR
                                End If
                            End If
                            bForceLine = True
                        End If
                        dblMonthAmort = dblTotalDiscountAmortChange
                    End If


                    ' Months with no paydown or rate change use the split days. Coupon interest is
                    ' par × rate × days / year days and EIR interest is book value × EIR × days /
                    ' year days. For example, par 10,000 moving from 5% to 6% with 9 and 22 days
                    ' on 365 gives 12.33 + 36.16 = 48.49.
                    If bThereIsAPaydown = False And bThereIsARateChange = False Then
                        Dim dblTEMPSTATEDYIELD As Double = dblSTATEDYIELD2
                        If dblDaysBeforeCouponChange > 0 Then
                            dblCouponInterest += dblPAR * (dblSTATEDYIELD2 / 100) * dblDaysBeforeCouponChange / dblDaysInYear
                            sCouponInterest = Format(dblCouponInterest, "#,###.00")
                            dblCouponInterest = sCouponInterest
                            dblEIRInterest += dblStatedAvg * (dblORIGINAL_EIR_TOUSETOCOMPARE / 100) * dblDaysBeforeCouponChange / dblDaysInYear
                            sEIRInterest = Format(dblEIRInterest, "#,###.00")
                            dblEIRInterest = sEIRInterest
                        End If

                        dblSTATEDYIELD2 = dblValueArrayEVENT38NewPassThroughCoupon
                        If dblDaysAfterCouponChange > 0 Then
                            dblCouponInterest += dblPAR * (dblSTATEDYIELD2 / 100) * dblDaysAfterCouponChange / dblDaysInYear
                            sCouponInterest = Format(dblCouponInterest, "#,###.00")
                            dblCouponInterest = sCouponInterest
                            dblEIRInterest += dblStatedAvg * (dblORIGINAL_EIR_TOUSETOCOMPARE / 100) * dblDaysAfterCouponChange / dblDaysInYear
                            sEIRInterest = Format(dblEIRInterest, "#,###.00")
                            dblEIRInterest = sEIRInterest
                        End If
                        ' Straight-line amortization for the month is the daily amount times the
                        ' days counted on both sides of any coupon change.
                        dblMonthAmort = dblDailyAmort * (dblDaysBeforeCouponChange + dblDaysAfterCouponChange)
                        dblINTERESTACCRUAL = dblCouponInterest
                        Dim dblTestTotal As Double
                        ' In the accrual start month, accrual is summed daily from the later of
                        ' the accrual start day and the first counted day up to the month length.
                        ' For example, a 31-day month with 22 counted days begins at day 10. The
                        ' field 38 rate is used from the coupon change day onward.
                        If bmCalculatingBondInterestAccrual = True Then
                            dblINTERESTACCRUAL = 0
                            If modDateYYMM(sAmortizationDate) = modDateYYMM(sBreakDownDate) Then
                                If imMaxFields > 58 AndAlso samRecord(59) <> "" AndAlso modDateYYMM(samRecord(59)) <= modDateYYMM(sBreakDownDate) AndAlso samRecord(59) <> "" Then
                                    dblDaysThisMonth = 0
                                End If
                                If dblDaysThisMonth > 0 Then
                                    Dim iLastDayOfMonth As Integer = CInt(asDaysLine(2))
                                    Dim iFirstAccrualDay As Integer = CInt(sAmortizationDate.Substring(3, 2))
                                    If iFirstAccrualDay <= iLastDayOfMonth Then
                                        If iFirstAccrualDay <= iLastDayOfMonth + 1 - CInt(dblDaysThisMonth) Then
                                            iFirstAccrualDay = iLastDayOfMonth + 1 - CInt(dblDaysThisMonth)
                                        End If
                                        dblSTATEDYIELD2 = dblTEMPSTATEDYIELD
                                        For iAccrualDay As Integer = iFirstAccrualDay To iLastDayOfMonth
                                            If dblCouponChangeDay > 0 AndAlso iAccrualDay >= dblCouponChangeDay Then
                                                dblSTATEDYIELD2 = dblValueArrayEVENT38NewPassThroughCoupon
                                            End If
                                            dblINTERESTACCRUAL += dblPAR * (dblSTATEDYIELD2 / 100) * 1 / dblDaysInYear
                                        Next
                                    End If
                                End If
                                If dblCouponChangeDay > 0 Then
                                    dblSTATEDYIELD2 = dblValueArrayEVENT38NewPassThroughCoupon
                                End If
                                bmCalculatingBondInterestAccrual = False
                            End If
                        End If
                        ' Stated interest equals coupon interest unless a field 37 change exists,
                        ' in which case the field 39 coupon is applied over the month's days; it
                        ' is zero after the sale month.
                        dblStatedInterest = dblCouponInterest
                        If Trim(samRecord(37)) <> "" Then
                            dblStatedInterest = dblPAR * (dblValueArrayEVENT6PassThroughCoupon / 100) * (dblDaysBeforeCouponChange + dblDaysAfterCouponChange) / dblDaysInYear
                        End If
                        If iIETAmortAlreadyDone > 1 Then
                            dblStatedInterest = 0
                        End If
                        sStatedInterest = Format(dblStatedInterest, "#,###.00")
                        dblStatedInterest = sStatedInterest

                        If bAddOneDayToLastCalc = False Then
                            ' Rounded to cents before being subtracted from the remaining amount,
                            ' so the residual collected in the residual row is exact in cents.
                            dblTotalDiscountAmortChange = Format(dblMonthAmort, "#,##0.00")
                        Else
                            dblTotalDiscountAmortChange = Format(dblMonthAmort, "#,##0.00")
                        End If
                        ' In the residual row, whatever remains is added with this month's sign.
                        ' For example, 0.07 left over adds to a 1.23 month to give 1.30. The daily
                        ' amount then drops to zero for the rest of the schedule.
                        dblPAMCompDenominatorAmount -= Math.Abs(dblTotalDiscountAmortChange)
                        If m = iLineCount Then
                            dblTotalDiscountAmortChange += dblPAMCompDenominatorAmount * Math.Sign(dblTotalDiscountAmortChange)
                            dblPAMCompDenominatorAmount = 0
                            dblDailyAmort = 0
                        End If
                        dblTestTotal = 0
                        dblTestTotal = Math.Abs(dblTotalDiscountAmortChange)
                        ' The last row, or the sale month, is trued up so book value lands on par
                        ' plus the adjustment. EIR interest is then adjusted to match, as in the
                        ' day-by-day path.
                        If m = aDaysInMonth.Count - 1 Or iIETAmortAlreadyDone = 1 Then
                            If bAddOneDayToLastCalc = True Then
                                dblTotalDiscountAmortChange = dblPAR + dblEVENT32ADJUSTMENT - dblStatedAvg
                            Else
                                dblTotalDiscountAmortChange = dblStatedAvg - dblEVENT32ADJUSTMENT - dblPAR
                            End If
                            If Math.Abs(dblTotalDiscountAmortChange) <> dblTestTotal Then
                                If dblStatedInterest < dblEIRInterest Then
                                    If dblTotalDiscountAmortChange < 0 Then
                                        dblEIRInterest = Math.Abs(dblStatedInterest - dblTotalDiscountAmortChange)
                                    Else
                                        dblEIRInterest = Math.Abs(dblStatedInterest + dblTotalDiscountAmortChange)
                                    End If
                                ElseIf dblStatedInterest > dblEIRInterest Then
                                    If dblTotalDiscountAmortChange < 0 Then
                                        dblEIRInterest = Math.Abs(Math.Abs(dblTotalDiscountAmortChange) - dblStatedInterest) * Math.Sign(dblEIRInterest)
                                    Else
                                        dblEIRInterest = Math.Abs(Math.Abs(dblTotalDiscountAmortChange) - dblStatedInterest) * Math.Sign(dblEIRInterest)
                                    End If
                                End If
                                sEIRInterest = Format(dblEIRInterest, "#,###.00")
                                dblEIRInterest = sEIRInterest
                            End If

                            bForceLine = True
                        End If

                        ' For a freeze month, the remaining gap between par and book value is
                        ' taken now unless ModFASB.bmBrivatiaTax or bmBondTakeFinalBalanceIfSold
                        ' is set; the row is always emitted.
                        If bThereIsAPartialCall = True Then
                            If ModFASB.bmBrivatiaTax = False And ModFASB.bmBondTakeFinalBalanceIfSold = False Then
                                If bAddOneDayToLastCalc = True Then
                                    dblTotalDiscountAmortChange = dblPAR - dblStatedAvg
                                Else
                                    dblTotalDiscountAmortChange = dblStatedAvg - dblPAR
                                End If
                            End If
                            bForceLine = True
                        End If
                        dblTotalDiscountAmortChange = Format(dblTotalDiscountAmortChange, "#,##0.00")

                        ' A month whose amortization rounds to zero still moves book value by 0.01
                        ' while book and par differ by at least 0.0099, as long as no forced row
                        ' or adjustment is involved. This keeps small balances from stalling.
                        If dblTotalDiscountAmortChange = 0 AndAlso bForceLine = False AndAlso dblEVENT32ADJUSTMENT = 0 AndAlso (dblPAR - dblStatedAvg >= 0.0099 Or dblStatedAvg - dblPAR >= 0.0099) Then
                            dblTotalDiscountAmortChange = 0.01
                        End If
                    End If

                    ' An error raised by a paydown or EIR recalculation ends the month loop; the
                    ' rows already built are still returned.
                    If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                        Exit For
                    End If

                    ' Accrual is rounded to cents before being added to the running total shown in
                    ' the unpaid-accrual column.
                    dblINTERESTACCRUAL = Format(dblINTERESTACCRUAL, "#,##0.00")
                    dblINTERESTACCRUALAccumTotal = dblINTERESTACCRUALAccumTotal + dblINTERESTACCRUAL
                    ' With one month per coupon, every row counts as a posting row. Larger values
                    ' would post only on rows a whole number of periods before the last.
                    If bForceLine = False Then
                        If dblMonthsPerCoupon = 1 Then
                            bForceLine = True
                        ElseIf ((aDaysInMonth.Count - 1) - m) Mod dblMonthsPerCoupon = 0 Then
                            bForceLine = True
                        End If
                    End If

                    ' Cumulative amortization may not exceed the original balance plus the
                    ' adjustment size. For example, with a ceiling of 500, 495 already taken and 8
                    ' due, only 5 is taken. The paydown gain is removed from that because it is
                    ' added back in the amortization column.
                    If dblTotalDiscountAmortChange + dblAmortAccumTotal > dblBALANCETOPAYmain + Math.Abs(dblEVENT32ADJUSTMENT) Then
                        dblTotalDiscountAmortChange = dblBALANCETOPAYmain + Math.Abs(dblEVENT32ADJUSTMENT) - dblAmortAccumTotal
                        'eliminate paydown gain loss amount if pam adjust amount hits the ceiling.
                        dblTotalDiscountAmortChange = dblTotalDiscountAmortChange - dblGainAccum
                    End If

                    ' Book value moves only on posting rows: down for a downward schedule and up
                    ' for an upward one.
                    If bForceLine = True Then
                        If bAddOneDayToLastCalc = False Then
                            dblStatedAvg = dblStatedAvg - dblTotalDiscountAmortChange
                        Else
                            dblStatedAvg = dblStatedAvg + dblTotalDiscountAmortChange
                        End If
                    End If

                    ' Without cost basis, the last row or a partial-call row shows coupon plus par
                    ' as the payment, and par drops to zero.
                    Dim sCouponLine As String = sCouponInterest
                    If (m = aDaysInMonth.Count - 1 Or bThereIsAPartialCall = True) AndAlso bmUseCostBasis = False Then
                        sCouponLine = Format(dblCouponInterest + dblPAR, "#,##0.00")
                        dblPAR = 0
                    End If
                    Dim sParBalance As String = Format(dblPAR, "#,##0.00")
                    ' The amortization column includes the paydown gain, and the cumulative total
                    ' adds the rounded text value so it matches the rows.
                    Dim sAmortChange As String = Format(dblTotalDiscountAmortChange + dblGainAccum, "#,##0.00")
                    dblAmortAccumTotal = dblAmortAccumTotal + CDbl(sAmortChange)
                    ' The OID first-month reduction is taken off this row only, then moved to
                    ' dmOIDFirstMonthReductionForSchedule for the schedule and cleared.
                    If ModFASB.dmOIDFirstMonthReductionAmount <> 0 Then
                        sAmortChange = Format(CDbl(sAmortChange) - ModFASB.dmOIDFirstMonthReductionAmount, "#,##0.00")
                        ModFASB.dmOIDFirstMonthReductionForSchedule = ModFASB.dmOIDFirstMonthReductionAmount
                        ModFASB.dmOIDFirstMonthReductionAmount = 0
                    End If

                    Dim sPayDownDECREASE2 As String = "0.00"
                    Dim sBookValue As String = Format(dblStatedAvg, "#,##0.00")

                    ' This column is the absolute gap between book value and par, or "0.00" when
                    ' they are equal.
                    If dblStatedAvg > dblPAR Then
                        sPayDownDECREASE2 = Format(dblStatedAvg - dblPAR, "#,##0.00")
                    End If
                    If dblPAR > dblStatedAvg Then
                        sPayDownDECREASE2 = Format(dblPAR - dblStatedAvg, "#,##0.00")
                    End If
                    Dim sPaymentMonth As String = ChangeDateToMDY(dtAmortDate)
                    Dim sUnpaidAccrulINTERESTAccrual As String = Format(dblINTERESTACCRUALAccumTotal, "#,##0.00")

                    ' For graphs with periods longer than one month, months within the period add
                    ' accrual (when enabled) and amortization into slot period minus months-back,
                    ' and into the total in slot 0. For example, a period of 12 with the row 3
                    ' months back uses slot 9. Amortization is subtracted when field 6 is "P", and
                    ' graph errors are ignored.
                    Try
                        If bmGraphAccumulateData = True And imGraphPeriodInMonths > 1 Then
                            Dim iMonthsDiff As Integer = CInt(modCalcTime(modGetDate(sPaymentMonth, True), modGetDate(sCalcMonth, True), 1))
                            If iMonthsDiff < imGraphPeriodInMonths Then
                                If bmIncludeCalendarGraphInterest = True Then
                                    imGraphMonthlyAmounts(imGraphPeriodInMonths - iMonthsDiff) += dblINTERESTACCRUAL
                                    imGraphMonthlyAmounts(0) += dblINTERESTACCRUAL
                                End If

                                Select Case UCase(samRecord(6))
                                    Case "P"
                                        imGraphMonthlyAmounts(imGraphPeriodInMonths - iMonthsDiff) -= CDbl(sAmortChange)
                                        imGraphMonthlyAmounts(0) -= CDbl(sAmortChange)
                                    Case Else
                                        imGraphMonthlyAmounts(imGraphPeriodInMonths - iMonthsDiff) += CDbl(sAmortChange)
                                        imGraphMonthlyAmounts(0) += CDbl(sAmortChange)
                                End Select

                                If smGraphRowDescriptions(imGraphPeriodInMonths - iMonthsDiff) = "" Then smGraphRowDescriptions(imGraphPeriodInMonths - iMonthsDiff) = sPaymentMonth.Substring(6, 4) & "-" & sPaymentMonth.Substring(0, 2) & "-" & modFunGetAlphaMonth(sPaymentMonth)

                            End If
                        End If
                    Catch

                    End Try

                    samRecord(42) = sParBalance

                    ' For a partial call with field 46 set and par remaining, field 36 becomes
                    ' field 46 minus book value when the final balance is taken on sale, and field
                    ' 46 minus par otherwise.
                    If bThereIsAPartialCall = True Then
                        Try
                            If CDbl(samRecord(46)) <> 0 AndAlso dblPAR > 0 Then
                                If ModFASB.bmBondTakeFinalBalanceIfSold = True Then
                                    samRecord(36) = Format(CDbl(samRecord(46)) - dblStatedAvg, "#,##0.00")
                                Else
                                    samRecord(36) = Format(CDbl(samRecord(46)) - dblPAR, "#,##0.00")
                                End If
                            End If
                        Catch

                        End Try
                    End If

                    ' Row columns in order: month, payment, coupon interest, amortization, EIR
                    ' interest, par, par/book gap, book value, days, month length, cumulative
                    ' accrual, year days, freeze date, stated interest, paydown detail, field 39,
                    ' rate-change detail, month accrual, prior carried accrual.
                    aAmortLine.Add(sPaymentMonth & cmChar & sCouponLine & cmChar & sCouponInterest & cmChar & sAmortChange & cmChar & sEIRInterest & cmChar & sParBalance & cmChar & sPayDownDECREASE2 & cmChar & sBookValue & cmChar & dblDaysThisMonth & cmChar & asDaysLine(2) & cmChar & sUnpaidAccrulINTERESTAccrual & cmChar & dblDaysInYear & cmChar & sFreezeEiRdate & cmChar & sStatedInterest & cmChar & sPayDownLine2 & cmChar & samRecord(39) & cmChar & sPayDownLine3 & cmChar & Format(dblINTERESTACCRUAL, "#,##0.00") & cmChar & Format(dblInterestAccrualCarried, "#,##0.00"))

                    ' The carried figure sums positive accruals after the row is written, so each
                    ' row shows the total up to the month before.
                    If dblINTERESTACCRUAL > 0 Then
                        dblInterestAccrualCarried = dblInterestAccrualCarried + dblINTERESTACCRUAL
                    End If
                    dblINTERESTACCRUAL = 0

                    ' When the calculation month is reached, its amortization, cumulative
                    ' amortization, gap and book value go into fields 24, 25, 26 and 29, and the
                    ' rows up to it are returned.
                    If Trim(sCalcMonth) <> "" Then
                        If modDateYYMM(sCalcMonth) = modDateYYMM(ChangeDateToMDY(dtAmortDate)) Then
                            samRecord(24) = sAmortChange
                            samRecord(25) = Format(dblAmortAccumTotal, "#,##0.00")
                            samRecord(26) = sPayDownDECREASE2
                            samRecord(29) = sBookValue
                            Return aAmortLine
                        End If
                    End If
                    dblCouponInterestTotal = dblCouponInterestTotal + dblCouponInterest
                    dblEIRInterestTotal = dblEIRInterestTotal + dblEIRInterest

                    ' A freeze month or par reaching zero ends the schedule. The freeze date
                    ' becomes the end point compared below. Each next month is computed from the
                    ' start date plus m + 1 months rather than from the previous row, so a day
                    ' clamped at a short month does not drift.
                    If bThereIsAPartialCall = True Or dblPAR = 0 Then
                        dtAmortDate = dtFreezeEIRDate
                        Exit For
                    End If
                    dtAmortDate = modGetDate(samRecord(3), True).AddMonths(m + 1)
                Next m
                ' A calculation month at or beyond the end means the bond is gone by then. Its
                ' fields are zeroed, apart from the cumulative amortization, and one closing row
                ' is added.
                If Trim(sCalcMonth) <> "" Then
                    If modDateYYMM(sCalcMonth) >= modDateYYMM(ChangeDateToMDY(dtAmortDate)) Then
                        samRecord(42) = "0.00"
                        samRecord(24) = "0.00"
                        samRecord(25) = Format(dblAmortAccumTotal, "#,##0.00")
                        samRecord(26) = "0.00"
                        samRecord(29) = "0.00"
                        If bmUseCostBasis = True Then

                            samRecord(26) = "0.00"

                        End If

                        aAmortLine.Add(sCalcMonth & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(24) & cmChar & "0.00" & cmChar & samRecord(42) & cmChar & samRecord(26) & cmChar & "0.00" & cmChar & "0" & cmChar & "0" & cmChar & Format(dblINTERESTACCRUALAccumTotal, "#,##0.00") & cmChar & "0" & cmChar & sFreezeEiRdate & cmChar & "0" & cmChar & sPayDownLine2 & cmChar & samRecord(39) & cmChar & sPayDownLine3 & cmChar & Format(dblINTERESTACCRUAL, "#,##0.00") & cmChar & Format(dblInterestAccrualCarried, "#,##0.00"))
                        Return aAmortLine
                    End If 'either way, if the month is passed or the month is reached, the navigation ends here.
                End If

            Next i
        Catch
            ' Any unexpected failure returns an empty list instead of a partial schedule.
            aAmortLine = New ArrayList
        End Try
        Return aAmortLine
    End Function
End Module
