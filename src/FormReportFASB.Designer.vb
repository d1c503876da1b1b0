Partial Public Class FormReportFASB
    Inherits MasterForm

    Dim gb80columnrecap As Boolean
    Dim gbrecapdetail As Boolean
    Dim gblastpageoftext As Boolean
    Dim gnEndString80 As String
    Dim gboutputacq As Boolean
    Dim gboutputreview As Boolean
    Dim gdollars As Double
    Dim gdiscountpremiumrate As Double
    Dim menable As Boolean
    Dim gbmemo As Boolean
    Dim gsreviewstring As String
    Dim gsacqstring As String
    Dim gdiscountpremium As Double
    Dim gdiscountpremiumreview As Double
    Dim myfont2 As Font
    Dim myfont As Font
    Dim gfilenumber As Integer
    Dim myfilename1 As String
    Dim myfilename2 As String
    Dim myfilename3 As String
    Dim sob As System.Text.StringBuilder
    Dim nDollars As Double

    Dim bFASBFuture As Boolean = False    'True is FutureAttributes file is installed for this customer

    'variables to trap errors and exit correctly
    Dim dOrigCurrentRemainingAmount As Decimal
    Dim dOrigCurrentCalcRemaining As Decimal

    Dim sFASBFutureFromDate As String = ""

    Dim bNewTBAddExtraLine As Boolean = False

    'variables for allocate
    Dim lAccountList, lAccountTypeList As List(Of Integer)

    Dim iJVSection As Integer = 5
    Dim sSendToPrinterText As String = ""

    Dim bIsFASB As Boolean = True

    Dim sABQFileNames As String = smAPPU & "ImportFileNames.txt"
    Dim sIorE As String
    Dim sEARMIFile As String

    Dim sIorEJournalCode As String = "E"

    Dim dWTDRemainingTerm, dWTDRefoTermtoMaturity As Decimal
    Dim sNext_Payment_Date As String
    Dim dBookBalanceBefore As Decimal
    Dim bDoesTrialContainReversalRecords As Boolean = False
    Dim iActualReversalRecordCount As Integer = 0

    Dim iEIRRecalcCodes(4) As Integer
    Dim iEffectiveRateChangeCount As Integer = 0
    Dim iNewLoanCount As Integer = 0    'value greater than 0 indicates at least one new loan today, so treat beginning balance differently

    Dim bFinalized As Boolean = False
    Dim iFinalized As Integer = 0
    Dim sJVFormat As String = "JVDisplay" & imCompanyNumber & ".txt"
    Dim bDidNotesChange As Boolean = False

    Dim bFinalMonthWasCalculated As Boolean = True

    Dim bIsOutputMatrix As Boolean = False
    Dim bIsOutputMatrixOneLine As Boolean = False

    Dim dMatrixTotals As Decimal(,) = New Decimal(7, 1) {}

    Dim iMatrixCounter As Integer = 0

    Dim dBookBaseAmount, dMktBaseAmount As Decimal
    Dim sEachRecordGL(2) As String

    Dim bIToldThemAboutDetailUpload As Boolean = False  'ensure we only ask once!

    Dim bAuditRecap As Boolean = False
    Dim bAuditRecapWasTrue As Boolean = False    'keep track of what the original value was
    Dim bAuditRecapDetail As Boolean = False
    Dim bAuditReport As Boolean = False
    Dim sAuditFile1 As String = "", sAuditFile2 As String = ""
    Dim sAuditDateFrom As String = ""
    Dim sAuditDateThru As String = ""
    Dim sAuditPath1 As String = ""
    Dim sAuditPath2 As String = ""
    Dim dAudit As Decimal(,) = New Decimal(10, 5) {}

    Dim mFileMenu As MenuItem = New MenuItem()
    Dim sFileMenuText As String = ""

    'for help at the bottom
    Dim slbldp1text As String = "Click here to insert displayed date"
    Private bdp1WasEntered As Boolean = False    'don't go nuts in the sub, for some reason the help boxes fire infinitely

    Dim sReportError As String = Nothing
    Dim bOkayToCreate As Boolean = False

    Dim saFValues(30) As String
    Dim iLboxNumber As Integer = 0
    Dim iFieldNumberValue As Integer = 0
    Dim iFieldsToSearch As Integer = 0
    Dim bLetMeThrough As Boolean = False
    Dim bUpdatingFieldValues As Boolean = False
    Dim bUpdatingTBoxValues As Boolean = False
    Dim iTbox As Integer = 0

    Dim sMyReportName As String = Nothing

    'The idea of doing this is that you run the report for the
    'same report dates each month, and all you do is change the
    'indicator characters

    'first index is field number, 2nd is beg date, thru date
    Dim saDates(6, 2) As String
    Dim saDatesPrint(6, 2) As String

    'set up a list to collect all the fields/values that will
    'be used for selection - and saving
    Dim sldfield As List(Of String)
    Dim sldoperator As List(Of String)
    Dim sldvalue As List(Of String)

    Dim bOkayToSaveMaster As Boolean = False

    Dim iWorkCount As Integer = 0
    Dim sHistoryFileName As String = "", sHistoryFileNamePriorMonth As String = ""
    Dim iMaturityCount(3) As Integer

    Dim sIDNumberDescription As String = ""

    Dim sCalcDate1 As String = smDate.Substring(6, 4) & smDate.Substring(0, 2)  'formatted yyyymm
    Dim sCalcDate2 As String = sCalcDate1  'for checking for data files in prior years

    Private cTempControl As Control = New Control
    Dim iBoxSelectionStartHelp As Integer = 0
    Dim iboxSelectionLengthHelp As Integer = 0

    Dim bColumnsShifted As Boolean = False

    Dim bGroupKeyFieldInUse As Boolean = False

    Dim dJournalSwitches As Decimal = 0
    Dim bRunReportAgain As Boolean = False   'used to run the report finalize or not question division
    Dim lSelectionFieldList As List(Of Integer)
    Dim lSelectionOperatorList As List(Of String)
    Dim lSelectionValueList As List(Of String)
    Dim bIHaveShownReportsInfo As Boolean = False

    Private bIJustDisplayedFieldValue As Boolean = False
    Private bLeaveBoxesAlone As Boolean = False
    Dim bDisplayingDateHelp As Boolean = False
    Dim sHistoryCostCenterFileName As String = smMasterCostCenters
    Dim sHistoryMethodsFileName As String = smMasterMethodNames

    Dim sWhichGLtoAllocateAndExpand As String = "N"     'can't update flags in the base record.  Else the process is circular and causes lots of problems
    Dim bWasFileExpanded As Boolean = False
    Dim iExpandedRecords As Integer = 0
    Dim sProjectionDatesFile As String = "FutureOptions" & imCompanyNumber & ".txt"
    Dim dDollarWtdPctBegin As Decimal = 0, dDollarWtdPctEnd As Decimal = 0
    Dim iExcludeBeginDates As Integer = 0
    Dim dexcludeBeginDatesAmount As Decimal = 0

    Dim dDollarWeightedRemainingBegin As Decimal = 0, dDollarWeightedRemainingEnd As Decimal = 0, dAmountWtdPctBegin As Decimal = 0, dAmountWtdPctEnd As Decimal = 0
    Dim dAmountWeightedTermBegin As Decimal = 0, dAmountWeightedTermEnd As Decimal = 0
    Dim dCalcDollarsRemainBegin As Decimal = 0, dCalcDollarsRemainEnd As Decimal = 0
    Dim dCalcDollarsTermBegin As Decimal = 0, dCalcDollarsTermEnd As Decimal = 0

    Dim bmAreTheseMyFiles As Boolean = True
    Dim imProjectionMonths As Integer = 0
    Dim sEnd As String = ""
    Dim bRolloverFutureAmounts As Boolean = False
    Dim dRolloverInflation As Decimal = 0
    Dim iRolloverRecordsCreated As Integer = 0
    Dim dOKImportCountTotal As Decimal = 0, dOKImportAmountTotal As Decimal = 0

    Dim bAlternateExportFormat As Boolean = False   'initialize variable

    Dim isubtotals(3) As Integer    'initialize variable
    Dim sXAPPDescription As String = ""
    Dim sExportCalcDate As String = ""  'must initialize
    Dim bCreateMultipleExportRecords As Boolean = False
    Dim iExportCalculateMonths As Integer = 1
    Dim bThisReportCanHaveMultiples As Boolean = True

    Dim dSpanTotals(1, 1) As Decimal
    Dim bAlternateBeginDateMayCauseProblem As Boolean = False

    'updating the totals array with changing subtotals, etc.
    Dim sDo(10) As String
    Dim iSubsCount As Integer = 0
    Dim iSubs(5) As Integer
    Dim iaIDCount(10) As Integer
    Dim daTotals As Decimal(,) = New Decimal(10, 13) {}

    Dim sShortReportName As String = Nothing
    Dim iSection As Integer = 0
    Dim iUsed As Integer = 0
    Dim sRecordBreak(6) As String
    Dim sTotalBreak(6) As String
    'worker array
    Dim daWorker(50) As Decimal
    Dim daworkerS(50) As Decimal
    Dim daworkerL(50) As Decimal
    Dim iMin As Integer = 0, iMax As Integer = 0
    Dim iTaskNumber As Integer = 0
    Dim iw(2, 2) As Integer
    'used in both execute and print!

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents PanelCalc As System.Windows.Forms.Panel
    Friend WithEvents lblCalc As System.Windows.Forms.Label
    Friend WithEvents lblCalcFrom As System.Windows.Forms.Label
    Friend WithEvents lblCaclThru As System.Windows.Forms.Label
    Friend WithEvents tboxCalcFrom As System.Windows.Forms.TextBox
    Friend WithEvents tboxCalcThru As System.Windows.Forms.TextBox
    Friend WithEvents PanelAcq As System.Windows.Forms.Panel
    Friend WithEvents tboxAcqThru As System.Windows.Forms.TextBox
    Friend WithEvents lblAcqThru As System.Windows.Forms.Label
    Friend WithEvents lblAcqFrom As System.Windows.Forms.Label
    Friend WithEvents lblAcq As System.Windows.Forms.Label
    Friend WithEvents tboxAcqFrom As System.Windows.Forms.TextBox
    Friend WithEvents PanelReview As System.Windows.Forms.Panel
    Friend WithEvents tboxReviewThru As System.Windows.Forms.TextBox
    Friend WithEvents lblReviewThru As System.Windows.Forms.Label
    Friend WithEvents lblReviewFrom As System.Windows.Forms.Label
    Friend WithEvents lblReview As System.Windows.Forms.Label
    Friend WithEvents tboxReviewFrom As System.Windows.Forms.TextBox
    Friend WithEvents PanelAltBegin As System.Windows.Forms.Panel
    Friend WithEvents tboxAltBeginThru As System.Windows.Forms.TextBox
    Friend WithEvents lblAltBeginThru As System.Windows.Forms.Label
    Friend WithEvents lblAltBeginFrom As System.Windows.Forms.Label
    Friend WithEvents lblAltBegin As System.Windows.Forms.Label
    Friend WithEvents tboxAltBeginFrom As System.Windows.Forms.TextBox
    Friend WithEvents PanelTakePrior As System.Windows.Forms.Panel
    Friend WithEvents lblTakePriorThru As System.Windows.Forms.Label
    Friend WithEvents lblTakePriorFrom As System.Windows.Forms.Label
    Friend WithEvents lblTakePrior As System.Windows.Forms.Label
    Friend WithEvents tboxTakePriorFrom As System.Windows.Forms.TextBox
    Friend WithEvents tboxReportName As System.Windows.Forms.TextBox
    Friend WithEvents PanelFields As System.Windows.Forms.Panel
    Friend WithEvents lblFields As System.Windows.Forms.Label
    Friend WithEvents PanelValues As System.Windows.Forms.Panel
    Friend WithEvents lblValues As System.Windows.Forms.Label
    Friend WithEvents tboxValues As System.Windows.Forms.TextBox
    Friend WithEvents PanelDisposed As System.Windows.Forms.Panel
    Friend WithEvents tboxDisposedThru As System.Windows.Forms.TextBox
    Friend WithEvents lblDisposedThru As System.Windows.Forms.Label
    Friend WithEvents lblDisposedFrom As System.Windows.Forms.Label
    Friend WithEvents tboxDisposedFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblDisposed As System.Windows.Forms.Label
    Friend WithEvents PanelReportName As System.Windows.Forms.Panel
    Friend WithEvents lblReportName As System.Windows.Forms.Label
    Friend WithEvents tboxValuesDisplay As System.Windows.Forms.TextBox
    Friend WithEvents tboxTakePriorThru As System.Windows.Forms.TextBox
    Friend WithEvents lblReportFormat As System.Windows.Forms.Label
End Class
