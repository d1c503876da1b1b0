' Turns one record's text fields in amCF into amounts, dates, a method number and a term, works
' out a reporting window, and writes period, accumulated and balance amounts plus three counts
' into amCR(1) to amCR(6). modCalculate sets up shared module fields and dates, then runs one or
' two passes that call modCalcIt (or modCalcItPercent) for a window ending at each pass's end
' date. modCalcIt reads the same shared fields, calls ZeroCalcFields to clear its outputs, and
' leaves its results in shared dm fields for modCalculate to read back. A call with iTurn other
' than 1 reuses the dates, M0 and M6 left by an earlier iTurn = 1 call, so that call has to come
' first.
Partial Module moddata
    Friend Sub modCalculate(iTurn As Integer)
        'iTurn is to tell if this is first iteration or reiteration
        'used with if 2 fiscal years are required
        imError = 0
        dmAmount = 0.0#
        moddmCalcAmount = 0.0#
        dmTerm = 0.0#
        moddmTerm = 0.0#
        dmSalvage = 0.0#
        dmAltAccumulated = 0.0#
        ' ReDim without Preserve replaces amCR with a fresh eight-element array of default values,
        ' so early exits below leave every result slot at its default.
        ReDim amCR(7)
        Dim mMosPast As Long = 0
        If iTurn = 1 Then
            Dim mDate1S As String = Nothing, PriorDateS As String = Nothing
            PriorDateS = amCF(1)
            If Not bmodU04CalculateActualDays Then
                ' Replaces characters 3-4 of an MM/DD/YYYY string with "01" to move to the first
                ' of the month, e.g. "06/17/2020" becomes "06/01/2020".
                mDate1S = PriorDateS.Substring(0, 3) + "01" + PriorDateS.Substring(5)
            Else
                mDate1S = PriorDateS
            End If
            mDate1 = modGetDate(mDate1S, True) 'Report Date
            PriorDate = modGetDate(amCF(2), True) 'Input Date Prior
            If Not bmodU04CalculateActualDays Then
                ' Without actual days, mDate2 is one mode-1 unit after the first of the report
                ' month. With actual days it uses mode 3, and the window start then moves back to
                ' the prior date.
                mDate2 = modAddTime(mDate1, 1, 1)
            Else
                mDate2 = modAddTime(mDate1, 1, 3)
                mDate1 = PriorDate
            End If
            mDate3 = Nothing : mDate4 = Nothing
            ' A positive count means the prior date is before the report date. Only then, and only
            ' without actual days, are mDate3 and mDate4 set, which enables the two-pass path.
            mMosPast = modCalcTime(PriorDate, mDate1, 1)
            If mMosPast > 0 And Not bmodU04CalculateActualDays Then
                'here take out a month from Prior Date and assign to mDate4
                PriorDateS = amCF(2)
                mDate1S = PriorDateS.Substring(0, 3) + "01" + PriorDateS.Substring(5)
                mDate4 = modGetDate(mDate1S, True)
                'here is if Prior date is not exactly on last day of month
                'and this makes adjustment so it calcs one (usually) month closer
                'of cases that you take over a month after the count date
                mDate3 = modAddTime(mDate4, -1, 1)
            End If
            M6 = 1
            ' A Date compared with Nothing tests for the default DateTime value, so this means the
            ' block above set mDate3. If M6 comes out zero or below, the two-pass path is dropped
            ' again.
            If mDate3 <> Nothing Then
                M6 = modCalcTime(mDate3, mDate1, 3)
                M6 -= 1
                If M6 <= 0 Then M6 = 1 : mDate3 = Nothing : mDate4 = Nothing
            End If
            ' M0 is where the pass loop starts: 1 gives two passes (M1 = 1 and 2), 2 gives a
            ' single pass.
            If mDate3 = Nothing Then M0 = 2 Else M0 = 1
        End If
        ' Only a ten-character value is parsed. Anything else leaves Acquire at the default Date,
        ' which later Nothing checks detect.
        If Len(amCF(3)) = 10 Then Acquire = modGetDate(amCF(3), True) Else Acquire = Nothing
        Dim iPositive As Decimal = 1.0#
        Try
            dmAmount = CType(amCF(4), Decimal)
            If dmAmount < 0 Then iPositive = -1 : dmAmount *= iPositive
        Catch
            dmAmount = 0.0#
        End Try
        Try
            dmSalvage = CType(amCF(5), Decimal)
            ' Salvage is always used as a positive value and its sign is not restored.
            If dmSalvage < 0 Then dmSalvage *= -1
        Catch
            dmSalvage = 0.0#
        End Try
        Try
            dmMethod6UnitsTakenThisMonth = 0 : dmMethod6UnitsRemaining = 0 : dmMethod6UnitsTotal = 0
            sModDataFakeSam11 = ""
            If bmMorePPQMethodsAreInUse Then
                'Method or method and Sam11
                If InStr(amCF(6), "|") > 0 Then
                    Dim sTemp() As String
                    ' The text before "|" is the method. The trimmed text after it goes to
                    ' sModDataFakeSam11.
                    sTemp = Split(amCF(6), "|", -1, CompareMethod.Text)
                    imMethod = CInt(sTemp(0))
                    If UBound(sTemp) > 0 Then
                        sModDataFakeSam11 = Trim(sTemp(1))
                        Select Case imMethod
                            Case 7
                            Case 8
                            Case 6
                                ' For method 6 the text after "|" is read as "total\taken this
                                ' month". An empty value gets the default "100\0". A total that
                                ' cannot be parsed becomes 100, and remaining starts equal to the
                                ' total.
                                If sModDataFakeSam11 = "" Then
                                    sModDataFakeSam11 = "100\0" 'total units\units taken this month
                                Else
                                    'what i need: total units\units taken this month
                                    'read from sam11 the number of units left to be taken
                                    Try
                                        sTemp = Split(sModDataFakeSam11, "\", -1, CompareMethod.Text)
                                        dmMethod6UnitsTotal = CType(sTemp(0), Decimal)
                                    Catch
                                        dmMethod6UnitsTotal = 100
                                    End Try
                                    dmMethod6UnitsRemaining = dmMethod6UnitsTotal
                                End If
                        End Select
                    End If
                Else
                    imMethod = CInt(amCF(6))
                    Select Case imMethod
                        Case 7
                        Case 8
                        Case 6
                            sModDataFakeSam11 = "100\0"
                    End Select
                End If
            Else
                imMethod = CInt(amCF(6))
            End If
        Catch
            ' Any parse failure while reading the method, including in the split branches, falls
            ' back to method 1.
            imMethod = 1
        End Try
        Try
            dmTerm = CType(amCF(7), Decimal)
        Catch
            dmTerm = 0.0#
        End Try
        If Len(amCF(8)) = 10 Then
            TakePrior = modGetDate(amCF(8), True)
        Else
            TakePrior = Nothing
        End If
        If Len(amCF(9)) = 10 Then
            Review = modGetDate(amCF(9), True)
        Else
            Review = Nothing
        End If
        If Len(amCF(10)) = 10 Then
            AltBegin = modGetDate(amCF(10), True)
        Else
            AltBegin = Nothing
        End If
        Try
            AltAmount = CType(amCF(11), Decimal)
        Catch
            AltAmount = 0.0#
        End Try
        Try
            AltTerm = CType(amCF(12), Decimal)
        Catch
            AltTerm = 0.0#
        End Try
        ' Method 5 returns after parsing, with amCR still at its defaults from the ReDim.
        If imMethod = 5 Then Exit Sub
        If (imMethod = 3 And Review = Nothing) Or (imMethod = 7 And Review = Nothing) Then imError = 10
        If Len(amCF(13)) = 10 Then
            ' Any ten-character value in amCF(13) is error 11 unless bmVALREREL15EarlyWriteOffTerm
            ' is set.
            If Not bmVALREREL15EarlyWriteOffTerm Then imError = 11
        End If
        If imError > 0 Then Exit Sub 'FSA date error
        ' For method 7, any of the four dates that falls on the 31st is rebuilt as the 30th of the
        ' same month, e.g. 03/31/2021 becomes 03/30/2021.
        If imMethod = 7 Then
            If Acquire <> Nothing Then
                If Acquire.Day = 31 Then Acquire = modGetDate(Format(Acquire.Month, "0#") + "/30/" + Format(Acquire.Year, "000#"), True)
            End If
            If TakePrior <> Nothing Then
                If TakePrior.Day = 31 Then TakePrior = modGetDate(Format(TakePrior.Month, "0#") + "/30/" + Format(TakePrior.Year, "000#"), True)
            End If
            If Review <> Nothing Then
                If Review.Day = 31 Then Review = modGetDate(Format(Review.Month, "0#") + "/30/" + Format(Review.Year, "000#"), True)
            End If
            If AltBegin <> Nothing Then
                If AltBegin.Day = 31 Then AltBegin = modGetDate(Format(AltBegin.Month, "0#") + "/30/" + Format(AltBegin.Year, "000#"), True)
            End If
        End If
        If imMethod = 4 Then
            ' In a single-line If both colon statements depend on the condition, so a zero amount
            ' leaves dmAccumulated and amCR(2) untouched. The sign from iPositive is not reapplied
            ' here.
            If dmAmount <> 0 Then dmAccumulated = dmAmount * -1 : amCR(2) = dmAccumulated
            Exit Sub
        End If
        ' An alternate begin date replaces Acquire as the start. With a positive AltAmount, the
        ' part already taken is recorded, e.g. amount 1200 and AltAmount 800 give dmAltAccumulated
        ' 400, and the alternate term replaces the term.
        If AltBegin <> Nothing Then
            Acquire = AltBegin
            If AltAmount > 0 Then
                dmAltAccumulated = dmAmount - AltAmount
                dmTerm = AltTerm
            End If
        End If
        If imMethod = 3 Or imMethod = 7 Then
            ' For methods 3 and 7 the term is recomputed as the mode-3 count from Acquire to
            ' Review, plus one when both actual-days flags are set.
            mMosPast = modCalcTime(Acquire, Review, 3)
            dmTerm = mMosPast
            If bmodU04CalculateActualDays Then
                If bmodU04IncludeThruDate Then dmTerm += 1
            End If
        End If
        Dim sTemp2() As String, sTemp3() As String, i As Integer
        Select Case smAPPU
            Case "ACR" 'Yearly Funds being allocated in advance
                ' Sizes ACRfundings to indexes 0..term, or 0..1 when the term is zero.
                If dmTerm = 0 Then ReDim ACRfundings(1) Else ReDim ACRfundings(CType(dmTerm, Integer))
                Try
                    If samRecord(10) <> "" Then
                        ' Values after the first "Notes" in samRecord(10) are split on "\" into
                        ' slots from index 0. An entry that is not numeric, or that lands past the
                        ' last slot, resets the array to a single zero slot.
                        sTemp2 = Split(samRecord(10), "Notes", -1, CompareMethod.Text)
                        If UBound(sTemp2) > 0 Then
                            sTemp3 = Split(sTemp2(1), "\", -1, CompareMethod.Text)
                            For i = 0 To UBound(sTemp3)
                                Try
                                    ACRfundings(i) = CType(sTemp3(i), Decimal)
                                Catch
                                    ReDim ACRfundings(0)
                                End Try
                            Next i
                        End If
                    End If
                Catch
                    ReDim ACRfundings(0)
                End Try
        End Select
        'Amount to be calculated
        M3 = 1
        If M0 = 1 Then M3 = 3
        ' M8 keeps the first pass's accumulated amount. M4 keeps the earlier of two modCalcIt
        ' results within one pass.
        M8 = 0.0#
        M4 = 0.0#

        ' Pass 1 ends at mDate4 (methods 3 and 7 go from mDate3 to mDate4). Pass 2 ends at mDate2
        ' (methods 3 and 7 go from mDate1 to mDate2).
        For M1 As Decimal = M0 To 2 Step 1
            Select Case imMethod
                Case 1, 2
                    Select Case M1
                        Case 1
                            modCalcIt(Acquire, mDate4)
                        Case 2
                            modCalcIt(Acquire, mDate2)
                    End Select
                ' modCalcIt zeroes its outputs on entry, so the first result must be copied to M4
                ' before the second call. The difference between the two accumulated amounts is
                ' the period amount.
                Case 3, 7
                    Select Case M1
                        Case 1
                            modCalcIt(Acquire, mDate3)
                            M4 = dmAccumulated
                            modCalcIt(Acquire, mDate4)
                            dmThisPeriod = dmAccumulated - M4
                        Case 2
                            modCalcIt(Acquire, mDate1)
                            M4 = dmAccumulated
                            modCalcIt(Acquire, mDate2)
                            dmThisPeriod = dmAccumulated - M4
                    End Select
                ' Methods 6, 8 and 9 use modCalcItPercent with the same end dates that methods 1
                ' and 2 use.
                Case 6
                    Select Case M1
                        Case 1
                            modCalcItPercent(Acquire, mDate4)
                        Case 2
                            modCalcItPercent(Acquire, mDate2)
                    End Select
                Case 8, 9
                    Select Case M1
                        Case 1
                            modCalcItPercent(Acquire, mDate4)
                        Case 2
                            modCalcItPercent(Acquire, mDate2)
                    End Select
            End Select

            If TakePrior <> Nothing Then
                Dim iTime As Long
                ' Without the take-prior thru-date flag, a zero count from the window date to
                ' TakePrior makes the period amount the whole accumulated amount less the
                ' alternate part. A positive count resets the results to an untouched full balance
                ' and term, or to the alternate amount and term. A negative count changes nothing.
                If Not bmActualDaysHasTakePriorThruDate Then
                    If M1 = 2 Then
                        iTime = modCalcTime(mDate1, TakePrior, 1)
                    Else
                        iTime = modCalcTime(mDate2, TakePrior, 1)
                    End If
                    If iTime = 0 Then
                        dmThisPeriod = dmAccumulated - dmAltAccumulated
                    ElseIf iTime > 0 Then
                        ZeroCalcFields()
                        dmBalance = dmAmount
                        dmMosToGo = dmTerm
                        If AltAmount > 0 Then dmBalance = AltAmount : dmMosToGo = AltTerm : dmAccumulated = dmAmount - AltAmount
                    End If
                Else
                    ' With the flag, only pass 2 acts. TakePrior on or after mDate2 resets to the
                    ' full balance. Otherwise, TakePrior on or after mDate1 makes the whole
                    ' accumulated amount, less the alternate part, fall in this period.
                    If M1 = 2 Then
                        iTime = modCalcTime(mDate2, TakePrior, 3)
                        If iTime >= 0 Then
                            ZeroCalcFields()
                            dmBalance = dmAmount
                            dmMosToGo = dmTerm
                            If AltAmount > 0 Then dmBalance = AltAmount : dmMosToGo = AltTerm : dmAccumulated = dmAmount - AltAmount
                        Else
                            iTime = modCalcTime(mDate1, TakePrior, 3)
                            If iTime >= 0 Then
                                dmThisPeriod = dmAccumulated - dmAltAccumulated
                            End If
                        End If
                    Else
                        iTime = modCalcTime(mDate2, TakePrior, 1)
                    End If
                End If
            End If
            If M1 = 1 Then M8 = dmAccumulated
        Next M1

        ' In two-pass mode the period amount is the growth between the passes, e.g. 300 after pass
        ' 1 and 500 after pass 2 give 200.
        If M0 = 1 Then dmThisPeriod = dmAccumulated - M8

        'If adjust year fall at a different month than accquired month then count month within same year
        If imMethod = 3 Or imMethod = 7 Then
            Dim M7 As Long, M9 As Date, M10 As Long, M11 As Integer
            ' M10 is the mode-1 count from Acquire to a point M7 mode-3 units after it, plus one.
            ' The counts are then set against it: with M10 = 12 and 15 taken, past is 3, to go is
            ' 0 and taken becomes 12.
            M7 = modCalcTime(Acquire, Review, 3) - 1
            M11 = M7 : M9 = modAddTime(Acquire, M11, 3)
            M10 = modCalcTime(Acquire, M9, 1) + 1
            If M10 > 0 Then
                dmMosTaken = modCalcTime(Acquire, mDate1, 1) + 1
                If dmMosTaken >= M10 Then
                    dmMosPast = dmMosTaken - M10
                    dmMosToGo = 0.0#
                    dmMosTaken = M10
                Else
                    dmMosPast = 0.0#
                    dmMosToGo = M10 - dmMosTaken
                    ' A start after the report date shows the whole span still to go.
                    If dmMosTaken <= 0 Then dmMosToGo = M10 : dmMosTaken = 0.0#
                End If
            End If
        End If
        Dim NoDepDate As String
        NoDepDate = ""
        If bmVALREREL15EarlyWriteOffTerm Then
            Try
                ' Any failure reading samRecord(21) leaves NoDepDate empty, which skips the
                ' write-off step below.
                NoDepDate = samRecord(21)
            Catch
                NoDepDate = ""
            End Try
        End If

        ' The sign is restored only on the three amounts. The counts stay unsigned, and months
        ' past is capped at 999.
        amCR(1) = dmThisPeriod * iPositive
        amCR(2) = dmAccumulated * iPositive
        amCR(3) = dmBalance * iPositive
        amCR(4) = dmMosTaken
        amCR(5) = dmMosToGo
        If dmMosPast > 999 Then dmMosPast = 999
        amCR(6) = dmMosPast
        moddmTerm = dmTerm
        ' Once the report month reaches the NoDepDate month, the remaining balance moves into
        ' accumulated and the balance becomes zero. It counts in the period amount only in that
        ' month itself and zeroes it in later months. Months taken becomes the term text from
        ' amCF(7).
        If NoDepDate <> "" AndAlso dmBalance > 0 AndAlso modDateYYMM(amCF(1)) >= modDateYYMM(NoDepDate) Then
            If modDateYYMM(amCF(1)) > modDateYYMM(NoDepDate) Then
                amCR(1) = 0
            Else
                amCR(1) += amCR(3)
            End If
            amCR(2) += amCR(3)
            amCR(3) = 0
            amCR(4) = CType(amCF(7), Decimal)
            amCR(5) = 0
            amCR(6) = 0
        End If
    End Sub
    ''' <summary>
    ''' The amount spread is the amount less salvage and less any alternate part already taken. The
    ''' count passes imMethod as the third argument of modCalcTime.
    ''' </summary>
    Private Sub modCalcIt(FromDate As Date, ToDate As Date)

        Dim dmCalcAmount As Decimal = dmAmount - (dmSalvage + dmAltAccumulated)

        moddmCalcAmount = dmCalcAmount

        Dim zMo As Decimal = 0.0#
        Dim lastinc As Decimal = 0.0#
        Dim roundone As Decimal = 0.0#

        ZeroCalcFields()
        Dim iMosTaken = modCalcTime(FromDate, ToDate, imMethod)

        ' With nothing to count, nothing to spread, or no term, only the alternate part counts as
        ' accumulated. If the whole balance is salvage, e.g. amount 1000 and salvage 1000, nothing
        ' is left to go.
        If iMosTaken < 1 Or dmCalcAmount <= 0 Or dmTerm <= 0 Then
            dmAccumulated = dmAltAccumulated
            dmBalance = dmCalcAmount + dmSalvage
            dmMosToGo = dmTerm
            If dmSalvage > 0 Then
                If dmBalance = dmSalvage Then dmMosToGo = 0 : Exit Sub
            End If
            Exit Sub
        End If

        '??? hmm number of months this fiscal year this case is taken
        dmMosTaken = iMosTaken  'used in calcs below

        'if didnt receive benefit why display it????
        If dmMosTaken > 0 And dmMosTaken <= dmTerm Then

            Select Case imMethod
                Case 1, 3

                    ' Format rounds the per-unit amount to cents and the string converts back to
                    ' Decimal, e.g. 1000 / 3 gives 333.33.
                    zMo = Format((dmCalcAmount / dmTerm), "###0.00")

                    If smUSCchoice = "20" AndAlso imMethod = 3 AndAlso zMo = 0 Then
                        zMo = 0.01 'if contract too short
                    End If

                    Do While dmCalcAmount > 0
                        lastinc = zMo * dmTerm
                        lastinc = dmCalcAmount - lastinc
                        If imMethod = 3 Then
                            lastinc = 0.0#
                        ElseIf bmTakeOddAmountAtEnd Then
                            lastinc = 0.0#
                        End If
                        If lastinc + zMo >= 0 Then
                            Exit Do
                        ElseIf CType(zMo, Double) = 0.01 Then
                            Exit Do
                        Else
                            zMo -= 0.01D
                        End If
                    Loop
                    ' The remainder is charged in the first unit. With 1000 over 3, unit 1 is
                    ' 333.34 and unit 2 gives accumulated 666.67 and period 333.33, because
                    ' lastinc is subtracted when more than one unit is taken.
                    dmAccumulated = (zMo * dmMosTaken) + lastinc
                    dmThisPeriod = dmAccumulated - (zMo * (dmMosTaken - 1))
                    'added test before subtracting lastinc
                    If dmMosTaken <> 1 Then dmThisPeriod -= lastinc
                    lastinc = 0.0#

                Case 7

                    '2010 segmented line w/ prior date and take prior date
                    'bulk of this section is to splitting calculation if
                    'prior date is in a different fiscal year to new fiscal year
                    dmAccumulated = 0.0#
                    dmThisPeriod = 0.0#
                    ' The start is amCF(10) when it is not blank, otherwise amCF(3). The count
                    ' runs from there to the review date in amCF(9).
                    Dim sCaseAcquireDate As String = amCF(3)
                    If Trim(amCF(10)) <> "" Then sCaseAcquireDate = amCF(10)
                    Dim iTheBeginningAndPriorDateAreTheSameYear As Long = modCalcTime(modGetDate(sCaseAcquireDate, True), modGetDate(amCF(9), True), 1)


                    If iTheBeginningAndPriorDateAreTheSameYear > 0 Then

                        'here for example transition year = 1997
                        'see if priorfiscalyear to transitionfiscalyear first
                        'then determine number of months 
                        iTheBeginningAndPriorDateAreTheSameYear -= 1
                        ' The first part is 31 less the start day, at least 1. The last part is
                        ' the review day less 1, at most 29. Full units count 30 each. For
                        ' example, start day 10, review day 16 and count 3 give 21 + 15 + 2 * 30 =
                        ' 96.
                        Dim iNumberOfMonthsUsedInFirstTransitionYear As Integer = Date.DaysInMonth(FromDate.Year, FromDate.Month) + 1
                        iNumberOfMonthsUsedInFirstTransitionYear = 31
                        iNumberOfMonthsUsedInFirstTransitionYear -= CType(sCaseAcquireDate.Substring(3, 2), Integer)
                        If iNumberOfMonthsUsedInFirstTransitionYear <= 0 Then iNumberOfMonthsUsedInFirstTransitionYear = 1


                        Dim iNumberOfMonthsUsedInPriorYear As Integer = CType(amCF(9).Substring(3, 2), Integer)
                        iNumberOfMonthsUsedInPriorYear -= 1
                        If iNumberOfMonthsUsedInPriorYear > 29 Then iNumberOfMonthsUsedInPriorYear = 29
                        Dim iNumberOfMonthsTotal As Integer = iNumberOfMonthsUsedInFirstTransitionYear + iNumberOfMonthsUsedInPriorYear + (CType(iTheBeginningAndPriorDateAreTheSameYear, Integer) * 30)


                        If iNumberOfMonthsTotal > 0 Then zMo = Format((dmCalcAmount / iNumberOfMonthsTotal), "#,##0.00") Else zMo = 0.0#
                        Dim dmThisPeriod1 As Decimal = iNumberOfMonthsUsedInFirstTransitionYear * zMo
                        Dim dmThisPeriod2 As Decimal = iNumberOfMonthsUsedInPriorYear * zMo
                        Dim dmThisPeriod3 As Decimal = 30 * zMo


                        roundone = 0.0#
                        roundone = dmCalcAmount - (zMo * iNumberOfMonthsTotal)

                        ' With a base of 960 the parts are 210 and 150, and each of the 2 full
                        ' units gets 600 / 2 = 300.
                        dmThisPeriod1 = Format(((dmCalcAmount * iNumberOfMonthsUsedInFirstTransitionYear) / iNumberOfMonthsTotal), "#,##0.00")
                        If iNumberOfMonthsUsedInPriorYear Then
                            dmThisPeriod2 = Format(((dmCalcAmount * iNumberOfMonthsUsedInPriorYear) / iNumberOfMonthsTotal), "#,##0.00")
                        End If
                        Dim dmPartial As Decimal = dmCalcAmount - (dmThisPeriod1 + dmThisPeriod2)
                        If iTheBeginningAndPriorDateAreTheSameYear > 0 Then
                            dmThisPeriod3 = Format((dmPartial / iTheBeginningAndPriorDateAreTheSameYear), "#,##0.00")
                        End If
                        roundone = dmCalcAmount - (dmThisPeriod1 + dmThisPeriod2 + (iTheBeginningAndPriorDateAreTheSameYear * dmThisPeriod3))
                        '.01 should have always been in there, apparently bad data once brought this out
                        Dim incret As Decimal = 1.0#
                        If roundone < 0 Then
                            incret = -1.0#
                            roundone *= incret
                        End If
                        ' Leftover cents are spread one cent per full unit while they are at least
                        ' the number of full units. The remaining cents go to the first part when
                        ' the review day is "01", otherwise to the last part.
                        If roundone <> 0 Then
                            If iTheBeginningAndPriorDateAreTheSameYear > 0 Then
                                If incret = 1 Then
                                    If roundone * 100 < iTheBeginningAndPriorDateAreTheSameYear Then
                                    Else
                                        Do While (roundone * 100) >= iTheBeginningAndPriorDateAreTheSameYear
                                            dmThisPeriod3 += 0.01D
                                            roundone -= iTheBeginningAndPriorDateAreTheSameYear * 0.01D
                                        Loop
                                    End If
                                Else
                                    Do While roundone > 0
                                        If (roundone * 100) - iTheBeginningAndPriorDateAreTheSameYear < 0 Then Exit Do
                                        dmThisPeriod3 -= 0.01D
                                        roundone -= iTheBeginningAndPriorDateAreTheSameYear * 0.01D
                                        If roundone <= 0 Then Exit Do
                                    Loop
                                End If
                            End If
                        End If
                        If roundone <> 0 Then roundone *= incret

                        If roundone > 0 Then
                            If amCF(9).Substring(3, 2) = "01" Then
                                dmThisPeriod1 += roundone
                            Else
                                dmThisPeriod2 += roundone
                            End If
                        ElseIf roundone < 0 Then
                            roundone *= -1
                            If amCF(9).Substring(3, 2) = "01" Then
                                If roundone < dmThisPeriod1 Then dmThisPeriod1 -= roundone
                            Else
                                dmThisPeriod2 -= roundone
                            End If
                        End If

                        ' The period amount is one full unit. Accumulated is the first part plus
                        ' one full unit for each count past the first between FromDate and ToDate.
                        dmThisPeriod = dmThisPeriod3
                        dmAccumulated = dmThisPeriod1

                        iTheBeginningAndPriorDateAreTheSameYear = modCalcTime(FromDate, ToDate, 1)
                        iTheBeginningAndPriorDateAreTheSameYear -= 1
                        dmAccumulated += CType(Format((dmThisPeriod3 * iTheBeginningAndPriorDateAreTheSameYear), "#,##0.00"), Decimal)

                    End If

                Case 2

                    ' Sum-of-digits spread: with term 3 and base 600 the divisor is 6, so the
                    ' units take 300, 200, then 100, each capped at what remains. After 2 units
                    ' accumulated is 500 and the period is 200.
                    lastinc = (dmTerm * (dmTerm + 1)) / 2
                    zMo = (dmTerm + 1) - dmMosTaken
                    For M1 As Decimal = dmTerm To zMo Step -1
                        dmThisPeriod = dmCalcAmount - dmAccumulated
                        roundone = Format(((M1 * dmCalcAmount) / lastinc), "###0.00")
                        If roundone < dmThisPeriod Then
                            dmThisPeriod = roundone
                        End If
                        dmAccumulated += dmThisPeriod
                    Next M1


            End Select

            ' In the last unit of the term, the rounding difference goes into the period so that
            ' accumulated equals the base exactly.
            If dmTerm = dmMosTaken Then
                dmThisPeriod += (dmCalcAmount - dmAccumulated)
                dmAccumulated = dmCalcAmount
            End If
        End If
        ' Past the term, or over the amount, the extra counts become months past, taken is capped
        ' at the term, nothing is charged this period, and the base is fully accumulated.
        If dmMosTaken > dmTerm Or dmAccumulated > dmAmount Then
            dmMosPast = dmMosTaken - dmTerm
            dmMosTaken = dmTerm
            dmThisPeriod = 0.0#
            dmAccumulated = dmCalcAmount
        End If

        'this takes into the account, contracts that have taken future payments
        'it includes in the accumulation, but it excludes those future payments
        'from an additional calculation charging another monthly payment in a different fiscal year
        dmAccumulated += dmAltAccumulated


        ' Accumulated now includes the alternate part, so a fully taken amount leaves salvage as
        ' the balance, e.g. 1000 with salvage 100 leaves 100.
        dmBalance = dmAmount - dmAccumulated
        ' At or past the term, months to go stays at the zero set by ZeroCalcFields.
        If dmMosTaken < dmTerm Then dmMosToGo = dmTerm - dmMosTaken
        dmTotalACRFunding = 0.0#
        ' For "ACR", slot 0 is always subtracted. Slots 1 up to months taken are subtracted and
        ' summed into dmTotalACRFunding, which leaves slot 0 out. An exception stops the
        ' adjustment at whatever point it reached.
        If smAPPU = "ACR" Then
            Try
                dmAccumulated -= ACRfundings(0)
                If dmMosTaken > 0 Then
                    For i As Integer = 1 To UBound(ACRfundings)
                        Dim dmTempACRInfusement As Decimal = ACRfundings(i)
                        If i > dmMosTaken Then Exit For
                        dmAccumulated -= ACRfundings(i)
                        dmTotalACRFunding += ACRfundings(i)
                    Next i
                End If
            Catch

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Clears the six outputs that modCalcIt and modCalculate share, so results from an earlier
    ''' pass or call do not carry into the next calculation.
    ''' </summary>
    Private Sub ZeroCalcFields()
        dmThisPeriod = 0.0#
        dmAccumulated = 0.0#
        dmBalance = 0.0#
        dmMosTaken = 0.0#
        dmMosToGo = 0.0#
        dmMosPast = 0.0#
    End Sub

End Module
