Partial Class FormNotes
    Inherits MasterForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LabelNotes As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents LabelCharCount As System.Windows.Forms.Label
    Friend WithEvents LabelTips As System.Windows.Forms.Label
    Friend WithEvents LabelNotesText As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormNotes))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelScreens = New System.Windows.Forms.Panel()
        Me.LabelTips = New System.Windows.Forms.Label()
        Me.LabelCharCount = New System.Windows.Forms.Label()
        Me.LabelF4 = New System.Windows.Forms.Label()
        Me.LabelEsc = New System.Windows.Forms.Label()
        Me.LabelF1 = New System.Windows.Forms.Label()
        Me.LBar4 = New System.Windows.Forms.Label()
        Me.LBar6 = New System.Windows.Forms.Label()
        Me.LBar2 = New System.Windows.Forms.Label()
        Me.LabelNotes = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.LabelNotesText = New System.Windows.Forms.Label()
        Me.PanelScreens.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelTips, Me.LabelCharCount, Me.LabelF4, Me.LabelEsc, Me.LabelF1})
        Me.PanelScreens.Location = New System.Drawing.Point(0, 256)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(600, 56)
        Me.PanelScreens.TabIndex = 107
        '
        'LabelTips
        '
        Me.LabelTips.BackColor = System.Drawing.Color.Transparent
        Me.LabelTips.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelTips.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTips.ForeColor = System.Drawing.Color.Black
        Me.LabelTips.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelTips.Location = New System.Drawing.Point(132, 24)
        Me.LabelTips.Name = "LabelTips"
        Me.LabelTips.Size = New System.Drawing.Size(324, 16)
        Me.LabelTips.TabIndex = 89
        Me.LabelTips.Text = "Insert newest and most important Notes at top"
        Me.LabelTips.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelCharCount
        '
        Me.LabelCharCount.BackColor = System.Drawing.Color.Transparent
        Me.LabelCharCount.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelCharCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCharCount.ForeColor = System.Drawing.Color.Black
        Me.LabelCharCount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelCharCount.Location = New System.Drawing.Point(130, 4)
        Me.LabelCharCount.Name = "LabelCharCount"
        Me.LabelCharCount.Size = New System.Drawing.Size(248, 16)
        Me.LabelCharCount.TabIndex = 88
        Me.LabelCharCount.Text = "9999 of 9999 characters"
        Me.LabelCharCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF4
        '
        Me.LabelF4.BackColor = System.Drawing.Color.Transparent
        Me.LabelF4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF4.ForeColor = System.Drawing.Color.Black
        Me.LabelF4.Image = CType(resources.GetObject("LabelF4.Image"), System.Drawing.Bitmap)
        Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF4.Location = New System.Drawing.Point(464, 10)
        Me.LabelF4.Name = "LabelF4"
        Me.LabelF4.Size = New System.Drawing.Size(124, 16)
        Me.LabelF4.TabIndex = 85
        Me.LabelF4.Text = "       Finished  F4"
        Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelEsc
        '
        Me.LabelEsc.BackColor = System.Drawing.Color.Transparent
        Me.LabelEsc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelEsc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEsc.ForeColor = System.Drawing.Color.Black
        Me.LabelEsc.Image = CType(resources.GetObject("LabelEsc.Image"), System.Drawing.Bitmap)
        Me.LabelEsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Location = New System.Drawing.Point(464, 28)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(124, 16)
        Me.LabelEsc.TabIndex = 75
        Me.LabelEsc.Text = "      Escape"
        Me.LabelEsc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF1
        '
        Me.LabelF1.BackColor = System.Drawing.Color.Transparent
        Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF1.ForeColor = System.Drawing.Color.Black
        Me.LabelF1.Image = CType(resources.GetObject("LabelF1.Image"), System.Drawing.Bitmap)
        Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Location = New System.Drawing.Point(4, 10)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(120, 16)
        Me.LabelF1.TabIndex = 3
        Me.LabelF1.Text = "       Help Tips  F1"
        Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar4
        '
        Me.LBar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar4.Location = New System.Drawing.Point(344, 184)
        Me.LBar4.Name = "LBar4"
        Me.LBar4.Size = New System.Drawing.Size(3, 37)
        Me.LBar4.TabIndex = 87
        Me.LBar4.Visible = False
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(472, 188)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 37)
        Me.LBar6.TabIndex = 66
        Me.LBar6.Visible = False
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(116, 200)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 37)
        Me.LBar2.TabIndex = 55
        Me.LBar2.Visible = False
        '
        'LabelNotes
        '
        Me.LabelNotes.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelNotes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNotes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelNotes.Location = New System.Drawing.Point(4, 56)
        Me.LabelNotes.Name = "LabelNotes"
        Me.LabelNotes.Size = New System.Drawing.Size(544, 16)
        Me.LabelNotes.TabIndex = 108
        Me.LabelNotes.Tag = ""
        Me.LabelNotes.Text = "LabelNotes is assigned ID number and Description"
        Me.LabelNotes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox1
        '
        Me.TextBox1.AcceptsReturn = True
        Me.TextBox1.ContextMenu = Me.ContextMenu1
        Me.TextBox1.Location = New System.Drawing.Point(4, 100)
        Me.TextBox1.MaxLength = 3000
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(556, 76)
        Me.TextBox1.TabIndex = 109
        Me.TextBox1.Text = "TextBox1"
        '
        'ContextMenu1
        '
        '
        'LabelNotesText
        '
        Me.LabelNotesText.BackColor = System.Drawing.Color.White
        Me.LabelNotesText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelNotesText.ForeColor = System.Drawing.Color.Black
        Me.LabelNotesText.Location = New System.Drawing.Point(124, 204)
        Me.LabelNotesText.Name = "LabelNotesText"
        Me.LabelNotesText.Size = New System.Drawing.Size(212, 32)
        Me.LabelNotesText.TabIndex = 110
        Me.LabelNotesText.Tag = "SKIP"
        Me.LabelNotesText.Text = "added 3/14/2014 for ACR funding explanation"
        Me.LabelNotesText.Visible = False
        '
        'FormNotes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(592, 366)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LabelNotesText, Me.TextBox1, Me.LabelNotes, Me.PanelScreens, Me.LBar2, Me.LBar4, Me.LBar6})
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(0, 0)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(0, 400)
        Me.Name = "FormNotes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Notes "
        Me.PanelScreens.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
