Partial Class FormVALREREL141
    ' Fields the form's code uses.
    Private bThisIsSecondPass As Boolean
    Private bUseYield As Boolean
    ''' <summary>
    ''' Per category 1 to 3, sums column 16 times column 19, column 48 times column 19, and column
    ''' 19 alone, which divides the first two into weighted rates.
    ''' </summary>
    Private dFileTotalExtensions(3, 3) As Double
    Private iAmImportErrorCount As Integer
    ''' <summary>
    ''' Counts each change of ID between adjacent records in multiple-fee mode, and every record
    ''' otherwise.
    ''' </summary>
    Private iAmIndividualLoansCount As Integer = 0
    Private iPaidOffThisMonth As Integer
    Private iPoolsWithEarlyBeginDatesAndNoHistory As Integer
    Private sExpense As String
    Private sIncome As String
    Private sRTB2 As String
End Class
