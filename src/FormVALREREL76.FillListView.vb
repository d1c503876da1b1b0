Partial Class FormVALREREL76

    ''' <summary>
    ''' Fills ListView1 with the straight-line schedule of the instrument in samRecord (par 2,
    ''' begin 3, maturity 22, carrying amount 29, coupon 1, year days 21) under the screen's
    ''' headings: B = C plus or minus D, C = Par * Coupon for the month's days, D the month's even
    ''' share of the premium or discount by days, E (shown only with a call price other than 100,
    ''' bShowColumn4) and F = prior F - D, G = Par minus or plus F; quarter totals (CB1), annual
    ''' totals (CB1 or CB2) and a Totals row. alGraph gets the monthly rows.
    ''' </summary>
    Private Sub psubFillListView()
        Cursor = Cursors.WaitCursor
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        qsubDoing(True, "Calculating")
        psubSetLV1ColumnNames()
        imGraphInputLV2Highlight = 4

        Dim dCarry As Double = dadjustedprincipal
        Try
            If Trim(samRecord(29)) <> "" Then dCarry = CDbl(samRecord(29))
        Catch
        End Try
        Dim dPar As Double = dprincipal
        Try
            dPar = CDbl(samRecord(2))
        Catch
        End Try
        Dim iSign As Integer = 1
        If dCarry > dPar Then iSign = -1

        Dim alCells As New ArrayList
        Try
            For Each s As String In modfunFASBBondStraightLine(dCarry)
                Dim sa() As String = Split(s, cmChar, -1, CompareMethod.Text)
                alCells.Add(sa(0) & cmChar & Format(CDec(sa(1)) + iSign * CDec(sa(2)), "#,##0.00") & cmChar & sa(1) & cmChar & sa(2) & cmChar & If(bShowColumn4, sa(3), " ") & cmChar & sa(3) & cmChar & Format(dPar - iSign * CDbl(sa(3)), "#,##0.00"))
            Next
        Catch ex As Exception
            alCells = New ArrayList
            smRecalculatingCostBasisEIRerrormessage = "The schedule could not be calculated: " & ex.Message
        End Try
        Dim sDeferral As String = Format(Math.Abs(dCarry - dPar), "#,##0.00")
        modsubFASBBondFillSchedule(ListView1, {" ", " ", " ", If(bShowColumn4, sDeferral, " "), sDeferral, Format(dCarry, "#,##0.00")}, alCells, 3, iEndingFiscalMonth, bShowQuarterlyTotals, bShowQuarterlyTotals Or bShowAnnualTotals)

        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        qsubDoing(False, "")
        Cursor = Cursors.Default

        LabelF2.Visible = alCells.Count > 0
        LabelF3.Visible = LabelF2.Visible
        LabelF6.Visible = (alGraph.Count > 2)
        mMenuF2.Enabled = LabelF2.Visible
        mMenuF3.Enabled = LabelF2.Visible
        mmenuF6.Enabled = LabelF6.Visible
    End Sub

End Class
