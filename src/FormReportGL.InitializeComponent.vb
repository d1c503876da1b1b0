Partial Public Class FormReportGL
    Inherits MasterForm

    'NOTE - this call is required by the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> 
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormReportGL))
        Me.PanelCalc = New System.Windows.Forms.Panel()
        Me.lblCalc = New System.Windows.Forms.Label()
        Me.lblMonths = New System.Windows.Forms.Label()
        Me.lblCalcDate2 = New System.Windows.Forms.Label()
        Me.btnCalcThruNext = New System.Windows.Forms.Button()
        Me.btnCalcThruPrior = New System.Windows.Forms.Button()
        Me.btnCalcFromNext = New System.Windows.Forms.Button()
        Me.lblCaclThru = New System.Windows.Forms.Label()
        Me.lblCalcFrom = New System.Windows.Forms.Label()
        Me.btnCalcFromPrior = New System.Windows.Forms.Button()
        Me.lblCalcDate1 = New System.Windows.Forms.Label()
        Me.LblHistory2 = New System.Windows.Forms.Label()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.tboxCalcThru = New System.Windows.Forms.TextBox()
        Me.tboxCalcFrom = New System.Windows.Forms.TextBox()
        Me.PanelAcq = New System.Windows.Forms.Panel()
        Me.lblAcq = New System.Windows.Forms.Label()
        Me.LblLimit = New System.Windows.Forms.Label()
        Me.tboxAcqThru = New System.Windows.Forms.TextBox()
        Me.tboxAcqFrom = New System.Windows.Forms.TextBox()
        Me.lblAnyDate = New System.Windows.Forms.Label()
        Me.lblAcqFrom = New System.Windows.Forms.Label()
        Me.lblAcqThru = New System.Windows.Forms.Label()
        Me.lblReview = New System.Windows.Forms.Label()
        Me.tboxReviewFrom = New System.Windows.Forms.TextBox()
        Me.tboxReviewThru = New System.Windows.Forms.TextBox()
        Me.lblAltBegin = New System.Windows.Forms.Label()
        Me.tboxAltBeginFrom = New System.Windows.Forms.TextBox()
        Me.tboxAltBeginThru = New System.Windows.Forms.TextBox()
        Me.lblTakePrior = New System.Windows.Forms.Label()
        Me.tboxTakePriorFrom = New System.Windows.Forms.TextBox()
        Me.tboxTakePriorThru = New System.Windows.Forms.TextBox()
        Me.PanelDisposed = New System.Windows.Forms.Panel()
        Me.TBox58End = New System.Windows.Forms.TextBox()
        Me.TBox58Begin = New System.Windows.Forms.TextBox()
        Me.LabelField58 = New System.Windows.Forms.Label()
        Me.lblDisposed = New System.Windows.Forms.Label()
        Me.tboxDisposedThru = New System.Windows.Forms.TextBox()
        Me.tboxDisposedFrom = New System.Windows.Forms.TextBox()
        Me.tboxReportName = New System.Windows.Forms.TextBox()
        Me.PanelFields = New System.Windows.Forms.Panel()
        Me.lblNoSearch = New System.Windows.Forms.Label()
        Me.lblFields = New System.Windows.Forms.Label()
        Me.lboxFields = New System.Windows.Forms.ListBox()
        Me.lblGoNow = New System.Windows.Forms.Label()
        Me.LabelSubtotals = New System.Windows.Forms.Label()
        Me.TBoxMySubtotals = New System.Windows.Forms.TextBox()
        Me.PanelValues = New System.Windows.Forms.Panel()
        Me.tboxValuesDisplay = New System.Windows.Forms.TextBox()
        Me.tboxValues = New System.Windows.Forms.TextBox()
        Me.lblValues = New System.Windows.Forms.Label()
        Me.LabelFutureGo = New System.Windows.Forms.Label()
        Me.PanelReportName = New System.Windows.Forms.Panel()
        Me.LabelWhoAmI = New System.Windows.Forms.Label()
        Me.CBOnlyIncludeNotes = New System.Windows.Forms.CheckBox()
        Me.LabelOnlyIncludeNotes = New System.Windows.Forms.Label()
        Me.LabelNotes = New System.Windows.Forms.Label()
        Me.CBNotes = New System.Windows.Forms.CheckBox()
        Me.LbExportReport = New System.Windows.Forms.Label()
        Me.CBExportReport = New System.Windows.Forms.CheckBox()
        Me.tboxRenewRecords = New System.Windows.Forms.TextBox()
        Me.lblRenewRecords = New System.Windows.Forms.Label()
        Me.lblFutureText = New System.Windows.Forms.Label()
        Me.RBExpandNo = New System.Windows.Forms.RadioButton()
        Me.RBExpandYes = New System.Windows.Forms.RadioButton()
        Me.lblReportName = New System.Windows.Forms.Label()
        Me.lblReportFormat = New System.Windows.Forms.Label()
        Me.lblError = New System.Windows.Forms.Label()
        Me.lblNavigate = New System.Windows.Forms.Label()
        Me.BtnF7 = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DP1 = New System.Windows.Forms.DateTimePicker()
        Me.lblHistory = New System.Windows.Forms.Label()
        Me.RB1 = New System.Windows.Forms.RadioButton()
        Me.RB2 = New System.Windows.Forms.RadioButton()
        Me.PanelHistory = New System.Windows.Forms.Panel()
        Me.PanelFuture = New System.Windows.Forms.Panel()
        Me.RB3 = New System.Windows.Forms.RadioButton()
        Me.RB4 = New System.Windows.Forms.RadioButton()
        Me.tboxInvisible = New System.Windows.Forms.TextBox()
        Me.lblDP1 = New System.Windows.Forms.Label()
        Me.PanelScreens = New System.Windows.Forms.Panel()
        Me.LabelSendToPrinter = New System.Windows.Forms.Label()
        Me.LBar3 = New System.Windows.Forms.Label()
        Me.LabelEsc = New System.Windows.Forms.Label()
        Me.LBar2 = New System.Windows.Forms.Label()
        Me.LabelPrintPrefs = New System.Windows.Forms.Label()
        Me.LBar1 = New System.Windows.Forms.Label()
        Me.LabelF1 = New System.Windows.Forms.Label()
        Me.LabelExportGo = New System.Windows.Forms.Label()
        Me.LabelCRTRecords = New System.Windows.Forms.Label()
        Me.LabelRecordsAndTotals = New System.Windows.Forms.Label()
        Me.LabelCRTTotals = New System.Windows.Forms.Label()
        Me.LabelTotalsOnly = New System.Windows.Forms.Label()
        Me.LabelPrintTotals = New System.Windows.Forms.Label()
        Me.LabelPrintRecords = New System.Windows.Forms.Label()
        Me.TboxNotes = New System.Windows.Forms.TextBox()
        Me.LblNotes = New System.Windows.Forms.Label()
        Me.CBRP = New System.Windows.Forms.CheckBox()
        Me.PanelProgressBarContainer.SuspendLayout()
        Me.qBoxGraph.SuspendLayout()
        Me.PanelCalc.SuspendLayout()
        Me.PanelAcq.SuspendLayout()
        Me.PanelDisposed.SuspendLayout()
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
        Me.PanelCalc.Controls.Add(Me.lblCalc)
        Me.PanelCalc.Controls.Add(Me.lblMonths)
        Me.PanelCalc.Controls.Add(Me.lblCalcDate2)
        Me.PanelCalc.Controls.Add(Me.btnCalcThruNext)
        Me.PanelCalc.Controls.Add(Me.btnCalcThruPrior)
        Me.PanelCalc.Controls.Add(Me.btnCalcFromNext)
        Me.PanelCalc.Controls.Add(Me.lblCaclThru)
        Me.PanelCalc.Controls.Add(Me.lblCalcFrom)
        Me.PanelCalc.Controls.Add(Me.btnCalcFromPrior)
        Me.PanelCalc.Controls.Add(Me.lblCalcDate1)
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
        Me.lblCalc.Text = " Source File"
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
        Me.lblMonths.Text = "1 mo"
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
        Me.btnCalcThruNext.Location = New System.Drawing.Point(163, 44)
        Me.btnCalcThruNext.Name = "btnCalcThruNext"
        Me.btnCalcThruNext.Size = New System.Drawing.Size(36, 18)
        Me.btnCalcThruNext.TabIndex = 29
        Me.btnCalcThruNext.TabStop = False
        Me.btnCalcThruNext.Text = "Next"
        Me.btnCalcThruNext.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCalcThruNext.UseVisualStyleBackColor = False
        '
        'btnCalcThruPrior
        '
        Me.btnCalcThruPrior.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnCalcThruPrior.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnCalcThruPrior.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCalcThruPrior.Location = New System.Drawing.Point(163, 24)
        Me.btnCalcThruPrior.Name = "btnCalcThruPrior"
        Me.btnCalcThruPrior.Size = New System.Drawing.Size(36, 18)
        Me.btnCalcThruPrior.TabIndex = 28
        Me.btnCalcThruPrior.TabStop = False
        Me.btnCalcThruPrior.Text = "Prior"
        Me.btnCalcThruPrior.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCalcThruPrior.UseVisualStyleBackColor = False
        '
        'btnCalcFromNext
        '
        Me.btnCalcFromNext.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnCalcFromNext.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnCalcFromNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCalcFromNext.Location = New System.Drawing.Point(64, 44)
        Me.btnCalcFromNext.Name = "btnCalcFromNext"
        Me.btnCalcFromNext.Size = New System.Drawing.Size(36, 18)
        Me.btnCalcFromNext.TabIndex = 27
        Me.btnCalcFromNext.TabStop = False
        Me.btnCalcFromNext.Text = "Next"
        Me.btnCalcFromNext.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCalcFromNext.UseVisualStyleBackColor = False
        Me.btnCalcFromNext.Visible = False
        '
        'lblCaclThru
        '
        Me.lblCaclThru.Location = New System.Drawing.Point(104, 17)
        Me.lblCaclThru.Name = "lblCaclThru"
        Me.lblCaclThru.Size = New System.Drawing.Size(48, 15)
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
        Me.btnCalcFromPrior.Size = New System.Drawing.Size(36, 18)
        Me.btnCalcFromPrior.TabIndex = 26
        Me.btnCalcFromPrior.TabStop = False
        Me.btnCalcFromPrior.Text = "Prior"
        Me.btnCalcFromPrior.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCalcFromPrior.UseVisualStyleBackColor = False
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
        'LblHistory2
        '
        Me.LblHistory2.BackColor = System.Drawing.SystemColors.Control
        Me.LblHistory2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHistory2.Location = New System.Drawing.Point(420, 388)
        Me.LblHistory2.Name = "LblHistory2"
        Me.LblHistory2.Size = New System.Drawing.Size(64, 16)
        Me.LblHistory2.TabIndex = 44
        Me.LblHistory2.Text = "LblHistory2"
        Me.LblHistory2.Visible = False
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
        Me.PanelAcq.Controls.Add(Me.lblAcq)
        Me.PanelAcq.Controls.Add(Me.LblLimit)
        Me.PanelAcq.Controls.Add(Me.tboxAcqThru)
        Me.PanelAcq.Controls.Add(Me.tboxAcqFrom)
        Me.PanelAcq.Controls.Add(Me.lblAnyDate)
        Me.PanelAcq.Controls.Add(Me.lblAcqFrom)
        Me.PanelAcq.Controls.Add(Me.lblAcqThru)
        Me.PanelAcq.Controls.Add(Me.lblReview)
        Me.PanelAcq.Controls.Add(Me.tboxReviewFrom)
        Me.PanelAcq.Controls.Add(Me.tboxReviewThru)
        Me.PanelAcq.Controls.Add(Me.lblAltBegin)
        Me.PanelAcq.Controls.Add(Me.tboxAltBeginFrom)
        Me.PanelAcq.Controls.Add(Me.tboxAltBeginThru)
        Me.PanelAcq.Controls.Add(Me.lblTakePrior)
        Me.PanelAcq.Controls.Add(Me.tboxTakePriorFrom)
        Me.PanelAcq.Controls.Add(Me.tboxTakePriorThru)
        Me.PanelAcq.Location = New System.Drawing.Point(2, 160)
        Me.PanelAcq.Name = "PanelAcq"
        Me.PanelAcq.Size = New System.Drawing.Size(200, 216)
        Me.PanelAcq.TabIndex = 15
        '
        'lblAcq
        '
        Me.lblAcq.BackColor = System.Drawing.Color.Transparent
        Me.lblAcq.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAcq.ForeColor = System.Drawing.Color.Black
        Me.lblAcq.Location = New System.Drawing.Point(1, 44)
        Me.lblAcq.Name = "lblAcq"
        Me.lblAcq.Size = New System.Drawing.Size(197, 16)
        Me.lblAcq.TabIndex = 0
        Me.lblAcq.Tag = ""
        Me.lblAcq.Text = " Purchased Date Field 19"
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
        Me.LblLimit.Text = " Limit report output using date filters:"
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
        'lblAcqFrom
        '
        Me.lblAcqFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAcqFrom.Location = New System.Drawing.Point(8, 28)
        Me.lblAcqFrom.Name = "lblAcqFrom"
        Me.lblAcqFrom.Size = New System.Drawing.Size(66, 16)
        Me.lblAcqFrom.TabIndex = 1
        Me.lblAcqFrom.Text = "From"
        '
        'lblAcqThru
        '
        Me.lblAcqThru.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAcqThru.Location = New System.Drawing.Point(108, 28)
        Me.lblAcqThru.Name = "lblAcqThru"
        Me.lblAcqThru.Size = New System.Drawing.Size(62, 20)
        Me.lblAcqThru.TabIndex = 2
        Me.lblAcqThru.Text = "Through"
        '
        'lblReview
        '
        Me.lblReview.BackColor = System.Drawing.Color.Transparent
        Me.lblReview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReview.ForeColor = System.Drawing.Color.Black
        Me.lblReview.Location = New System.Drawing.Point(1, 88)
        Me.lblReview.Name = "lblReview"
        Me.lblReview.Size = New System.Drawing.Size(197, 16)
        Me.lblReview.TabIndex = 0
        Me.lblReview.Tag = ""
        Me.lblReview.Text = " Maturity Date Field 12"
        Me.lblReview.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tboxReviewFrom
        '
        Me.tboxReviewFrom.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxReviewFrom.ContextMenu = Me.ContextMenu1
        Me.tboxReviewFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxReviewFrom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tboxReviewFrom.Location = New System.Drawing.Point(6, 104)
        Me.tboxReviewFrom.MaxLength = 10
        Me.tboxReviewFrom.Name = "tboxReviewFrom"
        Me.tboxReviewFrom.Size = New System.Drawing.Size(80, 20)
        Me.tboxReviewFrom.TabIndex = 5
        Me.tboxReviewFrom.Text = "Any Date"
        '
        'tboxReviewThru
        '
        Me.tboxReviewThru.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxReviewThru.ContextMenu = Me.ContextMenu1
        Me.tboxReviewThru.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxReviewThru.Location = New System.Drawing.Point(106, 104)
        Me.tboxReviewThru.MaxLength = 10
        Me.tboxReviewThru.Name = "tboxReviewThru"
        Me.tboxReviewThru.Size = New System.Drawing.Size(80, 20)
        Me.tboxReviewThru.TabIndex = 6
        Me.tboxReviewThru.Text = "Any Date"
        '
        'lblAltBegin
        '
        Me.lblAltBegin.BackColor = System.Drawing.Color.Transparent
        Me.lblAltBegin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAltBegin.ForeColor = System.Drawing.Color.Black
        Me.lblAltBegin.Location = New System.Drawing.Point(1, 132)
        Me.lblAltBegin.Name = "lblAltBegin"
        Me.lblAltBegin.Size = New System.Drawing.Size(197, 16)
        Me.lblAltBegin.TabIndex = 0
        Me.lblAltBegin.Tag = ""
        Me.lblAltBegin.Text = " Paid To Date Field 24"
        Me.lblAltBegin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tboxAltBeginFrom
        '
        Me.tboxAltBeginFrom.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxAltBeginFrom.ContextMenu = Me.ContextMenu1
        Me.tboxAltBeginFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxAltBeginFrom.Location = New System.Drawing.Point(6, 148)
        Me.tboxAltBeginFrom.MaxLength = 10
        Me.tboxAltBeginFrom.Name = "tboxAltBeginFrom"
        Me.tboxAltBeginFrom.Size = New System.Drawing.Size(80, 20)
        Me.tboxAltBeginFrom.TabIndex = 7
        Me.tboxAltBeginFrom.Text = "Any Date"
        '
        'tboxAltBeginThru
        '
        Me.tboxAltBeginThru.BackColor = System.Drawing.Color.White
        Me.tboxAltBeginThru.ContextMenu = Me.ContextMenu1
        Me.tboxAltBeginThru.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxAltBeginThru.Location = New System.Drawing.Point(106, 148)
        Me.tboxAltBeginThru.MaxLength = 10
        Me.tboxAltBeginThru.Name = "tboxAltBeginThru"
        Me.tboxAltBeginThru.Size = New System.Drawing.Size(80, 20)
        Me.tboxAltBeginThru.TabIndex = 8
        Me.tboxAltBeginThru.Text = "Any Date"
        '
        'lblTakePrior
        '
        Me.lblTakePrior.BackColor = System.Drawing.Color.Transparent
        Me.lblTakePrior.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTakePrior.ForeColor = System.Drawing.Color.Black
        Me.lblTakePrior.Location = New System.Drawing.Point(1, 174)
        Me.lblTakePrior.Name = "lblTakePrior"
        Me.lblTakePrior.Size = New System.Drawing.Size(197, 16)
        Me.lblTakePrior.TabIndex = 0
        Me.lblTakePrior.Tag = ""
        Me.lblTakePrior.Text = " Last Posted Field 34"
        Me.lblTakePrior.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tboxTakePriorFrom
        '
        Me.tboxTakePriorFrom.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxTakePriorFrom.ContextMenu = Me.ContextMenu1
        Me.tboxTakePriorFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxTakePriorFrom.Location = New System.Drawing.Point(6, 192)
        Me.tboxTakePriorFrom.MaxLength = 10
        Me.tboxTakePriorFrom.Name = "tboxTakePriorFrom"
        Me.tboxTakePriorFrom.Size = New System.Drawing.Size(80, 20)
        Me.tboxTakePriorFrom.TabIndex = 9
        Me.tboxTakePriorFrom.Text = "Any Date"
        '
        'tboxTakePriorThru
        '
        Me.tboxTakePriorThru.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxTakePriorThru.ContextMenu = Me.ContextMenu1
        Me.tboxTakePriorThru.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxTakePriorThru.Location = New System.Drawing.Point(106, 192)
        Me.tboxTakePriorThru.MaxLength = 10
        Me.tboxTakePriorThru.Name = "tboxTakePriorThru"
        Me.tboxTakePriorThru.Size = New System.Drawing.Size(80, 20)
        Me.tboxTakePriorThru.TabIndex = 10
        Me.tboxTakePriorThru.Text = "Any Date"
        '
        'PanelDisposed
        '
        Me.PanelDisposed.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PanelDisposed.Controls.Add(Me.TBox58End)
        Me.PanelDisposed.Controls.Add(Me.TBox58Begin)
        Me.PanelDisposed.Controls.Add(Me.LabelField58)
        Me.PanelDisposed.Controls.Add(Me.lblDisposed)
        Me.PanelDisposed.Controls.Add(Me.tboxDisposedThru)
        Me.PanelDisposed.Controls.Add(Me.tboxDisposedFrom)
        Me.PanelDisposed.Location = New System.Drawing.Point(208, 332)
        Me.PanelDisposed.Name = "PanelDisposed"
        Me.PanelDisposed.Size = New System.Drawing.Size(200, 84)
        Me.PanelDisposed.TabIndex = 19
        '
        'TBox58End
        '
        Me.TBox58End.BackColor = System.Drawing.SystemColors.ControlLight
        Me.TBox58End.ContextMenu = Me.ContextMenu1
        Me.TBox58End.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBox58End.Location = New System.Drawing.Point(106, 60)
        Me.TBox58End.MaxLength = 10
        Me.TBox58End.Name = "TBox58End"
        Me.TBox58End.Size = New System.Drawing.Size(80, 20)
        Me.TBox58End.TabIndex = 15
        Me.TBox58End.Text = "Any Date"
        '
        'TBox58Begin
        '
        Me.TBox58Begin.BackColor = System.Drawing.SystemColors.ControlLight
        Me.TBox58Begin.ContextMenu = Me.ContextMenu1
        Me.TBox58Begin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBox58Begin.Location = New System.Drawing.Point(6, 60)
        Me.TBox58Begin.MaxLength = 10
        Me.TBox58Begin.Name = "TBox58Begin"
        Me.TBox58Begin.Size = New System.Drawing.Size(80, 20)
        Me.TBox58Begin.TabIndex = 14
        Me.TBox58Begin.Text = "Any Date"
        '
        'LabelField58
        '
        Me.LabelField58.BackColor = System.Drawing.Color.Transparent
        Me.LabelField58.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelField58.ForeColor = System.Drawing.Color.Black
        Me.LabelField58.Location = New System.Drawing.Point(2, 44)
        Me.LabelField58.Name = "LabelField58"
        Me.LabelField58.Size = New System.Drawing.Size(197, 16)
        Me.LabelField58.TabIndex = 13
        Me.LabelField58.Tag = ""
        Me.LabelField58.Text = " Delinquents Updated Field 58"
        Me.LabelField58.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.lblDisposed.Text = " Repricing Date Field 37"
        Me.lblDisposed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tboxDisposedThru
        '
        Me.tboxDisposedThru.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxDisposedThru.ContextMenu = Me.ContextMenu1
        Me.tboxDisposedThru.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxDisposedThru.Location = New System.Drawing.Point(106, 16)
        Me.tboxDisposedThru.MaxLength = 10
        Me.tboxDisposedThru.Name = "tboxDisposedThru"
        Me.tboxDisposedThru.Size = New System.Drawing.Size(80, 20)
        Me.tboxDisposedThru.TabIndex = 12
        Me.tboxDisposedThru.Text = "Any Date"
        '
        'tboxDisposedFrom
        '
        Me.tboxDisposedFrom.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxDisposedFrom.ContextMenu = Me.ContextMenu1
        Me.tboxDisposedFrom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxDisposedFrom.Location = New System.Drawing.Point(6, 16)
        Me.tboxDisposedFrom.MaxLength = 10
        Me.tboxDisposedFrom.Name = "tboxDisposedFrom"
        Me.tboxDisposedFrom.Size = New System.Drawing.Size(80, 20)
        Me.tboxDisposedFrom.TabIndex = 11
        Me.tboxDisposedFrom.Text = "Any Date"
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
        Me.PanelFields.Controls.Add(Me.lblNoSearch)
        Me.PanelFields.Controls.Add(Me.lblFields)
        Me.PanelFields.Controls.Add(Me.lboxFields)
        Me.PanelFields.Controls.Add(Me.lblGoNow)
        Me.PanelFields.Controls.Add(Me.LabelSubtotals)
        Me.PanelFields.Controls.Add(Me.TBoxMySubtotals)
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
        Me.lblFields.Text = " Limit report output using field value filters:"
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
        Me.lboxFields.Size = New System.Drawing.Size(288, 56)
        Me.lboxFields.TabIndex = 0
        Me.lboxFields.TabStop = False
        Me.lboxFields.Tag = ""
        Me.lboxFields.UseTabStops = False
        '
        'lblGoNow
        '
        Me.lblGoNow.BackColor = System.Drawing.SystemColors.Control
        Me.lblGoNow.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGoNow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGoNow.Location = New System.Drawing.Point(8, 84)
        Me.lblGoNow.Name = "lblGoNow"
        Me.lblGoNow.Size = New System.Drawing.Size(288, 42)
        Me.lblGoNow.TabIndex = 25
        Me.lblGoNow.Tag = ""
        Me.lblGoNow.Text = "MySubtotals"
        Me.lblGoNow.Visible = False
        '
        'LabelSubtotals
        '
        Me.LabelSubtotals.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSubtotals.Location = New System.Drawing.Point(4, 134)
        Me.LabelSubtotals.Name = "LabelSubtotals"
        Me.LabelSubtotals.Size = New System.Drawing.Size(124, 10)
        Me.LabelSubtotals.TabIndex = 2
        Me.LabelSubtotals.Tag = ""
        Me.LabelSubtotals.Text = "Subtotal fields (can be blank)"
        Me.LabelSubtotals.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelSubtotals.Visible = False
        '
        'TBoxMySubtotals
        '
        Me.TBoxMySubtotals.Location = New System.Drawing.Point(128, 132)
        Me.TBoxMySubtotals.MaxLength = 10
        Me.TBoxMySubtotals.Name = "TBoxMySubtotals"
        Me.TBoxMySubtotals.Size = New System.Drawing.Size(72, 20)
        Me.TBoxMySubtotals.TabIndex = 77
        Me.TBoxMySubtotals.Text = "6,1"
        Me.TBoxMySubtotals.Visible = False
        '
        'PanelValues
        '
        Me.PanelValues.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PanelValues.Controls.Add(Me.tboxValuesDisplay)
        Me.PanelValues.Controls.Add(Me.tboxValues)
        Me.PanelValues.Controls.Add(Me.lblValues)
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
        Me.lblValues.Text = "  Only include record if its field value matches a filter:"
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
        Me.LabelFutureGo.Location = New System.Drawing.Point(148, 32)
        Me.LabelFutureGo.Name = "LabelFutureGo"
        Me.LabelFutureGo.Size = New System.Drawing.Size(156, 18)
        Me.LabelFutureGo.TabIndex = 79
        Me.LabelFutureGo.Text = "      Continue Projections  F4"
        Me.LabelFutureGo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelFutureGo.Visible = False
        '
        'PanelReportName
        '
        Me.PanelReportName.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PanelReportName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelReportName.Controls.Add(Me.LabelWhoAmI)
        Me.PanelReportName.Controls.Add(Me.CBOnlyIncludeNotes)
        Me.PanelReportName.Controls.Add(Me.LabelOnlyIncludeNotes)
        Me.PanelReportName.Controls.Add(Me.LabelNotes)
        Me.PanelReportName.Controls.Add(Me.CBNotes)
        Me.PanelReportName.Controls.Add(Me.LbExportReport)
        Me.PanelReportName.Controls.Add(Me.CBExportReport)
        Me.PanelReportName.Controls.Add(Me.tboxRenewRecords)
        Me.PanelReportName.Controls.Add(Me.lblRenewRecords)
        Me.PanelReportName.Controls.Add(Me.lblFutureText)
        Me.PanelReportName.Controls.Add(Me.RBExpandNo)
        Me.PanelReportName.Controls.Add(Me.RBExpandYes)
        Me.PanelReportName.Controls.Add(Me.lblReportName)
        Me.PanelReportName.Controls.Add(Me.tboxReportName)
        Me.PanelReportName.Controls.Add(Me.lblReportFormat)
        Me.PanelReportName.Cursor = System.Windows.Forms.Cursors.Default
        Me.PanelReportName.Location = New System.Drawing.Point(202, 34)
        Me.PanelReportName.Name = "PanelReportName"
        Me.PanelReportName.Size = New System.Drawing.Size(598, 70)
        Me.PanelReportName.TabIndex = 21
        '
        'LabelWhoAmI
        '
        Me.LabelWhoAmI.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelWhoAmI.Location = New System.Drawing.Point(392, 4)
        Me.LabelWhoAmI.Name = "LabelWhoAmI"
        Me.LabelWhoAmI.Size = New System.Drawing.Size(176, 16)
        Me.LabelWhoAmI.TabIndex = 82
        Me.LabelWhoAmI.Tag = ""
        Me.LabelWhoAmI.Text = "General Ledger"
        Me.LabelWhoAmI.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CBOnlyIncludeNotes
        '
        Me.CBOnlyIncludeNotes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBOnlyIncludeNotes.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CBOnlyIncludeNotes.Location = New System.Drawing.Point(394, 28)
        Me.CBOnlyIncludeNotes.Name = "CBOnlyIncludeNotes"
        Me.CBOnlyIncludeNotes.Size = New System.Drawing.Size(18, 16)
        Me.CBOnlyIncludeNotes.TabIndex = 80
        Me.CBOnlyIncludeNotes.TabStop = False
        Me.CBOnlyIncludeNotes.Visible = False
        '
        'LabelOnlyIncludeNotes
        '
        Me.LabelOnlyIncludeNotes.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelOnlyIncludeNotes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOnlyIncludeNotes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelOnlyIncludeNotes.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelOnlyIncludeNotes.Location = New System.Drawing.Point(224, 29)
        Me.LabelOnlyIncludeNotes.Name = "LabelOnlyIncludeNotes"
        Me.LabelOnlyIncludeNotes.Size = New System.Drawing.Size(168, 14)
        Me.LabelOnlyIncludeNotes.TabIndex = 79
        Me.LabelOnlyIncludeNotes.Tag = ""
        Me.LabelOnlyIncludeNotes.Text = "Only include records with Notes"
        Me.LabelOnlyIncludeNotes.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelOnlyIncludeNotes.Visible = False
        '
        'LabelNotes
        '
        Me.LabelNotes.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelNotes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNotes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelNotes.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelNotes.Location = New System.Drawing.Point(436, 29)
        Me.LabelNotes.Name = "LabelNotes"
        Me.LabelNotes.Size = New System.Drawing.Size(132, 14)
        Me.LabelNotes.TabIndex = 77
        Me.LabelNotes.Tag = ""
        Me.LabelNotes.Text = "Display Notes on report"
        Me.LabelNotes.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelNotes.Visible = False
        '
        'CBNotes
        '
        Me.CBNotes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBNotes.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CBNotes.Location = New System.Drawing.Point(570, 28)
        Me.CBNotes.Name = "CBNotes"
        Me.CBNotes.Size = New System.Drawing.Size(18, 16)
        Me.CBNotes.TabIndex = 78
        Me.CBNotes.TabStop = False
        Me.CBNotes.Visible = False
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
        Me.lblFutureText.Size = New System.Drawing.Size(100, 16)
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
        Me.RBExpandNo.UseVisualStyleBackColor = False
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
        Me.RBExpandYes.UseVisualStyleBackColor = False
        Me.RBExpandYes.Visible = False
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
        Me.lblReportName.Text = "Detail Loans Report Title"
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
        Me.BtnF7.Image = CType(resources.GetObject("BtnF7.Image"), System.Drawing.Image)
        Me.BtnF7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnF7.Location = New System.Drawing.Point(80, 404)
        Me.BtnF7.Name = "BtnF7"
        Me.BtnF7.Size = New System.Drawing.Size(124, 24)
        Me.BtnF7.TabIndex = 0
        Me.BtnF7.TabStop = False
        Me.BtnF7.Tag = "SKIP"
        Me.BtnF7.Text = "    Get a value  F7"
        Me.BtnF7.UseVisualStyleBackColor = False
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
        Me.DP1.Size = New System.Drawing.Size(200, 20)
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
        Me.RB1.UseVisualStyleBackColor = False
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
        Me.RB2.UseVisualStyleBackColor = False
        '
        'PanelHistory
        '
        Me.PanelHistory.BackColor = System.Drawing.Color.Silver
        Me.PanelHistory.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelHistory.Controls.Add(Me.lblHistory)
        Me.PanelHistory.Controls.Add(Me.RB1)
        Me.PanelHistory.Controls.Add(Me.RB2)
        Me.PanelHistory.Location = New System.Drawing.Point(2, 103)
        Me.PanelHistory.Name = "PanelHistory"
        Me.PanelHistory.Size = New System.Drawing.Size(199, 56)
        Me.PanelHistory.TabIndex = 0
        Me.PanelHistory.Tag = "SKIP"
        Me.PanelHistory.Visible = False
        '
        'PanelFuture
        '
        Me.PanelFuture.BackColor = System.Drawing.SystemColors.Control
        Me.PanelFuture.Controls.Add(Me.RB3)
        Me.PanelFuture.Controls.Add(Me.RB4)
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
        Me.RB3.UseVisualStyleBackColor = False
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
        Me.RB4.UseVisualStyleBackColor = False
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
        Me.PanelScreens.Controls.Add(Me.LabelSendToPrinter)
        Me.PanelScreens.Controls.Add(Me.LBar3)
        Me.PanelScreens.Controls.Add(Me.LabelEsc)
        Me.PanelScreens.Controls.Add(Me.LBar2)
        Me.PanelScreens.Controls.Add(Me.LabelPrintPrefs)
        Me.PanelScreens.Controls.Add(Me.LBar1)
        Me.PanelScreens.Controls.Add(Me.LabelF1)
        Me.PanelScreens.Controls.Add(Me.LabelExportGo)
        Me.PanelScreens.Controls.Add(Me.LabelFutureGo)
        Me.PanelScreens.Controls.Add(Me.LabelCRTRecords)
        Me.PanelScreens.Controls.Add(Me.LabelRecordsAndTotals)
        Me.PanelScreens.Controls.Add(Me.LabelCRTTotals)
        Me.PanelScreens.Controls.Add(Me.LabelTotalsOnly)
        Me.PanelScreens.Controls.Add(Me.LabelPrintTotals)
        Me.PanelScreens.Controls.Add(Me.LabelPrintRecords)
        Me.PanelScreens.Location = New System.Drawing.Point(-10, 436)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(799, 56)
        Me.PanelScreens.TabIndex = 40
        '
        'LabelSendToPrinter
        '
        Me.LabelSendToPrinter.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelSendToPrinter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSendToPrinter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelSendToPrinter.Location = New System.Drawing.Point(280, 1)
        Me.LabelSendToPrinter.Name = "LabelSendToPrinter"
        Me.LabelSendToPrinter.Size = New System.Drawing.Size(252, 40)
        Me.LabelSendToPrinter.TabIndex = 82
        Me.LabelSendToPrinter.Tag = ""
        Me.LabelSendToPrinter.Text = "Click printer or CRT screen icon to continue"
        Me.LabelSendToPrinter.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LBar3
        '
        Me.LBar3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar3.Location = New System.Drawing.Point(272, 20)
        Me.LBar3.Name = "LBar3"
        Me.LBar3.Size = New System.Drawing.Size(3, 16)
        Me.LBar3.TabIndex = 76
        Me.LBar3.Visible = False
        '
        'LabelEsc
        '
        Me.LabelEsc.BackColor = System.Drawing.Color.Transparent
        Me.LabelEsc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelEsc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEsc.ForeColor = System.Drawing.Color.Black
        Me.LabelEsc.Image = CType(resources.GetObject("LabelEsc.Image"), System.Drawing.Image)
        Me.LabelEsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Location = New System.Drawing.Point(556, 9)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(64, 16)
        Me.LabelEsc.TabIndex = 75
        Me.LabelEsc.Text = "      Escape"
        Me.LabelEsc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(275, 0)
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
        Me.LabelPrintPrefs.Location = New System.Drawing.Point(145, 9)
        Me.LabelPrintPrefs.Name = "LabelPrintPrefs"
        Me.LabelPrintPrefs.Size = New System.Drawing.Size(116, 16)
        Me.LabelPrintPrefs.TabIndex = 56
        Me.LabelPrintPrefs.Text = "       Print Preferences"
        Me.LabelPrintPrefs.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar1
        '
        Me.LBar1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar1.Location = New System.Drawing.Point(127, 0)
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
        Me.LabelF1.Location = New System.Drawing.Point(12, 9)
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
        Me.LabelExportGo.Location = New System.Drawing.Point(12, 32)
        Me.LabelExportGo.Name = "LabelExportGo"
        Me.LabelExportGo.Size = New System.Drawing.Size(136, 18)
        Me.LabelExportGo.TabIndex = 78
        Me.LabelExportGo.Text = "      Continue Export  F4"
        Me.LabelExportGo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelExportGo.Visible = False
        '
        'LabelCRTRecords
        '
        Me.LabelCRTRecords.BackColor = System.Drawing.Color.Transparent
        Me.LabelCRTRecords.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelCRTRecords.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCRTRecords.ForeColor = System.Drawing.Color.Black
        Me.LabelCRTRecords.Image = CType(resources.GetObject("LabelCRTRecords.Image"), System.Drawing.Image)
        Me.LabelCRTRecords.Location = New System.Drawing.Point(776, 1)
        Me.LabelCRTRecords.Name = "LabelCRTRecords"
        Me.LabelCRTRecords.Size = New System.Drawing.Size(18, 16)
        Me.LabelCRTRecords.TabIndex = 79
        Me.LabelCRTRecords.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelRecordsAndTotals
        '
        Me.LabelRecordsAndTotals.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelRecordsAndTotals.Location = New System.Drawing.Point(678, 2)
        Me.LabelRecordsAndTotals.Name = "LabelRecordsAndTotals"
        Me.LabelRecordsAndTotals.Size = New System.Drawing.Size(94, 14)
        Me.LabelRecordsAndTotals.TabIndex = 83
        Me.LabelRecordsAndTotals.Tag = ""
        Me.LabelRecordsAndTotals.Text = "Records && Totals"
        Me.LabelRecordsAndTotals.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelCRTTotals
        '
        Me.LabelCRTTotals.BackColor = System.Drawing.Color.Transparent
        Me.LabelCRTTotals.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelCRTTotals.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCRTTotals.ForeColor = System.Drawing.Color.Black
        Me.LabelCRTTotals.Image = CType(resources.GetObject("LabelCRTTotals.Image"), System.Drawing.Image)
        Me.LabelCRTTotals.Location = New System.Drawing.Point(764, 15)
        Me.LabelCRTTotals.Name = "LabelCRTTotals"
        Me.LabelCRTTotals.Size = New System.Drawing.Size(18, 16)
        Me.LabelCRTTotals.TabIndex = 80
        Me.LabelCRTTotals.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelTotalsOnly
        '
        Me.LabelTotalsOnly.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelTotalsOnly.Location = New System.Drawing.Point(696, 16)
        Me.LabelTotalsOnly.Name = "LabelTotalsOnly"
        Me.LabelTotalsOnly.Size = New System.Drawing.Size(64, 14)
        Me.LabelTotalsOnly.TabIndex = 84
        Me.LabelTotalsOnly.Tag = ""
        Me.LabelTotalsOnly.Text = "Totals Only"
        Me.LabelTotalsOnly.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelPrintTotals
        '
        Me.LabelPrintTotals.BackColor = System.Drawing.Color.Transparent
        Me.LabelPrintTotals.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelPrintTotals.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPrintTotals.ForeColor = System.Drawing.Color.Black
        Me.LabelPrintTotals.Image = CType(resources.GetObject("LabelPrintTotals.Image"), System.Drawing.Image)
        Me.LabelPrintTotals.Location = New System.Drawing.Point(664, 15)
        Me.LabelPrintTotals.Name = "LabelPrintTotals"
        Me.LabelPrintTotals.Size = New System.Drawing.Size(18, 16)
        Me.LabelPrintTotals.TabIndex = 78
        Me.LabelPrintTotals.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelPrintRecords
        '
        Me.LabelPrintRecords.BackColor = System.Drawing.Color.Transparent
        Me.LabelPrintRecords.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelPrintRecords.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPrintRecords.ForeColor = System.Drawing.Color.Black
        Me.LabelPrintRecords.Image = CType(resources.GetObject("LabelPrintRecords.Image"), System.Drawing.Image)
        Me.LabelPrintRecords.Location = New System.Drawing.Point(650, 1)
        Me.LabelPrintRecords.Name = "LabelPrintRecords"
        Me.LabelPrintRecords.Size = New System.Drawing.Size(18, 16)
        Me.LabelPrintRecords.TabIndex = 77
        Me.LabelPrintRecords.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        'CBRP
        '
        Me.CBRP.Location = New System.Drawing.Point(16, 404)
        Me.CBRP.Name = "CBRP"
        Me.CBRP.Size = New System.Drawing.Size(72, 16)
        Me.CBRP.TabIndex = 43
        Me.CBRP.TabStop = False
        Me.CBRP.Text = "CBRP"
        Me.CBRP.Visible = False
        '
        'FormReportGL
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(784, 541)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.CBRP)
        Me.Controls.Add(Me.LblNotes)
        Me.Controls.Add(Me.TboxNotes)
        Me.Controls.Add(Me.PanelScreens)
        Me.Controls.Add(Me.DP1)
        Me.Controls.Add(Me.lblDP1)
        Me.Controls.Add(Me.tboxInvisible)
        Me.Controls.Add(Me.PanelHistory)
        Me.Controls.Add(Me.BtnF7)
        Me.Controls.Add(Me.lblNavigate)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.PanelReportName)
        Me.Controls.Add(Me.PanelValues)
        Me.Controls.Add(Me.PanelAcq)
        Me.Controls.Add(Me.PanelCalc)
        Me.Controls.Add(Me.PanelDisposed)
        Me.Controls.Add(Me.PanelFields)
        Me.Controls.Add(Me.tboxCalcThru)
        Me.Controls.Add(Me.tboxCalcFrom)
        Me.Controls.Add(Me.PanelFuture)
        Me.Controls.Add(Me.LblHistory2)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormReportGL"
        Me.Tag = "Rep"
        Me.Text = "Report Options screen "
        Me.Controls.SetChildIndex(Me.LblHistory2, 0)
        Me.Controls.SetChildIndex(Me.PanelFuture, 0)
        Me.Controls.SetChildIndex(Me.tboxCalcFrom, 0)
        Me.Controls.SetChildIndex(Me.tboxCalcThru, 0)
        Me.Controls.SetChildIndex(Me.PanelFields, 0)
        Me.Controls.SetChildIndex(Me.PanelDisposed, 0)
        Me.Controls.SetChildIndex(Me.PanelCalc, 0)
        Me.Controls.SetChildIndex(Me.PanelAcq, 0)
        Me.Controls.SetChildIndex(Me.PanelValues, 0)
        Me.Controls.SetChildIndex(Me.PanelReportName, 0)
        Me.Controls.SetChildIndex(Me.lblError, 0)
        Me.Controls.SetChildIndex(Me.lblNavigate, 0)
        Me.Controls.SetChildIndex(Me.BtnF7, 0)
        Me.Controls.SetChildIndex(Me.PanelHistory, 0)
        Me.Controls.SetChildIndex(Me.tboxInvisible, 0)
        Me.Controls.SetChildIndex(Me.lblDP1, 0)
        Me.Controls.SetChildIndex(Me.DP1, 0)
        Me.Controls.SetChildIndex(Me.PanelScreens, 0)
        Me.Controls.SetChildIndex(Me.TboxNotes, 0)
        Me.Controls.SetChildIndex(Me.LblNotes, 0)
        Me.Controls.SetChildIndex(Me.CBRP, 0)
        Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
        Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
        Me.PanelProgressBarContainer.ResumeLayout(False)
        Me.qBoxGraph.ResumeLayout(False)
        Me.PanelCalc.ResumeLayout(False)
        Me.PanelAcq.ResumeLayout(False)
        Me.PanelAcq.PerformLayout()
        Me.PanelDisposed.ResumeLayout(False)
        Me.PanelDisposed.PerformLayout()
        Me.PanelFields.ResumeLayout(False)
        Me.PanelFields.PerformLayout()
        Me.PanelValues.ResumeLayout(False)
        Me.PanelValues.PerformLayout()
        Me.PanelReportName.ResumeLayout(False)
        Me.PanelReportName.PerformLayout()
        Me.PanelHistory.ResumeLayout(False)
        Me.PanelFuture.ResumeLayout(False)
        Me.PanelScreens.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
