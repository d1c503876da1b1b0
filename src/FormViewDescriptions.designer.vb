<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormViewDescriptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
    Friend WithEvents LabelF8 As System.Windows.Forms.Label
    Friend WithEvents LBar1 As System.Windows.Forms.Label
    Friend WithEvents LabelF7 As System.Windows.Forms.Label
    Friend WithEvents LabelSorting As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormViewDescriptions))
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnSelect = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.PanelScreens = New System.Windows.Forms.Panel
        Me.LabelSorting = New System.Windows.Forms.Label
        Me.LabelF7 = New System.Windows.Forms.Label
        Me.LabelEsc = New System.Windows.Forms.Label
        Me.LabelF8 = New System.Windows.Forms.Label
        Me.LBar1 = New System.Windows.Forms.Label
        Me.LBar6 = New System.Windows.Forms.Label
        Me.PanelScreens.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(0, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(800, 100)
        Me.Label1.TabIndex = 0
        Me.Label1.Tag = "SKIP"
        Me.Label1.Text = "Assigned"
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelect.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnSelect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelect.Location = New System.Drawing.Point(432, 536)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(264, 22)
        Me.btnSelect.TabIndex = 2
        Me.btnSelect.TabStop = False
        Me.btnSelect.Text = "btnSelect - Leave here for Enabled stuff"
        Me.btnSelect.UseVisualStyleBackColor = False
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ListView1.AutoArrange = False
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView1.ContextMenu = Me.ContextMenu1
        Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.Color.Black
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(0, 146)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(791, 176)
        Me.ListView1.TabIndex = 1
        Me.ListView1.TabStop = False
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "General Ledger Number"
        Me.ColumnHeader1.Width = 250
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "GL Account Name"
        Me.ColumnHeader2.Width = 650
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.Add(Me.LabelSorting)
        Me.PanelScreens.Controls.Add(Me.LabelF7)
        Me.PanelScreens.Controls.Add(Me.LabelEsc)
        Me.PanelScreens.Controls.Add(Me.LabelF8)
        Me.PanelScreens.Location = New System.Drawing.Point(0, 0)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(800, 36)
        Me.PanelScreens.TabIndex = 40
        '
        'LabelSorting
        '
        Me.LabelSorting.BackColor = System.Drawing.SystemColors.Control
        Me.LabelSorting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelSorting.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSorting.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelSorting.Location = New System.Drawing.Point(384, 2)
        Me.LabelSorting.Name = "LabelSorting"
        Me.LabelSorting.Size = New System.Drawing.Size(136, 28)
        Me.LabelSorting.TabIndex = 78
        Me.LabelSorting.Tag = "HOT"
        Me.LabelSorting.Text = "LabelSorting"
        Me.LabelSorting.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelSorting.Visible = False
        '
        'LabelF7
        '
        Me.LabelF7.BackColor = System.Drawing.Color.Transparent
        Me.LabelF7.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF7.ForeColor = System.Drawing.Color.Black
        Me.LabelF7.Image = CType(resources.GetObject("LabelF7.Image"), System.Drawing.Image)
        Me.LabelF7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF7.Location = New System.Drawing.Point(652, 8)
        Me.LabelF7.Name = "LabelF7"
        Me.LabelF7.Size = New System.Drawing.Size(132, 16)
        Me.LabelF7.TabIndex = 76
        Me.LabelF7.Text = "       Copy selected  F7"
        Me.LabelF7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelEsc
        '
        Me.LabelEsc.BackColor = System.Drawing.Color.Transparent
        Me.LabelEsc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelEsc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEsc.ForeColor = System.Drawing.Color.Black
        Me.LabelEsc.Image = CType(resources.GetObject("LabelEsc.Image"), System.Drawing.Image)
        Me.LabelEsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Location = New System.Drawing.Point(544, 8)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(76, 16)
        Me.LabelEsc.TabIndex = 73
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
        Me.LabelF8.Location = New System.Drawing.Point(4, 8)
        Me.LabelF8.Name = "LabelF8"
        Me.LabelF8.Size = New System.Drawing.Size(256, 16)
        Me.LabelF8.TabIndex = 57
        Me.LabelF8.Text = "       Add/edit/sort Descriptions  F8"
        Me.LabelF8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar1
        '
        Me.LBar1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar1.Location = New System.Drawing.Point(153, 406)
        Me.LBar1.Name = "LBar1"
        Me.LBar1.Size = New System.Drawing.Size(3, 37)
        Me.LBar1.TabIndex = 75
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(259, 415)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 37)
        Me.LBar6.TabIndex = 74
        Me.LBar6.Visible = False
        '
        'FormViewDescriptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.PanelScreens)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LBar1)
        Me.Controls.Add(Me.LBar6)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "FormViewDescriptions"
        Me.ShowInTaskbar = False
        Me.Text = "Select an item from the Description file"
        Me.PanelScreens.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
