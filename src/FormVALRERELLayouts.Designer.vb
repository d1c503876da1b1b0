<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVALRERELLayouts
    Inherits RENLAVO.MasterForm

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormVALRERELLayouts))
        Me.PanelScreens = New System.Windows.Forms.Panel
        Me.LabelF5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.LabelF4 = New System.Windows.Forms.Label
        Me.LabelExplain = New System.Windows.Forms.Label
        Me.LBar6 = New System.Windows.Forms.Label
        Me.LBar2 = New System.Windows.Forms.Label
        Me.LabelEsc = New System.Windows.Forms.Label
        Me.LabelF1 = New System.Windows.Forms.Label
        Me.LBar4 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.PBBonds = New System.Windows.Forms.PictureBox
        Me.PBDealer = New System.Windows.Forms.PictureBox
        Me.PB0 = New System.Windows.Forms.PictureBox
        Me.Label0 = New System.Windows.Forms.Label
        Me.PBLoans = New System.Windows.Forms.PictureBox
        Me.PBBalloon = New System.Windows.Forms.PictureBox
        Me.PBBondsIRR = New System.Windows.Forms.PictureBox
        Me.LabelUnusedColumns = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.PB6 = New System.Windows.Forms.PictureBox
        Me.PB8 = New System.Windows.Forms.PictureBox
        Me.PanelScreens.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelF5, Me.Label3, Me.Label2, Me.Label1, Me.LabelF4})
        Me.PanelScreens.Location = New System.Drawing.Point(0, 324)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(800, 60)
        Me.PanelScreens.TabIndex = 106
        '
        'LabelF5
        '
        Me.LabelF5.BackColor = System.Drawing.Color.Transparent
        Me.LabelF5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF5.ForeColor = System.Drawing.Color.Black
        Me.LabelF5.Image = CType(resources.GetObject("LabelF5.Image"), System.Drawing.Bitmap)
        Me.LabelF5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF5.Location = New System.Drawing.Point(8, 8)
        Me.LabelF5.Name = "LabelF5"
        Me.LabelF5.Size = New System.Drawing.Size(180, 16)
        Me.LabelF5.TabIndex = 93
        Me.LabelF5.Text = "       Open Layouts.xls  F5"
        Me.LabelF5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Navy
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label3.Location = New System.Drawing.Point(12, 38)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(752, 16)
        Me.Label3.TabIndex = 92
        Me.Label3.Tag = "SKIP"
        Me.Label3.Text = "Replaced with application name .........."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Navy
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label2.Location = New System.Drawing.Point(206, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(380, 18)
        Me.Label2.TabIndex = 91
        Me.Label2.Tag = "SKIP"
        Me.Label2.Text = "Column layout and data value requirements for"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.Location = New System.Drawing.Point(206, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(380, 18)
        Me.Label1.TabIndex = 90
        Me.Label1.Tag = "SKIP"
        Me.Label1.Text = "Financial Data"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelF4
        '
        Me.LabelF4.BackColor = System.Drawing.Color.Transparent
        Me.LabelF4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF4.ForeColor = System.Drawing.Color.Black
        Me.LabelF4.Image = CType(resources.GetObject("LabelF4.Image"), System.Drawing.Bitmap)
        Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF4.Location = New System.Drawing.Point(650, 8)
        Me.LabelF4.Name = "LabelF4"
        Me.LabelF4.Size = New System.Drawing.Size(136, 16)
        Me.LabelF4.TabIndex = 85
        Me.LabelF4.Text = "       Finished  F4"
        Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelExplain
        '
        Me.LabelExplain.BackColor = System.Drawing.Color.Transparent
        Me.LabelExplain.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelExplain.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelExplain.ForeColor = System.Drawing.Color.Black
        Me.LabelExplain.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelExplain.Location = New System.Drawing.Point(316, 392)
        Me.LabelExplain.Name = "LabelExplain"
        Me.LabelExplain.Size = New System.Drawing.Size(124, 36)
        Me.LabelExplain.TabIndex = 89
        Me.LabelExplain.Text = "Samples can also be found in Layouts2008Feb.xls"
        Me.LabelExplain.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelExplain.Visible = False
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(648, 400)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 59)
        Me.LBar6.TabIndex = 66
        Me.LBar6.Visible = False
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(128, 428)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 59)
        Me.LBar2.TabIndex = 55
        Me.LBar2.Visible = False
        '
        'LabelEsc
        '
        Me.LabelEsc.BackColor = System.Drawing.Color.Transparent
        Me.LabelEsc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelEsc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEsc.ForeColor = System.Drawing.Color.Black
        Me.LabelEsc.Image = CType(resources.GetObject("LabelEsc.Image"), System.Drawing.Bitmap)
        Me.LabelEsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Location = New System.Drawing.Point(572, 432)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(68, 16)
        Me.LabelEsc.TabIndex = 75
        Me.LabelEsc.Text = "      Escape"
        Me.LabelEsc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Visible = False
        '
        'LabelF1
        '
        Me.LabelF1.BackColor = System.Drawing.Color.Transparent
        Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF1.ForeColor = System.Drawing.Color.Black
        Me.LabelF1.Image = CType(resources.GetObject("LabelF1.Image"), System.Drawing.Bitmap)
        Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Location = New System.Drawing.Point(16, 428)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(110, 16)
        Me.LabelF1.TabIndex = 3
        Me.LabelF1.Text = "       Help  F1"
        Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Visible = False
        '
        'LBar4
        '
        Me.LBar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar4.Location = New System.Drawing.Point(428, 452)
        Me.LBar4.Name = "LBar4"
        Me.LBar4.Size = New System.Drawing.Size(3, 37)
        Me.LBar4.TabIndex = 87
        Me.LBar4.Visible = False
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ListView1.ContextMenu = Me.ContextMenu1
        Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.Color.Black
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(156, 408)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(136, 72)
        Me.ListView1.TabIndex = 107
        Me.ListView1.TabStop = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        Me.ListView1.Visible = False
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ListView not in use"
        Me.ColumnHeader1.Width = 170
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Purpose"
        Me.ColumnHeader2.Width = 700
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "No."
        Me.ColumnHeader3.Width = 30
        '
        'PBBonds
        '
        Me.PBBonds.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PBBonds.Location = New System.Drawing.Point(460, 292)
        Me.PBBonds.Name = "PBBonds"
        Me.PBBonds.Size = New System.Drawing.Size(116, 28)
        Me.PBBonds.TabIndex = 108
        Me.PBBonds.TabStop = False
        Me.PBBonds.Visible = False
        '
        'PBDealer
        '
        Me.PBDealer.Image = CType(resources.GetObject("PBDealer.Image"), System.Drawing.Bitmap)
        Me.PBDealer.Location = New System.Drawing.Point(324, 296)
        Me.PBDealer.Name = "PBDealer"
        Me.PBDealer.Size = New System.Drawing.Size(100, 24)
        Me.PBDealer.TabIndex = 109
        Me.PBDealer.TabStop = False
        Me.PBDealer.Visible = False
        '
        'PB0
        '
        Me.PB0.Location = New System.Drawing.Point(476, 100)
        Me.PB0.Name = "PB0"
        Me.PB0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PB0.TabIndex = 110
        Me.PB0.TabStop = False
        '
        'Label0
        '
        Me.Label0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label0.Location = New System.Drawing.Point(388, 92)
        Me.Label0.Name = "Label0"
        Me.Label0.Size = New System.Drawing.Size(216, 64)
        Me.Label0.TabIndex = 111
        Me.Label0.Text = "Contains PB0"
        '
        'PBLoans
        '
        Me.PBLoans.Image = CType(resources.GetObject("PBLoans.Image"), System.Drawing.Bitmap)
        Me.PBLoans.Location = New System.Drawing.Point(24, 288)
        Me.PBLoans.Name = "PBLoans"
        Me.PBLoans.Size = New System.Drawing.Size(100, 24)
        Me.PBLoans.TabIndex = 112
        Me.PBLoans.TabStop = False
        Me.PBLoans.Visible = False
        '
        'PBBalloon
        '
        Me.PBBalloon.Image = CType(resources.GetObject("PBBalloon.Image"), System.Drawing.Bitmap)
        Me.PBBalloon.Location = New System.Drawing.Point(172, 288)
        Me.PBBalloon.Name = "PBBalloon"
        Me.PBBalloon.Size = New System.Drawing.Size(100, 24)
        Me.PBBalloon.TabIndex = 113
        Me.PBBalloon.TabStop = False
        Me.PBBalloon.Visible = False
        '
        'PBBondsIRR
        '
        Me.PBBondsIRR.Image = CType(resources.GetObject("PBBondsIRR.Image"), System.Drawing.Bitmap)
        Me.PBBondsIRR.Location = New System.Drawing.Point(592, 284)
        Me.PBBondsIRR.Name = "PBBondsIRR"
        Me.PBBondsIRR.Size = New System.Drawing.Size(100, 24)
        Me.PBBondsIRR.TabIndex = 114
        Me.PBBondsIRR.TabStop = False
        Me.PBBondsIRR.Visible = False
        '
        'LabelUnusedColumns
        '
        Me.LabelUnusedColumns.BackColor = System.Drawing.Color.Transparent
        Me.LabelUnusedColumns.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelUnusedColumns.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUnusedColumns.ForeColor = System.Drawing.Color.Black
        Me.LabelUnusedColumns.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelUnusedColumns.Location = New System.Drawing.Point(20, 218)
        Me.LabelUnusedColumns.Name = "LabelUnusedColumns"
        Me.LabelUnusedColumns.Size = New System.Drawing.Size(436, 14)
        Me.LabelUnusedColumns.TabIndex = 115
        Me.LabelUnusedColumns.Text = "Currently unused columns may be used in future releases"
        Me.LabelUnusedColumns.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelUnusedColumns.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'PB6
        '
        Me.PB6.Image = CType(resources.GetObject("PB6.Image"), System.Drawing.Bitmap)
        Me.PB6.Location = New System.Drawing.Point(160, 240)
        Me.PB6.Name = "PB6"
        Me.PB6.Size = New System.Drawing.Size(100, 24)
        Me.PB6.TabIndex = 116
        Me.PB6.TabStop = False
        Me.PB6.Visible = False
        '
        'PB8
        '
        Me.PB8.Image = CType(resources.GetObject("PB8.Image"), System.Drawing.Bitmap)
        Me.PB8.Location = New System.Drawing.Point(428, 244)
        Me.PB8.Name = "PB8"
        Me.PB8.Size = New System.Drawing.Size(100, 24)
        Me.PB8.TabIndex = 118
        Me.PB8.TabStop = False
        Me.PB8.Visible = False
        '
        'FormVALRERELLayouts
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(788, 473)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PB8, Me.PB6, Me.LabelUnusedColumns, Me.PBBondsIRR, Me.PBBalloon, Me.PBLoans, Me.PB0, Me.Label0, Me.PBDealer, Me.PBBonds, Me.ListView1, Me.PanelScreens, Me.LBar4, Me.LabelF1, Me.LabelEsc, Me.LBar6, Me.LBar2, Me.LabelExplain})
        Me.Name = "FormVALRERELLayouts"
        Me.PanelScreens.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LabelExplain As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PB0 As System.Windows.Forms.PictureBox
    Friend WithEvents PBBonds As System.Windows.Forms.PictureBox
    Friend WithEvents PBDealer As System.Windows.Forms.PictureBox
    Friend WithEvents Label0 As System.Windows.Forms.Label
    Friend WithEvents PBLoans As System.Windows.Forms.PictureBox
    Friend WithEvents PBBalloon As System.Windows.Forms.PictureBox
    Friend WithEvents PBBondsIRR As System.Windows.Forms.PictureBox
    Friend WithEvents LabelUnusedColumns As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PB6 As System.Windows.Forms.PictureBox
    Friend WithEvents PB8 As System.Windows.Forms.PictureBox
End Class
