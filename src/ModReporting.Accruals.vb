Option Strict Off
Option Explicit On

Partial Module ModReporting

    ''' <summary>
    ''' One month's coupon interest of the bond in samRecord (par field 2, coupon rate field 1,
    ''' year days field 21, begin field 3, maturity field 22, finalized date field 59) for the month
    ''' of sMonth. pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate must have set the
    ''' next coupon date (field 61) for that month first. In the month the next coupon is due the
    ''' interest earned up to the coupon date is returned, bmVALREREL72CashPaymentWasMade is set and
    ''' the interest earned after the coupon date to month end goes to
    ''' dmVALREREL72CashPaymentCarryForward, the start of the next coupon's accrual. In any other
    ''' month the whole month's interest is returned. Accrue-only bonds (frequency "0") never pay.
    ''' </summary>
    Friend Function modfunVALREREL72GetOneMonthEarnedButNotAccruedInterest(sMonth As String) As Double
        bmVALREREL72CashPaymentWasMade = False
        dmVALREREL72CashPaymentCarryForward = 0

        Dim sMonthYYMM As String = modDateYYMM(sMonth)
        ' Nothing is earned before the bond begins.
        If samRecord(3) <> "" AndAlso modDateYYMM(samRecord(3)) > sMonthYYMM Then Return 0

        Dim dtMonth As Date = modGetDate(sMonth, True)
        Dim iMonthDays As Integer = Date.DaysInMonth(dtMonth.Year, dtMonth.Month)
        Dim dYearDays As Double = 360
        Select Case Trim(samRecord(21))
            Case "365" : dYearDays = 365
            Case "366" : dYearDays = 365 : If Date.IsLeapYear(dtMonth.Year) Then dYearDays = 366
        End Select
        If dYearDays = 360 Then iMonthDays = 30

        ' Days earned: from the begin day in the begin month, up to the day before the end (the
        ' earlier of maturity and the finalized date) in the end month.
        Dim iFrom As Integer = 1
        If samRecord(3) <> "" AndAlso modDateYYMM(samRecord(3)) = sMonthYYMM Then
            iFrom = Math.Min(modGetDate(samRecord(3), True).Day, iMonthDays)
        End If
        Dim iTo As Integer = iMonthDays + 1
        Dim sEnd As String = samRecord(22)
        If samRecord(59) <> "" AndAlso (sEnd = "" OrElse modDateYYYY(samRecord(59)) < modDateYYYY(sEnd)) Then sEnd = samRecord(59)
        If sEnd <> "" Then
            If modDateYYMM(sEnd) < sMonthYYMM Then Return 0
            If modDateYYMM(sEnd) = sMonthYYMM Then iTo = Math.Max(Math.Min(modGetDate(sEnd, True).Day, iMonthDays + 1), iFrom)
        End If

        Dim dPar As Double = 0
        Dim dRate As Double = 0
        Try
            dPar = CDbl(samRecord(2))
            dRate = CDbl(samRecord(1))
        Catch
            Return 0
        End Try
        Dim dDaily As Double = dPar * dRate / 100 / dYearDays

        ' The coupon due this month closes the accrual on its day.
        If Trim(samRecord(57)) <> "" AndAlso Trim(samRecord(57)) <> "0" AndAlso samRecord(61) <> "" AndAlso modDateYYMM(samRecord(61)) = sMonthYYMM Then
            bmVALREREL72CashPaymentWasMade = True
            Dim iPay As Integer = Math.Min(Math.Max(Math.Min(modGetDate(samRecord(61), True).Day, iMonthDays + 1), iFrom), iTo)
            dmVALREREL72CashPaymentCarryForward = Math.Round(dDaily * (iTo - iPay), 2)
            Return Math.Round(dDaily * (iPay - iFrom), 2)
        End If
        Return Math.Round(dDaily * (iTo - iFrom), 2)
    End Function

    ''' <summary>
    ''' The cash projection of the record in samRecord for iMonths months after the month of
    ''' sProjectFrom, one row a month: month, interest, principal, I + P, principal balance and
    ''' months to go, joined with cmChar. Interest is 360/360 on the principal balance (field 14)
    ''' at the coupon rate (field 15). The monthly P&amp;I pays the balance off over the months
    ''' left to maturity (field 22, else 12); where no P&amp;I can be had (a zero rate) principal is
    ''' the balance over the months left. A CPR (dmVALREREL72OmniProjectionsCPR) replaces the P&amp;I
    ''' principal with that percent of the balance each month. Rows stop once the record is paid
    ''' off or matured.
    ''' </summary>
    Friend Function modfunOmnibusCashProjectionStream(ByVal sProjectFrom As String, ByVal iMonths As Integer) As ArrayList
        Dim alStream As New ArrayList
        Dim dBalance As Decimal
        Dim dRate As Double
        Try
            dBalance = CDec(samRecord(14))
            dRate = 0
            If Trim(samRecord(15)) <> "" Then dRate = CDbl(samRecord(15))
        Catch
            Return alStream
        End Try
        If dBalance <= 0 Then Return alStream

        Dim sMaturity As String = samRecord(22)
        If Trim(sMaturity) = "" Then sMaturity = samRecord(12)
        Dim dtFrom As Date = modGetDate(sProjectFrom, True)
        dtFrom = New Date(dtFrom.Year, dtFrom.Month, 1)
        Dim iTermLeft As Integer = 0
        Dim dtMat As Date = modGetDate(sMaturity, True)
        If dtMat <> Date.MinValue Then
            iTermLeft = CInt(modCalcTime(dtFrom, New Date(dtMat.Year, dtMat.Month, 1), 1))
            ' Matured by the projection month: nothing to project.
            If iTermLeft < 1 Then Return alStream
        End If

        Dim dMonthRate As Double = dRate / 1200
        Dim dPayment As Double = 0
        If iTermLeft > 0 AndAlso dMonthRate > 0 Then
            dPayment = CDbl(dBalance) * dMonthRate / (1 - Math.Pow(1 + dMonthRate, -iTermLeft))
        End If

        Dim i As Integer
        For i = 1 To iMonths
            If dBalance <= 0 Then Exit For
            Dim dtMonth As Date = modAddTime(dtFrom, i, 1)
            Dim iToGo As Integer = 0
            If iTermLeft > 0 Then
                iToGo = iTermLeft - i + 1
                If iToGo < 1 Then Exit For
            End If
            Dim dInterest As Decimal = CDec(Math.Round(CDbl(dBalance) * dMonthRate, 2))
            Dim dPrincipal As Decimal
            If dmVALREREL72OmniProjectionsCPR > 0 Then
                dPrincipal = CDec(Math.Round(CDbl(dBalance) * dmVALREREL72OmniProjectionsCPR / 100, 2))
            ElseIf dPayment > 0 Then
                dPrincipal = CDec(Math.Round(dPayment, 2)) - dInterest
            ElseIf iToGo > 0 Then
                dPrincipal = CDec(Math.Round(CDbl(dBalance) / iToGo, 2))
            Else
                dPrincipal = 0
            End If
            ' The maturity month pays what is left.
            If iToGo = 1 Or dPrincipal > dBalance Then dPrincipal = dBalance
            dBalance -= dPrincipal
            alStream.Add(ChangeDateToMDY(dtMonth) & cmChar _
                & Format(dInterest, "#,##0.00") & cmChar _
                & Format(dPrincipal, "#,##0.00") & cmChar _
                & Format(dInterest + dPrincipal, "#,##0.00") & cmChar _
                & Format(dBalance, "#,##0.00") & cmChar _
                & Format(Math.Max(iToGo - 1, 0), "0"))
        Next
        Return alStream
    End Function

End Module
