Partial Class FormVALREREL83

    ''' <summary>
    ''' The effective rate (percent) from sBegin to maturity sMaturity that brings the book amount
    ''' dBook (the proceeds) to the face value dFace at the note rate of field 1, as the indexed
    ''' loan stream solves it again at a renewal. Below -9999 when no rate fits; the reason is left
    ''' in smRecalculatingCostBasisEIRerrormessage when bReportError, cleared otherwise.
    ''' dImpactOfFirstAccrual is the interest of the first month already in dBook.
    ''' </summary>
    Private Function pfunModVALREREL84CalculateARate(ByVal sBegin As String, ByVal sMaturity As String, ByVal dFace As Double, ByVal dBook As Double, ByVal bReportError As Boolean, ByVal dImpactOfFirstAccrual As Double) As Double
        Dim sHoldMaturity As String = samRecord(22)
        samRecord(22) = sMaturity
        Dim dNoteRate As Double = 0
        Try
            dNoteRate = CDbl(samRecord(1))
        Catch ex As Exception
            dNoteRate = 0
        End Try
        Dim dRate As Double = ModFASBConvertibleCostBasis.modfunFASBConvertibleBondPaymentStreamCostBasisRecalculateEIR("", sBegin, dNoteRate, dFace, dBook, dImpactOfFirstAccrual)
        samRecord(22) = sHoldMaturity
        If Not bReportError Then ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
        Return dRate
    End Function

End Class
