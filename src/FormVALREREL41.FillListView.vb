Partial Class FormVALREREL41

    ''' <summary>
    ''' Fills ListView1 with the monthly effective interest schedule of the bond in samRecord (par 2,
    ''' begin 3, maturity 22, coupon 1, year days 21, payments 20) bought at
    ''' dadjustedprincipal (field 29), at dEIR: a
    ''' begin balances row, one row a month under the screen's headings (B = C plus or minus D,
    ''' C = Par * Coupon, D = E - F or F - E, E = prior H * EIR, F = Par * Constant rate,
    ''' G = prior G - D, H = Par plus or minus G), quarter and annual totals when CB1 asks for them
    ''' and a Totals row. alGraph gets the monthly rows. Without a constant rate (dConstantRate 0)
    ''' F is the coupon interest.
    ''' </summary>
    Private Sub psubFillListView()
        Cursor = Cursors.WaitCursor
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        qsubDoing(True, "Calculating")
        psubSetLV1ColumnNames()

        alGraph = New ArrayList
        alGraph.Add("C")
        imGraphInputLV2Highlight = 5

        Dim dCoupon As Double = 0
        Try
            dCoupon = CDbl(samRecord(1))
        Catch
            dCoupon = dnoterate
        End Try
        ' F (and so D) is figured at the constant rate; the coupon column is the same days at the coupon.
        Dim dFRate As Double = dCoupon
        If dConstantRate > 0 Then dFRate = dConstantRate

        Dim alRows As New ArrayList
        Try
            alRows = modfunFASBBondAmortize(samRecord(3), samRecord(22), samRecord(2), Format(dadjustedprincipal, "#0.00"), Format(dFRate, "#0.00000"), Format(dEIR, "#0.00000"), samRecord(21), "", samRecord(20), False, "0", Format(ddeferral, "#0.00"))
        Catch ex As Exception
            alRows = New ArrayList
            psubdisplayerror("The schedule could not be calculated: " & ex.Message)
        End Try

        ' Column C is par at the coupon for the same days: the coupon's own run gives it when the
        ' constant rate differs (its interest on par does not depend on the effective rate).
        Dim alCoupon As ArrayList = alRows
        If dFRate <> dCoupon AndAlso alRows.Count > 0 Then
            Try
                alCoupon = modfunFASBBondAmortize(samRecord(3), samRecord(22), samRecord(2), Format(dadjustedprincipal, "#0.00"), Format(dCoupon, "#0.00000"), Split(CStr(alRows(0)), cmChar, -1, CompareMethod.Text)(2), samRecord(21), "", samRecord(20), False, "0", Format(ddeferral, "#0.00"))
            Catch ex As Exception
                alCoupon = alRows
            End Try
        End If

        Dim bPremium As Boolean = dadjustedprincipal > dprincipal
        Dim lvItem As ListViewItem = pfunLVNewWHITEFiller("Begin Balances")
        With lvItem
            For k As Integer = 1 To 5
                .SubItems.Add(" ")
            Next
            .SubItems.Add(Format(Math.Abs(ddeferral), "#,##0.00"))
            .SubItems.Add(Format(dadjustedprincipal, "#,##0.00"))
        End With
        ModInvokeListViewAddItem(ListView1, lvItem)

        Dim dT(4) As Decimal, dQ(4) As Decimal, dA(4) As Decimal
        For i As Integer = 0 To alRows.Count - 1
            Dim sa() As String = Split(CStr(alRows(i)), cmChar, -1, CompareMethod.Text)
            Dim dF As Decimal = CDec(sa(5))
            Dim dC As Decimal = dF
            If alCoupon.Count = alRows.Count Then dC = CDec(Split(CStr(alCoupon(i)), cmChar, -1, CompareMethod.Text)(5))
            Dim dD As Decimal = CDec(sa(1))
            Dim dE As Decimal = CDec(sa(6))
            Dim dB As Decimal = dC + dD
            If bPremium Then dB = dC - dD

            lvItem = pfunLVNewWHITEFiller(modfunGetAlphaMonthTickYear(sa(0)))
            With lvItem
                .SubItems.Add(Format(dB, "#,##0.00"))
                .SubItems.Add(Format(dC, "#,##0.00"))
                .SubItems.Add(Format(dD, "#,##0.00"))
                .SubItems.Add(Format(dE, "#,##0.00"))
                .SubItems.Add(Format(dF, "#,##0.00"))
                .SubItems.Add(Format(Math.Abs(CDbl(sa(4))), "#,##0.00"))
                .SubItems.Add(Format(CDbl(sa(7)), "#,##0.00"))
            End With
            ModInvokeListViewAddItem(ListView1, lvItem)

            Dim sGraph As String = "1" & cmChar & sa(0).Substring(6, 4) & "-" & sa(0).Substring(0, 2) & " " & modFunGetAlphaFullMonth(sa(0)) & cmChar & lvItem.SubItems(0).Text & cmChar & "0"
            For k As Integer = 1 To 7
                sGraph &= cmChar & lvItem.SubItems(k).Text
            Next
            alGraph.Add(sGraph)

            dT(0) += dB : dT(1) += dC : dT(2) += dD : dT(3) += dE : dT(4) += dF
            Dim daRow() As Decimal = {dB, dC, dD, dE, dF}
            For k As Integer = 0 To 4
                dQ(k) += daRow(k)
                dA(k) += daRow(k)
            Next
            psubAddPeriodTotals(sa(0), i = alRows.Count - 1, bShowQuarterlyTotals, bShowQuarterlyTotals, dQ, dA)
        Next

        If alRows.Count > 0 Then
            lvItem = pfunLVNewWHITEFiller("Totals")
            With lvItem
                For k As Integer = 0 To 4
                    .SubItems.Add(Format(dT(k), "#,##0.00"))
                Next
                .SubItems.Add(" ")
                .SubItems.Add(" ")
            End With
            ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvItem, 1, "3", True))
        Else
            alGraph = New ArrayList
        End If

        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        qsubDoing(False, "")
        Cursor = Cursors.Default

        Dim bScheduled As Boolean = (alRows.Count > 0)
        LabelF2.Visible = bScheduled
        LabelF3.Visible = bScheduled
        LabelF6.Visible = (alGraph.Count > 2)
        mMenuF2.Enabled = bScheduled
        mMenuF3.Enabled = bScheduled
        mmenuF6.Enabled = LabelF6.Visible
    End Sub

    ''' <summary>
    ''' The quarter and fiscal-year total rows after the month sMonth (MM/DD/YYYY) of the schedule
    ''' (the CB1 choice: quarter rows, each followed at the fiscal year-end by the annual row; bLast
    ''' closes the part quarter and year). The sums in dQ and dA restart after their row.
    ''' </summary>
    Private Sub psubAddPeriodTotals(ByVal sMonth As String, ByVal bLast As Boolean, ByVal bQuarters As Boolean, ByVal bYears As Boolean, ByRef dQ() As Decimal, ByRef dA() As Decimal)
        Dim iMonth As Integer = CInt(sMonth.Substring(0, 2))
        If bQuarters Then
            Dim iQuarter As Integer = modfunGetaFiscalQuarter(iMonth, iEndingFiscalMonth)
            If iQuarter > 0 OrElse bLast Then
                Dim sQuarter As String = "Final"
                If iQuarter > 0 Then sQuarter = Choose(iQuarter, "1st", "2nd", "3rd", "4th").ToString
                psubAddTotalsRow(sQuarter & " Quarter total", dQ, ModColorST1)
                dQ = New Decimal(dQ.Length - 1) {}
            End If
        End If
        If bYears AndAlso (iMonth = iEndingFiscalMonth OrElse bLast) Then
            ' A December year-end is labelled by year alone; any other also names the month.
            Dim sYear As String = sMonth.Substring(6, 4) & " Annual Total"
            If iEndingFiscalMonth <> 12 Then sYear = modFunGetAlphaMonth(sMonth) & " " & sYear
            psubAddTotalsRow(sYear, dA, ModColorST2)
            dA = New Decimal(dA.Length - 1) {}
        End If
    End Sub

    Private Sub psubAddTotalsRow(ByVal sLabel As String, ByVal dSums() As Decimal, ByVal cBack As Color)
        Dim lvItem As ListViewItem = pfunLVNewWHITEFiller(sLabel)
        lvItem.UseItemStyleForSubItems = False
        For k As Integer = 0 To dSums.Length - 1
            lvItem.SubItems.Add(Format(dSums(k), "#,##0.00"))
        Next
        Do While lvItem.SubItems.Count < ListView1.Columns.Count
            lvItem.SubItems.Add(" ")
        Loop
        For k As Integer = 0 To lvItem.SubItems.Count - 1
            lvItem.SubItems(k).BackColor = cBack
        Next
        ModInvokeListViewAddItem(ListView1, lvItem)
    End Sub

End Class
