Partial Module ModFASBUSCLoans584

    ''' <summary>
    ''' The deal's effective rate (annual percent) from day iStart on: the rate at which the
    ''' payments of the later payment days (column 11 flags them, column 2 holds the amount) repay
    ''' the carrying amount of day iStart (column 10). Interest accrues on payment days only, at
    ''' the annual rate over 365 (over 52 for weekly deals), so the periodic rate is scaled the
    ''' same way. -999999 when no rate fits.
    ''' </summary>
    Private Function modfunVALREREL584CalculateIRR(ByVal iStart As Integer) As Double
        Dim dRetro(,) As Double = ModFASBUSCLoans501.dRetroArray
        If dRetro Is Nothing Then Return -999999
        Dim iLastDay As Integer = iTotalTermInDays
        If iLastDay > UBound(dRetro, 1) Then iLastDay = UBound(dRetro, 1)
        Dim alFlows As New ArrayList
        For iDay As Integer = iStart + 1 To iLastDay
            If dRetro(iDay, 11) > 0 OrElse dRetro(iDay, 2) <> 0 Then alFlows.Add(dRetro(iDay, 2))
        Next
        If alFlows.Count = 0 Then Return -999999
        Dim dFlows(alFlows.Count - 1) As Double
        For i As Integer = 0 To alFlows.Count - 1
            dFlows(i) = CDbl(alFlows(i))
        Next
        Dim dPeriodsAYear As Double = 365
        If UCase(samRecord(70)) = "W" Then dPeriodsAYear = 52
        Dim dGuess As Double = dRetro(0, 11) / dPeriodsAYear
        Dim dPeriodic As Double = ModFASBUSCLoans501.modfunRetroPeriodicRate(dRetro(iStart, 10), dFlows, dGuess)
        If dPeriodic = -999999 Then Return -999999
        Return dPeriodic * dPeriodsAYear * 100
    End Function

    ''' <summary>
    ''' A negative payment on day iDay takes back earlier payments: the latest positive payments
    ''' before it, up to its amount (the last one in part). The interest recognized on the payments
    ''' taken back (column 5, in proportion) comes off the day's interest dDailyInterest, which is
    ''' returned.
    ''' </summary>
    Private Function pfunUndoNegativePayment(ByVal dDailyInterest As Double, ByVal iDay As Integer) As Double
        Dim dRetro(,) As Double = ModFASBUSCLoans501.dRetroArray
        Dim dToUndo As Double = -dRetro(iDay, 2)
        If dToUndo <= 0 Then Return dDailyInterest
        Dim dInterestUndone As Double = 0
        For iPrior As Integer = iDay - 1 To 1 Step -1
            If dToUndo <= 0 Then Exit For
            Dim dPaid As Double = dRetro(iPrior, 2)
            If dPaid <= 0.001 Then Continue For
            Dim dShare As Double = 1
            If dPaid > dToUndo Then dShare = dToUndo / dPaid
            dInterestUndone += dRetro(iPrior, 5) * dShare
            dToUndo -= dPaid * dShare
        Next
        Return CDbl(Format(dDailyInterest - dInterestUndone, "#0.00"))
    End Function

    ''' <summary>
    ''' A payment on day iDay below the schedule's regular payment (field 2, the payment the deal
    ''' is worked out with; with payments allowed, field 69's) earns only its share of the
    ''' day's interest; a payment that clears the principal (dPrincipalBalance at or below zero)
    ''' earns no more than what it paid above the principal it cleared. Returns the day's interest.
    ''' </summary>
    Private Function pfunPartialPayments(ByVal dDailyInterest As Double, ByVal iDay As Integer, ByVal dPrincipalBalance As Double) As Double
        Dim dRetro(,) As Double = ModFASBUSCLoans501.dRetroArray
        Dim dPaid As Double = dRetro(iDay, 2)
        If dPaid <= 0.001 Then Return dDailyInterest
        Dim dRegular As Double = 0
        Try
            dRegular = CDbl(samRecord(2))
        Catch ex As Exception
            dRegular = 0
        End Try
        Dim dInterest As Double = dDailyInterest
        If dRegular > 0 AndAlso dPaid < dRegular Then
            dInterest = dDailyInterest * dPaid / dRegular
        End If
        If dPrincipalBalance < 0 AndAlso dInterest > -dPrincipalBalance Then
            dInterest = -dPrincipalBalance
        End If
        Return CDbl(Format(dInterest, "#0.00"))
    End Function

End Module
