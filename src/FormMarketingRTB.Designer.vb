Partial Class FormMarketingRTB
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MyRTB As System.Windows.Forms.RichTextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.MyRTB = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'MyRTB
        '
        Me.MyRTB.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MyRTB.ContextMenu = Me.ContextMenu1
        Me.MyRTB.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MyRTB.Location = New System.Drawing.Point(72, 60)
        Me.MyRTB.Name = "MyRTB"
        Me.MyRTB.Size = New System.Drawing.Size(100, 96)
        Me.MyRTB.TabIndex = 0
        Me.MyRTB.Text = ""
        '
        'FormMarketingRTB
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(260, 184)
        Me.ContextMenu = Me.ContextMenu1
        Me.ControlBox = False
        Me.Controls.Add(Me.MyRTB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "FormMarketingRTB"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub

End Class
