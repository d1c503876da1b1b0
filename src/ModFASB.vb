' Shared state and calculation routines for importing and amortizing loans: rows are split into
' the shared samRecord field array, checked and normalized, and then term, balance, payment, rate
' and effective-interest-rate solvers read loan attributes straight from numbered samRecord
' fields. Many routines depend on module fields that callers set beforehand, such as the zero-rate
' allowance, balloon mode, import layout, column matrix and accrual month. Several routines write
' results back to module fields such as iFASBOddMonths, smLoanNumeratorDenominator, bUnpackedOkay
' and alFASBErrors. Most numeric routines report failure with negative return values rather than
' exceptions. The final routines serve the Report Options screens: field filters, preset subtotal
' fields, month stepping and history-file lookup.
Option Strict Off
Option Explicit On
Module ModFASB
    ' The following table describes Public variable encoding prefixes
    '
    '   Name prefix   |     Variable Type      |    Default Value
    '   --------------|------------------------|----------------------------------------------------------
    '   s             |  String                |  Empty or ""
    '   i             |  Integer and enum      |  0
    '   b             |  Boolean               |  False
    '   sng           |  Single float          |  0.0#
    '   dbl           |  Double float          |  0.0#
    '   g             |  Generic Object        |  Nothing
    '   pct           |  PictureBox Control    |  None
    '   lbl           |  Label Control         |  None
    '   txt           |  TextBox Control       |  Empty
    '   cbo           |  ComboBox Control      |  None
    '   frm           |  Form object           |  None
    '   fs            |  FileSystem object     |  Nothing
    '   ts            |  TextStream object(s)  |  Nothing
    '   sf            |  SortedList object     |  Nothing
    '   ds            |  Dataset object        |  Nothing
    '   da            |  DataAdapter object    |  Nothing
    '   src           |  Data Source object    |  Nothing
    '   cnn           |  Connection object     |  Nothing
    '   cmd           |  Command object        |  Nothing
    '   dtr           |  DataReader object     |  Nothing
    '   dtt           |  DataTable object      |  Nothing
    '   w             |  Word object(s)        |  Nothing
    '   x             |  Excel object(s)       |  Nothing
    '   aa, ab,...az  |                        |  Reserved for database common fields

    ' Loan and Bond Callable exclusion developer option
    Friend bmVALREREL574 As Boolean = False
    Friend alFASBUSCPar2PaydownNumbers As ArrayList
    Friend alFASBUSCPar2PaydownAmounts As ArrayList
    Friend alFASBUSCPar2RateChangeNumbers As ArrayList
    Friend alFASBUSCPar2RateChangeRates As ArrayList
    ''' <summary>
    ''' Receives one message per rejected import row, each prefixed with the caller's row label. The
    ''' module adds to this list but never creates it, so the caller must assign a list before
    ''' unpacking rows.
    ''' </summary>
    Friend alFASBErrors As ArrayList
    ''' <summary>
    ''' alFASBOther, alFASBOtherKey and alFASBOtherData are filled together on the first row of the
    ''' rate-file import layout. A Nothing alFASBOther is what triggers the load. Key and data lists
    ''' are parallel: index n of each belongs to the same source row.
    ''' </summary>
    Friend alFASBOther As ArrayList
    Friend alFASBOtherKey As ArrayList
    Friend alFASBOtherData As ArrayList
    Friend bmVALRERELPar2 As Boolean = False
    Friend iVALRERELPar2Term As Integer = 0
    Friend bmNoBondReports As Boolean = False
    Friend bmStopImportingWhenABlankRowIsReached As Boolean
    Friend bmVALREREL310ImportFeesFromExcel As Boolean = False
    Friend bmVALREREL72IsOmnibus As Boolean = False
    Friend imVALREREL72OmniProjectionsMonths As Integer = 0
    Friend dmVALREREL72OmniProjectionsCPR As Double = 0
    ' OID Amortization method variables
    Friend smOIDscheduleActualBeginDate As String = ""
    Friend smOIDFirstAmortizationMonth As String = ""
    Friend dmOIDFirstMonthReductionAmount As Double = 0
    Friend dmOIDFirstMonthReductionForSchedule As Double = 0
    Friend bmVALREREL72BondMarketQuotesAllowed As Boolean = False
    Friend bmVALREREL72DoingStraightLine As Boolean = False
    Friend bmVALREREL72DoingIssueCosts As Boolean = False
    Friend bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly As Boolean = False
    Friend bmVALREREL72BusinessVersion As Boolean = False
    Friend bmFASBLoanFeesAreInsteadPrincipal As Boolean
    Friend bmBrivatiaTax As Boolean = False
    Friend bmBondTakeFinalBalanceIfSold As Boolean
    Friend alVALREREL72ReportViewBondKeys As New ArrayList
    Friend alVALREREL72ReportViewBondSamRecords As New ArrayList
    Friend smVALREREL72AccrualReportingMonth As String = ""
    Friend smVALREREL72ReportSpanBeginMonth As String = ""
    Friend bmVALREREL72CashPaymentWasMade As Boolean = False
    Friend dmVALREREL72CashPaymentCarryForward As Double = 0
    ''' <summary>
    ''' Written by both 365-method interest routines as the two-digit day count followed by the
    ''' year-day divisor, e.g. "31360", describing the most recent interest calculation.
    ''' </summary>
    Friend smLoanNumeratorDenominator As String = ""
    ''' <summary>
    ''' Start month for the per-month accrual list that the month-by-month EIR solver builds for
    ''' 365-method loans.
    ''' </summary>
    Friend smVALREREL10AccrualMonth As String = ""
    Friend bmVALREREL10CreateMultipleRecordsForMultipleFees As Boolean = False
    Friend bmACalledCallableBondRequiresASaleDate As Boolean = False
    ' Balloon customers payoff column 14 else column 35
    Friend imFASBLoanPayoffColumn As Integer = 14
    Friend bFASBDiscountIsIncome As Boolean = True
    Friend bFASBAllowLoanRateAdjustment As Boolean = True
    Friend bFASBisforLoans As Boolean = True
    ''' <summary>
    ''' Selects the balloon branch in the rate and monthly EIR solvers, and the balloon term field
    ''' in the monthly EIR routine.
    ''' </summary>
    Friend bFASBisBalloon As Boolean = False
    ''' <summary>
    ''' Reset to zero on every call to modfunFASBCurrentBalanceCalculated. It gets a value only when
    ''' that routine returns a recalculated balance for a loan paid less often than monthly.
    ''' </summary>
    Friend iFASBOddMonths As Integer = 0
    Friend sFASBReportLoanHeader As String = "CalcBalance"
    Friend bFASBRatesOnly As Boolean = False
    Friend bIAmEmptyLine As Boolean = False
    Friend bFASBRollHistoryIncome As Boolean = False
    Friend bFASBRollHistoryExpense As Boolean = False
    ''' <summary>
    ''' Backslash-separated spreadsheet column letters. The position of each entry, not its letter,
    ''' decides which record field it fills in modsubFASBUnpackImportRecord. An empty value switches
    ''' to the built-in layouts.
    ''' </summary>
    Friend sFASBColumnMatrix As String = ""
    Friend sFASBColumnMatrixKJ As String = ""
    Friend sFASBImportFileName As String = ""
    ''' <summary>
    ''' End of the elapsed-time span that modfunFASBCurrentBalanceCalculated measures from the
    ''' loan's payment date.
    ''' </summary>
    Friend sFASBCalcThruDate As String = ""
    Friend ibumper As Integer = 1
    ''' <summary>
    ''' Default for field 3 when an import row is unpacked, and the value pfunFASBTestBeginDate
    ''' returns for a blank date.
    ''' </summary>
    Friend sFASBImportBeginDate As String = ""
    Friend sFASBGLTableName As String = "GLTABLE.txt"
    ''' <summary>
    ''' Chooses the built-in column layout when sFASBColumnMatrix is empty, and the per-layout
    ''' cleanup after a matrix mapping. The first use compares it uppercased, the second as it is.
    ''' </summary>
    Friend sFASBImportTableName As String = "STANDARD"
    ''' <summary>
    ''' Set True by the unpack routine when the matrix's flag column holds Y; nothing in this module
    ''' sets it back to False.
    ''' </summary>
    Friend bFASBCalculateCurrentBalance As Boolean = False
    Friend bFASBDisplayImportedBalanceInTotals As Boolean = False
    Friend bFASBTestforDuplicates As Boolean = True
    ''' <summary>
    ''' When True, a zero rate makes the term, balance and payment routines use straight division or
    ''' multiplication instead of the annuity formulas.
    ''' </summary>
    Friend bFASBZERORATEOKAY As Boolean = False
    Friend sFASBIDsort As String = "N"
    Friend bFASBImportAllLoans As Boolean = True
    Friend SFASBCategoryIfDeferralZero As String = "I"
    Friend bFASBPrintOriginalBalance As Boolean = False
    ' FASB Import file
    Friend iUnpackLoop As Integer = 0
    ''' <summary>
    ''' Result of the last modsubFASBUnpackImportRecord call. It is True only after the row passed
    ''' validation and, for balloon rows, the one-period interest check.
    ''' </summary>
    Friend bUnpackedOkay As Boolean = False
    ''' <summary>
    ''' Both fields are set by pfunIsFASBQuarterly from the last value tested, and both are zero
    ''' after a non-matching call.
    ''' </summary>
    Friend dmFASBquarterlyPaymentsPerYear As Double = 0
    Friend dmFASBquarterlyMonthsInPeriod As Double = 0
    ''' <summary>
    ''' Returns True for 1, 2 or 4 payments a year and records the months per period (12 divided by
    ''' the count) and the count itself; e.g. "4" gives 3 months and 4 payments. Any other string,
    ''' including "12" or a padded value, returns False with both fields zero.
    ''' </summary>
    Friend Function pfunIsFASBQuarterly(ByVal spaymentsperyear As String) As Boolean
        ' Definitions for Quarterly/Seasonal Payments
        dmFASBquarterlyPaymentsPerYear = 0
        dmFASBquarterlyMonthsInPeriod = 0
        Select Case spaymentsperyear
            Case "4", "2", "1"
                ' 1 (annual), 2 (semiannual), or 4 (quarterly)
                dmFASBquarterlyMonthsInPeriod = 12 / CDbl(spaymentsperyear)
                dmFASBquarterlyPaymentsPerYear = CDbl(spaymentsperyear)
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Rounds by formatting to two places with grouping and parsing back, e.g. 1234.567 becomes
    ''' "1,234.57" and then 1234.57. The parse relies on the current culture's separators, and a
    ''' failure returns the amount unrounded.
    ''' </summary>
    Friend Function modfunFASBRound(ByVal dblAmount As Double) As Double
        'Round to 2 decimal places
        Try
            Return CDbl(Format(dblAmount, "#,##0.00"))
        Catch
            Return dblAmount
        End Try
    End Function
    ''' <summary>
    ''' Solves for the number of remaining payments that repay Dbal at annual percent Drate with
    ''' payment Dpmt, using the closed-form logarithm formula. It returns 0 for a zero balance. It
    ''' returns -1 for a non-positive rate, a negative balance, or a payment that does not exceed
    ''' one period's interest, and -2 for an unusable payments-per-year string. sYearDays is only
    ''' passed on to the quarterly variant.
    ''' </summary>
    Friend Function modfunFASBCalculateRemainingTerm(ByVal Dbal As Double, ByVal Drate As Double, ByVal Dpmt As Double, ByVal sPmtsAYear As String, ByVal sYearDays As String) As Double
        Dim Dppy As Double
        Dim daccr As Double
        Dim DTerm As Double
        Dim dinteffective As Double
        '
        '  MS FUNCTION NPER ========== =NPER(rate,pmt,pv,fv,type)
        '
        DTerm = 0
        ' Annual, semiannual and quarterly schedules are simulated period by period instead, with
        ' no prior interim payments or interest, so their result is in months rather than
        ' payments.
        If pfunIsFASBQuarterly(sPmtsAYear) Then
            Return modfunFASBCalculateQuarterlyRemainingTerm(Dbal, Drate, Dpmt, sPmtsAYear, sYearDays, 0, 0)
        End If
        ' Allow for a zero rate time payment amount
        If (Drate = 0.0) And bFASBZERORATEOKAY Or (samRecord(14) = "5") Then
            Try
                Return Dbal / Dpmt
            Catch
            End Try
        End If

        ' 365-method loans are solved with their rate scaled by pfunModify365Rate, so the term
        ' matches the interest actually charged.
        If pfunIsThis365Loan(samRecord(51)) Then
            Drate = pfunModify365Rate(Drate)
        End If

        If Trim(sPmtsAYear) = "" Then
            sPmtsAYear = "12"
        End If
        Dppy = -2
        Try
            Dppy = CDbl(sPmtsAYear)
            If Dppy <= 0 Then
                Return -2
            End If
        Catch
            Return -2
        End Try

        daccr = 0.0#
        If Drate <= 0.0 Then
            Return -1
        Else
            Drate = Drate / 100
        End If
        If Dbal <= 0.0 Then
            If Dbal < 0 Then
                Return -1
            Else
                Return 0
            End If
        End If
        ' The payment must exceed one period's interest rounded to cents, otherwise the loan never
        ' amortizes and the logarithm below is undefined. For example, 10000 at 12% monthly
        ' accrues 100.00, so a 100.00 payment returns -1.
        If CDbl(Format((((Dbal * Drate) / Dppy)), "0.00")) >= Dpmt Then
            Return -1
        End If

        ' use log formula to solve for term - first give daccr an estimate
        Try
            ' n = -ln(1 - B*r/(ppy*P)) / ln(1 + r/ppy), held here divided by ppy and multiplied
            ' back below. Example: 1000 at 12% with monthly payments of 100 gives B*r/(ppy*P) =
            ' 0.1, -ln(0.9) = 0.10536 and ln(1.01) = 0.00995, so about 10.59 payments; the
            ' fraction is kept.
            daccr = (-Math.Log(1 - ((Dbal * Drate) / (Dppy * Dpmt)))) / (Math.Log(1 + ((Drate / Dppy))) * Dppy)
        Catch
            Return -1
        End Try

        dinteffective = daccr
        DTerm = dinteffective * Dppy
        Return DTerm
    End Function
    ''' <summary>
    ''' Finds the remaining term for schedules with fewer than 12 payments a year by stepping
    ''' through periods. Each period accrues balance times rate/12 times months per period, the
    ''' payment is applied, and the loop stops once the balance falls under 10. The first period can
    ''' be shortened by months already paid and increased by interest already accrued. The result is
    ''' in months (periods times months per period); -3 means 9999 periods passed without payoff,
    ''' and the other codes match modfunFASBCalculateRemainingTerm.
    ''' </summary>
    Friend Function modfunFASBCalculateQuarterlyRemainingTerm(ByVal Dbal As Double, ByVal Drate As Double, ByVal Dpmt As Double, ByVal sPmtsAYear As String, ByVal sYearDays As String, ByVal dpaymentstakenthisperiod As Double, ByVal dFASBloansQuarterlyInterimInterest As Double) As Double
        Dim Dppy As Double
        ' Allow for a zero rate time payment amount
        If (Drate = 0.0) And bFASBZERORATEOKAY Or (samRecord(14) = "5") Then
            Try
                Return Dbal / Dpmt
            Catch
            End Try
        End If

        If Trim(sPmtsAYear) = "" Then
            sPmtsAYear = "12"
        End If
        Dppy = -2
        Try
            Dppy = CDbl(sPmtsAYear)
            If Dppy <= 0 Then
                Return -2
            End If
        Catch
            Return -2
        End Try

        If pfunIsThis365Loan(samRecord(51)) Then
            Drate = pfunModify365Rate(Drate)
        End If

        If Drate <= 0.0 Then
            Return -1
        Else
            Drate = Drate / 100
        End If
        If Dbal <= 0.0 Then
            If Dbal < 0 Then
                Return -1
            Else
                Return 0
            End If
        End If
        ' Same guard as in the monthly routine, applied to the yearly interest divided by payments
        ' a year, which for these schedules is a full period's interest.
        If CDbl(Format((((Dbal * Drate) / Dppy)), "0.00")) >= Dpmt Then
            Return -1
        End If

        ' loan might be quarterly
        Dim iquarter As Integer = 1
        Do Until iquarter > 9999
            Dim dippy As Double = 12 / CDbl(sPmtsAYear)
            ' Reduce the interim payments made this period
            dippy -= dpaymentstakenthisperiod
            dpaymentstakenthisperiod = 0
            Dim dinterest As Double = Dbal * Drate / 12 * dippy
            ' Add the interim interest accrued
            dinterest += dFASBloansQuarterlyInterimInterest
            dFASBloansQuarterlyInterimInterest = 0
            ' Deduct the scheduled payment
            Dbal -= Dpmt - dinterest
            ' Example: 1000 at 12% quarterly (3 months a period) accrues 30 in the first quarter,
            ' so a 300 payment leaves 730. If the 4th quarter is the first to drop the balance
            ' under 10, the result is 4 * 3 = 12 months.
            If Dbal < 10 Then
                ' Calculate the QUARTERLY remaning term
                Return iquarter * (12 / CDbl(sPmtsAYear))
            End If
            iquarter += 1
        Loop
        Return -3
    End Function
    ''' <summary>
    ''' Reduces a remaining term DTerm by the whole payment periods that fall between sBegin and
    ''' sEnd, never going below 0 or above DTerm. A non-positive term returns 0, and a begin date
    ''' after the end date returns DTerm unchanged. Each payments-per-year value maps to a period
    ''' length in the table below. The 26-a-year schedule is counted instead by adding 14-unit steps
    ''' to the begin date until the date passes the end date.
    ''' </summary>
    Friend Function modfunFASBCalculateRemainingTermUseDates(ByVal DTerm As Double, ByVal sBegin As String, ByVal sEnd As String, ByVal sPmtsAYear As String) As Double
        If DTerm <= 0 Then
            DTerm = 0
            Return DTerm
        Else
            modfunFASBCalculateRemainingTermUseDates = DTerm
        End If

        If modDateYYYY(sBegin) > modDateYYYY(sEnd) Then
            Return modfunFASBCalculateRemainingTermUseDates
        End If

        ' An unparseable payments-per-year string falls back to "12", a one-month period.
        Dim Dppy As Double = 0
        Try
            Dppy = CDbl(sPmtsAYear)
        Catch
            sPmtsAYear = "12"
        End Try
        Dim bThirtyDayMonths As Boolean = True
        Select Case sPmtsAYear
            Case "12"
                Dppy = 1
            Case "1"
                Dppy = 12
            Case "26"
                ' every 2 weeks
                Dppy = 14
                bThirtyDayMonths = False
            Case "2"
                Dppy = 6
            Case "3"
                Dppy = 4
            Case "4"
                Dppy = 3
            Case "6"
                Dppy = 2
            Case Else
                Dppy = 1
        End Select

        Dim dTermMods As Double = 0
        Dim iMonths As Integer

        If bThirtyDayMonths Then ' use days
            ' The modCalcTime count in unit 1, plus one to include the starting period, is divided
            ' by the period length chosen above.
            dTermMods = modCalcTime(modGetDate(sBegin, True), modGetDate(sEnd, True), 1)
            dTermMods += 1
            dTermMods = dTermMods / Dppy
            ' Subtracting 0.4999 before formatting to a whole number truncates the fraction: 7.8
            ' becomes 7.3001 and formats as 7, and 7.0 becomes 6.5001, which also formats as 7.
            dTermMods = CDbl(Format(dTermMods - 0.4999, "#0"))
            modfunFASBCalculateRemainingTermUseDates = modfunFASBCalculateRemainingTermUseDates - dTermMods
            If modfunFASBCalculateRemainingTermUseDates < 0 Then
                modfunFASBCalculateRemainingTermUseDates = 0
            End If

            If modfunFASBCalculateRemainingTermUseDates > DTerm Then
                modfunFASBCalculateRemainingTermUseDates = DTerm
            End If
        Else
            ' Use months
            For iMonths = 1 To 99999
                ' Each pass adds iMonths steps of 14 in unit 3 to the begin date; a period counts
                ' only while the stepped date stays on or before the end date.
                If modDateYYYY(ChangeDateToMDY(modAddTime(modGetDate(sBegin, True), CInt(Dppy) * iMonths, 3))) > modDateYYYY(sEnd) Then
                    Exit For
                End If
                modfunFASBCalculateRemainingTermUseDates = modfunFASBCalculateRemainingTermUseDates - 1
                If modfunFASBCalculateRemainingTermUseDates <= 0 Then
                    modfunFASBCalculateRemainingTermUseDates = 0
                    Exit For
                End If
            Next
        End If

    End Function
    ''' <summary>
    ''' Solves the annual percent rate, to five decimals, at which Dpmt paid DTerm times has a
    ''' present value equal to Dbal. The periodic rate starts at 0.001/ppy and rises by a step while
    ''' the value is still too high. Once the value falls at or below the balance, the step is
    ''' backed off and halved, until the value lies within 0.005 of the balance. Balloon loans value
    ''' a different final payment. Ordinary loans that have not settled after 100 passes are
    ''' re-solved by the balloon routine.
    ''' </summary>
    Friend Function modfunFASBCalculateRate(ByVal Dbal As Double, ByVal DTerm As Double, ByVal Dpmt As Double, ByVal sPmtsAYear As String) As Double
        'Uses "Bisection" method for solving rate to make it robust
        Dim inper As Double
        Dim Dppy As Double
        Dim dnper As Double
        Dim acceptedLN As Double
        Dim powppy As Double
        Dim diff As Double
        Dim iteration As Integer
        Dim stepdouble As Double
        Dim icontinue As Integer

        Dppy = 12.0#
        Try
            Dppy = CDbl(sPmtsAYear)
        Catch
            modfunFASBCalculateRate = -1
            Exit Function
        End Try
        acceptedLN = Dbal
        inper = Dpmt
        dnper = DTerm
        '   inital pv factor based approximation
        iteration = 1
        diff = 0.005
        ' Initial periodic guess. The returned annual percent is this periodic rate times payments
        ' a year times 100, e.g. 0.005 with 12 payments gives 6.00000.
        powppy = 0.001 / Dppy
        stepdouble = 0.0073
        icontinue = 1
        Dim bignegative As Boolean = False
        ' compute and return rate
        If bFASBisBalloon Then
            Try
                ' Below compensates for a payment amount that pays off the loan before Term is reached
                Dim bal As Double, ratio As Double, interim As Double, i As Double
                Dim flipBal As Double = acceptedLN

                ' The balloon schedule is rebuilt from the field 29 balance at the field 1 rate
                ' per period; Dbal stays the target that the discounted flows must meet.
                bal = CDbl(samRecord(29))
                ratio = CDbl(samRecord(1)) / Dppy
                interim = bal
                If dnper > 1 Then
                    ' Amortizes that balance for all but the last payment. If the balance reaches
                    ' zero earlier, that payment's step is undone and the term is cut to that
                    ' payment number, so the final flow is not negative.
                    For i = 1 To (dnper - 1)
                        flipBal = bal * (ratio / 100)
                        bal = bal - (inper - flipBal)
                        If bal <= 0 Then
                            bal = bal + (inper - flipBal)
                            If (i >= (dnper - 1)) Then
                                Exit For
                            End If
                            dnper = i
                            Exit For
                        End If
                    Next
                End If
                ' The last flow is the remaining balance plus one period of interest, e.g. 5000
                ' left at 6% with 12 payments a year becomes 5025.
                interim = bal + (bal * (ratio / 100))
                ' end of payment-off-loan compensation
                Dim payment As Double = 0
                Do While icontinue = 1
                    acceptedLN = Dbal * -1

                    For i = 1 To dnper
                        If i < dnper Then
                            payment = inper
                        Else
                            payment = interim
                        End If
                        ' acceptedLN starts at minus Dbal and adds each discounted flow, so zero
                        ' means the rate prices the flows exactly at the balance.
                        acceptedLN = (acceptedLN + (payment / ((1 + powppy) ^ i)))
                    Next
                    ' A non-positive sum means the rate is too high or exactly right. After the
                    ' first pass the step is subtracted, then halved, then re-added below, a net
                    ' retreat of half a step. A negative first pass switches to a large 0.73 step
                    ' instead.
                    If acceptedLN <= 0 Then
                        If (Math.Abs(acceptedLN - 0) <= diff) Then
                            Exit Do
                        End If

                        If iteration <> 1 Then
                            powppy = powppy - stepdouble
                        Else
                            If (acceptedLN < 0) Then
                                bignegative = True
                                stepdouble = 0.73
                            End If
                        End If

                        stepdouble = stepdouble / 2
                    End If

                    iteration = (iteration + 1)

                    ' While the sum is still positive the rate keeps climbing by the current step.
                    ' After a negative first pass the rate is raised only once the sum turns
                    ' positive.
                    If (bignegative = False) Or (acceptedLN > 0) Then
                        powppy = powppy + stepdouble
                    End If

                    ' The -10001 failure value goes through the same final conversion as any rate,
                    ' so callers see it multiplied by payments a year and by 100.
                    If iteration > 1000 Then
                        powppy = -10001
                        Exit Do
                    End If
                Loop
            Catch
                powppy = -10001
            End Try

        Else
            ' not balloon loan
            Try
                Do While icontinue = 1
                    ' Present value of an ordinary annuity, P*((1+r)^n - 1)/((1+r)^n * r),
                    ' compared with Dbal.
                    acceptedLN = (((inper * ((1 + powppy) ^ dnper)) - inper) / (((1 + powppy) ^ dnper) * powppy))

                    If (acceptedLN - Dbal) <= 0 Then
                        If (Math.Abs(acceptedLN - Dbal) <= diff) Then
                            Exit Do
                        End If

                        If iteration <> 1 Then
                            powppy = powppy - stepdouble
                        Else
                            ' A negative value on the first pass moves the rate to -0.1 with a
                            ' 0.73 step, so the search continues from below zero.
                            If (acceptedLN < 0) Then
                                bignegative = True
                                powppy = -0.1
                                stepdouble = 0.73
                            End If
                        End If

                        stepdouble = stepdouble / 2
                    End If

                    iteration = (iteration + 1)

                    If (bignegative = False) Or (acceptedLN > 0) Then
                        powppy = powppy + stepdouble
                    End If

                    If iteration > 100 Then
                        ' After 100 passes without settling, the problem goes to the balloon
                        ' solver, whose own balloon schedule starts from Dbal.
                        Return modfunFASBCalculateRateAsBalloon(Dbal, DTerm, Dpmt, sPmtsAYear)
                    End If
                Loop
            Catch
                powppy = -10001
            End Try
        End If

        Return CDbl(Format(((powppy * Dppy) * 100), "0.00000"))
    End Function
    ''' <summary>
    ''' Rate solver for a balloon schedule. All but the last payment are Dpmt, and the last is
    ''' whatever balance remains after amortizing Dbal at the field 1 rate, plus one period's
    ''' interest. The rate search uses the same step-and-halve scheme as modfunFASBCalculateRate
    ''' with a limit of 1000 passes; after that the periodic rate is set to -10001 before the usual
    ''' scaling.
    ''' </summary>
    Friend Function modfunFASBCalculateRateAsBalloon(ByVal Dbal As Double, ByVal DTerm As Double, ByVal Dpmt As Double, ByVal sPmtsAYear As String) As Double
        'Uses "Bisection" method for solving rate to make it robust
        Dim inper As Double
        Dim Dppy As Double
        Dim dnper As Double
        Dim acceptedLN As Double
        Dim powppy As Double
        Dim diff As Double
        Dim iteration As Integer
        Dim stepdouble As Double
        Dim icontinue As Integer

        Dppy = 12.0#
        Try
            Dppy = CDbl(sPmtsAYear)
        Catch
            modfunFASBCalculateRateAsBalloon = -1
            Exit Function
        End Try
        acceptedLN = Dbal
        inper = Dpmt
        dnper = DTerm
        '   inital pv factor based approximation
        iteration = 1
        diff = 0.005
        powppy = 0.001 / Dppy
        stepdouble = 0.0073
        icontinue = 1
        Dim bignegative As Boolean = False
        ' compute and return rate
        Try
            ' Below compensates for a payment amount that pays off the loan before Term is reached
            Dim bal As Double, ratio As Double, interim As Double, i As Double
            Dim flipBal As Double = Dbal

            bal = Dbal
            ' The loan's own rate (field 1) divided by payments a year is the per-period percent
            ' used to build the schedule; the solved rate can differ from it.
            ratio = CDbl(samRecord(1)) / Dppy
            interim = bal
            If dnper > 1 Then
                For i = 1 To (dnper - 1)
                    flipBal = bal * (ratio / 100)
                    bal = bal - (inper - flipBal)
                    If bal <= 0 Then
                        bal = bal + (inper - flipBal)
                        If (i >= (dnper - 1)) Then
                            Exit For
                        End If
                        dnper = i
                        Exit For
                    End If
                Next
            End If
            interim = bal + (bal * (ratio / 100))
            ' end of payment-off-loan compensation

            Dim payment As Double = 0
            Do While icontinue = 1
                acceptedLN = Dbal * -1

                For i = 1 To dnper
                    If i < dnper Then
                        payment = inper
                    Else
                        payment = interim
                    End If
                    acceptedLN = (acceptedLN + (payment / ((1 + powppy) ^ i)))
                Next
                If acceptedLN <= 0 Then
                    If (Math.Abs(acceptedLN - 0) <= diff) Then
                        Exit Do
                    End If

                    If iteration <> 1 Then
                        powppy = powppy - stepdouble
                    Else
                        If (acceptedLN < 0) Then
                            bignegative = True
                            stepdouble = 0.73
                        End If
                    End If

                    stepdouble = stepdouble / 2
                End If

                iteration = (iteration + 1)

                If (bignegative = False) Or (acceptedLN > 0) Then
                    powppy = powppy + stepdouble
                End If

                If iteration > 1000 Then
                    powppy = -10001
                    Exit Do
                End If
            Loop
        Catch
            powppy = -10001
        End Try

        Return CDbl(Format(((powppy * Dppy) * 100), "0.00000"))
    End Function
    ''' <summary>
    ''' Computes the effective interest rate, as an annual percent, for the current record.
    ''' Straight-line amortization in field 53 returns the loan rate directly. Annual, semiannual
    ''' and quarterly schedules, loans with a fixed paydown in field 52, and 365-method loans go to
    ''' modfunFASBCalculateLoanQuarterlyEIR, with field 19 as the balance and field 1 as the rate.
    ''' All other loans are solved the way modfunFASBCalculateRate solves them.
    ''' </summary>
    Friend Function modfunFASBCalculateMonthlyEIR(ByVal Dbal As Double, ByVal DTerm As Double, ByVal Dpmt As Double, ByVal sPmtsAYear As String) As Double
        'Uses "Bisection" method for solving rate to make it robust
        Dim inper As Double
        Dim Dppy As Double
        Dim dnper As Double
        Dim acceptedLN As Double
        Dim powppy As Double
        Dim diff As Double
        Dim iteration As Integer
        Dim stepdouble As Double
        Dim icontinue As Integer

        ' EIR calculation for a Straight-Line amortization is identical to the loan rate
        Try
            ' Any failure reading field 53 is ignored and the full calculation runs.
            If samRecord(53) <> "" Then
                If UCase(samRecord(53)) = "SL" Then
                    Return CDbl(samRecord(1))
                End If
            End If
        Catch ex1 As Exception

        End Try

        Dppy = 12.0#
        Try
            Dppy = CDbl(sPmtsAYear)
        Catch
            modfunFASBCalculateMonthlyEIR = -1
            Exit Function
        End Try
        acceptedLN = Dbal
        inper = Dpmt
        dnper = DTerm
        '   inital pv factor based approximation
        iteration = 1
        diff = 0.005
        powppy = 0.001 / Dppy
        stepdouble = 0.0073
        Dim bQuarterlyTerms As Boolean = False
        '*** monthly
        If pfunIsFASBQuarterly(sPmtsAYear) Then
            bQuarterlyTerms = True
        End If
        ' Field 52 is converted with no fallback, so it must hold a number here.
        If CDbl(samRecord(52)) > 0 Then
            bQuarterlyTerms = True
        End If
        If pfunIsThis365Loan(samRecord(51)) Then
            bQuarterlyTerms = True
        End If
        If bQuarterlyTerms Then
            ' For the month-by-month solver the term is the full term in field 7; balloon loans
            ' use field 17 instead when it is nonzero.
            DTerm = CDbl(samRecord(7))
            If bFASBisBalloon Then
                DTerm = CDbl(samRecord(17))
                If DTerm = 0 Then
                    DTerm = CDbl(samRecord(7))
                End If
            End If
            Dim dstartinginterest As Double = CDbl(samRecord(19))
            Dim dstartingbalance As Double = CDbl(samRecord(1))
            Return modfunFASBCalculateLoanQuarterlyEIR(dstartinginterest, dstartingbalance, Dbal, DTerm, Dpmt, sPmtsAYear, False, 0, 0, 0)
        End If
        '*** monthly continued
        icontinue = 1
        Dim bignegative As Boolean = False
        ' compute and return rate
        If bFASBisBalloon Then
            Try
                ' Below compensates for a payment amount that pays off the loan before Term is reached
                Dim bal As Double, ratio As Double, interim As Double, i As Double
                Dim flipBal As Double = acceptedLN

                bal = CDbl(samRecord(29))
                ratio = CDbl(samRecord(1)) / Dppy
                interim = bal
                If dnper > 1 Then
                    For i = 1 To (dnper - 1)
                        flipBal = bal * (ratio / 100)
                        bal = bal - (inper - flipBal)
                        If bal <= 0 Then
                            bal = bal + (inper - flipBal)
                            If (i >= dnper) Then
                                Exit For
                            End If
                            dnper = i
                            Exit For
                        End If
                    Next
                End If
                interim = bal + (bal * (ratio / 100))
                ' end of payment-off-loan compensation
                Dim payment As Double = 0
                Do While icontinue = 1
                    acceptedLN = Dbal * -1

                    For i = 1 To dnper
                        If i < dnper Then
                            payment = inper
                        Else
                            payment = interim
                        End If
                        acceptedLN = (acceptedLN + (payment / ((1 + powppy) ^ i)))
                    Next
                    If acceptedLN <= 0 Then
                        If (Math.Abs(acceptedLN - 0) <= diff) Then
                            Exit Do
                        End If

                        If iteration <> 1 Then
                            powppy = powppy - stepdouble
                        Else
                            If (acceptedLN < 0) Then
                                bignegative = True
                                stepdouble = 0.73
                            End If
                        End If

                        stepdouble = stepdouble / 2
                    End If

                    iteration = (iteration + 1)

                    If (bignegative = False) Or (acceptedLN > 0) Then
                        powppy = powppy + stepdouble
                    End If

                    If iteration > 1000 Then
                        powppy = -10001
                        Exit Do
                    End If
                Loop
            Catch
                powppy = -10001
            End Try

        Else
            ' not balloon loan
            Try
                Do While icontinue = 1
                    acceptedLN = (((inper * ((1 + powppy) ^ dnper)) - inper) / (((1 + powppy) ^ dnper) * powppy))

                    If (acceptedLN - Dbal) <= 0 Then
                        If (Math.Abs(acceptedLN - Dbal) <= diff) Then
                            Exit Do
                        End If

                        If iteration <> 1 Then
                            powppy = powppy - stepdouble
                        Else
                            If (acceptedLN < 0) Then
                                bignegative = True
                                powppy = -0.1
                                stepdouble = 0.73
                            End If
                        End If

                        stepdouble = stepdouble / 2
                    End If

                    iteration = (iteration + 1)

                    If (bignegative = False) Or (acceptedLN > 0) Then
                        powppy = powppy + stepdouble
                    End If

                    If iteration > 100 Then
                        ' Falls back to the balloon solver after 100 passes, as
                        ' modfunFASBCalculateRate does.
                        Return modfunFASBCalculateRateAsBalloon(Dbal, DTerm, Dpmt, sPmtsAYear)
                    End If
                Loop
            Catch
                powppy = -10001
            End Try
        End If
        Return CDbl(Format(((powppy * Dppy) * 100), "0.00000"))
    End Function
    ''' <summary>
    ''' Month-by-month EIR solver. It runs the contract schedule (balance dLoanCurrentBalance at
    ''' rate dLoanCurrentRate) beside an EIR schedule that starts at the carrying balance Dbal. It
    ''' searches for the annual rate powppy at which the monthly gaps between contract interest and
    ''' EIR interest use up the difference between the two balances exactly over the term. Interest
    ''' accrues monthly and is settled at each period end, where the payment or the field 52 paydown
    ''' reduces the contract balance. The first guess is the contract rate.
    ''' </summary>
    Friend Function modfunFASBCalculateLoanQuarterlyEIR(ByVal dLoanCurrentBalance As Double, ByVal dLoanCurrentRate As Double, ByVal Dbal As Double, ByVal DTerm As Double, ByVal Dpmt As Double, ByVal sPmtsAYear As String, ByVal bIAlreadyHaveOddMonths As Boolean, ByVal dAdjustCashFLowMonths As Double, ByVal dFASBloansQuarterlyInterimInterest As Double, ByVal dExistingEIR As Double) As Double
        'Uses "Bisection" method for solving rate to make it robust
        Dim Dppy As Double
        Dim acceptedLN As Double
        Dim dnper As Double
        Dim diff As Double
        Dim ipointer As Integer
        Dim lAccrualMonths As ArrayList
        Dim iteration As Integer
        Dim powppy As Double
        Dim stepdouble As Double

        ' EIR calculation for a Straight-Line amortization is identical to the loan rate
        Try
            If samRecord(53) <> "" Then
                If UCase(samRecord(53)) = "SL" Then
                    Return dLoanCurrentRate
                End If
            End If
        Catch ex1 As Exception

        End Try

        Dppy = 12.0#
        Dim bSemiAnnual As Boolean = False
        Try
            Dppy = CDbl(sPmtsAYear)
            ' A monthly payment count is replaced by field 44 when that field holds 1, 2 or 4,
            ' which also marks the loan as paid less often than monthly for the odd-month logic
            ' below.
            If Dppy = 12 Then
                ' Loan can be paid annual, semi-annual or quarterly
                Try
                    Select Case samRecord(44)
                        Case "4", "2", "1"
                            Dppy = CDbl(samRecord(44))
                            bSemiAnnual = True
                        Case Else
                    End Select
                Catch ex As Exception
                    Dppy = CDbl(sPmtsAYear)
                End Try
            End If
        Catch
            modfunFASBCalculateLoanQuarterlyEIR = -1
            Exit Function
        End Try

        ' With fewer than two payments left there is nothing to spread the difference over, so the
        ' earlier EIR or the contract rate is returned.
        If DTerm < 2 Then
            If dExistingEIR = 0 Then
                ' Can't estimate an EIR with only one payment remaining
                Return dLoanCurrentRate
            Else
                ' An existing EIR exists so use it again
                Return dExistingEIR
            End If
        End If
        If dLoanCurrentBalance = Dbal Then
            ' If current balance equals the original balance then EIR equals the original rate
            Return dLoanCurrentRate
        End If

        ' Callers that have not worked out odd months get them derived here from 12 / field 20.
        ' Example: 4 payments a year and a 10-month term give 10 mod 3 = 1, so the adjustment
        ' starts at 3 months and is cut to 2.
        If bIAlreadyHaveOddMonths = False Then
            If samRecord(20) <> "12" Or bSemiAnnual Then
                ' Loan considered monthly, quarterly or annual
                If DTerm > 1 Then
                    ' Take off any odd months
                    If DTerm Mod (12 / CDbl(samRecord(20))) > 0 Then
                        ' Set up month adjustments
                        dAdjustCashFLowMonths = (12 / CDbl(samRecord(20)))
                    End If
                    ' In any event, reduce by one month because the first payment will be due 1 month in the future even if the loan is fully PastDue.
                    If dAdjustCashFLowMonths > 0 Then
                        dAdjustCashFLowMonths = dAdjustCashFLowMonths - 1
                    End If
                End If
            End If
        End If

        acceptedLN = Dbal
        dnper = DTerm
        ' The term is rounded to whole months, because the month loop needs a whole count.
        dnper = CDbl(Format(dnper, "#0"))
        diff = 0.005
        ipointer = 0
        lAccrualMonths = New ArrayList
        ' 365-day loans use a looser tolerance of 0.05. They also need one accrual month per
        ' simulated month, starting at smVALREREL10AccrualMonth and moving one month per step. That
        ' value must be a date with the month at positions 0-1 and the year at 6-9, because
        ' pfunCalculate365Interest slices those positions.
        If pfunIsThis365Loan(samRecord(51)) Then
            diff = 0.05
            ' establish all the paid-to dates
            lAccrualMonths.Add(smVALREREL10AccrualMonth)
            Dim sPaidTo As String = smVALREREL10AccrualMonth
            For ipointer = 1 To CInt(dnper) - 1
                sPaidTo = modfunFASBBumpPaidToDate(sPaidTo, "12")
                lAccrualMonths.Add(sPaidTo)
            Next
        End If
        ' A fixed paydown in field 52 also loosens the tolerance to 0.05.
        If CDbl(samRecord(52)) <> 0 Then
            diff = 0.05
        End If
        iteration = 1
        ' Rates are kept as annual fractions from here on. The contract rate stays fixed, and
        ' powppy is the EIR being searched.
        dLoanCurrentRate = dLoanCurrentRate / 100
        powppy = dLoanCurrentRate
        stepdouble = 0.0073
        ipointer = 1
        ' compute and return rate
        Try
            Dim dmonth As Double
            Dim dEIRBalance As Double = Dbal
            Dim dcalcbal As Double = dLoanCurrentBalance
            Dim drate As Double = dLoanCurrentRate
            ' The difference to be consumed is kept positive. bPremium records whether the
            ' carrying balance is at or above the contract balance, and bRising starts as the
            ' direction the search first expects.
            acceptedLN = dEIRBalance - dcalcbal
            Dim bPremium As Boolean = True
            Dim bRising As Boolean = False
            If acceptedLN < 0 Then
                acceptedLN = acceptedLN * -1
                bPremium = False
                bRising = True
            End If
            Dim bLastRising As Boolean = bRising
            Dim dScheduledPayment As Double = Dpmt
            Dim b365 As Boolean = pfunIsThis365Loan(samRecord(51))
            Do While ipointer = 1
                dEIRBalance = Dbal
                dcalcbal = dLoanCurrentBalance
                Dim ddiff As Double = acceptedLN
                Dpmt = dScheduledPayment
                Dim dremaining As Double = dnper
                Dim dinterim As Double = dFASBloansQuarterlyInterimInterest
                Dim dcalcinterest As Double = 0
                ' Each simulated month computes contract interest and EIR interest, on 30/360
                ' unless the 365 method applies, each rounded to seven places.
                For dmonth = 0 To dnper - 1
                    dremaining = dremaining - 1
                    Dim ddays As Double = 30
                    Dim dyeardays As Double = 360
                    Dim dloaninterest As Double = 0
                    Dim deirinterest As Double = 0
                    Try
                        If b365 Then
                            dloaninterest = pfunCalculate365Interest(samRecord(51), CStr(lAccrualMonths(CInt(dmonth))), dcalcbal, drate)
                            deirinterest = pfunCalculate365Interest(samRecord(51), CStr(lAccrualMonths(CInt(dmonth))), dEIRBalance, powppy)
                        Else
                            dloaninterest = ddays * drate * dcalcbal / dyeardays
                            deirinterest = ddays * powppy * dEIRBalance / dyeardays
                        End If
                    Catch
                        Return -10099
                    End Try
                    dloaninterest = CDbl(Format(dloaninterest, "#,#00.0000000"))
                    deirinterest = CDbl(Format(deirinterest, "#,#00.0000000"))
                    ' Months counted by dAdjustCashFLowMonths add contract interest to the pending
                    ' period only when the caller did not supply odd months; the counter falls by
                    ' one each month either way.
                    If dAdjustCashFLowMonths < 1 Then
                        dcalcinterest += dloaninterest
                    Else
                        If Not bIAlreadyHaveOddMonths Then
                            dcalcinterest += dloaninterest
                        End If
                        dAdjustCashFLowMonths = dAdjustCashFLowMonths - 1
                    End If
                    ' A period ends when the months left divide evenly by months per period. With
                    ' 3-month periods and 12 months at the start, that happens after months 3, 6,
                    ' 9 and 12, leaving 9, 6, 3 and 0.
                    If dremaining Mod (12 / Dppy) = 0 Then
                        ' Add the interim interest accrued
                        dcalcinterest += dinterim
                        dinterim = 0
                        ' Without a paydown, the payment less the period's interest is principal,
                        ' and the contract balance is floored at zero.
                        If CDbl(samRecord(52)) = 0 Then
                            ' Deduct the scheduled payment
                            Dim dprincipal As Double = Dpmt - dcalcinterest
                            dcalcbal -= dprincipal
                            If dcalcbal < 0 Then
                                dcalcbal = 0
                            End If
                        Else
                            Dim dpaydown As Double = CDbl(samRecord(52))
                            ' A paydown below 1 is a fraction of the current balance, e.g. 0.1 on
                            ' 5000 takes 500.00; larger values are a fixed amount.
                            If dpaydown < 1 Then
                                dpaydown = CDbl(Format(dcalcbal * dpaydown, "#,##0.00"))
                            End If
                            If dcalcbal >= dpaydown Then
                                dcalcbal -= dpaydown
                            Else
                                dcalcbal = 0
                            End If
                        End If
                        dcalcinterest = 0
                    End If
                    ' The difference shrinks by the absolute monthly interest gap. The EIR balance
                    ' is the contract balance plus what is left (premium) or minus it (discount).
                    If bPremium Then
                        ddiff -= Math.Abs(dloaninterest - deirinterest)
                        dEIRBalance = dcalcbal + ddiff
                    Else
                        ddiff -= Math.Abs(dloaninterest - deirinterest)
                        dEIRBalance = dcalcbal - ddiff
                    End If
                    ' A difference that goes below zero ends the month loop early, so dmonth stays
                    ' below dnper and the pass cannot count as a match.
                    If ddiff < 0 Then
                        Exit For
                    End If
                Next
                ' A match needs all months run and the remaining difference within the tolerance,
                ' or within 1.00 once more than 50 passes have been tried.
                If dmonth = dnper AndAlso ((Math.Abs(ddiff) <= diff) OrElse (iteration > 50 AndAlso Math.Abs(ddiff) <= 1)) Then
                    Exit Do
                End If
                iteration = iteration + 1
                If iteration > 1000 Then
                    powppy = -1001
                    Exit Do
                End If
                ' For a premium, a difference left over means the EIR is still too close to the
                ' contract rate, so it is lowered, and an overspent difference raises it. A
                ' discount moves the opposite way.
                If bPremium Then
                    If ddiff > 0 Then
                        powppy = powppy - stepdouble
                        bRising = False
                    Else
                        powppy = powppy + stepdouble
                        bRising = True
                    End If
                Else
                    If ddiff > 0 Then
                        powppy = powppy + stepdouble
                        bRising = True
                    Else
                        powppy = powppy - stepdouble
                        bRising = False
                    End If
                End If
                ' Halving the step only when the direction flips makes the search close in on the
                ' answer from both sides.
                If bRising <> bLastRising Then
                    stepdouble = stepdouble / 2
                    bLastRising = bRising
                End If
            Loop
        Catch
            powppy = -10001
        End Try
        ' powppy is already an annual rate, so the multiplier is set to 1 before converting to a
        ' percent.
        Dppy = 1
        Return CDbl(Format(((powppy * Dppy) * 100), "0.00000"))
    End Function
    ''' <summary>
    ''' Field 56 set to Y makes any loan a 365-method loan whatever its method code; otherwise only
    ''' the codes 361, 362, 365 and 366 do.
    ''' </summary>
    Friend Function pfunIsThis365Loan(ByVal sam51 As String) As Boolean
        ' For a monthly loan, return True if it's a 365/366 calced loan
        Dim bresult As Boolean = False
        If samRecord(56) = "Y" Then
            Return True
        End If
        Select Case sam51
            Case "361", "362", "365", "366"
                bresult = True
            Case Else
        End Select
        Return bresult
    End Function
    ''' <summary>
    ''' Interest for one month under day-count method sMethod. The month string must hold the month
    ''' at positions 0-1 and the year at 6-9. Method 360 uses 30/360 and 361 actual days over 360.
    ''' Methods 362 (over 360) and 365 (over 365) both count a 29-day February as 28. Method 366
    ''' divides by 366 in a leap year, else by 365, and any other method uses actual/360. Example:
    ''' 10000 at 0.06 for a 31-day month under 361 gives 51.67 and leaves "31360" in
    ''' smLoanNumeratorDenominator.
    ''' </summary>
    Friend Function pfunCalculate365Interest(ByVal sMethod As String, ByVal smonth As String, ByVal dbal1 As Double, ByVal drate1 As Double) As Double
        Dim dtotaldays As Double = DateTime.DaysInMonth(CInt(smonth.Substring(6, 4)), CInt(smonth.Substring(0, 2)))
        Dim dayfactor As Double = 360
        Select Case sMethod
            Case "360"
                dtotaldays = 30
            Case "361"
                dayfactor = 360
            Case "362"
                dayfactor = 360
                If dtotaldays = 29 Then
                    dtotaldays = 28
                End If
            Case "365"
                dayfactor = 365
                If dtotaldays = 29 Then
                    dtotaldays = 28
                End If
            Case "366"
                If DateTime.IsLeapYear(CInt(smonth.Substring(6, 4))) Then
                    dayfactor = 366
                Else
                    dayfactor = 365
                End If
            Case Else
        End Select

        pfunCalculate365Interest = CDbl(Format(((dbal1 * drate1 * dtotaldays) / dayfactor), "#,##0.00"))
        smLoanNumeratorDenominator = Format(dtotaldays, "0#") & Format(dayfactor, "###")
    End Function
    ''' <summary>
    ''' Scales a nominal percent rate for methods that apply a 360-day rate over a longer year: 361
    ''' multiplies by 365.25/360 and 362 by 365/360, so 6 under 362 becomes about 6.0833. Methods
    ''' 365 and 366, loans flagged only by field 56, and non-positive rates come back as given.
    ''' </summary>
    Friend Function pfunModify365Rate(ByVal drate As Double) As Double
        If drate <= 0 Then
            Return drate
        End If
        If pfunIsThis365Loan(samRecord(51)) Then
            Try
                Select Case samRecord(51)
                    Case "361"
                        drate = drate * (365.25 / 360)
                    Case "362"
                        drate = drate * (365 / 360)
                    Case "365", "366"
                    Case Else
                End Select
            Catch
            End Try
        End If
        Return drate
    End Function
    ''' <summary>
    ''' Uses the same day-count rules as pfunCalculate365Interest, plus a first-payment adjustment
    ''' for loans with field 56 set to Y. A positive field 60 replaces the month's day count, and a
    ''' negative one is added to it with a floor of zero. Example: a 31-day month with field 60 of
    ''' -5 gives 26 days.
    ''' </summary>
    Friend Function pfunCalculate365InterestForVALREREL501(ByVal sMethod As String, ByVal smonth As String, ByVal dbal1 As Double, ByVal drate1 As Double, ByVal iPaymentnumber As Integer) As Double
        Dim dtotaldays As Double = DateTime.DaysInMonth(CInt(smonth.Substring(6, 4)), CInt(smonth.Substring(0, 2)))
        Dim dayfactor As Double = 360
        Select Case sMethod
            Case "360"
                dtotaldays = 30
            Case "361"
                dayfactor = 360
            Case "362"
                dayfactor = 360
                If dtotaldays = 29 Then
                    dtotaldays = 28
                End If
            Case "365"
                dayfactor = 365
                If dtotaldays = 29 Then
                    dtotaldays = 28
                End If
            Case "366"
                If DateTime.IsLeapYear(CInt(smonth.Substring(6, 4))) Then
                    dayfactor = 366
                Else
                    dayfactor = 365
                End If
            Case Else
        End Select
        If samRecord(56) = "Y" Then
            If CInt(samRecord(60)) <> 0 Then
                If iPaymentnumber = 1 Then
                    If CInt(samRecord(60)) > 0 Then
                        dtotaldays = CDbl(samRecord(60))
                    Else
                        dtotaldays += CDbl(samRecord(60))
                        If dtotaldays < 0 Then
                            dtotaldays = 0
                        End If
                    End If
                End If
            End If
        End If

        pfunCalculate365InterestForVALREREL501 = CDbl(Format(((dbal1 * drate1 * dtotaldays) / dayfactor), "#,##0.00"))
        smLoanNumeratorDenominator = Format(dtotaldays, "0#") & Format(dayfactor, "###")
    End Function
    ''' <summary>
    ''' Present value of DTerm payments of Dpmt at annual percent Drate, using (i + 1 - (1+i)^(1-n))
    ''' / (i * (1 + days*rate/yeardays)) with i = rate / payments a year. Example: 100 a month for
    ''' 12 months at 12% on 360 days gives i = 0.01 and about 1125.51. A term of 0 or less returns
    ''' 0. -1 marks a bad payment count, year days other than 360 or 365, or an unusable result, and
    ''' -2 a 360-day schedule with no period length.
    ''' </summary>
    Friend Function modfunFASBCalculateBalance(ByVal Dpmt As Double, ByVal Drate As Double, ByVal DTerm As Double, ByVal sPmtsAYear As String, ByVal sYearDays As String) As Double
        'initial calculation of loan balance based on loan factors
        Dim inyr As Double
        Dim indays As Double
        Dim dyeardays As Double
        Dim DBal As Double

        If DTerm <= 0 Then
            Return 0
        End If
        ' Allow for a zero rate time payment amount
        If (Drate = 0.0) And bFASBZERORATEOKAY Then
            Try
                Return CDbl(Format(Dpmt * DTerm, "##0"))
            Catch
            End Try

        End If

        If pfunIsThis365Loan(samRecord(51)) Then
            Drate = pfunModify365Rate(Drate)
        End If

        If Trim(sPmtsAYear) = "" Then
            sPmtsAYear = "12"
        End If
        If Trim(sYearDays) = "" Then
            sYearDays = "360"
        End If
        '
        '   FNA ( DAYS, RATE, PERIODS )
        '
        '    where    TERM STARTS AT PERIOD 0 AT TERM BEGIN
        '             the rate is simple period rate
        '             the year count is the periods in a year
        '             FNA = (RATE/YEARS)+1-((RATE/YEARS)+1)**(1-TERM)/(RATE/YEARS*(1+INDAYS*RATE/INYR))
        DBal = -1
        inyr = 0.0#
        Try
            inyr = CDbl(sPmtsAYear)
        Catch
            Return -1
        End Try
        dyeardays = 360
        indays = 0
        ' Days per period are fixed lengths on a 360-day year (30 for monthly, 14 for 26 a year,
        ' and so on), or 365 divided by the payments a year on a 365-day year.
        Select Case sYearDays
            Case "360"
                Select Case sPmtsAYear
                    Case "12"
                        indays = 30
                    Case "1"
                        indays = 360
                    Case "26"
                        indays = 14
                    Case "2"
                        indays = 180
                    Case "3"
                        indays = 120
                    Case "4"
                        indays = 90
                    Case "6"
                        indays = 60
                    Case Else
                        Return -2
                End Select
            Case "365"
                indays = 365 / inyr
                dyeardays = 365
            Case Else
                Return -1
        End Select
        Try
            Drate = Drate / 100
            DBal = Dpmt * ((Drate / inyr) + 1 - ((1 + (Drate / inyr)) ^ (1 - DTerm))) / ((Drate / inyr) * (1 + (indays * Drate / dyeardays)))
            ' Not (x >= 0) is also true for NaN, so an undefined result becomes -1 just as a
            ' negative one does.
            If Not (DBal >= 0) Then
                DBal = -1
            End If
            DBal = CDbl(Format(DBal, "0.00"))
        Catch
            DBal = -1
        End Try

        Return modfunFASBRound(DBal)
    End Function
    ' CALCULATES LOAN PAYMENT ======= =LX(NUMBER,#1,#2)
    '
    Friend Function modfunFASBCalculatePayment(ByVal DBal As Double, ByVal Drate As Double, ByVal DTerm As Double, ByVal sPmtsAYear As String) As Double
        Dim fna As Double

        fna = 0
        ' Allow for a zero rate time payment amount
        If (Drate = 0.0) And bFASBZERORATEOKAY Then
            Try
                Return CDbl(Format(DBal / DTerm, "##0.00"))
            Catch
            End Try
        End If

        If pfunIsThis365Loan(samRecord(51)) Then
            Drate = pfunModify365Rate(Drate)
        End If

        ' The payments-per-year string is converted outside the Try, so it must be numeric.
        Dim dPayPerYear As Double = CDbl(sPmtsAYear)
        Try
            Dim dForMonth As Double = Drate / 100
            fna = dForMonth * (DBal / dPayPerYear) / (1 - ((1 + (dForMonth / dPayPerYear)) ^ (-(DTerm))))
        Catch
            fna = -1
        End Try

        If Not (fna >= 0) Then
            fna = -1
        End If

        Return fna
    End Function

    ''' <summary>
    ''' One period's interest from a backslash-delimited string of balance, percent rate, year days
    ''' and payments a year. Example: 1000\12\360\12 gives 1000 * 0.12 * 30 / 360 = 10.00. Year days
    ''' other than 360 or 365, or an unlisted payment count on 360 days, leave the period at 0 days
    ''' and return 0. Missing or non-numeric parts return -1.
    ''' </summary>
    Friend Function modfunFASBcalculate1month(ByVal svar As String) As Double
        modfunFASBcalculate1month = -1
        Try
            Dim asvar() As String = Split(svar, "\", -1, CompareMethod.Text)
            Dim dbal As Double = CDbl(asvar(0))
            Dim drate As Double = CDbl((asvar(1)))
            drate = drate / 100
            Dim ddays As Double = CDbl(asvar(2))
            Dim dppy As Double = CDbl(asvar(3))
            Dim dmonthdays As Double = 0
            Select Case ddays
                Case 360
                    Select Case dppy
                        Case 12 'a month
                            dmonthdays = 30
                        Case 1  'a year
                            dmonthdays = 360
                        Case 2  'a half-year
                            dmonthdays = 180
                        Case 4  'a quarter
                            dmonthdays = 90
                    End Select
                Case 365
                    dmonthdays = 365 / dppy
            End Select
            modfunFASBcalculate1month = dbal * drate * dmonthdays / ddays
            modfunFASBcalculate1month = CDbl(Format(modfunFASBcalculate1month, "#,##0.00"))
        Catch
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Recomputes the balance a loan should have on sFASBCalcThruDate, from its payment date (field
    ''' 3), term (field 7), payment (field 2) and rate (field 1). Elapsed time becomes whole payment
    ''' periods. If that count reaches the term the result is 0; otherwise the balance of the
    ''' remaining periods is returned, but only when it is below dCurBal. A zero dCurBal or no
    ''' elapsed time returns dCurBal, and any error returns -1.
    ''' </summary>
    Friend Function modfunFASBCurrentBalanceCalculated(ByVal dCurBal As Double) As Double
        Dim Dppy As Double
        Dim dpaytime As Double
        Dim inper As Integer
        Dim dbalwithfraction As Double
        Dim dbal As Double

        iFASBOddMonths = 0

        If dCurBal = 0 Then
            Return dCurBal
        End If
        Try
            Dim ddays As Double
            Dim dppd As Double
            Dppy = 12
            ' 12 being 14 for odd months
            If CDec(samRecord(20)) > 12 Then
                ddays = modCalcTime(modGetDate(samRecord(3), True), modGetDate(sFASBCalcThruDate, True), 3)
                ddays = ddays + 1
                Dppy = 14
            Else
                ddays = modCalcTime(modGetDate(samRecord(3), True), modGetDate(sFASBCalcThruDate, True), 1)
                ddays = ddays + 1
                ddays = ddays * 30
                dppd = System.Convert.ToDouble(CDec(samRecord(20)))
                Dppy = 360 / dppd
            End If
            If ddays <= 0 Then
                Return dCurBal
            End If
            dpaytime = CDbl(Format(ddays / Dppy, "##0.00"))

            ' inper is the whole number of elapsed periods. Example: quarterly (90 days a period)
            ' with modCalcTime returning 7 gives (7+1)*30 = 240 days, or 2.67 periods, so inper =
            ' 2.
            inper = CInt(Format(dpaytime - (dpaytime Mod 1), "##0"))
            dbalwithfraction = CInt(samRecord(7))
            If inper >= dbalwithfraction Then
                dCurBal = 0
                Return dCurBal
            End If
            dbalwithfraction = dbalwithfraction - inper
            dbal = modfunFASBCalculateBalance(CDbl(samRecord(2)), CDbl(samRecord(1)), dbalwithfraction, samRecord(20), samRecord(21))
            If (dbal < dCurBal) Then
                ' Odd months are the days past the last full period divided by 30, e.g. (240 -
                ' 2*90)/30 = 2. They are recorded only when the recalculated balance is the one
                ' returned.
                If CDec(samRecord(20)) < 12 Then
                    ' Calculating the loan balance - odd months left over after the last full payment period
                    iFASBOddMonths = CInt((ddays - inper * Dppy) / 30)
                End If
                Return dbal
            End If
        Catch
            Return -1
        End Try
        Return dCurBal
    End Function
    '
    Friend Function modfunFASBCreateFirstPaidToDate(ByVal sDate As String, ByVal sPaymentsPerYear As String) As String
        '   FIGURES THE PAID TO DATE ON AMORT FROM THE FIRST TERM DATE
        '       THIS WORKS ON MONTHLY BASIS
        '
        '   date is origination date or first payment date
        '   sPaymentsperyear is number of payments per year rounded to nearest integer
        Dim dppd As Double
        Dim nmake As Integer
        Dim sdatef As String
        sdatef = sDate

        Try

            dppd = 12
            ' Moves the date back one period. Schedules above 12 payments a year go back 14 in
            ' unit 3 of modAddTime; all others go back 12 / payments a year in unit 1, e.g. 3 for
            ' quarterly. The second path also clamps the day to 28. With field 56 set to Y the
            ' date is neither moved nor clamped. Any error returns the date as given.
            If CDec(sPaymentsPerYear) > 12 Then
                nmake = -14
                Return ChangeDateToMDY(modAddTime(modGetDate(sDate, True), nmake, 3))
            End If

            Try
                dppd = System.Convert.ToDouble(CDec(sPaymentsPerYear))
            Catch
                dppd = 12
            End Try
            ' CInt rounds the period length, so 5 payments a year gives 12/5 = 2.4, stepped as 2.
            nmake = CInt(12 / dppd) * -1


            If samRecord(56) <> "Y" Then
                sdatef = ChangeDateToMDY(modAddTime(modGetDate(sDate, True), (nmake), 1))
            End If
            Return modfunFASBcheckfor28th(sdatef)
        Catch
            Return sDate
        End Try
    End Function
    ''' <summary>
    ''' Moves a date forward one period, by 14 in unit 3 for more than 12 payments a year, otherwise
    ''' by 12 / payments a year in unit 1. The month-by-month EIR solver passes "12" to step one
    ''' month at a time. No 28th clamp is applied, and any error returns the date unchanged.
    ''' </summary>
    Friend Function modfunFASBBumpPaidToDate(ByVal sDate As String, ByVal sPaymentsPerYear As String) As String
        '   FIGURES THE PAID TO DATE ON AMORT FROM THE FIRST TERM DATE
        '       THIS WORKS ON MONTHLY BASIS
        '
        '   date is origination date or first payment date
        '   sPaymentsperyear is number of payments per year rounded to nearest integer
        '           MAX PAYMENT DATE
        '           DPPD DAYS PER PERIOD
        '           
        Dim dppd As Double
        Dim MaxTerm As Integer

        Try
            dppd = 12
            If CDec(sPaymentsPerYear) > 12 Then
                MaxTerm = 14
                Return ChangeDateToMDY(modAddTime(modGetDate(sDate, True), MaxTerm, 3))
            End If

            Try
                dppd = System.Convert.ToDouble(CDec(sPaymentsPerYear))
            Catch
                dppd = 12
            End Try
            MaxTerm = CInt(12 / dppd)
            Return ChangeDateToMDY(modAddTime(modGetDate(sDate, True), MaxTerm, 1))
        Catch
            Return sDate
        End Try
    End Function
    ''' <summary>
    ''' imError is cleared first so callers can test it afterwards; a blank date yields
    ''' sFASBImportBeginDate without being checked.
    ''' </summary>
    Friend Function pfunFASBTestBeginDate(ByVal sDate As String) As String
        imError = 0
        If Trim(sDate) = "" Then
            Return sFASBImportBeginDate
        End If
        Return ModDataTestImportDate(sDate)
    End Function
    ''' <summary>
    ''' Expects at least five characters with the day at positions 3-4. Days 29 to 31, compared as
    ''' two-character strings, become 28, so monthly steps land on a day that every month has. Field
    ''' 56 set to Y keeps the day.
    ''' </summary>
    Friend Function modfunFASBcheckfor28th(ByVal sdate As String) As String
        If sdate.Substring(3, 2) > "28" Then
            If samRecord(56) <> "Y" Then
                sdate = sdate.Substring(0, 3) & "28" & sdate.Substring(5)
            End If
        End If
        Return sdate
    End Function
    ''' <summary>
    ''' Validates and normalizes the unpacked record in place and stops at the first problem, adding
    ''' one message to alFASBErrors prefixed with srow and returning False. It checks the ID,
    ''' payment date, rate, calculation method, effective rate, payments a year and day-count
    ''' denominator. It also computes a requested original balance and fixes amount formats, and
    ''' when rate adjustment is allowed it checks reprice values and the payoff date.
    ''' </summary>
    Friend Function MyTestLoanSamRecord(ByVal srow As String) As Boolean
        ' Assume the current imported row has been unpacked
        Dim iRowX As Integer
        Dim bOkay As Boolean
        bOkay = True
        If Trim(samRecord(30)) = "" Then
            alFASBErrors.Add(srow & "ID Record number can not be blank")
            Return False
        End If
        ' Payment number, starting balance and payment amount should be consistent
        If Trim(samRecord(3)) = "" Then
            alFASBErrors.Add(srow & "Payment Date can not be blank")
            Return False
        End If
        ' ModDataTestImportDate reports failure through imError, which is read immediately after
        ' the call.
        samRecord(3) = ModDataTestImportDate(samRecord(3))
        If imError Then
            alFASBErrors.Add(srow & "Invalid Payment Date: " & samRecord(3))
            Return False
        End If
        samRecord(3) = modfunFASBcheckfor28th(samRecord(3))

        Dim drate As Double
        drate = -1
        Try
            drate = CDbl(samRecord(1))
            ' Rates are percents, so 100 or more, negatives and non-numbers are all rejected.
            If drate >= 100 Then
                drate = -1
            End If
        Catch
            drate = -1
        End Try
        If drate < 0 Then
            alFASBErrors.Add(srow & "Invalid Rate: " & samRecord(1))
            Return False
        End If
        ' Methods 3 and 4 also need a valid imported effective rate in field 16, methods 1 and 2
        ' need nothing more, and any other method code is rejected.
        Select Case samRecord(14)
            Case "1", "2"
            Case "3", "4"
                Dim dRateField As Double
                dRateField = -1
                Try
                    dRateField = CDbl(samRecord(16))
                    If dRateField >= 100 Then
                        dRateField = -1
                    End If
                Catch
                    dRateField = -1
                End Try
                If dRateField < 0 Then
                    alFASBErrors.Add(srow & "Invalid imported Effective Rate: " & samRecord(16))
                    Return False
                End If
            Case Else
                alFASBErrors.Add(srow & "Invalid Calculation Method: " & samRecord(14))
                Return False
        End Select

        Select Case samRecord(20)
            Case "1", "2"
            Case "3", "4"
            Case "6", "12"
            Case "26", "52"
            Case Else
                alFASBErrors.Add(srow & "Invalid Payments per year: " & samRecord(20))
                Return False
        End Select
        ' Outside one named layout, a non-monthly schedule with a blank, zero or unreadable
        ' payment is treated as monthly.
        If Trim(samRecord(20)) <> "12" Then
            Select Case sFASBImportTableName
                Case "ALTAVIK"
                Case Else
                    Try
                        If Trim(samRecord(2)) <> "" Then
                            If CDbl(samRecord(2)) = 0 Then
                                samRecord(20) = "12"
                            End If
                        Else
                            samRecord(20) = "12"
                        End If
                    Catch ex As Exception
                        samRecord(20) = "12"
                    End Try
            End Select
        End If
        Select Case samRecord(21)
            Case "360", "365", "366"
            Case Else
                alFASBErrors.Add(srow & "Invalid 360/365/366 Denominator: " & samRecord(21))
                Return False
        End Select

        ' C in field 19 asks for the original balance to be computed. The term in field 7 is
        ' counted in months and is turned into payments first, e.g. 36 months at 4 payments a year
        ' gives 36 / 3 = 12 payments. The result also fills field 27, and field 29 when that field
        ' holds C too.
        If UCase(samRecord(19)) = "C" Then
            '        amort calculate original
            Try
                Dim dbal As Double = CDbl(samRecord(7))
                Dim dpmt As Double = CDbl(samRecord(2))
                Dim drate2 As Double = CDbl(samRecord(1))
                Dim dnum As Double = CDbl(samRecord(20))
                If dnum <> 12 Then
                    dbal = dbal / (12 / dnum)
                End If
                Dim dcalcbal As Double = modfunFASBCalculateBalance(dpmt, drate2, dbal, samRecord(20), samRecord(21))
                If dcalcbal <= 0 Then
                    alFASBErrors.Add(srow & "Unable to calculate Original Loan Balance of ""C"" using Term, Payment and Rate of " & samRecord(7) & ", " & samRecord(2) & ", " & samRecord(1) & ".")
                    Return False
                End If
                samRecord(19) = Format(dcalcbal, "#,##0.00")
                samRecord(27) = samRecord(19)
                If UCase(samRecord(29)) = "C" Then
                    samRecord(29) = samRecord(19)
                End If
            Catch
                alFASBErrors.Add(srow & "Unable to calculate Original Loan Balance of ""C"" using Term, Payment and Rate of " & samRecord(7) & ", " & samRecord(2) & ", " & samRecord(1) & ".")
                Return False
            End Try

        End If
        ' Check amounts and make sure each amount has two decimal places

        Try
            Dim stemp As Double

            ' Reduce the length of all amounts to proper size

            For iRowX = 1 To 29
                Select Case iRowX
                    Case 1, 16, 32
                        If CDbl(samRecord(iRowX)) < 0 Then
                            stemp = CDbl(samRecord(iRowX)) * -1
                            samRecord(iRowX) = Format(stemp, "#0.00000")
                        Else
                            samRecord(iRowX) = Format(CDbl(samRecord(iRowX)), "#0.00000")
                        End If
                    Case 2, 4, 5, 8, 19, 27, 29
                        If CDbl(samRecord(iRowX)) < 0 Then
                            stemp = CDbl(samRecord(iRowX)) * -1
                            samRecord(iRowX) = Format(stemp, "#,##0.00")
                        Else
                            samRecord(iRowX) = Format(CDbl(samRecord(iRowX)), "#,##0.00")
                        End If

                    Case 7
                        If CDbl(samRecord(iRowX)) < 0 Then
                            stemp = CDbl(samRecord(iRowX)) * -1
                            samRecord(iRowX) = Format(stemp, "#0")
                        Else
                            samRecord(iRowX) = Format(CDbl(samRecord(iRowX)), "#0")
                        End If
                End Select
            Next
        Catch
            alFASBErrors.Add(srow & "Error occurred making this value consistent: " & saFName(iRowX) & "  " & samRecord(iRowX))
            Return False
        End Try

        If bFASBAllowLoanRateAdjustment Then
            ' Perform Reprice options and test
            Try
                ' Field 31 is the reprice payment number: 0 means none, and the maximum is the
                ' term. The 26-payment schedule cannot reprice at payment 1.
                Dim dAdjust As Double = CDbl(samRecord(31))
                If dAdjust < 0 Or dAdjust > CDbl(samRecord(7)) Then
                    alFASBErrors.Add(srow & "Invalid Reprice Payment number: " & samRecord(31))
                    Return False
                End If
                If dAdjust = 1 And samRecord(20) = "26" Then
                    alFASBErrors.Add(srow & "If active, Reprice payment number must be greater than 1: " & samRecord(31))
                    Return False
                End If
                samRecord(31) = Format(dAdjust, "#0")

                ' Adjust the effective rate in memory only.

                If dAdjust > 0 Then
                    Try
                        dAdjust = CDbl(samRecord(32))
                    Catch
                        alFASBErrors.Add(srow & "Invalid Reprice value: " & samRecord(32))
                        Return False
                    End Try
                Else
                    dAdjust = 0
                End If

                ' Afterwards samRecord(33) holds the adjustment, samRecord(34) a copy of the
                ' payment, and samRecord(35) the repriced rate. A nonzero adjustment must keep
                ' the new rate above 0 and below 100.
                drate = CDbl(samRecord(1))
                If dAdjust <> 0 Then
                    If drate + dAdjust <= 0 Then
                        alFASBErrors.Add(srow & "Reprice will set Rate <= zero: " & samRecord(32))
                        Return False
                    End If
                    If drate + dAdjust >= 100 Then
                        alFASBErrors.Add(srow & "Reprice will set Rate > 100%: " & samRecord(32))
                        Return False
                    End If
                End If
                samRecord(33) = Format(dAdjust, "#0.00000")
                samRecord(34) = samRecord(2)
                samRecord(35) = Format(drate + dAdjust, "#0.00000")
            Catch
                alFASBErrors.Add(srow & "Invalid Reprice values")
                Return False
            End Try

            ' Test effective PayOff Date
            ' Test and reformat date as mm/dd/yyyy
            If samRecord(36) <> "" Then
                samRecord(36) = ModDataTestImportDate(samRecord(36))
                If imError Then
                    alFASBErrors.Add(srow & "Invalid Payoff Date: " & samRecord(36))
                    Return False
                End If
                samRecord(36) = modfunFASBcheckfor28th(samRecord(36))
                Try
                    ' A payoff whose characters 3-4 read 01 is moved to the 15th; any failure in
                    ' this step is ignored.
                    If samRecord(36).Substring(3, 2) = "01" Then
                        Dim sPayOffDate As String
                        sPayOffDate = samRecord(36)
                        samRecord(36) = sPayOffDate.Substring(0, 3) & "15/" & sPayOffDate.Substring(6)
                    End If
                Catch ex As Exception

                End Try

            End If
        End If
        Return bOkay
    End Function
    ''' <summary>
    ''' Turns one import row into the shared samRecord array. The row is split on cmChar and
    ''' samRecord is reset to defaults. Columns are then copied in by the column matrix or a
    ''' built-in layout, the layout's cleanup runs, and MyTestLoanSamRecord validates the result.
    ''' bUnpackedOkay is the success flag, bIAmEmptyLine marks a skipped blank row, and errors go to
    ''' alFASBErrors with sbad as the row prefix.
    ''' </summary>
    Friend Sub modsubFASBUnpackImportRecord(ByVal oImportRecord As Object, ByVal sbad As String)
        Dim asplit() As String
        Dim iRowX As Integer

        bUnpackedOkay = False
        bIAmEmptyLine = False
        Try
            asplit = Split(CStr(oImportRecord), cmChar, -1, CompareMethod.Text)
        Catch
            alFASBErrors.Add(sbad & "ErrorCode 020: Contains invalid data.")
            Exit Sub
        End Try
        ' A row whose first column is blank counts as an empty line only when it has more than one
        ' column; a single-column row is still unpacked.
        If UBound(asplit) > 0 Then
            If Trim(asplit(0)) = "" Then
                bIAmEmptyLine = True
                Exit Sub
            End If
        End If

        ' Initialize the Data Standard array
        ReDim samRecord(imMaxFields)
        ' Defaults are 0.00000 for rates, 0.00 for money fields, 0 for terms, 12 payments a year,
        ' 360 days and method 1. Fields 9 and 10 get Debit and Credit, and field 3 gets the import
        ' begin date. Element 0 is left Nothing by the ReDim.
        For iRowX = 1 To imMaxFields
            Select Case iRowX
                Case 1, 16  'APR=Annual Percent Rate && Effective Yield APR
                    samRecord(iRowX) = "0.00000"
                Case 2, 4, 5, 8, 19, 24, 25, 26, 27, 29 ' payment amount and misc fees 
                    samRecord(iRowX) = "0.00"
                Case 9
                    samRecord(iRowX) = "Debit"
                Case 10
                    samRecord(iRowX) = "Credit"
                Case 20 'Number in 'PaymentsPerYear'
                    samRecord(iRowX) = "12"
                Case 7, 28  'Current loan'Term' && Remaining loan Term
                    samRecord(iRowX) = "0"
                Case 3  'Next payment date as MM DD YYYY
                    samRecord(iRowX) = sFASBImportBeginDate
                Case 14 'Calculation Method
                    samRecord(iRowX) = "1"
                Case 21 'Number in Number of days in the year
                    samRecord(iRowX) = "360"
                Case Else
                    samRecord(iRowX) = ""
            End Select
        Next

        If sFASBColumnMatrix = "" Then
            Select Case UCase(sFASBImportTableName)
                Case "STANDARD"
                    If almRecords.Count < 3 Then
                        MsgBox("Pat, this is the old routine")
                    End If
                    ' The standard layout needs at least eight columns: ID, date, term, fields 4
                    ' and 5, original balance, rate and payment. Blank cells keep the defaults.
                    If UBound(asplit) >= 7 Then
                        samRecord(30) = Trim(asplit(0))
                        If Trim(asplit(1)) <> "" Then
                            samRecord(3) = Trim(asplit(1))
                        End If
                        If Trim(asplit(2)) <> "" Then
                            samRecord(7) = Trim(asplit(2))
                        End If
                        If Trim(asplit(3)) <> "" Then
                            samRecord(4) = Trim(asplit(3))
                        End If
                        If Trim(asplit(4)) <> "" Then
                            samRecord(5) = Trim(asplit(4))
                        End If
                        If Trim(asplit(5)) <> "" Then
                            samRecord(19) = Trim(asplit(5))
                        End If
                        If Trim(asplit(6)) <> "" Then
                            samRecord(1) = Trim(asplit(6))
                        End If
                        If Trim(asplit(7)) <> "" Then
                            samRecord(2) = Trim(asplit(7))
                        End If
                    Else
                        alFASBErrors.Add(sbad & "ErrorCode 021: Contains insufficient number of columns.")
                        Exit Sub
                    End If
                Case "TORVOVIK"
                    If pfunFASBTORVOVIK(sbad, oImportRecord) = False Then
                        Exit Sub
                    End If

                Case Else
                    alFASBErrors.Add("ErrorCode 022: SYSTEM ERROR. Can't find BELTERA assigned value for sFASBImport: " & sFASBImportTableName)
                    Exit Sub
            End Select

        Else
            ' The excel spreadsheet column letter is in the saffmatrix
            Dim asplit2() As String
            ' Each matrix entry's position selects the target field, and its letter selects the
            ' source column. Position 0 fills the ID in field 30, 1 the date in 3, 6 the rate in
            ' 1, 7 the payment in 2, 11 the payments a year in 20, and so on. Example: A\B copies
            ' column A to field 30 and column B to field 3.
            asplit2 = Split(sFASBColumnMatrix, "\", -1, CompareMethod.Text)
            ' At least two entries are needed; a single entry is reported as too few columns.
            If UBound(asplit2) >= 1 Then
                Dim icolx As Integer
                Dim iExcelCol As Integer
                Dim idesign As Integer
                For icolx = 0 To UBound(asplit2)

                    If Trim(asplit2(icolx)) <> "" Then
                        iExcelCol = modfunGetSSColumnNumber((asplit2(icolx)))
                        ' The column number is one-based and the split array zero-based, hence the
                        ' minus one. A letter past the row's last column rejects the row.
                        iExcelCol -= 1
                        If iExcelCol >= 0 And iExcelCol <= UBound(asplit) Then
                            idesign = 0
                            Select Case icolx
                                Case 0
                                    idesign = 30 ' bank loan number
                                Case 1
                                    idesign = 3 ' date
                                Case 2
                                    idesign = 7 ' number of payments
                                Case 3
                                    idesign = 4 ' amortization type
                                Case 4
                                    idesign = 5 ' amortization type
                                Case 5
                                    idesign = 19 ' original loan amount
                                Case 6
                                    idesign = 1 ' rate
                                Case 7
                                    idesign = 2 ' pmt amount
                                Case 8
                                    idesign = 13 ' pmt amount
                                Case 9 ' calc method
                                    idesign = 14
                                Case 10 ' disc/prem amount
                                    idesign = 29
                                Case 11 ' payments per year
                                    idesign = 20
                                ' Position 12 is a flag column: Y turns on
                                ' bFASBCalculateCurrentBalance, and the cell is then blanked so it
                                ' is not copied into the record.
                                Case 12
                                    If Trim(asplit(iExcelCol)) <> "" Then
                                        If UCase(asplit(iExcelCol)) = "Y" Then
                                            bFASBCalculateCurrentBalance = True
                                            asplit(iExcelCol) = ""
                                        End If
                                    End If
                            End Select
                            ' Blank cells leave the default in place.
                            If Trim(asplit(iExcelCol)) <> "" Then
                                samRecord(idesign) = Trim(asplit(iExcelCol))
                            End If
                        Else
                            alFASBErrors.Add(sbad & "ErrorCode 021: Insufficient columns.  Requested column " & modfunGetSSColumn(iExcelCol + 1) & " does not exist.")
                            Exit Sub
                        End If
                    End If
                Next
                ' Final cleanup of each table type.  Traps errors and customer specific needs.
                Select Case sFASBImportTableName
                    ' Cleanup for one layout turns off the rate-adjustment checks for the rest of
                    ' the run and reads column 8, where a value of 8 marks a 26-payment schedule
                    ' and an unreadable value sets 12.
                    Case "ALTAVIK"
                        bFASBAllowLoanRateAdjustment = False
                        Try
                            If UBound(asplit) > 7 Then
                                If Trim(asplit(8)) <> "" Then
                                    Try
                                        If CInt(asplit(8)) = 8 Then
                                            ' Special bi-weekly code
                                            samRecord(20) = "26"
                                        End If
                                    Catch
                                        samRecord(20) = "12"
                                    End Try
                                End If
                            End If
                        Catch
                        End Try
                    Case "COMMON"
                        ' Set the current original balance equal to the present balance
                        samRecord(27) = samRecord(19)
                    Case "COMMONBALLOON"
                        ' Balloon loan code
                        samRecord(15) = "B"
                        samRecord(29) = samRecord(19)
                        samRecord(27) = samRecord(19)
                    Case Else
                End Select
            Else
                alFASBErrors.Add(sbad & "ErrorCode 021: Contains insufficient number of columns.")
                Exit Sub
            End If
        End If

        ' Balloon rows (B in field 15) also have their payment checked against one period's
        ' interest before the row counts as unpacked.
        If MyTestLoanSamRecord(sbad) Then

            ' calculate rate calculation b
            If UCase(samRecord(15)) = "B" Then
                ' calculate one month's payment and verify on input file
                If modfunFASBcalculateOneMonthInterest() = "?" Then
                    alFASBErrors.Add(sbad & "Could not calculate 1 month interest using " & samRecord(29) & ", " & samRecord(1))
                    Exit Sub
                End If
            End If
            bUnpackedOkay = True

        End If

    End Sub
    ''' <summary>
    ''' Interest on the field 29 balance for one period: the percent rate times 14/365 for 26
    ''' payments a year, otherwise times 1 / payments a year. Example: 12000 at 6% monthly is 12000
    ''' * 0.005 = 60.00, and a payment at or below that is raised to 60.00. Returns OK, or ? when a
    ''' field is not numeric.
    ''' </summary>
    Friend Function modfunFASBcalculateOneMonthInterest() As String
        Try
            Dim dlgth As Double = CDbl(samRecord(29))
            Dim drate1 As Double = CDbl(samRecord(1))
            Dim dfraction As Double
            If samRecord(20) = "26" Then
                dfraction = (14 / 365)
            Else
                dfraction = (12 / CDbl(samRecord(20))) * (1 / 12)
            End If
            drate1 = drate1 * dfraction
            Dim dpmts As Double = CDbl(Format(((dlgth * (drate1 / 100)) / 1), "#,##0.00"))
            If CDbl(samRecord(2)) <= dpmts Then
                samRecord(2) = Format(dpmts, "#,##0.00")
            End If
            Return "OK"
        Catch
            Return "?"
        End Try
    End Function
    ''' <summary>
    ''' Import layout backed by a rate file. On first use the file is loaded into parallel key and
    ''' data lists, keyed by the year-month of each row's first column. Each import row needs ten
    ''' columns and sets the ID, date, term, original balance, rate, payment, 12 payments a year,
    ''' 365 days and field 29. Depending on whether the company entry at (0, 2) contains COSTS,
    ''' field 4 gets the sum of three fee columns or field 5 gets the rate-file value for the row's
    ''' month.
    ''' </summary>
    Private Function pfunFASBTORVOVIK(ByVal sBad As String, ByVal oObj As Object) As Boolean
        Dim asplit() As String
        Dim rowtest As String
        Dim sourcerow As Integer
        Dim imatch As Integer

        If alFASBOther Is Nothing Then
            alFASBOther = New ArrayList
            alFASBOtherKey = New ArrayList
            alFASBOtherData = New ArrayList

            ' The lists created above are replaced by whatever modDataFunReadAnyFile returns.
            alFASBOther = modDataFunReadAnyFile("SevenDollarRates.txt", "Seven dollar rates")

            If alFASBOther.Count > 0 Then
                For sourcerow = 0 To (alFASBOther.Count - 1)
                    Try
                        asplit = Split(CStr(alFASBOther(sourcerow)), cmChar, -1, CompareMethod.Text)
                        ' save the test error message if the date is incorrect
                        rowtest = pfunFASBTestBeginDate(asplit(0))
                        ' Only rows with a valid date are kept, and key and data are added
                        ' together, so the two lists stay aligned index for index.
                        If imError = 0 Then
                            rowtest = modDateYYMM(rowtest)
                            alFASBOtherKey.Add(rowtest)
                            alFASBOtherData.Add(CStr(asplit(1)))
                        End If
                    Catch
                    End Try
                Next
            End If
        End If
        asplit = Split(CStr(oObj), cmChar, -1, CompareMethod.Text)
        If UBound(asplit) >= 9 Then
            samRecord(30) = Trim(asplit(0))
            samRecord(3) = Trim(asplit(1))
            samRecord(7) = Trim(asplit(2))
            samRecord(19) = Trim(asplit(3))
            samRecord(1) = Trim(asplit(4))

            samRecord(2) = Trim(asplit(5))
            samRecord(20) = "12"
            samRecord(21) = "365"
            Try
                Dim dpaymentrate As Decimal
                dpaymentrate = CDec(asplit(9))
                ' Column 9 is stored with two decimals when it is a number and as raw text
                ' otherwise.
                samRecord(29) = Format(dpaymentrate, "#,##0.00")
            Catch
                samRecord(29) = asplit(9)
            End Try
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
            If InStr(UCase(ModCustomer.samCompanies(0, 2)), "COSTS") = 0 Then
                SFASBCategoryIfDeferralZero = "I"
                Try
                    Dim dFeeDec As Decimal
                    dFeeDec = 0
                    If Trim(asplit(6)) <> "" Then
                        dFeeDec = CDec(asplit(6))
                        ' Each fee is cut to at most two decimals before the three are added, e.g.
                        ' 12.3456 becomes 12.35.
                        dFeeDec = CDec(Format(dFeeDec, "##0.##"))
                    End If

                    Dim dInspectionDec As Decimal
                    dInspectionDec = 0
                    If Trim(asplit(7)) <> "" Then
                        dInspectionDec = CDec(asplit(7))
                        dInspectionDec = CDec(Format(dInspectionDec, "##0.##"))
                    End If
                    Dim dOtherDec As Decimal
                    dOtherDec = 0
                    If Trim(asplit(8)) <> "" Then
                        dOtherDec = CDec(asplit(8))
                        dOtherDec = CDec(Format(dOtherDec, "##0.##"))
                    End If
                    samRecord(4) = Format((((dFeeDec + dInspectionDec) + dOtherDec)), "#,##0.00")
                Catch
                    alFASBErrors.Add(sBad & "TORVOVIK Error: Invalid data to calculate Fees")
                    Return False
                End Try
            Else
                SFASBCategoryIfDeferralZero = "E"
                rowtest = pfunFASBTestBeginDate(asplit(1))
                If imError Then
                    rowtest = "NOTAKEY"
                    imError = 0
                Else
                    rowtest = modDateYYMM(rowtest)
                End If
                ' A month missing from the rate file, or an invalid row date, falls back to the
                ' last loaded entry; with an empty file, field 5 keeps 0.00.
                imatch = alFASBOtherKey.IndexOf(rowtest)
                If imatch < 0 Then
                    If alFASBOtherKey.Count > 0 Then
                        imatch = alFASBOtherKey.Count - 1
                    End If
                End If
                If imatch >= 0 Then
                    samRecord(5) = CStr(alFASBOtherData.Item(imatch))
                End If

            End If
        Else
            alFASBErrors.Add(sBad & "ErrorCode 021: Contains insufficient number of columns.")
            Return False
        End If
        Return True

    End Function
    Friend Function modfunFASBCalculateBiWeeklyEIRRate(ByVal DCarrying As Double, ByVal DTerm As Double) As Double

        Dim Drate As Double
        Dim inper As Double
        Dim diff As Double
        Dim iteration As Integer
        Dim icontinue As Integer
        Dim stepdouble As Double
        Dim dguessrate As Double

        Drate = 1
        ' An interest-only loan, where field 29 equals the payment in field 2, returns the loan
        ' rate from field 1 unchanged, as do terms under 3.
        If CDec(samRecord(29)) = CDec(samRecord(2)) Then ' Interest only loan
            Return CDbl(samRecord(1))
        End If
        If DTerm < 3 Then
            Return CDbl(samRecord(1))
        End If

        '       inital approximation
        inper = 0
        diff = 0.01
        iteration = 1
        icontinue = 1
        stepdouble = 0.0073
        dguessrate = 0
        Dim aletpai(1, 1) As Double

        ' compute and return rate
        Try
            Dim i As Double
            Dim j As Integer
            j = 0
            Dim acolletter As New ArrayList
            ReDim aletpai(acolletter.Count, 4)
            inper = acolletter.Count
            For i = 0 To (inper - 1)
                Dim drow() As String = Split(CStr(acolletter(CInt(i))), cmChar, -1, CompareMethod.Text)
                For j = 0 To 3
                    aletpai(CInt(i), j) = CDbl(drow(j))
                Next
            Next
            ' Diff = loan carrying - the PRESENT VALUE of the future cash flows using this correct EIR
            Dim dsalesamount As Double = CDbl(samRecord(19))
            Dim dilb4 As Double = DCarrying - dsalesamount
            Dim dinterestdiff As Double = dilb4
            Dim di1ra As Double = CDbl(samRecord(1)) / 100
            Dim bvaluestart As Boolean = True
            Dim dfourthvaluesamount As Double = 1
            Dim bRising As Boolean = False
            ' The sign of the carrying amount minus field 19 sets the search direction. The first
            ' guess is one point below the loan rate when the carrying amount is higher, and one
            ' point above when it is lower.
            If dilb4 < 0 Then
                dilb4 = dilb4 * -1
                dinterestdiff = dilb4
                bvaluestart = False
                dfourthvaluesamount = -1
                bRising = True
                dguessrate = di1ra + 0.01
            Else
                dguessrate = di1ra - 0.01
            End If

            Dim bLastRising As Boolean = bRising
            stepdouble = 0.001
            Dim diterate As Double = 0
            Dim sdebuglog As String = ""

            Do While icontinue = 1
                dilb4 = dinterestdiff
                For i = 0 To (inper - 1)
                    Dim d0been As Double = aletpai(CInt(i), 0)
                    Dim d1been As Double = aletpai(CInt(i), 1)
                    Dim d2been As Double = aletpai(CInt(i), 2)
                    Dim d3been As Double = aletpai(CInt(i), 3)
                    Dim dcashstillowed As Double = CDbl(Format((d0been + (dilb4 * dfourthvaluesamount)) * dguessrate * d2been / d3been, "#,##0.00"))
                    diterate = CDbl(Format(Math.Abs(d1been - dcashstillowed), "#,##0.00"))
                    dilb4 = CDbl(Format(dilb4 - diterate, "#,#00.00"))
                    If dilb4 < 0 Then
                        Exit For
                    End If
                Next
                If i = inper AndAlso CDbl(Format(Math.Abs(dilb4), "#0.00")) <= diff Then
                    sdebuglog &= smFeed
                    Exit Do
                End If
                iteration = iteration + 1
                If iteration > 1000 Then
                    dguessrate = -10001
                    Exit Do
                End If
                If iteration = 540 Then
                    sdebuglog = ""
                End If
                If bvaluestart Then
                    If dilb4 < 0 Then
                        dguessrate = dguessrate + stepdouble
                        bRising = True
                    Else
                        dguessrate = dguessrate - stepdouble
                        bRising = False
                    End If
                Else
                    If dilb4 < 0 Then
                        dguessrate = dguessrate - stepdouble
                        bRising = False
                    Else
                        dguessrate = dguessrate + stepdouble
                        bRising = True
                    End If
                End If
                ' The step starts at 0.001 and is halved each time the direction flips.
                If bRising <> bLastRising Then
                    stepdouble = stepdouble / 2
                    bLastRising = bRising
                End If
                sdebuglog = sdebuglog & CStr(i) & CStr(cmChar) & bRising.ToString() & CStr(cmChar) & Format(dguessrate * 100, "0.0000000") & smFeed
            Loop
        Catch
            dguessrate = -10001
        End Try
        Drate = 1
        Return CDbl(Format(((dguessrate * Drate) * 100), "0.00000"))
    End Function
    ''' <summary>
    ''' Returns True, after showing a message, when a file date falls in a month ending on or after
    ''' the license expiration; the date holds the year in its first four characters and the month
    ''' in the next two. Short-file mode, a blank or fixed no-limit expiration, a missing renewal
    ''' code, a blank file date and any conversion error all return False.
    ''' </summary>
    Friend Function pfunTestImportToLicenseExpirationDate(ByVal sFileDate As String) As Boolean
        Dim bOffense As Boolean = False
        If ModCustomer.bShortFile Then
            Return False
        End If
        If ModCustomer.smExpirationDate = "" Or ModCustomer.smExpirationDate = "12/31/2199" Then
            ' PayLater will be ALLOWED without ANY restriction, any time
            Return False
        End If
        If ModCustomer.smRenewalCode = "" Then
            ' Not missing information, customer is NOT licensed so allow Later payments for a one-year free trial
            Return False
        End If

        If sFileDate = "" Then
            Return False
        End If

        Try
            ' The file month becomes day 31 of that month in mm/31/yyyy form, so the month as a
            ' whole is compared with the expiration.
            If modDateYYYY(sFileDate.Substring(4, 2) & "/31/" & sFileDate.Substring(0, 4)) >= modDateYYYY(ModCustomer.smExpirationDate) Then
                bOffense = True
                Dim sCauseMessage As String = smFeed
                sCauseMessage &= "File import date must be less than license expiration date: " & ShowAnyDate(ModCustomer.smExpirationDate) & "." & smFeed
                sCauseMessage &= smFeed
                ModForm.qsubOK(sCauseMessage, "Invalid file import date")

            End If
        Catch ex As Exception
            ex.ToString()
        End Try

        Return bOffense
    End Function

    ''' <summary>
    ''' Clears the report view state (columns, rows, notes, sort layout) before an upload file is
    ''' made, so that it is not built on the columns of the report printed before it.
    ''' </summary>
    Friend Sub modListViewInitializePrint()
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""
    End Sub

    ' Shared by the Report Options screens (FormReport, FormReportU04, and FormReportFASB for loans,
    ' FormReportFASBbond for bonds): the Field Filters, the subtotal fields of a Print Work preset and the month steps.

    ''' <summary>
    ''' One field against its Filter values (one a line): a record passes when it matches one of
    ''' the plain or ?contains values, every &gt; and &lt; value, and no -exclude value. A first line
    ''' "#start.length" tests part of the value, "#n" the n-th hyphenated (for GL numbers also space or dot) part.
    ''' </summary>
    Friend Function pfunFieldMeetsFilter(ByVal iFld As Integer, ByVal sFieldValue As String, ByVal sFilter As String) As Boolean
        ' Fields typed M, N or R compare as numbers, unless a # selector below picks out part of
        ' the value.
        Dim sValue As String = Trim(sFieldValue)
        Dim bNumeric As Boolean = saFType(iFld) = "M" Or saFType(iFld) = "N" Or saFType(iFld) = "R"
        ' Filter lines are split on carriage returns after line feeds are removed. Leading blank
        ' lines are skipped, and a filter with no non-blank line passes every record.
        Dim saLines() As String = Split(Replace(sFilter, vbLf, ""), vbCr)
        Dim iFirst As Integer = 0
        Do While iFirst <= UBound(saLines) AndAlso Trim(saLines(iFirst)) = ""
            iFirst += 1
        Loop
        If iFirst > UBound(saLines) Then Return True
        Dim sFirst As String = Trim(saLines(iFirst))
        ' Example: #3.2 on ABCDE tests CD. A length of 99, or one that runs past the end, takes
        ' the rest, and a start before 1 or past the end tests an empty value. #2 on 100-20-300
        ' tests 20, and for fields 9 to 11 spaces and dots also split parts.
        If sFirst.StartsWith("#") Then
            Dim sa() As String = Split(sFirst.Substring(1), ".")
            If UBound(sa) >= 1 Then
                Dim iStart As Integer = CInt(Val(sa(0)))
                Dim iLen As Integer = CInt(Val(sa(1)))
                If iStart < 1 Or Len(sValue) < iStart Then
                    sValue = ""
                ElseIf iLen = 99 Or iStart - 1 + iLen > Len(sValue) Then
                    sValue = sValue.Substring(iStart - 1)
                Else
                    sValue = sValue.Substring(iStart - 1, iLen)
                End If
            Else
                Dim iPart As Integer = CInt(Val(sa(0)))
                Dim sParts As String = sValue
                If iFld >= 9 And iFld <= 11 Then sParts = sParts.Replace(" ", "-").Replace(".", "-")
                Dim saParts() As String = Split(sParts, "-")
                If iPart >= 1 And iPart - 1 <= UBound(saParts) Then sValue = saParts(iPart - 1) Else sValue = ""
            End If
            bNumeric = False
            iFirst += 1
        End If

        ' Exclusion and range lines reject at once. Include lines (plain values and ? lines) only
        ' set bIncluded, so the record passes if any include matched or there were none. ?BLANK
        ' and ?VALUE test for an empty or non-empty value; other ? lines are case-insensitive
        ' contains tests.
        Dim bAnyInclude As Boolean = False
        Dim bIncluded As Boolean = False
        Dim i As Integer
        For i = iFirst To UBound(saLines)
            Dim sCrit As String = Trim(saLines(i))
            If sCrit = "" Then Continue For
            Select Case sCrit.Substring(0, 1)
                Case "-"
                    ' Exclusions match by containment on text fields and by exact value on numeric
                    ' ones.
                    If pfunFilterEquals(sValue, sCrit.Substring(1), bNumeric, Not bNumeric) Then Return False
                Case ">"
                    If Not pfunFilterCompare(sValue, sCrit.Substring(1), bNumeric, 1) Then Return False
                Case "<"
                    If Not pfunFilterCompare(sValue, sCrit.Substring(1), bNumeric, -1) Then Return False
                Case "?"
                    bAnyInclude = True
                    Select Case UCase(sCrit)
                        Case "?BLANK"
                            If sValue = "" Then bIncluded = True
                        Case "?VALUE"
                            If sValue <> "" Then bIncluded = True
                        Case Else
                            If InStr(sValue, sCrit.Substring(1), CompareMethod.Text) > 0 Then bIncluded = True
                    End Select
                Case Else
                    bAnyInclude = True
                    If pfunFilterEquals(sValue, sCrit, bNumeric, False) Then bIncluded = True
            End Select
        Next
        Return bIncluded Or Not bAnyInclude
    End Function

    ''' <summary>
    ''' When numeric comparison applies and the criterion is a number, values compare as decimals,
    ''' so 1.50 equals 1.5 and a non-numeric value never matches. Otherwise a case-insensitive
    ''' contains test or whole-string comparison is used.
    ''' </summary>
    Friend Function pfunFilterEquals(ByVal sValue As String, ByVal sCrit As String, ByVal bNumeric As Boolean, ByVal bContains As Boolean) As Boolean
        sCrit = Trim(sCrit)
        If bNumeric AndAlso IsNumeric(sCrit) Then
            Return IsNumeric(sValue) AndAlso CDec(sValue) = CDec(sCrit)
        End If
        If bContains Then Return InStr(sValue, sCrit, CompareMethod.Text) > 0
        Return String.Compare(sValue, sCrit, True) = 0
    End Function

    ''' <summary>
    ''' Returns True when the value is strictly above (iSign 1) or below (iSign -1) the criterion.
    ''' In a numeric comparison a non-numeric value counts as 0, so &gt;100 rejects it and &lt;100
    ''' accepts it. Otherwise strings compare case-insensitively.
    ''' </summary>
    Friend Function pfunFilterCompare(ByVal sValue As String, ByVal sCrit As String, ByVal bNumeric As Boolean, ByVal iSign As Integer) As Boolean
        sCrit = Trim(sCrit)
        Dim iCompare As Integer
        If bNumeric AndAlso IsNumeric(sCrit) Then
            Dim dValue As Decimal = 0
            If IsNumeric(sValue) Then dValue = CDec(sValue)
            iCompare = Decimal.Compare(dValue, CDec(sCrit))
        Else
            iCompare = String.Compare(sValue, sCrit, True)
        End If
        Return Math.Sign(iCompare) = iSign
    End Function

    ''' <summary>
    ''' The subtotal fields (two digits each, inner first) of Print Work preset iPreset, or "" when
    ''' the preset line is missing or names none.
    ''' </summary>
    Friend Function pfunPresetSubtotalFields(ByVal iPreset As Integer) As String
        ' The fields start at character 18 of the preset line and run to the first space, e.g.
        ' 0305 for subtotal fields 03 and 05. A short line, a lookup error or 00 gives an empty
        ' string.
        Dim sPreset As String
        Try
            sPreset = modDataGetPrintWorkPreset(iPreset)
        Catch
            Return ""
        End Try
        If Len(sPreset) <= 17 Then Return ""
        Dim sFields As String = Split(sPreset.Substring(17) & " ", " ")(0)
        If sFields = "00" Then Return ""
        Return sFields
    End Function

    ''' <summary>
    ''' Steps a yyyymm string one month up or down and wraps the year, so month 12 stepped up
    ''' becomes 01 of the next year. A result year outside 1900 to 2199 returns the input unchanged.
    ''' The first six characters must be digits.
    ''' </summary>
    Friend Function pfunBumpCalcDates(ByVal sDate As String, ByVal bUp As Boolean) As String

        Dim iMM As Integer = CType(sDate.Substring(4, 2), Integer)
        Dim iYY As Integer = CType(sDate.Substring(0, 4), Integer)

        If bUp Then
            iMM = iMM + 1
            If iMM > 12 Then
                iMM = 1
                iYY = iYY + 1
            End If
        Else
            iMM = iMM - 1
            If iMM < 1 Then
                iMM = 12
                iYY = iYY - 1
            End If
        End If
        If iYY < 1900 Or iYY > 2199 Then
            Return sDate
        Else
            sDate = modZeroFill(iYY, 4) & modZeroFill(iMM, 2)
            Return sDate
        End If

    End Function

    ''' <summary>
    ''' The history files of the FASB Report Options screens, found as the other applications'
    ''' Report Options find theirs: every file holding the master file name in the working
    ''' folder's EOM(year)File(company) folders, where the monthly posting saves them; each named
    ''' as that posting names it, folder "\" file, since its year and month are read from the part
    ''' after the last "\".
    ''' </summary>
    Friend Function modfunFASBHistoryFiles() As ArrayList
        Dim alFiles As New ArrayList
        ' History is searched only when history creation is switched on. Any file-system error
        ' ends the search and returns whatever was found so far.
        If Not bmCreateHistory Then Return alFiles
        Try
            For Each sFolder As String In System.IO.Directory.GetDirectories(System.IO.Directory.GetCurrentDirectory(), "EOM*File" & CStr(imCompanyNumber))
                For Each sFile As String In System.IO.Directory.GetFiles(sFolder)
                    ' A file is kept when its name contains sqFileMaster, ignoring case.
                    If InStr(System.IO.Path.GetFileName(sFile), sqFileMaster, CompareMethod.Text) > 0 Then alFiles.Add(sFolder & "\" & System.IO.Path.GetFileName(sFile))
                Next
            Next
        Catch
        End Try
        Return alFiles
    End Function

End Module
