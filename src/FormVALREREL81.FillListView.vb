Partial Public Class FormVALREREL81
    Inherits MasterForm

    ''' <summary>
    ''' Fills ListView1 with the monthly effective interest schedule of the entry in samRecord (par
    ''' 2, begin 3, maturity 22, book value 29, coupon 1, EIR 16, year days 21): a begin balances row,
    ''' one row a month (B interest = C plus or minus D, C coupon interest, D amortization, E interest
    ''' at the effective rate, F premium/discount balance, G book value, H face), quarterly and
    ''' annual totals through psubQuarterlyTotals and a Totals row. alGraph gets the monthly rows for
    ''' the graph, and print, copy and graph are offered.
    ''' </summary>
    Private Sub psubFillListView()
        ' The wait cursor, BeginUpdate and the "Calculating" status set here are undone together
        ' just before the buttons are updated, so ListView1 redraws once after every row is in.
        Cursor = Cursors.WaitCursor
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        qsubDoing(True, "Calculating")
        psubSetLV1ColumnNames()

        ' alGraph is rebuilt on each fill with "C" as its first entry. It reaches more than two
        ' entries only when at least one month row and the Totals row were added, and that count
        ' decides whether F6 is offered.
        alGraph = New ArrayList
        alGraph.Add("C")
        imGraphInputLV2Highlight = 5

        ' Compares the values Load reads as expense (5) and income (4). Non-numeric text leaves
        ' bPremium False, so interest is then coupon plus amortization.
        Dim bPremium As Boolean = False
        Try
            bPremium = CDbl(samRecord(5)) > CDbl(samRecord(4))
        Catch
        End Try

        Dim alRows As New ArrayList
        Try
            ' A failure leaves alRows empty and stores the message, which BtnDisplay_Click shows
            ' after this returns and then clears. The rate is passed rounded to five decimals.
            alRows = modfunFASBBondAmortize(samRecord(3), samRecord(22), samRecord(2), samRecord(29), samRecord(1), Format(dEIR, "#0.00000"), samRecord(21), "", samRecord(20), False, "0", Format(ddeferral, "#0.00"))
        Catch ex As Exception
            smRecalculatingCostBasisEIRerrormessage = "The schedule could not be calculated: " & ex.Message
        End Try

        Dim lvItem As ListViewItem = pfunLVNewWHITEFiller("Begin Balances")
        With lvItem
            .SubItems.Add(" ")
            .SubItems.Add(" ")
            .SubItems.Add(" ")
            .SubItems.Add(" ")
            .SubItems.Add(Format(ddeferral, "#,##0.00"))
            .SubItems.Add(Format(CDbl(samRecord(29)), "#,##0.00"))
            .SubItems.Add(Format(CDbl(samRecord(2)), "#,##0.00"))
        End With
        ModInvokeListViewAddItem(ListView1, lvItem)

        Dim dQ(4) As Decimal, dA(4) As Decimal, dT(4) As Decimal
        For i As Integer = 0 To alRows.Count - 1
            ' Each row is one cmChar-separated string. Field 0 is the date, with the month in
            ' characters 0-1 and the year in 6-9. Field 1 is amortization, 5 coupon and 6
            ' effective interest. Fields 4 and 7 are shown as given.
            Dim sa() As String = Split(CStr(alRows(i)), cmChar, -1, CompareMethod.Text)
            Dim dCoupon As Decimal = CDec(sa(5))
            Dim dAmort As Decimal = CDec(sa(1))
            Dim dEffective As Decimal = CDec(sa(6))
            ' Coupon 500 with amortization 40 gives interest 540 at a discount, or 460 at a
            ' premium.
            Dim dInterest As Decimal = dCoupon + dAmort
            If bPremium Then dInterest = dCoupon - dAmort

            lvItem = pfunLVNewWHITEFiller(modfunGetAlphaMonthTickYear(sa(0)))
            With lvItem
                .SubItems.Add(Format(dInterest, "#,##0.00"))
                .SubItems.Add(Format(dCoupon, "#,##0.00"))
                .SubItems.Add(Format(dAmort, "#,##0.00"))
                .SubItems.Add(Format(dEffective, "#,##0.00"))
                .SubItems.Add(sa(4))
                .SubItems.Add(sa(7))
                .SubItems.Add(Format(CDbl(samRecord(2)), "#,##0.00"))
            End With
            ModInvokeListViewAddItem(ListView1, lvItem)

            ' The graph entry is "1", a year-month key built from characters 6-9 and 0-1 of the
            ' date, the month row's caption, "0", then the seven displayed column texts.
            Dim sGraph As String = "1" & cmChar & sa(0).Substring(6, 4) & "-" & sa(0).Substring(0, 2) & " " & modFunGetAlphaFullMonth(sa(0)) & cmChar & lvItem.SubItems(0).Text & cmChar & "0"
            For k As Integer = 1 To 7
                sGraph &= cmChar & lvItem.SubItems(k).Text
            Next
            alGraph.Add(sGraph)

            ' Only the first four columns are summed. dQ holds the quarter, dA the fiscal year and
            ' dT the whole schedule.
            Dim daRow() As Decimal = {dInterest, dCoupon, dAmort, dEffective, 0}
            For k As Integer = 0 To 3
                dQ(k) += daRow(k)
                dA(k) += daRow(k)
                dT(k) += daRow(k)
            Next
            Dim bLast As Boolean = (i = alRows.Count - 1)
            ' bLast lets the last row close an open quarter. When the call returns True, the
            ' quarter sums start again from zero.
            If psubQuarterlyTotals(bShowQuarterlyTotals, ListView1, bLast, iEndingFiscalMonth, sa(0), dQ(0), dQ(1), dQ(2), dQ(3), dQ(4), dA(0), dA(1), dA(2), dA(3), dA(4)) Then
                dQ = New Decimal(4) {}
            End If
            ' The annual sums start again after the fiscal year-end month.
            If CInt(sa(0).Substring(0, 2)) = iEndingFiscalMonth Then dA = New Decimal(4) {}
        Next

        ' With no rows, a notice row padded to the same seven columns is shown instead, and
        ' alGraph is emptied so F6 stays off.
        If alRows.Count > 0 Then
            lvItem = pfunLVNewWHITEFiller("Totals")
            With lvItem
                .SubItems.Add(Format(dT(0), "#,##0.00"))
                .SubItems.Add(Format(dT(1), "#,##0.00"))
                .SubItems.Add(Format(dT(2), "#,##0.00"))
                .SubItems.Add(Format(dT(3), "#,##0.00"))
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
            End With
            ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvItem, 1, "3", True))
            ' Mirrors the Totals row into alGraph with a "T" marker in place of the "1" used for
            ' month rows.
            Dim sTotals As String = "T" & cmChar & "Totals" & cmChar & " " & cmChar & "0"
            For k As Integer = 1 To 7
                sTotals &= cmChar & lvItem.SubItems(k).Text
            Next
            alGraph.Add(sTotals)
        Else
            lvItem = pfunLVNewWHITEFiller("No schedule: check the dates, amounts and rates.")
            For k As Integer = 1 To 7
                lvItem.SubItems.Add(" ")
            Next
            ModInvokeListViewAddItem(ListView1, lvItem)
            alGraph = New ArrayList
        End If

        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        qsubDoing(False, "")
        Cursor = Cursors.Default

        ' F2, F3 and their menu items follow whether a schedule exists. This turns F6 back on
        ' after an input change had hidden it, but only when a schedule was built.
        Dim bScheduled As Boolean = (alRows.Count > 0)
        LabelF2.Visible = bScheduled
        LabelF3.Visible = bScheduled
        LabelF6.Visible = (alGraph.Count > 2)
        mMenuF2.Enabled = bScheduled
        mMenuF3.Enabled = bScheduled
        mmenuF6.Enabled = LabelF6.Visible
    End Sub

End Class
