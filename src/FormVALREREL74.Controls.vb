Option Strict Off
Option Explicit On

' Designer part of FormVALREREL74: the controls its code and its InitializeComponent use, and the form's
' own fields.
Partial Public Class FormVALREREL74

    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents LabelClick As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents RB2 As System.Windows.Forms.RadioButton
    Friend WithEvents RB3 As System.Windows.Forms.RadioButton
    Friend WithEvents RB4 As System.Windows.Forms.RadioButton
    Friend WithEvents RB5 As System.Windows.Forms.RadioButton
    Friend WithEvents TboxEIRC As System.Windows.Forms.TextBox
    Friend WithEvents TboxIncome As System.Windows.Forms.TextBox
    Friend WithEvents TBoxOverride As System.Windows.Forms.TextBox
    Friend WithEvents TboxPayment As System.Windows.Forms.TextBox
    Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
    Friend WithEvents TboxRate As System.Windows.Forms.TextBox
    Friend WithEvents TboxTerm As System.Windows.Forms.TextBox

    Dim bColumnFisAcquisitionCosts As Boolean
    Dim bColumnFisIssueCosts As Boolean
    Dim bField36GainOnSaleIsActive As Boolean
    Dim bField47CashBasisBondWasSoldinaPriorYear As Boolean
    Dim bOKtoImportColumnHeaders As Boolean
    Dim bOurExcelFileExists As Boolean
    Dim bUseYield As Boolean
    Dim dadjustedprincipal As Double
    Dim ddaysinyear As Double
    Dim ddeferral As Double
    Dim dEIR As Double
    Dim dEIRoverride As Double
    Dim dexpense As Double
    Dim dGroupRecognitionDiscounts As Double
    Dim dGroupRecognitionPremiums As Double
    Dim dincome As Double
    Dim dMyCouponInterest As Double
    Dim dnoterate As Double
    Dim dpayment As Double
    Dim dpaymentsperyear As Double
    Dim dprincipal As Double
    Dim dterm As Double
    Dim iAmImportErrorCount As Integer
    Dim ibShortCountOkayToImport As Integer
    Dim iExcludedRecordsCount As Integer
    Dim iField36GainOnSaleIsActive As Integer
    Dim ifield45Column As Integer
    Dim ifield46Column As Integer
    Dim iField47CashBasisBondWasSoldinaPriorYear As Integer
    Dim ifield47Column As Integer
    Dim iKeepMyFormHeight As Integer
    Dim sExcelFileName As String
    Dim sExpense As String
    Dim sIncome As String
    Dim sRTB2 As String
    Dim sRTBLinks() As String
    Dim sSingleWorksheetName As String
    Dim sWorksheetName As String
    Dim sWorksheetRow As String

End Class
