Partial Public Class SetupEdit
    Inherits MasterForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetupEdit))
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.lblHeading = New System.Windows.Forms.Label()
        Me.lblKeyin = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader()
        Me.lblclick1 = New System.Windows.Forms.Label()
        Me.lblClick2 = New System.Windows.Forms.Label()
        Me.lblDemo = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.RTB1 = New System.Windows.Forms.RichTextBox()
        Me.lblRTB1 = New System.Windows.Forms.Label()
        Me.lblF5Cover = New System.Windows.Forms.Label()
        Me.TboxMRDelete = New System.Windows.Forms.TextBox()
        Me.PanelScreens = New System.Windows.Forms.Panel()
        Me.LabelViewAll = New System.Windows.Forms.Label()
        Me.LabelAutoPaste = New System.Windows.Forms.Label()
        Me.LabelTrialBalance = New System.Windows.Forms.Label()
        Me.lblChangesDelete = New System.Windows.Forms.Label()
        Me.lblChangesEdit = New System.Windows.Forms.Label()
        Me.lblChangesNew = New System.Windows.Forms.Label()
        Me.LabelSaveStay = New System.Windows.Forms.Label()
        Me.LabelEsc = New System.Windows.Forms.Label()
        Me.LabelF4 = New System.Windows.Forms.Label()
        Me.LabelDeleteSeveral = New System.Windows.Forms.Label()
        Me.LabelF9 = New System.Windows.Forms.Label()
        Me.LabelF7 = New System.Windows.Forms.Label()
        Me.LabelF6 = New System.Windows.Forms.Label()
        Me.LabelF5 = New System.Windows.Forms.Label()
        Me.LabelF2 = New System.Windows.Forms.Label()
        Me.Lbar7 = New System.Windows.Forms.Label()
        Me.lblRecordCount = New System.Windows.Forms.Label()
        Me.lblRow = New System.Windows.Forms.Label()
        Me.Lbar5 = New System.Windows.Forms.Label()
        Me.Lbar4 = New System.Windows.Forms.Label()
        Me.LabelApply = New System.Windows.Forms.Label()
        Me.LblClickHeaderToSort = New System.Windows.Forms.Label()
        Me.LabelF8 = New System.Windows.Forms.Label()
        Me.lblRowNumber = New System.Windows.Forms.Label()
        Me.LBar9 = New System.Windows.Forms.Label()
        Me.Lbar8 = New System.Windows.Forms.Label()
        Me.LBar6 = New System.Windows.Forms.Label()
        Me.LBar1 = New System.Windows.Forms.Label()
        Me.LBar2 = New System.Windows.Forms.Label()
        Me.LabelF1 = New System.Windows.Forms.Label()
        Me.LabelCreate = New System.Windows.Forms.Label()
        Me.LabelEdit = New System.Windows.Forms.Label()
        Me.LabelDelete = New System.Windows.Forms.Label()
        Me.LabelIDList = New System.Windows.Forms.Label()
        Me.LabelSSDemoMessage = New System.Windows.Forms.Label()
        Me.LabelHideLabels = New System.Windows.Forms.Label()
        Me.LBarListView = New System.Windows.Forms.Label()
        Me.PanelProgressBarContainer.SuspendLayout()
        Me.qBoxGraph.SuspendLayout()
        Me.PanelScreens.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblHeading
        '
        Me.lblHeading.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblHeading.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.Location = New System.Drawing.Point(48, 444)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(160, 16)
        Me.lblHeading.TabIndex = 0
        Me.lblHeading.Text = "Right click, Help to add/convert existing records"
        Me.lblHeading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblHeading.Visible = False
        '
        'lblKeyin
        '
        Me.lblKeyin.BackColor = System.Drawing.Color.Transparent
        Me.lblKeyin.ContextMenu = Me.ContextMenu1
        Me.lblKeyin.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblKeyin.ForeColor = System.Drawing.Color.Black
        Me.lblKeyin.Location = New System.Drawing.Point(2, 104)
        Me.lblKeyin.Name = "lblKeyin"
        Me.lblKeyin.Size = New System.Drawing.Size(562, 14)
        Me.lblKeyin.TabIndex = 19
        Me.lblKeyin.Text = " Keyin ID to find:"
        Me.lblKeyin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9})
        Me.ListView1.ContextMenu = Me.ContextMenu1
        Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.Color.Black
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(0, 106)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(799, 72)
        Me.ListView1.TabIndex = 0
        Me.ListView1.TabStop = False
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Action"
        Me.ColumnHeader1.Width = 46
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "ID"
        Me.ColumnHeader2.Width = 46
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "F\1"
        Me.ColumnHeader3.Width = 205
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "F\2"
        Me.ColumnHeader4.Width = 165
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "F\3"
        Me.ColumnHeader5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader5.Width = 68
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "F\4"
        Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader6.Width = 80
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "F\26"
        Me.ColumnHeader7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader7.Width = 80
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "F\9"
        Me.ColumnHeader8.Width = 110
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "F\12"
        Me.ColumnHeader9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader9.Width = 80
        '
        'lblclick1
        '
        Me.lblclick1.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblclick1.Location = New System.Drawing.Point(24, 496)
        Me.lblclick1.Name = "lblclick1"
        Me.lblclick1.Size = New System.Drawing.Size(96, 16)
        Me.lblclick1.TabIndex = 21
        Me.lblclick1.Text = "For LblKeyinClick"
        Me.lblclick1.Visible = False
        '
        'lblClick2
        '
        Me.lblClick2.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblClick2.Location = New System.Drawing.Point(136, 496)
        Me.lblClick2.Name = "lblClick2"
        Me.lblClick2.Size = New System.Drawing.Size(144, 16)
        Me.lblClick2.TabIndex = 22
        Me.lblClick2.Text = "For QuickHelp Convert click"
        Me.lblClick2.Visible = False
        '
        'lblDemo
        '
        Me.lblDemo.BackColor = System.Drawing.SystemColors.Info
        Me.lblDemo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDemo.Location = New System.Drawing.Point(368, 120)
        Me.lblDemo.Name = "lblDemo"
        Me.lblDemo.Size = New System.Drawing.Size(80, 16)
        Me.lblDemo.TabIndex = 23
        Me.lblDemo.Text = "lblDemo"
        Me.lblDemo.Visible = False
        '
        'RTB1
        '
        Me.RTB1.BackColor = System.Drawing.Color.White
        Me.RTB1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTB1.ContextMenu = Me.ContextMenu1
        Me.RTB1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB1.ForeColor = System.Drawing.Color.Black
        Me.RTB1.Location = New System.Drawing.Point(300, 456)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(396, 36)
        Me.RTB1.TabIndex = 36
        Me.RTB1.TabStop = False
        Me.RTB1.Text = "RTB1"
        Me.RTB1.Visible = False
        '
        'lblRTB1
        '
        Me.lblRTB1.BackColor = System.Drawing.Color.Gray
        Me.lblRTB1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRTB1.ContextMenu = Me.ContextMenu1
        Me.lblRTB1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRTB1.ForeColor = System.Drawing.Color.White
        Me.lblRTB1.Location = New System.Drawing.Point(320, 500)
        Me.lblRTB1.Name = "lblRTB1"
        Me.lblRTB1.Size = New System.Drawing.Size(84, 16)
        Me.lblRTB1.TabIndex = 37
        Me.lblRTB1.Tag = "SKIP qsubSetForm"
        Me.lblRTB1.Text = "click here to close Demo Note"
        Me.lblRTB1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblRTB1.Visible = False
        '
        'lblF5Cover
        '
        Me.lblF5Cover.BackColor = System.Drawing.Color.Transparent
        Me.lblF5Cover.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblF5Cover.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblF5Cover.Location = New System.Drawing.Point(4, 2)
        Me.lblF5Cover.Name = "lblF5Cover"
        Me.lblF5Cover.Size = New System.Drawing.Size(420, 16)
        Me.lblF5Cover.TabIndex = 38
        Me.lblF5Cover.Tag = ""
        Me.lblF5Cover.Text = "Click an icon, press a function key on the keyboard or, to edit, double click an" &
    "y row."
        Me.lblF5Cover.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TboxMRDelete
        '
        Me.TboxMRDelete.BackColor = System.Drawing.Color.White
        Me.TboxMRDelete.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TboxMRDelete.ContextMenu = Me.ContextMenu1
        Me.TboxMRDelete.ForeColor = System.Drawing.Color.Black
        Me.TboxMRDelete.Location = New System.Drawing.Point(8, 404)
        Me.TboxMRDelete.Multiline = True
        Me.TboxMRDelete.Name = "TboxMRDelete"
        Me.TboxMRDelete.ReadOnly = True
        Me.TboxMRDelete.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TboxMRDelete.Size = New System.Drawing.Size(228, 20)
        Me.TboxMRDelete.TabIndex = 43
        Me.TboxMRDelete.TabStop = False
        Me.TboxMRDelete.Tag = "SKIP"
        Me.TboxMRDelete.Text = "TboxMRDelete"
        Me.TboxMRDelete.Visible = False
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.Add(Me.LabelViewAll)
        Me.PanelScreens.Controls.Add(Me.LabelAutoPaste)
        Me.PanelScreens.Controls.Add(Me.LabelTrialBalance)
        Me.PanelScreens.Controls.Add(Me.lblChangesDelete)
        Me.PanelScreens.Controls.Add(Me.lblChangesEdit)
        Me.PanelScreens.Controls.Add(Me.lblChangesNew)
        Me.PanelScreens.Controls.Add(Me.LabelSaveStay)
        Me.PanelScreens.Controls.Add(Me.LabelEsc)
        Me.PanelScreens.Controls.Add(Me.LabelF4)
        Me.PanelScreens.Controls.Add(Me.LabelDeleteSeveral)
        Me.PanelScreens.Controls.Add(Me.LabelF9)
        Me.PanelScreens.Controls.Add(Me.LabelF7)
        Me.PanelScreens.Controls.Add(Me.LabelF6)
        Me.PanelScreens.Controls.Add(Me.LabelF5)
        Me.PanelScreens.Controls.Add(Me.LabelF2)
        Me.PanelScreens.Controls.Add(Me.Lbar7)
        Me.PanelScreens.Controls.Add(Me.lblRecordCount)
        Me.PanelScreens.Controls.Add(Me.lblRow)
        Me.PanelScreens.Controls.Add(Me.Lbar5)
        Me.PanelScreens.Controls.Add(Me.Lbar4)
        Me.PanelScreens.Controls.Add(Me.lblKeyin)
        Me.PanelScreens.Controls.Add(Me.lblF5Cover)
        Me.PanelScreens.Controls.Add(Me.LabelApply)
        Me.PanelScreens.Controls.Add(Me.LblClickHeaderToSort)
        Me.PanelScreens.Controls.Add(Me.LabelF8)
        Me.PanelScreens.Location = New System.Drawing.Point(-1, 200)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(798, 122)
        Me.PanelScreens.TabIndex = 44
        '
        'LabelViewAll
        '
        Me.LabelViewAll.BackColor = System.Drawing.Color.Transparent
        Me.LabelViewAll.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelViewAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelViewAll.ForeColor = System.Drawing.Color.Black
        Me.LabelViewAll.Image = CType(resources.GetObject("LabelViewAll.Image"), System.Drawing.Image)
        Me.LabelViewAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelViewAll.Location = New System.Drawing.Point(498, 64)
        Me.LabelViewAll.Name = "LabelViewAll"
        Me.LabelViewAll.Size = New System.Drawing.Size(106, 16)
        Me.LabelViewAll.TabIndex = 90
        Me.LabelViewAll.Text = "       View All Fields"
        Me.LabelViewAll.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelAutoPaste
        '
        Me.LabelAutoPaste.BackColor = System.Drawing.Color.Transparent
        Me.LabelAutoPaste.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelAutoPaste.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelAutoPaste.ForeColor = System.Drawing.Color.Black
        Me.LabelAutoPaste.Image = CType(resources.GetObject("LabelAutoPaste.Image"), System.Drawing.Image)
        Me.LabelAutoPaste.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelAutoPaste.Location = New System.Drawing.Point(496, 44)
        Me.LabelAutoPaste.Name = "LabelAutoPaste"
        Me.LabelAutoPaste.Size = New System.Drawing.Size(108, 16)
        Me.LabelAutoPaste.TabIndex = 89
        Me.LabelAutoPaste.Text = "        AutoPaste"
        Me.LabelAutoPaste.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelTrialBalance
        '
        Me.LabelTrialBalance.BackColor = System.Drawing.Color.Transparent
        Me.LabelTrialBalance.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelTrialBalance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTrialBalance.ForeColor = System.Drawing.Color.Black
        Me.LabelTrialBalance.Image = CType(resources.GetObject("LabelTrialBalance.Image"), System.Drawing.Image)
        Me.LabelTrialBalance.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelTrialBalance.Location = New System.Drawing.Point(497, 24)
        Me.LabelTrialBalance.Name = "LabelTrialBalance"
        Me.LabelTrialBalance.Size = New System.Drawing.Size(115, 16)
        Me.LabelTrialBalance.TabIndex = 88
        Me.LabelTrialBalance.Text = "       Trial Balance Report"
        Me.LabelTrialBalance.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblChangesDelete
        '
        Me.lblChangesDelete.BackColor = System.Drawing.Color.Transparent
        Me.lblChangesDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChangesDelete.Location = New System.Drawing.Point(700, 84)
        Me.lblChangesDelete.Name = "lblChangesDelete"
        Me.lblChangesDelete.Size = New System.Drawing.Size(88, 14)
        Me.lblChangesDelete.TabIndex = 80
        Me.lblChangesDelete.Text = "To Delete:"
        Me.lblChangesDelete.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblChangesDelete.Visible = False
        '
        'lblChangesEdit
        '
        Me.lblChangesEdit.BackColor = System.Drawing.Color.Transparent
        Me.lblChangesEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChangesEdit.Location = New System.Drawing.Point(612, 85)
        Me.lblChangesEdit.Name = "lblChangesEdit"
        Me.lblChangesEdit.Size = New System.Drawing.Size(80, 14)
        Me.lblChangesEdit.TabIndex = 79
        Me.lblChangesEdit.Text = "Edits: "
        Me.lblChangesEdit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblChangesEdit.Visible = False
        '
        'lblChangesNew
        '
        Me.lblChangesNew.BackColor = System.Drawing.Color.Transparent
        Me.lblChangesNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChangesNew.Location = New System.Drawing.Point(432, 4)
        Me.lblChangesNew.Name = "lblChangesNew"
        Me.lblChangesNew.Size = New System.Drawing.Size(64, 14)
        Me.lblChangesNew.TabIndex = 78
        Me.lblChangesNew.Text = "New: 0"
        Me.lblChangesNew.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblChangesNew.Visible = False
        '
        'LabelSaveStay
        '
        Me.LabelSaveStay.BackColor = System.Drawing.Color.Transparent
        Me.LabelSaveStay.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelSaveStay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSaveStay.ForeColor = System.Drawing.Color.Black
        Me.LabelSaveStay.Image = CType(resources.GetObject("LabelSaveStay.Image"), System.Drawing.Image)
        Me.LabelSaveStay.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelSaveStay.Location = New System.Drawing.Point(604, 48)
        Me.LabelSaveStay.Name = "LabelSaveStay"
        Me.LabelSaveStay.Size = New System.Drawing.Size(152, 16)
        Me.LabelSaveStay.TabIndex = 75
        Me.LabelSaveStay.Text = "      Update (save) Master File"
        Me.LabelSaveStay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelEsc
        '
        Me.LabelEsc.BackColor = System.Drawing.Color.Transparent
        Me.LabelEsc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelEsc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEsc.ForeColor = System.Drawing.Color.Black
        Me.LabelEsc.Image = CType(resources.GetObject("LabelEsc.Image"), System.Drawing.Image)
        Me.LabelEsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Location = New System.Drawing.Point(610, 25)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(184, 16)
        Me.LabelEsc.TabIndex = 74
        Me.LabelEsc.Text = "      Escape"
        Me.LabelEsc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF4
        '
        Me.LabelF4.BackColor = System.Drawing.Color.Transparent
        Me.LabelF4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF4.ForeColor = System.Drawing.Color.Black
        Me.LabelF4.Image = CType(resources.GetObject("LabelF4.Image"), System.Drawing.Image)
        Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF4.Location = New System.Drawing.Point(610, 2)
        Me.LabelF4.Name = "LabelF4"
        Me.LabelF4.Size = New System.Drawing.Size(184, 16)
        Me.LabelF4.TabIndex = 72
        Me.LabelF4.Text = "      Finished. Update and close. F4"
        Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelDeleteSeveral
        '
        Me.LabelDeleteSeveral.BackColor = System.Drawing.Color.Transparent
        Me.LabelDeleteSeveral.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelDeleteSeveral.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDeleteSeveral.ForeColor = System.Drawing.Color.Black
        Me.LabelDeleteSeveral.Image = CType(resources.GetObject("LabelDeleteSeveral.Image"), System.Drawing.Image)
        Me.LabelDeleteSeveral.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelDeleteSeveral.Location = New System.Drawing.Point(368, 82)
        Me.LabelDeleteSeveral.Name = "LabelDeleteSeveral"
        Me.LabelDeleteSeveral.Size = New System.Drawing.Size(122, 16)
        Me.LabelDeleteSeveral.TabIndex = 69
        Me.LabelDeleteSeveral.Text = "      Flag several"
        Me.LabelDeleteSeveral.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF9
        '
        Me.LabelF9.BackColor = System.Drawing.Color.Transparent
        Me.LabelF9.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF9.ForeColor = System.Drawing.Color.Black
        Me.LabelF9.Image = CType(resources.GetObject("LabelF9.Image"), System.Drawing.Image)
        Me.LabelF9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF9.Location = New System.Drawing.Point(0, 82)
        Me.LabelF9.Name = "LabelF9"
        Me.LabelF9.Size = New System.Drawing.Size(364, 16)
        Me.LabelF9.TabIndex = 68
        Me.LabelF9.Text = "      To delete a record, first click the record to delete"
        Me.LabelF9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF7
        '
        Me.LabelF7.BackColor = System.Drawing.Color.Transparent
        Me.LabelF7.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF7.ForeColor = System.Drawing.Color.Black
        Me.LabelF7.Image = CType(resources.GetObject("LabelF7.Image"), System.Drawing.Image)
        Me.LabelF7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF7.Location = New System.Drawing.Point(0, 62)
        Me.LabelF7.Name = "LabelF7"
        Me.LabelF7.Size = New System.Drawing.Size(364, 16)
        Me.LabelF7.TabIndex = 63
        Me.LabelF7.Text = "      To edit a record, double click the record to edit"
        Me.LabelF7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF6
        '
        Me.LabelF6.BackColor = System.Drawing.Color.Transparent
        Me.LabelF6.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF6.ForeColor = System.Drawing.Color.Black
        Me.LabelF6.Image = CType(resources.GetObject("LabelF6.Image"), System.Drawing.Image)
        Me.LabelF6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF6.Location = New System.Drawing.Point(0, 20)
        Me.LabelF6.Name = "LabelF6"
        Me.LabelF6.Size = New System.Drawing.Size(488, 16)
        Me.LabelF6.TabIndex = 56
        Me.LabelF6.Text = "      F6  Add a new record as a copy of the Default record"
        Me.LabelF6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF5
        '
        Me.LabelF5.BackColor = System.Drawing.Color.Transparent
        Me.LabelF5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF5.ForeColor = System.Drawing.Color.Black
        Me.LabelF5.Image = CType(resources.GetObject("LabelF5.Image"), System.Drawing.Image)
        Me.LabelF5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF5.Location = New System.Drawing.Point(0, 40)
        Me.LabelF5.Name = "LabelF5"
        Me.LabelF5.Size = New System.Drawing.Size(488, 16)
        Me.LabelF5.TabIndex = 58
        Me.LabelF5.Text = "      To add by duplicating a record, first click a record to copy"
        Me.LabelF5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF2
        '
        Me.LabelF2.BackColor = System.Drawing.Color.Transparent
        Me.LabelF2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF2.ForeColor = System.Drawing.Color.Black
        Me.LabelF2.Image = CType(resources.GetObject("LabelF2.Image"), System.Drawing.Image)
        Me.LabelF2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF2.Location = New System.Drawing.Point(497, 2)
        Me.LabelF2.Name = "LabelF2"
        Me.LabelF2.Size = New System.Drawing.Size(115, 16)
        Me.LabelF2.TabIndex = 53
        Me.LabelF2.Text = "       Quick Totals  F2"
        Me.LabelF2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lbar7
        '
        Me.Lbar7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lbar7.Location = New System.Drawing.Point(0, 100)
        Me.Lbar7.Name = "Lbar7"
        Me.Lbar7.Size = New System.Drawing.Size(750, 2)
        Me.Lbar7.TabIndex = 82
        Me.Lbar7.Visible = False
        '
        'lblRecordCount
        '
        Me.lblRecordCount.BackColor = System.Drawing.Color.Transparent
        Me.lblRecordCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecordCount.Location = New System.Drawing.Point(688, 68)
        Me.lblRecordCount.Name = "lblRecordCount"
        Me.lblRecordCount.Size = New System.Drawing.Size(100, 12)
        Me.lblRecordCount.TabIndex = 81
        Me.lblRecordCount.Text = "Active count:"
        Me.lblRecordCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRow
        '
        Me.lblRow.BackColor = System.Drawing.Color.Transparent
        Me.lblRow.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRow.Location = New System.Drawing.Point(488, 88)
        Me.lblRow.Name = "lblRow"
        Me.lblRow.Size = New System.Drawing.Size(104, 12)
        Me.lblRow.TabIndex = 76
        Me.lblRow.Text = "Selected row:"
        Me.lblRow.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lbar5
        '
        Me.Lbar5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lbar5.Location = New System.Drawing.Point(680, 68)
        Me.Lbar5.Name = "Lbar5"
        Me.Lbar5.Size = New System.Drawing.Size(3, 12)
        Me.Lbar5.TabIndex = 60
        Me.Lbar5.Visible = False
        '
        'Lbar4
        '
        Me.Lbar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lbar4.Location = New System.Drawing.Point(672, 68)
        Me.Lbar4.Name = "Lbar4"
        Me.Lbar4.Size = New System.Drawing.Size(3, 12)
        Me.Lbar4.TabIndex = 59
        Me.Lbar4.Visible = False
        '
        'LabelApply
        '
        Me.LabelApply.BackColor = System.Drawing.Color.Transparent
        Me.LabelApply.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelApply.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelApply.ForeColor = System.Drawing.Color.Black
        Me.LabelApply.Image = CType(resources.GetObject("LabelApply.Image"), System.Drawing.Image)
        Me.LabelApply.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelApply.Location = New System.Drawing.Point(616, 68)
        Me.LabelApply.Name = "LabelApply"
        Me.LabelApply.Size = New System.Drawing.Size(52, 16)
        Me.LabelApply.TabIndex = 73
        Me.LabelApply.Text = "      Apply"
        Me.LabelApply.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelApply.Visible = False
        '
        'LblClickHeaderToSort
        '
        Me.LblClickHeaderToSort.BackColor = System.Drawing.Color.Transparent
        Me.LblClickHeaderToSort.ContextMenu = Me.ContextMenu1
        Me.LblClickHeaderToSort.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblClickHeaderToSort.ForeColor = System.Drawing.Color.Black
        Me.LblClickHeaderToSort.Location = New System.Drawing.Point(568, 102)
        Me.LblClickHeaderToSort.Name = "LblClickHeaderToSort"
        Me.LblClickHeaderToSort.Size = New System.Drawing.Size(200, 16)
        Me.LblClickHeaderToSort.TabIndex = 46
        Me.LblClickHeaderToSort.Text = "Click any column to sort list"
        Me.LblClickHeaderToSort.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF8
        '
        Me.LabelF8.BackColor = System.Drawing.Color.Transparent
        Me.LabelF8.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF8.ForeColor = System.Drawing.Color.Black
        Me.LabelF8.Image = CType(resources.GetObject("LabelF8.Image"), System.Drawing.Image)
        Me.LabelF8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF8.Location = New System.Drawing.Point(368, 62)
        Me.LabelF8.Name = "LabelF8"
        Me.LabelF8.Size = New System.Drawing.Size(124, 16)
        Me.LabelF8.TabIndex = 65
        Me.LabelF8.Text = "      Edit several"
        Me.LabelF8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRowNumber
        '
        Me.lblRowNumber.BackColor = System.Drawing.Color.Transparent
        Me.lblRowNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRowNumber.Location = New System.Drawing.Point(516, 396)
        Me.lblRowNumber.Name = "lblRowNumber"
        Me.lblRowNumber.Size = New System.Drawing.Size(44, 12)
        Me.lblRowNumber.TabIndex = 77
        Me.lblRowNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar9
        '
        Me.LBar9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar9.Location = New System.Drawing.Point(580, 348)
        Me.LBar9.Name = "LBar9"
        Me.LBar9.Size = New System.Drawing.Size(190, 2)
        Me.LBar9.TabIndex = 84
        Me.LBar9.Visible = False
        '
        'Lbar8
        '
        Me.Lbar8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lbar8.Location = New System.Drawing.Point(500, 332)
        Me.Lbar8.Name = "Lbar8"
        Me.Lbar8.Size = New System.Drawing.Size(110, 2)
        Me.Lbar8.TabIndex = 83
        Me.Lbar8.Visible = False
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(744, 364)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 100)
        Me.LBar6.TabIndex = 70
        Me.LBar6.Visible = False
        '
        'LBar1
        '
        Me.LBar1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar1.Location = New System.Drawing.Point(572, 384)
        Me.LBar1.Name = "LBar1"
        Me.LBar1.Size = New System.Drawing.Size(110, 2)
        Me.LBar1.TabIndex = 51
        Me.LBar1.Visible = False
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(760, 368)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 100)
        Me.LBar2.TabIndex = 54
        Me.LBar2.Visible = False
        '
        'LabelF1
        '
        Me.LabelF1.BackColor = System.Drawing.Color.Transparent
        Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF1.ForeColor = System.Drawing.Color.Black
        Me.LabelF1.Image = CType(resources.GetObject("LabelF1.Image"), System.Drawing.Image)
        Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Location = New System.Drawing.Point(560, 412)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(107, 16)
        Me.LabelF1.TabIndex = 2
        Me.LabelF1.Text = "       Screen Tips  F1"
        Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Visible = False
        '
        'LabelCreate
        '
        Me.LabelCreate.BackColor = System.Drawing.Color.DimGray
        Me.LabelCreate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelCreate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCreate.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LabelCreate.Image = CType(resources.GetObject("LabelCreate.Image"), System.Drawing.Image)
        Me.LabelCreate.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelCreate.Location = New System.Drawing.Point(300, 360)
        Me.LabelCreate.Name = "LabelCreate"
        Me.LabelCreate.Size = New System.Drawing.Size(120, 16)
        Me.LabelCreate.TabIndex = 55
        Me.LabelCreate.Tag = "DARK"
        Me.LabelCreate.Text = " Add Record Help"
        Me.LabelCreate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelCreate.Visible = False
        '
        'LabelEdit
        '
        Me.LabelEdit.BackColor = System.Drawing.Color.DimGray
        Me.LabelEdit.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelEdit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEdit.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LabelEdit.Image = CType(resources.GetObject("LabelEdit.Image"), System.Drawing.Image)
        Me.LabelEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelEdit.Location = New System.Drawing.Point(440, 364)
        Me.LabelEdit.Name = "LabelEdit"
        Me.LabelEdit.Size = New System.Drawing.Size(124, 16)
        Me.LabelEdit.TabIndex = 61
        Me.LabelEdit.Tag = "DARK"
        Me.LabelEdit.Text = "  Edit Record Help"
        Me.LabelEdit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEdit.Visible = False
        '
        'LabelDelete
        '
        Me.LabelDelete.BackColor = System.Drawing.Color.DimGray
        Me.LabelDelete.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelDelete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDelete.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LabelDelete.Image = CType(resources.GetObject("LabelDelete.Image"), System.Drawing.Image)
        Me.LabelDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelDelete.Location = New System.Drawing.Point(600, 360)
        Me.LabelDelete.Name = "LabelDelete"
        Me.LabelDelete.Size = New System.Drawing.Size(136, 16)
        Me.LabelDelete.TabIndex = 66
        Me.LabelDelete.Tag = "DARK"
        Me.LabelDelete.Text = " Delete Record Help"
        Me.LabelDelete.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelDelete.Visible = False
        '
        'LabelIDList
        '
        Me.LabelIDList.BackColor = System.Drawing.Color.Transparent
        Me.LabelIDList.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelIDList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelIDList.ForeColor = System.Drawing.Color.Black
        Me.LabelIDList.Image = CType(resources.GetObject("LabelIDList.Image"), System.Drawing.Image)
        Me.LabelIDList.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelIDList.Location = New System.Drawing.Point(464, 344)
        Me.LabelIDList.Name = "LabelIDList"
        Me.LabelIDList.Size = New System.Drawing.Size(107, 16)
        Me.LabelIDList.TabIndex = 87
        Me.LabelIDList.Text = "       Copy ID List"
        Me.LabelIDList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelSSDemoMessage
        '
        Me.LabelSSDemoMessage.BackColor = System.Drawing.SystemColors.Info
        Me.LabelSSDemoMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelSSDemoMessage.ForeColor = System.Drawing.Color.Black
        Me.LabelSSDemoMessage.Location = New System.Drawing.Point(264, 420)
        Me.LabelSSDemoMessage.Name = "LabelSSDemoMessage"
        Me.LabelSSDemoMessage.Size = New System.Drawing.Size(244, 32)
        Me.LabelSSDemoMessage.TabIndex = 45
        Me.LabelSSDemoMessage.Tag = "SKIP"
        Me.LabelSSDemoMessage.Text = "Demo message about Import Records"
        Me.LabelSSDemoMessage.Visible = False
        '
        'LabelHideLabels
        '
        Me.LabelHideLabels.BackColor = System.Drawing.Color.Transparent
        Me.LabelHideLabels.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelHideLabels.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelHideLabels.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHideLabels.ForeColor = System.Drawing.Color.Black
        Me.LabelHideLabels.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelHideLabels.Location = New System.Drawing.Point(12, 336)
        Me.LabelHideLabels.Name = "LabelHideLabels"
        Me.LabelHideLabels.Size = New System.Drawing.Size(260, 56)
        Me.LabelHideLabels.TabIndex = 88
        Me.LabelHideLabels.Text = "LabelHideLabels"
        Me.LabelHideLabels.Visible = False
        '
        'LBarListView
        '
        Me.LBarListView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBarListView.Location = New System.Drawing.Point(769, 364)
        Me.LBarListView.Name = "LBarListView"
        Me.LBarListView.Size = New System.Drawing.Size(3, 100)
        Me.LBarListView.TabIndex = 89
        Me.LBarListView.Visible = False
        '
        'SetupEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(784, 520)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.LBarListView)
        Me.Controls.Add(Me.LabelHideLabels)
        Me.Controls.Add(Me.LabelSSDemoMessage)
        Me.Controls.Add(Me.PanelScreens)
        Me.Controls.Add(Me.TboxMRDelete)
        Me.Controls.Add(Me.lblRTB1)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.lblDemo)
        Me.Controls.Add(Me.lblClick2)
        Me.Controls.Add(Me.lblclick1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.lblHeading)
        Me.Controls.Add(Me.LabelIDList)
        Me.Controls.Add(Me.LabelCreate)
        Me.Controls.Add(Me.LabelEdit)
        Me.Controls.Add(Me.LabelDelete)
        Me.Controls.Add(Me.LabelF1)
        Me.Controls.Add(Me.LBar9)
        Me.Controls.Add(Me.Lbar8)
        Me.Controls.Add(Me.LBar1)
        Me.Controls.Add(Me.LBar2)
        Me.Controls.Add(Me.LBar6)
        Me.Controls.Add(Me.lblRowNumber)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(0, 0)
        Me.MinimumSize = New System.Drawing.Size(0, 0)
        Me.Name = "SetupEdit"
        Me.Tag = "Setup"
        Me.Text = "Record Listing screen"
        Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
        Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
        Me.Controls.SetChildIndex(Me.lblRowNumber, 0)
        Me.Controls.SetChildIndex(Me.LBar6, 0)
        Me.Controls.SetChildIndex(Me.LBar2, 0)
        Me.Controls.SetChildIndex(Me.LBar1, 0)
        Me.Controls.SetChildIndex(Me.Lbar8, 0)
        Me.Controls.SetChildIndex(Me.LBar9, 0)
        Me.Controls.SetChildIndex(Me.LabelF1, 0)
        Me.Controls.SetChildIndex(Me.LabelDelete, 0)
        Me.Controls.SetChildIndex(Me.LabelEdit, 0)
        Me.Controls.SetChildIndex(Me.LabelCreate, 0)
        Me.Controls.SetChildIndex(Me.LabelIDList, 0)
        Me.Controls.SetChildIndex(Me.lblHeading, 0)
        Me.Controls.SetChildIndex(Me.ListView1, 0)
        Me.Controls.SetChildIndex(Me.lblclick1, 0)
        Me.Controls.SetChildIndex(Me.lblClick2, 0)
        Me.Controls.SetChildIndex(Me.lblDemo, 0)
        Me.Controls.SetChildIndex(Me.RTB1, 0)
        Me.Controls.SetChildIndex(Me.lblRTB1, 0)
        Me.Controls.SetChildIndex(Me.TboxMRDelete, 0)
        Me.Controls.SetChildIndex(Me.PanelScreens, 0)
        Me.Controls.SetChildIndex(Me.LabelSSDemoMessage, 0)
        Me.Controls.SetChildIndex(Me.LabelHideLabels, 0)
        Me.Controls.SetChildIndex(Me.LBarListView, 0)
        Me.PanelProgressBarContainer.ResumeLayout(False)
        Me.qBoxGraph.ResumeLayout(False)
        Me.PanelScreens.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
