''' <summary>
''' The pick-a-row window of MasterForm.qfunOptionBox. smMsgBox(1) is the caption, smMsgBox(2)
''' the buttons (C Cancel, M several rows may be picked, O OK) and smHelpDescription the message,
''' optionally followed by cmChar-separated column heading and width pairs. The rows are
''' alFormOptionArray (cmChar-separated columns), or the columns of FindListView when
''' bmOptionBoxIsForFindListView. A pick returns "Y" in smMsgBox(1), the picked row indexes
''' (cmChar-separated, in the order picked) in smHelpDescription and the first column of the
''' first pick in smOptionBoxColumn1Value; Cancel or the X returns "C".
''' </summary>
Public Class FormOptionBox
    Inherits System.Windows.Forms.Form

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    ''' <summary>
    ''' Row indexes in the order the user selected them, kept in step by ItemSelectionChanged, so
    ''' the caller gets pick order rather than list order.
    ''' </summary>
    Private alPicked As New ArrayList

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.RTB1 = New System.Windows.Forms.RichTextBox()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'RTB1
        '
        Me.RTB1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RTB1.Location = New System.Drawing.Point(8, 8)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(576, 160)
        Me.RTB1.TabIndex = 3
        Me.RTB1.TabStop = False
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(8, 176)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(576, 200)
        Me.ListView1.TabIndex = 0
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(416, 384)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 26)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(504, 384)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 26)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'FormOptionBox
        '
        Me.ClientSize = New System.Drawing.Size(592, 418)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.MinimizeBox = False
        Me.Name = "FormOptionBox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Options"
        Me.ResumeLayout(False)
    End Sub

    Private Sub FormOptionBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = ModForm.Icon
        Me.Text = smMsgBox(1)
        Me.ControlBox = bFormOptionBoxHasAnX
        Dim sButtons As String = UCase(smMsgBox(2))
        ' When the window has no X, Cancel is shown even if smMsgBox(2) lacks "C", so the user
        ' always has a way out.
        btnCancel.Visible = InStr(sButtons, "C") > 0 Or Not bFormOptionBoxHasAnX
        ListView1.MultiSelect = InStr(sButtons, "M") > 0
        ' When OK is hidden, a double-click is the only way to pick.
        btnOK.Visible = ListView1.MultiSelect Or InStr(sButtons, "O") > 0

        ' saParts(0) is the message; heading and width pairs follow. For example, with 5 parts
        ' (UBound 4) the loop below runs for i = 1 and 3, and a width of 20 gives 160 pixels; a
        ' trailing heading that has no width is ignored.
        Dim saParts() As String = Split(smHelpDescription, cmChar)
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, saParts(0))

        ListView1.Columns.Clear()
        ListView1.Items.Clear()
        If bmOptionBoxIsForFindListView Then
            ListView1.Columns.Add("Column", 300, HorizontalAlignment.Left)
            For Each ch As ColumnHeader In FindListView.Columns
                ListView1.Items.Add(ch.Text)
            Next
        Else
            For i As Integer = 1 To UBound(saParts) - 1 Step 2
                ListView1.Columns.Add(saParts(i), CInt(Val(saParts(i + 1))) * 8, HorizontalAlignment.Left)
            Next
            If alFormOptionArray Is Nothing Then alFormOptionArray = New ArrayList
            For Each sRow As String In alFormOptionArray
                Dim saCells() As String = Split(sRow, cmChar)
                ' A row with more cells than headings adds untitled columns, each 540 \ cell count
                ' wide; for example, 3 cells give 180 pixels.
                Do While ListView1.Columns.Count < saCells.Length
                    ListView1.Columns.Add("", 540 \ saCells.Length, HorizontalAlignment.Left)
                Loop
                ListView1.Items.Add(New ListViewItem(saCells))
            Next
            ' A list with no headings and no rows still gets one column.
            If ListView1.Columns.Count = 0 Then ListView1.Columns.Add("", 540, HorizontalAlignment.Left)
        End If
        ' "C" is set only after loading, so closing by the X without a pick returns Cancel.
        smMsgBox(1) = "C"
    End Sub

    Private Sub ListView1_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged
        If e.IsSelected Then
            ' The Contains check keeps an index from being added twice if the event fires again
            ' for the same row.
            If Not alPicked.Contains(e.ItemIndex) Then alPicked.Add(e.ItemIndex)
        Else
            alPicked.Remove(e.ItemIndex)
        End If
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        psubPick()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        psubPick()
    End Sub

    Private Sub psubPick()
        ' With nothing picked, OK or a double-click does nothing and the window stays open.
        If alPicked.Count = 0 Then Exit Sub
        Dim saPicked(alPicked.Count - 1) As String
        For i As Integer = 0 To alPicked.Count - 1
            saPicked(i) = CStr(alPicked(i))
        Next
        smHelpDescription = Join(saPicked, cmChar)
        ' This is the first row picked, not the lowest index.
        smOptionBoxColumn1Value = ListView1.Items(CInt(alPicked(0))).Text
        smMsgBox(1) = "Y"
        ' Setting DialogResult on a modal form closes it.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        smMsgBox(1) = "C"
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub FormOptionBox_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ModForm.New22October2014_Closed(sender, e)
    End Sub

End Class
