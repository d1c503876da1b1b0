' Handles the function-key labels and the layout of a form that shows a list view beside a rich
' text help box. Each label's left-button mouse-up is forwarded to a matching click handler, which
' calls a print, copy, export, open or setup routine. The resize handler sizes the panels to a
' fixed 800-pixel content width plus the scrollbar width, then fits the list view and its
' horizontal bar to the panel. Both print handlers set aside the shared alGraph list before
' printing and put its items back afterwards.
Partial Public Class FormVALREREL502Retro
    Inherits RENLAVO.MasterForm

    ''' <summary>
    ''' Link table passed, together with the click position, to qsubRTBOpenHelpLink.
    ''' </summary>
    Private sRTBLinks() As String

    Friend WithEvents LabelF4 As System.Windows.Forms.Label

    Private Sub RTB1_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ListView1.SelectedItems.Clear()
            ' Any exception from opening a link is swallowed, so a click away from a link does
            ' nothing.
            Try
                moddata.ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch ex As Exception
                'no problem
            End Try

        End If
    End Sub

    Private Sub FormVALREREL502Retro_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' Adding this width to 800 keeps the visible content 800 pixels wide. For example, with a
        ' 17-pixel scrollbar, PanelScreens becomes 817 wide.
        Dim intScrollWidth As Integer = modColorfunHowWideAmI(Me)
        Try

            PanelScreens.Width = 800 + intScrollWidth
            Dim loC As Control
            For Each loC In Me.Controls
                ' The companion control is found by name, case-insensitively, as PanelScreens'
                ' name followed by "PB". Only the first match is resized.
                If UCase(loC.Name) = UCase(PanelScreens.Name) & "PB" Then
                    loC.Width = PanelScreens.Width
                    Exit For
                End If
            Next
            If qfunWin7() = True Then
                ' Keeps the F4 label 10 pixels inside the right edge of the panel.
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
            End If

            ' With RTB1.Left at 10 and a 17-pixel scrollbar, the width is 800 - 10 + 17 = 807.
            RTB1.Width = 800 - RTB1.Left + intScrollWidth
            Panel1.Width = 800 - Panel1.Left + intScrollWidth
            ListView1.Width = Panel1.Width

            ' Subtracts the window chrome so the panel reaches the form's bottom edge.
            Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)

            If bmUse2019MenuStrip = True Then
                ' Gives the menu strip's height back to the panel when that menu option is on.
                Panel1.Height += menustrip1.Height
            End If
            ListView1.Height = Panel1.Height - ListView1.Top
            psubListViewAddHorizontalBar(ListView1, LBar2)
            ' Adds Panel1's offset to the bar position on every resize.
            LBar2.Top += Panel1.Top
            LBar2.Left += Panel1.Left
            If bmMarketing = True Then
                Label8.Width = 160
                Label8.Left = 0
                CBFontSize.Left = Label8.Left + Label8.Width + 2
            End If
        Catch


        End Try


    End Sub


    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'print

        Dim alArrayListHold As New ArrayList
        ' Empties alGraph for the print. If alGraph was already empty, nothing is set aside.
        If alGraph.Count > 0 Then
            alArrayListHold.AddRange(alGraph)
            alGraph = New ArrayList
        End If

        psubPrintListView(True)

        imRVWidthReportNumber = 1
        ' Restores the held items into a fresh list. Anything the print left in alGraph is dropped
        ' either way.
        If alArrayListHold.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alArrayListHold)
        Else
            alGraph = New ArrayList
        End If

    End Sub
    Private Sub btnf8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'print

        Dim alArrayListHold As New ArrayList
        ' Same hold-and-restore of alGraph as the F2 print.
        If alGraph.Count > 0 Then
            alArrayListHold.AddRange(alGraph)
            alGraph = New ArrayList
        End If

        psubF8PrintJournal()

        imRVWidthReportNumber = 1
        If alArrayListHold.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alArrayListHold)
        Else
            alGraph = New ArrayList
        End If

    End Sub

    Private Sub LabelF9_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF9.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Mouse-up arguments are replaced with plain EventArgs, and only left clicks are
            ' forwarded.
            Dim ee As New EventArgs
            btnF9_Click(sender, ee)
        End If
    End Sub
    Private Sub btnF9_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Setup/Edit print methods
        psubF9LoadSetupEditPMethods()

    End Sub
    Private Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF2.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New EventArgs
            btnf2_Click(sender, ee)
        End If
    End Sub


    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Open master file
        psubF6OpenMasterFile()


    End Sub

    Private Sub LabelF6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF6.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New EventArgs
            btnf6_Click(sender, ee)
        End If
    End Sub
    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'copy

        psubCopyListView()

    End Sub
    Private Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New EventArgs
            btnf8_Click(sender, ee)
        End If
    End Sub

    Private Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ee As New EventArgs
            btnf5_Click(sender, ee)
        End If
    End Sub
    Private Sub btnf5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The export runs only while the F5 label is visible.
        If LabelF5.Visible = True Then

            ' Thirteen comma-separated codes, passed to modLVfunPopulateExcel as its format
            ' argument.
            Dim sarr As String = "A,R,M,M,M,M,M,M,D,N,R,A,N"
            ' Cleared before each export.
            smPopulateExcelWithColorColumnFormats = ""

            Dim sExcelName As String = modLVfunPopulateExcel(Me, samCompanies(0, 15), ListView1, True, 0, 0, sarr, lblDark)


        End If
    End Sub

    Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp


        If e.Button = MouseButtons.Left Then

            Dim ee As New EventArgs
            btnf3_Click(sender, ee)

        End If

    End Sub

    ' Enlarge Help F1, Finished F4 and Import a Source File F7 run what their menu items run.
    Private Sub LabelF_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp, LabelF4.MouseUp, LabelF7.MouseUp
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' Any sender other than LabelF1 or LabelF4 goes to btnf7_Click. The mouse arguments are
        ' passed through as EventArgs.
        If sender Is LabelF1 Then btnf1_Click(sender, e) Else If sender Is LabelF4 Then btnf4_Click(sender, e) Else btnf7_Click(sender, e)
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim loForm As New FormMarketingRTB
        ' Shown modally, then disposed once it closes.
        loForm.ShowDialog(Me)
        loForm.Dispose()

    End Sub
End Class
