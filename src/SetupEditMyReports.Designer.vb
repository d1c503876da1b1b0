<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetupEditMyReports
    Inherits MasterForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
      Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SetupEditMyReports))
      Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
      Me.lblUndo = New System.Windows.Forms.Label()
      Me.lblLegend = New System.Windows.Forms.Label()
      Me.lblHeading = New System.Windows.Forms.Label()
      Me.lblKeyin = New System.Windows.Forms.Label()
      Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
      Me.lblDemo = New System.Windows.Forms.Label()
      Me.ListView1 = New System.Windows.Forms.ListView()
      Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
      Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
      Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
      Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
      Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
      Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader()
      Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
      Me.lblClick1 = New System.Windows.Forms.Label()
      Me.lblFiltersChanged = New System.Windows.Forms.Label()
      Me.PanelScreens = New System.Windows.Forms.Panel()
      Me.LabelF3 = New System.Windows.Forms.Label()
      Me.LabelEsc = New System.Windows.Forms.Label()
      Me.LabelF4 = New System.Windows.Forms.Label()
      Me.LabelF9 = New System.Windows.Forms.Label()
      Me.LabelF7 = New System.Windows.Forms.Label()
      Me.LabelF5 = New System.Windows.Forms.Label()
      Me.LabelF1 = New System.Windows.Forms.Label()
      Me.lblRecordCount = New System.Windows.Forms.Label()
      Me.lblChangesEdit = New System.Windows.Forms.Label()
      Me.lblChangesNew = New System.Windows.Forms.Label()
      Me.lblF5Cover = New System.Windows.Forms.Label()
      Me.lblChangesDelete = New System.Windows.Forms.Label()
      Me.LBar9 = New System.Windows.Forms.Label()
      Me.Lbar8 = New System.Windows.Forms.Label()
      Me.LBar6 = New System.Windows.Forms.Label()
      Me.LabelDelete = New System.Windows.Forms.Label()
      Me.LabelEdit = New System.Windows.Forms.Label()
      Me.Lbar5 = New System.Windows.Forms.Label()
      Me.Lbar4 = New System.Windows.Forms.Label()
      Me.LabelCreate = New System.Windows.Forms.Label()
      Me.LBar1 = New System.Windows.Forms.Label()
      Me.LBar2 = New System.Windows.Forms.Label()
      Me.PanelScreens.SuspendLayout()
      Me.SuspendLayout()
      '
      'lblUndo
      '
      Me.lblUndo.BackColor = System.Drawing.Color.SteelBlue
      Me.lblUndo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblUndo.ForeColor = System.Drawing.SystemColors.HighlightText
      Me.lblUndo.Location = New System.Drawing.Point(428, 304)
      Me.lblUndo.Name = "lblUndo"
      Me.lblUndo.Size = New System.Drawing.Size(64, 16)
      Me.lblUndo.TabIndex = 3
      Me.lblUndo.Text = " or undo Delete"
      Me.lblUndo.Visible = False
      '
      'lblLegend
      '
      Me.lblLegend.BackColor = System.Drawing.Color.Transparent
      Me.lblLegend.ForeColor = System.Drawing.Color.White
      Me.lblLegend.Location = New System.Drawing.Point(548, 332)
      Me.lblLegend.Name = "lblLegend"
      Me.lblLegend.Size = New System.Drawing.Size(180, 16)
      Me.lblLegend.TabIndex = 15
      Me.lblLegend.Tag = "SKIP"
      Me.lblLegend.Text = "lblLegend not usedntil F4 Finished"
      Me.lblLegend.TextAlign = System.Drawing.ContentAlignment.MiddleRight
      Me.lblLegend.Visible = False
      '
      'lblHeading
      '
      Me.lblHeading.BackColor = System.Drawing.Color.FloralWhite
      Me.lblHeading.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.lblHeading.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblHeading.Location = New System.Drawing.Point(8, 504)
      Me.lblHeading.Name = "lblHeading"
      Me.lblHeading.Size = New System.Drawing.Size(768, 16)
      Me.lblHeading.TabIndex = 18
      Me.lblHeading.Text = "lblHeading - Assigned in program"
      Me.lblHeading.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.lblHeading.Visible = False
      '
      'lblKeyin
      '
      Me.lblKeyin.BackColor = System.Drawing.SystemColors.ActiveCaptionText
      Me.lblKeyin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.lblKeyin.ContextMenu = Me.ContextMenu1
      Me.lblKeyin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblKeyin.Location = New System.Drawing.Point(564, 288)
      Me.lblKeyin.Name = "lblKeyin"
      Me.lblKeyin.Size = New System.Drawing.Size(90, 16)
      Me.lblKeyin.TabIndex = 19
      Me.lblKeyin.Text = " Find:"
      Me.lblKeyin.Visible = False
      '
      'lblDemo
      '
      Me.lblDemo.BackColor = System.Drawing.SystemColors.Info
      Me.lblDemo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.lblDemo.Location = New System.Drawing.Point(308, 308)
      Me.lblDemo.Name = "lblDemo"
      Me.lblDemo.Size = New System.Drawing.Size(80, 16)
      Me.lblDemo.TabIndex = 0
      Me.lblDemo.Text = "lblDemo"
      Me.lblDemo.Visible = False
      '
      'ListView1
      '
      Me.ListView1.BackColor = System.Drawing.Color.White
      Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
      Me.ListView1.ContextMenu = Me.ContextMenu1
      Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.ListView1.ForeColor = System.Drawing.Color.Black
      Me.ListView1.FullRowSelect = True
      Me.ListView1.GridLines = True
      Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
      Me.ListView1.HideSelection = False
      Me.ListView1.Location = New System.Drawing.Point(0, 160)
      Me.ListView1.MultiSelect = False
      Me.ListView1.Name = "ListView1"
      Me.ListView1.Size = New System.Drawing.Size(799, 72)
      Me.ListView1.TabIndex = 0
      Me.ListView1.TabStop = False
      Me.ListView1.View = System.Windows.Forms.View.Details
      '
      'ColumnHeader1
      '
      Me.ColumnHeader1.Text = "Action"
      Me.ColumnHeader1.Width = 45
      '
      'ColumnHeader2
      '
      Me.ColumnHeader2.Text = "MyReport Title"
      Me.ColumnHeader2.Width = 440
      '
      'ColumnHeader3
      '
      Me.ColumnHeader3.Text = "Subtotal Fields"
      Me.ColumnHeader3.Width = 90
      '
      'ColumnHeader4
      '
      Me.ColumnHeader4.Text = "Sort Fields"
      Me.ColumnHeader4.Width = 70
      '
      'ColumnHeader5
      '
      Me.ColumnHeader5.Text = "Retain Filters?"
      Me.ColumnHeader5.Width = 80
      '
      'ColumnHeader6
      '
      Me.ColumnHeader6.Text = "Filters"
      Me.ColumnHeader6.Width = 400
      '
      'lblClick1
      '
      Me.lblClick1.Location = New System.Drawing.Point(648, 496)
      Me.lblClick1.Name = "lblClick1"
      Me.lblClick1.Size = New System.Drawing.Size(56, 16)
      Me.lblClick1.TabIndex = 25
      Me.lblClick1.Text = "lblClick1"
      Me.lblClick1.Visible = False
      '
      'lblFiltersChanged
      '
      Me.lblFiltersChanged.BackColor = System.Drawing.SystemColors.Info
      Me.lblFiltersChanged.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.lblFiltersChanged.Location = New System.Drawing.Point(88, 312)
      Me.lblFiltersChanged.Name = "lblFiltersChanged"
      Me.lblFiltersChanged.Size = New System.Drawing.Size(176, 16)
      Me.lblFiltersChanged.TabIndex = 35
      Me.lblFiltersChanged.Text = "Field Filters have changed"
      Me.lblFiltersChanged.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
      Me.lblFiltersChanged.Visible = False
      '
      'PanelScreens
      '
      Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
      Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.PanelScreens.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelF3, Me.LabelEsc, Me.LabelF4, Me.LabelF9, Me.LabelF7, Me.LabelF5, Me.LabelF1, Me.lblRecordCount, Me.lblChangesEdit, Me.lblChangesNew, Me.lblF5Cover, Me.lblChangesDelete})
      Me.PanelScreens.Location = New System.Drawing.Point(-1, 36)
      Me.PanelScreens.Name = "PanelScreens"
      Me.PanelScreens.Size = New System.Drawing.Size(798, 82)
      Me.PanelScreens.TabIndex = 45
      '
      'LabelF3
      '
      Me.LabelF3.BackColor = System.Drawing.Color.Transparent
      Me.LabelF3.Enabled = False
      Me.LabelF3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
      Me.LabelF3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.LabelF3.ForeColor = System.Drawing.Color.Black
      Me.LabelF3.Image = CType(resources.GetObject("LabelF3.Image"), System.Drawing.Bitmap)
      Me.LabelF3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.LabelF3.Location = New System.Drawing.Point(0, 28)
      Me.LabelF3.Name = "LabelF3"
      Me.LabelF3.Size = New System.Drawing.Size(188, 16)
      Me.LabelF3.TabIndex = 85
      Me.LabelF3.Text = "       Click a report to run  F3"
      Me.LabelF3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'LabelEsc
      '
      Me.LabelEsc.BackColor = System.Drawing.Color.Transparent
      Me.LabelEsc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
      Me.LabelEsc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.LabelEsc.ForeColor = System.Drawing.Color.Black
      Me.LabelEsc.Image = CType(resources.GetObject("LabelEsc.Image"), System.Drawing.Bitmap)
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
      Me.LabelF4.Image = CType(resources.GetObject("LabelF4.Image"), System.Drawing.Bitmap)
      Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.LabelF4.Location = New System.Drawing.Point(610, 2)
      Me.LabelF4.Name = "LabelF4"
      Me.LabelF4.Size = New System.Drawing.Size(184, 16)
      Me.LabelF4.TabIndex = 72
      Me.LabelF4.Text = "      Finished. Update and close. F4"
      Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'LabelF9
      '
      Me.LabelF9.BackColor = System.Drawing.Color.Transparent
      Me.LabelF9.FlatStyle = System.Windows.Forms.FlatStyle.Popup
      Me.LabelF9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.LabelF9.ForeColor = System.Drawing.Color.Black
      Me.LabelF9.Image = CType(resources.GetObject("LabelF9.Image"), System.Drawing.Bitmap)
      Me.LabelF9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.LabelF9.Location = New System.Drawing.Point(190, 42)
      Me.LabelF9.Name = "LabelF9"
      Me.LabelF9.Size = New System.Drawing.Size(372, 18)
      Me.LabelF9.TabIndex = 68
      Me.LabelF9.Text = "      Click a report to flag"
      Me.LabelF9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'LabelF7
      '
      Me.LabelF7.BackColor = System.Drawing.Color.Transparent
      Me.LabelF7.FlatStyle = System.Windows.Forms.FlatStyle.Popup
      Me.LabelF7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.LabelF7.ForeColor = System.Drawing.Color.Black
      Me.LabelF7.Image = CType(resources.GetObject("LabelF7.Image"), System.Drawing.Bitmap)
      Me.LabelF7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.LabelF7.Location = New System.Drawing.Point(190, 22)
      Me.LabelF7.Name = "LabelF7"
      Me.LabelF7.Size = New System.Drawing.Size(372, 18)
      Me.LabelF7.TabIndex = 63
      Me.LabelF7.Text = "      Assigned"
      Me.LabelF7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'LabelF5
      '
      Me.LabelF5.BackColor = System.Drawing.Color.Transparent
      Me.LabelF5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
      Me.LabelF5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.LabelF5.ForeColor = System.Drawing.Color.Black
      Me.LabelF5.Image = CType(resources.GetObject("LabelF5.Image"), System.Drawing.Bitmap)
      Me.LabelF5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.LabelF5.Location = New System.Drawing.Point(190, 2)
      Me.LabelF5.Name = "LabelF5"
      Me.LabelF5.Size = New System.Drawing.Size(372, 18)
      Me.LabelF5.TabIndex = 56
      Me.LabelF5.Text = "      Create a new report  F5"
      Me.LabelF5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'LabelF1
      '
      Me.LabelF1.BackColor = System.Drawing.Color.Transparent
      Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
      Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.LabelF1.ForeColor = System.Drawing.Color.Black
      Me.LabelF1.Image = CType(resources.GetObject("LabelF1.Image"), System.Drawing.Bitmap)
      Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.LabelF1.Location = New System.Drawing.Point(0, 2)
      Me.LabelF1.Name = "LabelF1"
      Me.LabelF1.Size = New System.Drawing.Size(186, 16)
      Me.LabelF1.TabIndex = 2
      Me.LabelF1.Text = "       MyReports Overview   F1"
      Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'lblRecordCount
      '
      Me.lblRecordCount.BackColor = System.Drawing.Color.Transparent
      Me.lblRecordCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblRecordCount.Location = New System.Drawing.Point(88, 64)
      Me.lblRecordCount.Name = "lblRecordCount"
      Me.lblRecordCount.Size = New System.Drawing.Size(84, 14)
      Me.lblRecordCount.TabIndex = 81
      Me.lblRecordCount.Text = "Active count:"
      Me.lblRecordCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'lblChangesEdit
      '
      Me.lblChangesEdit.BackColor = System.Drawing.Color.Transparent
      Me.lblChangesEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblChangesEdit.Location = New System.Drawing.Point(88, 48)
      Me.lblChangesEdit.Name = "lblChangesEdit"
      Me.lblChangesEdit.Size = New System.Drawing.Size(84, 14)
      Me.lblChangesEdit.TabIndex = 79
      Me.lblChangesEdit.Text = "Edits: "
      Me.lblChangesEdit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.lblChangesEdit.Visible = False
      '
      'lblChangesNew
      '
      Me.lblChangesNew.BackColor = System.Drawing.Color.Transparent
      Me.lblChangesNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblChangesNew.Location = New System.Drawing.Point(4, 48)
      Me.lblChangesNew.Name = "lblChangesNew"
      Me.lblChangesNew.Size = New System.Drawing.Size(80, 14)
      Me.lblChangesNew.TabIndex = 78
      Me.lblChangesNew.Text = "New: 0"
      Me.lblChangesNew.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.lblChangesNew.Visible = False
      '
      'lblF5Cover
      '
      Me.lblF5Cover.BackColor = System.Drawing.Color.Transparent
      Me.lblF5Cover.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblF5Cover.ForeColor = System.Drawing.Color.Black
      Me.lblF5Cover.Location = New System.Drawing.Point(190, 62)
      Me.lblF5Cover.Name = "lblF5Cover"
      Me.lblF5Cover.Size = New System.Drawing.Size(468, 12)
      Me.lblF5Cover.TabIndex = 38
      Me.lblF5Cover.Tag = ""
      Me.lblF5Cover.Text = "Click an icon, press a function key on the keyboard or, to edit, double click any" &
    " row."
      Me.lblF5Cover.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      '
      'lblChangesDelete
      '
      Me.lblChangesDelete.BackColor = System.Drawing.Color.Transparent
      Me.lblChangesDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.lblChangesDelete.Location = New System.Drawing.Point(4, 64)
      Me.lblChangesDelete.Name = "lblChangesDelete"
      Me.lblChangesDelete.Size = New System.Drawing.Size(80, 14)
      Me.lblChangesDelete.TabIndex = 80
      Me.lblChangesDelete.Text = "To Delete:"
      Me.lblChangesDelete.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.lblChangesDelete.Visible = False
      '
      'LBar9
      '
      Me.LBar9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.LBar9.Location = New System.Drawing.Point(428, 444)
      Me.LBar9.Name = "LBar9"
      Me.LBar9.Size = New System.Drawing.Size(190, 2)
      Me.LBar9.TabIndex = 84
      Me.LBar9.Visible = False
      '
      'Lbar8
      '
      Me.Lbar8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Lbar8.Location = New System.Drawing.Point(12, 372)
      Me.Lbar8.Name = "Lbar8"
      Me.Lbar8.Size = New System.Drawing.Size(160, 2)
      Me.Lbar8.TabIndex = 83
      Me.Lbar8.Visible = False
      '
      'LBar6
      '
      Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.LBar6.Location = New System.Drawing.Point(344, 332)
      Me.LBar6.Name = "LBar6"
      Me.LBar6.Size = New System.Drawing.Size(3, 84)
      Me.LBar6.TabIndex = 70
      Me.LBar6.Visible = False
      '
      'LabelDelete
      '
      Me.LabelDelete.BackColor = System.Drawing.Color.DimGray
      Me.LabelDelete.FlatStyle = System.Windows.Forms.FlatStyle.Popup
      Me.LabelDelete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.LabelDelete.ForeColor = System.Drawing.Color.White
      Me.LabelDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.LabelDelete.Location = New System.Drawing.Point(608, 392)
      Me.LabelDelete.Name = "LabelDelete"
      Me.LabelDelete.Size = New System.Drawing.Size(133, 16)
      Me.LabelDelete.TabIndex = 66
      Me.LabelDelete.Tag = "DARK"
      Me.LabelDelete.Text = " Set Delete flag"
      Me.LabelDelete.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.LabelDelete.Visible = False
      '
      'LabelEdit
      '
      Me.LabelEdit.BackColor = System.Drawing.Color.DimGray
      Me.LabelEdit.FlatStyle = System.Windows.Forms.FlatStyle.Popup
      Me.LabelEdit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.LabelEdit.ForeColor = System.Drawing.Color.White
      Me.LabelEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.LabelEdit.Location = New System.Drawing.Point(396, 380)
      Me.LabelEdit.Name = "LabelEdit"
      Me.LabelEdit.Size = New System.Drawing.Size(177, 16)
      Me.LabelEdit.TabIndex = 61
      Me.LabelEdit.Tag = "DARK"
      Me.LabelEdit.Text = " Edit:  Double click a report or"
      Me.LabelEdit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.LabelEdit.Visible = False
      '
      'Lbar5
      '
      Me.Lbar5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Lbar5.Location = New System.Drawing.Point(312, 352)
      Me.Lbar5.Name = "Lbar5"
      Me.Lbar5.Size = New System.Drawing.Size(3, 54)
      Me.Lbar5.TabIndex = 60
      Me.Lbar5.Visible = False
      '
      'Lbar4
      '
      Me.Lbar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.Lbar4.Location = New System.Drawing.Point(264, 364)
      Me.Lbar4.Name = "Lbar4"
      Me.Lbar4.Size = New System.Drawing.Size(3, 54)
      Me.Lbar4.TabIndex = 59
      Me.Lbar4.Visible = False
      '
      'LabelCreate
      '
      Me.LabelCreate.BackColor = System.Drawing.Color.DimGray
      Me.LabelCreate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
      Me.LabelCreate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.LabelCreate.ForeColor = System.Drawing.Color.White
      Me.LabelCreate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.LabelCreate.Location = New System.Drawing.Point(396, 356)
      Me.LabelCreate.Name = "LabelCreate"
      Me.LabelCreate.Size = New System.Drawing.Size(120, 16)
      Me.LabelCreate.TabIndex = 55
      Me.LabelCreate.Tag = "DARK"
      Me.LabelCreate.Text = " New"
      Me.LabelCreate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
      Me.LabelCreate.Visible = False
      '
      'LBar1
      '
      Me.LBar1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.LBar1.Location = New System.Drawing.Point(0, 268)
      Me.LBar1.Name = "LBar1"
      Me.LBar1.Size = New System.Drawing.Size(160, 2)
      Me.LBar1.TabIndex = 51
      Me.LBar1.Visible = False
      '
      'LBar2
      '
      Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
      Me.LBar2.Location = New System.Drawing.Point(204, 360)
      Me.LBar2.Name = "LBar2"
      Me.LBar2.Size = New System.Drawing.Size(3, 84)
      Me.LBar2.TabIndex = 54
      Me.LBar2.Visible = False
      '
      'SetupEditMyReports
      '
      Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
      Me.ClientSize = New System.Drawing.Size(792, 545)
      Me.ContextMenu = Me.ContextMenu1
      Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelScreens, Me.lblFiltersChanged, Me.lblClick1, Me.ListView1, Me.lblDemo, Me.lblHeading, Me.lblLegend, Me.lblKeyin, Me.lblUndo, Me.Lbar8, Me.LBar1, Me.LBar2, Me.Lbar4, Me.Lbar5, Me.LBar6, Me.LBar9, Me.LabelCreate, Me.LabelEdit, Me.LabelDelete})
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.Name = "SetupEditMyReports"
      Me.Tag = "Sys"
      Me.Text = "MyReports screen"
      Me.PanelScreens.ResumeLayout(False)
      Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblLegend As System.Windows.Forms.Label
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents lblUndo As System.Windows.Forms.Label
    Friend WithEvents lblKeyin As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblDemo As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblClick1 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblFiltersChanged As System.Windows.Forms.Label
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LBar9 As System.Windows.Forms.Label
    Friend WithEvents Lbar8 As System.Windows.Forms.Label
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelF9 As System.Windows.Forms.Label
    Friend WithEvents LabelF7 As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents lblRecordCount As System.Windows.Forms.Label
    Friend WithEvents lblChangesEdit As System.Windows.Forms.Label
    Friend WithEvents lblChangesNew As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LabelDelete As System.Windows.Forms.Label
    Friend WithEvents LabelEdit As System.Windows.Forms.Label
    Friend WithEvents Lbar5 As System.Windows.Forms.Label
    Friend WithEvents Lbar4 As System.Windows.Forms.Label
    Friend WithEvents LabelCreate As System.Windows.Forms.Label
    Friend WithEvents LBar1 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents lblF5Cover As System.Windows.Forms.Label
    Friend WithEvents lblChangesDelete As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
End Class
