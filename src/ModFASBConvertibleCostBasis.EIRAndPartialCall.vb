Option Strict Off
Option Explicit On
Partial Module ModFASBConvertibleCostBasis

    ' Messages of an effective-rate recalculation; the schedule loops stop while it is non-empty.
    Friend smRecalculatingCostBasisEIRerrormessage As String = ""
    ' True while a new effective rate is being solved, so paydowns, increases and the sale-date
    ' checks of the schedule are left out.
    Friend bmRecalculatingCostBasisEIR As Boolean = False
    ' True while the interest accrual (not the amortization) of a bond is calculated.
    Friend bmCalculatingBondInterestAccrual As Boolean = False
    Friend bmKillConvertibleDateMessageOnSchedule As Boolean = False
    Friend smVALREREL72BondWasPaidOffDate As String = ""
    Friend bmThisRecordHadPartialCallInterestReversal As Boolean = False
    Friend bmIncludeCalendarGraphInterest As Boolean = False
    Friend bmOnlyCalculatingInterestOnPartialCall As Boolean = False
    Friend bmVALREREL72isVALREREL72 As Boolean = False

    ''' <summary>
    ''' The new effective rate from sDate to maturity (samRecord(22)) that brings dCarrying to dPar
    ''' at coupon rate dCouponRate. dCarrying already holds the interest accrued this month
    ''' (dImpactOfFirstAccrual is that part). Returns below -9999 when no rate fits, and adds the
    ''' reason to smRecalculatingCostBasisEIRerrormessage.
    ''' </summary>
    Friend Function modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR(ByVal sComment As String, ByVal sDate As String, ByVal dCouponRate As Double, ByVal dPar As Double, ByVal dCarrying As Double, ByVal dImpactOfFirstAccrual As Double) As Double
        Dim dRate As Double = -99999
        bmRecalculatingCostBasisEIR = True
        Try
            dRate = ModFASBbondAmortize.pfunSolveRate(modGetDate(sDate, True), modGetDate(samRecord(22), True), dPar, dCarrying, dCouponRate, CInt(Val(samRecord(21))))
        Catch
            dRate = -99999
        End Try
        bmRecalculatingCostBasisEIR = False
        If dRate < -9999 Then
            smRecalculatingCostBasisEIRerrormessage &= "No effective rate brings carrying " & Format(dCarrying, "#,##0.00") & " to par " & Format(dPar, "#,##0.00") & " from " & ShowAnyDate(sDate) & " " & Trim(sComment) & smFeed
        End If
        Return dRate
    End Function

    ''' <summary>
    ''' A coupon due day after the 28th must fall in every coupon month of the year. Returns "" or
    ''' the message naming the first coupon month that lacks the day.
    ''' </summary>
    Friend Function pfunCheckFutureCouponDueDates(ByVal sDueDate As String, ByVal sFrequency As String) As String
        Dim dtDue As Date
        Dim iFreq As Integer
        Try
            dtDue = modGetDate(sDueDate, True)
            iFreq = CInt(sFrequency)
        Catch
            Return ""
        End Try
        If iFreq <= 0 OrElse iFreq > 12 OrElse dtDue.Day <= 28 Then Return ""
        Dim iStep As Integer = 12 \ iFreq
        For i As Integer = 1 To iFreq - 1
            Dim dtNext As Date = New Date(dtDue.Year, dtDue.Month, 1).AddMonths(i * iStep)
            If DateTime.DaysInMonth(dtNext.Year, dtNext.Month) < dtDue.Day Then
                Return "The coupon due day " & dtDue.Day & " does not occur in " & modFunGetAlphaMonth(ChangeDateToMDY(dtNext)) & ". Use the last day of the month or a day up to 28." & smFeed
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The coupon interest accrued on the called par dCalledPar from the last coupon date
    ''' (samRecord(56) due date, samRecord(20) frequency) up to the partial call date sCallDate: the
    ''' accrual the call reverses. Sets bmThisRecordHadPartialCallInterestReversal when there is one.
    ''' Returns the amount as text for the call documentation line.
    ''' </summary>
    Friend Function modfunVALREREL72AccrualReductionDueToPartialCall(ByVal sCallDate As String, ByVal dCalledPar As Double, ByVal dDeferredLoss As Double, ByVal dDeferredPay As Double, ByVal sEarly As String) As String
        Dim dReduction As Double = 0
        Try
            Dim dtCall As Date = modGetDate(sCallDate, True)
            Dim iStep As Integer = 12 \ Math.Max(1, CInt(Val(samRecord(20))))
            Dim dtCoupon As Date = modGetDate(samRecord(22), True)
            ' Step back from maturity by coupon periods to the last coupon on or before the call.
            Do While dtCoupon > dtCall
                dtCoupon = dtCoupon.AddMonths(-iStep)
            Loop
            Dim dDays As Double = (dtCall - dtCoupon).TotalDays
            Dim dYear As Double = CDbl(Val(samRecord(21)))
            If dYear = 360 Then dDays = ((dtCall.Year - dtCoupon.Year) * 12 + dtCall.Month - dtCoupon.Month) * 30 + Math.Min(dtCall.Day, 30) - Math.Min(dtCoupon.Day, 30)
            If dYear <= 0 Then dYear = 360
            dReduction = modfunFASBRound(dCalledPar * CDbl(samRecord(1)) / 100 * dDays / dYear)
        Catch
            dReduction = 0
        End Try
        If dReduction <> 0 Then bmThisRecordHadPartialCallInterestReversal = True
        Return Format(dReduction, "#,##0.00")
    End Function

    ''' <summary>
    ''' Days from sStart up to the day before sEnd on the day basis: 30-day months for 360, calendar
    ''' days otherwise, with 29 February left out for 365 (February counts 28 days on that basis).
    ''' </summary>
    Private Function pfunCalculateADenominator(ByVal sStart As String, ByVal sEnd As String, ByVal iDaysPerYear As Integer) As Double
        Dim dtStart As Date = modGetDate(sStart, True)
        Dim dtEnd As Date = modGetDate(sEnd, True)
        Dim dDays As Double
        If iDaysPerYear = 360 Then
            dDays = ((dtEnd.Year - dtStart.Year) * 12 + dtEnd.Month - dtStart.Month) * 30 + Math.Min(dtEnd.Day, 30) - Math.Min(dtStart.Day, 30)
        Else
            dDays = (dtEnd - dtStart).TotalDays
            If iDaysPerYear = 365 Then
                For iYear As Integer = dtStart.Year To dtEnd.Year
                    If DateTime.IsLeapYear(iYear) Then
                        Dim dtLeap As New Date(iYear, 2, 29)
                        If dtLeap >= dtStart AndAlso dtLeap < dtEnd Then dDays -= 1
                    End If
                Next
            End If
        End If
        If dDays < 0 Then dDays = 0
        Return dDays
    End Function

End Module
