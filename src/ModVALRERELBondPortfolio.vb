Option Strict Off
Option Explicit On

' Shared routines of the bond portfolio import screens (FormVALREREL12, FormVALREREL13).
Module ModVALRERELBondPortfolio

    ''' <summary>
    ''' The bond's monthly payment stream for the NET report and for calculation periods of more
    ''' than one month: every month with its full interest, so the accrual mode (interest counted
    ''' only from the AccrueFrom date in samRecord(13)) is off while the stream is built. The
    ''' caller's accrual setting is put back afterwards.
    ''' </summary>
    Friend Function modfunFASBBondPaymentStreamForNETreporting(ByVal bBumpYIELD As Boolean, ByVal sCalcMonth As String, ByVal sEarly As String) As ArrayList
        Dim bWasAccrual As Boolean = bmCalculatingBondInterestAccrual
        bmCalculatingBondInterestAccrual = False
        Try
            Return modfunFASBBondPaymentStream(bBumpYIELD, sCalcMonth, sEarly)
        Finally
            bmCalculatingBondInterestAccrual = bWasAccrual
        End Try
    End Function

End Module
