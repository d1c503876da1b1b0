Partial Class FormVALREREL502Retro
    ' Fields the form's code uses.
    Private alBalanceChanges As New ArrayList
    Private bSignsWereReversed As Boolean
    Private bUseYield As Boolean
    Private bmGraphIsPRILETECstuff As Boolean
    ''' <summary>
    ''' Rows 1–3 are the case rows; columns 1–3 sum rate × balance, field 1 × balance and balance,
    ''' which are divided into weighted rates.
    ''' </summary>
    Private dFileTotalExtensions(3, 3) As Double
    Private iAmImportErrorCount As Integer
    Private iAmIndividualLoansCount As Integer = 0
    ''' <summary>
    ''' Counts records whose recognition sign is opposite to their income or expense type.
    ''' </summary>
    Private iSignsWereReversed As Integer
    Private sPrincipal As String
    Private sRTB2 As String
End Class
