''' <summary>
''' Builds a month-by-month accrual and amortization schedule for the one loan record held in
''' samRecord and returns each month as a cmChar-delimited row in an ArrayList. The function first
''' works out the schedule window and the accrued days for each month. It then walks those months
''' and switches to a day-by-day loop when lookup lists in other modules hold a paydown, rate change
''' or renewal for the loan in that month. Book value (dCFOriginal) moves each row by the gap
''' between yield interest and pass-through interest, and the last row takes the remainder. The
''' function changes samRecord fields and running totals shared across calls, so the order in which
''' records are processed affects later results.
''' </summary>
Module ModFASBIndexedLoans
    ''' <summary>
    ''' Returns one row per accrual month, starting from the date in samRecord(3). A sale, payoff,
    ''' error message or sCalcMonth can stop it early. A nonblank sCalcMonth makes the function stop
    ''' at that month and leave its summary amounts in samRecord(24), (25), (26) and (29). sEarly is
    ''' an optional sale date. Any exception inside the main loop yields an empty list.
    ''' </summary>
    Friend Function modfunFASBIndexedLoansPaymentStream(ByVal bBumpYIELD As Boolean, ByVal sCalcMonth As String, ByVal sEarly As String) As ArrayList

        ' iFeeColumn picks which fee a renewal uses and how recon and tracking totals treat it.
        ' Column 0 uses the base fee field and columns 1 to 4 use the extra fee fields. It starts
        ' from the import setting and may be overridden from the loan handle below.
        Dim iFeeColumn As Integer = ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber '0 = 1 fee, 1 =2 fee, 2 =3 fee, 3 =4 fee, 4 = 5 fee
        If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees Then
            '10/31/14 All we care about is how many fees were calculated, so that we can apply those fees in other columns.
            Dim stest As String = samRecord(30)
            ' In multiple-fee mode, the run of consecutive smdiamond characters starting at the
            ' first one in the handle selects the fee column. A handle ending in a run of three
            ' gives icount 3 and iFeeColumn 2. A handle with no smdiamond keeps the import
            ' setting.
            If InStr(stest, smdiamond) > 0 Then

                '10/16/15 NOW IT GETS CRAZY!  We have to process multiple consequtive diamonds for VALREREL10
                'Pull off the LAST part of the handle, if any.  This is VERY important!!!
                Dim icount As Integer = 0

                ' InStr is 1-based and Substring is 0-based, so starting at InStr - 1 begins on
                ' the first smdiamond. The loop compares one character at a time and stops at the
                ' first other character, so only the run that starts there is counted.
                For ij = InStr(stest, smdiamond) - 1 To Len(stest) - 1
                    If stest.Substring(ij, 1) <> smdiamond Then
                        Exit For
                    End If
                    icount += 1
                Next

                If icount > 0 Then
                    iFeeColumn = icount - 1
                End If

            End If
        End If

        ' When a target month is given, samRecord(52) replaces samRecord(22) as the source of the
        ' end date read below.
        If Trim(sCalcMonth) <> "" Then samRecord(22) = samRecord(52)

        ' These flags are shared with ModFASBConvertibleCostBasis. The message is cleared so text
        ' left by an earlier record does not trip the checks that stop the day and month loops
        ' whenever it is nonblank.
        ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = "" '02/20/09 Mark missing conversion or call date messages
        ModFASBConvertibleCostBasis.bmKillConvertibleDateMessageOnSchedule = False '10/22/12 The only reason you hit this for normal schedules, is because you've recalc the EIR for the first time
        '                        there is no "this day and this month" EIR to calc and no conversion/call.  THIS FIXES RECON 050. 

        Dim sTransactionCode As String = ""
        Dim sTransactionCodeOriginal As String = "" '06/23/08 Break the string in two parts so FS part stays with COMMENT for the third string attached later

        ' samRecord(42) tracks the current face as paydowns reduce it, so it starts at the
        ' record's face.
        samRecord(42) = samRecord(2)

        ' A nonzero samRecord(46) zeroes samRecord(36), and a sale later rewrites samRecord(36)
        ' from samRecord(46) minus book. A blank or non-numeric samRecord(46) makes CDbl throw,
        ' and the empty Catch leaves samRecord(36) as it was.
        Try
            If CDbl(samRecord(46)) <> 0.0 Then
                samRecord(36) = "0.00" 'reset Prepaid P&I if using FUTURE COVERED IN ADVANCE Balance.
            End If
        Catch ex As Exception
        End Try

        ' fileFASBMonth is the date from which cash accrual (dAccrual) is counted while bond
        ' interest accrual mode is on.
        Dim fileFASBMonth As String = samRecord(3)

        ' In bond accrual mode the date is the part of samRecord(13) before its first smdot. When
        ' that equals the start date there is nothing to skip, so the mode is switched off for all
        ' later records.
        If ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual Then
            fileFASBMonth = Split(samRecord(13), smdot, -1, CompareMethod.Text)(0)
            If fileFASBMonth = samRecord(3) Then 'Done forever.
                ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual = False
            End If
        End If

        '01/29/09 MUST not let an Early date set us in motion again!!
        bBumpYIELD = False

        Dim alEachStreamRow As New ArrayList 'setup the placeholder.
        ' dateUseFASBstart is the first accrual date; it advances one month per row and supplies
        ' the printed row date. dateDefaultFunding marks the end of the schedule. The maturity
        ' lookup, samRecord(51) or samRecord(43) below may replace it.
        Dim dateUseFASBstart As Date = modGetDate(samRecord(3), True)
        Dim dateDefaultFunding As Date = modGetDate(samRecord(22), True)  'CHANGED TO FORCE Date for VALREREL10 and 11.  8/28/07 for VALREREL11 being forced improperly.

        ' When bmVALREREL80isVALREREL82 is False and no EIR recalculation is running, the end date
        ' comes from samRecord(51). The base handle is the handle with stars removed, cut at the
        ' first smdiamond. It is looked up in alVALREREL80MerchantMaturityDateKeys, whose
        ' positions match alVALREREL80MerchantMaturityDateData, and a hit overwrites
        ' samRecord(51). With no hit, samRecord(51) is read as it stands, so it must already hold
        ' a date modGetDate can parse.
        If Not bmVALREREL80isVALREREL82 AndAlso Not ModFASBConvertibleCostBasis.bmRecalculatingCostBasisEIR Then
            'VALREREL80.  Must find a different Loan Maturity Date for each row of daily data per paydown schedule.
            Dim sLoanHandle As String = samRecord(30).Replace("*", "")
            If InStr(sLoanHandle, smdiamond) > 0 Then 'dont force Date if NO DIAMOND
                sLoanHandle = Trim(Split(sLoanHandle, smdiamond, -1, CompareMethod.Text)(0)) 'make sure fee collector are tracked by the base loan handle
            End If
            Dim iMaturity As Integer = alVALREREL80MerchantMaturityDateKeys.IndexOf(sLoanHandle)
            If iMaturity >= 0 Then
                samRecord(51) = CStr(alVALREREL80MerchantMaturityDateData(iMaturity))
            End If
            dateDefaultFunding = modGetDate(samRecord(51), True) 'CHANGED TO FORCE Date for VALREREL10 and 11.  8/28/07 for VALREREL11 being forced improperly.

        End If


        ' dCF is the running face and dDF the running deferral. Paydowns and renewals both change
        ' them during the schedule.
        Dim dCF As Double = CDbl(samRecord(2))  'Current Balance and Deferral Balance and Rates change during the EIR calculation for the life of the loan.
        Dim dDF As Double = CDbl(samRecord(8)) 'Original.  Deferral balance is amortized (maybe).

        '02/01/11 We can getting a TON of samRecord(8) Deferral Fee rows, but there is no Face to go with them
        If Not bmVALREREL80isVALREREL82 AndAlso Not ModFASBConvertibleCostBasis.bmRecalculatingCostBasisEIR Then
            ' These totals persist across calls. Balances and proceeds accumulate this record's
            ' face and its face minus deferral, while the deferral total is set to this record's
            ' deferral. Renewals with a fee add to all three later in the function.
            dVALREREL80TrackRunningOriginalAndNewDeferralFees = dDF
            dVALREREL80TrackRunningOriginalAndNewLoanBalances += dCF
            dVALREREL80TrackRunningOriginalAndNewProceeds += (dCF - dDF)
        End If

        ' dCFOriginal starts from samRecord(29) and works as the running book value. Each row's
        ' amortization moves it, and paydowns and renewals rebuild it.
        Dim dDFstart As Double = dDF
        Dim dCFOriginal As Double = CDbl(samRecord(29))

        Dim dFaceOriginalPlusDeferralPayments As Double = 0.0

        ' An early sale date that does not come before samRecord(43) by modDateYYYY's ordering is
        ' dropped, so samRecord(43) alone ends the schedule.
        If Trim(sEarly) <> "" AndAlso Trim(samRecord(43)) <> "" Then 'compare months
            If modDateYYYY(sEarly) >= modDateYYYY(samRecord(43)) Then
                sEarly = ""
            End If
        End If

        '10/05/10 Support the day by day paydown or pay off by ticket amounts from the days payments.
        Dim dOriginalVariance As Double = 0.0 'to become the final amount ACTUALLY payed above the amount needed to return the COST BASIS
        ' A nonblank samRecord(43) becomes the schedule end. Under cost basis, samRecord(44) is a
        ' percent of face and dOriginalVariance is the amount above or below face. Face 100,000 at
        ' 102 gives 2,000, and at 98 it gives -2,000. The last row then amortizes to face plus
        ' this variance instead of to face.
        If Trim(samRecord(43)) <> "" Then
            dateDefaultFunding = modGetDate(samRecord(43), True)
            If bmUseCostBasis AndAlso CDbl(samRecord(44)) <> 100.0 Then
                dOriginalVariance = dCF * CDbl(samRecord(44)) / 100.0 - dCF
            End If
        End If

        ' The starting coupon rate is copied from samRecord(40). samRecord(1) is rewritten later
        ' whenever a rate change takes effect.
        samRecord(1) = samRecord(40) 'START CB INTEREST RATE
        Dim dSCI As Double = CDbl(samRecord(1)) 'Interest Rate

        ' sRateChange is a scheduled change date; its new rate is in samRecord(38). Each row
        ' compares its accrual month with this date's month.
        Dim sRateChange As String = Trim(samRecord(37))

        Dim dYIELD As Double = 0.0
        Dim dSumTotalPayments As Double = 0.0

        ' sSale feeds the sale column of every row, so it is blanked when the date cannot be read.
        Dim sSale As String = Trim(sEarly)

        Dim bSaleThisMonth As Boolean = False
        Dim dSaleEarly As Date

        ' An early date that modGetDate rejects is treated as no sale at all, leaving
        ' bSaleThisMonth False for every row.
        If Trim(sSale) <> "" Then
            Try
                dSaleEarly = modGetDate(sSale, True) 'V81 sell date
                bSaleThisMonth = True
            Catch ex As Exception
                bSaleThisMonth = False
                sSale = ""
            End Try
        End If

        ' The yield is copied from samRecord(34) into samRecord(16), where later EIR
        ' recalculations also write. A blank, non-numeric or zero yield falls back to the coupon
        ' rate.
        samRecord(16) = samRecord(34)
        Try
            dYIELD = CDbl(samRecord(16)) 'YIELD
        Catch ex As Exception
            dYIELD = 0.0
        End Try
        If dYIELD = 0.0 Then dYIELD = dSCI

        ' A target month before the start month produces one placeholder row and nothing else.
        ' That row has zero interest and amortization and carries the record's face, deferral and
        ' book. samRecord(24) and (25) are zeroed, and (26) takes the deferral.
        If Trim(sCalcMonth) <> "" AndAlso modDateYYMM(sCalcMonth) < modDateYYMM(samRecord(3)) Then
            samRecord(24) = "0.00" 'PeriodEndBalance() = 0
            samRecord(25) = "0.00" 'TotalCumulativePrepaidAmortPerMissingMonths()
            samRecord(26) = samRecord(8)

            ' This row uses the same 17-field layout as the regular rows below. The day, sum and
            ' year-day fields hold zeros and the sale field is blank.
            alEachStreamRow.Add(sCalcMonth & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(2) & cmChar & samRecord(26) & cmChar & samRecord(29) & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & cmChar & "0" & cmChar & sTransactionCodeOriginal & cmChar & cmChar & sTransactionCode)
            modfunFASBIndexedLoansPaymentStream = alEachStreamRow 'array format
            Exit Function

        End If

        ' The single-pass irepeat loop holds the whole schedule. An exception anywhere inside it
        ' is caught at the end and replaces the result with an empty list.
        Try
            For irepeat = 1 To 1

                Dim dSumQ As Double = 0

                ' iPerYearDivisor is the day-count basis. 360 uses 30-day months and a 360-day
                ' year. 365 uses actual month lengths with February fixed at 28. 366 uses actual
                ' months over a 365 or 366 day year. 361 uses actual months over a 360-day year.
                ' Any other value uses actual months over that many days.
                Dim iPerYearDivisor As Integer = CInt(samRecord(21))

                ' bPayment sets the direction of the book-to-face gap. True means face exceeds
                ' book, so deferral is face minus book and amortization is added to book; False is
                ' the reverse. In choice 40, samRecord(6) decides it and dDF is recomputed from
                ' face and book. Otherwise it is False when samRecord(5) exceeds samRecord(4).
                Dim bPayment As Boolean = True 'FIRST MONTH? and the actual beginning balance...

                Select Case ModDocVALREREL.smUSCchoice
                    Case "40" 's10/19/08
                        If samRecord(6) <> "D" Then
                            bPayment = False
                            dDF = dCFOriginal - dCF
                        Else
                            dDF = dCF - dCFOriginal
                        End If
                    Case Else
                        If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then bPayment = False
                End Select

                ' With dItter at 1.0 every row amortizes. The Mod test further down only matters
                ' for other values.
                Dim dItter As Double = 1.0

                ' al3Q gets one entry per month that has accrued days. Each entry is days accrued,
                ' days in year and days in month, joined by cmChar, and the row loop splits it
                ' back.
                Dim al3Q As New ArrayList

                ' The loop takes n steps, one more than modCalcTime returns for the start and end
                ' dates. Step 1 is sized as the start month and step n as the end month.
                Dim n As Long = modCalcTime(dateUseFASBstart, dateDefaultFunding, 1)
                n = n + 1

                ' iDay is the day of the end date and is used only to size the last month.
                Dim iDay As Integer = dateDefaultFunding.Day  'the original funding day we go by forever for Accrual.
                Dim dayCounter As Integer = dateUseFASBstart.Day

                Dim OneDate As Date = dateUseFASBstart 'This calcs the days from funding to next month's accrual end date.
                Dim i As Integer

                For i = 1 To n

                    ' On the 360 basis every month counts 30 days. Otherwise the month is found by
                    ' adding i - 1 steps to the start date with modAddTime, and its real length is
                    ' used.
                    Dim x As Integer = 30
                    Dim xMonthsDays As Double = 30.0
                    If iPerYearDivisor <> 360 Then
                        OneDate = modAddTime(dateUseFASBstart, i - 1, 1)
                        x = Date.DaysInMonth(OneDate.Year, OneDate.Month)
                        If (iPerYearDivisor = 365 AndAlso OneDate.Month = 2) Then x = 28
                        xMonthsDays = x
                    End If

                    Dim hh As Double = iPerYearDivisor
                    ' 361 and 366 are markers resolved here. 361 becomes a 360-day year. 366
                    ' becomes 366 in years divisible by 4 and 365 otherwise, so a 29-day February
                    ' on this basis is entered as 29 days over 366.
                    If hh = 366 Or hh = 361 Then
                        If hh = 361 Then
                            hh = 360
                        Else
                            Dim dYear As Double = OneDate.Year
                            If dYear = 2000 Or dYear Mod 4 = 0 Then
                                hh = 366
                            Else
                                hh = 365
                            End If
                        End If
                    End If

                    ' The first month counts from the start day through month end inclusive. A
                    ' start on the 15th of a 31-day month gives 31 + 1 - 15 = 17 days. On the 360
                    ' basis a start on the 31st exceeds the 30-day month and is counted as 30 + 2
                    ' - 31 = 1 day.
                    If i = 1 Then
                        Dim iDifference As Integer = 1
                        'THIS WILL FIX LATE 30 for 31 SCENARIO!!!
                        If iPerYearDivisor = 360 AndAlso dayCounter > x Then
                            If x < 30 Then
                                iDifference += (30 - x)
                            Else
                                iDifference += 1
                            End If

                        End If
                        x = x + iDifference - dayCounter  '01/14/09
                    End If
                    ' The last month counts the days before the end day, which itself is not
                    ' accrued. An end on the 15th gives 14 days, and an end day past the month
                    ' length is first cut down to it. When start and end share a month, the count
                    ' is end day minus start day: the 5th to the 20th gives 20 - 5 + 1 - 1 = 15.
                    If i = CInt(n) Then
                        If i = 1 Then
                            If iDay > CInt(xMonthsDays) Then
                                iDay = CInt(xMonthsDays)
                            End If
                            iDay = iDay - dayCounter

                            iDay = iDay + 1 'add front end day 1; remove end pro-ration day.
                        Else
                            If x < iDay Then 'overflow problem up front!
                                iDay = x
                            End If

                        End If
                        'new days = old days minus last day of month payment didnt cover.
                        x = iDay - 1
                    End If
                    ' Months with no days left are skipped, so al3Q can hold fewer entries than n.
                    ' Later rows are indexed by their position in al3Q, and the last entry is
                    ' treated as the final row.
                    If x > 0 Then
                        dSumQ = dSumQ + x
                        'Days in month used on stub calc; Days in year used on stub calc; Days in the month.
                        al3Q.Add(Format(x, "#0") & cmChar & Format(hh, "#0") & cmChar & Format(xMonthsDays, "#0"))
                    End If
                Next

                ' dAmortization is reset for each row. dateRow advances with modAddTime and
                ' supplies the accrual date used in lookup keys. dateUseFASBstart advances with
                ' AddMonths and supplies the printed row date.
                Dim dAmortization As Double = 0.0
                Dim dateRow As Date = dateUseFASBstart
                ' Once any month has a paydown key, bPaydownsFound stays True for the rest of the
                ' call. It gates the lookup of paydowns keyed on the 31st.
                Dim bPaydownsFound As Boolean = False
                ' dPassThroughRate, from samRecord(39), is used for pass-through interest when
                ' samRecord(37) holds a scheduled rate date. Any applied rate change overwrites it
                ' with the new coupon.
                Dim dPassThroughRate As Double = CDbl(samRecord(39))
                Dim bRateUnchanged As Boolean = True
                ' sEIRComment collects the text passed to the EIR recalculation and is cleared or
                ' rebuilt after each use.
                Dim sEIRComment As String = samRecord(30) & " as of "
                ' The recon amounts are this loan's face, deferral and proceeds as they stand.
                ' They are copied into, or added to, dVALREREL80ReconAmounts as the loan enters,
                ' renews, pays down and leaves the calendar period.
                Dim dReconFace As Double = dCF
                Dim dReconDeferral As Double = dDF
                Dim dReconProceeds As Double = dCF - dDF
                Dim dReconSection As Double = 0.0
                ' For fee columns 1 to 4, the proceeds come from dTrackOriginalAndNewProceeds. The
                ' renewal code in this function sets it only for fee column 0, so this reads a
                ' value left by an earlier call.
                If iFeeColumn > 0 Then
                    dReconProceeds = dTrackOriginalAndNewProceeds
                End If

                For i = 0 To al3Q.Count - 1
                    Dim sRowDate As String = ChangeDateToMDY(dateUseFASBstart)

                    'Reconciliation amounts for the calendar period.
                    If Not bmVALREREL80isVALREREL82 AndAlso dReconSection = 0.0 Then
                        ' While dReconSection is 0, a row in a month before the calendar start
                        ' overwrites row 1 of dVALREREL80ReconAmounts, but only if samRecord(51)
                        ' is not before the period start. Row 1 therefore ends up with the values
                        ' of the last month before the period. The first row inside the period
                        ' sets dReconSection to 1, and events after that add into rows 2 to 4.
                        ' Columns 2, 6 and 7 hold deferral, face and proceeds.
                        If modDateYYMM(sRowDate) <= modDateYYMM(sVALREREL80CalendarStartMonth) Then
                            ' In the start month itself, row 2 is filled only when the record's
                            ' start month lies between this row's month and the period end, that
                            ' is, when the loan begins in the period.
                            If modDateYYMM(sRowDate) = modDateYYMM(sVALREREL80CalendarStartMonth) Then
                                dReconSection = 1.0
                                If modDateYYMM(samRecord(3)) >= modDateYYMM(sRowDate) AndAlso modDateYYMM(samRecord(3)) <= modDateYYMM(sVALREREL80CalendarEndMonth) Then
                                    dVALREREL80ReconAmounts(2, 2) = dReconDeferral
                                    dVALREREL80ReconAmounts(2, 6) = dReconFace
                                    dVALREREL80ReconAmounts(2, 7) = dReconProceeds
                                End If
                            ElseIf modDateYYMM(samRecord(51)) >= modDateYYMM(sVALREREL80CalendarStartMonth) Then
                                dVALREREL80ReconAmounts(1, 2) = dReconDeferral
                                dVALREREL80ReconAmounts(1, 6) = dReconFace
                                dVALREREL80ReconAmounts(1, 7) = dReconProceeds
                            End If
                        ElseIf modDateYYMM(sRowDate) <= modDateYYMM(sVALREREL80CalendarEndMonth) Then
                            ' A first row already past the period start but not past its end opens
                            ' the section and records the loan in row 2.
                            dReconSection = 1.0
                            dVALREREL80ReconAmounts(2, 2) = dReconDeferral
                            dVALREREL80ReconAmounts(2, 6) = dReconFace
                            dVALREREL80ReconAmounts(2, 7) = dReconProceeds
                        End If
                    End If

                    Dim dRenewalToNow As Double = 0.0
                    Dim dRenewalAdjustment As Double = 0.0
                    Dim sMaturityDate As String = samRecord(22)
                    Dim dNewRate As Double = 0.0
                    Dim bRateChange As Boolean = False
                    Dim sRateSplit As String() = Nothing
                    Dim dRateChangeDay As Double = 0.0
                    Dim sRateChangeDate As String = ""
                    ' dDays and dYearDays come from this month's al3Q entry. sDaySplit(2), the
                    ' month length, is the last day of the first month's daily loop and is printed
                    ' in each row.
                    Dim sDaySplit As String() = Split(CStr(al3Q(i)), CStr(cmChar), -1, CompareMethod.Text)
                    Dim dDays As Double = CDbl(sDaySplit(0))
                    Dim dYearDays As Double = CDbl(sDaySplit(1))
                    Dim bSaleNow As Boolean = False

                    ' When the sale falls in this row's month, accrual stops before the sale day.
                    ' In the first row the days are sale day minus start day, so a start on the
                    ' 5th and a sale on the 12th give 7. In later rows the days are capped at sale
                    ' day minus one, so a sale on the 10th gives 9. A negative result becomes 0.
                    If bSaleThisMonth AndAlso modDateYYMM(ChangeDateToMDY(dateUseFASBstart)) = modDateYYMM(ChangeDateToMDY(dSaleEarly)) Then 'compares the sell month to this month.
                        Dim bFirstDayThisMEorEarly As Boolean = True
                        Try
                            ' A sale date later than samRecord(43) by modDateYYYY is not applied
                            ' here. A samRecord(43) that cannot be compared is ignored by the
                            ' empty Catch.
                            If samRecord(43) <> "" AndAlso modDateYYYY(ChangeDateToMDY(dSaleEarly)) > modDateYYYY(samRecord(43)) Then
                                bFirstDayThisMEorEarly = False
                            End If
                        Catch ex As Exception
                        End Try
                        If bFirstDayThisMEorEarly Then
                            bSaleNow = True
                            If dDays > 0.0 Then
                                Dim dSaleDay As Double = dSaleEarly.Day
                                If i = 0 Then
                                    dDays = dSaleDay - dateUseFASBstart.Day
                                Else
                                    dSaleDay -= 1
                                    If dDays > dSaleDay Then
                                        dDays = dSaleDay
                                    End If
                                End If
                                If dDays < 0.0 Then
                                    dDays = 0.0
                                End If
                            End If
                        End If
                    End If

                    ' dDaysOldRate holds this month's days for the whole-month branch. dNextRate
                    ' starts equal to the coupon and is replaced whenever a change is applied.
                    Dim dDaysOldRate As Double = dDays
                    Dim dDaysNewRate As Double = 0.0
                    Dim dNextRate As Double = dSCI
                    ' The first row keeps the start date, and each later row moves dateRow one
                    ' modAddTime step.
                    If i > 0 Then
                        dateRow = modAddTime(dateRow, 1, 1)
                    End If
                    ' The lookup keys below are the handle, then smdot, then characters 6-9 and
                    ' 0-1 of this string, which the code reads as year and month. Day keys add a
                    ' two-digit day. For handle L7 in month 03 of year Y, the month key is L7 &
                    ' smdot & Y & 03, and day 9 of that month is the same key followed by 09.
                    Dim sRowAccrualDate As String = ChangeDateToMDY(dateRow)
                    Dim bPaydown As Boolean = False
                    Dim dScheduledRateDay As Double = 0.0
                    ' During EIR recalculation the scheduled change is cleared for the rest of the
                    ' call, not just this row, because sRateChange is one local shared by all
                    ' rows.
                    If ModFASBConvertibleCostBasis.bmRecalculatingCostBasisEIR Then
                        sRateChange = ""
                    End If
                    Dim bScheduledRateThisMonth As Boolean = False
                    bRateUnchanged = True
                    ' A scheduled change in this accrual month records its day from characters 3-4
                    ' of sRateChange. If a sale also falls in this row and the change is not
                    ' before the sale month, the change is dropped. bPaydown is then set so the
                    ' row still goes through the day-by-day branch.
                    If Trim(sRateChange) <> "" AndAlso modDateYYMM(sRowAccrualDate) = modDateYYMM(sRateChange) Then
                        dScheduledRateDay = CDbl(sRateChange.Substring(3, 2))
                        bScheduledRateThisMonth = True
                        If bSaleNow AndAlso modDateYYMM(sRateChange) >= modDateYYMM(ChangeDateToMDY(dSaleEarly)) Then
                            bScheduledRateThisMonth = False
                            bPaydown = True
                        End If
                    End If

                    ' The transaction text is rebuilt for each row. Renewal, paydown and rate
                    ' entries are joined into sTransactionCodeOriginal with smsquare between them.
                    sTransactionCodeOriginal = ""
                    sTransactionCode = ""
                    Dim dInterest As Double = 0.0
                    ' The SincePaydown and SinceRenewal accumulators hold yield and interest
                    ' accrued since the last paydown or renewal. This lets the book value at an
                    ' event include amortization not yet posted to dCFOriginal.
                    Dim dYieldSincePaydown As Double = 0.0
                    Dim dYieldSinceRenewal As Double = 0.0
                    Dim dYieldInterest As Double = 0.0
                    Dim dInterestSincePaydown As Double = 0.0
                    Dim dInterestSinceRenewal As Double = 0.0
                    Dim dPassThroughInterest As Double = 0.0
                    Dim sInterest As String = "0.00"
                    Dim sYieldInterest As String = "0.00"
                    Dim sPassThroughInterest As String = "0.00"
                    Dim bAmortizeNow As Boolean = False
                    Dim dAccrual As Double = 0.0
                    Dim bRenewal As Boolean = False

                    ' Renewal months are found with a month key built from the handle with its
                    ' trailing star removed and everything from the first smdiamond cut off.
                    ' Replace removes every occurrence of that character, not only the last one.
                    ' An accrual date string too short for Substring throws, and the Catch counts
                    ' it as no renewal.
                    If Not bmVALREREL80isVALREREL82 AndAlso alVALREREL80MerchantRenewalKeys.Count > 0 Then
                        Dim sRenewalHandle As String = samRecord(30)
                        If sRenewalHandle.Substring(Len(sRenewalHandle) - 1, 1) = "*" Then
                            sRenewalHandle = sRenewalHandle.Replace(sRenewalHandle.Substring(Len(sRenewalHandle) - 1, 1), "")
                        End If
                        If InStr(sRenewalHandle, smdiamond) > 0 Then
                            sRenewalHandle = Trim(Split(sRenewalHandle, smdiamond, -1, CompareMethod.Text)(0))
                        End If
                        If Not ModFASBConvertibleCostBasis.bmRecalculatingCostBasisEIR AndAlso alVALREREL80MerchantRenewalKeys.Count > 0 Then
                            Try
                                Dim sRenewalKey As String = sRenewalHandle
                                sRenewalKey = sRenewalKey & smdot & sRowAccrualDate.Substring(6, 4) & sRowAccrualDate.Substring(0, 2)
                                If alVALREREL80MerchantRenewalKeys.IndexOf(sRenewalKey) >= 0 Then
                                    bRenewal = True
                                End If
                            Catch ex As Exception
                                bRenewal = False
                            End Try
                        End If
                    End If

                    Dim dPaydownAmount As Double = 0.0
                    Dim dPaydownDay As Double = 0.0
                    Dim dPaydownDeferral As Double = 0.0
                    Dim dPaydownDeferralTotal As Double = 0.0
                    Dim sPaydownSplit As String() = Nothing
                    Dim sPaydownDate As String = ""
                    ' sHandle is used for the paydown, rate and renewal day keys. It falls back to
                    ' Default when blank, and it is cut at the first smdiamond before its trailing
                    ' star is removed.
                    Dim sHandle As String = samRecord(30)
                    If Trim(sHandle) = "" Then
                        sHandle = "Default"
                    End If
                    If InStr(sHandle, smdiamond) > 0 Then
                        sHandle = Trim(Split(sHandle, smdiamond, -1, CompareMethod.Text)(0))
                    End If
                    If sHandle.Substring(Len(sHandle) - 1, 1) = "*" Then
                        sHandle = sHandle.Replace(sHandle.Substring(Len(sHandle) - 1, 1), "")
                    End If

                    ' A month-key hit only flags the row. The exact days are found with day keys
                    ' inside the daily loop.
                    If Not ModFASBConvertibleCostBasis.bmRecalculatingCostBasisEIR AndAlso alFASBLoanPaydownNumbers.Count > 0 Then
                        Try
                            Dim sPaydownKey As String = sHandle
                            sPaydownKey = sPaydownKey & smdot & sRowAccrualDate.Substring(6, 4) & sRowAccrualDate.Substring(0, 2)
                            If alFASBLoanPaydownNumbers.IndexOf(sPaydownKey) >= 0 Then
                                bPaydown = True
                                bPaydownsFound = True
                            End If
                        Catch ex As Exception
                            dPaydownDeferral = 0.0
                            dPaydownAmount = 0.0
                            dPaydownDay = 0.0
                        End Try
                    End If

                    ' Loan-specific rate changes are looked up by handle when samRecord(48) is
                    ' blank. Otherwise samRecord(48), upper-cased, names an index whose values are
                    ' keyed in ModFASB.alFASBOtherKey. A hit on either only flags the month.
                    If Not ModFASBConvertibleCostBasis.bmRecalculatingCostBasisEIR AndAlso bmCostBasisRateChangeOkay Then
                        Try
                            Dim sRateKey As String = sHandle
                            If Trim(samRecord(48)) = "" Then
                                If alFASBLoanRateChangeNumbers.Count > 0 Then
                                    sRateKey = sRateKey & smdot & sRowAccrualDate.Substring(6, 4) & sRowAccrualDate.Substring(0, 2)
                                    Dim iRateIndex As Integer = alFASBLoanRateChangeNumbers.IndexOf(sRateKey)
                                    If iRateIndex >= 0 Then
                                        bRateChange = True
                                        dRateChangeDay = 0.0
                                    End If
                                End If
                            ElseIf ModFASB.alFASBOtherKey.Count > 0 Then
                                sRateKey = UCase(samRecord(48)) & smdot & sRowAccrualDate.Substring(6, 4) & sRowAccrualDate.Substring(0, 2)
                                Dim iOtherIndex As Integer = ModFASB.alFASBOtherKey.IndexOf(sRateKey)
                                If iOtherIndex >= 0 Then
                                    bRateChange = True
                                    dRateChangeDay = 0.0
                                End If
                            End If
                        Catch ex As Exception
                            dNewRate = 0.0
                            bRateChange = False
                            dRateChangeDay = 0.0
                            sRateChangeDate = ""
                        End Try
                    End If

                    dAmortization = 0.0
                    Dim dRateBefore As Double
                    Dim dPriorAmount As Double

                    ' An event month is computed day by day so that each paydown, renewal or rate
                    ' change takes effect on its own day. Interest and yield accrue per day on the
                    ' balances then in force.
                    If bPaydown Or bRateChange Or bRenewal Then
                        'Day by day: renewals, paydowns and rate changes happen on their own days.
                        Dim dVarianceReduction As Double = 0.0
                        Dim iDayNumber As Integer
                        ' Days run from 1 to the month's day count. The first row instead starts
                        ' on the start day, from characters 3-4 of samRecord(3), and ends on the
                        ' month length. When a sale cuts the first row short, it ends on start day
                        ' plus dDays minus 1.
                        Dim iStartDay As Integer = 1
                        Dim iEndDay As Integer = CInt(dDays)
                        If i = 0 Then
                            iStartDay = CInt(samRecord(3).Substring(3, 2))
                            If Not bSaleNow Then
                                iEndDay = CInt(sDaySplit(2))
                            Else
                                Try
                                    iEndDay = iStartDay + iEndDay - 1
                                    If dSaleEarly.Day <= dPaydownDay Then
                                        dPaydownAmount = 0.0
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        ElseIf bSaleNow Then
                            Try
                                If dSaleEarly.Day <= dPaydownDay Then
                                    dPaydownAmount = 0.0
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                        ' dDays is recounted by the loop, so it shows the days actually accrued
                        ' after an early exit or payoff. dBookValue is the daily yield base and
                        ' starts at the current book.
                        dDays = 0.0
                        dPaydownDeferralTotal = 0.0
                        Dim dBookValue As Double = dCFOriginal
                        Dim dPriorAmortization As Double

                        For iDayNumber = iStartDay To iEndDay
                            dDays += 1
                            ' Paydown details are cleared each day, so only a paydown keyed to
                            ' this exact day is applied.
                            dPaydownDay = 0.0
                            dPaydownAmount = 0.0
                            sPaydownDate = ""

                            If bRenewal Then
                                Dim iRenewDay As Integer = 0
                                Dim iLastRenewDay As Integer = iDayNumber
                                ' On the 360 basis, when day 30 ends a 31-day month, the renewal
                                ' lookup also checks the 31st. A renewal dated the 31st is
                                ' therefore applied on day 30.
                                If iDayNumber = 30 AndAlso iEndDay = 30 AndAlso iPerYearDivisor = 360 AndAlso Date.DaysInMonth(dateRow.Year, dateRow.Month) > 30 Then
                                    iLastRenewDay += 1
                                End If
                                For iRenewDay = iDayNumber To iLastRenewDay
                                    Dim sRenewKey As String = sHandle & smdot & sRowAccrualDate.Substring(6, 4) & sRowAccrualDate.Substring(0, 2) & Format(iRenewDay, "00")
                                    Dim iRenewIndex As Integer = alVALREREL80MerchantRenewalKeys.IndexOf(sRenewKey)
                                    If iRenewIndex >= 0 Then
                                        ' The renewal data fields, split on smdot, are: 0 the
                                        ' label shown first in the entry, 1 new face, 2 renewal
                                        ' date, 3 new maturity, 4 fee, 5 proceeds, and 6 to 9 the
                                        ' fees for columns 1 to 4.
                                        Dim sRenewSplit As String() = Split(CStr(alVALREREL80MerchantRenewalData(iRenewIndex)), smdot, -1, CompareMethod.Text)
                                        Dim bRecalcEIR As Boolean = False
                                        Dim dNewFace As Double = CDbl(sRenewSplit(1))
                                        Dim sRenewDate As String = sRenewSplit(2)
                                        Dim sNewMaturity As String = sRenewSplit(3)
                                        Dim dNewFee As Double = CDbl(sRenewSplit(4))
                                        Dim dNewProceeds As Double = CDbl(sRenewSplit(5))
                                        ' In multiple-fee mode, fee columns 1 to 4 take their fee
                                        ' from fields 6 to 9, and column 0 keeps field 4.
                                        If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                                            Select Case iFeeColumn
                                                Case 1
                                                    dNewFee = CDbl(sRenewSplit(6))
                                                Case 2
                                                    dNewFee = CDbl(sRenewSplit(7))
                                                Case 3
                                                    dNewFee = CDbl(sRenewSplit(8))
                                                Case 4
                                                    dNewFee = CDbl(sRenewSplit(9))
                                            End Select
                                        End If
                                        Dim sNewFace As String = ""
                                        ' dRenewBook is the book value as of the renewal: the last
                                        ' posted book plus the yield minus the interest accrued
                                        ' since the last renewal.
                                        Dim dRenewBook As Double = dBookValue
                                        Dim dRenewToNow As Double = dBookValue
                                        dRenewBook += dYieldSinceRenewal - dInterestSinceRenewal

                                        ' With a fee, the recon amounts switch to the new terms.
                                        ' For fee column 0 the fee is treated as proceeds and the
                                        ' deferral is face minus fee, so face 100,000 with fee
                                        ' 97,000 gives deferral 3,000 and proceeds 97,000. For
                                        ' other columns the fee is the deferral. Inside the
                                        ' period, the new amounts are added to row 2 and the old
                                        ' ones to row 4 before they are replaced.
                                        If dNewFee <> 0.0 Then
                                            If iFeeColumn = 0 Then
                                                If dReconSection = 0.0 Then
                                                    dReconDeferral = dNewFace - dNewFee
                                                    dReconFace = dNewFace
                                                    dReconProceeds = dNewFee
                                                End If
                                                If dReconSection = 1.0 Then
                                                    dVALREREL80ReconAmounts(2, 2) += (dNewFace - dNewFee)
                                                    dVALREREL80ReconAmounts(2, 6) += dNewFace
                                                    dVALREREL80ReconAmounts(2, 7) += dNewFee
                                                    dVALREREL80ReconAmounts(4, 2) += dReconDeferral
                                                    dVALREREL80ReconAmounts(4, 6) += dReconFace
                                                    dVALREREL80ReconAmounts(4, 7) += dReconProceeds
                                                    dReconDeferral = dNewFace - dNewFee
                                                    dReconFace = dNewFace
                                                    dReconProceeds = dNewFee
                                                End If
                                            Else
                                                If dReconSection = 0.0 Then
                                                    dReconDeferral = dNewFee
                                                    dReconFace = dNewFace
                                                    dReconProceeds = 0.0
                                                End If
                                                If dReconSection = 1.0 Then
                                                    dVALREREL80ReconAmounts(2, 2) += dNewFee
                                                    dVALREREL80ReconAmounts(2, 6) += dNewFace
                                                    dVALREREL80ReconAmounts(2, 7) += dNewProceeds
                                                    dVALREREL80ReconAmounts(4, 2) += dReconDeferral
                                                    dVALREREL80ReconAmounts(4, 6) += dReconFace
                                                    dVALREREL80ReconAmounts(4, 7) += dReconProceeds
                                                    dReconDeferral = dNewFee
                                                    dReconFace = dNewFace
                                                    dReconProceeds = dNewProceeds
                                                End If
                                            End If
                                        End If

                                        ' dRenewToNow becomes the amortization accrued since the
                                        ' last renewal, signed by direction. With bPayment True,
                                        ' yield 500 and interest 300 since renewal give 200. With
                                        ' bPayment False the same figures give -200. dRenewalToNow
                                        ' sums these over the renewals in the row.
                                        If Not bPayment Then
                                            dRenewToNow -= dRenewBook
                                        Else
                                            dRenewToNow = dRenewBook - dRenewToNow
                                        End If
                                        Dim sToNow As String = ""
                                        sToNow = "ToNow: " & Format(dRenewToNow, "#,##0.00")
                                        dRenewalToNow += dRenewToNow
                                        Dim dOldFace As Double = dCF
                                        Dim dDeferralNow As Double = 0.0
                                        ' dDeferralNow is the deferral still unamortized under the
                                        ' old terms, taken as face minus book or book minus face
                                        ' depending on bPayment. Inside the period it is also
                                        ' added to recon cell (3, 7), but only when bPayment is
                                        ' True and there is a fee.
                                        If Not bPayment Then
                                            dDeferralNow = dRenewBook - dCF
                                        Else
                                            dDeferralNow = dCF - dRenewBook
                                            If dReconSection = 1.0 AndAlso dNewFee <> 0.0 Then
                                                dVALREREL80ReconAmounts(3, 7) += dDeferralNow
                                            End If
                                        End If
                                        Dim dNewDeferral As Double = dDeferralNow
                                        Dim sBookValue As String = Format(dRenewBook, "#,##0.00")
                                        Dim dNewBook As Double = dRenewBook
                                        Dim sDeferralNow As String = Format(dDeferralNow, "#,##0.00")
                                        Dim dFeeShown As Double = 0.0
                                        ' A renewal without a fee keeps face and posted book. It
                                        ' only brings dBookValue up to the renewal book and
                                        ' recalculates the EIR.
                                        If dNewFee = 0.0 Then
                                            dNewBook = dRenewBook
                                            dBookValue = dRenewBook
                                            bRecalcEIR = True
                                        Else
                                            ' The shared running totals grow by the new terms. For
                                            ' column 0, face minus fee goes to deferral and the
                                            ' fee goes to proceeds. For other columns the fee goes
                                            ' to deferral. In either case the new face is added to
                                            ' the balance total.
                                            If iFeeColumn = 0 Then
                                                dVALREREL80TrackRunningOriginalAndNewDeferralFees += dNewFace - dNewFee
                                                dVALREREL80TrackRunningOriginalAndNewProceeds += dNewFee
                                            Else
                                                dVALREREL80TrackRunningOriginalAndNewDeferralFees += dNewFee
                                            End If
                                            dVALREREL80TrackRunningOriginalAndNewLoanBalances += dNewFace
                                            ' Only fee columns 0 to 4 are handled here. Any other
                                            ' value leaves face, book and yield unchanged for this
                                            ' renewal, though the totals above have already grown.
                                            Select Case iFeeColumn
                                                Case 0 To 4
                                                    ' The since-paydown and since-renewal accruals
                                                    ' restart, because the book is rebuilt from the new
                                                    ' terms.
                                                    dYieldSincePaydown = 0.0
                                                    dInterestSincePaydown = 0.0
                                                    dYieldSinceRenewal = 0.0
                                                    dInterestSinceRenewal = 0.0
                                                    If dCF <> dNewFace Then
                                                        sNewFace = Format(dNewFace, "#,##0.00")
                                                    End If
                                                    dCF = dNewFace
                                                    If dNewFee <> 0.0 Then
                                                        ' Column 0 treats the fee as the new book before the
                                                        ' carry-over below. The fee shown is the gap between
                                                        ' face and fee, made positive.
                                                        If iFeeColumn = 0 Then
                                                            dCFOriginal = dNewFee
                                                            dFeeShown = dCF - dNewFee
                                                            If dFeeShown < 0.0 Then
                                                                dFeeShown *= -1.0
                                                            End If
                                                        Else
                                                            ' For other columns, unless samRecord(6) is D or P,
                                                            ' the fee's sign sets the direction. A negative fee
                                                            ' is made positive and sets bPayment True; a
                                                            ' positive fee sets it False. The new book is face
                                                            ' plus fee when bPayment is False and face minus fee
                                                            ' when it is True.
                                                            Dim sPaymentType As String = UCase(samRecord(6))
                                                            If sPaymentType <> "D" AndAlso sPaymentType <> "P" Then
                                                                If dNewFee < 0.0 Then
                                                                    dNewFee *= -1.0
                                                                    bPayment = True
                                                                Else
                                                                    bPayment = False
                                                                End If
                                                            End If
                                                            dFeeShown = dNewFee
                                                            If Not bPayment Then
                                                                dCFOriginal = dNewFace + dNewFee
                                                            Else
                                                                dCFOriginal = dNewFace - dNewFee
                                                            End If
                                                        End If
                                                        ' The cumulative printed amortization restarts from
                                                        ' minus the amortization accrued since renewal. This
                                                        ' offsets the renewal part that dRenewalAdjustment
                                                        ' adds to this row's printed amortization.
                                                        dFaceOriginalPlusDeferralPayments = 0.0
                                                        dFaceOriginalPlusDeferralPayments -= dRenewalToNow
                                                    End If
                                                    ' The old unamortized deferral carries into the new
                                                    ' book. Example with bPayment True and column 0: old
                                                    ' face 100,000 and renewal book 98,000 leave 2,000.
                                                    ' A new face of 120,000 with fee 117,000 then gives
                                                    ' book 117,000 - 2,000 = 115,000 and a new deferral
                                                    ' of 5,000.
                                                    If Not bPayment Then
                                                        dCFOriginal += dDeferralNow
                                                    Else
                                                        dCFOriginal -= dDeferralNow
                                                    End If
                                                    dBookValue = dCFOriginal
                                                    dNewBook = dCFOriginal
                                                    If Not bPayment Then
                                                        dNewDeferral = dCFOriginal - dCF
                                                    Else
                                                        dNewDeferral = dCF - dCFOriginal
                                                    End If
                                                    ' The new deferral is written back to samRecord(8).
                                                    ' The amortization accrued since renewal is moved
                                                    ' out of dAmortization, which posts to book. It goes
                                                    ' into dRenewalAdjustment, which is added back only
                                                    ' to the printed amortization.
                                                    dDF = dNewDeferral
                                                    samRecord(8) = Format(dDF, "#,##0.00")
                                                    dDFstart = dDF
                                                    dRenewalAdjustment += dRenewalToNow
                                                    dAmortization -= dRenewalToNow
                                                    bRecalcEIR = True
                                            End Select
                                        End If
                                        Dim sNewEIR As String = ""
                                        ' samRecord(22) takes the new maturity before the EIR is
                                        ' recalculated, and the rate-change code later compares
                                        ' against it. The recalculation receives the comment,
                                        ' renewal date, coupon, new face, new book and variance.
                                        If bRecalcEIR Then
                                            Dim dNewEIR As Double = 0.0
                                            samRecord(22) = sNewMaturity
                                            sEIRComment = sEIRComment & " " & ShowAnyDate(sRenewDate)
                                            dNewEIR = ModFASBConvertibleCostBasis.modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR(sEIRComment, sRenewDate, dNextRate, dCF, dNewBook, dOriginalVariance)
                                            ' A result below -9999 means the recalculation failed.
                                            ' If that happens in the maturity month, a positive
                                            ' book gets a flat 999 and the error message is
                                            ' cleared; otherwise the coupon is used.
                                            If dNewEIR < -9999.0 AndAlso modDateYYMM(sRenewDate) = modDateYYMM(sNewMaturity) Then
                                                If dNewBook > 0.0 Then
                                                    dNewEIR = 999.0
                                                    ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
                                                Else
                                                    dNewEIR = dNextRate
                                                End If
                                            End If
                                            ' A failure that remains sets face to 0, which ends
                                            ' the daily loop and closes the loan in this row. The
                                            ' insufficient-terms message is added only when the
                                            ' book is negative.
                                            If dNewEIR < -9999.0 Then
                                                dCF = 0.0
                                                If dNewBook < 0.0 Then
                                                    ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage & "New terms on " & ShowAnyDate(sRenewDate) & " are insufficient to capture Deferral balance of " & Format(dDeferralNow, "#,##0.00") & smFeed
                                                End If
                                            Else
                                                dYIELD = dNewEIR
                                                samRecord(16) = Format(dYIELD, "#0.00000")
                                                sNewEIR = "NewEIR= " & samRecord(16)
                                            End If
                                        End If
                                        sEIRComment = ""
                                        Dim sNewDeferral As String = Format(dNewDeferral, "#,##0.00")
                                        Dim sFeeShown As String = ""
                                        If dFeeShown <> 0.0 Then
                                            sFeeShown = Format(dFeeShown, "#,##0.00")
                                        End If
                                        ' The RENEWAL entry is a backslash-delimited record.
                                        ' Backslashes in the label become spaces so they cannot
                                        ' shift fields. Unused maturity and fee slots are filled
                                        ' with empty fields, so every RENEWAL entry has the same
                                        ' field count.
                                        Dim sRenewal As String = "RENEWAL"
                                        sRenewal = sRenewal & "\" & sRenewSplit(0).Replace("\", " ")
                                        sRenewal = sRenewal & "\" & ShowAnyDate(sRenewDate)
                                        sRenewal = sRenewal & "\" & Format(dOldFace, "#,##0.00")
                                        sRenewal = sRenewal & "\" & sNewEIR
                                        sRenewal = sRenewal & "\" & sDeferralNow
                                        sRenewal = sRenewal & "\" & sBookValue
                                        ' A new maturity is shown only when its modDateYYYY key
                                        ' differs from the maturity in force.
                                        If modDateYYYY(sNewMaturity) = modDateYYYY(sMaturityDate) Then
                                            sRenewal &= "\"
                                        Else
                                            sRenewal = sRenewal & "\NewMaturity= " & ShowAnyDate(sNewMaturity)
                                        End If
                                        sRenewal = sRenewal & "\" & sNewDeferral
                                        sRenewal = sRenewal & "\" & sToNow
                                        sRenewal = sRenewal & "\" & sFeeShown
                                        sRenewal = sRenewal & "\" & Format(dCF, "#,##0.00")
                                        sRenewal = sRenewal & "\" & Format(dNewBook, "#,##0.00")
                                        ' The shared tracking values feed later calls. Column 0
                                        ' sets proceeds to the fee and deferral fees to the fee
                                        ' shown. Other columns keep the fee as deferral fees and
                                        ' only change the label.
                                        sToNow = "New " & smVALREREL80BookValue & "="
                                        If dNewFee <> 0.0 Then
                                            dTrackOriginalAndNewDeferralFees = dNewFee
                                            Select Case iFeeColumn
                                                Case 0
                                                    dTrackOriginalAndNewProceeds = dNewFee
                                                    dTrackOriginalAndNewDeferralFees = dFeeShown
                                                Case 1
                                                    sToNow = "New Fee 2 (Excel P&Q)="
                                                Case 2
                                                    sToNow = "New Fee 3 (Excel T&U)="
                                                Case 3
                                                    sToNow = "New Fee 4 (Excel X&Y="
                                                Case 4
                                                    sToNow = "New Fee 5 (Excel AB&AC="
                                            End Select
                                            dTrackOriginalAndNewDeferralBalance = dNewDeferral
                                            sRenewal = sRenewal & "\" & sToNow
                                            sRenewal = sRenewal & "\" & Format(dNewFee, "#,##0.00")
                                        Else
                                            sRenewal &= "\\"
                                        End If
                                        sRenewal = sRenewal & "\" & sNewFace
                                        ' Later renewals in the same row compare against the
                                        ' maturity just set.
                                        sMaturityDate = sNewMaturity
                                        If sTransactionCodeOriginal = "" Then
                                            sTransactionCodeOriginal = sRenewal
                                        Else
                                            sTransactionCodeOriginal = sTransactionCodeOriginal & smsquare & sRenewal
                                        End If
                                    End If
                                Next
                            End If

                            ' The paydown data fields, split on smdot, are: 0 the label, 1 the
                            ' paydown date with its day in characters 3-4, and 2 the amount. Only
                            ' positive amounts are applied.
                            If bPaydown Then
                                Dim sPaydownDayKey As String = sHandle & smdot & sRowAccrualDate.Substring(6, 4) & sRowAccrualDate.Substring(0, 2) & Format(iDayNumber, "00")
                                Dim iPaydownIndex As Integer = alFASBLoanPaydownNumbers.IndexOf(sPaydownDayKey)
                                If iPaydownIndex >= 0 Then
                                    sPaydownSplit = Split(CStr(alFASBLoanPaydownAmounts(iPaydownIndex)), smdot, -1, CompareMethod.Text)
                                    Dim dPaydown As Double = CDbl(sPaydownSplit(2))
                                    If dPaydown > 0.0 Then
                                        dPaydownAmount = dPaydown
                                        dPaydownDay = CDbl(sPaydownSplit(1).Substring(3, 2))
                                        sPaydownDate = ShowAnyDate(sPaydownSplit(1))
                                    End If
                                End If
                            End If

                            ' dPaydownDay stays 0 when nothing was found for the day, and the
                            ' loop's days start at 1 or later, so this block runs only on a
                            ' paydown day.
                            If iDayNumber = CInt(dPaydownDay) Then
                                If dPaydownAmount > 0.0 Then
                                    Try
                                        ' The book is first brought up to date with the
                                        ' amortization since the last paydown. The deferral is
                                        ' then read off it in the direction bPayment gives.
                                        dBookValue += dYieldSincePaydown - dInterestSincePaydown
                                        Dim dDeferralBalance As Double = 0.0
                                        Dim dCostBasisPct As Double = CDbl(samRecord(44))
                                        If Not bPayment Then
                                            dDeferralBalance = dBookValue - dCF
                                        Else
                                            dDeferralBalance = dCF - dBookValue
                                        End If
                                        Dim dPaydownFace As Double = dPaydownAmount
                                        ' A paydown larger than face is applied as face when
                                        ' computing the pro-rata shares.
                                        If dPaydownFace > dCF Then
                                            dPaydownFace = dCF
                                        End If
                                        dPaydownDeferral = 0.0
                                        Dim sDeferralBefore As String = Format(Math.Abs(dDeferralBalance * 1.0), "#,##0.00")
                                        Dim sBookBefore As String = Format(dBookValue, "#,##0.00")
                                        If iDayNumber = 1 Then
                                            sDeferralBefore = ""
                                            sBookBefore = ""
                                        End If
                                        ' Each share is rounded to cents through Format and CDbl.
                                        ' Example with nothing accrued since the last paydown:
                                        ' face 100,000, book 96,000 and deferral 4,000 with a
                                        ' 25,000 paydown give a deferral share of 1,000 and a book
                                        ' cut of 24,000, leaving book at 72,000.
                                        If dDeferralBalance <> 0.0 Then
                                            dPaydownDeferral = dPaydownFace / dCF * dDeferralBalance
                                            dPaydownDeferral = CDbl(Format(dPaydownDeferral, "#,##0.00"))
                                        End If
                                        ' Inside the period the paydown is added to row 4: face
                                        ' and proceeds both by the face amount, and deferral by
                                        ' its share. The loan's recon amounts drop by the same
                                        ' amounts.
                                        If dReconSection = 1.0 Then
                                            dVALREREL80ReconAmounts(4, 2) += dPaydownDeferral
                                            dVALREREL80ReconAmounts(4, 6) += dPaydownFace
                                            dVALREREL80ReconAmounts(4, 7) += dPaydownFace
                                            dReconDeferral -= dPaydownDeferral
                                            dReconFace -= dPaydownFace
                                            dReconProceeds -= dPaydownFace
                                        End If
                                        Dim sBookAfter As String = ""
                                        ' After the pro-rata cut, the since-paydown accrual added
                                        ' above is taken off again, because the whole month's
                                        ' amortization is posted to dCFOriginal at the end of the
                                        ' row.
                                        If dBookValue > 0.0 Then
                                            Dim dBookReduction As Double = dPaydownFace / dCF * dBookValue
                                            dBookReduction = CDbl(Format(dBookReduction, "#,##0.00"))
                                            dBookValue -= dBookReduction
                                            sBookAfter = Format(dBookValue, "#,##0.00")
                                            dCFOriginal = dBookValue
                                            dCFOriginal -= dYieldSincePaydown - dInterestSincePaydown
                                            dBookValue -= dYieldSincePaydown - dInterestSincePaydown
                                        End If
                                        ' The deferral falls by the face share of the deferral net
                                        ' of the variance. The variance falls by the face share of
                                        ' itself and is set to 0 if that would carry it past zero.
                                        ' A variance of 2,000 with a 25% paydown becomes 1,500.
                                        If dDF > 0.0 Then
                                            Dim dDeferralReduction As Double = dPaydownFace / dCF * Math.Abs(dDeferralBalance - dOriginalVariance)
                                            dDeferralReduction = CDbl(Format(dDeferralReduction, "#,##0.00"))
                                            dDF -= dDeferralReduction
                                        End If
                                        Try
                                            If dOriginalVariance <> 0.0 Then
                                                dVarianceReduction = dPaydownFace / dCF * dOriginalVariance
                                                dVarianceReduction = CDbl(Format(dVarianceReduction, "#,##0.00"))
                                                dOriginalVariance -= dVarianceReduction
                                                dDeferralBalance -= dVarianceReduction
                                                If dDeferralBalance < 0.0 Then
                                                    dDeferralBalance *= -1.0
                                                End If
                                                If dVarianceReduction > 0.0 And dOriginalVariance < 0.0 Then
                                                    dOriginalVariance = 0.0
                                                End If
                                                If dVarianceReduction < 0.0 And dOriginalVariance > 0.0 Then
                                                    dOriginalVariance = 0.0
                                                End If
                                            End If
                                        Catch ex As Exception
                                        End Try
                                        Dim sDeferralReduction As String = Format(dPaydownDeferral, "#,##0.00")
                                        dPaydownDeferralTotal += dPaydownDeferral
                                        ' A payoff caps the amount at face and shows no deferral
                                        ' reduction. When face reaches zero without a sale, the
                                        ' payoff day is taken out of dDays.
                                        If dPaydownAmount >= dCF Then
                                            dPaydownAmount = dCF
                                            sDeferralReduction = "0.00"
                                        End If
                                        If dCF - dPaydownAmount <= 0.0 Or bSaleNow Then
                                            If Not bSaleNow Then
                                                dDays -= 1
                                            End If
                                            sDeferralBefore = ""
                                        End If
                                        ' The PAYDOWN entry is backslash-delimited. If the row has
                                        ' no yield or pass-through interest yet, its last three
                                        ' fields are empty. Otherwise they hold the pro-rating
                                        ' note, the face before the paydown and the book-to-face
                                        ' gap after it, so field positions stay fixed. If the book
                                        ' was not positive, sBookAfter is empty, CDbl throws and
                                        ' the inner Catch leaves the entry out.
                                        Try
                                            If dPaydownAmount > 0.0 Then
                                                Dim dProRated As Double = dCF - dPaydownAmount - CDbl(sBookAfter)
                                                If Not bPayment Then
                                                    dProRated = CDbl(sBookAfter) - (dCF - dPaydownAmount)
                                                End If
                                                Dim sPaydown As String = "PAYDOWN\" & sPaydownSplit(0).Replace("\", " ") & "\" & ShowAnyDate(sPaydownSplit(1)) & "\" & Format(dPaydownAmount, "#,##0.00") & "\" & Format(dCF - dPaydownAmount, "#,##0.00") & "\" & sDeferralReduction
                                                sPaydown = sPaydown & "\" & sBookAfter
                                                sPaydown = sPaydown & "\" & sPaydownDate & "\" & sDeferralBefore & "\" & sBookBefore
                                                If dYieldInterest = 0.0 And dPassThroughInterest = 0.0 Then
                                                    sPaydown &= "\\\"
                                                Else
                                                    sPaydown = sPaydown & "\Interest is pro-rated\" & Format(dCF, "#,##0.00") & "\" & Format(dProRated, "#,##0.00")
                                                End If
                                                If sTransactionCodeOriginal = "" Then
                                                    sTransactionCodeOriginal = sPaydown
                                                Else
                                                    sTransactionCodeOriginal = sTransactionCodeOriginal & smsquare & sPaydown
                                                End If
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    Catch ex As Exception
                                        dPaydownDeferral = 0.0
                                    End Try
                                End If
                                ' Face drops by the paydown. Paying face down to zero while
                                ' samRecord(31) holds a date adds an error message, which stops
                                ' both loops. The since-paydown accruals restart.
                                dCF -= dPaydownAmount
                                If dCF = 0.0 AndAlso samRecord(31) <> "" Then
                                    ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage & "Record has a Sale/Payoff date but Paydown is driving " & smVALREREL80FaceValue & " to zero beforehand.  Remove the date or alter the Paydown." & smFeed
                                End If
                                samRecord(42) = Format(dCF, "#,##0.00")
                                dPaydownAmount = 0.0
                                dYieldSincePaydown = 0.0
                                dInterestSincePaydown = 0.0
                            End If

                            ' On a rate-change day, the loan list supplies the date in field 1 and
                            ' the rate in field 2. The index list supplies an index value, to
                            ' which the margin in samRecord(49) is added, and the change date is
                            ' this day in the accrual month. In both cases sRateSplit(0) is the
                            ' text shown in the entry.
                            If bRateChange Then
                                dPaydownDay = 0.0
                                Dim sRateDayKey As String = sHandle & smdot & sRowAccrualDate.Substring(6, 4) & sRowAccrualDate.Substring(0, 2) & Format(iDayNumber, "00")
                                Dim iRateDayIndex As Integer = 0
                                If samRecord(48) = "" Then
                                    iRateDayIndex = alFASBLoanRateChangeNumbers.IndexOf(sRateDayKey)
                                    If iRateDayIndex >= 0 Then
                                        sRateSplit = Split(CStr(alFASBLoanRateChangeRates(iRateDayIndex)), smdot, -1, CompareMethod.Text)
                                        dNewRate = CDbl(sRateSplit(2))
                                        bRateChange = True
                                        dRateChangeDay = CDbl(sRateSplit(1).Substring(3, 2))
                                        sRateChangeDate = sRateSplit(1)
                                        sEIRComment = samRecord(30) & " as of "
                                        sEIRComment = sEIRComment & " " & ShowAnyDate(sRateChangeDate) & ", new rate of " & sRateSplit(2)
                                    End If
                                Else
                                    sRateDayKey = UCase(samRecord(48)) & smdot & sRowAccrualDate.Substring(6, 4) & sRowAccrualDate.Substring(0, 2) & Format(iDayNumber, "00")
                                    iRateDayIndex = ModFASB.alFASBOtherKey.IndexOf(sRateDayKey)
                                    If iRateDayIndex >= 0 Then
                                        Dim sIndexValue As String = CStr(ModFASB.alFASBOtherData(iRateDayIndex))
                                        dNewRate = CDbl(sIndexValue)
                                        Dim dIndexMargin As Double = CDbl(samRecord(49))
                                        dNewRate = dNewRate + dIndexMargin
                                        sRateSplit = Split("Index " & samRecord(48) & " Value: " & sIndexValue & "  New rate: " & Format(dNewRate, "#0.00000") & smdot & "more info", smdot, -1, CompareMethod.Text)
                                        bRateChange = True
                                        dRateChangeDay = iDayNumber
                                        sRateChangeDate = sRowAccrualDate.Substring(0, 3) & Format(iDayNumber, "00") & sRowAccrualDate.Substring(5, 5)
                                        sEIRComment = samRecord(30) & " as of "
                                        sEIRComment = sEIRComment & " " & ShowAnyDate(sRateChangeDate) & ", new rate of " & sIndexValue
                                    End If
                                End If
                                ' The change applies on its day only when the rate differs and
                                ' face remains. Coupon, pass-through rate and next rate all take
                                ' the new rate. The book is brought up to the change day with the
                                ' since-renewal accruals, and the EIR is recalculated under the
                                ' renewal's failure rules, here checked against samRecord(22).
                                If iDayNumber = dRateChangeDay AndAlso dSCI <> dNewRate AndAlso dCF > 0.0 Then
                                    dSCI = dNewRate
                                    dPassThroughRate = dSCI
                                    dNextRate = dSCI
                                    samRecord(1) = Format(dSCI, "#0.00000")
                                    dRateChangeDay = 0.0
                                    bRateUnchanged = False
                                    Dim dRateEIR As Double = 0.0
                                    Dim dRateBook As Double = dCFOriginal
                                    dRateBook += dYieldSinceRenewal - dInterestSinceRenewal
                                    Dim dRateDeferral As Double = dCF - dRateBook
                                    If Not bPayment Then
                                        dRateDeferral = dRateBook - dCF
                                    End If
                                    dRateEIR = ModFASBConvertibleCostBasis.modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR(sEIRComment, sRateChangeDate, dNextRate, dCF, dRateBook, dOriginalVariance)
                                    If dRateEIR < -9999.0 AndAlso modDateYYMM(sRateChangeDate) = modDateYYMM(samRecord(22)) Then
                                        If dRateBook > 0.0 Then
                                            dRateEIR = 999.0
                                            ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
                                        Else
                                            dRateEIR = dNextRate
                                        End If
                                    End If
                                    If dRateEIR < -9999.0 Then
                                        dCF = 0.0
                                    Else
                                        sEIRComment = ""
                                        dYIELD = dRateEIR
                                        samRecord(16) = Format(dYIELD, "#0.00000")
                                        ' The RATE entry fields are: marker, date with label,
                                        ' coupon, yield, raw change date, book, face and deferral.
                                        sTransactionCode = "RATE\" & ShowAnyDate(sRateChangeDate) & " " & sRateSplit(0).Replace("\", " ")
                                        sTransactionCode = sTransactionCode & "\" & Format(dSCI, "#0.00000")
                                        sTransactionCode = sTransactionCode & "\" & Format(dYIELD, "#0.00000")
                                        sTransactionCode = sTransactionCode & "\" & sRateChangeDate & "\" & Format(dRateBook, "#,##0.00") & "\" & Format(dCF, "#,##0.00") & "\" & Format(dRateDeferral, "#,##0.00")
                                        If sTransactionCodeOriginal = "" Then
                                            sTransactionCodeOriginal = sTransactionCode
                                        Else
                                            sTransactionCodeOriginal = sTransactionCodeOriginal & smsquare & sTransactionCode
                                        End If
                                        sTransactionCode = ""
                                    End If
                                End If
                            End If

                            'Collect every day's accrual.
                            If dCF > 0.0 Then
                                ' Interest accrues daily at the coupon: face 100,000 at 6 on a
                                ' 360-day year adds about 16.67 per day. dAccrual adds the same
                                ' amount, but in bond accrual mode it is reset to 0 on each day
                                ' whose modDateYYYY key is below fileFASBMonth's. It therefore
                                ' counts from the first day not before that date, and the mode is
                                ' then switched off.
                                dInterest += dCF * (dSCI / 100.0) * 1.0 / dYearDays
                                dAccrual += dCF * (dSCI / 100.0) * 1.0 / dYearDays
                                If ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual Then
                                    Dim sAccrualDay As String = sRowAccrualDate.Substring(0, 3) & Format(iDayNumber, "00") & sRowAccrualDate.Substring(5, 5)
                                    If modDateYYYY(fileFASBMonth) > modDateYYYY(sAccrualDay) Then
                                        dAccrual = 0.0
                                    Else
                                        ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual = False
                                    End If
                                End If
                                ' Pass-through interest uses dPassThroughRate when samRecord(37)
                                ' is set, else the coupon. The since-paydown and since-renewal
                                ' interest track the same figure, so the book at an event nets
                                ' yield against it.
                                If Trim(samRecord(37)) <> "" Then
                                    dPassThroughInterest += dCF * (dPassThroughRate / 100.0) * 1.0 / dYearDays
                                    dInterestSincePaydown += dCF * (dPassThroughRate / 100.0) * 1.0 / dYearDays
                                    dInterestSinceRenewal += dCF * (dPassThroughRate / 100.0) * 1.0 / dYearDays
                                Else
                                    dPassThroughInterest += dCF * (dSCI / 100.0) * 1.0 / dYearDays
                                    dInterestSincePaydown += dCF * (dSCI / 100.0) * 1.0 / dYearDays
                                    dInterestSinceRenewal += dCF * (dSCI / 100.0) * 1.0 / dYearDays
                                End If
                            End If
                            ' Yield interest accrues on dBookValue, the book as it stood at the
                            ' start of the row or after the last paydown or renewal.
                            If dCFOriginal > 0.0 Then
                                dYieldInterest += dBookValue * (dYIELD / 100.0) * 1.0 / dYearDays
                                dYieldSincePaydown += dBookValue * (dYIELD / 100.0) * 1.0 / dYearDays
                                dYieldSinceRenewal += dBookValue * (dYIELD / 100.0) * 1.0 / dYearDays
                            End If
                            ' A zero face or any error message ends the daily loop. Clearing the
                            ' change days keeps the month-end code from applying them.
                            If dCF <= 0.0 Then
                                dScheduledRateDay = 0.0
                                dRateChangeDay = 0.0
                                Exit For
                            End If
                            If Trim(ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage) <> "" Then
                                dRateChangeDay = 0.0
                                Exit For
                            End If
                        Next

                        ' On the 360 basis the daily loop stops at day 30, so a rate change keyed
                        ' on the 31st is looked up after it. Format(iDayNumber, "31") supplies the
                        ' day part of that key. The lookup is skipped when a sale falls in the
                        ' month.
                        dPaydownDay = 0.0
                        'A 360 day month: a rate change on the 31st.
                        If bRateChange AndAlso iPerYearDivisor = 360 AndAlso dCF <> 0.0 AndAlso Not bSaleNow Then
                            dPaydownDay = 0.0
                            Dim sRateKey31 As String = ""
                            Dim iRateIndex31 As Integer = 0
                            If samRecord(48) = "" Then
                                sRateKey31 = sHandle & smdot & sRowAccrualDate.Substring(6, 4) & sRowAccrualDate.Substring(0, 2) & Format(iDayNumber, "31")
                                iRateIndex31 = alFASBLoanRateChangeNumbers.IndexOf(sRateKey31)
                                If iRateIndex31 >= 0 Then
                                    sRateSplit = Split(CStr(alFASBLoanRateChangeRates(iRateIndex31)), smdot, -1, CompareMethod.Text)
                                    dNewRate = CDbl(sRateSplit(2))
                                    bRateChange = True
                                    dRateChangeDay = CDbl(sRateSplit(1).Substring(3, 2))
                                    sRateChangeDate = sRateSplit(1)
                                    sEIRComment = samRecord(30) & " as of "
                                    sEIRComment = sEIRComment & " " & ShowAnyDate(sRateChangeDate) & ", new rate of " & sRateSplit(2)
                                End If
                            Else
                                sRateKey31 = UCase(samRecord(48)) & smdot & sRowAccrualDate.Substring(6, 4) & sRowAccrualDate.Substring(0, 2) & Format(iDayNumber, "31")
                                iRateIndex31 = ModFASB.alFASBOtherKey.IndexOf(sRateKey31)
                                If iRateIndex31 >= 0 Then
                                    Dim sIndexValue31 As String = CStr(ModFASB.alFASBOtherData(iRateIndex31))
                                    dNewRate = CDbl(sIndexValue31)
                                    Dim dIndexMargin31 As Double = CDbl(samRecord(49))
                                    dNewRate = dNewRate + dIndexMargin31
                                    sRateSplit = Split("Index " & samRecord(48) & " Value: " & sIndexValue31 & "  New rate: " & Format(dNewRate, "#0.00000") & smdot & "more info", smdot, -1, CompareMethod.Text)
                                    bRateChange = True
                                    dRateChangeDay = iDayNumber
                                    sRateChangeDate = sRowAccrualDate.Substring(0, 3) & Format(iDayNumber, "31") & sRowAccrualDate.Substring(5, 5)
                                    sEIRComment = samRecord(30) & " as of "
                                    sEIRComment = sEIRComment & " " & ShowAnyDate(sRateChangeDate) & ", new rate of " & sIndexValue31
                                End If
                            End If
                        End If
                        ' A change found for the 31st is applied here with the same EIR handling
                        ' as inside the loop. The since-renewal accruals restart afterwards.
                        If dRateChangeDay <> 0.0 AndAlso dSCI <> dNewRate AndAlso dCF > 0.0 Then
                            dSCI = dNewRate
                            dPassThroughRate = dSCI
                            dNextRate = dSCI
                            samRecord(1) = Format(dSCI, "#0.00000")
                            dRateChangeDay = 0.0
                            bRateUnchanged = False
                            Dim dEIR31 As Double = 0.0
                            Dim dBook31 As Double = dCFOriginal
                            dBook31 += dYieldSinceRenewal - dInterestSinceRenewal
                            Dim dDeferral31 As Double = dCF - dBook31
                            If Not bPayment Then
                                dDeferral31 = dBook31 - dCF
                            End If
                            dEIR31 = ModFASBConvertibleCostBasis.modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR(sEIRComment, sRateChangeDate, dNextRate, dCF, dBook31, dOriginalVariance)
                            If dEIR31 < -9999.0 AndAlso modDateYYMM(sRateChangeDate) = modDateYYMM(samRecord(22)) Then
                                If dBook31 > 0.0 Then
                                    dEIR31 = 999.0
                                    ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
                                Else
                                    dEIR31 = dNextRate
                                End If
                            End If
                            If dEIR31 < -9999.0 Then
                                dCF = 0.0
                            Else
                                sEIRComment = ""
                                dYIELD = dEIR31
                                samRecord(16) = Format(dYIELD, "#0.00000")
                                sTransactionCode = "RATE\" & ShowAnyDate(sRateChangeDate) & " " & sRateSplit(0).Replace("\", " ")
                                sTransactionCode = sTransactionCode & "\" & Format(dSCI, "#0.00000")
                                sTransactionCode = sTransactionCode & "\" & Format(dYIELD, "#0.00000")
                                sTransactionCode = sTransactionCode & "\" & sRateChangeDate & "\" & Format(dBook31, "#,##0.00") & "\" & Format(dCF, "#,##0.00") & "\" & Format(dDeferral31, "#,##0.00")
                                If sTransactionCodeOriginal = "" Then
                                    sTransactionCodeOriginal = sTransactionCode
                                Else
                                    sTransactionCodeOriginal = sTransactionCodeOriginal & smsquare & sTransactionCode
                                End If
                                sTransactionCode = ""
                            End If
                            dYieldSinceRenewal = 0.0
                            dInterestSinceRenewal = 0.0
                        End If
                        ' The scheduled change from samRecord(38) takes effect after this row's
                        ' days, for the rows that follow. It applies only when no loan or index
                        ' change was applied in the row.
                        If Not bRateUnchanged Then
                            dScheduledRateDay = 0.0
                        End If
                        If dScheduledRateDay > 0.0 Then
                            dNextRate = CDbl(samRecord(38))
                            samRecord(1) = samRecord(38)
                            dSCI = dNextRate
                            dScheduledRateDay = 0.0
                        End If
                        dPaydownAmount = 0.0
                        'A 360 day month: a paydown on the 31st.
                        If bPaydownsFound AndAlso iPerYearDivisor = 360 AndAlso dCF <> 0.0 AndAlso Not bSaleNow Then
                            ' On the 360 basis a paydown keyed on the 31st is applied after the
                            ' daily loop. It follows the in-loop paydown, except that recon
                            ' amounts are not touched and the pro-rating fields are written
                            ' whatever the interest so far.
                            Dim sPaydownKey31 As String = sHandle & smdot & sRowAccrualDate.Substring(6, 4) & sRowAccrualDate.Substring(0, 2) & "31"
                            Dim iPaydownIndex31 As Integer = alFASBLoanPaydownNumbers.IndexOf(sPaydownKey31)
                            If iPaydownIndex31 >= 0 Then
                                sPaydownSplit = Split(CStr(alFASBLoanPaydownAmounts(iPaydownIndex31)), smdot, -1, CompareMethod.Text)
                                Dim dPaydown31 As Double = CDbl(sPaydownSplit(2))
                                If dPaydown31 > 0.0 Then
                                    dPaydownAmount = dPaydown31
                                    dPaydownDay = CDbl(sPaydownSplit(1).Substring(3, 2))
                                    sPaydownDate = ShowAnyDate(sPaydownSplit(1))
                                End If
                            End If
                        End If
                        If dPaydownAmount > 0.0 Then
                            Try
                                dBookValue += dYieldSincePaydown - dInterestSincePaydown
                                Dim dDeferralBalance31 As Double = 0.0
                                Dim dCostBasisPct31 As Double = CDbl(samRecord(44))
                                If Not bPayment Then
                                    dDeferralBalance31 = dBookValue - dCF
                                Else
                                    dDeferralBalance31 = dCF - dBookValue
                                End If
                                Dim dPaydownFace31 As Double = dPaydownAmount
                                If dPaydownFace31 > dCF Then
                                    dPaydownFace31 = dCF
                                End If
                                dPaydownDeferral = 0.0
                                Dim sDeferralBefore31 As String = Format(Math.Abs(dDeferralBalance31 * 1.0), "#,##0.00")
                                Dim sBookBefore31 As String = Format(dBookValue, "#,##0.00")
                                If iDayNumber = 1 Then
                                    sDeferralBefore31 = ""
                                    sBookBefore31 = ""
                                End If
                                If dDeferralBalance31 <> 0.0 Then
                                    dPaydownDeferral = dPaydownFace31 / dCF * dDeferralBalance31
                                    dPaydownDeferral = CDbl(Format(dPaydownDeferral, "#,##0.00"))
                                End If
                                If dBookValue > 0.0 Then
                                    Dim dBookReduction31 As Double = dPaydownFace31 / dCF * dBookValue
                                    dBookReduction31 = CDbl(Format(dBookReduction31, "#,##0.00"))
                                    dBookValue -= dBookReduction31
                                    dCFOriginal = dBookValue
                                    dCFOriginal -= dYieldSincePaydown - dInterestSincePaydown
                                End If
                                If dDF > 0.0 Then
                                    Dim dDeferralReduction31 As Double = dPaydownFace31 / dCF * Math.Abs(dDeferralBalance31 - dOriginalVariance)
                                    dDeferralReduction31 = CDbl(Format(dDeferralReduction31, "#,##0.00"))
                                    dDF -= dDeferralReduction31
                                End If
                                Try
                                    If dOriginalVariance <> 0.0 Then
                                        dVarianceReduction = dPaydownFace31 / dCF * dOriginalVariance
                                        dVarianceReduction = CDbl(Format(dVarianceReduction, "#,##0.00"))
                                        dOriginalVariance -= dVarianceReduction
                                        dDeferralBalance31 -= dVarianceReduction
                                        If dDeferralBalance31 < 0.0 Then
                                            dDeferralBalance31 *= -1.0
                                        End If
                                        If dVarianceReduction > 0.0 And dOriginalVariance < 0.0 Then
                                            dOriginalVariance = 0.0
                                        End If
                                        If dVarianceReduction < 0.0 And dOriginalVariance > 0.0 Then
                                            dOriginalVariance = 0.0
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                                Dim sDeferralReduction31 As String = Format(dPaydownDeferral, "#,##0.00")
                                dPaydownDeferralTotal += dPaydownDeferral
                                ' Here the sale-date message is added whenever the paydown reaches
                                ' face, before face is reduced.
                                If dPaydownAmount >= dCF Then
                                    dPaydownAmount = dCF
                                    sDeferralReduction31 = "0.00"
                                    If samRecord(31) <> "" Then
                                        ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage & "Record has a Sale/Payoff date but Paydown is driving " & smVALREREL80FaceValue & " to zero beforehand.  Remove the date or alter the Paydown." & smFeed
                                    End If
                                End If
                                If dCF - dPaydownAmount <= 0.0 Or bSaleNow Then
                                    If Not bSaleNow Then
                                        dDays -= 1
                                    End If
                                    sDeferralBefore31 = ""
                                End If
                                Try
                                    If dPaydownAmount > 0.0 Then
                                        Dim dProRated31 As Double = dCF - dPaydownAmount - dBookValue
                                        If Not bPayment Then
                                            dProRated31 = dBookValue - (dCF - dPaydownAmount)
                                        End If
                                        Dim sPaydown31 As String = "PAYDOWN\" & sPaydownSplit(0).Replace("\", " ") & "\" & ShowAnyDate(sPaydownSplit(1)) & "\" & Format(dPaydownAmount, "#,##0.00") & "\" & Format(dCF - dPaydownAmount, "#,##0.00") & "\" & sDeferralReduction31
                                        sPaydown31 = sPaydown31 & "\" & Format(dBookValue, "#,##0.00")
                                        sPaydown31 = sPaydown31 & "\" & sPaydownDate & "\" & sDeferralBefore31 & "\" & sBookBefore31
                                        sPaydown31 = sPaydown31 & "\\" & Format(dCF, "#,##0.00") & "\" & Format(dProRated31, "#,##0.00")
                                        If sTransactionCodeOriginal = "" Then
                                            sTransactionCodeOriginal = sPaydown31
                                        Else
                                            sTransactionCodeOriginal = sTransactionCodeOriginal & smsquare & sPaydown31
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            Catch ex As Exception
                                dPaydownDeferral = 0.0
                            End Try
                            dCF -= dPaydownAmount
                            samRecord(42) = Format(dCF, "#,##0.00")
                            dPaydownAmount = 0.0
                            dYieldSincePaydown = 0.0
                            dInterestSincePaydown = 0.0
                        End If

                        ' Row totals are rounded to cents through Format and CDbl before
                        ' amortization is worked out. The row's amortization is the gap between
                        ' yield and pass-through interest in the direction bPayment gives. It is
                        ' added to any renewal amount already taken out.
                        sInterest = Format(dInterest, "#,###.00")
                        dInterest = CDbl(sInterest)
                        sYieldInterest = Format(dYieldInterest, "#,###.00")
                        dYieldInterest = CDbl(sYieldInterest)
                        sPassThroughInterest = Format(dPassThroughInterest, "#,###.00")
                        dPassThroughInterest = CDbl(sPassThroughInterest)
                        dAmortization = CDbl(Format(dAmortization, "#,##0.00"))
                        If Not bPayment Then
                            dAmortization += dPassThroughInterest - dYieldInterest
                        Else
                            dAmortization += dYieldInterest - dPassThroughInterest
                        End If
                        dPriorAmortization = 0.0
                        dPriorAmortization = Math.Abs(dAmortization)
                        ' The last row amortizes whatever is left between book and face plus
                        ' variance. Yield interest is then re-derived so that yield minus
                        ' pass-through matches it. Example with bPayment True: pass-through 500
                        ' and yield 520 give 20, but 25 remains, so yield becomes 525. When
                        ' pass-through and yield are equal, yield is left as it is.
                        If i = al3Q.Count - 1 Then
                            'Last row takes whatever is left of the deferral.
                            If bPayment Then
                                dAmortization = dCF + dOriginalVariance - dCFOriginal
                            Else
                                dAmortization = dCFOriginal - dOriginalVariance - dCF
                            End If
                            If Math.Abs(dAmortization) <> dPriorAmortization Then
                                If dPassThroughInterest < dYieldInterest Then
                                    If dAmortization < 0.0 Then
                                        dYieldInterest = Math.Abs(dPassThroughInterest - dAmortization)
                                    Else
                                        dYieldInterest = Math.Abs(dPassThroughInterest + dAmortization)
                                    End If
                                ElseIf dPassThroughInterest > dYieldInterest Then
                                    If dAmortization < 0.0 Then
                                        dYieldInterest = Math.Abs(Math.Abs(dAmortization) - dPassThroughInterest) * Math.Sign(dYieldInterest)
                                    Else
                                        dYieldInterest = Math.Abs(Math.Abs(dAmortization) - dPassThroughInterest) * Math.Sign(dYieldInterest)
                                    End If
                                End If
                            End If
                            sYieldInterest = Format(dYieldInterest, "#,###.00")
                            dYieldInterest = CDbl(sYieldInterest)
                            bAmortizeNow = True
                        End If
                        ' A face of zero after a payoff or a failed EIR is handled as a sale.
                        ' Inside the period the remaining recon amounts go to row 4 and are
                        ' zeroed, so the later close-out adds nothing a second time. Unless
                        ' bmBrivatiaTax or bmBondTakeFinalBalanceIfSold is set, the whole
                        ' book-to-face gap is amortized. After a full payoff with bPayment True
                        ' and book 500, amortization is -500 and book ends at 0.
                        If dCF <= 0.0 Then
                            bSaleNow = True
                        End If
                        If bSaleNow Then
                            If dReconSection = 1.0 Then
                                dVALREREL80ReconAmounts(4, 2) += dReconDeferral
                                dVALREREL80ReconAmounts(4, 6) += dReconFace
                                dVALREREL80ReconAmounts(4, 7) += dReconProceeds
                                dReconDeferral = 0.0
                                dReconFace = 0.0
                                dReconProceeds = 0.0
                            End If
                            If Not ModFASB.bmBrivatiaTax And Not ModFASB.bmBondTakeFinalBalanceIfSold Then
                                If bPayment Then
                                    dAmortization = dCF - dCFOriginal
                                Else
                                    dAmortization = dCFOriginal - dCF
                                End If
                            End If
                            bAmortizeNow = True
                        End If
                    End If

                    ' Months with no event use one rate for all their days. dDaysNewRate stays 0
                    ' here, so only the first block adds anything.
                    If Not bPaydown And Not bRateChange And Not bRenewal Then
                        'Whole month at one rate.
                        dRateBefore = dSCI
                        ' Example: face 100,000 at 6 for 30 days on a 360-day year gives 500.00.
                        ' Yield interest applies dYIELD to book the same way, and each figure is
                        ' rounded to cents.
                        If dDaysOldRate > 0.0 Then
                            dInterest += dCF * (dSCI / 100.0) * dDaysOldRate / dYearDays
                            sInterest = Format(dInterest, "#,###.00")
                            dInterest = CDbl(sInterest)
                            dYieldInterest += dCFOriginal * (dYIELD / 100.0) * dDaysOldRate / dYearDays
                            sYieldInterest = Format(dYieldInterest, "#,###.00")
                            dYieldInterest = CDbl(sYieldInterest)
                        End If
                        dSCI = dNextRate
                        If dDaysNewRate > 0.0 Then
                            dInterest += dCF * (dSCI / 100.0) * dDaysNewRate / dYearDays
                            sInterest = Format(dInterest, "#,###.00")
                            dInterest = CDbl(sInterest)
                            dYieldInterest += dCFOriginal * (dYIELD / 100.0) * dDaysNewRate / dYearDays
                            sYieldInterest = Format(dYieldInterest, "#,###.00")
                            dYieldInterest = CDbl(sYieldInterest)
                        End If
                        ' Without bond accrual mode, accrual equals the interest. In that mode,
                        ' accrual stays 0 until the month of fileFASBMonth. In that month it
                        ' counts from fileFASBMonth's day through dDays at the current coupon,
                        ' switching to the scheduled rate from dScheduledRateDay onward. Day 10
                        ' with 30 days gives 21 days. The mode then turns off.
                        dAccrual = dInterest
                        If ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual Then
                            dAccrual = 0.0
                            If modDateYYMM(fileFASBMonth) = modDateYYMM(sRowAccrualDate) Then
                                If dDays > 0.0 Then
                                    Dim iFirstAccrualDay As Integer = CInt(fileFASBMonth.Substring(3, 2))
                                    If iFirstAccrualDay <= CInt(dDays) Then
                                        dSCI = dRateBefore
                                        For iAccrualDay As Integer = iFirstAccrualDay To CInt(dDays)
                                            If dScheduledRateDay > 0.0 AndAlso iAccrualDay >= dScheduledRateDay Then
                                                dSCI = dNextRate
                                            End If
                                            dAccrual += dCF * (dSCI / 100.0) * 1.0 / dYearDays
                                        Next
                                    End If
                                End If
                                If dScheduledRateDay > 0.0 Then
                                    dSCI = dNextRate
                                End If
                                ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual = False
                            End If
                        End If
                        ' Pass-through equals the coupon interest unless samRecord(37) is set. In
                        ' that case it uses dPassThroughRate over the same days.
                        dPassThroughInterest = dInterest
                        If Trim(samRecord(37)) <> "" Then
                            dPassThroughInterest = dCF * (dPassThroughRate / 100.0) * (dDaysOldRate + dDaysNewRate) / dYearDays
                        End If
                        sPassThroughInterest = Format(dPassThroughInterest, "#,###.00")
                        dPassThroughInterest = CDbl(sPassThroughInterest)
                        If Not bPayment Then
                            dAmortization = dPassThroughInterest - dYieldInterest
                        Else
                            dAmortization = dYieldInterest - dPassThroughInterest
                        End If
                        dPriorAmount = 0.0
                        dPriorAmount = Math.Abs(dAmortization)
                        ' As in the daily branch, the last row takes the remaining gap, and yield
                        ' interest is re-derived to match it.
                        If i = al3Q.Count - 1 Then
                            'Last row takes whatever is left of the deferral.
                            If bPayment Then
                                dAmortization = dCF + dOriginalVariance - dCFOriginal
                            Else
                                dAmortization = dCFOriginal - dOriginalVariance - dCF
                            End If
                            If Math.Abs(dAmortization) <> dPriorAmount Then
                                If dPassThroughInterest < dYieldInterest Then
                                    If dAmortization < 0.0 Then
                                        dYieldInterest = Math.Abs(dPassThroughInterest - dAmortization)
                                    Else
                                        dYieldInterest = Math.Abs(dPassThroughInterest + dAmortization)
                                    End If
                                ElseIf dPassThroughInterest > dYieldInterest Then
                                    If dAmortization < 0.0 Then
                                        dYieldInterest = Math.Abs(Math.Abs(dAmortization) - dPassThroughInterest) * Math.Sign(dYieldInterest)
                                    Else
                                        dYieldInterest = Math.Abs(Math.Abs(dAmortization) - dPassThroughInterest) * Math.Sign(dYieldInterest)
                                    End If
                                End If
                                sYieldInterest = Format(dYieldInterest, "#,###.00")
                                dYieldInterest = CDbl(sYieldInterest)
                            End If
                            bAmortizeNow = True
                        End If
                        ' Sale handling follows the daily branch: recon close-out, then the full
                        ' book-to-face gap unless one of the two flags is set.
                        If bSaleNow Then
                            If dReconSection = 1.0 Then
                                dVALREREL80ReconAmounts(4, 2) += dReconDeferral
                                dVALREREL80ReconAmounts(4, 6) += dReconFace
                                dVALREREL80ReconAmounts(4, 7) += dReconProceeds
                                dReconDeferral = 0.0
                                dReconFace = 0.0
                                dReconProceeds = 0.0
                            End If
                            If Not ModFASB.bmBrivatiaTax And Not ModFASB.bmBondTakeFinalBalanceIfSold Then
                                If bPayment Then
                                    dAmortization = dCF - dCFOriginal
                                Else
                                    dAmortization = dCFOriginal - dCF
                                End If
                            End If
                            bAmortizeNow = True
                        End If
                        ' A zero amortization is lifted to 0.01 when the row is not closing, there
                        ' is no variance, and book and face are at least 0.0099 apart. Book then
                        ' still moves one cent in bPayment's direction.
                        dAmortization = CDbl(Format(dAmortization, "#,##0.00"))
                        If dAmortization = 0.0 AndAlso Not bAmortizeNow AndAlso dOriginalVariance = 0.0 AndAlso (dCF - dCFOriginal >= 0.0099 Or dCFOriginal - dCF >= 0.0099) Then
                            dAmortization = 0.01
                        End If
                    End If

                    ' An error message from an EIR recalculation or a paydown check ends the
                    ' schedule before this row is written.
                    If Trim(ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage) <> "" Then
                        Exit For
                    End If
                    ' dSumTotalPayments is the running total of accruals and is printed in each
                    ' row.
                    dSumTotalPayments += dAccrual
                    If Not bAmortizeNow Then
                        If dItter = 1.0 Then
                            bAmortizeNow = True
                        ElseIf (al3Q.Count - 1 - i) Mod dItter = 0.0 Then
                            bAmortizeNow = True
                        End If
                    End If
                    ' Amortization posts to book: it is added when bPayment is True and subtracted
                    ' otherwise.
                    If bAmortizeNow Then
                        If Not bPayment Then
                            dCFOriginal -= dAmortization
                        Else
                            dCFOriginal += dAmortization
                        End If
                    End If
                    Dim sInterestPrinted As String = sInterest
                    ' The last row or a sale closes any recon amounts still open. Without cost
                    ' basis, printed interest includes the face repaid and face is zeroed, so the
                    ' row shows a payoff.
                    If i = al3Q.Count - 1 Or bSaleNow Then
                        If dReconSection = 1.0 Then
                            dVALREREL80ReconAmounts(4, 2) += dReconDeferral
                            dVALREREL80ReconAmounts(4, 6) += dReconFace
                            dVALREREL80ReconAmounts(4, 7) += dReconProceeds
                            dReconDeferral = 0.0
                            dReconFace = 0.0
                            dReconProceeds = 0.0
                        End If
                        If Not bmUseCostBasis Then
                            sInterestPrinted = Format(dInterest + dCF, "#,##0.00")
                            dCF = 0.0
                        End If
                    End If
                    Dim sFacePrinted As String = Format(dCF, "#,##0.00")
                    ' Printed amortization adds back the paydown deferral shares and renewal
                    ' amounts, and its running total goes to samRecord(25) when the target month
                    ' is reached. The deferral column is the absolute gap between book and face.
                    Dim sAmortizationPrinted As String = Format(dAmortization + dPaydownDeferralTotal + dRenewalAdjustment, "#,##0.00")
                    dFaceOriginalPlusDeferralPayments += CDbl(sAmortizationPrinted)
                    Dim sDeferralPrinted As String = "0.00"
                    Dim sBookPrinted As String = Format(dCFOriginal, "#,##0.00")
                    If dCFOriginal > dCF Then
                        sDeferralPrinted = Format(dCFOriginal - dCF, "#,##0.00")
                    End If
                    If dCF > dCFOriginal Then
                        sDeferralPrinted = Format(dCF - dCFOriginal, "#,##0.00")
                    End If
                    Dim sSumPrinted As String = Format(dSumTotalPayments, "#,##0.00")
                    samRecord(42) = sFacePrinted
                    ' On a sale with a nonzero samRecord(46) and face remaining, samRecord(36)
                    ' becomes samRecord(46) minus book, replacing the 0.00 set at the start.
                    If bSaleNow Then
                        Try
                            If CDbl(samRecord(46)) <> 0.0 AndAlso dCF > 0.0 Then
                                samRecord(36) = Format(CDbl(samRecord(46)) - dCFOriginal, "#,##0.00")
                            End If
                        Catch ex As Exception
                        End Try
                    End If

                    ' The row fields, joined by cmChar, are: row date, printed interest, interest,
                    ' printed amortization, yield interest, face, deferral, book, accrued days,
                    ' month length, running accrual, year days, sale date, pass-through interest,
                    ' event entries, an empty field, and any leftover rate text.
                    alEachStreamRow.Add(sRowDate & cmChar & sInterestPrinted & cmChar & sInterest & cmChar & sAmortizationPrinted & cmChar & sYieldInterest & cmChar & sFacePrinted & cmChar & sDeferralPrinted & cmChar & sBookPrinted & cmChar & CStr(dDays) & cmChar & sDaySplit(2) & cmChar & sSumPrinted & cmChar & CStr(dYearDays) & cmChar & sSale & cmChar & sPassThroughInterest & cmChar & sTransactionCodeOriginal & cmChar & cmChar & sTransactionCode)

                    ' Reaching the target month leaves its amortization, cumulative amortization,
                    ' deferral and book in samRecord(24), (25), (26) and (29). The rows up to and
                    ' including that month are returned.
                    If Trim(sCalcMonth) <> "" AndAlso modDateYYMM(sCalcMonth) = modDateYYMM(ChangeDateToMDY(dateUseFASBstart)) Then
                        samRecord(24) = sAmortizationPrinted
                        samRecord(25) = Format(dFaceOriginalPlusDeferralPayments, "#,##0.00")
                        samRecord(26) = sDeferralPrinted
                        samRecord(29) = sBookPrinted
                        modfunFASBIndexedLoansPaymentStream = alEachStreamRow
                        Exit Function
                    End If

                    ' A sale or a zero face stops the schedule. dateUseFASBstart takes the sale
                    ' date, which still holds the Date default when no sale date was given, and
                    ' the target-month check after the loop compares against it.
                    If bSaleNow Or dCF = 0.0 Then
                        dateUseFASBstart = dSaleEarly
                        Exit For
                    End If
                    dateUseFASBstart = dateUseFASBstart.AddMonths(1)
                Next

                ' A target month at or after the month following the last row means the loan is
                ' already closed by then. Open recon amounts are closed, and samRecord gets zero
                ' face, amortization, deferral and book, with the cumulative amortization kept. A
                ' closing row with the accrual total is added.
                If Trim(sCalcMonth) <> "" AndAlso modDateYYMM(sCalcMonth) >= modDateYYMM(ChangeDateToMDY(dateUseFASBstart)) Then
                    If dReconSection = 1.0 Then
                        dVALREREL80ReconAmounts(4, 2) += dReconDeferral
                        dVALREREL80ReconAmounts(4, 6) += dReconFace
                        dVALREREL80ReconAmounts(4, 7) += dReconProceeds
                        dReconDeferral = 0.0
                        dReconFace = 0.0
                        dReconProceeds = 0.0
                    End If
                    samRecord(42) = "0.00"
                    samRecord(24) = "0.00"
                    samRecord(25) = Format(dFaceOriginalPlusDeferralPayments, "#,##0.00")
                    samRecord(26) = "0.00"
                    samRecord(29) = "0.00"
                    If bmUseCostBasis Then
                        samRecord(26) = "0.00"
                    End If
                    alEachStreamRow.Add(sCalcMonth & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(24) & cmChar & "0.00" & cmChar & samRecord(42) & cmChar & samRecord(26) & cmChar & "0.00" & cmChar & "0" & cmChar & "0" & cmChar & Format(dSumTotalPayments, "#,##0.00") & cmChar & "0" & cmChar & sSale & cmChar & "0" & cmChar & sTransactionCodeOriginal & cmChar & cmChar & sTransactionCode)
                    modfunFASBIndexedLoansPaymentStream = alEachStreamRow
                    Exit Function
                End If
            Next
        Catch ex As Exception
            ' Any exception discards all rows built so far and returns an empty list. samRecord
            ' and the shared totals keep whatever changes were made before the exception.
            alEachStreamRow = New ArrayList
        End Try

        modfunFASBIndexedLoansPaymentStream = alEachStreamRow

    End Function

End Module
