<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTestColors
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormTestColors))
        Me.PanelNorm = New System.Windows.Forms.Panel()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.LblPanelNorm = New System.Windows.Forms.Label()
        Me.lblBlue = New System.Windows.Forms.Label()
        Me.lblYellow = New System.Windows.Forms.Label()
        Me.lblGray = New System.Windows.Forms.Label()
        Me.LblPaleYellow = New System.Windows.Forms.Label()
        Me.LblFont8 = New System.Windows.Forms.Label()
        Me.LblFont6 = New System.Windows.Forms.Label()
        Me.LblFont7 = New System.Windows.Forms.Label()
        Me.LblFont9 = New System.Windows.Forms.Label()
        Me.LblFont10 = New System.Windows.Forms.Label()
        Me.TextBoxNorm = New System.Windows.Forms.TextBox()
        Me.RadioButtonNorm = New System.Windows.Forms.RadioButton()
        Me.CheckBoxNorm = New System.Windows.Forms.CheckBox()
        Me.GroupBoxNorm = New System.Windows.Forms.GroupBox()
        Me.NumericUpDownNorm = New System.Windows.Forms.NumericUpDown()
        Me.ListViewNorm = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ButtonNorm = New System.Windows.Forms.Button()
        Me.RichTextBoxNorm = New System.Windows.Forms.RichTextBox()
        Me.DataGridNorm = New System.Windows.Forms.DataGrid()
        Me.ComboBoxNorm = New System.Windows.Forms.ComboBox()
        Me.LblDarkLight = New System.Windows.Forms.Label()
        Me.ListBoxNorm = New System.Windows.Forms.ListBox()
        Me.LblINFO = New System.Windows.Forms.Label()
        Me.LblNotify = New System.Windows.Forms.Label()
        Me.LblActiveCaption = New System.Windows.Forms.Label()
        Me.LblInactiveCaption = New System.Windows.Forms.Label()
        Me.LblControl = New System.Windows.Forms.Label()
        Me.lblClassicGray = New System.Windows.Forms.Label()
        Me.LblClassicBlackOnWhite = New System.Windows.Forms.Label()
        Me.lblListViewFontBold = New System.Windows.Forms.Label()
        Me.LblTagHOT = New System.Windows.Forms.Label()
        Me.LblError = New System.Windows.Forms.Label()
        Me.LblTransparent = New System.Windows.Forms.Label()
        Me.LblClassicGrayLighter = New System.Windows.Forms.Label()
        Me.LblHotTrack = New System.Windows.Forms.Label()
        Me.LblMarketing = New System.Windows.Forms.Label()
        Me.LabelSubtotalTwo = New System.Windows.Forms.Label()
        Me.LabelcmBlue = New System.Windows.Forms.Label()
        Me.LabelLVFont8 = New System.Windows.Forms.Label()
        Me.LblmarketingBold7 = New System.Windows.Forms.Label()
        Me.LabelSubtotalFour = New System.Windows.Forms.Label()
        Me.LabelSubtotalFive = New System.Windows.Forms.Label()
        Me.LabelSubtotalSix = New System.Windows.Forms.Label()
        Me.LabelSubtotalThree = New System.Windows.Forms.Label()
        Me.LabelSubtotal9 = New System.Windows.Forms.Label()
        Me.LabelSubtotalTwoNew = New System.Windows.Forms.Label()
        Me.LabelPaleYellowNew = New System.Windows.Forms.Label()
        Me.LabelControlDark = New System.Windows.Forms.Label()
        Me.LabelSubtotalThreeNew = New System.Windows.Forms.Label()
        Me.Labellistview = New System.Windows.Forms.Label()
        Me.LabelPopulateExcelColumnColor = New System.Windows.Forms.Label()
        Me.LabelPlum = New System.Windows.Forms.Label()
        Me.LabelST12019Sep1 = New System.Windows.Forms.Label()
        Me.LabelST22019Sep1 = New System.Windows.Forms.Label()
        Me.Label2019Color = New System.Windows.Forms.Label()
        Me.Button2019 = New System.Windows.Forms.Button()
        Me.LabelWhatsNew = New System.Windows.Forms.Label()
        Me.PB2 = New System.Windows.Forms.PictureBox()
        Me.PB1 = New System.Windows.Forms.PictureBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.LabelBlue = New System.Windows.Forms.Label()
        Me.Label20230817 = New System.Windows.Forms.Label()
        Me.Label20230819 = New System.Windows.Forms.Label()
        Me.LabelViolet = New System.Windows.Forms.Label()
        Me.PanelNorm.SuspendLayout()
        CType(Me.NumericUpDownNorm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridNorm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelNorm
        '
        Me.PanelNorm.BackColor = System.Drawing.SystemColors.Control
        Me.PanelNorm.Controls.Add(Me.ListView1)
        Me.PanelNorm.Controls.Add(Me.LblPanelNorm)
        Me.PanelNorm.Location = New System.Drawing.Point(316, 32)
        Me.PanelNorm.Name = "PanelNorm"
        Me.PanelNorm.Size = New System.Drawing.Size(140, 40)
        Me.PanelNorm.TabIndex = 0
        '
        'ListView1
        '
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(44, 108)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(121, 97)
        Me.ListView1.TabIndex = 1
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'LblPanelNorm
        '
        Me.LblPanelNorm.BackColor = System.Drawing.SystemColors.Control
        Me.LblPanelNorm.Location = New System.Drawing.Point(4, 8)
        Me.LblPanelNorm.Name = "LblPanelNorm"
        Me.LblPanelNorm.Size = New System.Drawing.Size(132, 28)
        Me.LblPanelNorm.TabIndex = 15
        Me.LblPanelNorm.Text = "lblPanelNorm in PanelNorm"
        '
        'lblBlue
        '
        Me.lblBlue.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(213, Byte), Integer))
        Me.lblBlue.ForeColor = System.Drawing.Color.Black
        Me.lblBlue.Location = New System.Drawing.Point(8, 4)
        Me.lblBlue.Name = "lblBlue"
        Me.lblBlue.Size = New System.Drawing.Size(40, 16)
        Me.lblBlue.TabIndex = 6
        Me.lblBlue.Text = "lblBlue"
        Me.lblBlue.Visible = False
        '
        'lblYellow
        '
        Me.lblYellow.BackColor = System.Drawing.Color.Orange
        Me.lblYellow.ForeColor = System.Drawing.Color.Black
        Me.lblYellow.Location = New System.Drawing.Point(60, 4)
        Me.lblYellow.Name = "lblYellow"
        Me.lblYellow.Size = New System.Drawing.Size(52, 16)
        Me.lblYellow.TabIndex = 7
        Me.lblYellow.Text = "lblYellow"
        Me.lblYellow.Visible = False
        '
        'lblGray
        '
        Me.lblGray.BackColor = System.Drawing.SystemColors.Control
        Me.lblGray.Location = New System.Drawing.Point(124, 4)
        Me.lblGray.Name = "lblGray"
        Me.lblGray.Size = New System.Drawing.Size(52, 16)
        Me.lblGray.TabIndex = 8
        Me.lblGray.Text = "lblGray"
        Me.lblGray.Visible = False
        '
        'LblPaleYellow
        '
        Me.LblPaleYellow.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.LblPaleYellow.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPaleYellow.ForeColor = System.Drawing.Color.Black
        Me.LblPaleYellow.Location = New System.Drawing.Point(184, 4)
        Me.LblPaleYellow.Name = "LblPaleYellow"
        Me.LblPaleYellow.Size = New System.Drawing.Size(126, 16)
        Me.LblPaleYellow.TabIndex = 9
        Me.LblPaleYellow.Text = "LblPaleYellow  Wheat"
        Me.LblPaleYellow.Visible = False
        '
        'LblFont8
        '
        Me.LblFont8.BackColor = System.Drawing.Color.White
        Me.LblFont8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFont8.Location = New System.Drawing.Point(4, 168)
        Me.LblFont8.Name = "LblFont8"
        Me.LblFont8.Size = New System.Drawing.Size(116, 20)
        Me.LblFont8.TabIndex = 10
        Me.LblFont8.Text = "LblFont8"
        Me.LblFont8.Visible = False
        '
        'LblFont6
        '
        Me.LblFont6.BackColor = System.Drawing.Color.White
        Me.LblFont6.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFont6.Location = New System.Drawing.Point(4, 112)
        Me.LblFont6.Name = "LblFont6"
        Me.LblFont6.Size = New System.Drawing.Size(132, 20)
        Me.LblFont6.TabIndex = 11
        Me.LblFont6.Text = "LblFont6 - But 6 is assigned 9"
        Me.LblFont6.Visible = False
        '
        'LblFont7
        '
        Me.LblFont7.BackColor = System.Drawing.Color.White
        Me.LblFont7.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFont7.Location = New System.Drawing.Point(4, 140)
        Me.LblFont7.Name = "LblFont7"
        Me.LblFont7.Size = New System.Drawing.Size(132, 20)
        Me.LblFont7.TabIndex = 12
        Me.LblFont7.Text = "LblFont7 - But 7 is assigned 10"
        Me.LblFont7.Visible = False
        '
        'LblFont9
        '
        Me.LblFont9.BackColor = System.Drawing.Color.White
        Me.LblFont9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFont9.Location = New System.Drawing.Point(4, 200)
        Me.LblFont9.Name = "LblFont9"
        Me.LblFont9.Size = New System.Drawing.Size(116, 20)
        Me.LblFont9.TabIndex = 13
        Me.LblFont9.Text = "LblFont9"
        Me.LblFont9.Visible = False
        '
        'LblFont10
        '
        Me.LblFont10.BackColor = System.Drawing.Color.White
        Me.LblFont10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFont10.Location = New System.Drawing.Point(4, 228)
        Me.LblFont10.Name = "LblFont10"
        Me.LblFont10.Size = New System.Drawing.Size(116, 20)
        Me.LblFont10.TabIndex = 14
        Me.LblFont10.Text = "LblFont10"
        Me.LblFont10.Visible = False
        '
        'TextBoxNorm
        '
        Me.TextBoxNorm.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.TextBoxNorm.Location = New System.Drawing.Point(316, 80)
        Me.TextBoxNorm.Name = "TextBoxNorm"
        Me.TextBoxNorm.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxNorm.TabIndex = 15
        Me.TextBoxNorm.Text = "TextBoxNorm"
        '
        'RadioButtonNorm
        '
        Me.RadioButtonNorm.Location = New System.Drawing.Point(320, 124)
        Me.RadioButtonNorm.Name = "RadioButtonNorm"
        Me.RadioButtonNorm.Size = New System.Drawing.Size(104, 24)
        Me.RadioButtonNorm.TabIndex = 16
        Me.RadioButtonNorm.Text = "RadioButton1"
        '
        'CheckBoxNorm
        '
        Me.CheckBoxNorm.Location = New System.Drawing.Point(320, 148)
        Me.CheckBoxNorm.Name = "CheckBoxNorm"
        Me.CheckBoxNorm.Size = New System.Drawing.Size(104, 24)
        Me.CheckBoxNorm.TabIndex = 17
        Me.CheckBoxNorm.Text = "CheckBox1"
        '
        'GroupBoxNorm
        '
        Me.GroupBoxNorm.Location = New System.Drawing.Point(320, 172)
        Me.GroupBoxNorm.Name = "GroupBoxNorm"
        Me.GroupBoxNorm.Size = New System.Drawing.Size(120, 32)
        Me.GroupBoxNorm.TabIndex = 18
        Me.GroupBoxNorm.TabStop = False
        Me.GroupBoxNorm.Text = "GroupBox1"
        '
        'NumericUpDownNorm
        '
        Me.NumericUpDownNorm.Location = New System.Drawing.Point(320, 208)
        Me.NumericUpDownNorm.Name = "NumericUpDownNorm"
        Me.NumericUpDownNorm.Size = New System.Drawing.Size(120, 20)
        Me.NumericUpDownNorm.TabIndex = 19
        '
        'ListViewNorm
        '
        Me.ListViewNorm.BackColor = System.Drawing.Color.White
        Me.ListViewNorm.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ListViewNorm.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListViewNorm.HideSelection = False
        Me.ListViewNorm.Location = New System.Drawing.Point(320, 232)
        Me.ListViewNorm.Name = "ListViewNorm"
        Me.ListViewNorm.Size = New System.Drawing.Size(136, 32)
        Me.ListViewNorm.TabIndex = 20
        Me.ListViewNorm.UseCompatibleStateImageBehavior = False
        Me.ListViewNorm.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ListViewNorm"
        Me.ColumnHeader1.Width = 88
        '
        'ButtonNorm
        '
        Me.ButtonNorm.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ButtonNorm.Location = New System.Drawing.Point(316, 4)
        Me.ButtonNorm.Name = "ButtonNorm"
        Me.ButtonNorm.Size = New System.Drawing.Size(74, 23)
        Me.ButtonNorm.TabIndex = 21
        Me.ButtonNorm.Text = "ButtonNorm"
        Me.ButtonNorm.UseVisualStyleBackColor = False
        '
        'RichTextBoxNorm
        '
        Me.RichTextBoxNorm.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.RichTextBoxNorm.Location = New System.Drawing.Point(320, 268)
        Me.RichTextBoxNorm.Name = "RichTextBoxNorm"
        Me.RichTextBoxNorm.Size = New System.Drawing.Size(100, 24)
        Me.RichTextBoxNorm.TabIndex = 22
        Me.RichTextBoxNorm.Text = "RichTextBoxNorm"
        '
        'DataGridNorm
        '
        Me.DataGridNorm.CaptionVisible = False
        Me.DataGridNorm.DataMember = ""
        Me.DataGridNorm.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGridNorm.Location = New System.Drawing.Point(320, 296)
        Me.DataGridNorm.Name = "DataGridNorm"
        Me.DataGridNorm.Size = New System.Drawing.Size(130, 24)
        Me.DataGridNorm.TabIndex = 23
        '
        'ComboBoxNorm
        '
        Me.ComboBoxNorm.Location = New System.Drawing.Point(320, 324)
        Me.ComboBoxNorm.Name = "ComboBoxNorm"
        Me.ComboBoxNorm.Size = New System.Drawing.Size(121, 21)
        Me.ComboBoxNorm.TabIndex = 24
        Me.ComboBoxNorm.Text = "ComboBoxNorm"
        '
        'LblDarkLight
        '
        Me.LblDarkLight.BackColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.LblDarkLight.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDarkLight.ForeColor = System.Drawing.Color.White
        Me.LblDarkLight.Location = New System.Drawing.Point(184, 28)
        Me.LblDarkLight.Name = "LblDarkLight"
        Me.LblDarkLight.Size = New System.Drawing.Size(100, 16)
        Me.LblDarkLight.TabIndex = 25
        Me.LblDarkLight.Text = "LblDarkLight"
        '
        'ListBoxNorm
        '
        Me.ListBoxNorm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxNorm.Items.AddRange(New Object() {"ListBoxNorm"})
        Me.ListBoxNorm.Location = New System.Drawing.Point(316, 104)
        Me.ListBoxNorm.Name = "ListBoxNorm"
        Me.ListBoxNorm.Size = New System.Drawing.Size(120, 17)
        Me.ListBoxNorm.TabIndex = 26
        '
        'LblINFO
        '
        Me.LblINFO.BackColor = System.Drawing.SystemColors.Info
        Me.LblINFO.ForeColor = System.Drawing.SystemColors.InfoText
        Me.LblINFO.Location = New System.Drawing.Point(184, 52)
        Me.LblINFO.Name = "LblINFO"
        Me.LblINFO.Size = New System.Drawing.Size(100, 16)
        Me.LblINFO.TabIndex = 27
        Me.LblINFO.Text = "lblINFO"
        '
        'LblNotify
        '
        Me.LblNotify.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.LblNotify.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LblNotify.Location = New System.Drawing.Point(184, 76)
        Me.LblNotify.Name = "LblNotify"
        Me.LblNotify.Size = New System.Drawing.Size(100, 16)
        Me.LblNotify.TabIndex = 28
        Me.LblNotify.Text = "lblNOTIFY"
        '
        'LblActiveCaption
        '
        Me.LblActiveCaption.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.LblActiveCaption.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LblActiveCaption.Location = New System.Drawing.Point(8, 76)
        Me.LblActiveCaption.Name = "LblActiveCaption"
        Me.LblActiveCaption.Size = New System.Drawing.Size(132, 16)
        Me.LblActiveCaption.TabIndex = 29
        Me.LblActiveCaption.Text = "LblActiveCaption"
        Me.LblActiveCaption.Visible = False
        '
        'LblInactiveCaption
        '
        Me.LblInactiveCaption.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.LblInactiveCaption.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.LblInactiveCaption.Location = New System.Drawing.Point(8, 52)
        Me.LblInactiveCaption.Name = "LblInactiveCaption"
        Me.LblInactiveCaption.Size = New System.Drawing.Size(132, 16)
        Me.LblInactiveCaption.TabIndex = 30
        Me.LblInactiveCaption.Text = "LblInactiveCaption"
        Me.LblInactiveCaption.Visible = False
        '
        'LblControl
        '
        Me.LblControl.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.LblControl.Location = New System.Drawing.Point(8, 32)
        Me.LblControl.Name = "LblControl"
        Me.LblControl.Size = New System.Drawing.Size(132, 16)
        Me.LblControl.TabIndex = 31
        Me.LblControl.Text = "lblControl"
        Me.LblControl.Visible = False
        '
        'lblClassicGray
        '
        Me.lblClassicGray.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.lblClassicGray.ForeColor = System.Drawing.Color.Black
        Me.lblClassicGray.Location = New System.Drawing.Point(496, 12)
        Me.lblClassicGray.Name = "lblClassicGray"
        Me.lblClassicGray.Size = New System.Drawing.Size(108, 16)
        Me.lblClassicGray.TabIndex = 32
        Me.lblClassicGray.Text = "LblClassicGray"
        Me.lblClassicGray.Visible = False
        '
        'LblClassicBlackOnWhite
        '
        Me.LblClassicBlackOnWhite.BackColor = System.Drawing.Color.White
        Me.LblClassicBlackOnWhite.ForeColor = System.Drawing.Color.Black
        Me.LblClassicBlackOnWhite.Location = New System.Drawing.Point(496, 40)
        Me.LblClassicBlackOnWhite.Name = "LblClassicBlackOnWhite"
        Me.LblClassicBlackOnWhite.Size = New System.Drawing.Size(132, 16)
        Me.LblClassicBlackOnWhite.TabIndex = 33
        Me.LblClassicBlackOnWhite.Text = "LblClassicBlackOnWhite"
        Me.LblClassicBlackOnWhite.Visible = False
        '
        'lblListViewFontBold
        '
        Me.lblListViewFontBold.BackColor = System.Drawing.Color.White
        Me.lblListViewFontBold.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblListViewFontBold.ForeColor = System.Drawing.Color.Black
        Me.lblListViewFontBold.Location = New System.Drawing.Point(468, 248)
        Me.lblListViewFontBold.Name = "lblListViewFontBold"
        Me.lblListViewFontBold.Size = New System.Drawing.Size(132, 16)
        Me.lblListViewFontBold.TabIndex = 34
        Me.lblListViewFontBold.Text = "lblListViewFontBold"
        Me.lblListViewFontBold.Visible = False
        '
        'LblTagHOT
        '
        Me.LblTagHOT.BackColor = System.Drawing.SystemColors.Control
        Me.LblTagHOT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTagHOT.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LblTagHOT.Location = New System.Drawing.Point(496, 56)
        Me.LblTagHOT.Name = "LblTagHOT"
        Me.LblTagHOT.Size = New System.Drawing.Size(108, 16)
        Me.LblTagHOT.TabIndex = 35
        Me.LblTagHOT.Text = "LblTagHOT"
        Me.LblTagHOT.Visible = False
        '
        'LblError
        '
        Me.LblError.BackColor = System.Drawing.Color.Red
        Me.LblError.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblError.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.LblError.Location = New System.Drawing.Point(496, 104)
        Me.LblError.Name = "LblError"
        Me.LblError.Size = New System.Drawing.Size(108, 16)
        Me.LblError.TabIndex = 36
        Me.LblError.Text = "Lblerror"
        Me.LblError.Visible = False
        '
        'LblTransparent
        '
        Me.LblTransparent.BackColor = System.Drawing.Color.Transparent
        Me.LblTransparent.Location = New System.Drawing.Point(156, 196)
        Me.LblTransparent.Name = "LblTransparent"
        Me.LblTransparent.Size = New System.Drawing.Size(120, 16)
        Me.LblTransparent.TabIndex = 39
        Me.LblTransparent.Text = "LblTransparent"
        Me.LblTransparent.Visible = False
        '
        'LblClassicGrayLighter
        '
        Me.LblClassicGrayLighter.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.LblClassicGrayLighter.ForeColor = System.Drawing.Color.Black
        Me.LblClassicGrayLighter.Location = New System.Drawing.Point(484, 152)
        Me.LblClassicGrayLighter.Name = "LblClassicGrayLighter"
        Me.LblClassicGrayLighter.Size = New System.Drawing.Size(140, 16)
        Me.LblClassicGrayLighter.TabIndex = 40
        Me.LblClassicGrayLighter.Text = "LblClassicGrayLighter"
        Me.LblClassicGrayLighter.Visible = False
        '
        'LblHotTrack
        '
        Me.LblHotTrack.BackColor = System.Drawing.SystemColors.HotTrack
        Me.LblHotTrack.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHotTrack.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.LblHotTrack.Location = New System.Drawing.Point(180, 104)
        Me.LblHotTrack.Name = "LblHotTrack"
        Me.LblHotTrack.Size = New System.Drawing.Size(108, 16)
        Me.LblHotTrack.TabIndex = 41
        Me.LblHotTrack.Text = "LblHotTrack"
        Me.LblHotTrack.Visible = False
        '
        'LblMarketing
        '
        Me.LblMarketing.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.LblMarketing.Location = New System.Drawing.Point(488, 200)
        Me.LblMarketing.Name = "LblMarketing"
        Me.LblMarketing.Size = New System.Drawing.Size(144, 16)
        Me.LblMarketing.TabIndex = 43
        Me.LblMarketing.Tag = "SKIP"
        Me.LblMarketing.Text = "LblMarketing  XP Beige"
        '
        'LabelSubtotalTwo
        '
        Me.LabelSubtotalTwo.BackColor = System.Drawing.Color.SkyBlue
        Me.LabelSubtotalTwo.ForeColor = System.Drawing.Color.Black
        Me.LabelSubtotalTwo.Location = New System.Drawing.Point(8, 256)
        Me.LabelSubtotalTwo.Name = "LabelSubtotalTwo"
        Me.LabelSubtotalTwo.Size = New System.Drawing.Size(116, 16)
        Me.LabelSubtotalTwo.TabIndex = 44
        Me.LabelSubtotalTwo.Text = "LabelSubtotalTwo"
        Me.LabelSubtotalTwo.Visible = False
        '
        'LabelcmBlue
        '
        Me.LabelcmBlue.BackColor = System.Drawing.Color.Navy
        Me.LabelcmBlue.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LabelcmBlue.Location = New System.Drawing.Point(464, 300)
        Me.LabelcmBlue.Name = "LabelcmBlue"
        Me.LabelcmBlue.Size = New System.Drawing.Size(164, 23)
        Me.LabelcmBlue.TabIndex = 46
        Me.LabelcmBlue.Text = "LabelcmBlue use BackColor"
        '
        'LabelLVFont8
        '
        Me.LabelLVFont8.BackColor = System.Drawing.Color.White
        Me.LabelLVFont8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLVFont8.Location = New System.Drawing.Point(136, 380)
        Me.LabelLVFont8.Name = "LabelLVFont8"
        Me.LabelLVFont8.Size = New System.Drawing.Size(116, 20)
        Me.LabelLVFont8.TabIndex = 47
        Me.LabelLVFont8.Text = "LabelLVFont8"
        Me.LabelLVFont8.Visible = False
        '
        'LblmarketingBold7
        '
        Me.LblmarketingBold7.BackColor = System.Drawing.Color.White
        Me.LblmarketingBold7.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblmarketingBold7.Location = New System.Drawing.Point(282, 378)
        Me.LblmarketingBold7.Name = "LblmarketingBold7"
        Me.LblmarketingBold7.Size = New System.Drawing.Size(168, 20)
        Me.LblmarketingBold7.TabIndex = 48
        Me.LblmarketingBold7.Text = "LblmarketingBold7"
        Me.LblmarketingBold7.Visible = False
        '
        'LabelSubtotalFour
        '
        Me.LabelSubtotalFour.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.LabelSubtotalFour.ForeColor = System.Drawing.Color.Black
        Me.LabelSubtotalFour.Location = New System.Drawing.Point(8, 300)
        Me.LabelSubtotalFour.Name = "LabelSubtotalFour"
        Me.LabelSubtotalFour.Size = New System.Drawing.Size(116, 16)
        Me.LabelSubtotalFour.TabIndex = 49
        Me.LabelSubtotalFour.Text = "LabelSubtotalFour"
        Me.LabelSubtotalFour.Visible = False
        '
        'LabelSubtotalFive
        '
        Me.LabelSubtotalFive.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.LabelSubtotalFive.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSubtotalFive.ForeColor = System.Drawing.Color.Black
        Me.LabelSubtotalFive.Location = New System.Drawing.Point(8, 320)
        Me.LabelSubtotalFive.Name = "LabelSubtotalFive"
        Me.LabelSubtotalFive.Size = New System.Drawing.Size(116, 16)
        Me.LabelSubtotalFive.TabIndex = 50
        Me.LabelSubtotalFive.Text = "LabelSubtotalFive"
        Me.LabelSubtotalFive.Visible = False
        '
        'LabelSubtotalSix
        '
        Me.LabelSubtotalSix.BackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.LabelSubtotalSix.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSubtotalSix.ForeColor = System.Drawing.Color.Black
        Me.LabelSubtotalSix.Location = New System.Drawing.Point(8, 340)
        Me.LabelSubtotalSix.Name = "LabelSubtotalSix"
        Me.LabelSubtotalSix.Size = New System.Drawing.Size(116, 16)
        Me.LabelSubtotalSix.TabIndex = 51
        Me.LabelSubtotalSix.Text = "LabelSubtotalSix"
        Me.LabelSubtotalSix.Visible = False
        '
        'LabelSubtotalThree
        '
        Me.LabelSubtotalThree.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(176, Byte), Integer))
        Me.LabelSubtotalThree.ForeColor = System.Drawing.Color.Black
        Me.LabelSubtotalThree.Location = New System.Drawing.Point(8, 280)
        Me.LabelSubtotalThree.Name = "LabelSubtotalThree"
        Me.LabelSubtotalThree.Size = New System.Drawing.Size(116, 16)
        Me.LabelSubtotalThree.TabIndex = 52
        Me.LabelSubtotalThree.Text = "LabelSubtotalThree"
        Me.LabelSubtotalThree.Visible = False
        '
        'LabelSubtotal9
        '
        Me.LabelSubtotal9.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.LabelSubtotal9.Location = New System.Drawing.Point(8, 368)
        Me.LabelSubtotal9.Name = "LabelSubtotal9"
        Me.LabelSubtotal9.Size = New System.Drawing.Size(116, 16)
        Me.LabelSubtotal9.TabIndex = 53
        Me.LabelSubtotal9.Text = "LabelSubtotal9"
        Me.LabelSubtotal9.Visible = False
        '
        'LabelSubtotalTwoNew
        '
        Me.LabelSubtotalTwoNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(217, Byte), Integer))
        Me.LabelSubtotalTwoNew.ForeColor = System.Drawing.Color.Black
        Me.LabelSubtotalTwoNew.Location = New System.Drawing.Point(472, 360)
        Me.LabelSubtotalTwoNew.Name = "LabelSubtotalTwoNew"
        Me.LabelSubtotalTwoNew.Size = New System.Drawing.Size(156, 16)
        Me.LabelSubtotalTwoNew.TabIndex = 54
        Me.LabelSubtotalTwoNew.Text = "LabelSubtotalTwoNew"
        Me.LabelSubtotalTwoNew.Visible = False
        '
        'LabelPaleYellowNew
        '
        Me.LabelPaleYellowNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(227, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.LabelPaleYellowNew.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPaleYellowNew.ForeColor = System.Drawing.Color.Black
        Me.LabelPaleYellowNew.Location = New System.Drawing.Point(472, 336)
        Me.LabelPaleYellowNew.Name = "LabelPaleYellowNew"
        Me.LabelPaleYellowNew.Size = New System.Drawing.Size(152, 16)
        Me.LabelPaleYellowNew.TabIndex = 55
        Me.LabelPaleYellowNew.Text = "LabelPaleYellowNew"
        Me.LabelPaleYellowNew.Visible = False
        '
        'LabelControlDark
        '
        Me.LabelControlDark.BackColor = System.Drawing.SystemColors.ControlDark
        Me.LabelControlDark.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControlDark.ForeColor = System.Drawing.Color.White
        Me.LabelControlDark.Location = New System.Drawing.Point(484, 172)
        Me.LabelControlDark.Name = "LabelControlDark"
        Me.LabelControlDark.Size = New System.Drawing.Size(164, 16)
        Me.LabelControlDark.TabIndex = 56
        Me.LabelControlDark.Text = "LabelControlDark-2014Oct18"
        Me.LabelControlDark.Visible = False
        '
        'LabelSubtotalThreeNew
        '
        Me.LabelSubtotalThreeNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(183, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.LabelSubtotalThreeNew.ForeColor = System.Drawing.Color.Black
        Me.LabelSubtotalThreeNew.Location = New System.Drawing.Point(472, 382)
        Me.LabelSubtotalThreeNew.Name = "LabelSubtotalThreeNew"
        Me.LabelSubtotalThreeNew.Size = New System.Drawing.Size(156, 16)
        Me.LabelSubtotalThreeNew.TabIndex = 57
        Me.LabelSubtotalThreeNew.Text = "LabelSubtotalThreeNew"
        Me.LabelSubtotalThreeNew.Visible = False
        '
        'Labellistview
        '
        Me.Labellistview.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Labellistview.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Labellistview.ForeColor = System.Drawing.Color.Black
        Me.Labellistview.Location = New System.Drawing.Point(460, 128)
        Me.Labellistview.Name = "Labellistview"
        Me.Labellistview.Size = New System.Drawing.Size(164, 16)
        Me.Labellistview.TabIndex = 58
        Me.Labellistview.Text = "Labellistview -2015Sep08"
        Me.Labellistview.Visible = False
        '
        'LabelPopulateExcelColumnColor
        '
        Me.LabelPopulateExcelColumnColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(183, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.LabelPopulateExcelColumnColor.ForeColor = System.Drawing.Color.Black
        Me.LabelPopulateExcelColumnColor.Location = New System.Drawing.Point(460, 271)
        Me.LabelPopulateExcelColumnColor.Name = "LabelPopulateExcelColumnColor"
        Me.LabelPopulateExcelColumnColor.Size = New System.Drawing.Size(156, 16)
        Me.LabelPopulateExcelColumnColor.TabIndex = 59
        Me.LabelPopulateExcelColumnColor.Text = "LabelPopulateExcelColumnColor"
        Me.LabelPopulateExcelColumnColor.Visible = False
        '
        'LabelPlum
        '
        Me.LabelPlum.BackColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.LabelPlum.ForeColor = System.Drawing.Color.Black
        Me.LabelPlum.Location = New System.Drawing.Point(484, 221)
        Me.LabelPlum.Name = "LabelPlum"
        Me.LabelPlum.Size = New System.Drawing.Size(108, 16)
        Me.LabelPlum.TabIndex = 60
        Me.LabelPlum.Text = "LabelPlum"
        Me.LabelPlum.Visible = False
        '
        'LabelST12019Sep1
        '
        Me.LabelST12019Sep1.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.LabelST12019Sep1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelST12019Sep1.Location = New System.Drawing.Point(136, 356)
        Me.LabelST12019Sep1.Name = "LabelST12019Sep1"
        Me.LabelST12019Sep1.Size = New System.Drawing.Size(116, 20)
        Me.LabelST12019Sep1.TabIndex = 61
        Me.LabelST12019Sep1.Text = "LabelST12019Sep1"
        Me.LabelST12019Sep1.Visible = False
        '
        'LabelST22019Sep1
        '
        Me.LabelST22019Sep1.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.LabelST22019Sep1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelST22019Sep1.Location = New System.Drawing.Point(308, 355)
        Me.LabelST22019Sep1.Name = "LabelST22019Sep1"
        Me.LabelST22019Sep1.Size = New System.Drawing.Size(116, 23)
        Me.LabelST22019Sep1.TabIndex = 62
        Me.LabelST22019Sep1.Text = "LabelST22019Sep1"
        Me.LabelST22019Sep1.Visible = False
        '
        'Label2019Color
        '
        Me.Label2019Color.BackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.Label2019Color.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2019Color.ForeColor = System.Drawing.Color.White
        Me.Label2019Color.Location = New System.Drawing.Point(136, 324)
        Me.Label2019Color.Name = "Label2019Color"
        Me.Label2019Color.Size = New System.Drawing.Size(116, 20)
        Me.Label2019Color.TabIndex = 63
        Me.Label2019Color.Text = "Label2019Color"
        Me.Label2019Color.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label2019Color.Visible = False
        '
        'Button2019
        '
        Me.Button2019.BackColor = System.Drawing.Color.LightGray
        Me.Button2019.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2019.ForeColor = System.Drawing.Color.Black
        Me.Button2019.Location = New System.Drawing.Point(396, 4)
        Me.Button2019.Name = "Button2019"
        Me.Button2019.Size = New System.Drawing.Size(85, 23)
        Me.Button2019.TabIndex = 64
        Me.Button2019.Text = "Button2019"
        Me.Button2019.UseVisualStyleBackColor = False
        '
        'LabelWhatsNew
        '
        Me.LabelWhatsNew.Image = CType(resources.GetObject("LabelWhatsNew.Image"), System.Drawing.Image)
        Me.LabelWhatsNew.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.LabelWhatsNew.Location = New System.Drawing.Point(160, 296)
        Me.LabelWhatsNew.Name = "LabelWhatsNew"
        Me.LabelWhatsNew.Size = New System.Drawing.Size(116, 20)
        Me.LabelWhatsNew.TabIndex = 45
        Me.LabelWhatsNew.Text = "       LabelWhatsNew"
        Me.LabelWhatsNew.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PB2
        '
        Me.PB2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PB2.BackColor = System.Drawing.Color.Transparent
        Me.PB2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PB2.Image = CType(resources.GetObject("PB2.Image"), System.Drawing.Image)
        Me.PB2.Location = New System.Drawing.Point(139, 220)
        Me.PB2.Name = "PB2"
        Me.PB2.Size = New System.Drawing.Size(159, 64)
        Me.PB2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB2.TabIndex = 42
        Me.PB2.TabStop = False
        '
        'PB1
        '
        Me.PB1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PB1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PB1.Image = CType(resources.GetObject("PB1.Image"), System.Drawing.Image)
        Me.PB1.Location = New System.Drawing.Point(192, 140)
        Me.PB1.Name = "PB1"
        Me.PB1.Size = New System.Drawing.Size(170, 48)
        Me.PB1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB1.TabIndex = 38
        Me.PB1.TabStop = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Adobe")
        Me.ImageList1.Images.SetKeyName(1, "AllocationMethods")
        Me.ImageList1.Images.SetKeyName(2, "AllocationMethodEdit")
        Me.ImageList1.Images.SetKeyName(3, "Calculator")
        Me.ImageList1.Images.SetKeyName(4, "Copy")
        Me.ImageList1.Images.SetKeyName(5, "FileOpen")
        Me.ImageList1.Images.SetKeyName(6, "printer")
        Me.ImageList1.Images.SetKeyName(7, "PrinterNew")
        Me.ImageList1.Images.SetKeyName(8, "Settings")
        Me.ImageList1.Images.SetKeyName(9, "Escape")
        Me.ImageList1.Images.SetKeyName(10, "Reports")
        Me.ImageList1.Images.SetKeyName(11, "Exit")
        Me.ImageList1.Images.SetKeyName(12, "Paste")
        Me.ImageList1.Images.SetKeyName(13, "Help")
        Me.ImageList1.Images.SetKeyName(14, "Tips")
        Me.ImageList1.Images.SetKeyName(15, "BELTERA")
        Me.ImageList1.Images.SetKeyName(16, "email")
        Me.ImageList1.Images.SetKeyName(17, "phone")
        Me.ImageList1.Images.SetKeyName(18, "prices")
        Me.ImageList1.Images.SetKeyName(19, "Cut")
        Me.ImageList1.Images.SetKeyName(20, "Disk2")
        Me.ImageList1.Images.SetKeyName(21, "SelectAll")
        Me.ImageList1.Images.SetKeyName(22, "Delete")
        Me.ImageList1.Images.SetKeyName(23, "Undo")
        Me.ImageList1.Images.SetKeyName(24, "Graph")
        Me.ImageList1.Images.SetKeyName(25, "PrintPrefs")
        Me.ImageList1.Images.SetKeyName(26, "Find")
        '
        'LabelBlue
        '
        Me.LabelBlue.BackColor = System.Drawing.Color.FromArgb(CType(CType(155, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(217, Byte), Integer))
        Me.LabelBlue.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelBlue.ForeColor = System.Drawing.Color.Black
        Me.LabelBlue.Location = New System.Drawing.Point(476, 80)
        Me.LabelBlue.Name = "LabelBlue"
        Me.LabelBlue.Size = New System.Drawing.Size(156, 16)
        Me.LabelBlue.TabIndex = 65
        Me.LabelBlue.Text = "Label Blue"
        Me.LabelBlue.Visible = False
        '
        'Label20230817
        '
        Me.Label20230817.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.Label20230817.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20230817.Location = New System.Drawing.Point(471, 412)
        Me.Label20230817.Name = "Label20230817"
        Me.Label20230817.Size = New System.Drawing.Size(157, 18)
        Me.Label20230817.TabIndex = 66
        Me.Label20230817.Text = "Label20230817"
        '
        'Label20230819
        '
        Me.Label20230819.BackColor = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(143, Byte), Integer))
        Me.Label20230819.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20230819.Location = New System.Drawing.Point(471, 453)
        Me.Label20230819.Name = "Label20230819"
        Me.Label20230819.Size = New System.Drawing.Size(157, 18)
        Me.Label20230819.TabIndex = 67
        Me.Label20230819.Text = "Label20230817"
        '
        'LabelViolet
        '
        Me.LabelViolet.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.LabelViolet.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelViolet.Location = New System.Drawing.Point(308, 427)
        Me.LabelViolet.Name = "LabelViolet"
        Me.LabelViolet.Size = New System.Drawing.Size(116, 23)
        Me.LabelViolet.TabIndex = 68
        Me.LabelViolet.Text = "Label Violet"
        Me.LabelViolet.Visible = False
        '
        'FormTestColors
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(784, 761)
        Me.Controls.Add(Me.LabelViolet)
        Me.Controls.Add(Me.Label20230819)
        Me.Controls.Add(Me.Label20230817)
        Me.Controls.Add(Me.LabelBlue)
        Me.Controls.Add(Me.Button2019)
        Me.Controls.Add(Me.Label2019Color)
        Me.Controls.Add(Me.LabelST22019Sep1)
        Me.Controls.Add(Me.LabelST12019Sep1)
        Me.Controls.Add(Me.LabelPlum)
        Me.Controls.Add(Me.LabelPopulateExcelColumnColor)
        Me.Controls.Add(Me.Labellistview)
        Me.Controls.Add(Me.LabelSubtotalThreeNew)
        Me.Controls.Add(Me.LabelControlDark)
        Me.Controls.Add(Me.LabelPaleYellowNew)
        Me.Controls.Add(Me.LabelSubtotalTwoNew)
        Me.Controls.Add(Me.LabelSubtotal9)
        Me.Controls.Add(Me.LabelSubtotalThree)
        Me.Controls.Add(Me.LabelSubtotalSix)
        Me.Controls.Add(Me.LabelSubtotalFive)
        Me.Controls.Add(Me.LabelSubtotalFour)
        Me.Controls.Add(Me.LblmarketingBold7)
        Me.Controls.Add(Me.LabelLVFont8)
        Me.Controls.Add(Me.LabelcmBlue)
        Me.Controls.Add(Me.LabelWhatsNew)
        Me.Controls.Add(Me.LabelSubtotalTwo)
        Me.Controls.Add(Me.LblMarketing)
        Me.Controls.Add(Me.PB2)
        Me.Controls.Add(Me.LblHotTrack)
        Me.Controls.Add(Me.LblClassicGrayLighter)
        Me.Controls.Add(Me.LblTransparent)
        Me.Controls.Add(Me.PB1)
        Me.Controls.Add(Me.LblError)
        Me.Controls.Add(Me.LblTagHOT)
        Me.Controls.Add(Me.lblListViewFontBold)
        Me.Controls.Add(Me.LblClassicBlackOnWhite)
        Me.Controls.Add(Me.lblClassicGray)
        Me.Controls.Add(Me.LblControl)
        Me.Controls.Add(Me.LblInactiveCaption)
        Me.Controls.Add(Me.LblActiveCaption)
        Me.Controls.Add(Me.LblNotify)
        Me.Controls.Add(Me.LblINFO)
        Me.Controls.Add(Me.ListBoxNorm)
        Me.Controls.Add(Me.LblDarkLight)
        Me.Controls.Add(Me.ComboBoxNorm)
        Me.Controls.Add(Me.DataGridNorm)
        Me.Controls.Add(Me.RichTextBoxNorm)
        Me.Controls.Add(Me.ButtonNorm)
        Me.Controls.Add(Me.ListViewNorm)
        Me.Controls.Add(Me.NumericUpDownNorm)
        Me.Controls.Add(Me.GroupBoxNorm)
        Me.Controls.Add(Me.CheckBoxNorm)
        Me.Controls.Add(Me.RadioButtonNorm)
        Me.Controls.Add(Me.TextBoxNorm)
        Me.Controls.Add(Me.LblFont10)
        Me.Controls.Add(Me.LblFont9)
        Me.Controls.Add(Me.LblFont7)
        Me.Controls.Add(Me.LblFont6)
        Me.Controls.Add(Me.LblFont8)
        Me.Controls.Add(Me.LblPaleYellow)
        Me.Controls.Add(Me.lblGray)
        Me.Controls.Add(Me.lblYellow)
        Me.Controls.Add(Me.lblBlue)
        Me.Controls.Add(Me.PanelNorm)
        Me.Name = "FormTestColors"
        Me.Text = "FormTestColors"
        Me.PanelNorm.ResumeLayout(False)
        CType(Me.NumericUpDownNorm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridNorm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents lblBlue As System.Windows.Forms.Label
    Friend WithEvents lblYellow As System.Windows.Forms.Label
    Friend WithEvents lblGray As System.Windows.Forms.Label
    Friend WithEvents LblPaleYellow As System.Windows.Forms.Label
    Friend WithEvents LblFont8 As System.Windows.Forms.Label
    Friend WithEvents LblFont6 As System.Windows.Forms.Label
    Friend WithEvents LblFont7 As System.Windows.Forms.Label
    Friend WithEvents LblFont9 As System.Windows.Forms.Label
    Friend WithEvents LblFont10 As System.Windows.Forms.Label
    Friend WithEvents PanelNorm As System.Windows.Forms.Panel
    Friend WithEvents LblPanelNorm As System.Windows.Forms.Label
    Friend WithEvents TextBoxNorm As System.Windows.Forms.TextBox
    Friend WithEvents RadioButtonNorm As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxNorm As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxNorm As System.Windows.Forms.GroupBox
    Friend WithEvents NumericUpDownNorm As System.Windows.Forms.NumericUpDown
    Friend WithEvents ListViewNorm As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ButtonNorm As System.Windows.Forms.Button
    Friend WithEvents RichTextBoxNorm As System.Windows.Forms.RichTextBox
    Friend WithEvents DataGridNorm As System.Windows.Forms.DataGrid
    Friend WithEvents ComboBoxNorm As System.Windows.Forms.ComboBox
    Friend WithEvents LblDarkLight As System.Windows.Forms.Label
    Friend WithEvents ListBoxNorm As System.Windows.Forms.ListBox
    Friend WithEvents LblINFO As System.Windows.Forms.Label
    Friend WithEvents LblNotify As System.Windows.Forms.Label
    Friend WithEvents LblControl As System.Windows.Forms.Label
    Friend WithEvents LblActiveCaption As System.Windows.Forms.Label
    Friend WithEvents LblInactiveCaption As System.Windows.Forms.Label
    Friend WithEvents LblClassicBlackOnWhite As System.Windows.Forms.Label
    Friend WithEvents lblClassicGray As System.Windows.Forms.Label
    Friend WithEvents lblListViewFontBold As System.Windows.Forms.Label
    Friend WithEvents LblTagHOT As System.Windows.Forms.Label
    Friend WithEvents LblError As System.Windows.Forms.Label
    Friend WithEvents PB1 As System.Windows.Forms.PictureBox
    Friend WithEvents LblTransparent As System.Windows.Forms.Label
    Friend WithEvents LblClassicGrayLighter As System.Windows.Forms.Label
    Friend WithEvents LblHotTrack As System.Windows.Forms.Label
    Friend WithEvents PB2 As System.Windows.Forms.PictureBox
    Friend WithEvents LblMarketing As System.Windows.Forms.Label
    Friend WithEvents LabelWhatsNew As System.Windows.Forms.Label
    Friend WithEvents LabelcmBlue As System.Windows.Forms.Label
    Friend WithEvents LabelLVFont8 As System.Windows.Forms.Label
    Friend WithEvents LabelSubtotalTwo As System.Windows.Forms.Label
    Friend WithEvents LblmarketingBold7 As System.Windows.Forms.Label
    Friend WithEvents LabelSubtotalFour As System.Windows.Forms.Label
    Friend WithEvents LabelSubtotalFive As System.Windows.Forms.Label
    Friend WithEvents LabelSubtotalSix As System.Windows.Forms.Label
    Friend WithEvents LabelSubtotalThree As System.Windows.Forms.Label
    Friend WithEvents LabelSubtotal9 As System.Windows.Forms.Label
    Friend WithEvents LabelSubtotalTwoNew As System.Windows.Forms.Label
    Public WithEvents LabelControlDark As System.Windows.Forms.Label
    Friend WithEvents LabelSubtotalThreeNew As System.Windows.Forms.Label
    Public WithEvents Labellistview As System.Windows.Forms.Label
    Friend WithEvents LabelPopulateExcelColumnColor As System.Windows.Forms.Label
    Friend WithEvents LabelPlum As System.Windows.Forms.Label
    Friend WithEvents LabelST12019Sep1 As System.Windows.Forms.Label
    Friend WithEvents LabelST22019Sep1 As System.Windows.Forms.Label
    Friend WithEvents Label2019Color As System.Windows.Forms.Label
    Friend WithEvents Button2019 As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents LabelBlue As System.Windows.Forms.Label
    Friend WithEvents Label20230817 As System.Windows.Forms.Label
    Friend WithEvents Label20230819 As System.Windows.Forms.Label
    Friend WithEvents LabelViolet As System.Windows.Forms.Label
    Friend WithEvents LabelPaleYellowNew As System.Windows.Forms.Label
End Class
