Partial Class FormVALREREL71IssueCostsCalculatorVALREREL574

    ''' <summary>
    ''' The accrued interest adjustment (an "A" CHANGES row: interim interest paid with a paydown) of
    ''' the month of sDate (MM/DD/YYYY) for the debt record in samRecord. ModVALRERELPar2 keeps it as
    ''' part 3 of that month's paydown entry (key: record id of field 70 and YYYYMM). Returned as
    ''' description, date and amount joined by smdot, as the paydown entries are; "" when none.
    ''' </summary>
    Private Function modVALRERELPa472GetAccrualAdjustment(ByVal sDate As String) As String
        If ModFASB.alFASBUSCPar2PaydownNumbers Is Nothing OrElse ModFASB.alFASBUSCPar2PaydownAmounts Is Nothing Then Return ""
        Dim sId As String = Trim(samRecord(70)).Replace("*", "")
        Dim iFound As Integer = ModFASB.alFASBUSCPar2PaydownNumbers.IndexOf(sId & smdot & sDate.Substring(6, 4) & sDate.Substring(0, 2))
        If iFound < 0 Then Return ""
        Dim saPaydown() As String = Split(CStr(ModFASB.alFASBUSCPar2PaydownAmounts(iFound)), smdot, -1, CompareMethod.Text)
        If UBound(saPaydown) < 3 Then Return ""
        Return "Accrued interest adjustment" & smdot & saPaydown(1) & smdot & saPaydown(3)
    End Function

End Class
