Partial Public Class FormVALREREL61
    Inherits RENLAVO.MasterForm

    Friend WithEvents TboxCopyRow As System.Windows.Forms.TextBox
    Friend WithEvents LabelCopyRow As System.Windows.Forms.Label
    Friend WithEvents LabelF8 As System.Windows.Forms.Label
    Friend WithEvents LabelF9 As System.Windows.Forms.Label
    Friend WithEvents LabelF11 As System.Windows.Forms.Label
    Friend WithEvents CBFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ResourceManager1 As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormVALREREL61))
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
        Me.PanelScreens = New System.Windows.Forms.Panel
        Me.LabelF11 = New System.Windows.Forms.Label
        Me.LabelF9 = New System.Windows.Forms.Label
        Me.LabelF7 = New System.Windows.Forms.Label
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
        Me.Label7 = New System.Windows.Forms.Label
        Me.LabelF5 = New System.Windows.Forms.Label
        Me.LabelF8 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.LabelClick = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.DP1 = New System.Windows.Forms.DateTimePicker
        Me.DP2 = New System.Windows.Forms.DateTimePicker
        Me.RTB2 = New System.Windows.Forms.RichTextBox
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu
        Me.TboxCopyRow = New System.Windows.Forms.TextBox
        Me.LabelCopyRow = New System.Windows.Forms.Label
        Me.CBFontSize = New System.Windows.Forms.ComboBox
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.PanelScreens.SuspendLayout()
        Me.Panel1.SuspendLayout()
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
        Me.RTB1.Size = New System.Drawing.Size(304, 249)
        Me.RTB1.TabIndex = 96
        Me.RTB1.TabStop = False
        Me.RTB1.Text = "RTB1"
        '
        'ContextMenu1
        '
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
        Me.ListView1.HideSelection = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(780, 70)
        Me.ListView1.TabIndex = 97
        Me.ListView1.TabStop = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader0
        '
        Me.ColumnHeader0.Text = "Row"
        Me.ColumnHeader0.Width = 220
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Begin Date"
        Me.ColumnHeader1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader1.Width = 100
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Amount"
        Me.ColumnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader2.Width = 100
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Term"
        Me.ColumnHeader3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader3.Width = 50
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "ForMonth"
        Me.ColumnHeader4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader4.Width = 100
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Accumulated"
        Me.ColumnHeader5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader5.Width = 100
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "BookValue"
        Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader6.Width = 100
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Salvage"
        Me.ColumnHeader7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader7.Width = 90
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.Add(Me.LabelF11)
        Me.PanelScreens.Controls.Add(Me.LabelF9)
        Me.PanelScreens.Controls.Add(Me.LabelF7)
        Me.PanelScreens.Controls.Add(Me.LabelF4)
        Me.PanelScreens.Controls.Add(Me.LBAR8)
        Me.PanelScreens.Controls.Add(Me.LBar4)
        Me.PanelScreens.Controls.Add(Me.LBar6)
        Me.PanelScreens.Controls.Add(Me.LBar3)
        Me.PanelScreens.Controls.Add(Me.LabelF2)
        Me.PanelScreens.Controls.Add(Me.LabelF1)
        Me.PanelScreens.Controls.Add(Me.LBar2)
        Me.PanelScreens.Controls.Add(Me.LabelF3)
        Me.PanelScreens.Controls.Add(Me.LabelF6)
        Me.PanelScreens.Controls.Add(Me.Label7)
        Me.PanelScreens.Location = New System.Drawing.Point(0, 468)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(800, 44)
        Me.PanelScreens.TabIndex = 104
        '
        'LabelF11
        '
        Me.LabelF11.BackColor = System.Drawing.Color.Transparent
        Me.LabelF11.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF11.ForeColor = System.Drawing.Color.Black
        Me.LabelF11.Image = CType(ResourceManager1.GetObject("LabelF11.Image"), System.Drawing.Image)
        Me.LabelF11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF11.Location = New System.Drawing.Point(552, 2)
        Me.LabelF11.Name = "LabelF11"
        Me.LabelF11.Size = New System.Drawing.Size(88, 16)
        Me.LabelF11.TabIndex = 142
        Me.LabelF11.Text = "       Graph   F11"
        Me.LabelF11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF11.Visible = False
        '
        'LabelF9
        '
        Me.LabelF9.BackColor = System.Drawing.Color.Transparent
        Me.LabelF9.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF9.ForeColor = System.Drawing.Color.Black
        Me.LabelF9.Image = CType(ResourceManager1.GetObject("LabelF9.Image"), System.Drawing.Image)
        Me.LabelF9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF9.Location = New System.Drawing.Point(552, 22)
        Me.LabelF9.Name = "LabelF9"
        Me.LabelF9.Size = New System.Drawing.Size(96, 16)
        Me.LabelF9.TabIndex = 138
        Me.LabelF9.Text = "      Methods  F9"
        Me.LabelF9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF9.Visible = False
        '
        'LabelF7
        '
        Me.LabelF7.BackColor = System.Drawing.Color.Transparent
        Me.LabelF7.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF7.ForeColor = System.Drawing.Color.Black
        Me.LabelF7.Image = CType(ResourceManager1.GetObject("LabelF7.Image"), System.Drawing.Image)
        Me.LabelF7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF7.Location = New System.Drawing.Point(123, 12)
        Me.LabelF7.Name = "LabelF7"
        Me.LabelF7.Size = New System.Drawing.Size(104, 16)
        Me.LabelF7.TabIndex = 135
        Me.LabelF7.Text = "       Open Excel  F7"
        Me.LabelF7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF4
        '
        Me.LabelF4.BackColor = System.Drawing.Color.Transparent
        Me.LabelF4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF4.ForeColor = System.Drawing.Color.Black
        Me.LabelF4.Image = CType(ResourceManager1.GetObject("LabelF4.Image"), System.Drawing.Image)
        Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF4.Location = New System.Drawing.Point(676, 12)
        Me.LabelF4.Name = "LabelF4"
        Me.LabelF4.Size = New System.Drawing.Size(96, 16)
        Me.LabelF4.TabIndex = 89
        Me.LabelF4.Text = "       Finished  F4"
        Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBAR8
        '
        Me.LBAR8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBAR8.Location = New System.Drawing.Point(442, 0)
        Me.LBAR8.Name = "LBAR8"
        Me.LBAR8.Size = New System.Drawing.Size(3, 44)
        Me.LBAR8.TabIndex = 88
        '
        'LBar4
        '
        Me.LBar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar4.Location = New System.Drawing.Point(532, 0)
        Me.LBar4.Name = "LBar4"
        Me.LBar4.Size = New System.Drawing.Size(3, 43)
        Me.LBar4.TabIndex = 87
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(666, 0)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 44)
        Me.LBar6.TabIndex = 66
        '
        'LBar3
        '
        Me.LBar3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar3.Location = New System.Drawing.Point(355, 0)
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
        Me.LabelF2.Image = CType(ResourceManager1.GetObject("LabelF2.Image"), System.Drawing.Image)
        Me.LabelF2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF2.Location = New System.Drawing.Point(250, 12)
        Me.LabelF2.Name = "LabelF2"
        Me.LabelF2.Size = New System.Drawing.Size(92, 16)
        Me.LabelF2.TabIndex = 56
        Me.LabelF2.Text = "       Reports  F2"
        Me.LabelF2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF2.Visible = False
        '
        'LabelF1
        '
        Me.LabelF1.BackColor = System.Drawing.Color.Transparent
        Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF1.ForeColor = System.Drawing.Color.Black
        Me.LabelF1.Image = CType(ResourceManager1.GetObject("LabelF1.Image"), System.Drawing.Image)
        Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Location = New System.Drawing.Point(2, 12)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(110, 16)
        Me.LabelF1.TabIndex = 3
        Me.LabelF1.Text = "       Enlarge Help  F1"
        Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(232, 0)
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
        Me.LabelF3.Image = CType(ResourceManager1.GetObject("LabelF3.Image"), System.Drawing.Image)
        Me.LabelF3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF3.Location = New System.Drawing.Point(362, 12)
        Me.LabelF3.Name = "LabelF3"
        Me.LabelF3.Size = New System.Drawing.Size(72, 16)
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
        Me.LabelF6.Image = CType(ResourceManager1.GetObject("LabelF6.Image"), System.Drawing.Image)
        Me.LabelF6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF6.Location = New System.Drawing.Point(452, 12)
        Me.LabelF6.Name = "LabelF6"
        Me.LabelF6.Size = New System.Drawing.Size(76, 16)
        Me.LabelF6.TabIndex = 91
        Me.LabelF6.Text = "       Paste  F6"
        Me.LabelF6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(116, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(3, 44)
        Me.Label7.TabIndex = 134
        '
        'LabelF5
        '
        Me.LabelF5.BackColor = System.Drawing.Color.Transparent
        Me.LabelF5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF5.ForeColor = System.Drawing.Color.Black
        Me.LabelF5.Image = CType(ResourceManager1.GetObject("LabelF5.Image"), System.Drawing.Image)
        Me.LabelF5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF5.Location = New System.Drawing.Point(128, 432)
        Me.LabelF5.Name = "LabelF5"
        Me.LabelF5.Size = New System.Drawing.Size(84, 18)
        Me.LabelF5.TabIndex = 90
        Me.LabelF5.Text = "       Sample  F5"
        Me.LabelF5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF5.Visible = False
        '
        'LabelF8
        '
        Me.LabelF8.BackColor = System.Drawing.Color.Transparent
        Me.LabelF8.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF8.ForeColor = System.Drawing.Color.Black
        Me.LabelF8.Image = CType(ResourceManager1.GetObject("LabelF8.Image"), System.Drawing.Image)
        Me.LabelF8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF8.Location = New System.Drawing.Point(320, 424)
        Me.LabelF8.Name = "LabelF8"
        Me.LabelF8.Size = New System.Drawing.Size(112, 16)
        Me.LabelF8.TabIndex = 137
        Me.LabelF8.Text = "       Journal   F8"
        Me.LabelF8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF8.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ListView1)
        Me.Panel1.Location = New System.Drawing.Point(5, 330)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(780, 84)
        Me.Panel1.TabIndex = 106
        '
        'ToolTip1
        '
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'LabelClick
        '
        Me.LabelClick.Location = New System.Drawing.Point(124, 46)
        Me.LabelClick.Name = "LabelClick"
        Me.LabelClick.Size = New System.Drawing.Size(164, 16)
        Me.LabelClick.TabIndex = 122
        Me.LabelClick.Text = "Calculate month (dd is ignored)"
        Me.LabelClick.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Info
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 294)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(558, 20)
        Me.Label1.TabIndex = 123
        Me.Label1.Tag = "SKIP"
        Me.Label1.Text = " Double click a row to view all months.         Change the date to calculate f" & _
            "or a different month.              Number of months to calculate:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DP1
        '
        Me.DP1.Location = New System.Drawing.Point(288, 45)
        Me.DP1.MaxDate = New Date(2199, 12, 31, 0, 0, 0, 0)
        Me.DP1.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.DP1.Name = "DP1"
        Me.DP1.Size = New System.Drawing.Size(188, 20)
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
        Me.DP2.Visible = False
        '
        'RTB2
        '
        Me.RTB2.BackColor = System.Drawing.Color.White
        Me.RTB2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTB2.ContextMenu = Me.ContextMenu2
        Me.RTB2.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB2.ForeColor = System.Drawing.Color.Black
        Me.RTB2.Location = New System.Drawing.Point(5, 66)
        Me.RTB2.Name = "RTB2"
        Me.RTB2.ReadOnly = True
        Me.RTB2.Size = New System.Drawing.Size(472, 24)
        Me.RTB2.TabIndex = 133
        Me.RTB2.TabStop = False
        Me.RTB2.Text = "RB2 is a Paste error listing and covers this whole quadrant"
        '
        'ContextMenu2
        '
        '
        'TboxCopyRow
        '
        Me.TboxCopyRow.Location = New System.Drawing.Point(84, 45)
        Me.TboxCopyRow.MaxLength = 15
        Me.TboxCopyRow.Name = "TboxCopyRow"
        Me.TboxCopyRow.Size = New System.Drawing.Size(28, 20)
        Me.TboxCopyRow.TabIndex = 134
        Me.TboxCopyRow.Text = "1"
        '
        'LabelCopyRow
        '
        Me.LabelCopyRow.Location = New System.Drawing.Point(-12, 46)
        Me.LabelCopyRow.Name = "LabelCopyRow"
        Me.LabelCopyRow.Size = New System.Drawing.Size(96, 16)
        Me.LabelCopyRow.TabIndex = 135
        Me.LabelCopyRow.Text = "Copied from row"
        Me.LabelCopyRow.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CBFontSize
        '
        Me.CBFontSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBFontSize.Location = New System.Drawing.Point(568, 294)
        Me.CBFontSize.MaxDropDownItems = 50
        Me.CBFontSize.Name = "CBFontSize"
        Me.CBFontSize.Size = New System.Drawing.Size(44, 21)
        Me.CBFontSize.TabIndex = 140
        Me.CBFontSize.Text = "1"
        Me.CBFontSize.Visible = False
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FormVALREREL61
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(792, 553)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.CBFontSize)
        Me.Controls.Add(Me.DP1)
        Me.Controls.Add(Me.TboxCopyRow)
        Me.Controls.Add(Me.LabelCopyRow)
        Me.Controls.Add(Me.RTB2)
        Me.Controls.Add(Me.DP2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelClick)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PanelScreens)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.LabelF8)
        Me.Controls.Add(Me.LabelF5)
        Me.Name = "FormVALREREL61"
        Me.Tag = "S04"
        Me.PanelScreens.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#Region "Menus for this form"
    Private Sub psubMyMainMenu()

        Dim localMainMenu As New System.Windows.Forms.MainMenu

        ' Go with the common base most recent root menu, either color or not
        localMainMenu.MenuItems.Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)

        Dim mNewMenuItem, mNewPopupMenuItem As MenuItem
        With localMainMenu.MenuItems(localMainMenu.MenuItems.Count - 1).MenuItems

            .Add("Open &Excel", AddressOf btnf7_Click)
            .Add("-")
            .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
            .Add("-")

            mMenuF2 = New System.Windows.Forms.MenuItem("&Print/view a report", AddressOf btnf2_Click)
            mMenuF2.Enabled = False
            .Add(mMenuF2)

            'F3-Copy element
            mMenuF3 = New System.Windows.Forms.MenuItem("&Copy schedule", AddressOf btnf3_Click)
            mMenuF3.Enabled = False
            .Add(mMenuF3)

            .Add("-")
            mMenuF6 = New System.Windows.Forms.MenuItem("Set &Journal posting debit, credit level", AddressOf SetJVChoice_Click)
            mMenuF6.Enabled = True
            .Add(mMenuF6)
            .Add("-")

            'F5 Save input
            mMenuF5 = New System.Windows.Forms.MenuItem("&Save Input data", AddressOf btnf5_Click)
            mMenuF5.Enabled = False
            mMenuRefresh = New System.Windows.Forms.MenuItem("Refresh &Input data", AddressOf InputRefresh_Click)
            .Add(mMenuRefresh)
            .Add("-")
            .Add("E&xit", AddressOf btnEscape_Click)

            If ModCustomer.bmMarketing = True Then
                .Add("-")
                .Add("Marketing ....")
                .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
            End If


        End With

        With localMainMenu.MenuItems
            .Add(WBarEdit)
            .Add("&PasteExcel")
            localMainMenu.MenuItems(localMainMenu.MenuItems.Count - 1).MenuItems.Add("&Paste worksheet records", AddressOf btnf6_Click)

            .Add("&View")

            With localMainMenu.MenuItems(localMainMenu.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)

                mNewMenuItem = New System.Windows.Forms.MenuItem("Font: &Size only")
                ModColor.pfunModColorGetViewMenuFonts(mNewMenuItem)
                mNewMenuItem.MenuItems.RemoveAt(0)
                .Add(mNewMenuItem)
            End With

            .Add("&Help")
            With localMainMenu.MenuItems(localMainMenu.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", AddressOf btnf1_Click)
                .Add("-")
                .Add(WBarAbout)
            End With

        End With

        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(localMainMenu)

    End Sub
#End Region

End Class
