' Routes the form's button and menu clicks to the psub routines that print, copy, graph, save,
' refresh, escape and enlarge help, and maps the radio buttons onto the day-count basis and
' payments-per-year values used by the schedule.
Partial Class FormVALREREL71

    Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'this routine prints whatever is in the listview (win32 print spooler - default printer)
        psubPrintListView()
    End Sub

    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubCopyListView() 'Call the invisible list view

    End Sub

    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The graph opens only while LabelF6 is showing, so the click does nothing until that
        ' label is made visible.
        If LabelF6.Visible Then psubf6()
    End Sub

    Private Sub btnf5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubSaveInputData()
    End Sub

    Private Sub InputRefresh_Click(sender As Object, e As EventArgs)
        psubRefreshInput()
    End Sub

    Private Sub psubsetRB1text()
        ddaysinyear = 360
        If RB1.Checked Then
            ddaysinyear = 360
        ElseIf RB6.Checked Then
            ddaysinyear = 365
        Else
            ddaysinyear = 366

        End If

    End Sub

    Private Sub psubsetRB3text()
        ' Starts at 2, so any state other than RB3 (4), RB4 (2) or RB5 (1), including RB1 or RB2
        ' on their own, keeps 2.
        dpaymentsperyear = 2
        If RB1.Checked = True Then

        End If
        If RB2.Checked = True Then

        End If
        If RB3.Checked = True Then
            dpaymentsperyear = 4
        End If
        If RB4.Checked = True Then
            dpaymentsperyear = 2
        End If
        If RB5.Checked = True Then
            dpaymentsperyear = 1
        End If
    End Sub

    Private Sub btnEscape_Click(sender As Object, e As EventArgs)

        psubEscape()

    End Sub

    Private Sub psubShowMarketing_click(sender As Object, e As EventArgs)
        Dim frmMarketing = New FormMarketingRTB
        ' The dialog is modal, so Dispose runs only after the user closes it.
        frmMarketing.ShowDialog(Me)
        frmMarketing.Dispose()
    End Sub

    Private Sub btnf1_Click(sender As Object, e As EventArgs)
        psubF1()
    End Sub



End Class
