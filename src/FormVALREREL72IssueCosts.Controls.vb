Option Strict Off
Option Explicit On

' Designer part of FormVALREREL72IssueCosts: the controls its code and its InitializeComponent use, and the form's
' own fields.
Partial Public Class FormVALREREL72IssueCosts

    Dim alIDNumbers As ArrayList
    Dim bColumnFisAcquisitionCosts As Boolean
    Dim bColumnFisIssueCosts As Boolean
    ''' <summary>
    ''' psubF6 keeps this True only in cost-basis mode when smDate's month is not January and
    ''' matches DP1's month and year; it then moves DP1 to January 1 and later selects month index
    ''' iMonth - 1.
    ''' </summary>
    Dim bCostBasisInitialFileImportGenerateYTD As Boolean
    Dim bDoCouponAccruals As Boolean
    Dim bErrorWithImport As Boolean
    Dim bExcelColumnHeaderError As Boolean
    Dim bField36GainOnSaleIsActive As Boolean
    Dim bField47CashBasisBondWasSoldinaPriorYear As Boolean
    Dim bFirstRowPastedOkay As Boolean
    Dim bIShowedDemoMessage As Boolean
    Dim bIssueCostsAreGreaterThanZero As Boolean
    Dim bIToldThemAboutExcludedRecords As Boolean
    ''' <summary>
    ''' When True, psubF6 hides RTB2 and sends it back instead of scrolling it.
    ''' </summary>
    Dim bListViewIsBigger As Boolean
    ''' <summary>
    ''' Set True only when ListView1 held more than 30 rows at copy time.
    ''' </summary>
    Dim bLVwasCopied As Boolean
    Dim bOIDcolumnisIssueCosts As Boolean
    ''' <summary>
    ''' psubF6 clears this after showing the CashInterest message outside cost-basis mode.
    ''' </summary>
    Dim bOkayToDisplayNetYTDMessage As Boolean
    Dim bOKtoImportColumnHeaders As Boolean
    ''' <summary>
    ''' When True, psubF6 leaves RTB2's selection at its start instead of scrolling to the end.
    ''' </summary>
    Dim bThereWereErrors As Boolean
    Dim bUseYield As Boolean
    Dim dEIR As Double
    Dim dFileNetInterestYTD As Double
    Dim dGroupRecognitionDiscounts As Double
    Dim dGroupRecognitionPremiums As Double
    Dim dIssueCostBalance As Double
    Dim dMyCouponInterest As Double
    Dim dOIDaccumulated As Double
    Dim dOIDthisperiod As Double
    Dim iAmImportErrorCount As Integer
    Dim iAmScheduleTotalLines As Integer
    Dim ibShortCountOkayToImport As Integer
    Dim iExcludedRecordsCount As Integer
    Dim iField36GainOnSaleIsActive As Integer
    Dim ifield45Column As Integer
    Dim ifield46Column As Integer
    Dim iField47CashBasisBondWasSoldinaPriorYear As Integer
    Dim ifield47Column As Integer
    ''' <summary>
    ''' psubF6 zeroes this and iMaturedEarly on every import, and LabelMaturedRecords shows their
    ''' sum when either is above zero.
    ''' </summary>
    Dim iMatured As Integer
    Dim iMaturedEarly As Integer
    Dim iTotalRecordsExcluded As Integer
    ''' <summary>
    ''' psubF6 stores iSecondPeriodMonths here at the end of an import. When a later import finds it
    ''' above 1, say 3, it selects CBFontSize index 2 to recalculate 3 months.
    ''' </summary>
    Dim iWasNumberOfCalendarMonthsToCalculate As Integer
    Dim scol12 As String
    Dim scol13 As String
    Dim scol15 As String
    Dim sColumnHeaderError As String
    Dim sExcelReportFileName As String
    Dim sImportHeader As String
    Dim sPD As String
    Dim sPrincipal As String
    Dim sScheduleTotalLines As String
    Dim sSingleWorksheetName As String
    ''' <summary>
    ''' Characters 6-9 supply the year in the missing-column message.
    ''' </summary>
    Dim sWasDate As String
    Dim sWorksheetName As String
    Dim sWorksheetRow As String


    Dim bTheyWereRemindedAboutGoingBackInTime As Boolean
    Dim bUseReportView As Boolean
    Dim dadjustedprincipal As Double
    Dim ddeferral As Double
    Dim dEIRoverride As Double
    Dim dexpense As Double
    Dim dincome As Double
    Dim dnoterate As Double
    Dim dpayment As Double
    Dim dprincipal As Double
    Dim dterm As Double
    Dim mMenuF5 As System.Windows.Forms.MenuItem
    Dim mmenuF8 As MenuItem

    Dim mMenuRefresh As New MenuItem("Assigned")





End Class
