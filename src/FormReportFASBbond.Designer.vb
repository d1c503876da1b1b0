Partial Class FormReportFASBbond
    Inherits RENLAVO.MasterForm

    Public Sub New()
        sDollarRate = ""
        sDollarEIR = ""
        sMSG = ""
        sEICode = ""
        bFASBFuture = False
        sFASBFutureFromDate = ""
        bNewTBAddExtraLine = False
        sIDColumn = New String(19) {}
        iJVSection = 5
        sSendToPrinterText = ""
        bIsFASB = True
        sABQFileNames = moddata.smAPPU & "ImportFileNames.txt"
        sIorEJournalCode = "E"
        bDoesTrialContainReversalRecords = False
        iActualReversalRecordCount = 0
        iEIRRecalcCodes = New Integer(4) {}
        iEffectiveRateChangeCount = 0
        iNewLoanCount = 0
        bFinalized = False
        iFinalized = 0
        sJVFormat = "JVDisplay" & CStr(ModCustomer.imCompanyNumber) & ".txt"
        bDidNotesChange = False
        bFinalMonthWasCalculated = True
        bIsOutputMatrix = False
        bIsOutputMatrixOneLine = False
        dMatrixTotals = New Decimal(7, 1) {}
        iMatrixCounter = 0
        sEachRecordGL = New String(2) {}
        bIToldThemAboutDetailUpload = False
        bAuditRecap = False
        bAuditRecapWasTrue = False
        bAuditRecapDetail = False
        bAuditReport = False
        sAuditFile1 = ""
        sAuditFile2 = ""
        sAuditDateFrom = ""
        sAuditDateThru = ""
        sAuditPath1 = ""
        sAuditPath2 = ""
        dAudit = New Decimal(10, 5) {}
        mFileMenu = New System.Windows.Forms.MenuItem()
        sFileMenuText = ""
        slbldp1text = "Click here to insert displayed date"
        bdp1WasEntered = False
        sReportError = Nothing
        bOkayToCreate = False
        saFValues = New String(30) {}
        iLboxNumber = 0
        iFieldNumberValue = 0
        iFieldsToSearch = 0
        bLetMeThrough = False
        bUpdatingFieldValues = False
        bUpdatingTBoxValues = False
        iTbox = 0
        sMyReportName = Nothing
        saDates = New String(6, 2) {}
        saDatesPrint = New String(6, 2) {}
        bOkayToSaveMaster = False
        iWorkCount = 0
        sHistoryFileName = ""
        sHistoryFileNamePriorMonth = ""
        iMaturityCount = New Integer(3) {}
        sIDNumberDescription = ""
        sCalcDate1 = moddata.smDate.Substring(6, 4) & moddata.smDate.Substring(0, 2)
        sCalcDate2 = sCalcDate1
        cTempControl = New System.Windows.Forms.Control()
        iBoxSelectionStartHelp = 0
        iboxSelectionLengthHelp = 0
        bColumnsShifted = False
        bGroupKeyFieldInUse = False
        dJournalSwitches = 0D
        bRunReportAgain = False
        bIHaveShownReportsInfo = False
        bIJustDisplayedFieldValue = False
        bLeaveBoxesAlone = False
        bDisplayingDateHelp = False
        sHistoryCostCenterFileName = ModAllocate.smMasterCostCenters
        sHistoryMethodsFileName = ModAllocate.smMasterMethodNames
        sWhichGLtoAllocateAndExpand = "N"
        bWasFileExpanded = False
        iExpandedRecords = 0
        sProjectionDatesFile = "FutureOptions" & CStr(ModCustomer.imCompanyNumber) & ".txt"
        dDollarWtdPctBegin = 0D
        dDollarWtdPctEnd = 0D
        iExcludeBeginDates = 0
        dexcludeBeginDatesAmount = 0D
        dDollarWeightedRemainingBegin = 0D
        dDollarWeightedRemainingEnd = 0D
        dAmountWtdPctBegin = 0D
        dAmountWtdPctEnd = 0D
        dAmountWeightedTermBegin = 0D
        dAmountWeightedTermEnd = 0D
        dCalcDollarsRemainBegin = 0D
        dCalcDollarsRemainEnd = 0D
        dCalcDollarsTermBegin = 0D
        dCalcDollarsTermEnd = 0D
        bmAreTheseMyFiles = True
        imProjectionMonths = 0
        sEnd = ""
        bRolloverFutureAmounts = False
        dRolloverInflation = 0D
        iRolloverRecordsCreated = 0
        dOKImportCountTotal = 0D
        dOKImportAmountTotal = 0D
        bAlternateExportFormat = False
        isubtotals = New Integer(3) {}
        sXAPPDescription = ""
        sExportCalcDate = ""
        bCreateMultipleExportRecords = False
        iExportCalculateMonths = 1
        bThisReportCanHaveMultiples = True
        dSpanTotals = New Decimal(1, 1) {}
        bAlternateBeginDateMayCauseProblem = False
        sDo = New String(10) {}
        iSubsCount = 0
        iSubs = New Integer(5) {}
        iaIDCount = New Integer(10) {}
        daTotals = New Decimal(10, 16) {}
        sShortReportName = Nothing
        iSection = 0
        iUsed = 0
        sRecordBreak = New String(6) {}
        sTotalBreak = New String(6) {}
        daWorker = New Decimal(50) {}
        daworkerS = New Decimal(50) {}
        daworkerL = New Decimal(50) {}
        iMin = 0
        iMax = 0
        iTaskNumber = 0
        iw = New Integer(2, 2) {}
        InitializeComponent()
    End Sub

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
