Partial Class FormReport
    Inherits RENLAVO.MasterForm

    Dim bHistoryReconIsMonthly As Boolean = False
    Dim dMonthlyRecon(7, 1) As Double
    Dim bReportShouldUseAHistoryFile As Boolean = False
    Dim bHistoryExistsWarningWasDisplayed As Boolean = False
    Dim b2HistoryExistsWarningWasDisplayed As Boolean = False
    Dim sHistoryReconMonthlySubtotals As String = ""
    Dim sAlternativeSortFields As String = ""
    Dim iHistoryReconFiscalYearBeginMonth As Integer = 0
    Dim bHistoryReconRecordsWithFutureBeginDatesWereExcluded As Boolean = False
    Dim bHistoryReconRecordAlreadyHasNewAmount As Boolean = False
    Dim bHistoryReconExcludesRecordsWithZeroBeginningBalance As Boolean = False
    Dim bHistoryReconRecordAlreadyHasBeginDateTest As Boolean = False
    Dim bSwitchedToMaster As Boolean = False
    Dim bDuplicateID As Boolean = False
    Dim bDoQuarterlyReconColumns As Boolean = False
    Dim sSaveUploadField As String = ""
    Dim sSaveQuantaRemarks As String = ""
    Dim bMultipleColumnOutputIsOkay As Boolean = True
    Dim bIActuallyAmBAuditRecapReport As Boolean = False
    Dim dUnitTotals(10, 4) As Decimal
    Dim b07SepOriginalbAuditRecap As Boolean = False
    Dim s07SepOriginalReportStream As String = ""
    Dim b07SepTheyChoseAuditRecap As Boolean = False
    Dim s07SepModifiedReportStream As String = ""
    Dim iDateFieldsToTest As Integer = 0
    Dim alWorkExtract As New ArrayList
    Dim alIDsExtract As New ArrayList
    Dim bExtractFileIsActive As Boolean = False
    Dim bReadExtractFile As Boolean = False
    Dim bAddToExtractFile As Boolean = False
    Dim sTakePriorColumn As String = ""
    Dim dAuditReconTotals(7, 6) As Decimal
    Dim bNewRecordsReport As Boolean = False
    Dim bIamAlphaReport As Boolean = False
    Dim bFXQMySubtotalsUseFXQDisp As Boolean = False
    Dim sGrapher As String = ""
    Dim iFirstSTReducer As Integer = 0
    Dim bSaveGrapher As Boolean = True
    Dim sSaveIDName As String = ""
    Dim iTriggerGraph As Integer = 0
    Dim bIncludeMultipleExportBalances As Boolean = False
    Dim bDisplayNotes As Boolean = False
    Dim bOnlyIncludeNotes As Boolean = False
    Dim b2FinalMonthWasCalculated As Boolean = False
    Dim b2CreateMultipleExportRecords As Boolean = False
    Dim b2isOutputMatrix As Boolean = False
    Dim b2isOutputMatrixBookValues As Boolean = False
    Dim b2CreateMultipleRows As Boolean = False
    Dim b2IsOutputMatrixOneLine As Boolean = False
    Dim b2AuditRecapDetail As Boolean = False
    Dim b2AuditRecapRecordsOnly As Boolean = False
    Dim b2AuditRecapWasTrue As Boolean = False
    Dim b2IncludeMultipleExportBalances As Boolean = False
    Dim bUseNewTBFormat As Boolean = False
    Dim bIWasbmReportDetail As Boolean = ModCustomer.bmReportDetail
    Dim sIDColumn(23) As String
    Dim bCreateMultipleRows As Boolean = False
    Dim sSortSetPrintWork As String = ""
    Dim sNormalPrint As String = "091011"
    Dim bNewTBAddExtraLine As Boolean = False
    Dim bAddMoreTBStuff As Boolean = False
    Dim bAuditRecapRecordsOnly As Boolean = False
    Dim bMixedRecapStuff As String = ""
    Dim bDisplayAlternates As Boolean = True
    Dim sJVFormat As String = "JVDisplay" & ModCustomer.imCompanyNumber & ".txt"
    Dim NotesMenu As New System.Windows.Forms.MenuItem
    Dim bAlwaysIncludeNotes As Boolean = False
    Dim bDidNotesChange As Boolean = False
    Dim bFinalMonthWasCalculated As Boolean = True
    Dim bIsOutputMatrix As Boolean = False
    Dim bIsOutputMatrixBookValues As Boolean = False
    Dim bIsOutputMatrixOneLine As Boolean = False
    Dim dMatrixTotals(7, 1) As Decimal
    Dim dMatrixTotalsAccum(7, 1) As Decimal
    Dim dmatrixTotalsBal(7, 1) As Decimal
    Dim dMatrixTotalsCost(7, 1) As Decimal
    Dim iMatrixCounter As Integer = 0
    Dim sEachRecordGL(2) As String
    Dim bIToldThemAboutDetailUpload As Boolean = False
    Dim bAuditRecap As Boolean = False
    Dim bAuditRecapWasTrue As Boolean = False
    Dim bAuditRecapDetail As Boolean = False
    Dim bAuditReport As Boolean = False
    Dim sAuditFile1 As String = ""
    Dim sAuditFile2 As String = ""
    Dim sAuditDateFrom As String = ""
    Dim sAuditDateThru As String = ""
    Dim sAuditPath1 As String = ""
    Dim sAuditPath2 As String = ""
    Dim dAudit(10, 5) As Decimal
    Dim mFileMenu As New System.Windows.Forms.MenuItem
    Dim sFileMenuText As String = ""
    Dim slbldp1text As String = "Click here to insert displayed date"
    Dim bdp1WasEntered As Boolean = False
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
    Dim saDates(6, 2) As String
    Dim saDatesPrint(6, 2) As String
    Dim bOkayToSaveMaster As Boolean = False
    Dim iWorkCount As Integer = 0
    Dim sHistoryFileName As String = ""
    Dim iMaturityCount(3) As Integer
    Dim sIDNumberDescription As String = ""
    Dim sCalcDate1 As String = moddata.smDate.Substring(6, 4) & moddata.smDate.Substring(0, 2)
    Dim sCalcDate2 As String = sCalcDate1
    Dim cTempControl As New System.Windows.Forms.Control
    Dim iBoxSelectionStartHelp As Integer = 0
    Dim iboxSelectionLengthHelp As Integer = 0
    Dim bColumnsShifted As Boolean = False
    Dim bGroupKeyFieldInUse As Boolean = False
    Dim dJournalSwitches As Decimal = 0
    Dim bRunReportAgain As Boolean = False
    Dim bIHaveShownReportsInfo As Boolean = False
    Dim bIJustDisplayedFieldValue As Boolean = False
    Dim bLeaveBoxesAlone As Boolean = False
    Dim bDisplayingDateHelp As Boolean = False
    Dim sHistoryCostCenterFileName As String = ModAllocate.smMasterCostCenters
    Dim sHistoryMethodsFileName As String = ModAllocate.smMasterMethodNames
    Dim sWhichGLtoAllocateAndExpand As String = "N"
    Dim bWasFileExpanded As Boolean = False
    Dim iExpandedRecords As Integer = 0
    Dim sProjectionDatesFile As String = "FutureOptions" & ModCustomer.imCompanyNumber & ".txt"
    Dim dDollarWtdPctBegin As Decimal = 0
    Dim dDollarWtdPctEnd As Decimal = 0
    Dim iExcludeBeginDates As Integer = 0
    Dim dexcludeBeginDatesAmount As Decimal = 0
    Dim dDollarWeightedRemainingBegin As Decimal = 0
    Dim dDollarWeightedRemainingEnd As Decimal = 0
    Dim dAmountWtdPctBegin As Decimal = 0
    Dim dAmountWtdPctEnd As Decimal = 0
    Dim dAmountWeightedTermBegin As Decimal = 0
    Dim dAmountWeightedTermEnd As Decimal = 0
    Dim dCalcDollarsRemainBegin As Decimal = 0
    Dim dCalcDollarsRemainEnd As Decimal = 0
    Dim dCalcDollarsTermBegin As Decimal = 0
    Dim dCalcDollarsTermEnd As Decimal = 0
    Dim bmAreTheseMyFiles As Boolean = True
    Dim imProjectionMonths As Integer = 0
    Dim sEnd As String = ""
    Dim bRolloverFutureAmounts As Boolean = False
    Dim dRolloverInflation As Decimal = 0
    Dim iRolloverRecordsCreated As Integer = 0
    Dim dOKImportCountTotal As Decimal = 0
    Dim dOKImportAmountTotal As Decimal = 0
    Dim bAlternateExportFormat As Boolean = False
    Dim isubtotals(3) As Integer
    Dim sXAPPDescription As String = ""
    Dim sExportCalcDate As String = ""
    Dim bCreateMultipleExportRecords As Boolean = False
    Dim iExportCalculateMonths As Integer = 1
    Dim bThisReportCanHaveMultiples As Boolean = True
    Dim dSpanTotals(1, 1) As Decimal
    Dim bAlternateBeginDateMayCauseProblem As Boolean = False
    Dim sDo(10) As String
    Dim iSubsCount As Integer = 0
    Dim iSubs(1) As Integer
    Dim iaIDCount(10) As Integer
    Dim daTotals(10, 11) As Decimal
    Dim sShortReportName As String = Nothing
    Dim iSection As Integer = 0
    Dim iUsed As Integer = 0
    Dim sRecordBreak(6) As String
    Dim sTotalBreak(6) As String
    Dim daWorker(50) As Decimal
    Dim daworkerS(50) As Decimal
    Dim daworkerL(50) As Decimal
    Dim iMin As Integer = 0
    Dim iMax As Integer = 0
    Dim iTaskNumber As Integer = 0
    Dim iw(2, 2) As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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

End Class
