Partial Class FieldsABC
    Inherits RENLAVO.MasterForm

    Public Sub New()
        sACRNotes = ""
        MenuFileCopy = New System.Windows.Forms.MenuItem()
        dRemainingRTB7Units = 0.0
        dBeginningUnits = 0.0
        bIAlreadyAdjustedThisRecord = False
        bUnitsError = False
        bThereReallyWereFieldErrors = False
        bUnitsWereChanged = False
        bUnitsWereChangedSinceLastTime = False
        sUnitsErrorMessage = ""
        sIncomingUnits = ""
        sIncomingUnitsTotal = ""
        sIncomingUnitsUsed = ""
        sincomingUnitsRemain = ""
        sOutgoingUnits = ""
        bAutoPasteUndoIsActive = False
        bIsNotesActive = False
        bAskAboutGLAccounts = True
        bXAPPLabelWasUpdated = False
        bFieldValueChanged = False
        MenuF4 = New System.Windows.Forms.MenuItem()
        MenuF6 = New System.Windows.Forms.MenuItem()
        MenuF7 = New System.Windows.Forms.MenuItem()
        MenuF12 = New System.Windows.Forms.MenuItem()
        iJustDidField = 0
        bRefreshDoc = True
        bAmILoaded = False
        iDP1TextBoxNumber = 0
        slbldp1text = "Click here to insert displayed date"
        bdp1WasEntered = False
        iBoxCount = 29
        iTracer = 0
        iFKey = 0
        aDataTypeList = New Integer(0, 0) {}
        bAreFieldsOkay = False
        bOkayToEnd = False
        bIAmDefault = False
        sRetain = Nothing
        dNewRecordBalance = 0D
        iBeginSelection = 0
        iEndSelection = 0
        iView = New Integer(1, 1) {}
        iW = New Integer(2, 2) {}
        bCalcDateWasBlank = False
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents PanelBasicInfo As System.Windows.Forms.Panel
    Friend WithEvents tboxAcquired As System.Windows.Forms.TextBox
    Friend WithEvents lblBasicInfo As System.Windows.Forms.Label
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents tboxDesc As System.Windows.Forms.TextBox
    Friend WithEvents lblAdditDesc As System.Windows.Forms.Label
    Friend WithEvents tboxAdditDesc As System.Windows.Forms.TextBox
    Friend WithEvents lblAcquired As System.Windows.Forms.Label
    Friend WithEvents LblAcquireAmount As System.Windows.Forms.Label
    Friend WithEvents tboxAmount As System.Windows.Forms.TextBox
    Friend WithEvents lblSalvage As System.Windows.Forms.Label
    Friend WithEvents tboxSalvage As System.Windows.Forms.TextBox
    Friend WithEvents PanelGroup As System.Windows.Forms.Panel
    Friend WithEvents tboxVendor As System.Windows.Forms.TextBox
    Friend WithEvents lblVendor As System.Windows.Forms.Label
    Friend WithEvents lblReview As System.Windows.Forms.Label
    Friend WithEvents tboxLocation As System.Windows.Forms.TextBox
    Friend WithEvents tboxTag As System.Windows.Forms.TextBox
    Friend WithEvents tboxLink As System.Windows.Forms.TextBox
    Friend WithEvents tboxType As System.Windows.Forms.TextBox
    Friend WithEvents lblLocation As System.Windows.Forms.Label
    Friend WithEvents lblTag As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents LabelGroup As System.Windows.Forms.Label
    Friend WithEvents tboxReview As System.Windows.Forms.TextBox
    Friend WithEvents lblLink As System.Windows.Forms.Label
    Friend WithEvents PanelCalculated As System.Windows.Forms.Panel
    Friend WithEvents tboxMonthsPast As System.Windows.Forms.TextBox
    Friend WithEvents tboxMonthsToGo As System.Windows.Forms.TextBox
    Friend WithEvents tboxBalance As System.Windows.Forms.TextBox
    Friend WithEvents tboxAccumulated As System.Windows.Forms.TextBox
    Friend WithEvents tboxThisPeriod As System.Windows.Forms.TextBox
    Friend WithEvents tboxMonthsTaken As System.Windows.Forms.TextBox
    Friend WithEvents lblMonthsPast As System.Windows.Forms.Label
    Friend WithEvents lblMonthsToGo As System.Windows.Forms.Label
    Friend WithEvents lblMonthsTaken As System.Windows.Forms.Label
    Friend WithEvents lblBalance As System.Windows.Forms.Label
    Friend WithEvents lblAccumulated As System.Windows.Forms.Label
    Friend WithEvents lblThisPeriod As System.Windows.Forms.Label
    Friend WithEvents tboxCalcDate As System.Windows.Forms.TextBox
    Friend WithEvents lblCalcDate As System.Windows.Forms.Label
    Friend WithEvents LabelCalc As System.Windows.Forms.Label
    Friend WithEvents PanelCalcInfo As System.Windows.Forms.Panel
    Friend WithEvents LblCalcInfo As System.Windows.Forms.Label
    Friend WithEvents LblMethod As System.Windows.Forms.Label
    Friend WithEvents tboxMethod As System.Windows.Forms.TextBox
    Friend WithEvents lblTerm As System.Windows.Forms.Label
    Friend WithEvents tboxTerm As System.Windows.Forms.TextBox
End Class
