Partial Public Class FormVALREREL18
    Inherits MasterForm

    Dim bThisIsSecondPass As Boolean

    ''' <summary>
    ''' Runs only when sWasDate is set, the redo list has entries and the new date falls in a
    ''' different year/month; it then resets the month count and pass-1 interest and replays the
    ''' redo list through btnf6_Click.
    ''' </summary>
    Private Sub DP1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Refresh()

        If sWasDate <> "" Then
            If alReDoArray.Count > 0 Then
                Dim sNowDate As String = ChangeToMDY(Me.DP1.Value.ToShortDateString)
                If modDateYYMM(sWasDate) <> modDateYYMM(sNowDate) Then   'VALREREL18 redisplays if changed date is in a different year/month
                    bIAmLoaded = False

                    Me.CBFontSize.Text = "1"
                    iSecondPeriodMonths = 0
                    alPass1Interest = New ArrayList

                    bIAmLoaded = True
                    alPastedArray = New ArrayList
                    ' The redo list moves into alPastedArray and a fresh empty list replaces it
                    ' before the replay.
                    alPastedArray.AddRange(alReDoArray)
                    alReDoArray = New ArrayList
                    ' bTheyPasted is False only for the duration of the btnf6_Click call.
                    bTheyPasted = False
                    Dim e1 As EventArgs = New System.EventArgs
                    btnf6_Click(sender, e1)
                    bTheyPasted = True

                End If
            End If
        End If

    End Sub


    Private Sub btnSecondPass_Click(sender As Object, e As EventArgs)
        ' bThisIsSecondPass is True only while this replay runs through btnf6_Click.
        bThisIsSecondPass = True

        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList

        bTheyPasted = False
        Dim e1 As EventArgs = New System.EventArgs
        btnf6_Click(sender, e1)
        bTheyPasted = True
        bThisIsSecondPass = False


    End Sub

    Private Sub CBFontSize_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles CBFontSize.SelectionChangeCommitted
        Try
            ' Any exception from closing the dropdown is ignored so the month count is still
            ' recalculated.
            CBFontSize.DroppedDown = False
        Catch ex As Exception

        End Try

        psubCalculateMonths()

        ' Shows "1" when the count is zero, otherwise the count itself: a selected index of 2
        ' gives iSecondPeriodMonths 3 and text "3".
        If iSecondPeriodMonths = 0 Then CBFontSize.Text = "1" Else CBFontSize.Text = iSecondPeriodMonths
        CBFontSize.Refresh()

    End Sub

    Private Sub psubCalculateMonths()


        Dim i As Integer
        If bIAmLoaded Then
            Try
                ' SelectedIndex is zero-based; if reading it throws, 1 is used, which becomes 2
                ' months below.
                i = CBFontSize.SelectedIndex
            Catch ex As Exception
                i = 1
            End Try

            ' Skips only the state where no count is set and index 0 is selected; otherwise the
            ' count is index + 1 and the second pass runs with a new Button as sender.
            If Not (iSecondPeriodMonths = 0 And i = 0) Then  'leave alone if we just started
                i += 1
                iSecondPeriodMonths = i  'number of months

                Dim e1 As EventArgs = New System.EventArgs
                Dim sender1 As System.Windows.Forms.Button = New System.Windows.Forms.Button
                btnSecondPass_Click(sender1, e1)
            End If

        End If

    End Sub

    Private Sub SetJVChoice_Click(sender As Object, e As EventArgs)
        psubAskJVOption()

    End Sub

    Private Sub SetTotalsOnly_Click(sender As Object, e As EventArgs)
        psubAskTotalsOnlyOption(0)


    End Sub


    Private Sub CBFontSize_VisibleChanged(sender As Object, e As EventArgs) Handles CBFontSize.VisibleChanged
        LabelMonthsToCalculate.Visible = Me.CBFontSize.Visible
    End Sub
End Class
