Partial Class FieldsMyReports
    Inherits MasterForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents PanelDesc As System.Windows.Forms.Panel
    Friend WithEvents LblDesc As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents TboxName As System.Windows.Forms.TextBox
    Friend WithEvents lblMethodDescription As System.Windows.Forms.Label
    Friend WithEvents TboxDescription As System.Windows.Forms.TextBox
    Friend WithEvents tboxHelp As System.Windows.Forms.TextBox
    Friend WithEvents lblClick1 As System.Windows.Forms.Label
    Friend WithEvents lblUpdatingCenters As System.Windows.Forms.Label
    Friend WithEvents btnF5 As System.Windows.Forms.Button
    Friend WithEvents lblCostCenters As System.Windows.Forms.Label
    Friend WithEvents PnlCopy As System.Windows.Forms.Panel
    Friend WithEvents lblCopy As System.Windows.Forms.Label
    Friend WithEvents lblCopytext As System.Windows.Forms.Label
    Friend WithEvents btnF6 As System.Windows.Forms.Button
    Friend WithEvents lboxCopy As System.Windows.Forms.ListBox
    Friend WithEvents lblMethodHeading As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblRecipient As System.Windows.Forms.Label
    Friend WithEvents TBoxSort As System.Windows.Forms.TextBox
    Friend WithEvents LV1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblRetain As System.Windows.Forms.Label
    Friend WithEvents lblRetainYN As System.Windows.Forms.Label
    Friend WithEvents lblRemoveFilters As System.Windows.Forms.Label
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LBar5 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelEsc As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FieldsMyReports))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.PanelDesc = New System.Windows.Forms.Panel()
        Me.lblRemoveFilters = New System.Windows.Forms.Label()
        Me.lblRetainYN = New System.Windows.Forms.Label()
        Me.lblRetain = New System.Windows.Forms.Label()
        Me.TBoxSort = New System.Windows.Forms.TextBox()
        Me.TboxDescription = New System.Windows.Forms.TextBox()
        Me.lblMethodDescription = New System.Windows.Forms.Label()
        Me.TboxName = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.LblDesc = New System.Windows.Forms.Label()
        Me.lblCostCenters = New System.Windows.Forms.Label()
        Me.btnF5 = New System.Windows.Forms.Button()
        Me.lblRecipient = New System.Windows.Forms.Label()
        Me.tboxHelp = New System.Windows.Forms.TextBox()
        Me.lblClick1 = New System.Windows.Forms.Label()
        Me.lblUpdatingCenters = New System.Windows.Forms.Label()
        Me.PnlCopy = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblMethodHeading = New System.Windows.Forms.Label()
        Me.lboxCopy = New System.Windows.Forms.ListBox()
        Me.btnF6 = New System.Windows.Forms.Button()
        Me.lblCopytext = New System.Windows.Forms.Label()
        Me.lblCopy = New System.Windows.Forms.Label()
        Me.LV1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PanelScreens = New System.Windows.Forms.Panel()
        Me.LabelEsc = New System.Windows.Forms.Label()
        Me.LabelF4 = New System.Windows.Forms.Label()
        Me.LabelF1 = New System.Windows.Forms.Label()
        Me.LBar6 = New System.Windows.Forms.Label()
        Me.LBar5 = New System.Windows.Forms.Label()
        Me.LBar2 = New System.Windows.Forms.Label()
        Me.PanelDesc.SuspendLayout()
        Me.PnlCopy.SuspendLayout()
        Me.PanelScreens.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelDesc
        '
        Me.PanelDesc.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PanelDesc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelDesc.ContextMenu = Me.ContextMenu1
        Me.PanelDesc.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblRemoveFilters, Me.lblRetainYN, Me.lblRetain, Me.TBoxSort, Me.TboxDescription, Me.lblMethodDescription, Me.TboxName, Me.lblName, Me.LblDesc})
        Me.PanelDesc.Location = New System.Drawing.Point(0, 40)
        Me.PanelDesc.Name = "PanelDesc"
        Me.PanelDesc.Size = New System.Drawing.Size(448, 192)
        Me.PanelDesc.TabIndex = 19
        '
        'lblRemoveFilters
        '
        Me.lblRemoveFilters.BackColor = System.Drawing.SystemColors.Info
        Me.lblRemoveFilters.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRemoveFilters.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRemoveFilters.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblRemoveFilters.Location = New System.Drawing.Point(196, 168)
        Me.lblRemoveFilters.Name = "lblRemoveFilters"
        Me.lblRemoveFilters.Size = New System.Drawing.Size(188, 18)
        Me.lblRemoveFilters.TabIndex = 7
        Me.lblRemoveFilters.Tag = "SKIP"
        Me.lblRemoveFilters.Text = "Existing Filters will be removed"
        Me.lblRemoveFilters.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblRemoveFilters.Visible = False
        '
        'lblRetainYN
        '
        Me.lblRetainYN.BackColor = System.Drawing.Color.White
        Me.lblRetainYN.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRetainYN.ForeColor = System.Drawing.Color.Black
        Me.lblRetainYN.Location = New System.Drawing.Point(402, 142)
        Me.lblRetainYN.Name = "lblRetainYN"
        Me.lblRetainYN.Size = New System.Drawing.Size(24, 20)
        Me.lblRetainYN.TabIndex = 6
        Me.lblRetainYN.Tag = "SKIP"
        Me.lblRetainYN.Text = "N"
        Me.lblRetainYN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRetain
        '
        Me.lblRetain.BackColor = System.Drawing.Color.Transparent
        Me.lblRetain.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRetain.ForeColor = System.Drawing.Color.Black
        Me.lblRetain.Location = New System.Drawing.Point(4, 144)
        Me.lblRetain.Name = "lblRetain"
        Me.lblRetain.Size = New System.Drawing.Size(396, 18)
        Me.lblRetain.TabIndex = 5
        Me.lblRetain.Text = "Retain Field Filters? (click box to change)"
        Me.lblRetain.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TBoxSort
        '
        Me.TBoxSort.BackColor = System.Drawing.Color.White
        Me.TBoxSort.ContextMenu = Me.ContextMenu1
        Me.TBoxSort.ForeColor = System.Drawing.Color.Black
        Me.TBoxSort.Location = New System.Drawing.Point(304, 110)
        Me.TBoxSort.MaxLength = 15
        Me.TBoxSort.Name = "TBoxSort"
        Me.TBoxSort.Size = New System.Drawing.Size(124, 20)
        Me.TBoxSort.TabIndex = 2
        Me.TBoxSort.Text = "TBoxSort"
        '
        'TboxDescription
        '
        Me.TboxDescription.BackColor = System.Drawing.Color.White
        Me.TboxDescription.ContextMenu = Me.ContextMenu1
        Me.TboxDescription.ForeColor = System.Drawing.Color.Black
        Me.TboxDescription.Location = New System.Drawing.Point(4, 26)
        Me.TboxDescription.MaxLength = 110
        Me.TboxDescription.Name = "TboxDescription"
        Me.TboxDescription.Size = New System.Drawing.Size(424, 20)
        Me.TboxDescription.TabIndex = 0
        Me.TboxDescription.Text = "TboxDescription"
        '
        'lblMethodDescription
        '
        Me.lblMethodDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblMethodDescription.ForeColor = System.Drawing.Color.Black
        Me.lblMethodDescription.Location = New System.Drawing.Point(4, 6)
        Me.lblMethodDescription.Name = "lblMethodDescription"
        Me.lblMethodDescription.Size = New System.Drawing.Size(188, 18)
        Me.lblMethodDescription.TabIndex = 4
        Me.lblMethodDescription.Text = "Report Title"
        '
        'TboxName
        '
        Me.TboxName.BackColor = System.Drawing.Color.White
        Me.TboxName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TboxName.ContextMenu = Me.ContextMenu1
        Me.TboxName.ForeColor = System.Drawing.Color.Black
        Me.TboxName.Location = New System.Drawing.Point(304, 72)
        Me.TboxName.MaxLength = 50
        Me.TboxName.Name = "TboxName"
        Me.TboxName.Size = New System.Drawing.Size(124, 20)
        Me.TboxName.TabIndex = 1
        Me.TboxName.Text = "TBOXNAME"
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        Me.lblName.ForeColor = System.Drawing.Color.Black
        Me.lblName.Location = New System.Drawing.Point(0, 60)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(300, 32)
        Me.lblName.TabIndex = 2
        Me.lblName.Text = "Subtotal Fields are also sort fields.  Separate Subtotal Field numbers with a com" & _
        "ma"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblDesc
        '
        Me.LblDesc.BackColor = System.Drawing.Color.Transparent
        Me.LblDesc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDesc.ForeColor = System.Drawing.Color.Black
        Me.LblDesc.Location = New System.Drawing.Point(0, 96)
        Me.LblDesc.Name = "LblDesc"
        Me.LblDesc.Size = New System.Drawing.Size(300, 32)
        Me.LblDesc.TabIndex = 1
        Me.LblDesc.Text = "Sort Fields  are generally blank.  If entered, separate Field numbers with a comm" & _
        "a"
        Me.LblDesc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCostCenters
        '
        Me.lblCostCenters.Location = New System.Drawing.Point(664, 432)
        Me.lblCostCenters.Name = "lblCostCenters"
        Me.lblCostCenters.Size = New System.Drawing.Size(40, 16)
        Me.lblCostCenters.TabIndex = 6
        Me.lblCostCenters.Text = "Recipient count:"
        Me.lblCostCenters.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblCostCenters.Visible = False
        '
        'btnF5
        '
        Me.btnF5.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnF5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnF5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnF5.Location = New System.Drawing.Point(528, 456)
        Me.btnF5.Name = "btnF5"
        Me.btnF5.Size = New System.Drawing.Size(168, 28)
        Me.btnF5.TabIndex = 0
        Me.btnF5.TabStop = False
        Me.btnF5.Text = "Edit Recipients* - Assigned"
        Me.btnF5.Visible = False
        '
        'lblRecipient
        '
        Me.lblRecipient.BackColor = System.Drawing.SystemColors.Info
        Me.lblRecipient.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRecipient.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecipient.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblRecipient.Location = New System.Drawing.Point(412, 468)
        Me.lblRecipient.Name = "lblRecipient"
        Me.lblRecipient.Size = New System.Drawing.Size(96, 44)
        Me.lblRecipient.TabIndex = 7
        Me.lblRecipient.Text = "lblRecipient - Text is assigned.  Form is relocated."
        Me.lblRecipient.Visible = False
        '
        'tboxHelp
        '
        Me.tboxHelp.BackColor = System.Drawing.SystemColors.ControlLight
        Me.tboxHelp.CausesValidation = False
        Me.tboxHelp.ContextMenu = Me.ContextMenu1
        Me.tboxHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxHelp.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.tboxHelp.Location = New System.Drawing.Point(450, 40)
        Me.tboxHelp.Multiline = True
        Me.tboxHelp.Name = "tboxHelp"
        Me.tboxHelp.ReadOnly = True
        Me.tboxHelp.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tboxHelp.Size = New System.Drawing.Size(291, 60)
        Me.tboxHelp.TabIndex = 20
        Me.tboxHelp.TabStop = False
        Me.tboxHelp.Text = "Rem overwritten by qRTBTemp and width set to remaining size of form"
        Me.tboxHelp.Visible = False
        '
        'lblClick1
        '
        Me.lblClick1.BackColor = System.Drawing.Color.White
        Me.lblClick1.ForeColor = System.Drawing.Color.Black
        Me.lblClick1.Location = New System.Drawing.Point(412, 440)
        Me.lblClick1.Name = "lblClick1"
        Me.lblClick1.Size = New System.Drawing.Size(72, 16)
        Me.lblClick1.TabIndex = 0
        Me.lblClick1.Text = "lblClick1"
        Me.lblClick1.Visible = False
        '
        'lblUpdatingCenters
        '
        Me.lblUpdatingCenters.BackColor = System.Drawing.Color.White
        Me.lblUpdatingCenters.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUpdatingCenters.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpdatingCenters.Location = New System.Drawing.Point(492, 416)
        Me.lblUpdatingCenters.Name = "lblUpdatingCenters"
        Me.lblUpdatingCenters.Size = New System.Drawing.Size(168, 40)
        Me.lblUpdatingCenters.TabIndex = 21
        Me.lblUpdatingCenters.Text = "Linking Recipients and Units to new Method Name ...."
        Me.lblUpdatingCenters.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblUpdatingCenters.Visible = False
        '
        'PnlCopy
        '
        Me.PnlCopy.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.PnlCopy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlCopy.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.lblMethodHeading, Me.lboxCopy, Me.btnF6, Me.lblCopytext, Me.lblCopy})
        Me.PnlCopy.Location = New System.Drawing.Point(520, 484)
        Me.PnlCopy.Name = "PnlCopy"
        Me.PnlCopy.Size = New System.Drawing.Size(184, 28)
        Me.PnlCopy.TabIndex = 22
        Me.PnlCopy.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(360, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Click a Method to select its Recipients, then click 'Copy'"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblMethodHeading
        '
        Me.lblMethodHeading.Location = New System.Drawing.Point(84, 56)
        Me.lblMethodHeading.Name = "lblMethodHeading"
        Me.lblMethodHeading.Size = New System.Drawing.Size(280, 12)
        Me.lblMethodHeading.TabIndex = 6
        Me.lblMethodHeading.Text = "Method      Recipients"
        Me.lblMethodHeading.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lboxCopy
        '
        Me.lboxCopy.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lboxCopy.ContextMenu = Me.ContextMenu1
        Me.lboxCopy.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lboxCopy.Location = New System.Drawing.Point(76, 72)
        Me.lboxCopy.Name = "lboxCopy"
        Me.lboxCopy.ScrollAlwaysVisible = True
        Me.lboxCopy.Size = New System.Drawing.Size(308, 69)
        Me.lboxCopy.TabIndex = 5
        Me.lboxCopy.TabStop = False
        '
        'btnF6
        '
        Me.btnF6.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnF6.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnF6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnF6.Location = New System.Drawing.Point(8, 90)
        Me.btnF6.Name = "btnF6"
        Me.btnF6.Size = New System.Drawing.Size(60, 23)
        Me.btnF6.TabIndex = 4
        Me.btnF6.TabStop = False
        Me.btnF6.Text = "Copy"
        Me.btnF6.Visible = False
        '
        'lblCopytext
        '
        Me.lblCopytext.Location = New System.Drawing.Point(4, 20)
        Me.lblCopytext.Name = "lblCopytext"
        Me.lblCopytext.Size = New System.Drawing.Size(368, 12)
        Me.lblCopytext.TabIndex = 3
        Me.lblCopytext.Text = "Recipients from another Method can be copied to this Method."
        Me.lblCopytext.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblCopy
        '
        Me.lblCopy.BackColor = System.Drawing.Color.Transparent
        Me.lblCopy.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopy.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblCopy.Name = "lblCopy"
        Me.lblCopy.Size = New System.Drawing.Size(372, 16)
        Me.lblCopy.TabIndex = 1
        Me.lblCopy.Text = " Once a Method Name has been entered, "
        Me.lblCopy.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LV1
        '
        Me.LV1.BackColor = System.Drawing.Color.White
        Me.LV1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.LV1.ContextMenu = Me.ContextMenu1
        Me.LV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV1.ForeColor = System.Drawing.Color.Black
        Me.LV1.GridLines = True
        Me.LV1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LV1.LabelWrap = False
        Me.LV1.Location = New System.Drawing.Point(0, 236)
        Me.LV1.MultiSelect = False
        Me.LV1.Name = "LV1"
        Me.LV1.Size = New System.Drawing.Size(448, 128)
        Me.LV1.TabIndex = 35
        Me.LV1.TabStop = False
        Me.LV1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "No."
        Me.ColumnHeader1.Width = 40
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Click a field number in the No. column to make it a Subtotal"
        Me.ColumnHeader2.Width = 375
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelEsc, Me.LabelF4, Me.LabelF1})
        Me.PanelScreens.Location = New System.Drawing.Point(0, 368)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(800, 40)
        Me.PanelScreens.TabIndex = 39
        '
        'LabelEsc
        '
        Me.LabelEsc.BackColor = System.Drawing.Color.Transparent
        Me.LabelEsc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelEsc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEsc.ForeColor = System.Drawing.Color.Black
        Me.LabelEsc.Image = CType(resources.GetObject("LabelEsc.Image"), System.Drawing.Bitmap)
        Me.LabelEsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Location = New System.Drawing.Point(596, 10)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(92, 16)
        Me.LabelEsc.TabIndex = 75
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
        Me.LabelF4.Location = New System.Drawing.Point(700, 10)
        Me.LabelF4.Name = "LabelF4"
        Me.LabelF4.Size = New System.Drawing.Size(92, 16)
        Me.LabelF4.TabIndex = 73
        Me.LabelF4.Text = "      Finished  F4"
        Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF4.Visible = False
        '
        'LabelF1
        '
        Me.LabelF1.BackColor = System.Drawing.Color.Transparent
        Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF1.ForeColor = System.Drawing.Color.Black
        Me.LabelF1.Image = CType(resources.GetObject("LabelF1.Image"), System.Drawing.Bitmap)
        Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Location = New System.Drawing.Point(1, 10)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(111, 16)
        Me.LabelF1.TabIndex = 3
        Me.LabelF1.Text = "       Enlarge Help  F1"
        Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(260, 436)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 37)
        Me.LBar6.TabIndex = 74
        Me.LBar6.Visible = False
        '
        'LBar5
        '
        Me.LBar5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar5.Location = New System.Drawing.Point(176, 428)
        Me.LBar5.Name = "LBar5"
        Me.LBar5.Size = New System.Drawing.Size(3, 37)
        Me.LBar5.TabIndex = 64
        Me.LBar5.Visible = False
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(120, 432)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 37)
        Me.LBar2.TabIndex = 56
        Me.LBar2.Visible = False
        '
        'FieldsMyReports
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 545)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelScreens, Me.LV1, Me.PnlCopy, Me.lblUpdatingCenters, Me.lblClick1, Me.tboxHelp, Me.PanelDesc, Me.lblRecipient, Me.btnF5, Me.lblCostCenters, Me.LBar2, Me.LBar5, Me.LBar6})
        Me.Name = "FieldsMyReports"
        Me.Tag = "SYS"
        Me.Text = "Report Editing screen"
        Me.PanelDesc.ResumeLayout(False)
        Me.PnlCopy.ResumeLayout(False)
        Me.PanelScreens.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
