Partial Module ModFASBUSCLoans501

    ''' <summary>
    ''' Months of the record's retro schedule: its term in months (field 7). The MY PAYDOWNS, MY
    ''' BALANCES and MY CHANGES rows hold one column a month up to it.
    ''' </summary>
    Friend Function pfunGetRetroTermInMonths() As Integer
        Dim dTermMonths As Double = 0
        Try
            dTermMonths = CDbl(samRecord(7))
        Catch ex As Exception
            dTermMonths = 0
        End Try
        If dTermMonths < 1 Then dTermMonths = 1
        Return CInt(dTermMonths)
    End Function

    ''' <summary>
    ''' The CHANGES lists are keyed UCase(ID) + smdot + YYYYMM (modsubFASBChangesIntoArray). These
    ''' return the paydown, balance or new rate of the loan sID in the month of sDate, or "" when
    ''' the month has none.
    ''' </summary>
    Friend Function modfunGetRetroPaydownAmountFromFASBarray(ByVal sID As String, ByVal sDate As String) As String
        Return pfunGetRetroChangeFromList(alFASBLoanPaydownNumbers, alFASBLoanPaydownAmounts, sID, sDate)
    End Function

    Friend Function modfunGetRetroBalanceAmountFromFASBarray(ByVal sID As String, ByVal sDate As String) As String
        Return pfunGetRetroChangeFromList(alFASBLoanBalanceNumbers, alFASBLoanBalanceAmounts, sID, sDate)
    End Function

    Friend Function modfunGetRetroRateChangeFromFASBarray(ByVal sID As String, ByVal sDate As String) As String
        Return pfunGetRetroChangeFromList(alFASBLoanRateChangeNumbers, alFASBLoanRateChangeRates, sID, sDate)
    End Function

    Private Function pfunGetRetroChangeFromList(ByVal alKeys As ArrayList, ByVal alValues As ArrayList, ByVal sID As String, ByVal sDate As String) As String
        If alKeys Is Nothing OrElse alKeys.Count = 0 Then Return ""
        If Trim(sDate) = "" Then Return ""
        Dim i As Integer = alKeys.IndexOf(UCase(Trim(sID)) & smdot & modDateYYMM(sDate))
        If i < 0 OrElse i >= alValues.Count Then Return ""
        Return CStr(alValues(i))
    End Function

    ''' <summary>
    ''' The rate change (percent, as text) of retro month iMonth, or "" when there is none.
    ''' </summary>
    Private Function pfunGetRetroRateChange(ByVal iMonth As Integer) As String
        If sRetroRateChanges Is Nothing Then Return ""
        If iMonth < 1 OrElse iMonth > UBound(sRetroRateChanges) Then Return ""
        If sRetroRateChanges(iMonth) Is Nothing Then Return ""
        Return Trim(sRetroRateChanges(iMonth))
    End Function

    ''' <summary>
    ''' The par reduction of retro month iMonth: its paydown, or for a month given a balance
    ''' instead, the amount that brings dBalance down to that balance (negative when the balance
    ''' was raised). 0 when the month has neither.
    ''' </summary>
    Friend Function pfunGetRetroPaydownOrBalanceChange(ByVal iMonth As Integer, ByVal dBalance As Double) As Double
        If dRetroParPaydowns Is Nothing OrElse dRetroParBalances Is Nothing Then Return 0
        If iMonth < 1 Then Return 0
        If iMonth <= UBound(dRetroParPaydowns) AndAlso dRetroParPaydowns(iMonth) <> 0 Then
            Return dRetroParPaydowns(iMonth)
        End If
        If iMonth <= UBound(dRetroParBalances) AndAlso dRetroParBalances(iMonth) <> 0 Then
            Return CDbl(Format(dBalance - dRetroParBalances(iMonth), "#0.00"))
        End If
        Return 0
    End Function

    ''' <summary>
    ''' With fees taken instead as principal (bmFASBLoanFeesAreInsteadPrincipal), the fee fields of
    ''' the record show the principal: 24 collected this period, 25 collected to date of
    ''' dTotalAmount, 26 the principal balance (field 19).
    ''' </summary>
    Friend Sub psubDoWeChangeFeeToPrincipal(ByVal dTotalAmount As Double, ByVal dPrincipalCollected As Double)
        If Not bmFASBLoanFeesAreInsteadPrincipal Then Exit Sub
        Dim dBalance As Double = CDbl(samRecord(19))
        samRecord(24) = Format(dPrincipalCollected, "#,##0.00")
        samRecord(25) = Format(dTotalAmount - dBalance, "#,##0.00")
        samRecord(26) = Format(dBalance, "#,##0.00")
    End Sub

    ''' <summary>
    ''' A VALREREL310 master record gives the loan's actual balance on sBalanceDate. When the retro
    ''' schedule's balance dScheduleBalance after period iPeriod is above it, the difference was
    ''' paid down: it becomes the paydown of the next retro month (which the month's lookup takes)
    ''' and, as a CHANGES line (ID, date, paydown in column H), goes into the prior-month CHANGES
    ''' of the master file.
    ''' </summary>
    Private Sub psubVALREREL310CreatePaydownRow(ByVal dScheduleBalance As Double, ByVal dActualBalance As Double, ByVal sID As String, ByVal sBalanceDate As String, ByVal iPeriod As Integer)
        Dim dPaydown As Double = modfunFASBRound(dScheduleBalance - dActualBalance)
        If dPaydown <= 0 Then Exit Sub
        Dim iMonth As Integer = iPeriod + 1 - iRetroAccruedInterestMonths
        If dRetroParPaydowns IsNot Nothing AndAlso iMonth >= 1 AndAlso iMonth <= UBound(dRetroParPaydowns) Then
            dRetroParPaydowns(iMonth) += dPaydown
        End If
        Dim sCHANGELINE As String = sID & cmChar & sBalanceDate
        For i As Integer = 2 To 6
            sCHANGELINE &= cmChar
        Next
        sCHANGELINE &= cmChar & Format(dPaydown, "#,##0.00")
        If al310MasterFilePriorMonthCHANGES.Count = 0 Then
            al310MasterFilePriorMonthCHANGES.Add("CHANGES")
        End If
        al310MasterFilePriorMonthCHANGES.Add(sCHANGELINE)
    End Sub

    ''' <summary>
    ''' The monthly cash flows of the retro schedule from row iFromRow on: par dPar (the balance
    ''' after row iFromRow) earns the note rate of column 11 (or dNewRate when not negative) for
    ''' 30/360 days, the scheduled payment of column 18 (samRecord(2) before column 18 is filled)
    ''' and, with bRetroChanges, the retro paydown or balance change of each month come off it; an
    ''' accrued-interest month pays the interest only, and the last row (or the payment that
    ''' reaches zero) takes the rest. Flows are returned in row order.
    ''' </summary>
    Private Function pfunRetroProjectedFlows(ByVal iFromRow As Integer, ByVal dPar As Double, ByVal dNewRate As Double, ByVal bRetroChanges As Boolean) As ArrayList
        Dim alFlows As New ArrayList
        Dim iLastRow As Integer = UBound(dRetroArray, 1) - 1
        Dim dRegular As Double = 0
        Try
            dRegular = CDbl(samRecord(2))
        Catch ex As Exception
            dRegular = 0
        End Try
        Dim iRow As Integer
        For iRow = iFromRow + 1 To iLastRow
            If dPar <= 0 Then Exit For
            Dim dRate As Double = dRetroArray(iRow, 11)
            If dNewRate >= 0 Then dRate = dNewRate
            Dim dInterest As Double = modfunFASBRound(dPar * dRate / 12)
            Dim dPayment As Double = dRetroArray(iRow, 18)
            If Not bRetroChanges Then
                ' Before column 18 is filled the contractual payment is due each month, every
                ' third month for quarterly loans.
                dPayment = dRegular
                If pfunIsFASBQuarterly(samRecord(20)) AndAlso (iRow - iRetroAccruedInterestMonths) Mod 3 <> 0 Then dPayment = 0
            End If
            If iRow <= iRetroAccruedInterestMonths Then dPayment = dInterest
            Dim dChange As Double = 0
            If bRetroChanges AndAlso iRow > iRetroAccruedInterestMonths Then
                dChange = pfunGetRetroPaydownOrBalanceChange(iRow - iRetroAccruedInterestMonths, dPar + dInterest - dPayment)
            End If
            If dPayment > dPar + dInterest OrElse iRow = iLastRow Then dPayment = dPar + dInterest
            If dChange > dPar + dInterest - dPayment Then dChange = dPar + dInterest - dPayment
            dPar = modfunFASBRound(dPar + dInterest - dPayment - dChange)
            alFlows.Add(dPayment + dChange)
        Next
        Return alFlows
    End Function

    ''' <summary>
    ''' Periodic rate at which the flows (one a period, the first one period after the start)
    ''' discount to dPresentValue: Newton's method from dGuess, bisection when it strays.
    ''' -999999 when no rate fits.
    ''' </summary>
    Friend Function modfunRetroPeriodicRate(ByVal dPresentValue As Double, ByVal dFlows() As Double, ByVal dGuess As Double) As Double
        If dFlows Is Nothing OrElse dFlows.Length = 0 OrElse dPresentValue = 0 Then Return -999999
        Dim dSum As Double = 0
        For Each d As Double In dFlows
            dSum += d
        Next
        If dSum = 0 Then Return -999999

        Dim dRate As Double = dGuess
        If dRate <= -0.99 OrElse dRate > 10 Then dRate = 0.01
        Dim iTry As Integer
        For iTry = 1 To 100
            Dim dNPV As Double = -dPresentValue
            Dim dSlope As Double = 0
            Dim dFactor As Double = 1
            Dim iPeriod As Integer
            For iPeriod = 0 To dFlows.Length - 1
                dFactor = dFactor / (1 + dRate)
                dNPV += dFlows(iPeriod) * dFactor
                dSlope -= (iPeriod + 1) * dFlows(iPeriod) * dFactor / (1 + dRate)
            Next
            If Math.Abs(dNPV) < 0.0000001 Then Return dRate
            If dSlope = 0 Then Exit For
            Dim dNext As Double = dRate - dNPV / dSlope
            If Double.IsNaN(dNext) OrElse dNext <= -0.99 OrElse dNext > 10 Then Exit For
            If Math.Abs(dNext - dRate) < 0.000000000001 Then Return dNext
            dRate = dNext
        Next

        ' Bisection between -99% and 1000% a period.
        Dim dLow As Double = -0.99
        Dim dHigh As Double = 10
        Dim dNPVLow As Double = pfunRetroNPV(dPresentValue, dFlows, dLow)
        Dim dNPVHigh As Double = pfunRetroNPV(dPresentValue, dFlows, dHigh)
        If Math.Sign(dNPVLow) = Math.Sign(dNPVHigh) Then Return -999999
        For iTry = 1 To 200
            Dim dMid As Double = (dLow + dHigh) / 2
            Dim dNPVMid As Double = pfunRetroNPV(dPresentValue, dFlows, dMid)
            If Math.Abs(dNPVMid) < 0.0000001 OrElse (dHigh - dLow) < 0.000000000001 Then Return dMid
            If Math.Sign(dNPVMid) = Math.Sign(dNPVLow) Then
                dLow = dMid
                dNPVLow = dNPVMid
            Else
                dHigh = dMid
            End If
        Next
        Return (dLow + dHigh) / 2
    End Function

    Private Function pfunRetroNPV(ByVal dPresentValue As Double, ByVal dFlows() As Double, ByVal dRate As Double) As Double
        Dim dNPV As Double = -dPresentValue
        Dim dFactor As Double = 1
        For iPeriod As Integer = 0 To dFlows.Length - 1
            dFactor = dFactor / (1 + dRate)
            dNPV += dFlows(iPeriod) * dFactor
        Next
        Return dNPV
    End Function

    ''' <summary>
    ''' The retrospective effective rate (annual percent): the rate at which the actual cash of rows
    ''' 1 to iPeriod (column 2, payments with paydowns and payoffs) and the projected cash of the
    ''' rest of the schedule repay the opening carrying amount (row 0, column 10). iPeriod -1 (no
    ''' month run yet, the record's paydowns not yet read) projects the whole contractual schedule.
    ''' sNewRate, when given, is the note rate
    ''' (percent) of the projected months. Below -9999 when no rate fits.
    ''' </summary>
    Private Function modfunVALREREL501CalculateNewEIR(ByVal iPeriod As Integer, ByVal sNewRate As String) As Double
        If dRetroArray Is Nothing Then Return -99999
        Dim iFrom As Integer = iPeriod
        If iFrom < 0 Then iFrom = 0
        Dim alFlows As New ArrayList
        Dim iRow As Integer
        For iRow = 1 To iFrom
            alFlows.Add(dRetroArray(iRow, 2))
        Next
        Dim dPar As Double = dRetroArray(iFrom, 8)
        Dim dNewRate As Double = -1
        If Trim(sNewRate) <> "" Then dNewRate = CDbl(sNewRate) / 100
        alFlows.AddRange(pfunRetroProjectedFlows(iFrom, dPar, dNewRate, iPeriod >= 0))

        Dim dFlows(alFlows.Count - 1) As Double
        For iRow = 0 To alFlows.Count - 1
            dFlows(iRow) = CDbl(alFlows(iRow))
        Next
        Dim dGuess As Double = dRetroArray(0, 11) / 12
        Dim dMonthly As Double = modfunRetroPeriodicRate(dRetroArray(0, 10), dFlows, dGuess)
        If dMonthly = -999999 Then Return -99999
        Return dMonthly * 12 * 100
    End Function

    ''' <summary>
    ''' The prospective effective rate (annual, as a fraction) after a rate change in period
    ''' iPeriod: the rate at which dPayment a month at the new note rate dRatePercent, with the
    ''' retro paydowns still to come, repays the principal dPrincipal over the iMonthsLeft months
    ''' left, against the carrying amount dCarrying. dPriorEIRPercent is the starting guess. Below
    ''' -9999 when no rate fits.
    ''' </summary>
    Private Function pfunGetIRRforRateChange(ByVal dPrincipal As Double, ByVal dRatePercent As Double, ByVal dCarrying As Double, ByVal iPeriod As Integer, ByVal iMonthsLeft As Integer, ByVal sDate As String, ByVal dPayment As Double, ByVal dPriorEIRPercent As Double) As Double
        If iMonthsLeft < 1 OrElse dPrincipal <= 0 Then Return -99999
        Dim alFlows As New ArrayList
        Dim dPar As Double = dPrincipal
        Dim iMonth As Integer
        For iMonth = 1 To iMonthsLeft
            If dPar <= 0 Then Exit For
            Dim dInterest As Double = modfunFASBRound(dPar * dRatePercent / 100 / 12)
            Dim dPay As Double = dPayment
            Dim dChange As Double = pfunGetRetroPaydownOrBalanceChange(iPeriod + iMonth - iRetroAccruedInterestMonths, dPar + dInterest - dPay)
            If dPay > dPar + dInterest OrElse iMonth = iMonthsLeft Then dPay = dPar + dInterest
            If dChange > dPar + dInterest - dPay Then dChange = dPar + dInterest - dPay
            dPar = modfunFASBRound(dPar + dInterest - dPay - dChange)
            alFlows.Add(dPay + dChange)
        Next
        Dim dFlows(alFlows.Count - 1) As Double
        For iMonth = 0 To alFlows.Count - 1
            dFlows(iMonth) = CDbl(alFlows(iMonth))
        Next
        Dim dMonthly As Double = modfunRetroPeriodicRate(dCarrying, dFlows, dPriorEIRPercent / 100 / 12)
        If dMonthly = -999999 Then Return -99999
        Return dMonthly * 12
    End Function

    ''' <summary>
    ''' Quarterly loans after a paydown: the scheduled payment (column 18) of the rows after iRow.
    ''' Interest at the note rate dRate (annual fraction) builds up on the balance each month; every
    ''' third month dPayment is due (capped at the balance with its interest); the other months
    ''' have none.
    ''' </summary>
    Private Sub psubFillFutureQuarterlyPayments(ByVal dRate As Double, ByVal dPayment As Double, ByVal dBalance As Double, ByVal sDatePaidToBegin As String, ByVal iRow As Integer)
        Dim dInterimInterest As Double = 0
        Dim iLastRow As Integer = UBound(dRetroArray, 1) - 1
        Dim iFuture As Integer
        For iFuture = iRow + 1 To iLastRow
            dRetroArray(iFuture, 18) = 0
            If dBalance <= 0 Then Continue For
            dInterimInterest += modfunFASBRound(dBalance * dRate / 12)
            If (iFuture - iRow) Mod 3 = 0 OrElse iFuture = iLastRow Then
                Dim dPay As Double = dPayment
                If dPay > dBalance + dInterimInterest OrElse iFuture = iLastRow Then dPay = dBalance + dInterimInterest
                dRetroArray(iFuture, 18) = modfunFASBRound(dPay)
                dBalance = modfunFASBRound(dBalance + dInterimInterest - dPay)
                dInterimInterest = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Multiple fees of the retro calculators: each record of alin (packed, before amortization)
    ''' becomes one record a fee, as modfunFASBUSCloansCreateMultipleRecordsForMultipleFees splits
    ''' them, and the fee records run through the retro stream again: the 584 stream for the month
    ''' sFileImportDate of a deals file, otherwise the 501 stream.
    ''' </summary>
    Friend Function modfunFASBUSCloansCreateMultipleRecordsForMultipleFeesVALREREL501(ByVal sCalcThruDate As String, ByVal alin As ArrayList, Optional ByVal sFileImportDate As String = "") As ArrayList
        If alin.Count < 1 Then Return alin
        If bmVALREREL10CreateMultipleRecordsForMultipleFees = False Then Return alin

        Dim alOut As New ArrayList
        For igo As Integer = 0 To alin.Count - 1
            modUnpack(alin(igo))
            Dim sTemp30 As String = samRecord(30).Replace("*", "")
            samRecord(30) = sTemp30
            If smVALREREL10ColumnHeadersPTX(1) <> "" Then
                samRecord(30) &= smdiamond & smVALREREL10ColumnHeadersPTX(1)
            End If
            Dim saFeeAmounts As String() = Split(samRecord(45), smdiamond)
            samRecord(45) = ""
            alOut.Add(modPack())

            ' Fee slots 0 to 2 become fees 2 to 4; a slot whose income and expense are both zero
            ' adds no record. The diamonds in field 30 say which fee header the record shows.
            For iFee As Integer = 0 To 2
                If iFee > UBound(saFeeAmounts) Then Exit For
                Dim aFeeFrom As String() = Split(saFeeAmounts(iFee), smsquare)
                If UBound(aFeeFrom) < 3 Then Continue For
                If Val(aFeeFrom(0)) = 0 And Val(aFeeFrom(1)) = 0 Then Continue For
                samRecord(4) = aFeeFrom(0)
                samRecord(5) = aFeeFrom(1)
                samRecord(9) = aFeeFrom(2)
                samRecord(10) = aFeeFrom(3)
                samRecord(30) = sTemp30 & New String(CChar(smdiamond), iFee + 2)
                If smVALREREL10ColumnHeadersPTX(iFee + 2) <> "" Then
                    samRecord(30) &= smVALREREL10ColumnHeadersPTX(iFee + 2)
                Else
                    samRecord(30) &= "Fee " & CStr(iFee + 2)
                End If
                alOut.Add(modPack())
            Next iFee
        Next igo

        ' The fee records go through the stream once, as records, without being split again.
        bmVALREREL10CreateMultipleRecordsForMultipleFees = False
        bVALREREL10RecordsAreSamRecords = True
        If sFileImportDate <> "" Then
            alOut = ModFASBUSCLoans584.modfunFASBLoanPaymentStream584(sCalcThruDate, True, alOut, 0, sFileImportDate)
        Else
            alOut = modfunFASBLoanPaymentStream501(sCalcThruDate, True, alOut, 0)
        End If
        bVALREREL10RecordsAreSamRecords = False
        bmVALREREL10CreateMultipleRecordsForMultipleFees = True
        Return alOut
    End Function

End Module
