Partial Public Class FormVALREREL71IssueCostsCalculatorVALREREL574
    Inherits MasterForm

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVALREREL71IssueCostsCalculatorVALREREL574))
        Me.RTB1 = New System.Windows.Forms.RichTextBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader0 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader
        Me.PanelScreens = New System.Windows.Forms.Panel
        Me.LabelF9 = New System.Windows.Forms.Label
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
        Me.RB4 = New System.Windows.Forms.RadioButton
        Me.RB5 = New System.Windows.Forms.RadioButton
        Me.RB3 = New System.Windows.Forms.RadioButton
        Me.RB2 = New System.Windows.Forms.RadioButton
        Me.RB1 = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TBoxOverride = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RB6 = New System.Windows.Forms.RadioButton
        Me.RB7 = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.DP1 = New System.Windows.Forms.DateTimePicker
        Me.DP2 = New System.Windows.Forms.DateTimePicker
        Me.GroupBoxTotals = New System.Windows.Forms.GroupBox
        Me.CBTotalsOnly = New System.Windows.Forms.CheckBox
        Me.CB2 = New System.Windows.Forms.CheckBox
        Me.CB1 = New System.Windows.Forms.CheckBox
        Me.CBFiscalMonth = New System.Windows.Forms.ComboBox
        Me.LabelFiscal = New System.Windows.Forms.Label
        Me.TBoxDesired = New System.Windows.Forms.TextBox
        Me.TBoxDesiredPriceDollars = New System.Windows.Forms.TextBox
        Me.TBoxDesiredPricePercent = New System.Windows.Forms.TextBox
        Me.TBoxDesiredDiscount = New System.Windows.Forms.TextBox
        Me.PanelDesired = New System.Windows.Forms.Panel
        Me.LabelDesired = New System.Windows.Forms.Label
        Me.LabelDDiscount = New System.Windows.Forms.Label
        Me.LabelDPriceP = New System.Windows.Forms.Label
        Me.LabelDPrice = New System.Windows.Forms.Label
        Me.TBoxCallDate = New System.Windows.Forms.TextBox
        Me.LabelCallDate = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.TBoxConvertibleDate = New System.Windows.Forms.TextBox
        Me.LabelConvertibleDate = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.LabelConvertibleRate = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.TBoxConvertibleRate = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.LblNewCallDate = New System.Windows.Forms.Label
        Me.TboxNewCallDate = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.LblNewCallPrice = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.TboxNewCallPrice = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.TBoxAnyDueDate = New System.Windows.Forms.TextBox
        Me.LabelAnyDueDate = New System.Windows.Forms.Label
        Me.LabelAnyDueDate2 = New System.Windows.Forms.Label
        Me.CBPaymentsPerYear = New System.Windows.Forms.ComboBox
        Me.LabelPaymentsPerYear = New System.Windows.Forms.Label
        Me.TBoxPurchasedInterest = New System.Windows.Forms.TextBox
        Me.LabelPurchasedInterest = New System.Windows.Forms.Label
        Me.LabelPurchasedinterest2 = New System.Windows.Forms.Label
        Me.PanelProgressBarContainer.SuspendLayout()
        Me.qBoxGraph.SuspendLayout()
        Me.PanelScreens.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBoxTotals.SuspendLayout()
        Me.PanelDesired.SuspendLayout()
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
        Me.RTB1.Location = New System.Drawing.Point(582, 42)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(210, 306)
        Me.RTB1.TabIndex = 96
        Me.RTB1.TabStop = False
        Me.RTB1.Text = "RTB1 Form VALREREL71 convertible bonds FASB"
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader0, Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13})
        Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.Color.Black
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(0, 0)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(780, 64)
        Me.ListView1.TabIndex = 97
        Me.ListView1.TabStop = False
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader0
        '
        Me.ColumnHeader0.Text = "Column"
        Me.ColumnHeader0.Width = 70
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "(1)"
        Me.ColumnHeader1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader1.Width = 100
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "(2)"
        Me.ColumnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader2.Width = 105
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "(3)"
        Me.ColumnHeader3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader3.Width = 90
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "(4)"
        Me.ColumnHeader4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader4.Width = 105
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "(5)"
        Me.ColumnHeader5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader5.Width = 120
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "(6)"
        Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader6.Width = 90
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "(7)"
        Me.ColumnHeader7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader7.Width = 90
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "I-8"
        Me.ColumnHeader8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader8.Width = 100
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "J-9"
        Me.ColumnHeader9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "K-10"
        Me.ColumnHeader10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "L-11"
        Me.ColumnHeader11.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "M-12"
        Me.ColumnHeader12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "N-13 Running Earned"
        Me.ColumnHeader13.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.Add(Me.LabelF9)
        Me.PanelScreens.Controls.Add(Me.LabelF8)
        Me.PanelScreens.Controls.Add(Me.LabelF6)
        Me.PanelScreens.Controls.Add(Me.LabelF5)
        Me.PanelScreens.Controls.Add(Me.LabelF4)
        Me.PanelScreens.Controls.Add(Me.LabelF2)
        Me.PanelScreens.Controls.Add(Me.LabelF1)
        Me.PanelScreens.Controls.Add(Me.LabelF3)
        Me.PanelScreens.Location = New System.Drawing.Point(0, 472)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(800, 38)
        Me.PanelScreens.TabIndex = 104
        '
        'LabelF9
        '
        Me.LabelF9.BackColor = System.Drawing.Color.Transparent
        Me.LabelF9.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF9.ForeColor = System.Drawing.Color.Black
        Me.LabelF9.Image = CType(resources.GetObject("LabelF9.Image"), System.Drawing.Image)
        Me.LabelF9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF9.Location = New System.Drawing.Point(475, 6)
        Me.LabelF9.Name = "LabelF9"
        Me.LabelF9.Size = New System.Drawing.Size(62, 16)
        Me.LabelF9.TabIndex = 96
        Me.LabelF9.Text = "        Populate Adobe  F9"
        Me.LabelF9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF9.Visible = False
        '
        'LabelF8
        '
        Me.LabelF8.BackColor = System.Drawing.Color.Transparent
        Me.LabelF8.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF8.ForeColor = System.Drawing.Color.Black
        Me.LabelF8.Image = CType(resources.GetObject("LabelF8.Image"), System.Drawing.Image)
        Me.LabelF8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF8.Location = New System.Drawing.Point(356, 9)
        Me.LabelF8.Name = "LabelF8"
        Me.LabelF8.Size = New System.Drawing.Size(84, 16)
        Me.LabelF8.TabIndex = 95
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
        Me.LabelF6.TabIndex = 94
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
        Me.LabelF5.Location = New System.Drawing.Point(532, 10)
        Me.LabelF5.Name = "LabelF5"
        Me.LabelF5.Size = New System.Drawing.Size(108, 18)
        Me.LabelF5.TabIndex = 90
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
        Me.LBAR8.Location = New System.Drawing.Point(384, 400)
        Me.LBAR8.Name = "LBAR8"
        Me.LBAR8.Size = New System.Drawing.Size(3, 37)
        Me.LBAR8.TabIndex = 88
        Me.LBAR8.Visible = False
        '
        'LBar4
        '
        Me.LBar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar4.Location = New System.Drawing.Point(412, 400)
        Me.LBar4.Name = "LBar4"
        Me.LBar4.Size = New System.Drawing.Size(4, 37)
        Me.LBar4.TabIndex = 87
        Me.LBar4.Visible = False
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(432, 392)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 37)
        Me.LBar6.TabIndex = 66
        Me.LBar6.Visible = False
        '
        'LBar3
        '
        Me.LBar3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar3.Location = New System.Drawing.Point(356, 400)
        Me.LBar3.Name = "LBar3"
        Me.LBar3.Size = New System.Drawing.Size(3, 37)
        Me.LBar3.TabIndex = 58
        Me.LBar3.Visible = False
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(332, 404)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 37)
        Me.LBar2.TabIndex = 55
        Me.LBar2.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ListView1)
        Me.Panel1.Location = New System.Drawing.Point(1, 362)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(780, 78)
        Me.Panel1.TabIndex = 106
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'LabelInput
        '
        Me.LabelInput.Location = New System.Drawing.Point(120, 38)
        Me.LabelInput.Name = "LabelInput"
        Me.LabelInput.Size = New System.Drawing.Size(72, 18)
        Me.LabelInput.TabIndex = 107
        Me.LabelInput.Text = "  Input"
        Me.LabelInput.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelCalculated
        '
        Me.LabelCalculated.Location = New System.Drawing.Point(208, 60)
        Me.LabelCalculated.Name = "LabelCalculated"
        Me.LabelCalculated.Size = New System.Drawing.Size(112, 18)
        Me.LabelCalculated.TabIndex = 108
        Me.LabelCalculated.Text = "1,000,000.00"
        Me.LabelCalculated.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelPrincipal
        '
        Me.LabelPrincipal.Location = New System.Drawing.Point(8, 58)
        Me.LabelPrincipal.Name = "LabelPrincipal"
        Me.LabelPrincipal.Size = New System.Drawing.Size(104, 16)
        Me.LabelPrincipal.TabIndex = 43
        Me.LabelPrincipal.Text = "Debt"
        Me.LabelPrincipal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelRate
        '
        Me.LabelRate.Location = New System.Drawing.Point(6, 82)
        Me.LabelRate.Name = "LabelRate"
        Me.LabelRate.Size = New System.Drawing.Size(108, 16)
        Me.LabelRate.TabIndex = 110
        Me.LabelRate.Text = "Interest Rate"
        Me.LabelRate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelExpense
        '
        Me.LabelExpense.Location = New System.Drawing.Point(348, 444)
        Me.LabelExpense.Name = "LabelExpense"
        Me.LabelExpense.Size = New System.Drawing.Size(44, 16)
        Me.LabelExpense.TabIndex = 111
        Me.LabelExpense.Text = "Costs"
        Me.LabelExpense.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelExpense.Visible = False
        '
        'LabelIncome
        '
        Me.LabelIncome.Location = New System.Drawing.Point(2, 154)
        Me.LabelIncome.Name = "LabelIncome"
        Me.LabelIncome.Size = New System.Drawing.Size(112, 16)
        Me.LabelIncome.TabIndex = 112
        Me.LabelIncome.Text = "Maturity TO Date"
        Me.LabelIncome.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPayment
        '
        Me.LabelPayment.Location = New System.Drawing.Point(2, 106)
        Me.LabelPayment.Name = "LabelPayment"
        Me.LabelPayment.Size = New System.Drawing.Size(112, 16)
        Me.LabelPayment.TabIndex = 11
        Me.LabelPayment.Text = "Debt + Costs"
        Me.LabelPayment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelTerm
        '
        Me.LabelTerm.Location = New System.Drawing.Point(-8, 130)
        Me.LabelTerm.Name = "LabelTerm"
        Me.LabelTerm.Size = New System.Drawing.Size(120, 18)
        Me.LabelTerm.TabIndex = 114
        Me.LabelTerm.Text = "Begin Date"
        Me.LabelTerm.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TboxPrincipal
        '
        Me.TboxPrincipal.Location = New System.Drawing.Point(118, 56)
        Me.TboxPrincipal.MaxLength = 18
        Me.TboxPrincipal.Name = "TboxPrincipal"
        Me.TboxPrincipal.Size = New System.Drawing.Size(106, 20)
        Me.TboxPrincipal.TabIndex = 0
        Me.TboxPrincipal.Text = "1,000,000.00"
        '
        'TboxRate
        '
        Me.TboxRate.Location = New System.Drawing.Point(118, 80)
        Me.TboxRate.MaxLength = 8
        Me.TboxRate.Name = "TboxRate"
        Me.TboxRate.Size = New System.Drawing.Size(86, 20)
        Me.TboxRate.TabIndex = 1
        Me.TboxRate.Text = "5"
        '
        'TboxPayment
        '
        Me.TboxPayment.Location = New System.Drawing.Point(118, 104)
        Me.TboxPayment.MaxLength = 18
        Me.TboxPayment.Name = "TboxPayment"
        Me.TboxPayment.Size = New System.Drawing.Size(106, 20)
        Me.TboxPayment.TabIndex = 2
        Me.TboxPayment.Text = "1,000,950.00"
        '
        'TboxTerm
        '
        Me.TboxTerm.Location = New System.Drawing.Point(118, 128)
        Me.TboxTerm.MaxLength = 15
        Me.TboxTerm.Name = "TboxTerm"
        Me.TboxTerm.Size = New System.Drawing.Size(86, 20)
        Me.TboxTerm.TabIndex = 3
        Me.TboxTerm.Text = "1/1/2008"
        '
        'TboxIncome
        '
        Me.TboxIncome.Location = New System.Drawing.Point(118, 152)
        Me.TboxIncome.MaxLength = 15
        Me.TboxIncome.Name = "TboxIncome"
        Me.TboxIncome.Size = New System.Drawing.Size(86, 20)
        Me.TboxIncome.TabIndex = 4
        Me.TboxIncome.Text = "12/31/2008"
        '
        'TboxExpense
        '
        Me.TboxExpense.Location = New System.Drawing.Point(316, 448)
        Me.TboxExpense.MaxLength = 15
        Me.TboxExpense.Name = "TboxExpense"
        Me.TboxExpense.Size = New System.Drawing.Size(24, 20)
        Me.TboxExpense.TabIndex = 6
        Me.TboxExpense.Visible = False
        '
        'TboxPrincipalC
        '
        Me.TboxPrincipalC.Location = New System.Drawing.Point(8, 444)
        Me.TboxPrincipalC.MaxLength = 15
        Me.TboxPrincipalC.Name = "TboxPrincipalC"
        Me.TboxPrincipalC.Size = New System.Drawing.Size(28, 20)
        Me.TboxPrincipalC.TabIndex = 13
        Me.TboxPrincipalC.Visible = False
        '
        'LabelClick
        '
        Me.LabelClick.Location = New System.Drawing.Point(356, 44)
        Me.LabelClick.Name = "LabelClick"
        Me.LabelClick.Size = New System.Drawing.Size(72, 18)
        Me.LabelClick.TabIndex = 122
        Me.LabelClick.Text = "Click to"
        Me.LabelClick.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelClick.Visible = False
        '
        'BtnPrincipal
        '
        Me.BtnPrincipal.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnPrincipal.Location = New System.Drawing.Point(24, 444)
        Me.BtnPrincipal.Name = "BtnPrincipal"
        Me.BtnPrincipal.Size = New System.Drawing.Size(36, 20)
        Me.BtnPrincipal.TabIndex = 7
        Me.BtnPrincipal.TabStop = False
        Me.BtnPrincipal.Text = "Calculate Principal"
        Me.BtnPrincipal.Visible = False
        '
        'BtnRate
        '
        Me.BtnRate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnRate.Location = New System.Drawing.Point(72, 448)
        Me.BtnRate.Name = "BtnRate"
        Me.BtnRate.Size = New System.Drawing.Size(36, 20)
        Me.BtnRate.TabIndex = 8
        Me.BtnRate.TabStop = False
        Me.BtnRate.Text = "Calculate Rate"
        Me.BtnRate.Visible = False
        '
        'BtnPayment
        '
        Me.BtnPayment.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnPayment.Location = New System.Drawing.Point(112, 448)
        Me.BtnPayment.Name = "BtnPayment"
        Me.BtnPayment.Size = New System.Drawing.Size(36, 20)
        Me.BtnPayment.TabIndex = 9
        Me.BtnPayment.TabStop = False
        Me.BtnPayment.Text = "Calculate Payment"
        Me.BtnPayment.Visible = False
        '
        'BtnTerm
        '
        Me.BtnTerm.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnTerm.Location = New System.Drawing.Point(156, 448)
        Me.BtnTerm.Name = "BtnTerm"
        Me.BtnTerm.Size = New System.Drawing.Size(36, 20)
        Me.BtnTerm.TabIndex = 10
        Me.BtnTerm.TabStop = False
        Me.BtnTerm.Text = "Calculate Term"
        Me.BtnTerm.Visible = False
        '
        'TboxRateC
        '
        Me.TboxRateC.Location = New System.Drawing.Point(48, 444)
        Me.TboxRateC.MaxLength = 15
        Me.TboxRateC.Name = "TboxRateC"
        Me.TboxRateC.Size = New System.Drawing.Size(36, 20)
        Me.TboxRateC.TabIndex = 14
        Me.TboxRateC.Visible = False
        '
        'TboxPaymentC
        '
        Me.TboxPaymentC.Location = New System.Drawing.Point(100, 448)
        Me.TboxPaymentC.MaxLength = 15
        Me.TboxPaymentC.Name = "TboxPaymentC"
        Me.TboxPaymentC.Size = New System.Drawing.Size(24, 20)
        Me.TboxPaymentC.TabIndex = 15
        Me.TboxPaymentC.Visible = False
        '
        'TboxTermC
        '
        Me.TboxTermC.Location = New System.Drawing.Point(144, 448)
        Me.TboxTermC.MaxLength = 15
        Me.TboxTermC.Name = "TboxTermC"
        Me.TboxTermC.Size = New System.Drawing.Size(24, 20)
        Me.TboxTermC.TabIndex = 16
        Me.TboxTermC.Visible = False
        '
        'BtnEIR
        '
        Me.BtnEIR.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnEIR.Location = New System.Drawing.Point(360, 452)
        Me.BtnEIR.Name = "BtnEIR"
        Me.BtnEIR.Size = New System.Drawing.Size(36, 20)
        Me.BtnEIR.TabIndex = 11
        Me.BtnEIR.TabStop = False
        Me.BtnEIR.Text = "Calculate Effective Rate"
        Me.BtnEIR.Visible = False
        '
        'TboxEIRC
        '
        Me.TboxEIRC.Location = New System.Drawing.Point(504, 70)
        Me.TboxEIRC.MaxLength = 15
        Me.TboxEIRC.Name = "TboxEIRC"
        Me.TboxEIRC.Size = New System.Drawing.Size(72, 20)
        Me.TboxEIRC.TabIndex = 12
        Me.TboxEIRC.Text = "19.88888"
        '
        'BtnDisplay
        '
        Me.BtnDisplay.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnDisplay.Location = New System.Drawing.Point(432, 44)
        Me.BtnDisplay.Name = "BtnDisplay"
        Me.BtnDisplay.Size = New System.Drawing.Size(144, 20)
        Me.BtnDisplay.TabIndex = 12
        Me.BtnDisplay.TabStop = False
        Me.BtnDisplay.Text = "Update Schedule  F7"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RB4)
        Me.GroupBox1.Controls.Add(Me.RB5)
        Me.GroupBox1.Controls.Add(Me.RB3)
        Me.GroupBox1.Location = New System.Drawing.Point(468, 440)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(120, 28)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Payments Per Year"
        Me.GroupBox1.Visible = False
        '
        'RB4
        '
        Me.RB4.Checked = True
        Me.RB4.Location = New System.Drawing.Point(48, 12)
        Me.RB4.Name = "RB4"
        Me.RB4.Size = New System.Drawing.Size(48, 18)
        Me.RB4.TabIndex = 3
        Me.RB4.TabStop = True
        Me.RB4.Text = "2 semi-annual"
        '
        'RB5
        '
        Me.RB5.Location = New System.Drawing.Point(8, 16)
        Me.RB5.Name = "RB5"
        Me.RB5.Size = New System.Drawing.Size(36, 18)
        Me.RB5.TabIndex = 4
        Me.RB5.Text = "1 annual"
        '
        'RB3
        '
        Me.RB3.Location = New System.Drawing.Point(12, 36)
        Me.RB3.Name = "RB3"
        Me.RB3.Size = New System.Drawing.Size(56, 18)
        Me.RB3.TabIndex = 2
        Me.RB3.Text = "4 quarterly"
        '
        'RB2
        '
        Me.RB2.Location = New System.Drawing.Point(404, 444)
        Me.RB2.Name = "RB2"
        Me.RB2.Size = New System.Drawing.Size(56, 18)
        Me.RB2.TabIndex = 1
        Me.RB2.Text = "12 monthly"
        Me.RB2.Visible = False
        '
        'RB1
        '
        Me.RB1.Location = New System.Drawing.Point(8, 16)
        Me.RB1.Name = "RB1"
        Me.RB1.Size = New System.Drawing.Size(69, 18)
        Me.RB1.TabIndex = 0
        Me.RB1.Text = "360 Day"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(387, 458)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 12)
        Me.Label1.TabIndex = 123
        Me.Label1.Text = "Leave me here"
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(351, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(149, 20)
        Me.Label2.TabIndex = 124
        Me.Label2.Text = "Effective Rate CALCULATED"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TBoxOverride
        '
        Me.TBoxOverride.Location = New System.Drawing.Point(504, 96)
        Me.TBoxOverride.MaxLength = 15
        Me.TBoxOverride.Name = "TBoxOverride"
        Me.TBoxOverride.Size = New System.Drawing.Size(72, 20)
        Me.TBoxOverride.TabIndex = 13
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(588, 444)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 16)
        Me.Label3.TabIndex = 126
        Me.Label3.Text = "Effective Rate DESIRED"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Label3.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(361, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(139, 20)
        Me.Label4.TabIndex = 127
        Me.Label4.Text = "Effective Rate OVERRIDE"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RB6)
        Me.GroupBox2.Controls.Add(Me.RB1)
        Me.GroupBox2.Controls.Add(Me.RB7)
        Me.GroupBox2.Location = New System.Drawing.Point(351, 130)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(225, 44)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Basis"
        '
        'RB6
        '
        Me.RB6.Checked = True
        Me.RB6.Location = New System.Drawing.Point(83, 16)
        Me.RB6.Name = "RB6"
        Me.RB6.Size = New System.Drawing.Size(66, 18)
        Me.RB6.TabIndex = 1
        Me.RB6.TabStop = True
        Me.RB6.Text = "365 Day"
        '
        'RB7
        '
        Me.RB7.Location = New System.Drawing.Point(153, 16)
        Me.RB7.Name = "RB7"
        Me.RB7.Size = New System.Drawing.Size(66, 18)
        Me.RB7.TabIndex = 133
        Me.RB7.Text = "366 Day"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(208, 84)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(116, 16)
        Me.Label5.TabIndex = 129
        Me.Label5.Text = "6.125   0   3.875"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(208, 108)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(156, 16)
        Me.Label6.TabIndex = 130
        Me.Label6.Text = "9,995,000   1,010,000"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DP1
        '
        Me.DP1.Location = New System.Drawing.Point(182, 440)
        Me.DP1.MaxDate = New Date(2199, 12, 31, 0, 0, 0, 0)
        Me.DP1.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.DP1.Name = "DP1"
        Me.DP1.Size = New System.Drawing.Size(76, 20)
        Me.DP1.TabIndex = 131
        Me.DP1.TabStop = False
        Me.DP1.Value = New Date(2008, 2, 18, 0, 0, 0, 0)
        Me.DP1.Visible = False
        '
        'DP2
        '
        Me.DP2.Location = New System.Drawing.Point(256, 448)
        Me.DP2.MaxDate = New Date(2199, 12, 31, 0, 0, 0, 0)
        Me.DP2.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.DP2.Name = "DP2"
        Me.DP2.Size = New System.Drawing.Size(52, 20)
        Me.DP2.TabIndex = 132
        Me.DP2.TabStop = False
        Me.DP2.Visible = False
        '
        'GroupBoxTotals
        '
        Me.GroupBoxTotals.Controls.Add(Me.CBTotalsOnly)
        Me.GroupBoxTotals.Controls.Add(Me.CB2)
        Me.GroupBoxTotals.Controls.Add(Me.CB1)
        Me.GroupBoxTotals.Controls.Add(Me.CBFiscalMonth)
        Me.GroupBoxTotals.Controls.Add(Me.LabelFiscal)
        Me.GroupBoxTotals.Location = New System.Drawing.Point(351, 185)
        Me.GroupBoxTotals.Name = "GroupBoxTotals"
        Me.GroupBoxTotals.Size = New System.Drawing.Size(225, 102)
        Me.GroupBoxTotals.TabIndex = 133
        Me.GroupBoxTotals.TabStop = False
        Me.GroupBoxTotals.Text = "Display Totals"
        '
        'CBTotalsOnly
        '
        Me.CBTotalsOnly.Location = New System.Drawing.Point(8, 43)
        Me.CBTotalsOnly.Name = "CBTotalsOnly"
        Me.CBTotalsOnly.Size = New System.Drawing.Size(175, 20)
        Me.CBTotalsOnly.TabIndex = 18
        Me.CBTotalsOnly.Text = "Totals only (no monthly rows)"
        '
        'CB2
        '
        Me.CB2.Checked = True
        Me.CB2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CB2.Location = New System.Drawing.Point(146, 18)
        Me.CB2.Name = "CB2"
        Me.CB2.Size = New System.Drawing.Size(73, 20)
        Me.CB2.TabIndex = 16
        Me.CB2.Text = "Annual"
        '
        'CB1
        '
        Me.CB1.Location = New System.Drawing.Point(8, 18)
        Me.CB1.Name = "CB1"
        Me.CB1.Size = New System.Drawing.Size(69, 20)
        Me.CB1.TabIndex = 15
        Me.CB1.Text = "Quarterly"
        '
        'CBFiscalMonth
        '
        Me.CBFiscalMonth.Items.AddRange(New Object() {"12", "11", "10", "9", "8", "7", "6", "5", "4", "3", "2", "1"})
        Me.CBFiscalMonth.Location = New System.Drawing.Point(8, 69)
        Me.CBFiscalMonth.Name = "CBFiscalMonth"
        Me.CBFiscalMonth.Size = New System.Drawing.Size(44, 21)
        Me.CBFiscalMonth.TabIndex = 17
        Me.CBFiscalMonth.Text = "12"
        '
        'LabelFiscal
        '
        Me.LabelFiscal.Location = New System.Drawing.Point(57, 67)
        Me.LabelFiscal.Name = "LabelFiscal"
        Me.LabelFiscal.Size = New System.Drawing.Size(140, 20)
        Me.LabelFiscal.TabIndex = 1
        Me.LabelFiscal.Text = "Fiscal year end month"
        Me.LabelFiscal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TBoxDesired
        '
        Me.TBoxDesired.Location = New System.Drawing.Point(752, 448)
        Me.TBoxDesired.MaxLength = 15
        Me.TBoxDesired.Name = "TBoxDesired"
        Me.TBoxDesired.Size = New System.Drawing.Size(24, 20)
        Me.TBoxDesired.TabIndex = 134
        Me.TBoxDesired.Visible = False
        '
        'TBoxDesiredPriceDollars
        '
        Me.TBoxDesiredPriceDollars.Location = New System.Drawing.Point(0, 32)
        Me.TBoxDesiredPriceDollars.MaxLength = 15
        Me.TBoxDesiredPriceDollars.Name = "TBoxDesiredPriceDollars"
        Me.TBoxDesiredPriceDollars.Size = New System.Drawing.Size(84, 20)
        Me.TBoxDesiredPriceDollars.TabIndex = 135
        Me.TBoxDesiredPriceDollars.Text = "180,987,888.22"
        '
        'TBoxDesiredPricePercent
        '
        Me.TBoxDesiredPricePercent.Location = New System.Drawing.Point(88, 32)
        Me.TBoxDesiredPricePercent.MaxLength = 15
        Me.TBoxDesiredPricePercent.Name = "TBoxDesiredPricePercent"
        Me.TBoxDesiredPricePercent.Size = New System.Drawing.Size(56, 20)
        Me.TBoxDesiredPricePercent.TabIndex = 136
        Me.TBoxDesiredPricePercent.Text = "98.54387"
        '
        'TBoxDesiredDiscount
        '
        Me.TBoxDesiredDiscount.Location = New System.Drawing.Point(144, 32)
        Me.TBoxDesiredDiscount.MaxLength = 15
        Me.TBoxDesiredDiscount.Name = "TBoxDesiredDiscount"
        Me.TBoxDesiredDiscount.Size = New System.Drawing.Size(88, 20)
        Me.TBoxDesiredDiscount.TabIndex = 137
        Me.TBoxDesiredDiscount.Text = "10,879,448.22"
        '
        'PanelDesired
        '
        Me.PanelDesired.Controls.Add(Me.LabelDesired)
        Me.PanelDesired.Controls.Add(Me.LabelDDiscount)
        Me.PanelDesired.Controls.Add(Me.LabelDPriceP)
        Me.PanelDesired.Controls.Add(Me.LabelDPrice)
        Me.PanelDesired.Controls.Add(Me.TBoxDesiredPriceDollars)
        Me.PanelDesired.Controls.Add(Me.TBoxDesiredPricePercent)
        Me.PanelDesired.Controls.Add(Me.TBoxDesiredDiscount)
        Me.PanelDesired.Location = New System.Drawing.Point(640, 448)
        Me.PanelDesired.Name = "PanelDesired"
        Me.PanelDesired.Size = New System.Drawing.Size(80, 16)
        Me.PanelDesired.TabIndex = 138
        Me.PanelDesired.Visible = False
        '
        'LabelDesired
        '
        Me.LabelDesired.Location = New System.Drawing.Point(0, 0)
        Me.LabelDesired.Name = "LabelDesired"
        Me.LabelDesired.Size = New System.Drawing.Size(224, 12)
        Me.LabelDesired.TabIndex = 141
        Me.LabelDesired.Text = "Schedule is using DESIRED rate results of"
        Me.LabelDesired.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelDesired.Visible = False
        '
        'LabelDDiscount
        '
        Me.LabelDDiscount.Location = New System.Drawing.Point(146, 20)
        Me.LabelDDiscount.Name = "LabelDDiscount"
        Me.LabelDDiscount.Size = New System.Drawing.Size(64, 12)
        Me.LabelDDiscount.TabIndex = 140
        Me.LabelDDiscount.Text = "Discount"
        Me.LabelDDiscount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelDPriceP
        '
        Me.LabelDPriceP.Location = New System.Drawing.Point(90, 20)
        Me.LabelDPriceP.Name = "LabelDPriceP"
        Me.LabelDPriceP.Size = New System.Drawing.Size(48, 12)
        Me.LabelDPriceP.TabIndex = 139
        Me.LabelDPriceP.Text = "Price%"
        Me.LabelDPriceP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelDPrice
        '
        Me.LabelDPrice.Location = New System.Drawing.Point(4, 20)
        Me.LabelDPrice.Name = "LabelDPrice"
        Me.LabelDPrice.Size = New System.Drawing.Size(64, 12)
        Me.LabelDPrice.TabIndex = 138
        Me.LabelDPrice.Text = "Price$"
        Me.LabelDPrice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TBoxCallDate
        '
        Me.TBoxCallDate.Location = New System.Drawing.Point(118, 272)
        Me.TBoxCallDate.MaxLength = 15
        Me.TBoxCallDate.Name = "TBoxCallDate"
        Me.TBoxCallDate.Size = New System.Drawing.Size(86, 20)
        Me.TBoxCallDate.TabIndex = 9
        '
        'LabelCallDate
        '
        Me.LabelCallDate.Location = New System.Drawing.Point(-4, 276)
        Me.LabelCallDate.Name = "LabelCallDate"
        Me.LabelCallDate.Size = New System.Drawing.Size(120, 18)
        Me.LabelCallDate.TabIndex = 140
        Me.LabelCallDate.Text = "Early Payoff"
        Me.LabelCallDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(208, 276)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(116, 16)
        Me.Label7.TabIndex = 141
        Me.Label7.Text = "blank or m/d/yyyy"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TBoxConvertibleDate
        '
        Me.TBoxConvertibleDate.Location = New System.Drawing.Point(118, 224)
        Me.TBoxConvertibleDate.MaxLength = 15
        Me.TBoxConvertibleDate.Name = "TBoxConvertibleDate"
        Me.TBoxConvertibleDate.Size = New System.Drawing.Size(86, 20)
        Me.TBoxConvertibleDate.TabIndex = 7
        '
        'LabelConvertibleDate
        '
        Me.LabelConvertibleDate.Location = New System.Drawing.Point(0, 228)
        Me.LabelConvertibleDate.Name = "LabelConvertibleDate"
        Me.LabelConvertibleDate.Size = New System.Drawing.Size(116, 16)
        Me.LabelConvertibleDate.TabIndex = 143
        Me.LabelConvertibleDate.Text = "Convertible Date"
        Me.LabelConvertibleDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(208, 228)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(132, 16)
        Me.Label8.TabIndex = 144
        Me.Label8.Text = "blank or m/d/yyyy"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelConvertibleRate
        '
        Me.LabelConvertibleRate.Location = New System.Drawing.Point(4, 252)
        Me.LabelConvertibleRate.Name = "LabelConvertibleRate"
        Me.LabelConvertibleRate.Size = New System.Drawing.Size(130, 16)
        Me.LabelConvertibleRate.TabIndex = 145
        Me.LabelConvertibleRate.Text = "Convertible Rate"
        Me.LabelConvertibleRate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(208, 252)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(132, 18)
        Me.Label9.TabIndex = 146
        Me.Label9.Text = "blank or 4.374   5   6.25"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TBoxConvertibleRate
        '
        Me.TBoxConvertibleRate.Location = New System.Drawing.Point(118, 248)
        Me.TBoxConvertibleRate.MaxLength = 15
        Me.TBoxConvertibleRate.Name = "TBoxConvertibleRate"
        Me.TBoxConvertibleRate.Size = New System.Drawing.Size(86, 20)
        Me.TBoxConvertibleRate.TabIndex = 8
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(208, 132)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(104, 16)
        Me.Label10.TabIndex = 147
        Me.Label10.Text = "m/d/yyyy"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(208, 156)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(104, 16)
        Me.Label11.TabIndex = 148
        Me.Label11.Text = "m/d/yyyy"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblNewCallDate
        '
        Me.LblNewCallDate.Location = New System.Drawing.Point(4, 178)
        Me.LblNewCallDate.Name = "LblNewCallDate"
        Me.LblNewCallDate.Size = New System.Drawing.Size(112, 16)
        Me.LblNewCallDate.TabIndex = 149
        Me.LblNewCallDate.Text = "Call Date"
        Me.LblNewCallDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TboxNewCallDate
        '
        Me.TboxNewCallDate.Location = New System.Drawing.Point(118, 176)
        Me.TboxNewCallDate.MaxLength = 15
        Me.TboxNewCallDate.Name = "TboxNewCallDate"
        Me.TboxNewCallDate.Size = New System.Drawing.Size(86, 20)
        Me.TboxNewCallDate.TabIndex = 5
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(208, 179)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(140, 16)
        Me.Label12.TabIndex = 151
        Me.Label12.Text = "blank or m/d/yyyy"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblNewCallPrice
        '
        Me.LblNewCallPrice.Location = New System.Drawing.Point(4, 204)
        Me.LblNewCallPrice.Name = "LblNewCallPrice"
        Me.LblNewCallPrice.Size = New System.Drawing.Size(112, 16)
        Me.LblNewCallPrice.TabIndex = 152
        Me.LblNewCallPrice.Text = "Call Price (if not Par)"
        Me.LblNewCallPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(208, 204)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(140, 18)
        Me.Label13.TabIndex = 153
        Me.Label13.Text = "blank or 98,640.00   102 "
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TboxNewCallPrice
        '
        Me.TboxNewCallPrice.Location = New System.Drawing.Point(118, 200)
        Me.TboxNewCallPrice.MaxLength = 13
        Me.TboxNewCallPrice.Name = "TboxNewCallPrice"
        Me.TboxNewCallPrice.Size = New System.Drawing.Size(86, 20)
        Me.TboxNewCallPrice.TabIndex = 6
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(208, 38)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(96, 18)
        Me.Label14.TabIndex = 155
        Me.Label14.Text = "  Examples"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TBoxAnyDueDate
        '
        Me.TBoxAnyDueDate.Location = New System.Drawing.Point(118, 298)
        Me.TBoxAnyDueDate.MaxLength = 15
        Me.TBoxAnyDueDate.Name = "TBoxAnyDueDate"
        Me.TBoxAnyDueDate.Size = New System.Drawing.Size(86, 20)
        Me.TBoxAnyDueDate.TabIndex = 10
        '
        'LabelAnyDueDate
        '
        Me.LabelAnyDueDate.Location = New System.Drawing.Point(0, 300)
        Me.LabelAnyDueDate.Name = "LabelAnyDueDate"
        Me.LabelAnyDueDate.Size = New System.Drawing.Size(120, 18)
        Me.LabelAnyDueDate.TabIndex = 157
        Me.LabelAnyDueDate.Text = "Any Interest Due Date"
        Me.LabelAnyDueDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelAnyDueDate2
        '
        Me.LabelAnyDueDate2.Location = New System.Drawing.Point(210, 302)
        Me.LabelAnyDueDate2.Name = "LabelAnyDueDate2"
        Me.LabelAnyDueDate2.Size = New System.Drawing.Size(96, 16)
        Me.LabelAnyDueDate2.TabIndex = 158
        Me.LabelAnyDueDate2.Text = "blank or m/d/yyyy"
        Me.LabelAnyDueDate2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CBPaymentsPerYear
        '
        Me.CBPaymentsPerYear.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "6", "12"})
        Me.CBPaymentsPerYear.Location = New System.Drawing.Point(320, 298)
        Me.CBPaymentsPerYear.MaxDropDownItems = 7
        Me.CBPaymentsPerYear.Name = "CBPaymentsPerYear"
        Me.CBPaymentsPerYear.Size = New System.Drawing.Size(44, 21)
        Me.CBPaymentsPerYear.TabIndex = 159
        Me.CBPaymentsPerYear.Text = "0"
        '
        'LabelPaymentsPerYear
        '
        Me.LabelPaymentsPerYear.Location = New System.Drawing.Point(370, 302)
        Me.LabelPaymentsPerYear.Name = "LabelPaymentsPerYear"
        Me.LabelPaymentsPerYear.Size = New System.Drawing.Size(142, 16)
        Me.LabelPaymentsPerYear.TabIndex = 160
        Me.LabelPaymentsPerYear.Text = "Interest payments per year"
        Me.LabelPaymentsPerYear.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TBoxPurchasedInterest
        '
        Me.TBoxPurchasedInterest.Location = New System.Drawing.Point(118, 324)
        Me.TBoxPurchasedInterest.MaxLength = 15
        Me.TBoxPurchasedInterest.Name = "TBoxPurchasedInterest"
        Me.TBoxPurchasedInterest.Size = New System.Drawing.Size(86, 20)
        Me.TBoxPurchasedInterest.TabIndex = 161
        '
        'LabelPurchasedInterest
        '
        Me.LabelPurchasedInterest.Location = New System.Drawing.Point(-3, 324)
        Me.LabelPurchasedInterest.Name = "LabelPurchasedInterest"
        Me.LabelPurchasedInterest.Size = New System.Drawing.Size(120, 18)
        Me.LabelPurchasedInterest.TabIndex = 162
        Me.LabelPurchasedInterest.Text = "Purchased Interest"
        Me.LabelPurchasedInterest.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPurchasedinterest2
        '
        Me.LabelPurchasedinterest2.Location = New System.Drawing.Point(210, 326)
        Me.LabelPurchasedinterest2.Name = "LabelPurchasedinterest2"
        Me.LabelPurchasedinterest2.Size = New System.Drawing.Size(156, 16)
        Me.LabelPurchasedinterest2.TabIndex = 163
        Me.LabelPurchasedinterest2.Text = "blank or an amount"
        Me.LabelPurchasedinterest2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormVALREREL71IssueCostsCalculatorVALREREL574
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(784, 499)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.LabelPurchasedinterest2)
        Me.Controls.Add(Me.LabelPurchasedInterest)
        Me.Controls.Add(Me.TBoxPurchasedInterest)
        Me.Controls.Add(Me.LabelPaymentsPerYear)
        Me.Controls.Add(Me.CBPaymentsPerYear)
        Me.Controls.Add(Me.LabelAnyDueDate2)
        Me.Controls.Add(Me.LabelAnyDueDate)
        Me.Controls.Add(Me.TBoxAnyDueDate)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.TboxNewCallPrice)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.LblNewCallPrice)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.TboxNewCallDate)
        Me.Controls.Add(Me.LblNewCallDate)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TBoxConvertibleRate)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.LabelConvertibleRate)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.LabelConvertibleDate)
        Me.Controls.Add(Me.TBoxConvertibleDate)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.LabelCallDate)
        Me.Controls.Add(Me.TBoxCallDate)
        Me.Controls.Add(Me.GroupBoxTotals)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TBoxOverride)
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
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.RB2)
        Me.Controls.Add(Me.PanelDesired)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TBoxDesired)
        Me.Controls.Add(Me.DP2)
        Me.Controls.Add(Me.DP1)
        Me.Controls.Add(Me.LBar2)
        Me.Controls.Add(Me.LBar3)
        Me.Controls.Add(Me.LBAR8)
        Me.Controls.Add(Me.LBar4)
        Me.Controls.Add(Me.LBar6)
        Me.Name = "FormVALREREL71IssueCostsCalculatorVALREREL574"
        Me.Tag = "S04"
        Me.Controls.SetChildIndex(Me.LBar6, 0)
        Me.Controls.SetChildIndex(Me.LBar4, 0)
        Me.Controls.SetChildIndex(Me.LBAR8, 0)
        Me.Controls.SetChildIndex(Me.LBar3, 0)
        Me.Controls.SetChildIndex(Me.LBar2, 0)
        Me.Controls.SetChildIndex(Me.DP1, 0)
        Me.Controls.SetChildIndex(Me.DP2, 0)
        Me.Controls.SetChildIndex(Me.TBoxDesired, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.PanelDesired, 0)
        Me.Controls.SetChildIndex(Me.RB2, 0)
        Me.Controls.SetChildIndex(Me.GroupBox2, 0)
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
        Me.Controls.SetChildIndex(Me.TBoxOverride, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.Label5, 0)
        Me.Controls.SetChildIndex(Me.Label6, 0)
        Me.Controls.SetChildIndex(Me.GroupBoxTotals, 0)
        Me.Controls.SetChildIndex(Me.TBoxCallDate, 0)
        Me.Controls.SetChildIndex(Me.LabelCallDate, 0)
        Me.Controls.SetChildIndex(Me.Label7, 0)
        Me.Controls.SetChildIndex(Me.TBoxConvertibleDate, 0)
        Me.Controls.SetChildIndex(Me.LabelConvertibleDate, 0)
        Me.Controls.SetChildIndex(Me.Label8, 0)
        Me.Controls.SetChildIndex(Me.LabelConvertibleRate, 0)
        Me.Controls.SetChildIndex(Me.Label9, 0)
        Me.Controls.SetChildIndex(Me.TBoxConvertibleRate, 0)
        Me.Controls.SetChildIndex(Me.Label10, 0)
        Me.Controls.SetChildIndex(Me.Label11, 0)
        Me.Controls.SetChildIndex(Me.LblNewCallDate, 0)
        Me.Controls.SetChildIndex(Me.TboxNewCallDate, 0)
        Me.Controls.SetChildIndex(Me.Label12, 0)
        Me.Controls.SetChildIndex(Me.LblNewCallPrice, 0)
        Me.Controls.SetChildIndex(Me.Label13, 0)
        Me.Controls.SetChildIndex(Me.TboxNewCallPrice, 0)
        Me.Controls.SetChildIndex(Me.Label14, 0)
        Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
        Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
        Me.Controls.SetChildIndex(Me.TBoxAnyDueDate, 0)
        Me.Controls.SetChildIndex(Me.LabelAnyDueDate, 0)
        Me.Controls.SetChildIndex(Me.LabelAnyDueDate2, 0)
        Me.Controls.SetChildIndex(Me.CBPaymentsPerYear, 0)
        Me.Controls.SetChildIndex(Me.LabelPaymentsPerYear, 0)
        Me.Controls.SetChildIndex(Me.TBoxPurchasedInterest, 0)
        Me.Controls.SetChildIndex(Me.LabelPurchasedInterest, 0)
        Me.Controls.SetChildIndex(Me.LabelPurchasedinterest2, 0)
        Me.PanelProgressBarContainer.ResumeLayout(False)
        Me.qBoxGraph.ResumeLayout(False)
        Me.PanelScreens.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBoxTotals.ResumeLayout(False)
        Me.PanelDesired.ResumeLayout(False)
        Me.PanelDesired.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region


End Class
