' Flags that a recalculation is pending whenever an input box or frequency radio button changes:
' LabelF5 shows, the F5 menu item is enabled, LabelF6 hides and the display button appears. These
' reactions run only while bIAmLoaded is true, so values set before that do not raise them.
' LabelF6's visibility in turn enables or disables the "Assigned" menu item. The PDF handler sets
' bDoingPDF around its print and export calls and then empties salPage.
Partial Public Class FormVALREREL01Trinity
    Inherits MasterForm

    ''' <summary>
    ''' True only between the start of pdf_Click and its reset after the Try block.
    ''' </summary>
    Private bDoingPDF As Boolean
    Private mMenuF5 As System.Windows.Forms.MenuItem
    Private bIAmLoaded As Boolean
    Private mmenuF6 As New System.Windows.Forms.MenuItem("Assigned")

    Private Sub TboxPrincipal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBoxTermBalloon.textChanged, TBoxOverride.textChanged, TboxExpense.textChanged, TboxIncome.textChanged, TboxTerm.textChanged, TboxPayment.textChanged, TboxRate.textChanged, TBoxRepriceBy.TextChanged, TBoxRepriceAt.TextChanged
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False
            BtnDisplay.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' Once set, the frequency-change warning is not shown again for this form instance.
    ''' </summary>
    Private bIamsecondRBchange As Boolean
    Private Sub RB1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB2.CheckedChanged, RB1.CheckedChanged, RB5.CheckedChanged, RB3.CheckedChanged, RB4.CheckedChanged
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
            LabelF6.Visible = False
            BtnDisplay.Visible = True
            ' The first real change shows the warning, and the flag is then set so later clicks
            ' only update the labels.
            If bIamsecondRBchange = False Then
                Dim sMsg As String = Trim(GroupBox1.Text) & " can easily be changed accidentally by a random click." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "This message is to make you aware a change occurred and will be displayed only once." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "Also be aware that when " & GroupBox1.Text & _
                    " is changed, screen labels and documentation in the right panel are updated to reflect the change in frequency." & smFeed
                qsubOK(sMsg, Trim(GroupBox1.Text) & " change")

                bIamsecondRBchange = True
            End If
        End If
        ' Runs on every radio change, even before bIAmLoaded is set, so the term labels always
        ' match the selected frequency.
        psubSetLabelTerm()
    End Sub
    Private Sub InputRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        psubRefreshInput()

    End Sub
    Private Sub psubShowMarketing_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim FrmRtf As New FormMarketingRTB
        FrmRtf.ShowDialog(Me)
        FrmRtf.Dispose()


    End Sub
    Private Sub LabelF6_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF6.VisibleChanged
        mmenuF6.Enabled = LabelF6.Visible
    End Sub
    Private Sub RB1_MouseUp(sender As Object, e As MouseEventArgs) Handles RB1.MouseUp, RB2.MouseUp, RB3.MouseUp, RB4.MouseUp, RB5.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
        Else
        End If
    End Sub
    Private Sub TboxPrincipal_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TboxRate.Enter, TboxIncome.Enter, TboxExpense.Enter, TBoxTermBalloon.Enter, TBoxOverride.Enter, TboxPayment.Enter, TboxTerm.Enter, TBoxRepriceBy.Enter, TBoxRepriceAt.Enter
        If bIAmLoaded Then
            Dim tb As TextBox = CType(sender, TextBox)
            ' Whitespace-only text is cleared to empty; otherwise the whole value is selected so
            ' typing replaces it.
            If Trim(tb.Text) = "" Then
                tb.Text = ""
            Else
                tb.SelectAll()
            End If
        End If
    End Sub

    Private Sub LabelF5_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF5.VisibleChanged
        ' In web mode LabelF5 is hidden again whenever it becomes visible, which cancels the
        ' pending-recalculation cue set above.
        If bmWeb Then
            LabelF5.Visible = False
        End If
    End Sub


    Private Sub LabelF3_VisibleChanged(sender As Object, e As System.EventArgs)
        ' LabelF8 and LabelF9 always take LabelF3's visibility.
        LabelF8.Visible = LabelF3.Visible
        LabelF9.Visible = LabelF3.Visible
    End Sub
    Private Sub pdf_Click(sender As Object, e As System.EventArgs)
        Try
            bDoingPDF = True
            psubPrintListView()
            ModFormPDF(Me, salPage)
        Catch ex As Exception
            qsubOK("The PDF could not be created." & smFeed & smFeed & ex.Message, "PDF")
        End Try
        ' Outside the Try, so the flag is cleared whether the export succeeded or failed.
        bDoingPDF = False
        ' A new empty list replaces salPage, so the next export starts without pages from this
        ' one.
        salPage = New ArrayList
    End Sub

End Class
