Partial Public Class FormVALREREL502Retro
    Inherits MasterForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVALREREL502Retro))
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
        Me.LabelF11 = New System.Windows.Forms.Label
        Me.LabelF9 = New System.Windows.Forms.Label
        Me.LabelF8 = New System.Windows.Forms.Label
        Me.LabelF7 = New System.Windows.Forms.Label
        Me.LabelF4 = New System.Windows.Forms.Label
        Me.LabelF1 = New System.Windows.Forms.Label
        Me.LabelF3 = New System.Windows.Forms.Label
        Me.LabelF6 = New System.Windows.Forms.Label
        Me.LabelF5 = New System.Windows.Forms.Label
        Me.LBAR8 = New System.Windows.Forms.Label
        Me.LBar4 = New System.Windows.Forms.Label
        Me.LBar6 = New System.Windows.Forms.Label
        Me.LBar3 = New System.Windows.Forms.Label
        Me.LBar2 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.LabelF2 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CBFontSize = New System.Windows.Forms.ComboBox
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
        Me.RTB2 = New System.Windows.Forms.RichTextBox
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu
        Me.LabelCopyRow = New System.Windows.Forms.Label
        Me.TboxCopyRow = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.LabelExcel = New System.Windows.Forms.Label
        Me.LabelFileName = New System.Windows.Forms.Label
        Me.PanelProgressBarContainer.SuspendLayout()
        Me.qBoxGraph.SuspendLayout()
        Me.PanelScreens.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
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
        Me.RTB1.Location = New System.Drawing.Point(480, 70)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(304, 228)
        Me.RTB1.TabIndex = 96
        Me.RTB1.TabStop = False
        Me.RTB1.Text = "RTB1"
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader0, Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13})
        Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.Color.Black
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(0, 0)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(780, 92)
        Me.ListView1.TabIndex = 97
        Me.ListView1.TabStop = False
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader0
        '
        Me.ColumnHeader0.Text = "Record ID"
        Me.ColumnHeader0.Width = 90
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "EffectiveRate"
        Me.ColumnHeader1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader1.Width = 80
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Deferral"
        Me.ColumnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader2.Width = 105
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "ThisPeriod"
        Me.ColumnHeader3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader3.Width = 90
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Accumulated"
        Me.ColumnHeader4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader4.Width = 105
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "DeferralBal"
        Me.ColumnHeader5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader5.Width = 120
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Par"
        Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader6.Width = 90
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "BookValue"
        Me.ColumnHeader7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader7.Width = 90
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Begin"
        Me.ColumnHeader8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader8.Width = 100
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Mature"
        Me.ColumnHeader9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader9.Width = 100
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Rate"
        Me.ColumnHeader10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader10.Width = 80
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "PD"
        Me.ColumnHeader11.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader11.Width = 30
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "File Row"
        Me.ColumnHeader12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = " "
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.Add(Me.LabelF11)
        Me.PanelScreens.Controls.Add(Me.LabelF9)
        Me.PanelScreens.Controls.Add(Me.LabelF8)
        Me.PanelScreens.Controls.Add(Me.LabelF7)
        Me.PanelScreens.Controls.Add(Me.LabelF4)
        Me.PanelScreens.Controls.Add(Me.LabelF1)
        Me.PanelScreens.Controls.Add(Me.LabelF3)
        Me.PanelScreens.Controls.Add(Me.LabelF6)
        Me.PanelScreens.Controls.Add(Me.LabelF5)
        Me.PanelScreens.Location = New System.Drawing.Point(0, 468)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(800, 40)
        Me.PanelScreens.TabIndex = 104
        '
        'LabelF11
        '
        Me.LabelF11.BackColor = System.Drawing.Color.Transparent
        Me.LabelF11.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF11.ForeColor = System.Drawing.Color.Black
        Me.LabelF11.Image = CType(resources.GetObject("LabelF11.Image"), System.Drawing.Image)
        Me.LabelF11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF11.Location = New System.Drawing.Point(367, 10)
        Me.LabelF11.Name = "LabelF11"
        Me.LabelF11.Size = New System.Drawing.Size(62, 16)
        Me.LabelF11.TabIndex = 142
        Me.LabelF11.Text = "        Populate Adobe  F11"
        Me.LabelF11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF11.Visible = False
        '
        'LabelF9
        '
        Me.LabelF9.BackColor = System.Drawing.Color.Transparent
        Me.LabelF9.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF9.ForeColor = System.Drawing.Color.Black
        Me.LabelF9.Image = CType(resources.GetObject("LabelF9.Image"), System.Drawing.Image)
        Me.LabelF9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF9.Location = New System.Drawing.Point(552, 10)
        Me.LabelF9.Name = "LabelF9"
        Me.LabelF9.Size = New System.Drawing.Size(96, 18)
        Me.LabelF9.TabIndex = 140
        Me.LabelF9.Text = "      Methods  F9"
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
        Me.LabelF8.Location = New System.Drawing.Point(328, 10)
        Me.LabelF8.Name = "LabelF8"
        Me.LabelF8.Size = New System.Drawing.Size(88, 18)
        Me.LabelF8.TabIndex = 138
        Me.LabelF8.Text = "       Reports  F8"
        Me.LabelF8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF8.Visible = False
        '
        'LabelF7
        '
        Me.LabelF7.BackColor = System.Drawing.Color.Transparent
        Me.LabelF7.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF7.ForeColor = System.Drawing.Color.Black
        Me.LabelF7.Image = CType(resources.GetObject("LabelF7.Image"), System.Drawing.Image)
        Me.LabelF7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF7.Location = New System.Drawing.Point(123, 10)
        Me.LabelF7.Name = "LabelF7"
        Me.LabelF7.Size = New System.Drawing.Size(104, 18)
        Me.LabelF7.TabIndex = 135
        Me.LabelF7.Text = "        Import a Source File  F7"
        Me.LabelF7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF4
        '
        Me.LabelF4.BackColor = System.Drawing.Color.Transparent
        Me.LabelF4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF4.ForeColor = System.Drawing.Color.Black
        Me.LabelF4.Image = CType(resources.GetObject("LabelF4.Image"), System.Drawing.Image)
        Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF4.Location = New System.Drawing.Point(676, 10)
        Me.LabelF4.Name = "LabelF4"
        Me.LabelF4.Size = New System.Drawing.Size(96, 18)
        Me.LabelF4.TabIndex = 89
        Me.LabelF4.Text = "       Finished  F4"
        Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF1
        '
        Me.LabelF1.BackColor = System.Drawing.Color.Transparent
        Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF1.ForeColor = System.Drawing.Color.Black
        Me.LabelF1.Image = CType(resources.GetObject("LabelF1.Image"), System.Drawing.Image)
        Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Location = New System.Drawing.Point(2, 10)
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
        Me.LabelF3.Location = New System.Drawing.Point(240, 10)
        Me.LabelF3.Name = "LabelF3"
        Me.LabelF3.Size = New System.Drawing.Size(96, 18)
        Me.LabelF3.TabIndex = 86
        Me.LabelF3.Text = "       Copy  F3"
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
        Me.LabelF6.Location = New System.Drawing.Point(442, 10)
        Me.LabelF6.Name = "LabelF6"
        Me.LabelF6.Size = New System.Drawing.Size(80, 18)
        Me.LabelF6.TabIndex = 91
        Me.LabelF6.Text = "       Import a Master File  F6"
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
        Me.LabelF5.Location = New System.Drawing.Point(503, 0)
        Me.LabelF5.Name = "LabelF5"
        Me.LabelF5.Size = New System.Drawing.Size(84, 16)
        Me.LabelF5.TabIndex = 90
        Me.LabelF5.Text = "       Populate Excel  F5"
        Me.LabelF5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF5.Visible = False
        '
        'LBAR8
        '
        Me.LBAR8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBAR8.Location = New System.Drawing.Point(184, 228)
        Me.LBAR8.Name = "LBAR8"
        Me.LBAR8.Size = New System.Drawing.Size(3, 43)
        Me.LBAR8.TabIndex = 88
        Me.LBAR8.Visible = False
        '
        'LBar4
        '
        Me.LBar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar4.Location = New System.Drawing.Point(204, 212)
        Me.LBar4.Name = "LBar4"
        Me.LBar4.Size = New System.Drawing.Size(3, 43)
        Me.LBar4.TabIndex = 87
        Me.LBar4.Visible = False
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(216, 220)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 43)
        Me.LBar6.TabIndex = 66
        Me.LBar6.Visible = False
        '
        'LBar3
        '
        Me.LBar3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar3.Location = New System.Drawing.Point(176, 224)
        Me.LBar3.Name = "LBar3"
        Me.LBar3.Size = New System.Drawing.Size(3, 43)
        Me.LBar3.TabIndex = 58
        Me.LBar3.Visible = False
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(160, 212)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 43)
        Me.LBar2.TabIndex = 55
        Me.LBar2.Visible = False
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(156, 224)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(3, 43)
        Me.Label7.TabIndex = 134
        Me.Label7.Visible = False
        '
        'LabelF2
        '
        Me.LabelF2.BackColor = System.Drawing.Color.Transparent
        Me.LabelF2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF2.ForeColor = System.Drawing.Color.Black
        Me.LabelF2.Image = CType(resources.GetObject("LabelF2.Image"), System.Drawing.Image)
        Me.LabelF2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF2.Location = New System.Drawing.Point(680, 448)
        Me.LabelF2.Name = "LabelF2"
        Me.LabelF2.Size = New System.Drawing.Size(104, 16)
        Me.LabelF2.TabIndex = 56
        Me.LabelF2.Text = "       Full View  F2"
        Me.LabelF2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF2.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ListView1)
        Me.Panel1.Location = New System.Drawing.Point(5, 336)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(780, 106)
        Me.Panel1.TabIndex = 106
        '
        'CBFontSize
        '
        Me.CBFontSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBFontSize.Location = New System.Drawing.Point(736, 44)
        Me.CBFontSize.MaxDropDownItems = 50
        Me.CBFontSize.Name = "CBFontSize"
        Me.CBFontSize.Size = New System.Drawing.Size(48, 21)
        Me.CBFontSize.TabIndex = 138
        Me.CBFontSize.Text = "1"
        Me.CBFontSize.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'LabelInput
        '
        Me.LabelInput.Location = New System.Drawing.Point(16, 176)
        Me.LabelInput.Name = "LabelInput"
        Me.LabelInput.Size = New System.Drawing.Size(44, 16)
        Me.LabelInput.TabIndex = 107
        Me.LabelInput.Text = "Input"
        Me.LabelInput.Visible = False
        '
        'LabelCalculated
        '
        Me.LabelCalculated.Location = New System.Drawing.Point(212, 180)
        Me.LabelCalculated.Name = "LabelCalculated"
        Me.LabelCalculated.Size = New System.Drawing.Size(92, 16)
        Me.LabelCalculated.TabIndex = 108
        Me.LabelCalculated.Text = "(ex: 100,000.00)"
        Me.LabelCalculated.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelPrincipal
        '
        Me.LabelPrincipal.Location = New System.Drawing.Point(316, 228)
        Me.LabelPrincipal.Name = "LabelPrincipal"
        Me.LabelPrincipal.Size = New System.Drawing.Size(24, 16)
        Me.LabelPrincipal.TabIndex = 43
        Me.LabelPrincipal.Text = "Par"
        Me.LabelPrincipal.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelPrincipal.Visible = False
        '
        'LabelRate
        '
        Me.LabelRate.Location = New System.Drawing.Point(340, 228)
        Me.LabelRate.Name = "LabelRate"
        Me.LabelRate.Size = New System.Drawing.Size(62, 16)
        Me.LabelRate.TabIndex = 110
        Me.LabelRate.Text = "Coupon Rate"
        Me.LabelRate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelRate.Visible = False
        '
        'LabelExpense
        '
        Me.LabelExpense.Location = New System.Drawing.Point(528, 444)
        Me.LabelExpense.Name = "LabelExpense"
        Me.LabelExpense.Size = New System.Drawing.Size(36, 16)
        Me.LabelExpense.TabIndex = 111
        Me.LabelExpense.Text = "Costs (ex: 425.13)"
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
        Me.LabelPayment.Text = "Purchase Price"
        Me.LabelPayment.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelPayment.Visible = False
        '
        'LabelTerm
        '
        Me.LabelTerm.Location = New System.Drawing.Point(26, 130)
        Me.LabelTerm.Name = "LabelTerm"
        Me.LabelTerm.Size = New System.Drawing.Size(88, 16)
        Me.LabelTerm.TabIndex = 114
        Me.LabelTerm.Text = "Purchase Date"
        Me.LabelTerm.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TboxPrincipal
        '
        Me.TboxPrincipal.Location = New System.Drawing.Point(316, 244)
        Me.TboxPrincipal.MaxLength = 15
        Me.TboxPrincipal.Name = "TboxPrincipal"
        Me.TboxPrincipal.Size = New System.Drawing.Size(86, 20)
        Me.TboxPrincipal.TabIndex = 0
        Me.TboxPrincipal.Text = "100,000.00"
        '
        'TboxRate
        '
        Me.TboxRate.Location = New System.Drawing.Point(124, 176)
        Me.TboxRate.MaxLength = 8
        Me.TboxRate.Name = "TboxRate"
        Me.TboxRate.Size = New System.Drawing.Size(86, 20)
        Me.TboxRate.TabIndex = 1
        Me.TboxRate.Text = "6.125"
        '
        'TboxPayment
        '
        Me.TboxPayment.Location = New System.Drawing.Point(118, 104)
        Me.TboxPayment.MaxLength = 13
        Me.TboxPayment.Name = "TboxPayment"
        Me.TboxPayment.Size = New System.Drawing.Size(86, 20)
        Me.TboxPayment.TabIndex = 2
        Me.TboxPayment.Text = "98.62"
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
        Me.TboxExpense.Location = New System.Drawing.Point(416, 440)
        Me.TboxExpense.MaxLength = 15
        Me.TboxExpense.Name = "TboxExpense"
        Me.TboxExpense.Size = New System.Drawing.Size(24, 20)
        Me.TboxExpense.TabIndex = 6
        Me.TboxExpense.Visible = False
        '
        'TboxPrincipalC
        '
        Me.TboxPrincipalC.Location = New System.Drawing.Point(20, 440)
        Me.TboxPrincipalC.MaxLength = 15
        Me.TboxPrincipalC.Name = "TboxPrincipalC"
        Me.TboxPrincipalC.Size = New System.Drawing.Size(28, 20)
        Me.TboxPrincipalC.TabIndex = 13
        Me.TboxPrincipalC.Visible = False
        '
        'LabelClick
        '
        Me.LabelClick.Location = New System.Drawing.Point(134, 46)
        Me.LabelClick.Name = "LabelClick"
        Me.LabelClick.Size = New System.Drawing.Size(164, 18)
        Me.LabelClick.TabIndex = 122
        Me.LabelClick.Text = "Calculate month (dd is ignored)"
        Me.LabelClick.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtnPrincipal
        '
        Me.BtnPrincipal.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnPrincipal.Location = New System.Drawing.Point(64, 444)
        Me.BtnPrincipal.Name = "BtnPrincipal"
        Me.BtnPrincipal.Size = New System.Drawing.Size(48, 20)
        Me.BtnPrincipal.TabIndex = 7
        Me.BtnPrincipal.TabStop = False
        Me.BtnPrincipal.Text = "Calculate Principal"
        Me.BtnPrincipal.Visible = False
        '
        'BtnRate
        '
        Me.BtnRate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnRate.Location = New System.Drawing.Point(172, 440)
        Me.BtnRate.Name = "BtnRate"
        Me.BtnRate.Size = New System.Drawing.Size(60, 20)
        Me.BtnRate.TabIndex = 8
        Me.BtnRate.TabStop = False
        Me.BtnRate.Text = "Calculate Rate"
        Me.BtnRate.Visible = False
        '
        'BtnPayment
        '
        Me.BtnPayment.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnPayment.Location = New System.Drawing.Point(276, 444)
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
        Me.BtnTerm.Location = New System.Drawing.Point(364, 440)
        Me.BtnTerm.Name = "BtnTerm"
        Me.BtnTerm.Size = New System.Drawing.Size(44, 20)
        Me.BtnTerm.TabIndex = 10
        Me.BtnTerm.TabStop = False
        Me.BtnTerm.Text = "Calculate Term"
        Me.BtnTerm.Visible = False
        '
        'TboxRateC
        '
        Me.TboxRateC.Location = New System.Drawing.Point(128, 444)
        Me.TboxRateC.MaxLength = 15
        Me.TboxRateC.Name = "TboxRateC"
        Me.TboxRateC.Size = New System.Drawing.Size(36, 20)
        Me.TboxRateC.TabIndex = 14
        Me.TboxRateC.Visible = False
        '
        'TboxPaymentC
        '
        Me.TboxPaymentC.Location = New System.Drawing.Point(244, 440)
        Me.TboxPaymentC.MaxLength = 15
        Me.TboxPaymentC.Name = "TboxPaymentC"
        Me.TboxPaymentC.Size = New System.Drawing.Size(24, 20)
        Me.TboxPaymentC.TabIndex = 15
        Me.TboxPaymentC.Visible = False
        '
        'TboxTermC
        '
        Me.TboxTermC.Location = New System.Drawing.Point(332, 440)
        Me.TboxTermC.MaxLength = 15
        Me.TboxTermC.Name = "TboxTermC"
        Me.TboxTermC.Size = New System.Drawing.Size(24, 20)
        Me.TboxTermC.TabIndex = 16
        Me.TboxTermC.Visible = False
        '
        'BtnEIR
        '
        Me.BtnEIR.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnEIR.Location = New System.Drawing.Point(320, 176)
        Me.BtnEIR.Name = "BtnEIR"
        Me.BtnEIR.Size = New System.Drawing.Size(62, 20)
        Me.BtnEIR.TabIndex = 11
        Me.BtnEIR.TabStop = False
        Me.BtnEIR.Text = "Click to calculate"
        '
        'TboxEIRC
        '
        Me.TboxEIRC.Location = New System.Drawing.Point(356, 200)
        Me.TboxEIRC.MaxLength = 15
        Me.TboxEIRC.Name = "TboxEIRC"
        Me.TboxEIRC.Size = New System.Drawing.Size(86, 20)
        Me.TboxEIRC.TabIndex = 5
        Me.TboxEIRC.Visible = False
        '
        'BtnDisplay
        '
        Me.BtnDisplay.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnDisplay.Location = New System.Drawing.Point(68, 176)
        Me.BtnDisplay.Name = "BtnDisplay"
        Me.BtnDisplay.Size = New System.Drawing.Size(56, 20)
        Me.BtnDisplay.TabIndex = 12
        Me.BtnDisplay.TabStop = False
        Me.BtnDisplay.Text = "Display/Update Schedule"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RB4)
        Me.GroupBox1.Controls.Add(Me.RB5)
        Me.GroupBox1.Controls.Add(Me.RB3)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 200)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(120, 92)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Payments Per Year"
        Me.GroupBox1.Visible = False
        '
        'RB4
        '
        Me.RB4.Checked = True
        Me.RB4.Location = New System.Drawing.Point(8, 44)
        Me.RB4.Name = "RB4"
        Me.RB4.Size = New System.Drawing.Size(94, 18)
        Me.RB4.TabIndex = 3
        Me.RB4.TabStop = True
        Me.RB4.Text = "2 semi-annual"
        '
        'RB5
        '
        Me.RB5.Location = New System.Drawing.Point(8, 16)
        Me.RB5.Name = "RB5"
        Me.RB5.Size = New System.Drawing.Size(76, 18)
        Me.RB5.TabIndex = 4
        Me.RB5.Text = "1 annual"
        '
        'RB3
        '
        Me.RB3.Location = New System.Drawing.Point(8, 70)
        Me.RB3.Name = "RB3"
        Me.RB3.Size = New System.Drawing.Size(78, 18)
        Me.RB3.TabIndex = 2
        Me.RB3.Text = "4 quarterly"
        '
        'RB2
        '
        Me.RB2.Location = New System.Drawing.Point(464, 444)
        Me.RB2.Name = "RB2"
        Me.RB2.Size = New System.Drawing.Size(56, 18)
        Me.RB2.TabIndex = 1
        Me.RB2.Text = "12 monthly"
        Me.RB2.Visible = False
        '
        'RB1
        '
        Me.RB1.Checked = True
        Me.RB1.Location = New System.Drawing.Point(10, 12)
        Me.RB1.Name = "RB1"
        Me.RB1.Size = New System.Drawing.Size(64, 16)
        Me.RB1.TabIndex = 0
        Me.RB1.TabStop = True
        Me.RB1.Text = "Income"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 305)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(240, 20)
        Me.Label1.TabIndex = 123
        Me.Label1.Tag = "SKIP"
        Me.Label1.Text = "Double click a row to view lifetime schedule. "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(248, 204)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 16)
        Me.Label2.TabIndex = 124
        Me.Label2.Text = "Effective Rate"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label2.Visible = False
        '
        'TBoxOverride
        '
        Me.TBoxOverride.Location = New System.Drawing.Point(332, 268)
        Me.TBoxOverride.MaxLength = 15
        Me.TBoxOverride.Name = "TBoxOverride"
        Me.TBoxOverride.Size = New System.Drawing.Size(86, 20)
        Me.TBoxOverride.TabIndex = 6
        Me.TBoxOverride.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(244, 272)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 16)
        Me.Label3.TabIndex = 126
        Me.Label3.Text = "Override EIR"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(240, 228)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 127
        Me.Label4.Text = "Enter any OVERRIDE effective interest rate for the schedule to use"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RB6)
        Me.GroupBox2.Controls.Add(Me.RB1)
        Me.GroupBox2.Location = New System.Drawing.Point(632, 297)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(152, 30)
        Me.GroupBox2.TabIndex = 128
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Discounts are"
        Me.GroupBox2.Visible = False
        '
        'RB6
        '
        Me.RB6.Location = New System.Drawing.Point(78, 12)
        Me.RB6.Name = "RB6"
        Me.RB6.Size = New System.Drawing.Size(68, 16)
        Me.RB6.TabIndex = 1
        Me.RB6.Text = "Expense"
        '
        'RB7
        '
        Me.RB7.Location = New System.Drawing.Point(404, 124)
        Me.RB7.Name = "RB7"
        Me.RB7.Size = New System.Drawing.Size(56, 16)
        Me.RB7.TabIndex = 133
        Me.RB7.Text = "Actual"
        Me.RB7.Visible = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(240, 248)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 16)
        Me.Label5.TabIndex = 129
        Me.Label5.Text = "(ex: 6.125)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(208, 108)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(140, 16)
        Me.Label6.TabIndex = 130
        Me.Label6.Text = "(ex:  98.64 or actual $Paid)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DP1
        '
        Me.DP1.Location = New System.Drawing.Point(300, 46)
        Me.DP1.MaxDate = New Date(2199, 12, 31, 0, 0, 0, 0)
        Me.DP1.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.DP1.Name = "DP1"
        Me.DP1.Size = New System.Drawing.Size(240, 20)
        Me.DP1.TabIndex = 131
        Me.DP1.TabStop = False
        Me.DP1.Value = New Date(2008, 2, 22, 0, 0, 0, 0)
        '
        'DP2
        '
        Me.DP2.Location = New System.Drawing.Point(208, 152)
        Me.DP2.MaxDate = New Date(2199, 12, 31, 0, 0, 0, 0)
        Me.DP2.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.DP2.Name = "DP2"
        Me.DP2.Size = New System.Drawing.Size(188, 20)
        Me.DP2.TabIndex = 132
        Me.DP2.TabStop = False
        '
        'RTB2
        '
        Me.RTB2.BackColor = System.Drawing.Color.White
        Me.RTB2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTB2.ContextMenu = Me.ContextMenu2
        Me.RTB2.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB2.ForeColor = System.Drawing.Color.Black
        Me.RTB2.Location = New System.Drawing.Point(5, 70)
        Me.RTB2.Name = "RTB2"
        Me.RTB2.ReadOnly = True
        Me.RTB2.Size = New System.Drawing.Size(472, 24)
        Me.RTB2.TabIndex = 133
        Me.RTB2.TabStop = False
        Me.RTB2.Text = "RB2 is a Paste error listing and covers this whole quadrant"
        '
        'LabelCopyRow
        '
        Me.LabelCopyRow.Location = New System.Drawing.Point(4, 46)
        Me.LabelCopyRow.Name = "LabelCopyRow"
        Me.LabelCopyRow.Size = New System.Drawing.Size(92, 18)
        Me.LabelCopyRow.TabIndex = 136
        Me.LabelCopyRow.Text = "Copied from row"
        Me.LabelCopyRow.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TboxCopyRow
        '
        Me.TboxCopyRow.Location = New System.Drawing.Point(100, 46)
        Me.TboxCopyRow.MaxLength = 15
        Me.TboxCopyRow.Name = "TboxCopyRow"
        Me.TboxCopyRow.Size = New System.Drawing.Size(30, 20)
        Me.TboxCopyRow.TabIndex = 137
        Me.TboxCopyRow.Text = "1"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(572, 46)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(160, 20)
        Me.Label8.TabIndex = 142
        Me.Label8.Tag = "SKIP"
        Me.Label8.Text = "Number of months to calculate:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelExcel
        '
        Me.LabelExcel.BackColor = System.Drawing.Color.Transparent
        Me.LabelExcel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelExcel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelExcel.ForeColor = System.Drawing.Color.Black
        Me.LabelExcel.Image = CType(resources.GetObject("LabelExcel.Image"), System.Drawing.Image)
        Me.LabelExcel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelExcel.Location = New System.Drawing.Point(546, 47)
        Me.LabelExcel.Name = "LabelExcel"
        Me.LabelExcel.Size = New System.Drawing.Size(35, 18)
        Me.LabelExcel.TabIndex = 143
        Me.LabelExcel.Text = "       Import"
        Me.LabelExcel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelExcel.Visible = False
        '
        'LabelFileName
        '
        Me.LabelFileName.BackColor = System.Drawing.Color.Transparent
        Me.LabelFileName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFileName.Location = New System.Drawing.Point(276, 305)
        Me.LabelFileName.Name = "LabelFileName"
        Me.LabelFileName.Size = New System.Drawing.Size(240, 20)
        Me.LabelFileName.TabIndex = 144
        Me.LabelFileName.Tag = "SKIP"
        Me.LabelFileName.Text = "LabelFileName"
        Me.LabelFileName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormVALREREL502Retro
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(784, 520)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.LabelFileName)
        Me.Controls.Add(Me.LabelExcel)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.CBFontSize)
        Me.Controls.Add(Me.TboxCopyRow)
        Me.Controls.Add(Me.LabelCopyRow)
        Me.Controls.Add(Me.RTB2)
        Me.Controls.Add(Me.DP2)
        Me.Controls.Add(Me.DP1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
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
        Me.Controls.Add(Me.LabelF2)
        Me.Controls.Add(Me.RB7)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.LBar2)
        Me.Controls.Add(Me.LBar3)
        Me.Controls.Add(Me.LBAR8)
        Me.Controls.Add(Me.LBar4)
        Me.Controls.Add(Me.LBar6)
        Me.Name = "FormVALREREL502Retro"
        Me.Tag = "S04"
        Me.Controls.SetChildIndex(Me.LBar6, 0)
        Me.Controls.SetChildIndex(Me.LBar4, 0)
        Me.Controls.SetChildIndex(Me.LBAR8, 0)
        Me.Controls.SetChildIndex(Me.LBar3, 0)
        Me.Controls.SetChildIndex(Me.LBar2, 0)
        Me.Controls.SetChildIndex(Me.Label7, 0)
        Me.Controls.SetChildIndex(Me.RB7, 0)
        Me.Controls.SetChildIndex(Me.LabelF2, 0)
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
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.Label5, 0)
        Me.Controls.SetChildIndex(Me.Label6, 0)
        Me.Controls.SetChildIndex(Me.DP1, 0)
        Me.Controls.SetChildIndex(Me.DP2, 0)
        Me.Controls.SetChildIndex(Me.RTB2, 0)
        Me.Controls.SetChildIndex(Me.LabelCopyRow, 0)
        Me.Controls.SetChildIndex(Me.TboxCopyRow, 0)
        Me.Controls.SetChildIndex(Me.CBFontSize, 0)
        Me.Controls.SetChildIndex(Me.Label8, 0)
        Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
        Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
        Me.Controls.SetChildIndex(Me.LabelExcel, 0)
        Me.Controls.SetChildIndex(Me.LabelFileName, 0)
        Me.PanelProgressBarContainer.ResumeLayout(False)
        Me.qBoxGraph.ResumeLayout(False)
        Me.PanelScreens.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
