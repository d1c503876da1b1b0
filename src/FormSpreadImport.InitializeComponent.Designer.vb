Partial Public Class FormSpreadImport
    Inherits MasterForm


    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSpreadImport))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.Tbox1 = New System.Windows.Forms.TextBox()
        Me.lblA1 = New System.Windows.Forms.Label()
        Me.TB1 = New System.Windows.Forms.TextBox()
        Me.LblB1 = New System.Windows.Forms.Label()
        Me.lblHeading = New System.Windows.Forms.Label()
        Me.lblA9 = New System.Windows.Forms.Label()
        Me.lblA8 = New System.Windows.Forms.Label()
        Me.lblA7 = New System.Windows.Forms.Label()
        Me.lblA6 = New System.Windows.Forms.Label()
        Me.lblA5 = New System.Windows.Forms.Label()
        Me.lblA4 = New System.Windows.Forms.Label()
        Me.lblA3 = New System.Windows.Forms.Label()
        Me.lblA2 = New System.Windows.Forms.Label()
        Me.lblA16 = New System.Windows.Forms.Label()
        Me.lblA15 = New System.Windows.Forms.Label()
        Me.lblA14 = New System.Windows.Forms.Label()
        Me.lblA13 = New System.Windows.Forms.Label()
        Me.lblA12 = New System.Windows.Forms.Label()
        Me.lblA11 = New System.Windows.Forms.Label()
        Me.lblA10 = New System.Windows.Forms.Label()
        Me.lblA20 = New System.Windows.Forms.Label()
        Me.lblA19 = New System.Windows.Forms.Label()
        Me.lblA18 = New System.Windows.Forms.Label()
        Me.lblA17 = New System.Windows.Forms.Label()
        Me.lblA30 = New System.Windows.Forms.Label()
        Me.TB2 = New System.Windows.Forms.TextBox()
        Me.TB3 = New System.Windows.Forms.TextBox()
        Me.TB4 = New System.Windows.Forms.TextBox()
        Me.TB5 = New System.Windows.Forms.TextBox()
        Me.TB6 = New System.Windows.Forms.TextBox()
        Me.TB7 = New System.Windows.Forms.TextBox()
        Me.TB8 = New System.Windows.Forms.TextBox()
        Me.TB9 = New System.Windows.Forms.TextBox()
        Me.TB10 = New System.Windows.Forms.TextBox()
        Me.TB11 = New System.Windows.Forms.TextBox()
        Me.TB12 = New System.Windows.Forms.TextBox()
        Me.TB13 = New System.Windows.Forms.TextBox()
        Me.TB14 = New System.Windows.Forms.TextBox()
        Me.TB15 = New System.Windows.Forms.TextBox()
        Me.TB16 = New System.Windows.Forms.TextBox()
        Me.TB17 = New System.Windows.Forms.TextBox()
        Me.TB18 = New System.Windows.Forms.TextBox()
        Me.TB19 = New System.Windows.Forms.TextBox()
        Me.TB20 = New System.Windows.Forms.TextBox()
        Me.TB30 = New System.Windows.Forms.TextBox()
        Me.LblB2 = New System.Windows.Forms.Label()
        Me.LblB3 = New System.Windows.Forms.Label()
        Me.lblB4 = New System.Windows.Forms.Label()
        Me.lblB5 = New System.Windows.Forms.Label()
        Me.lblB6 = New System.Windows.Forms.Label()
        Me.lblB7 = New System.Windows.Forms.Label()
        Me.lblB8 = New System.Windows.Forms.Label()
        Me.lblB9 = New System.Windows.Forms.Label()
        Me.lblB10 = New System.Windows.Forms.Label()
        Me.lblB11 = New System.Windows.Forms.Label()
        Me.lblB12 = New System.Windows.Forms.Label()
        Me.lblB13 = New System.Windows.Forms.Label()
        Me.lblB14 = New System.Windows.Forms.Label()
        Me.lblB15 = New System.Windows.Forms.Label()
        Me.lblB16 = New System.Windows.Forms.Label()
        Me.lblB17 = New System.Windows.Forms.Label()
        Me.lblB18 = New System.Windows.Forms.Label()
        Me.lblB19 = New System.Windows.Forms.Label()
        Me.lblB20 = New System.Windows.Forms.Label()
        Me.lblB30 = New System.Windows.Forms.Label()
        Me.lblClick1 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblClick2 = New System.Windows.Forms.Label()
        Me.PanelReplaceMasterFile = New System.Windows.Forms.Panel()
        Me.RBNo = New System.Windows.Forms.RadioButton()
        Me.RBYes = New System.Windows.Forms.RadioButton()
        Me.lblReplace = New System.Windows.Forms.Label()
        Me.RTB2 = New System.Windows.Forms.RichTextBox()
        Me.PanelScreens = New System.Windows.Forms.Panel()
        Me.LabelF6 = New System.Windows.Forms.Label()
        Me.LabelF3 = New System.Windows.Forms.Label()
        Me.LabelF4 = New System.Windows.Forms.Label()
        Me.LabelEsc = New System.Windows.Forms.Label()
        Me.LabelF2 = New System.Windows.Forms.Label()
        Me.LabelF1 = New System.Windows.Forms.Label()
        Me.LabelF5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LBar4 = New System.Windows.Forms.Label()
        Me.LBar6 = New System.Windows.Forms.Label()
        Me.LBar3 = New System.Windows.Forms.Label()
        Me.LBar2 = New System.Windows.Forms.Label()
        Me.PanelFields = New System.Windows.Forms.Panel()
        Me.LblA21 = New System.Windows.Forms.Label()
        Me.LblA22 = New System.Windows.Forms.Label()
        Me.TB21 = New System.Windows.Forms.TextBox()
        Me.TB22 = New System.Windows.Forms.TextBox()
        Me.LblB21 = New System.Windows.Forms.Label()
        Me.LblB22 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.LblANotes = New System.Windows.Forms.Label()
        Me.TBNotes = New System.Windows.Forms.TextBox()
        Me.LblBNotes = New System.Windows.Forms.Label()
        Me.PanelProgressBarContainer.SuspendLayout()
        Me.qBoxGraph.SuspendLayout()
        Me.PanelReplaceMasterFile.SuspendLayout()
        Me.PanelScreens.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tbox1
        '
        Me.Tbox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tbox1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Tbox1.ContextMenu = Me.ContextMenu1
        Me.Tbox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Tbox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tbox1.Location = New System.Drawing.Point(676, 532)
        Me.Tbox1.Multiline = True
        Me.Tbox1.Name = "Tbox1"
        Me.Tbox1.ReadOnly = True
        Me.Tbox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Tbox1.Size = New System.Drawing.Size(102, 20)
        Me.Tbox1.TabIndex = 22
        Me.Tbox1.TabStop = False
        Me.Tbox1.Text = "Tbox1  not used"
        Me.Tbox1.Visible = False
        Me.Tbox1.WordWrap = False
        '
        'lblA1
        '
        Me.lblA1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA1.ContextMenu = Me.ContextMenu1
        Me.lblA1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblA1.Location = New System.Drawing.Point(2, 60)
        Me.lblA1.Name = "lblA1"
        Me.lblA1.Size = New System.Drawing.Size(148, 20)
        Me.lblA1.TabIndex = 23
        Me.lblA1.Text = "lblA1 Description"
        Me.lblA1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TB1
        '
        Me.TB1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TB1.ContextMenu = Me.ContextMenu1
        Me.TB1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB1.Location = New System.Drawing.Point(152, 59)
        Me.TB1.MaxLength = 2
        Me.TB1.Name = "TB1"
        Me.TB1.Size = New System.Drawing.Size(30, 21)
        Me.TB1.TabIndex = 1
        Me.TB1.Text = "1"
        '
        'LblB1
        '
        Me.LblB1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LblB1.ContextMenu = Me.ContextMenu1
        Me.LblB1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblB1.Location = New System.Drawing.Point(183, 60)
        Me.LblB1.Name = "LblB1"
        Me.LblB1.Size = New System.Drawing.Size(188, 20)
        Me.LblB1.TabIndex = 25
        Me.LblB1.Text = "lblB1 Def Description"
        Me.LblB1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblHeading
        '
        Me.lblHeading.BackColor = System.Drawing.Color.DimGray
        Me.lblHeading.ContextMenu = Me.ContextMenu1
        Me.lblHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblHeading.Location = New System.Drawing.Point(2, 38)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(370, 20)
        Me.lblHeading.TabIndex = 26
        Me.lblHeading.Tag = "DARK"
        Me.lblHeading.Text = "Field name          Import from column        Default value"
        Me.lblHeading.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA9
        '
        Me.lblA9.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA9.Location = New System.Drawing.Point(8, 236)
        Me.lblA9.Name = "lblA9"
        Me.lblA9.Size = New System.Drawing.Size(148, 20)
        Me.lblA9.TabIndex = 27
        Me.lblA9.Text = "lblA9 GL to Debit"
        Me.lblA9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA8
        '
        Me.lblA8.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA8.Location = New System.Drawing.Point(8, 214)
        Me.lblA8.Name = "lblA8"
        Me.lblA8.Size = New System.Drawing.Size(148, 20)
        Me.lblA8.TabIndex = 28
        Me.lblA8.Text = "lblA8 Take Prior Thru Date"
        Me.lblA8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA7
        '
        Me.lblA7.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA7.Location = New System.Drawing.Point(8, 192)
        Me.lblA7.Name = "lblA7"
        Me.lblA7.Size = New System.Drawing.Size(148, 20)
        Me.lblA7.TabIndex = 29
        Me.lblA7.Text = "lblA7 Term in Months"
        Me.lblA7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA6
        '
        Me.lblA6.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA6.Location = New System.Drawing.Point(8, 170)
        Me.lblA6.Name = "lblA6"
        Me.lblA6.Size = New System.Drawing.Size(148, 20)
        Me.lblA6.TabIndex = 30
        Me.lblA6.Text = "lblA6 Method"
        Me.lblA6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA5
        '
        Me.lblA5.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA5.Location = New System.Drawing.Point(8, 148)
        Me.lblA5.Name = "lblA5"
        Me.lblA5.Size = New System.Drawing.Size(148, 20)
        Me.lblA5.TabIndex = 31
        Me.lblA5.Text = "lblA5 Salvage Value"
        Me.lblA5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA4
        '
        Me.lblA4.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA4.Location = New System.Drawing.Point(8, 126)
        Me.lblA4.Name = "lblA4"
        Me.lblA4.Size = New System.Drawing.Size(148, 20)
        Me.lblA4.TabIndex = 32
        Me.lblA4.Text = "lblA4 Amount"
        Me.lblA4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA3
        '
        Me.lblA3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA3.Location = New System.Drawing.Point(8, 104)
        Me.lblA3.Name = "lblA3"
        Me.lblA3.Size = New System.Drawing.Size(140, 20)
        Me.lblA3.TabIndex = 33
        Me.lblA3.Text = "lbl A3 Acquired"
        Me.lblA3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA2
        '
        Me.lblA2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA2.Location = New System.Drawing.Point(2, 82)
        Me.lblA2.Name = "lblA2"
        Me.lblA2.Size = New System.Drawing.Size(148, 20)
        Me.lblA2.TabIndex = 34
        Me.lblA2.Text = "lblA2 Additional Description"
        Me.lblA2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA16
        '
        Me.lblA16.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA16.Location = New System.Drawing.Point(8, 390)
        Me.lblA16.Name = "lblA16"
        Me.lblA16.Size = New System.Drawing.Size(148, 20)
        Me.lblA16.TabIndex = 35
        Me.lblA16.Text = "lblA16 Tag Number"
        Me.lblA16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA15
        '
        Me.lblA15.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA15.Location = New System.Drawing.Point(8, 368)
        Me.lblA15.Name = "lblA15"
        Me.lblA15.Size = New System.Drawing.Size(148, 20)
        Me.lblA15.TabIndex = 36
        Me.lblA15.Text = "lblA15 Vendor"
        Me.lblA15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA14
        '
        Me.lblA14.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA14.Location = New System.Drawing.Point(8, 346)
        Me.lblA14.Name = "lblA14"
        Me.lblA14.Size = New System.Drawing.Size(148, 20)
        Me.lblA14.TabIndex = 37
        Me.lblA14.Text = "lblA14 Link Key"
        Me.lblA14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA13
        '
        Me.lblA13.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA13.Location = New System.Drawing.Point(8, 324)
        Me.lblA13.Name = "lblA13"
        Me.lblA13.Size = New System.Drawing.Size(148, 20)
        Me.lblA13.TabIndex = 38
        Me.lblA13.Text = "lblA13 Type Code"
        Me.lblA13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA12
        '
        Me.lblA12.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA12.Location = New System.Drawing.Point(8, 302)
        Me.lblA12.Name = "lblA12"
        Me.lblA12.Size = New System.Drawing.Size(148, 20)
        Me.lblA12.TabIndex = 39
        Me.lblA12.Text = "lblA12 Review/Maturity Date"
        Me.lblA12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA11
        '
        Me.lblA11.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA11.Location = New System.Drawing.Point(8, 280)
        Me.lblA11.Name = "lblA11"
        Me.lblA11.Size = New System.Drawing.Size(148, 20)
        Me.lblA11.TabIndex = 40
        Me.lblA11.Text = "lblA11 Control Group Key"
        Me.lblA11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA10
        '
        Me.lblA10.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA10.Location = New System.Drawing.Point(8, 258)
        Me.lblA10.Name = "lblA10"
        Me.lblA10.Size = New System.Drawing.Size(148, 20)
        Me.lblA10.TabIndex = 41
        Me.lblA10.Text = "lblA10 GL to Credit"
        Me.lblA10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA20
        '
        Me.lblA20.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA20.Location = New System.Drawing.Point(396, 328)
        Me.lblA20.Name = "lblA20"
        Me.lblA20.Size = New System.Drawing.Size(148, 20)
        Me.lblA20.TabIndex = 42
        Me.lblA20.Text = "lblA20 Alternate Term"
        Me.lblA20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA19
        '
        Me.lblA19.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA19.Location = New System.Drawing.Point(396, 296)
        Me.lblA19.Name = "lblA19"
        Me.lblA19.Size = New System.Drawing.Size(148, 20)
        Me.lblA19.TabIndex = 43
        Me.lblA19.Text = "lblA19 Alternate Amount"
        Me.lblA19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA18
        '
        Me.lblA18.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA18.Location = New System.Drawing.Point(396, 272)
        Me.lblA18.Name = "lblA18"
        Me.lblA18.Size = New System.Drawing.Size(148, 20)
        Me.lblA18.TabIndex = 44
        Me.lblA18.Text = "lblA18 Alternate Begin Date"
        Me.lblA18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA17
        '
        Me.lblA17.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA17.Location = New System.Drawing.Point(8, 412)
        Me.lblA17.Name = "lblA17"
        Me.lblA17.Size = New System.Drawing.Size(148, 20)
        Me.lblA17.TabIndex = 45
        Me.lblA17.Text = "lblA17 Location Area"
        Me.lblA17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblA30
        '
        Me.lblA30.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblA30.Location = New System.Drawing.Point(396, 400)
        Me.lblA30.Name = "lblA30"
        Me.lblA30.Size = New System.Drawing.Size(148, 20)
        Me.lblA30.TabIndex = 46
        Me.lblA30.Text = "lblA30 ID Number"
        Me.lblA30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TB2
        '
        Me.TB2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB2.Location = New System.Drawing.Point(152, 81)
        Me.TB2.MaxLength = 2
        Me.TB2.Name = "TB2"
        Me.TB2.Size = New System.Drawing.Size(30, 21)
        Me.TB2.TabIndex = 47
        Me.TB2.Text = "2"
        '
        'TB3
        '
        Me.TB3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB3.Location = New System.Drawing.Point(148, 100)
        Me.TB3.MaxLength = 2
        Me.TB3.Name = "TB3"
        Me.TB3.Size = New System.Drawing.Size(30, 21)
        Me.TB3.TabIndex = 48
        Me.TB3.Text = "3"
        '
        'TB4
        '
        Me.TB4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB4.Location = New System.Drawing.Point(164, 125)
        Me.TB4.MaxLength = 2
        Me.TB4.Name = "TB4"
        Me.TB4.Size = New System.Drawing.Size(30, 21)
        Me.TB4.TabIndex = 49
        Me.TB4.Text = "4"
        '
        'TB5
        '
        Me.TB5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB5.Location = New System.Drawing.Point(164, 147)
        Me.TB5.MaxLength = 2
        Me.TB5.Name = "TB5"
        Me.TB5.Size = New System.Drawing.Size(30, 21)
        Me.TB5.TabIndex = 50
        Me.TB5.Text = "5"
        '
        'TB6
        '
        Me.TB6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB6.Location = New System.Drawing.Point(164, 169)
        Me.TB6.MaxLength = 2
        Me.TB6.Name = "TB6"
        Me.TB6.Size = New System.Drawing.Size(30, 21)
        Me.TB6.TabIndex = 51
        Me.TB6.Text = "6"
        '
        'TB7
        '
        Me.TB7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB7.Location = New System.Drawing.Point(164, 191)
        Me.TB7.MaxLength = 2
        Me.TB7.Name = "TB7"
        Me.TB7.Size = New System.Drawing.Size(30, 21)
        Me.TB7.TabIndex = 52
        Me.TB7.Text = "7"
        '
        'TB8
        '
        Me.TB8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB8.Location = New System.Drawing.Point(164, 212)
        Me.TB8.MaxLength = 2
        Me.TB8.Name = "TB8"
        Me.TB8.Size = New System.Drawing.Size(30, 21)
        Me.TB8.TabIndex = 53
        Me.TB8.Text = "8"
        '
        'TB9
        '
        Me.TB9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB9.Location = New System.Drawing.Point(164, 234)
        Me.TB9.MaxLength = 2
        Me.TB9.Name = "TB9"
        Me.TB9.Size = New System.Drawing.Size(30, 21)
        Me.TB9.TabIndex = 54
        Me.TB9.Text = "9"
        '
        'TB10
        '
        Me.TB10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB10.Location = New System.Drawing.Point(164, 256)
        Me.TB10.MaxLength = 2
        Me.TB10.Name = "TB10"
        Me.TB10.Size = New System.Drawing.Size(30, 21)
        Me.TB10.TabIndex = 55
        Me.TB10.Text = "10"
        '
        'TB11
        '
        Me.TB11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB11.Location = New System.Drawing.Point(164, 278)
        Me.TB11.MaxLength = 2
        Me.TB11.Name = "TB11"
        Me.TB11.Size = New System.Drawing.Size(30, 21)
        Me.TB11.TabIndex = 56
        Me.TB11.Text = "11"
        '
        'TB12
        '
        Me.TB12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB12.Location = New System.Drawing.Point(164, 300)
        Me.TB12.MaxLength = 2
        Me.TB12.Name = "TB12"
        Me.TB12.Size = New System.Drawing.Size(30, 21)
        Me.TB12.TabIndex = 57
        Me.TB12.Text = "12"
        '
        'TB13
        '
        Me.TB13.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB13.Location = New System.Drawing.Point(164, 322)
        Me.TB13.MaxLength = 2
        Me.TB13.Name = "TB13"
        Me.TB13.Size = New System.Drawing.Size(30, 21)
        Me.TB13.TabIndex = 58
        Me.TB13.Text = "13"
        '
        'TB14
        '
        Me.TB14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB14.Location = New System.Drawing.Point(164, 344)
        Me.TB14.MaxLength = 2
        Me.TB14.Name = "TB14"
        Me.TB14.Size = New System.Drawing.Size(30, 21)
        Me.TB14.TabIndex = 59
        Me.TB14.Text = "14"
        '
        'TB15
        '
        Me.TB15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB15.Location = New System.Drawing.Point(164, 366)
        Me.TB15.MaxLength = 2
        Me.TB15.Name = "TB15"
        Me.TB15.Size = New System.Drawing.Size(30, 21)
        Me.TB15.TabIndex = 60
        Me.TB15.Text = "15"
        '
        'TB16
        '
        Me.TB16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB16.Location = New System.Drawing.Point(164, 388)
        Me.TB16.MaxLength = 2
        Me.TB16.Name = "TB16"
        Me.TB16.Size = New System.Drawing.Size(30, 21)
        Me.TB16.TabIndex = 61
        Me.TB16.Text = "16"
        '
        'TB17
        '
        Me.TB17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB17.Location = New System.Drawing.Point(164, 410)
        Me.TB17.MaxLength = 2
        Me.TB17.Name = "TB17"
        Me.TB17.Size = New System.Drawing.Size(30, 21)
        Me.TB17.TabIndex = 62
        Me.TB17.Text = "17"
        '
        'TB18
        '
        Me.TB18.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB18.Location = New System.Drawing.Point(548, 276)
        Me.TB18.MaxLength = 2
        Me.TB18.Name = "TB18"
        Me.TB18.Size = New System.Drawing.Size(30, 21)
        Me.TB18.TabIndex = 63
        Me.TB18.Text = "18"
        '
        'TB19
        '
        Me.TB19.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB19.Location = New System.Drawing.Point(548, 304)
        Me.TB19.MaxLength = 2
        Me.TB19.Name = "TB19"
        Me.TB19.Size = New System.Drawing.Size(30, 21)
        Me.TB19.TabIndex = 64
        Me.TB19.Text = "19"
        '
        'TB20
        '
        Me.TB20.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB20.Location = New System.Drawing.Point(548, 328)
        Me.TB20.MaxLength = 2
        Me.TB20.Name = "TB20"
        Me.TB20.Size = New System.Drawing.Size(30, 21)
        Me.TB20.TabIndex = 65
        Me.TB20.Text = "20"
        '
        'TB30
        '
        Me.TB30.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB30.Location = New System.Drawing.Point(556, 400)
        Me.TB30.MaxLength = 2
        Me.TB30.Name = "TB30"
        Me.TB30.Size = New System.Drawing.Size(30, 21)
        Me.TB30.TabIndex = 66
        Me.TB30.Text = "30"
        '
        'LblB2
        '
        Me.LblB2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LblB2.Location = New System.Drawing.Point(184, 82)
        Me.LblB2.Name = "LblB2"
        Me.LblB2.Size = New System.Drawing.Size(188, 20)
        Me.LblB2.TabIndex = 67
        Me.LblB2.Text = "lblB2"
        Me.LblB2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblB3
        '
        Me.LblB3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LblB3.Location = New System.Drawing.Point(176, 104)
        Me.LblB3.Name = "LblB3"
        Me.LblB3.Size = New System.Drawing.Size(188, 20)
        Me.LblB3.TabIndex = 68
        Me.LblB3.Text = "lblB3 "
        Me.LblB3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB4
        '
        Me.lblB4.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB4.Location = New System.Drawing.Point(204, 126)
        Me.lblB4.Name = "lblB4"
        Me.lblB4.Size = New System.Drawing.Size(188, 20)
        Me.lblB4.TabIndex = 69
        Me.lblB4.Text = "lblB4"
        Me.lblB4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB5
        '
        Me.lblB5.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB5.Location = New System.Drawing.Point(204, 148)
        Me.lblB5.Name = "lblB5"
        Me.lblB5.Size = New System.Drawing.Size(188, 20)
        Me.lblB5.TabIndex = 70
        Me.lblB5.Text = "lblB5"
        Me.lblB5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB6
        '
        Me.lblB6.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB6.Location = New System.Drawing.Point(204, 170)
        Me.lblB6.Name = "lblB6"
        Me.lblB6.Size = New System.Drawing.Size(188, 20)
        Me.lblB6.TabIndex = 71
        Me.lblB6.Text = "lblB6"
        Me.lblB6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB7
        '
        Me.lblB7.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB7.Location = New System.Drawing.Point(204, 192)
        Me.lblB7.Name = "lblB7"
        Me.lblB7.Size = New System.Drawing.Size(188, 20)
        Me.lblB7.TabIndex = 72
        Me.lblB7.Text = "lblB7"
        Me.lblB7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB8
        '
        Me.lblB8.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB8.Location = New System.Drawing.Point(204, 214)
        Me.lblB8.Name = "lblB8"
        Me.lblB8.Size = New System.Drawing.Size(188, 20)
        Me.lblB8.TabIndex = 73
        Me.lblB8.Text = "lblB8"
        Me.lblB8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB9
        '
        Me.lblB9.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB9.Location = New System.Drawing.Point(204, 236)
        Me.lblB9.Name = "lblB9"
        Me.lblB9.Size = New System.Drawing.Size(188, 20)
        Me.lblB9.TabIndex = 74
        Me.lblB9.Text = "lblB9"
        Me.lblB9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB10
        '
        Me.lblB10.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB10.Location = New System.Drawing.Point(204, 258)
        Me.lblB10.Name = "lblB10"
        Me.lblB10.Size = New System.Drawing.Size(188, 20)
        Me.lblB10.TabIndex = 75
        Me.lblB10.Text = "lblB10"
        Me.lblB10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB11
        '
        Me.lblB11.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB11.Location = New System.Drawing.Point(204, 280)
        Me.lblB11.Name = "lblB11"
        Me.lblB11.Size = New System.Drawing.Size(188, 20)
        Me.lblB11.TabIndex = 76
        Me.lblB11.Text = "lblB11"
        Me.lblB11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB12
        '
        Me.lblB12.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB12.Location = New System.Drawing.Point(204, 302)
        Me.lblB12.Name = "lblB12"
        Me.lblB12.Size = New System.Drawing.Size(188, 20)
        Me.lblB12.TabIndex = 77
        Me.lblB12.Text = "lblB12"
        Me.lblB12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB13
        '
        Me.lblB13.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB13.Location = New System.Drawing.Point(204, 324)
        Me.lblB13.Name = "lblB13"
        Me.lblB13.Size = New System.Drawing.Size(188, 20)
        Me.lblB13.TabIndex = 78
        Me.lblB13.Text = "lblB13"
        Me.lblB13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB14
        '
        Me.lblB14.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB14.Location = New System.Drawing.Point(204, 346)
        Me.lblB14.Name = "lblB14"
        Me.lblB14.Size = New System.Drawing.Size(188, 20)
        Me.lblB14.TabIndex = 79
        Me.lblB14.Text = "lblB14"
        Me.lblB14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB15
        '
        Me.lblB15.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB15.Location = New System.Drawing.Point(204, 368)
        Me.lblB15.Name = "lblB15"
        Me.lblB15.Size = New System.Drawing.Size(188, 20)
        Me.lblB15.TabIndex = 80
        Me.lblB15.Text = "lblB15"
        Me.lblB15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB16
        '
        Me.lblB16.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB16.Location = New System.Drawing.Point(204, 390)
        Me.lblB16.Name = "lblB16"
        Me.lblB16.Size = New System.Drawing.Size(188, 20)
        Me.lblB16.TabIndex = 81
        Me.lblB16.Text = "lblB16"
        Me.lblB16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB17
        '
        Me.lblB17.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB17.Location = New System.Drawing.Point(204, 412)
        Me.lblB17.Name = "lblB17"
        Me.lblB17.Size = New System.Drawing.Size(188, 20)
        Me.lblB17.TabIndex = 82
        Me.lblB17.Text = "lblB17"
        Me.lblB17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB18
        '
        Me.lblB18.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB18.Location = New System.Drawing.Point(580, 272)
        Me.lblB18.Name = "lblB18"
        Me.lblB18.Size = New System.Drawing.Size(188, 20)
        Me.lblB18.TabIndex = 83
        Me.lblB18.Text = "lblB18"
        Me.lblB18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB19
        '
        Me.lblB19.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB19.Location = New System.Drawing.Point(580, 296)
        Me.lblB19.Name = "lblB19"
        Me.lblB19.Size = New System.Drawing.Size(188, 20)
        Me.lblB19.TabIndex = 84
        Me.lblB19.Text = "lblB19"
        Me.lblB19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB20
        '
        Me.lblB20.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB20.Location = New System.Drawing.Point(584, 324)
        Me.lblB20.Name = "lblB20"
        Me.lblB20.Size = New System.Drawing.Size(188, 20)
        Me.lblB20.TabIndex = 85
        Me.lblB20.Text = "lblB20"
        Me.lblB20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblB30
        '
        Me.lblB30.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblB30.Location = New System.Drawing.Point(588, 400)
        Me.lblB30.Name = "lblB30"
        Me.lblB30.Size = New System.Drawing.Size(188, 20)
        Me.lblB30.TabIndex = 86
        Me.lblB30.Text = "lblB30  ID"
        Me.lblB30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblClick1
        '
        Me.lblClick1.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblClick1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblClick1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClick1.Location = New System.Drawing.Point(584, 528)
        Me.lblClick1.Name = "lblClick1"
        Me.lblClick1.Size = New System.Drawing.Size(48, 16)
        Me.lblClick1.TabIndex = 88
        Me.lblClick1.Text = "lblClick1"
        Me.lblClick1.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.ContextMenu = Me.ContextMenu1
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(384, 92)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(406, 32)
        Me.Label1.TabIndex = 89
        Me.Label1.Text = "Label1 gets replaced by modRTB as of 11/11/04"
        Me.Label1.Visible = False
        '
        'lblClick2
        '
        Me.lblClick2.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblClick2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblClick2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClick2.Location = New System.Drawing.Point(692, 524)
        Me.lblClick2.Name = "lblClick2"
        Me.lblClick2.Size = New System.Drawing.Size(48, 16)
        Me.lblClick2.TabIndex = 90
        Me.lblClick2.Text = "Label2"
        Me.lblClick2.Visible = False
        '
        'PanelReplaceMasterFile
        '
        Me.PanelReplaceMasterFile.BackColor = System.Drawing.SystemColors.Control
        Me.PanelReplaceMasterFile.Controls.Add(Me.RBNo)
        Me.PanelReplaceMasterFile.Controls.Add(Me.RBYes)
        Me.PanelReplaceMasterFile.Controls.Add(Me.lblReplace)
        Me.PanelReplaceMasterFile.Location = New System.Drawing.Point(372, 38)
        Me.PanelReplaceMasterFile.Name = "PanelReplaceMasterFile"
        Me.PanelReplaceMasterFile.Size = New System.Drawing.Size(416, 48)
        Me.PanelReplaceMasterFile.TabIndex = 91
        '
        'RBNo
        '
        Me.RBNo.Checked = True
        Me.RBNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RBNo.Location = New System.Drawing.Point(86, 24)
        Me.RBNo.Name = "RBNo"
        Me.RBNo.Size = New System.Drawing.Size(64, 18)
        Me.RBNo.TabIndex = 0
        Me.RBNo.TabStop = True
        Me.RBNo.Tag = ""
        Me.RBNo.Text = "No"
        '
        'RBYes
        '
        Me.RBYes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RBYes.Location = New System.Drawing.Point(10, 24)
        Me.RBYes.Name = "RBYes"
        Me.RBYes.Size = New System.Drawing.Size(72, 18)
        Me.RBYes.TabIndex = 0
        Me.RBYes.Tag = ""
        Me.RBYes.Text = "Yes"
        '
        'lblReplace
        '
        Me.lblReplace.BackColor = System.Drawing.SystemColors.Control
        Me.lblReplace.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblReplace.Location = New System.Drawing.Point(8, 2)
        Me.lblReplace.Name = "lblReplace"
        Me.lblReplace.Size = New System.Drawing.Size(404, 20)
        Me.lblReplace.TabIndex = 76
        Me.lblReplace.Tag = "SKIP"
        Me.lblReplace.Text = "Replace Master File with Import records? (No = append to)"
        Me.lblReplace.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RTB2
        '
        Me.RTB2.BackColor = System.Drawing.Color.White
        Me.RTB2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTB2.ContextMenu = Me.ContextMenu1
        Me.RTB2.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB2.ForeColor = System.Drawing.Color.Black
        Me.RTB2.Location = New System.Drawing.Point(372, 180)
        Me.RTB2.Name = "RTB2"
        Me.RTB2.ReadOnly = True
        Me.RTB2.Size = New System.Drawing.Size(424, 84)
        Me.RTB2.TabIndex = 92
        Me.RTB2.TabStop = False
        Me.RTB2.Text = "RTB2 - Height is set during psubInit"
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.Add(Me.LabelF6)
        Me.PanelScreens.Controls.Add(Me.LabelF3)
        Me.PanelScreens.Controls.Add(Me.LabelF4)
        Me.PanelScreens.Controls.Add(Me.LabelEsc)
        Me.PanelScreens.Controls.Add(Me.LabelF2)
        Me.PanelScreens.Controls.Add(Me.LabelF1)
        Me.PanelScreens.Controls.Add(Me.LabelF5)
        Me.PanelScreens.Location = New System.Drawing.Point(0, 468)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(800, 30)
        Me.PanelScreens.TabIndex = 93
        '
        'LabelF6
        '
        Me.LabelF6.BackColor = System.Drawing.Color.Transparent
        Me.LabelF6.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF6.ForeColor = System.Drawing.Color.Black
        Me.LabelF6.Image = CType(resources.GetObject("LabelF6.Image"), System.Drawing.Image)
        Me.LabelF6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF6.Location = New System.Drawing.Point(134, 4)
        Me.LabelF6.Name = "LabelF6"
        Me.LabelF6.Size = New System.Drawing.Size(122, 18)
        Me.LabelF6.TabIndex = 91
        Me.LabelF6.Text = "      Open Excel  F6"
        Me.LabelF6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF3
        '
        Me.LabelF3.BackColor = System.Drawing.Color.Transparent
        Me.LabelF3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF3.ForeColor = System.Drawing.Color.Black
        Me.LabelF3.Image = CType(resources.GetObject("LabelF3.Image"), System.Drawing.Image)
        Me.LabelF3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF3.Location = New System.Drawing.Point(500, 4)
        Me.LabelF3.Name = "LabelF3"
        Me.LabelF3.Size = New System.Drawing.Size(114, 18)
        Me.LabelF3.TabIndex = 86
        Me.LabelF3.Text = "      Save Table  F3"
        Me.LabelF3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF4
        '
        Me.LabelF4.BackColor = System.Drawing.Color.Transparent
        Me.LabelF4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF4.ForeColor = System.Drawing.Color.Black
        Me.LabelF4.Image = CType(resources.GetObject("LabelF4.Image"), System.Drawing.Image)
        Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF4.Location = New System.Drawing.Point(700, 4)
        Me.LabelF4.Name = "LabelF4"
        Me.LabelF4.Size = New System.Drawing.Size(88, 18)
        Me.LabelF4.TabIndex = 85
        Me.LabelF4.Text = "      Finished  F4"
        Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelEsc
        '
        Me.LabelEsc.BackColor = System.Drawing.Color.Transparent
        Me.LabelEsc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelEsc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEsc.ForeColor = System.Drawing.Color.Black
        Me.LabelEsc.Image = CType(resources.GetObject("LabelEsc.Image"), System.Drawing.Image)
        Me.LabelEsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Location = New System.Drawing.Point(620, 4)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(68, 18)
        Me.LabelEsc.TabIndex = 75
        Me.LabelEsc.Text = "      Escape"
        Me.LabelEsc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF2
        '
        Me.LabelF2.BackColor = System.Drawing.Color.Transparent
        Me.LabelF2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF2.ForeColor = System.Drawing.Color.Black
        Me.LabelF2.Image = CType(resources.GetObject("LabelF2.Image"), System.Drawing.Image)
        Me.LabelF2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF2.Location = New System.Drawing.Point(354, 4)
        Me.LabelF2.Name = "LabelF2"
        Me.LabelF2.Size = New System.Drawing.Size(140, 18)
        Me.LabelF2.TabIndex = 56
        Me.LabelF2.Text = "       Edit Default record  F2"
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
        Me.LabelF1.Location = New System.Drawing.Point(2, 4)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(122, 18)
        Me.LabelF1.TabIndex = 3
        Me.LabelF1.Text = "       All field values  F1"
        Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF5
        '
        Me.LabelF5.BackColor = System.Drawing.Color.Transparent
        Me.LabelF5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF5.ForeColor = System.Drawing.Color.Black
        Me.LabelF5.Image = CType(resources.GetObject("LabelF5.Image"), System.Drawing.Image)
        Me.LabelF5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF5.Location = New System.Drawing.Point(260, 4)
        Me.LabelF5.Name = "LabelF5"
        Me.LabelF5.Size = New System.Drawing.Size(92, 18)
        Me.LabelF5.TabIndex = 89
        Me.LabelF5.Text = "       Paste  F5"
        Me.LabelF5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Location = New System.Drawing.Point(448, 500)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(3, 26)
        Me.Label3.TabIndex = 90
        Me.Label3.Visible = False
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(360, 500)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(3, 26)
        Me.Label2.TabIndex = 88
        Me.Label2.Visible = False
        '
        'LBar4
        '
        Me.LBar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar4.Location = New System.Drawing.Point(536, 504)
        Me.LBar4.Name = "LBar4"
        Me.LBar4.Size = New System.Drawing.Size(3, 26)
        Me.LBar4.TabIndex = 87
        Me.LBar4.Visible = False
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(672, 496)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 26)
        Me.LBar6.TabIndex = 66
        Me.LBar6.Visible = False
        '
        'LBar3
        '
        Me.LBar3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar3.Location = New System.Drawing.Point(256, 500)
        Me.LBar3.Name = "LBar3"
        Me.LBar3.Size = New System.Drawing.Size(3, 26)
        Me.LBar3.TabIndex = 58
        Me.LBar3.Visible = False
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(152, 496)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 26)
        Me.LBar2.TabIndex = 55
        Me.LBar2.Visible = False
        '
        'PanelFields
        '
        Me.PanelFields.AutoScroll = True
        Me.PanelFields.AutoScrollMargin = New System.Drawing.Size(1, 10)
        Me.PanelFields.AutoScrollMinSize = New System.Drawing.Size(15, 15)
        Me.PanelFields.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanelFields.Location = New System.Drawing.Point(0, 436)
        Me.PanelFields.Name = "PanelFields"
        Me.PanelFields.Size = New System.Drawing.Size(372, 28)
        Me.PanelFields.TabIndex = 94
        '
        'LblA21
        '
        Me.LblA21.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LblA21.Location = New System.Drawing.Point(396, 352)
        Me.LblA21.Name = "LblA21"
        Me.LblA21.Size = New System.Drawing.Size(148, 20)
        Me.LblA21.TabIndex = 95
        Me.LblA21.Text = "lblA21 Disposal Date"
        Me.LblA21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblA22
        '
        Me.LblA22.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LblA22.Location = New System.Drawing.Point(396, 376)
        Me.LblA22.Name = "LblA22"
        Me.LblA22.Size = New System.Drawing.Size(148, 20)
        Me.LblA22.TabIndex = 96
        Me.LblA22.Text = "lblA22 Disposal Gain/-Loss"
        Me.LblA22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TB21
        '
        Me.TB21.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB21.Location = New System.Drawing.Point(548, 352)
        Me.TB21.MaxLength = 2
        Me.TB21.Name = "TB21"
        Me.TB21.Size = New System.Drawing.Size(30, 21)
        Me.TB21.TabIndex = 97
        Me.TB21.Text = "21"
        '
        'TB22
        '
        Me.TB22.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB22.Location = New System.Drawing.Point(548, 376)
        Me.TB22.MaxLength = 2
        Me.TB22.Name = "TB22"
        Me.TB22.Size = New System.Drawing.Size(30, 21)
        Me.TB22.TabIndex = 98
        Me.TB22.Text = "22"
        '
        'LblB21
        '
        Me.LblB21.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LblB21.Location = New System.Drawing.Point(584, 352)
        Me.LblB21.Name = "LblB21"
        Me.LblB21.Size = New System.Drawing.Size(188, 20)
        Me.LblB21.TabIndex = 99
        Me.LblB21.Text = "LblB21"
        Me.LblB21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblB22
        '
        Me.LblB22.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LblB22.Location = New System.Drawing.Point(592, 376)
        Me.LblB22.Name = "LblB22"
        Me.LblB22.Size = New System.Drawing.Size(188, 20)
        Me.LblB22.TabIndex = 100
        Me.LblB22.Text = "LblB22"
        Me.LblB22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView1.ContextMenu = Me.ContextMenu1
        Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.Color.Black
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(412, 424)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(290, 38)
        Me.ListView1.TabIndex = 101
        Me.ListView1.TabStop = False
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Row"
        Me.ColumnHeader1.Width = 100
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Contents"
        Me.ColumnHeader2.Width = 200
        '
        'LblANotes
        '
        Me.LblANotes.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LblANotes.Location = New System.Drawing.Point(400, 140)
        Me.LblANotes.Name = "LblANotes"
        Me.LblANotes.Size = New System.Drawing.Size(148, 20)
        Me.LblANotes.TabIndex = 102
        Me.LblANotes.Text = "Notes"
        Me.LblANotes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblANotes.Visible = False
        '
        'TBNotes
        '
        Me.TBNotes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBNotes.Location = New System.Drawing.Point(560, 140)
        Me.TBNotes.MaxLength = 40
        Me.TBNotes.Name = "TBNotes"
        Me.TBNotes.Size = New System.Drawing.Size(30, 21)
        Me.TBNotes.TabIndex = 103
        Me.TBNotes.Text = "Notes"
        Me.TBNotes.Visible = False
        '
        'LblBNotes
        '
        Me.LblBNotes.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LblBNotes.Location = New System.Drawing.Point(600, 144)
        Me.LblBNotes.Name = "LblBNotes"
        Me.LblBNotes.Size = New System.Drawing.Size(188, 20)
        Me.LblBNotes.TabIndex = 104
        Me.LblBNotes.Text = "lblBNotes"
        Me.LblBNotes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblBNotes.Visible = False
        '
        'FormSpreadImport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(784, 541)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.LblBNotes)
        Me.Controls.Add(Me.TBNotes)
        Me.Controls.Add(Me.LblANotes)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.LblB22)
        Me.Controls.Add(Me.LblB21)
        Me.Controls.Add(Me.TB22)
        Me.Controls.Add(Me.TB21)
        Me.Controls.Add(Me.LblA22)
        Me.Controls.Add(Me.LblA21)
        Me.Controls.Add(Me.RTB2)
        Me.Controls.Add(Me.PanelScreens)
        Me.Controls.Add(Me.lblHeading)
        Me.Controls.Add(Me.PanelReplaceMasterFile)
        Me.Controls.Add(Me.lblClick2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblClick1)
        Me.Controls.Add(Me.lblB30)
        Me.Controls.Add(Me.lblB20)
        Me.Controls.Add(Me.lblB19)
        Me.Controls.Add(Me.lblB18)
        Me.Controls.Add(Me.lblB17)
        Me.Controls.Add(Me.lblB16)
        Me.Controls.Add(Me.lblB15)
        Me.Controls.Add(Me.lblB14)
        Me.Controls.Add(Me.lblB13)
        Me.Controls.Add(Me.lblB12)
        Me.Controls.Add(Me.lblB11)
        Me.Controls.Add(Me.lblB10)
        Me.Controls.Add(Me.lblB9)
        Me.Controls.Add(Me.lblB8)
        Me.Controls.Add(Me.lblB7)
        Me.Controls.Add(Me.lblB6)
        Me.Controls.Add(Me.lblB5)
        Me.Controls.Add(Me.lblB4)
        Me.Controls.Add(Me.LblB3)
        Me.Controls.Add(Me.LblB2)
        Me.Controls.Add(Me.TB30)
        Me.Controls.Add(Me.TB20)
        Me.Controls.Add(Me.TB19)
        Me.Controls.Add(Me.TB18)
        Me.Controls.Add(Me.TB17)
        Me.Controls.Add(Me.TB16)
        Me.Controls.Add(Me.TB15)
        Me.Controls.Add(Me.TB14)
        Me.Controls.Add(Me.TB13)
        Me.Controls.Add(Me.TB12)
        Me.Controls.Add(Me.TB11)
        Me.Controls.Add(Me.TB10)
        Me.Controls.Add(Me.TB9)
        Me.Controls.Add(Me.TB8)
        Me.Controls.Add(Me.TB7)
        Me.Controls.Add(Me.TB6)
        Me.Controls.Add(Me.TB5)
        Me.Controls.Add(Me.TB4)
        Me.Controls.Add(Me.TB3)
        Me.Controls.Add(Me.TB2)
        Me.Controls.Add(Me.lblA30)
        Me.Controls.Add(Me.lblA17)
        Me.Controls.Add(Me.lblA18)
        Me.Controls.Add(Me.lblA19)
        Me.Controls.Add(Me.lblA20)
        Me.Controls.Add(Me.lblA10)
        Me.Controls.Add(Me.lblA11)
        Me.Controls.Add(Me.lblA12)
        Me.Controls.Add(Me.lblA13)
        Me.Controls.Add(Me.lblA14)
        Me.Controls.Add(Me.lblA15)
        Me.Controls.Add(Me.lblA16)
        Me.Controls.Add(Me.lblA2)
        Me.Controls.Add(Me.lblA3)
        Me.Controls.Add(Me.lblA4)
        Me.Controls.Add(Me.lblA5)
        Me.Controls.Add(Me.lblA6)
        Me.Controls.Add(Me.lblA7)
        Me.Controls.Add(Me.lblA8)
        Me.Controls.Add(Me.lblA9)
        Me.Controls.Add(Me.LblB1)
        Me.Controls.Add(Me.TB1)
        Me.Controls.Add(Me.lblA1)
        Me.Controls.Add(Me.Tbox1)
        Me.Controls.Add(Me.PanelFields)
        Me.Controls.Add(Me.LBar2)
        Me.Controls.Add(Me.LBar3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LBar4)
        Me.Controls.Add(Me.LBar6)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Name = "FormSpreadImport"
        Me.Text = "Import Records Field Table"
        Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
        Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
        Me.Controls.SetChildIndex(Me.LBar6, 0)
        Me.Controls.SetChildIndex(Me.LBar4, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.LBar3, 0)
        Me.Controls.SetChildIndex(Me.LBar2, 0)
        Me.Controls.SetChildIndex(Me.PanelFields, 0)
        Me.Controls.SetChildIndex(Me.Tbox1, 0)
        Me.Controls.SetChildIndex(Me.lblA1, 0)
        Me.Controls.SetChildIndex(Me.TB1, 0)
        Me.Controls.SetChildIndex(Me.LblB1, 0)
        Me.Controls.SetChildIndex(Me.lblA9, 0)
        Me.Controls.SetChildIndex(Me.lblA8, 0)
        Me.Controls.SetChildIndex(Me.lblA7, 0)
        Me.Controls.SetChildIndex(Me.lblA6, 0)
        Me.Controls.SetChildIndex(Me.lblA5, 0)
        Me.Controls.SetChildIndex(Me.lblA4, 0)
        Me.Controls.SetChildIndex(Me.lblA3, 0)
        Me.Controls.SetChildIndex(Me.lblA2, 0)
        Me.Controls.SetChildIndex(Me.lblA16, 0)
        Me.Controls.SetChildIndex(Me.lblA15, 0)
        Me.Controls.SetChildIndex(Me.lblA14, 0)
        Me.Controls.SetChildIndex(Me.lblA13, 0)
        Me.Controls.SetChildIndex(Me.lblA12, 0)
        Me.Controls.SetChildIndex(Me.lblA11, 0)
        Me.Controls.SetChildIndex(Me.lblA10, 0)
        Me.Controls.SetChildIndex(Me.lblA20, 0)
        Me.Controls.SetChildIndex(Me.lblA19, 0)
        Me.Controls.SetChildIndex(Me.lblA18, 0)
        Me.Controls.SetChildIndex(Me.lblA17, 0)
        Me.Controls.SetChildIndex(Me.lblA30, 0)
        Me.Controls.SetChildIndex(Me.TB2, 0)
        Me.Controls.SetChildIndex(Me.TB3, 0)
        Me.Controls.SetChildIndex(Me.TB4, 0)
        Me.Controls.SetChildIndex(Me.TB5, 0)
        Me.Controls.SetChildIndex(Me.TB6, 0)
        Me.Controls.SetChildIndex(Me.TB7, 0)
        Me.Controls.SetChildIndex(Me.TB8, 0)
        Me.Controls.SetChildIndex(Me.TB9, 0)
        Me.Controls.SetChildIndex(Me.TB10, 0)
        Me.Controls.SetChildIndex(Me.TB11, 0)
        Me.Controls.SetChildIndex(Me.TB12, 0)
        Me.Controls.SetChildIndex(Me.TB13, 0)
        Me.Controls.SetChildIndex(Me.TB14, 0)
        Me.Controls.SetChildIndex(Me.TB15, 0)
        Me.Controls.SetChildIndex(Me.TB16, 0)
        Me.Controls.SetChildIndex(Me.TB17, 0)
        Me.Controls.SetChildIndex(Me.TB18, 0)
        Me.Controls.SetChildIndex(Me.TB19, 0)
        Me.Controls.SetChildIndex(Me.TB20, 0)
        Me.Controls.SetChildIndex(Me.TB30, 0)
        Me.Controls.SetChildIndex(Me.LblB2, 0)
        Me.Controls.SetChildIndex(Me.LblB3, 0)
        Me.Controls.SetChildIndex(Me.lblB4, 0)
        Me.Controls.SetChildIndex(Me.lblB5, 0)
        Me.Controls.SetChildIndex(Me.lblB6, 0)
        Me.Controls.SetChildIndex(Me.lblB7, 0)
        Me.Controls.SetChildIndex(Me.lblB8, 0)
        Me.Controls.SetChildIndex(Me.lblB9, 0)
        Me.Controls.SetChildIndex(Me.lblB10, 0)
        Me.Controls.SetChildIndex(Me.lblB11, 0)
        Me.Controls.SetChildIndex(Me.lblB12, 0)
        Me.Controls.SetChildIndex(Me.lblB13, 0)
        Me.Controls.SetChildIndex(Me.lblB14, 0)
        Me.Controls.SetChildIndex(Me.lblB15, 0)
        Me.Controls.SetChildIndex(Me.lblB16, 0)
        Me.Controls.SetChildIndex(Me.lblB17, 0)
        Me.Controls.SetChildIndex(Me.lblB18, 0)
        Me.Controls.SetChildIndex(Me.lblB19, 0)
        Me.Controls.SetChildIndex(Me.lblB20, 0)
        Me.Controls.SetChildIndex(Me.lblB30, 0)
        Me.Controls.SetChildIndex(Me.lblClick1, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.lblClick2, 0)
        Me.Controls.SetChildIndex(Me.PanelReplaceMasterFile, 0)
        Me.Controls.SetChildIndex(Me.lblHeading, 0)
        Me.Controls.SetChildIndex(Me.PanelScreens, 0)
        Me.Controls.SetChildIndex(Me.RTB2, 0)
        Me.Controls.SetChildIndex(Me.LblA21, 0)
        Me.Controls.SetChildIndex(Me.LblA22, 0)
        Me.Controls.SetChildIndex(Me.TB21, 0)
        Me.Controls.SetChildIndex(Me.TB22, 0)
        Me.Controls.SetChildIndex(Me.LblB21, 0)
        Me.Controls.SetChildIndex(Me.LblB22, 0)
        Me.Controls.SetChildIndex(Me.ListView1, 0)
        Me.Controls.SetChildIndex(Me.LblANotes, 0)
        Me.Controls.SetChildIndex(Me.TBNotes, 0)
        Me.Controls.SetChildIndex(Me.LblBNotes, 0)
        Me.PanelProgressBarContainer.ResumeLayout(False)
        Me.qBoxGraph.ResumeLayout(False)
        Me.PanelReplaceMasterFile.ResumeLayout(False)
        Me.PanelScreens.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
