Option Strict Off
Option Explicit On
''' <summary>
''' Convertible (new rate on a date) bond schedules. The payment streams are those of
''' ModFASBConvertibleCostBasis, which builds the par and the cost-basis schedules (bmUseCostBasis).
''' </summary>
Module ModFASBConvertibleBonds

    ''' <summary>
    ''' One row per month for the bond in samRecord by effective interest; see
    ''' ModFASBConvertibleCostBasis.modfunFASBConvertibleBondPaymentStreamCostBasis.
    ''' </summary>
    Friend Function modfunFASBConvertibleBondPaymentStream(ByVal bBumpYIELD As Boolean, ByVal sCalcMonth As String, ByVal sEarly As String) As ArrayList
        Return ModFASBConvertibleCostBasis.modfunFASBConvertibleBondPaymentStreamCostBasis(bBumpYIELD, sCalcMonth, sEarly)
    End Function

    ''' <summary>
    ''' One row per month for the bond in samRecord by straight line; see
    ''' ModFASBConvertibleCostBasis.modfunFASBConvertibleBondStraightLinePaymentStreamCostBasis.
    ''' </summary>
    Friend Function modfunFASBConvertibleBondStraightLinePaymentStream(ByVal bBumpYIELD As Boolean, ByVal sCalcMonth As String, ByVal sEarly As String) As ArrayList
        Return ModFASBConvertibleCostBasis.modfunFASBConvertibleBondStraightLinePaymentStreamCostBasis(bBumpYIELD, sCalcMonth, sEarly)
    End Function

    ''' <summary>
    ''' Tests the convertible New Rate Date (field 37) and New Rate (field 38) against the coupon
    ''' rate and stores them. Both blank is no conversion. Returns "" or the error lines.
    ''' </summary>
    Friend Function ModfunFASBConvertibleBondsTestField3738(ByVal sNewRateDate As String, ByVal sNewRate As String, ByVal sCouponRate As String) As String
        Dim sMsg As String = ""
        samRecord(37) = ""
        samRecord(38) = "0.00000"
        If Trim(sNewRateDate) = "" AndAlso Trim(sNewRate) = "" Then Return ""
        If Trim(sNewRateDate) = "" Then
            Return "A New Rate of " & sNewRate & " needs a New Rate Date." & smFeed
        End If
        If Trim(sNewRate) = "" Then
            Return "A New Rate Date of " & sNewRateDate & " needs a New Rate." & smFeed
        End If
        Dim sDate As String = ModDataTestImportDate(sNewRateDate)
        If imError <> 0 Then
            imError = 0
            sMsg &= "Invalid New Rate Date: " & sNewRateDate & smFeed
        End If
        Dim dRate As Double = -1
        Try
            dRate = CDbl(sNewRate)
        Catch
            dRate = -1
        End Try
        If dRate < 0 OrElse dRate >= 100 Then
            sMsg &= "Invalid New Rate: " & sNewRate & smFeed
        Else
            Try
                If Format(dRate, "#0.00000") = Format(CDbl(sCouponRate), "#0.00000") Then
                    sMsg &= "The New Rate " & sNewRate & " is the same as the coupon rate." & smFeed
                End If
            Catch
            End Try
        End If
        If sMsg = "" Then
            samRecord(37) = sDate
            samRecord(38) = Format(dRate, "#0.00000")
        End If
        Return sMsg
    End Function

End Module
