Option Strict Off
Option Explicit On

' Designer part of FormVALREREL74: the controls its code and its InitializeComponent use, and the form's
' own fields.
Partial Public Class FormVALREREL74

    ''' <summary>
    ''' ContextMenu1 is attached to RTB1 and to the form itself, so right-clicking either one opens
    ''' the same menu.
    ''' </summary>
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' Unlike DP1, DP2 gets no Value here. It keeps the control's default, limited to years 1900
    ''' through 2199, and Tab skips it.
    ''' </summary>
    Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents LabelClick As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' PanelScreens holds eight key labels in a 40-pixel strip at y 468, beyond the 457-pixel
    ''' client height set for the form.
    ''' </summary>
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    ''' <summary>
    ''' RB2, the "12 monthly" choice, starts hidden. RB4 ("2 semi-annual") is the one checked at
    ''' start.
    ''' </summary>
    Friend WithEvents RB2 As System.Windows.Forms.RadioButton
    Friend WithEvents RB3 As System.Windows.Forms.RadioButton
    Friend WithEvents RB4 As System.Windows.Forms.RadioButton
    Friend WithEvents RB5 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Starts hidden, with a 15-character limit like TBoxOverride.
    ''' </summary>
    Friend WithEvents TboxEIRC As System.Windows.Forms.TextBox
    Friend WithEvents TboxIncome As System.Windows.Forms.TextBox
    Friend WithEvents TBoxOverride As System.Windows.Forms.TextBox
    Friend WithEvents TboxPayment As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The principal box starts as the text "100,000.00", commas included.
    ''' </summary>
    Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
    Friend WithEvents TboxRate As System.Windows.Forms.TextBox
    ''' <summary>
    ''' TboxTerm and TboxIncome are preset with date text, not amounts.
    ''' </summary>
    Friend WithEvents TboxTerm As System.Windows.Forms.TextBox

    ''' <summary>
    ''' InitializeComponent sets none of these fields, so each starts at its type default (False, 0
    ''' or Nothing). The sRTBLinks array stays Nothing until it is sized.
    ''' </summary>
    Dim bColumnFisAcquisitionCosts As Boolean
    Dim bColumnFisIssueCosts As Boolean
    Dim bField36GainOnSaleIsActive As Boolean
    Dim bField47CashBasisBondWasSoldinaPriorYear As Boolean
    Dim bOKtoImportColumnHeaders As Boolean
    Dim bOurExcelFileExists As Boolean
    Dim bUseYield As Boolean
    Dim dadjustedprincipal As Double
    Dim ddaysinyear As Double
    Dim ddeferral As Double
    Dim dEIR As Double
    Dim dEIRoverride As Double
    Dim dexpense As Double
    Dim dGroupRecognitionDiscounts As Double
    Dim dGroupRecognitionPremiums As Double
    Dim dincome As Double
    Dim dMyCouponInterest As Double
    Dim dnoterate As Double
    Dim dpayment As Double
    Dim dpaymentsperyear As Double
    Dim dprincipal As Double
    Dim dterm As Double
    Dim iAmImportErrorCount As Integer
    Dim ibShortCountOkayToImport As Integer
    Dim iExcludedRecordsCount As Integer
    Dim iField36GainOnSaleIsActive As Integer
    Dim ifield45Column As Integer
    Dim ifield46Column As Integer
    Dim iField47CashBasisBondWasSoldinaPriorYear As Integer
    Dim ifield47Column As Integer
    Dim iKeepMyFormHeight As Integer
    Dim sExcelFileName As String
    Dim sExpense As String
    Dim sIncome As String
    Dim sRTB2 As String
    Dim sRTBLinks() As String
    Dim sSingleWorksheetName As String
    Dim sWorksheetName As String
    Dim sWorksheetRow As String


    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.RTB1 = New System.Windows.Forms.RichTextBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader14 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader15 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader16 = New System.Windows.Forms.ColumnHeader
        Me.PanelScreens = New System.Windows.Forms.Panel
        Me.LabelF11 = New System.Windows.Forms.Label
        Me.LabelF9 = New System.Windows.Forms.Label
        Me.LabelF8 = New System.Windows.Forms.Label
        Me.LabelF7 = New System.Windows.Forms.Label
        Me.LabelF4 = New System.Windows.Forms.Label
        Me.LabelF1 = New System.Windows.Forms.Label
        Me.LabelF3 = New System.Windows.Forms.Label
        Me.LabelF6 = New System.Windows.Forms.Label
        Me.LBar2 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.LabelF5 = New System.Windows.Forms.Label
        Me.LabelF2 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBoxDisplayPremium = New System.Windows.Forms.GroupBox
        Me.RBPremiumIsMinus = New System.Windows.Forms.RadioButton
        Me.RBPremiumIsPlus = New System.Windows.Forms.RadioButton
        Me.CBFontSize = New System.Windows.Forms.ComboBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.TboxPrincipal = New System.Windows.Forms.TextBox
        Me.TboxRate = New System.Windows.Forms.TextBox
        Me.TboxPayment = New System.Windows.Forms.TextBox
        Me.TboxTerm = New System.Windows.Forms.TextBox
        Me.TboxIncome = New System.Windows.Forms.TextBox
        Me.LabelClick = New System.Windows.Forms.Label
        Me.TboxEIRC = New System.Windows.Forms.TextBox
        Me.RB4 = New System.Windows.Forms.RadioButton
        Me.RB5 = New System.Windows.Forms.RadioButton
        Me.RB3 = New System.Windows.Forms.RadioButton
        Me.RB2 = New System.Windows.Forms.RadioButton
        Me.RB1 = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.TBoxOverride = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RB6 = New System.Windows.Forms.RadioButton
        Me.DP1 = New System.Windows.Forms.DateTimePicker
        Me.DP2 = New System.Windows.Forms.DateTimePicker
        Me.RTB2 = New System.Windows.Forms.RichTextBox
        Me.ContextMenu2 = New System.Windows.Forms.ContextMenu
        Me.LabelCopyRow = New System.Windows.Forms.Label
        Me.TboxCopyRow = New System.Windows.Forms.TextBox
        Me.LabelMonthsToCalculate = New System.Windows.Forms.Label
        Me.LabelMaturedRecords = New System.Windows.Forms.Label
        Me.CBQuickCalcs = New System.Windows.Forms.ComboBox
        Me.GroupBoxBeginDate = New System.Windows.Forms.GroupBox
        Me.RB9 = New System.Windows.Forms.RadioButton
        Me.RB8 = New System.Windows.Forms.RadioButton
        Me.PanelProgressBarContainer.SuspendLayout()
        Me.qBoxGraph.SuspendLayout()
        Me.PanelScreens.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBoxDisplayPremium.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBoxBeginDate.SuspendLayout()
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
        Me.RTB1.Location = New System.Drawing.Point(480, 70)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(304, 224)
        Me.RTB1.TabIndex = 96
        Me.RTB1.TabStop = False
        Me.RTB1.Text = "RTB1"
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {New System.Windows.Forms.ColumnHeader With {.Text = "ID", .Width = 90}, New System.Windows.Forms.ColumnHeader With {.Text = "Prem/Disc", .Width = 105, .TextAlign = System.Windows.Forms.HorizontalAlignment.Right}, New System.Windows.Forms.ColumnHeader With {.Text = "ThisPeriod", .Width = 90, .TextAlign = System.Windows.Forms.HorizontalAlignment.Right}, New System.Windows.Forms.ColumnHeader With {.Text = "Accumulated", .Width = 105, .TextAlign = System.Windows.Forms.HorizontalAlignment.Right}, New System.Windows.Forms.ColumnHeader With {.Text = "P/D Balance", .Width = 120, .TextAlign = System.Windows.Forms.HorizontalAlignment.Right}, New System.Windows.Forms.ColumnHeader With {.Text = "Par", .Width = 90, .TextAlign = System.Windows.Forms.HorizontalAlignment.Right}, New System.Windows.Forms.ColumnHeader With {.Text = "BookValue", .Width = 90, .TextAlign = System.Windows.Forms.HorizontalAlignment.Right}, New System.Windows.Forms.ColumnHeader With {.Text = "Begin", .Width = 100, .TextAlign = System.Windows.Forms.HorizontalAlignment.Right}, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12, New System.Windows.Forms.ColumnHeader With {.Text = "", .Width = 80}, Me.ColumnHeader13, Me.ColumnHeader14, Me.ColumnHeader15, Me.ColumnHeader16})
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.Color.Black
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(0, 0)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(780, 88)
        Me.ListView1.TabIndex = 97
        Me.ListView1.TabStop = False
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader0
        '
        '
        'ColumnHeader2
        '
        '
        'ColumnHeader3
        '
        '
        'ColumnHeader4
        '
        '
        'ColumnHeader5
        '
        '
        'ColumnHeader6
        '
        '
        'ColumnHeader7
        '
        '
        'ColumnHeader8
        '
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Mature"
        Me.ColumnHeader9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader9.Width = 100
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Coupon"
        Me.ColumnHeader10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader10.Width = 80
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "PD"
        Me.ColumnHeader11.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader11.Width = 30
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = ""
        Me.ColumnHeader12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ColumnHeader1
        '
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = ""
        Me.ColumnHeader13.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = ""
        Me.ColumnHeader14.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = ""
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.Add(Me.LabelF11)
        Me.PanelScreens.Controls.Add(Me.LabelF9)
        Me.PanelScreens.Controls.Add(Me.LabelF8)
        Me.PanelScreens.Controls.Add(Me.LabelF7)
        Me.PanelScreens.Controls.Add(Me.LabelF4)
        Me.PanelScreens.Controls.Add(Me.LabelF1)
        Me.PanelScreens.Controls.Add(Me.LabelF3)
        Me.PanelScreens.Controls.Add(Me.LabelF6)
        Me.PanelScreens.Location = New System.Drawing.Point(0, 468)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(800, 40)
        Me.PanelScreens.TabIndex = 104
        '
        'LabelF11
        '
        Me.LabelF11.BackColor = System.Drawing.Color.Transparent
        Me.LabelF11.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF11.ForeColor = System.Drawing.Color.Black
        Me.LabelF11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF11.Location = New System.Drawing.Point(406, 10)
        Me.LabelF11.Name = "LabelF11"
        Me.LabelF11.Size = New System.Drawing.Size(88, 18)
        Me.LabelF11.TabIndex = 141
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
        Me.LabelF9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF9.Location = New System.Drawing.Point(592, 10)
        Me.LabelF9.Name = "LabelF9"
        Me.LabelF9.Size = New System.Drawing.Size(96, 18)
        Me.LabelF9.TabIndex = 140
        Me.LabelF9.Text = "      Methods  F9"
        Me.LabelF9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF9.Visible = False
        '
        'LabelF8
        '
        Me.LabelF8.BackColor = System.Drawing.Color.Transparent
        Me.LabelF8.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF8.ForeColor = System.Drawing.Color.Black
        Me.LabelF8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF8.Location = New System.Drawing.Point(500, 10)
        Me.LabelF8.Name = "LabelF8"
        Me.LabelF8.Size = New System.Drawing.Size(88, 18)
        Me.LabelF8.TabIndex = 138
        Me.LabelF8.Text = "       Reports  F8"
        Me.LabelF8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF8.Visible = False
        '
        'LabelF7
        '
        Me.LabelF7.BackColor = System.Drawing.Color.Transparent
        Me.LabelF7.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF7.ForeColor = System.Drawing.Color.Black
        Me.LabelF7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF7.Location = New System.Drawing.Point(116, 10)
        Me.LabelF7.Name = "LabelF7"
        Me.LabelF7.Size = New System.Drawing.Size(104, 18)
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
        Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF4.Location = New System.Drawing.Point(692, 10)
        Me.LabelF4.Name = "LabelF4"
        Me.LabelF4.Size = New System.Drawing.Size(96, 18)
        Me.LabelF4.TabIndex = 89
        Me.LabelF4.Text = "       Finished  F4"
        Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF1
        '
        Me.LabelF1.BackColor = System.Drawing.Color.Transparent
        Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF1.ForeColor = System.Drawing.Color.Black
        Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Location = New System.Drawing.Point(2, 10)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(110, 18)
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
        Me.LabelF3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF3.Location = New System.Drawing.Point(308, 10)
        Me.LabelF3.Name = "LabelF3"
        Me.LabelF3.Size = New System.Drawing.Size(96, 18)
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
        Me.LabelF6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF6.Location = New System.Drawing.Point(224, 10)
        Me.LabelF6.Name = "LabelF6"
        Me.LabelF6.Size = New System.Drawing.Size(80, 18)
        Me.LabelF6.TabIndex = 91
        Me.LabelF6.Text = "       Paste  F6"
        Me.LabelF6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBAR8
        '
        '
        'LBar4
        '
        '
        'LBar6
        '
        '
        'LBar3
        '
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(164, 240)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 43)
        Me.LBar2.TabIndex = 55
        Me.LBar2.Visible = False
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Location = New System.Drawing.Point(144, 232)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(3, 43)
        Me.Label7.TabIndex = 134
        Me.Label7.Visible = False
        '
        'LabelF5
        '
        Me.LabelF5.BackColor = System.Drawing.Color.Transparent
        Me.LabelF5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF5.ForeColor = System.Drawing.Color.Black
        Me.LabelF5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF5.Location = New System.Drawing.Point(572, 444)
        Me.LabelF5.Name = "LabelF5"
        Me.LabelF5.Size = New System.Drawing.Size(84, 16)
        Me.LabelF5.TabIndex = 90
        Me.LabelF5.Text = "       Sample  F5"
        Me.LabelF5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF5.Visible = False
        '
        'LabelF2
        '
        Me.LabelF2.BackColor = System.Drawing.Color.Transparent
        Me.LabelF2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF2.ForeColor = System.Drawing.Color.Black
        Me.LabelF2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF2.Location = New System.Drawing.Point(680, 448)
        Me.LabelF2.Name = "LabelF2"
        Me.LabelF2.Size = New System.Drawing.Size(104, 16)
        Me.LabelF2.TabIndex = 56
        Me.LabelF2.Text = "       Full View  F2"
        Me.LabelF2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF2.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ListView1)
        Me.Panel1.Location = New System.Drawing.Point(5, 336)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(780, 102)
        Me.Panel1.TabIndex = 106
        '
        'GroupBoxDisplayPremium
        '
        Me.GroupBoxDisplayPremium.Controls.Add(Me.RBPremiumIsMinus)
        Me.GroupBoxDisplayPremium.Controls.Add(Me.RBPremiumIsPlus)
        Me.GroupBoxDisplayPremium.Location = New System.Drawing.Point(192, 296)
        Me.GroupBoxDisplayPremium.Name = "GroupBoxDisplayPremium"
        Me.GroupBoxDisplayPremium.Size = New System.Drawing.Size(178, 36)
        Me.GroupBoxDisplayPremium.TabIndex = 145
        Me.GroupBoxDisplayPremium.TabStop = False
        Me.GroupBoxDisplayPremium.Text = " Recognition totals are Net"
        Me.ToolTip1.SetToolTip(Me.GroupBoxDisplayPremium, "If True, Group and portfolio recognition totals will be Discounts minus Premiums." & "  View documentation, above right, for more information.")
        '
        'RBPremiumIsMinus
        '
        Me.RBPremiumIsMinus.Checked = True
        Me.RBPremiumIsMinus.Location = New System.Drawing.Point(75, 15)
        Me.RBPremiumIsMinus.Name = "RBPremiumIsMinus"
        Me.RBPremiumIsMinus.Size = New System.Drawing.Size(69, 18)
        Me.RBPremiumIsMinus.TabIndex = 1
        Me.RBPremiumIsMinus.TabStop = True
        Me.RBPremiumIsMinus.Text = "True"
        '
        'RBPremiumIsPlus
        '
        Me.RBPremiumIsPlus.Location = New System.Drawing.Point(10, 15)
        Me.RBPremiumIsPlus.Name = "RBPremiumIsPlus"
        Me.RBPremiumIsPlus.Size = New System.Drawing.Size(54, 18)
        Me.RBPremiumIsPlus.TabIndex = 0
        Me.RBPremiumIsPlus.Text = "False"
        '
        'CBFontSize
        '
        Me.CBFontSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBFontSize.Location = New System.Drawing.Point(584, 46)
        Me.CBFontSize.MaxDropDownItems = 50
        Me.CBFontSize.Name = "CBFontSize"
        Me.CBFontSize.Size = New System.Drawing.Size(44, 21)
        Me.CBFontSize.TabIndex = 138
        Me.CBFontSize.Text = "1"
        Me.CBFontSize.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'LabelInput
        '
        '
        'LabelCalculated
        '
        '
        'LabelPrincipal
        '
        '
        'LabelRate
        '
        '
        'LabelExpense
        '
        '
        'LabelIncome
        '
        '
        'LabelPayment
        '
        '
        'LabelTerm
        '
        '
        'TboxPrincipal
        '
        Me.TboxPrincipal.Location = New System.Drawing.Point(316, 244)
        Me.TboxPrincipal.MaxLength = 15
        Me.TboxPrincipal.Name = "TboxPrincipal"
        Me.TboxPrincipal.Size = New System.Drawing.Size(86, 20)
        Me.TboxPrincipal.TabIndex = 0
        Me.TboxPrincipal.Text = "100,000.00"
        '
        'TboxRate
        '
        Me.TboxRate.Location = New System.Drawing.Point(124, 176)
        Me.TboxRate.MaxLength = 8
        Me.TboxRate.Name = "TboxRate"
        Me.TboxRate.Size = New System.Drawing.Size(86, 20)
        Me.TboxRate.TabIndex = 1
        Me.TboxRate.Text = "6.125"
        '
        'TboxPayment
        '
        Me.TboxPayment.Location = New System.Drawing.Point(118, 104)
        Me.TboxPayment.MaxLength = 13
        Me.TboxPayment.Name = "TboxPayment"
        Me.TboxPayment.Size = New System.Drawing.Size(86, 20)
        Me.TboxPayment.TabIndex = 2
        Me.TboxPayment.Text = "98.62"
        '
        'TboxTerm
        '
        Me.TboxTerm.Location = New System.Drawing.Point(118, 128)
        Me.TboxTerm.MaxLength = 15
        Me.TboxTerm.Name = "TboxTerm"
        Me.TboxTerm.Size = New System.Drawing.Size(86, 20)
        Me.TboxTerm.TabIndex = 3
        Me.TboxTerm.Text = "1/1/2008"
        '
        'TboxIncome
        '
        Me.TboxIncome.Location = New System.Drawing.Point(118, 152)
        Me.TboxIncome.MaxLength = 15
        Me.TboxIncome.Name = "TboxIncome"
        Me.TboxIncome.Size = New System.Drawing.Size(86, 20)
        Me.TboxIncome.TabIndex = 4
        Me.TboxIncome.Text = "12/31/2008"
        '
        'TboxExpense
        '
        '
        'TboxPrincipalC
        '
        '
        'LabelClick
        '
        Me.LabelClick.Location = New System.Drawing.Point(116, 46)
        Me.LabelClick.Name = "LabelClick"
        Me.LabelClick.Size = New System.Drawing.Size(164, 18)
        Me.LabelClick.TabIndex = 122
        Me.LabelClick.Text = "Calculate Month (dd is ignored)"
        Me.LabelClick.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtnPrincipal
        '
        '
        'BtnRate
        '
        '
        'BtnPayment
        '
        '
        'BtnTerm
        '
        '
        'TboxRateC
        '
        '
        'TboxPaymentC
        '
        '
        'TboxTermC
        '
        '
        'BtnEIR
        '
        '
        'TboxEIRC
        '
        Me.TboxEIRC.Location = New System.Drawing.Point(356, 200)
        Me.TboxEIRC.MaxLength = 15
        Me.TboxEIRC.Name = "TboxEIRC"
        Me.TboxEIRC.Size = New System.Drawing.Size(86, 20)
        Me.TboxEIRC.TabIndex = 5
        Me.TboxEIRC.Visible = False
        '
        'BtnDisplay
        '
        '
        'GroupBox1
        '
        '
        'RB4
        '
        Me.RB4.Checked = True
        Me.RB4.Location = New System.Drawing.Point(8, 44)
        Me.RB4.Name = "RB4"
        Me.RB4.Size = New System.Drawing.Size(94, 18)
        Me.RB4.TabIndex = 3
        Me.RB4.TabStop = True
        Me.RB4.Text = "2 semi-annual"
        '
        'RB5
        '
        Me.RB5.Location = New System.Drawing.Point(8, 16)
        Me.RB5.Name = "RB5"
        Me.RB5.Size = New System.Drawing.Size(76, 18)
        Me.RB5.TabIndex = 4
        Me.RB5.Text = "1 annual"
        '
        'RB3
        '
        Me.RB3.Location = New System.Drawing.Point(8, 70)
        Me.RB3.Name = "RB3"
        Me.RB3.Size = New System.Drawing.Size(78, 18)
        Me.RB3.TabIndex = 2
        Me.RB3.Text = "4 quarterly"
        '
        'RB2
        '
        Me.RB2.Location = New System.Drawing.Point(464, 444)
        Me.RB2.Name = "RB2"
        Me.RB2.Size = New System.Drawing.Size(56, 18)
        Me.RB2.TabIndex = 1
        Me.RB2.Text = "12 monthly"
        Me.RB2.Visible = False
        '
        'RB1
        '
        Me.RB1.Checked = True
        Me.RB1.Location = New System.Drawing.Point(10, 14)
        Me.RB1.Name = "RB1"
        Me.RB1.Size = New System.Drawing.Size(82, 18)
        Me.RB1.TabIndex = 0
        Me.RB1.TabStop = True
        Me.RB1.Text = "Income"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(372, 314)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(226, 18)
        Me.Label1.TabIndex = 123
        Me.Label1.Tag = "SKIP"
        Me.Label1.Text = "Double click a row to view a lifetime schedule"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        '
        'TBoxOverride
        '
        Me.TBoxOverride.Location = New System.Drawing.Point(332, 268)
        Me.TBoxOverride.MaxLength = 15
        Me.TBoxOverride.Name = "TBoxOverride"
        Me.TBoxOverride.Size = New System.Drawing.Size(86, 20)
        Me.TBoxOverride.TabIndex = 6
        Me.TBoxOverride.Visible = False
        '
        'Label3
        '
        '
        'Label4
        '
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RB6)
        Me.GroupBox2.Controls.Add(Me.RB1)
        Me.GroupBox2.Location = New System.Drawing.Point(604, 296)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(188, 36)
        Me.GroupBox2.TabIndex = 128
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Discounts are"
        Me.GroupBox2.Visible = False
        '
        'RB6
        '
        Me.RB6.Location = New System.Drawing.Point(100, 14)
        Me.RB6.Name = "RB6"
        Me.RB6.Size = New System.Drawing.Size(78, 18)
        Me.RB6.TabIndex = 1
        Me.RB6.Text = "Expense"
        '
        'RB7
        '
        '
        'Label5
        '
        '
        'Label6
        '
        '
        'DP1
        '
        Me.DP1.Location = New System.Drawing.Point(288, 46)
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
        '
        'RTB2
        '
        Me.RTB2.BackColor = System.Drawing.Color.White
        Me.RTB2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTB2.ContextMenu = Me.ContextMenu2
        Me.RTB2.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB2.ForeColor = System.Drawing.Color.Black
        Me.RTB2.Location = New System.Drawing.Point(5, 70)
        Me.RTB2.Name = "RTB2"
        Me.RTB2.ReadOnly = True
        Me.RTB2.Size = New System.Drawing.Size(472, 24)
        Me.RTB2.TabIndex = 133
        Me.RTB2.TabStop = False
        Me.RTB2.Text = "RB2 is a Paste error listing and covers this whole quadrant"
        '
        'LabelCopyRow
        '
        Me.LabelCopyRow.Location = New System.Drawing.Point(-12, 46)
        Me.LabelCopyRow.Name = "LabelCopyRow"
        Me.LabelCopyRow.Size = New System.Drawing.Size(96, 18)
        Me.LabelCopyRow.TabIndex = 136
        Me.LabelCopyRow.Text = "Copied from row"
        Me.LabelCopyRow.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TboxCopyRow
        '
        Me.TboxCopyRow.Location = New System.Drawing.Point(84, 46)
        Me.TboxCopyRow.MaxLength = 15
        Me.TboxCopyRow.Name = "TboxCopyRow"
        Me.TboxCopyRow.Size = New System.Drawing.Size(28, 20)
        Me.TboxCopyRow.TabIndex = 137
        Me.TboxCopyRow.Text = "1"
        '
        'LabelMonthsToCalculate
        '
        Me.LabelMonthsToCalculate.Location = New System.Drawing.Point(480, 46)
        Me.LabelMonthsToCalculate.Name = "LabelMonthsToCalculate"
        Me.LabelMonthsToCalculate.Size = New System.Drawing.Size(104, 18)
        Me.LabelMonthsToCalculate.TabIndex = 140
        Me.LabelMonthsToCalculate.Text = "Months to Calculate"
        Me.LabelMonthsToCalculate.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.LabelMonthsToCalculate.Visible = False
        '
        'LabelMaturedRecords
        '
        Me.LabelMaturedRecords.Location = New System.Drawing.Point(372, 296)
        Me.LabelMaturedRecords.Name = "LabelMaturedRecords"
        Me.LabelMaturedRecords.Size = New System.Drawing.Size(132, 18)
        Me.LabelMaturedRecords.TabIndex = 142
        Me.LabelMaturedRecords.Text = "Matured records"
        Me.LabelMaturedRecords.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CBQuickCalcs
        '
        Me.CBQuickCalcs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBQuickCalcs.Location = New System.Drawing.Point(676, 46)
        Me.CBQuickCalcs.MaxDropDownItems = 50
        Me.CBQuickCalcs.Name = "CBQuickCalcs"
        Me.CBQuickCalcs.Size = New System.Drawing.Size(108, 21)
        Me.CBQuickCalcs.TabIndex = 143
        Me.CBQuickCalcs.Text = "Quick Dates"
        Me.CBQuickCalcs.Visible = False
        '
        'GroupBoxBeginDate
        '
        Me.GroupBoxBeginDate.Controls.Add(Me.RB9)
        Me.GroupBoxBeginDate.Controls.Add(Me.RB8)
        Me.GroupBoxBeginDate.Location = New System.Drawing.Point(8, 296)
        Me.GroupBoxBeginDate.Name = "GroupBoxBeginDate"
        Me.GroupBoxBeginDate.Size = New System.Drawing.Size(184, 36)
        Me.GroupBoxBeginDate.TabIndex = 144
        Me.GroupBoxBeginDate.TabStop = False
        Me.GroupBoxBeginDate.Text = " Future Begin Dates"
        '
        'RB9
        '
        Me.RB9.Location = New System.Drawing.Point(98, 15)
        Me.RB9.Name = "RB9"
        Me.RB9.Size = New System.Drawing.Size(81, 18)
        Me.RB9.TabIndex = 1
        Me.RB9.Text = "Exclude"
        '
        'RB8
        '
        Me.RB8.Checked = True
        Me.RB8.Location = New System.Drawing.Point(10, 15)
        Me.RB8.Name = "RB8"
        Me.RB8.Size = New System.Drawing.Size(84, 18)
        Me.RB8.TabIndex = 0
        Me.RB8.TabStop = True
        Me.RB8.Text = "Include"
        '
        'FormVALREREL74
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(784, 457)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.GroupBoxDisplayPremium)
        Me.Controls.Add(Me.GroupBoxBeginDate)
        Me.Controls.Add(Me.CBQuickCalcs)
        Me.Controls.Add(Me.LabelMaturedRecords)
        Me.Controls.Add(Me.LabelMonthsToCalculate)
        Me.Controls.Add(Me.CBFontSize)
        Me.Controls.Add(Me.TboxCopyRow)
        Me.Controls.Add(Me.LabelCopyRow)
        Me.Controls.Add(Me.RTB2)
        Me.Controls.Add(Me.DP2)
        Me.Controls.Add(Me.DP1)
        Me.Controls.Add(Me.TBoxOverride)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TboxEIRC)
        Me.Controls.Add(Me.LabelClick)
        Me.Controls.Add(Me.TboxIncome)
        Me.Controls.Add(Me.TboxTerm)
        Me.Controls.Add(Me.TboxPayment)
        Me.Controls.Add(Me.TboxRate)
        Me.Controls.Add(Me.TboxPrincipal)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PanelScreens)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.RB2)
        Me.Controls.Add(Me.LabelF2)
        Me.Controls.Add(Me.LabelF5)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.LBar2)
        Me.Name = "FormVALREREL74"
        Me.Tag = "S04"
        Me.Controls.SetChildIndex(Me.LBar2, 0)
        Me.Controls.SetChildIndex(Me.Label7, 0)
        Me.Controls.SetChildIndex(Me.LabelF5, 0)
        Me.Controls.SetChildIndex(Me.LabelF2, 0)
        Me.Controls.SetChildIndex(Me.RB2, 0)
        Me.Controls.SetChildIndex(Me.GroupBox2, 0)
        Me.Controls.SetChildIndex(Me.RTB1, 0)
        Me.Controls.SetChildIndex(Me.PanelScreens, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.TboxPrincipal, 0)
        Me.Controls.SetChildIndex(Me.TboxRate, 0)
        Me.Controls.SetChildIndex(Me.TboxPayment, 0)
        Me.Controls.SetChildIndex(Me.TboxTerm, 0)
        Me.Controls.SetChildIndex(Me.TboxIncome, 0)
        Me.Controls.SetChildIndex(Me.LabelClick, 0)
        Me.Controls.SetChildIndex(Me.TboxEIRC, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.TBoxOverride, 0)
        Me.Controls.SetChildIndex(Me.DP1, 0)
        Me.Controls.SetChildIndex(Me.DP2, 0)
        Me.Controls.SetChildIndex(Me.RTB2, 0)
        Me.Controls.SetChildIndex(Me.LabelCopyRow, 0)
        Me.Controls.SetChildIndex(Me.TboxCopyRow, 0)
        Me.Controls.SetChildIndex(Me.CBFontSize, 0)
        Me.Controls.SetChildIndex(Me.LabelMonthsToCalculate, 0)
        Me.Controls.SetChildIndex(Me.LabelMaturedRecords, 0)
        Me.Controls.SetChildIndex(Me.CBQuickCalcs, 0)
        Me.Controls.SetChildIndex(Me.GroupBoxBeginDate, 0)
        Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
        Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
        Me.Controls.SetChildIndex(Me.GroupBoxDisplayPremium, 0)
        Me.PanelProgressBarContainer.ResumeLayout(False)
        Me.qBoxGraph.ResumeLayout(False)
        Me.PanelScreens.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBoxDisplayPremium.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBoxBeginDate.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
