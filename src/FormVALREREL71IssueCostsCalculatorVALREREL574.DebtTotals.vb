Partial Class FormVALREREL71IssueCostsCalculatorVALREREL574

    ''' <summary>
    ''' Quarter and fiscal-year total rows of the "D" (debt) schedule, laid out like its Totals row:
    ''' interest collected (B), interest paid (C), the accrual adjustments under column 9 and the
    ''' accrual, deferral and amortization sums in the D to F cells. True when a quarter ended (or
    ''' the list is done), so the caller restarts the quarter sums, as psubQuarterlyTotals does.
    ''' </summary>
    Private Function psubQuarterlyTotalsDebt(bQuarterlyIsActive As Boolean, MyLV As ListView, bIsLVdone As Boolean,
                         iFiscalMonth As Integer, sThisMonth As String,
                         DQCollected As Decimal, DQPaid As Decimal, DQAccrual As Decimal, DQDeferral As Decimal, DQAmortization As Decimal, DQAdjustment As Decimal,
                         DACollected As Decimal, DAPaid As Decimal, DAAccrual As Decimal, DADeferral As Decimal, DAAmortization As Decimal, DAAdjustment As Decimal) As Boolean

        If bQuarterlyIsActive = False And bShowAnnualTotals = False Then Return False
        If iFiscalMonth < 1 Or iFiscalMonth > 12 Then Return False

        Dim iThisMonth As Integer = CInt(sThisMonth.Substring(0, 2))
        Dim iFiscalQuarterToday As Integer = modfunGetaFiscalQuarter(iThisMonth, iFiscalMonth)
        Dim sQuarterIn As String = ""
        Select Case iFiscalQuarterToday
            Case 1 : sQuarterIn = "1st"
            Case 2 : sQuarterIn = "2nd"
            Case 3 : sQuarterIn = "3rd"
            Case 4 : sQuarterIn = "4th"
            Case Else
                If bIsLVdone = False Then Return False
                sQuarterIn = "Final"
        End Select

        If bShowQuarterlyTotals = True Then
            psubAddDebtTotalRow(MyLV, sQuarterIn & " Quarter total", ModColorST1, DQCollected, DQPaid, DQAccrual, DQDeferral, DQAmortization, DQAdjustment)
        End If
        If iThisMonth = iFiscalMonth Or bIsLVdone = True Then
            ' A December year-end is labelled by year alone; any other also names the month.
            Dim sLVAdate As String
            If iFiscalMonth = 12 Then
                sLVAdate = sThisMonth.Substring(6, 4) & " Annual Total"
            Else
                sLVAdate = modFunGetAlphaMonth(sThisMonth) & " " & sThisMonth.Substring(6, 4) & " Annual Total"
            End If
            psubAddDebtTotalRow(MyLV, sLVAdate, ModColorST2, DACollected, DAPaid, DAAccrual, DADeferral, DAAmortization, DAAdjustment)
        End If
        Return True
    End Function

    Private Sub psubAddDebtTotalRow(MyLV As ListView, sLabel As String, cBack As Color,
                         dCollected As Decimal, dPaid As Decimal, dAccrual As Decimal, dDeferral As Decimal, dAmortization As Decimal, dAdjustment As Decimal)
        Dim item1 As New ListViewItem(sLabel)
        item1.UseItemStyleForSubItems = False
        With item1
            .SubItems.Add(Format(dCollected, "#,##0.00"))
            .SubItems.Add(Format(dPaid, "#,##0.00"))
            .SubItems.Add(modbracketsBlank(dAccrual))
            .SubItems.Add(modbracketsBlank(dDeferral))
            .SubItems.Add(modbracketsBlank(dAmortization))
            .SubItems.Add("")
            .SubItems.Add("")
            .SubItems.Add("")
            .SubItems.Add(modbracketsBlank(dAdjustment))
        End With
        For iColor As Integer = 0 To item1.SubItems.Count - 1
            item1.SubItems(iColor).BackColor = cBack
        Next
        If dAccrual < 0 Then item1.SubItems(3).BackColor = FColors.LblError.BackColor
        modInvokeDelegates.ModInvokeListViewAddItem(MyLV, item1)
    End Sub

End Class
