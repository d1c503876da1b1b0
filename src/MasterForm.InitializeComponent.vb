Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MasterForm))
        Me.btnEscape = New System.Windows.Forms.Button()
        Me.ContextMenuq = New System.Windows.Forms.ContextMenu()
        Me.btnF1 = New System.Windows.Forms.Button()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.WBarFile = New System.Windows.Forms.MenuItem()
        Me.WBarFPrintAll = New System.Windows.Forms.MenuItem()
        Me.WBarFPrintSelected = New System.Windows.Forms.MenuItem()
        Me.WBarFileExit = New System.Windows.Forms.MenuItem()
        Me.WBarEdit = New System.Windows.Forms.MenuItem()
        Me.WEBarUndo = New System.Windows.Forms.MenuItem()
        Me.WEBarCut = New System.Windows.Forms.MenuItem()
        Me.WEBarCopy = New System.Windows.Forms.MenuItem()
        Me.WEBarPaste = New System.Windows.Forms.MenuItem()
        Me.WEBarPasteHelp = New System.Windows.Forms.MenuItem()
        Me.WEBarDeleteAll = New System.Windows.Forms.MenuItem()
        Me.WEBarDeleteSelected = New System.Windows.Forms.MenuItem()
        Me.WEBarSelectAll = New System.Windows.Forms.MenuItem()
        Me.WEBarDeselect = New System.Windows.Forms.MenuItem()
        Me.WBarHelp = New System.Windows.Forms.MenuItem()
        Me.WBarHelpFiles = New System.Windows.Forms.MenuItem()
        Me.WBarAbout = New System.Windows.Forms.MenuItem()
        Me.lblPanelHelp = New System.Windows.Forms.Label()
        Me.PanelHelp = New System.Windows.Forms.Panel()
        Me.BtnF0 = New System.Windows.Forms.Button()
        Me.btnQTips = New System.Windows.Forms.Button()
        Me.qlblHelpTip = New System.Windows.Forms.Label()
        Me.btnF2 = New System.Windows.Forms.Button()
        Me.btnF3 = New System.Windows.Forms.Button()
        Me.btnF4 = New System.Windows.Forms.Button()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.BtnUndo = New System.Windows.Forms.Button()
        Me.btnCut = New System.Windows.Forms.Button()
        Me.BtnCopy = New System.Windows.Forms.Button()
        Me.BtnPaste = New System.Windows.Forms.Button()
        Me.BtnDelete = New System.Windows.Forms.Button()
        Me.BtnSelectAll = New System.Windows.Forms.Button()
        Me.BtnEditAdd = New System.Windows.Forms.Button()
        Me.BtnGoToHelp = New System.Windows.Forms.Button()
        Me.qPboxPrinter = New System.Windows.Forms.PictureBox()
        Me.qPboxMonitor = New System.Windows.Forms.PictureBox()
        Me.qToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.qPanelDoing = New System.Windows.Forms.Panel()
        Me.qlblDoing = New System.Windows.Forms.Label()
        Me.qPBoxCopy = New System.Windows.Forms.PictureBox()
        Me.qPBoxPaste = New System.Windows.Forms.PictureBox()
        Me.lblDark = New System.Windows.Forms.Label()
        Me.qRTBTemp0 = New System.Windows.Forms.RichTextBox()
        Me.qlblRTB = New System.Windows.Forms.Label()
        Me.qRTBTemp = New System.Windows.Forms.RichTextBox()
        Me.qImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.qHelp1 = New System.Windows.Forms.PictureBox()
        Me.qHelp2 = New System.Windows.Forms.PictureBox()
        Me.qHelp3 = New System.Windows.Forms.PictureBox()
        Me.qHelp4 = New System.Windows.Forms.PictureBox()
        Me.qHelp5 = New System.Windows.Forms.PictureBox()
        Me.qHelp6 = New System.Windows.Forms.PictureBox()
        Me.qHelp7 = New System.Windows.Forms.PictureBox()
        Me.qBoxGraph = New System.Windows.Forms.GroupBox()
        Me.QBoxPB = New System.Windows.Forms.ProgressBar()
        Me.ButtonCancelProgressBar = New System.Windows.Forms.Button()
        Me.LabelProgressBarCount = New System.Windows.Forms.Label()
        Me.PanelProgressBarContainer = New System.Windows.Forms.Panel()
        Me.qGroupBoxDoing = New System.Windows.Forms.GroupBox()
        Me.PanelHelp.SuspendLayout()
        CType(Me.qPboxPrinter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.qPboxMonitor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.qPanelDoing.SuspendLayout()
        CType(Me.qPBoxCopy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.qPBoxPaste, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.qHelp1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.qHelp2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.qHelp3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.qHelp4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.qHelp5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.qHelp6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.qHelp7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.qBoxGraph.SuspendLayout()
        Me.PanelProgressBarContainer.SuspendLayout()
        Me.qGroupBoxDoing.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnEscape
        '
        Me.btnEscape.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnEscape.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnEscape.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEscape.Location = New System.Drawing.Point(440, 7)
        Me.btnEscape.Name = "btnEscape"
        Me.btnEscape.Size = New System.Drawing.Size(80, 22)
        Me.btnEscape.TabIndex = 0
        Me.btnEscape.TabStop = False
        Me.btnEscape.Tag = "SKIP"
        Me.btnEscape.Text = "Escape"
        Me.btnEscape.UseVisualStyleBackColor = False
        '
        'btnF1
        '
        Me.btnF1.BackColor = System.Drawing.SystemColors.Control
        Me.btnF1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnF1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnF1.Location = New System.Drawing.Point(8, 7)
        Me.btnF1.Name = "btnF1"
        Me.btnF1.Size = New System.Drawing.Size(88, 22)
        Me.btnF1.TabIndex = 0
        Me.btnF1.TabStop = False
        Me.btnF1.Tag = "SKIP"
        Me.btnF1.Text = "Help"
        Me.btnF1.UseVisualStyleBackColor = False
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.WBarFile, Me.WBarEdit, Me.WBarHelp})
        '
        'WBarFile
        '
        Me.WBarFile.Index = 0
        Me.WBarFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.WBarFPrintAll, Me.WBarFPrintSelected, Me.WBarFileExit})
        Me.WBarFile.Text = "&File"
        '
        'WBarFPrintAll
        '
        Me.WBarFPrintAll.Enabled = False
        Me.WBarFPrintAll.Index = 0
        Me.WBarFPrintAll.Text = "Print &all"
        Me.WBarFPrintAll.Visible = False
        '
        'WBarFPrintSelected
        '
        Me.WBarFPrintSelected.Enabled = False
        Me.WBarFPrintSelected.Index = 1
        Me.WBarFPrintSelected.Text = "Print &selected"
        Me.WBarFPrintSelected.Visible = False
        '
        'WBarFileExit
        '
        Me.WBarFileExit.Index = 2
        Me.WBarFileExit.Text = "E&xit"
        '
        'WBarEdit
        '
        Me.WBarEdit.Index = 1
        Me.WBarEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.WEBarUndo, Me.WEBarCut, Me.WEBarCopy, Me.WEBarPaste, Me.WEBarPasteHelp, Me.WEBarDeleteAll, Me.WEBarDeleteSelected, Me.WEBarSelectAll, Me.WEBarDeselect})
        Me.WBarEdit.Text = "&Edit"
        '
        'WEBarUndo
        '
        Me.WEBarUndo.Enabled = False
        Me.WEBarUndo.Index = 0
        Me.WEBarUndo.Text = "&Undo"
        '
        'WEBarCut
        '
        Me.WEBarCut.Enabled = False
        Me.WEBarCut.Index = 1
        Me.WEBarCut.Text = "Cu&t"
        '
        'WEBarCopy
        '
        Me.WEBarCopy.Enabled = False
        Me.WEBarCopy.Index = 2
        Me.WEBarCopy.Text = "&Copy"
        '
        'WEBarPaste
        '
        Me.WEBarPaste.Enabled = False
        Me.WEBarPaste.Index = 3
        Me.WEBarPaste.Text = "&Paste"
        '
        'WEBarPasteHelp
        '
        Me.WEBarPasteHelp.Enabled = False
        Me.WEBarPasteHelp.Index = 4
        Me.WEBarPasteHelp.Text = "Open &Help with print option"
        '
        'WEBarDeleteAll
        '
        Me.WEBarDeleteAll.Enabled = False
        Me.WEBarDeleteAll.Index = 5
        Me.WEBarDeleteAll.Text = "&Delete all text"
        '
        'WEBarDeleteSelected
        '
        Me.WEBarDeleteSelected.Enabled = False
        Me.WEBarDeleteSelected.Index = 6
        Me.WEBarDeleteSelected.Text = "Delete Selected te&xt"
        '
        'WEBarSelectAll
        '
        Me.WEBarSelectAll.Enabled = False
        Me.WEBarSelectAll.Index = 7
        Me.WEBarSelectAll.Text = "&Select all text"
        '
        'WEBarDeselect
        '
        Me.WEBarDeselect.Enabled = False
        Me.WEBarDeselect.Index = 8
        Me.WEBarDeselect.Text = "Deselect &edit/add text"
        '
        'WBarHelp
        '
        Me.WBarHelp.Index = 2
        Me.WBarHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.WBarHelpFiles, Me.WBarAbout})
        Me.WBarHelp.Text = "&Help"
        '
        'WBarHelpFiles
        '
        Me.WBarHelpFiles.Index = 0
        Me.WBarHelpFiles.Text = "&Help Topics "
        '
        'WBarAbout
        '
        Me.WBarAbout.Index = 1
        Me.WBarAbout.Text = "&About this software"
        '
        'lblPanelHelp
        '
        Me.lblPanelHelp.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblPanelHelp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPanelHelp.ContextMenu = Me.ContextMenuq
        Me.lblPanelHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPanelHelp.ForeColor = System.Drawing.Color.Black
        Me.lblPanelHelp.Location = New System.Drawing.Point(744, 528)
        Me.lblPanelHelp.Name = "lblPanelHelp"
        Me.lblPanelHelp.Size = New System.Drawing.Size(32, 16)
        Me.lblPanelHelp.TabIndex = 0
        Me.lblPanelHelp.Tag = "SKIP"
        Me.lblPanelHelp.Text = "lblPanelHelp"
        Me.lblPanelHelp.Visible = False
        '
        'PanelHelp
        '
        Me.PanelHelp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelHelp.BackColor = System.Drawing.Color.Gray
        Me.PanelHelp.Controls.Add(Me.BtnF0)
        Me.PanelHelp.Controls.Add(Me.btnQTips)
        Me.PanelHelp.Controls.Add(Me.qlblHelpTip)
        Me.PanelHelp.Controls.Add(Me.btnF2)
        Me.PanelHelp.Controls.Add(Me.btnF1)
        Me.PanelHelp.Controls.Add(Me.btnEscape)
        Me.PanelHelp.Controls.Add(Me.btnF3)
        Me.PanelHelp.Controls.Add(Me.btnF4)
        Me.PanelHelp.Location = New System.Drawing.Point(0, 0)
        Me.PanelHelp.Name = "PanelHelp"
        Me.PanelHelp.Size = New System.Drawing.Size(800, 36)
        Me.PanelHelp.TabIndex = 10
        Me.PanelHelp.Tag = "  SKIP qsubSetForm"
        '
        'BtnF0
        '
        Me.BtnF0.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.BtnF0.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnF0.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnF0.Location = New System.Drawing.Point(524, 7)
        Me.BtnF0.Name = "BtnF0"
        Me.BtnF0.Size = New System.Drawing.Size(64, 22)
        Me.BtnF0.TabIndex = 30
        Me.BtnF0.TabStop = False
        Me.BtnF0.Tag = "SKIP"
        Me.BtnF0.Text = "btnF0"
        Me.BtnF0.UseVisualStyleBackColor = False
        Me.BtnF0.Visible = False
        '
        'btnQTips
        '
        Me.btnQTips.BackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(195, Byte), Integer))
        Me.btnQTips.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnQTips.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnQTips.Location = New System.Drawing.Point(324, 7)
        Me.btnQTips.Name = "btnQTips"
        Me.btnQTips.Size = New System.Drawing.Size(112, 22)
        Me.btnQTips.TabIndex = 29
        Me.btnQTips.TabStop = False
        Me.btnQTips.Tag = "SKIP"
        Me.btnQTips.Text = "Screen Tips"
        Me.btnQTips.UseVisualStyleBackColor = False
        Me.btnQTips.Visible = False
        '
        'qlblHelpTip
        '
        Me.qlblHelpTip.BackColor = System.Drawing.SystemColors.ControlLight
        Me.qlblHelpTip.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.qlblHelpTip.Location = New System.Drawing.Point(204, 2)
        Me.qlblHelpTip.Name = "qlblHelpTip"
        Me.qlblHelpTip.Size = New System.Drawing.Size(108, 32)
        Me.qlblHelpTip.TabIndex = 28
        Me.qlblHelpTip.Text = "qlblHelpTip"
        Me.qlblHelpTip.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.qlblHelpTip.Visible = False
        '
        'btnF2
        '
        Me.btnF2.BackColor = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.btnF2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnF2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnF2.Location = New System.Drawing.Point(116, 7)
        Me.btnF2.Name = "btnF2"
        Me.btnF2.Size = New System.Drawing.Size(92, 22)
        Me.btnF2.TabIndex = 0
        Me.btnF2.TabStop = False
        Me.btnF2.Tag = "SKIP"
        Me.btnF2.Text = "Edit/Add  F2"
        Me.btnF2.UseVisualStyleBackColor = False
        '
        'btnF3
        '
        Me.btnF3.BackColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.btnF3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnF3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnF3.Location = New System.Drawing.Point(220, 7)
        Me.btnF3.Name = "btnF3"
        Me.btnF3.Size = New System.Drawing.Size(112, 22)
        Me.btnF3.TabIndex = 0
        Me.btnF3.TabStop = False
        Me.btnF3.Tag = "SKIP"
        Me.btnF3.Text = "Restore Value F3"
        Me.btnF3.UseVisualStyleBackColor = False
        '
        'btnF4
        '
        Me.btnF4.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnF4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnF4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnF4.Location = New System.Drawing.Point(592, 7)
        Me.btnF4.Name = "btnF4"
        Me.btnF4.Size = New System.Drawing.Size(200, 22)
        Me.btnF4.TabIndex = 0
        Me.btnF4.TabStop = False
        Me.btnF4.Tag = "SKIP"
        Me.btnF4.Text = "F4"
        Me.btnF4.UseVisualStyleBackColor = False
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'PrintDialog1
        '
        Me.PrintDialog1.AllowPrintToFile = False
        '
        'BtnUndo
        '
        Me.BtnUndo.Location = New System.Drawing.Point(8, 528)
        Me.BtnUndo.Name = "BtnUndo"
        Me.BtnUndo.Size = New System.Drawing.Size(48, 24)
        Me.BtnUndo.TabIndex = 11
        Me.BtnUndo.Tag = "SKIP"
        Me.BtnUndo.Text = "BtnUndo"
        Me.BtnUndo.Visible = False
        '
        'btnCut
        '
        Me.btnCut.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.btnCut.Location = New System.Drawing.Point(56, 528)
        Me.btnCut.Name = "btnCut"
        Me.btnCut.Size = New System.Drawing.Size(48, 23)
        Me.btnCut.TabIndex = 12
        Me.btnCut.Tag = "SKIP"
        Me.btnCut.Text = "BtnCut = Panel colors"
        Me.btnCut.UseVisualStyleBackColor = False
        Me.btnCut.Visible = False
        '
        'BtnCopy
        '
        Me.BtnCopy.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.BtnCopy.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnCopy.ForeColor = System.Drawing.SystemColors.GrayText
        Me.BtnCopy.Location = New System.Drawing.Point(104, 528)
        Me.BtnCopy.Name = "BtnCopy"
        Me.BtnCopy.Size = New System.Drawing.Size(28, 23)
        Me.BtnCopy.TabIndex = 13
        Me.BtnCopy.Tag = "SKIP"
        Me.BtnCopy.Text = "Control rem btnCopy is unselected\Enabled = F "
        Me.BtnCopy.UseVisualStyleBackColor = False
        Me.BtnCopy.Visible = False
        '
        'BtnPaste
        '
        Me.BtnPaste.BackColor = System.Drawing.Color.White
        Me.BtnPaste.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnPaste.ForeColor = System.Drawing.Color.Black
        Me.BtnPaste.Location = New System.Drawing.Point(132, 528)
        Me.BtnPaste.Name = "BtnPaste"
        Me.BtnPaste.Size = New System.Drawing.Size(16, 23)
        Me.BtnPaste.TabIndex = 14
        Me.BtnPaste.Tag = "SKIP BackColor for Help screens"
        Me.BtnPaste.Text = "BtnPaste"
        Me.BtnPaste.UseVisualStyleBackColor = False
        Me.BtnPaste.Visible = False
        '
        'BtnDelete
        '
        Me.BtnDelete.BackColor = System.Drawing.Color.Transparent
        Me.BtnDelete.ForeColor = System.Drawing.Color.Black
        Me.BtnDelete.Location = New System.Drawing.Point(148, 528)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(16, 23)
        Me.BtnDelete.TabIndex = 15
        Me.BtnDelete.Tag = "SKIP"
        Me.BtnDelete.Text = "BtnLabel for Labels"
        Me.BtnDelete.UseVisualStyleBackColor = False
        Me.BtnDelete.Visible = False
        '
        'BtnSelectAll
        '
        Me.BtnSelectAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.BtnSelectAll.Location = New System.Drawing.Point(168, 528)
        Me.BtnSelectAll.Name = "BtnSelectAll"
        Me.BtnSelectAll.Size = New System.Drawing.Size(20, 23)
        Me.BtnSelectAll.TabIndex = 16
        Me.BtnSelectAll.Tag = "SKIP"
        Me.BtnSelectAll.Text = "BtnSelectAll"
        Me.BtnSelectAll.UseVisualStyleBackColor = False
        Me.BtnSelectAll.Visible = False
        '
        'BtnEditAdd
        '
        Me.BtnEditAdd.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.BtnEditAdd.Location = New System.Drawing.Point(188, 528)
        Me.BtnEditAdd.Name = "BtnEditAdd"
        Me.BtnEditAdd.Size = New System.Drawing.Size(24, 23)
        Me.BtnEditAdd.TabIndex = 17
        Me.BtnEditAdd.Tag = "SKIP"
        Me.BtnEditAdd.Text = "BtnEditAdd"
        Me.BtnEditAdd.UseVisualStyleBackColor = False
        Me.BtnEditAdd.Visible = False
        '
        'BtnGoToHelp
        '
        Me.BtnGoToHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.BtnGoToHelp.Location = New System.Drawing.Point(212, 528)
        Me.BtnGoToHelp.Name = "BtnGoToHelp"
        Me.BtnGoToHelp.Size = New System.Drawing.Size(16, 23)
        Me.BtnGoToHelp.TabIndex = 18
        Me.BtnGoToHelp.Tag = "SKIP"
        Me.BtnGoToHelp.Text = "BtnGoToHelp"
        Me.BtnGoToHelp.UseVisualStyleBackColor = False
        Me.BtnGoToHelp.Visible = False
        '
        'qPboxPrinter
        '
        Me.qPboxPrinter.BackColor = System.Drawing.Color.Transparent
        Me.qPboxPrinter.Image = CType(resources.GetObject("qPboxPrinter.Image"), System.Drawing.Image)
        Me.qPboxPrinter.Location = New System.Drawing.Point(420, 528)
        Me.qPboxPrinter.Name = "qPboxPrinter"
        Me.qPboxPrinter.Size = New System.Drawing.Size(16, 16)
        Me.qPboxPrinter.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.qPboxPrinter.TabIndex = 19
        Me.qPboxPrinter.TabStop = False
        Me.qPboxPrinter.Visible = False
        '
        'qPboxMonitor
        '
        Me.qPboxMonitor.BackColor = System.Drawing.Color.Transparent
        Me.qPboxMonitor.Image = CType(resources.GetObject("qPboxMonitor.Image"), System.Drawing.Image)
        Me.qPboxMonitor.Location = New System.Drawing.Point(444, 528)
        Me.qPboxMonitor.Name = "qPboxMonitor"
        Me.qPboxMonitor.Size = New System.Drawing.Size(16, 16)
        Me.qPboxMonitor.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.qPboxMonitor.TabIndex = 20
        Me.qPboxMonitor.TabStop = False
        Me.qPboxMonitor.Visible = False
        '
        'qPanelDoing
        '
        Me.qPanelDoing.BackColor = System.Drawing.SystemColors.ControlDark
        Me.qPanelDoing.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.qPanelDoing.Controls.Add(Me.qlblDoing)
        Me.qPanelDoing.Location = New System.Drawing.Point(6, 12)
        Me.qPanelDoing.Name = "qPanelDoing"
        Me.qPanelDoing.Size = New System.Drawing.Size(40, 54)
        Me.qPanelDoing.TabIndex = 21
        Me.qPanelDoing.Tag = "SKIP"
        Me.qPanelDoing.Visible = False
        '
        'qlblDoing
        '
        Me.qlblDoing.BackColor = System.Drawing.SystemColors.ControlDark
        Me.qlblDoing.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.qlblDoing.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.qlblDoing.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.qlblDoing.Location = New System.Drawing.Point(8, 4)
        Me.qlblDoing.Name = "qlblDoing"
        Me.qlblDoing.Size = New System.Drawing.Size(84, 16)
        Me.qlblDoing.TabIndex = 0
        Me.qlblDoing.Tag = "SKIP"
        Me.qlblDoing.Text = "qlblDoing"
        Me.qlblDoing.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'qPBoxCopy
        '
        Me.qPBoxCopy.BackColor = System.Drawing.Color.Transparent
        Me.qPBoxCopy.Image = CType(resources.GetObject("qPBoxCopy.Image"), System.Drawing.Image)
        Me.qPBoxCopy.Location = New System.Drawing.Point(464, 524)
        Me.qPBoxCopy.Name = "qPBoxCopy"
        Me.qPBoxCopy.Size = New System.Drawing.Size(23, 19)
        Me.qPBoxCopy.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.qPBoxCopy.TabIndex = 22
        Me.qPBoxCopy.TabStop = False
        Me.qPBoxCopy.Visible = False
        '
        'qPBoxPaste
        '
        Me.qPBoxPaste.BackColor = System.Drawing.Color.Transparent
        Me.qPBoxPaste.Image = CType(resources.GetObject("qPBoxPaste.Image"), System.Drawing.Image)
        Me.qPBoxPaste.Location = New System.Drawing.Point(488, 524)
        Me.qPBoxPaste.Name = "qPBoxPaste"
        Me.qPBoxPaste.Size = New System.Drawing.Size(19, 20)
        Me.qPBoxPaste.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.qPBoxPaste.TabIndex = 23
        Me.qPBoxPaste.TabStop = False
        Me.qPBoxPaste.Visible = False
        '
        'lblDark
        '
        Me.lblDark.BackColor = System.Drawing.SystemColors.ControlDark
        Me.lblDark.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDark.ForeColor = System.Drawing.Color.White
        Me.lblDark.Location = New System.Drawing.Point(728, 516)
        Me.lblDark.Name = "lblDark"
        Me.lblDark.Size = New System.Drawing.Size(52, 12)
        Me.lblDark.TabIndex = 24
        Me.lblDark.Tag = "DARK"
        Me.lblDark.Text = "lblDark"
        Me.lblDark.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblDark.Visible = False
        '
        'qRTBTemp0
        '
        Me.qRTBTemp0.BackColor = System.Drawing.Color.White
        Me.qRTBTemp0.Cursor = System.Windows.Forms.Cursors.Default
        Me.qRTBTemp0.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.qRTBTemp0.ForeColor = System.Drawing.Color.Black
        Me.qRTBTemp0.Location = New System.Drawing.Point(684, 520)
        Me.qRTBTemp0.Name = "qRTBTemp0"
        Me.qRTBTemp0.ReadOnly = True
        Me.qRTBTemp0.Size = New System.Drawing.Size(40, 16)
        Me.qRTBTemp0.TabIndex = 25
        Me.qRTBTemp0.TabStop = False
        Me.qRTBTemp0.Tag = ""
        Me.qRTBTemp0.Text = "qRTB"
        Me.qRTBTemp0.Visible = False
        '
        'qlblRTB
        '
        Me.qlblRTB.BackColor = System.Drawing.Color.AliceBlue
        Me.qlblRTB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.qlblRTB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.qlblRTB.ForeColor = System.Drawing.Color.Black
        Me.qlblRTB.Location = New System.Drawing.Point(732, 532)
        Me.qlblRTB.Name = "qlblRTB"
        Me.qlblRTB.Size = New System.Drawing.Size(24, 18)
        Me.qlblRTB.TabIndex = 26
        Me.qlblRTB.Tag = "SKIP"
        Me.qlblRTB.Text = "click this line to close"
        Me.qlblRTB.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.qlblRTB.Visible = False
        '
        'qRTBTemp
        '
        Me.qRTBTemp.BackColor = System.Drawing.Color.White
        Me.qRTBTemp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.qRTBTemp.Cursor = System.Windows.Forms.Cursors.Default
        Me.qRTBTemp.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.qRTBTemp.ForeColor = System.Drawing.Color.Black
        Me.qRTBTemp.Location = New System.Drawing.Point(684, 532)
        Me.qRTBTemp.Name = "qRTBTemp"
        Me.qRTBTemp.ReadOnly = True
        Me.qRTBTemp.Size = New System.Drawing.Size(40, 16)
        Me.qRTBTemp.TabIndex = 27
        Me.qRTBTemp.TabStop = False
        Me.qRTBTemp.Text = "RichTextBox1"
        Me.qRTBTemp.Visible = False
        '
        'qImageList1
        '
        Me.qImageList1.ImageStream = CType(resources.GetObject("qImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.qImageList1.TransparentColor = System.Drawing.Color.Tan
        Me.qImageList1.Images.SetKeyName(0, "")
        Me.qImageList1.Images.SetKeyName(1, "")
        Me.qImageList1.Images.SetKeyName(2, "")
        Me.qImageList1.Images.SetKeyName(3, "")
        Me.qImageList1.Images.SetKeyName(4, "")
        '
        'qHelp1
        '
        Me.qHelp1.BackColor = System.Drawing.Color.Transparent
        Me.qHelp1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.qHelp1.Image = CType(resources.GetObject("qHelp1.Image"), System.Drawing.Image)
        Me.qHelp1.Location = New System.Drawing.Point(508, 532)
        Me.qHelp1.Name = "qHelp1"
        Me.qHelp1.Size = New System.Drawing.Size(16, 16)
        Me.qHelp1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.qHelp1.TabIndex = 28
        Me.qHelp1.TabStop = False
        Me.qHelp1.Visible = False
        '
        'qHelp2
        '
        Me.qHelp2.BackColor = System.Drawing.Color.Transparent
        Me.qHelp2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.qHelp2.Image = CType(resources.GetObject("qHelp2.Image"), System.Drawing.Image)
        Me.qHelp2.Location = New System.Drawing.Point(524, 532)
        Me.qHelp2.Name = "qHelp2"
        Me.qHelp2.Size = New System.Drawing.Size(19, 17)
        Me.qHelp2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.qHelp2.TabIndex = 29
        Me.qHelp2.TabStop = False
        Me.qHelp2.Visible = False
        '
        'qHelp3
        '
        Me.qHelp3.BackColor = System.Drawing.Color.Transparent
        Me.qHelp3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.qHelp3.Image = CType(resources.GetObject("qHelp3.Image"), System.Drawing.Image)
        Me.qHelp3.Location = New System.Drawing.Point(540, 532)
        Me.qHelp3.Name = "qHelp3"
        Me.qHelp3.Size = New System.Drawing.Size(16, 16)
        Me.qHelp3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.qHelp3.TabIndex = 30
        Me.qHelp3.TabStop = False
        Me.qHelp3.Visible = False
        '
        'qHelp4
        '
        Me.qHelp4.BackColor = System.Drawing.Color.Transparent
        Me.qHelp4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.qHelp4.Image = CType(resources.GetObject("qHelp4.Image"), System.Drawing.Image)
        Me.qHelp4.Location = New System.Drawing.Point(556, 532)
        Me.qHelp4.Name = "qHelp4"
        Me.qHelp4.Size = New System.Drawing.Size(16, 16)
        Me.qHelp4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.qHelp4.TabIndex = 31
        Me.qHelp4.TabStop = False
        Me.qHelp4.Visible = False
        '
        'qHelp5
        '
        Me.qHelp5.BackColor = System.Drawing.Color.Transparent
        Me.qHelp5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.qHelp5.Image = CType(resources.GetObject("qHelp5.Image"), System.Drawing.Image)
        Me.qHelp5.Location = New System.Drawing.Point(572, 532)
        Me.qHelp5.Name = "qHelp5"
        Me.qHelp5.Size = New System.Drawing.Size(16, 16)
        Me.qHelp5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.qHelp5.TabIndex = 32
        Me.qHelp5.TabStop = False
        Me.qHelp5.Visible = False
        '
        'qHelp6
        '
        Me.qHelp6.BackColor = System.Drawing.Color.Transparent
        Me.qHelp6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.qHelp6.Image = CType(resources.GetObject("qHelp6.Image"), System.Drawing.Image)
        Me.qHelp6.Location = New System.Drawing.Point(588, 532)
        Me.qHelp6.Name = "qHelp6"
        Me.qHelp6.Size = New System.Drawing.Size(16, 16)
        Me.qHelp6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.qHelp6.TabIndex = 33
        Me.qHelp6.TabStop = False
        Me.qHelp6.Visible = False
        '
        'qHelp7
        '
        Me.qHelp7.BackColor = System.Drawing.Color.Transparent
        Me.qHelp7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.qHelp7.Image = CType(resources.GetObject("qHelp7.Image"), System.Drawing.Image)
        Me.qHelp7.Location = New System.Drawing.Point(600, 532)
        Me.qHelp7.Name = "qHelp7"
        Me.qHelp7.Size = New System.Drawing.Size(16, 16)
        Me.qHelp7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.qHelp7.TabIndex = 34
        Me.qHelp7.TabStop = False
        Me.qHelp7.Visible = False
        '
        'qBoxGraph
        '
        Me.qBoxGraph.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.qBoxGraph.Controls.Add(Me.QBoxPB)
        Me.qBoxGraph.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.qBoxGraph.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.qBoxGraph.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.qBoxGraph.Location = New System.Drawing.Point(324, 516)
        Me.qBoxGraph.Name = "qBoxGraph"
        Me.qBoxGraph.Size = New System.Drawing.Size(82, 53)
        Me.qBoxGraph.TabIndex = 35
        Me.qBoxGraph.TabStop = False
        Me.qBoxGraph.Tag = "SKIP"
        Me.qBoxGraph.Text = "Opening ...."
        Me.qBoxGraph.Visible = False
        '
        'QBoxPB
        '
        Me.QBoxPB.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.QBoxPB.Location = New System.Drawing.Point(6, 20)
        Me.QBoxPB.Name = "QBoxPB"
        Me.QBoxPB.Size = New System.Drawing.Size(84, 12)
        Me.QBoxPB.TabIndex = 0
        '
        'ButtonCancelProgressBar
        '
        Me.ButtonCancelProgressBar.Location = New System.Drawing.Point(10, 33)
        Me.ButtonCancelProgressBar.Name = "ButtonCancelProgressBar"
        Me.ButtonCancelProgressBar.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancelProgressBar.TabIndex = 2
        Me.ButtonCancelProgressBar.Text = "Cancel"
        Me.ButtonCancelProgressBar.UseVisualStyleBackColor = True
        Me.ButtonCancelProgressBar.Visible = False
        '
        'LabelProgressBarCount
        '
        Me.LabelProgressBarCount.Location = New System.Drawing.Point(3, 23)
        Me.LabelProgressBarCount.Name = "LabelProgressBarCount"
        Me.LabelProgressBarCount.Size = New System.Drawing.Size(80, 13)
        Me.LabelProgressBarCount.TabIndex = 1
        Me.LabelProgressBarCount.Text = "Count "
        '
        'PanelProgressBarContainer
        '
        Me.PanelProgressBarContainer.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.PanelProgressBarContainer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelProgressBarContainer.Controls.Add(Me.LabelProgressBarCount)
        Me.PanelProgressBarContainer.Controls.Add(Me.ButtonCancelProgressBar)
        Me.PanelProgressBarContainer.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.PanelProgressBarContainer.Location = New System.Drawing.Point(226, 520)
        Me.PanelProgressBarContainer.Name = "PanelProgressBarContainer"
        Me.PanelProgressBarContainer.Size = New System.Drawing.Size(86, 61)
        Me.PanelProgressBarContainer.TabIndex = 37
        Me.PanelProgressBarContainer.Visible = False
        '
        'qGroupBoxDoing
        '
        Me.qGroupBoxDoing.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.qGroupBoxDoing.Controls.Add(Me.qPanelDoing)
        Me.qGroupBoxDoing.Location = New System.Drawing.Point(622, 520)
        Me.qGroupBoxDoing.Name = "qGroupBoxDoing"
        Me.qGroupBoxDoing.Size = New System.Drawing.Size(60, 72)
        Me.qGroupBoxDoing.TabIndex = 38
        Me.qGroupBoxDoing.TabStop = False
        Me.qGroupBoxDoing.Tag = "SKIP"
        Me.qGroupBoxDoing.Visible = False
        '
        'MasterForm
        '
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(784, 541)
        Me.Controls.Add(Me.qGroupBoxDoing)
        Me.Controls.Add(Me.qBoxGraph)
        Me.Controls.Add(Me.PanelProgressBarContainer)
        Me.Controls.Add(Me.lblDark)
        Me.Controls.Add(Me.qHelp7)
        Me.Controls.Add(Me.qHelp6)
        Me.Controls.Add(Me.qHelp5)
        Me.Controls.Add(Me.qHelp4)
        Me.Controls.Add(Me.qHelp3)
        Me.Controls.Add(Me.qHelp2)
        Me.Controls.Add(Me.qHelp1)
        Me.Controls.Add(Me.qRTBTemp)
        Me.Controls.Add(Me.qlblRTB)
        Me.Controls.Add(Me.qRTBTemp0)
        Me.Controls.Add(Me.qPBoxPaste)
        Me.Controls.Add(Me.qPBoxCopy)
        Me.Controls.Add(Me.qPboxMonitor)
        Me.Controls.Add(Me.qPboxPrinter)
        Me.Controls.Add(Me.BtnGoToHelp)
        Me.Controls.Add(Me.BtnEditAdd)
        Me.Controls.Add(Me.BtnSelectAll)
        Me.Controls.Add(Me.BtnDelete)
        Me.Controls.Add(Me.BtnPaste)
        Me.Controls.Add(Me.BtnCopy)
        Me.Controls.Add(Me.btnCut)
        Me.Controls.Add(Me.BtnUndo)
        Me.Controls.Add(Me.PanelHelp)
        Me.Controls.Add(Me.lblPanelHelp)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximumSize = New System.Drawing.Size(800, 600)
        Me.Menu = Me.MainMenu1
        Me.MinimumSize = New System.Drawing.Size(400, 400)
        Me.Name = "MasterForm"
        Me.ShowInTaskbar = False
        Me.Text = "MasterForm"
        Me.PanelHelp.ResumeLayout(False)
        CType(Me.qPboxPrinter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.qPboxMonitor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.qPanelDoing.ResumeLayout(False)
        CType(Me.qPBoxCopy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.qPBoxPaste, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.qHelp1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.qHelp2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.qHelp3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.qHelp4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.qHelp5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.qHelp6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.qHelp7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.qBoxGraph.ResumeLayout(False)
        Me.PanelProgressBarContainer.ResumeLayout(False)
        Me.qGroupBoxDoing.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region
End Class
