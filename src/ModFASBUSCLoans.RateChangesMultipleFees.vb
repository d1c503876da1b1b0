Option Compare Text

Partial Module ModFASBUSCLoans

    Friend bVALREREL10RecordsAreSamRecords As Boolean
    ' Name of the closing group total of the loan listings.
    Friend smVALREREL10FinalGroupName As String = ""
    ' Results of psubAdjustRateDueToRateChange and psubAdjustEIRduetoPaydown (percent).
    Friend dNewAdjustedInterestRate As Double = 0
    Friend dNewAdjustedEIR As Double = 0
    Friend bRateChangeErrorOccurred As Boolean = False
    ' True while a forced payment change (not a rate change) is being applied.
    Friend bChevronPaymentIsActive As Boolean = False
    ' Current payment and its date from a VALREREL310 master record (fields 62 and 63).
    Friend dVALREREL310CurrentPayment As Double = 0
    Friend dVALREREL310CurrentPaymentDate As String = ""

    ''' <summary>
    ''' New payment, note rate and effective rate after a rate change (or, with
    ''' bChevronPaymentIsActive, a forced payment change) on a loan of dPrincipal with carrying
    ''' amount dPVofLoan (principal plus deferred fees). A payment the loan calculates is solved over
    ''' the payments remaining; a given payment stays and the term follows from it. The effective
    ''' rate is the rate at which that payment stream repays the carrying amount. Results go to
    ''' dNewAdjustedPandI, dNewAdjustedInterestRate and dNewAdjustedEIR; a failure sets
    ''' bRateChangeErrorOccurred and, for files, adds the error line.
    ''' </summary>
    Friend Sub psubAdjustRateDueToRateChange(ByVal bisThisAFile As Boolean, ByVal sSpacer As String, ByVal dPrincipal As Double, ByVal dPVofLoan As Double, ByVal dAmortTerm As Double, ByVal dPaymentsRemaining As Double, ByVal dPayment As Double, ByVal bDoWeHaveToCalculateAPayment As Boolean, ByVal dRate As Double, ByVal dEIRRate As Double)
        Dim sPaymentsAYear As String = Trim(samRecord(20))
        If sPaymentsAYear = "" Then sPaymentsAYear = "12"
        bRateChangeErrorOccurred = False
        dNewAdjustedInterestRate = dRate * 100
        dNewAdjustedPandI = dPayment
        dNewAdjustedEIR = dEIRRate * 100
        Dim dTerm As Double = dPaymentsRemaining
        If bDoWeHaveToCalculateAPayment AndAlso Not bChevronPaymentIsActive Then
            dNewAdjustedPandI = modfunFASBCalculatePayment(dPrincipal, dNewAdjustedInterestRate, dTerm, sPaymentsAYear)
        Else
            dTerm = modfunFASBCalculateRemainingTerm(dPrincipal, dNewAdjustedInterestRate, dPayment, sPaymentsAYear, samRecord(21))
        End If
        If dNewAdjustedPandI <= 0 OrElse dTerm <= 0 Then
            bRateChangeErrorOccurred = True
        Else
            Dim dEIR As Double = modfunFASBCalculateRate(dPVofLoan, dTerm, dNewAdjustedPandI, sPaymentsAYear)
            If dEIR < 0 Then
                bRateChangeErrorOccurred = True
            Else
                dNewAdjustedEIR = dEIR
            End If
        End If
        If bRateChangeErrorOccurred Then
            dNewAdjustedInterestRate = dRate * 100
            dNewAdjustedPandI = dPayment
            dNewAdjustedEIR = dEIRRate * 100
            If bisThisAFile Then
                alFASBErrors.Add(sSpacer & "Loan " & samRecord(30) & ": payment " & Format(dPayment, "#,##0.00") & " at " & Format(dRate * 100, "#0.00000") & "% can not repay the balance of " & Format(dPrincipal, "#,##0.00") & ".")
            End If
        End If
    End Sub

    ''' <summary>
    ''' A VALREREL310 master record gives the loan's actual balance on sBalanceDate. When the
    ''' schedule's balance dScheduleBalance is above it, the difference was paid down: it goes into
    ''' the paydown lists for that month (so the month's paydown lookup takes it) and, as a CHANGES
    ''' line (ID, date, paydown in column H), into the prior-month CHANGES of the master file.
    ''' </summary>
    Private Sub psubVALREREL310CreatePaydownRow(ByVal dScheduleBalance As Double, ByVal dActualBalance As Double, ByVal sID As String, ByVal sBalanceDate As String)
        Dim dPaydown As Double = modfunFASBRound(dScheduleBalance - dActualBalance)
        If dPaydown <= 0 Then Exit Sub
        modsubFASBChangesIntoArray("P", sID, sBalanceDate, Format(dPaydown, "#0.00"))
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
    ''' The effective rate after a paydown: the payment stays, so the remaining term follows from
    ''' the reduced principal, and the new rate is the one at which the payments repay the reduced
    ''' carrying amount dPVofLoan. The result (percent) goes to dNewAdjustedEIR; when no rate fits,
    ''' the prior rate is kept and, for files, the error line is added.
    ''' </summary>
    Friend Sub psubAdjustEIRduetoPaydown(ByVal bisThisAFile As Boolean, ByVal sSpacer As String, ByVal dPrincipal As Double, ByVal dPVofLoan As Double, ByVal dAmortTerm As Double, ByVal dPaymentsRemaining As Double, ByVal dPayment As Double, ByVal bDoWeHaveToCalculateAPayment As Boolean, ByVal dRate As Double, ByVal dEIRRate As Double)
        Dim sPaymentsAYear As String = Trim(samRecord(20))
        If sPaymentsAYear = "" Then sPaymentsAYear = "12"
        dNewAdjustedEIR = dEIRRate * 100
        Dim dTerm As Double = modfunFASBCalculateRemainingTerm(dPrincipal, dRate * 100, dPayment, sPaymentsAYear, samRecord(21))
        Dim dEIR As Double = -1
        If dTerm > 0 Then dEIR = modfunFASBCalculateRate(dPVofLoan, dTerm, dPayment, sPaymentsAYear)
        If dEIR >= 0 Then
            dNewAdjustedEIR = dEIR
        ElseIf bisThisAFile Then
            alFASBErrors.Add(sSpacer & "Loan " & samRecord(30) & ": the effective rate could not be recalculated after the paydown; " & Format(dEIRRate * 100, "#0.00000") & " is kept.")
        End If
    End Sub

    ''' <summary>
    ''' Fee amortization of a biweekly loan (26 payments a year, one every 14 days from the first
    ''' paid-to date in samRecord(3)). Each payment period accrues note interest on the principal
    ''' and effective interest (samRecord(16)) on the carrying amount (principal plus deferred
    ''' fees, or less accreted ones) for 14 days over 365 (366 in years divisible by 4); their
    ''' difference is the fee recognized. Periods are summed into the month of their payment, up to
    ''' the calc-thru month; the last payment takes the rest of the principal (a balloon too) and
    ''' the rest of the fee. Pasted input gets one packed record a month; a file's record is left
    ''' in samRecord as of the calc-thru month.
    ''' </summary>
    Private Function modfunFASBUSCLoansBiWeeklyPaymentStream(ByVal bDoWeHaveToCalculateAPayment As Boolean, ByVal bBalloon As Boolean, ByVal sSpacer As String, ByVal sCalcThruDate As String, ByVal bisThisAFile As Boolean, ByVal dDeferredOrAccrued As Double, ByVal dTotalamounttobeamortized As Double, ByVal dTotalDeferredorAccretedFees As Double, ByVal dPayment As Double, ByVal dAmortTerm As Double, ByVal dPaymentsRemaining As Double, ByVal bwasthereanumberinP As Boolean) As ArrayList
        Dim alOut As New ArrayList
        Dim dRate As Double = CDbl(samRecord(1)) / 100
        Dim dEIRRate As Double = CDbl(samRecord(16)) / 100
        Dim dPrincipal As Double = dTotalamounttobeamortized
        Dim dFees As Double = dTotalDeferredorAccretedFees
        If bDoWeHaveToCalculateAPayment Then
            dPayment = modfunFASBRound(modfunFASBCalculatePayment(dPrincipal, dRate * 100, dPaymentsRemaining, "26"))
            samRecord(2) = Format(dPayment, "#,##0.00")
        End If
        Dim dCumulative As Double = 0
        Dim dPVofLoan As Double = dPrincipal + dFees * dDeferredOrAccrued
        Dim dtPay As Date = modGetDate(samRecord(3), True)
        Dim sMonth As String = ChangeDateToMDY(dtPay)
        Dim dMonthAmortization As Double = 0
        Dim dMonthInterest As Double = 0
        Dim dMonthEIRInterest As Double = 0
        Dim dMonthPaid As Double = 0
        Dim dMonthPrincipal As Double = 0
        samRecord(24) = "0.00"
        samRecord(25) = "0.00"
        samRecord(26) = Format(dFees, "#,##0.00")
        samRecord(27) = Format(dPVofLoan, "#,##0.00")
        samRecord(22) = modfunGetAlphaMonthTickYear(sCalcThruDate) & "\0.00\0.00"
        Do While dPaymentsRemaining > 0 AndAlso dPrincipal > 0 AndAlso modDateYYMM(ChangeDateToMDY(dtPay)) <= modDateYYMM(sCalcThruDate)
            Dim dYearDays As Double = 365
            If dtPay.Year Mod 4 = 0 Then dYearDays = 366
            Dim dInterest As Double = modfunFASBRound(dPrincipal * dRate * 14 / dYearDays)
            Dim dEIRInterest As Double = modfunFASBRound(dPVofLoan * dEIRRate * 14 / dYearDays)
            Dim dPrincipalPaid As Double = dPayment - dInterest
            dPaymentsRemaining -= 1
            If dPrincipalPaid > dPrincipal OrElse dPaymentsRemaining <= 0 Then dPrincipalPaid = dPrincipal
            If dPrincipalPaid < 0 Then dPrincipalPaid = 0
            dPrincipal = modfunFASBRound(dPrincipal - dPrincipalPaid)
            Dim dAmortization As Double = Math.Abs(dEIRInterest - dInterest)
            If dAmortization > dFees OrElse dPrincipal = 0 Then dAmortization = dFees
            dFees = modfunFASBRound(dFees - dAmortization)
            dCumulative = modfunFASBRound(dCumulative + dAmortization)
            dPVofLoan = dPrincipal + dFees * dDeferredOrAccrued
            dMonthAmortization += dAmortization
            dMonthInterest += dInterest
            dMonthEIRInterest += dEIRInterest
            dMonthPaid += dInterest + dPrincipalPaid
            dMonthPrincipal += dPrincipalPaid

            Dim dtNext As Date = dtPay.AddDays(14)
            Dim bLast As Boolean = dPaymentsRemaining <= 0 OrElse dPrincipal = 0 OrElse modDateYYMM(ChangeDateToMDY(dtNext)) > modDateYYMM(sCalcThruDate)
            If bLast OrElse dtNext.Month <> dtPay.Month Then
                ' The month of this payment is complete.
                samRecord(19) = Format(dPrincipal, "#,##0.00")
                samRecord(27) = Format(dPVofLoan, "#,##0.00")
                samRecord(24) = Format(dMonthAmortization, "#,##0.00")
                samRecord(25) = Format(dCumulative, "#,##0.00")
                samRecord(26) = Format(dFees, "#,##0.00")
                samRecord(22) = modfunGetAlphaMonthTickYear(ChangeDateToMDY(dtPay)) & "\" & Format(dMonthInterest, "#,##0.00") & "\" & Format(dMonthEIRInterest, "#,##0.00") & "\14365"
                If bisThisAFile = False Then
                    samRecord(2) = Format(dMonthPaid, "#,##0.00")
                    psubDoWeChangeFeeToPrincipal(dTotalamounttobeamortized, dMonthPrincipal)
                    alOut.Add(modPack())
                End If
                dMonthAmortization = 0
                dMonthInterest = 0
                dMonthEIRInterest = 0
                dMonthPaid = 0
                dMonthPrincipal = 0
            End If
            dtPay = dtNext
        Loop
        ' A calc-thru month after the last payment month has nothing to recognize.
        If bisThisAFile AndAlso modDateYYMM(sCalcThruDate) > modDateYYMM(ChangeDateToMDY(dtPay.AddDays(-14))) Then
            samRecord(24) = "0.00"
        End If
        Return alOut
    End Function

    ''' <summary>
    ''' With fees taken instead as principal (bmFASBLoanFeesAreInsteadPrincipal), the fee fields of
    ''' the record show the principal: 24 collected this period, 25 collected to date of
    ''' dTotalAmount, 26 the principal balance (field 19).
    ''' </summary>
    Private Sub psubDoWeChangeFeeToPrincipal(ByVal dTotalAmount As Double, ByVal dPrincipalCollected As Double)
        If Not bmFASBLoanFeesAreInsteadPrincipal Then Exit Sub
        Dim dBalance As Double = CDbl(samRecord(19))
        samRecord(24) = Format(dPrincipalCollected, "#,##0.00")
        samRecord(25) = Format(dTotalAmount - dBalance, "#,##0.00")
        samRecord(26) = Format(dBalance, "#,##0.00")
    End Sub

    Friend Function modfunFASBUSCloansCreateMultipleRecordsForMultipleFees(sCalcThruDate As String, alin As ArrayList) As ArrayList

        If alin.Count < 1 Then Return alin
        ' When the feature is off or the list is empty, the input list is returned unchanged.
        If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = False Then Return alin

        'Create multiple records for fees
        Dim alOut As New ArrayList

        'Create 1-4 records for each loan.
        ' If loan 1 has 3 fees, this routine will create 3 loan 1 records
        ' populated with the fee columns

        For igo = 0 To alin.Count - 1

            modUnpack(alin(igo))                                'put incoming record into samRecord

            'Delete * from 4-7
            Dim sTemp30 As String = samRecord(30).Replace("*", "")
            samRecord(30) = sTemp30

            If smVALREREL10ColumnHeadersPTX(1) <> "" Then
                samRecord(30) &= smdiamond & smVALREREL10ColumnHeadersPTX(1) 'add column header 1 amount
            End If

            Dim saFeeAmounts As String() = Split(samRecord(45), smdiamond)  'fee amounts in col 45
            ' Cleared before the first pack, so none of this loan's records carry the combined fee
            ' list.
            samRecord(45) = "" 'fee amount (sam field #34)

            'Add first existing record for loan 
            alOut.Add(modPack())

            Dim iFee As Integer = 0                             'make multiple records to post each fee.
            Try
                Dim iff As Integer
                ' Graph totals restart for each loan. Any error, such as an unallocated array, is
                ' ignored.
                iff = UBound(imGraphMonthlyAmounts)
                For iFee = 0 To iff
                    imGraphMonthlyAmounts(iFee) = 0
                    imGraphMonthlyAmountsTWO(iFee) = 0
                    imGraphMonthlyAmountsTHREE(iFee) = 0
                Next iFee
            Catch ex As Exception
                'do nothing
            End Try

            ' Fee slots 0 to 2 become fees 2 to 4. A slot whose first two values are both zero
            ' adds no record.
            For iFee = 0 To 2        'start at second premium, (use original one also)
                Dim aFeeFrom As String() = Split(saFeeAmounts(iFee), smsquare)  '10year  .000  (field42)

                If Not (aFeeFrom(0) = 0 And aFeeFrom(1) = 0) Then
                    samRecord(4) = aFeeFrom(0)
                    samRecord(5) = aFeeFrom(1)
                    samRecord(9) = aFeeFrom(2)
                    samRecord(10) = aFeeFrom(3)
                    Select Case iFee
                        Case 0
                            ' The number of diamonds sets which header slot in field 30 is filled:
                            ' two for fee 2, up to four for fee 4.
                            samRecord(30) = sTemp30 & smdiamond & smdiamond
                            If smVALREREL10ColumnHeadersPTX(2) <> "" Then
                                samRecord(30) &= smVALREREL10ColumnHeadersPTX(2) 'add column header 2
                            Else
                                samRecord(30) &= "Fee 2"""
                            End If
                        Case 1
                            samRecord(30) = sTemp30 & smdiamond & smdiamond & smdiamond
                            If smVALREREL10ColumnHeadersPTX(3) <> "" Then
                                samRecord(30) &= smVALREREL10ColumnHeadersPTX(3) 'add column header 3
                            Else
                                samRecord(30) &= "Fee 3"""
                            End If
                        Case 2
                            samRecord(30) = sTemp30 & smdiamond & smdiamond & smdiamond & smdiamond
                            If smVALREREL10ColumnHeadersPTX(4) <> "" Then
                                samRecord(30) &= smVALREREL10ColumnHeadersPTX(4) 'add column header 4
                            Else
                                samRecord(30) &= "Fee 4"""
                            End If
                    End Select

                    'Add records for additional fees
                    alOut.Add(modPack())
                End If

            Next iFee

        Next igo

        'Now call the call to get monthly amounts.
        alin = New ArrayList
        ' Cleared so the payment stream does not send these records back through this split, then
        ' set again afterwards.
        bmVALREREL10CreateMultipleRecordsForMultipleFees = False     'don't loop through this again.
        ' Tells the payment stream that it is receiving the expanded fee records.
        bVALREREL10RecordsAreSamRecords = True
        alOut = modfunFASBLoanPaymentStream(sCalcThruDate, True, alOut, 0)
        bVALREREL10RecordsAreSamRecords = False
        bmVALREREL10CreateMultipleRecordsForMultipleFees = True 'reset

        Return alOut

    End Function

End Module
