Partial Public Class FormVALREREL58
    Inherits MasterForm

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormVALREREL58))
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
        Me.LabelF4 = New System.Windows.Forms.Label
        Me.LBAR8 = New System.Windows.Forms.Label
        Me.LBar4 = New System.Windows.Forms.Label
        Me.LBar6 = New System.Windows.Forms.Label
        Me.LBar3 = New System.Windows.Forms.Label
        Me.LabelF2 = New System.Windows.Forms.Label
        Me.LabelF1 = New System.Windows.Forms.Label
        Me.LBar2 = New System.Windows.Forms.Label
        Me.LabelF3 = New System.Windows.Forms.Label
        Me.LabelF6 = New System.Windows.Forms.Label
        Me.LabelF5 = New System.Windows.Forms.Label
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
        Me.LabelRateChanges = New System.Windows.Forms.Label
        Me.CBJumpTo = New System.Windows.Forms.CheckBox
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
        Me.RTB1.Location = New System.Drawing.Point(480, 43)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(304, 299)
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
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(780, 70)
        Me.ListView1.TabIndex = 97
        Me.ListView1.TabStop = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader0
        '
        Me.ColumnHeader0.Text = "Column"
        Me.ColumnHeader0.Width = 65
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
        Me.ColumnHeader8.Text = ""
        Me.ColumnHeader8.Width = 100
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelF9, Me.LabelF8, Me.LabelF4, Me.LBAR8, Me.LBar4, Me.LBar6, Me.LBar3, Me.LabelF2, Me.LabelF1, Me.LBar2, Me.LabelF3})
        Me.PanelScreens.Location = New System.Drawing.Point(0, 452)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(800, 44)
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
        Me.LabelF9.Location = New System.Drawing.Point(276, 12)
        Me.LabelF9.Name = "LabelF9"
        Me.LabelF9.Size = New System.Drawing.Size(88, 16)
        Me.LabelF9.TabIndex = 139
        Me.LabelF9.Text = "       Paste  F9"
        Me.LabelF9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF8
        '
        Me.LabelF8.BackColor = System.Drawing.Color.Transparent
        Me.LabelF8.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF8.ForeColor = System.Drawing.Color.Black
        Me.LabelF8.Image = CType(resources.GetObject("LabelF8.Image"), System.Drawing.Image)
        Me.LabelF8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF8.Location = New System.Drawing.Point(140, 12)
        Me.LabelF8.Name = "LabelF8"
        Me.LabelF8.Size = New System.Drawing.Size(109, 16)
        Me.LabelF8.TabIndex = 94
        Me.LabelF8.Text = "       Open Excel  F8"
        Me.LabelF8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.LabelF4.Size = New System.Drawing.Size(96, 16)
        Me.LabelF4.TabIndex = 89
        Me.LabelF4.Text = "       Finished  F4"
        Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBAR8
        '
        Me.LBAR8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBAR8.Location = New System.Drawing.Point(372, 0)
        Me.LBAR8.Name = "LBAR8"
        Me.LBAR8.Size = New System.Drawing.Size(3, 44)
        Me.LBAR8.TabIndex = 88
        '
        'LBar4
        '
        Me.LBar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar4.Location = New System.Drawing.Point(514, 0)
        Me.LBar4.Name = "LBar4"
        Me.LBar4.Size = New System.Drawing.Size(3, 44)
        Me.LBar4.TabIndex = 87
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(650, 0)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 44)
        Me.LBar6.TabIndex = 66
        '
        'LBar3
        '
        Me.LBar3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar3.Location = New System.Drawing.Point(264, 0)
        Me.LBar3.Name = "LBar3"
        Me.LBar3.Size = New System.Drawing.Size(3, 44)
        Me.LBar3.TabIndex = 58
        '
        'LabelF2
        '
        Me.LabelF2.BackColor = System.Drawing.Color.Transparent
        Me.LabelF2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF2.ForeColor = System.Drawing.Color.Black
        Me.LabelF2.Image = CType(resources.GetObject("LabelF2.Image"), System.Drawing.Image)
        Me.LabelF2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF2.Location = New System.Drawing.Point(522, 12)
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
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(126, 0)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 44)
        Me.LBar2.TabIndex = 55
        '
        'LabelF3
        '
        Me.LabelF3.BackColor = System.Drawing.Color.Transparent
        Me.LabelF3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF3.ForeColor = System.Drawing.Color.Black
        Me.LabelF3.Image = CType(resources.GetObject("LabelF3.Image"), System.Drawing.Image)
        Me.LabelF3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF3.Location = New System.Drawing.Point(380, 12)
        Me.LabelF3.Name = "LabelF3"
        Me.LabelF3.Size = New System.Drawing.Size(128, 16)
        Me.LabelF3.TabIndex = 86
        Me.LabelF3.Text = "       Copy Schedule  F3"
        Me.LabelF3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF3.Visible = False
        '
        'LabelF6
        '
        Me.LabelF6.BackColor = System.Drawing.Color.Transparent
        Me.LabelF6.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF6.ForeColor = System.Drawing.Color.Black
        Me.LabelF6.Image = CType(resources.GetObject("LabelF6.Image"), System.Drawing.Image)
        Me.LabelF6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF6.Location = New System.Drawing.Point(376, 432)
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
        Me.LabelF5.Location = New System.Drawing.Point(152, 432)
        Me.LabelF5.Name = "LabelF5"
        Me.LabelF5.Size = New System.Drawing.Size(84, 16)
        Me.LabelF5.TabIndex = 90
        Me.LabelF5.Text = "       Save Input  F5"
        Me.LabelF5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF5.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.ListView1})
        Me.Panel1.Location = New System.Drawing.Point(5, 346)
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
        Me.LabelInput.Location = New System.Drawing.Point(140, 46)
        Me.LabelInput.Name = "LabelInput"
        Me.LabelInput.Size = New System.Drawing.Size(44, 16)
        Me.LabelInput.TabIndex = 107
        Me.LabelInput.Text = "Input"
        '
        'LabelCalculated
        '
        Me.LabelCalculated.Location = New System.Drawing.Point(392, 46)
        Me.LabelCalculated.Name = "LabelCalculated"
        Me.LabelCalculated.Size = New System.Drawing.Size(84, 16)
        Me.LabelCalculated.TabIndex = 108
        Me.LabelCalculated.Text = "Calculated"
        Me.LabelCalculated.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelPrincipal
        '
        Me.LabelPrincipal.Location = New System.Drawing.Point(46, 64)
        Me.LabelPrincipal.Name = "LabelPrincipal"
        Me.LabelPrincipal.Size = New System.Drawing.Size(68, 16)
        Me.LabelPrincipal.TabIndex = 43
        Me.LabelPrincipal.Text = "Principal"
        Me.LabelPrincipal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelRate
        '
        Me.LabelRate.Location = New System.Drawing.Point(14, 88)
        Me.LabelRate.Name = "LabelRate"
        Me.LabelRate.Size = New System.Drawing.Size(100, 16)
        Me.LabelRate.TabIndex = 110
        Me.LabelRate.Text = "Rate (ex: 6.12500)"
        Me.LabelRate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelExpense
        '
        Me.LabelExpense.Location = New System.Drawing.Point(6, 184)
        Me.LabelExpense.Name = "LabelExpense"
        Me.LabelExpense.Size = New System.Drawing.Size(108, 16)
        Me.LabelExpense.TabIndex = 111
        Me.LabelExpense.Text = "Costs (ex: 425.13)"
        Me.LabelExpense.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelIncome
        '
        Me.LabelIncome.Location = New System.Drawing.Point(2, 160)
        Me.LabelIncome.Name = "LabelIncome"
        Me.LabelIncome.Size = New System.Drawing.Size(112, 16)
        Me.LabelIncome.TabIndex = 112
        Me.LabelIncome.Text = "Income (ex: 944.78)"
        Me.LabelIncome.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPayment
        '
        Me.LabelPayment.Location = New System.Drawing.Point(-16, 112)
        Me.LabelPayment.Name = "LabelPayment"
        Me.LabelPayment.Size = New System.Drawing.Size(130, 16)
        Me.LabelPayment.TabIndex = 11
        Me.LabelPayment.Text = "Payment (ex: 607.61)"
        Me.LabelPayment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelTerm
        '
        Me.LabelTerm.Location = New System.Drawing.Point(-16, 136)
        Me.LabelTerm.Name = "LabelTerm"
        Me.LabelTerm.Size = New System.Drawing.Size(130, 16)
        Me.LabelTerm.TabIndex = 114
        Me.LabelTerm.Text = "Term months (ex: 360)"
        Me.LabelTerm.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TboxPrincipal
        '
        Me.TboxPrincipal.Location = New System.Drawing.Point(118, 62)
        Me.TboxPrincipal.MaxLength = 15
        Me.TboxPrincipal.Name = "TboxPrincipal"
        Me.TboxPrincipal.Size = New System.Drawing.Size(86, 20)
        Me.TboxPrincipal.TabIndex = 1
        Me.TboxPrincipal.Text = "165,000.00"
        '
        'TboxRate
        '
        Me.TboxRate.Location = New System.Drawing.Point(118, 86)
        Me.TboxRate.MaxLength = 8
        Me.TboxRate.Name = "TboxRate"
        Me.TboxRate.Size = New System.Drawing.Size(86, 20)
        Me.TboxRate.TabIndex = 2
        Me.TboxRate.Text = "6.125"
        '
        'TboxPayment
        '
        Me.TboxPayment.Location = New System.Drawing.Point(118, 110)
        Me.TboxPayment.MaxLength = 13
        Me.TboxPayment.Name = "TboxPayment"
        Me.TboxPayment.Size = New System.Drawing.Size(86, 20)
        Me.TboxPayment.TabIndex = 3
        Me.TboxPayment.Text = "1,002.56"
        '
        'TboxTerm
        '
        Me.TboxTerm.Location = New System.Drawing.Point(118, 134)
        Me.TboxTerm.MaxLength = 10
        Me.TboxTerm.Name = "TboxTerm"
        Me.TboxTerm.Size = New System.Drawing.Size(86, 20)
        Me.TboxTerm.TabIndex = 4
        Me.TboxTerm.Text = "360"
        '
        'TboxIncome
        '
        Me.TboxIncome.Location = New System.Drawing.Point(118, 158)
        Me.TboxIncome.MaxLength = 15
        Me.TboxIncome.Name = "TboxIncome"
        Me.TboxIncome.Size = New System.Drawing.Size(86, 20)
        Me.TboxIncome.TabIndex = 5
        Me.TboxIncome.Text = ""
        '
        'TboxExpense
        '
        Me.TboxExpense.Location = New System.Drawing.Point(118, 182)
        Me.TboxExpense.MaxLength = 15
        Me.TboxExpense.Name = "TboxExpense"
        Me.TboxExpense.Size = New System.Drawing.Size(86, 20)
        Me.TboxExpense.TabIndex = 6
        Me.TboxExpense.Text = "500.00"
        '
        'TboxPrincipalC
        '
        Me.TboxPrincipalC.Location = New System.Drawing.Point(392, 62)
        Me.TboxPrincipalC.MaxLength = 15
        Me.TboxPrincipalC.Name = "TboxPrincipalC"
        Me.TboxPrincipalC.Size = New System.Drawing.Size(86, 20)
        Me.TboxPrincipalC.TabIndex = 8
        Me.TboxPrincipalC.TabStop = False
        Me.TboxPrincipalC.Text = ""
        '
        'LabelClick
        '
        Me.LabelClick.Location = New System.Drawing.Point(228, 46)
        Me.LabelClick.Name = "LabelClick"
        Me.LabelClick.Size = New System.Drawing.Size(148, 16)
        Me.LabelClick.TabIndex = 122
        Me.LabelClick.Text = "Enter 3 of 4 known, click to"
        '
        'BtnPrincipal
        '
        Me.BtnPrincipal.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnPrincipal.Location = New System.Drawing.Point(228, 62)
        Me.BtnPrincipal.Name = "BtnPrincipal"
        Me.BtnPrincipal.Size = New System.Drawing.Size(144, 20)
        Me.BtnPrincipal.TabIndex = 7
        Me.BtnPrincipal.TabStop = False
        Me.BtnPrincipal.Text = "Calculate Principal"
        '
        'BtnRate
        '
        Me.BtnRate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnRate.Location = New System.Drawing.Point(228, 86)
        Me.BtnRate.Name = "BtnRate"
        Me.BtnRate.Size = New System.Drawing.Size(144, 20)
        Me.BtnRate.TabIndex = 8
        Me.BtnRate.TabStop = False
        Me.BtnRate.Text = "Calculate Rate"
        '
        'BtnPayment
        '
        Me.BtnPayment.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnPayment.Location = New System.Drawing.Point(228, 110)
        Me.BtnPayment.Name = "BtnPayment"
        Me.BtnPayment.Size = New System.Drawing.Size(144, 20)
        Me.BtnPayment.TabIndex = 9
        Me.BtnPayment.TabStop = False
        Me.BtnPayment.Text = "Calculate Payment"
        '
        'BtnTerm
        '
        Me.BtnTerm.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnTerm.Location = New System.Drawing.Point(228, 134)
        Me.BtnTerm.Name = "BtnTerm"
        Me.BtnTerm.Size = New System.Drawing.Size(144, 20)
        Me.BtnTerm.TabIndex = 10
        Me.BtnTerm.TabStop = False
        Me.BtnTerm.Text = "Calculate Term"
        '
        'TboxRateC
        '
        Me.TboxRateC.Location = New System.Drawing.Point(392, 86)
        Me.TboxRateC.MaxLength = 15
        Me.TboxRateC.Name = "TboxRateC"
        Me.TboxRateC.Size = New System.Drawing.Size(86, 20)
        Me.TboxRateC.TabIndex = 9
        Me.TboxRateC.TabStop = False
        Me.TboxRateC.Text = ""
        '
        'TboxPaymentC
        '
        Me.TboxPaymentC.Location = New System.Drawing.Point(392, 110)
        Me.TboxPaymentC.MaxLength = 15
        Me.TboxPaymentC.Name = "TboxPaymentC"
        Me.TboxPaymentC.Size = New System.Drawing.Size(86, 20)
        Me.TboxPaymentC.TabIndex = 10
        Me.TboxPaymentC.TabStop = False
        Me.TboxPaymentC.Text = ""
        '
        'TboxTermC
        '
        Me.TboxTermC.Location = New System.Drawing.Point(392, 134)
        Me.TboxTermC.MaxLength = 15
        Me.TboxTermC.Name = "TboxTermC"
        Me.TboxTermC.Size = New System.Drawing.Size(86, 20)
        Me.TboxTermC.TabIndex = 11
        Me.TboxTermC.TabStop = False
        Me.TboxTermC.Text = ""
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
        Me.TboxEIRC.Location = New System.Drawing.Point(392, 202)
        Me.TboxEIRC.MaxLength = 15
        Me.TboxEIRC.Name = "TboxEIRC"
        Me.TboxEIRC.Size = New System.Drawing.Size(86, 20)
        Me.TboxEIRC.TabIndex = 12
        Me.TboxEIRC.TabStop = False
        Me.TboxEIRC.Text = ""
        '
        'BtnDisplay
        '
        Me.BtnDisplay.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnDisplay.Location = New System.Drawing.Point(228, 176)
        Me.BtnDisplay.Name = "BtnDisplay"
        Me.BtnDisplay.Size = New System.Drawing.Size(144, 48)
        Me.BtnDisplay.TabIndex = 12
        Me.BtnDisplay.TabStop = False
        Me.BtnDisplay.Text = "Update Schedule  F7"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.RB4, Me.RB5, Me.RB3, Me.RB2, Me.RB1})
        Me.GroupBox1.Location = New System.Drawing.Point(4, 290)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(472, 52)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Payments Per Year"
        '
        'RB4
        '
        Me.RB4.Location = New System.Drawing.Point(268, 20)
        Me.RB4.Name = "RB4"
        Me.RB4.Size = New System.Drawing.Size(94, 16)
        Me.RB4.TabIndex = 4
        Me.RB4.Text = "2 semi-annual"
        '
        'RB5
        '
        Me.RB5.Location = New System.Drawing.Point(368, 20)
        Me.RB5.Name = "RB5"
        Me.RB5.Size = New System.Drawing.Size(76, 16)
        Me.RB5.TabIndex = 5
        Me.RB5.Text = "1 annual"
        '
        'RB3
        '
        Me.RB3.Location = New System.Drawing.Point(184, 20)
        Me.RB3.Name = "RB3"
        Me.RB3.Size = New System.Drawing.Size(80, 16)
        Me.RB3.TabIndex = 3
        Me.RB3.Text = "4 quarterly"
        '
        'RB2
        '
        Me.RB2.Checked = True
        Me.RB2.Location = New System.Drawing.Point(4, 20)
        Me.RB2.Name = "RB2"
        Me.RB2.Size = New System.Drawing.Size(80, 16)
        Me.RB2.TabIndex = 1
        Me.RB2.TabStop = True
        Me.RB2.Text = "12 monthly"
        '
        'RB1
        '
        Me.RB1.Location = New System.Drawing.Point(88, 20)
        Me.RB1.Name = "RB1"
        Me.RB1.Size = New System.Drawing.Size(92, 16)
        Me.RB1.TabIndex = 2
        Me.RB1.Text = "26 bi-weekly"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(476, 432)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 12)
        Me.Label1.TabIndex = 123
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(384, 162)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 40)
        Me.Label2.TabIndex = 124
        Me.Label2.Text = "Effective Interest Rate calculated by software"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'TBoxOverride
        '
        Me.TBoxOverride.Location = New System.Drawing.Point(120, 232)
        Me.TBoxOverride.MaxLength = 15
        Me.TBoxOverride.Name = "TBoxOverride"
        Me.TBoxOverride.Size = New System.Drawing.Size(86, 20)
        Me.TBoxOverride.TabIndex = 13
        Me.TBoxOverride.TabStop = False
        Me.TBoxOverride.Text = "not visible"
        Me.TBoxOverride.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(28, 228)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 126
        Me.Label3.Text = "NOT visble"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label3.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(36, 432)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(108, 16)
        Me.Label4.TabIndex = 127
        Me.Label4.Text = "Enter any OVERRIDE effective"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Visible = False
        '
        'LabelTermBalloon
        '
        Me.LabelTermBalloon.Location = New System.Drawing.Point(-15, 208)
        Me.LabelTermBalloon.Name = "LabelTermBalloon"
        Me.LabelTermBalloon.Size = New System.Drawing.Size(128, 16)
        Me.LabelTermBalloon.TabIndex = 130
        Me.LabelTermBalloon.Text = "BalloonTerm (ex: 60)"
        Me.LabelTermBalloon.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TBoxTermBalloon
        '
        Me.TBoxTermBalloon.Location = New System.Drawing.Point(118, 206)
        Me.TBoxTermBalloon.MaxLength = 4
        Me.TBoxTermBalloon.Name = "TBoxTermBalloon"
        Me.TBoxTermBalloon.Size = New System.Drawing.Size(86, 20)
        Me.TBoxTermBalloon.TabIndex = 7
        Me.TBoxTermBalloon.Text = ""
        '
        'TBoxRepriceAt
        '
        Me.TBoxRepriceAt.Location = New System.Drawing.Point(708, 432)
        Me.TBoxRepriceAt.MaxLength = 4
        Me.TBoxRepriceAt.Name = "TBoxRepriceAt"
        Me.TBoxRepriceAt.Size = New System.Drawing.Size(26, 20)
        Me.TBoxRepriceAt.TabIndex = 8
        Me.TBoxRepriceAt.Text = ""
        Me.TBoxRepriceAt.Visible = False
        '
        'LabelRepriceAt
        '
        Me.LabelRepriceAt.Location = New System.Drawing.Point(592, 432)
        Me.LabelRepriceAt.Name = "LabelRepriceAt"
        Me.LabelRepriceAt.Size = New System.Drawing.Size(64, 16)
        Me.LabelRepriceAt.TabIndex = 132
        Me.LabelRepriceAt.Text = "Reprice after (ex: 24)"
        Me.LabelRepriceAt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelRepriceAt.Visible = False
        '
        'TBoxRepriceBy
        '
        Me.TBoxRepriceBy.Location = New System.Drawing.Point(660, 432)
        Me.TBoxRepriceBy.MaxLength = 9
        Me.TBoxRepriceBy.Name = "TBoxRepriceBy"
        Me.TBoxRepriceBy.Size = New System.Drawing.Size(30, 20)
        Me.TBoxRepriceBy.TabIndex = 9
        Me.TBoxRepriceBy.Text = ""
        Me.TBoxRepriceBy.Visible = False
        '
        'LabelRepriceBy
        '
        Me.LabelRepriceBy.Location = New System.Drawing.Point(516, 436)
        Me.LabelRepriceBy.Name = "LabelRepriceBy"
        Me.LabelRepriceBy.Size = New System.Drawing.Size(64, 16)
        Me.LabelRepriceBy.TabIndex = 134
        Me.LabelRepriceBy.Text = "Reprice by (ex: .75)"
        Me.LabelRepriceBy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelRepriceBy.Visible = False
        '
        'LabelRateChanges
        '
        Me.LabelRateChanges.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.LabelRateChanges.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelRateChanges.Location = New System.Drawing.Point(228, 230)
        Me.LabelRateChanges.Name = "LabelRateChanges"
        Me.LabelRateChanges.Size = New System.Drawing.Size(250, 60)
        Me.LabelRateChanges.TabIndex = 135
        Me.LabelRateChanges.Tag = "SKIP"
        Me.LabelRateChanges.Text = "Import activity: "
        Me.LabelRateChanges.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelRateChanges.Visible = False
        '
        'CBJumpTo
        '
        Me.CBJumpTo.CausesValidation = False
        Me.CBJumpTo.Location = New System.Drawing.Point(4, 264)
        Me.CBJumpTo.Name = "CBJumpTo"
        Me.CBJumpTo.Size = New System.Drawing.Size(212, 20)
        Me.CBJumpTo.TabIndex = 136
        Me.CBJumpTo.Text = "Jump to current month when pasting"
        '
        'FormVALREREL58
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(792, 513)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CBJumpTo, Me.LabelRateChanges, Me.LabelRepriceBy, Me.TBoxRepriceBy, Me.LabelRepriceAt, Me.TBoxRepriceAt, Me.TBoxTermBalloon, Me.LabelTermBalloon, Me.Label3, Me.TBoxOverride, Me.Label2, Me.GroupBox1, Me.BtnDisplay, Me.TboxEIRC, Me.BtnEIR, Me.TboxTermC, Me.TboxPaymentC, Me.TboxRateC, Me.BtnTerm, Me.BtnPayment, Me.BtnRate, Me.BtnPrincipal, Me.LabelClick, Me.TboxPrincipalC, Me.TboxExpense, Me.TboxIncome, Me.TboxTerm, Me.TboxPayment, Me.TboxRate, Me.TboxPrincipal, Me.LabelTerm, Me.LabelPayment, Me.LabelIncome, Me.LabelExpense, Me.LabelRate, Me.LabelPrincipal, Me.LabelCalculated, Me.LabelInput, Me.Panel1, Me.PanelScreens, Me.RTB1, Me.Label1, Me.Label4, Me.LabelF6, Me.LabelF5})
        Me.Name = "FormVALREREL58"
        Me.Tag = "S04"
        Me.PanelScreens.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
