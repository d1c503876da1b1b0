<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPrintPrefs
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBoxBondQuestion As System.Windows.Forms.GroupBox
    Friend WithEvents CBFinalMonthBond As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxKeepCallableBondGoing As System.Windows.Forms.GroupBox
    Friend WithEvents CBKeepaCallableBondGoing As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPrintPrefs))
        Me.GBox1 = New System.Windows.Forms.GroupBox
        Me.CBUseDefault = New System.Windows.Forms.CheckBox
        Me.CBLandscape = New System.Windows.Forms.CheckBox
        Me.RBLighter = New System.Windows.Forms.RadioButton
        Me.RBDarker = New System.Windows.Forms.RadioButton
        Me.GBox2 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.UD2 = New System.Windows.Forms.NumericUpDown
        Me.GBox3 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblFontSize3 = New System.Windows.Forms.Label
        Me.lblFontSize2 = New System.Windows.Forms.Label
        Me.lblFontSize1 = New System.Windows.Forms.Label
        Me.UpDown1 = New System.Windows.Forms.NumericUpDown
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.GBox4 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.UD3 = New System.Windows.Forms.NumericUpDown
        Me.RTB1 = New System.Windows.Forms.RichTextBox
        Me.PanelScreens = New System.Windows.Forms.Panel
        Me.LabelEsc = New System.Windows.Forms.Label
        Me.LabelF4 = New System.Windows.Forms.Label
        Me.LabelF3 = New System.Windows.Forms.Label
        Me.LabelF1 = New System.Windows.Forms.Label
        Me.LBar6 = New System.Windows.Forms.Label
        Me.LBar5 = New System.Windows.Forms.Label
        Me.LBar2 = New System.Windows.Forms.Label
        Me.GroupBoxReportView = New System.Windows.Forms.GroupBox
        Me.CBReportView = New System.Windows.Forms.CheckBox
        Me.GBoxFont = New System.Windows.Forms.GroupBox
        Me.LblFontDisplay = New System.Windows.Forms.Label
        Me.CBFontSize = New System.Windows.Forms.ComboBox
        Me.CBFont = New System.Windows.Forms.ComboBox
        Me.GroupBoxBondQuestion = New System.Windows.Forms.GroupBox
        Me.CBFinalMonthBond = New System.Windows.Forms.CheckBox
        Me.GroupBoxKeepCallableBondGoing = New System.Windows.Forms.GroupBox
        Me.CBKeepaCallableBondGoing = New System.Windows.Forms.CheckBox
        Me.GBox1.SuspendLayout()
        Me.GBox2.SuspendLayout()
        CType(Me.UD2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GBox3.SuspendLayout()
        CType(Me.UpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GBox4.SuspendLayout()
        CType(Me.UD3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelScreens.SuspendLayout()
        Me.GroupBoxReportView.SuspendLayout()
        Me.GBoxFont.SuspendLayout()
        Me.GroupBoxBondQuestion.SuspendLayout()
        Me.GroupBoxKeepCallableBondGoing.SuspendLayout()
        Me.SuspendLayout()
        '
        'GBox1
        '
        Me.GBox1.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.GBox1.Controls.Add(Me.CBUseDefault)
        Me.GBox1.Controls.Add(Me.CBLandscape)
        Me.GBox1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBox1.Location = New System.Drawing.Point(2, 115)
        Me.GBox1.Name = "GBox1"
        Me.GBox1.Size = New System.Drawing.Size(391, 76)
        Me.GBox1.TabIndex = 0
        Me.GBox1.TabStop = False
        Me.GBox1.Text = "   Default Printer  (click boxes to change)"
        '
        'CBUseDefault
        '
        Me.CBUseDefault.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBUseDefault.Location = New System.Drawing.Point(24, 48)
        Me.CBUseDefault.Name = "CBUseDefault"
        Me.CBUseDefault.Size = New System.Drawing.Size(336, 24)
        Me.CBUseDefault.TabIndex = 5
        Me.CBUseDefault.Text = "CBUseDefault - text assigned"
        '
        'CBLandscape
        '
        Me.CBLandscape.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.CBLandscape.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBLandscape.Location = New System.Drawing.Point(24, 18)
        Me.CBLandscape.Name = "CBLandscape"
        Me.CBLandscape.Size = New System.Drawing.Size(336, 24)
        Me.CBLandscape.TabIndex = 4
        Me.CBLandscape.Text = "CBLandscape - text assigned"
        Me.CBLandscape.UseVisualStyleBackColor = False
        '
        'RBLighter
        '
        Me.RBLighter.BackColor = System.Drawing.Color.Transparent
        Me.RBLighter.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RBLighter.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.RBLighter.Location = New System.Drawing.Point(216, 548)
        Me.RBLighter.Name = "RBLighter"
        Me.RBLighter.Size = New System.Drawing.Size(96, 16)
        Me.RBLighter.TabIndex = 1
        Me.RBLighter.TabStop = True
        Me.RBLighter.Text = "Lighter: Courier new (saves ink)"
        Me.RBLighter.UseVisualStyleBackColor = False
        Me.RBLighter.Visible = False
        '
        'RBDarker
        '
        Me.RBDarker.BackColor = System.Drawing.SystemColors.Control
        Me.RBDarker.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RBDarker.Location = New System.Drawing.Point(24, 536)
        Me.RBDarker.Name = "RBDarker"
        Me.RBDarker.Size = New System.Drawing.Size(48, 32)
        Me.RBDarker.TabIndex = 0
        Me.RBDarker.TabStop = True
        Me.RBDarker.Text = "RBDarker"
        Me.RBDarker.UseVisualStyleBackColor = False
        Me.RBDarker.Visible = False
        '
        'GBox2
        '
        Me.GBox2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.GBox2.Controls.Add(Me.Label6)
        Me.GBox2.Controls.Add(Me.Label3)
        Me.GBox2.Controls.Add(Me.Label2)
        Me.GBox2.Controls.Add(Me.UD2)
        Me.GBox2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBox2.Location = New System.Drawing.Point(2, 192)
        Me.GBox2.Name = "GBox2"
        Me.GBox2.Size = New System.Drawing.Size(391, 73)
        Me.GBox2.TabIndex = 2
        Me.GBox2.TabStop = False
        Me.GBox2.Text = "   Pixels between lines (vertical spacing)     "
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(80, 34)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(264, 16)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "  1 = Recommended"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(64, 50)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(264, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "  100 = One inch space after each line"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(64, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(264, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "  0 = Maximum lines per page (save paper)"
        '
        'UD2
        '
        Me.UD2.BackColor = System.Drawing.SystemColors.Window
        Me.UD2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UD2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UD2.Location = New System.Drawing.Point(24, 32)
        Me.UD2.Name = "UD2"
        Me.UD2.ReadOnly = True
        Me.UD2.Size = New System.Drawing.Size(40, 21)
        Me.UD2.TabIndex = 2
        '
        'GBox3
        '
        Me.GBox3.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.GBox3.Controls.Add(Me.Label1)
        Me.GBox3.Controls.Add(Me.lblFontSize3)
        Me.GBox3.Controls.Add(Me.lblFontSize2)
        Me.GBox3.Controls.Add(Me.lblFontSize1)
        Me.GBox3.Controls.Add(Me.UpDown1)
        Me.GBox3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBox3.Location = New System.Drawing.Point(8, 412)
        Me.GBox3.Name = "GBox3"
        Me.GBox3.Size = New System.Drawing.Size(391, 98)
        Me.GBox3.TabIndex = 1
        Me.GBox3.TabStop = False
        Me.GBox3.Text = "   Font size "
        Me.GBox3.Visible = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(72, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "11"
        '
        'lblFontSize3
        '
        Me.lblFontSize3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFontSize3.Location = New System.Drawing.Point(72, 76)
        Me.lblFontSize3.Name = "lblFontSize3"
        Me.lblFontSize3.Size = New System.Drawing.Size(288, 16)
        Me.lblFontSize3.TabIndex = 4
        Me.lblFontSize3.Text = "12, 13 = (Landscape orientation recommended)"
        '
        'lblFontSize2
        '
        Me.lblFontSize2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFontSize2.Location = New System.Drawing.Point(72, 36)
        Me.lblFontSize2.Name = "lblFontSize2"
        Me.lblFontSize2.Size = New System.Drawing.Size(144, 16)
        Me.lblFontSize2.TabIndex = 3
        Me.lblFontSize2.Text = "10 = Recommended"
        '
        'lblFontSize1
        '
        Me.lblFontSize1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFontSize1.Location = New System.Drawing.Point(72, 16)
        Me.lblFontSize1.Name = "lblFontSize1"
        Me.lblFontSize1.Size = New System.Drawing.Size(264, 16)
        Me.lblFontSize1.TabIndex = 2
        Me.lblFontSize1.Text = "  9 = Maximum lines per page (save paper)"
        '
        'UpDown1
        '
        Me.UpDown1.BackColor = System.Drawing.SystemColors.HighlightText
        Me.UpDown1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UpDown1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UpDown1.Location = New System.Drawing.Point(24, 38)
        Me.UpDown1.Maximum = New Decimal(New Integer() {13, 0, 0, 0})
        Me.UpDown1.Minimum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.UpDown1.Name = "UpDown1"
        Me.UpDown1.ReadOnly = True
        Me.UpDown1.Size = New System.Drawing.Size(40, 21)
        Me.UpDown1.TabIndex = 1
        Me.UpDown1.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'ContextMenu1
        '
        '
        'GBox4
        '
        Me.GBox4.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.GBox4.Controls.Add(Me.Label7)
        Me.GBox4.Controls.Add(Me.Label4)
        Me.GBox4.Controls.Add(Me.Label5)
        Me.GBox4.Controls.Add(Me.UD3)
        Me.GBox4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBox4.Location = New System.Drawing.Point(2, 266)
        Me.GBox4.Name = "GBox4"
        Me.GBox4.Size = New System.Drawing.Size(391, 70)
        Me.GBox4.TabIndex = 3
        Me.GBox4.TabStop = False
        Me.GBox4.Text = "   Extra pixels after a subtotal (vertical spacing)     "
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(80, 34)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(224, 16)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "  10 = Recommended"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(64, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(264, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "  100 = One inch space after a subtotal"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(64, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(264, 16)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "  0 = No additional pixels after a subtotal"
        '
        'UD3
        '
        Me.UD3.BackColor = System.Drawing.SystemColors.Window
        Me.UD3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.UD3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UD3.Location = New System.Drawing.Point(24, 34)
        Me.UD3.Name = "UD3"
        Me.UD3.ReadOnly = True
        Me.UD3.Size = New System.Drawing.Size(40, 21)
        Me.UD3.TabIndex = 3
        '
        'RTB1
        '
        Me.RTB1.BackColor = System.Drawing.Color.White
        Me.RTB1.ContextMenu = Me.ContextMenu1
        Me.RTB1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB1.ForeColor = System.Drawing.Color.Black
        Me.RTB1.Location = New System.Drawing.Point(393, 40)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(407, 304)
        Me.RTB1.TabIndex = 37
        Me.RTB1.TabStop = False
        Me.RTB1.Text = "RTB1 - color = btnpaste"
        Me.RTB1.Visible = False
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.Add(Me.LabelEsc)
        Me.PanelScreens.Controls.Add(Me.LabelF4)
        Me.PanelScreens.Controls.Add(Me.LabelF3)
        Me.PanelScreens.Controls.Add(Me.LabelF1)
        Me.PanelScreens.Location = New System.Drawing.Point(0, 0)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(800, 40)
        Me.PanelScreens.TabIndex = 38
        '
        'LabelEsc
        '
        Me.LabelEsc.BackColor = System.Drawing.Color.Transparent
        Me.LabelEsc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelEsc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEsc.ForeColor = System.Drawing.Color.Black
        Me.LabelEsc.Image = CType(resources.GetObject("LabelEsc.Image"), System.Drawing.Image)
        Me.LabelEsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Location = New System.Drawing.Point(490, 10)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(106, 16)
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
        Me.LabelF4.Image = CType(resources.GetObject("LabelF4.Image"), System.Drawing.Image)
        Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF4.Location = New System.Drawing.Point(600, 10)
        Me.LabelF4.Name = "LabelF4"
        Me.LabelF4.Size = New System.Drawing.Size(156, 16)
        Me.LabelF4.TabIndex = 73
        Me.LabelF4.Text = "      Finished  F4"
        Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF3
        '
        Me.LabelF3.BackColor = System.Drawing.Color.Transparent
        Me.LabelF3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF3.ForeColor = System.Drawing.Color.Black
        Me.LabelF3.Image = CType(resources.GetObject("LabelF3.Image"), System.Drawing.Image)
        Me.LabelF3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF3.Location = New System.Drawing.Point(180, 10)
        Me.LabelF3.Name = "LabelF3"
        Me.LabelF3.Size = New System.Drawing.Size(202, 16)
        Me.LabelF3.TabIndex = 57
        Me.LabelF3.Text = "       Print preview samples  F3"
        Me.LabelF3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF1
        '
        Me.LabelF1.BackColor = System.Drawing.Color.Transparent
        Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF1.ForeColor = System.Drawing.Color.Black
        Me.LabelF1.Image = CType(resources.GetObject("LabelF1.Image"), System.Drawing.Image)
        Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Location = New System.Drawing.Point(1, 10)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(135, 16)
        Me.LabelF1.TabIndex = 3
        Me.LabelF1.Text = "       Enlarge Help  F1"
        Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(405, 525)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(2, 37)
        Me.LBar6.TabIndex = 74
        Me.LBar6.Visible = False
        '
        'LBar5
        '
        Me.LBar5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar5.Location = New System.Drawing.Point(381, 525)
        Me.LBar5.Name = "LBar5"
        Me.LBar5.Size = New System.Drawing.Size(3, 37)
        Me.LBar5.TabIndex = 64
        Me.LBar5.Visible = False
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(343, 525)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 37)
        Me.LBar2.TabIndex = 56
        Me.LBar2.Visible = False
        '
        'GroupBoxReportView
        '
        Me.GroupBoxReportView.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.GroupBoxReportView.Controls.Add(Me.CBReportView)
        Me.GroupBoxReportView.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxReportView.Location = New System.Drawing.Point(2, 337)
        Me.GroupBoxReportView.Name = "GroupBoxReportView"
        Me.GroupBoxReportView.Size = New System.Drawing.Size(391, 50)
        Me.GroupBoxReportView.TabIndex = 39
        Me.GroupBoxReportView.TabStop = False
        Me.GroupBoxReportView.Text = "   Report View Format (click box to change)"
        '
        'CBReportView
        '
        Me.CBReportView.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.CBReportView.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBReportView.Location = New System.Drawing.Point(24, 18)
        Me.CBReportView.Name = "CBReportView"
        Me.CBReportView.Size = New System.Drawing.Size(336, 24)
        Me.CBReportView.TabIndex = 4
        Me.CBReportView.Text = "CBReportView - text assigned"
        Me.CBReportView.UseVisualStyleBackColor = False
        '
        'GBoxFont
        '
        Me.GBoxFont.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.GBoxFont.Controls.Add(Me.LblFontDisplay)
        Me.GBoxFont.Controls.Add(Me.CBFontSize)
        Me.GBoxFont.Controls.Add(Me.CBFont)
        Me.GBoxFont.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBoxFont.Location = New System.Drawing.Point(2, 41)
        Me.GBoxFont.Name = "GBoxFont"
        Me.GBoxFont.Size = New System.Drawing.Size(391, 73)
        Me.GBoxFont.TabIndex = 40
        Me.GBoxFont.TabStop = False
        Me.GBoxFont.Text = "   Font face and size when sent to a Printer"
        '
        'LblFontDisplay
        '
        Me.LblFontDisplay.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFontDisplay.Location = New System.Drawing.Point(8, 44)
        Me.LblFontDisplay.Name = "LblFontDisplay"
        Me.LblFontDisplay.Size = New System.Drawing.Size(376, 20)
        Me.LblFontDisplay.TabIndex = 9
        Me.LblFontDisplay.Text = "AaBbYyZz   123,456.78"
        Me.LblFontDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CBFontSize
        '
        Me.CBFontSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBFontSize.Location = New System.Drawing.Point(280, 20)
        Me.CBFontSize.MaxDropDownItems = 25
        Me.CBFontSize.Name = "CBFontSize"
        Me.CBFontSize.Size = New System.Drawing.Size(44, 21)
        Me.CBFontSize.TabIndex = 1
        Me.CBFontSize.Text = "CBFontSize"
        '
        'CBFont
        '
        Me.CBFont.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBFont.Location = New System.Drawing.Point(20, 20)
        Me.CBFont.MaxDropDownItems = 25
        Me.CBFont.Name = "CBFont"
        Me.CBFont.Size = New System.Drawing.Size(216, 21)
        Me.CBFont.TabIndex = 0
        Me.CBFont.Text = "CBFont"
        '
        'GroupBoxBondQuestion
        '
        Me.GroupBoxBondQuestion.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.GroupBoxBondQuestion.Controls.Add(Me.CBFinalMonthBond)
        Me.GroupBoxBondQuestion.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxBondQuestion.Location = New System.Drawing.Point(426, 350)
        Me.GroupBoxBondQuestion.Name = "GroupBoxBondQuestion"
        Me.GroupBoxBondQuestion.Size = New System.Drawing.Size(332, 37)
        Me.GroupBoxBondQuestion.TabIndex = 75
        Me.GroupBoxBondQuestion.TabStop = False
        Me.GroupBoxBondQuestion.Text = "Bond software - sale of a bond"
        Me.GroupBoxBondQuestion.Visible = False
        '
        'CBFinalMonthBond
        '
        Me.CBFinalMonthBond.AutoSize = True
        Me.CBFinalMonthBond.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBFinalMonthBond.Location = New System.Drawing.Point(24, 16)
        Me.CBFinalMonthBond.Name = "CBFinalMonthBond"
        Me.CBFinalMonthBond.Size = New System.Drawing.Size(310, 17)
        Me.CBFinalMonthBond.TabIndex = 0
        Me.CBFinalMonthBond.Text = "For a sold bond:   If checked, do not take deferral balance."
        Me.CBFinalMonthBond.UseVisualStyleBackColor = True
        Me.CBFinalMonthBond.Visible = False
        '
        'GroupBoxKeepCallableBondGoing
        '
        Me.GroupBoxKeepCallableBondGoing.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.GroupBoxKeepCallableBondGoing.Controls.Add(Me.CBKeepaCallableBondGoing)
        Me.GroupBoxKeepCallableBondGoing.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxKeepCallableBondGoing.Location = New System.Drawing.Point(426, 393)
        Me.GroupBoxKeepCallableBondGoing.Name = "GroupBoxKeepCallableBondGoing"
        Me.GroupBoxKeepCallableBondGoing.Size = New System.Drawing.Size(332, 37)
        Me.GroupBoxKeepCallableBondGoing.TabIndex = 76
        Me.GroupBoxKeepCallableBondGoing.TabStop = False
        Me.GroupBoxKeepCallableBondGoing.Text = "Bond software - keep a callable bond going"
        Me.GroupBoxKeepCallableBondGoing.Visible = False
        '
        'CBKeepaCallableBondGoing
        '
        Me.CBKeepaCallableBondGoing.AutoSize = True
        Me.CBKeepaCallableBondGoing.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBKeepaCallableBondGoing.Location = New System.Drawing.Point(24, 16)
        Me.CBKeepaCallableBondGoing.Name = "CBKeepaCallableBondGoing"
        Me.CBKeepaCallableBondGoing.Size = New System.Drawing.Size(311, 17)
        Me.CBKeepaCallableBondGoing.TabIndex = 0
        Me.CBKeepaCallableBondGoing.Text = "If checked, keep called bond without Redeemed Date going"
        Me.CBKeepaCallableBondGoing.UseVisualStyleBackColor = True
        Me.CBKeepaCallableBondGoing.Visible = False
        '
        'FormPrintPrefs
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(790, 571)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.GroupBoxKeepCallableBondGoing)
        Me.Controls.Add(Me.GroupBoxBondQuestion)
        Me.Controls.Add(Me.GroupBoxReportView)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.PanelScreens)
        Me.Controls.Add(Me.GBox4)
        Me.Controls.Add(Me.GBox3)
        Me.Controls.Add(Me.RBDarker)
        Me.Controls.Add(Me.RBLighter)
        Me.Controls.Add(Me.GBox1)
        Me.Controls.Add(Me.GBoxFont)
        Me.Controls.Add(Me.GBox2)
        Me.Controls.Add(Me.LBar2)
        Me.Controls.Add(Me.LBar5)
        Me.Controls.Add(Me.LBar6)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "FormPrintPrefs"
        Me.ShowInTaskbar = False
        Me.Tag = ""
        Me.Text = "Editing Printer Preferences"
        Me.GBox1.ResumeLayout(False)
        Me.GBox2.ResumeLayout(False)
        CType(Me.UD2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GBox3.ResumeLayout(False)
        CType(Me.UpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GBox4.ResumeLayout(False)
        CType(Me.UD3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelScreens.ResumeLayout(False)
        Me.GroupBoxReportView.ResumeLayout(False)
        Me.GBoxFont.ResumeLayout(False)
        Me.GroupBoxBondQuestion.ResumeLayout(False)
        Me.GroupBoxBondQuestion.PerformLayout()
        Me.GroupBoxKeepCallableBondGoing.ResumeLayout(False)
        Me.GroupBoxKeepCallableBondGoing.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RBLighter As System.Windows.Forms.RadioButton
    Friend WithEvents RBDarker As System.Windows.Forms.RadioButton
    Friend WithEvents GBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents UpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblFontSize1 As System.Windows.Forms.Label
    Friend WithEvents lblFontSize2 As System.Windows.Forms.Label
    Friend WithEvents lblFontSize3 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents UD2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents UD3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CBLandscape As System.Windows.Forms.CheckBox
    Friend WithEvents CBUseDefault As System.Windows.Forms.CheckBox
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LBar5 As System.Windows.Forms.Label
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxReportView As System.Windows.Forms.GroupBox
    Friend WithEvents CBReportView As System.Windows.Forms.CheckBox
    Friend WithEvents GBoxFont As System.Windows.Forms.GroupBox
    Friend WithEvents CBFont As System.Windows.Forms.ComboBox
    Friend WithEvents CBFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents LblFontDisplay As System.Windows.Forms.Label
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
End Class
