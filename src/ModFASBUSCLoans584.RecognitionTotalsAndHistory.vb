Partial Module ModFASBUSCLoans584
    ' Recognition totals of the month, the year and life to date, for the merchant and the investor.
    Friend dMerchantMonthlyIncome As Double = 0
    Friend dMerchantMonthlyExpense As Double = 0
    Friend dMerchantMonthlyRecognition As Double = 0
    Friend dMerchantYearlyIncome As Double = 0
    Friend dMerchantYearlyExpense As Double = 0
    Friend dMerchantYearlyRecognition As Double = 0
    Friend dMerchantLTDIncome As Double = 0
    Friend dMerchantLTDExpense As Double = 0
    Friend dMerchantLTDRecognition As Double = 0
    Friend dInvestorMonthlyIncome As Double = 0
    Friend dInvestorMonthlyExpense As Double = 0
    Friend dInvestorMonthlyRecognition As Double = 0
    Friend dInvestorYearlyIncome As Double = 0
    Friend dInvestorYearlyExpense As Double = 0
    Friend dInvestorYearlyRecognition As Double = 0
    Friend dInvestorLTDIncome As Double = 0
    Friend dInvestorLTDExpense As Double = 0
    Friend dInvestorLTDRecognition As Double = 0
    ' Prior month's history file: IDs and their saved amounts; IDs of it missing this month.
    Friend alHistoryIDPriorMonth As New ArrayList
    Friend alHistoryAmountPriorMonth As New ArrayList
    Friend alVALREREL584PriorMonthMissingID As New ArrayList
    Friend alVALREREL584PriorMonthMissingDeferral As New ArrayList
    Friend smVALREREL584CurrentHistoryMonthFileName As String = ""
    Private iStopDays As Integer = 0
    Private iWriteOffDays As Integer = 0
    Private sOriginalFreezeDate As String = ""
    Private sPaymentHistoryToSaveThisMonth As String = ""
    Private dLifeToDateRecognition As Double = 0
    Private bmReadPaymentsList As Boolean = False
    Private bmusc584ProspectiveOnly As Boolean = False
    Private alusc584FeesID As New ArrayList
    Private alusc584FeeAmounts As New ArrayList
    ''' <summary>
    ''' Reads last month's history file (smVALREREL584PriorHistoryMonthFileName in the master files
    ''' folder) as the stream writes it, a line a deal: its key (YYYYMM and deal ID), "\", then the
    ''' amounts saved, into alHistoryIDPriorMonth and alHistoryAmountPriorMonth. False when there is
    ''' no such file.
    ''' </summary>
    Friend Function modfunVALREREL584ReadPriorMonthHistory() As Boolean
        alHistoryIDPriorMonth = New ArrayList
        alHistoryAmountPriorMonth = New ArrayList
        Dim sFile As String = ModForm.qfunGetWorkingFolder(ModRENLAVO.smProgram) & "\" & smVALREREL310ExcelMasterFilesFolder & "\" & smVALREREL584PriorHistoryMonthFileName
        If Trim(smVALREREL584PriorHistoryMonthFileName) = "" OrElse Not IO.File.Exists(sFile) Then Return False
        For Each sLine As String In modDataFunReadAnyFile(sFile, "Reading Histories")
            Dim i As Integer = InStr(sLine, "\")
            If i > 1 Then
                alHistoryIDPriorMonth.Add(sLine.Substring(0, i - 1))
                alHistoryAmountPriorMonth.Add(sLine.Substring(i))
            End If
        Next
        Return True
    End Function
End Module
