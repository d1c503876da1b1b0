Partial Class FormVALREREL72Bonds
    Inherits RENLAVO.MasterForm

    Public Sub New()
        menustrip1 = New System.Windows.Forms.MenuStrip()
        menuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        menuFilePasteRecords = New System.Windows.Forms.ToolStripMenuItem()
        menuFilePrintPrefs = New System.Windows.Forms.ToolStripMenuItem()
        menuFileBondPrefs = New System.Windows.Forms.ToolStripMenuItem()
        menuFileAppendA = New System.Windows.Forms.ToolStripMenuItem()
        menuFileAppendB = New System.Windows.Forms.ToolStripMenuItem()
        menuFileReports = New System.Windows.Forms.ToolStripMenuItem()
        menuFileCopy = New System.Windows.Forms.ToolStripMenuItem()
        menuFileCalculator = New System.Windows.Forms.ToolStripMenuItem()
        menufileExit = New System.Windows.Forms.ToolStripMenuItem()
        menufileMarketingScreen = New System.Windows.Forms.ToolStripMenuItem()
        menufileMarketingExpandLV = New System.Windows.Forms.ToolStripMenuItem()
        menuViewListViewPrefs = New System.Windows.Forms.ToolStripMenuItem()
        menuViewListViewFontSize = New System.Windows.Forms.ToolStripMenuItem()
        menuReportsReportList = New System.Windows.Forms.ToolStripMenuItem()
        menuReportsThisScreen = New System.Windows.Forms.ToolStripMenuItem()
        menuHelpTopics = New System.Windows.Forms.ToolStripMenuItem()
        menuHelpEnlarge = New System.Windows.Forms.ToolStripMenuItem()
        menuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        menuHelpPrices = New System.Windows.Forms.ToolStripMenuItem()
        menuHelpEmail = New System.Windows.Forms.ToolStripMenuItem()
        menuHelpCall = New System.Windows.Forms.ToolStripMenuItem()
        bTheyWereRemindedAboutGoingBackInTime = False
        bAppendRowNumber = False
        bDoCouponAccruals = False
        iSelectedReport = 0
        bListViewIsBigger = False
        bIssueCostsAreGreaterThanZero = False
        bOIDcolumnisIssueCosts = False
        dIssueCostBalance = 0
        dOIDaccumulated = 0
        dOIDthisperiod = 0
        scol12 = ""
        scol13 = ""
        scol14 = ""
        scol15 = ""
        dGroupTotals = New Double(3, 14) {}
        dGroupTotalExtensions = New Double(3, 3) {}
        dGroupRecognitionDiscounts = 0
        dGroupRecognitionPremiums = 0
        ibShortCountOkayToImport = 0
        bThereWereErrors = False
        sWorksheetName = ""
        sWorksheetRow = ""
        sSingleWorksheetName = ""
        bErrorWithImport = False
        bCostBasisInitialFileImportGenerateYTD = False
        sColumnHeaderError = ""
        bField36GainOnSaleIsActive = False
        iField36GainOnSaleIsActive = 0
        iWasNumberOfCalendarMonthsToCalculate = 0
        dFileNetInterestYTD = 0
        bOkayToDisplayNetYTDMessage = True
        bExcelColumnHeaderError = False
        bField47CashBasisBondWasSoldinaPriorYear = False
        iField47CashBasisBondWasSoldinaPriorYear = 0
        bField47Active = False
        ifield47Column = 0
        bField45Active = False
        ifield45Column = 0
        bField46Active = True
        ifield46Column = 0
        dMyCouponInterest = 0
        bIToldThemAboutExcludedRecords = False
        iTotalRecordsExcluded = 0
        iExcludedRecordsCount = 0
        sThisYearQC = ""
        sLastYearQC = ""
        bColumnFisIssueCosts = False
        bColumnFisAcquisitionCosts = False
        iMaxImportColumns = 24
        bTheFileWasImported = False
        bInterestAmoNETreport = False
        alIDindex = New System.Collections.ArrayList()
        bOKtoImportColumnHeaders = True
        sImportHeader = ""
        sGroupHeader = ""
        bDoingRowHeaderReport = False
        iMatured = 0
        iMaturedEarly = 0
        bDoingIssueCosts = False
        bIShowedDemoMessage = False
        bThisIsSecondPass = False
        iSecondPeriodMonths = 0
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0
        sRTB2 = ""
        bCouponStatusReport = False
        bInterestAccrualActualReport = False
        bInterestAccrualReversal = False
        bCashDueReport = False
        bOmniProjectionsReport = False
        bMarketQuoteReport = False
        bIncludeTheJournal = True
        bNewRecordsReport = False
        bFinalizedReport = False
        bTakeAllThisMonth = False
        bInterestAccrualReport = False
        sAccrualJVisFor = ""
        sExtraReportTitle = ""
        bParAmortizationReport = False
        sParAmortizeThruDate = ""
        sExcelReportFileName = ""
        sExcelReportFileNameOpened = ""
        bIncludeDetail = True
        bUseReportView = False
        bFirstRowPastedOkay = False
        bOurExcelFileExists = False
        alReDoArray = New System.Collections.ArrayList()
        sWasDate = ""
        bTheyPasted = True
        sCalcDate = ""
        bUseYield = False
        iAmImportErrorCount = 0
        bIamsecondRBchange = False
        mMenuF5 = New System.Windows.Forms.MenuItem("Assigned")
        bLVwasCopied = False
        bErrorOccurred = True
        bIAmReadingSAMrecords = False
        bIAmLoaded = False
        mMenuNETReport = New System.Windows.Forms.MenuItem("Assigned")
        mMenuNETReport2 = New System.Windows.Forms.MenuItem("Assigned")
        mMenuFP = New System.Windows.Forms.MenuItem("Assigned")
        mMenuF2 = New System.Windows.Forms.MenuItem("Assigned")
        mmenuF8 = New System.Windows.Forms.MenuItem("Assigned")
        mmenuF11 = New System.Windows.Forms.MenuItem("Assigned")
        mMenuF3 = New System.Windows.Forms.MenuItem("Assigned")
        mMenuRefresh = New System.Windows.Forms.MenuItem("Assigned")
        mMenuOpenExcel = New System.Windows.Forms.MenuItem("Assigned")
        mMemuCouponAccrual = New System.Windows.Forms.MenuItem("Assigned")
        mMenuKen = New System.Windows.Forms.MenuItem("Assigned")
        dprincipal = 0
        dnoterate = 0
        dterm = 0
        dpayment = 0
        dEIR = 0
        dpaymentsperyear = 2
        ddaysinyear = 360
        dadjustedprincipal = 0
        dincome = 0
        dexpense = 0
        ddeferral = 0
        dEIRoverride = 0
        sExpense = "Premium"
        sIncome = "Discount"
        sPrincipal = "Par"
        sPurchase = "Begin"
        sMature = "Mature"
        sPD = "PD"
        InitializeComponent()
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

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

    '+++++++++++++++++++++++ LIST OF SCREENS ITEMS CLOSE+++++++++++++++++++++++++++++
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
End Class
