Partial Public Class FormSystem
    Inherits MasterForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSystem))
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.PanelReports = New System.Windows.Forms.Panel()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.RTB4 = New System.Windows.Forms.RichTextBox()
        Me.PanelCompanies = New System.Windows.Forms.Panel()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lblCompanies = New System.Windows.Forms.Label()
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu()
        Me.lblCompanyName = New System.Windows.Forms.Label()
        Me.lblLicensedTo = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblClick5 = New System.Windows.Forms.Label()
        Me.RTB1 = New System.Windows.Forms.RichTextBox()
        Me.RTB2 = New System.Windows.Forms.RichTextBox()
        Me.RTBHeader = New System.Windows.Forms.RichTextBox()
        Me.RTB3 = New System.Windows.Forms.RichTextBox()
        Me.tboxFocus = New System.Windows.Forms.TextBox()
        Me.RTB5 = New System.Windows.Forms.RichTextBox()
        Me.LabelSSEditUsing = New System.Windows.Forms.Label()
        Me.LabelSSImport = New System.Windows.Forms.Label()
        Me.LabelSSExport = New System.Windows.Forms.Label()
        Me.LabelRecords = New System.Windows.Forms.Label()
        Me.PanelScreens = New System.Windows.Forms.Panel()
        Me.LabelJournal = New System.Windows.Forms.Label()
        Me.LabelGraph = New System.Windows.Forms.Label()
        Me.LabelQuickTotals = New System.Windows.Forms.Label()
        Me.LabelALFA = New System.Windows.Forms.Label()
        Me.LabelSSAllocate = New System.Windows.Forms.Label()
        Me.LabelDescriptions = New System.Windows.Forms.Label()
        Me.LBar2 = New System.Windows.Forms.Label()
        Me.LabelMyReports = New System.Windows.Forms.Label()
        Me.LabelGlNames = New System.Windows.Forms.Label()
        Me.LBar1 = New System.Windows.Forms.Label()
        Me.LabelLocationNames = New System.Windows.Forms.Label()
        Me.LabelVendorNames = New System.Windows.Forms.Label()
        Me.LabelLinkNames = New System.Windows.Forms.Label()
        Me.LabelTypeNames = New System.Windows.Forms.Label()
        Me.LabelFuture = New System.Windows.Forms.Label()
        Me.LabelAllocations = New System.Windows.Forms.Label()
        Me.LabelSSBoth = New System.Windows.Forms.Label()
        Me.LabelSSUpload = New System.Windows.Forms.Label()
        Me.LabelOrder = New System.Windows.Forms.Label()
        Me.LabelAbout = New System.Windows.Forms.Label()
        Me.LabelOptions = New System.Windows.Forms.Label()
        Me.LabelTips = New System.Windows.Forms.Label()
        Me.LabelPrintPrefs = New System.Windows.Forms.Label()
        Me.LblProgress = New System.Windows.Forms.Label()
        Me.PanelSystem = New System.Windows.Forms.Panel()
        Me.LabPaste = New System.Windows.Forms.Label()
        Me.LabelView = New System.Windows.Forms.Label()
        Me.PanelProgressBarContainer.SuspendLayout()
        Me.qBoxGraph.SuspendLayout()
        Me.PanelReports.SuspendLayout()
        Me.PanelCompanies.SuspendLayout()
        Me.PanelScreens.SuspendLayout()
        Me.PanelSystem.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelReports
        '
        Me.PanelReports.BackColor = System.Drawing.SystemColors.Control
        Me.PanelReports.ContextMenu = Me.ContextMenu1
        Me.PanelReports.Controls.Add(Me.ListView2)
        Me.PanelReports.Controls.Add(Me.RTB4)
        Me.PanelReports.Location = New System.Drawing.Point(180, 36)
        Me.PanelReports.Name = "PanelReports"
        Me.PanelReports.Size = New System.Drawing.Size(620, 190)
        Me.PanelReports.TabIndex = 15
        '
        'ListView2
        '
        Me.ListView2.BackColor = System.Drawing.SystemColors.Window
        Me.ListView2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ListView2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListView2.FullRowSelect = True
        Me.ListView2.GridLines = True
        Me.ListView2.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView2.HideSelection = False
        Me.ListView2.Location = New System.Drawing.Point(2, -1)
        Me.ListView2.MultiSelect = False
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(615, 169)
        Me.ListView2.TabIndex = 0
        Me.ListView2.TabStop = False
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Reports: Click to open Report Options screen and run the report"
        Me.ColumnHeader2.Width = 410
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Notes"
        Me.ColumnHeader3.Width = 185
        '
        'RTB4
        '
        Me.RTB4.BackColor = System.Drawing.Color.DimGray
        Me.RTB4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTB4.ContextMenu = Me.ContextMenu1
        Me.RTB4.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB4.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.RTB4.Location = New System.Drawing.Point(2, 168)
        Me.RTB4.Name = "RTB4"
        Me.RTB4.ReadOnly = True
        Me.RTB4.Size = New System.Drawing.Size(616, 22)
        Me.RTB4.TabIndex = 39
        Me.RTB4.TabStop = False
        Me.RTB4.Tag = "DARK"
        Me.RTB4.Text = " System Information"
        '
        'PanelCompanies
        '
        Me.PanelCompanies.BackColor = System.Drawing.SystemColors.Control
        Me.PanelCompanies.ContextMenu = Me.ContextMenu1
        Me.PanelCompanies.Controls.Add(Me.ListView1)
        Me.PanelCompanies.Controls.Add(Me.lblCompanies)
        Me.PanelCompanies.Location = New System.Drawing.Point(180, 368)
        Me.PanelCompanies.Name = "PanelCompanies"
        Me.PanelCompanies.Size = New System.Drawing.Size(620, 108)
        Me.PanelCompanies.TabIndex = 16
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.SystemColors.Window
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader4})
        Me.ListView1.ContextMenu = Me.ContextMenu1
        Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(2, -2)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(615, 104)
        Me.ListView1.TabIndex = 0
        Me.ListView1.TabStop = False
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Company/File name in use"
        Me.ColumnHeader1.Width = 276
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Application"
        Me.ColumnHeader4.Width = 319
        '
        'lblCompanies
        '
        Me.lblCompanies.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblCompanies.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanies.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblCompanies.Location = New System.Drawing.Point(6, 2)
        Me.lblCompanies.Name = "lblCompanies"
        Me.lblCompanies.Size = New System.Drawing.Size(600, 14)
        Me.lblCompanies.TabIndex = 0
        Me.lblCompanies.Text = "Company/File"
        Me.lblCompanies.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.lblCompanies.Visible = False
        '
        'lblCompanyName
        '
        Me.lblCompanyName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyName.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblCompanyName.Location = New System.Drawing.Point(500, 456)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(78, 14)
        Me.lblCompanyName.TabIndex = 6
        Me.lblCompanyName.Text = "Company name - assigned"
        Me.lblCompanyName.Visible = False
        '
        'lblLicensedTo
        '
        Me.lblLicensedTo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicensedTo.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblLicensedTo.Location = New System.Drawing.Point(688, 440)
        Me.lblLicensedTo.Name = "lblLicensedTo"
        Me.lblLicensedTo.Size = New System.Drawing.Size(66, 14)
        Me.lblLicensedTo.TabIndex = 5
        Me.lblLicensedTo.Text = "Licensed to - assigned  smLicense"
        Me.lblLicensedTo.Visible = False
        '
        'lblClick5
        '
        Me.lblClick5.Location = New System.Drawing.Point(520, 536)
        Me.lblClick5.Name = "lblClick5"
        Me.lblClick5.Size = New System.Drawing.Size(76, 16)
        Me.lblClick5.TabIndex = 24
        Me.lblClick5.Text = "lblClick5"
        Me.lblClick5.Visible = False
        '
        'RTB1
        '
        Me.RTB1.BackColor = System.Drawing.SystemColors.Window
        Me.RTB1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTB1.ContextMenu = Me.ContextMenu1
        Me.RTB1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RTB1.Location = New System.Drawing.Point(182, 228)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(440, 128)
        Me.RTB1.TabIndex = 35
        Me.RTB1.TabStop = False
        Me.RTB1.Tag = ""
        Me.RTB1.Text = "RTB1"
        '
        'RTB2
        '
        Me.RTB2.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.RTB2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTB2.ContextMenu = Me.ContextMenu2
        Me.RTB2.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB2.ForeColor = System.Drawing.Color.Black
        Me.RTB2.Location = New System.Drawing.Point(580, 484)
        Me.RTB2.Name = "RTB2"
        Me.RTB2.ReadOnly = True
        Me.RTB2.Size = New System.Drawing.Size(180, 24)
        Me.RTB2.TabIndex = 36
        Me.RTB2.TabStop = False
        Me.RTB2.Tag = "SKIP"
        Me.RTB2.Text = "RTB2"
        Me.RTB2.Visible = False
        '
        'RTBHeader
        '
        Me.RTBHeader.BackColor = System.Drawing.Color.DimGray
        Me.RTBHeader.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTBHeader.ContextMenu = Me.ContextMenu2
        Me.RTBHeader.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTBHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTBHeader.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.RTBHeader.Location = New System.Drawing.Point(1, 36)
        Me.RTBHeader.Name = "RTBHeader"
        Me.RTBHeader.ReadOnly = True
        Me.RTBHeader.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RTBHeader.Size = New System.Drawing.Size(180, 22)
        Me.RTBHeader.TabIndex = 37
        Me.RTBHeader.TabStop = False
        Me.RTBHeader.Tag = "DARK"
        Me.RTBHeader.Text = "Screens"
        '
        'RTB3
        '
        Me.RTB3.BackColor = System.Drawing.Color.DimGray
        Me.RTB3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTB3.ContextMenu = Me.ContextMenu1
        Me.RTB3.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.RTB3.Location = New System.Drawing.Point(188, 480)
        Me.RTB3.Name = "RTB3"
        Me.RTB3.ReadOnly = True
        Me.RTB3.Size = New System.Drawing.Size(180, 23)
        Me.RTB3.TabIndex = 38
        Me.RTB3.TabStop = False
        Me.RTB3.Tag = "DARK"
        Me.RTB3.Text = "        Report listing for "
        '
        'tboxFocus
        '
        Me.tboxFocus.BackColor = System.Drawing.Color.Gray
        Me.tboxFocus.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tboxFocus.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.tboxFocus.Location = New System.Drawing.Point(160, 516)
        Me.tboxFocus.Name = "tboxFocus"
        Me.tboxFocus.ReadOnly = True
        Me.tboxFocus.Size = New System.Drawing.Size(32, 13)
        Me.tboxFocus.TabIndex = 39
        Me.tboxFocus.Visible = False
        '
        'RTB5
        '
        Me.RTB5.BackColor = System.Drawing.Color.DimGray
        Me.RTB5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTB5.ContextMenu = Me.ContextMenu1
        Me.RTB5.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB5.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.RTB5.Location = New System.Drawing.Point(384, 480)
        Me.RTB5.Name = "RTB5"
        Me.RTB5.ReadOnly = True
        Me.RTB5.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RTB5.Size = New System.Drawing.Size(180, 22)
        Me.RTB5.TabIndex = 40
        Me.RTB5.TabStop = False
        Me.RTB5.Tag = "DARK"
        Me.RTB5.Text = " Company / File (click to select)"
        '
        'LabelSSEditUsing
        '
        Me.LabelSSEditUsing.BackColor = System.Drawing.Color.Transparent
        Me.LabelSSEditUsing.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelSSEditUsing.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSSEditUsing.Image = CType(resources.GetObject("LabelSSEditUsing.Image"), System.Drawing.Image)
        Me.LabelSSEditUsing.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelSSEditUsing.Location = New System.Drawing.Point(0, 80)
        Me.LabelSSEditUsing.Name = "LabelSSEditUsing"
        Me.LabelSSEditUsing.Size = New System.Drawing.Size(176, 16)
        Me.LabelSSEditUsing.TabIndex = 3
        Me.LabelSSEditUsing.Text = "      Edit using a spreadsheet"
        Me.LabelSSEditUsing.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelSSImport
        '
        Me.LabelSSImport.BackColor = System.Drawing.Color.Transparent
        Me.LabelSSImport.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelSSImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSSImport.Image = CType(resources.GetObject("LabelSSImport.Image"), System.Drawing.Image)
        Me.LabelSSImport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelSSImport.Location = New System.Drawing.Point(0, 44)
        Me.LabelSSImport.Name = "LabelSSImport"
        Me.LabelSSImport.Size = New System.Drawing.Size(176, 16)
        Me.LabelSSImport.TabIndex = 2
        Me.LabelSSImport.Text = "      Import from a spreadsheet"
        Me.LabelSSImport.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelSSExport
        '
        Me.LabelSSExport.BackColor = System.Drawing.Color.Transparent
        Me.LabelSSExport.ContextMenu = Me.ContextMenu2
        Me.LabelSSExport.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelSSExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSSExport.Image = CType(resources.GetObject("LabelSSExport.Image"), System.Drawing.Image)
        Me.LabelSSExport.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelSSExport.Location = New System.Drawing.Point(0, 22)
        Me.LabelSSExport.Name = "LabelSSExport"
        Me.LabelSSExport.Size = New System.Drawing.Size(176, 16)
        Me.LabelSSExport.TabIndex = 1
        Me.LabelSSExport.Text = "      Export to a spreadsheet"
        Me.LabelSSExport.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelRecords
        '
        Me.LabelRecords.BackColor = System.Drawing.Color.Transparent
        Me.LabelRecords.ContextMenu = Me.ContextMenu2
        Me.LabelRecords.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelRecords.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelRecords.Image = CType(resources.GetObject("LabelRecords.Image"), System.Drawing.Image)
        Me.LabelRecords.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelRecords.Location = New System.Drawing.Point(0, 4)
        Me.LabelRecords.Name = "LabelRecords"
        Me.LabelRecords.Size = New System.Drawing.Size(176, 16)
        Me.LabelRecords.TabIndex = 0
        Me.LabelRecords.Text = "      Record Listing"
        Me.LabelRecords.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelScreens
        '
        Me.PanelScreens.AutoScroll = True
        Me.PanelScreens.AutoScrollMinSize = New System.Drawing.Size(0, 10)
        Me.PanelScreens.BackColor = System.Drawing.SystemColors.Control
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.ContextMenu = Me.ContextMenu2
        Me.PanelScreens.Controls.Add(Me.LabelJournal)
        Me.PanelScreens.Controls.Add(Me.LabelGraph)
        Me.PanelScreens.Controls.Add(Me.LabelQuickTotals)
        Me.PanelScreens.Controls.Add(Me.LabelALFA)
        Me.PanelScreens.Controls.Add(Me.LabelSSAllocate)
        Me.PanelScreens.Controls.Add(Me.LabelDescriptions)
        Me.PanelScreens.Controls.Add(Me.LBar2)
        Me.PanelScreens.Controls.Add(Me.LabelMyReports)
        Me.PanelScreens.Controls.Add(Me.LabelGlNames)
        Me.PanelScreens.Controls.Add(Me.LBar1)
        Me.PanelScreens.Controls.Add(Me.LabelLocationNames)
        Me.PanelScreens.Controls.Add(Me.LabelVendorNames)
        Me.PanelScreens.Controls.Add(Me.LabelLinkNames)
        Me.PanelScreens.Controls.Add(Me.LabelTypeNames)
        Me.PanelScreens.Controls.Add(Me.LabelFuture)
        Me.PanelScreens.Controls.Add(Me.LabelAllocations)
        Me.PanelScreens.Controls.Add(Me.LabelSSEditUsing)
        Me.PanelScreens.Controls.Add(Me.LabelSSImport)
        Me.PanelScreens.Controls.Add(Me.LabelSSExport)
        Me.PanelScreens.Controls.Add(Me.LabelRecords)
        Me.PanelScreens.Controls.Add(Me.LabelSSBoth)
        Me.PanelScreens.Controls.Add(Me.LabelSSUpload)
        Me.PanelScreens.Cursor = System.Windows.Forms.Cursors.Default
        Me.PanelScreens.Location = New System.Drawing.Point(0, 60)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(180, 432)
        Me.PanelScreens.TabIndex = 41
        Me.PanelScreens.Tag = ""
        '
        'LabelJournal
        '
        Me.LabelJournal.BackColor = System.Drawing.Color.Transparent
        Me.LabelJournal.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelJournal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelJournal.Image = CType(resources.GetObject("LabelJournal.Image"), System.Drawing.Image)
        Me.LabelJournal.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelJournal.Location = New System.Drawing.Point(0, 368)
        Me.LabelJournal.Name = "LabelJournal"
        Me.LabelJournal.Size = New System.Drawing.Size(176, 16)
        Me.LabelJournal.TabIndex = 46
        Me.LabelJournal.Text = "      Paste Journal entries"
        Me.LabelJournal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelGraph
        '
        Me.LabelGraph.BackColor = System.Drawing.Color.Transparent
        Me.LabelGraph.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelGraph.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelGraph.Image = CType(resources.GetObject("LabelGraph.Image"), System.Drawing.Image)
        Me.LabelGraph.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelGraph.Location = New System.Drawing.Point(0, 352)
        Me.LabelGraph.Name = "LabelGraph"
        Me.LabelGraph.Size = New System.Drawing.Size(176, 16)
        Me.LabelGraph.TabIndex = 45
        Me.LabelGraph.Text = "      Graph Records"
        Me.LabelGraph.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelQuickTotals
        '
        Me.LabelQuickTotals.BackColor = System.Drawing.Color.Transparent
        Me.LabelQuickTotals.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelQuickTotals.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelQuickTotals.Image = CType(resources.GetObject("LabelQuickTotals.Image"), System.Drawing.Image)
        Me.LabelQuickTotals.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelQuickTotals.Location = New System.Drawing.Point(0, 332)
        Me.LabelQuickTotals.Name = "LabelQuickTotals"
        Me.LabelQuickTotals.Size = New System.Drawing.Size(176, 16)
        Me.LabelQuickTotals.TabIndex = 44
        Me.LabelQuickTotals.Text = "      Quick Totals"
        Me.LabelQuickTotals.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelALFA
        '
        Me.LabelALFA.BackColor = System.Drawing.Color.Transparent
        Me.LabelALFA.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelALFA.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelALFA.Image = CType(resources.GetObject("LabelALFA.Image"), System.Drawing.Image)
        Me.LabelALFA.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelALFA.Location = New System.Drawing.Point(0, 64)
        Me.LabelALFA.Name = "LabelALFA"
        Me.LabelALFA.Size = New System.Drawing.Size(176, 16)
        Me.LabelALFA.TabIndex = 21
        Me.LabelALFA.Text = "      Import LSBO Detail Loans"
        Me.LabelALFA.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelALFA.Visible = False
        '
        'LabelSSAllocate
        '
        Me.LabelSSAllocate.BackColor = System.Drawing.Color.Transparent
        Me.LabelSSAllocate.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelSSAllocate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSSAllocate.Image = CType(resources.GetObject("LabelSSAllocate.Image"), System.Drawing.Image)
        Me.LabelSSAllocate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelSSAllocate.Location = New System.Drawing.Point(0, 112)
        Me.LabelSSAllocate.Name = "LabelSSAllocate"
        Me.LabelSSAllocate.Size = New System.Drawing.Size(176, 16)
        Me.LabelSSAllocate.TabIndex = 20
        Me.LabelSSAllocate.Text = "      Allocate a file"
        Me.LabelSSAllocate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelDescriptions
        '
        Me.LabelDescriptions.BackColor = System.Drawing.Color.Transparent
        Me.LabelDescriptions.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelDescriptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDescriptions.Image = CType(resources.GetObject("LabelDescriptions.Image"), System.Drawing.Image)
        Me.LabelDescriptions.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelDescriptions.Location = New System.Drawing.Point(0, 172)
        Me.LabelDescriptions.Name = "LabelDescriptions"
        Me.LabelDescriptions.Size = New System.Drawing.Size(176, 14)
        Me.LabelDescriptions.TabIndex = 19
        Me.LabelDescriptions.Text = "              Description Files"
        Me.LabelDescriptions.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar2
        '
        Me.LBar2.BackColor = System.Drawing.Color.Transparent
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Cursor = System.Windows.Forms.Cursors.Default
        Me.LBar2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LBar2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LBar2.Location = New System.Drawing.Point(2, 288)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(176, 2)
        Me.LBar2.TabIndex = 18
        Me.LBar2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelMyReports
        '
        Me.LabelMyReports.BackColor = System.Drawing.Color.Transparent
        Me.LabelMyReports.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelMyReports.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMyReports.Image = CType(resources.GetObject("LabelMyReports.Image"), System.Drawing.Image)
        Me.LabelMyReports.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelMyReports.Location = New System.Drawing.Point(0, 152)
        Me.LabelMyReports.Name = "LabelMyReports"
        Me.LabelMyReports.Size = New System.Drawing.Size(176, 16)
        Me.LabelMyReports.TabIndex = 6
        Me.LabelMyReports.Text = "      MyReports"
        Me.LabelMyReports.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelGlNames
        '
        Me.LabelGlNames.BackColor = System.Drawing.Color.Transparent
        Me.LabelGlNames.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelGlNames.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelGlNames.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelGlNames.Location = New System.Drawing.Point(0, 192)
        Me.LabelGlNames.Name = "LabelGlNames"
        Me.LabelGlNames.Size = New System.Drawing.Size(176, 14)
        Me.LabelGlNames.TabIndex = 7
        Me.LabelGlNames.Text = "      General Ledger Names"
        Me.LabelGlNames.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar1
        '
        Me.LBar1.BackColor = System.Drawing.Color.Transparent
        Me.LBar1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LBar1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LBar1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LBar1.Location = New System.Drawing.Point(2, 164)
        Me.LBar1.Name = "LBar1"
        Me.LBar1.Size = New System.Drawing.Size(176, 2)
        Me.LBar1.TabIndex = 17
        Me.LBar1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelLocationNames
        '
        Me.LabelLocationNames.BackColor = System.Drawing.Color.Transparent
        Me.LabelLocationNames.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelLocationNames.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLocationNames.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelLocationNames.Location = New System.Drawing.Point(0, 268)
        Me.LabelLocationNames.Name = "LabelLocationNames"
        Me.LabelLocationNames.Size = New System.Drawing.Size(176, 14)
        Me.LabelLocationNames.TabIndex = 11
        Me.LabelLocationNames.Text = "      Location Code Names"
        Me.LabelLocationNames.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelVendorNames
        '
        Me.LabelVendorNames.BackColor = System.Drawing.Color.Transparent
        Me.LabelVendorNames.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelVendorNames.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelVendorNames.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelVendorNames.Location = New System.Drawing.Point(0, 252)
        Me.LabelVendorNames.Name = "LabelVendorNames"
        Me.LabelVendorNames.Size = New System.Drawing.Size(176, 14)
        Me.LabelVendorNames.TabIndex = 10
        Me.LabelVendorNames.Text = "      Vendor Code Names"
        Me.LabelVendorNames.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelLinkNames
        '
        Me.LabelLinkNames.BackColor = System.Drawing.Color.Transparent
        Me.LabelLinkNames.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelLinkNames.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLinkNames.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelLinkNames.Location = New System.Drawing.Point(0, 232)
        Me.LabelLinkNames.Name = "LabelLinkNames"
        Me.LabelLinkNames.Size = New System.Drawing.Size(176, 14)
        Me.LabelLinkNames.TabIndex = 9
        Me.LabelLinkNames.Tag = ""
        Me.LabelLinkNames.Text = "      Link Code Names"
        Me.LabelLinkNames.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelTypeNames
        '
        Me.LabelTypeNames.BackColor = System.Drawing.Color.Transparent
        Me.LabelTypeNames.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelTypeNames.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTypeNames.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelTypeNames.Location = New System.Drawing.Point(0, 212)
        Me.LabelTypeNames.Name = "LabelTypeNames"
        Me.LabelTypeNames.Size = New System.Drawing.Size(176, 14)
        Me.LabelTypeNames.TabIndex = 8
        Me.LabelTypeNames.Text = "      Type Code Names"
        Me.LabelTypeNames.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelFuture
        '
        Me.LabelFuture.BackColor = System.Drawing.Color.Transparent
        Me.LabelFuture.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelFuture.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFuture.Image = CType(resources.GetObject("LabelFuture.Image"), System.Drawing.Image)
        Me.LabelFuture.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelFuture.Location = New System.Drawing.Point(0, 132)
        Me.LabelFuture.Name = "LabelFuture"
        Me.LabelFuture.Size = New System.Drawing.Size(176, 16)
        Me.LabelFuture.TabIndex = 5
        Me.LabelFuture.Text = "      Future Projection Report"
        Me.LabelFuture.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelAllocations
        '
        Me.LabelAllocations.BackColor = System.Drawing.Color.Transparent
        Me.LabelAllocations.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelAllocations.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelAllocations.Image = CType(resources.GetObject("LabelAllocations.Image"), System.Drawing.Image)
        Me.LabelAllocations.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelAllocations.Location = New System.Drawing.Point(0, 96)
        Me.LabelAllocations.Name = "LabelAllocations"
        Me.LabelAllocations.Size = New System.Drawing.Size(176, 16)
        Me.LabelAllocations.TabIndex = 4
        Me.LabelAllocations.Text = "      Allocation Methods"
        Me.LabelAllocations.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelSSBoth
        '
        Me.LabelSSBoth.BackColor = System.Drawing.Color.Transparent
        Me.LabelSSBoth.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelSSBoth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSSBoth.Image = CType(resources.GetObject("LabelSSBoth.Image"), System.Drawing.Image)
        Me.LabelSSBoth.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelSSBoth.Location = New System.Drawing.Point(0, 292)
        Me.LabelSSBoth.Name = "LabelSSBoth"
        Me.LabelSSBoth.Size = New System.Drawing.Size(176, 16)
        Me.LabelSSBoth.TabIndex = 43
        Me.LabelSSBoth.Text = "      Allocate && Format a file"
        Me.LabelSSBoth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelSSUpload
        '
        Me.LabelSSUpload.BackColor = System.Drawing.Color.Transparent
        Me.LabelSSUpload.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelSSUpload.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSSUpload.Image = CType(resources.GetObject("LabelSSUpload.Image"), System.Drawing.Image)
        Me.LabelSSUpload.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelSSUpload.Location = New System.Drawing.Point(0, 312)
        Me.LabelSSUpload.Name = "LabelSSUpload"
        Me.LabelSSUpload.Size = New System.Drawing.Size(176, 16)
        Me.LabelSSUpload.TabIndex = 42
        Me.LabelSSUpload.Text = "      Format a file for uploading"
        Me.LabelSSUpload.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelOrder
        '
        Me.LabelOrder.BackColor = System.Drawing.Color.Transparent
        Me.LabelOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelOrder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOrder.Image = CType(resources.GetObject("LabelOrder.Image"), System.Drawing.Image)
        Me.LabelOrder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelOrder.Location = New System.Drawing.Point(2, 56)
        Me.LabelOrder.Name = "LabelOrder"
        Me.LabelOrder.Size = New System.Drawing.Size(160, 16)
        Me.LabelOrder.TabIndex = 16
        Me.LabelOrder.Text = "      How to order this software"
        Me.LabelOrder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelAbout
        '
        Me.LabelAbout.BackColor = System.Drawing.Color.Transparent
        Me.LabelAbout.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelAbout.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelAbout.Image = CType(resources.GetObject("LabelAbout.Image"), System.Drawing.Image)
        Me.LabelAbout.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelAbout.Location = New System.Drawing.Point(2, 104)
        Me.LabelAbout.Name = "LabelAbout"
        Me.LabelAbout.Size = New System.Drawing.Size(160, 16)
        Me.LabelAbout.TabIndex = 15
        Me.LabelAbout.Text = "      About this Software"
        Me.LabelAbout.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelOptions
        '
        Me.LabelOptions.BackColor = System.Drawing.Color.Transparent
        Me.LabelOptions.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOptions.Image = CType(resources.GetObject("LabelOptions.Image"), System.Drawing.Image)
        Me.LabelOptions.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelOptions.Location = New System.Drawing.Point(2, 80)
        Me.LabelOptions.Name = "LabelOptions"
        Me.LabelOptions.Size = New System.Drawing.Size(160, 16)
        Me.LabelOptions.TabIndex = 14
        Me.LabelOptions.Text = "      Software Options"
        Me.LabelOptions.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelTips
        '
        Me.LabelTips.BackColor = System.Drawing.Color.Transparent
        Me.LabelTips.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelTips.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTips.Image = CType(resources.GetObject("LabelTips.Image"), System.Drawing.Image)
        Me.LabelTips.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelTips.Location = New System.Drawing.Point(2, 8)
        Me.LabelTips.Name = "LabelTips"
        Me.LabelTips.Size = New System.Drawing.Size(160, 16)
        Me.LabelTips.TabIndex = 13
        Me.LabelTips.Text = "      System Menu Tips"
        Me.LabelTips.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelPrintPrefs
        '
        Me.LabelPrintPrefs.BackColor = System.Drawing.Color.Transparent
        Me.LabelPrintPrefs.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelPrintPrefs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPrintPrefs.Image = CType(resources.GetObject("LabelPrintPrefs.Image"), System.Drawing.Image)
        Me.LabelPrintPrefs.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelPrintPrefs.Location = New System.Drawing.Point(2, 32)
        Me.LabelPrintPrefs.Name = "LabelPrintPrefs"
        Me.LabelPrintPrefs.Size = New System.Drawing.Size(160, 16)
        Me.LabelPrintPrefs.TabIndex = 12
        Me.LabelPrintPrefs.Text = "      Print Preferences"
        Me.LabelPrintPrefs.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblProgress
        '
        Me.LblProgress.Location = New System.Drawing.Point(216, 508)
        Me.LblProgress.Name = "LblProgress"
        Me.LblProgress.Size = New System.Drawing.Size(148, 12)
        Me.LblProgress.TabIndex = 42
        Me.LblProgress.Text = "lblProgress"
        Me.LblProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblProgress.Visible = False
        '
        'PanelSystem
        '
        Me.PanelSystem.BackColor = System.Drawing.SystemColors.Control
        Me.PanelSystem.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelSystem.Controls.Add(Me.LabelTips)
        Me.PanelSystem.Controls.Add(Me.LabelPrintPrefs)
        Me.PanelSystem.Controls.Add(Me.LabelOptions)
        Me.PanelSystem.Controls.Add(Me.LabelOrder)
        Me.PanelSystem.Controls.Add(Me.LabelAbout)
        Me.PanelSystem.Location = New System.Drawing.Point(622, 228)
        Me.PanelSystem.Name = "PanelSystem"
        Me.PanelSystem.Size = New System.Drawing.Size(175, 128)
        Me.PanelSystem.TabIndex = 43
        '
        'LabPaste
        '
        Me.LabPaste.Image = CType(resources.GetObject("LabPaste.Image"), System.Drawing.Image)
        Me.LabPaste.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabPaste.Location = New System.Drawing.Point(388, 504)
        Me.LabPaste.Name = "LabPaste"
        Me.LabPaste.Size = New System.Drawing.Size(80, 12)
        Me.LabPaste.TabIndex = 44
        Me.LabPaste.Text = "     LabPaste"
        Me.LabPaste.Visible = False
        '
        'LabelView
        '
        Me.LabelView.Image = CType(resources.GetObject("LabelView.Image"), System.Drawing.Image)
        Me.LabelView.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelView.Location = New System.Drawing.Point(468, 508)
        Me.LabelView.Name = "LabelView"
        Me.LabelView.Size = New System.Drawing.Size(80, 12)
        Me.LabelView.TabIndex = 45
        Me.LabelView.Text = "     LabelView"
        Me.LabelView.Visible = False
        '
        'FormSystem
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(784, 520)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.PanelSystem)
        Me.Controls.Add(Me.LabelView)
        Me.Controls.Add(Me.LabPaste)
        Me.Controls.Add(Me.LblProgress)
        Me.Controls.Add(Me.RTB3)
        Me.Controls.Add(Me.RTB5)
        Me.Controls.Add(Me.tboxFocus)
        Me.Controls.Add(Me.RTB2)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.PanelReports)
        Me.Controls.Add(Me.lblClick5)
        Me.Controls.Add(Me.PanelCompanies)
        Me.Controls.Add(Me.lblCompanyName)
        Me.Controls.Add(Me.lblLicensedTo)
        Me.Controls.Add(Me.PanelScreens)
        Me.Controls.Add(Me.RTBHeader)
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormSystem"
        Me.ShowInTaskbar = True
        Me.Tag = "Sys"
        Me.Text = "BELTERA  THRIFTYP"
        Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
        Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
        Me.Controls.SetChildIndex(Me.RTBHeader, 0)
        Me.Controls.SetChildIndex(Me.PanelScreens, 0)
        Me.Controls.SetChildIndex(Me.lblLicensedTo, 0)
        Me.Controls.SetChildIndex(Me.lblCompanyName, 0)
        Me.Controls.SetChildIndex(Me.PanelCompanies, 0)
        Me.Controls.SetChildIndex(Me.lblClick5, 0)
        Me.Controls.SetChildIndex(Me.PanelReports, 0)
        Me.Controls.SetChildIndex(Me.RTB1, 0)
        Me.Controls.SetChildIndex(Me.RTB2, 0)
        Me.Controls.SetChildIndex(Me.tboxFocus, 0)
        Me.Controls.SetChildIndex(Me.RTB5, 0)
        Me.Controls.SetChildIndex(Me.RTB3, 0)
        Me.Controls.SetChildIndex(Me.LblProgress, 0)
        Me.Controls.SetChildIndex(Me.LabPaste, 0)
        Me.Controls.SetChildIndex(Me.LabelView, 0)
        Me.Controls.SetChildIndex(Me.PanelSystem, 0)
        Me.PanelProgressBarContainer.ResumeLayout(False)
        Me.qBoxGraph.ResumeLayout(False)
        Me.PanelReports.ResumeLayout(False)
        Me.PanelCompanies.ResumeLayout(False)
        Me.PanelScreens.ResumeLayout(False)
        Me.PanelSystem.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
