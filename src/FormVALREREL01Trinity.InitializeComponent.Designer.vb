Partial Class FormVALREREL01Trinity
    Inherits MasterForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVALREREL01Trinity))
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
        Me.LabelTermBalloon = New System.Windows.Forms.Label
        Me.TBoxTermBalloon = New System.Windows.Forms.TextBox
        Me.TBoxRepriceAt = New System.Windows.Forms.TextBox
        Me.LabelRepriceAt = New System.Windows.Forms.Label
        Me.TBoxRepriceBy = New System.Windows.Forms.TextBox
        Me.LabelRepriceBy = New System.Windows.Forms.Label
        Me.TBoxConstantPrincipal = New System.Windows.Forms.TextBox
        Me.LabelConstantPrincipal = New System.Windows.Forms.Label
        Me.PanelProgressBarContainer.SuspendLayout()
        Me.qBoxGraph.SuspendLayout()
        Me.PanelScreens.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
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
        Me.RTB1.Location = New System.Drawing.Point(564, 37)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(220, 299)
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
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader0, Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8})
        Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.Color.Black
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(0, 0)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(780, 70)
        Me.ListView1.TabIndex = 97
        Me.ListView1.TabStop = False
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader0
        '
        Me.ColumnHeader0.Text = "Column"
        Me.ColumnHeader0.Width = 180
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "(1)"
        Me.ColumnHeader1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader1.Width = 80
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "(2)"
        Me.ColumnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader2.Width = 115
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
        Me.ColumnHeader4.Width = 120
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
        Me.ColumnHeader6.Width = 130
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "(7)"
        Me.ColumnHeader7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader7.Width = 90
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = ""
        Me.ColumnHeader8.Width = 2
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
        Me.PanelScreens.Location = New System.Drawing.Point(0, 452)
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
        Me.LabelF9.Location = New System.Drawing.Point(460, 0)
        Me.LabelF9.Name = "LabelF9"
        Me.LabelF9.Size = New System.Drawing.Size(62, 16)
        Me.LabelF9.TabIndex = 97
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
        Me.LabelF8.Location = New System.Drawing.Point(352, 0)
        Me.LabelF8.Name = "LabelF8"
        Me.LabelF8.Size = New System.Drawing.Size(84, 16)
        Me.LabelF8.TabIndex = 94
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
        Me.LabelF6.Size = New System.Drawing.Size(88, 16)
        Me.LabelF6.TabIndex = 93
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
        Me.LabelF5.Location = New System.Drawing.Point(528, 9)
        Me.LabelF5.Name = "LabelF5"
        Me.LabelF5.Size = New System.Drawing.Size(108, 16)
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
        Me.LabelF4.Size = New System.Drawing.Size(104, 16)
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
        Me.LabelF2.Size = New System.Drawing.Size(124, 16)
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
        Me.LabelF1.Size = New System.Drawing.Size(110, 16)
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
        Me.LabelF3.Size = New System.Drawing.Size(128, 16)
        Me.LabelF3.TabIndex = 86
        Me.LabelF3.Text = "       Copy Schedule  F3"
        Me.LabelF3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF3.Visible = False
        '
        'LBAR8
        '
        Me.LBAR8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBAR8.Location = New System.Drawing.Point(400, 496)
        Me.LBAR8.Name = "LBAR8"
        Me.LBAR8.Size = New System.Drawing.Size(3, 37)
        Me.LBAR8.TabIndex = 88
        Me.LBAR8.Visible = False
        '
        'LBar4
        '
        Me.LBar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar4.Location = New System.Drawing.Point(408, 496)
        Me.LBar4.Name = "LBar4"
        Me.LBar4.Size = New System.Drawing.Size(3, 37)
        Me.LBar4.TabIndex = 87
        Me.LBar4.Visible = False
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(424, 500)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 24)
        Me.LBar6.TabIndex = 66
        Me.LBar6.Visible = False
        '
        'LBar3
        '
        Me.LBar3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar3.Location = New System.Drawing.Point(376, 496)
        Me.LBar3.Name = "LBar3"
        Me.LBar3.Size = New System.Drawing.Size(3, 37)
        Me.LBar3.TabIndex = 58
        Me.LBar3.Visible = False
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(360, 492)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 37)
        Me.LBar2.TabIndex = 55
        Me.LBar2.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ListView1)
        Me.Panel1.Location = New System.Drawing.Point(5, 340)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(780, 84)
        Me.Panel1.TabIndex = 106
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'LabelInput
        '
        Me.LabelInput.Location = New System.Drawing.Point(168, 40)
        Me.LabelInput.Name = "LabelInput"
        Me.LabelInput.Size = New System.Drawing.Size(72, 16)
        Me.LabelInput.TabIndex = 107
        Me.LabelInput.Text = "Input"
        Me.LabelInput.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelCalculated
        '
        Me.LabelCalculated.Location = New System.Drawing.Point(448, 40)
        Me.LabelCalculated.Name = "LabelCalculated"
        Me.LabelCalculated.Size = New System.Drawing.Size(108, 16)
        Me.LabelCalculated.TabIndex = 108
        Me.LabelCalculated.Text = "Calculated"
        Me.LabelCalculated.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPrincipal
        '
        Me.LabelPrincipal.Location = New System.Drawing.Point(2, 58)
        Me.LabelPrincipal.Name = "LabelPrincipal"
        Me.LabelPrincipal.Size = New System.Drawing.Size(154, 18)
        Me.LabelPrincipal.TabIndex = 43
        Me.LabelPrincipal.Text = "Principal"
        Me.LabelPrincipal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelRate
        '
        Me.LabelRate.Location = New System.Drawing.Point(2, 82)
        Me.LabelRate.Name = "LabelRate"
        Me.LabelRate.Size = New System.Drawing.Size(154, 18)
        Me.LabelRate.TabIndex = 110
        Me.LabelRate.Text = "Rate (ex: 6.12500)"
        Me.LabelRate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelExpense
        '
        Me.LabelExpense.Location = New System.Drawing.Point(2, 178)
        Me.LabelExpense.Name = "LabelExpense"
        Me.LabelExpense.Size = New System.Drawing.Size(154, 18)
        Me.LabelExpense.TabIndex = 111
        Me.LabelExpense.Text = "Costs (ex: 425.13)"
        Me.LabelExpense.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelIncome
        '
        Me.LabelIncome.Location = New System.Drawing.Point(2, 154)
        Me.LabelIncome.Name = "LabelIncome"
        Me.LabelIncome.Size = New System.Drawing.Size(154, 18)
        Me.LabelIncome.TabIndex = 112
        Me.LabelIncome.Text = "Income (ex: 944.78)"
        Me.LabelIncome.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPayment
        '
        Me.LabelPayment.Location = New System.Drawing.Point(2, 106)
        Me.LabelPayment.Name = "LabelPayment"
        Me.LabelPayment.Size = New System.Drawing.Size(154, 18)
        Me.LabelPayment.TabIndex = 11
        Me.LabelPayment.Text = "Payment (ex: 607.61)"
        Me.LabelPayment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelTerm
        '
        Me.LabelTerm.Location = New System.Drawing.Point(2, 130)
        Me.LabelTerm.Name = "LabelTerm"
        Me.LabelTerm.Size = New System.Drawing.Size(154, 18)
        Me.LabelTerm.TabIndex = 114
        Me.LabelTerm.Text = "Term months (ex: 360)"
        Me.LabelTerm.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TboxPrincipal
        '
        Me.TboxPrincipal.Location = New System.Drawing.Point(160, 56)
        Me.TboxPrincipal.MaxLength = 15
        Me.TboxPrincipal.Name = "TboxPrincipal"
        Me.TboxPrincipal.Size = New System.Drawing.Size(96, 20)
        Me.TboxPrincipal.TabIndex = 1
        Me.TboxPrincipal.Text = "165,000.00"
        '
        'TboxRate
        '
        Me.TboxRate.Location = New System.Drawing.Point(160, 80)
        Me.TboxRate.MaxLength = 8
        Me.TboxRate.Name = "TboxRate"
        Me.TboxRate.Size = New System.Drawing.Size(96, 20)
        Me.TboxRate.TabIndex = 2
        Me.TboxRate.Text = "6.125"
        '
        'TboxPayment
        '
        Me.TboxPayment.Location = New System.Drawing.Point(160, 104)
        Me.TboxPayment.MaxLength = 13
        Me.TboxPayment.Name = "TboxPayment"
        Me.TboxPayment.Size = New System.Drawing.Size(96, 20)
        Me.TboxPayment.TabIndex = 3
        Me.TboxPayment.Text = "1,002.56"
        '
        'TboxTerm
        '
        Me.TboxTerm.Location = New System.Drawing.Point(160, 128)
        Me.TboxTerm.MaxLength = 10
        Me.TboxTerm.Name = "TboxTerm"
        Me.TboxTerm.Size = New System.Drawing.Size(96, 20)
        Me.TboxTerm.TabIndex = 4
        Me.TboxTerm.Text = "360"
        '
        'TboxIncome
        '
        Me.TboxIncome.Location = New System.Drawing.Point(160, 152)
        Me.TboxIncome.MaxLength = 15
        Me.TboxIncome.Name = "TboxIncome"
        Me.TboxIncome.Size = New System.Drawing.Size(96, 20)
        Me.TboxIncome.TabIndex = 5
        '
        'TboxExpense
        '
        Me.TboxExpense.Location = New System.Drawing.Point(160, 176)
        Me.TboxExpense.MaxLength = 15
        Me.TboxExpense.Name = "TboxExpense"
        Me.TboxExpense.Size = New System.Drawing.Size(96, 20)
        Me.TboxExpense.TabIndex = 6
        Me.TboxExpense.Text = "500.00"
        '
        'TboxPrincipalC
        '
        Me.TboxPrincipalC.Location = New System.Drawing.Point(472, 56)
        Me.TboxPrincipalC.MaxLength = 15
        Me.TboxPrincipalC.Name = "TboxPrincipalC"
        Me.TboxPrincipalC.Size = New System.Drawing.Size(86, 20)
        Me.TboxPrincipalC.TabIndex = 8
        Me.TboxPrincipalC.TabStop = False
        '
        'LabelClick
        '
        Me.LabelClick.Location = New System.Drawing.Point(268, 40)
        Me.LabelClick.Name = "LabelClick"
        Me.LabelClick.Size = New System.Drawing.Size(170, 16)
        Me.LabelClick.TabIndex = 122
        Me.LabelClick.Text = "Enter 3 of 4 known, click to"
        '
        'BtnPrincipal
        '
        Me.BtnPrincipal.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnPrincipal.Location = New System.Drawing.Point(268, 56)
        Me.BtnPrincipal.Name = "BtnPrincipal"
        Me.BtnPrincipal.Size = New System.Drawing.Size(140, 20)
        Me.BtnPrincipal.TabIndex = 7
        Me.BtnPrincipal.TabStop = False
        Me.BtnPrincipal.Text = "Calculate Principal"
        '
        'BtnRate
        '
        Me.BtnRate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnRate.Location = New System.Drawing.Point(268, 80)
        Me.BtnRate.Name = "BtnRate"
        Me.BtnRate.Size = New System.Drawing.Size(140, 20)
        Me.BtnRate.TabIndex = 8
        Me.BtnRate.TabStop = False
        Me.BtnRate.Text = "Calculate Rate"
        '
        'BtnPayment
        '
        Me.BtnPayment.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnPayment.Location = New System.Drawing.Point(268, 104)
        Me.BtnPayment.Name = "BtnPayment"
        Me.BtnPayment.Size = New System.Drawing.Size(140, 20)
        Me.BtnPayment.TabIndex = 9
        Me.BtnPayment.TabStop = False
        Me.BtnPayment.Text = "Calculate Payment"
        '
        'BtnTerm
        '
        Me.BtnTerm.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnTerm.Location = New System.Drawing.Point(268, 128)
        Me.BtnTerm.Name = "BtnTerm"
        Me.BtnTerm.Size = New System.Drawing.Size(140, 20)
        Me.BtnTerm.TabIndex = 10
        Me.BtnTerm.TabStop = False
        Me.BtnTerm.Text = "Calculate Term"
        '
        'TboxRateC
        '
        Me.TboxRateC.Location = New System.Drawing.Point(472, 80)
        Me.TboxRateC.MaxLength = 15
        Me.TboxRateC.Name = "TboxRateC"
        Me.TboxRateC.Size = New System.Drawing.Size(86, 20)
        Me.TboxRateC.TabIndex = 9
        Me.TboxRateC.TabStop = False
        '
        'TboxPaymentC
        '
        Me.TboxPaymentC.Location = New System.Drawing.Point(472, 104)
        Me.TboxPaymentC.MaxLength = 15
        Me.TboxPaymentC.Name = "TboxPaymentC"
        Me.TboxPaymentC.Size = New System.Drawing.Size(86, 20)
        Me.TboxPaymentC.TabIndex = 10
        Me.TboxPaymentC.TabStop = False
        '
        'TboxTermC
        '
        Me.TboxTermC.Location = New System.Drawing.Point(472, 128)
        Me.TboxTermC.MaxLength = 15
        Me.TboxTermC.Name = "TboxTermC"
        Me.TboxTermC.Size = New System.Drawing.Size(86, 20)
        Me.TboxTermC.TabIndex = 11
        Me.TboxTermC.TabStop = False
        '
        'BtnEIR
        '
        Me.BtnEIR.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnEIR.Location = New System.Drawing.Point(252, 428)
        Me.BtnEIR.Name = "BtnEIR"
        Me.BtnEIR.Size = New System.Drawing.Size(144, 20)
        Me.BtnEIR.TabIndex = 11
        Me.BtnEIR.TabStop = False
        Me.BtnEIR.Text = "Calculate Effective Rate"
        Me.BtnEIR.Visible = False
        '
        'TboxEIRC
        '
        Me.TboxEIRC.Location = New System.Drawing.Point(472, 196)
        Me.TboxEIRC.MaxLength = 15
        Me.TboxEIRC.Name = "TboxEIRC"
        Me.TboxEIRC.Size = New System.Drawing.Size(86, 20)
        Me.TboxEIRC.TabIndex = 12
        Me.TboxEIRC.TabStop = False
        '
        'BtnDisplay
        '
        Me.BtnDisplay.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnDisplay.Location = New System.Drawing.Point(268, 154)
        Me.BtnDisplay.Name = "BtnDisplay"
        Me.BtnDisplay.Size = New System.Drawing.Size(140, 48)
        Me.BtnDisplay.TabIndex = 12
        Me.BtnDisplay.TabStop = False
        Me.BtnDisplay.Text = "Update Schedule  F7"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RB4)
        Me.GroupBox1.Controls.Add(Me.RB5)
        Me.GroupBox1.Controls.Add(Me.RB3)
        Me.GroupBox1.Controls.Add(Me.RB2)
        Me.GroupBox1.Controls.Add(Me.RB1)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 284)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(560, 52)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Payments Per Year"
        '
        'RB4
        '
        Me.RB4.Location = New System.Drawing.Point(340, 20)
        Me.RB4.Name = "RB4"
        Me.RB4.Size = New System.Drawing.Size(116, 18)
        Me.RB4.TabIndex = 4
        Me.RB4.Text = "2 semi-annual"
        '
        'RB5
        '
        Me.RB5.Location = New System.Drawing.Point(472, 20)
        Me.RB5.Name = "RB5"
        Me.RB5.Size = New System.Drawing.Size(80, 18)
        Me.RB5.TabIndex = 5
        Me.RB5.Text = "1 annual"
        '
        'RB3
        '
        Me.RB3.Location = New System.Drawing.Point(220, 20)
        Me.RB3.Name = "RB3"
        Me.RB3.Size = New System.Drawing.Size(108, 18)
        Me.RB3.TabIndex = 3
        Me.RB3.Text = "4 quarterly"
        '
        'RB2
        '
        Me.RB2.Checked = True
        Me.RB2.Location = New System.Drawing.Point(4, 20)
        Me.RB2.Name = "RB2"
        Me.RB2.Size = New System.Drawing.Size(96, 18)
        Me.RB2.TabIndex = 1
        Me.RB2.TabStop = True
        Me.RB2.Text = "12 monthly"
        '
        'RB1
        '
        Me.RB1.Location = New System.Drawing.Point(104, 20)
        Me.RB1.Name = "RB1"
        Me.RB1.Size = New System.Drawing.Size(108, 18)
        Me.RB1.TabIndex = 2
        Me.RB1.Text = "26 bi-weekly"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(412, 432)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 12)
        Me.Label1.TabIndex = 123
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(409, 156)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 40)
        Me.Label2.TabIndex = 124
        Me.Label2.Text = "Effective Interest Rate calculated by software"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'TBoxOverride
        '
        Me.TBoxOverride.Location = New System.Drawing.Point(472, 262)
        Me.TBoxOverride.MaxLength = 15
        Me.TBoxOverride.Name = "TBoxOverride"
        Me.TBoxOverride.Size = New System.Drawing.Size(86, 20)
        Me.TBoxOverride.TabIndex = 13
        Me.TBoxOverride.TabStop = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(408, 220)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 40)
        Me.Label3.TabIndex = 126
        Me.Label3.Text = "Enter any Override effective interest rate to schedule"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(76, 432)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(108, 16)
        Me.Label4.TabIndex = 127
        Me.Label4.Text = "Enter any OVERRIDE effective"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Visible = False
        '
        'LabelTermBalloon
        '
        Me.LabelTermBalloon.Location = New System.Drawing.Point(2, 202)
        Me.LabelTermBalloon.Name = "LabelTermBalloon"
        Me.LabelTermBalloon.Size = New System.Drawing.Size(154, 18)
        Me.LabelTermBalloon.TabIndex = 130
        Me.LabelTermBalloon.Text = "BalloonTerm (ex: 60)"
        Me.LabelTermBalloon.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TBoxTermBalloon
        '
        Me.TBoxTermBalloon.Location = New System.Drawing.Point(160, 200)
        Me.TBoxTermBalloon.MaxLength = 4
        Me.TBoxTermBalloon.Name = "TBoxTermBalloon"
        Me.TBoxTermBalloon.Size = New System.Drawing.Size(96, 20)
        Me.TBoxTermBalloon.TabIndex = 7
        '
        'TBoxRepriceAt
        '
        Me.TBoxRepriceAt.Location = New System.Drawing.Point(160, 224)
        Me.TBoxRepriceAt.MaxLength = 4
        Me.TBoxRepriceAt.Name = "TBoxRepriceAt"
        Me.TBoxRepriceAt.Size = New System.Drawing.Size(96, 20)
        Me.TBoxRepriceAt.TabIndex = 8
        '
        'LabelRepriceAt
        '
        Me.LabelRepriceAt.Location = New System.Drawing.Point(2, 226)
        Me.LabelRepriceAt.Name = "LabelRepriceAt"
        Me.LabelRepriceAt.Size = New System.Drawing.Size(154, 18)
        Me.LabelRepriceAt.TabIndex = 132
        Me.LabelRepriceAt.Text = "Reprice after (ex: 24)"
        Me.LabelRepriceAt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TBoxRepriceBy
        '
        Me.TBoxRepriceBy.Location = New System.Drawing.Point(160, 248)
        Me.TBoxRepriceBy.MaxLength = 9
        Me.TBoxRepriceBy.Name = "TBoxRepriceBy"
        Me.TBoxRepriceBy.Size = New System.Drawing.Size(96, 20)
        Me.TBoxRepriceBy.TabIndex = 9
        '
        'LabelRepriceBy
        '
        Me.LabelRepriceBy.Location = New System.Drawing.Point(2, 252)
        Me.LabelRepriceBy.Name = "LabelRepriceBy"
        Me.LabelRepriceBy.Size = New System.Drawing.Size(154, 18)
        Me.LabelRepriceBy.TabIndex = 134
        Me.LabelRepriceBy.Text = "Reprice by (ex: .75)"
        Me.LabelRepriceBy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TBoxConstantPrincipal
        '
        Me.TBoxConstantPrincipal.Location = New System.Drawing.Point(277, 248)
        Me.TBoxConstantPrincipal.MaxLength = 16
        Me.TBoxConstantPrincipal.Name = "TBoxConstantPrincipal"
        Me.TBoxConstantPrincipal.Size = New System.Drawing.Size(119, 20)
        Me.TBoxConstantPrincipal.TabIndex = 135
        '
        'LabelConstantPrincipal
        '
        Me.LabelConstantPrincipal.Location = New System.Drawing.Point(274, 224)
        Me.LabelConstantPrincipal.Name = "LabelConstantPrincipal"
        Me.LabelConstantPrincipal.Size = New System.Drawing.Size(140, 18)
        Me.LabelConstantPrincipal.TabIndex = 136
        Me.LabelConstantPrincipal.Text = "Constant Principal $ or %"
        Me.LabelConstantPrincipal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormVALREREL01Trinity
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(784, 478)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.LabelConstantPrincipal)
        Me.Controls.Add(Me.TBoxConstantPrincipal)
        Me.Controls.Add(Me.LabelRepriceBy)
        Me.Controls.Add(Me.TBoxRepriceBy)
        Me.Controls.Add(Me.LabelRepriceAt)
        Me.Controls.Add(Me.TBoxRepriceAt)
        Me.Controls.Add(Me.TBoxTermBalloon)
        Me.Controls.Add(Me.LabelTermBalloon)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TBoxOverride)
        Me.Controls.Add(Me.Label2)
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
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LBar2)
        Me.Controls.Add(Me.LBar3)
        Me.Controls.Add(Me.LBAR8)
        Me.Controls.Add(Me.LBar4)
        Me.Controls.Add(Me.LBar6)
        Me.Name = "FormVALREREL01Trinity"
        Me.Tag = "S04"
        Me.Controls.SetChildIndex(Me.LBar6, 0)
        Me.Controls.SetChildIndex(Me.LBar4, 0)
        Me.Controls.SetChildIndex(Me.LBAR8, 0)
        Me.Controls.SetChildIndex(Me.LBar3, 0)
        Me.Controls.SetChildIndex(Me.LBar2, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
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
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.TBoxOverride, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.LabelTermBalloon, 0)
        Me.Controls.SetChildIndex(Me.TBoxTermBalloon, 0)
        Me.Controls.SetChildIndex(Me.TBoxRepriceAt, 0)
        Me.Controls.SetChildIndex(Me.LabelRepriceAt, 0)
        Me.Controls.SetChildIndex(Me.TBoxRepriceBy, 0)
        Me.Controls.SetChildIndex(Me.LabelRepriceBy, 0)
        Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
        Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
        Me.Controls.SetChildIndex(Me.TBoxConstantPrincipal, 0)
        Me.Controls.SetChildIndex(Me.LabelConstantPrincipal, 0)
        Me.PanelProgressBarContainer.ResumeLayout(False)
        Me.qBoxGraph.ResumeLayout(False)
        Me.PanelScreens.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
