Partial Public Class FormDescriptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DG1 As System.Windows.Forms.DataGrid
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LBar1 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents Lbar4 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents LabelF6 As System.Windows.Forms.Label
    Friend WithEvents LBar5 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LabelF7 As System.Windows.Forms.Label
    Friend WithEvents LabelF8 As System.Windows.Forms.Label
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
    Friend WithEvents LblCloseHelp As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDescriptions))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.DG1 = New System.Windows.Forms.DataGrid()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.RTB1 = New System.Windows.Forms.RichTextBox()
        Me.PanelScreens = New System.Windows.Forms.Panel()
        Me.LabelEsc = New System.Windows.Forms.Label()
        Me.LabelF8 = New System.Windows.Forms.Label()
        Me.LabelF7 = New System.Windows.Forms.Label()
        Me.LabelF4 = New System.Windows.Forms.Label()
        Me.LabelF6 = New System.Windows.Forms.Label()
        Me.LabelF5 = New System.Windows.Forms.Label()
        Me.LabelF3 = New System.Windows.Forms.Label()
        Me.LabelF2 = New System.Windows.Forms.Label()
        Me.LabelF1 = New System.Windows.Forms.Label()
        Me.LBar6 = New System.Windows.Forms.Label()
        Me.LBar5 = New System.Windows.Forms.Label()
        Me.Lbar4 = New System.Windows.Forms.Label()
        Me.LBar1 = New System.Windows.Forms.Label()
        Me.LBar2 = New System.Windows.Forms.Label()
        Me.LblCloseHelp = New System.Windows.Forms.Label()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        CType(Me.DG1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelScreens.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.ContextMenu = Me.ContextMenu1
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(488, 500)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 32)
        Me.Label1.TabIndex = 2
        Me.Label1.Tag = "SKIP"
        Me.Label1.Text = "Assigned"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.UseMnemonic = False
        Me.Label1.Visible = False
        '
        'DG1
        '
        Me.DG1.AllowSorting = False
        Me.DG1.BackgroundColor = System.Drawing.Color.Gray
        Me.DG1.CaptionText = "Updating Descriptions"
        Me.DG1.CaptionVisible = False
        Me.DG1.DataMember = ""
        Me.DG1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DG1.Location = New System.Drawing.Point(0, 49)
        Me.DG1.Name = "DG1"
        Me.DG1.RowHeaderWidth = 10
        Me.DG1.Size = New System.Drawing.Size(496, 440)
        Me.DG1.TabIndex = 0
        Me.DG1.Tag = "SKIP"
        '
        'RTB1
        '
        Me.RTB1.BackColor = System.Drawing.Color.White
        Me.RTB1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTB1.ContextMenu = Me.ContextMenu1
        Me.RTB1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB1.Location = New System.Drawing.Point(496, 51)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(302, 439)
        Me.RTB1.TabIndex = 26
        Me.RTB1.TabStop = False
        Me.RTB1.Text = "RTB1"
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.Add(Me.LabelEsc)
        Me.PanelScreens.Controls.Add(Me.LabelF8)
        Me.PanelScreens.Controls.Add(Me.LabelF7)
        Me.PanelScreens.Controls.Add(Me.LabelF4)
        Me.PanelScreens.Controls.Add(Me.LabelF6)
        Me.PanelScreens.Controls.Add(Me.LabelF5)
        Me.PanelScreens.Controls.Add(Me.LabelF3)
        Me.PanelScreens.Controls.Add(Me.LabelF2)
        Me.PanelScreens.Controls.Add(Me.LabelF1)
        Me.PanelScreens.Location = New System.Drawing.Point(0, 0)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(800, 50)
        Me.PanelScreens.TabIndex = 27
        '
        'LabelEsc
        '
        Me.LabelEsc.BackColor = System.Drawing.Color.Transparent
        Me.LabelEsc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelEsc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEsc.ForeColor = System.Drawing.Color.Black
        Me.LabelEsc.Image = CType(resources.GetObject("LabelEsc.Image"), System.Drawing.Image)
        Me.LabelEsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Location = New System.Drawing.Point(696, 26)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(92, 16)
        Me.LabelEsc.TabIndex = 77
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
        Me.LabelF8.Location = New System.Drawing.Point(428, 28)
        Me.LabelF8.Name = "LabelF8"
        Me.LabelF8.Size = New System.Drawing.Size(264, 16)
        Me.LabelF8.TabIndex = 76
        Me.LabelF8.Text = "      Paste Descriptions from a spreadsheet  F8"
        Me.LabelF8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF7
        '
        Me.LabelF7.BackColor = System.Drawing.Color.Transparent
        Me.LabelF7.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF7.ForeColor = System.Drawing.Color.Black
        Me.LabelF7.Image = CType(resources.GetObject("LabelF7.Image"), System.Drawing.Image)
        Me.LabelF7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF7.Location = New System.Drawing.Point(428, 2)
        Me.LabelF7.Name = "LabelF7"
        Me.LabelF7.Size = New System.Drawing.Size(264, 16)
        Me.LabelF7.TabIndex = 75
        Me.LabelF7.Text = "      Copy Descriptions to a spreadsheet  F7"
        Me.LabelF7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF4
        '
        Me.LabelF4.BackColor = System.Drawing.Color.Transparent
        Me.LabelF4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF4.ForeColor = System.Drawing.Color.Black
        Me.LabelF4.Image = CType(resources.GetObject("LabelF4.Image"), System.Drawing.Image)
        Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF4.Location = New System.Drawing.Point(696, 2)
        Me.LabelF4.Name = "LabelF4"
        Me.LabelF4.Size = New System.Drawing.Size(96, 16)
        Me.LabelF4.TabIndex = 73
        Me.LabelF4.Text = "      Finished  F4"
        Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF6
        '
        Me.LabelF6.BackColor = System.Drawing.Color.Transparent
        Me.LabelF6.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF6.ForeColor = System.Drawing.Color.Black
        Me.LabelF6.Image = CType(resources.GetObject("LabelF6.Image"), System.Drawing.Image)
        Me.LabelF6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF6.Location = New System.Drawing.Point(216, 28)
        Me.LabelF6.Name = "LabelF6"
        Me.LabelF6.Size = New System.Drawing.Size(207, 16)
        Me.LabelF6.TabIndex = 63
        Me.LabelF6.Text = "      Sort by Description  F6"
        Me.LabelF6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF5
        '
        Me.LabelF5.BackColor = System.Drawing.Color.Transparent
        Me.LabelF5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF5.ForeColor = System.Drawing.Color.Black
        Me.LabelF5.Image = CType(resources.GetObject("LabelF5.Image"), System.Drawing.Image)
        Me.LabelF5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF5.Location = New System.Drawing.Point(216, 2)
        Me.LabelF5.Name = "LabelF5"
        Me.LabelF5.Size = New System.Drawing.Size(207, 16)
        Me.LabelF5.TabIndex = 61
        Me.LabelF5.Text = "      Sort by General Ledger Number  F5"
        Me.LabelF5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF3
        '
        Me.LabelF3.BackColor = System.Drawing.Color.Transparent
        Me.LabelF3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF3.ForeColor = System.Drawing.Color.Black
        Me.LabelF3.Image = CType(resources.GetObject("LabelF3.Image"), System.Drawing.Image)
        Me.LabelF3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF3.Location = New System.Drawing.Point(1, 28)
        Me.LabelF3.Name = "LabelF3"
        Me.LabelF3.Size = New System.Drawing.Size(195, 16)
        Me.LabelF3.TabIndex = 57
        Me.LabelF3.Text = "       Print Descriptions  F3"
        Me.LabelF3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF2
        '
        Me.LabelF2.BackColor = System.Drawing.Color.Transparent
        Me.LabelF2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF2.ForeColor = System.Drawing.Color.Black
        Me.LabelF2.Image = CType(resources.GetObject("LabelF2.Image"), System.Drawing.Image)
        Me.LabelF2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF2.Location = New System.Drawing.Point(120, 2)
        Me.LabelF2.Name = "LabelF2"
        Me.LabelF2.Size = New System.Drawing.Size(92, 16)
        Me.LabelF2.TabIndex = 54
        Me.LabelF2.Text = "       Edit Add  F2"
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
        Me.LabelF1.Location = New System.Drawing.Point(1, 2)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(115, 16)
        Me.LabelF1.TabIndex = 3
        Me.LabelF1.Text = "       Enlarge Help  F1"
        Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(308, 504)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 45)
        Me.LBar6.TabIndex = 74
        Me.LBar6.Visible = False
        '
        'LBar5
        '
        Me.LBar5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar5.Location = New System.Drawing.Point(256, 512)
        Me.LBar5.Name = "LBar5"
        Me.LBar5.Size = New System.Drawing.Size(3, 45)
        Me.LBar5.TabIndex = 64
        Me.LBar5.Visible = False
        '
        'Lbar4
        '
        Me.Lbar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lbar4.Location = New System.Drawing.Point(212, 516)
        Me.Lbar4.Name = "Lbar4"
        Me.Lbar4.Size = New System.Drawing.Size(4, 45)
        Me.Lbar4.TabIndex = 60
        Me.Lbar4.Visible = False
        '
        'LBar1
        '
        Me.LBar1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar1.Location = New System.Drawing.Point(-16, 540)
        Me.LBar1.Name = "LBar1"
        Me.LBar1.Size = New System.Drawing.Size(208, 2)
        Me.LBar1.TabIndex = 55
        Me.LBar1.Visible = False
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(44, 508)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 22)
        Me.LBar2.TabIndex = 56
        Me.LBar2.Visible = False
        '
        'LblCloseHelp
        '
        Me.LblCloseHelp.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LblCloseHelp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblCloseHelp.Location = New System.Drawing.Point(376, 508)
        Me.LblCloseHelp.Name = "LblCloseHelp"
        Me.LblCloseHelp.Size = New System.Drawing.Size(68, 28)
        Me.LblCloseHelp.TabIndex = 31
        Me.LblCloseHelp.Text = "Click to narrow Help"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "View"
        '
        'FormDescriptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(792, 565)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.LblCloseHelp)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.PanelScreens)
        Me.Controls.Add(Me.DG1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LBar2)
        Me.Controls.Add(Me.LBar1)
        Me.Controls.Add(Me.Lbar4)
        Me.Controls.Add(Me.LBar5)
        Me.Controls.Add(Me.LBar6)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu1
        Me.Name = "FormDescriptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Editing Description items"
        CType(Me.DG1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelScreens.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
