<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCustomTrinity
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelScreens = New System.Windows.Forms.Panel()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.PanelProgressBarContainer.SuspendLayout()
        Me.qBoxGraph.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.Gray
        Me.PanelScreens.Location = New System.Drawing.Point(103, 268)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(485, 63)
        Me.PanelScreens.TabIndex = 39
        Me.PanelScreens.Visible = False
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(332, 119)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(121, 100)
        Me.ListView1.TabIndex = 40
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.Visible = False
        '
        'FormCustomTrinity
        '
        Me.ClientSize = New System.Drawing.Size(784, 456)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.PanelScreens)
        Me.Name = "FormCustomTrinity"
        Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
        Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
        Me.Controls.SetChildIndex(Me.PanelScreens, 0)
        Me.Controls.SetChildIndex(Me.ListView1, 0)
        Me.PanelProgressBarContainer.ResumeLayout(False)
        Me.qBoxGraph.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
End Class
