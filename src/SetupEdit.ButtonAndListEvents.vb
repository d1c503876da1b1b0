' Event handlers for the record-list setup screen turn button clicks, label clicks, key presses,
' mouse actions and context-menu choices into calls on the screen's psub routines for adding,
' editing, deleting, sorting and saving records. ListView1 is the central control: most handlers
' first refresh iRow from it through qsubGetListViewIndex and qIndex, then call psubButtonSet so
' the function labels match the new selection. TboxMRDelete.Visible acts as the Delete Several
' mode flag; the double-click, mouse-up, escape, context-menu and closing handlers each check it
' and behave differently while it is shown. bqMustEnd, set by the timer, lets the form close
' without the escape checks. The Closed handler resets shared module-level state so the next
' opening of the screen starts clean.
Option Strict Off
Option Explicit On

Partial Public Class SetupEdit

    Inherits MasterForm

    Friend WithEvents lblKeyin As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents lblRTB1 As System.Windows.Forms.Label
    Friend WithEvents lblF5Cover As System.Windows.Forms.Label
    Friend WithEvents TboxMRDelete As System.Windows.Forms.TextBox
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel

    ''' <summary>
    ''' Together with the next field, holds the report-rerun settings seen at open; SetupEdit_Closed
    ''' copies both back into the shared bmIamRerunningaReport and smIamRerunningIDNumber.
    ''' </summary>
    Dim bIopenedbmIamRerunningaReport As Boolean
    Dim sIopenedsmIamRerunningIDNumber As String
    ''' <summary>
    ''' When this is above 30 at close, the clipboard check in ModForm is run.
    ''' </summary>
    Dim iClipBoardCount As Integer

    ''' <summary>
    ''' Together with iunflag, counts rows newly flagged and unflagged during one
    ''' psubFlagDeletedRecords pass; both are reset to zero at the start of each pass.
    ''' </summary>
    Dim iflag As Integer
    Dim iunflag As Integer
    Dim mWindow As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Net result of the last Delete Several pass: rows flagged minus rows unflagged.
    ''' LabelDeleteSeveral_MouseUp resets it to zero on entry.
    ''' </summary>
    Dim iDeletedSeveral As Integer
    ''' <summary>
    ''' Passed to qsubMoveCursor when Edit Several finishes.
    ''' </summary>
    Dim alMoveCursorArray As ArrayList

    Private Sub mEditFind_click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call qsubFind(Me, ListView1)

    End Sub

    Private Sub btnF1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubF1()

    End Sub

    Private Sub btnF2_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Call psubQuickTotals()

    End Sub

    ''' <summary>
    ''' Sorting happens only while LabelF2 or LabelDeleteSeveral is visible; otherwise a sort
    ''' request is silently ignored.
    ''' </summary>
    Private Sub Sort_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If LabelF2.Visible Or LabelDeleteSeveral.Visible = True Then
            Call psubF2(True)
        End If

    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick

        ' A column click carries no extra data to Sort_Click, so an empty EventArgs is passed on.
        Dim eA As New System.EventArgs

        Call Sort_Click(sender, eA)

    End Sub

    Private Sub btnF4_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubF4()

    End Sub

    ''' <summary>
    ''' Read by Fields_Closing: while False, a user close runs psubEscape and then cancels the
    ''' close.
    ''' </summary>
    Dim bOkayToEnd As Boolean

    ''' <summary>
    ''' Per the context-menu text, argument 1 copies the selected record and 0 copies the Default
    ''' record.
    ''' </summary>
    Private Sub btnF5_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubCreateNewRecord(1)

    End Sub

    Private Sub btnF6_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Call psubCreateNewRecord(0)

    End Sub

    ''' <summary>
    ''' As with F5 and F6, argument 1 edits the selected record and 0 edits the Default record,
    ''' according to the context-menu labels.
    ''' </summary>
    Private Sub btnF7_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Call psubEditSelectedRecord(1)

    End Sub

    Private Sub btnF8_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Call psubEditSelectedRecord(0)

    End Sub

    Private Sub btnF9_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubDeleteRecord()

    End Sub

    ''' <summary>
    ''' Toggles the Delete flag in the Action column (subitem 0) of every selected row. A selected
    ''' row already showing "Delete" is cleared and a plain one becomes "Delete". Each toggled row
    ''' is then deselected. All work runs inside a progress-bar thread, and any exception is
    ''' reported through qsubThreadExError instead of being thrown.
    ''' </summary>
    Private Sub psubFlagDeletedRecords()

        Try

            Call qsubPBarBeginoThread(Me)

            Dim iItemCount As Integer
            Dim iPBarMod As Integer

            Call qsubPBar(0, almRecords.Count, "Scanning Record List")

            ' The progress bar is sized from almRecords, while the loop below walks ListView1's
            ' rows.
            iItemCount = almRecords.Count

            If iItemCount > 1000 Then
                iPBarMod = iItemCount
            End If

            Dim i As Integer
            Dim cTemp As Decimal = 0
            Dim iDisplayedCount As Integer
            iRow = -1

            iDisplayedCount = 0
            iflag = 0
            iunflag = 0

            ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
            ' Starts at index 1, so row 0 is never toggled; the MouseUp handler likewise deselects
            ' row 0 in Delete Several mode.
            For i = 1 To ListView1.Items.Count - 1

                cTemp = System.Decimal.Add(cTemp, 1)

                ' The bar is advanced only when the running count is a multiple of the step
                ' returned by qfunBumpPbar, so a long list does not redraw the bar on every row.
                If CDbl(cTemp) Mod moddata.ModForm.qfunBumpPbar(ListView1.Items.Count) = 0 Then
                    Call qsubPBar(CInt(cTemp))
                End If

                If ListView1.Items(i).Selected = True Then
                    If ListView1.Items(i).SubItems(0).Text = "Delete" Then
                        Call ModInvokeDelegates.ModInvokeListViewSubItemText(ListView1, i, 0, "")
                        ' Unflagging subtracts and flagging adds. For example, flagging 3 rows and
                        ' unflagging 1 leaves a net count of 2.
                        iDisplayedCount = iDisplayedCount - 1
                        iunflag += 1
                    Else
                        Call ModInvokeDelegates.ModInvokeListViewSubItemText(ListView1, i, 0, "Delete")
                        iDisplayedCount = iDisplayedCount + 1
                        iflag += 1
                    End If
                    ' Deselecting here means a second pass over the same rows does not toggle them
                    ' back.
                    ListView1.Items(i).Selected = False
                End If
            Next i
            ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)

            ' Published so other routines can see the net number of rows flagged by this pass.
            iDeletedSeveral = iDisplayedCount

            qsubPBarEndoThread()

        Catch ex As Exception

            Call qsubThreadExError(ex.Message, ex.ToString)

        End Try

    End Sub

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubEscape()

    End Sub
    Private Sub lboxRecords_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        imTracer = 0
    End Sub
    ''' <summary>
    ''' Key code 68 is Keys.D and 32 is Keys.Space. Either one clears the current row's selection
    ''' and focus and resets iRow to -1, but only when iRow is a valid index.
    ''' </summary>
    Private Sub lboxrecords_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        Dim sKeyCode As String = CStr(e.KeyCode)
        'modIDGetNewTemp is d or D
        If sKeyCode = "68" Or sKeyCode = "32" Then
            If iRow >= 0 And iRow < ListView1.Items.Count Then
                ListView1.Items(iRow).Selected = False
                ListView1.Items(iRow).Focused = False
                iRow = -1
            End If
        End If
    End Sub
    Private Sub ListView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyUp

        Dim sKeyCode As String
        Dim iSaveRow As Integer

        sKeyCode = CStr(e.KeyCode)
        ' Saves the previous row so a change of selection can be detected after re-reading the
        ' index.
        iSaveRow = iRow
        'modIDGetNewTemp is d or D
        If sKeyCode = "68" Then
        ElseIf sKeyCode = "32" Then
        End If

        ' qsubGetListViewIndex leaves its result in qIndex. If the row has changed while a key-in
        ' lookup string is pending, the lookup is cleared with psubKeyin("") before the buttons
        ' are refreshed.
        Call qsubGetListViewIndex(ListView1)
        iRow = qIndex
        If iRow <> iSaveRow And Trim(sLookUp) <> "" Then
            Call psubKeyin("")
        End If
        Call psubButtonSet()

    End Sub
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick

        ' Double-click editing is refused in Delete Several mode. Outside that mode, a row flagged
        ' "Delete" shows a message instead of opening the editor.
        If TboxMRDelete.Visible = False Then
            Call qsubGetListViewIndex(ListView1)
            iRow = qIndex
            If ListView1.Items.Item(iRow).SubItems(0).Text <> "Delete" Then
                Call psubEditSelectedRecord(iRow)
            Else
                Call psubDeletedIDMessage()
            End If
        Else
            Call qsubOK("Double clicking a record is not applicable while in Delete Several mode.", "Delete Several mode")
        End If

    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

        ' LabelApply is shown only in Delete Several mode. Its text follows the selection count;
        ' for example, 3 selected rows give "Apply to 3 records", with the count and both endings
        ' passed to modfunPlural.
        If LabelApply.Visible = True Then
            LabelApply.Text = ("      Apply to " & CStr(ListView1.SelectedItems.Count) & modfunPlural(ListView1.SelectedItems.Count, " record.", " records."))
        End If
    End Sub
    ''' <summary>
    ''' Builds a new menu, tMenu, each time the popup opens, then hands it and ContextMenu1 to
    ''' qsubAreMenusIdentical. Each item's Enabled state mirrors the matching function label, so the
    ''' menu offers only what the on-screen labels allow. No items are added while bqMustEnd is set.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

        Dim o As System.Windows.Forms.Control
        Dim sName As String
        Dim bBox As Boolean
        Dim tMenu As ContextMenu

        ' With no source control, or when RTB1 was clicked, RTB1 is treated as the target so that
        ' the box-specific items are based on it.
        o = ContextMenu1.SourceControl
        If o Is Nothing Then
            o = RTB1
        Else
            If qfunWasIClicked(RTB1) Then
                o = RTB1
            End If
        End If
        bBox = ModForm.qfunAmIABox(o)
        sName = UCase(o.Name)

        tMenu = New ContextMenu
        ' Refreshes iRow and the label states first, because the Enabled values copied below are
        ' read from those labels.
        Call qsubGetListViewIndex(ListView1)
        iRow = qIndex
        Call psubButtonSet()
        With tMenu
            Dim context = .MenuItems
            If bqMustEnd = False Then
                ' The edit, add and delete items are left out entirely in Delete Several mode.
                If TboxMRDelete.Visible = False Then
                    With context.Add("Edit selected record", New System.EventHandler(AddressOf btnF7_Click))
                        .Enabled = LabelF7.Enabled
                    End With
                    With context.Add("Edit Default record", New System.EventHandler(AddressOf btnF8_Click))
                        .Enabled = LabelF8.Enabled
                    End With
                    context.Add("-")
                    With context.Add("Add a new record by copying selected record", New System.EventHandler(AddressOf btnF5_Click))
                        .Enabled = LabelF5.Enabled
                    End With
                    With context.Add("Add a new record by copying Default record", New System.EventHandler(AddressOf btnF6_Click))
                        .Enabled = LabelF6.Enabled
                    End With
                    context.Add("-")
                    Dim sText As String
                    sText = "Delete selected record"
                    ' The same F9 action both deletes and undoes a delete, so the caption follows
                    ' the current row's Action column.
                    If iRow >= 0 Then
                        If ListView1.Items(iRow).SubItems(0).Text = "Delete" Then
                            sText = "Undo Delete for selected record"
                        End If
                    End If
                    With context.Add(sText, New System.EventHandler(AddressOf btnF9_Click))
                        .Enabled = LabelF9.Enabled
                    End With
                    context.Add("-")
                End If
                With context.Add("Quick Totals", New System.EventHandler(AddressOf btnF2_Click))
                    .Enabled = LabelF2.Visible
                End With
                context.Add("-")
                context.Add("Click for Help regarding ....", New System.EventHandler(AddressOf ContextMenu1_Popup))
                context.Add("   Add a new record", New System.EventHandler(AddressOf C33button_click))
                context.Add("   Edit a record", New System.EventHandler(AddressOf C34button_click))
                context.Add("   Delete a record", New System.EventHandler(AddressOf C35button_click))
                context.Add("   Convert and add existing records", New System.EventHandler(AddressOf lblClick2_Click))
                context.Add("   Screen Tips", New System.EventHandler(AddressOf btnqtips_Click))
                context.Add("   Keyin ID or Find value", New System.EventHandler(AddressOf lblclick1_Click))
                context.Add("-")
                With context.Add("Update Master File on disk now", New System.EventHandler(AddressOf lbllegendSaveFile_Click))
                    .Enabled = LabelSaveStay.Visible
                End With
                context.Add("-")
                ' If adding the box-specific items fails, ContextMenu1 is emptied and the handler
                ' returns before the close items are added.
                If bBox = True Then
                    Try
                        qMenu = New System.Windows.Forms.ContextMenu
                        qMenu.MenuItems.Clear()
                        Call QsubBoxMenuAddTo(tMenu)
                        context.Add("-")
                    Catch
                        ContextMenu1.MenuItems.Clear()
                        Exit Sub
                    End Try
                End If

                ' LabelSaveStay visible means there are changes not yet written. In that case the
                ' menu offers Escape (discard) and Finished (save and close) instead of a plain
                ' Close.
                If LabelSaveStay.Visible = False Then
                    context.Add("Close. Exit to System Menu", New System.EventHandler(AddressOf btnF4_Click))
                Else
                    context.Add("Escape. Do not Update Master File on disk", New System.EventHandler(AddressOf btnEscape_Click))
                    context.Add("-")
                    context.Add("Finished. Update Master File on disk and close", New System.EventHandler(AddressOf btnF4_Click))
                End If
                qsubAreMenusIdentical(ContextMenu1, tMenu)
            End If
        End With

    End Sub
    ''' <summary>
    ''' bIsIndexSet is a one-shot flag: when another handler has already set the index, the lookup
    ''' is skipped once and the flag is cleared for the next click.
    ''' </summary>
    Private Sub ListView1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp
        Dim iSaveRow As Integer

        iSaveRow = iRow

        If bIsIndexSet = False Then
            Call qsubGetListViewIndex(ListView1)
            iRow = qIndex
            Call psubButtonSet()
        End If
        bIsIndexSet = False
        If iRow <> iSaveRow And Trim(sLookUp) <> "" Then
            Call psubKeyin("")
        End If

        ' In Delete Several mode row 0 is forced out of the selection, so it can never be flagged.
        If TboxMRDelete.Visible = True Then
            If ListView1.Items(0).Selected = True Then
                ListView1.Items(0).Selected = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' A close started by the timer (bqMustEnd True) passes straight through and only resets the
    ''' flag. Otherwise psubEscape runs when the screen is unfinished, sorted or in Delete Several
    ''' mode. The flags are then checked again, so the close is cancelled only if psubEscape left
    ''' them unresolved.
    ''' </summary>
    Private Sub Fields_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If bqMustEnd = False Then

            If bOkayToEnd = False Or bWasFileSorted = True Or TboxMRDelete.Visible = True Then
                Call psubEscape()
                If bOkayToEnd = False Or bWasFileSorted = True Then
                    e.Cancel = True
                End If
            End If
        Else
            bqMustEnd = False
        End If

    End Sub

    ''' <summary>
    ''' Resets the shared module-level state this screen used, so the next screen opened starts
    ''' without leftover flags, lists or notes.
    ''' </summary>
    Private Sub SetupEdit_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        If iClipBoardCount > 30 Then
            Call ModForm.qsubShouldClipboardbeCleared()
        End If

        ' Runs before ListView1 is disposed, while the list view still exists.
        Call psubSetColumnWidths()

        ListView1.Dispose()

        bmIWasCalledFromSetUpEdit = False
        bmmodIDDisplayNotesOnSetupEdit = False

        ' Leaves a two-element array whose first element is 0.
        ReDim imSetupEditExtraFields(1)
        imSetupEditExtraFields(0) = 0

        alSetupEditAutoPasteFields = New ArrayList
        bmSetupEditAutoPasteIsActive = False
        Call modIDNotesCloseNotes()

        ' Restores the report-rerun values captured in this form's own fields.
        bmIamRerunningaReport = bIopenedbmIamRerunningaReport
        smIamRerunningIDNumber = sIopenedsmIamRerunningIDNumber

        alModIDNumbers = New ArrayList
        aGLArrayList = New ArrayList
        alModColorChangeFontsForTheseForms = New ArrayList

    End Sub

    Private Sub lblKeyin_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblKeyin.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Non-blank while a key-in lookup is in progress; a change of row clears it through
    ''' psubKeyin("").
    ''' </summary>
    Dim sLookUp As String
    Dim bIsIndexSet As Boolean
    ''' <summary>
    ''' Index of the current list row; -1 means no row is selected.
    ''' </summary>
    Dim iRow As Integer

    Dim bWasFileSorted As Boolean
    Dim bShiftKey As Boolean
    Dim sRTBLinks() As String
    ''' <summary>
    ''' Clears bShiftKey when Shift is released.
    ''' </summary>
    Private Sub SetupEdit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.ShiftKey Then
            bShiftKey = False
        End If
    End Sub
    Private Sub SetupEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick

        Dim sMsg As String

        If bqMustEnd = False Then
            sMsg = "To Create a new record from, or to Edit or Delete an existing record," & smFeed
            sMsg = sMsg & "click the record to select it, then click an available function." & smFeed
            sMsg = sMsg & smFeed
            sMsg = sMsg & "Double click a record to open the Edit screen immediately." & smFeed
            sMsg = sMsg & smFeed
            sMsg = sMsg & "To edit a record flagged 'Delete', first Undo the Delete by selecting clicking the record, then F9." & smFeed

            qfunMsgBox(sMsg, "Existing records", "K", "K")

        End If
    End Sub
    Private Sub lblclick1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Call qsubQuickHelp("C05")

    End Sub
    Private Sub lblClick2_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Call qsubQuickHelp("F60")

    End Sub
    Private Sub lbllegendSaveFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubStayHereSave()

    End Sub
    Private Sub btnqtips_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Call qsubQuickHelp("C00")
        Call psubFocus()

    End Sub
    ''' <summary>
    ''' Sets bqMustEnd before psubClose so that Fields_Closing lets the close through without the
    ''' escape checks.
    ''' </summary>
    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        bqMustEnd = True
        Call psubClose()
        Timer1.Stop()

    End Sub

    ''' <summary>
    ''' A left click on the caption hides both the caption and the rich text box.
    ''' </summary>
    Private Sub lblRTB1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblRTB1.MouseDown

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            lblRTB1.Visible = False
            RTB1.Visible = False
        End If

    End Sub

    Private Sub RTB1_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseUp

        ' Opens the help link at the caret position, using the link table held in sRTBLinks.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Try
                Call ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch 'only because I'm clicking bottom right just beyond the text
            End Try
        End If

    End Sub

    Private Sub labelsavestay_Mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelSaveStay.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call psubStayHereSave()
        End If

    End Sub

    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call psubF1()
        End If
    End Sub


    Private Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF2.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call psubQuickTotals()
        End If

    End Sub

    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call psubF4()
        End If

    End Sub

    Private Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call psubCreateNewRecord(1)
        End If

    End Sub

    Private Sub LabelF6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF6.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call psubCreateNewRecord(0)
        End If

    End Sub

    Private Sub LabelF7_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF7.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call psubEditSelectedRecord(1)
        End If
    End Sub

    ''' <summary>
    ''' Runs Edit Several. It explains the routine, asks for confirmation and, when AutoPaste is
    ''' active, asks whether to auto-advance. It then opens the field editor for one row after
    ''' another until the edit screen stops the walk or the list's start or end is reached. All walk
    ''' flags are reset afterwards, whatever the outcome.
    ''' </summary>
    Private Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' Clears the auto-advance and Edit Several field state before the prompts, so no
            ' setting carries over from an earlier run.
            bmmodIDAutoPasteGetNext = False
            immodIDEditSeveralField = 0

            Dim sMsg As String = smFeed
            Dim iResponse As String
            Dim iBox As Integer

            sMsg = sMsg & "This routine opens the Field Editing screen"
            ' iRow below 1 means no row is selected, or row 0 is selected; either way the walk
            ' will begin at row 1.
            If iRow < 1 Then
                sMsg = sMsg & " for the first listed record." & smFeed
                sMsg = (sMsg & CStr(cmFont08) & CStr(cmItalic) & "(Or cancel, single click a different beginning record and click Edit Several again.)" & smFeed)
            Else
                sMsg = sMsg & " for the selected record." & smFeed
            End If
            sMsg = (sMsg & "     When finished with a record on the Field Editing screen, click:" & smFeed)
            sMsg = (sMsg & "     Finished, get next (to edit the next listed record)" & smFeed)
            sMsg = (sMsg & "     Finished, get prior (to edit a prior record)" & smFeed)
            sMsg = (sMsg & CStr(cmItalic) & CStr(cmFont08) & "      (with either Finished, the system will focus on the active field for the next record)" & smFeed)
            sMsg = (sMsg & "     Escape (to end the routine)" & smFeed)

            sMsg = (sMsg & smFeed)

            sMsg = (sMsg & "The Default and any records flagged to ""Delete"" in the Action column will be skipped." & smFeed)
            If smAPPU = "FXQ" Then
                sMsg = (sMsg & "Any records with a Disposal Date will be skipped." & smFeed)
            End If

            sMsg = (sMsg & smFeed)

            sMsg = (sMsg & "The routine will automatically end when it reaches the end or beginning of the file." & smFeed)

            sMsg = (sMsg & smFeed)

            ' Message-box padding grows with the content: 500 for the base text, 100 more when the
            ' AutoPaste tip is added, and 50 more for the second prompt.
            iBox = 500
            sMsg = (sMsg & CStr(cmGreen) & CStr(cmBold) & "Tip:" & smFeed)
            sMsg = sMsg & "Records will be presented for editing in sequential order." & smFeed
            sMsg = (sMsg & "Therefore, it may be beneficial to cancel and first sort the record listing by clicking a column header." & smFeed)
            If LabelViewAll.Visible = True Then
                sMsg = (sMsg & CStr(cmItalic) & CStr(cmFont08) & "     (click """ & Trim(LabelViewAll.Text) & """ to sort by values in one of the currently non-displayed field columns)" & smFeed)
            End If
            If bmSetupEditAutoPasteIsActive = False Then
                sMsg = sMsg & smFeed
                sMsg = (sMsg & CStr(cmGreen) & CStr(cmBold) & "Tip:" & smFeed)
                sMsg = sMsg _
         & "If many records will be receiving the same field value, it may be beneficial to cancel and click ""AutoPaste"" to select a field and new value " _
               & "for automatic insertion and, when using Edit Several, record advancement." & smFeed
                iBox = iBox + 100
            End If
            sMsg = sMsg & smFeed

            iResponse = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(iBox), "Edit Several Records", "YC", "Y")
            Me.Refresh()
            If iResponse = "Y" Then
                If bmSetupEditAutoPasteIsActive = True Then
                    sMsg = smFeed
                    sMsg = (sMsg & "AutoPaste is active.  The Field Editing screen will display an AutoPaste label." & smFeed)
                    sMsg = (sMsg & "     After clicking the label, the system can automatically advance to the next record." & smFeed)
                    sMsg = (sMsg & smFeed)
                    sMsg = (sMsg & "Please select:" & smFeed)
                    sMsg = (sMsg & "Y = Automatically advance to next record when AutoPaste is clicked" & smFeed)
                    sMsg = (sMsg & CStr(cmItalic) & CStr(cmFont08) & "        (to see ""what happened"" after advancing to the next record, click ""Finished, Get Prior"")" & smFeed)
                    sMsg = (sMsg & "N  = No, do not automatically advance" & smFeed)
                    sMsg = (sMsg & smFeed)
                    iBox = iBox + 50
                    ' Y turns on auto-advance and N continues without it; both are turned into Y
                    ' so the walk runs. Only C cancels.
                    iResponse = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(iBox), "Automatically advance to next record?", "YNC", "N")
                    Me.Refresh()
                    If iResponse = "Y" Then
                        bmmodIDAutoPasteGetNext = True
                    End If
                    If iResponse <> "C" Then
                        iResponse = "Y"
                    End If
                End If
            End If
            If iResponse = "Y" Then
                'need to walk thru here
                Dim iLast As Integer

                Try

                    ' Starts one row before iRow because the loop steps before editing. For
                    ' example, iRow 5 gives 4, and the first pass edits row 5. An iRow of -1 or 0
                    ' is clamped to 0, so the first pass edits row 1.
                    iLast = iRow - 1
                    If iLast < 0 Then
                        iLast = 0
                    End If
                    ' The form is disabled during the walk. Each psubEditSelectedRecord call does
                    ' its editing and may clear bmWalkingThruFields or set bmWalkingThruGetPrior
                    ' to steer the loop.
                    bmWalkingThruFields = True
                    Call psubWalkThruLabelsOff(True)
                    Me.Enabled = False
                    Do While bmWalkingThruFields = True
                        If bmWalkingThruGetPrior = True Then
                            iLast = iLast - 1
                        Else
                            iLast = iLast + 1
                        End If
                        ' Reaching row 0 or stepping past the last row ends the walk, matching the
                        ' message that the routine ends at either end of the file.
                        If iLast = 0 Or iLast >= ListView1.Items.Count Then
                            Exit Do
                        End If
                        iRow = iLast
                        Dim bContinue As Boolean = True
                        Try
                            ' Rows flagged "Delete" are skipped. For FXQ, rows whose unpacked
                            ' record has a non-blank field 21 are also skipped, as the message
                            ' describes for records with a Disposal Date.
                            If ListView1.Items(iRow).SubItems(0).Text = "Delete" Then
                                bContinue = False
                            End If
                            If bContinue = True Then
                                If smAPPU = "FXQ" Then
                                    Try
                                        Call modUnpack(CStr(almRecords(iRow)))
                                        If Trim(samRecord(21)) <> "" Then
                                            bContinue = False
                                        End If
                                    Catch
                                    End Try
                                End If
                            End If
                        Catch
                        End Try
                        If bContinue = True Then
                            ' Cleared before each edit, so a "get prior" choice moves back only
                            ' one row unless the edit screen sets it again.
                            bmWalkingThruGetPrior = False
                            Call psubEditSelectedRecord(1)
                        End If
                    Loop
                Catch
                End Try
                ' Re-enables the form and focuses the last row reached. Any row below 20 scrolls
                ' the list to the top; later rows are scrolled into view themselves.
                Try
                    Call psubWalkThruLabelsOff(False)
                    Me.Enabled = True
                    ListView1.Items(iRow).Focused = True
                    If iRow < 20 Then
                        ListView1.Items(0).EnsureVisible()
                    Else
                        ListView1.Items(iRow).EnsureVisible()
                    End If
                Catch
                End Try
            End If
            ' Resets all walk state even when the user cancelled at the prompts.
            immodIDEditSeveralField = 0
            bmWalkingThruFields = False
            bmWalkingThruGetPrior = False
            bmmodIDAutoPasteGetNext = False
            ListView1.Refresh()

            Call psubFocus()
            Call qsubMoveCursor(alMoveCursorArray)
        End If


    End Sub

    ''' <summary>
    ''' True hides the bar labels and lblF5Cover and removes LabelHideLabels' border for the Edit
    ''' Several walk; False restores all of them. Errors are swallowed.
    ''' </summary>
    Private Sub psubWalkThruLabelsOff(ByVal boff As Boolean)

        Try
            If boff = True Then
                LBar2.Visible = False
                LBar1.Visible = False
                LBar6.Visible = False
                Lbar8.Visible = False
                LBar9.Visible = False
                Lbar7.Visible = False
                lblF5Cover.Visible = False
                LabelHideLabels.BorderStyle = BorderStyle.None
            Else
                LBar2.Visible = True
                LBar1.Visible = True
                LBar6.Visible = True
                Lbar8.Visible = True
                LBar9.Visible = True
                Lbar7.Visible = True
                lblF5Cover.Visible = True
                LabelHideLabels.BorderStyle = BorderStyle.FixedSingle
            End If
        Catch
        End Try
    End Sub

    Private Sub LabelF9_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF9.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            psubDeleteRecord()
        End If

    End Sub

    Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' In Delete Several mode, Escape leaves that mode through psubLabelApply(False)
            ' instead of escaping the whole screen.
            If TboxMRDelete.Visible = True Then
                psubLabelApply(False)
            Else
                psubEscape()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Enters Delete Several mode after a confirmation whose default answer is Cancel. The
    ''' instruction box is laid over the panel, Apply replaces the disabled F4 label, save and
    ''' totals labels are hidden, multi-select is switched on and mWindow is disabled. From here on,
    ''' TboxMRDelete.Visible is what the other handlers test.
    ''' </summary>
    Private Sub LabelDeleteSeveral_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelDeleteSeveral.MouseUp

        Dim sMsg As String
        Dim iResponse As String

        sMsg = smFeed & ""
        sMsg = sMsg & "Flag several to delete allows you to select and set the Delete flag for multiple records." & smFeed
        sMsg = (sMsg & cmItalic & cmFont08 & "     (records are not deleted until the Master File is Updated)" & smFeed)
        sMsg = sMsg & smFeed
        sMsg = sMsg & "Instructions for selecting records and other functions will appear." & smFeed
        sMsg = sMsg & smFeed
        sMsg = (sMsg & cmBold & cmGreen & "Tip:" & smFeed)
        sMsg = sMsg & "It can be helpful to first sort and group records by a column value, such as " & saFName(3) & " or " & saFName(26) & ", which will isolate them for selection." & smFeed
        sMsg = sMsg & "Click any column header to sort the list." & smFeed
        sMsg = sMsg & smFeed

        iResponse = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Continue with Delete Several records?", "YC", "C")
        If iResponse = "Y" Then
            ' Starts the net count from zero and clears any single selection, so earlier clicks
            ' are not carried into the multi-select.
            iDeletedSeveral = 0
            If iRow >= 0 Then
                ListView1.Items(iRow).Selected = False
            End If
            iRow = -1
            Call psubFocus()
            LabelApply.Text = "      Apply to "
            LabelApply.Width = LabelEsc.Width
            lblKeyin.Visible = False
            With TboxMRDelete
                .Left = PanelScreens.Left + 1
                .Top = PanelScreens.Top + 1
                ' The box is sized to cover the panel up to just past LabelF2's right edge.
                .Width = LabelF2.Left + LabelF2.Width + 4
                .Height = PanelScreens.Height - 1
                .Text = "Select multiple records to flag for deletion or undo Delete if currently flagged." & smFeed
                .Text = .Text & "1) To select or unselect randomly: Hold Control key down while clicking records." & smFeed
                .Text = .Text & "2) To select a range: Click a record.  Hold Shift key down.  Click another row to mark end of range." & smFeed
                .Text = .Text & "        To select multiple ranges, keep Control key down." & smFeed
                .Text = .Text & "Click Apply when done." & smFeed
                .Text = .Text & "     Action column for selected records will be flagged Delete." & smFeed
                .Text = .Text & "     Deletion occurs when Master File is updated to disk." & smFeed
                .Text = .Text & "To unselect all, click the Default record." & smFeed
                .Text = .Text & "Click Escape to cancel process and ignore any selections." & smFeed
                .Visible = True
                .BringToFront()
            End With
            ' LabelApply is placed exactly over LabelF4, which is disabled and sent behind it.
            With LabelApply
                .Left = LabelF4.Left
                .Top = LabelF4.Top
                .Width = LabelF4.Width
                modLabelEnable(LabelF4, False)
                LabelF4.SendToBack()
                .Visible = True
                .BringToFront()
            End With

            LabelSaveStay.Visible = False
            LabelF2.Visible = False
            LblClickHeaderToSort.Visible = True
            LabelTrialBalance.Visible = False
            LabelAutoPaste.Visible = False

            LabelEsc.Text = modLabelSetText(LabelEsc, "Escape from Flag Several")
            ToolTip1.SetToolTip(LabelEsc, " Click to cancel Flag Several. ")
            ToolTip1.SetToolTip(lblRow, " Count of records to be flagged Delete or unflagged. ")

            lblRow.Text = "Selections: 0"
            ' Multi-select is what lets Control-click and Shift-click choose the rows that
            ' psubFlagDeletedRecords toggles.
            ListView1.MultiSelect = True
            mWindow.Enabled = False
        End If

    End Sub

End Class
