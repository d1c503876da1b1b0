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
    ''' basis bonds alike. An Omnibus record (040/059) keeps its Start and Original values in 31 to
    ''' 57: the stream is handed the record's coupon (40, 39) and EIR (34) with no sale (31), new
    ''' rate (37), call (43, 44) or sale EIR (46), and 31 to 57 are put back after it.
    ''' </summary>
    Friend Function modfunFASBBondPaymentStream(ByVal bBumpYIELD As Boolean, ByVal sCalcMonth As String, ByVal sEarly As String) As ArrayList
        If smUSCchoice <> "40" AndAlso smUSCchoice <> "59" Then Return ModFASBConvertibleCostBasis.modfunFASBConvertibleBondPaymentStreamCostBasis(bBumpYIELD, sCalcMonth, sEarly)
        Dim saOmnibus() As String = CType(samRecord.Clone(), String())
        samRecord(31) = "" : samRecord(34) = samRecord(16) : samRecord(37) = "" : samRecord(39) = samRecord(1) : samRecord(40) = samRecord(1)
        samRecord(43) = "" : samRecord(44) = "100" : samRecord(46) = "0"
        Dim alStream As ArrayList = ModFASBConvertibleCostBasis.modfunFASBConvertibleBondPaymentStreamCostBasis(bBumpYIELD, sCalcMonth, sEarly)
        Array.Copy(saOmnibus, 31, samRecord, 31, samRecord.Length - 31)
        Return alStream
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

    ''' <summary>
    ''' Straight-line rows of the bond in samRecord (par 2, begin 3, maturity 22, coupon 1, year
    ''' days 21, payments 20, Called/Sale Date 31) bought at dCarry: the premium or discount spread
    ''' over the days by modfunFASBStraightLineAmortization, beside the coupon interest on par for
    ''' the same month's days (the par interest of modfunFASBBondAmortize). Each row,
    ''' cmChar-delimited: 0 month date, 1 coupon interest, 2 the month's amortization, 3 the
    ''' premium or discount left. samRecord is left as it was.
    ''' </summary>
    Friend Function modfunFASBBondStraightLine(ByVal dCarry As Double) As ArrayList
        Dim sPresent As String = modPack()
        samRecord(4) = Format(Math.Abs(CDbl(samRecord(2)) - dCarry), "#0.00")
        samRecord(12) = samRecord(22)
        Dim alSL As ArrayList = modfunFASBStraightLineAmortization("", samRecord(31))
        modUnpack(sPresent)
        ' A New Rate (38) takes over the coupon from its New Rate Date (37) on.
        Dim htCoupon As New Hashtable
        Dim sSwitch As String = samRecord(22)
        If Trim(samRecord(37)) <> "" AndAlso Val(samRecord(38)) > 0 Then sSwitch = samRecord(37)
        psubAddCoupon(htCoupon, samRecord(3), sSwitch, samRecord(1))
        If sSwitch <> samRecord(22) Then psubAddCoupon(htCoupon, sSwitch, samRecord(22), samRecord(38))
        Dim alRows As New ArrayList
        For Each s As String In alSL
            Dim sa() As String = Split(s, cmChar, -1, CompareMethod.Text)
            Dim sCoupon As String = "0.00"
            If htCoupon.ContainsKey(modDateYYMM(sa(0))) Then sCoupon = Format(htCoupon(modDateYYMM(sa(0))), "#,##0.00")
            alRows.Add(sa(0) & cmChar & sCoupon & cmChar & sa(3) & cmChar & sa(6))
        Next
        Return alRows
    End Function

    ''' <summary>
    ''' The rows of the straight-line calculators (042, 048) for modsubFASBBondFillSchedule, from
    ''' modfunFASBBondStraightLine(dCarry): month, coupon plus or minus (iSign) the month's
    ''' amortization, coupon, amortization, par, premium or discount left, par less or plus it.
    ''' </summary>
    Friend Function modfunFASBBondStraightLineCells(ByVal dCarry As Double, ByVal dPar As Double, ByVal iSign As Integer) As ArrayList
        Dim alCells As New ArrayList
        For Each s As String In modfunFASBBondStraightLine(dCarry)
            Dim sa() As String = Split(s, cmChar, -1, CompareMethod.Text)
            alCells.Add(sa(0) & cmChar & Format(CDec(sa(1)) + iSign * CDec(sa(2)), "#,##0.00") & cmChar & sa(1) & cmChar & sa(2) & cmChar & Format(dPar, "#,##0.00") & cmChar & sa(3) & cmChar & Format(dPar - iSign * CDbl(sa(3)), "#,##0.00"))
        Next
        Return alCells
    End Function

    ' The interest on the par of samRecord at sRate for each month's days from sFrom up to sTo,
    ' added into htCoupon by month.
    Private Sub psubAddCoupon(ByVal htCoupon As Hashtable, ByVal sFrom As String, ByVal sTo As String, ByVal sRate As String)
        For Each s As String In modfunFASBBondAmortize(sFrom, sTo, samRecord(2), samRecord(2), sRate, sRate, samRecord(21), "", samRecord(20), False, "0", "0")
            Dim sa() As String = Split(s, cmChar, -1, CompareMethod.Text)
            htCoupon(modDateYYMM(sa(0))) = CDec(htCoupon(modDateYYMM(sa(0)))) + CDec(sa(5))
        Next
    End Sub

    ''' <summary>
    ''' Fills a calculator's schedule lv after its heading rows: the Begin Balances row (sBegin, its
    ''' cells), a row a month from alCells (cmChar-delimited: month date, then the cells), the
    ''' quarter totals (bQuarters, the screen's CB1) and fiscal-year totals (bYears) of the first
    ''' iSums amount columns, and a Totals row. alGraph gets the monthly rows.
    ''' </summary>
    Friend Sub modsubFASBBondFillSchedule(ByVal lv As ListView, ByVal sBegin() As String, ByVal alCells As ArrayList, ByVal iSums As Integer, ByVal iFiscal As Integer, ByVal bQuarters As Boolean, ByVal bYears As Boolean)
        Dim lvItem As ListViewItem = pfunLVNewWHITEFiller("Begin Balances")
        For Each s As String In sBegin
            lvItem.SubItems.Add(s)
        Next
        ModInvokeListViewAddItem(lv, lvItem)
        alGraph = New ArrayList
        alGraph.Add("C")
        Dim dT(iSums - 1) As Decimal, dQ(iSums - 1) As Decimal, dA(iSums - 1) As Decimal
        For i As Integer = 0 To alCells.Count - 1
            Dim sa() As String = Split(CStr(alCells(i)), cmChar, -1, CompareMethod.Text)
            lvItem = pfunLVNewWHITEFiller(modfunGetAlphaMonthTickYear(sa(0)))
            Dim sGraph As String = "1" & cmChar & sa(0).Substring(6, 4) & "-" & sa(0).Substring(0, 2) & " " & modFunGetAlphaFullMonth(sa(0)) & cmChar & lvItem.Text & cmChar & "0"
            For k As Integer = 1 To sa.Length - 1
                lvItem.SubItems.Add(sa(k))
                sGraph &= cmChar & sa(k)
                If k <= iSums Then
                    dT(k - 1) += CDec(sa(k)) : dQ(k - 1) += CDec(sa(k)) : dA(k - 1) += CDec(sa(k))
                End If
            Next
            ModInvokeListViewAddItem(lv, lvItem)
            alGraph.Add(sGraph)
            Dim iMonth As Integer = CInt(sa(0).Substring(0, 2))
            Dim bLast As Boolean = (i = alCells.Count - 1)
            If bQuarters Then
                Dim iQuarter As Integer = modfunGetaFiscalQuarter(iMonth, iFiscal)
                If iQuarter > 0 OrElse bLast Then
                    Dim sQuarter As String = "Final"
                    If iQuarter > 0 Then sQuarter = Choose(iQuarter, "1st", "2nd", "3rd", "4th").ToString
                    psubAddTotalsRow(lv, sQuarter & " Quarter total", dQ, ModColorST1)
                End If
            End If
            If bYears AndAlso (iMonth = iFiscal OrElse bLast) Then
                ' A December year-end is labelled by year alone; any other also names the month.
                Dim sYear As String = sa(0).Substring(6, 4) & " Annual Total"
                If iFiscal <> 12 Then sYear = modFunGetAlphaMonth(sa(0)) & " " & sYear
                psubAddTotalsRow(lv, sYear, dA, ModColorST2)
            End If
        Next
        If alCells.Count > 0 Then
            lvItem = pfunLVNewWHITEFiller("Totals")
            psubAddCells(lvItem, dT, lv.Columns.Count - 1)
            ModInvokeListViewAddItem(lv, pfunLVBlue(lvItem, 1, "3", True))
        Else
            alGraph = New ArrayList
        End If
    End Sub

    ' A totals row of dSums in the colour cBack; the sums restart.
    Private Sub psubAddTotalsRow(ByVal lv As ListView, ByVal sLabel As String, ByVal dSums() As Decimal, ByVal cBack As Color)
        Dim lvItem As ListViewItem = pfunLVNewWHITEFiller(sLabel)
        psubAddCells(lvItem, dSums, lv.Columns.Count - 1)
        For Each c As ListViewItem.ListViewSubItem In lvItem.SubItems
            c.BackColor = cBack
        Next
        ModInvokeListViewAddItem(lv, lvItem)
        Array.Clear(dSums, 0, dSums.Length)
    End Sub

    ' The sums as cells, blanks after them up to iCells cells.
    Private Sub psubAddCells(ByVal lvItem As ListViewItem, ByVal dSums() As Decimal, ByVal iCells As Integer)
        For k As Integer = 0 To iCells - 1
            If k < dSums.Length Then lvItem.SubItems.Add(Format(dSums(k), "#,##0.00")) Else lvItem.SubItems.Add(" ")
        Next
    End Sub

End Module
