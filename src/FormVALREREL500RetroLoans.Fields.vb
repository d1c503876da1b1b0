Partial Class FormVALREREL500RetroLoans
    ' Fields the form's code uses.
    Private bColumnFisAcquisitionCosts As Boolean
    Private bColumnFisIssueCosts As Boolean
    Private bDoCouponAccruals As Boolean
    Private bField36GainOnSaleIsActive As Boolean
    Private bField47CashBasisBondWasSoldinaPriorYear As Boolean
    Private bOKtoImportColumnHeaders As Boolean
    Private bUseYield As Boolean
    Private Const cmQuote As String = """"
    Private dGroupRecognitionDiscounts As Double
    Private dGroupRecognitionPremiums As Double
    Private dIssueCostBalance As Double
    Private dMyCouponInterest As Double
    Private dOIDaccumulated As Double
    Private dOIDthisperiod As Double
    Private dTerm As Double
    Private iAmImportErrorCount As Integer
    Private iAmScheduleTotalLines As Integer
    Private iExcludedRecordsCount As Integer
    Private iField36GainOnSaleIsActive As Integer
    Private iField47CashBasisBondWasSoldinaPriorYear As Integer
    Private ibShortCountOkayToImport As Integer
    Private ifield45Column As Integer
    Private ifield46Column As Integer
    Private ifield47Column As Integer
    Private sColumnHeaderError As String
    Private sPD As String = "PD" ' the premium code, then the discount code, as on the bond screens
    Private sPrincipal As String = "Par"
    Private sScheduleTotalLines As String
    Private sSingleWorksheetName As String
    ' Column F (price or costs) and the deferral, as the entry checks read them.
    Private dpayment As Double
    Private ddeferral As Double
End Class
