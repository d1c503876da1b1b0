' Handles the form's keyboard, mouse, context-menu, layout and option events, and passes each
' action to a form routine such as psubEscape, psubF1, psubF6 or psubPrintListView. A function key
' and a left click on the matching F-label both go to the same btnfN_Click method. Hiding a label
' switches off its key and, for F8 and F11, its menu item. Each context menu is rebuilt on popup
' and then passed to qsubAreMenusIdentical. The bIAmLoaded flag gates the option handlers, so they
' rerun the F6 routine only after loading and never while the fiscal month box is being reset.
Imports System.ComponentModel

Partial Public Class FormVALREREL59
    Inherits RENLAVO.MasterForm

    ''' <summary>
    ''' Read only in the Closing handler: while True, the form asks qfunShouldClipboardbeCleared
    ''' before it is allowed to close.
    ''' </summary>
    Dim bLVwasCopied As Boolean

    ''' <summary>
    ''' Passed with RTB1 and its caret position to qsubRTBOpenHelpLink when RTB1 is left-clicked.
    ''' </summary>
    Dim sRTBLinks() As String
    ''' <summary>
    ''' While False, the fiscal month, quarterly total and jump-to handlers do nothing;
    ''' psubFiscalMonthChanged clears it briefly so its own text reset does not call it again.
    ''' </summary>
    Dim bIAmLoaded As Boolean

    ''' <summary>
    ''' Its Enabled state follows LabelF8.Visible through LabelF8_VisibleChanged; mmenuF11 follows
    ''' LabelF11 the same way.
    ''' </summary>
    Dim mmenuF8 As New MenuItem("Assigned")
    Dim mmenuF11 As New MenuItem("Assigned")

    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    Private Sub FormJournalPaste_KeyDown(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' The key code is kept as a string in smKeyDown and matched against the vbKey constants
        ' below.
        smKeyDown = CType(e.KeyCode, String)

        Select Case smKeyDown

            Case vbKeyEscape

                psubEscape()

            Case vbKeyF1

                psubF1()

            Case vbKeyF2

                ' From F2 on, a key acts only while its label is visible, so hiding a label turns
                ' off its key as well; Escape and F1 always act.
                If LabelF2.Visible Then btnf2_Click(sender, New System.EventArgs)

            Case vbKeyF3

                If LabelF3.Visible Then btnf3_Click(sender, New System.EventArgs)

            Case vbKeyF4

                If LabelF4.Visible Then btnf4_Click(sender, New System.EventArgs)

            Case vbKeyF5

                If LabelF5.Visible Then


                End If

            Case vbKeyF6

                If LabelF6.Visible Then btnf6_Click(sender, New System.EventArgs)

            Case vbKeyF7

                If LabelF7.Visible Then btnf7_Click(sender, New System.EventArgs)

            Case vbKeyF8

                If LabelF8.Visible Then

                End If

            Case vbKeyF9

                If LabelF9.Visible Then

                End If

            Case vbKeyF11

                If LabelF11.Visible Then

                End If

        End Select

    End Sub
    ''' <summary>
    ''' Finds the control that opened the menu and falls back to RTB1 when there is none or when
    ''' qfunWasIClicked(RTB1) is true. It then builds a new menu and hands both menus to
    ''' qsubAreMenusIdentical.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, _
                ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        Dim ctlCaller As Control

        ctlCaller = ContextMenu1.SourceControl

        If ctlCaller Is Nothing Then
            ctlCaller = RTB1
        ElseIf qfunWasIClicked(RTB1) Then
            ctlCaller = RTB1
        End If

        ' The live menu is emptied before the new item list is built, so items from an earlier
        ' popup do not carry over.
        ContextMenu1.MenuItems.Clear()

        Dim cmTempMenu As New ContextMenu()
        Dim bIsABox As Boolean = ModForm.qfunAmIABox(ctlCaller)
        With cmTempMenu.MenuItems

            ' The first item's caption is the F1 label's text, trimmed, with "F1" removed, so it
            ' follows whatever that label shows.
            .Add(Trim(Me.LabelF1.Text).Replace("F1", ""), New EventHandler(AddressOf btnf1_Click))
            If Me.LabelF6.Visible Then
                .Add("-") ' This creates a menuitem for a line.
                ' The Excel import item is offered only while LabelF6 is visible, the same
                ' condition that lets the F6 key act.
                .Add("Import Excel data", New EventHandler(AddressOf btnf6_Click))
            End If
            .Add("-") ' This creates a menuitem for a line.
            .Add(mMenuF2)
            .Add(mMenuF3)

            Select Case smUSCchoice
                Case "13"
                Case "40"

            End Select


            If bIsABox Then
                ' The box items come after a separator; any error while adding them is swallowed,
                ' and the menu keeps the items added so far.
                Try
                    .Add("-") ' This creates a menuitem for a line.
                    QsubBoxMenuAddTo(cmTempMenu)
                Catch
                End Try
            End If

        End With

        qsubAreMenusIdentical(ContextMenu1, cmTempMenu)

    End Sub
    ''' <summary>
    ''' Same steps as ContextMenu1_Popup, for RTB2, but without the F1 and Excel import items.
    ''' </summary>
    Private Sub ContextMenu2_Popup(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles ContextMenu2.Popup
        Dim ctlCaller As Control

        ctlCaller = ContextMenu2.SourceControl

        If ctlCaller Is Nothing Then
            ctlCaller = RTB2
        ElseIf qfunWasIClicked(RTB2) Then
            ctlCaller = RTB2
        End If

        ContextMenu2.MenuItems.Clear()

        Dim cmTempMenu As New ContextMenu()
        Dim bIsABox As Boolean = ModForm.qfunAmIABox(ctlCaller)
        With cmTempMenu.MenuItems
            .Add(mMenuF2)
            .Add(mMenuF3)

            Select Case smUSCchoice
                Case "13"
                Case "40"

            End Select


            If bIsABox Then
                Try
                    .Add("-") ' This creates a menuitem for a line.
                    QsubBoxMenuAddTo(cmTempMenu)
                Catch
                End Try
            End If

        End With

        qsubAreMenusIdentical(ContextMenu2, cmTempMenu)
    End Sub

    Private Sub LabelF4_MouseUp(ByVal sender As Object, _
           ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        ' Only the left button acts, so a right click on the label does not fire F4.
        If e.Button = MouseButtons.Left Then btnf4_Click(sender, New System.EventArgs)
    End Sub
    ''' <summary>
    ''' F4 does the same thing as the Escape key.
    ''' </summary>
    Private Sub btnf4_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubEscape()

    End Sub

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubEscape()

    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubF1()

    End Sub
    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubF7()
    End Sub

    Private Sub LabelF7_MouseUp(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF7.MouseUp
        If e.Button = MouseButtons.Left Then btnf7_Click(sender, New System.EventArgs)

    End Sub
    Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubPrintPrefs()

    End Sub

    Private Sub LabelF1_MouseUp(ByVal sender As Object, _
           ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp


        If e.Button = MouseButtons.Left Then psubF1()

    End Sub
    ''' <summary>
    ''' While bLVwasCopied is set and qfunShouldClipboardbeCleared(False) returns False, the close
    ''' is cancelled and the form stays open.
    ''' </summary>
    Private Sub FormVALREREL59_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        If bLVwasCopied Then

            If Not qfunShouldClipboardbeCleared(False) Then
                'cancel close because we have something on the clipboard
                e.Cancel = True
                Me.Refresh()
            End If
        End If
    End Sub
    Private Sub FormJournalPaste_Closed(ByVal sender As Object, _
           ByVal e As System.EventArgs) Handles Me.Closed
        ' Report number 1 is set before modLVsubReopenAndSaveReportWidths reads ListView1, and
        ' ListView1 is disposed only at the end, after its widths are saved. The shared lists are
        ' replaced with empty ones, so the next opening starts with no leftover rows.
        imRVWidthReportNumber = 1
        modLVsubReopenAndSaveReportWidths(1, ListView1)
        bFASBisBalloon = False
        psubSaveInputData()
        alMLVColumnNames = New ArrayList
        almMethods = New ArrayList
        almRecords = New ArrayList
        alFASBErrors = New ArrayList
        alDPchanges = New ArrayList
        ListView1.Dispose()
    End Sub
    Private Sub RTB1_mouseup(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseUp
        If e.Button = MouseButtons.Left Then
            ' A left click in RTB1 clears the list selection and then passes the caret position to
            ' the help-link opener; any error there is ignored.
            ListView1.SelectedItems.Clear()
            Try
                Call ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch

            End Try
        End If
    End Sub
    Private Sub FormVALREREL59_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' Layout is worked out from a base width of 800 plus this change. For example, a change of
        ' 200 gives PanelScreens a width of 1000, LabelF4.Left = 876 and LBar6.Left = 868.
        Dim iChangeInWidth As Integer = modColorfunHowWideAmI(Me)

        Try

            PanelScreens.Width = 800 + iChangeInWidth

            'resize picture panel if it is open
            Dim ctl As System.Windows.Forms.Control

            ' The picture panel, if present, is the control named like PanelScreens plus "PB" in
            ' any letter case; it takes the new panel width.
            For Each ctl In Me.Controls
                If CType(UCase(ctl.Name), String) = _
                        UCase(PanelScreens.Name) & "PB" Then
                    'found it
                    ctl.Width = PanelScreens.Width
                    Exit For
                End If
            Next

            LabelF4.Left = PanelScreens.Width - 124
            LBar6.Left = LabelF4.Left - 8

            If bmMarketing Then
                ' Puts LabelF8 at LBar6.Left minus (width − 4). With a width of 60 and LBar6 at
                ' 868, Left becomes 812.
                LabelF8.Left = LBar6.Left - (LabelF8.Width - 4)
            End If

            RTB1.Width = 800 - RTB1.Left + iChangeInWidth
            Panel1.Width = 800 - Panel1.Left + iChangeInWidth - ListView1.Location.X

            ListView1.Width = Panel1.Width

            ' Panel1's height is the form height minus its top and the system caption, menu and
            ' horizontal scroll bar heights; ListView1 then fills Panel1 below its own top.
            Panel1.Height = Me.Height - _
                            (Panel1.Top + _
                            SystemInformation.CaptionHeight + _
                            SystemInformation.MenuHeight + _
                            SystemInformation.HorizontalScrollBarHeight)

            ListView1.Height = Panel1.Height - ListView1.Top

            psubListViewAddHorizontalBar(ListView1, LBar2)
            ' After psubListViewAddHorizontalBar places LBar2, the bar is moved by Panel1's
            ' top-left offset.
            With LBar2
                .Top += Panel1.Top
                .Left += Panel1.Left
            End With
        Catch

        End Try

    End Sub

    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' alGraph is set aside and left empty while the list is printed, then its items are put
        ' back into a new ArrayList. If alGraph was empty, it just ends up as a new empty list.
        Dim alTemp As New ArrayList

        If alGraph.Count > 0 Then
            alTemp.AddRange(alGraph)
            alGraph = New ArrayList
        End If

        psubPrintListView()

        ' The report number is set back to 1 after printing.
        imRVWidthReportNumber = 1

        If alTemp.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alTemp)
        Else
            alGraph = New ArrayList
        End If


    End Sub

    Private Sub btnf8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same save, empty and restore of alGraph as btnf2_Click, around the journal print.
        Dim alTemp As New ArrayList

        If alGraph.Count > 0 Then
            alTemp.AddRange(alGraph)
            alGraph = New ArrayList
        End If

        psubF8PrintJournal()

        imRVWidthReportNumber = 1

        If alTemp.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alTemp)
        Else
            alGraph = New ArrayList
        End If

    End Sub
    Private Sub LabelF9_MouseUp(ByVal sender As Object, _
         ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF9.MouseUp
        If e.Button = MouseButtons.Left Then btnF9_Click(sender, New System.EventArgs)
    End Sub
    Private Sub btnF9_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubF9LoadSetupEditPMethods()

    End Sub
    Private Sub LabelF2_MouseUp(ByVal sender As Object, _
           ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF2.MouseUp


        If e.Button = MouseButtons.Left Then btnf2_Click(sender, New System.EventArgs)

    End Sub

    Private Sub LabelF5_MouseUp(ByVal sender As Object, _
           ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp

        If e.Button = MouseButtons.Left Then btnf5_Click(sender, New System.EventArgs)


    End Sub
    Private Sub btnf5_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Opens the USCLAYOUTS form, then calls qsubMoveCursor with alMoveCursorArray and sets the
        ' cursor back to the default.
        qfunOpenAForm(Me, "USCLAYOUTS")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Windows.Forms.Cursors.Default


    End Sub


    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubF6()

    End Sub
    Private Sub btnSetRow2Only_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubSetRow2Only()


    End Sub

    Private Sub LabelF6_MouseUp(ByVal sender As Object, _
           ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF6.MouseUp


        If e.Button = MouseButtons.Left Then btnf6_Click(sender, New System.EventArgs)

    End Sub


    Private Sub btnf11_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If LabelF11.Visible Then

        End If

    End Sub


    ''' <summary>
    ''' Asks for a value of 0 to 5 through the GETONEVALUE form until the result is in range.
    ''' smHelpDescription carries the prompt out and the answer back. If the dialog is not OK, or
    ''' the answer equals smsquare, iSkipRows keeps its value. Text that is not a whole number
    ''' brings back the old value. An answer of 7 brings back the old value and shows the prompt
    ''' again with "Invalid" in front, after an error sound.
    ''' </summary>
    Private Sub iSkiprows_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim stemp As String = ""
        Dim iOld As Integer = iSkipRows

        Dim ok As Integer = 1
        Do While ok = 1
            If stemp <> "" Then
                qsubSoundError("1")
            End If
            Dim sDiagtext As String
            sDiagtext = "Enter a value of 0 through 5 for the number of blank rows the schedule should insert following each month's activity." _
                    & smFeed
            sDiagtext &= "(a change takes place the next time a record is imported)" _
                & smFeed

            smHelpDescription = stemp & sDiagtext & smFeed & cmChar & "value" & smdot & iSkipRows

            Dim bool As Boolean = qfunOpenAForm(Me, "GETONEVALUE")

            Me.Refresh()
            If bool And modDialogResult = Windows.Forms.DialogResult.OK _
                            And smHelpDescription <> smsquare Then
                Try
                    iSkipRows = CType(Trim(smHelpDescription), Integer)
                Catch
                    iSkipRows = iOld
                End Try
            End If
            stemp = ""
            If iSkipRows < 0 Or iSkipRows > 5 Then

                stemp = "Invalid" & smFeed
                iSkipRows = iOld
            End If
            If stemp = "" Then
                ok = 0
            End If
        Loop

        ' The shared prompt and answer text is cleared so it does not carry over to the next use.
        smHelpDescription = ""

    End Sub
    Private Sub LabelF11_MouseUp(ByVal sender As Object, _
          ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF11.MouseUp
        If e.Button = MouseButtons.Left Then btnf11_Click(sender, New System.EventArgs)
    End Sub
    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubCopyListView()

    End Sub

    Private Sub LabelF8_MouseUp(ByVal sender As Object, _
               ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button = MouseButtons.Left Then btnf8_Click(sender, New System.EventArgs)
    End Sub


    Private Sub LabelF3_MouseUp(ByVal sender As Object, _
           ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = MouseButtons.Left Then btnf3_Click(sender, New System.EventArgs)

    End Sub
    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim frm As New FormMarketingRTB
        ' Shows the marketing form modally and disposes it once it closes.
        frm.ShowDialog(Me)
        frm.Dispose()

    End Sub
    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs)

    End Sub

    Private Sub DP1_CloseUp(sender As Object, e As EventArgs) Handles DP1.CloseUp

    End Sub
    Private Sub btnSecondPass_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub LabelF8_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF8.VisibleChanged
        ' Keeps the menu item's Enabled state in step with the label, so the menu offers F8 only
        ' while the key is live.
        mmenuF8.Enabled = LabelF8.Visible
    End Sub
    Private Sub LabelF11_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF11.VisibleChanged
        mmenuF11.Enabled = LabelF11.Visible
    End Sub

    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted
        Try
            ' The drop-down is closed first; an error while closing it is ignored.
            CBFontSize.DroppedDown = False
        Catch ex As Exception

        End Try
        Call psubCalculateMonths()
        ' After psubCalculateMonths, the box text is set to iSecondPeriodMonths, which replaces
        ' the text the user picked.
        CBFontSize.Text = iSecondPeriodMonths
        CBFontSize.Refresh()
    End Sub

    Private Sub psubCalculateMonths()

    End Sub

    Private Sub CBFiscalMonth_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBFiscalMonth.Leave
        If bIAmLoaded Then
            Try
                ' When the text is a number equal to iEndingFiscalMonth, nothing happens. Any
                ' other text, including text that is not a number, goes to psubFiscalMonthChanged.
                If CInt(CBFiscalMonth.Text) = iEndingFiscalMonth Then
                Else
                    psubFiscalMonthChanged()
                End If
            Catch
                psubFiscalMonthChanged()
            End Try
        End If
    End Sub

    Private Sub CBFiscalMonth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBFiscalMonth.TextChanged
        If bIAmLoaded Then
            psubFiscalMonthChanged()
        End If
    End Sub
    ''' <summary>
    ''' Text that is not a number counts as 0. Any value outside 1 to 12, such as 13 or 0, puts the
    ''' text back to iEndingFiscalMonth. bIAmLoaded is False during that change so the TextChanged
    ''' it raises does nothing. A valid month is stored, and the F6 routine runs again only when
    ''' quarterly totals are on, pasted rows exist and LabelF6 is visible.
    ''' </summary>
    Private Sub psubFiscalMonthChanged()
        Dim iTemp As Integer
        Try
            iTemp = CBFiscalMonth.Text
        Catch
            iTemp = 0
        End Try
        If iTemp < 1 Or iTemp > 12 Then
            bIAmLoaded = False
            CBFiscalMonth.Text = iEndingFiscalMonth
            bIAmLoaded = True
        Else
            iEndingFiscalMonth = iTemp

            If bIAmLoaded Then
                If bShowQuarterlyTotals Then
                    If alPastedArray.Count > 0 Then
                        If LabelF6.Visible Then
                            btnf6_Click(LabelF6, New EventArgs)
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub CB1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB1.CheckedChanged
        ' The flag is set even before loading finishes; the F6 rerun below needs the form loaded,
        ' pasted rows and a visible LabelF6.
        If CB1.Checked Then
            bShowQuarterlyTotals = True
        Else
            bShowQuarterlyTotals = False
        End If
        If bIAmLoaded Then
            If alPastedArray.Count > 0 Then
                If LabelF6.Visible Then
                    btnf6_Click(sender, New EventArgs)
                End If
            End If
        End If

    End Sub

    Private Sub CBJumpTo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBJumpTo.CheckedChanged
        If bIAmLoaded Then

            Try
                ' Only when the box is checked and the list has more than 20 rows: alPastedArray
                ' is saved to smUSCcopyfile under "Schedule", that file is loaded through
                ' qsubSetDataObjectFromAFile, and F6 runs. Unchecking does nothing, and errors are
                ' swallowed.
                If ListView1.Items.Count > 20 Then

                    If CBJumpTo.Checked Then

                        Try
                            modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", alPastedArray, True)
                            Call qsubSetDataObjectFromAFile(smUSCcopyfile)
                            btnf6_Click(LabelF6, New EventArgs)
                        Catch

                        End Try


                    End If

                End If
            Catch

            End Try
        End If

    End Sub

End Class
