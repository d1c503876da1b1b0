<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVALREREL65
	Inherits RENLAVO.MasterForm

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"1", "Marketing", "2"}, -1, System.Drawing.Color.Black, System.Drawing.Color.White, New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
		Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"2", "Finance", "4"}, -1, System.Drawing.Color.Black, System.Drawing.Color.White, New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
		Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"3", "Operations", "11"}, -1, System.Drawing.Color.Black, System.Drawing.Color.White, New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
		Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"4", "Executive", "3"}, -1, System.Drawing.Color.Black, System.Drawing.Color.White, New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte)))
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVALREREL65))
		Me.RTB1 = New System.Windows.Forms.RichTextBox()
		Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
		Me.ListView1 = New System.Windows.Forms.ListView()
		Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
		Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
		Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
		Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader()
		Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader()
		Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader()
		Me.ListView2 = New System.Windows.Forms.ListView()
		Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
		Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
		Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader()
		Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader()
		Me.labelWhatToAllocate = New System.Windows.Forms.Label()
		Me.LabelHowToAllocate = New System.Windows.Forms.Label()
		Me.PanelScreens = New System.Windows.Forms.Panel()
		Me.LabelF7 = New System.Windows.Forms.Label()
		Me.LabelF6 = New System.Windows.Forms.Label()
		Me.LabelF4 = New System.Windows.Forms.Label()
		Me.LabelF2 = New System.Windows.Forms.Label()
		Me.LabelF1 = New System.Windows.Forms.Label()
		Me.LabelF3 = New System.Windows.Forms.Label()
		Me.LBAR8 = New System.Windows.Forms.Label()
		Me.LBar4 = New System.Windows.Forms.Label()
		Me.LBar6 = New System.Windows.Forms.Label()
		Me.LBar3 = New System.Windows.Forms.Label()
		Me.LBar2 = New System.Windows.Forms.Label()
		Me.RTB2 = New System.Windows.Forms.RichTextBox()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.Panel2 = New System.Windows.Forms.Panel()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
		Me.LblPostDate = New System.Windows.Forms.Label()
		Me.LblEffectiveDate = New System.Windows.Forms.Label()
		Me.TboxJV = New System.Windows.Forms.TextBox()
		Me.LblJV = New System.Windows.Forms.Label()
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.CheckBox1 = New System.Windows.Forms.CheckBox()
		Me.DP2 = New System.Windows.Forms.DateTimePicker()
		Me.DP1 = New System.Windows.Forms.DateTimePicker()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.TBoxNotes = New System.Windows.Forms.TextBox()
		Me.LblDemo = New System.Windows.Forms.Label()
		Me.TBoxDescription = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.PanelProgressBarContainer.SuspendLayout()
		Me.qBoxGraph.SuspendLayout()
		Me.PanelScreens.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.Panel2.SuspendLayout()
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
		Me.RTB1.Location = New System.Drawing.Point(392, 40)
		Me.RTB1.Name = "RTB1"
		Me.RTB1.ReadOnly = True
		Me.RTB1.Size = New System.Drawing.Size(393, 272)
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
		Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader5, Me.ColumnHeader8, Me.ColumnHeader7, Me.ColumnHeader10})
		Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ListView1.ForeColor = System.Drawing.Color.Black
		Me.ListView1.FullRowSelect = True
		Me.ListView1.GridLines = True
		Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
		Me.ListView1.HideSelection = False
		Me.ListView1.Location = New System.Drawing.Point(0, 0)
		Me.ListView1.Name = "ListView1"
		Me.ListView1.Size = New System.Drawing.Size(780, 66)
		Me.ListView1.TabIndex = 97
		Me.ListView1.TabStop = False
		Me.ListView1.UseCompatibleStateImageBehavior = False
		Me.ListView1.View = System.Windows.Forms.View.Details
		'
		'ColumnHeader1
		'
		Me.ColumnHeader1.Text = "A) AccountNumber"
		Me.ColumnHeader1.Width = 150
		'
		'ColumnHeader2
		'
		Me.ColumnHeader2.Text = "B) Amount"
		Me.ColumnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ColumnHeader2.Width = 150
		'
		'ColumnHeader5
		'
		Me.ColumnHeader5.Text = "C) Description"
		Me.ColumnHeader5.Width = 300
		'
		'ColumnHeader8
		'
		Me.ColumnHeader8.Text = "D"
		Me.ColumnHeader8.Width = 100
		'
		'ColumnHeader7
		'
		Me.ColumnHeader7.Text = "E"
		Me.ColumnHeader7.Width = 100
		'
		'ColumnHeader10
		'
		Me.ColumnHeader10.Text = "F"
		Me.ColumnHeader10.Width = 100
		'
		'ListView2
		'
		Me.ListView2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ListView2.BackColor = System.Drawing.Color.White
		Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader6, Me.ColumnHeader9})
		Me.ListView2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ListView2.ForeColor = System.Drawing.Color.Black
		Me.ListView2.FullRowSelect = True
		Me.ListView2.GridLines = True
		Me.ListView2.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
		Me.ListView2.HideSelection = False
		Me.ListView2.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4})
		Me.ListView2.Location = New System.Drawing.Point(0, 22)
		Me.ListView2.Name = "ListView2"
		Me.ListView2.Size = New System.Drawing.Size(384, 24)
		Me.ListView2.TabIndex = 98
		Me.ListView2.TabStop = False
		Me.ListView2.UseCompatibleStateImageBehavior = False
		Me.ListView2.View = System.Windows.Forms.View.Details
		'
		'ColumnHeader3
		'
		Me.ColumnHeader3.Text = "Row"
		Me.ColumnHeader3.Width = 40
		'
		'ColumnHeader4
		'
		Me.ColumnHeader4.Text = "A)  Recipient Name"
		Me.ColumnHeader4.Width = 210
		'
		'ColumnHeader6
		'
		Me.ColumnHeader6.Text = "B)  Allocation Units"
		Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.ColumnHeader6.Width = 125
		'
		'ColumnHeader9
		'
		Me.ColumnHeader9.Text = ""
		Me.ColumnHeader9.Width = 120
		'
		'labelWhatToAllocate
		'
		Me.labelWhatToAllocate.BackColor = System.Drawing.SystemColors.Control
		Me.labelWhatToAllocate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.labelWhatToAllocate.ForeColor = System.Drawing.SystemColors.ControlDarkDark
		Me.labelWhatToAllocate.Location = New System.Drawing.Point(562, 452)
		Me.labelWhatToAllocate.Name = "labelWhatToAllocate"
		Me.labelWhatToAllocate.Size = New System.Drawing.Size(100, 14)
		Me.labelWhatToAllocate.TabIndex = 102
		Me.labelWhatToAllocate.Tag = ""
		Me.labelWhatToAllocate.Text = " Column 1 is information only"
		Me.labelWhatToAllocate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.labelWhatToAllocate.Visible = False
		'
		'LabelHowToAllocate
		'
		Me.LabelHowToAllocate.BackColor = System.Drawing.Color.DimGray
		Me.LabelHowToAllocate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelHowToAllocate.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
		Me.LabelHowToAllocate.Location = New System.Drawing.Point(0, 6)
		Me.LabelHowToAllocate.Name = "LabelHowToAllocate"
		Me.LabelHowToAllocate.Size = New System.Drawing.Size(384, 16)
		Me.LabelHowToAllocate.TabIndex = 103
		Me.LabelHowToAllocate.Tag = "HOT"
		Me.LabelHowToAllocate.Text = " How to allocate"
		Me.LabelHowToAllocate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'PanelScreens
		'
		Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(212, 208, 200)
		Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.PanelScreens.Controls.Add(Me.LabelF7)
		Me.PanelScreens.Controls.Add(Me.LabelF6)
		Me.PanelScreens.Controls.Add(Me.LabelF4)
		Me.PanelScreens.Controls.Add(Me.LabelF2)
		Me.PanelScreens.Controls.Add(Me.LabelF1)
		Me.PanelScreens.Controls.Add(Me.LabelF3)
		Me.PanelScreens.Location = New System.Drawing.Point(0, 472)
		Me.PanelScreens.Name = "PanelScreens"
		Me.PanelScreens.Size = New System.Drawing.Size(800, 38)
		Me.PanelScreens.TabIndex = 104
		'
		'LabelF7
		'
		Me.LabelF7.BackColor = System.Drawing.Color.Transparent
		Me.LabelF7.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.LabelF7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelF7.ForeColor = System.Drawing.Color.Black
		Me.LabelF7.Image = CType(resources.GetObject("LabelF7.Image"), System.Drawing.Image)
		Me.LabelF7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF7.Location = New System.Drawing.Point(550, 10)
		Me.LabelF7.Name = "LabelF7"
		Me.LabelF7.Size = New System.Drawing.Size(92, 18)
		Me.LabelF7.TabIndex = 91
		Me.LabelF7.Text = "       Reports  F7"
		Me.LabelF7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF7.Visible = False
		'
		'LabelF6
		'
		Me.LabelF6.BackColor = System.Drawing.Color.Transparent
		Me.LabelF6.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.LabelF6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelF6.ForeColor = System.Drawing.Color.Black
		Me.LabelF6.Image = CType(resources.GetObject("LabelF6.Image"), System.Drawing.Image)
		Me.LabelF6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF6.Location = New System.Drawing.Point(392, 10)
		Me.LabelF6.Name = "LabelF6"
		Me.LabelF6.Size = New System.Drawing.Size(152, 16)
		Me.LabelF6.TabIndex = 90
		Me.LabelF6.Text = "       Allocation Methods  F6"
		Me.LabelF6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF6.Visible = False
		'
		'LabelF4
		'
		Me.LabelF4.BackColor = System.Drawing.Color.Transparent
		Me.LabelF4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.LabelF4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelF4.ForeColor = System.Drawing.Color.Black
		Me.LabelF4.Image = CType(resources.GetObject("LabelF4.Image"), System.Drawing.Image)
		Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF4.Location = New System.Drawing.Point(650, 10)
		Me.LabelF4.Name = "LabelF4"
		Me.LabelF4.Size = New System.Drawing.Size(136, 16)
		Me.LabelF4.TabIndex = 85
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
		Me.LabelF2.Location = New System.Drawing.Point(124, 10)
		Me.LabelF2.Name = "LabelF2"
		Me.LabelF2.Size = New System.Drawing.Size(120, 16)
		Me.LabelF2.TabIndex = 56
		Me.LabelF2.Text = "       Paste Records  F2"
		Me.LabelF2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'LabelF1
		'
		Me.LabelF1.BackColor = System.Drawing.Color.Transparent
		Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LabelF1.ForeColor = System.Drawing.Color.Black
		Me.LabelF1.Image = CType(resources.GetObject("LabelF1.Image"), System.Drawing.Image)
		Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF1.Location = New System.Drawing.Point(4, 10)
		Me.LabelF1.Name = "LabelF1"
		Me.LabelF1.Size = New System.Drawing.Size(112, 16)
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
		Me.LabelF3.Location = New System.Drawing.Point(260, 10)
		Me.LabelF3.Name = "LabelF3"
		Me.LabelF3.Size = New System.Drawing.Size(112, 16)
		Me.LabelF3.TabIndex = 86
		Me.LabelF3.Text = "       Use Previous  F3"
		Me.LabelF3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelF3.Visible = False
		'
		'LBAR8
		'
		Me.LBAR8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LBAR8.Location = New System.Drawing.Point(410, 427)
		Me.LBAR8.Name = "LBAR8"
		Me.LBAR8.Size = New System.Drawing.Size(4, 37)
		Me.LBAR8.TabIndex = 88
		Me.LBAR8.Visible = False
		'
		'LBar4
		'
		Me.LBar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LBar4.Location = New System.Drawing.Point(420, 423)
		Me.LBar4.Name = "LBar4"
		Me.LBar4.Size = New System.Drawing.Size(3, 37)
		Me.LBar4.TabIndex = 87
		Me.LBar4.Visible = False
		'
		'LBar6
		'
		Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LBar6.Location = New System.Drawing.Point(429, 423)
		Me.LBar6.Name = "LBar6"
		Me.LBar6.Size = New System.Drawing.Size(3, 37)
		Me.LBar6.TabIndex = 66
		Me.LBar6.Visible = False
		'
		'LBar3
		'
		Me.LBar3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LBar3.Location = New System.Drawing.Point(404, 429)
		Me.LBar3.Name = "LBar3"
		Me.LBar3.Size = New System.Drawing.Size(2, 37)
		Me.LBar3.TabIndex = 58
		Me.LBar3.Visible = False
		'
		'LBar2
		'
		Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.LBar2.Location = New System.Drawing.Point(403, 427)
		Me.LBar2.Name = "LBar2"
		Me.LBar2.Size = New System.Drawing.Size(3, 37)
		Me.LBar2.TabIndex = 55
		Me.LBar2.Visible = False
		'
		'RTB2
		'
		Me.RTB2.BackColor = System.Drawing.Color.White
		Me.RTB2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.RTB2.ContextMenu = Me.ContextMenu1
		Me.RTB2.Cursor = System.Windows.Forms.Cursors.Default
		Me.RTB2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.RTB2.ForeColor = System.Drawing.Color.Black
		Me.RTB2.Location = New System.Drawing.Point(455, 444)
		Me.RTB2.Name = "RTB2"
		Me.RTB2.ReadOnly = True
		Me.RTB2.Size = New System.Drawing.Size(88, 24)
		Me.RTB2.TabIndex = 105
		Me.RTB2.TabStop = False
		Me.RTB2.Text = "RTB2"
		Me.RTB2.Visible = False
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.ListView1)
		Me.Panel1.Location = New System.Drawing.Point(5, 324)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(780, 80)
		Me.Panel1.TabIndex = 106
		'
		'Panel2
		'
		Me.Panel2.Controls.Add(Me.LabelHowToAllocate)
		Me.Panel2.Controls.Add(Me.ListView2)
		Me.Panel2.Location = New System.Drawing.Point(8, 416)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(388, 56)
		Me.Panel2.TabIndex = 107
		Me.Panel2.Visible = False
		'
		'OpenFileDialog1
		'
		Me.OpenFileDialog1.RestoreDirectory = True
		'
		'LblPostDate
		'
		Me.LblPostDate.Location = New System.Drawing.Point(44, 52)
		Me.LblPostDate.Name = "LblPostDate"
		Me.LblPostDate.Size = New System.Drawing.Size(228, 16)
		Me.LblPostDate.TabIndex = 110
		Me.LblPostDate.Text = "Posting date (usually today)"
		Me.LblPostDate.TextAlign = System.Drawing.ContentAlignment.BottomRight
		'
		'LblEffectiveDate
		'
		Me.LblEffectiveDate.Location = New System.Drawing.Point(4, 88)
		Me.LblEffectiveDate.Name = "LblEffectiveDate"
		Me.LblEffectiveDate.Size = New System.Drawing.Size(272, 40)
		Me.LblEffectiveDate.TabIndex = 112
		Me.LblEffectiveDate.Text = "Effective date (usually today).  Applicable only if your general ledger upload format supports effective dating to a previous day or month"
		Me.LblEffectiveDate.TextAlign = System.Drawing.ContentAlignment.BottomRight
		'
		'TboxJV
		'
		Me.TboxJV.BackColor = System.Drawing.SystemColors.ActiveCaptionText
		Me.TboxJV.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.TboxJV.ContextMenu = Me.ContextMenu1
		Me.TboxJV.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TboxJV.Location = New System.Drawing.Point(582, 412)
		Me.TboxJV.MaxLength = 50
		Me.TboxJV.Name = "TboxJV"
		Me.TboxJV.Size = New System.Drawing.Size(100, 20)
		Me.TboxJV.TabIndex = 2
		Me.TboxJV.Visible = False
		'
		'LblJV
		'
		Me.LblJV.Location = New System.Drawing.Point(444, 416)
		Me.LblJV.Name = "LblJV"
		Me.LblJV.Size = New System.Drawing.Size(132, 16)
		Me.LblJV.TabIndex = 114
		Me.LblJV.Text = "Journal Voucher Number"
		Me.LblJV.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.LblJV.Visible = False
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.CheckBox1)
		Me.GroupBox1.Controls.Add(Me.DP2)
		Me.GroupBox1.Controls.Add(Me.LblPostDate)
		Me.GroupBox1.Controls.Add(Me.LblEffectiveDate)
		Me.GroupBox1.Controls.Add(Me.DP1)
		Me.GroupBox1.Controls.Add(Me.Label2)
		Me.GroupBox1.Controls.Add(Me.TBoxNotes)
		Me.GroupBox1.Location = New System.Drawing.Point(4, 40)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(384, 276)
		Me.GroupBox1.TabIndex = 116
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Create general ledger import file"
		'
		'CheckBox1
		'
		Me.CheckBox1.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.CheckBox1.Location = New System.Drawing.Point(12, 16)
		Me.CheckBox1.Name = "CheckBox1"
		Me.CheckBox1.Size = New System.Drawing.Size(368, 20)
		Me.CheckBox1.TabIndex = 120
		Me.CheckBox1.Text = "Reverse Debits and Credits = No"
		Me.CheckBox1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'DP2
		'
		Me.DP2.Format = System.Windows.Forms.DateTimePickerFormat.Short
		Me.DP2.Location = New System.Drawing.Point(280, 86)
		Me.DP2.MaxDate = New Date(2199, 12, 31, 0, 0, 0, 0)
		Me.DP2.MinDate = New Date(2007, 1, 1, 0, 0, 0, 0)
		Me.DP2.Name = "DP2"
		Me.DP2.Size = New System.Drawing.Size(100, 20)
		Me.DP2.TabIndex = 1
		'
		'DP1
		'
		Me.DP1.Format = System.Windows.Forms.DateTimePickerFormat.Short
		Me.DP1.Location = New System.Drawing.Point(280, 50)
		Me.DP1.MaxDate = New Date(2199, 12, 31, 0, 0, 0, 0)
		Me.DP1.MinDate = New Date(2007, 1, 1, 0, 0, 0, 0)
		Me.DP1.Name = "DP1"
		Me.DP1.Size = New System.Drawing.Size(100, 20)
		Me.DP1.TabIndex = 0
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(4, 136)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(283, 16)
		Me.Label2.TabIndex = 120
		Me.Label2.Text = "Notes: Enter reminder notes for yourself, below."
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'TBoxNotes
		'
		Me.TBoxNotes.Location = New System.Drawing.Point(4, 156)
		Me.TBoxNotes.Multiline = True
		Me.TBoxNotes.Name = "TBoxNotes"
		Me.TBoxNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.TBoxNotes.Size = New System.Drawing.Size(372, 116)
		Me.TBoxNotes.TabIndex = 4
		Me.TBoxNotes.Text = "Reminder notes"
		'
		'LblDemo
		'
		Me.LblDemo.BackColor = System.Drawing.SystemColors.Control
		Me.LblDemo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.LblDemo.ForeColor = System.Drawing.SystemColors.ControlDarkDark
		Me.LblDemo.Location = New System.Drawing.Point(692, 414)
		Me.LblDemo.Name = "LblDemo"
		Me.LblDemo.Size = New System.Drawing.Size(84, 20)
		Me.LblDemo.TabIndex = 121
		Me.LblDemo.Tag = ""
		Me.LblDemo.Text = "lbldemo - click f3 to use previous..."
		Me.LblDemo.Visible = False
		'
		'TBoxDescription
		'
		Me.TBoxDescription.BackColor = System.Drawing.SystemColors.ActiveCaptionText
		Me.TBoxDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.TBoxDescription.ContextMenu = Me.ContextMenu1
		Me.TBoxDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.TBoxDescription.Location = New System.Drawing.Point(668, 444)
		Me.TBoxDescription.MaxLength = 100
		Me.TBoxDescription.Name = "TBoxDescription"
		Me.TBoxDescription.Size = New System.Drawing.Size(104, 20)
		Me.TBoxDescription.TabIndex = 3
		Me.TBoxDescription.Visible = False
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(530, 436)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(132, 16)
		Me.Label1.TabIndex = 119
		Me.Label1.Text = "-  Posting Description  -"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.Label1.Visible = False
		'
		'FormVALREREL65
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(784, 541)
		Me.ContextMenu = Me.ContextMenu1
		Me.Controls.Add(Me.LBar4)
		Me.Controls.Add(Me.LBAR8)
		Me.Controls.Add(Me.LBar6)
		Me.Controls.Add(Me.LBar3)
		Me.Controls.Add(Me.LBar2)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.Panel2)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.RTB2)
		Me.Controls.Add(Me.PanelScreens)
		Me.Controls.Add(Me.RTB1)
		Me.Controls.Add(Me.LblJV)
		Me.Controls.Add(Me.TboxJV)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.TBoxDescription)
		Me.Controls.Add(Me.LblDemo)
		Me.Controls.Add(Me.labelWhatToAllocate)
		Me.Name = "FormVALREREL65"
		Me.Tag = "S04"
		Me.Controls.SetChildIndex(Me.labelWhatToAllocate, 0)
		Me.Controls.SetChildIndex(Me.LblDemo, 0)
		Me.Controls.SetChildIndex(Me.TBoxDescription, 0)
		Me.Controls.SetChildIndex(Me.Label1, 0)
		Me.Controls.SetChildIndex(Me.TboxJV, 0)
		Me.Controls.SetChildIndex(Me.LblJV, 0)
		Me.Controls.SetChildIndex(Me.RTB1, 0)
		Me.Controls.SetChildIndex(Me.PanelScreens, 0)
		Me.Controls.SetChildIndex(Me.RTB2, 0)
		Me.Controls.SetChildIndex(Me.Panel1, 0)
		Me.Controls.SetChildIndex(Me.Panel2, 0)
		Me.Controls.SetChildIndex(Me.GroupBox1, 0)
		Me.Controls.SetChildIndex(Me.LBar2, 0)
		Me.Controls.SetChildIndex(Me.LBar3, 0)
		Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
		Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
		Me.Controls.SetChildIndex(Me.LBar6, 0)
		Me.Controls.SetChildIndex(Me.LBAR8, 0)
		Me.Controls.SetChildIndex(Me.LBar4, 0)
		Me.PanelProgressBarContainer.ResumeLayout(False)
		Me.qBoxGraph.ResumeLayout(False)
		Me.PanelScreens.ResumeLayout(False)
		Me.Panel1.ResumeLayout(False)
		Me.Panel2.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

	Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
	Friend WithEvents ListView1 As System.Windows.Forms.ListView
	Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ListView2 As System.Windows.Forms.ListView
	Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
	Friend WithEvents labelWhatToAllocate As System.Windows.Forms.Label
	Friend WithEvents LabelHowToAllocate As System.Windows.Forms.Label
	Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
	Friend WithEvents PanelScreens As System.Windows.Forms.Panel
	Friend WithEvents LBAR8 As System.Windows.Forms.Label
	Friend WithEvents LBar4 As System.Windows.Forms.Label
	Friend WithEvents LabelF3 As System.Windows.Forms.Label
	Friend WithEvents LabelF4 As System.Windows.Forms.Label
	Friend WithEvents LBar6 As System.Windows.Forms.Label
	Friend WithEvents LBar3 As System.Windows.Forms.Label
	Friend WithEvents LabelF2 As System.Windows.Forms.Label
	Friend WithEvents LabelF1 As System.Windows.Forms.Label
	Friend WithEvents LBar2 As System.Windows.Forms.Label
	Friend WithEvents RTB2 As System.Windows.Forms.RichTextBox
	Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
	Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
	Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
	Friend WithEvents LblPostDate As System.Windows.Forms.Label
	Friend WithEvents LblEffectiveDate As System.Windows.Forms.Label
	Friend WithEvents TboxJV As System.Windows.Forms.TextBox
	Friend WithEvents LblJV As System.Windows.Forms.Label
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
	Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents TBoxDescription As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents TBoxNotes As System.Windows.Forms.TextBox
    Friend WithEvents LabelF6 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents LabelF7 As Label
    Friend WithEvents LblDemo As Label
End Class
