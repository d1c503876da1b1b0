<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPictureBox
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PB1 As System.Windows.Forms.PictureBox
    Friend WithEvents PB2 As System.Windows.Forms.PictureBox
    Friend WithEvents btnF1 As System.Windows.Forms.Button
    Friend WithEvents BtnEscape As System.Windows.Forms.Button
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormPictureBox))
        Me.PB1 = New System.Windows.Forms.PictureBox()
        Me.PB2 = New System.Windows.Forms.PictureBox()
        Me.btnF1 = New System.Windows.Forms.Button()
        Me.BtnEscape = New System.Windows.Forms.Button()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'PB1
        '
        Me.PB1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PB1.Image = CType(resources.GetObject("PB1.Image"), System.Drawing.Image)
        Me.PB1.Location = New System.Drawing.Point(40, 64)
        Me.PB1.Name = "PB1"
        Me.PB1.Size = New System.Drawing.Size(272, 184)
        Me.PB1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PB1.TabIndex = 0
        Me.PB1.TabStop = False
        Me.PB1.Visible = False
        '
        'PB2
        '
        Me.PB2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PB2.Image = CType(resources.GetObject("PB2.Image"), System.Drawing.Image)
        Me.PB2.Location = New System.Drawing.Point(376, 64)
        Me.PB2.Name = "PB2"
        Me.PB2.Size = New System.Drawing.Size(280, 176)
        Me.PB2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PB2.TabIndex = 1
        Me.PB2.TabStop = False
        Me.PB2.Visible = False
        '
        'btnF1
        '
        Me.btnF1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnF1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnF1.Image = CType(resources.GetObject("btnF1.Image"), System.Drawing.Image)
        Me.btnF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnF1.Location = New System.Drawing.Point(10, 4)
        Me.btnF1.Name = "btnF1"
        Me.btnF1.Size = New System.Drawing.Size(104, 22)
        Me.btnF1.TabIndex = 2
        Me.btnF1.TabStop = False
        Me.btnF1.Text = "      Overview  F1"
        '
        'BtnEscape
        '
        Me.BtnEscape.BackColor = System.Drawing.SystemColors.ControlLight
        Me.BtnEscape.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnEscape.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnEscape.Image = CType(resources.GetObject("BtnEscape.Image"), System.Drawing.Image)
        Me.BtnEscape.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnEscape.Location = New System.Drawing.Point(672, 4)
        Me.BtnEscape.Name = "BtnEscape"
        Me.BtnEscape.Size = New System.Drawing.Size(104, 22)
        Me.BtnEscape.TabIndex = 3
        Me.BtnEscape.TabStop = False
        Me.BtnEscape.Text = "      Finished  F4"
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.Color.LightYellow
        Me.lblInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.ForeColor = System.Drawing.Color.Black
        Me.lblInfo.Location = New System.Drawing.Point(32, 304)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(664, 88)
        Me.lblInfo.TabIndex = 4
        Me.lblInfo.Tag = "SKIP"
        Me.lblInfo.Text = "lblInfo"
        Me.lblInfo.Visible = False
        '
        'FormPictureBox
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblInfo, Me.BtnEscape, Me.btnF1, Me.PB2, Me.PB1})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "FormPictureBox"
        Me.ShowInTaskbar = False
        Me.Text = "Sample"
        Me.ResumeLayout(False)

    End Sub

End Class
