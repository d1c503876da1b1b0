''' <summary>
''' Warning before an option setting is changed (FormVALRERELMenu.psubUserPrefs): smMsgBox(1) is
''' the caption and smHelpDescription the warning; OK goes ahead, Cancel keeps the setting.
''' </summary>
Public Class FormOPTwarn
    Inherits System.Windows.Forms.Form

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' Both buttons close the dialog through their DialogResult, and Enter and Escape map to OK and
    ''' Cancel through AcceptButton and CancelButton.
    ''' </summary>
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.RTB1 = New System.Windows.Forms.RichTextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'RTB1
        '
        Me.RTB1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RTB1.Location = New System.Drawing.Point(8, 8)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(456, 232)
        Me.RTB1.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(296, 248)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 26)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(384, 248)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 26)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'FormOPTwarn
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(472, 282)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.MinimizeBox = False
        Me.Name = "FormOPTwarn"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Settings"
        Me.ResumeLayout(False)
    End Sub

    Private Sub FormOPTwarn_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = ModForm.Icon
        ' A blank smMsgBox(1) leaves the designer caption "Settings".
        If Trim(smMsgBox(1)) <> "" Then Me.Text = smMsgBox(1)
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, smHelpDescription)
    End Sub

    Private Sub FormOPTwarn_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ModForm.New22October2014_Closed(sender, e)
    End Sub

End Class
