' Holds the application's shared state as Friend fields of one module, so every form and routine
' in the assembly reads and writes the same flags, counters, arrays and markers without passing
' them around. The module has no methods. Its initializers run in textual order the first time any
' member is touched, so a field can use values declared above it, as smDate does with imMonth,
' imDay and smYear. Some initializers build objects at that moment: forms, controls, ArrayLists
' and a culture. Other reference fields and arrays stay Nothing or keep their declared size until
' outside code assigns or ReDims them.
Partial Module moddata
    ''' <summary>
    ''' No initializer, so this stays Nothing until assigned. The ArrayLists built with New further
    ''' down are never Nothing unless reassigned.
    ''' </summary>
    Friend alPasteWeb As ArrayList
    Friend imGraphMonthlyAmounts() As Double
    Friend smGraphRowDescriptions() As String
    Friend imGraphMonthlyAmountsTWO() As Double
    Friend imGraphMonthlyAmountsTHREE() As Double
    ''' <summary>
    ''' All three Thread fields start as Nothing, so code must assign one before calling its
    ''' members.
    ''' </summary>
    Friend pThread As Threading.Thread
    Friend Nthread As Threading.Thread
    Friend alVALREREL17Percentages As ArrayList
    Friend modDialogResult As DialogResult
    Friend aGLArrayList As ArrayList
    Friend sqModFileNames() As String
    Friend smLinks() As String
    Friend smlinksCopy() As String
    Friend malMultipleLines As ArrayList
    Friend alFormOptionArray As ArrayList
    Friend almPermissions As ArrayList
    Friend imPbarCount As Integer
    Friend imPbarMax As Integer
    Friend oThread As Threading.Thread
    Friend smShortDate As String
    Friend amCF() As String
    Friend amCR() As Decimal

    Friend bmVALREREL574NoInterestAccruals As Boolean = False
    Friend smSubtotalValue1isBlank As String = ""
    Friend smSubtotalValue2isBlank As String = ""
    Friend smSubtotalValue3isBlank As String = ""
    Friend smSubtotalValue4isBlank As String = ""
    Friend smSubtotalValue5isBlank As String = ""
    Friend bmFASBGrossFees As Boolean = False
    Friend bmMCAallowPayments As Boolean = False
    Friend imVALREREL584FeeToImport As Integer = 0
    Friend imVALREREL584FeesToImportTotalCount As Integer = 0
    Friend smUCS584FeeToImportDescription As String = "Discount"
    Friend bmVALREREL584CalculateFuturePaymentAmounts As Boolean = True
    Friend bmProjectionPaymentsWereCalculatedBySoftware As Boolean = False
    Friend bmVALREREL584FirstDueDateISfirstduedate As Boolean = True
    Friend bmVALREREL584InvestorVersion As Boolean = False
    Friend bmVALREREL584InvestorSwitchPercentOwned As Boolean = False
    Friend dmusc584GrossOriginalFaceValue As Double = 0
    Friend dmusc584GrossCurrentFaceValue As Double = 0
    Friend dmusc584GrossOriginalIncome As Double = 0
    Friend dmusc584GrossOriginalExpense As Double = 0
    Friend bmVALREREL15EarlyWriteOffTerm As Boolean = False
    Friend bmUse2019ColorScheme As Boolean = True
    Friend bmUse2019MenuStrip As Boolean = True
    Friend iAlvoniaFileNumber As Integer = 0
    Friend sAlvoniaIntercompanyName As String = ""
    ''' <summary>
    ''' Created during module initialization, so callers can Add to these two lists without creating
    ''' them first.
    ''' </summary>
    Friend sAlvoniaAllIntercompanyNames As New ArrayList
    Friend sAlvoniaIntercompanyReruns As New ArrayList
    Friend bmVALREREL584Retro As Boolean = False
    Friend bmRemoveTrailingGLminussign As Boolean = False
    Friend smPPQdemoMessageHasBeenDisplayed As Boolean = False
    Friend smAllocateTo5 As Boolean = False
    Friend bmVALREREL501Retro As Boolean = False
    Friend bmVALREREL501plus10 As Boolean = False
    Friend bmVALREREL502Retro As Boolean = False
    Friend smPDFfilename As String = "BELTERA-PopulateAdobe.pdf"
    Friend bmPDFmessageWasDisplayed As Boolean = False
    Friend smPDFdllFileName As String = "PdfSharp-gdi.dll"
    Friend smPDFExists As Boolean = False
    Friend bmCostBasisAccounting As Boolean = False
    Friend smPrinterFontFileName As String = ""
    Friend smPrinterFontFileLV As String = ""
    Friend smRentalClientCode As String = ""
    Friend smRentalclientCodePage As String = ""
    Friend bmRentalCodeHasBeenCheckedThisSession As Boolean = False
    Friend imLicenseErrorCode As Integer = 0
    Friend smLicenseExpirationDate As String = ""
    Friend bmClientsAreRentalsAndLeases As Boolean = False
    Friend bmGraphAccumulateData As Boolean = False
    Friend imGraphPeriodInMonths As Integer = 0
    Friend bmFormReportViewCanPrint As Boolean = True
    Friend bmFormReportViewShowOkayToGraphMessage As Boolean = False
    Friend bmVALREREL10BiWeeklyIsOkay As Boolean = False
    Friend bmImportFileReplaceQuotes As Boolean = False
    Friend bmActualDaysHasTakePriorThruDate As Boolean = False
    Friend bmBuildingReportDisplay As Boolean = False
    Friend smReportViewBigTitle As String = ""
    Friend bmUSCisHotKeyStart As Boolean = False
    ''' <summary>
    ''' Constructing this field builds the progress form during module initialization, before any
    ''' caller shows it.
    ''' </summary>
    Friend FPBarFormP2014 As New FormProgressBarP2014
    Friend bmIsPThreadAlive As Boolean = False

    Friend imModInvokePbarMaxActual As Integer = 0
    Friend alClassOpenAFile2012DecFilesToRead As New ArrayList
    Friend bmClipboardOutputIsAJournalVoucher As Boolean = False
    Friend bmMultipleWorksheetsWereImported As Boolean = False
    Friend bmOkayToImportMultipleWorksheets As Boolean = False
    Friend bmOkayToImportMultipleFiles As Boolean = False
    Friend alExcelFileNamesAndSheets As New ArrayList
    Friend smPricePageLink As String = ""
    Friend imodNewRecords As Integer = 0
    Friend imodUpdatedRecords As Integer = 0
    ''' <summary>
    ''' In VB a bound of 1 gives two elements, indices 0 and 1. Being Private, only declarations of
    ''' moddata, including any other Partial parts, can reach it.
    ''' </summary>
    Private ACRfundings(1) As Decimal
    Friend dmTotalACRFunding As Decimal = 0
    Friend dmMethod6UnitsTotal As Decimal = 0
    Friend dmMethod6UnitsTakenThisMonth As Decimal = 0
    Friend dmMethod6UnitsRemaining As Decimal = 0
    Private sModDataFakeSam11 As String = ""
    Friend bmMethod6AllUnitsTakenDidNotEqualTotalUnits As Boolean = False
    Friend dmMethod6ZeroUnitsCode As Double = 0
    Friend bmUseCostBasis As Boolean = False
    Friend dmVALREREL17LTPercentRecognitionDenominator As Decimal = 0
    Friend bmOkayToOpenAndImportAFile As Boolean = True
    Friend smWorksheetImportedName As String = ""
    Friend bmTakeOddAmountAtEnd As Boolean = False
    ''' <summary>
    ''' Five, the same count as the per-level blank strings smSubtotalValue1isBlank through
    ''' smSubtotalValue5isBlank.
    ''' </summary>
    Friend imMaxSubtotals As Integer = 5
    Friend bmDemoNote1 As Boolean = True
    Friend bmMoreReportsAreComing As Boolean = False
    Friend smAPPU As String = ""
    Friend smAPPSubU As String = ""
    Friend bmodU04CalculateActualDays As Boolean = False
    Friend bmodU04IncludeThruDate As Boolean = False
    Friend bmFormAdjustmentIWasAdjusted As Boolean = False
    Friend imodOriginalRecordCount As Integer = 0
    Friend bIAmEditingFields As Boolean = False
    Friend bFormOptionBoxHasAnX As Boolean = True
    Friend smOptionBoxColumn1Value As String = ""
    Friend bmShowReportViewDemoNoteAboutAdditionalReporting As Boolean = False
    Friend smMouseLeftClick As String = "Left click"
    Friend smMouseRightClick As String = "Right click"

#Region "Global constants"
    ''' <summary>
    ''' LB holds a one-character String, while the markers after it are Char, so comparisons against
    ''' LB are string comparisons.
    ''' </summary>
    Friend LB As String = "ÿ"  'Line Break character
    ''' <summary>
    ''' Chr maps each code through the current ANSI code page. Codes 254 down to 251 give four
    ''' different marker characters.
    ''' </summary>
    Friend cmRed As Char = Chr(254)
    Friend cmBox As Char = Chr(253)
    Friend cmPageNumber As Char = Chr(252)
    Friend cmLineOne As Char = Chr(251)
    ''' <summary>
    ''' cmChar is the tab character, and cmCharQuote is Chr(34), the double quote.
    ''' </summary>
    Friend cmChar As Char = vbTab
    Friend cmCharQuote As Char = Chr(34)
    Friend bOkayToCopyMultipleDescriptions As Boolean = False 'this bool fixes an issue with the ability to copy a descriptionw with a + following it. However, I need to watch out form potential issues where I do want it to copy by whole. Similarly, I have allowed multiple percent fields, but will need to watch it for possible glitches while inserting rows
#End Region

#Region "Global variables"
    Friend smAuditCalcDate As String = ""
    Friend sCalcDate As String = "" 'MM/DD/YYYY calculation date of the screen that runs a calculation
    Friend iMyFormTop As Integer = 0
    Friend iMyFormHeight As Integer = 0
    Friend sqModFullFileName As String = ""
    Friend bqModFullFileNameOkay As Boolean = False
    ''' <summary>
    ''' Bound 10 gives eleven MenuItem slots, indices 0 to 10, all Nothing until filled.
    ''' </summary>
    Friend qFileMenuFiles(10) As MenuItem
    ''' <summary>
    ''' Two elements, indices 0 and 1.
    ''' </summary>
    Friend imXAPPFile(1) As Integer

#Region "Font Characters"
    ''' <summary>
    ''' Each one-character string literal becomes a Char. Every symbol in this region is distinct,
    ''' so a single Char comparison tells the markers apart.
    ''' </summary>
    Friend cmGray As Char = "▹"
    Friend cmSplit As Char = "►"
    Friend cmItalic As Char = "▻"
    Friend cmGreen As Char = "▼"
    Friend cmBlue As Char = "▽"
    Friend cmBold As Char = "▾"
    Friend cmFont12 As Char = "▿"
    Friend cmfont14 As Char = "◀"
    Friend cmUnderline As Char = "◁"
    Friend cmImage As Char = "◂"
    Friend cmLink As Char = "◃"
    Friend cmFont08 As Char = "◄"
    Friend cmHalfRow As Char = "◅"
    Friend cmfullRow As Char = "◆"
    Friend cmCellOnly As Char = "◈"
    Friend cmFont10 As Char = "◇"
#End Region

    Friend bmRTB As Boolean = False
    ''' <summary>
    ''' These controls are created at module initialization and belong to no form, so they live as
    ''' long as the program.
    ''' </summary>
    Friend qRTB As New RichTextBox
    Friend qBox As New TextBox
#End Region

#Region "Important variables"
    ''' <summary>
    ''' Merely touching any moddata member constructs a MasterForm here and a FormSystem on the next
    ''' line. fmCurrentActiveForm keeps that FormSystem until code reassigns it.
    ''' </summary>
    Friend ModForm As New MasterForm
    Friend fmCurrentActiveForm As Form = New FormSystem
    Friend alActiveForms As New ArrayList
    Friend cmHelp As String = "»"  'built in a backward quotes line note to remove
    ''' <summary>
    ''' vbCrLf is two characters, a carriage return then a line feed. Code that measures text
    ''' lengths must count both.
    ''' </summary>
    Friend smFeed As String = vbCrLf
    Friend smdiamond As String = "◊"
    Friend smdot As String = "●"
    Friend smsquare As String = "▪"
    Friend smKeyDown As String = " "
#End Region

    Friend imTotalRecords As Integer = 0
    ''' <summary>
    ''' Bound 30 gives 31 slots, indices 0 to 30, so index imMaxFields is valid. Raising imMaxFields
    ''' requires growing this array as well.
    ''' </summary>
    Friend samRecord(30) As String

#Region "More input stuff"
    Friend imListBoxNumber As Integer = -1
    Friend smDescription As String = Nothing
#End Region

    Friend imTitleLines As Integer = 0
    Friend bmPrintBlankLineAfterBoxedTitle As Boolean = True

    'STOP  MULTI LINE LINES  multi line line  multiline lines
#Region "LINES Total duplicate Lines Adding Subtraction Line Sub Total Totals"
    Friend bmNegative As Boolean = False
    Friend bmnegativeBrackets As Boolean = False
    Friend ibShortCount As Integer = 999999
    Friend bmNegativeOkay As Boolean = False
#End Region

#Region "Msgbox Arrays"
    ''' <summary>
    ''' Four slots, indices 0 to 3.
    ''' </summary>
    Friend smMsgBox(3) As String
#End Region

    Friend bmCreateHistory As Boolean = True
    Friend bmAdditionalReporting As Boolean = True
    Friend bmUpload As Boolean = True
    Friend bmImport As Boolean = True
    Friend bmEditUsing As Boolean = True
    Friend bmExport As Boolean = True
    Friend bmAllocate As Boolean = False
    Friend bmFutureProjections As Boolean = False

    'START  MM/DD/YY  mmddyyyy  MM/DD  AflDate  AflYear  AflMonth  aflDay
#Region "Dates Year Month Date AflDate"
    ''' <summary>
    ''' A fixed en-US culture makes formatting and parsing through MyCulture use month/day order
    ''' whatever the machine's regional settings are.
    ''' </summary>
    Friend MyCulture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US")
    Friend bMyDateFormat As Boolean = True
    Friend bmU02isEOM As Boolean = False
#End Region


#Region "Pasted Variables"
    ''' <summary>
    ''' Starts with a single element, index 0, so holding more headings needs a ReDim.
    ''' </summary>
    Friend samColumnHeadings(0) As String
    Friend imPastedColumnCount As Integer = 0
    Friend bmFixedColumnInput As Boolean = False
    Friend bmSetXAappToNewArray As Boolean = False
#End Region

#Region "Print Reports Variables"
    Friend bmPrintOnCRT As Boolean = False   'show print on CRT directly
    Friend smPrintOptions As String = ""
    ''' <summary>
    ''' Created at initialization with default page settings, so it is never Nothing before printing
    ''' code changes it.
    ''' </summary>
    Friend modPrintDocSettings As New Printing.PageSettings
    Friend imodPrintedReports As Integer = 0
    Friend bmAlwaysUseDefaultPrinter As Boolean = False 'print prefs line 5: reports go straight to the default printer
    Friend bmDarker As Boolean = False 'print prefs: darker print lines, set by FormPrintPrefs on save
#End Region

    Friend bmCancelPBar As Boolean = False
    Friend bmClosePBar As Boolean = False
    Friend FPBarForm As New FormProgressBar

#Region "Variables for multiple screens"
    Friend bmMultipleScreens As Boolean = False
    Friend bmThreadError As Boolean = False
    Friend smThreadErrorMessage As String = ""
#End Region

    Friend bmClipboardActive As Boolean = False
    ''' <summary>
    ''' Two elements, indices 0 and 1.
    ''' </summary>
    Friend modaClipColumns(1) As String
    Friend imClipboardCount As Integer = 0
    Friend bmViewClipboardAlignRight As Boolean = False

#Region "modDrilldown variables"
    Friend smLocked As Boolean = False
    Friend smHelpFileName As String = Nothing
    Friend smHelpDescription As String = Nothing
    Friend bmHelpFileisOpen As Boolean = False
#End Region

#Region "Important constants"
    ''' <summary>
    ''' This string has 31 digits, the same count as samRecord's slots for indices 0 through 30.
    ''' </summary>
    Friend ModsFieldType As String = "9112335521112444442352323335555"
    Friend imCurrent As Integer = 1
    Friend imMaxFields As Integer = 30
    ''' <summary>
    ''' These values are taken once, when the module initializes, and are not refreshed, so a
    ''' session that runs past midnight keeps the earlier day.
    ''' </summary>
    Friend imMonth As Integer = Date.Today.Month
    Friend imDay As Integer = Date.Today.Day
    Friend imYear As Integer = Date.Today.Year
    ''' <summary>
    ''' The format "000#" pads to at least four digits, so a year of 987 would become "0987".
    ''' </summary>
    Friend smYear As String = Format(imYear, "000#")
    ''' <summary>
    ''' Each "0#" yields at least two digits. For example, month 3 and day 7 give "03/07/" followed
    ''' by smYear. This works only because imMonth, imDay and smYear are initialized above this
    ''' line.
    ''' </summary>
    Friend smDate As String = Format(imMonth, "0#") & "/" & Format(imDay, "0#") & "/" & smYear
    Friend imError As Integer = 0
    Friend imTracer As Integer = 0
    ''' <summary>
    ''' Eleven integer digits and two decimal places. The D suffix keeps the literal an exact
    ''' Decimal rather than a rounded Double.
    ''' </summary>
    Friend dmDollarMax As Decimal = 99999999999.99D
    Friend dmDollarMin As Decimal = -99999999999.99D
    Friend bCheckIt As Boolean = False
    Friend imWhat As Integer = 0
    Friend bmChanged As Boolean = False
#End Region


#Region "Globals"
    ''' <summary>
    ''' A Date initialized to Nothing takes the type's default, Date.MinValue. Code can test against
    ''' that value to see whether a date was ever set.
    ''' </summary>
    Private mDate1 As Date = Nothing
    Private PriorDate As Date = Nothing
    Private mDate2 As Date = Nothing
    Private mDate3 As Date = Nothing
    Private mDate4 As Date = Nothing
    Private Acquire As Date = Nothing
    Private Review As Date = Nothing
    Private TakePrior As Date = Nothing
    Private AltBegin As Date = Nothing
    ''' <summary>
    ''' Private working fields reachable only from moddata's own declarations. They hold their
    ''' values between calls, so routines that share them must set them before reading them.
    ''' </summary>
    Private AltAmount As Decimal = 0
    Private AltTerm As Decimal = 0
    Private M0 As Integer = 0
    Private M3 As Integer = 0
    Private M4 As Decimal = 0
    Private M6 As Decimal = 0
    Private M8 As Decimal = 0
    Private dmThisPeriod As Decimal = 0
    Private dmAccumulated As Decimal = 0
    Private dmBalance As Decimal = 0
    Private dmMosTaken As Decimal = 0
    Private dmMosPast As Decimal = 0
    ''' <summary>
    ''' Having no initializer, this still starts at the Decimal default of 0, the same as its
    ''' neighbours.
    ''' </summary>
    Private dmMosToGo As Decimal
    Private dmAmount As Decimal = 0
    Private dmTerm As Decimal = 0
    Private dmSalvage As Decimal = 0
    Private imMethod As Integer = 0

    Private dmAltAccumulated As Decimal = 0
#End Region


#Region "modData Globals For 12 for 2012 Year Mod"
    ''' <summary>
    ''' Unlike the Private fields above, these two are Friend, so code outside the module can read
    ''' the term and calculated amount.
    ''' </summary>
    Friend moddmTerm As Decimal = 0
    Friend moddmCalcAmount As Decimal = 0
#End Region

End Module
