Partial Class FormVALREREL584RetroMCA
    ' Fields the form's code uses.
    Private bmusc584ConversionFileInUse As Boolean = False
    Private dSold(7, 3) As Double
    ''' <summary>
    ''' Slots 0 to 9 are read by fee index, and slot 0 is also the face value reduction.
    ''' </summary>
    Private dmusc584ConversionBalances(9) As Double
    ''' <summary>
    ''' Each slot minus the matching balance gives the conversion amount shown in the fill's
    ''' conversion row.
    ''' </summary>
    Private dmusc584ConversionDeferrals(9) As Double
    Private dmusc584PaymentsFileTotal As Double
End Class
