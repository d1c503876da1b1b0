<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMessageBox
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Tbox1 As System.Windows.Forms.TextBox
    Friend WithEvents btnYes As System.Windows.Forms.Button
    Friend WithEvents btnNo As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblsize As System.Windows.Forms.Label
    Friend WithEvents Lblprint As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMessageBox))
        Me.Tbox1 = New System.Windows.Forms.TextBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.btnYes = New System.Windows.Forms.Button
        Me.btnNo = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblsize = New System.Windows.Forms.Label
        Me.Lblprint = New System.Windows.Forms.Label
        Me.RTB1 = New System.Windows.Forms.RichTextBox
        Me.LabelPressLetter = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Tbox1
        '
        Me.Tbox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tbox1.ContextMenu = Me.ContextMenu1
        Me.Tbox1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tbox1.Location = New System.Drawing.Point(8, 152)
        Me.Tbox1.MaxLength = 650000
        Me.Tbox1.Multiline = True
        Me.Tbox1.Name = "Tbox1"
        Me.Tbox1.ReadOnly = True
        Me.Tbox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Tbox1.Size = New System.Drawing.Size(28, 16)
        Me.Tbox1.TabIndex = 99
        Me.Tbox1.TabStop = False
        Me.Tbox1.Text = "Tbox1"
        Me.Tbox1.Visible = False
        '
        'btnYes
        '
        Me.btnYes.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnYes.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnYes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnYes.Location = New System.Drawing.Point(23, 130)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(94, 22)
        Me.btnYes.TabIndex = 0
        Me.btnYes.Text = "&Yes"
        Me.btnYes.UseVisualStyleBackColor = False
        Me.btnYes.Visible = False
        '
        'btnNo
        '
        Me.btnNo.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnNo.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnNo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNo.Location = New System.Drawing.Point(119, 130)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(94, 22)
        Me.btnNo.TabIndex = 1
        Me.btnNo.Text = "&No"
        Me.btnNo.UseVisualStyleBackColor = False
        Me.btnNo.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnCancel.BackColor = System.Drawing.SystemColors.ControlLight
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(215, 130)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(94, 22)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        Me.btnCancel.Visible = False
        '
        'lblsize
        '
        Me.lblsize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblsize.BackColor = System.Drawing.Color.Transparent
        Me.lblsize.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblsize.ForeColor = System.Drawing.Color.Black
        Me.lblsize.Location = New System.Drawing.Point(280, 162)
        Me.lblsize.Name = "lblsize"
        Me.lblsize.Size = New System.Drawing.Size(44, 10)
        Me.lblsize.TabIndex = 4
        Me.lblsize.Tag = "SKIP"
        Me.lblsize.Text = "sizeable >"
        Me.lblsize.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Lblprint
        '
        Me.Lblprint.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Lblprint.BackColor = System.Drawing.Color.Transparent
        Me.Lblprint.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lblprint.ForeColor = System.Drawing.Color.Black
        Me.Lblprint.Location = New System.Drawing.Point(40, 162)
        Me.Lblprint.Name = "Lblprint"
        Me.Lblprint.Size = New System.Drawing.Size(236, 10)
        Me.Lblprint.TabIndex = 100
        Me.Lblprint.Tag = "SKIP"
        Me.Lblprint.Text = "( to view on Help screen, right click inside display area )"
        Me.Lblprint.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Lblprint.Visible = False
        '
        'RTB1
        '
        Me.RTB1.BackColor = System.Drawing.Color.White
        Me.RTB1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RTB1.BulletIndent = 15
        Me.RTB1.ContextMenu = Me.ContextMenu1
        Me.RTB1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RTB1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB1.ForeColor = System.Drawing.Color.Black
        Me.RTB1.Location = New System.Drawing.Point(0, 0)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(342, 122)
        Me.RTB1.TabIndex = 101
        Me.RTB1.TabStop = False
        Me.RTB1.Text = "RTB1"
        '
        'LabelPressLetter
        '
        Me.LabelPressLetter.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.LabelPressLetter.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelPressLetter.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPressLetter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelPressLetter.Location = New System.Drawing.Point(72, 156)
        Me.LabelPressLetter.Name = "LabelPressLetter"
        Me.LabelPressLetter.Size = New System.Drawing.Size(192, 12)
        Me.LabelPressLetter.TabIndex = 102
        Me.LabelPressLetter.Tag = ""
        Me.LabelPressLetter.Text = "click button or press keyboard first letter"
        Me.LabelPressLetter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelPressLetter.Visible = False
        '
        'FormMessageBox
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(342, 173)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.LabelPressLetter)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.Lblprint)
        Me.Controls.Add(Me.lblsize)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnNo)
        Me.Controls.Add(Me.btnYes)
        Me.Controls.Add(Me.Tbox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(350, 200)
        Me.Name = "FormMessageBox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FormMessageBox"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents LabelPressLetter As System.Windows.Forms.Label
End Class
