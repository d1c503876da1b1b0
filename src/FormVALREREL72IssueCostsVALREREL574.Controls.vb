Option Strict Off
Option Explicit On

' Designer part of FormVALREREL72IssueCostsVALREREL574: the controls its code and its InitializeComponent use, and the form's
' own fields.
Partial Public Class FormVALREREL72IssueCostsVALREREL574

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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelCalculated As System.Windows.Forms.Label
    Friend WithEvents LabelClick As System.Windows.Forms.Label
    Friend WithEvents LabelExpense As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelIncome As System.Windows.Forms.Label
    Friend WithEvents LabelInput As System.Windows.Forms.Label
    Friend WithEvents LabelPayment As System.Windows.Forms.Label
    Friend WithEvents LabelPrincipal As System.Windows.Forms.Label
    Friend WithEvents LabelRate As System.Windows.Forms.Label
    Friend WithEvents LabelTerm As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents RB1 As System.Windows.Forms.RadioButton
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents TboxEIRC As System.Windows.Forms.TextBox
    Friend WithEvents TboxExpense As System.Windows.Forms.TextBox
    Friend WithEvents TboxIncome As System.Windows.Forms.TextBox
    Friend WithEvents TboxPayment As System.Windows.Forms.TextBox
    Friend WithEvents TboxPaymentC As System.Windows.Forms.TextBox
    Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
    Friend WithEvents TboxPrincipalC As System.Windows.Forms.TextBox
    Friend WithEvents TboxRate As System.Windows.Forms.TextBox
    Friend WithEvents TboxRateC As System.Windows.Forms.TextBox
    Friend WithEvents TboxTerm As System.Windows.Forms.TextBox
    Friend WithEvents TboxTermC As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Recreated with the accrual-adjustment lists and the FASB paydown, rate-change and increase
    ''' lists only while bPRamountsHaveBeenCreated is False, so one list can gather records across
    ''' several sheets or files.
    ''' </summary>
    Dim alMasterRecordNumber As ArrayList
    ''' <summary>
    ''' Holds one entry per accepted bond row in first-pass order: field 25 minus field 24, then
    ''' smdot, then dOIDaccumulated minus dOIDthisperiod, or "0.00" if that fails. The second pass
    ''' reads entry ibondNumber - 1, so index 0 is a "0.00" placeholder when the copy-row box reads
    ''' "1".
    ''' </summary>
    Dim alPass1Interest As ArrayList
    ''' <summary>
    ''' Holds the rows to list, each split on cmChar. Its count sizes the progress bar and the row
    ''' loop, and an empty list gives only the "No records were imported." text.
    ''' </summary>
    Dim alPastedArray As ArrayList
    ''' <summary>
    ''' Copies every pasted row, but only when the copy-row box reads "1" and more than one row was
    ''' pasted.
    ''' </summary>
    Dim alReDoArray As ArrayList
    Dim alVALREREL574AccrualAdjustmentsAmounts As ArrayList
    Dim alVALREREL574AccrualAdjustmentsKeyFile As ArrayList
    Dim bColumnFisAcquisitionCosts As Boolean
    Dim bColumnFisIssueCosts As Boolean
    Dim bDoCouponAccruals As Boolean
    ''' <summary>
    ''' Set when a fill had errors. While it is set, later error-free fills still add the
    ''' initial-import error row and clear bPRamountsHaveBeenCreated.
    ''' </summary>
    Dim bErrorWithImport As Boolean
    Dim bField36GainOnSaleIsActive As Boolean
    ''' <summary>
    ''' Turned off, with ifield47Column set to 0, when a second pass longer than one month ends in a
    ''' different year from the one it starts in.
    ''' </summary>
    Dim bfield47Active As Boolean
    Dim bField47CashBasisBondWasSoldinaPriorYear As Boolean
    Dim bGroupRowsExist As Boolean
    Dim bImportFileHadPremiumsOrDiscounts As Boolean
    Dim bIssueCostsAreGreaterThanZero As Boolean
    Dim bMasterRecordExists As Boolean
    Dim bmPremiumOrDiscountExists As Boolean
    ''' <summary>
    ''' False makes the next fill recreate the shared key and amount lists. It is set True after the
    ''' row loop and back to False when a fill has errors or error rows.
    ''' </summary>
    Dim bPRamountsHaveBeenCreated As Boolean
    Dim bPRamountsHaveBeenCreatedForThisRecord As Boolean
    ''' <summary>
    ''' Set when a C or N date, or a D field 3 date, falls after sParAmortizeThruDate; those cells
    ''' get color key "13".
    ''' </summary>
    Dim bSomeDebtHasFutureBeginDate As Boolean
    Dim bSomeRecordsHadEarlyPayoffDateChanged As Boolean
    ''' <summary>
    ''' Set when a balance cell gets color key "14": D and N rows at or below zero, C rows only at
    ''' exactly zero.
    ''' </summary>
    Dim bSomeRecordsHaveMatured As Boolean
    Dim bSUBGROUPRowsExist As Boolean
    Dim bSUBGROUPsubtotalsAFTERaGroupError As Boolean
    Dim bThereWereErrors As Boolean
    Dim bThisIsSecondPass As Boolean
    ''' <summary>
    ''' Worked out again on each fill; it is True only when smUSCchoice is "12".
    ''' </summary>
    Dim bUseYield As Boolean
    Dim dEIR As Double
    Dim dFileNetInterestYTD As Double
    ''' <summary>
    ''' Sums field 24 for rows whose field 6 is not "P", while dGroupRecognitionPremiums takes the
    ''' "P" rows. Both are zeroed after a fill that was not canceled and stayed within 99 errors.
    ''' </summary>
    Dim dGroupRecognitionDiscounts As Double
    Dim dGroupRecognitionPremiums As Double
    ''' <summary>
    ''' Group-level totals. Row 1 is D rows, row 2 C rows, row 3 N rows whose field 6 is "D", and
    ''' row 4 other N rows. Column 0 counts rows and the higher columns sum amounts.
    ''' </summary>
    Dim dGroupTotals(,) As Double
    Dim dIssueCostBalance As Double
    Dim dMasterArrayChanges(,) As Double
    ''' <summary>
    ''' Reset to 0 on each fill and checked against ibShortCount under bShortFile; a row that would
    ''' pass that limit ends the import.
    ''' </summary>
    Dim dMasterRecordCountForDemo As Double
    ''' <summary>
    ''' Shown in each D row's coupon cell, and added to column 8 of the group and file totals.
    ''' </summary>
    Dim dMyCouponInterest As Double
    Dim dOIDaccumulated As Double
    Dim dOIDthisperiod As Double
    Dim dRunningNcount As Double
    Dim dTotalPaydownsWhenTestingForPar As Double
    ''' <summary>
    ''' File-level totals laid out like dGroupTotals. In row 1, columns 9 and 10 both gather field
    ''' 42 times the field 1 rate.
    ''' </summary>
    Dim dtotals(,) As Double
    ''' <summary>
    ''' Counts rows rejected with a logged error. Once it goes above 99, the fill stops and reports
    ''' that the error count was exceeded.
    ''' </summary>
    Dim iAmImportErrorCount As Integer
    Dim iAmScheduleTotalLines As Integer
    Dim ibShortCountOkayToImport As Integer
    ''' <summary>
    ''' Counts rows left out while RB9 is checked because their field 73 month is after the picked
    ''' month; Group(1) counts the same rows.
    ''' </summary>
    Dim iExcludedRecordsCount As Integer
    Dim iField36GainOnSaleIsActive As Integer
    Dim iField47CashBasisBondWasSoldinaPriorYear As Integer
    Dim ifield47Column As Integer
    Dim iMasterRecordNumber As Integer
    Dim iMatured As Integer
    Dim imTotalRecordsExcluded As Integer
    ''' <summary>
    ''' Gives the length of the second-pass period, counting the start month. For 3, a pick of
    ''' 03/28/2024 ends on 05/15/2024.
    ''' </summary>
    Dim iSecondPeriodMonths As Integer
    Dim iWasNumberOfCalendarMonthsToCalculate As Integer
    Dim sColumnHeaderError As String
    Dim sEarlyPayoffMasterDate As String
    Dim sEarlyPayoffMasterMessage As String
    Dim sImportHeader As String
    Dim sMasterSamBeginDate As String
    Dim sMasterSamEarlyPayoffDate As String
    Dim sMasterSamMaturityDate As String
    ''' <summary>
    ''' Takes field 64 of the current row. "D", "C" and "N" decide the indent, the totals row and
    ''' the cells, and any other code adds no list row.
    ''' </summary>
    Dim sMCPRCode As String
    Dim smPlusPremium As String
    ''' <summary>
    ''' Holds the picked date on a first pass and the period end on a second; the future-date colors
    ''' compare against it.
    ''' </summary>
    Dim sParAmortizeThruDate As String
    ''' <summary>
    ''' Summary text with cmRed, cmBold and cmItalic markers and smFeed breaks, handed to RTB2 in
    ''' one call at the end of a fill.
    ''' </summary>
    Dim sRTB2 As String
    Dim sSamRecordIsDebtRecord As String
    Dim sScheduleTotalLines As String
    Dim sSingleWorksheetName As String
    ''' <summary>
    ''' Holds the picked date as MM/DD/YYYY. The RB9 exclusion and the year-end test use it even on
    ''' a second pass.
    ''' </summary>
    Dim sWasDate As String
    Dim sWorksheetName As String
    Dim sWorksheetRow As String

    Dim alMoveCursorArray As ArrayList
    Dim bIAmLoaded As Boolean

    Dim alIDNumbers As ArrayList
    Dim bAppendRowNumber As Boolean
    Dim bCashDueReport As Boolean
    Dim bCostBasisInitialFileImportGenerateYTD As Boolean
    Dim bCouponStatusReport As Boolean
    Dim bDoingIssueCosts As Boolean
    Dim bDoingRowHeaderReport As Boolean
    Dim bExcelColumnHeaderError As Boolean
    Dim bField45Active As Boolean
    Dim bField46Active As Boolean
    Dim bFinalizedReport As Boolean
    Dim bFirstRowPastedOkay As Boolean
    Dim bIncludeDetail As Boolean
    Dim bIncludeTheJournal As Boolean
    Dim bInterestAccrualActualReport As Boolean
    Dim bInterestAccrualReport As Boolean
    Dim bInterestAccrualReversal As Boolean
    Dim bInterestAmoNETreport As Boolean
    Dim bIShowedDemoMessage As Boolean
    Dim bIToldThemAboutExcludedRecords As Boolean
    Dim bListViewIsBigger As Boolean
    Dim bLVwasCopied As Boolean
    Dim bNewRecordsReport As Boolean
    Dim bOkayToDisplayNetYTDMessage As Boolean
    Dim bParAmortizationReport As Boolean
    Dim bTakeAllThisMonth As Boolean
    Dim bTheFileWasImported As Boolean
    Dim bTheyPasted As Boolean = True
    Dim bUseReportView As Boolean
    Dim dGroupTotalExtensions(,) As Double
    Dim iMaturedEarly As Integer
    Dim iMaxImportColumns As Integer
    Dim iTotalRecordsExcluded As Integer
    ''' <summary>
    ''' Each field created with New MenuItem here exists from construction with the text "Assigned",
    ''' while mMenuF5 and mmenuF8 stay Nothing until something assigns them.
    ''' </summary>
    Dim mmenuF11 As New MenuItem("Assigned")
    Dim mMenuF2 As New MenuItem("Assigned")
    Dim mMenuF3 As New MenuItem("Assigned")
    Dim mMenuF5 As System.Windows.Forms.MenuItem
    Dim mmenuF8 As MenuItem
    Dim mMenuFP As New MenuItem("Assigned")
    Dim mMenuNETReport As New MenuItem("Assigned")
    Dim mMenuNETReport2 As New MenuItem("Assigned")
    Dim sAccrualJVisFor As String
    Dim sExcelReportFileName As String
    Dim sExcelReportFileNameOpened As String
    Dim sExtraReportTitle As String
    Dim sLastYearQC As String
    Dim sThisYearQC As String

    Dim bOIDcolumnisIssueCosts As Boolean
    Dim dadjustedprincipal As Double
    Dim dexpense As Double
    Dim dincome As Double
    Dim dprincipal As Double
    Dim mMenuRefresh As New MenuItem("Assigned")





End Class
