Partial Class FormReportFASBbond
    Inherits RENLAVO.MasterForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormReportFASBbond))
        Me.PanelCalc = New System.Windows.Forms.Panel
        Me.lblCalc = New System.Windows.Forms.Label
        Me.lblMonths = New System.Windows.Forms.Label
        Me.lblCalcDate2 = New System.Windows.Forms.Label
        Me.btnCalcThruNext = New System.Windows.Forms.Button
        Me.btnCalcThruPrior = New System.Windows.Forms.Button
        Me.btnCalcFromNext = New System.Windows.Forms.Button
        Me.lblCaclThru = New System.Windows.Forms.Label
        Me.lblCalcFrom = New System.Windows.Forms.Label
        Me.btnCalcFromPrior = New System.Windows.Forms.Button
        Me.lblCalcDate1 = New System.Windows.Forms.Label
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.tboxCalcThru = New System.Windows.Forms.TextBox
        Me.tboxCalcFrom = New System.Windows.Forms.TextBox
        Me.PanelAcq = New System.Windows.Forms.Panel
        Me.lblAcq = New System.Windows.Forms.Label
        Me.LblLimit = New System.Windows.Forms.Label
        Me.tboxAcqThru = New System.Windows.Forms.TextBox
        Me.lblAcqThru = New System.Windows.Forms.Label
        Me.lblAcqFrom = New System.Windows.Forms.Label
        Me.tboxAcqFrom = New System.Windows.Forms.TextBox
        Me.lblAnyDate = New System.Windows.Forms.Label
        Me.PanelReview = New System.Windows.Forms.Panel
        Me.lblReview = New System.Windows.Forms.Label
        Me.tboxReviewThru = New System.Windows.Forms.TextBox
        Me.lblReviewThru = New System.Windows.Forms.Label
        Me.lblReviewFrom = New System.Windows.Forms.Label
        Me.tboxReviewFrom = New System.Windows.Forms.TextBox
        Me.PanelAltBegin = New System.Windows.Forms.Panel
        Me.tboxAltBeginThru = New System.Windows.Forms.TextBox
        Me.lblAltBeginThru = New System.Windows.Forms.Label
        Me.lblAltBeginFrom = New System.Windows.Forms.Label
        Me.lblAltBegin = New System.Windows.Forms.Label
        Me.tboxAltBeginFrom = New System.Windows.Forms.TextBox
        Me.PanelDisposed = New System.Windows.Forms.Panel
        Me.lblDisposed = New System.Windows.Forms.Label
        Me.tboxDisposedThru = New System.Windows.Forms.TextBox
        Me.lblDisposedThru = New System.Windows.Forms.Label
        Me.lblDisposedFrom = New System.Windows.Forms.Label
        Me.tboxDisposedFrom = New System.Windows.Forms.TextBox
        Me.PanelTakePrior = New System.Windows.Forms.Panel
        Me.lblTakePrior = New System.Windows.Forms.Label
        Me.tboxTakePriorThru = New System.Windows.Forms.TextBox
        Me.lblTakePriorThru = New System.Windows.Forms.Label
        Me.lblTakePriorFrom = New System.Windows.Forms.Label
        Me.tboxTakePriorFrom = New System.Windows.Forms.TextBox
        Me.tboxReportName = New System.Windows.Forms.TextBox
        Me.PanelFields = New System.Windows.Forms.Panel
        Me.lblNoSearch = New System.Windows.Forms.Label
        Me.lblFields = New System.Windows.Forms.Label
        Me.lboxFields = New System.Windows.Forms.ListBox
        Me.PanelValues = New System.Windows.Forms.Panel
        Me.tboxValuesDisplay = New System.Windows.Forms.TextBox
        Me.tboxValues = New System.Windows.Forms.TextBox
        Me.lblValues = New System.Windows.Forms.Label
        Me.LabelFutureGo = New System.Windows.Forms.Label
        Me.PanelReportName = New System.Windows.Forms.Panel
        Me.LbExportReport = New System.Windows.Forms.Label
        Me.CBExportReport = New System.Windows.Forms.CheckBox
        Me.tboxRenewRecords = New System.Windows.Forms.TextBox
        Me.lblRenewRecords = New System.Windows.Forms.Label
        Me.lblFutureText = New System.Windows.Forms.Label
        Me.RBExpandNo = New System.Windows.Forms.RadioButton
        Me.RBExpandYes = New System.Windows.Forms.RadioButton
        Me.lblGoNow = New System.Windows.Forms.Label
        Me.lblReportName = New System.Windows.Forms.Label
        Me.lblReportFormat = New System.Windows.Forms.Label
        Me.lblError = New System.Windows.Forms.Label
        Me.lblNavigate = New System.Windows.Forms.Label
        Me.BtnF7 = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DP1 = New System.Windows.Forms.DateTimePicker
        Me.lblHistory = New System.Windows.Forms.Label
        Me.RB1 = New System.Windows.Forms.RadioButton
        Me.RB2 = New System.Windows.Forms.RadioButton
        Me.PanelHistory = New System.Windows.Forms.Panel
        Me.PanelFuture = New System.Windows.Forms.Panel
        Me.RB3 = New System.Windows.Forms.RadioButton
        Me.RB4 = New System.Windows.Forms.RadioButton
        Me.tboxInvisible = New System.Windows.Forms.TextBox
        Me.lblDP1 = New System.Windows.Forms.Label
        Me.PanelScreens = New System.Windows.Forms.Panel
        Me.LabelSendToPrinter = New System.Windows.Forms.Label
        Me.LabelCRTTotals = New System.Windows.Forms.Label
        Me.LabelCRTRecords = New System.Windows.Forms.Label
        Me.LabelPrintTotals = New System.Windows.Forms.Label
        Me.LabelPrintRecords = New System.Windows.Forms.Label
        Me.LBar3 = New System.Windows.Forms.Label
        Me.LabelEsc = New System.Windows.Forms.Label
        Me.LBar2 = New System.Windows.Forms.Label
        Me.LabelPrintPrefs = New System.Windows.Forms.Label
        Me.LBar1 = New System.Windows.Forms.Label
        Me.LabelF1 = New System.Windows.Forms.Label
        Me.LabelExportGo = New System.Windows.Forms.Label
        Me.TboxNotes = New System.Windows.Forms.TextBox
        Me.LblNotes = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.PanelCalc.SuspendLayout()
        Me.PanelAcq.SuspendLayout()
        Me.PanelReview.SuspendLayout()
        Me.PanelAltBegin.SuspendLayout()
        Me.PanelDisposed.SuspendLayout()
        Me.PanelTakePrior.SuspendLayout()
        Me.PanelFields.SuspendLayout()
        Me.PanelValues.SuspendLayout()
        Me.PanelReportName.SuspendLayout()
        Me.PanelHistory.SuspendLayout()
        Me.PanelFuture.SuspendLayout()
        Me.PanelScreens.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCalc
        '
        Me.PanelCalc.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PanelCalc.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblCalc, Me.lblMonths, Me.lblCalcDate2, Me.btnCalcThruNext, Me.btnCalcThruPrior, Me.btnCalcFromNext, Me.lblCaclThru, Me.lblCalcFrom, Me.btnCalcFromPrior, Me.lblCalcDate1})
        Me.PanelCalc.Location = New System.Drawing.Point(2, 34)
        Me.PanelCalc.Name = "PanelCalc"
        Me.PanelCalc.Size = New System.Drawing.Size(200, 70)
        Me.PanelCalc.TabIndex = 0
        '
        'lblCalc
        '
        Me.lblCalc.BackColor = System.Drawing.Color.DimGray
        Me.lblCalc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalc.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblCalc.Image = CType(resources.GetObject("lblCalc.Image"), System.Drawing.Image)
        Me.lblCalc.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblCalc.Location = New System.Drawing.Point(1, 3)
        Me.lblCalc.Name = "lblCalc"
        Me.lblCalc.Size = New System.Drawing.Size(197, 14)
        Me.lblCalc.TabIndex = 0
        Me.lblCalc.Tag = "DARK"
        Me.lblCalc.Text = " Calculate ModAmoType"
        Me.lblCalc.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblMonths
        '
        Me.lblMonths.BackColor = System.Drawing.Color.Transparent
        Me.lblMonths.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMonths.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMonths.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblMonths.Location = New System.Drawing.Point(104, 54)
        Me.lblMonths.Name = "lblMonths"
        Me.lblMonths.Size = New System.Drawing.Size(56, 12)
        Me.lblMonths.TabIndex = 31
        Me.lblMonths.Text = "0 mos"
        Me.lblMonths.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCalcDate2
        '
        Me.lblCalcDate2.BackColor = System.Drawing.Color.White
        Me.lblCalcDate2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCalcDate2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalcDate2.ForeColor = System.Drawing.Color.Black
        Me.lblCalcDate2.Location = New System.Drawing.Point(104, 32)
        Me.lblCalcDate2.Name = "lblCalcDate2"
        Me.lblCalcDate2.Size = New System.Drawing.Size(56, 18)
        Me.lblCalcDate2.TabIndex = 30
        Me.lblCalcDate2.Tag = "SKIP"
        Me.lblCalcDate2.Text = "Jan 2004"
        Me.lblCalcDate2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnCalcThruNext
        '
        Me.btnCalcThruNext.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnCalcThruNext.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnCalcThruNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCalcThruNext.Location = New System.Drawing.Point(163, 42)
        Me.btnCalcThruNext.Name = "btnCalcThruNext"
        Me.btnCalcThruNext.Size = New System.Drawing.Size(32, 16)
        Me.btnCalcThruNext.TabIndex = 29
        Me.btnCalcThruNext.TabStop = False
        Me.btnCalcThruNext.Text = "Next"
        Me.btnCalcThruNext.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnCalcThruPrior
        '
        Me.btnCalcThruPrior.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnCalcThruPrior.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnCalcThruPrior.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCalcThruPrior.Location = New System.Drawing.Point(163, 24)
        Me.btnCalcThruPrior.Name = "btnCalcThruPrior"
        Me.btnCalcThruPrior.Size = New System.Drawing.Size(32, 16)
        Me.btnCalcThruPrior.TabIndex = 28
        Me.btnCalcThruPrior.TabStop = False
        Me.btnCalcThruPrior.Text = "Prior"
        Me.btnCalcThruPrior.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnCalcFromNext
        '
        Me.btnCalcFromNext.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnCalcFromNext.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnCalcFromNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCalcFromNext.Location = New System.Drawing.Point(64, 42)
        Me.btnCalcFromNext.Name = "btnCalcFromNext"
        Me.btnCalcFromNext.Size = New System.Drawing.Size(32, 16)
        Me.btnCalcFromNext.TabIndex = 27
        Me.btnCalcFromNext.TabStop = False
        Me.btnCalcFromNext.Text = "Next"
        Me.btnCalcFromNext.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCalcFromNext.Visible = False
        '
        'lblCaclThru
        '
        Me.lblCaclThru.Location = New System.Drawing.Point(104, 17)
        Me.lblCaclThru.Name = "lblCaclThru"
        Me.lblCaclThru.Size = New System.Drawing.Size(60, 15)
        Me.lblCaclThru.TabIndex = 2
        Me.lblCaclThru.Text = "Through"
        '
        'lblCalcFrom
        '
        Me.lblCalcFrom.Location = New System.Drawing.Point(4, 17)
        Me.lblCalcFrom.Name = "lblCalcFrom"
        Me.lblCalcFrom.Size = New System.Drawing.Size(48, 15)
        Me.lblCalcFrom.TabIndex = 1
        Me.lblCalcFrom.Text = "From"
        '
        'btnCalcFromPrior
        '
        Me.btnCalcFromPrior.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnCalcFromPrior.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnCalcFromPrior.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCalcFromPrior.Location = New System.Drawing.Point(64, 24)
        Me.btnCalcFromPrior.Name = "btnCalcFromPrior"
        Me.btnCalcFromPrior.Size = New System.Drawing.Size(32, 16)
        Me.btnCalcFromPrior.TabIndex = 26
        Me.btnCalcFromPrior.TabStop = False
        Me.btnCalcFromPrior.Text = "Prior"
        Me.btnCalcFromPrior.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblCalcDate1
        '
        Me.lblCalcDate1.BackColor = System.Drawing.Color.White
        Me.lblCalcDate1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCalcDate1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalcDate1.ForeColor = System.Drawing.Color.Black
        Me.lblCalcDate1.Location = New System.Drawing.Point(4, 32)
        Me.lblCalcDate1.Name = "lblCalcDate1"
        Me.lblCalcDate1.Size = New System.Drawing.Size(56, 18)
        Me.lblCalcDate1.TabIndex = 26
        Me.lblCalcDate1.Tag = "SKIP"
        Me.lblCalcDate1.Text = "Jan 2004"
        Me.lblCalcDate1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tboxCalcThru
        '
        Me.tboxCalcThru.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.tboxCalcThru.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxCalcThru.ContextMenu = Me.ContextMenu1
        Me.tboxCalcThru.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxCalcThru.Location = New System.Drawing.Point(360, 520)
        Me.tboxCalcThru.MaxLength = 10
        Me.tboxCalcThru.Name = "tboxCalcThru"
        Me.tboxCalcThru.Size = New System.Drawing.Size(40, 20)
        Me.tboxCalcThru.TabIndex = 2
        Me.tboxCalcThru.Text = "00/00/0000"
        Me.tboxCalcThru.Visible = False
        '
        'tboxCalcFrom
        '
        Me.tboxCalcFrom.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.tboxCalcFrom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxCalcFrom.ContextMenu = Me.ContextMenu1
        Me.tboxCalcFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxCalcFrom.Location = New System.Drawing.Point(12, 496)
        Me.tboxCalcFrom.MaxLength = 10
        Me.tboxCalcFrom.Name = "tboxCalcFrom"
        Me.tboxCalcFrom.Size = New System.Drawing.Size(40, 20)
        Me.tboxCalcFrom.TabIndex = 1
        Me.tboxCalcFrom.Text = "00/00/0000"
        Me.tboxCalcFrom.Visible = False
        '
        'PanelAcq
        '
        Me.PanelAcq.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PanelAcq.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblAcq, Me.LblLimit, Me.tboxAcqThru, Me.lblAcqThru, Me.lblAcqFrom, Me.tboxAcqFrom, Me.lblAnyDate})
        Me.PanelAcq.Location = New System.Drawing.Point(2, 160)
        Me.PanelAcq.Name = "PanelAcq"
        Me.PanelAcq.Size = New System.Drawing.Size(200, 85)
        Me.PanelAcq.TabIndex = 15
        '
        'lblAcq
        '
        Me.lblAcq.BackColor = System.Drawing.Color.Transparent
        Me.lblAcq.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAcq.ForeColor = System.Drawing.Color.Black
        Me.lblAcq.Location = New System.Drawing.Point(1, 29)
        Me.lblAcq.Name = "lblAcq"
        Me.lblAcq.Size = New System.Drawing.Size(197, 16)
        Me.lblAcq.TabIndex = 0
        Me.lblAcq.Tag = ""
        Me.lblAcq.Text = " Begin Date Field 3"
        Me.lblAcq.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblLimit
        '
        Me.LblLimit.BackColor = System.Drawing.Color.DimGray
        Me.LblLimit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblLimit.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LblLimit.Image = CType(resources.GetObject("LblLimit.Image"), System.Drawing.Image)
        Me.LblLimit.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblLimit.Location = New System.Drawing.Point(1, 1)
        Me.LblLimit.Name = "LblLimit"
        Me.LblLimit.Size = New System.Drawing.Size(197, 16)
        Me.LblLimit.TabIndex = 5
        Me.LblLimit.Tag = "DARK"
        Me.LblLimit.Text = " Include all records.  Or filter using"
        Me.LblLimit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tboxAcqThru
        '
        Me.tboxAcqThru.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxAcqThru.ContextMenu = Me.ContextMenu1
        Me.tboxAcqThru.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxAcqThru.Location = New System.Drawing.Point(106, 60)
        Me.tboxAcqThru.MaxLength = 10
        Me.tboxAcqThru.Name = "tboxAcqThru"
        Me.tboxAcqThru.Size = New System.Drawing.Size(80, 20)
        Me.tboxAcqThru.TabIndex = 4
        Me.tboxAcqThru.Text = "Any Date"
        '
        'lblAcqThru
        '
        Me.lblAcqThru.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAcqThru.Location = New System.Drawing.Point(104, 44)
        Me.lblAcqThru.Name = "lblAcqThru"
        Me.lblAcqThru.Size = New System.Drawing.Size(62, 16)
        Me.lblAcqThru.TabIndex = 2
        Me.lblAcqThru.Text = "Through"
        '
        'lblAcqFrom
        '
        Me.lblAcqFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAcqFrom.Location = New System.Drawing.Point(4, 44)
        Me.lblAcqFrom.Name = "lblAcqFrom"
        Me.lblAcqFrom.Size = New System.Drawing.Size(66, 16)
        Me.lblAcqFrom.TabIndex = 1
        Me.lblAcqFrom.Text = "From"
        '
        'tboxAcqFrom
        '
        Me.tboxAcqFrom.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxAcqFrom.ContextMenu = Me.ContextMenu1
        Me.tboxAcqFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxAcqFrom.ForeColor = System.Drawing.Color.Black
        Me.tboxAcqFrom.Location = New System.Drawing.Point(6, 60)
        Me.tboxAcqFrom.MaxLength = 10
        Me.tboxAcqFrom.Name = "tboxAcqFrom"
        Me.tboxAcqFrom.Size = New System.Drawing.Size(80, 20)
        Me.tboxAcqFrom.TabIndex = 3
        Me.tboxAcqFrom.Text = "Any Date"
        '
        'lblAnyDate
        '
        Me.lblAnyDate.BackColor = System.Drawing.Color.Transparent
        Me.lblAnyDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAnyDate.ForeColor = System.Drawing.Color.Black
        Me.lblAnyDate.Location = New System.Drawing.Point(-4, 16)
        Me.lblAnyDate.Name = "lblAnyDate"
        Me.lblAnyDate.Size = New System.Drawing.Size(190, 12)
        Me.lblAnyDate.TabIndex = 6
        Me.lblAnyDate.Tag = ""
        Me.lblAnyDate.Text = "( ""Any Date"" means Date Filter is inactive )"
        Me.lblAnyDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelReview
        '
        Me.PanelReview.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PanelReview.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblReview, Me.tboxReviewThru, Me.lblReviewThru, Me.lblReviewFrom, Me.tboxReviewFrom})
        Me.PanelReview.Location = New System.Drawing.Point(2, 244)
        Me.PanelReview.Name = "PanelReview"
        Me.PanelReview.Size = New System.Drawing.Size(200, 64)
        Me.PanelReview.TabIndex = 16
        '
        'lblReview
        '
        Me.lblReview.BackColor = System.Drawing.Color.Transparent
        Me.lblReview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReview.ForeColor = System.Drawing.Color.Black
        Me.lblReview.Location = New System.Drawing.Point(1, 0)
        Me.lblReview.Name = "lblReview"
        Me.lblReview.Size = New System.Drawing.Size(197, 16)
        Me.lblReview.TabIndex = 0
        Me.lblReview.Tag = ""
        Me.lblReview.Text = " Review Date Field 12"
        Me.lblReview.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tboxReviewThru
        '
        Me.tboxReviewThru.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxReviewThru.ContextMenu = Me.ContextMenu1
        Me.tboxReviewThru.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxReviewThru.Location = New System.Drawing.Point(106, 32)
        Me.tboxReviewThru.MaxLength = 10
        Me.tboxReviewThru.Name = "tboxReviewThru"
        Me.tboxReviewThru.Size = New System.Drawing.Size(80, 20)
        Me.tboxReviewThru.TabIndex = 6
        Me.tboxReviewThru.Text = "Any Date"
        '
        'lblReviewThru
        '
        Me.lblReviewThru.Location = New System.Drawing.Point(104, 16)
        Me.lblReviewThru.Name = "lblReviewThru"
        Me.lblReviewThru.Size = New System.Drawing.Size(56, 16)
        Me.lblReviewThru.TabIndex = 2
        Me.lblReviewThru.Text = "Through"
        '
        'lblReviewFrom
        '
        Me.lblReviewFrom.Location = New System.Drawing.Point(4, 16)
        Me.lblReviewFrom.Name = "lblReviewFrom"
        Me.lblReviewFrom.Size = New System.Drawing.Size(48, 16)
        Me.lblReviewFrom.TabIndex = 1
        Me.lblReviewFrom.Text = "From"
        '
        'tboxReviewFrom
        '
        Me.tboxReviewFrom.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxReviewFrom.ContextMenu = Me.ContextMenu1
        Me.tboxReviewFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxReviewFrom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tboxReviewFrom.Location = New System.Drawing.Point(6, 32)
        Me.tboxReviewFrom.MaxLength = 10
        Me.tboxReviewFrom.Name = "tboxReviewFrom"
        Me.tboxReviewFrom.Size = New System.Drawing.Size(80, 20)
        Me.tboxReviewFrom.TabIndex = 5
        Me.tboxReviewFrom.Text = "Any Date"
        '
        'PanelAltBegin
        '
        Me.PanelAltBegin.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PanelAltBegin.Controls.AddRange(New System.Windows.Forms.Control() {Me.tboxAltBeginThru, Me.lblAltBeginThru, Me.lblAltBeginFrom, Me.lblAltBegin, Me.tboxAltBeginFrom})
        Me.PanelAltBegin.Location = New System.Drawing.Point(2, 307)
        Me.PanelAltBegin.Name = "PanelAltBegin"
        Me.PanelAltBegin.Size = New System.Drawing.Size(200, 64)
        Me.PanelAltBegin.TabIndex = 17
        '
        'tboxAltBeginThru
        '
        Me.tboxAltBeginThru.BackColor = System.Drawing.Color.White
        Me.tboxAltBeginThru.ContextMenu = Me.ContextMenu1
        Me.tboxAltBeginThru.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxAltBeginThru.Location = New System.Drawing.Point(106, 32)
        Me.tboxAltBeginThru.MaxLength = 10
        Me.tboxAltBeginThru.Name = "tboxAltBeginThru"
        Me.tboxAltBeginThru.Size = New System.Drawing.Size(80, 20)
        Me.tboxAltBeginThru.TabIndex = 8
        Me.tboxAltBeginThru.Text = "Any Date"
        '
        'lblAltBeginThru
        '
        Me.lblAltBeginThru.Location = New System.Drawing.Point(104, 16)
        Me.lblAltBeginThru.Name = "lblAltBeginThru"
        Me.lblAltBeginThru.Size = New System.Drawing.Size(56, 16)
        Me.lblAltBeginThru.TabIndex = 2
        Me.lblAltBeginThru.Text = "Through"
        '
        'lblAltBeginFrom
        '
        Me.lblAltBeginFrom.Location = New System.Drawing.Point(4, 16)
        Me.lblAltBeginFrom.Name = "lblAltBeginFrom"
        Me.lblAltBeginFrom.Size = New System.Drawing.Size(48, 16)
        Me.lblAltBeginFrom.TabIndex = 1
        Me.lblAltBeginFrom.Text = "From"
        '
        'lblAltBegin
        '
        Me.lblAltBegin.BackColor = System.Drawing.Color.Transparent
        Me.lblAltBegin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAltBegin.ForeColor = System.Drawing.Color.Black
        Me.lblAltBegin.Location = New System.Drawing.Point(1, 0)
        Me.lblAltBegin.Name = "lblAltBegin"
        Me.lblAltBegin.Size = New System.Drawing.Size(197, 16)
        Me.lblAltBegin.TabIndex = 0
        Me.lblAltBegin.Tag = ""
        Me.lblAltBegin.Text = " Alternate Begin Date Field 18"
        Me.lblAltBegin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tboxAltBeginFrom
        '
        Me.tboxAltBeginFrom.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxAltBeginFrom.ContextMenu = Me.ContextMenu1
        Me.tboxAltBeginFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxAltBeginFrom.Location = New System.Drawing.Point(6, 32)
        Me.tboxAltBeginFrom.MaxLength = 10
        Me.tboxAltBeginFrom.Name = "tboxAltBeginFrom"
        Me.tboxAltBeginFrom.Size = New System.Drawing.Size(80, 20)
        Me.tboxAltBeginFrom.TabIndex = 7
        Me.tboxAltBeginFrom.Text = "Any Date"
        '
        'PanelDisposed
        '
        Me.PanelDisposed.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PanelDisposed.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblDisposed, Me.tboxDisposedThru, Me.lblDisposedThru, Me.lblDisposedFrom, Me.tboxDisposedFrom})
        Me.PanelDisposed.Location = New System.Drawing.Point(208, 332)
        Me.PanelDisposed.Name = "PanelDisposed"
        Me.PanelDisposed.Size = New System.Drawing.Size(200, 73)
        Me.PanelDisposed.TabIndex = 19
        '
        'lblDisposed
        '
        Me.lblDisposed.BackColor = System.Drawing.Color.Transparent
        Me.lblDisposed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisposed.ForeColor = System.Drawing.Color.Black
        Me.lblDisposed.Location = New System.Drawing.Point(1, 0)
        Me.lblDisposed.Name = "lblDisposed"
        Me.lblDisposed.Size = New System.Drawing.Size(197, 16)
        Me.lblDisposed.TabIndex = 0
        Me.lblDisposed.Tag = ""
        Me.lblDisposed.Text = " Disposal Date Field 21"
        Me.lblDisposed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tboxDisposedThru
        '
        Me.tboxDisposedThru.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxDisposedThru.ContextMenu = Me.ContextMenu1
        Me.tboxDisposedThru.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxDisposedThru.Location = New System.Drawing.Point(106, 32)
        Me.tboxDisposedThru.MaxLength = 10
        Me.tboxDisposedThru.Name = "tboxDisposedThru"
        Me.tboxDisposedThru.Size = New System.Drawing.Size(80, 20)
        Me.tboxDisposedThru.TabIndex = 12
        Me.tboxDisposedThru.Text = "01/01/1901"
        '
        'lblDisposedThru
        '
        Me.lblDisposedThru.Location = New System.Drawing.Point(104, 16)
        Me.lblDisposedThru.Name = "lblDisposedThru"
        Me.lblDisposedThru.Size = New System.Drawing.Size(56, 16)
        Me.lblDisposedThru.TabIndex = 2
        Me.lblDisposedThru.Text = "Through"
        '
        'lblDisposedFrom
        '
        Me.lblDisposedFrom.Location = New System.Drawing.Point(4, 16)
        Me.lblDisposedFrom.Name = "lblDisposedFrom"
        Me.lblDisposedFrom.Size = New System.Drawing.Size(48, 16)
        Me.lblDisposedFrom.TabIndex = 1
        Me.lblDisposedFrom.Text = "From"
        '
        'tboxDisposedFrom
        '
        Me.tboxDisposedFrom.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxDisposedFrom.ContextMenu = Me.ContextMenu1
        Me.tboxDisposedFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxDisposedFrom.Location = New System.Drawing.Point(6, 32)
        Me.tboxDisposedFrom.MaxLength = 10
        Me.tboxDisposedFrom.Name = "tboxDisposedFrom"
        Me.tboxDisposedFrom.Size = New System.Drawing.Size(80, 20)
        Me.tboxDisposedFrom.TabIndex = 11
        Me.tboxDisposedFrom.Text = "Any Date"
        '
        'PanelTakePrior
        '
        Me.PanelTakePrior.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PanelTakePrior.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblTakePrior, Me.tboxTakePriorThru, Me.lblTakePriorThru, Me.lblTakePriorFrom, Me.tboxTakePriorFrom})
        Me.PanelTakePrior.Location = New System.Drawing.Point(2, 370)
        Me.PanelTakePrior.Name = "PanelTakePrior"
        Me.PanelTakePrior.Size = New System.Drawing.Size(200, 64)
        Me.PanelTakePrior.TabIndex = 18
        '
        'lblTakePrior
        '
        Me.lblTakePrior.BackColor = System.Drawing.Color.Transparent
        Me.lblTakePrior.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTakePrior.ForeColor = System.Drawing.Color.Black
        Me.lblTakePrior.Location = New System.Drawing.Point(1, 0)
        Me.lblTakePrior.Name = "lblTakePrior"
        Me.lblTakePrior.Size = New System.Drawing.Size(197, 16)
        Me.lblTakePrior.TabIndex = 0
        Me.lblTakePrior.Tag = ""
        Me.lblTakePrior.Text = " Take Prior Thru  Date Field 8"
        Me.lblTakePrior.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tboxTakePriorThru
        '
        Me.tboxTakePriorThru.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxTakePriorThru.ContextMenu = Me.ContextMenu1
        Me.tboxTakePriorThru.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxTakePriorThru.Location = New System.Drawing.Point(106, 32)
        Me.tboxTakePriorThru.MaxLength = 10
        Me.tboxTakePriorThru.Name = "tboxTakePriorThru"
        Me.tboxTakePriorThru.Size = New System.Drawing.Size(80, 20)
        Me.tboxTakePriorThru.TabIndex = 10
        Me.tboxTakePriorThru.Text = "Any Date"
        '
        'lblTakePriorThru
        '
        Me.lblTakePriorThru.Location = New System.Drawing.Point(104, 16)
        Me.lblTakePriorThru.Name = "lblTakePriorThru"
        Me.lblTakePriorThru.Size = New System.Drawing.Size(56, 16)
        Me.lblTakePriorThru.TabIndex = 2
        Me.lblTakePriorThru.Text = "Through"
        '
        'lblTakePriorFrom
        '
        Me.lblTakePriorFrom.Location = New System.Drawing.Point(4, 16)
        Me.lblTakePriorFrom.Name = "lblTakePriorFrom"
        Me.lblTakePriorFrom.Size = New System.Drawing.Size(48, 16)
        Me.lblTakePriorFrom.TabIndex = 1
        Me.lblTakePriorFrom.Text = "From"
        '
        'tboxTakePriorFrom
        '
        Me.tboxTakePriorFrom.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxTakePriorFrom.ContextMenu = Me.ContextMenu1
        Me.tboxTakePriorFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxTakePriorFrom.Location = New System.Drawing.Point(6, 32)
        Me.tboxTakePriorFrom.MaxLength = 10
        Me.tboxTakePriorFrom.Name = "tboxTakePriorFrom"
        Me.tboxTakePriorFrom.Size = New System.Drawing.Size(80, 20)
        Me.tboxTakePriorFrom.TabIndex = 9
        Me.tboxTakePriorFrom.Text = "Any Date"
        '
        'tboxReportName
        '
        Me.tboxReportName.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxReportName.ContextMenu = Me.ContextMenu1
        Me.tboxReportName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxReportName.ForeColor = System.Drawing.Color.Black
        Me.tboxReportName.Location = New System.Drawing.Point(4, 46)
        Me.tboxReportName.MaxLength = 110
        Me.tboxReportName.Name = "tboxReportName"
        Me.tboxReportName.Size = New System.Drawing.Size(388, 20)
        Me.tboxReportName.TabIndex = 13
        Me.tboxReportName.Tag = "CONTROL"
        Me.tboxReportName.Text = "tboxReportName"
        '
        'PanelFields
        '
        Me.PanelFields.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PanelFields.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelFields.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblNoSearch, Me.lblFields, Me.lboxFields})
        Me.PanelFields.Location = New System.Drawing.Point(202, 103)
        Me.PanelFields.Name = "PanelFields"
        Me.PanelFields.Size = New System.Drawing.Size(297, 221)
        Me.PanelFields.TabIndex = 22
        '
        'lblNoSearch
        '
        Me.lblNoSearch.Location = New System.Drawing.Point(60, 196)
        Me.lblNoSearch.Name = "lblNoSearch"
        Me.lblNoSearch.Size = New System.Drawing.Size(176, 14)
        Me.lblNoSearch.TabIndex = 1
        Me.lblNoSearch.Tag = ""
        Me.lblNoSearch.Text = "Field filters are inactive"
        Me.lblNoSearch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFields
        '
        Me.lblFields.BackColor = System.Drawing.Color.DimGray
        Me.lblFields.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFields.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblFields.Image = CType(resources.GetObject("lblFields.Image"), System.Drawing.Image)
        Me.lblFields.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblFields.Location = New System.Drawing.Point(3, 0)
        Me.lblFields.Name = "lblFields"
        Me.lblFields.Size = New System.Drawing.Size(290, 16)
        Me.lblFields.TabIndex = 0
        Me.lblFields.Tag = "DARK"
        Me.lblFields.Text = "Include all records.  Or click a field to use filter values."
        Me.lblFields.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lboxFields
        '
        Me.lboxFields.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lboxFields.ContextMenu = Me.ContextMenu1
        Me.lboxFields.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lboxFields.ForeColor = System.Drawing.Color.Black
        Me.lboxFields.Location = New System.Drawing.Point(4, 18)
        Me.lboxFields.Name = "lboxFields"
        Me.lboxFields.Size = New System.Drawing.Size(288, 160)
        Me.lboxFields.TabIndex = 0
        Me.lboxFields.TabStop = False
        Me.lboxFields.Tag = ""
        Me.lboxFields.UseTabStops = False
        '
        'PanelValues
        '
        Me.PanelValues.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PanelValues.Controls.AddRange(New System.Windows.Forms.Control() {Me.tboxValuesDisplay, Me.tboxValues, Me.lblValues})
        Me.PanelValues.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.PanelValues.Location = New System.Drawing.Point(498, 103)
        Me.PanelValues.Name = "PanelValues"
        Me.PanelValues.Size = New System.Drawing.Size(302, 325)
        Me.PanelValues.TabIndex = 20
        Me.PanelValues.Visible = False
        '
        'tboxValuesDisplay
        '
        Me.tboxValuesDisplay.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxValuesDisplay.ContextMenu = Me.ContextMenu1
        Me.tboxValuesDisplay.Enabled = False
        Me.tboxValuesDisplay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxValuesDisplay.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.tboxValuesDisplay.Location = New System.Drawing.Point(8, 184)
        Me.tboxValuesDisplay.MaxLength = 2000
        Me.tboxValuesDisplay.Multiline = True
        Me.tboxValuesDisplay.Name = "tboxValuesDisplay"
        Me.tboxValuesDisplay.Size = New System.Drawing.Size(288, 84)
        Me.tboxValuesDisplay.TabIndex = 0
        Me.tboxValuesDisplay.TabStop = False
        Me.tboxValuesDisplay.Text = ""
        Me.tboxValuesDisplay.Visible = False
        '
        'tboxValues
        '
        Me.tboxValues.BackColor = System.Drawing.SystemColors.Window
        Me.tboxValues.ContextMenu = Me.ContextMenu1
        Me.tboxValues.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxValues.ForeColor = System.Drawing.Color.Black
        Me.tboxValues.Location = New System.Drawing.Point(4, 20)
        Me.tboxValues.MaxLength = 20000
        Me.tboxValues.Multiline = True
        Me.tboxValues.Name = "tboxValues"
        Me.tboxValues.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tboxValues.Size = New System.Drawing.Size(292, 152)
        Me.tboxValues.TabIndex = 0
        Me.tboxValues.TabStop = False
        Me.tboxValues.Tag = ""
        Me.tboxValues.Text = ""
        Me.tboxValues.WordWrap = False
        '
        'lblValues
        '
        Me.lblValues.BackColor = System.Drawing.Color.DimGray
        Me.lblValues.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValues.ForeColor = System.Drawing.Color.White
        Me.lblValues.Location = New System.Drawing.Point(4, 1)
        Me.lblValues.Name = "lblValues"
        Me.lblValues.Size = New System.Drawing.Size(290, 16)
        Me.lblValues.TabIndex = 0
        Me.lblValues.Tag = "DARK"
        Me.lblValues.Text = "  Only include record if field value matches a filter value:"
        Me.lblValues.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LabelFutureGo
        '
        Me.LabelFutureGo.BackColor = System.Drawing.Color.Transparent
        Me.LabelFutureGo.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelFutureGo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFutureGo.ForeColor = System.Drawing.Color.Black
        Me.LabelFutureGo.Image = CType(resources.GetObject("LabelFutureGo.Image"), System.Drawing.Image)
        Me.LabelFutureGo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelFutureGo.Location = New System.Drawing.Point(424, 32)
        Me.LabelFutureGo.Name = "LabelFutureGo"
        Me.LabelFutureGo.Size = New System.Drawing.Size(236, 18)
        Me.LabelFutureGo.TabIndex = 79
        Me.LabelFutureGo.Text = "   View record listing for this History file  F4"
        Me.LabelFutureGo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelReportName
        '
        Me.PanelReportName.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PanelReportName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelReportName.Controls.AddRange(New System.Windows.Forms.Control() {Me.LbExportReport, Me.CBExportReport, Me.tboxRenewRecords, Me.lblRenewRecords, Me.lblFutureText, Me.RBExpandNo, Me.RBExpandYes, Me.lblGoNow, Me.lblReportName, Me.tboxReportName, Me.lblReportFormat})
        Me.PanelReportName.Cursor = System.Windows.Forms.Cursors.Default
        Me.PanelReportName.Location = New System.Drawing.Point(202, 34)
        Me.PanelReportName.Name = "PanelReportName"
        Me.PanelReportName.Size = New System.Drawing.Size(598, 70)
        Me.PanelReportName.TabIndex = 21
        '
        'LbExportReport
        '
        Me.LbExportReport.BackColor = System.Drawing.Color.DimGray
        Me.LbExportReport.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LbExportReport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LbExportReport.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LbExportReport.Image = CType(resources.GetObject("LbExportReport.Image"), System.Drawing.Image)
        Me.LbExportReport.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LbExportReport.Location = New System.Drawing.Point(562, 47)
        Me.LbExportReport.Name = "LbExportReport"
        Me.LbExportReport.Size = New System.Drawing.Size(120, 16)
        Me.LbExportReport.TabIndex = 76
        Me.LbExportReport.Tag = "SKIP"
        Me.LbExportReport.Text = "Export Report = Yes"
        Me.LbExportReport.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LbExportReport.Visible = False
        '
        'CBExportReport
        '
        Me.CBExportReport.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBExportReport.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CBExportReport.Location = New System.Drawing.Point(544, 48)
        Me.CBExportReport.Name = "CBExportReport"
        Me.CBExportReport.Size = New System.Drawing.Size(18, 16)
        Me.CBExportReport.TabIndex = 31
        Me.CBExportReport.TabStop = False
        Me.CBExportReport.Visible = False
        '
        'tboxRenewRecords
        '
        Me.tboxRenewRecords.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.tboxRenewRecords.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tboxRenewRecords.ContextMenu = Me.ContextMenu1
        Me.tboxRenewRecords.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxRenewRecords.Location = New System.Drawing.Point(496, 46)
        Me.tboxRenewRecords.MaxLength = 8
        Me.tboxRenewRecords.Name = "tboxRenewRecords"
        Me.tboxRenewRecords.Size = New System.Drawing.Size(46, 20)
        Me.tboxRenewRecords.TabIndex = 30
        Me.tboxRenewRecords.TabStop = False
        Me.tboxRenewRecords.Text = "R-99.99"
        Me.tboxRenewRecords.Visible = False
        Me.tboxRenewRecords.WordWrap = False
        '
        'lblRenewRecords
        '
        Me.lblRenewRecords.BackColor = System.Drawing.Color.DimGray
        Me.lblRenewRecords.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRenewRecords.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblRenewRecords.Image = CType(resources.GetObject("lblRenewRecords.Image"), System.Drawing.Image)
        Me.lblRenewRecords.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblRenewRecords.Location = New System.Drawing.Point(396, 48)
        Me.lblRenewRecords.Name = "lblRenewRecords"
        Me.lblRenewRecords.Size = New System.Drawing.Size(100, 14)
        Me.lblRenewRecords.TabIndex = 29
        Me.lblRenewRecords.Tag = "DARK"
        Me.lblRenewRecords.Text = "Renew Records"
        Me.lblRenewRecords.Visible = False
        '
        'lblFutureText
        '
        Me.lblFutureText.BackColor = System.Drawing.Color.DimGray
        Me.lblFutureText.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFutureText.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblFutureText.Image = CType(resources.GetObject("lblFutureText.Image"), System.Drawing.Image)
        Me.lblFutureText.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblFutureText.Location = New System.Drawing.Point(100, 16)
        Me.lblFutureText.Name = "lblFutureText"
        Me.lblFutureText.Size = New System.Drawing.Size(40, 16)
        Me.lblFutureText.TabIndex = 28
        Me.lblFutureText.Tag = "DARK"
        Me.lblFutureText.Text = "lblFuture"
        Me.lblFutureText.Visible = False
        '
        'RBExpandNo
        '
        Me.RBExpandNo.BackColor = System.Drawing.Color.Transparent
        Me.RBExpandNo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RBExpandNo.Location = New System.Drawing.Point(56, 15)
        Me.RBExpandNo.Name = "RBExpandNo"
        Me.RBExpandNo.Size = New System.Drawing.Size(40, 16)
        Me.RBExpandNo.TabIndex = 27
        Me.RBExpandNo.Text = "No"
        Me.RBExpandNo.Visible = False
        '
        'RBExpandYes
        '
        Me.RBExpandYes.BackColor = System.Drawing.Color.Transparent
        Me.RBExpandYes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RBExpandYes.Location = New System.Drawing.Point(4, 15)
        Me.RBExpandYes.Name = "RBExpandYes"
        Me.RBExpandYes.Size = New System.Drawing.Size(40, 16)
        Me.RBExpandYes.TabIndex = 26
        Me.RBExpandYes.Text = "Yes"
        Me.RBExpandYes.Visible = False
        '
        'lblGoNow
        '
        Me.lblGoNow.BackColor = System.Drawing.Color.LightYellow
        Me.lblGoNow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGoNow.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGoNow.ForeColor = System.Drawing.Color.Black
        Me.lblGoNow.Location = New System.Drawing.Point(224, 2)
        Me.lblGoNow.Name = "lblGoNow"
        Me.lblGoNow.Size = New System.Drawing.Size(366, 42)
        Me.lblGoNow.TabIndex = 25
        Me.lblGoNow.Tag = "SKIP"
        Me.lblGoNow.Text = "lblGoNow  ---> FOR FASB.  .backcolor yellow is used in History panel"
        Me.lblGoNow.Visible = False
        '
        'lblReportName
        '
        Me.lblReportName.BackColor = System.Drawing.Color.Transparent
        Me.lblReportName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportName.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblReportName.Location = New System.Drawing.Point(4, 30)
        Me.lblReportName.Name = "lblReportName"
        Me.lblReportName.Size = New System.Drawing.Size(214, 16)
        Me.lblReportName.TabIndex = 0
        Me.lblReportName.Text = "Report Title"
        '
        'lblReportFormat
        '
        Me.lblReportFormat.BackColor = System.Drawing.Color.DimGray
        Me.lblReportFormat.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportFormat.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblReportFormat.Image = CType(resources.GetObject("lblReportFormat.Image"), System.Drawing.Image)
        Me.lblReportFormat.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblReportFormat.Location = New System.Drawing.Point(2, 1)
        Me.lblReportFormat.Name = "lblReportFormat"
        Me.lblReportFormat.Size = New System.Drawing.Size(214, 14)
        Me.lblReportFormat.TabIndex = 24
        Me.lblReportFormat.Tag = "DARK"
        Me.lblReportFormat.Text = "Blank text"
        Me.lblReportFormat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblError
        '
        Me.lblError.BackColor = System.Drawing.Color.LightGray
        Me.lblError.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblError.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblError.ForeColor = System.Drawing.Color.Black
        Me.lblError.Location = New System.Drawing.Point(616, 520)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(152, 24)
        Me.lblError.TabIndex = 24
        Me.lblError.Tag = "SKIP"
        Me.lblError.Text = "Error"
        Me.lblError.Visible = False
        '
        'lblNavigate
        '
        Me.lblNavigate.BackColor = System.Drawing.SystemColors.Control
        Me.lblNavigate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNavigate.Location = New System.Drawing.Point(20, 512)
        Me.lblNavigate.Name = "lblNavigate"
        Me.lblNavigate.Size = New System.Drawing.Size(32, 16)
        Me.lblNavigate.TabIndex = 25
        Me.lblNavigate.Text = "lblNavigate"
        Me.lblNavigate.Visible = False
        '
        'BtnF7
        '
        Me.BtnF7.BackColor = System.Drawing.SystemColors.Info
        Me.BtnF7.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnF7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnF7.ForeColor = System.Drawing.SystemColors.InfoText
        Me.BtnF7.Location = New System.Drawing.Point(328, 408)
        Me.BtnF7.Name = "BtnF7"
        Me.BtnF7.Size = New System.Drawing.Size(160, 24)
        Me.BtnF7.TabIndex = 0
        Me.BtnF7.TabStop = False
        Me.BtnF7.Tag = "SKIP"
        Me.BtnF7.Text = "Copy from Descriptions    F7"
        Me.BtnF7.Visible = False
        '
        'DP1
        '
        Me.DP1.CalendarForeColor = System.Drawing.Color.Black
        Me.DP1.CalendarMonthBackground = System.Drawing.Color.White
        Me.DP1.CalendarTitleBackColor = System.Drawing.Color.Navy
        Me.DP1.CalendarTitleForeColor = System.Drawing.Color.White
        Me.DP1.CalendarTrailingForeColor = System.Drawing.Color.Gray
        Me.DP1.Location = New System.Drawing.Point(40, 508)
        Me.DP1.Name = "DP1"
        Me.DP1.TabIndex = 39
        Me.DP1.TabStop = False
        Me.DP1.Visible = False
        '
        'lblHistory
        '
        Me.lblHistory.BackColor = System.Drawing.Color.Transparent
        Me.lblHistory.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHistory.ForeColor = System.Drawing.Color.Black
        Me.lblHistory.Image = CType(resources.GetObject("lblHistory.Image"), System.Drawing.Image)
        Me.lblHistory.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.lblHistory.Location = New System.Drawing.Point(2, 2)
        Me.lblHistory.Name = "lblHistory"
        Me.lblHistory.Size = New System.Drawing.Size(196, 34)
        Me.lblHistory.TabIndex = 29
        Me.lblHistory.Tag = "SKIP"
        Me.lblHistory.Text = "lblHistory"
        '
        'RB1
        '
        Me.RB1.BackColor = System.Drawing.Color.Transparent
        Me.RB1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RB1.ForeColor = System.Drawing.Color.Black
        Me.RB1.Location = New System.Drawing.Point(4, 36)
        Me.RB1.Name = "RB1"
        Me.RB1.Size = New System.Drawing.Size(94, 16)
        Me.RB1.TabIndex = 5
        Me.RB1.Tag = "SKIP"
        Me.RB1.Text = "Replace Existing"
        Me.RB1.Visible = False
        '
        'RB2
        '
        Me.RB2.BackColor = System.Drawing.Color.Transparent
        Me.RB2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RB2.ForeColor = System.Drawing.Color.Black
        Me.RB2.Location = New System.Drawing.Point(98, 36)
        Me.RB2.Name = "RB2"
        Me.RB2.Size = New System.Drawing.Size(98, 16)
        Me.RB2.TabIndex = 5
        Me.RB2.Tag = "SKIP"
        Me.RB2.Text = "No, do not replace"
        Me.RB2.Visible = False
        '
        'PanelHistory
        '
        Me.PanelHistory.BackColor = System.Drawing.Color.Silver
        Me.PanelHistory.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelHistory.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblHistory, Me.RB1, Me.RB2})
        Me.PanelHistory.Location = New System.Drawing.Point(2, 103)
        Me.PanelHistory.Name = "PanelHistory"
        Me.PanelHistory.Size = New System.Drawing.Size(200, 56)
        Me.PanelHistory.TabIndex = 0
        Me.PanelHistory.Tag = "SKIP"
        Me.PanelHistory.Visible = False
        '
        'PanelFuture
        '
        Me.PanelFuture.BackColor = System.Drawing.SystemColors.Control
        Me.PanelFuture.Controls.AddRange(New System.Windows.Forms.Control() {Me.RB3, Me.RB4})
        Me.PanelFuture.Location = New System.Drawing.Point(202, 504)
        Me.PanelFuture.Name = "PanelFuture"
        Me.PanelFuture.Size = New System.Drawing.Size(592, 20)
        Me.PanelFuture.TabIndex = 26
        Me.PanelFuture.Visible = False
        '
        'RB3
        '
        Me.RB3.BackColor = System.Drawing.Color.DimGray
        Me.RB3.Checked = True
        Me.RB3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RB3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.RB3.Location = New System.Drawing.Point(4, 2)
        Me.RB3.Name = "RB3"
        Me.RB3.Size = New System.Drawing.Size(292, 16)
        Me.RB3.TabIndex = 3
        Me.RB3.TabStop = True
        Me.RB3.Tag = "DARK"
        Me.RB3.Text = "Spreadsheet export format:  Future months are rows"
        '
        'RB4
        '
        Me.RB4.BackColor = System.Drawing.Color.DimGray
        Me.RB4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RB4.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.RB4.Location = New System.Drawing.Point(296, 2)
        Me.RB4.Name = "RB4"
        Me.RB4.Size = New System.Drawing.Size(166, 16)
        Me.RB4.TabIndex = 2
        Me.RB4.Tag = "DARK"
        Me.RB4.Text = "Future months are columns"
        '
        'tboxInvisible
        '
        Me.tboxInvisible.BackColor = System.Drawing.Color.Gray
        Me.tboxInvisible.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tboxInvisible.Cursor = System.Windows.Forms.Cursors.Default
        Me.tboxInvisible.ForeColor = System.Drawing.Color.Gray
        Me.tboxInvisible.Location = New System.Drawing.Point(56, 500)
        Me.tboxInvisible.MaxLength = 1
        Me.tboxInvisible.Name = "tboxInvisible"
        Me.tboxInvisible.ReadOnly = True
        Me.tboxInvisible.Size = New System.Drawing.Size(16, 13)
        Me.tboxInvisible.TabIndex = 35
        Me.tboxInvisible.Tag = "SKIP"
        Me.tboxInvisible.Text = ""
        '
        'lblDP1
        '
        Me.lblDP1.BackColor = System.Drawing.Color.LightYellow
        Me.lblDP1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDP1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDP1.ForeColor = System.Drawing.Color.Black
        Me.lblDP1.Location = New System.Drawing.Point(76, 500)
        Me.lblDP1.Name = "lblDP1"
        Me.lblDP1.Size = New System.Drawing.Size(116, 12)
        Me.lblDP1.TabIndex = 38
        Me.lblDP1.Tag = "SKIP"
        Me.lblDP1.Text = "Click dropdown to select a date"
        Me.lblDP1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblDP1.Visible = False
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelSendToPrinter, Me.LabelCRTTotals, Me.LabelCRTRecords, Me.LabelPrintTotals, Me.LabelPrintRecords, Me.LBar3, Me.LabelEsc, Me.LBar2, Me.LabelPrintPrefs, Me.LBar1, Me.LabelF1, Me.LabelFutureGo})
        Me.PanelScreens.Location = New System.Drawing.Point(-10, 436)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(799, 56)
        Me.PanelScreens.TabIndex = 40
        '
        'LabelSendToPrinter
        '
        Me.LabelSendToPrinter.BackColor = System.Drawing.Color.DimGray
        Me.LabelSendToPrinter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSendToPrinter.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LabelSendToPrinter.Location = New System.Drawing.Point(311, 0)
        Me.LabelSendToPrinter.Name = "LabelSendToPrinter"
        Me.LabelSendToPrinter.Size = New System.Drawing.Size(484, 13)
        Me.LabelSendToPrinter.TabIndex = 82
        Me.LabelSendToPrinter.Tag = "DARK"
        Me.LabelSendToPrinter.Text = "Click printer or screen icon to begin.  Screen includes option to print."
        Me.LabelSendToPrinter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelCRTTotals
        '
        Me.LabelCRTTotals.BackColor = System.Drawing.Color.Transparent
        Me.LabelCRTTotals.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelCRTTotals.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCRTTotals.ForeColor = System.Drawing.Color.Black
        Me.LabelCRTTotals.Image = CType(resources.GetObject("LabelCRTTotals.Image"), System.Drawing.Image)
        Me.LabelCRTTotals.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelCRTTotals.Location = New System.Drawing.Point(700, 15)
        Me.LabelCRTTotals.Name = "LabelCRTTotals"
        Me.LabelCRTTotals.Size = New System.Drawing.Size(90, 16)
        Me.LabelCRTTotals.TabIndex = 80
        Me.LabelCRTTotals.Text = "      Totals Only"
        Me.LabelCRTTotals.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelCRTRecords
        '
        Me.LabelCRTRecords.BackColor = System.Drawing.Color.Transparent
        Me.LabelCRTRecords.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelCRTRecords.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCRTRecords.ForeColor = System.Drawing.Color.Black
        Me.LabelCRTRecords.Image = CType(resources.GetObject("LabelCRTRecords.Image"), System.Drawing.Image)
        Me.LabelCRTRecords.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelCRTRecords.Location = New System.Drawing.Point(576, 15)
        Me.LabelCRTRecords.Name = "LabelCRTRecords"
        Me.LabelCRTRecords.Size = New System.Drawing.Size(112, 16)
        Me.LabelCRTRecords.TabIndex = 79
        Me.LabelCRTRecords.Text = "      Records && Totals"
        Me.LabelCRTRecords.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelPrintTotals
        '
        Me.LabelPrintTotals.BackColor = System.Drawing.Color.Transparent
        Me.LabelPrintTotals.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelPrintTotals.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPrintTotals.ForeColor = System.Drawing.Color.Black
        Me.LabelPrintTotals.Image = CType(resources.GetObject("LabelPrintTotals.Image"), System.Drawing.Image)
        Me.LabelPrintTotals.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelPrintTotals.Location = New System.Drawing.Point(450, 15)
        Me.LabelPrintTotals.Name = "LabelPrintTotals"
        Me.LabelPrintTotals.Size = New System.Drawing.Size(94, 16)
        Me.LabelPrintTotals.TabIndex = 78
        Me.LabelPrintTotals.Text = "      Totals Only"
        Me.LabelPrintTotals.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelPrintRecords
        '
        Me.LabelPrintRecords.BackColor = System.Drawing.Color.Transparent
        Me.LabelPrintRecords.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelPrintRecords.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPrintRecords.ForeColor = System.Drawing.Color.Black
        Me.LabelPrintRecords.Image = CType(resources.GetObject("LabelPrintRecords.Image"), System.Drawing.Image)
        Me.LabelPrintRecords.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelPrintRecords.Location = New System.Drawing.Point(324, 15)
        Me.LabelPrintRecords.Name = "LabelPrintRecords"
        Me.LabelPrintRecords.Size = New System.Drawing.Size(113, 16)
        Me.LabelPrintRecords.TabIndex = 77
        Me.LabelPrintRecords.Text = "      Records && Totals"
        Me.LabelPrintRecords.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar3
        '
        Me.LBar3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar3.Location = New System.Drawing.Point(308, 0)
        Me.LBar3.Name = "LBar3"
        Me.LBar3.Size = New System.Drawing.Size(3, 35)
        Me.LBar3.TabIndex = 76
        '
        'LabelEsc
        '
        Me.LabelEsc.BackColor = System.Drawing.Color.Transparent
        Me.LabelEsc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelEsc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEsc.ForeColor = System.Drawing.Color.Black
        Me.LabelEsc.Image = CType(resources.GetObject("LabelEsc.Image"), System.Drawing.Image)
        Me.LabelEsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Location = New System.Drawing.Point(236, 9)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(72, 16)
        Me.LabelEsc.TabIndex = 75
        Me.LabelEsc.Text = "      Escape"
        Me.LabelEsc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(232, 0)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 35)
        Me.LBar2.TabIndex = 57
        '
        'LabelPrintPrefs
        '
        Me.LabelPrintPrefs.BackColor = System.Drawing.Color.Transparent
        Me.LabelPrintPrefs.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelPrintPrefs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPrintPrefs.ForeColor = System.Drawing.Color.Black
        Me.LabelPrintPrefs.Image = CType(resources.GetObject("LabelPrintPrefs.Image"), System.Drawing.Image)
        Me.LabelPrintPrefs.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelPrintPrefs.Location = New System.Drawing.Point(116, 9)
        Me.LabelPrintPrefs.Name = "LabelPrintPrefs"
        Me.LabelPrintPrefs.Size = New System.Drawing.Size(116, 16)
        Me.LabelPrintPrefs.TabIndex = 56
        Me.LabelPrintPrefs.Text = "       Print Preferences"
        Me.LabelPrintPrefs.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar1
        '
        Me.LBar1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar1.Location = New System.Drawing.Point(112, 0)
        Me.LBar1.Name = "LBar1"
        Me.LBar1.Size = New System.Drawing.Size(3, 35)
        Me.LBar1.TabIndex = 55
        '
        'LabelF1
        '
        Me.LabelF1.BackColor = System.Drawing.Color.Transparent
        Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF1.ForeColor = System.Drawing.Color.Black
        Me.LabelF1.Image = CType(resources.GetObject("LabelF1.Image"), System.Drawing.Image)
        Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Location = New System.Drawing.Point(4, 9)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(108, 16)
        Me.LabelF1.TabIndex = 3
        Me.LabelF1.Text = "       Date Help  F1"
        Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelExportGo
        '
        Me.LabelExportGo.BackColor = System.Drawing.Color.Transparent
        Me.LabelExportGo.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelExportGo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelExportGo.ForeColor = System.Drawing.Color.Black
        Me.LabelExportGo.Image = CType(resources.GetObject("LabelExportGo.Image"), System.Drawing.Image)
        Me.LabelExportGo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelExportGo.Location = New System.Drawing.Point(224, 408)
        Me.LabelExportGo.Name = "LabelExportGo"
        Me.LabelExportGo.Size = New System.Drawing.Size(72, 18)
        Me.LabelExportGo.TabIndex = 78
        Me.LabelExportGo.Text = "      Continue Export  F4"
        Me.LabelExportGo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelExportGo.Visible = False
        '
        'TboxNotes
        '
        Me.TboxNotes.BackColor = System.Drawing.Color.White
        Me.TboxNotes.ContextMenu = Me.ContextMenu1
        Me.TboxNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TboxNotes.Location = New System.Drawing.Point(412, 352)
        Me.TboxNotes.MaxLength = 64000
        Me.TboxNotes.Multiline = True
        Me.TboxNotes.Name = "TboxNotes"
        Me.TboxNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TboxNotes.Size = New System.Drawing.Size(80, 20)
        Me.TboxNotes.TabIndex = 41
        Me.TboxNotes.Text = "TboxNotes"
        Me.TboxNotes.Visible = False
        '
        'LblNotes
        '
        Me.LblNotes.BackColor = System.Drawing.SystemColors.Control
        Me.LblNotes.Location = New System.Drawing.Point(412, 332)
        Me.LblNotes.Name = "LblNotes"
        Me.LblNotes.Size = New System.Drawing.Size(64, 16)
        Me.LblNotes.TabIndex = 42
        Me.LblNotes.Text = "lblNotes"
        Me.LblNotes.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'FormReportFASBbond
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 542)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LblNotes, Me.TboxNotes, Me.PanelScreens, Me.PanelAltBegin, Me.PanelTakePrior, Me.DP1, Me.lblDP1, Me.tboxInvisible, Me.PanelHistory, Me.BtnF7, Me.lblNavigate, Me.lblError, Me.PanelReportName, Me.PanelValues, Me.PanelAcq, Me.PanelCalc, Me.PanelDisposed, Me.PanelFields, Me.PanelReview, Me.tboxCalcThru, Me.tboxCalcFrom, Me.PanelFuture, Me.LabelExportGo})
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormReportFASBbond"
        Me.Tag = "Rep"
        Me.Text = "Report Options screen "
        Me.PanelCalc.ResumeLayout(False)
        Me.PanelAcq.ResumeLayout(False)
        Me.PanelReview.ResumeLayout(False)
        Me.PanelAltBegin.ResumeLayout(False)
        Me.PanelDisposed.ResumeLayout(False)
        Me.PanelTakePrior.ResumeLayout(False)
        Me.PanelFields.ResumeLayout(False)
        Me.PanelValues.ResumeLayout(False)
        Me.PanelReportName.ResumeLayout(False)
        Me.PanelHistory.ResumeLayout(False)
        Me.PanelFuture.ResumeLayout(False)
        Me.PanelScreens.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
