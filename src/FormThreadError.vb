''' <summary>
''' The question of MasterForm.qfunCancelThread: smHelpFileName is the caption and
''' smHelpDescription the message. Continue goes on; Cancel (DialogResult.Cancel) stops the processing.
''' </summary>
Public Class FormThreadError
    Inherits System.Windows.Forms.Form

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' Enter maps to btnOK and Escape to btnCancel through AcceptButton and CancelButton.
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
        Me.RTB1.Size = New System.Drawing.Size(576, 312)
        Me.RTB1.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(8, 328)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(120, 26)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "&Cancel processing"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(504, 328)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 26)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "Continue"
        '
        'FormThreadError
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(592, 362)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.MinimizeBox = False
        Me.Name = "FormThreadError"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Processing information"
        Me.ResumeLayout(False)
    End Sub

    Private Sub FormError_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A blank or all-space caption keeps the title Processing information.
        If Trim(smHelpFileName) <> "" Then Me.Text = smHelpFileName
        Me.Icon = ModForm.Icon
        ' The message fills the read-only box.
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, smHelpDescription)
    End Sub


    ''' <summary>
    ''' Closing is handed on to ModForm's shared handler.
    ''' </summary>
    Private Sub FormError_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ModForm.New22October2014_Closed(sender, e)
    End Sub

End Class
