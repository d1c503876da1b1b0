Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class FormVALREREL584RetroMCA
	Inherits RENLAVO.MasterForm
	''' <summary>
	''' Option Strict Off above lets late binding and implicit narrowing compile across this whole
	''' class part. A type mismatch on any field below therefore shows up only at run time.
	''' </summary>
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' Handles clauses bind to WithEvents fields, not to the objects in them. Assigning another
	''' control to one of these fields moves its handlers to that control, and assigning Nothing
	''' detaches them.
	''' </summary>
	Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
	Friend WithEvents ListView1 As System.Windows.Forms.ListView
	Friend WithEvents PanelScreens As System.Windows.Forms.Panel
	Friend WithEvents LBAR8 As System.Windows.Forms.Label
	Friend WithEvents LBar4 As System.Windows.Forms.Label
	Friend WithEvents LabelF3 As System.Windows.Forms.Label
	Friend WithEvents LBar6 As System.Windows.Forms.Label
	Friend WithEvents LBar3 As System.Windows.Forms.Label
	Friend WithEvents LabelF2 As System.Windows.Forms.Label
	Friend WithEvents LabelF1 As System.Windows.Forms.Label
	Friend WithEvents LBar2 As System.Windows.Forms.Label
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
	Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	Friend WithEvents LabelInput As System.Windows.Forms.Label
	Friend WithEvents LabelCalculated As System.Windows.Forms.Label
	Friend WithEvents LabelPrincipal As System.Windows.Forms.Label
	Friend WithEvents LabelRate As System.Windows.Forms.Label
	Friend WithEvents LabelExpense As System.Windows.Forms.Label
	Friend WithEvents LabelPayment As System.Windows.Forms.Label
	Friend WithEvents LabelTerm As System.Windows.Forms.Label
	Friend WithEvents LabelIncome As System.Windows.Forms.Label
	Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
	Friend WithEvents TboxRate As System.Windows.Forms.TextBox
	Friend WithEvents TboxPayment As System.Windows.Forms.TextBox
	Friend WithEvents TboxTerm As System.Windows.Forms.TextBox
	Friend WithEvents TboxIncome As System.Windows.Forms.TextBox
	Friend WithEvents TboxExpense As System.Windows.Forms.TextBox
	Friend WithEvents TboxPrincipalC As System.Windows.Forms.TextBox
	Friend WithEvents LabelClick As System.Windows.Forms.Label
	Friend WithEvents BtnPrincipal As System.Windows.Forms.Button
	Friend WithEvents BtnRate As System.Windows.Forms.Button
	Friend WithEvents BtnPayment As System.Windows.Forms.Button
	Friend WithEvents BtnTerm As System.Windows.Forms.Button
	Friend WithEvents TboxRateC As System.Windows.Forms.TextBox
	Friend WithEvents TboxPaymentC As System.Windows.Forms.TextBox
	Friend WithEvents TboxTermC As System.Windows.Forms.TextBox
	Friend WithEvents BtnEIR As System.Windows.Forms.Button
	Friend WithEvents TboxEIRC As System.Windows.Forms.TextBox
	Friend WithEvents ColumnHeader0 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
	Friend WithEvents BtnDisplay As System.Windows.Forms.Button
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents RB1 As System.Windows.Forms.RadioButton
	''' <summary>
	''' Class-level Dim is Private. Every Boolean here starts False, every Double starts at 0 and
	''' every String starts as Nothing until it is set.
	''' </summary>
	Dim bPercentOwnedFV As Boolean
	Dim sAdditionalMessageForPbar As String
	''Use these when they can put in their own file names
	Private sPaymentsFileName As String	'WE WERE GOING TO HAVE THE USER PICK THEM. MIGHT DO IT YET
	''' <summary>
	''' The rows of the payments file. No code here reads one into it yet (see sPaymentsFileName):
	''' while it is empty, pfunCreatePaydownList takes the payments pick as canceled.
	''' </summary>
	Private alimportExcelPayments As New ArrayList
	''Use this for those who can do the whole calc in one fell swoop
	Dim bCalculatingAnotherFee As Boolean
	Private dTotalDeferralIncome As Double
	Private dTotalDeferralExpense As Double
	Private dTotalInvestorDeferralIncome As Double
	Private dTotalInvestorDeferralExpense As Double
	Private dInvestorIncome As Double
	Private dInvestorExpense As Double
	''This is for the double click message - show them only once, so it isn't annoying
	Private bIShowedDoubleClickMessage As Boolean
	''' <summary>
	''' This field is not declared WithEvents, so no Handles clause can target it or the menu item
	''' fields below. Their handlers have to be attached with AddHandler.
	''' </summary>
	Private menustrip1 As System.Windows.Forms.MenuStrip
	Private menuFileOpen As System.Windows.Forms.ToolStripMenuItem
	Private mMenuCalculateAnotherFee As System.Windows.Forms.ToolStripMenuItem
	Private menuFilePasteRecords As System.Windows.Forms.ToolStripMenuItem
	Private menuFilePrintPrefs As System.Windows.Forms.ToolStripMenuItem
	Private menuFileBondPrefs As System.Windows.Forms.ToolStripMenuItem
	Private menuFileAppendA As System.Windows.Forms.ToolStripMenuItem
	Private menuFileAppendB As System.Windows.Forms.ToolStripMenuItem
	Private menuFileReports As System.Windows.Forms.ToolStripMenuItem
	Private menuFileCopy As New System.Windows.Forms.ToolStripMenuItem
	Private menuFileCalculator As System.Windows.Forms.ToolStripMenuItem
	Private menufileExit As System.Windows.Forms.ToolStripMenuItem
	Private menufileMarketingScreen As System.Windows.Forms.ToolStripMenuItem
    Private menufileMarketingExpandLV As System.Windows.Forms.ToolStripMenuItem
    Private menufileFind As System.Windows.Forms.ToolStripMenuItem
    Private menuViewListViewPrefs As System.Windows.Forms.ToolStripMenuItem
	Private menuViewListViewFontSize As System.Windows.Forms.ToolStripMenuItem
	Private menuReportsReportList As New System.Windows.Forms.ToolStripMenuItem
	Private menuReportsThisScreen As New System.Windows.Forms.ToolStripMenuItem
	Private menuHelpTopics As System.Windows.Forms.ToolStripMenuItem
	Private menuHelpEnlarge As System.Windows.Forms.ToolStripMenuItem
	Private menuHelpAbout As System.Windows.Forms.ToolStripMenuItem
	Private menuHelpPrices As System.Windows.Forms.ToolStripMenuItem
	Private menuHelpEmail As System.Windows.Forms.ToolStripMenuItem
	Private menuHelpCall As System.Windows.Forms.ToolStripMenuItem
    Private sWhichRecordsWereImported As String
    Private sFileCalculationMonth As String
    Private sFileMonthForSchedule As String
    Private dFourFeesBookValue(4) As Double
    Private iAmIndividualLoansCount As Integer
    Private sBeginDatesPathandFileName As String
    Private sParOrPrincipal As String
    Private sCalcDateRetain As String
    Private bSignsWereReversed As Boolean
    Private iSignsWereReversed As Integer
    Private alPaydownChanges As ArrayList
    Private alBalanceChanges As ArrayList
    Dim bDisplayExpenseAsNegative As Boolean
    ''' <summary>
    ''' These are MenuItem, not ToolStripMenuItem. They belong to a ContextMenu or MainMenu and
    ''' cannot be added to menustrip1.
    ''' </summary>
    Private mMenuDisplayExpenseAsNegative As New System.Windows.Forms.MenuItem("With next import, &display expense as (negative)", AddressOf DisplayExpenseNegative_Click)
    Private mMenuDoNotDisplayExpenseAsNegative As New System.Windows.Forms.MenuItem("With next import, d&o not display expense as (negative)", AddressOf DoNotDisplayExpenseNegative_Click)
    Private bDoingPDF As Boolean
    Private sLoanImportFolderAndFile As String
    Private dFourFeesTotal(3) As Double
    Private sFourFeesID As String
    ''This is for multi page reports
    Dim dGroupTotalExtensions(3, 3) As Double
    Dim dWorksheetTotalExtensions(3, 3) As Double
    Dim dFileTotalExtensions(3, 3) As Double
    ''for excel bond import
    Private bImportFileIsLoanFile As Boolean
    Private sLabelFileNameText As String
    Private bOkayToSaveMasterFile As Boolean
    Private sCalendarRestrictionDate As String
	Private sLoanFileNameOnly As String
    Private sVALREREL310ParamFile As String
    Private bWeHaveaPriorMonthMasterFile As Boolean
    Private alindex As ArrayList
    Dim dGroupTotals(3, 6) As Double
    Dim dWorksheetTotals(3, 6) As Double
    Dim bAlwaysDoTotalsOnly As Boolean
    Dim bDoTotalsOnly As Boolean
    Dim iActualImportedRecords As Integer
    Dim bRecordsAndSubTotals As Boolean
    ''' <summary>
    ''' This field is declared Integer. Under Option Strict Off a Double assigned to it is rounded
    ''' half to even, so 2.5 stores 2 and 3.5 stores 4.
    ''' </summary>
    Dim dSubtotalsOnlyThresholdCount As Integer
    ''for GL Export
    Private sJVChoice As String
    Private sJVFileName As String = "JVFileChoices584-" & ModCustomer.imCompanyNumber & ".txt"
    Private bThereWereErrors As Boolean
    Private iMaxImportColumns As Integer
    Private bTheFileWasImported As Boolean
    Private iMaturedEarly As Integer
    ''This is for the Issue Cost Screen. Same as I use for investor on other screens
    Private bDoingIssueCosts As Boolean
    Private bIShowedDemoMessage As Boolean
    Private alPass1Interest As ArrayList
    Private bThisIsSecondPass As Boolean
    Private iSecondPeriodMonths As Integer
    Private sScheduleTotalLines As String
    Private iAmScheduleTotalLines As Integer
    Private sRTB2 As String
    ''VALREREL510: you eventually preselect whether they want the journal included and/or certain reports.
    ''Once you decide to do the reports, you tack them into the metafile after the journal.
    ''It was getting time consuming and there needs to be a holding place for things
    Private bIncludeTheJournal As Boolean
    Private bNewRecordsReport As Boolean
    Private bZeroBalanceReport As Boolean
    Private bTakeAllThisMonth As Boolean
    Private bInterestAccrualReport As Boolean
    Private sAccrualJVisFor As String
    Private sExtraReportTitle As String
    Private bParAmortizationReport As Boolean
    Private sParAmortizeThruDate As String
    Private sExcelReportFileName As String
    Private sExcelReportFileNameOpened As String
    Private bIncludeDetail As Boolean
    Private bUseReportView As Boolean
    Private bFirstRowPastedOkay As Boolean
    Dim sExcelFileName As String
    Dim bOurExcelFileExists As Boolean
    Dim alPastedArray As ArrayList
    Dim alReDoArray As ArrayList
    Dim sWasDate As String
    Dim bTheyPasted As Boolean
    ''This is used to pass the calc date to another forms
    Dim sCalcDate As String
    Dim bUseYield As Boolean
    Dim iAmImportErrorCount As Integer
    Dim bIamsecondRBchange As Boolean
    Private mMenuF5 As System.Windows.Forms.MenuItem
    Dim bLVwasCopied As Boolean
    Dim bErrorOccurred As Boolean
    ''Used in VALREREL524CSV - when reading SAM.Csv records this is set to true and adds row 8,9,10 to
    ''a group total
    Private bIAmReadingSAMrecords As Boolean
    ''VALREREL510 - one row was 'click to edit' - and made the form super high. This keeps the old form height
    Private iKeepMyFormHeight As Integer
    Dim alMoveCursorArray As ArrayList
    ''I'm forcing something in ValreRel532 and thinkling this might be the answer everywhere else
    Private sRTBLinks() As String
    Private bIAmLoaded As Boolean
    Private biSetExtraColumns As Boolean
    ''Under the Calculations menu, there was the option to view the data on this screen.
    ''I moved it over to the View Menu which was EMPTY. YIKES!!
    ''Why do that? Because that is a VIEW of the data on this screen - not a calculation
    Private mMenuF2 As New System.Windows.Forms.MenuItem
	Private mmenuF8 As New System.Windows.Forms.MenuItem
	Private mMenuF3 As System.Windows.Forms.MenuItem
	Private mMenuRefresh As New System.Windows.Forms.MenuItem("Assigned")
	Private mMenuOpenExcel As System.Windows.Forms.MenuItem
	Private mMenuKen As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Money amounts and rates are binary Double, so cents are not exact: 0.1 + 0.2 gives
    ''' 0.30000000000000004. Totals that are expected to tie out need rounding to cents before they
    ''' are compared.
    ''' </summary>
    Private dprincipal As Double
    Private dnoterate As Double
    ''' <summary>
    ''' The term is a Double, so a fractional term is held as given. Turning it into a period count
    ''' with CInt rounds half to even, while Int or Fix truncates, and the two can differ by one
    ''' period.
    ''' </summary>
    Private dterm As Double
    Private dpayment As Double
    Private dEIR As Double
    Private dpaymentsperyear As Double
    Private ddaysinyear As Double
    Private dadjustedprincipal As Double
    Private dincome As Double
    Private dexpense As Double
    Private ddeferral As Double
    Private dEIRoverride As Double
    Private sExpense As String
    Private sIncome As String
    Private sPrincipal As String
    Private sPurchase As String
    Private sMature As String
    Private sPD As String
End Class
