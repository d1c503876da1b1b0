<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSetupEditColumns
    Inherits RENLAVO.MasterForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LBar8 As System.Windows.Forms.Label
    Friend WithEvents LBar7 As System.Windows.Forms.Label
    Friend WithEvents Lbar5 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LBar1 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSetupEditColumns))
        Me.PanelScreens = New System.Windows.Forms.Panel
        Me.LabelF1 = New System.Windows.Forms.Label
        Me.LBar8 = New System.Windows.Forms.Label
        Me.LBar7 = New System.Windows.Forms.Label
        Me.Lbar5 = New System.Windows.Forms.Label
        Me.LabelF4 = New System.Windows.Forms.Label
        Me.LBar1 = New System.Windows.Forms.Label
        Me.LBar6 = New System.Windows.Forms.Label
        Me.LabelEsc = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.RTB1 = New System.Windows.Forms.RichTextBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.LBar2 = New System.Windows.Forms.Label
        Me.PanelProgressBarContainer.SuspendLayout()
        Me.qBoxGraph.SuspendLayout()
        Me.PanelScreens.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.Add(Me.LabelF1)
        Me.PanelScreens.Controls.Add(Me.LBar8)
        Me.PanelScreens.Controls.Add(Me.LBar7)
        Me.PanelScreens.Controls.Add(Me.Lbar5)
        Me.PanelScreens.Controls.Add(Me.LabelF4)
        Me.PanelScreens.Controls.Add(Me.LBar1)
        Me.PanelScreens.Controls.Add(Me.LBar6)
        Me.PanelScreens.Controls.Add(Me.LabelEsc)
        Me.PanelScreens.Location = New System.Drawing.Point(0, 40)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(800, 30)
        Me.PanelScreens.TabIndex = 42
        '
        'LabelF1
        '
        Me.LabelF1.BackColor = System.Drawing.Color.Transparent
        Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF1.ForeColor = System.Drawing.Color.Black
        Me.LabelF1.Image = CType(resources.GetObject("LabelF1.Image"), System.Drawing.Image)
        Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Location = New System.Drawing.Point(8, 6)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(111, 16)
        Me.LabelF1.TabIndex = 85
        Me.LabelF1.Text = "       Enlarge Help  F1"
        Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar8
        '
        Me.LBar8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar8.Location = New System.Drawing.Point(416, 0)
        Me.LBar8.Name = "LBar8"
        Me.LBar8.Size = New System.Drawing.Size(3, 26)
        Me.LBar8.TabIndex = 83
        Me.LBar8.Visible = False
        '
        'LBar7
        '
        Me.LBar7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar7.Location = New System.Drawing.Point(244, 0)
        Me.LBar7.Name = "LBar7"
        Me.LBar7.Size = New System.Drawing.Size(3, 26)
        Me.LBar7.TabIndex = 81
        Me.LBar7.Visible = False
        '
        'Lbar5
        '
        Me.Lbar5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lbar5.Location = New System.Drawing.Point(572, 0)
        Me.Lbar5.Name = "Lbar5"
        Me.Lbar5.Size = New System.Drawing.Size(3, 26)
        Me.Lbar5.TabIndex = 78
        '
        'LabelF4
        '
        Me.LabelF4.BackColor = System.Drawing.Color.Transparent
        Me.LabelF4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF4.ForeColor = System.Drawing.Color.Black
        Me.LabelF4.Image = CType(resources.GetObject("LabelF4.Image"), System.Drawing.Image)
        Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF4.Location = New System.Drawing.Point(704, 6)
        Me.LabelF4.Name = "LabelF4"
        Me.LabelF4.Size = New System.Drawing.Size(106, 16)
        Me.LabelF4.TabIndex = 77
        Me.LabelF4.Text = "      Finished  F4"
        Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar1
        '
        Me.LBar1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar1.Location = New System.Drawing.Point(122, 0)
        Me.LBar1.Name = "LBar1"
        Me.LBar1.Size = New System.Drawing.Size(3, 26)
        Me.LBar1.TabIndex = 75
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(696, 0)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 26)
        Me.LBar6.TabIndex = 74
        '
        'LabelEsc
        '
        Me.LabelEsc.BackColor = System.Drawing.Color.Transparent
        Me.LabelEsc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelEsc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEsc.ForeColor = System.Drawing.Color.Black
        Me.LabelEsc.Image = CType(resources.GetObject("LabelEsc.Image"), System.Drawing.Image)
        Me.LabelEsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Location = New System.Drawing.Point(592, 6)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(92, 16)
        Me.LabelEsc.TabIndex = 73
        Me.LabelEsc.Text = "      Escape"
        Me.LabelEsc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RTB1
        '
        Me.RTB1.BackColor = System.Drawing.Color.White
        Me.RTB1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTB1.ContextMenu = Me.ContextMenu1
        Me.RTB1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB1.Location = New System.Drawing.Point(212, 104)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(584, 62)
        Me.RTB1.TabIndex = 43
        Me.RTB1.TabStop = False
        Me.RTB1.Text = "RTB1 - backcolor = btnGoToHelp"
        '
        'TextBox1
        '
        Me.TextBox1.ContextMenu = Me.ContextMenu1
        Me.TextBox1.Location = New System.Drawing.Point(100, 80)
        Me.TextBox1.MaxLength = 120
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(588, 20)
        Me.TextBox1.TabIndex = 44
        Me.TextBox1.Text = "TextBox1"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 82)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "Columns:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(4, 104)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(200, 176)
        Me.ListView1.TabIndex = 46
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Field"
        Me.ColumnHeader1.Width = 40
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Name"
        Me.ColumnHeader2.Width = 156
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(391, 247)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 37)
        Me.LBar2.TabIndex = 56
        Me.LBar2.Visible = False
        '
        'FormSetupEditColumns
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(784, 531)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.LBar2)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.PanelScreens)
        Me.Name = "FormSetupEditColumns"
        Me.Text = "Record Listing screen columns"
        Me.Controls.SetChildIndex(Me.PanelScreens, 0)
        Me.Controls.SetChildIndex(Me.RTB1, 0)
        Me.Controls.SetChildIndex(Me.TextBox1, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.ListView1, 0)
        Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
        Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
        Me.Controls.SetChildIndex(Me.LBar2, 0)
        Me.PanelProgressBarContainer.ResumeLayout(False)
        Me.qBoxGraph.ResumeLayout(False)
        Me.PanelScreens.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
