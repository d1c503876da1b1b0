''' <summary>
''' The help window of MasterForm.qsubQuickHelp: smHelpDescription holds a topic code (or a
''' cmChar list of codes) of ModDocumentation, or the text itself. Links in the text open their
''' topic; the text can be printed.
''' </summary>
Public Class FormHelpRTB
    Inherits System.Windows.Forms.Form

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' Index of the next entry of saPrintLines to print; it lives outside PrintPage so each new
    ''' page carries on from where the previous page stopped.
    ''' </summary>
    Private iPrintLine As Integer = 0
    Private saPrintLines() As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.RTB1 = New System.Windows.Forms.RichTextBox()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.SuspendLayout()
        '
        'RTB1
        '
        Me.RTB1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RTB1.Location = New System.Drawing.Point(8, 40)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(768, 480)
        Me.RTB1.TabIndex = 2
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(8, 8)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(88, 24)
        Me.btnPrint.TabIndex = 1
        Me.btnPrint.Text = "&Print"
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
        'FormHelpRTB
        '
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(784, 528)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "FormHelpRTB"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Help"
        Me.ResumeLayout(False)
    End Sub

    Private Sub FormHelpRTB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = ModForm.Icon
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, smHelpDescription)
        ' The caption changes only when smHelpFileName is not blank; otherwise the designer's
        ' "Help" stays.
        If Trim(smHelpFileName) <> "" Then Me.Text = "Help: " & smHelpFileName
    End Sub

    ''' <summary>
    ''' A click on a link opens the topic the link points to (smLinks by character position).
    ''' </summary>
    Private Sub RTB1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseUp
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' The character nearest the click point; smLinks is indexed by character position, so a
        ' non-blank entry there marks a character inside a link.
        Dim iIndex As Integer = RTB1.GetCharIndexFromPosition(e.Location)
        ' Any exception while checking the entry counts as "no link", so the click is simply
        ' ignored.
        Try
            If smLinks Is Nothing OrElse iIndex > UBound(smLinks) OrElse Trim(smLinks(iIndex)) = "" Then Exit Sub
        Catch
            Exit Sub
        End Try
        ModForm.qsubRTBGetNextLink(iIndex, RTB1)
    End Sub

    ''' <summary>
    ''' LinkClicked is raised for link text the RichTextBox itself detects; that text goes to
    ''' ModForm.qsubShell.
    ''' </summary>
    Private Sub RTB1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RTB1.LinkClicked
        ModForm.qsubShell(e.LinkText, "", False)
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Each element of saPrintLines is one line of the box text, and the counter restarts at 0,
        ' so a second Print starts again from the top.
        saPrintLines = Split(RTB1.Text, vbLf)
        iPrintLine = 0
        Try
            PrintDocument1.DocumentName = Me.Text
            PrintDocument1.Print()
        Catch ex As Exception
            ModForm.qsubQuickError("MASTERFORM01", "Unable to print the help text.", ex.Message)
        End Try
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim fPrint As Font = RTB1.Font
        Dim fY As Single = e.MarginBounds.Top
        Dim fLine As Single = fPrint.GetHeight(e.Graphics)
        Do While iPrintLine <= UBound(saPrintLines)
            If fY + fLine > e.MarginBounds.Bottom Then
                e.HasMorePages = True
                Exit Sub
            End If
            e.Graphics.DrawString(saPrintLines(iPrintLine), fPrint, Brushes.Black, e.MarginBounds.Left, fY)
            fY += fLine
            iPrintLine += 1
        Loop
        ' All lines are printed, so the print job ends here.
        e.HasMorePages = False
    End Sub

    Private Sub FormHelpRTB_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ModForm.New22October2014_Closed(sender, e)
    End Sub

End Class
