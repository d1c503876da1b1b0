''' <summary>
''' Builds a straight-line amortization schedule for a premium held in the shared samRecord array,
''' spreading it over the days between a start date and an end date, and maps months to fiscal
''' quarters. modfunFASBStraightLineAmortization first lists the days counted in each month under
''' the record's day basis. It then shares the premium out in proportion to those days, adding one
''' cmChar-delimited row per month to the returned ArrayList. When a calculation month is passed, it
''' stops at that month and, for smUSCchoice "12", writes that month's figures back into
''' samRecord(24) to samRecord(26); an early date cuts the schedule off and takes the whole
''' remaining balance in that month. Failures are reported through imError, not thrown.
''' </summary>
Module ModFASBbondAmortizeStraightLine



    ''' <summary>
    ''' Returns the rows from the start month up to sCalcMonth, or all rows when sCalcMonth is
    ''' blank. A calculation month before the start, or past the schedule's end, yields a single
    ''' summary row instead. samRecord(3), (4), (12) and (21) are read as start date, premium, end
    ''' date and day basis.
    ''' </summary>
    Friend Function modfunFASBStraightLineAmortization(ByVal sCalcMonth As String, ByVal sEarly As String) As ArrayList
        Dim sEC As String, bEC As Boolean, ECdate As Date
        sEC = Trim(sEarly)
        bEC = False
        ' An early date that fails to parse is dropped, so the schedule runs to the end date and
        ' sEC is written as empty in the rows.
        If Trim(sEC) <> "" Then
            Try
                ECdate = modGetDate(sEC, True)
                bEC = True
            Catch
                bEC = False
                sEC = ""
            End Try
        End If

        ' imError is cleared here and set to 1 only by the Catch below, so a caller can tell an
        ' empty result from a failed calculation.
        imError = 0
        Dim CurrDate As Date, EndDate As Date, Premium As Double, BalPremium As Double
        Dim thisannual As Double, iDay As Integer, Amortized As Double
        Dim AmortMonth As ArrayList = New ArrayList

        CurrDate = modGetDate(samRecord(3), True)
        EndDate = modGetDate(samRecord(12), True)

        Premium = samRecord(4)
        BalPremium = 0 'amortized Premium
        thisannual = samRecord(4) 'unamortized Premium

        ' The month fields are reset before any exit, so a call that returns early does not leave
        ' figures from an earlier call in samRecord.
        samRecord(24) = "0.00" 'monthly acrued amortization reset 
        samRecord(25) = "0.00" 'monthly acrued amortization reset 
        samRecord(26) = samRecord(4)
        Amortized = 0
        If Trim(sCalcMonth) <> "" Then
            ' Compared by year and month only: a calculation month before the start month returns
            ' one all-zero row, with the full premium still unamortized in samRecord(26).
            If modDateYYMM(sCalcMonth) < modDateYYMM(samRecord(3)) Then
                samRecord(24) = "0.00" 'month
                samRecord(25) = "0.00"
                samRecord(26) = samRecord(4)
                AmortMonth.Add(sCalcMonth & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(2) & cmChar & "0.00" & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & sEC)
                modfunFASBStraightLineAmortization = AmortMonth : Exit Function
            End If
        End If

Step01:
        Try
            Dim iw As Integer
            ' Runs exactly once; each early return inside it uses Exit Function.
            For iw = 1 To 1

                Dim tmonth As Double, daybasis As Integer
                tmonth = 0
                daybasis = samRecord(21)

                Dim monthlist As ArrayList = New ArrayList
                ' mCount is the number of calendar months touched, with the start and end months
                ' both included, hence the plus one.
                Dim mCount As Long = modCalcTime(CurrDate, EndDate, 1)
                mCount = mCount + 1
                Dim EndOfMonth As Integer = EndDate.Day
                Dim CurrentMonth As Integer = CurrDate.Day
                Dim tDate As Date = CurrDate

                For i As Integer = 1 To mCount
                    Dim tDays As Integer = 30
                    Dim tDaysInMonth As Double = 30
                    ' On the 360 basis every month counts 30 days. Otherwise the real month length
                    ' is used, except that the 365 basis treats every February as 28 days.
                    If daybasis <> 360 Then
                        tDate = modAddTime(CurrDate, i - 1, 1)
                        tDays = DateTime.DaysInMonth(tDate.Year, tDate.Month)
                        If daybasis = 365 Then
                            If tDate.Month = 2 Then
                                tDays = 28
                            End If
                        End If
                        tDaysInMonth = tDays
                    End If
                    Dim tbasis As Double = daybasis
                    ' 361 is recorded as a 360-day year. 366 becomes 366 or 365 by whether the
                    ' month's year divides by 4, so 2024 gives 366 and 2023 gives 365. Other bases
                    ' stay as read.
                    If tbasis = 366 Or tbasis = 361 Then
                        If tbasis = 361 Then
                            tbasis = 360
                        Else
                            Dim tyear As Double = tDate.Year
                            If tyear = 2000 Or tyear Mod 4 = 0 Then
                                tbasis = 366
                            Else
                                tbasis = 365
                            End If
                        End If
                    End If

                    ' The first month counts from the start day to the month end inclusive: a
                    ' start on the 15th of a 30-day month gives 30 + 1 - 15 = 16 days. On the 360
                    ' basis a start on the 31st gets firstDayDiff 2, so 30 + 2 - 31 = 1 day.
                    If i = 1 Then
                        Dim firstDayDiff As Integer = 1
                        If daybasis = 360 Then
                            If CurrentMonth > tDays Then
                                If tDays < 30 Then
                                    firstDayDiff = firstDayDiff + (30 - tDays)
                                Else
                                    firstDayDiff = firstDayDiff + 1
                                End If
                            End If
                        End If
                        tDays = tDays + firstDayDiff - CurrentMonth
                    End If

                    ' The last month counts only the days before the end day, so an end on the
                    ' 15th gives 14 days. If start and end fall in one month, the count is end day
                    ' minus start day: the 5th to the 20th gives 16 - 1 = 15.
                    If i = mCount Then
                        If i = 1 Then
                            If EndOfMonth > tDaysInMonth Then
                                EndOfMonth = tDaysInMonth
                            End If
                            EndOfMonth = EndOfMonth - CurrentMonth
                            EndOfMonth = EndOfMonth + 1
                        Else
                            If tDays < EndOfMonth Then
                                EndOfMonth = tDays
                            End If
                        End If
                        tDays = EndOfMonth - 1
                    End If

                    ' Months with no days, such as one ending on the 1st, add no row. tmonth
                    ' totals the days of all kept months and is the divisor for each month's share
                    ' below.
                    If tDays > 0 Then
                        tmonth = tmonth + tDays
                        ' Each entry holds days counted, year basis and days in the month, in that
                        ' order, which the split below relies on.
                        monthlist.Add(Format(tDays, "#0") & cmChar & Format(tbasis, "#0") & cmChar & Format(tDaysInMonth, "#0"))
                    End If

                Next

                Dim thismonth As Double, thisamort As Double
                thismonth = 0 : thisamort = 0

                Dim iu As Integer
                For iu = 0 To monthlist.Count - 1
                    Dim thislist() As String
                    thislist = Split(monthlist(iu), cmChar, -1, CompareMethod.Text)
                    Dim ThisdayInMonth As Double, ThisdayInYear As Double, iRecalNeeded As Boolean = False
                    ThisdayInMonth = thislist(0) : ThisdayInYear = thislist(1)
                    ' In the early date's month the count stops the day before it: an early date
                    ' on the 10th caps the month at 9 days.
                    If bEC = True Then
                        If modDateYYMM(ChangeDateToMDY(CurrDate)) = modDateYYMM(ChangeDateToMDY(ECdate)) Then
                            iRecalNeeded = True
                            If ThisdayInMonth > 0 Then
                                Dim maxDayinMonth As Double = ECdate.Day
                                maxDayinMonth = maxDayinMonth - 1
                                If ThisdayInMonth > maxDayinMonth Then ThisdayInMonth = maxDayinMonth
                                If ThisdayInMonth < 0 Then ThisdayInMonth = 0
                            End If
                        End If
                    End If
                    Dim ThisAmount As Double, sThisAmount As String, ThisPer As Double, sThisPer As String
                    Dim sDate As String, sTDate As String, tmonthStr As String, BalPremiumStr As String, unamortStr As String
                    Dim remainStr As String, amortTotalStr As String

                    ' Share by days: a 1,200.00 premium over 360 days with 30 days this month
                    ' gives 100.00. The amount is rounded to cents through its formatted string
                    ' and read back, so the rows add up in cents.
                    ThisAmount = Premium * ThisdayInMonth / tmonth : sThisAmount = Format(ThisAmount, "#,###.00")
                    ThisAmount = sThisAmount

                    thisAmort = ThisAmount

                    ' The last row, or any row whose share is more than what is left, takes the
                    ' whole remaining balance. This absorbs rounding so the rows total the premium
                    ' exactly; the early-date month also takes all of it.
                    If iu = monthlist.Count - 1 Or thisAmort > thisannual Then thisAmort = thisannual
                    If iRecalNeeded = True Then thisAmort = thisannual
                    thisannual = thisannual - thisAmort : BalPremium = BalPremium + thisAmort

                    tmonthstr = sThisAmount
                    sThisPer = ""
                    ' From the closing row on, Premium is zero, so that row shows a zero premium
                    ' balance.
                    If iu = monthlist.Count - 1 Or iRecalNeeded = True Then
                        tmonthstr = Format(ThisAmount + Premium, "#,##0.00") : Premium = 0
                    End If

                    BalPremiumstr = Format(Premium, "#,##0.00")
                    unamortStr = Format(thisAmort, "#,##0.00")
                    remainStr = Format(thisannual, "#,##0.00")
                    amortTotalStr = Format(BalPremium, "#,##0.00")

                    sDate = ChangeDateToMDY(CurrDate) : sTDate = Format(Amortized, "#,##0.00")

                    ' Row fields are the date, tmonthstr, the rounded share, the amount actually
                    ' amortized, an empty field, premium, remaining, cumulative, days, days in
                    ' month, Amortized (which stays 0), year basis and the early date.
                    AmortMonth.Add(sDate & cmChar & tmonthstr & cmChar & sThisAmount & cmChar & unamortStr & cmChar & sThisPer & cmChar & BalPremiumstr & cmChar & _
                        remainStr & cmChar & amortTotalStr & cmChar & ThisdayInMonth & cmChar & thislist(2) & cmChar & sTDate & cmChar & ThisdayInYear & cmChar & sEC)

                    ' The schedule stops at the calculation month. Only when smUSCchoice is "12"
                    ' are that month's amount, the cumulative total and the remainder stored back
                    ' in samRecord.
                    If Trim(sCalcMonth) <> "" Then
                        If modDateYYMM(sCalcMonth) = modDateYYMM(ChangeDateToMDY(CurrDate)) Then
                            If smUSCchoice = "12" Then
                                samRecord(24) = unamortStr
                                samRecord(25) = Format(samRecord(4) - thisannual, "#,##0.00")
                                samRecord(26) = remainStr
                            End If
                            modfunFASBStraightLineAmortization = AmortMonth : Exit Function
                        End If
                    End If
                    thismonth = thismonth + ThisAmount
                    ' After the early-date month, CurrDate becomes the early date itself, so the
                    ' check after the loop compares the calculation month with it.
                    If iRecalNeeded = True Then
                        CurrDate = ECdate : Exit For
                    End If
                    CurrDate = CurrDate.AddMonths(1)

                Next

                ' Reached only when no row matched the calculation month. If that month is at or
                ' after the month following the last row, the premium counts as fully amortized
                ' and a single summary row replaces the schedule.
                If Trim(sCalcMonth) <> "" Then
                    If modDateYYMM(sCalcMonth) >= modDateYYMM(ChangeDateToMDY(CurrDate)) Then
                        samRecord(24) = "0.00" : samRecord(25) = samRecord(4) : samRecord(26) = "0.00" : samRecord(29) = "0.00"
                        AmortMonth = New ArrayList
                        AmortMonth.Add(sCalcMonth & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(24) & cmChar & "0.00" & cmChar & samRecord(2) & cmChar & samRecord(26) & cmChar & "0.00" & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & "0" & cmChar & sEC)
                        modfunFASBStraightLineAmortization = AmortMonth : Exit Function
                    End If
                End If
            Next

        Catch
            ' Any exception, such as a date or number conversion failing on a samRecord field,
            ' discards the partial schedule.
            AmortMonth = New ArrayList
            imError = 1
        End Try

        modfunFASBStraightLineAmortization = AmortMonth
    End Function

    ''' <summary>
    ''' Returns the quarter, 1 to 4, that ends in month icurrent for a fiscal year ending in month
    ''' ifiscal. It returns 0 when icurrent is not a quarter-end month or ifiscal is outside 1 to
    ''' 12. Quarters end 3, 6 and 9 months after the year end: for ifiscal 9, December is quarter 1
    ''' and June is quarter 3.
    ''' </summary>
    Friend Function modfunGetaFiscalQuarter(ByVal icurrent As Integer, ByVal ifiscal As Integer) As Integer
        Dim i As Integer
        modfunGetaFiscalQuarter = 0
        Select Case ifiscal
            Case 12
                Select Case icurrent
                    Case 3
                        i = 1
                    Case 6
                        i = 2
                    Case 9
                        i = 3
                    Case 12
                        i = 4
                End Select
            Case 11
                Select Case icurrent
                    Case 2
                        i = 1
                    Case 5
                        i = 2
                    Case 8
                        i = 3
                    Case 11
                        i = 4
                End Select
            Case 10
                Select Case icurrent
                    Case 1
                        i = 1
                    Case 4
                        i = 2
                    Case 7
                        i = 3
                    Case 10
                        i = 4
                End Select
            Case 9
                Select Case icurrent
                    Case 12
                        i = 1
                    Case 3
                        i = 2
                    Case 6
                        i = 3
                    Case 9
                        i = 4
                End Select
            Case 8
                Select Case icurrent
                    Case 11
                        i = 1
                    Case 2
                        i = 2
                    Case 5
                        i = 3
                    Case 8
                        i = 4
                End Select
            Case 7
                Select Case icurrent
                    Case 10
                        i = 1
                    Case 1
                        i = 2
                    Case 4
                        i = 3
                    Case 7
                        i = 4
                End Select
            Case 6
                Select Case icurrent
                    Case 9
                        i = 1
                    Case 12
                        i = 2
                    Case 3
                        i = 3
                    Case 6
                        i = 4
                End Select
            Case 5
                Select Case icurrent
                    Case 8
                        i = 1
                    Case 11
                        i = 2
                    Case 2
                        i = 3
                    Case 5
                        i = 4
                End Select
            Case 4
                Select Case icurrent
                    Case 7
                        i = 1
                    Case 10
                        i = 2
                    Case 1
                        i = 3
                    Case 4
                        i = 4
                End Select
            Case 3
                Select Case icurrent
                    Case 6
                        i = 1
                    Case 9
                        i = 2
                    Case 12
                        i = 3
                    Case 3
                        i = 4
                End Select
            Case 2
                Select Case icurrent
                    Case 5
                        i = 1
                    Case 8
                        i = 2
                    Case 11
                        i = 3
                    Case 2
                        i = 4
                End Select
            ' The January year end uses jumps instead of plain assignments. Quarters 1 to 3 jump
            ' to Final, month 1 falls through to i = 4, and any other month exits with 0.
            Case 1
                Select Case icurrent
                    Case 4
                        i = 1
                        GoTo Final
                    Case 7
                        i = 2
                        GoTo Final
                    Case 10
                        i = 3
                        GoTo Final
                    Case 1
                    Case Else
                        Exit Function
                End Select
                i = 4
        End Select
Final:
        modfunGetaFiscalQuarter = i
    End Function
End Module
