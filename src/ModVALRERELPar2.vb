Option Strict Off
Option Explicit On
''' <summary>
''' Par2: the par schedule of the 574 issue-costs screens (FormVALREREL71IssueCostsCalculatorVALREREL574,
''' FormVALREREL72IssueCostsVALREREL574, ModFASBConvertibleCostBasis when bmVALRERELPar2 is set, and
''' the ModReporting sections of those records). The schedule runs month by month from the begin date
''' (samRecord(3)) to maturity (samRecord(22)) or the early payoff date, with the "P" paydowns and "R"
''' rate changes of the record held in ModFASB.alFASBUSCPar2PaydownNumbers/Amounts and
''' alFASBUSCPar2RateChangeNumbers/Rates (key samRecord(70) + smdot + YYYYMM, entry description +
''' smdot + MM/DD/YYYY + smdot + value), and the premium, discount or cost (carrying samRecord(29)
''' against par samRecord(2)) recognized by the effective interest method on book value, or straight
''' line.
''' </summary>
Module ModVALRERELPar2

    ' "T" in the parameter file Y-UseStraightLine.txt: straight line for ALL C and N records.
    Friend bmUseStraightLineForAll As Boolean = False
    ' The effective rate on book value (carrying amount) in force at the end of the last schedule
    ' built; re-solved after every paydown and rate change.
    Friend dPar2EIRonBV2 As Double = 0

    ''' <summary>
    ''' Stores one "P" (paydown), "R" (rate change) or "A" (accrued interest adjustment: the interim
    ''' interest paid with a paydown) import row of the debt record now in samRecord into the Par2
    ''' CHANGES lists. Columns: A code, B description, C amount (paydown, new rate or interest paid),
    ''' D begin date, E action date; the change is dated by the action date or, if blank, the begin
    ''' date. A change later than the amortize-through month sThruYYMM (YYYYMM, blank for none) is
    ''' not stored. Returns "" or the error lines, each ending in smFeed.
    ''' </summary>
    Friend Function pfunSetPandRValues(ByVal sRow As String, ByVal sRowNumber As String, ByVal sThruYYMM As String) As String
        Dim sMsg As String = ""
        Dim saPart() As String = Split(sRow, cmChar, -1, CompareMethod.Text)
        Dim sRowText As String = "Row " & sRowNumber & ": "
        If UBound(saPart) < 3 Then
            Return sRowText & "Columns A to D are required." & smFeed
        End If
        If alFASBUSCPar2PaydownNumbers Is Nothing Then alFASBUSCPar2PaydownNumbers = New ArrayList
        If alFASBUSCPar2PaydownAmounts Is Nothing Then alFASBUSCPar2PaydownAmounts = New ArrayList
        If alFASBUSCPar2RateChangeNumbers Is Nothing Then alFASBUSCPar2RateChangeNumbers = New ArrayList
        If alFASBUSCPar2RateChangeRates Is Nothing Then alFASBUSCPar2RateChangeRates = New ArrayList

        Dim sCode As String = UCase(Trim(saPart(0)))
        ' The description is the entry's label; smdot would break the entry into parts.
        Dim sLabel As String = Trim(saPart(1)).Replace(smdot, " ")

        Dim sDateIn As String = ""
        If UBound(saPart) > 3 Then sDateIn = Trim(saPart(4))
        If sDateIn = "" Then sDateIn = Trim(saPart(3))
        If sDateIn = "" Then
            Return sRowText & "Column E Action Date or Column D Begin Date must contain a date." & smFeed
        End If
        Dim sDate As String = ModDataTestImportDate(sDateIn)
        If imError <> 0 Then
            imError = 0
            Return sRowText & "Invalid Column E Action Date or Column D Begin Date: " & sDateIn & smFeed
        End If
        If modDateYYYY(sDate) < modDateYYYY(samRecord(3)) Then
            Return sRowText & "Date " & ShowAnyDate(sDate) & " can not be earlier than " & sDebt & " Begin Date " & ShowAnyDate(samRecord(3)) & smFeed
        End If
        If Trim(samRecord(22)) <> "" AndAlso modDateYYYY(sDate) >= modDateYYYY(samRecord(22)) Then
            Return sRowText & "Date " & ShowAnyDate(sDate) & " must be earlier than Maturity Date " & ShowAnyDate(samRecord(22)) & smFeed
        End If
        If Trim(sThruYYMM) <> "" AndAlso modDateYYMM(sDate) > Trim(sThruYYMM) Then
            Return ""
        End If

        Dim dAmount As Double
        Try
            dAmount = CDbl(Trim(saPart(2)).Replace("%", ""))
        Catch
            Return sRowText & "Invalid Column C amount: " & saPart(2) & smFeed
        End Try

        Dim sKey As String = pfunPar2Key(sDate)
        Select Case sCode
            Case "P"
                If sLabel = "" Then sLabel = "Paydown"
                If dAmount <= 0 OrElse dAmount > CDbl(samRecord(2)) Then
                    sMsg &= sRowText & "Paydown " & saPart(2) & " must be above zero and not above " & sDebt & " " & samRecord(2) & smFeed
                ElseIf alFASBUSCPar2PaydownNumbers.IndexOf(sKey) >= 0 Then
                    sMsg &= sRowText & "Only one paydown a month is allowed: " & ShowAnyDate(sDate) & smFeed
                Else
                    alFASBUSCPar2PaydownNumbers.Add(sKey)
                    alFASBUSCPar2PaydownAmounts.Add(sLabel & smdot & sDate & smdot & Format(dAmount, "#0.00"))
                End If
            Case "R"
                If sLabel = "" Then sLabel = "Rate"
                If dAmount < 0 OrElse dAmount >= 100 Then
                    sMsg &= sRowText & "Invalid Column C new rate: " & saPart(2) & smFeed
                ElseIf alFASBUSCPar2RateChangeNumbers.IndexOf(sKey) >= 0 Then
                    sMsg &= sRowText & "Only one rate change a month is allowed: " & ShowAnyDate(sDate) & smFeed
                Else
                    alFASBUSCPar2RateChangeNumbers.Add(sKey)
                    alFASBUSCPar2RateChangeRates.Add(sLabel & smdot & sDate & smdot & Format(dAmount, "#0.00000"))
                End If
            Case "A"
                ' The interim interest payment goes with the paydown of its month as part 3 of that
                ' paydown's entry.
                Dim iPaydown As Integer = alFASBUSCPar2PaydownNumbers.IndexOf(sKey)
                If iPaydown < 0 Then
                    sMsg &= sRowText & "An ""A"" accrued interest adjustment needs a ""P"" paydown in the same month: " & ShowAnyDate(sDate) & smFeed
                ElseIf dAmount < 0 Then
                    sMsg &= sRowText & "Accrued interest adjustment " & saPart(2) & " can not be negative" & smFeed
                ElseIf UBound(Split(CStr(alFASBUSCPar2PaydownAmounts(iPaydown)), smdot, -1, CompareMethod.Text)) > 2 Then
                    sMsg &= sRowText & "Only one accrued interest adjustment a month is allowed: " & ShowAnyDate(sDate) & smFeed
                Else
                    alFASBUSCPar2PaydownAmounts(iPaydown) = CStr(alFASBUSCPar2PaydownAmounts(iPaydown)) & smdot & Format(dAmount, "#0.00")
                End If
            Case Else
                sMsg &= sRowText & "Column A code " & sCode & " is not P, R or A" & smFeed
        End Select
        Return sMsg
    End Function

    ''' <summary>
    ''' The short description shown after a record's code and "|" in the reports: "Cost" for a C
    ''' record, otherwise by the premium/discount type in samRecord(6): "Premium", "Discount", "PD"
    ''' (a debt record with a premium or discount) or "Cost" ("Z", the type of C records).
    ''' </summary>
    Friend Function pfunGetPremiumDiscountDescription(ByVal sCode As String, ByVal sType As String) As String
        If UCase(Trim(sCode)) = "C" Then Return "Cost"
        Select Case UCase(Trim(sType))
            Case "P"
                Return "Premium"
            Case "D"
                Return "Discount"
            Case "PD"
                Return "PD"
            Case "Z"
                Return "Cost"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' One legend line, ending in smFeed, for each column A code letter in sCodes, in that order.
    ''' </summary>
    Friend Function pfunGetCPRcodeDescriptions(ByVal sCodes As String) As String
        Dim sLines As String = ""
        For Each cCode As Char In UCase(sCodes)
            Select Case cCode
                Case "D"c
                    sLines &= "D = " & sDebt & " record" & smFeed
                Case "C"c
                    sLines &= "C = Cost, expense, estimated or adjustment to estimated record" & smFeed
                Case "N"c
                    sLines &= "N = Net Present Value premium or discount record" & smFeed
                Case "P"c
                    sLines &= "P = Paydown reduction to " & sDebt & smFeed
                Case "R"c
                    sLines &= "R = Rate change" & smFeed
                Case "A"c
                    sLines &= "A = Accrued interest adjustment (interim interest paid with a paydown)" & smFeed
                Case "V"c
                    ' The code does not say what V stands for; plainest reading: the straight-line forms (column A code + S).
                    sLines &= "CS, NS, DS = C, N, D amortized Straight Line" & smFeed
            End Select
        Next
        Return sLines
    End Function

    ''' <summary>
    ''' The Par2 schedule of the record in samRecord: one cmChar-delimited row per month, fields
    ''' 0 month-end date (MM/DD/YYYY), 1 column B (C plus D when samRecord(6) is "P" or for a D
    ''' record, else C minus D), 2 column C coupon interest on par, 3 column D premium, discount or
    ''' cost recognized, 4 column E effective interest on book value, 5 column F par outstanding,
    ''' 6 unamortized balance, 7 book value, 8 days, 9 year, 10 coupon interest to date, 11 year
    ''' days, 12 maturity date, 13 interest paid this month, 14 paydown detail, 15 recognition rate on
    ''' par, 16 rate-change detail, 17 recognition to date, 18 column B to date, 19 the interest
    ''' detail of a D record, 20 coupon rate, 21 effective rate on book value. The detail fields are
    ''' "\"-delimited: paydown 0 description, 1 date, 2 reduction, 3 new par, 4 accelerated
    ''' recognition, 5 new par, 6 as-of date, 7 par before, 8 unamortized before, 9 pro-rating note,
    ''' 10 interim interest paid, 11 and 12 "0.00", 13 interim interest, 14 "0.00"; rate change
    ''' 0 date and description, 1 new rate, 2 new effective rate, 3 MM/DD/YYYY date. D-record detail
    ''' is smdot-delimited: 0 accrued interest at the start of the month, 1 month number, 2 and 3
    ''' interest earned, 4 par paid down, 5 accrued interest carried to next month, 6 interest paid,
    ''' 7 payment date. A change whose description holds "@EOM" takes effect at the month end,
    ''' others on their day, with the month's interest pro-rated. A paydown leaves the unamortized
    ''' balance in place (no additional recognition, the documented default) and the effective rate
    ''' is solved again on the new book value; so is it after a rate change. The schedule stops
    ''' after the month of sCalcMonth (blank: to the end), and at sEarly when that is before
    ''' maturity, where the par is repaid and the balance left is recognized. bBumpYield solves the
    ''' starting effective rate from the carrying amount instead of taking samRecord(16).
    ''' samRecord 16, 26 and 42 are left at the last row's rate, unamortized balance and par. A rate
    ''' that can not be solved adds to smRecalculatingCostBasisEIRerrormessage and ends the list.
    ''' </summary>
    Friend Function modfunVALRERELPar2(ByVal bBumpYield As Boolean, ByVal sCalcMonth As String, ByVal sEarly As String) As ArrayList
        Dim alOutput As New ArrayList
        smVALREREL72BondWasPaidOffDate = ""
        Try
            Dim dPar As Double = CDbl(samRecord(2))
            Dim dCarry As Double = dPar
            If Trim(samRecord(29)) <> "" Then dCarry = CDbl(samRecord(29))
            Dim dRate As Double = 0
            If Trim(samRecord(1)) <> "" Then dRate = CDbl(samRecord(1))
            Dim iBasis As Integer = pfunBasis(samRecord(21))
            Dim dtBegin As Date = modGetDate(samRecord(3), True)
            Dim dtMaturity As Date = modGetDate(samRecord(22), True)
            Dim bPremium As Boolean = (dCarry > dPar)
            Dim dUnamortized As Double = modfunFASBRound(Math.Abs(dCarry - dPar))
            Dim bDebtRecord As Boolean = (samRecord(64) = "D")
            ' B adds D to C for a premium type or a D record, as the 574 screen recomputes it.
            Dim bAddColumnD As Boolean = (samRecord(6) = "P" OrElse bDebtRecord)
            Dim bStraightLine As Boolean = (samRecord(55) = "SL") OrElse bmVALREREL72DoingStraightLine _
                OrElse (bmUseStraightLineForAll AndAlso Not bDebtRecord)

            ' An early payoff before maturity ends the schedule on that date.
            Dim dtEnd As Date = dtMaturity
            Dim bEarly As Boolean = False
            If Trim(sEarly) <> "" Then
                Dim dtEarly As Date = modGetDate(sEarly, True)
                If dtEarly > dtBegin AndAlso dtEarly < dtMaturity Then
                    dtEnd = dtEarly
                    bEarly = True
                End If
            End If
            Dim dtThru As Date = dtEnd
            If Trim(sCalcMonth) <> "" Then dtThru = modGetDate(sCalcMonth, True)

            Dim dEIR As Double = 0
            If Not bBumpYield AndAlso Trim(samRecord(16)) <> "" Then dEIR = CDbl(samRecord(16))
            If bStraightLine OrElse dUnamortized = 0 Then
                dEIR = dRate
            ElseIf dEIR = 0 Then
                dEIR = ModFASBbondAmortize.pfunSolveRate(dtBegin, dtMaturity, dPar, dCarry, dRate, iBasis)
                If dEIR < -9999 Then
                    smRecalculatingCostBasisEIRerrormessage &= "No effective rate brings carrying " & Format(dCarry, "#,##0.00") & " to par " & Format(dPar, "#,##0.00") & " from " & ShowAnyDate(samRecord(3)) & smFeed
                    Return alOutput
                End If
            End If
            dPar2EIRonBV2 = dEIR

            ' A calc month before the begin month has nothing to schedule yet.
            If pfunMonthNumber(dtThru) < pfunMonthNumber(dtBegin) Then
                alOutput.Add(ChangeDateToMDY(dtThru) & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar _
                    & Format(dPar, "#,##0.00") & cmChar & Format(dUnamortized, "#,##0.00") & cmChar & Format(dCarry, "#,##0.00") & cmChar & "0" _
                    & cmChar & Format(dtThru.Year, "0000") & cmChar & "0.00" & cmChar & Format(pfunYearDays(dtThru, iBasis), "0") & cmChar & samRecord(22) _
                    & cmChar & "0.00" & cmChar & cmChar & "0.00000" & cmChar & cmChar & "0.00" & cmChar & "0.00" & cmChar & cmChar _
                    & Format(dRate, "#0.00000") & cmChar & Format(dEIR, "#0.00000"))
                samRecord(42) = Format(dPar, "#,##0.00")
                samRecord(26) = Format(dUnamortized, "#,##0.00")
                Return alOutput
            End If

            ' Interest accrues from the accrue-from date (first part of samRecord(13)) while the
            ' interest accrual is calculated, never before the begin date.
            Dim dtAccrueFrom As Date = dtBegin
            If bmCalculatingBondInterestAccrual AndAlso Trim(samRecord(13)) <> "" Then
                Dim sAccrueFrom As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)(0)
                If Trim(sAccrueFrom) <> "" AndAlso modDateYYYY(sAccrueFrom) > modDateYYYY(samRecord(3)) Then dtAccrueFrom = modGetDate(sAccrueFrom, True)
            End If

            ' Coupons are paid every 12 / payments-a-year months counted back from maturity, on the
            ' maturity day; 0 payments a year pays all interest at the end.
            Dim iPaymentsPerYear As Integer = 0
            If Trim(samRecord(57)) <> "" Then
                iPaymentsPerYear = CInt(Val(samRecord(57)))
            Else
                iPaymentsPerYear = CInt(Val(samRecord(20)))
            End If
            Dim iCouponStep As Integer = 0
            If iPaymentsPerYear > 0 Then iCouponStep = Math.Max(1, 12 \ iPaymentsPerYear)

            Dim dAccrued As Double = 0
            Dim dInterestToDate As Double = 0
            Dim dRecognizedToDate As Double = 0
            Dim dColumnBToDate As Double = 0
            Dim iMonth As Integer = 0
            Dim dtMonth As New Date(dtBegin.Year, dtBegin.Month, 1)
            Dim bStop As Boolean = False

            Do
                iMonth += 1
                Dim bLastMonth As Boolean = (pfunMonthNumber(dtMonth) >= pfunMonthNumber(dtEnd))
                Dim dtMonthStart As Date = dtMonth
                If iMonth = 1 Then dtMonthStart = dtBegin
                Dim dtMonthEnd As Date = dtMonth.AddMonths(1)
                If bLastMonth Then dtMonthEnd = dtEnd
                Dim dYearDays As Double = pfunYearDays(dtMonth, iBasis)

                ' This month's paydown and rate change.
                Dim saPaydown() As String = Nothing
                Dim saRateChange() As String = Nothing
                Dim sKey As String = pfunPar2Key(ChangeDateToMDY(dtMonth))
                If alFASBUSCPar2PaydownNumbers IsNot Nothing AndAlso alFASBUSCPar2PaydownNumbers.IndexOf(sKey) >= 0 Then
                    saPaydown = Split(CStr(alFASBUSCPar2PaydownAmounts(alFASBUSCPar2PaydownNumbers.IndexOf(sKey))), smdot, -1, CompareMethod.Text)
                End If
                If alFASBUSCPar2RateChangeNumbers IsNot Nothing AndAlso alFASBUSCPar2RateChangeNumbers.IndexOf(sKey) >= 0 Then
                    saRateChange = Split(CStr(alFASBUSCPar2RateChangeRates(alFASBUSCPar2RateChangeNumbers.IndexOf(sKey))), smdot, -1, CompareMethod.Text)
                End If
                Dim dtPaydown As Date = pfunPar2EventDate(saPaydown, dtMonthStart, dtMonthEnd)
                Dim dtRateChange As Date = pfunPar2EventDate(saRateChange, dtMonthStart, dtMonthEnd)
                Dim dtCoupon As Date = Date.MaxValue
                If iCouponStep > 0 AndAlso (pfunMonthNumber(dtMaturity) - pfunMonthNumber(dtMonth)) Mod iCouponStep = 0 Then
                    dtCoupon = New Date(dtMonth.Year, dtMonth.Month, Math.Min(dtMaturity.Day, DateTime.DaysInMonth(dtMonth.Year, dtMonth.Month)))
                    If dtCoupon < dtMonthStart OrElse dtCoupon >= dtMonthEnd Then dtCoupon = Date.MaxValue
                End If

                ' The month is cut at each day on which something changes.
                Dim alCuts As New ArrayList
                alCuts.Add(dtMonthStart)
                For Each dtCut As Date In New Date() {dtPaydown, dtRateChange, dtCoupon, dtAccrueFrom}
                    If dtCut > dtMonthStart AndAlso dtCut < dtMonthEnd AndAlso alCuts.IndexOf(dtCut) < 0 Then alCuts.Add(dtCut)
                Next
                alCuts.Add(dtMonthEnd)
                alCuts.Sort()

                Dim dStartAccrued As Double = dAccrued
                Dim dCoupon As Double = 0
                Dim dEffective As Double = 0
                Dim dRecognized As Double = 0
                Dim dEarned As Double = 0
                Dim dPaid As Double = 0
                Dim dParPaid As Double = 0
                Dim dDays As Double = 0
                Dim sPaymentDate As String = ""
                Dim sPaydownDetail As String = ""
                Dim sRateChangeDetail As String = ""

                For iCut As Integer = 0 To alCuts.Count - 1
                    Dim dtCutDay As Date = CDate(alCuts(iCut))
                    ' Changes of this day, before its interest: paydown, then rate change.
                    If saPaydown IsNot Nothing AndAlso dtCutDay = dtPaydown AndAlso dPar > 0 Then
                        Dim dReduction As Double = Math.Min(CDbl(saPaydown(2)), dPar)
                        Dim dParBefore As Double = dPar
                        Dim dUnamortizedBefore As Double = dUnamortized
                        Dim dAccelerated As Double = 0
                        Dim dInterim As Double = 0
                        If UBound(saPaydown) > 2 Then dInterim = CDbl(saPaydown(3))
                        dPar = modfunFASBRound(dPar - dReduction)
                        dParPaid += dReduction
                        ' Par paid off in full recognizes the balance left.
                        If dPar <= 0 Then
                            dPar = 0
                            dAccelerated = dUnamortized
                            dUnamortized = 0
                            smVALREREL72BondWasPaidOffDate = saPaydown(1).Substring(0, 10)
                        End If
                        dRecognized += dAccelerated
                        If bPremium Then dEffective -= dAccelerated Else dEffective += dAccelerated
                        dInterim = Math.Min(dInterim, dAccrued)
                        dAccrued -= dInterim
                        dPaid += dInterim
                        If dPar = 0 Then
                            dPaid += dAccrued
                            dAccrued = 0
                        End If
                        dCarry = pfunPar2BookValue(dPar, dUnamortized, bPremium)
                        Dim sProRated As String = ""
                        If dtCutDay.Day <> 1 AndAlso dtCutDay <> dtMonthEnd Then sProRated = "Interest is pro-rated"
                        sPaydownDetail = saPaydown(0).Replace("\", " ") & "\" & ShowAnyDate(saPaydown(1).Substring(0, 10)) & "\" & Format(dReduction, "#,##0.00") _
                            & "\" & Format(dPar, "#,##0.00") & "\" & Format(dAccelerated, "#,##0.00") & "\" & Format(dPar, "0.00") _
                            & "\" & ShowAnyDate(saPaydown(1).Substring(0, 10)) & "\" & Format(dParBefore, "#,##0.00") & "\" & Format(dUnamortizedBefore, "#,##0.00") _
                            & "\" & sProRated & "\" & Format(dInterim, "0.00") & "\0.00\0.00\" & Format(dInterim, "#,##0.00") & "\0.00"
                        If dPar > 0 AndAlso Not pfunPar2Resolve(dEIR, bStraightLine, saPaydown(0), dtCutDay, dRate, dPar, dCarry, dUnamortized) Then bStop = True
                    End If
                    If saRateChange IsNot Nothing AndAlso dtCutDay = dtRateChange AndAlso dPar > 0 Then
                        dRate = CDbl(saRateChange(2))
                        If Not pfunPar2Resolve(dEIR, bStraightLine, saRateChange(0), dtCutDay, dRate, dPar, dCarry, dUnamortized) Then bStop = True
                        sRateChangeDetail = ShowAnyDate(saRateChange(1).Substring(0, 10)) & " " & saRateChange(0).Replace("\", " ") & "\" & Format(dRate, "#0.00000") _
                            & "\" & Format(dEIR, "#0.00000") & "\" & saRateChange(1)
                    End If
                    If dtCutDay = dtCoupon AndAlso dAccrued > 0 Then
                        dPaid += dAccrued
                        dAccrued = 0
                        sPaymentDate = ShowAnyDate(ChangeDateToMDY(dtCutDay))
                    End If
                    If iCut = alCuts.Count - 1 OrElse dPar <= 0 OrElse bStop Then Exit For

                    ' Interest and recognition of the days up to the next cut.
                    Dim dtNext As Date = CDate(alCuts(iCut + 1))
                    Dim dCutDays As Double = pfunPar2Days(dtCutDay, dtNext, iBasis)
                    Dim dCutCoupon As Double = dPar * dRate / 100 * dCutDays / dYearDays
                    Dim dCutRecognized As Double
                    If bStraightLine Then
                        Dim dDaysLeft As Double = pfunPar2Days(dtCutDay, dtMaturity, iBasis)
                        dCutRecognized = 0
                        If dDaysLeft > 0 Then dCutRecognized = dUnamortized * dCutDays / dDaysLeft
                    Else
                        dCutRecognized = Math.Abs(dCarry * dEIR / 100 * dCutDays / dYearDays - dCutCoupon)
                    End If
                    dCutRecognized = Math.Min(modfunFASBRound(dCutRecognized), dUnamortized)
                    dUnamortized = modfunFASBRound(dUnamortized - dCutRecognized)
                    dRecognized += dCutRecognized
                    If bPremium Then
                        dEffective += dCutCoupon - dCutRecognized
                    Else
                        dEffective += dCutCoupon + dCutRecognized
                    End If
                    dCarry = pfunPar2BookValue(dPar, dUnamortized, bPremium)
                    dCoupon += dCutCoupon
                    If dtCutDay >= dtAccrueFrom Then
                        dEarned += dCutCoupon
                        dAccrued += dCutCoupon
                    End If
                    dDays += dCutDays
                Next

                ' End-of-month changes ("@EOM").
                If saPaydown IsNot Nothing AndAlso dtPaydown = Date.MaxValue AndAlso dPar > 0 AndAlso Not bStop Then
                    Dim dReduction As Double = Math.Min(CDbl(saPaydown(2)), dPar)
                    Dim dParBefore As Double = dPar
                    dPar = modfunFASBRound(dPar - dReduction)
                    dParPaid += dReduction
                    Dim dAccelerated As Double = 0
                    If dPar <= 0 Then
                        dPar = 0
                        dAccelerated = dUnamortized
                        dUnamortized = 0
                        dRecognized += dAccelerated
                        If bPremium Then dEffective -= dAccelerated Else dEffective += dAccelerated
                        smVALREREL72BondWasPaidOffDate = saPaydown(1).Substring(0, 10)
                    End If
                    dCarry = pfunPar2BookValue(dPar, dUnamortized, bPremium)
                    sPaydownDetail = saPaydown(0).Replace("\", " ") & "\" & ShowAnyDate(saPaydown(1).Substring(0, 10)) & "\" & Format(dReduction, "#,##0.00") _
                        & "\" & Format(dPar, "#,##0.00") & "\" & Format(dAccelerated, "#,##0.00") & "\" & Format(dPar, "0.00") & "\\\\\0.00\0.00\0.00\0.00\0.00"
                    If dPar > 0 AndAlso Not pfunPar2Resolve(dEIR, bStraightLine, saPaydown(0), dtMonthEnd, dRate, dPar, dCarry, dUnamortized) Then bStop = True
                End If
                If saRateChange IsNot Nothing AndAlso dtRateChange = Date.MaxValue AndAlso dPar > 0 AndAlso Not bStop Then
                    dRate = CDbl(saRateChange(2))
                    If Not pfunPar2Resolve(dEIR, bStraightLine, saRateChange(0), dtMonthEnd, dRate, dPar, dCarry, dUnamortized) Then bStop = True
                    sRateChangeDetail = ShowAnyDate(saRateChange(1).Substring(0, 10)) & " " & saRateChange(0).Replace("\", " ") & "\" & Format(dRate, "#0.00000") _
                        & "\" & Format(dEIR, "#0.00000") & "\" & saRateChange(1)
                End If

                ' Maturity or early payoff: the par is repaid with the interest accrued, and the
                ' balance left is recognized.
                If bLastMonth AndAlso dPar > 0 Then
                    dRecognized += dUnamortized
                    If bPremium Then
                        dEffective -= dUnamortized
                    Else
                        dEffective += dUnamortized
                    End If
                    dUnamortized = 0
                    dParPaid += dPar
                    dPar = 0
                    dCarry = 0
                    dPaid += dAccrued
                    dAccrued = 0
                    sPaymentDate = ShowAnyDate(ChangeDateToMDY(dtEnd))
                End If
                If dPar <= 0 Then dCarry = 0

                dCoupon = modfunFASBRound(dCoupon)
                dRecognized = modfunFASBRound(dRecognized)
                dEffective = modfunFASBRound(dEffective)
                Dim dColumnB As Double
                If bAddColumnD Then
                    dColumnB = dCoupon + dRecognized
                Else
                    dColumnB = dCoupon - dRecognized
                End If
                dInterestToDate += dCoupon
                dRecognizedToDate += dRecognized
                dColumnBToDate += dColumnB
                ' Field 15: column B as a yearly rate on the par the month began with.
                Dim dRateOnPar As Double = 0
                Dim dParForRate As Double = dPar + dParPaid
                If dParForRate > 0 AndAlso dDays > 0 Then dRateOnPar = dColumnB / dParForRate * dYearDays / dDays * 100

                Dim sDebtDetail As String = ""
                If bDebtRecord Then
                    sDebtDetail = Format(dStartAccrued, "0.00") & smdot & CStr(iMonth) & smdot & Format(dEarned, "0.00") & smdot & Format(dEarned, "0.00") _
                        & smdot & Format(dParPaid, "0.00") & smdot & Format(dAccrued, "0.00") & smdot & Format(dPaid, "0.00") & smdot & sPaymentDate
                End If

                Dim dtRowDate As Date = dtMonth.AddMonths(1).AddDays(-1)
                If bLastMonth Then dtRowDate = dtEnd
                alOutput.Add(ChangeDateToMDY(dtRowDate) & cmChar & Format(dColumnB, "#,##0.00") & cmChar & Format(dCoupon, "#,##0.00") & cmChar _
                    & Format(dRecognized, "#,##0.00") & cmChar & Format(dEffective, "#,##0.00") & cmChar & Format(dPar, "#,##0.00") & cmChar _
                    & Format(dUnamortized, "#,##0.00") & cmChar & Format(dCarry, "#,##0.00") & cmChar & Format(dDays, "0") & cmChar _
                    & Format(dtRowDate.Year, "0000") & cmChar & Format(dInterestToDate, "#,##0.00") & cmChar & Format(dYearDays, "0") & cmChar _
                    & samRecord(22) & cmChar & Format(dPaid, "#,##0.00") & cmChar & sPaydownDetail & cmChar & Format(dRateOnPar, "#0.00000") & cmChar _
                    & sRateChangeDetail & cmChar & Format(dRecognizedToDate, "#,##0.00") & cmChar & Format(dColumnBToDate, "#,##0.00") & cmChar _
                    & sDebtDetail & cmChar & Format(dRate, "#0.00000") & cmChar & Format(dEIR, "#0.00000"))

                samRecord(42) = Format(dPar, "#,##0.00")
                samRecord(26) = Format(dUnamortized, "#,##0.00")
                samRecord(16) = Format(dEIR, "#0.00000")
                dPar2EIRonBV2 = dEIR

                If bLastMonth OrElse dPar <= 0 OrElse bStop Then Exit Do
                If pfunMonthNumber(dtMonth) >= pfunMonthNumber(dtThru) Then Exit Do
                dtMonth = dtMonth.AddMonths(1)
            Loop
        Catch ex As Exception
            smRecalculatingCostBasisEIRerrormessage &= "Par schedule could not be built: " & ex.Message & smFeed
        End Try
        Return alOutput
    End Function

    ' The effective rate on book value solved again after a change on dtDay; straight line keeps
    ' the coupon rate. False (with the message added) when no rate fits.
    Private Function pfunPar2Resolve(ByRef dEIR As Double, ByVal bStraightLine As Boolean, ByVal sComment As String, ByVal dtDay As Date, ByVal dRate As Double, ByVal dPar As Double, ByVal dCarry As Double, ByVal dUnamortized As Double) As Boolean
        If bStraightLine OrElse dUnamortized = 0 Then
            dEIR = dRate
            Return True
        End If
        Dim dNewEIR As Double = modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR(sComment, ChangeDateToMDY(dtDay), dRate, dPar, dCarry, 0)
        If dNewEIR < -9999 Then Return False
        dEIR = dNewEIR
        Return True
    End Function

    ' The day a change takes effect inside [dtStart, dtEnd): its own day, or Date.MaxValue for an
    ' "@EOM" change (taken at the month end); a day outside the month counts from the month start.
    Private Function pfunPar2EventDate(ByVal saEntry() As String, ByVal dtStart As Date, ByVal dtEnd As Date) As Date
        If saEntry Is Nothing Then Return Date.MinValue
        If InStr(saEntry(0), "@EOM") > 0 OrElse InStr(saEntry(1), "@EOM") > 0 Then Return Date.MaxValue
        Dim dtDay As Date = modGetDate(saEntry(1).Substring(0, 10), True)
        If dtDay < dtStart Then dtDay = dtStart
        If dtDay >= dtEnd Then Return Date.MaxValue
        Return dtDay
    End Function

    ' Par plus the unamortized premium or cost, or par less the unamortized discount.
    Private Function pfunPar2BookValue(ByVal dPar As Double, ByVal dUnamortized As Double, ByVal bPremium As Boolean) As Double
        If bPremium Then Return modfunFASBRound(dPar + dUnamortized)
        Return modfunFASBRound(dPar - dUnamortized)
    End Function

    ' The CHANGES key of the record for the month of sDate: samRecord(70) without its trailing
    ' "*", smdot, YYYYMM.
    Private Function pfunPar2Key(ByVal sDate As String) As String
        Dim sId As String = Trim(samRecord(70))
        If sId.EndsWith("*") Then sId = sId.Replace("*", "")
        Return sId & smdot & sDate.Substring(6, 4) & sDate.Substring(0, 2)
    End Function

    ' Days from dtFrom up to the day before dtTo: 30-day months for 360, calendar days otherwise.
    Private Function pfunPar2Days(ByVal dtFrom As Date, ByVal dtTo As Date, ByVal iBasis As Integer) As Double
        Dim dDays As Double
        If iBasis = 360 Then
            dDays = (dtTo.Year - dtFrom.Year) * 360 + (dtTo.Month - dtFrom.Month) * 30 + Math.Min(dtTo.Day, 30) - Math.Min(dtFrom.Day, 30)
        Else
            dDays = (dtTo - dtFrom).TotalDays
        End If
        If dDays < 0 Then dDays = 0
        Return dDays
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

End Module
