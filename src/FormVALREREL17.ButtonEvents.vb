' Handles the function-key labels, the list, the help text box, the date picker and the option
' controls of a report form, turning each user action into a call on the form's report routines.
' Label clicks forward a left-button release to the matching button handler with a new EventArgs.
' A change of month, of the tax/book checkbox or of the month count moves alReDoArray into
' alPastedArray, empties alReDoArray and reruns btnf6_Click with bTheyPasted False, setting it
' True afterward. Closing can be cancelled while a list copy is pending on the clipboard, and the
' closed handler saves widths and input data, then replaces shared module lists with empty ones.
Partial Public Class FormVALREREL17
    Inherits MasterForm

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    Private Sub LabelF1_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' Only a left-button release on the F1 label runs psubF1; right or middle clicks do
            ' nothing.
            psubF1()
        End If
    End Sub
    ''' <summary>
    ''' When the list was copied, qfunShouldClipboardbeCleared(False) decides; a False result
    ''' cancels the close and repaints the form so it stays open and usable.
    ''' </summary>
    Private Sub FormVALREREL17_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        If bLVwasCopied = True Then
            If qfunShouldClipboardbeCleared(False) = False Then
                e.Cancel = True
                Me.Refresh()
            End If
        End If
    End Sub
    Private Sub FormJournalPaste_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Column widths are saved first, while ListView1 still exists, since the list is disposed
        ' last; the shared module lists are then replaced by empty ones so none of this run's
        ' records, methods, cost centers, column names or errors remain in them.
        ModListView.modLVsubReopenAndSaveReportWidths(1, Me.ListView1)
        ModFASB.bFASBisBalloon = False
        psubSaveInputData()
        ModCustomer.salPage = New ArrayList
        ModAllocate.almJVLineAmounts = New ArrayList
        ModAllocate.almJVArray = New ArrayList
        ModAllocate.almMethods = New ArrayList
        ModAllocate.almCostCenters = New ArrayList
        ModListView.alMLVColumnNames = New ArrayList
        ModAllocate.almMethods = New ArrayList
        moddata.almRecords = New ArrayList
        ModFASB.alFASBErrors = New ArrayList
        ListView1.Dispose()
    End Sub
    Private Sub RTB1_mouseup(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' The list selection is cleared, then the link under the caret position is looked up
            ' in sRTBLinks; any failure in that lookup is swallowed.
            Me.ListView1.SelectedItems.Clear()
            Try
                moddata.ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch
            End Try
        End If
    End Sub
    Private Sub FormVALREREL17_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim iIncrease As Integer
        Dim ctl As Control
        ' Widths grow from a base of 800 by iIncrease; for example iIncrease 200 makes
        ' PanelScreens 1000 wide, and RTB1 at Left 10 becomes 990 wide.
        iIncrease = ModColor.modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 800 + iIncrease

            For Each ctl In Me.Controls
                ' The control whose name equals the panel's name plus "PB", compared
                ' case-insensitively, is given the panel width; only the first match is resized.
                If UCase(ctl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    ctl.Width = PanelScreens.Width
                    Exit For
                End If
            Next ctl
            If qfunWin7() = True Then
                ' On Win7 the F4 label is pinned 10 pixels inside the panel's right edge and
                ' raised above overlapping controls.
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
            End If
            RTB1.Width = 800 - RTB1.Left + iIncrease
            Panel1.Width = 800 - Panel1.Left + iIncrease
            ListView1.Width = Panel1.Width
            ' The panel height leaves room below its top for the caption, menu and horizontal
            ' scroll bar heights; the list then fills the panel below its own Top. Any error stops
            ' the remaining sizing silently.
            Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + _
                SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            ListView1.Height = Panel1.Height - ListView1.Top
            ModListView.psubListViewAddHorizontalBar(Me.ListView1, LBar2)
            ' The bar is placed relative to the list, then shifted by Panel1's Top and Left.
            LBar2.Top += Panel1.Top
            LBar2.Left += Panel1.Left
        Catch
        End Try
    End Sub
    Private Sub btnf2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' F2 runs the report printing routine.
        psubF2PrintAReport()
        ' The list takes the keyboard back from the closed reports, so F2 and F3 are heard again.
        ListView1.Focus()
    End Sub
    Private Sub LabelF2_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' The label reuses the button handler with an empty EventArgs, so the label and the
            ' button take the same path; the F3, F6, F9 and F11 labels do the same.
            Dim e4 As New System.EventArgs
            btnf2_Click(sender, e4)
        End If
    End Sub
    Private Sub LabelF5_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp
    End Sub
    Private Sub btnf5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub btnf6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubF6()
    End Sub
    Private Sub LabelF6_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF6.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim e4 As New System.EventArgs
            btnf6_Click(sender, e4)
        End If
    End Sub
    Private Sub btnf3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubCopyListView()
    End Sub
    Private Sub LabelF3_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim e4 As New System.EventArgs
            btnf3_Click(sender, e4)
        End If
    End Sub
    Private Sub LabelF8_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp
    End Sub
    Private Sub Btnf8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub LabelF9_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim e4 As New System.EventArgs
            btnF9_Click(sender, e4)
        End If
    End Sub
    Private Sub btnF9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubF9LoadSetupEditPMethods()
    End Sub
    Private Sub btnf11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' F11 runs only while its label is visible, so the button is inert when that option is
        ' hidden.
        If LabelF11.Visible Then
            psubF11()
        End If
    End Sub
    Private Sub LabelF11_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF11.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim e4 As New System.EventArgs
            btnf11_Click(sender, e4)
        End If
    End Sub
    Private Sub psubShowMarketing_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The marketing form is shown modally with this form as owner and disposed once it closes.
        Dim F As New FormMarketingRTB
        F.ShowDialog(Me)
        F.Dispose()
    End Sub
    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '   this is to generate
        '   detail for the item clicked
        Dim i As Integer
        Dim l As Integer
        ' An empty list does nothing; the three shared detail fields are cleared before any later
        ' exit.
        If Me.ListView1.Items.Count = 0 Then Exit Sub
        sdesc0 = ""
        sWorksheetName = ""
        sWorksheetRow = ""
        ' In totals-only mode, drilling in is allowed only on row 1 when it carries the fixed
        ' sample caption; any other row exits.
        If bAlwaysDoTotalsOnly = True Then
            Call qsubGetListViewIndex(ListView1)
            If Not (qIndex = 1 AndAlso ListView1.Items(1).SubItems(0).Text = "SubTotals Only:  First record is shown as a sample") Then
                Exit Sub
            End If
        End If
        Call qsubGetListViewIndex(ListView1)
        i = qIndex
        ' The row must lie inside alReDoArray; no selection or a row past its end exits.
        If i < 0 OrElse i >= Me.alReDoArray.Count Then
            Exit Sub
        End If
        Try
            Dim bSendDetail As Boolean = True
            ' modUnpack fills samRecord from almRecords(i); when field 1 is one of the listed
            ' total, error, skip or similar codes, no detail is built.
            moddata.modUnpack(CStr(almRecords(i)))
            Select Case UCase(samRecord(1))
                Case "ST", "GT", "SC", "SD", "TD", "TC", "ERROR", "LD", "SKIP"
                    bSendDetail = False
                Case Else
            End Select
            ' Rows at or past iEndTrialBalanceCopyHere also get no detail.
            If i >= Me.iEndTrialBalanceCopyHere Then
                bSendDetail = False
            End If
            If bSendDetail = True Then
                Try
                    ' Subitems 22 to 24 hold the description, worksheet name and worksheet row;
                    ' they are published in shared fields only for the schedule call and cleared
                    ' afterward.
                    sdesc0 = Me.ListView1.Items(i).SubItems(22).Text
                    sWorksheetName = Me.ListView1.Items(i).SubItems(23).Text
                    sWorksheetRow = Me.ListView1.Items(i).SubItems(24).Text
                    ' After the increment the schedule gets the next alReDoArray entry and i + 1;
                    ' clicking row 3 passes alReDoArray(4) and 5.
                    i += 1
                    Dim alGraphHeld As New ArrayList
                    ' Graph data is set aside and alGraph emptied so the schedule starts without
                    ' it; afterward the saved entries go back, or a fresh empty list is left when
                    ' there were none.
                    If ModListView.alGraph.Count > 0 Then
                        alGraphHeld.AddRange(ModListView.alGraph)
                        ModListView.alGraph = New ArrayList
                    End If

                    Try
                        psubGenerateASchedule(CStr(Me.alReDoArray.Item(i)), i + 1)
                    Catch
                    End Try
                    sdesc0 = ""
                    sWorksheetName = ""
                    sWorksheetRow = ""
                    If alGraphHeld.Count > 0 Then
                        ModListView.alGraph = New ArrayList
                        ModListView.alGraph.AddRange(alGraphHeld)
                    Else
                        ModListView.alGraph = New ArrayList
                    End If
                Catch
                End Try
            End If
            ' The list takes the keyboard back from the closed schedule, so F2 and F3 are heard again.
            ListView1.Focus()
            ' The cursor is moved through alMoveCursorArray and reset to default whether or not a
            ' detail was built.
            moddata.ModForm.qsubMoveCursor(Me.alMoveCursorArray)
            Me.Cursor = Cursors.Default
        Catch
        End Try
        ' The cross-app flag is reset after every double-click that gets past the early exits.
        ModDocVALREREL.bmUSCcrossapp = False
    End Sub
    Private Sub DP1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP1.CloseUp
        Me.Refresh()
        ' Nothing happens without a previous date or without loaded data.
        If Me.sWasDate = "" Then Exit Sub
        If Me.alReDoArray.Count = 0 Then Exit Sub
        Dim sNowDate As String = moddata.ChangeToMDY(DP1.Value.ToShortDateString)
        ' Only a change of year and month reruns; picking another day within the same month does
        ' nothing.
        If moddata.modDateYYMM(Me.sWasDate) = moddata.modDateYYMM(sNowDate) Then
            Exit Sub
        Else
            Dim bWasntBlankDate As Boolean = False
            ' A month count above 1 before the change triggers the note shown after the rerun.
            If Me.iSecondPeriodMonths > 1 Then
                bWasntBlankDate = True
            End If
            ' bIAmLoaded is False while the month count is reset to "1", so psubCalculateMonths,
            ' which checks that flag, does not start a pass.
            Me.bIAmLoaded = False
            Me.CBFontSize.Text = "1"
            Me.iSecondPeriodMonths = 0
            Me.alPass1Interest = New ArrayList
            Me.bIAmLoaded = True
            ' The current data becomes the pasted input and alReDoArray is emptied before
            ' btnf6_Click rebuilds it; bTheyPasted is False only during that rerun.
            Me.alPastedArray = New ArrayList
            Me.alPastedArray.AddRange(Me.alReDoArray)
            alReDoArray = New ArrayList
            bTheyPasted = False
            Dim e4 As New System.EventArgs
            btnf6_Click(sender, e4)
            Me.bTheyPasted = True
            If bWasntBlankDate = True Then
                Dim smsg As String = "Note:" & smFeed
                smsg &= "When the calendar month is changed, the system" & smFeed
                smsg &= "resets ""Number of months to calculate""" & _
                    smFeed
                smsg &= "back to 1 month." & smFeed
                smsg &= smFeed
                Call qsubOK(smsg, "Number of months to calculate")
            End If
        End If
    End Sub
    Private Sub btnSecondPass_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' bThisIsSecondPass is True only for the duration of the rerun, which otherwise follows
        ' the same swap of alReDoArray into alPastedArray.
        Me.bThisIsSecondPass = True
        Me.alPastedArray = New ArrayList
        Me.alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList
        Me.bTheyPasted = False
        Dim e4 As New System.EventArgs
        btnf6_Click(sender, e4)
        Me.bTheyPasted = True
        Me.bThisIsSecondPass = False
    End Sub
    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted
        Try
            CBFontSize.DroppedDown = False
        Catch ex As Exception
        End Try
        Call psubCalculateMonths()
        ' The integer month count is converted to text implicitly, or 1 when no second period exists yet.
        If iSecondPeriodMonths = 0 Then CBFontSize.Text = "1" Else CBFontSize.Text = iSecondPeriodMonths
        CBFontSize.Refresh()
    End Sub
    Private Sub psubCalculateMonths()
        If Me.bIAmLoaded = False Then Exit Sub
        Dim i As Integer
        'if iSecondPeriodMonths = 0 then calculate first pass
        'if iSecondPeriodMonths <> 0 then combine with to make trial balance
        'for both periods and display
        Try
            ' SelectedIndex is zero-based, so the month count is one more: index 2 gives 3 months;
            ' an error falls back to index 1, giving 2 months.
            i = CBFontSize.SelectedIndex
        Catch ex As Exception
            i = 1
        End Try
        ' Index 0 with no second period yet means one month, already calculated, so no pass runs.
        If Me.iSecondPeriodMonths = 0 And i = 0 Then Exit Sub
        i += 1
        iSecondPeriodMonths = i
        Dim e As New System.EventArgs
        ' A new Button stands as the sender for the second-pass handler.
        Dim bButton As New Button
        btnSecondPass_Click(bButton, e)
    End Sub
    Private Sub SetJVChoice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubAskJVOption()
    End Sub
    Private Sub SetTotalsOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubAskTotalsOnlyOption(0)
    End Sub
    Private Sub SetGraphsOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubAskAboutGraphs()
    End Sub
    ''' <summary>
    ''' Row index from which double-clicks build no detail.
    ''' </summary>
    Dim iEndTrialBalanceCopyHere As Integer
    Private Sub CB1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CB1.CheckedChanged
        ' The toggle is ignored until the form is loaded and the tax option is available.
        If Me.bIAmLoaded = False Then Exit Sub
        If bTheyHaveTheTaxOption = False Then Exit Sub
        'bCalculateTaxes means that there is checkbox click
        'to calculate taxes
        If bCalculateTaxes = False Then
            ' The caption names the mode now in effect and the one a click switches to.
            Me.CB1.Text = "TAX (click for Book)"
            bCalculateTaxes = True
        Else
            Me.CB1.Text = "BOOK (click for Tax)"
            bCalculateTaxes = False
        End If
        'if there is data then redo the analysis
        If Me.alReDoArray.Count > 0 Then
            Me.bIAmLoaded = False
            Me.CBFontSize.Text = "1"
            Me.iSecondPeriodMonths = 0
            Me.alPass1Interest = New ArrayList
            Me.bIAmLoaded = True
            Me.alPastedArray = New ArrayList
            Me.alPastedArray.AddRange(Me.alReDoArray)
            alReDoArray = New ArrayList
            Me.bTheyPasted = False
            Dim e4 As New System.EventArgs
            btnf6_Click(sender, e4)
            Me.bTheyPasted = True
        End If

    End Sub
    ''' <summary>
    ''' Help links searched by RTB1_mouseup for the clicked position.
    ''' </summary>
    Dim sRTBLinks() As String
End Class
