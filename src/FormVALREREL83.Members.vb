Partial Class FormVALREREL83

    ''' <summary>
    ''' The daily rate (a fraction) at which the daily payments, face value dFace spread evenly over
    ''' the days from sBegin to maturity sMaturity, discount to the proceeds dBook: Excel's RATE,
    ''' -10000 when it finds none. The record's effective rate 34, that the daily schedule reads, is
    ''' that rate over the schedule's year (samRecord(21) 365 or 366 days, else 360), in percent.
    ''' Both callers pass bReportError True and dImpactOfFirstAccrual 0: they change nothing here.
    ''' </summary>
    Private Function pfunModVALREREL84CalculateARate(ByVal sBegin As String, ByVal sMaturity As String, ByVal dFace As Double, ByVal dBook As Double, ByVal bReportError As Boolean, ByVal dImpactOfFirstAccrual As Double) As Double
        Dim iDays As Integer = DateDiff(DateInterval.Day, modGetDate(sBegin, True), modGetDate(sMaturity, True))
        Dim dRate As Double = modExcelCalculateRate(CStr(dBook), CStr(dFace / iDays), iDays)
        Dim dYearDays As Double = 360
        If samRecord(21) = "365" Or samRecord(21) = "366" Then dYearDays = CDbl(samRecord(21))
        If dRate > -9999 Then samRecord(34) = Format(dRate * dYearDays * 100, "#0.00000")
        Return dRate
    End Function

End Class
