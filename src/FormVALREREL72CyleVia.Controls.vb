Option Strict Off
Option Explicit On

' Designer part of FormVALREREL72CyleVia: the controls its code and its InitializeComponent use, and the form's
' own fields.
Partial Public Class FormVALREREL72CyleVia

    Friend WithEvents BtnDisplay As System.Windows.Forms.Button
    Friend WithEvents BtnEIR As System.Windows.Forms.Button
    Friend WithEvents BtnPayment As System.Windows.Forms.Button
    Friend WithEvents BtnPrincipal As System.Windows.Forms.Button
    Friend WithEvents BtnRate As System.Windows.Forms.Button
    Friend WithEvents BtnTerm As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader0 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LabelCalculated As System.Windows.Forms.Label
    Friend WithEvents LabelExpense As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelIncome As System.Windows.Forms.Label
    Friend WithEvents LabelInput As System.Windows.Forms.Label
    Friend WithEvents LabelPayment As System.Windows.Forms.Label
    Friend WithEvents LabelPrincipal As System.Windows.Forms.Label
    Friend WithEvents LabelRate As System.Windows.Forms.Label
    Friend WithEvents LabelTerm As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents RB2 As System.Windows.Forms.RadioButton
    Friend WithEvents RB3 As System.Windows.Forms.RadioButton
    Friend WithEvents RB4 As System.Windows.Forms.RadioButton
    Friend WithEvents RB5 As System.Windows.Forms.RadioButton
    Friend WithEvents TboxEIRC As System.Windows.Forms.TextBox
    Friend WithEvents TboxExpense As System.Windows.Forms.TextBox
    Friend WithEvents TboxIncome As System.Windows.Forms.TextBox
    Friend WithEvents TBoxOverride As System.Windows.Forms.TextBox
    Friend WithEvents TboxPayment As System.Windows.Forms.TextBox
    Friend WithEvents TboxPaymentC As System.Windows.Forms.TextBox
    Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
    Friend WithEvents TboxPrincipalC As System.Windows.Forms.TextBox
    Friend WithEvents TboxRate As System.Windows.Forms.TextBox
    Friend WithEvents TboxRateC As System.Windows.Forms.TextBox
    Friend WithEvents TboxTerm As System.Windows.Forms.TextBox
    Friend WithEvents TboxTermC As System.Windows.Forms.TextBox

    Dim bACalledCallableBondRequiresASaleDate As Boolean
    ''' <summary>
    ''' Set while the bond grid is filled, from column F (index 5) of the first pasted row only: a
    ''' heading longer than three characters that starts with "ISS" sets bColumnFisIssueCosts, and
    ''' one that starts with "ACQ" sets this flag, in any letter case. Either flag clears fields 45
    ''' to 47 and their column numbers.
    ''' </summary>
    Dim bColumnFisAcquisitionCosts As Boolean
    Dim bColumnFisIssueCosts As Boolean
    ''' <summary>
    ''' Cleared on each fill and set only when bmVALREREL53IsActive is on, the first row has at
    ''' least 20 columns, and index 17 starts with "COUPON".
    ''' </summary>
    Dim bDoCouponAccruals As Boolean
    Dim bField36GainOnSaleIsActive As Boolean
    Dim bField47CashBasisBondWasSoldinaPriorYear As Boolean
    Dim bOKtoImportColumnHeaders As Boolean
    ''' <summary>
    ''' True only when smUSCchoice is "12"; reset to False on each fill.
    ''' </summary>
    Dim bUseYield As Boolean
    ''' <summary>
    ''' Zeroed on each fill, then each accepted row's dMyCouponInterest is added. The total is the
    ''' first amount on the portfolio line.
    ''' </summary>
    Dim dCouponInterestReportTotals As Double
    ''' <summary>
    ''' Zeroed on each fill. The portfolio line divides it by the column 6 total, so 36,500,000 over
    ''' 100,000 shows "$WtdDays: 365". A negative value leaves that text blank.
    ''' </summary>
    Dim dDollarWeightedRemainingTermInDays As Double
    ''' <summary>
    ''' Zeroed before the recap. Only the discount and premium group cases of the recap loop set
    ''' this value and the next one, from column 2 of groups 1 and 2.
    ''' </summary>
    Dim dGroupRecognitionDiscounts As Double
    Dim dGroupRecognitionPremiums As Double
    ''' <summary>
    ''' Used as the cost basis amount instead of balance less samRecord(55) when index 15 holds
    ''' issue costs.
    ''' </summary>
    Dim dIssueCostBalance As Double
    ''' <summary>
    ''' The current row's coupon interest. It is taken off the row's balance, so 10,000.00 less
    ''' 250.00 shows 9,750.00, and it becomes the balance text when the balance is zero.
    ''' </summary>
    Dim dMyCouponInterest As Double
    Dim dOIDaccumulated As Double
    Dim dOIDthisperiod As Double
    ''' <summary>
    ''' Zeroed on each fill. Once it passes 99 the row loop stops and the recap is left out. After
    ''' the recap prints the count, it is reset to zero.
    ''' </summary>
    Dim iAmImportErrorCount As Integer
    ''' <summary>
    ''' Counts the records in sScheduleTotalLines. Records are joined by smdot, and the fields
    ''' within a record by cmChar.
    ''' </summary>
    Dim iAmScheduleTotalLines As Integer
    Dim ibShortCountOkayToImport As Integer
    ''' <summary>
    ''' Counts rows left out of the grid because their samRecord(3) month falls after
    ''' sParAmortizeThruDate while RB9 is checked.
    ''' </summary>
    Dim iExcludedRecordsCount As Integer
    Dim iField36GainOnSaleIsActive As Integer
    ''' <summary>
    ''' Field 45 is read from column 13 and field 46 from column 14. Both column numbers are 0 when
    ''' column F holds issue or acquisition costs.
    ''' </summary>
    Dim ifield45Column As Integer
    Dim ifield46Column As Integer
    Dim iField47CashBasisBondWasSoldinaPriorYear As Integer
    Dim ifield47Column As Integer
    Dim sColumnHeaderError As String
    ''' <summary>
    ''' MM/DD/YYYY text. It equals the calculation date on a first pass and is moved forward by
    ''' iSecondPeriodMonths - 1 on a second pass. Rows and second amounts dated after this month are
    ''' dropped.
    ''' </summary>
    Dim sParAmortizeThruDate As String
    ''' <summary>
    ''' The recap's discount case takes character 1 and its premium case takes character 0, so those
    ''' cases need at least two characters.
    ''' </summary>
    Dim sPD As String
    ''' <summary>
    ''' Status text built up during the fill. It is written to RTB2 once, at the end.
    ''' </summary>
    Dim sRTB2 As String
    Dim sScheduleTotalLines As String
    ''' <summary>
    ''' Holds the sheet of the last file entry that split without error.
    ''' </summary>
    Dim sSingleWorksheetName As String
    Dim sWorksheetName As String
    Dim sWorksheetRow As String

    Dim bTheFileWasImported As Boolean
    Dim dadjustedprincipal As Double
    Dim ddeferral As Double
    Dim dEIRoverride As Double
    Dim dexpense As Double
    Dim dincome As Double
    Dim dnoterate As Double
    Dim dpayment As Double
    Dim dprincipal As Double
    Dim dterm As Double

    Dim bCashDueReport As Boolean
    Dim bCouponStatusReport As Boolean
    Dim bDoingRowHeaderReport As Boolean
    Dim bFinalizedReport As Boolean
    Dim bIncludeDetail As Boolean
    Dim bIncludeTheJournal As Boolean
    Dim bInterestAccrualActualReport As Boolean
    Dim bInterestAccrualReport As Boolean
    Dim bInterestAccrualReversal As Boolean
    Dim bInterestAmoNETreport As Boolean
    Dim bLVwasCopied As Boolean
    Dim bNewRecordsReport As Boolean
    Dim bParAmortizationReport As Boolean
    Dim bTakeAllThisMonth As Boolean
    Dim bUseReportView As Boolean
    Dim iMaxImportColumns As Integer
    Dim sAccrualJVisFor As String
    Dim sExtraReportTitle As String





End Class
