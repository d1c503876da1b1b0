' Builds documentation for the form and lays out its controls when it resizes. The click handler
' sets a wait cursor and status text, then has ModLabel assemble documentation for "F99". The
' resize handler widens the panel, its background picture, the rich text box and the list view by
' the extra width from modColorfunHowWideAmI, and fits their heights to the form. Any exception
' during resizing is caught and ignored.
Partial Public Class FormSpreadSheet
    Inherits MasterForm

    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LabelStep3 As System.Windows.Forms.Label
    Friend WithEvents LabelStep1 As System.Windows.Forms.Label
    Friend WithEvents LabelStep2 As System.Windows.Forms.Label

    Private Sub FieldListing_Click(sender As System.Object, e As System.EventArgs)
        Cursor = Cursors.WaitCursor
        qsubDoing(True, "Assembling Documentation")
        ' Repaints so the status text shows before the documentation call runs on the UI thread.
        Refresh()
        Call ModLabel.ModLabelDoDoc(Me, "F99")
        qsubDoing(False, " ")
    End Sub

    Private Sub FormSpreadSheet_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize
        Dim lincrease As Integer = modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 800 + lincrease
            For Each mycontrol As Control In Controls
                ' The name match ignores case, and only the first control named as the panel plus
                ' "PB" is widened.
                If UCase(mycontrol.Name) = UCase(PanelScreens.Name) & "PB" Then
                    'found the background picture, here's maxwidth
                    mycontrol.Width = PanelScreens.Width
                    Exit For
                End If
            Next

            If qfunWin7() Then
                ' Right-aligns the label with a 10 pixel margin: a panel 900 wide and a label 60
                ' wide give Left 830.
                LabelEsc.Left = PanelScreens.Width - (LabelEsc.Width + 10)
                LabelStep1.Width = 350 : LabelStep2.Width = 350 : LabelStep3.Width = 350
                LabelStep3.Left = PanelScreens.Width - (LabelStep3.Width + 10) : LabelStep2.Left = LabelF2.Left
            End If
            RTB1.Width = 795 + lincrease
            ListView1.Width = 790 + lincrease
            'apply height, not only width
            ListView1.Height = Me.Height - (ListView1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            ' The rich text box takes the remaining height only while the list view is hidden.
            If ListView1.Visible = False Then
                RTB1.Height = Me.Height - (RTB1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            End If
            Call ModListView.psubListViewAddHorizontalBar(ListView1, LBar2)
            If ListView1.Visible = False Then LBar2.Visible = False
        Catch
        End Try
    End Sub
End Class
