' Builds the starting state for the FormReportGL form: the constructor gives every report field
' its opening value and then runs InitializeComponent, and Dispose releases the designer's
' components before handing off to the base form. Several starting values come from shared module
' state (moddata, ModCustomer, ModAllocate), so those must already hold usable values when the
' form is created. All fields are set before InitializeComponent, so any handler fired while the
' controls are built sees these values rather than defaults.
Imports System.io
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D

Partial Public Class FormReportGL
    Inherits MasterForm

    Public Sub New()
        bDisplayHistory = False
        ' VB array sizes give the upper bound, so this array has two elements (0 and 1), and New
        ' Double(1, 1) is a 2 by 2 grid.
        dtempworker = New Double(1) {}
        dbal = New Double(1, 1) {}
        ' Takes characters 6 to 9 and then 0 and 1 of smDate, so a value laid out like 03/15/2024
        ' gives 202403. A date shorter than 10 characters makes Substring throw, and the form is
        ' never built.
        sCurrentMonthCalcDate = moddata.smDate.Substring(6, 4) & moddata.smDate.Substring(0, 2)
        bIamAlphaReport = False
        sGrapher = ""
        iFirstSTReducer = 0
        bSaveGrapher = True
        sSaveIDName = ""
        iTriggerGraph = 0
        bIncludeMultipleExportBalances = False
        bDisplayNotes = False
        bOnlyIncludeNotes = False
        b2FinalMonthWasCalculated = False
        b2CreateMultipleExportRecords = False
        b2isOutputMatrix = False
        b2CreateMultipleRows = False
        b2IsOutputMatrixOneLine = False
        b2AuditRecapDetail = False
        b2AuditRecapRecordsOnly = False
        b2AuditRecapWasTrue = False
        b2IncludeMultipleExportBalances = False
        bUseNewTBFormat = False
        ' Takes ModCustomer.bmReportDetail once, at construction, so later changes to that module
        ' value do not show up here.
        bIWasbmReportDetail = ModCustomer.bmReportDetail
        ' Upper bound 23 gives 24 slots, numbered 0 to 23.
        sIDColumn = New String(23) {}
        bCreateMultipleRows = False
        sSortSetPrintWork = ""
        sNormalPrint = "0601"
        bNewTBAddExtraLine = False
        bAddMoreTBStuff = False
        bAuditRecapRecordsOnly = False
        bMixedRecapStuff = ""
        bDisplayAlternates = True
        ' The file name depends on the company number, so each company gets its own name, for
        ' example JVDisplay7.txt for company 7.
        sJVFormat = "JVDisplay" & CStr(ModCustomer.imCompanyNumber) & ".txt"
        NotesMenu = New MenuItem()
        bAlwaysIncludeNotes = False
        bDidNotesChange = False
        bFinalMonthWasCalculated = True
        bIsOutputMatrix = False
        bIsOutputMatrixOneLine = False
        ' Each matrix total array is 8 rows by 2 columns (bounds 7 and 1). The four arrays share
        ' that shape.
        dMatrixTotals = New Double(7, 1) {}
        dMatrixTotalsAccum = New Double(7, 1) {}
        dmatrixTotalsBal = New Double(7, 1) {}
        dMatrixTotalsCost = New Double(7, 1) {}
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
        dAudit = New Double(10, 5) {}
        mFileMenu = New MenuItem()
        sFileMenuText = ""
        slbldp1text = "Click here to insert displayed date"
        bdp1WasEntered = False
        sReportError = Nothing
        bOkayToCreate = False
        saFValues = New String(66) {}
        iLboxNumber = 0
        iFieldNumberValue = 0
        iFieldsToSearch = 0
        bLetMeThrough = False
        bUpdatingFieldValues = False
        bUpdatingTBoxValues = False
        iTbox = 0
        sMyReportName = Nothing
        saDates = New String(7, 2) {}
        saDatesPrint = New String(7, 2) {}
        bOkayToSaveMaster = False
        iWorkCount = 0
        sHistoryFileName = ""
        iMaturityCount = New Integer(3) {}
        sIDNumberDescription = ""
        ' Uses the same year-then-month slice of smDate as sCurrentMonthCalcDate. sCalcDate2 then
        ' starts equal to it, so both ends of the range begin on the current month.
        sCalcDate1 = moddata.smDate.Substring(6, 4) & moddata.smDate.Substring(0, 2)
        sCalcDate2 = sCalcDate1
        cTempControl = New Control()
        iBoxSelectionStartHelp = 0
        iboxSelectionLengthHelp = 0
        bColumnsShifted = False
        bGroupKeyFieldInUse = False
        dJournalSwitches = 0
        bRunReportAgain = False
        bIHaveShownReportsInfo = False
        bIJustDisplayedFieldValue = False
        bLeaveBoxesAlone = False
        bDisplayingDateHelp = False
        ' Takes the cost-center and method file names from ModAllocate when the form is built.
        sHistoryCostCenterFileName = ModAllocate.smMasterCostCenters
        sHistoryMethodsFileName = ModAllocate.smMasterMethodNames
        sWhichGLtoAllocateAndExpand = "N"
        bWasFileExpanded = False
        iExpandedRecords = 0
        sProjectionDatesFile = "FutureOptions" & CStr(ModCustomer.imCompanyNumber) & ".txt"
        dDollarWtdPctBegin = 0
        dDollarWtdPctEnd = 0
        iExcludeBeginDates = 0
        dexcludeBeginDatesAmount = 0
        dDollarWeightedRemainingBegin = 0
        dDollarWeightedRemainingEnd = 0
        dAmountWtdPctBegin = 0
        dAmountWtdPctEnd = 0
        dAmountWeightedTermBegin = 0
        dAmountWeightedTermEnd = 0
        dCalcDollarsRemainBegin = 0
        dCalcDollarsRemainEnd = 0
        dCalcDollarsTermBegin = 0
        dCalcDollarsTermEnd = 0
        bmAreTheseMyFiles = True
        imProjectionMonths = 0
        sEnd = ""
        bRolloverFutureAmounts = False
        dRolloverInflation = 0
        iRolloverRecordsCreated = 0
        dOKImportCountTotal = 0
        dOKImportAmountTotal = 0
        bAlternateExportFormat = False
        isubtotals = New Integer(3) {}
        sXAPPDescription = ""
        sExportCalcDate = ""
        bCreateMultipleExportRecords = False
        iExportCalculateMonths = 1
        bThisReportCanHaveMultiples = True
        dSpanTotals = New Double(1, 1) {}
        bAlternateBeginDateMayCauseProblem = False
        sDo = New String(10) {}
        iSubsCount = 0
        iSubs = New Integer(1) {}
        iaIDCount = New Integer(10) {}
        ' 11 rows by 24 columns. The row count matches the 11 slots of iaIDCount, and the column
        ' count matches sIDColumn.
        daTotals = New Double(10, 23) {}
        sShortReportName = Nothing
        iSection = 0
        iUsed = 0
        sRecordBreak = New String(6) {}
        sTotalBreak = New String(6) {}
        daWorker = New Double(50) {}
        daworkerS = New Double(1) {}
        daworkerL = New Double(1) {}
        iMin = 0
        iMax = 0
        iTaskNumber = 0
        iw = New Integer(2, 2) {}
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The designer's components are released only when disposing is True. The base Dispose always
    ''' runs, with the same flag.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
