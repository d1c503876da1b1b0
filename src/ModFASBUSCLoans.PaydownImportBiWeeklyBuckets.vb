' Turns pasted paydown and rate-change rows into entries passed to modsubFASBChangesIntoArray. It
' also builds per-payment interest buckets for a biweekly loan, with buckets split at month
' boundaries. The import function checks each row, expands date codes from a computed first
' paid-to date, and carries a running rate across rows for float adjustments. It hands over rate
' ("R") and paydown ("P") changes only after every row is expanded. The bucket function reads loan
' fields from samRecord and the balloon flag bFASBisBalloon, then steps 14 days at a time until no
' payments remain.
Partial Module ModFASBUSCLoans

    ''' <summary>
    ''' Returns the collected messages, each ending in smFeed; an empty string means nothing was
    ''' reported. Fields split on cmChar are used as 0 ID, 1 date or code, 6 rate or float, and 7
    ''' paydown.
    ''' </summary>
    Friend Function modfunFASBReadPaydownImportFile(alin As ArrayList, sOverrideID As String, sFirstPayDate As String,
                                                    iTerm As Integer, dRate As Double, sFreq As String, istartrow As Integer,
                                                    iendrow As Integer) As String

        'builds manual paydowns array
        'istartrow is the first index that should be looked at (0 based), iendrow is the last index that should be looked at
        'sFreq is the current payment frequency

        Dim i As Integer
        Dim j As Integer
        Dim dd As Integer
        Dim dNum As Double
        Dim iStep As Integer
        Dim q() As String
        Dim dFloat As Double
        Dim dRateToUse As Double
        Dim nCol As Integer
        Dim sDate As String
        Dim alout As ArrayList
        Dim sRowFeed As String
        Dim bDoFloat As Boolean
        Dim dPayDay As Double

        Try
            modfunFASBReadPaydownImportFile = ""
            If alin.Count < istartrow Then Exit Function

            alout = New ArrayList
            sDate = sFirstPayDate
            If Trim(sFirstPayDate) <> "" Then
                ' Characters 3–4 of the incoming date are read as the day of month, so the date is
                ' expected as MM/DD/YYYY; a non-numeric day throws into the outer handler.
                dPayDay = CDbl(sDate.Substring(3, 2))
                sDate = modfunFASBcheckfor28th(sFirstPayDate)
                sDate = modfunFASBCreateFirstPaidToDate(sDate, sFreq)
            Else
                modfunFASBReadPaydownImportFile = modfunFASBReadPaydownImportFile & "Invalid First Payment Date sent to subroutine:  " & sFirstPayDate & smFeed
                Exit Function
            End If
            Dim datBaseDate As Date
            ' A pay day after the 15th moves the base date forward one step through modAddTime.
            ' The step uses the same unit argument that the P codes and frequency codes use later.
            If dPayDay > 15 Then
                datBaseDate = modAddTime(modGetDate(sDate, True), 1, 1)
                sDate = ChangeDateToMDY(datBaseDate)
            End If
            ' dRateToUse is not reset for each row. An absolute rate in one row becomes the base
            ' for U/D floats in later rows, and each float adds to the running value.
            dRateToUse = dRate
            For i = istartrow To iendrow
                sRowFeed = "Row:" & CStr(i + 1) & "  "
                bDoFloat = False
                dFloat = 0.0
                ' This loop runs once; the NextRow label sits at its end, so each GoTo NextRow
                ' drops the current row and moves to the next i.
                For nCol = 1 To 1
                    dd = 0
                    Try
                        q = Split(CStr(alin(i)), cmChar, -1, CompareMethod.Text)
                    Catch
                        GoTo NextRow
                    End Try

                    ' A row is dropped without a message if it has fewer than seven fields, a
                    ' blank column B, or both columns G and H blank.
                    If UBound(q) < 6 Then GoTo NextRow
                    If (Trim(q(1)) = "") Then GoTo NextRow
                    If (Trim(q(6)) = "") AndAlso (UBound(q) < 7 OrElse Trim(q(7)) = "") Then GoTo NextRow

                    ' A P code names a payment number counted from the base date: P1 is the base
                    ' date and Pn adds n-1 steps, so P3 adds 2. The result replaces column B as an
                    ' MDY date, so the row later takes the explicit-date path. A non-numeric
                    ' number is reported. P0 or a negative number leaves the P in place, and the
                    ' row produces nothing.
                    If InStr(UCase(q(1)), "P") > 0 Then
                        Try
                            dd = Trim(q(1).Replace("P", "").Replace("p", ""))
                            If dd > 0 Then
                                datBaseDate = modGetDate(sDate, True)
                                If dd > 1 Then
                                    dd -= 1
                                    datBaseDate = modAddTime(datBaseDate, dd, 1)
                                End If
                                q(1) = ChangeDateToMDY(datBaseDate)
                            End If
                        Catch
                            modfunFASBReadPaydownImportFile = modfunFASBReadPaydownImportFile & sRowFeed & "Column B, invalid P Code: " & q(1) & smFeed
                            GoTo NextRow
                        End Try
                    End If

                    ' A column G value with D or U is a float. Its absolute value goes into
                    ' dFloat, negated for D, and is added to dRateToUse when the row is written
                    ' out. A plain number is a new absolute rate, reformatted to five decimals.
                    ' Zero, with or without a letter, changes neither the running rate nor the
                    ' float. Example: running rate 5.0 with "0.25D" gives 4.75000 when applied.
                    If Trim(q(6)) <> "" Then
                        Try
                            dNum = CDbl(q(6).Replace("d", "").Replace("D", "").Replace("U", "").Replace("u", ""))
                            If dNum <> 0 Then
                                If q(6).IndexOf("D") > -1 Or q(6).IndexOf("d") > -1 Or q(6).IndexOf("U") > -1 Or q(6).IndexOf("u") > -1 Then
                                    If q(6).IndexOf("D") > -1 Or q(6).IndexOf("d") > -1 Then
                                        If dNum < 0 Then dNum = dNum * -1
                                        bDoFloat = True
                                        dFloat = dNum * -1
                                    Else
                                        If dNum < 0 Then dNum = dNum * -1
                                        bDoFloat = True
                                        dFloat = dNum
                                    End If
                                Else
                                    dRateToUse = dNum
                                    q(6) = Format$(dRateToUse, "#0.00000")
                                End If
                            End If
                        Catch
                            modfunFASBReadPaydownImportFile = modfunFASBReadPaydownImportFile & sRowFeed & "Column G, invalid rate change: " & q(6) & smFeed
                            GoTo NextRow
                        End Try
                    End If

                    ' A paydown must parse as a number of zero or more; a negative or non-numeric
                    ' value is reported and the row dropped.
                    If UBound(q) > 6 Then
                        If Trim(q(7)) <> "" Then
                            Try
                                If CDbl(q(7)) < 0.0 Then
                                    modfunFASBReadPaydownImportFile = modfunFASBReadPaydownImportFile & sRowFeed & "Column H, negative paydown is not allowed: " & q(7) & smFeed
                                    GoTo NextRow
                                End If
                            Catch
                                modfunFASBReadPaydownImportFile = modfunFASBReadPaydownImportFile & sRowFeed & "Column H, invalid paydown: " & q(7) & smFeed
                                GoTo NextRow
                            End Try
                        End If
                    End If

                    ' A non-blank override replaces the row's own ID in column A.
                    If Trim(sOverrideID) <> "" Then q(0) = sOverrideID

                    If InStr(UCase(q(1)), "P") <= 0 Then
                        ' A single-letter code repeats the row across the term, with steps M=1,
                        ' Q=3, S=6 and A=12; any other letter is reported.
                        If Len(q(1)) = 1 Then
                            dd = -1
                            Select Case UCase(q(1))
                                Case "M"
                                    dd = 1
                                Case "Q"
                                    dd = 3
                                Case "S"
                                    dd = 6
                                Case "A"
                                    dd = 12
                                Case Else
                                    modfunFASBReadPaydownImportFile = modfunFASBReadPaydownImportFile & sRowFeed & "Column B, invalid Code: " & q(1) & smFeed
                                    GoTo NextRow
                            End Select

                            If dd > -1 Then
                                ' A code whose step is not below iTerm produces no rows and no
                                ' message. The first date is the base date plus step-1, after
                                ' which dd goes back to the full step. Example: Q with iTerm 12
                                ' loops j=1,4,7,10 and emits base+2, +5, +8 and +11. Each emitted
                                ' row reuses the same field array, so a float is added once per
                                ' row and the rate steps each time.
                                If dd < iTerm Then
                                    datBaseDate = modGetDate(sDate, True)
                                    iStep = dd
                                    dd -= 1
                                    For j = 1 To iTerm Step iStep
                                        datBaseDate = modAddTime(datBaseDate, dd, 1)
                                        q(1) = ChangeDateToMDY(datBaseDate)

                                        If bDoFloat Then
                                            dRateToUse += dFloat
                                            q(6) = Format$(dRateToUse, "#0.00000")
                                        End If

                                        alout.Add(Join(q, cmChar))
                                        If j = 1 Then dd += 1 '2/12/2010 - add month after first one
                                    Next

                                End If
                            End If
                        Else
                            ' imError is read after ModDataTestImportDate to detect a bad date. It
                            ' is cleared before the call and again after a failure, so an old
                            ' value cannot reject later rows.
                            imError = 0
                            q(1) = ModDataTestImportDate(q(1))

                            If imError <> 0 Then
                                imError = 0
                                modfunFASBReadPaydownImportFile = modfunFASBReadPaydownImportFile & sRowFeed & "Column B, invalid Date: " & q(1) & smFeed
                                GoTo NextRow
                            Else
                                q(1) = modfunFASBcheckfor28th(q(1))

                                ' For a dated row a float is applied once, and only when column G
                                ' is non-blank.
                                If Trim(q(6)) <> "" Then
                                    If bDoFloat Then
                                        dRateToUse += dFloat
                                        q(6) = Format$(dRateToUse, "#0.00000")
                                    End If
                                End If

                                alout.Add(Join(q, cmChar))
                            End If
                        End If
                    End If
NextRow:
                Next
            Next

            ' Rows go into the changes array only after all of them are expanded: column G as an
            ' "R" change and column H as a "P" change, each passed with ID and date. j now only
            ' records that the failure message was written, so that message appears at most once.
            If alout.Count > 0 Then
                j = 0
                For i = 0 To alout.Count - 1
                    Try
                        q = Split(CStr(alout(i)), cmChar, -1, CompareMethod.Text)
                        If Trim(q(6)) <> "" Then
                            modsubFASBChangesIntoArray("R", q(0), q(1), q(6))
                        End If
                        If UBound(q) > 6 Then
                            If Trim(q(7)) <> "" Then
                                modsubFASBChangesIntoArray("P", q(0), q(1), q(7))
                            End If
                        End If
                    Catch
                        If j = 0 Then
                            j += 1
                            modfunFASBReadPaydownImportFile = modfunFASBReadPaydownImportFile & "One or more system problems occurred while trying to create the changes array." & smFeed
                            modfunFASBReadPaydownImportFile = modfunFASBReadPaydownImportFile & "  The reason is unknown - please try pasting again." & smFeed
                        End If
                    End Try
                Next
            End If

        Catch ex As Exception
            ' Any other exception discards the messages gathered so far and returns only the
            ' system error with the exception text.
            modfunFASBReadPaydownImportFile = "System error:  Could not create rate change and paydown files." & smFeed & ex.ToString & smFeed
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Each entry joins, with cmChar, the balance before the period's principal, the period's
    ''' interest rounded to cents, the days covered and the year length used. A 14-day period that
    ''' crosses a month end is split. The days left in the old month get their own entry, and the
    ''' next entry gets the full-period interest less that part, over the remaining days. Example: a
    ''' balance of 100000 at 6% with 10 days left gives 164.38, and the next period's 230.14 is
    ''' reported as 65.76 over 4 days.
    ''' </summary>
    Friend Function modfunFASBUSCLoansBiWeeklyEIRInterestBuckets(dTerm As Double) As ArrayList

        'need to create an amortization schedule by day, and compute total interest
        'paid in each month, taking into account the payments do NOT occur during a
        'constant period of time each month.  This is an actual schedule used in 
        'preparing FASB 13 (actually it is to comply wiht FASB 91) amortization/accretion
        'schedules.  This routine is used only for BiWeekly sturctures.

        'Notes: ce-rental(if any)
        'e-payments recd
        'm-monthly interest accrued
        'n-monthly interest not yet recd at month-end (reverse)
        'o-prev montrhs not yet recd interest (reversed)
        'z-interest earned in the month (ignore accretion elements)
        'x-monthly prin due for the month
        'y-days in the month
        'p-prin collected on the first day of next month
        'q-prin remaining after ppd
        'r-days between payments
        'deferred costs are not predictable in an amortization schedule.
        'k=balance after principal payment

        'variable nobers by letters on variable declarations
        'brings them into agreement with FASB 91 amortization schedules

        Dim aout As New ArrayList
        Dim i As Integer
        Dim a12 As Double
        Dim a14 As Double
        Dim quotient As Double
        Dim a16 As Double
        Dim a17 As Double
        Dim a19 As Double
        Dim a18 As Double
        Dim a32 As Double
        Dim a43 As Double
        Dim a42 As Double
        Dim a37 As Double
        Dim a38 As Double
        Dim a41 As Double
        Dim n2 As Double

        Dim b As Boolean


        Dim datDate As Date
        Dim datPay As Date
        Dim dY1 As Double
        dY1 = 14 'there is ALWAYS 14 dasy between biweekly pyts
        ' samRecord(3) gives the first paid-to date; going back 14 days gives the payment date
        ' that opens the first period.
        datDate = modGetDate(samRecord(3), True) 'first PAID to date
        datPay = datDate.AddDays(-dY1)        'look at previous month

        Dim dY As String
        dY = ChangeDateToMDY(datPay)
        ' The day characters are replaced by 01, so datDate is the first of that month. a14 then
        ' becomes the days from datPay through month end; for example, datPay on the 10th of a
        ' 31-day month leaves 22.
        datDate = modGetDate(dY.Substring(0, 3) & "01" & dY.Substring(5), True)
        a14 = System.DateTime.DaysInMonth(datDate.Year, datDate.Month)
        dY1 = datPay.Day
        a14 += 1
        a14 -= dY1

        a18 = 0.0
        ' samRecord(19) is the starting balance, samRecord(1) a percentage rate and samRecord(2)
        ' the fixed payment. a19 counts payments left and ends the loop when it reaches zero.
        a16 = samRecord(19)
        quotient = samRecord(1) / 100.0
        a17 = samRecord(2)
        a42 = a17
        a19 = dTerm 'iterm defined at beginning, but set for safety
        Dim datDateL As String
        datDateL = "12/31/2199"
        n2 = 14
        a37 = 0 'toggle for end of month handlings
        a12 = 365.0
        b = False 'need to change months
        a43 = 0.0 'principal amt to be paid (constant)
        i = 0
        a41 = 0.0
        ' The date bound lies far ahead, so in practice the loop ends through the a19 test at its
        ' bottom.
        Do While modDateYYMM(ChangeDateToMDY(datDate)) <= modDateYYMM(datDateL)
            i += 1
            a42 = a17
            a12 = 365
            ' The year length follows datPay, so a period is charged 366-day interest when its
            ' start year is divisible by 4.
            If datPay.Year = 2000D Or datPay.Year Mod 4 = 0 Then a12 = 366
            b = False
            ' A whole 14-day period fits in the month. Its interest is figured on the full period,
            ' less a18, the part already reported at the previous month end; the days reported are
            ' likewise 14 less the carried-over a43. Example: 100000 at 6% over 365 gives 230.14,
            ' and a 500 payment leaves 269.86 as principal.
            If a14 - n2 >= 0.0 Then 'have more than one pmt due this month
                a32 = CDbl(Format(a16 * quotient * n2 / a12, "#,##0.00"))
                a42 -= a32
                a41 += a42
                a32 -= a18
                aout.Add(a16 & cmChar & CStr(CDbl(Format(a32, "#,##0.00"))) & cmChar & n2 - a43 & cmChar & a12)
                a18 = 0.0
                a19 -= 1
                ' Taking off 14 and adding back a43 leaves the month's days after this payment
                ' date, because the period began a43 days before the month did.
                a14 -= n2
                a14 += a43
                a43 = 0
                datPay = datPay.AddDays(n2)
                dY1 = datPay.Day
                If a14 <= 0 Then
                    b = True
                    dY1 = 1 'start next month at the first day
                End If
            Else
                ' Fewer than 14 days remain, so interest on them is reported now and kept in a18
                ' to be taken off the next period. No principal is taken, and the month advances.
                a43 = a14
                If a43 > 0.0 Then
                    a18 = CDbl(Format(a16 * quotient * a43 / a12, "#,##0.00"))
                    a32 = a18
                    aout.Add(a16 & cmChar & CStr(CDbl(Format(a32, "#,##0.00"))) & cmChar & a43 & cmChar & a12)
                End If
                a42 = 0
                b = True
                dY1 = a14 - a43
            End If
            a37 += a32
            ' A payment larger than the balance is cut to the balance and marks the last payment;
            ' a zero balance does the same just below.
            If a42 > a16 Then a42 = a16 : a19 = 0.0 'made it = instead of +
            a38 += a42 + a32
            a16 -= a42
            a32 = 0
            If a16 = 0.0 Then a19 = 0
            If a19 = 0.0 Then
                b = True
                ' For a balloon loan, the balance left after the final payment is added to the
                ' month total and cleared.
                If bFASBisBalloon Then a38 += a16 : a16 = 0
            End If
            ' A new month resets the day counter to that month's length and clears the monthly
            ' totals.
            If b Then
                datDate = datDate.AddMonths(1)
                a14 = System.DateTime.DaysInMonth(datDate.Year, datDate.Month)
                a37 = 0.0
                a38 = 0.0
                a41 = 0.0
            End If

            If a19 = 0.0 Then Exit Do
        Loop
        Return aout
    End Function

End Module
