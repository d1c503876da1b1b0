Partial Public Class FormVALREREL13
    Inherits MasterForm

#Region " my own section"

#End Region

    Private Sub DP1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs)

        Me.Refresh()
        'your display name form is the only field that needs to change
        'once this has been done then the rest is automatic.

        If sWasDate <> "" AndAlso alReDoArray.Count > 0 Then

            Dim sNowDate As String = ChangeToMDY(DP1.Value.ToShortDateString)
            Dim iMonthOne As String

            iMonthOne = modDateYYMM(sWasDate)
            Dim iMonthTwo As String
            iMonthTwo = modDateYYMM(sNowDate)

            ' Only a change of year-month triggers a rerun. Moving the day within the same month
            ' keeps the current results.
            If iMonthOne <> iMonthTwo Then
                ' Clearing bIAmLoaded during the reset makes psubCalculateMonths and
                ' RB1_CheckedChanged exit early instead of recalculating with half-reset values.
                bIAmLoaded = False
                CBFontSize.Text = "1"
                iSecondPeriodMonths = 0
                alPass1Interest = New ArrayList
                bIAmLoaded = True

                ' The last run's data is replayed as if pasted. bTheyPasted is false only for the
                ' duration of the btnf6_Click call.
                alPastedArray = New ArrayList
                alPastedArray.AddRange(alReDoArray)
                alReDoArray = New ArrayList
                bTheyPasted = False
                Dim ee As New System.EventArgs
                btnf6_Click(sender, ee)
                bTheyPasted = True
                'allows replotting everything here
            End If
        End If
    End Sub
    Private Sub btnSecondPass_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'whatever is in the screen is the second pass so we need to work out what to do here
        'adding first and second months

        bThisIsSecondPass = True
        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList
        bTheyPasted = False
        Dim ee As New System.EventArgs
        btnf6_Click(sender, ee)
        bTheyPasted = True
        bThisIsSecondPass = False
        ModListView.alGraph = New ArrayList
    End Sub
    Private Sub LabelF8_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The menu item follows the shortcut label, so a hidden label also disables its menu
        ' command.
        Me.mmenuF8.Enabled = LabelF8.Visible
    End Sub

    Private Sub LabelF11_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF11.VisibleChanged
        Me.mmenuF11.Enabled = LabelF11.Visible
    End Sub

    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted

        'This combo sets the number of months for the second period
        Try
            CBFontSize.DroppedDown = False
        Catch ex As Exception

        End Try
        psubCalculateMonths()
        If iSecondPeriodMonths = 0 Then CBFontSize.Text = "1" Else CBFontSize.Text = iSecondPeriodMonths
        CBFontSize.Refresh()

    End Sub
    Private Sub psubCalculateMonths()
        If bIAmLoaded = False Then Exit Sub
        Dim iFrom As Integer
        Try
            iFrom = CBFontSize.SelectedIndex
        Catch ex As Exception
            iFrom = 1
        End Try
        ' Nothing to recalc while no second period exists and the first entry is still selected.
        If iSecondPeriodMonths = 0 And iFrom = 0 Then Exit Sub
        ' Index is zero-based, so index 0 gives 1 month and index 2 gives 3 months.
        iFrom += 1
        iSecondPeriodMonths = iFrom

        'Now we just do a recalc (or plot) here
        Dim e As New System.EventArgs
        Dim ObjectSender As New System.Windows.Forms.Button
        btnSecondPass_Click(ObjectSender, e)
    End Sub

    Private Sub RB1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If bIAmLoaded = False Then Exit Sub
        Dim sMsg As String = "What these buttons do ...." & smFeed
        sMsg = sMsg & smFeed
        sMsg = sMsg & ModDocVALREREL.pfunModDocFASBDiscount()
        qsubOK(sMsg, Trim(GroupBox2.Text))
    End Sub
End Class
