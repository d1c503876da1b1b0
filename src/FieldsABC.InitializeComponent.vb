Imports System
Imports VB = Microsoft.VisualBasic

Partial Public Class FieldsABC : Inherits MasterForm
#Region " Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FieldsABC))
        Me.PanelBasicInfo = New System.Windows.Forms.Panel
        Me.LblDateCaution = New System.Windows.Forms.Label
        Me.lblAcquired2 = New System.Windows.Forms.Label
        Me.tboxAcquired = New System.Windows.Forms.TextBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.lblAcquired = New System.Windows.Forms.Label
        Me.LblAcquireAmount = New System.Windows.Forms.Label
        Me.tboxAmount = New System.Windows.Forms.TextBox
        Me.lblSalvage = New System.Windows.Forms.Label
        Me.tboxSalvage = New System.Windows.Forms.TextBox
        Me.LBar1 = New System.Windows.Forms.Label
        Me.lblNavigate = New System.Windows.Forms.Label
        Me.lblAdditDesc = New System.Windows.Forms.Label
        Me.lblBasicInfo = New System.Windows.Forms.Label
        Me.lblDesc = New System.Windows.Forms.Label
        Me.tboxAdditDesc = New System.Windows.Forms.TextBox
        Me.tboxDesc = New System.Windows.Forms.TextBox
        Me.LblF8Message = New System.Windows.Forms.Label
        Me.PanelGroup = New System.Windows.Forms.Panel
        Me.tboxType = New System.Windows.Forms.TextBox
        Me.LabelGroup = New System.Windows.Forms.Label
        Me.lblLocation2 = New System.Windows.Forms.Label
        Me.lblVendor2 = New System.Windows.Forms.Label
        Me.lblLink2 = New System.Windows.Forms.Label
        Me.lblType2 = New System.Windows.Forms.Label
        Me.tboxVendor = New System.Windows.Forms.TextBox
        Me.lblVendor = New System.Windows.Forms.Label
        Me.tboxLocation = New System.Windows.Forms.TextBox
        Me.tboxTag = New System.Windows.Forms.TextBox
        Me.tboxLink = New System.Windows.Forms.TextBox
        Me.lblLocation = New System.Windows.Forms.Label
        Me.lblTag = New System.Windows.Forms.Label
        Me.lblType = New System.Windows.Forms.Label
        Me.lblLink = New System.Windows.Forms.Label
        Me.lblReview = New System.Windows.Forms.Label
        Me.tboxReview = New System.Windows.Forms.TextBox
        Me.lblReviewCalculated = New System.Windows.Forms.Label
        Me.PanelCalculated = New System.Windows.Forms.Panel
        Me.LabelCalc2 = New System.Windows.Forms.Label
        Me.tboxMonthsPast = New System.Windows.Forms.TextBox
        Me.tboxMonthsToGo = New System.Windows.Forms.TextBox
        Me.tboxBalance = New System.Windows.Forms.TextBox
        Me.tboxAccumulated = New System.Windows.Forms.TextBox
        Me.tboxThisPeriod = New System.Windows.Forms.TextBox
        Me.tboxMonthsTaken = New System.Windows.Forms.TextBox
        Me.lblMonthsPast = New System.Windows.Forms.Label
        Me.lblMonthsToGo = New System.Windows.Forms.Label
        Me.lblMonthsTaken = New System.Windows.Forms.Label
        Me.lblBalance = New System.Windows.Forms.Label
        Me.lblAccumulated = New System.Windows.Forms.Label
        Me.lblThisPeriod = New System.Windows.Forms.Label
        Me.tboxCalcDate = New System.Windows.Forms.TextBox
        Me.lblCalcDate = New System.Windows.Forms.Label
        Me.LabelCalc = New System.Windows.Forms.Label
        Me.PanelCalcInfo = New System.Windows.Forms.Panel
        Me.lblTakePrior2 = New System.Windows.Forms.Label
        Me.LblMethod = New System.Windows.Forms.Label
        Me.tboxMethod = New System.Windows.Forms.TextBox
        Me.lblTerm = New System.Windows.Forms.Label
        Me.tboxTerm = New System.Windows.Forms.TextBox
        Me.lblTakePrior = New System.Windows.Forms.Label
        Me.tboxTakePrior = New System.Windows.Forms.TextBox
        Me.LblCalcInfo = New System.Windows.Forms.Label
        Me.PanelGL = New System.Windows.Forms.Panel
        Me.tboxGLGroup = New System.Windows.Forms.TextBox
        Me.lblGLGroup2 = New System.Windows.Forms.Label
        Me.lblGLCredit2 = New System.Windows.Forms.Label
        Me.lblGLDebit2 = New System.Windows.Forms.Label
        Me.lblGLDebit = New System.Windows.Forms.Label
        Me.tboxGLDebit = New System.Windows.Forms.TextBox
        Me.lblGLCredit = New System.Windows.Forms.Label
        Me.tboxGLCredit = New System.Windows.Forms.TextBox
        Me.lblGLGroup = New System.Windows.Forms.Label
        Me.PanelAlternates = New System.Windows.Forms.Panel
        Me.lblAltTerm2 = New System.Windows.Forms.Label
        Me.lblAltBegin3 = New System.Windows.Forms.Label
        Me.lblAltAmount2 = New System.Windows.Forms.Label
        Me.lblAltBegin2 = New System.Windows.Forms.Label
        Me.tboxAltTerm = New System.Windows.Forms.TextBox
        Me.tboxAltAmount = New System.Windows.Forms.TextBox
        Me.tboxAltBegin = New System.Windows.Forms.TextBox
        Me.lblAltTerm = New System.Windows.Forms.Label
        Me.lblAltAmount = New System.Windows.Forms.Label
        Me.lblAltBegin = New System.Windows.Forms.Label
        Me.LabelAlt = New System.Windows.Forms.Label
        Me.PanelDisposal = New System.Windows.Forms.Panel
        Me.LblDisposal = New System.Windows.Forms.Label
        Me.tboxDisposedAmount = New System.Windows.Forms.TextBox
        Me.lblDisposedAmount = New System.Windows.Forms.Label
        Me.tboxDisposed = New System.Windows.Forms.TextBox
        Me.lblDisposed = New System.Windows.Forms.Label
        Me.LabelFuture = New System.Windows.Forms.Label
        Me.lblF6 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LV1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.lblNoChanges = New System.Windows.Forms.Label
        Me.DP1 = New System.Windows.Forms.DateTimePicker
        Me.lblDP1 = New System.Windows.Forms.Label
        Me.PanelScreens = New System.Windows.Forms.Panel
        Me.LabelF4 = New System.Windows.Forms.Label
        Me.LabelEsc = New System.Windows.Forms.Label
        Me.LabelF8 = New System.Windows.Forms.Label
        Me.LabelF9 = New System.Windows.Forms.Label
        Me.LabelF6 = New System.Windows.Forms.Label
        Me.LabelF5 = New System.Windows.Forms.Label
        Me.LabelF2 = New System.Windows.Forms.Label
        Me.LabelF1 = New System.Windows.Forms.Label
        Me.LabelF11 = New System.Windows.Forms.Label
        Me.LabelF12 = New System.Windows.Forms.Label
        Me.LabelTips = New System.Windows.Forms.Label
        Me.LabelF3 = New System.Windows.Forms.Label
        Me.LBar6 = New System.Windows.Forms.Label
        Me.LBar5 = New System.Windows.Forms.Label
        Me.LBar4 = New System.Windows.Forms.Label
        Me.LBar3 = New System.Windows.Forms.Label
        Me.LBar2 = New System.Windows.Forms.Label
        Me.RTB1 = New System.Windows.Forms.RichTextBox
        Me.LblCloseLV1 = New System.Windows.Forms.Label
        Me.LabelF7 = New System.Windows.Forms.Label
        Me.LabelDark1 = New System.Windows.Forms.Label
        Me.LabelDark2 = New System.Windows.Forms.Label
        Me.TBoxNotUsed = New System.Windows.Forms.TextBox
        Me.LblCalcedReview = New System.Windows.Forms.Label
        Me.LV2 = New System.Windows.Forms.ListView
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.PanelNotes = New System.Windows.Forms.Panel
        Me.LabelNotesText = New System.Windows.Forms.Label
        Me.LabelNotes = New System.Windows.Forms.Label
        Me.LabelNotesF2image = New System.Windows.Forms.Label
        Me.RTB7 = New System.Windows.Forms.RichTextBox
        Me.RTB6 = New System.Windows.Forms.RichTextBox
        Me.LblRTB7RemainingUnits = New System.Windows.Forms.Label
        Me.PanelProgressBarContainer.SuspendLayout()
        Me.qBoxGraph.SuspendLayout()
        Me.PanelBasicInfo.SuspendLayout()
        Me.PanelGroup.SuspendLayout()
        Me.PanelCalculated.SuspendLayout()
        Me.PanelCalcInfo.SuspendLayout()
        Me.PanelGL.SuspendLayout()
        Me.PanelAlternates.SuspendLayout()
        Me.PanelDisposal.SuspendLayout()
        Me.PanelScreens.SuspendLayout()
        Me.PanelNotes.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelBasicInfo
        '
        Me.PanelBasicInfo.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanelBasicInfo.Controls.Add(Me.LblDateCaution)
        Me.PanelBasicInfo.Controls.Add(Me.lblAcquired2)
        Me.PanelBasicInfo.Controls.Add(Me.tboxAcquired)
        Me.PanelBasicInfo.Controls.Add(Me.lblAcquired)
        Me.PanelBasicInfo.Controls.Add(Me.LblAcquireAmount)
        Me.PanelBasicInfo.Controls.Add(Me.tboxAmount)
        Me.PanelBasicInfo.Controls.Add(Me.lblSalvage)
        Me.PanelBasicInfo.Controls.Add(Me.tboxSalvage)
        Me.PanelBasicInfo.Location = New System.Drawing.Point(0, 132)
        Me.PanelBasicInfo.Name = "PanelBasicInfo"
        Me.PanelBasicInfo.Size = New System.Drawing.Size(308, 100)
        Me.PanelBasicInfo.TabIndex = 3
        '
        'LblDateCaution
        '
        Me.LblDateCaution.BackColor = System.Drawing.SystemColors.Control
        Me.LblDateCaution.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblDateCaution.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDateCaution.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblDateCaution.Image = CType(resources.GetObject("LblDateCaution.Image"), System.Drawing.Image)
        Me.LblDateCaution.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblDateCaution.Location = New System.Drawing.Point(4, 0)
        Me.LblDateCaution.Name = "LblDateCaution"
        Me.LblDateCaution.Size = New System.Drawing.Size(94, 18)
        Me.LblDateCaution.TabIndex = 46
        Me.LblDateCaution.Tag = ""
        Me.LblDateCaution.Text = "Prior month"
        Me.LblDateCaution.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.LblDateCaution.Visible = False
        '
        'lblAcquired2
        '
        Me.lblAcquired2.BackColor = System.Drawing.Color.Transparent
        Me.lblAcquired2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAcquired2.ForeColor = System.Drawing.Color.Black
        Me.lblAcquired2.Location = New System.Drawing.Point(4, 22)
        Me.lblAcquired2.Name = "lblAcquired2"
        Me.lblAcquired2.Size = New System.Drawing.Size(300, 14)
        Me.lblAcquired2.TabIndex = 11
        Me.lblAcquired2.Text = "When the effective life begins, such as acquired or funded date"
        Me.lblAcquired2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tboxAcquired
        '
        Me.tboxAcquired.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxAcquired.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxAcquired.ContextMenu = Me.ContextMenu1
        Me.tboxAcquired.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxAcquired.Location = New System.Drawing.Point(220, 0)
        Me.tboxAcquired.MaxLength = 12
        Me.tboxAcquired.Name = "tboxAcquired"
        Me.tboxAcquired.Size = New System.Drawing.Size(84, 20)
        Me.tboxAcquired.TabIndex = 1
        Me.tboxAcquired.Text = "011504"
        Me.tboxAcquired.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblAcquired
        '
        Me.lblAcquired.BackColor = System.Drawing.Color.Transparent
        Me.lblAcquired.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAcquired.ForeColor = System.Drawing.Color.Black
        Me.lblAcquired.Location = New System.Drawing.Point(106, 2)
        Me.lblAcquired.Name = "lblAcquired"
        Me.lblAcquired.Size = New System.Drawing.Size(108, 18)
        Me.lblAcquired.TabIndex = 5
        Me.lblAcquired.Text = "Begin Date"
        Me.lblAcquired.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblAcquireAmount
        '
        Me.LblAcquireAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAcquireAmount.Location = New System.Drawing.Point(104, 48)
        Me.LblAcquireAmount.Name = "LblAcquireAmount"
        Me.LblAcquireAmount.Size = New System.Drawing.Size(92, 18)
        Me.LblAcquireAmount.TabIndex = 7
        Me.LblAcquireAmount.Text = "Amount"
        Me.LblAcquireAmount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tboxAmount
        '
        Me.tboxAmount.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxAmount.ContextMenu = Me.ContextMenu1
        Me.tboxAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxAmount.Location = New System.Drawing.Point(200, 44)
        Me.tboxAmount.MaxLength = 14
        Me.tboxAmount.Name = "tboxAmount"
        Me.tboxAmount.Size = New System.Drawing.Size(104, 20)
        Me.tboxAmount.TabIndex = 2
        Me.tboxAmount.Text = "1,200.00"
        Me.tboxAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSalvage
        '
        Me.lblSalvage.Location = New System.Drawing.Point(80, 74)
        Me.lblSalvage.Name = "lblSalvage"
        Me.lblSalvage.Size = New System.Drawing.Size(116, 18)
        Me.lblSalvage.TabIndex = 9
        Me.lblSalvage.Text = "Salvage Value"
        Me.lblSalvage.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tboxSalvage
        '
        Me.tboxSalvage.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxSalvage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxSalvage.ContextMenu = Me.ContextMenu1
        Me.tboxSalvage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxSalvage.Location = New System.Drawing.Point(200, 70)
        Me.tboxSalvage.MaxLength = 14
        Me.tboxSalvage.Name = "tboxSalvage"
        Me.tboxSalvage.Size = New System.Drawing.Size(104, 20)
        Me.tboxSalvage.TabIndex = 3
        Me.tboxSalvage.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LBar1
        '
        Me.LBar1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar1.Location = New System.Drawing.Point(778, 440)
        Me.LBar1.Name = "LBar1"
        Me.LBar1.Size = New System.Drawing.Size(2, 26)
        Me.LBar1.TabIndex = 76
        Me.LBar1.Visible = False
        '
        'lblNavigate
        '
        Me.lblNavigate.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblNavigate.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNavigate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNavigate.Location = New System.Drawing.Point(176, 84)
        Me.lblNavigate.Name = "lblNavigate"
        Me.lblNavigate.Size = New System.Drawing.Size(348, 16)
        Me.lblNavigate.TabIndex = 21
        Me.lblNavigate.Tag = ""
        Me.lblNavigate.Text = "Navigate with Tab, Enter, UpArrow, DownArrow"
        '
        'lblAdditDesc
        '
        Me.lblAdditDesc.Location = New System.Drawing.Point(1, 84)
        Me.lblAdditDesc.Name = "lblAdditDesc"
        Me.lblAdditDesc.Size = New System.Drawing.Size(151, 18)
        Me.lblAdditDesc.TabIndex = 3
        Me.lblAdditDesc.Tag = ""
        Me.lblAdditDesc.Text = "Additional Description"
        Me.lblAdditDesc.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblBasicInfo
        '
        Me.lblBasicInfo.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblBasicInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBasicInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBasicInfo.Location = New System.Drawing.Point(196, 39)
        Me.lblBasicInfo.Name = "lblBasicInfo"
        Me.lblBasicInfo.Size = New System.Drawing.Size(328, 18)
        Me.lblBasicInfo.TabIndex = 3
        Me.lblBasicInfo.Tag = ""
        Me.lblBasicInfo.Text = "Adding ID 123456789012    Posted Thru 13-AUG-2007"
        Me.lblBasicInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDesc
        '
        Me.lblDesc.BackColor = System.Drawing.Color.Transparent
        Me.lblDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDesc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDesc.Location = New System.Drawing.Point(1, 39)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(163, 18)
        Me.lblDesc.TabIndex = 48
        Me.lblDesc.Tag = ""
        Me.lblDesc.Text = "Description"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tboxAdditDesc
        '
        Me.tboxAdditDesc.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxAdditDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxAdditDesc.ContextMenu = Me.ContextMenu1
        Me.tboxAdditDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxAdditDesc.Location = New System.Drawing.Point(1, 104)
        Me.tboxAdditDesc.MaxLength = 125
        Me.tboxAdditDesc.Name = "tboxAdditDesc"
        Me.tboxAdditDesc.Size = New System.Drawing.Size(306, 20)
        Me.tboxAdditDesc.TabIndex = 2
        Me.tboxAdditDesc.Text = "Sample"
        '
        'tboxDesc
        '
        Me.tboxDesc.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxDesc.ContextMenu = Me.ContextMenu1
        Me.tboxDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxDesc.ForeColor = System.Drawing.Color.Black
        Me.tboxDesc.Location = New System.Drawing.Point(2, 57)
        Me.tboxDesc.MaxLength = 125
        Me.tboxDesc.Name = "tboxDesc"
        Me.tboxDesc.Size = New System.Drawing.Size(524, 20)
        Me.tboxDesc.TabIndex = 1
        Me.tboxDesc.Text = "Pat"
        '
        'LblF8Message
        '
        Me.LblF8Message.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblF8Message.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblF8Message.Location = New System.Drawing.Point(2, 4)
        Me.LblF8Message.Name = "LblF8Message"
        Me.LblF8Message.Size = New System.Drawing.Size(154, 52)
        Me.LblF8Message.TabIndex = 47
        Me.LblF8Message.Text = "If modamotype has ever been posted to general ledger, change * fields using Adjus" & _
            "tment  *F8"
        Me.LblF8Message.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblF8Message.Visible = False
        '
        'PanelGroup
        '
        Me.PanelGroup.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanelGroup.Controls.Add(Me.tboxType)
        Me.PanelGroup.Controls.Add(Me.LabelGroup)
        Me.PanelGroup.Controls.Add(Me.lblLocation2)
        Me.PanelGroup.Controls.Add(Me.lblVendor2)
        Me.PanelGroup.Controls.Add(Me.lblLink2)
        Me.PanelGroup.Controls.Add(Me.lblType2)
        Me.PanelGroup.Controls.Add(Me.tboxVendor)
        Me.PanelGroup.Controls.Add(Me.lblVendor)
        Me.PanelGroup.Controls.Add(Me.tboxLocation)
        Me.PanelGroup.Controls.Add(Me.tboxTag)
        Me.PanelGroup.Controls.Add(Me.tboxLink)
        Me.PanelGroup.Controls.Add(Me.lblLocation)
        Me.PanelGroup.Controls.Add(Me.lblTag)
        Me.PanelGroup.Controls.Add(Me.lblType)
        Me.PanelGroup.Controls.Add(Me.lblLink)
        Me.PanelGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelGroup.Location = New System.Drawing.Point(310, 104)
        Me.PanelGroup.Name = "PanelGroup"
        Me.PanelGroup.Size = New System.Drawing.Size(222, 180)
        Me.PanelGroup.TabIndex = 6
        '
        'tboxType
        '
        Me.tboxType.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxType.ContextMenu = Me.ContextMenu1
        Me.tboxType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxType.Location = New System.Drawing.Point(104, 18)
        Me.tboxType.MaxLength = 10
        Me.tboxType.Name = "tboxType"
        Me.tboxType.Size = New System.Drawing.Size(112, 21)
        Me.tboxType.TabIndex = 13
        Me.tboxType.Text = "FURNXXWWWM"
        '
        'LabelGroup
        '
        Me.LabelGroup.BackColor = System.Drawing.Color.DimGray
        Me.LabelGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelGroup.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LabelGroup.Location = New System.Drawing.Point(0, 0)
        Me.LabelGroup.Name = "LabelGroup"
        Me.LabelGroup.Size = New System.Drawing.Size(216, 16)
        Me.LabelGroup.TabIndex = 0
        Me.LabelGroup.Tag = "DARK"
        Me.LabelGroup.Text = "  Additional reporting fields"
        Me.LabelGroup.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLocation2
        '
        Me.lblLocation2.BackColor = System.Drawing.Color.Transparent
        Me.lblLocation2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocation2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLocation2.Location = New System.Drawing.Point(8, 166)
        Me.lblLocation2.Name = "lblLocation2"
        Me.lblLocation2.Size = New System.Drawing.Size(208, 12)
        Me.lblLocation2.TabIndex = 30
        Me.lblLocation2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblVendor2
        '
        Me.lblVendor2.BackColor = System.Drawing.Color.Transparent
        Me.lblVendor2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVendor2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblVendor2.Location = New System.Drawing.Point(8, 108)
        Me.lblVendor2.Name = "lblVendor2"
        Me.lblVendor2.Size = New System.Drawing.Size(208, 12)
        Me.lblVendor2.TabIndex = 29
        Me.lblVendor2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLink2
        '
        Me.lblLink2.BackColor = System.Drawing.Color.Transparent
        Me.lblLink2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLink2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLink2.Location = New System.Drawing.Point(8, 73)
        Me.lblLink2.Name = "lblLink2"
        Me.lblLink2.Size = New System.Drawing.Size(208, 12)
        Me.lblLink2.TabIndex = 28
        Me.lblLink2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblType2
        '
        Me.lblType2.BackColor = System.Drawing.Color.Transparent
        Me.lblType2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblType2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblType2.Location = New System.Drawing.Point(8, 39)
        Me.lblType2.Name = "lblType2"
        Me.lblType2.Size = New System.Drawing.Size(208, 12)
        Me.lblType2.TabIndex = 27
        Me.lblType2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tboxVendor
        '
        Me.tboxVendor.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxVendor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxVendor.ContextMenu = Me.ContextMenu1
        Me.tboxVendor.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxVendor.Location = New System.Drawing.Point(104, 86)
        Me.tboxVendor.MaxLength = 15
        Me.tboxVendor.Name = "tboxVendor"
        Me.tboxVendor.Size = New System.Drawing.Size(112, 20)
        Me.tboxVendor.TabIndex = 15
        Me.tboxVendor.Text = "Vendor    Data$"
        '
        'lblVendor
        '
        Me.lblVendor.Location = New System.Drawing.Point(8, 88)
        Me.lblVendor.Name = "lblVendor"
        Me.lblVendor.Size = New System.Drawing.Size(92, 18)
        Me.lblVendor.TabIndex = 7
        Me.lblVendor.Text = "Vendor"
        Me.lblVendor.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tboxLocation
        '
        Me.tboxLocation.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxLocation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxLocation.ContextMenu = Me.ContextMenu1
        Me.tboxLocation.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxLocation.Location = New System.Drawing.Point(104, 146)
        Me.tboxLocation.MaxLength = 15
        Me.tboxLocation.Name = "tboxLocation"
        Me.tboxLocation.Size = New System.Drawing.Size(112, 20)
        Me.tboxLocation.TabIndex = 17
        Me.tboxLocation.Text = "LocationWWWArea"
        '
        'tboxTag
        '
        Me.tboxTag.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxTag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxTag.ContextMenu = Me.ContextMenu1
        Me.tboxTag.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxTag.Location = New System.Drawing.Point(104, 122)
        Me.tboxTag.MaxLength = 15
        Me.tboxTag.Name = "tboxTag"
        Me.tboxTag.Size = New System.Drawing.Size(112, 20)
        Me.tboxTag.TabIndex = 16
        Me.tboxTag.Text = "TagNumberWWWWW1"
        '
        'tboxLink
        '
        Me.tboxLink.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxLink.ContextMenu = Me.ContextMenu1
        Me.tboxLink.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxLink.Location = New System.Drawing.Point(104, 53)
        Me.tboxLink.MaxLength = 10
        Me.tboxLink.Name = "tboxLink"
        Me.tboxLink.Size = New System.Drawing.Size(112, 20)
        Me.tboxLink.TabIndex = 14
        Me.tboxLink.Text = "0123456789"
        '
        'lblLocation
        '
        Me.lblLocation.Location = New System.Drawing.Point(8, 150)
        Me.lblLocation.Name = "lblLocation"
        Me.lblLocation.Size = New System.Drawing.Size(92, 18)
        Me.lblLocation.TabIndex = 11
        Me.lblLocation.Text = "Location Area"
        Me.lblLocation.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTag
        '
        Me.lblTag.Location = New System.Drawing.Point(8, 126)
        Me.lblTag.Name = "lblTag"
        Me.lblTag.Size = New System.Drawing.Size(92, 18)
        Me.lblTag.TabIndex = 9
        Me.lblTag.Text = "Tag Number"
        Me.lblTag.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblType
        '
        Me.lblType.BackColor = System.Drawing.Color.Transparent
        Me.lblType.Location = New System.Drawing.Point(8, 20)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(92, 18)
        Me.lblType.TabIndex = 3
        Me.lblType.Text = "Type  Code"
        Me.lblType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblLink
        '
        Me.lblLink.Location = New System.Drawing.Point(4, 57)
        Me.lblLink.Name = "lblLink"
        Me.lblLink.Size = New System.Drawing.Size(96, 18)
        Me.lblLink.TabIndex = 5
        Me.lblLink.Text = "Record Link Key"
        Me.lblLink.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblReview
        '
        Me.lblReview.Location = New System.Drawing.Point(8, 115)
        Me.lblReview.Name = "lblReview"
        Me.lblReview.Size = New System.Drawing.Size(208, 18)
        Me.lblReview.TabIndex = 0
        Me.lblReview.Text = "Review/Maturity Date"
        Me.lblReview.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tboxReview
        '
        Me.tboxReview.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxReview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxReview.ContextMenu = Me.ContextMenu1
        Me.tboxReview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxReview.Location = New System.Drawing.Point(220, 114)
        Me.tboxReview.MaxLength = 12
        Me.tboxReview.Name = "tboxReview"
        Me.tboxReview.Size = New System.Drawing.Size(84, 20)
        Me.tboxReview.TabIndex = 12
        '
        'lblReviewCalculated
        '
        Me.lblReviewCalculated.BackColor = System.Drawing.Color.Transparent
        Me.lblReviewCalculated.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReviewCalculated.ForeColor = System.Drawing.Color.Black
        Me.lblReviewCalculated.Location = New System.Drawing.Point(8, 134)
        Me.lblReviewCalculated.Name = "lblReviewCalculated"
        Me.lblReviewCalculated.Size = New System.Drawing.Size(296, 12)
        Me.lblReviewCalculated.TabIndex = 24
        Me.lblReviewCalculated.Text = "Method 3,7 maturity Calculate TO date, otherwise a review date"
        Me.lblReviewCalculated.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PanelCalculated
        '
        Me.PanelCalculated.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanelCalculated.Controls.Add(Me.LabelCalc2)
        Me.PanelCalculated.Controls.Add(Me.tboxMonthsPast)
        Me.PanelCalculated.Controls.Add(Me.tboxMonthsToGo)
        Me.PanelCalculated.Controls.Add(Me.tboxBalance)
        Me.PanelCalculated.Controls.Add(Me.tboxAccumulated)
        Me.PanelCalculated.Controls.Add(Me.tboxThisPeriod)
        Me.PanelCalculated.Controls.Add(Me.tboxMonthsTaken)
        Me.PanelCalculated.Controls.Add(Me.lblMonthsPast)
        Me.PanelCalculated.Controls.Add(Me.lblMonthsToGo)
        Me.PanelCalculated.Controls.Add(Me.lblMonthsTaken)
        Me.PanelCalculated.Controls.Add(Me.lblBalance)
        Me.PanelCalculated.Controls.Add(Me.lblAccumulated)
        Me.PanelCalculated.Controls.Add(Me.lblThisPeriod)
        Me.PanelCalculated.Controls.Add(Me.tboxCalcDate)
        Me.PanelCalculated.Controls.Add(Me.lblCalcDate)
        Me.PanelCalculated.Controls.Add(Me.LabelCalc)
        Me.PanelCalculated.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelCalculated.ForeColor = System.Drawing.Color.Black
        Me.PanelCalculated.Location = New System.Drawing.Point(532, 42)
        Me.PanelCalculated.Name = "PanelCalculated"
        Me.PanelCalculated.Size = New System.Drawing.Size(264, 188)
        Me.PanelCalculated.TabIndex = 9
        Me.PanelCalculated.Tag = ""
        '
        'LabelCalc2
        '
        Me.LabelCalc2.BackColor = System.Drawing.Color.DimGray
        Me.LabelCalc2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCalc2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LabelCalc2.Location = New System.Drawing.Point(0, 15)
        Me.LabelCalc2.Name = "LabelCalc2"
        Me.LabelCalc2.Size = New System.Drawing.Size(266, 16)
        Me.LabelCalc2.TabIndex = 15
        Me.LabelCalc2.Tag = "DARK"
        Me.LabelCalc2.Text = "Posting. For Method 5, enter values."
        Me.LabelCalc2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'tboxMonthsPast
        '
        Me.tboxMonthsPast.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxMonthsPast.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxMonthsPast.ContextMenu = Me.ContextMenu1
        Me.tboxMonthsPast.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxMonthsPast.Location = New System.Drawing.Point(219, 162)
        Me.tboxMonthsPast.MaxLength = 3
        Me.tboxMonthsPast.Name = "tboxMonthsPast"
        Me.tboxMonthsPast.Size = New System.Drawing.Size(32, 20)
        Me.tboxMonthsPast.TabIndex = 29
        Me.tboxMonthsPast.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tboxMonthsToGo
        '
        Me.tboxMonthsToGo.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxMonthsToGo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxMonthsToGo.ContextMenu = Me.ContextMenu1
        Me.tboxMonthsToGo.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxMonthsToGo.Location = New System.Drawing.Point(219, 141)
        Me.tboxMonthsToGo.MaxLength = 3
        Me.tboxMonthsToGo.Name = "tboxMonthsToGo"
        Me.tboxMonthsToGo.Size = New System.Drawing.Size(32, 20)
        Me.tboxMonthsToGo.TabIndex = 28
        Me.tboxMonthsToGo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tboxBalance
        '
        Me.tboxBalance.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxBalance.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxBalance.ContextMenu = Me.ContextMenu1
        Me.tboxBalance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxBalance.Location = New System.Drawing.Point(147, 99)
        Me.tboxBalance.MaxLength = 14
        Me.tboxBalance.Name = "tboxBalance"
        Me.tboxBalance.Size = New System.Drawing.Size(104, 20)
        Me.tboxBalance.TabIndex = 26
        Me.tboxBalance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tboxAccumulated
        '
        Me.tboxAccumulated.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxAccumulated.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxAccumulated.ContextMenu = Me.ContextMenu1
        Me.tboxAccumulated.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxAccumulated.Location = New System.Drawing.Point(147, 78)
        Me.tboxAccumulated.MaxLength = 14
        Me.tboxAccumulated.Name = "tboxAccumulated"
        Me.tboxAccumulated.Size = New System.Drawing.Size(104, 20)
        Me.tboxAccumulated.TabIndex = 25
        Me.tboxAccumulated.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tboxThisPeriod
        '
        Me.tboxThisPeriod.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxThisPeriod.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxThisPeriod.ContextMenu = Me.ContextMenu1
        Me.tboxThisPeriod.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxThisPeriod.Location = New System.Drawing.Point(147, 57)
        Me.tboxThisPeriod.MaxLength = 14
        Me.tboxThisPeriod.Name = "tboxThisPeriod"
        Me.tboxThisPeriod.Size = New System.Drawing.Size(104, 20)
        Me.tboxThisPeriod.TabIndex = 24
        Me.tboxThisPeriod.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tboxMonthsTaken
        '
        Me.tboxMonthsTaken.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxMonthsTaken.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxMonthsTaken.ContextMenu = Me.ContextMenu1
        Me.tboxMonthsTaken.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxMonthsTaken.Location = New System.Drawing.Point(219, 120)
        Me.tboxMonthsTaken.MaxLength = 3
        Me.tboxMonthsTaken.Name = "tboxMonthsTaken"
        Me.tboxMonthsTaken.Size = New System.Drawing.Size(32, 20)
        Me.tboxMonthsTaken.TabIndex = 27
        Me.tboxMonthsTaken.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMonthsPast
        '
        Me.lblMonthsPast.BackColor = System.Drawing.Color.Transparent
        Me.lblMonthsPast.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMonthsPast.Location = New System.Drawing.Point(128, 166)
        Me.lblMonthsPast.Name = "lblMonthsPast"
        Me.lblMonthsPast.Size = New System.Drawing.Size(88, 18)
        Me.lblMonthsPast.TabIndex = 13
        Me.lblMonthsPast.Tag = "SKIP"
        Me.lblMonthsPast.Text = "Months Past"
        Me.lblMonthsPast.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblMonthsToGo
        '
        Me.lblMonthsToGo.BackColor = System.Drawing.Color.Transparent
        Me.lblMonthsToGo.ContextMenu = Me.ContextMenu1
        Me.lblMonthsToGo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMonthsToGo.Location = New System.Drawing.Point(112, 145)
        Me.lblMonthsToGo.Name = "lblMonthsToGo"
        Me.lblMonthsToGo.Size = New System.Drawing.Size(104, 18)
        Me.lblMonthsToGo.TabIndex = 11
        Me.lblMonthsToGo.Tag = "SKIP"
        Me.lblMonthsToGo.Text = "Months To Go"
        Me.lblMonthsToGo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblMonthsTaken
        '
        Me.lblMonthsTaken.BackColor = System.Drawing.Color.Transparent
        Me.lblMonthsTaken.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMonthsTaken.Location = New System.Drawing.Point(124, 124)
        Me.lblMonthsTaken.Name = "lblMonthsTaken"
        Me.lblMonthsTaken.Size = New System.Drawing.Size(92, 18)
        Me.lblMonthsTaken.TabIndex = 9
        Me.lblMonthsTaken.Tag = "SKIP"
        Me.lblMonthsTaken.Text = "Months Taken"
        Me.lblMonthsTaken.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblBalance
        '
        Me.lblBalance.BackColor = System.Drawing.Color.Transparent
        Me.lblBalance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBalance.Location = New System.Drawing.Point(72, 103)
        Me.lblBalance.Name = "lblBalance"
        Me.lblBalance.Size = New System.Drawing.Size(72, 18)
        Me.lblBalance.TabIndex = 7
        Me.lblBalance.Tag = "SKIP"
        Me.lblBalance.Text = "Balance"
        Me.lblBalance.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAccumulated
        '
        Me.lblAccumulated.BackColor = System.Drawing.Color.Transparent
        Me.lblAccumulated.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAccumulated.Location = New System.Drawing.Point(64, 81)
        Me.lblAccumulated.Name = "lblAccumulated"
        Me.lblAccumulated.Size = New System.Drawing.Size(80, 18)
        Me.lblAccumulated.TabIndex = 5
        Me.lblAccumulated.Tag = "SKIP"
        Me.lblAccumulated.Text = "Accumulated"
        Me.lblAccumulated.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblThisPeriod
        '
        Me.lblThisPeriod.BackColor = System.Drawing.Color.Transparent
        Me.lblThisPeriod.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblThisPeriod.Location = New System.Drawing.Point(68, 60)
        Me.lblThisPeriod.Name = "lblThisPeriod"
        Me.lblThisPeriod.Size = New System.Drawing.Size(76, 18)
        Me.lblThisPeriod.TabIndex = 3
        Me.lblThisPeriod.Tag = "SKIP"
        Me.lblThisPeriod.Text = "ThisPeriod"
        Me.lblThisPeriod.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tboxCalcDate
        '
        Me.tboxCalcDate.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxCalcDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxCalcDate.ContextMenu = Me.ContextMenu1
        Me.tboxCalcDate.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxCalcDate.Location = New System.Drawing.Point(171, 35)
        Me.tboxCalcDate.MaxLength = 12
        Me.tboxCalcDate.Name = "tboxCalcDate"
        Me.tboxCalcDate.Size = New System.Drawing.Size(80, 20)
        Me.tboxCalcDate.TabIndex = 23
        Me.tboxCalcDate.Text = "01/03/2003"
        Me.tboxCalcDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tboxCalcDate.Visible = False
        '
        'lblCalcDate
        '
        Me.lblCalcDate.BackColor = System.Drawing.Color.Transparent
        Me.lblCalcDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalcDate.Location = New System.Drawing.Point(32, 38)
        Me.lblCalcDate.Name = "lblCalcDate"
        Me.lblCalcDate.Size = New System.Drawing.Size(136, 18)
        Me.lblCalcDate.TabIndex = 1
        Me.lblCalcDate.Tag = "SKIP"
        Me.lblCalcDate.Text = "Calculated Through"
        Me.lblCalcDate.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblCalcDate.Visible = False
        '
        'LabelCalc
        '
        Me.LabelCalc.BackColor = System.Drawing.Color.DimGray
        Me.LabelCalc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCalc.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LabelCalc.Location = New System.Drawing.Point(0, 0)
        Me.LabelCalc.Name = "LabelCalc"
        Me.LabelCalc.Size = New System.Drawing.Size(266, 16)
        Me.LabelCalc.TabIndex = 6
        Me.LabelCalc.Tag = "DARK"
        Me.LabelCalc.Text = "Calculated by System during Monthly"
        Me.LabelCalc.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PanelCalcInfo
        '
        Me.PanelCalcInfo.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanelCalcInfo.Controls.Add(Me.lblTakePrior2)
        Me.PanelCalcInfo.Controls.Add(Me.LblMethod)
        Me.PanelCalcInfo.Controls.Add(Me.tboxMethod)
        Me.PanelCalcInfo.Controls.Add(Me.lblTerm)
        Me.PanelCalcInfo.Controls.Add(Me.tboxTerm)
        Me.PanelCalcInfo.Controls.Add(Me.lblTakePrior)
        Me.PanelCalcInfo.Controls.Add(Me.tboxTakePrior)
        Me.PanelCalcInfo.Controls.Add(Me.LblF8Message)
        Me.PanelCalcInfo.Location = New System.Drawing.Point(0, 229)
        Me.PanelCalcInfo.Name = "PanelCalcInfo"
        Me.PanelCalcInfo.Size = New System.Drawing.Size(308, 95)
        Me.PanelCalcInfo.TabIndex = 4
        '
        'lblTakePrior2
        '
        Me.lblTakePrior2.BackColor = System.Drawing.Color.Transparent
        Me.lblTakePrior2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTakePrior2.ForeColor = System.Drawing.Color.Black
        Me.lblTakePrior2.Location = New System.Drawing.Point(0, 78)
        Me.lblTakePrior2.Name = "lblTakePrior2"
        Me.lblTakePrior2.Size = New System.Drawing.Size(308, 14)
        Me.lblTakePrior2.TabIndex = 7
        Me.lblTakePrior2.Text = "assigned (capture/book prior months this month if Begin Date is earlier)"
        Me.lblTakePrior2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblMethod
        '
        Me.LblMethod.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblMethod.Location = New System.Drawing.Point(188, 6)
        Me.LblMethod.Name = "LblMethod"
        Me.LblMethod.Size = New System.Drawing.Size(96, 18)
        Me.LblMethod.TabIndex = 1
        Me.LblMethod.Text = "Method"
        Me.LblMethod.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tboxMethod
        '
        Me.tboxMethod.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxMethod.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxMethod.ContextMenu = Me.ContextMenu1
        Me.tboxMethod.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxMethod.Location = New System.Drawing.Point(288, 2)
        Me.tboxMethod.MaxLength = 1
        Me.tboxMethod.Name = "tboxMethod"
        Me.tboxMethod.Size = New System.Drawing.Size(16, 20)
        Me.tboxMethod.TabIndex = 4
        Me.tboxMethod.Text = "1"
        Me.tboxMethod.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTerm
        '
        Me.lblTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTerm.Location = New System.Drawing.Point(164, 33)
        Me.lblTerm.Name = "lblTerm"
        Me.lblTerm.Size = New System.Drawing.Size(104, 18)
        Me.lblTerm.TabIndex = 3
        Me.lblTerm.Text = "Term in Months"
        Me.lblTerm.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tboxTerm
        '
        Me.tboxTerm.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxTerm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxTerm.ContextMenu = Me.ContextMenu1
        Me.tboxTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxTerm.Location = New System.Drawing.Point(272, 30)
        Me.tboxTerm.MaxLength = 3
        Me.tboxTerm.Name = "tboxTerm"
        Me.tboxTerm.Size = New System.Drawing.Size(32, 20)
        Me.tboxTerm.TabIndex = 5
        Me.tboxTerm.Text = "12"
        Me.tboxTerm.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTakePrior
        '
        Me.lblTakePrior.Location = New System.Drawing.Point(56, 60)
        Me.lblTakePrior.Name = "lblTakePrior"
        Me.lblTakePrior.Size = New System.Drawing.Size(164, 18)
        Me.lblTakePrior.TabIndex = 5
        Me.lblTakePrior.Text = "Take Prior Thru Date"
        Me.lblTakePrior.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tboxTakePrior
        '
        Me.tboxTakePrior.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxTakePrior.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxTakePrior.ContextMenu = Me.ContextMenu1
        Me.tboxTakePrior.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxTakePrior.Location = New System.Drawing.Point(220, 58)
        Me.tboxTakePrior.MaxLength = 12
        Me.tboxTakePrior.Name = "tboxTakePrior"
        Me.tboxTakePrior.Size = New System.Drawing.Size(84, 20)
        Me.tboxTakePrior.TabIndex = 6
        Me.tboxTakePrior.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LblCalcInfo
        '
        Me.LblCalcInfo.BackColor = System.Drawing.Color.Transparent
        Me.LblCalcInfo.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCalcInfo.ForeColor = System.Drawing.Color.DimGray
        Me.LblCalcInfo.Location = New System.Drawing.Point(488, 536)
        Me.LblCalcInfo.Name = "LblCalcInfo"
        Me.LblCalcInfo.Size = New System.Drawing.Size(144, 16)
        Me.LblCalcInfo.TabIndex = 0
        Me.LblCalcInfo.Text = "Calculation Information"
        Me.LblCalcInfo.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.LblCalcInfo.Visible = False
        '
        'PanelGL
        '
        Me.PanelGL.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanelGL.Controls.Add(Me.tboxGLGroup)
        Me.PanelGL.Controls.Add(Me.lblGLGroup2)
        Me.PanelGL.Controls.Add(Me.lblGLCredit2)
        Me.PanelGL.Controls.Add(Me.lblGLDebit2)
        Me.PanelGL.Controls.Add(Me.lblGLDebit)
        Me.PanelGL.Controls.Add(Me.tboxGLDebit)
        Me.PanelGL.Controls.Add(Me.lblGLCredit)
        Me.PanelGL.Controls.Add(Me.tboxGLCredit)
        Me.PanelGL.Controls.Add(Me.lblGLGroup)
        Me.PanelGL.Controls.Add(Me.lblReview)
        Me.PanelGL.Controls.Add(Me.lblReviewCalculated)
        Me.PanelGL.Controls.Add(Me.tboxReview)
        Me.PanelGL.Location = New System.Drawing.Point(0, 324)
        Me.PanelGL.Name = "PanelGL"
        Me.PanelGL.Size = New System.Drawing.Size(308, 152)
        Me.PanelGL.TabIndex = 5
        '
        'tboxGLGroup
        '
        Me.tboxGLGroup.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxGLGroup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxGLGroup.ContextMenu = Me.ContextMenu1
        Me.tboxGLGroup.Location = New System.Drawing.Point(152, 76)
        Me.tboxGLGroup.MaxLength = 20
        Me.tboxGLGroup.Name = "tboxGLGroup"
        Me.tboxGLGroup.Size = New System.Drawing.Size(152, 21)
        Me.tboxGLGroup.TabIndex = 11
        Me.tboxGLGroup.Text = "01234567890123456789"
        '
        'lblGLGroup2
        '
        Me.lblGLGroup2.BackColor = System.Drawing.Color.Transparent
        Me.lblGLGroup2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGLGroup2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGLGroup2.Location = New System.Drawing.Point(8, 98)
        Me.lblGLGroup2.Name = "lblGLGroup2"
        Me.lblGLGroup2.Size = New System.Drawing.Size(296, 12)
        Me.lblGLGroup2.TabIndex = 28
        Me.lblGLGroup2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblGLCredit2
        '
        Me.lblGLCredit2.BackColor = System.Drawing.Color.Transparent
        Me.lblGLCredit2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGLCredit2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGLCredit2.Location = New System.Drawing.Point(8, 60)
        Me.lblGLCredit2.Name = "lblGLCredit2"
        Me.lblGLCredit2.Size = New System.Drawing.Size(296, 12)
        Me.lblGLCredit2.TabIndex = 27
        Me.lblGLCredit2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblGLDebit2
        '
        Me.lblGLDebit2.BackColor = System.Drawing.Color.Transparent
        Me.lblGLDebit2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGLDebit2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGLDebit2.Location = New System.Drawing.Point(8, 22)
        Me.lblGLDebit2.Name = "lblGLDebit2"
        Me.lblGLDebit2.Size = New System.Drawing.Size(296, 12)
        Me.lblGLDebit2.TabIndex = 26
        Me.lblGLDebit2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblGLDebit
        '
        Me.lblGLDebit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGLDebit.Location = New System.Drawing.Point(4, 4)
        Me.lblGLDebit.Name = "lblGLDebit"
        Me.lblGLDebit.Size = New System.Drawing.Size(144, 18)
        Me.lblGLDebit.TabIndex = 1
        Me.lblGLDebit.Text = "General Ledger to Debit"
        Me.lblGLDebit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tboxGLDebit
        '
        Me.tboxGLDebit.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxGLDebit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxGLDebit.ContextMenu = Me.ContextMenu1
        Me.tboxGLDebit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxGLDebit.Location = New System.Drawing.Point(152, 2)
        Me.tboxGLDebit.MaxLength = 20
        Me.tboxGLDebit.Name = "tboxGLDebit"
        Me.tboxGLDebit.Size = New System.Drawing.Size(152, 20)
        Me.tboxGLDebit.TabIndex = 9
        Me.tboxGLDebit.Text = "01234567890123456789"
        '
        'lblGLCredit
        '
        Me.lblGLCredit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGLCredit.Location = New System.Drawing.Point(4, 42)
        Me.lblGLCredit.Name = "lblGLCredit"
        Me.lblGLCredit.Size = New System.Drawing.Size(144, 18)
        Me.lblGLCredit.TabIndex = 3
        Me.lblGLCredit.Text = "General Ledger to Credit"
        Me.lblGLCredit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tboxGLCredit
        '
        Me.tboxGLCredit.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxGLCredit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxGLCredit.ContextMenu = Me.ContextMenu1
        Me.tboxGLCredit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxGLCredit.Location = New System.Drawing.Point(152, 40)
        Me.tboxGLCredit.MaxLength = 20
        Me.tboxGLCredit.Name = "tboxGLCredit"
        Me.tboxGLCredit.Size = New System.Drawing.Size(152, 20)
        Me.tboxGLCredit.TabIndex = 10
        Me.tboxGLCredit.Text = "01234567890123456789"
        '
        'lblGLGroup
        '
        Me.lblGLGroup.Location = New System.Drawing.Point(8, 78)
        Me.lblGLGroup.Name = "lblGLGroup"
        Me.lblGLGroup.Size = New System.Drawing.Size(140, 18)
        Me.lblGLGroup.TabIndex = 5
        Me.lblGLGroup.Text = "General Ledger Group Key"
        Me.lblGLGroup.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PanelAlternates
        '
        Me.PanelAlternates.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanelAlternates.Controls.Add(Me.lblAltTerm2)
        Me.PanelAlternates.Controls.Add(Me.lblAltBegin3)
        Me.PanelAlternates.Controls.Add(Me.lblAltAmount2)
        Me.PanelAlternates.Controls.Add(Me.lblAltBegin2)
        Me.PanelAlternates.Controls.Add(Me.tboxAltTerm)
        Me.PanelAlternates.Controls.Add(Me.tboxAltAmount)
        Me.PanelAlternates.Controls.Add(Me.tboxAltBegin)
        Me.PanelAlternates.Controls.Add(Me.lblAltTerm)
        Me.PanelAlternates.Controls.Add(Me.lblAltAmount)
        Me.PanelAlternates.Controls.Add(Me.lblAltBegin)
        Me.PanelAlternates.Controls.Add(Me.LabelAlt)
        Me.PanelAlternates.Location = New System.Drawing.Point(310, 282)
        Me.PanelAlternates.Name = "PanelAlternates"
        Me.PanelAlternates.Size = New System.Drawing.Size(222, 132)
        Me.PanelAlternates.TabIndex = 7
        '
        'lblAltTerm2
        '
        Me.lblAltTerm2.BackColor = System.Drawing.Color.Transparent
        Me.lblAltTerm2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAltTerm2.ForeColor = System.Drawing.Color.Black
        Me.lblAltTerm2.Location = New System.Drawing.Point(1, 116)
        Me.lblAltTerm2.Name = "lblAltTerm2"
        Me.lblAltTerm2.Size = New System.Drawing.Size(214, 14)
        Me.lblAltTerm2.TabIndex = 28
        Me.lblAltTerm2.Text = "Term for an Alternate Amount"
        Me.lblAltTerm2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAltBegin3
        '
        Me.lblAltBegin3.BackColor = System.Drawing.Color.Transparent
        Me.lblAltBegin3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAltBegin3.ForeColor = System.Drawing.Color.Black
        Me.lblAltBegin3.Location = New System.Drawing.Point(1, 50)
        Me.lblAltBegin3.Name = "lblAltBegin3"
        Me.lblAltBegin3.Size = New System.Drawing.Size(216, 12)
        Me.lblAltBegin3.TabIndex = 27
        Me.lblAltBegin3.Text = "assigned"
        Me.lblAltBegin3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAltAmount2
        '
        Me.lblAltAmount2.BackColor = System.Drawing.Color.Transparent
        Me.lblAltAmount2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAltAmount2.ForeColor = System.Drawing.Color.Black
        Me.lblAltAmount2.Location = New System.Drawing.Point(1, 84)
        Me.lblAltAmount2.Name = "lblAltAmount2"
        Me.lblAltAmount2.Size = New System.Drawing.Size(214, 12)
        Me.lblAltAmount2.TabIndex = 26
        Me.lblAltAmount2.Text = "Assigned"
        Me.lblAltAmount2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAltBegin2
        '
        Me.lblAltBegin2.BackColor = System.Drawing.Color.Transparent
        Me.lblAltBegin2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAltBegin2.ForeColor = System.Drawing.Color.Black
        Me.lblAltBegin2.Location = New System.Drawing.Point(1, 39)
        Me.lblAltBegin2.Name = "lblAltBegin2"
        Me.lblAltBegin2.Size = New System.Drawing.Size(216, 13)
        Me.lblAltBegin2.TabIndex = 25
        Me.lblAltBegin2.Text = "If new, start modamotype in a future month"
        Me.lblAltBegin2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tboxAltTerm
        '
        Me.tboxAltTerm.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxAltTerm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxAltTerm.ContextMenu = Me.ContextMenu1
        Me.tboxAltTerm.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxAltTerm.Location = New System.Drawing.Point(184, 98)
        Me.tboxAltTerm.MaxLength = 3
        Me.tboxAltTerm.Name = "tboxAltTerm"
        Me.tboxAltTerm.Size = New System.Drawing.Size(32, 20)
        Me.tboxAltTerm.TabIndex = 20
        Me.tboxAltTerm.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tboxAltAmount
        '
        Me.tboxAltAmount.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxAltAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxAltAmount.ContextMenu = Me.ContextMenu1
        Me.tboxAltAmount.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxAltAmount.Location = New System.Drawing.Point(112, 64)
        Me.tboxAltAmount.MaxLength = 14
        Me.tboxAltAmount.Name = "tboxAltAmount"
        Me.tboxAltAmount.Size = New System.Drawing.Size(104, 20)
        Me.tboxAltAmount.TabIndex = 19
        Me.tboxAltAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tboxAltBegin
        '
        Me.tboxAltBegin.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxAltBegin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxAltBegin.ContextMenu = Me.ContextMenu1
        Me.tboxAltBegin.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxAltBegin.Location = New System.Drawing.Point(132, 18)
        Me.tboxAltBegin.MaxLength = 12
        Me.tboxAltBegin.Name = "tboxAltBegin"
        Me.tboxAltBegin.Size = New System.Drawing.Size(84, 20)
        Me.tboxAltBegin.TabIndex = 18
        Me.tboxAltBegin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblAltTerm
        '
        Me.lblAltTerm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAltTerm.Location = New System.Drawing.Point(8, 101)
        Me.lblAltTerm.Name = "lblAltTerm"
        Me.lblAltTerm.Size = New System.Drawing.Size(172, 18)
        Me.lblAltTerm.TabIndex = 5
        Me.lblAltTerm.Text = "Alternate Term"
        Me.lblAltTerm.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAltAmount
        '
        Me.lblAltAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAltAmount.Location = New System.Drawing.Point(1, 70)
        Me.lblAltAmount.Name = "lblAltAmount"
        Me.lblAltAmount.Size = New System.Drawing.Size(107, 18)
        Me.lblAltAmount.TabIndex = 3
        Me.lblAltAmount.Text = "Alternate Amount"
        Me.lblAltAmount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAltBegin
        '
        Me.lblAltBegin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAltBegin.Location = New System.Drawing.Point(1, 22)
        Me.lblAltBegin.Name = "lblAltBegin"
        Me.lblAltBegin.Size = New System.Drawing.Size(127, 18)
        Me.lblAltBegin.TabIndex = 1
        Me.lblAltBegin.Text = "Alternate Begin Date"
        Me.lblAltBegin.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelAlt
        '
        Me.LabelAlt.BackColor = System.Drawing.Color.DimGray
        Me.LabelAlt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelAlt.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LabelAlt.Location = New System.Drawing.Point(0, 0)
        Me.LabelAlt.Name = "LabelAlt"
        Me.LabelAlt.Size = New System.Drawing.Size(216, 16)
        Me.LabelAlt.TabIndex = 4
        Me.LabelAlt.Tag = "DARK"
        Me.LabelAlt.Text = "Alternates: defer, conversion, Adjustment"
        Me.LabelAlt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelDisposal
        '
        Me.PanelDisposal.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanelDisposal.Controls.Add(Me.LblDisposal)
        Me.PanelDisposal.Controls.Add(Me.tboxDisposedAmount)
        Me.PanelDisposal.Controls.Add(Me.lblDisposedAmount)
        Me.PanelDisposal.Controls.Add(Me.tboxDisposed)
        Me.PanelDisposal.Controls.Add(Me.lblDisposed)
        Me.PanelDisposal.Location = New System.Drawing.Point(310, 412)
        Me.PanelDisposal.Name = "PanelDisposal"
        Me.PanelDisposal.Size = New System.Drawing.Size(222, 64)
        Me.PanelDisposal.TabIndex = 8
        '
        'LblDisposal
        '
        Me.LblDisposal.BackColor = System.Drawing.Color.DimGray
        Me.LblDisposal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDisposal.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LblDisposal.Location = New System.Drawing.Point(0, 3)
        Me.LblDisposal.Name = "LblDisposal"
        Me.LblDisposal.Size = New System.Drawing.Size(216, 16)
        Me.LblDisposal.TabIndex = 5
        Me.LblDisposal.Tag = "DARK"
        Me.LblDisposal.Text = "Disposal data"
        Me.LblDisposal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tboxDisposedAmount
        '
        Me.tboxDisposedAmount.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxDisposedAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxDisposedAmount.ContextMenu = Me.ContextMenu1
        Me.tboxDisposedAmount.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxDisposedAmount.Location = New System.Drawing.Point(122, 44)
        Me.tboxDisposedAmount.MaxLength = 14
        Me.tboxDisposedAmount.Name = "tboxDisposedAmount"
        Me.tboxDisposedAmount.Size = New System.Drawing.Size(94, 20)
        Me.tboxDisposedAmount.TabIndex = 22
        Me.tboxDisposedAmount.Text = "-44,000.15"
        Me.tboxDisposedAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDisposedAmount
        '
        Me.lblDisposedAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisposedAmount.Location = New System.Drawing.Point(8, 45)
        Me.lblDisposedAmount.Name = "lblDisposedAmount"
        Me.lblDisposedAmount.Size = New System.Drawing.Size(112, 18)
        Me.lblDisposedAmount.TabIndex = 3
        Me.lblDisposedAmount.Text = "Disposal Gain/-Loss"
        Me.lblDisposedAmount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tboxDisposed
        '
        Me.tboxDisposed.BackColor = System.Drawing.Color.Cornsilk
        Me.tboxDisposed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxDisposed.ContextMenu = Me.ContextMenu1
        Me.tboxDisposed.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tboxDisposed.Location = New System.Drawing.Point(132, 20)
        Me.tboxDisposed.MaxLength = 10
        Me.tboxDisposed.Name = "tboxDisposed"
        Me.tboxDisposed.Size = New System.Drawing.Size(84, 20)
        Me.tboxDisposed.TabIndex = 21
        Me.tboxDisposed.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDisposed
        '
        Me.lblDisposed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisposed.Location = New System.Drawing.Point(8, 22)
        Me.lblDisposed.Name = "lblDisposed"
        Me.lblDisposed.Size = New System.Drawing.Size(120, 18)
        Me.lblDisposed.TabIndex = 1
        Me.lblDisposed.Text = "Disposal Date"
        Me.lblDisposed.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelFuture
        '
        Me.LabelFuture.BackColor = System.Drawing.Color.LightYellow
        Me.LabelFuture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelFuture.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFuture.ForeColor = System.Drawing.Color.Navy
        Me.LabelFuture.Location = New System.Drawing.Point(540, 380)
        Me.LabelFuture.Name = "LabelFuture"
        Me.LabelFuture.Size = New System.Drawing.Size(238, 24)
        Me.LabelFuture.TabIndex = 18
        Me.LabelFuture.Text = "Editing default field values"
        Me.LabelFuture.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelFuture.Visible = False
        '
        'lblF6
        '
        Me.lblF6.BackColor = System.Drawing.Color.White
        Me.lblF6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblF6.ForeColor = System.Drawing.Color.Black
        Me.lblF6.Location = New System.Drawing.Point(560, 436)
        Me.lblF6.Name = "lblF6"
        Me.lblF6.Size = New System.Drawing.Size(200, 16)
        Me.lblF6.TabIndex = 0
        Me.lblF6.Tag = "SKIP"
        Me.lblF6.Text = "You have switched to edit mode.  Record will not be deleted.  To delete, exit and" & _
            " try again."
        Me.lblF6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblF6.Visible = False
        '
        'LV1
        '
        Me.LV1.BackColor = System.Drawing.Color.White
        Me.LV1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader8})
        Me.LV1.ContextMenu = Me.ContextMenu1
        Me.LV1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV1.ForeColor = System.Drawing.Color.Black
        Me.LV1.FullRowSelect = True
        Me.LV1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LV1.HideSelection = False
        Me.LV1.Location = New System.Drawing.Point(604, 456)
        Me.LV1.MultiSelect = False
        Me.LV1.Name = "LV1"
        Me.LV1.Scrollable = False
        Me.LV1.Size = New System.Drawing.Size(72, 16)
        Me.LV1.TabIndex = 0
        Me.LV1.TabStop = False
        Me.LV1.UseCompatibleStateImageBehavior = False
        Me.LV1.View = System.Windows.Forms.View.Details
        Me.LV1.Visible = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Month"
        Me.ColumnHeader1.Width = 50
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Monthly"
        Me.ColumnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Accum"
        Me.ColumnHeader3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader3.Width = 65
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Balance"
        Me.ColumnHeader4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader4.Width = 65
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "ToGo"
        Me.ColumnHeader5.Width = 40
        '
        'lblNoChanges
        '
        Me.lblNoChanges.BackColor = System.Drawing.Color.Gold
        Me.lblNoChanges.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNoChanges.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoChanges.ForeColor = System.Drawing.Color.Black
        Me.lblNoChanges.Location = New System.Drawing.Point(540, 456)
        Me.lblNoChanges.Name = "lblNoChanges"
        Me.lblNoChanges.Size = New System.Drawing.Size(60, 16)
        Me.lblNoChanges.TabIndex = 24
        Me.lblNoChanges.Tag = "INFO"
        Me.lblNoChanges.Text = "Calculated by system.  Changes will not be maintained.  Click here or F1 for more" & _
            " info."
        Me.lblNoChanges.Visible = False
        '
        'DP1
        '
        Me.DP1.CalendarForeColor = System.Drawing.Color.Black
        Me.DP1.CalendarMonthBackground = System.Drawing.Color.White
        Me.DP1.CalendarTitleBackColor = System.Drawing.Color.Navy
        Me.DP1.CalendarTitleForeColor = System.Drawing.Color.White
        Me.DP1.CalendarTrailingForeColor = System.Drawing.Color.Gray
        Me.DP1.Location = New System.Drawing.Point(580, 408)
        Me.DP1.Name = "DP1"
        Me.DP1.Size = New System.Drawing.Size(200, 21)
        Me.DP1.TabIndex = 40
        Me.DP1.TabStop = False
        Me.DP1.Visible = False
        '
        'lblDP1
        '
        Me.lblDP1.BackColor = System.Drawing.Color.LightYellow
        Me.lblDP1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDP1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDP1.ForeColor = System.Drawing.Color.Black
        Me.lblDP1.Location = New System.Drawing.Point(540, 412)
        Me.lblDP1.Name = "lblDP1"
        Me.lblDP1.Size = New System.Drawing.Size(32, 12)
        Me.lblDP1.TabIndex = 41
        Me.lblDP1.Tag = "SKIP"
        Me.lblDP1.Text = "Click dropdown to select a date"
        Me.lblDP1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblDP1.Visible = False
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.SystemColors.Control
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.Add(Me.LabelF4)
        Me.PanelScreens.Controls.Add(Me.LabelEsc)
        Me.PanelScreens.Controls.Add(Me.LabelF8)
        Me.PanelScreens.Controls.Add(Me.LabelF9)
        Me.PanelScreens.Controls.Add(Me.LabelF6)
        Me.PanelScreens.Controls.Add(Me.LabelF5)
        Me.PanelScreens.Controls.Add(Me.LabelF2)
        Me.PanelScreens.Controls.Add(Me.LabelF1)
        Me.PanelScreens.Controls.Add(Me.LabelF11)
        Me.PanelScreens.Controls.Add(Me.LabelF12)
        Me.PanelScreens.Location = New System.Drawing.Point(-1, 478)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(798, 40)
        Me.PanelScreens.TabIndex = 42
        Me.PanelScreens.Tag = ""
        '
        'LabelF4
        '
        Me.LabelF4.BackColor = System.Drawing.Color.Transparent
        Me.LabelF4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF4.ForeColor = System.Drawing.Color.Black
        Me.LabelF4.Image = CType(resources.GetObject("LabelF4.Image"), System.Drawing.Image)
        Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF4.Location = New System.Drawing.Point(638, 1)
        Me.LabelF4.Name = "LabelF4"
        Me.LabelF4.Size = New System.Drawing.Size(150, 16)
        Me.LabelF4.TabIndex = 76
        Me.LabelF4.Text = "      Finished   F4"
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
        Me.LabelEsc.Location = New System.Drawing.Point(638, 18)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(150, 16)
        Me.LabelEsc.TabIndex = 75
        Me.LabelEsc.Text = "      Escape"
        Me.LabelEsc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF8
        '
        Me.LabelF8.BackColor = System.Drawing.Color.Transparent
        Me.LabelF8.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF8.ForeColor = System.Drawing.Color.Black
        Me.LabelF8.Image = CType(resources.GetObject("LabelF8.Image"), System.Drawing.Image)
        Me.LabelF8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF8.Location = New System.Drawing.Point(406, 1)
        Me.LabelF8.Name = "LabelF8"
        Me.LabelF8.Size = New System.Drawing.Size(106, 16)
        Me.LabelF8.TabIndex = 62
        Me.LabelF8.Text = "       Adjustment  *F8  "
        Me.LabelF8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF9
        '
        Me.LabelF9.BackColor = System.Drawing.Color.Transparent
        Me.LabelF9.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF9.ForeColor = System.Drawing.Color.Black
        Me.LabelF9.Image = CType(resources.GetObject("LabelF9.Image"), System.Drawing.Image)
        Me.LabelF9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF9.Location = New System.Drawing.Point(112, 1)
        Me.LabelF9.Name = "LabelF9"
        Me.LabelF9.Size = New System.Drawing.Size(106, 16)
        Me.LabelF9.TabIndex = 61
        Me.LabelF9.Text = "       Print values  F9"
        Me.LabelF9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF6
        '
        Me.LabelF6.BackColor = System.Drawing.Color.Transparent
        Me.LabelF6.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF6.ForeColor = System.Drawing.Color.Black
        Me.LabelF6.Image = CType(resources.GetObject("LabelF6.Image"), System.Drawing.Image)
        Me.LabelF6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF6.Location = New System.Drawing.Point(406, 18)
        Me.LabelF6.Name = "LabelF6"
        Me.LabelF6.Size = New System.Drawing.Size(118, 16)
        Me.LabelF6.TabIndex = 59
        Me.LabelF6.Text = "       Flag to Delete  F6"
        Me.LabelF6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF6.Visible = False
        '
        'LabelF5
        '
        Me.LabelF5.BackColor = System.Drawing.Color.Transparent
        Me.LabelF5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF5.ForeColor = System.Drawing.Color.Black
        Me.LabelF5.Image = CType(resources.GetObject("LabelF5.Image"), System.Drawing.Image)
        Me.LabelF5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF5.Location = New System.Drawing.Point(112, 18)
        Me.LabelF5.Name = "LabelF5"
        Me.LabelF5.Size = New System.Drawing.Size(144, 16)
        Me.LabelF5.TabIndex = 57
        Me.LabelF5.Text = "       Monthly Projections  F5"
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
        Me.LabelF2.Location = New System.Drawing.Point(0, 18)
        Me.LabelF2.Name = "LabelF2"
        Me.LabelF2.Size = New System.Drawing.Size(108, 16)
        Me.LabelF2.TabIndex = 4
        Me.LabelF2.Text = "       Edit/Add       F2"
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
        Me.LabelF1.Location = New System.Drawing.Point(0, 1)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(108, 16)
        Me.LabelF1.TabIndex = 3
        Me.LabelF1.Text = "       Enlarge Help F1"
        Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF11
        '
        Me.LabelF11.BackColor = System.Drawing.Color.Transparent
        Me.LabelF11.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF11.ForeColor = System.Drawing.Color.Black
        Me.LabelF11.Image = CType(resources.GetObject("LabelF11.Image"), System.Drawing.Image)
        Me.LabelF11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF11.Location = New System.Drawing.Point(260, 1)
        Me.LabelF11.Name = "LabelF11"
        Me.LabelF11.Size = New System.Drawing.Size(140, 16)
        Me.LabelF11.TabIndex = 64
        Me.LabelF11.Text = "       View Allocation  F11  "
        Me.LabelF11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF11.Visible = False
        '
        'LabelF12
        '
        Me.LabelF12.BackColor = System.Drawing.Color.Transparent
        Me.LabelF12.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF12.ForeColor = System.Drawing.Color.Black
        Me.LabelF12.Image = CType(resources.GetObject("LabelF12.Image"), System.Drawing.Image)
        Me.LabelF12.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF12.Location = New System.Drawing.Point(260, 18)
        Me.LabelF12.Name = "LabelF12"
        Me.LabelF12.Size = New System.Drawing.Size(140, 16)
        Me.LabelF12.TabIndex = 65
        Me.LabelF12.Text = "       Edit Methods     F12"
        Me.LabelF12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF12.Visible = False
        '
        'LabelTips
        '
        Me.LabelTips.BackColor = System.Drawing.Color.Transparent
        Me.LabelTips.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelTips.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTips.ForeColor = System.Drawing.Color.Black
        Me.LabelTips.Image = CType(resources.GetObject("LabelTips.Image"), System.Drawing.Image)
        Me.LabelTips.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelTips.Location = New System.Drawing.Point(708, 272)
        Me.LabelTips.Name = "LabelTips"
        Me.LabelTips.Size = New System.Drawing.Size(56, 16)
        Me.LabelTips.TabIndex = 77
        Me.LabelTips.Text = "         Screen Tips"
        Me.LabelTips.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelTips.Visible = False
        '
        'LabelF3
        '
        Me.LabelF3.BackColor = System.Drawing.Color.Transparent
        Me.LabelF3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF3.ForeColor = System.Drawing.Color.Black
        Me.LabelF3.Image = CType(resources.GetObject("LabelF3.Image"), System.Drawing.Image)
        Me.LabelF3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF3.Location = New System.Drawing.Point(648, 272)
        Me.LabelF3.Name = "LabelF3"
        Me.LabelF3.Size = New System.Drawing.Size(40, 16)
        Me.LabelF3.TabIndex = 56
        Me.LabelF3.Text = "       Restore prior value   F3"
        Me.LabelF3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF3.Visible = False
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(396, 516)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 40)
        Me.LBar6.TabIndex = 66
        Me.LBar6.Visible = False
        '
        'LBar5
        '
        Me.LBar5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar5.Location = New System.Drawing.Point(388, 516)
        Me.LBar5.Name = "LBar5"
        Me.LBar5.Size = New System.Drawing.Size(3, 40)
        Me.LBar5.TabIndex = 63
        Me.LBar5.Visible = False
        '
        'LBar4
        '
        Me.LBar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar4.Location = New System.Drawing.Point(372, 512)
        Me.LBar4.Name = "LBar4"
        Me.LBar4.Size = New System.Drawing.Size(3, 40)
        Me.LBar4.TabIndex = 60
        Me.LBar4.Visible = False
        '
        'LBar3
        '
        Me.LBar3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar3.Location = New System.Drawing.Point(778, 440)
        Me.LBar3.Name = "LBar3"
        Me.LBar3.Size = New System.Drawing.Size(3, 40)
        Me.LBar3.TabIndex = 58
        Me.LBar3.Visible = False
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(774, 440)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 40)
        Me.LBar2.TabIndex = 55
        Me.LBar2.Visible = False
        '
        'RTB1
        '
        Me.RTB1.BackColor = System.Drawing.SystemColors.Window
        Me.RTB1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTB1.ContextMenu = Me.ContextMenu1
        Me.RTB1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB1.ForeColor = System.Drawing.Color.Black
        Me.RTB1.Location = New System.Drawing.Point(664, 236)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(124, 28)
        Me.RTB1.TabIndex = 43
        Me.RTB1.TabStop = False
        Me.RTB1.Text = "RTB1 - color = btnpaste"
        Me.RTB1.Visible = False
        '
        'LblCloseLV1
        '
        Me.LblCloseLV1.BackColor = System.Drawing.Color.DimGray
        Me.LblCloseLV1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblCloseLV1.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCloseLV1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LblCloseLV1.Location = New System.Drawing.Point(540, 360)
        Me.LblCloseLV1.Name = "LblCloseLV1"
        Me.LblCloseLV1.Size = New System.Drawing.Size(220, 14)
        Me.LblCloseLV1.TabIndex = 44
        Me.LblCloseLV1.Tag = "DARK"
        Me.LblCloseLV1.Text = "Close Projection: click here, F5 or Tab to next field"
        Me.LblCloseLV1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblCloseLV1.Visible = False
        '
        'LabelF7
        '
        Me.LabelF7.BackColor = System.Drawing.Color.Transparent
        Me.LabelF7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelF7.Image = CType(resources.GetObject("LabelF7.Image"), System.Drawing.Image)
        Me.LabelF7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF7.Location = New System.Drawing.Point(548, 256)
        Me.LabelF7.Name = "LabelF7"
        Me.LabelF7.Size = New System.Drawing.Size(106, 16)
        Me.LabelF7.TabIndex = 45
        Me.LabelF7.Tag = ""
        Me.LabelF7.Text = "       Get a value  F7"
        Me.LabelF7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelDark1
        '
        Me.LabelDark1.BackColor = System.Drawing.Color.Gray
        Me.LabelDark1.Location = New System.Drawing.Point(766, 446)
        Me.LabelDark1.Name = "LabelDark1"
        Me.LabelDark1.Size = New System.Drawing.Size(2, 24)
        Me.LabelDark1.TabIndex = 46
        '
        'LabelDark2
        '
        Me.LabelDark2.BackColor = System.Drawing.Color.Gray
        Me.LabelDark2.Location = New System.Drawing.Point(770, 440)
        Me.LabelDark2.Name = "LabelDark2"
        Me.LabelDark2.Size = New System.Drawing.Size(2, 24)
        Me.LabelDark2.TabIndex = 47
        '
        'TBoxNotUsed
        '
        Me.TBoxNotUsed.Location = New System.Drawing.Point(168, 36)
        Me.TBoxNotUsed.Name = "TBoxNotUsed"
        Me.TBoxNotUsed.Size = New System.Drawing.Size(16, 21)
        Me.TBoxNotUsed.TabIndex = 0
        Me.TBoxNotUsed.Text = "TBoxNotUsed"
        '
        'LblCalcedReview
        '
        Me.LblCalcedReview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCalcedReview.Location = New System.Drawing.Point(540, 236)
        Me.LblCalcedReview.Name = "LblCalcedReview"
        Me.LblCalcedReview.Size = New System.Drawing.Size(120, 16)
        Me.LblCalcedReview.TabIndex = 49
        Me.LblCalcedReview.Text = "lblCalcedReview"
        Me.LblCalcedReview.Visible = False
        '
        'LV2
        '
        Me.LV2.BackColor = System.Drawing.Color.White
        Me.LV2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6, Me.ColumnHeader7})
        Me.LV2.ContextMenu = Me.ContextMenu1
        Me.LV2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV2.ForeColor = System.Drawing.Color.Black
        Me.LV2.FullRowSelect = True
        Me.LV2.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LV2.HideSelection = False
        Me.LV2.Location = New System.Drawing.Point(684, 456)
        Me.LV2.Name = "LV2"
        Me.LV2.Scrollable = False
        Me.LV2.Size = New System.Drawing.Size(72, 16)
        Me.LV2.TabIndex = 0
        Me.LV2.TabStop = False
        Me.LV2.UseCompatibleStateImageBehavior = False
        Me.LV2.View = System.Windows.Forms.View.Details
        Me.LV2.Visible = False
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Field"
        Me.ColumnHeader6.Width = 40
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Click to activate/deactive as AutoPaste"
        Me.ColumnHeader7.Width = 200
        '
        'PanelNotes
        '
        Me.PanelNotes.Controls.Add(Me.LabelNotesText)
        Me.PanelNotes.Controls.Add(Me.LabelNotes)
        Me.PanelNotes.Location = New System.Drawing.Point(544, 284)
        Me.PanelNotes.Name = "PanelNotes"
        Me.PanelNotes.Size = New System.Drawing.Size(84, 56)
        Me.PanelNotes.TabIndex = 50
        Me.PanelNotes.Visible = False
        '
        'LabelNotesText
        '
        Me.LabelNotesText.BackColor = System.Drawing.Color.White
        Me.LabelNotesText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelNotesText.ForeColor = System.Drawing.Color.Black
        Me.LabelNotesText.Location = New System.Drawing.Point(4, 16)
        Me.LabelNotesText.Name = "LabelNotesText"
        Me.LabelNotesText.Size = New System.Drawing.Size(50, 16)
        Me.LabelNotesText.TabIndex = 7
        Me.LabelNotesText.Tag = "SKIP"
        '
        'LabelNotes
        '
        Me.LabelNotes.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNotes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelNotes.Location = New System.Drawing.Point(4, 0)
        Me.LabelNotes.Name = "LabelNotes"
        Me.LabelNotes.Size = New System.Drawing.Size(204, 16)
        Me.LabelNotes.TabIndex = 6
        Me.LabelNotes.Tag = ""
        Me.LabelNotes.Text = "F2 or click here to edit, view Notes"
        Me.LabelNotes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelNotesF2image
        '
        Me.LabelNotesF2image.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNotesF2image.Image = CType(resources.GetObject("LabelNotesF2image.Image"), System.Drawing.Image)
        Me.LabelNotesF2image.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelNotesF2image.Location = New System.Drawing.Point(544, 344)
        Me.LabelNotesF2image.Name = "LabelNotesF2image"
        Me.LabelNotesF2image.Size = New System.Drawing.Size(120, 16)
        Me.LabelNotesF2image.TabIndex = 51
        Me.LabelNotesF2image.Text = "      labelNotesf2image"
        Me.LabelNotesF2image.Visible = False
        '
        'RTB7
        '
        Me.RTB7.BackColor = System.Drawing.SystemColors.Window
        Me.RTB7.ContextMenu = Me.ContextMenu1
        Me.RTB7.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB7.ForeColor = System.Drawing.Color.Black
        Me.RTB7.Location = New System.Drawing.Point(708, 304)
        Me.RTB7.Name = "RTB7"
        Me.RTB7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RTB7.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RTB7.Size = New System.Drawing.Size(68, 28)
        Me.RTB7.TabIndex = 79
        Me.RTB7.TabStop = False
        Me.RTB7.Text = "RTB7"
        Me.RTB7.Visible = False
        '
        'RTB6
        '
        Me.RTB6.BackColor = System.Drawing.SystemColors.Window
        Me.RTB6.ContextMenu = Me.ContextMenu1
        Me.RTB6.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB6.ForeColor = System.Drawing.Color.Black
        Me.RTB6.Location = New System.Drawing.Point(632, 304)
        Me.RTB6.Name = "RTB6"
        Me.RTB6.ReadOnly = True
        Me.RTB6.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RTB6.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RTB6.Size = New System.Drawing.Size(68, 28)
        Me.RTB6.TabIndex = 80
        Me.RTB6.TabStop = False
        Me.RTB6.Text = "RTB6"
        Me.RTB6.Visible = False
        '
        'LblRTB7RemainingUnits
        '
        Me.LblRTB7RemainingUnits.Location = New System.Drawing.Point(672, 336)
        Me.LblRTB7RemainingUnits.Name = "LblRTB7RemainingUnits"
        Me.LblRTB7RemainingUnits.Size = New System.Drawing.Size(92, 18)
        Me.LblRTB7RemainingUnits.TabIndex = 81
        Me.LblRTB7RemainingUnits.Text = "LblRTB7RemainingUnits"
        Me.LblRTB7RemainingUnits.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblRTB7RemainingUnits.Visible = False
        '
        'FieldsABC
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(784, 540)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.LblRTB7RemainingUnits)
        Me.Controls.Add(Me.RTB6)
        Me.Controls.Add(Me.RTB7)
        Me.Controls.Add(Me.LabelNotesF2image)
        Me.Controls.Add(Me.PanelNotes)
        Me.Controls.Add(Me.LV2)
        Me.Controls.Add(Me.LblCalcedReview)
        Me.Controls.Add(Me.TBoxNotUsed)
        Me.Controls.Add(Me.LabelDark2)
        Me.Controls.Add(Me.LabelDark1)
        Me.Controls.Add(Me.LabelF7)
        Me.Controls.Add(Me.LblCloseLV1)
        Me.Controls.Add(Me.PanelCalculated)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.PanelScreens)
        Me.Controls.Add(Me.lblDP1)
        Me.Controls.Add(Me.DP1)
        Me.Controls.Add(Me.lblNoChanges)
        Me.Controls.Add(Me.LV1)
        Me.Controls.Add(Me.LabelFuture)
        Me.Controls.Add(Me.lblF6)
        Me.Controls.Add(Me.PanelDisposal)
        Me.Controls.Add(Me.PanelAlternates)
        Me.Controls.Add(Me.PanelGL)
        Me.Controls.Add(Me.PanelCalcInfo)
        Me.Controls.Add(Me.PanelGroup)
        Me.Controls.Add(Me.PanelBasicInfo)
        Me.Controls.Add(Me.LblCalcInfo)
        Me.Controls.Add(Me.tboxDesc)
        Me.Controls.Add(Me.tboxAdditDesc)
        Me.Controls.Add(Me.lblBasicInfo)
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.LBar2)
        Me.Controls.Add(Me.LBar3)
        Me.Controls.Add(Me.LBar4)
        Me.Controls.Add(Me.LBar5)
        Me.Controls.Add(Me.LBar6)
        Me.Controls.Add(Me.LabelF3)
        Me.Controls.Add(Me.LabelTips)
        Me.Controls.Add(Me.lblAdditDesc)
        Me.Controls.Add(Me.lblNavigate)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(0, 0)
        Me.MinimumSize = New System.Drawing.Size(0, 0)
        Me.Name = "FieldsABC"
        Me.Tag = "Fie"
        Me.Text = "Field Edit screen"
        Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
        Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
        Me.Controls.SetChildIndex(Me.lblNavigate, 0)
        Me.Controls.SetChildIndex(Me.lblAdditDesc, 0)
        Me.Controls.SetChildIndex(Me.LabelTips, 0)
        Me.Controls.SetChildIndex(Me.LabelF3, 0)
        Me.Controls.SetChildIndex(Me.LBar6, 0)
        Me.Controls.SetChildIndex(Me.LBar5, 0)
        Me.Controls.SetChildIndex(Me.LBar4, 0)
        Me.Controls.SetChildIndex(Me.LBar3, 0)
        Me.Controls.SetChildIndex(Me.LBar2, 0)
        Me.Controls.SetChildIndex(Me.lblDesc, 0)
        Me.Controls.SetChildIndex(Me.lblBasicInfo, 0)
        Me.Controls.SetChildIndex(Me.tboxAdditDesc, 0)
        Me.Controls.SetChildIndex(Me.tboxDesc, 0)
        Me.Controls.SetChildIndex(Me.LblCalcInfo, 0)
        Me.Controls.SetChildIndex(Me.PanelBasicInfo, 0)
        Me.Controls.SetChildIndex(Me.PanelGroup, 0)
        Me.Controls.SetChildIndex(Me.PanelCalcInfo, 0)
        Me.Controls.SetChildIndex(Me.PanelGL, 0)
        Me.Controls.SetChildIndex(Me.PanelAlternates, 0)
        Me.Controls.SetChildIndex(Me.PanelDisposal, 0)
        Me.Controls.SetChildIndex(Me.lblF6, 0)
        Me.Controls.SetChildIndex(Me.LabelFuture, 0)
        Me.Controls.SetChildIndex(Me.LV1, 0)
        Me.Controls.SetChildIndex(Me.lblNoChanges, 0)
        Me.Controls.SetChildIndex(Me.DP1, 0)
        Me.Controls.SetChildIndex(Me.lblDP1, 0)
        Me.Controls.SetChildIndex(Me.PanelScreens, 0)
        Me.Controls.SetChildIndex(Me.RTB1, 0)
        Me.Controls.SetChildIndex(Me.PanelCalculated, 0)
        Me.Controls.SetChildIndex(Me.LblCloseLV1, 0)
        Me.Controls.SetChildIndex(Me.LabelF7, 0)
        Me.Controls.SetChildIndex(Me.LabelDark1, 0)
        Me.Controls.SetChildIndex(Me.LabelDark2, 0)
        Me.Controls.SetChildIndex(Me.TBoxNotUsed, 0)
        Me.Controls.SetChildIndex(Me.LblCalcedReview, 0)
        Me.Controls.SetChildIndex(Me.LV2, 0)
        Me.Controls.SetChildIndex(Me.PanelNotes, 0)
        Me.Controls.SetChildIndex(Me.LabelNotesF2image, 0)
        Me.Controls.SetChildIndex(Me.RTB7, 0)
        Me.Controls.SetChildIndex(Me.RTB6, 0)
        Me.Controls.SetChildIndex(Me.LblRTB7RemainingUnits, 0)
        Me.PanelProgressBarContainer.ResumeLayout(False)
        Me.qBoxGraph.ResumeLayout(False)
        Me.PanelBasicInfo.ResumeLayout(False)
        Me.PanelBasicInfo.PerformLayout()
        Me.PanelGroup.ResumeLayout(False)
        Me.PanelGroup.PerformLayout()
        Me.PanelCalculated.ResumeLayout(False)
        Me.PanelCalculated.PerformLayout()
        Me.PanelCalcInfo.ResumeLayout(False)
        Me.PanelCalcInfo.PerformLayout()
        Me.PanelGL.ResumeLayout(False)
        Me.PanelGL.PerformLayout()
        Me.PanelAlternates.ResumeLayout(False)
        Me.PanelAlternates.PerformLayout()
        Me.PanelDisposal.ResumeLayout(False)
        Me.PanelDisposal.PerformLayout()
        Me.PanelScreens.ResumeLayout(False)
        Me.PanelNotes.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
