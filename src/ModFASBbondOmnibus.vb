Option Strict Off
Option Explicit On
''' <summary>
''' The monthly calculation of the Omnibus packages (FormVALREREL40Omnibus, FormVALREREL59): from
''' the Start values of the record (31 par, 32 maturity, 33 coupon, 34 carrying balance, 16 EIR)
''' each month of samRecord(35) applies its changes (new rate, new maturity, new fees, paydown on a
''' day) and recognizes premium or discount by the effective interest method, as
''' ModFASBbondAmortize does for a bond without changes.
''' </summary>
Module ModFASBbondOmnibus

    ''' <summary>
    ''' One entry a month for iMonths months from the month of sStartDate: the first of the month
    ''' (MM/DD/YYYY) and its number of calendar days, joined by cmChar. The entries line up with the
    ''' month groups of samRecord(35).
    ''' </summary>
    Friend Function modfunFASBBondCreateALdays(ByVal sStartDate As String, ByVal iMonths As Integer) As ArrayList
        Dim alDays As New ArrayList
        Dim dtStart As Date = modGetDate(sStartDate, True)
        Dim dtMonth As Date = New Date(dtStart.Year, dtStart.Month, 1)
        For i As Integer = 1 To iMonths
            alDays.Add(ChangeDateToMDY(dtMonth) & cmChar & CStr(DateTime.DaysInMonth(dtMonth.Year, dtMonth.Month)))
            dtMonth = dtMonth.AddMonths(1)
        Next
        Return alDays
    End Function

    ''' <summary>
    ''' Runs the months of aldays (from sStartDate, iMonths of them) for the record in samRecord.
    ''' samRecord(35) holds a group a month, rate\date\amount\days\paydown + smdot: a nonzero rate is
    ''' the new coupon, a date the new maturity, the amount new fees (expense, added to the carrying
    ''' balance), days the paydown day and paydown the par paid down (negative: an increase). A month
    ''' before the purchase month samRecord(3) has no activity. After a change the EIR is solved
    ''' again from that month's balances. On return: 2 par, 1 coupon, 22 maturity, 16 EIR, 29 book
    ''' value, 26 premium/discount balance, 24 this period's (the last month's) recognition, 25
    ''' accumulated (38 plus the months), 56 recognition of the last month's year, 52/53/55 the
    ''' lifetime coupon, EIR interest and fees (50/51/54 plus the months), 23 paydowns of all months \
    ''' the paydown portion of the last month's recognition (ModReporting's recognition breakdown:
    ''' 24 less it is the amortized portion), 57 the auditor detail (one group a month, see
    ''' pfunAuditorMonth).
    ''' Returns "" or the error text for row idorow.
    ''' </summary>
    Friend Function modfunFASBBondPrincipalReductions(ByVal sStartDate As String, ByVal iMonths As Integer, ByVal aldays As ArrayList, ByVal idorow As Integer) As String
        Dim sMsg As String = ""
        Try
            Dim dPar As Double = CDbl(samRecord(31))
            Dim dCarry As Double = CDbl(samRecord(34))
            Dim dCoupon As Double = CDbl(samRecord(33))
            Dim dEIR As Double = CDbl(samRecord(16))
            Dim sMaturity As String = samRecord(32)
            If Trim(sMaturity) = "" Then sMaturity = samRecord(22)
            Dim iBasis As Integer = 360
            Select Case Trim(samRecord(21))
                Case "365" : iBasis = 365
                Case "366" : iBasis = 366
            End Select

            Dim saGroups() As String = Split(samRecord(35), smdot, -1, CompareMethod.Text)
            Dim sPurchaseYYMM As String = modDateYYMM(samRecord(3))

            Dim dTotalRecognized As Double = 0
            Dim dYearRecognized As Double = 0
            Dim dTotalCoupon As Double = 0
            Dim dTotalEIRInterest As Double = 0
            Dim dTotalFees As Double = 0
            Dim dTotalPaydowns As Double = 0
            Dim dLastRecognized As Double = 0
            Dim dLastPaydownShare As Double = 0
            Dim sAuditor As String = ""
            Dim bMatured As Boolean = False
            Dim sLastYear As String = ""

            For m As Integer = 0 To iMonths - 1
                If m > aldays.Count - 1 Then Exit For
                Dim saDay() As String = Split(CStr(aldays(m)), cmChar, -1, CompareMethod.Text)
                Dim sMonth As String = saDay(0)
                Dim dtMonth As Date = modGetDate(sMonth, True)
                Dim iMonthDays As Integer = CInt(saDay(1))
                If iBasis = 360 Then iMonthDays = 30
                Dim dYearDays As Double = iBasis
                If iBasis = 366 AndAlso Not DateTime.IsLeapYear(dtMonth.Year) Then dYearDays = 365

                Dim dBeginPar As Double = dPar
                Dim dBeginCarry As Double = dCarry
                Dim dBeginEIR As Double = dEIR
                Dim dBeginCoupon As Double = dCoupon
                Dim sBeginMaturity As String = sMaturity
                Dim dPaydownShare As Double = 0
                Dim dRecognized As Double = 0
                Dim dCouponInterest As Double = 0
                Dim dEIRInterest As Double = 0
                Dim dPaydown As Double = 0
                Dim dFees As Double = 0

                If sLastYear <> dtMonth.Year.ToString Then
                    dYearRecognized = 0
                    sLastYear = dtMonth.Year.ToString
                End If

                If Not bMatured AndAlso modDateYYMM(sMonth) >= sPurchaseYYMM Then
                    ' This month's group: rate, maturity date, fees, paydown day, paydown.
                    Dim saGroup() As String = {"0", "", "0", "1", "0"}
                    If m <= UBound(saGroups) AndAlso Trim(saGroups(m)) <> "" Then
                        Dim saIn() As String = Split(saGroups(m), "\", -1, CompareMethod.Text)
                        For k As Integer = 0 To Math.Min(4, UBound(saIn))
                            If Trim(saIn(k)) <> "" Then saGroup(k) = Trim(saIn(k))
                        Next
                    End If
                    Dim bChanged As Boolean = False
                    Dim dNewRate As Double = CDbl(saGroup(0))
                    If dNewRate <> 0 AndAlso dNewRate <> dCoupon Then
                        dCoupon = dNewRate
                        bChanged = True
                    End If
                    If saGroup(1) <> "" AndAlso modDateYYYY(saGroup(1)) <> modDateYYYY(sMaturity) Then
                        sMaturity = saGroup(1)
                        bChanged = True
                    End If
                    dFees = CDbl(saGroup(2))
                    Dim iPaydownDay As Integer = CInt(saGroup(3))
                    If iPaydownDay < 1 Then iPaydownDay = 1
                    If iPaydownDay > iMonthDays Then iPaydownDay = iMonthDays
                    dPaydown = CDbl(saGroup(4))
                    If dPaydown > dPar Then
                        sMsg &= "Row " & idorow & ": paydown " & Format(dPaydown, "#,##0.00") & " in " & modFunGetAlphaFullMonth(sMonth) & " exceeds the par balance " & Format(dPar, "#,##0.00") & "." & smFeed
                        Exit For
                    End If

                    Dim dtMaturity As Date = modGetDate(sMaturity, True)
                    Dim bMaturityMonth As Boolean = (modDateYYMM(sMaturity) <= modDateYYMM(sMonth))

                    ' Interest: the days before the paydown day on the balances before it, the rest
                    ' after it.
                    Dim iDaysBefore As Integer = iPaydownDay - 1
                    Dim iDaysAfter As Integer = iMonthDays - iDaysBefore
                    If bMaturityMonth Then
                        iDaysAfter = Math.Max(Math.Min(dtMaturity.Day, iMonthDays + 1) - 1 - iDaysBefore, 0)
                    End If
                    dCouponInterest = modfunFASBRound(dPar * dCoupon / 100 * iDaysBefore / dYearDays)
                    dEIRInterest = modfunFASBRound(dCarry * dEIR / 100 * iDaysBefore / dYearDays)
                    dCarry = modfunFASBRound(dCarry + dEIRInterest - dCouponInterest)

                    If dPaydown <> 0 Then
                        ' The paid-down share of the premium or discount is recognized with it.
                        Dim dDeferral As Double = dPar - dCarry
                        Dim dShare As Double = 0
                        If dPar <> 0 Then dShare = modfunFASBRound(dDeferral * dPaydown / dPar)
                        dPaydownShare = Math.Abs(dShare)
                        dRecognized += dPaydownShare
                        dPar = modfunFASBRound(dPar - dPaydown)
                        dCarry = modfunFASBRound(dPar - (dDeferral - dShare))
                    End If
                    If dFees <> 0 Then
                        dCarry = modfunFASBRound(dCarry + dFees)
                        bChanged = True
                    End If
                    If (bChanged OrElse dPaydown <> 0) AndAlso Not bMaturityMonth AndAlso dPar > 0 Then
                        Dim dNewEIR As Double = pfunSolveRate(New Date(dtMonth.Year, dtMonth.Month, Math.Min(iPaydownDay, DateTime.DaysInMonth(dtMonth.Year, dtMonth.Month))), dtMaturity, dPar, dCarry, dCoupon, iBasis)
                        If dNewEIR < -9999 Then
                            sMsg &= "Row " & idorow & ": EIR Effective Interest Rate could not be calculated after the changes in " & modFunGetAlphaFullMonth(sMonth) & "." & smFeed
                            Exit For
                        End If
                        dEIR = dNewEIR
                    End If

                    Dim dCouponAfter As Double = modfunFASBRound(dPar * dCoupon / 100 * iDaysAfter / dYearDays)
                    Dim dEIRAfter As Double = modfunFASBRound(dCarry * dEIR / 100 * iDaysAfter / dYearDays)
                    dCouponInterest += dCouponAfter
                    dEIRInterest += dEIRAfter
                    dCarry = modfunFASBRound(dCarry + dEIRAfter - dCouponAfter)
                    dRecognized += Math.Abs(modfunFASBRound(dEIRInterest - dCouponInterest))

                    If bMaturityMonth Then
                        ' The maturity month takes what is left.
                        dRecognized += Math.Abs(modfunFASBRound(dPar - dCarry))
                        dCarry = dPar
                        bMatured = True
                    End If
                End If

                dRecognized = modfunFASBRound(dRecognized)
                dTotalRecognized += dRecognized
                dYearRecognized += dRecognized
                dTotalCoupon += dCouponInterest
                dTotalEIRInterest += dEIRInterest
                dTotalFees += dFees
                dTotalPaydowns += dPaydown
                dLastRecognized = dRecognized
                dLastPaydownShare = dPaydownShare
                If sAuditor <> "" Then sAuditor &= smdot
                sAuditor &= pfunAuditorMonth(dBeginPar, dBeginCarry, dBeginCoupon, sBeginMaturity, dBeginEIR, dRecognized - dPaydownShare, dPaydownShare, dRecognized, dPaydown, dPar, dCarry, sMaturity, dEIR, dCoupon, dCouponInterest, dEIRInterest)
            Next

            If sMsg = "" Then
                samRecord(2) = Format(dPar, "#,##0.00")
                samRecord(1) = Format(dCoupon, "#0.00000")
                samRecord(22) = sMaturity
                samRecord(16) = Format(dEIR, "#0.00000")
                samRecord(29) = Format(dCarry, "#,##0.00")
                samRecord(26) = Format(Math.Abs(dPar - dCarry), "#,##0.00")
                samRecord(24) = Format(dLastRecognized, "#,##0.00")
                samRecord(25) = Format(CDbl(samRecord(38)) + dTotalRecognized, "#,##0.00")
                samRecord(56) = Format(dYearRecognized, "#,##0.00")
                samRecord(52) = Format(CDbl(samRecord(50)) + dTotalCoupon, "#,##0.00")
                samRecord(53) = Format(CDbl(samRecord(51)) + dTotalEIRInterest, "#,##0.00")
                samRecord(55) = Format(CDbl(samRecord(54)) + dTotalFees, "#,##0.00")
                samRecord(23) = Format(dTotalPaydowns, "#,##0.00") & "\" & Format(dLastPaydownShare, "#,##0.00")
                samRecord(57) = sAuditor
            End If
        Catch ex As Exception
            sMsg &= "Row " & idorow & ": the monthly changes could not be calculated." & smFeed & ex.Message & smFeed
        End Try
        Return sMsg
    End Function

    ' One month of the auditor detail, "\"-separated as ModReporting's audit recap reads it:
    ' 0 blank, 1 beginning par, 2 beginning carrying balance, 3 coupon rate, 4 maturity, 5 EIR (the
    ' month's beginning), 6 amortized portion + 7 paydown portion = 8 recognition, 9 par paydown,
    ' 10 ending par, 11 ending carrying balance, 12 maturity, 13 EIR, 14 coupon rate (after the
    ' month's changes); 15 coupon interest and 16 EIR interest for 059's schedule.
    Private Function pfunAuditorMonth(ByVal dBeginPar As Double, ByVal dBeginCarry As Double, ByVal dBeginCoupon As Double, ByVal sBeginMaturity As String, ByVal dBeginEIR As Double, ByVal dAmortized As Double, ByVal dPaydownShare As Double, ByVal dRecognized As Double, ByVal dPaydown As Double, ByVal dEndPar As Double, ByVal dEndCarry As Double, ByVal sMaturity As String, ByVal dEIR As Double, ByVal dCoupon As Double, ByVal dCouponInterest As Double, ByVal dEIRInterest As Double) As String
        Dim sa(16) As String
        sa(0) = ""
        sa(1) = Format(dBeginPar, "#,##0.00")
        sa(2) = Format(dBeginCarry, "#,##0.00")
        sa(3) = Format(dBeginCoupon, "#0.00000")
        sa(4) = sBeginMaturity
        sa(5) = Format(dBeginEIR, "#0.00000")
        sa(6) = Format(dAmortized, "#,##0.00")
        sa(7) = Format(dPaydownShare, "#,##0.00")
        sa(8) = Format(dRecognized, "#,##0.00")
        sa(9) = Format(dPaydown, "#,##0.00")
        sa(10) = Format(dEndPar, "#,##0.00")
        sa(11) = Format(dEndCarry, "#,##0.00")
        sa(12) = sMaturity
        sa(13) = Format(dEIR, "#0.00000")
        sa(14) = Format(dCoupon, "#0.00000")
        sa(15) = Format(dCouponInterest, "#,##0.00")
        sa(16) = Format(dEIRInterest, "#,##0.00")
        Return Join(sa, "\")
    End Function

End Module
