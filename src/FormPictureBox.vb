''' <summary>
''' Shows one of two report pictures on screen, chosen by imPictureBoxNumber, which the opener must
''' set before showing the form because Load reads it to pick the PictureBox, the title suffix and
''' the help topic. Load sizes the form through ModForm, places the chosen picture below the F1
''' button, centers it and lines the buttons up with its edges. For picture 2 it also adds an
''' explanatory label. Escape, F4 and F1 are routed to the button handlers, and the escape button
''' ends the dialog with DialogResult OK.
''' </summary>
Public Class FormPictureBox
    Dim pb As PictureBox
    Friend imPictureBoxNumber As Integer 'which picture the opener asks for: 1 allocation report, 2 projections report

    Private Sub FormPictureBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call ModForm.qsubSetFormSizes(Me)

        ' salPage is shared outside this form; it briefly holds this form's controls for
        ' qsubSetControls and is then reset to an empty list, so later readers find nothing left
        ' over.
        salPage = New ArrayList
        salPage.AddRange(Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        ' Moving the top up by the menu height and growing the height by the same amount keeps the
        ' bottom edge fixed; with top 100, height 600 and a 20 px menu, this gives top 80 and
        ' height 620, still ending at 700.
        iMyFormTop = iMyFormTop - SystemInformation.MenuHeight
        iMyFormHeight = iMyFormHeight + SystemInformation.MenuHeight

        Height = iMyFormHeight

        Select Case imPictureBoxNumber
            Case 1
                pb = PB1
                Text = Text & " Allocation Software view report on screen"
            Case 2
                pb = PB2
                Text = Text & " Future Projections view report on screen"
        End Select

        With pb
            .Width = Width - 20
            .Top = btnF1.Top + btnF1.Height + 4
            .BorderStyle = BorderStyle.Fixed3D
            ' AutoSize resizes the box to its image, overriding the width set above, so the
            ' centering below uses the image width.
            .SizeMode = PictureBoxSizeMode.AutoSize
            .Visible = True
        End With

        ' With MaximumSize.Width 1024 and a picture 800 wide, Left is 112.
        pb.Left = Convert.ToInt32((MaximumSize.Width - pb.Width) / 2)
        btnF1.Left = pb.Left
        ' This puts the escape button's right edge on the picture's right edge.
        BtnEscape.Left = pb.Left + pb.Width - BtnEscape.Width

        Dim sm As String
        If imPictureBoxNumber = 2 Then
            sm = "Projections can also be displayed at a Subtotal level, such as each General Ledger Debit account, Credit Account and even Type." & smFeed
            sm = sm & smFeed
            sm = sm & "Records that mature prior to the end of a Projection Period can be Renewed.  Renewal Amounts can be adjusted by a +/- % factor." & smFeed
            sm = sm & smFeed
            sm = sm & "To incorporate next year's planned acquisitions, temporarily create one or more records, even if gross Amounts for average terms.  Use Begin Dates equal to next budget year months, at which point and thereafter their " & modAmoType & " impact will be combined with existing records." & smFeed
            With lblInfo
                .Text = sm
                .Left = pb.Left
                ' This places the label 4 px above the bottom of the adjusted form height.
                .Top = iMyFormHeight - (lblInfo.Height + 4)
                .BringToFront()
                .Width = pb.Width
                .Visible = True
            End With
        End If

        With Me.ToolTip1
            .SetToolTip(Me.btnF1, " Click to open the Help system regarding this Option. ")
            .SetToolTip(Me.BtnEscape, " Click to close and return to Software Options screen. ")
        End With
        ' Any exception while maximizing is ignored and the form keeps its set size.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MasterPPQ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case "27", "115" ' Escape, F4
                Call BtnEscape_Click(BtnEscape, System.EventArgs.Empty)
            Case "112" ' F1
                ' The handler ignores the sender, so passing BtnEscape here does no harm.
                Call btnF1_Click(BtnEscape, System.EventArgs.Empty)
        End Select
    End Sub

    Private Sub btnF1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnF1.Click
        Dim sm As String = ""
        ' A picture number other than 1 or 2 leaves the topic code empty.
        Select Case imPictureBoxNumber
            Case 1
                sm = "A01"
            Case 2
                sm = "P01"
        End Select

        Call ModForm.qsubQuickHelp(sm)
        pb.Focus()
    End Sub

    Private Sub BtnEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEscape.Click
        ' When the form is shown with ShowDialog, setting DialogResult closes it.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnF1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnF1.MouseEnter, BtnEscape.MouseEnter
        Call psubModColorMouseEnter(sender)
    End Sub

    Private Sub btnF1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnF1.MouseLeave, BtnEscape.MouseLeave
        Call psubModColorSetAControlColor(sender, "")
    End Sub

    Private Sub MyOctober2014_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Dim evt As New System.EventArgs()
        ' The close is passed on to ModForm with a new, empty EventArgs rather than the one
        ' received.
        ModForm.New22October2014_Closed(sender, evt)
    End Sub

End Class
