''' <summary>
''' Shows the rows on the clipboard as a list, one column per TAB-separated field (MasterForm
''' qsubViewClipboard, key CLIPBOARD of ModRENLAVO.modTHRIFTYGetForm).
''' </summary>
Public Class FormViewClipboard
    Inherits System.Windows.Forms.Form

    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents btnClose As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(8, 40)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(768, 480)
        Me.ListView1.TabIndex = 1
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(688, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(88, 24)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Finished"
        '
        'FormViewClipboard
        '
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(784, 528)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "FormViewClipboard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Clipboard"
        Me.ResumeLayout(False)
    End Sub

    Private Sub FormViewClipboard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = ModForm.Icon
        ' Splitting on smFeed gives one item per row, plus a trailing empty item when the text
        ' ends in smFeed.
        Dim alRows As New ArrayList(Split(ModForm.qfunGetClipboardArray(), smFeed))
        ' Only that last empty item is dropped: two rows and a final feed count 2, not 3.
        If alRows.Count > 0 AndAlso CStr(alRows(alRows.Count - 1)) = "" Then alRows.RemoveAt(alRows.Count - 1)
        ' For example, 1234 rows shows as "Clipboard: 1,234 rows".
        Me.Text = "Clipboard: " & Format(alRows.Count, "#,##0") & " rows"
        ModListView.pfunBuildListViewUsingArray(Me, ListView1, alRows, False, False)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub FormViewClipboard_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ModForm.New22October2014_Closed(sender, e)
    End Sub

End Class
