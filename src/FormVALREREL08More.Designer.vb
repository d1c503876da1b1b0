Partial Class FormVALREREL08More
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVALREREL08More))
		Me.RTB1 = New System.Windows.Forms.RichTextBox
		Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
		Me.ListView1 = New System.Windows.Forms.ListView
		Me.ColumnHeader0 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
		Me.PanelScreens = New System.Windows.Forms.Panel
		Me.LabelF8 = New System.Windows.Forms.Label
		Me.LabelF6 = New System.Windows.Forms.Label
		Me.LabelF5 = New System.Windows.Forms.Label
		Me.LabelF4 = New System.Windows.Forms.Label
		Me.LabelF2 = New System.Windows.Forms.Label
		Me.LabelF1 = New System.Windows.Forms.Label
		Me.LabelF3 = New System.Windows.Forms.Label
		Me.LBAR8 = New System.Windows.Forms.Label
		Me.LBar4 = New System.Windows.Forms.Label
		Me.LBar6 = New System.Windows.Forms.Label
		Me.LBar3 = New System.Windows.Forms.Label
		Me.LBar2 = New System.Windows.Forms.Label
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.LabelInput = New System.Windows.Forms.Label
		Me.LabelCalculated = New System.Windows.Forms.Label
		Me.LabelPrincipal = New System.Windows.Forms.Label
		Me.LabelRate = New System.Windows.Forms.Label
		Me.LabelExpense = New System.Windows.Forms.Label
		Me.LabelIncome = New System.Windows.Forms.Label
		Me.LabelPayment = New System.Windows.Forms.Label
		Me.LabelTerm = New System.Windows.Forms.Label
		Me.TboxPrincipal = New System.Windows.Forms.TextBox
		Me.TboxRate = New System.Windows.Forms.TextBox
		Me.TboxPayment = New System.Windows.Forms.TextBox
		Me.TboxTerm = New System.Windows.Forms.TextBox
		Me.TboxIncome = New System.Windows.Forms.TextBox
		Me.TboxExpense = New System.Windows.Forms.TextBox
		Me.TboxPrincipalC = New System.Windows.Forms.TextBox
		Me.LabelClick = New System.Windows.Forms.Label
		Me.BtnPrincipal = New System.Windows.Forms.Button
		Me.BtnRate = New System.Windows.Forms.Button
		Me.BtnPayment = New System.Windows.Forms.Button
		Me.BtnTerm = New System.Windows.Forms.Button
		Me.TboxRateC = New System.Windows.Forms.TextBox
		Me.TboxPaymentC = New System.Windows.Forms.TextBox
		Me.TboxTermC = New System.Windows.Forms.TextBox
		Me.BtnEIR = New System.Windows.Forms.Button
		Me.TboxEIRC = New System.Windows.Forms.TextBox
		Me.BtnDisplay = New System.Windows.Forms.Button
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.RB3 = New System.Windows.Forms.RadioButton
		Me.RB2 = New System.Windows.Forms.RadioButton
		Me.RB1 = New System.Windows.Forms.RadioButton
		Me.RB4 = New System.Windows.Forms.RadioButton
		Me.RB5 = New System.Windows.Forms.RadioButton
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.DP1 = New System.Windows.Forms.DateTimePicker
		Me.DP2 = New System.Windows.Forms.DateTimePicker
		Me.GroupBoxTotals = New System.Windows.Forms.GroupBox
		Me.CB1 = New System.Windows.Forms.CheckBox
		Me.CBFiscalMonth = New System.Windows.Forms.ComboBox
		Me.LabelFiscal = New System.Windows.Forms.Label
		Me.PanelProgressBarContainer.SuspendLayout()
		Me.qBoxGraph.SuspendLayout()
		Me.PanelScreens.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.GroupBoxTotals.SuspendLayout()
		Me.SuspendLayout()
		'
		'RTB1
		'
		Me.RTB1.BackColor = System.Drawing.Color.White
		Me.RTB1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.RTB1.ContextMenu = Me.ContextMenu1
		Me.RTB1.Cursor = System.Windows.Forms.Cursors.Default
		Me.RTB1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.RTB1.ForeColor = System.Drawing.Color.Black
		Me.RTB1.Location = New System.Drawing.Point(680, 37)
		Me.RTB1.Name = "RTB1"
		Me.RTB1.ReadOnly = True
		Me.RTB1.Size = New System.Drawing.Size(104, 363)
		Me.RTB1.TabIndex = 96
		Me.RTB1.TabStop = False
		Me.RTB1.Text = "RTB1"
		'
		'ListView1
		'
		Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ListView1.BackColor = System.Drawing.Color.White
		Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader0, Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
		Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ListView1.ForeColor = System.Drawing.Color.Black
		Me.ListView1.FullRowSelect = True
		Me.ListView1.GridLines = True
		Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
		Me.ListView1.Location = New System.Drawing.Point(0, 0)
		Me.ListView1.Name = "ListView1"
		Me.ListView1.Size = New System.Drawing.Size(672, 100)
		Me.ListView1.TabIndex = 97
		Me.ListView1.TabStop = False
		Me.ListView1.UseCompatibleStateImageBehavior = False
		Me.ListView1.View = System.Windows.Forms.View.Details
		'
		'ColumnHeader0
		'
		Me.ColumnHeader0.Text = "Month/Days"
		Me.ColumnHeader0.Width = 100
		'
		'ColumnHeader1
		'
		Me.ColumnHeader1.Text = "ThisMonth"
		Me.ColumnHeader1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ColumnHeader1.Width = 110
		'
		'ColumnHeader2
		'
		Me.ColumnHeader2.Text = "Accumulated"
		Me.ColumnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ColumnHeader2.Width = 120
		'
		'ColumnHeader3
		'
		Me.ColumnHeader3.Text = "Balance"
		Me.ColumnHeader3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ColumnHeader3.Width = 130
		'
		'ColumnHeader4
		'
		Me.ColumnHeader4.Text = ""
		Me.ColumnHeader4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ColumnHeader4.Width = 120
		'
		'PanelScreens
		'
		Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
		Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.PanelScreens.Controls.Add(Me.LabelF8)
		Me.PanelScreens.Controls.Add(Me.LabelF6)
		Me.PanelScreens.Controls.Add(Me.LabelF5)
		Me.PanelScreens.Controls.Add(Me.LabelF4)
		Me.PanelScreens.Controls.Add(Me.LabelF2)
		Me.PanelScreens.Controls.Add(Me.LabelF1)
		Me.PanelScreens.Controls.Add(Me.LabelF3)
		Me.PanelScreens.Location = New System.Drawing.Point(0, 432)
		Me.PanelScreens.Name = "PanelScreens"
		Me.PanelScreens.Size = New System.Drawing.Size(800, 38)
		Me.PanelScreens.TabIndex = 104
		'
		'LabelF8
		'
		Me.LabelF8.BackColor = System.Drawing.Color.Transparent
		Me.LabelF8.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.LabelF8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelF8.ForeColor = System.Drawing.Color.Black
		Me.LabelF8.Image = CType(resources.GetObject("LabelF8.Image"), System.Drawing.Image)
		Me.LabelF8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF8.Location = New System.Drawing.Point(356, 8)
		Me.LabelF8.Name = "LabelF8"
		Me.LabelF8.Size = New System.Drawing.Size(84, 18)
		Me.LabelF8.TabIndex = 93
		Me.LabelF8.Text = "       Populate Excel  F8"
		Me.LabelF8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF8.Visible = False
		'
		'LabelF6
		'
		Me.LabelF6.BackColor = System.Drawing.Color.Transparent
		Me.LabelF6.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.LabelF6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelF6.ForeColor = System.Drawing.Color.Black
		Me.LabelF6.Image = CType(resources.GetObject("LabelF6.Image"), System.Drawing.Image)
		Me.LabelF6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF6.Location = New System.Drawing.Point(416, 10)
		Me.LabelF6.Name = "LabelF6"
		Me.LabelF6.Size = New System.Drawing.Size(88, 18)
		Me.LabelF6.TabIndex = 92
		Me.LabelF6.Text = "       Graph   F6"
		Me.LabelF6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF6.Visible = False
		'
		'LabelF5
		'
		Me.LabelF5.BackColor = System.Drawing.Color.Transparent
		Me.LabelF5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.LabelF5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelF5.ForeColor = System.Drawing.Color.Black
		Me.LabelF5.Image = CType(resources.GetObject("LabelF5.Image"), System.Drawing.Image)
		Me.LabelF5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF5.Location = New System.Drawing.Point(528, 10)
		Me.LabelF5.Name = "LabelF5"
		Me.LabelF5.Size = New System.Drawing.Size(108, 18)
		Me.LabelF5.TabIndex = 91
		Me.LabelF5.Text = "       Save Input  F5"
		Me.LabelF5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF5.Visible = False
		'
		'LabelF4
		'
		Me.LabelF4.BackColor = System.Drawing.Color.Transparent
		Me.LabelF4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.LabelF4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelF4.ForeColor = System.Drawing.Color.Black
		Me.LabelF4.Image = CType(resources.GetObject("LabelF4.Image"), System.Drawing.Image)
		Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF4.Location = New System.Drawing.Point(660, 10)
		Me.LabelF4.Name = "LabelF4"
		Me.LabelF4.Size = New System.Drawing.Size(96, 18)
		Me.LabelF4.TabIndex = 89
		Me.LabelF4.Text = "       Finished  F4"
		Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'LabelF2
		'
		Me.LabelF2.BackColor = System.Drawing.Color.Transparent
		Me.LabelF2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.LabelF2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelF2.ForeColor = System.Drawing.Color.Black
		Me.LabelF2.Image = CType(resources.GetObject("LabelF2.Image"), System.Drawing.Image)
		Me.LabelF2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF2.Location = New System.Drawing.Point(132, 10)
		Me.LabelF2.Name = "LabelF2"
		Me.LabelF2.Size = New System.Drawing.Size(124, 18)
		Me.LabelF2.TabIndex = 56
		Me.LabelF2.Text = "       Print Schedule  F2"
		Me.LabelF2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF2.Visible = False
		'
		'LabelF1
		'
		Me.LabelF1.BackColor = System.Drawing.Color.Transparent
		Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelF1.ForeColor = System.Drawing.Color.Black
		Me.LabelF1.Image = CType(resources.GetObject("LabelF1.Image"), System.Drawing.Image)
		Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF1.Location = New System.Drawing.Point(10, 10)
		Me.LabelF1.Name = "LabelF1"
		Me.LabelF1.Size = New System.Drawing.Size(110, 18)
		Me.LabelF1.TabIndex = 3
		Me.LabelF1.Text = "       Enlarge Help  F1"
		Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'LabelF3
		'
		Me.LabelF3.BackColor = System.Drawing.Color.Transparent
		Me.LabelF3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.LabelF3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelF3.ForeColor = System.Drawing.Color.Black
		Me.LabelF3.Image = CType(resources.GetObject("LabelF3.Image"), System.Drawing.Image)
		Me.LabelF3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF3.Location = New System.Drawing.Point(272, 10)
		Me.LabelF3.Name = "LabelF3"
		Me.LabelF3.Size = New System.Drawing.Size(128, 18)
		Me.LabelF3.TabIndex = 86
		Me.LabelF3.Text = "       Copy Schedule  F3"
		Me.LabelF3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF3.Visible = False
		'
		'LBAR8
		'
		Me.LBAR8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LBAR8.Location = New System.Drawing.Point(88, 356)
		Me.LBAR8.Name = "LBAR8"
		Me.LBAR8.Size = New System.Drawing.Size(3, 37)
		Me.LBAR8.TabIndex = 88
		Me.LBAR8.Visible = False
		'
		'LBar4
		'
		Me.LBar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LBar4.Location = New System.Drawing.Point(120, 348)
		Me.LBar4.Name = "LBar4"
		Me.LBar4.Size = New System.Drawing.Size(3, 37)
		Me.LBar4.TabIndex = 87
		Me.LBar4.Visible = False
		'
		'LBar6
		'
		Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LBar6.Location = New System.Drawing.Point(152, 356)
		Me.LBar6.Name = "LBar6"
		Me.LBar6.Size = New System.Drawing.Size(3, 37)
		Me.LBar6.TabIndex = 66
		Me.LBar6.Visible = False
		'
		'LBar3
		'
		Me.LBar3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LBar3.Location = New System.Drawing.Point(68, 352)
		Me.LBar3.Name = "LBar3"
		Me.LBar3.Size = New System.Drawing.Size(3, 37)
		Me.LBar3.TabIndex = 58
		Me.LBar3.Visible = False
		'
		'LBar2
		'
		Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LBar2.Location = New System.Drawing.Point(24, 356)
		Me.LBar2.Name = "LBar2"
		Me.LBar2.Size = New System.Drawing.Size(3, 37)
		Me.LBar2.TabIndex = 55
		Me.LBar2.Visible = False
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.ListView1)
		Me.Panel1.Location = New System.Drawing.Point(4, 236)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(675, 114)
		Me.Panel1.TabIndex = 106
		'
		'OpenFileDialog1
		'
		Me.OpenFileDialog1.RestoreDirectory = True
		'
		'LabelInput
		'
		Me.LabelInput.Location = New System.Drawing.Point(140, 40)
		Me.LabelInput.Name = "LabelInput"
		Me.LabelInput.Size = New System.Drawing.Size(44, 18)
		Me.LabelInput.TabIndex = 107
		Me.LabelInput.Text = "Input"
		'
		'LabelCalculated
		'
		Me.LabelCalculated.Location = New System.Drawing.Point(588, 408)
		Me.LabelCalculated.Name = "LabelCalculated"
		Me.LabelCalculated.Size = New System.Drawing.Size(84, 16)
		Me.LabelCalculated.TabIndex = 108
		Me.LabelCalculated.Text = "Calculated"
		Me.LabelCalculated.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.LabelCalculated.Visible = False
		'
		'LabelPrincipal
		'
		Me.LabelPrincipal.Location = New System.Drawing.Point(8, 58)
		Me.LabelPrincipal.Name = "LabelPrincipal"
		Me.LabelPrincipal.Size = New System.Drawing.Size(104, 18)
		Me.LabelPrincipal.TabIndex = 43
		Me.LabelPrincipal.Text = "Amount"
		Me.LabelPrincipal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'LabelRate
		'
		Me.LabelRate.Location = New System.Drawing.Point(16, 412)
		Me.LabelRate.Name = "LabelRate"
		Me.LabelRate.Size = New System.Drawing.Size(100, 16)
		Me.LabelRate.TabIndex = 110
		Me.LabelRate.Text = "Rate (ex: 6.12500)"
		Me.LabelRate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.LabelRate.Visible = False
		'
		'LabelExpense
		'
		Me.LabelExpense.Location = New System.Drawing.Point(4, 114)
		Me.LabelExpense.Name = "LabelExpense"
		Me.LabelExpense.Size = New System.Drawing.Size(108, 18)
		Me.LabelExpense.TabIndex = 111
		Me.LabelExpense.Text = "TO date"
		Me.LabelExpense.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'LabelIncome
		'
		Me.LabelIncome.Location = New System.Drawing.Point(12, 88)
		Me.LabelIncome.Name = "LabelIncome"
		Me.LabelIncome.Size = New System.Drawing.Size(100, 18)
		Me.LabelIncome.TabIndex = 112
		Me.LabelIncome.Text = "Begin date"
		Me.LabelIncome.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'LabelPayment
		'
		Me.LabelPayment.Location = New System.Drawing.Point(212, 412)
		Me.LabelPayment.Name = "LabelPayment"
		Me.LabelPayment.Size = New System.Drawing.Size(112, 16)
		Me.LabelPayment.TabIndex = 11
		Me.LabelPayment.Text = "Payment (ex: 607.61)"
		Me.LabelPayment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.LabelPayment.Visible = False
		'
		'LabelTerm
		'
		Me.LabelTerm.Location = New System.Drawing.Point(644, 492)
		Me.LabelTerm.Name = "LabelTerm"
		Me.LabelTerm.Size = New System.Drawing.Size(88, 16)
		Me.LabelTerm.TabIndex = 114
		Me.LabelTerm.Text = "Term (ex: 36)"
		Me.LabelTerm.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.LabelTerm.Visible = False
		'
		'TboxPrincipal
		'
		Me.TboxPrincipal.Location = New System.Drawing.Point(118, 56)
		Me.TboxPrincipal.MaxLength = 15
		Me.TboxPrincipal.Name = "TboxPrincipal"
		Me.TboxPrincipal.Size = New System.Drawing.Size(96, 20)
		Me.TboxPrincipal.TabIndex = 1
		Me.TboxPrincipal.Text = "365.00"
		'
		'TboxRate
		'
		Me.TboxRate.Location = New System.Drawing.Point(120, 408)
		Me.TboxRate.MaxLength = 8
		Me.TboxRate.Name = "TboxRate"
		Me.TboxRate.Size = New System.Drawing.Size(86, 20)
		Me.TboxRate.TabIndex = 2
		Me.TboxRate.Text = "6.125"
		Me.TboxRate.Visible = False
		'
		'TboxPayment
		'
		Me.TboxPayment.Location = New System.Drawing.Point(356, 408)
		Me.TboxPayment.MaxLength = 13
		Me.TboxPayment.Name = "TboxPayment"
		Me.TboxPayment.Size = New System.Drawing.Size(86, 20)
		Me.TboxPayment.TabIndex = 3
		Me.TboxPayment.Text = "12"
		Me.TboxPayment.Visible = False
		'
		'TboxTerm
		'
		Me.TboxTerm.Location = New System.Drawing.Point(580, 484)
		Me.TboxTerm.MaxLength = 4
		Me.TboxTerm.Name = "TboxTerm"
		Me.TboxTerm.Size = New System.Drawing.Size(58, 20)
		Me.TboxTerm.TabIndex = 4
		Me.TboxTerm.Text = "12"
		Me.TboxTerm.Visible = False
		'
		'TboxIncome
		'
		Me.TboxIncome.Location = New System.Drawing.Point(116, 84)
		Me.TboxIncome.MaxLength = 15
		Me.TboxIncome.Name = "TboxIncome"
		Me.TboxIncome.Size = New System.Drawing.Size(96, 20)
		Me.TboxIncome.TabIndex = 5
		Me.TboxIncome.Text = "1/1/2008"
		'
		'TboxExpense
		'
		Me.TboxExpense.Location = New System.Drawing.Point(116, 112)
		Me.TboxExpense.MaxLength = 15
		Me.TboxExpense.Name = "TboxExpense"
		Me.TboxExpense.Size = New System.Drawing.Size(96, 20)
		Me.TboxExpense.TabIndex = 6
		Me.TboxExpense.Text = "12/31/2008"
		'
		'TboxPrincipalC
		'
		Me.TboxPrincipalC.Location = New System.Drawing.Point(484, 404)
		Me.TboxPrincipalC.MaxLength = 15
		Me.TboxPrincipalC.Name = "TboxPrincipalC"
		Me.TboxPrincipalC.Size = New System.Drawing.Size(86, 20)
		Me.TboxPrincipalC.TabIndex = 13
		Me.TboxPrincipalC.Visible = False
		'
		'LabelClick
		'
		Me.LabelClick.Location = New System.Drawing.Point(268, 40)
		Me.LabelClick.Name = "LabelClick"
		Me.LabelClick.Size = New System.Drawing.Size(84, 18)
		Me.LabelClick.TabIndex = 122
		Me.LabelClick.Text = "Click to"
		Me.LabelClick.Visible = False
		'
		'BtnPrincipal
		'
		Me.BtnPrincipal.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.BtnPrincipal.Location = New System.Drawing.Point(8, 472)
		Me.BtnPrincipal.Name = "BtnPrincipal"
		Me.BtnPrincipal.Size = New System.Drawing.Size(144, 20)
		Me.BtnPrincipal.TabIndex = 7
		Me.BtnPrincipal.Text = "Calculate Principal"
		Me.BtnPrincipal.Visible = False
		'
		'BtnRate
		'
		Me.BtnRate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.BtnRate.Location = New System.Drawing.Point(4, 504)
		Me.BtnRate.Name = "BtnRate"
		Me.BtnRate.Size = New System.Drawing.Size(80, 20)
		Me.BtnRate.TabIndex = 8
		Me.BtnRate.Text = "Calculate Rate"
		Me.BtnRate.Visible = False
		'
		'BtnPayment
		'
		Me.BtnPayment.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.BtnPayment.Location = New System.Drawing.Point(156, 476)
		Me.BtnPayment.Name = "BtnPayment"
		Me.BtnPayment.Size = New System.Drawing.Size(72, 20)
		Me.BtnPayment.TabIndex = 9
		Me.BtnPayment.Text = "Calculate Payment"
		Me.BtnPayment.Visible = False
		'
		'BtnTerm
		'
		Me.BtnTerm.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.BtnTerm.Location = New System.Drawing.Point(116, 504)
		Me.BtnTerm.Name = "BtnTerm"
		Me.BtnTerm.Size = New System.Drawing.Size(60, 20)
		Me.BtnTerm.TabIndex = 10
		Me.BtnTerm.Text = "Calculate Term"
		Me.BtnTerm.Visible = False
		'
		'TboxRateC
		'
		Me.TboxRateC.Location = New System.Drawing.Point(528, 484)
		Me.TboxRateC.MaxLength = 15
		Me.TboxRateC.Name = "TboxRateC"
		Me.TboxRateC.Size = New System.Drawing.Size(36, 20)
		Me.TboxRateC.TabIndex = 14
		Me.TboxRateC.Visible = False
		'
		'TboxPaymentC
		'
		Me.TboxPaymentC.Location = New System.Drawing.Point(472, 476)
		Me.TboxPaymentC.MaxLength = 15
		Me.TboxPaymentC.Name = "TboxPaymentC"
		Me.TboxPaymentC.Size = New System.Drawing.Size(28, 20)
		Me.TboxPaymentC.TabIndex = 15
		Me.TboxPaymentC.Visible = False
		'
		'TboxTermC
		'
		Me.TboxTermC.Location = New System.Drawing.Point(260, 484)
		Me.TboxTermC.MaxLength = 15
		Me.TboxTermC.Name = "TboxTermC"
		Me.TboxTermC.Size = New System.Drawing.Size(36, 20)
		Me.TboxTermC.TabIndex = 16
		Me.TboxTermC.Visible = False
		'
		'BtnEIR
		'
		Me.BtnEIR.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.BtnEIR.Location = New System.Drawing.Point(204, 384)
		Me.BtnEIR.Name = "BtnEIR"
		Me.BtnEIR.Size = New System.Drawing.Size(44, 20)
		Me.BtnEIR.TabIndex = 11
		Me.BtnEIR.Text = "Calculate Effective Rate"
		Me.BtnEIR.Visible = False
		'
		'TboxEIRC
		'
		Me.TboxEIRC.Location = New System.Drawing.Point(364, 488)
		Me.TboxEIRC.MaxLength = 15
		Me.TboxEIRC.Name = "TboxEIRC"
		Me.TboxEIRC.Size = New System.Drawing.Size(86, 20)
		Me.TboxEIRC.TabIndex = 17
		Me.TboxEIRC.Visible = False
		'
		'BtnDisplay
		'
		Me.BtnDisplay.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.BtnDisplay.Location = New System.Drawing.Point(268, 56)
		Me.BtnDisplay.Name = "BtnDisplay"
		Me.BtnDisplay.Size = New System.Drawing.Size(144, 20)
		Me.BtnDisplay.TabIndex = 12
		Me.BtnDisplay.Text = "Update Schedule  F7"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.RB3)
		Me.GroupBox1.Controls.Add(Me.RB2)
		Me.GroupBox1.Controls.Add(Me.RB1)
		Me.GroupBox1.Location = New System.Drawing.Point(68, 136)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(232, 48)
		Me.GroupBox1.TabIndex = 18
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Basis"
		'
		'RB3
		'
		Me.RB3.Location = New System.Drawing.Point(156, 20)
		Me.RB3.Name = "RB3"
		Me.RB3.Size = New System.Drawing.Size(64, 20)
		Me.RB3.TabIndex = 2
		Me.RB3.Text = "366"
		'
		'RB2
		'
		Me.RB2.Checked = True
		Me.RB2.Location = New System.Drawing.Point(82, 20)
		Me.RB2.Name = "RB2"
		Me.RB2.Size = New System.Drawing.Size(60, 20)
		Me.RB2.TabIndex = 1
		Me.RB2.TabStop = True
		Me.RB2.Text = "365"
		'
		'RB1
		'
		Me.RB1.Location = New System.Drawing.Point(4, 20)
		Me.RB1.Name = "RB1"
		Me.RB1.Size = New System.Drawing.Size(64, 20)
		Me.RB1.TabIndex = 0
		Me.RB1.Text = "360"
		'
		'RB4
		'
		Me.RB4.Location = New System.Drawing.Point(268, 376)
		Me.RB4.Name = "RB4"
		Me.RB4.Size = New System.Drawing.Size(94, 24)
		Me.RB4.TabIndex = 3
		Me.RB4.Text = "2 semi-annual"
		Me.RB4.Visible = False
		'
		'RB5
		'
		Me.RB5.Location = New System.Drawing.Point(380, 376)
		Me.RB5.Name = "RB5"
		Me.RB5.Size = New System.Drawing.Size(76, 24)
		Me.RB5.TabIndex = 4
		Me.RB5.Text = "1 annual"
		Me.RB5.Visible = False
		'
		'Label1
		'
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(4, 496)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(104, 12)
		Me.Label1.TabIndex = 123
		Me.Label1.Text = "Schedule"
		Me.Label1.Visible = False
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(692, 412)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(84, 16)
		Me.Label2.TabIndex = 124
		Me.Label2.Text = "Effective Rate"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Label2.Visible = False
		'
		'DP1
		'
		Me.DP1.Location = New System.Drawing.Point(216, 84)
		Me.DP1.MaxDate = New Date(2199, 12, 31, 0, 0, 0, 0)
		Me.DP1.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
		Me.DP1.Name = "DP1"
		Me.DP1.Size = New System.Drawing.Size(256, 20)
		Me.DP1.TabIndex = 125
		'
		'DP2
		'
		Me.DP2.Location = New System.Drawing.Point(216, 112)
		Me.DP2.MaxDate = New Date(2199, 12, 31, 0, 0, 0, 0)
		Me.DP2.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
		Me.DP2.Name = "DP2"
		Me.DP2.Size = New System.Drawing.Size(256, 20)
		Me.DP2.TabIndex = 126
		'
		'GroupBoxTotals
		'
		Me.GroupBoxTotals.Controls.Add(Me.CB1)
		Me.GroupBoxTotals.Controls.Add(Me.CBFiscalMonth)
		Me.GroupBoxTotals.Controls.Add(Me.LabelFiscal)
		Me.GroupBoxTotals.Location = New System.Drawing.Point(68, 186)
		Me.GroupBoxTotals.Name = "GroupBoxTotals"
		Me.GroupBoxTotals.Size = New System.Drawing.Size(408, 48)
		Me.GroupBoxTotals.TabIndex = 133
		Me.GroupBoxTotals.TabStop = False
		Me.GroupBoxTotals.Text = "Totals"
		'
		'CB1
		'
		Me.CB1.Checked = True
		Me.CB1.CheckState = System.Windows.Forms.CheckState.Checked
		Me.CB1.Location = New System.Drawing.Point(8, 20)
		Me.CB1.Name = "CB1"
		Me.CB1.Size = New System.Drawing.Size(228, 20)
		Me.CB1.TabIndex = 133
		Me.CB1.Text = "Display quarterly, annual totals"
		'
		'CBFiscalMonth
		'
		Me.CBFiscalMonth.Items.AddRange(New Object() {"12", "11", "10", "9", "8", "7", "6", "5", "4", "3", "2", "1"})
		Me.CBFiscalMonth.Location = New System.Drawing.Point(248, 18)
		Me.CBFiscalMonth.Name = "CBFiscalMonth"
		Me.CBFiscalMonth.Size = New System.Drawing.Size(44, 21)
		Me.CBFiscalMonth.TabIndex = 0
		Me.CBFiscalMonth.Text = "12"
		'
		'LabelFiscal
		'
		Me.LabelFiscal.Location = New System.Drawing.Point(296, 18)
		Me.LabelFiscal.Name = "LabelFiscal"
		Me.LabelFiscal.Size = New System.Drawing.Size(102, 20)
		Me.LabelFiscal.TabIndex = 1
		Me.LabelFiscal.Text = "Fiscal ending"
		Me.LabelFiscal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'FormVALREREL08More
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(784, 520)
		Me.ContextMenu = Me.ContextMenu1
		Me.Controls.Add(Me.GroupBoxTotals)
		Me.Controls.Add(Me.DP2)
		Me.Controls.Add(Me.DP1)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.BtnDisplay)
		Me.Controls.Add(Me.TboxEIRC)
		Me.Controls.Add(Me.BtnEIR)
		Me.Controls.Add(Me.TboxTermC)
		Me.Controls.Add(Me.TboxPaymentC)
		Me.Controls.Add(Me.TboxRateC)
		Me.Controls.Add(Me.BtnTerm)
		Me.Controls.Add(Me.BtnPayment)
		Me.Controls.Add(Me.BtnRate)
		Me.Controls.Add(Me.BtnPrincipal)
		Me.Controls.Add(Me.LabelClick)
		Me.Controls.Add(Me.TboxPrincipalC)
		Me.Controls.Add(Me.TboxExpense)
		Me.Controls.Add(Me.TboxIncome)
		Me.Controls.Add(Me.TboxTerm)
		Me.Controls.Add(Me.TboxPayment)
		Me.Controls.Add(Me.TboxRate)
		Me.Controls.Add(Me.TboxPrincipal)
		Me.Controls.Add(Me.LabelTerm)
		Me.Controls.Add(Me.LabelPayment)
		Me.Controls.Add(Me.LabelIncome)
		Me.Controls.Add(Me.LabelExpense)
		Me.Controls.Add(Me.LabelRate)
		Me.Controls.Add(Me.LabelPrincipal)
		Me.Controls.Add(Me.LabelCalculated)
		Me.Controls.Add(Me.LabelInput)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.PanelScreens)
		Me.Controls.Add(Me.RTB1)
		Me.Controls.Add(Me.RB5)
		Me.Controls.Add(Me.RB4)
		Me.Controls.Add(Me.LBar2)
		Me.Controls.Add(Me.LBar3)
		Me.Controls.Add(Me.LBAR8)
		Me.Controls.Add(Me.LBar4)
		Me.Controls.Add(Me.LBar6)
		Me.Name = "FormVALREREL08More"
		Me.Tag = "S04"
		Me.Controls.SetChildIndex(Me.LBar6, 0)
		Me.Controls.SetChildIndex(Me.LBar4, 0)
		Me.Controls.SetChildIndex(Me.LBAR8, 0)
		Me.Controls.SetChildIndex(Me.LBar3, 0)
		Me.Controls.SetChildIndex(Me.LBar2, 0)
		Me.Controls.SetChildIndex(Me.RB4, 0)
		Me.Controls.SetChildIndex(Me.RB5, 0)
		Me.Controls.SetChildIndex(Me.RTB1, 0)
		Me.Controls.SetChildIndex(Me.PanelScreens, 0)
		Me.Controls.SetChildIndex(Me.Panel1, 0)
		Me.Controls.SetChildIndex(Me.LabelInput, 0)
		Me.Controls.SetChildIndex(Me.LabelCalculated, 0)
		Me.Controls.SetChildIndex(Me.LabelPrincipal, 0)
		Me.Controls.SetChildIndex(Me.LabelRate, 0)
		Me.Controls.SetChildIndex(Me.LabelExpense, 0)
		Me.Controls.SetChildIndex(Me.LabelIncome, 0)
		Me.Controls.SetChildIndex(Me.LabelPayment, 0)
		Me.Controls.SetChildIndex(Me.LabelTerm, 0)
		Me.Controls.SetChildIndex(Me.TboxPrincipal, 0)
		Me.Controls.SetChildIndex(Me.TboxRate, 0)
		Me.Controls.SetChildIndex(Me.TboxPayment, 0)
		Me.Controls.SetChildIndex(Me.TboxTerm, 0)
		Me.Controls.SetChildIndex(Me.TboxIncome, 0)
		Me.Controls.SetChildIndex(Me.TboxExpense, 0)
		Me.Controls.SetChildIndex(Me.TboxPrincipalC, 0)
		Me.Controls.SetChildIndex(Me.LabelClick, 0)
		Me.Controls.SetChildIndex(Me.BtnPrincipal, 0)
		Me.Controls.SetChildIndex(Me.BtnRate, 0)
		Me.Controls.SetChildIndex(Me.BtnPayment, 0)
		Me.Controls.SetChildIndex(Me.BtnTerm, 0)
		Me.Controls.SetChildIndex(Me.TboxRateC, 0)
		Me.Controls.SetChildIndex(Me.TboxPaymentC, 0)
		Me.Controls.SetChildIndex(Me.TboxTermC, 0)
		Me.Controls.SetChildIndex(Me.BtnEIR, 0)
		Me.Controls.SetChildIndex(Me.TboxEIRC, 0)
		Me.Controls.SetChildIndex(Me.BtnDisplay, 0)
		Me.Controls.SetChildIndex(Me.GroupBox1, 0)
		Me.Controls.SetChildIndex(Me.Label1, 0)
		Me.Controls.SetChildIndex(Me.Label2, 0)
		Me.Controls.SetChildIndex(Me.DP1, 0)
		Me.Controls.SetChildIndex(Me.DP2, 0)
		Me.Controls.SetChildIndex(Me.GroupBoxTotals, 0)
		Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
		Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
		Me.PanelProgressBarContainer.ResumeLayout(False)
		Me.qBoxGraph.ResumeLayout(False)
		Me.PanelScreens.ResumeLayout(False)
		Me.Panel1.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBoxTotals.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region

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
	Friend WithEvents ColumnHeader0 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
	Friend WithEvents BtnDisplay As System.Windows.Forms.Button
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents RB1 As System.Windows.Forms.RadioButton
	Friend WithEvents RB2 As System.Windows.Forms.RadioButton
	Friend WithEvents RB3 As System.Windows.Forms.RadioButton
	Friend WithEvents RB5 As System.Windows.Forms.RadioButton
	Friend WithEvents RB4 As System.Windows.Forms.RadioButton
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents LabelF4 As System.Windows.Forms.Label
	Friend WithEvents LabelF5 As System.Windows.Forms.Label
	Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
	Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker
	Friend WithEvents LabelF6 As System.Windows.Forms.Label
	Friend WithEvents GroupBoxTotals As System.Windows.Forms.GroupBox
	Friend WithEvents CB1 As System.Windows.Forms.CheckBox
	Friend WithEvents CBFiscalMonth As System.Windows.Forms.ComboBox
	Friend WithEvents LabelF8 As System.Windows.Forms.Label
	Friend WithEvents LabelFiscal As System.Windows.Forms.Label
End Class
