<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSort
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lboxData As System.Windows.Forms.ListBox
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormSort))
        Me.Label1 = New System.Windows.Forms.Label
        Me.lboxData = New System.Windows.Forms.ListBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.btnSelect = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnrev = New System.Windows.Forms.Button
        Me.PanelScreens = New System.Windows.Forms.Panel
        Me.LBar6 = New System.Windows.Forms.Label
        Me.LabelEsc = New System.Windows.Forms.Label
        Me.LabelF1 = New System.Windows.Forms.Label
        Me.PanelScreens.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.DimGray
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label1.Location = New System.Drawing.Point(0, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(233, 22)
        Me.Label1.TabIndex = 1
        Me.Label1.Tag = "DARK"
        Me.Label1.Text = "Assigned"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lboxData
        '
        Me.lboxData.BackColor = System.Drawing.Color.White
        Me.lboxData.ContextMenu = Me.ContextMenu1
        Me.lboxData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lboxData.ForeColor = System.Drawing.Color.Black
        Me.lboxData.Location = New System.Drawing.Point(0, 60)
        Me.lboxData.Name = "lboxData"
        Me.lboxData.Size = New System.Drawing.Size(232, 147)
        Me.lboxData.TabIndex = 2
        Me.lboxData.UseTabStops = False
        '
        'ContextMenu1
        '
        '
        'btnSelect
        '
        Me.btnSelect.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnSelect.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnSelect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelect.Image = CType(resources.GetObject("btnSelect.Image"), System.Drawing.Image)
        Me.btnSelect.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.btnSelect.Location = New System.Drawing.Point(248, 38)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(280, 86)
        Me.btnSelect.TabIndex = 3
        Me.btnSelect.TabStop = False
        Me.btnSelect.Text = "Click or press Enter to:"
        Me.btnSelect.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'btnrev
        '
        Me.btnrev.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnrev.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnrev.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnrev.Image = CType(resources.GetObject("btnrev.Image"), System.Drawing.Image)
        Me.btnrev.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.btnrev.Location = New System.Drawing.Point(248, 125)
        Me.btnrev.Name = "btnrev"
        Me.btnrev.Size = New System.Drawing.Size(280, 82)
        Me.btnrev.TabIndex = 5
        Me.btnrev.TabStop = False
        Me.btnrev.Text = "High to Low"
        Me.btnrev.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.AddRange(New System.Windows.Forms.Control() {Me.LBar6, Me.LabelEsc, Me.LabelF1})
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(530, 36)
        Me.PanelScreens.TabIndex = 39
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(695, 1)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 37)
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
        Me.LabelEsc.Location = New System.Drawing.Point(432, 8)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(92, 16)
        Me.LabelEsc.TabIndex = 73
        Me.LabelEsc.Text = "      Escape"
        Me.LabelEsc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF1
        '
        Me.LabelF1.BackColor = System.Drawing.Color.Transparent
        Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF1.ForeColor = System.Drawing.Color.Black
        Me.LabelF1.Image = CType(resources.GetObject("LabelF1.Image"), System.Drawing.Image)
        Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Location = New System.Drawing.Point(1, 8)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(95, 16)
        Me.LabelF1.TabIndex = 3
        Me.LabelF1.Text = "       Help  F1"
        Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormSort
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(530, 227)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.PanelScreens, Me.btnrev, Me.btnSelect, Me.lboxData, Me.Label1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSort"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sort Records"
        Me.PanelScreens.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnrev As System.Windows.Forms.Button
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
End Class
