Option Strict Off
Option Explicit On
''' <summary>
''' Premium and discount amortization of a bond by the effective interest method, month by month.
''' Each month the carrying amount earns the effective rate for the month's days and par earns the
''' coupon rate for the same days. The difference is the month's amortization:
''' it raises a discount bond's carrying amount and lowers a premium bond's, so that the carrying
''' amount reaches par in the maturity month, where the rest of the deferral is taken.
''' Days: 360 counts 30 a month; 365 and 366 count calendar days (366 in leap years only for 366).
''' </summary>
Module ModFASBbondAmortize

    ' Failure value of the rate routines, below the -9999 the callers test for.
    Private Const dmRateFailed As Double = -99999

    ''' <summary>
    ''' Amortization rows from the month of sStartDate through the month of sCalcThru (or to
    ''' maturity when blank), one per month, cmChar-delimited:
    ''' 0 month-end date, 1 amortization this month, 2 effective rate used, 3 accumulated
    ''' amortization (sPriorAccumulated plus the months here), 4 unamortized deferral, 5 interest on
    ''' par, 6 interest on the carrying amount, 7 carrying amount, 8 months left to maturity.
    ''' sCarry is the carrying amount on sStartDate (the purchase amount on the purchase date).
    ''' An effective rate of zero is solved from the carrying amount, par and coupon.
    ''' </summary>
    Friend Function modfunFASBBondAmortize(ByVal sStartDate As String, ByVal sMaturityDate As String, ByVal sPar As String, ByVal sCarry As String, ByVal sCouponRate As String, ByVal sEIR As String, ByVal sYearDays As String, ByVal sCalcThru As String, ByVal sPaymentsPerYear As String, ByVal bBumpYIELD As Boolean, ByVal sPriorAccumulated As String, ByVal sDeferral As String) As ArrayList
        Dim alRows As New ArrayList
        Dim dPar As Double = CDbl(sPar)
        Dim dCarry As Double = CDbl(sCarry)
        Dim dCoupon As Double = CDbl(sCouponRate)
        Dim dEIR As Double = 0
        If Trim(sEIR) <> "" Then dEIR = CDbl(sEIR)
        Dim iBasis As Integer = pfunBasis(sYearDays)
        Dim dAccumulated As Double = CDbl(sPriorAccumulated)
        Dim dDeferral As Double = Math.Abs(CDbl(sDeferral))
        Dim dtStart As Date = modGetDate(sStartDate, True)
        Dim dtMaturity As Date = modGetDate(sMaturityDate, True)
        Dim dtThru As Date = dtMaturity
        If Trim(sCalcThru) <> "" Then dtThru = modGetDate(sCalcThru, True)

        If dEIR = 0 AndAlso Math.Round(dCarry, 2) <> Math.Round(dPar, 2) Then
            dEIR = pfunSolveRate(dtStart, dtMaturity, dPar, dCarry, dCoupon, iBasis)
            If dEIR < -9999 Then dEIR = dCoupon
        End If
        If dEIR = 0 Then dEIR = dCoupon

        ' A calc month before the start month has nothing to amortize yet.
        If pfunMonthNumber(dtThru) < pfunMonthNumber(dtStart) Then
            alRows.Add(pfunRow(dtThru, 0, dEIR, dAccumulated, dDeferral - dAccumulated, 0, 0, dCarry, pfunMonthNumber(dtMaturity) - pfunMonthNumber(dtThru)))
            Return alRows
        End If

        Dim dtMonth As Date = New Date(dtStart.Year, dtStart.Month, 1)
        Dim bFirst As Boolean = True
        Do
            Dim bMaturityMonth As Boolean = (pfunMonthNumber(dtMonth) >= pfunMonthNumber(dtMaturity))
            Dim dtMonthEnd As Date = dtMonth.AddMonths(1).AddDays(-1)
            If bMaturityMonth Then dtMonthEnd = dtMaturity
            Dim dDays As Double = pfunDays(dtMonth, dtStart, dtMaturity, bFirst, bMaturityMonth, iBasis)
            Dim dYearDays As Double = pfunYearDays(dtMonth, iBasis)

            Dim dParInterest As Double = modfunFASBRound(dPar * dCoupon / 100 * dDays / dYearDays)
            Dim dCarryInterest As Double = modfunFASBRound(dCarry * dEIR / 100 * dDays / dYearDays)
            Dim dAmort As Double = Math.Abs(dCarryInterest - dParInterest)
            Dim dBalance As Double = modfunFASBRound(dDeferral - dAccumulated)
            ' The maturity month takes the rest, and no month takes more than is left.
            If bMaturityMonth OrElse dAmort > dBalance Then dAmort = dBalance
            If dAmort < 0 Then dAmort = 0
            If dCarry < dPar Then
                dCarry = modfunFASBRound(dCarry + dAmort)
            Else
                dCarry = modfunFASBRound(dCarry - dAmort)
            End If
            dAccumulated = modfunFASBRound(dAccumulated + dAmort)
            If bMaturityMonth Then dCarry = dPar

            alRows.Add(pfunRow(dtMonthEnd, dAmort, dEIR, dAccumulated, dDeferral - dAccumulated, dParInterest, dCarryInterest, dCarry, pfunMonthNumber(dtMaturity) - pfunMonthNumber(dtMonth)))

            If bMaturityMonth Then Exit Do
            If pfunMonthNumber(dtMonth) >= pfunMonthNumber(dtThru) Then Exit Do
            dtMonth = dtMonth.AddMonths(1)
            bFirst = False
        Loop
        Return alRows
    End Function

    ''' <summary>
    ''' The effective rate of the bond in samRecord: purchase date 3, maturity 22, par 2, price
    ''' percent 28, coupon 1, year days 21, coupon frequency 20. Returns below -9999 on failure.
    ''' </summary>
    Friend Function modfunFASBBondCalculateRate() As Double
        Try
            Dim dPar As Double = CDbl(samRecord(2))
            Dim dPrice As Double = CDbl(samRecord(28)) * dPar / 100
            Return pfunSolveRate(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), dPar, dPrice, CDbl(samRecord(1)), pfunBasis(samRecord(21)))
        Catch
            Return dmRateFailed
        End Try
    End Function

    ''' <summary>
    ''' The purchase price that gives the bond in samRecord the effective rate dRate. Stores the
    ''' price in samRecord(29), its percent of par in 28, the deferral in 8 and the rate in 16.
    ''' Returns the price, or -1 when it cannot be found.
    ''' </summary>
    Friend Function pfunFASBBondGetPurchasePrice(ByVal dRate As Double) As Double
        Try
            Dim dPar As Double = CDbl(samRecord(2))
            Dim dtStart As Date = modGetDate(samRecord(3), True)
            Dim dtMaturity As Date = modGetDate(samRecord(22), True)
            Dim dCoupon As Double = CDbl(samRecord(1))
            Dim iBasis As Integer = pfunBasis(samRecord(21))
                ' The carrying amount at maturity is linear in the price.
            Dim dEnd0 As Double = pfunCarryAtMaturity(dtStart, dtMaturity, dPar, 0, dCoupon, dRate, iBasis)
            Dim dEnd1 As Double = pfunCarryAtMaturity(dtStart, dtMaturity, dPar, dPar, dCoupon, dRate, iBasis)
            If dEnd1 = dEnd0 Then Return -1
            Dim dPrice As Double = modfunFASBRound(dPar * (dPar - dEnd0) / (dEnd1 - dEnd0))
            If dPrice < 0 Then Return -1
            samRecord(29) = Format(dPrice, "#,##0.00")
            samRecord(28) = Format(dPrice / dPar * 100, "#0.00000")
            samRecord(8) = Format(Math.Abs(dPar - dPrice), "#,##0.00")
            samRecord(16) = Format(dRate, "#0.00000")
            Return dPrice
        Catch
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' The bond's monthly payment stream: ModFASBConvertibleCostBasis builds it for par and cost
    ''' basis bonds alike.
    ''' </summary>
    Friend Function modfunFASBBondPaymentStream(ByVal bBumpYIELD As Boolean, ByVal sCalcMonth As String, ByVal sEarly As String) As ArrayList
        Return ModFASBConvertibleCostBasis.modfunFASBConvertibleBondPaymentStreamCostBasis(bBumpYIELD, sCalcMonth, sEarly)
    End Function

    ''' <summary>
    ''' The rate at which a carrying amount dCarry on dtStart grows (or falls) to par at maturity,
    ''' solved by halving the interval -50% to 100%. Returns below -9999 when there is none.
    ''' </summary>
    Friend Function pfunSolveRate(ByVal dtStart As Date, ByVal dtMaturity As Date, ByVal dPar As Double, ByVal dCarry As Double, ByVal dCoupon As Double, ByVal iBasis As Integer) As Double
        iBasis = pfunBasis(CStr(iBasis))
        If dPar <= 0 OrElse dCarry <= 0 OrElse dtMaturity <= dtStart Then Return dmRateFailed
        Dim dLow As Double = -50
        Dim dHigh As Double = 100
        Dim dFLow As Double = pfunCarryAtMaturity(dtStart, dtMaturity, dPar, dCarry, dCoupon, dLow, iBasis) - dPar
        Dim dFHigh As Double = pfunCarryAtMaturity(dtStart, dtMaturity, dPar, dCarry, dCoupon, dHigh, iBasis) - dPar
        If Math.Sign(dFLow) = Math.Sign(dFHigh) Then Return dmRateFailed
        For i As Integer = 1 To 200
            Dim dMid As Double = (dLow + dHigh) / 2
            Dim dFMid As Double = pfunCarryAtMaturity(dtStart, dtMaturity, dPar, dCarry, dCoupon, dMid, iBasis) - dPar
            If Math.Sign(dFMid) = Math.Sign(dFLow) Then
                dLow = dMid : dFLow = dFMid
            Else
                dHigh = dMid
            End If
            If dHigh - dLow < 0.0000001 Then Exit For
        Next
        Return Math.Round((dLow + dHigh) / 2, 5)
    End Function

    ' The carrying amount reached the day before maturity, unrounded, at effective rate dRate.
    Private Function pfunCarryAtMaturity(ByVal dtStart As Date, ByVal dtMaturity As Date, ByVal dPar As Double, ByVal dCarry As Double, ByVal dCoupon As Double, ByVal dRate As Double, ByVal iBasis As Integer) As Double
        Dim dtMonth As Date = New Date(dtStart.Year, dtStart.Month, 1)
        Dim bFirst As Boolean = True
        Do
            Dim bMaturityMonth As Boolean = (pfunMonthNumber(dtMonth) >= pfunMonthNumber(dtMaturity))
            Dim dDays As Double = pfunDays(dtMonth, dtStart, dtMaturity, bFirst, bMaturityMonth, iBasis)
            Dim dYearDays As Double = pfunYearDays(dtMonth, iBasis)
            dCarry = dCarry + (dCarry * dRate - dPar * dCoupon) / 100 * dDays / dYearDays
            If bMaturityMonth Then Exit Do
            dtMonth = dtMonth.AddMonths(1)
            bFirst = False
        Loop
        Return dCarry
    End Function

    ' Days of the month starting dtMonth that accrue: from the start day in the first month, up to
    ' the day before maturity in the maturity month.
    Private Function pfunDays(ByVal dtMonth As Date, ByVal dtStart As Date, ByVal dtMaturity As Date, ByVal bFirst As Boolean, ByVal bMaturityMonth As Boolean, ByVal iBasis As Integer) As Double
        Dim iMonthDays As Integer = DateTime.DaysInMonth(dtMonth.Year, dtMonth.Month)
        If iBasis = 360 Then iMonthDays = 30
        Dim iFrom As Integer = 1
        If bFirst Then iFrom = Math.Min(dtStart.Day, iMonthDays)
        Dim iTo As Integer = iMonthDays + 1
        If bMaturityMonth Then iTo = Math.Min(dtMaturity.Day, iMonthDays + 1)
        If bFirst AndAlso bMaturityMonth Then iTo = Math.Max(iTo, iFrom)
        Return Math.Max(iTo - iFrom, 0)
    End Function

    Private Function pfunYearDays(ByVal dtMonth As Date, ByVal iBasis As Integer) As Double
        If iBasis = 366 Then
            If DateTime.IsLeapYear(dtMonth.Year) Then Return 366
            Return 365
        End If
        Return iBasis
    End Function

    Private Function pfunBasis(ByVal sYearDays As String) As Integer
        Select Case Trim(sYearDays)
            Case "365" : Return 365
            Case "366" : Return 366
            Case Else : Return 360
        End Select
    End Function

    Private Function pfunMonthNumber(ByVal dt As Date) As Integer
        Return dt.Year * 12 + dt.Month
    End Function

    Private Function pfunRow(ByVal dt As Date, ByVal dAmort As Double, ByVal dEIR As Double, ByVal dAccumulated As Double, ByVal dBalance As Double, ByVal dParInterest As Double, ByVal dCarryInterest As Double, ByVal dCarry As Double, ByVal iMonthsLeft As Integer) As String
        If iMonthsLeft < 0 Then iMonthsLeft = 0
        Return ChangeDateToMDY(dt) & cmChar & Format(dAmort, "#,##0.00") & cmChar & Format(dEIR, "#0.00000") & cmChar & Format(dAccumulated, "#,##0.00") & cmChar & Format(modfunFASBRound(dBalance), "#,##0.00") & cmChar & Format(dParInterest, "#,##0.00") & cmChar & Format(dCarryInterest, "#,##0.00") & cmChar & Format(dCarry, "#,##0.00") & cmChar & Format(iMonthsLeft, "0")
    End Function

End Module
