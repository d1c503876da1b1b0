Partial Class FormVALREREL310
    ' Fields the form's code uses.
    Private bUseYield As Boolean
    ''' <summary>
    ''' Summed per type over the whole file, then divided to give the recap's weighted rates.
    ''' </summary>
    Private dFileTotalExtensions(3, 3) As Double
    Private iAmImportErrorCount As Integer
    ''' <summary>
    ''' Counts rows, or only ID changes when each fee gets its own record.
    ''' </summary>
    Private iAmIndividualLoansCount As Integer = 0
    Private sExpense As String
    Private sIncome As String
    Private sRTB2 As String
End Class
