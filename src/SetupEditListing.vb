' Lists one company's master-file records on a ListView and lets the user add, edit, flag for
' deletion, sort and save them; the derived screen supplies the Field Editing form through
' pfunFieldsScreen. The records are packed strings in almRecords, with row 0 always the Default
' record. alActions holds each row's action text (blank, New, Edited or Delete) at the same index
' as almRecords and as the ListView rows. An add or edit unpacks a record into samRecord, runs the
' Field Editing screen through psubGoToFields, packs it back and rebuilds the row with
' pfunRowItem. iaChangeTotals counts pending changes and, with bWasFileSorted, decides whether
' closing must save or ask; Delete flags remove nothing until psubSaveTheMasterFile runs.
Option Strict Off
Option Explicit On

''' <summary>
''' The Record Listing screen (as SetupEdit) that the GLQ general-ledger accounts (SetupEditGL) and
''' the FDS rentals and leases clients (SetupEditBELTERA) share: the list, its labels, keys and
''' menus, adding, editing, deleting and saving records. Each screen's designer creates the controls
''' declared here; each gives its own Field Editing screen (pfunFieldsScreen) and F3.
''' </summary>
Public MustInherit Class SetupEditListing
    Inherits MasterForm

    ''' <summary>
    ''' Its items are not fixed: ContextMenu1_Popup builds a new menu on each popup from the current
    ''' labels and selection.
    ''' </summary>
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents lblKeyin As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblclick1 As System.Windows.Forms.Label
    Friend WithEvents lblClick2 As System.Windows.Forms.Label
    Friend WithEvents lblDemo As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents lblRTB1 As System.Windows.Forms.Label
    Friend WithEvents lblF5Cover As System.Windows.Forms.Label
    ''' <summary>
    ''' Visible only while Delete Several mode is on. Several handlers test its Visible property to
    ''' tell that mode apart, so it must be hidden again whenever the mode ends (psubLabelApply does
    ''' this).
    ''' </summary>
    Friend WithEvents TboxMRDelete As System.Windows.Forms.TextBox
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LBar1 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LabelCreate As System.Windows.Forms.Label
    Friend WithEvents Lbar4 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents LabelF6 As System.Windows.Forms.Label
    Friend WithEvents Lbar5 As System.Windows.Forms.Label
    Friend WithEvents LabelEdit As System.Windows.Forms.Label
    Friend WithEvents LabelF7 As System.Windows.Forms.Label
    Friend WithEvents LabelF8 As System.Windows.Forms.Label
    Friend WithEvents LabelDelete As System.Windows.Forms.Label
    Friend WithEvents LabelDeleteSeveral As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
    Friend WithEvents LabelSaveStay As System.Windows.Forms.Label
    Friend WithEvents lblRow As System.Windows.Forms.Label
    Friend WithEvents lblRowNumber As System.Windows.Forms.Label
    Friend WithEvents lblChangesNew As System.Windows.Forms.Label
    Friend WithEvents lblChangesEdit As System.Windows.Forms.Label
    Friend WithEvents lblChangesDelete As System.Windows.Forms.Label
    Friend WithEvents lblRecordCount As System.Windows.Forms.Label
    Friend WithEvents LabelF9 As System.Windows.Forms.Label
    Friend WithEvents Lbar7 As System.Windows.Forms.Label
    Friend WithEvents Lbar8 As System.Windows.Forms.Label
    Friend WithEvents LBar9 As System.Windows.Forms.Label
    Friend WithEvents LabelApply As System.Windows.Forms.Label
    Friend WithEvents LabelSSDemoMessage As System.Windows.Forms.Label
    Friend WithEvents LblClickHeaderToSort As System.Windows.Forms.Label
    Friend WithEvents LabelIDList As System.Windows.Forms.Label
    ''' <summary>
    ''' Its visibility also decides whether menuCopyList is enabled, through
    ''' LabelTrialBalance_VisibleChanged.
    ''' </summary>
    Friend WithEvents LabelTrialBalance As System.Windows.Forms.Label
    Friend WithEvents LabelAutoPaste As System.Windows.Forms.Label
    Friend WithEvents LabelViewAll As System.Windows.Forms.Label
    Friend WithEvents LabelHideLabels As System.Windows.Forms.Label
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader


    ''' <summary>
    ''' The global rerun-report values as they were when this screen loaded; the Closed handler
    ''' writes them back, so the globals end as they were when the screen opened.
    ''' </summary>
    Friend bIopenedbmIamRerunningaReport As Boolean
    Friend sIopenedsmIamRerunningIDNumber As String
    ''' <summary>
    ''' Lines this screen has put on the Clipboard since it last cleared it; above 30, closing the
    ''' screen asks whether the Clipboard should be cleared.
    ''' </summary>
    Friend iClipBoardCount As Integer

    ''' <summary>
    ''' Rows flagged and unflagged by the last Delete Several apply, used only for its results
    ''' message.
    ''' </summary>
    Friend iflag As Integer
    Friend iunflag As Integer
    ''' <summary>
    ''' The Window menu; psubMyMainMenu keeps a reference so Delete Several mode can disable it and
    ''' psubLabelApply can enable it again.
    ''' </summary>
    Friend mWindow As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Net change in Delete flags from one Delete Several apply (flagged minus unflagged);
    ''' psubLabelApply adds it to the "To delete" counter.
    ''' </summary>
    Friend iDeletedSeveral As Integer
    ''' <summary>
    ''' The function labels handed to qsubMoveCursor after help or Edit Several; filled in the order
    ''' F1, F2, F5 to F9, Escape, F4 at Load.
    ''' </summary>
    Friend alMoveCursorArray As ArrayList

    Friend Sub mEditFind_click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call qsubFind(Me, ListView1)

    End Sub

    Friend Sub btnF1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubF1()

    End Sub

    Friend Sub btnF2_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Call psubQuickTotals()

    End Sub

    ''' <summary>
    ''' Sorting is offered while LabelF2 is shown or LabelDeleteSeveral is shown, so it also works
    ''' in Delete Several mode, where LabelF2 is hidden. A column click comes here too; the column
    ''' clicked does not choose the sort field, the Sort screen opened by psubF2 does.
    ''' </summary>
    Friend Sub Sort_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If LabelF2.Visible Or LabelDeleteSeveral.Visible = True Then
            Call psubF2(True)
        End If

    End Sub

    Friend Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick

        Dim eA As New System.EventArgs

        Call Sort_Click(sender, eA)

    End Sub

    Friend Sub btnF4_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubF4()

    End Sub

    ''' <summary>
    ''' True while nothing is pending. psubLabelCount sets it from iaChangeTotals(0), and False
    ''' makes Escape and closing the window ask before changes are lost.
    ''' </summary>
    Friend bOkayToEnd As Boolean

    ''' <summary>
    ''' F5 passes 1 (copy the selected record) and F6 passes 0 (copy the Default record); the
    ''' context menu items call these same handlers.
    ''' </summary>
    Friend Sub btnF5_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubCreateNewRecord(1)

    End Sub

    Friend Sub btnF6_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Call psubCreateNewRecord(0)

    End Sub

    Friend Sub btnF7_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Call psubEditSelectedRecord(1)

    End Sub

    ''' <summary>
    ''' The context menu's "Edit Default record" comes here and passes 0. Releasing the mouse on the
    ''' F8 label instead starts Edit Several in LabelF8_MouseUp.
    ''' </summary>
    Friend Sub btnF8_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Call psubEditSelectedRecord(0)

    End Sub

    ''' <summary>
    ''' psubDeleteRecord toggles the flag, so the same key both flags a record and undoes the flag.
    ''' </summary>
    Friend Sub btnF9_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubDeleteRecord()

    End Sub

    ''' <summary>
    ''' psubLabelApply hands this to moddata.oThread. It toggles the Delete flag of each selected
    ''' row, clears the selection and leaves its counts in iflag, iunflag and iDeletedSeveral. It
    ''' changes only the ListView's Action text and not alActions; psubSyncActions copies the flags
    ''' over before any rebuild, and psubSaveTheMasterFile reads the ListView text directly. Errors
    ''' go to qsubThreadExError rather than being raised.
    ''' </summary>
    Friend Sub psubFlagDeletedRecords()

        Try

            Call qsubPBarBeginoThread(Me)

            Dim iItemCount As Integer
            Dim iPBarMod As Integer

            Call qsubPBar(0, almRecords.Count, "Scanning Record List")

            iItemCount = almRecords.Count

            If iItemCount > 1000 Then
                iPBarMod = iItemCount
            End If

            Dim i As Integer
            Dim cTemp As Decimal = 0
            Dim iDisplayedCount As Integer
            ' No row stays current after the apply, because every selected row is deselected
            ' below.
            iRow = -1

            iDisplayedCount = 0
            iflag = 0
            iunflag = 0

            ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
            ' The loop starts at 1, so the Default record in row 0 can never be flagged here.
            For i = 1 To ListView1.Items.Count - 1

                cTemp = System.Decimal.Add(cTemp, 1)

                ' The progress bar is moved only when the running count is a multiple of the step
                ' qfunBumpPbar returns for this row count, which keeps updates infrequent on long
                ' lists.
                If CDbl(cTemp) Mod moddata.ModForm.qfunBumpPbar(ListView1.Items.Count) = 0 Then
                    Call qsubPBar(CInt(cTemp))
                End If

                If ListView1.Items(i).Selected = True Then
                    ' Each selected row is toggled. Example: selecting three rows, one of them
                    ' already flagged, gives iflag 2, iunflag 1 and a net iDisplayedCount of 1.
                    ' Unflagging here sets the Action text to empty; unlike F9 it does not read
                    ' back the row's Tag.
                    If ListView1.Items(i).SubItems(0).Text = "Delete" Then
                        Call ModInvokeDelegates.ModInvokeListViewSubItemText(ListView1, i, 0, "")
                        iDisplayedCount = iDisplayedCount - 1
                        iunflag += 1
                    Else
                        Call ModInvokeDelegates.ModInvokeListViewSubItemText(ListView1, i, 0, "Delete")
                        iDisplayedCount = iDisplayedCount + 1
                        iflag += 1
                    End If
                    ListView1.Items(i).Selected = False
                End If
            Next i
            ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)

            ' This net count becomes the amount psubLabelApply adds to the "To delete" total; it
            ' may be negative when more rows were unflagged than flagged.
            iDeletedSeveral = iDisplayedCount

            qsubPBarEndoThread()

        Catch ex As Exception

            Call qsubThreadExError(ex.Message, ex.ToString)

        End Try

    End Sub

    Friend Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubEscape()

    End Sub
    Friend Sub lboxRecords_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        imTracer = 0
    End Sub
    ''' <summary>
    ''' e.KeyCode as a number: 68 is Keys.D and 32 is Keys.Space. Either key deselects the current
    ''' row and sets iRow to -1, which every routine here reads as no selection.
    ''' </summary>
    Friend Sub lboxrecords_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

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
    ''' <summary>
    ''' After any key in the list, iRow is reread from the list and the function labels are reset to
    ''' match it.
    ''' </summary>
    Friend Sub ListView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyUp

        Dim sKeyCode As String
        Dim iSaveRow As Integer

        sKeyCode = CStr(e.KeyCode)
        iSaveRow = iRow
        'modIDGetNewTemp is d or D
        If sKeyCode = "68" Then
        ElseIf sKeyCode = "32" Then
        End If

        ' qsubGetListViewIndex leaves its answer in qIndex, which becomes iRow.
        Call qsubGetListViewIndex(ListView1)
        iRow = qIndex
        ' Moving to another row while a lookup is being typed drops that lookup text and puts the
        ' keyin prompt back.
        If iRow <> iSaveRow And Trim(sLookUp) <> "" Then
            Call psubKeyin("")
        End If
        Call psubButtonSet()

    End Sub
    ''' <summary>
    ''' Double-click edits the clicked record directly. It is refused in Delete Several mode, where
    ''' clicks are selections, and on a row flagged Delete.
    ''' </summary>
    Friend Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick

        If TboxMRDelete.Visible = False Then
            Call qsubGetListViewIndex(ListView1)
            iRow = qIndex
            If ListView1.Items.Item(iRow).SubItems(0).Text <> "Delete" Then
                ' iRow is passed as the index. For the Default row this is 0, which
                ' psubEditSelectedRecord reads as "edit the Default record", and that is the same
                ' row.
                Call psubEditSelectedRecord(iRow)
            Else
                Call psubDeletedIDMessage()
            End If
        Else
            Call qsubOK("Double clicking a record is not applicable while in Delete Several mode.", "Delete Several mode")
        End If

    End Sub

    ''' <summary>
    ''' In Delete Several mode the Apply label shows how many rows are selected, with modfunPlural
    ''' choosing the singular or plural text.
    ''' </summary>
    Friend Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

        If LabelApply.Visible = True Then
            LabelApply.Text = ("      Apply to " & CStr(ListView1.SelectedItems.Count) & modfunPlural(ListView1.SelectedItems.Count, " record.", " records."))
        End If
    End Sub
    ''' <summary>
    ''' The menu is built new on each popup. iRow and the label states are refreshed first, so each
    ''' item's Enabled value copies the label it stands for. In Delete Several mode only Quick
    ''' Totals, help, save and close items appear. While bqMustEnd is set nothing is added.
    ''' </summary>
    Friend Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

        Dim o As System.Windows.Forms.Control
        Dim sName As String
        Dim bBox As Boolean
        Dim tMenu As ContextMenu

        ' With no source control, or when RTB1 was the control clicked, the menu is built for
        ' RTB1.
        o = ContextMenu1.SourceControl
        If o Is Nothing Then
            o = RTB1
        Else
            If qfunWasIClicked(RTB1) Then
                o = RTB1
            End If
        End If
        ' When the source is one of the boxes qfunAmIABox recognises, QsubBoxMenuAddTo adds that
        ' box's items to the menu.
        bBox = ModForm.qfunAmIABox(o)
        sName = UCase(o.Name)

        tMenu = New ContextMenu
        Call qsubGetListViewIndex(ListView1)
        iRow = qIndex
        Call psubButtonSet()
        With tMenu
            Dim context = .MenuItems
            If bqMustEnd = False Then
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
                    ' The item's text follows the F9 toggle: on a row already flagged Delete it
                    ' offers to undo the flag.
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
                If bBox = True Then
                    Try
                        ' If adding the box items fails, ContextMenu1 is emptied and the popup
                        ' ends, so no partly built menu is shown.
                        qMenu = New System.Windows.Forms.ContextMenu
                        qMenu.MenuItems.Clear()
                        Call QsubBoxMenuAddTo(tMenu)
                        context.Add("-")
                    Catch
                        ContextMenu1.MenuItems.Clear()
                        Exit Sub
                    End Try
                End If

                ' The close items depend on LabelSaveStay, which is visible exactly when changes
                ' or a sort are pending: a plain Close when nothing is pending, otherwise a choice
                ' between escaping and saving before closing.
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
    ''' When bIsIndexSet is set, the rereading of iRow is skipped for this one mouse-up; the flag is
    ''' cleared on every mouse-up so the skip never lasts longer.
    ''' </summary>
    Friend Sub ListView1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp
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

        ' In Delete Several mode the Default row is never left selected. Clicking it without
        ' Control selects only that row, and this then deselects it, which is how the mode's "To
        ' unselect all, click the Default record" works.
        If TboxMRDelete.Visible = True Then
            If ListView1.Items(0).Selected = True Then
                ListView1.Items(0).Selected = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' When bqMustEnd is set (by the timer or after a thread error) the window closes without
    ''' asking and the flag is reset. Otherwise pending changes, an unsaved sort or Delete Several
    ''' mode go through psubEscape, and the close is cancelled if changes are still pending
    ''' afterwards. Example: closing in Delete Several mode with nothing pending ends the mode
    ''' through psubLabelApply(False), and the close goes ahead.
    ''' </summary>
    Friend Sub Fields_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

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
    ''' Saves the column widths and resets the shared globals this screen set or filled (extra field
    ''' list, AutoPaste, Notes, ID list, font list), so they do not carry this screen's values after
    ''' it closes.
    ''' </summary>
    Friend Sub SetupEditListing_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        ' Only a Clipboard holding more than 30 lines from this screen leads to the question about
        ' clearing it.
        If iClipBoardCount > 30 Then
            Call ModForm.qsubShouldClipboardbeCleared()
        End If

        Call psubSetColumnWidths()

        ListView1.Dispose()

        bmIWasCalledFromSetUpEdit = False
        bmmodIDDisplayNotesOnSetupEdit = False

        ReDim imSetupEditExtraFields(1)
        imSetupEditExtraFields(0) = 0

        alSetupEditAutoPasteFields = New ArrayList
        bmSetupEditAutoPasteIsActive = False
        Call modIDNotesCloseNotes()

        ' Puts back the rerun-report state saved at Load.
        bmIamRerunningaReport = bIopenedbmIamRerunningaReport
        smIamRerunningIDNumber = sIopenedsmIamRerunningIDNumber

        alModIDNumbers = New ArrayList
        aGLArrayList = New ArrayList
        alModColorChangeFontsForTheseForms = New ArrayList

    End Sub

    Friend Sub lblKeyin_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblKeyin.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' The text typed for a lookup; empty or Nothing means the keyin prompt is showing. psubKeyin
    ''' resets it.
    ''' </summary>
    Friend sLookUp As String
    ''' <summary>
    ''' Set when iRow is already current, so that the next ListView1_MouseUp does not read it again.
    ''' </summary>
    Friend bIsIndexSet As Boolean
    ''' <summary>
    ''' The current row: -1 means none, 0 the Default record, 1 and above the records. It matches
    ''' the index in almRecords and alActions.
    ''' </summary>
    Friend iRow As Integer

    ''' <summary>
    ''' True once psubF2 has reordered the records in memory. Until they are saved it counts as a
    ''' pending change, the same as a non-zero iaChangeTotals(0).
    ''' </summary>
    Friend bWasFileSorted As Boolean
    ''' <summary>
    ''' Cleared when Shift is released.
    ''' </summary>
    Friend bShiftKey As Boolean
    ''' <summary>
    ''' The help links of the text in RTB1, passed to qsubRTBOpenHelpLink with the caret position.
    ''' </summary>
    Friend sRTBLinks() As String
    Friend Sub SetupEditListing_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.ShiftKey Then
            bShiftKey = False
        End If
    End Sub
    ''' <summary>
    ''' Double-clicking the form outside the list shows how to use the screen, unless the screen is
    ''' being forced closed.
    ''' </summary>
    Friend Sub SetupEditListing_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick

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
    Friend Sub lblclick1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Call qsubQuickHelp("C05")

    End Sub
    Friend Sub lblClick2_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Call qsubQuickHelp("F60")

    End Sub
    Friend Sub lbllegendSaveFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        psubStayHereSave()

    End Sub
    Friend Sub btnqtips_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Call qsubQuickHelp("C00")
        Call psubFocus()

    End Sub
    ''' <summary>
    ''' Forced close: bqMustEnd makes Fields_Closing let the window go without asking, and the timer
    ''' is stopped so it fires only once.
    ''' </summary>
    Friend Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        bqMustEnd = True
        Call psubClose()
        Timer1.Stop()

    End Sub

    ''' <summary>
    ''' Clicking the label hides the help text box and its label together.
    ''' </summary>
    Friend Sub lblRTB1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblRTB1.MouseDown

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            lblRTB1.Visible = False
            RTB1.Visible = False
        End If

    End Sub

    Friend Sub RTB1_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Try
                Call ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
            Catch 'only because I'm clicking bottom right just beyond the text
            End Try
        End If

    End Sub

    Friend Sub labelsavestay_Mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelSaveStay.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call psubStayHereSave()
        End If

    End Sub

    ''' <summary>
    ''' Each function label acts only when the left button is released; right clicks do nothing in
    ''' these handlers.
    ''' </summary>
    Friend Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call psubF1()
        End If
    End Sub


    Friend Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF2.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call psubQuickTotals()
        End If

    End Sub

    Friend Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call psubF4()
        End If

    End Sub

    Friend Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call psubCreateNewRecord(1)
        End If

    End Sub

    Friend Sub LabelF6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF6.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call psubCreateNewRecord(0)
        End If

    End Sub

    Friend Sub LabelF7_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF7.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Call psubEditSelectedRecord(1)
        End If
    End Sub

    ''' <summary>
    ''' Edit Several. After a confirmation, opens the Field Editing screen on one record after
    ''' another, starting at the selected row or at the first record. The walk ends when
    ''' bmWalkingThruFields is cleared or when it runs off either end of the list.
    ''' </summary>
    Friend Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' Auto-advance and the Edit Several field start cleared on each run; they are cleared
            ' again when the routine ends.
            bmmodIDAutoPasteGetNext = False
            immodIDEditSeveralField = 0

            Dim sMsg As String = smFeed
            Dim iResponse As String
            Dim iBox As Integer

            sMsg = sMsg & "This routine opens the Field Editing screen"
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

            ' iBox widens the message box as tips are added: 500 at first, 600 when the AutoPaste
            ' tip is shown, and 50 more for the second question. Example: with AutoPaste active
            ' the tip is left out, so the first box uses 500 and the second 550.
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
            ' With AutoPaste active a second question follows. Y turns on auto-advance, N goes on
            ' without it, and only Cancel stops the routine, because any other answer is turned
            ' back into Y.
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

                    ' The walk starts one row before the selected one, so the first step forward
                    ' lands on it. Example: iRow 5 gives iLast 4 and the first record edited is
                    ' row 5; iRow -1 or 0 is clamped to 0, so the walk starts at row 1.
                    iLast = iRow - 1
                    If iLast < 0 Then
                        iLast = 0
                    End If
                    ' The whole form is disabled while the Field Editing screens follow one
                    ' another, so the list cannot be changed under the walk.
                    bmWalkingThruFields = True
                    Call psubWalkThruLabelsOff(True)
                    Me.Enabled = False
                    Do While bmWalkingThruFields = True
                        ' Each step goes back or forward according to the direction set by the
                        ' last Field Editing screen. A skipped row keeps that direction, so
                        ' walking back also passes over flagged rows.
                        If bmWalkingThruGetPrior = True Then
                            iLast = iLast - 1
                        Else
                            iLast = iLast + 1
                        End If
                        ' Reaching row 0 ends the walk, so walking back never edits the Default
                        ' record; stepping past the last row ends it as well.
                        If iLast = 0 Or iLast >= ListView1.Items.Count Then
                            Exit Do
                        End If
                        iRow = iLast
                        Dim bContinue As Boolean = True
                        Try
                            ' Rows flagged Delete are skipped. For the FXQ application, records
                            ' whose field 21 is filled are also skipped, which the message calls a
                            ' Disposal Date. Any error while checking leaves the row in the walk.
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
                            ' The direction is reset before each edit, so each Field Editing
                            ' screen chooses it anew.
                            bmWalkingThruGetPrior = False
                            Call psubEditSelectedRecord(1)
                        End If
                    Loop
                Catch
                End Try
                ' Labels, the form and the focus are restored even when the walk ended through an
                ' error. Rows before 20 scroll the list to the top, so the Default stays in view.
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
            ' These globals are reset so that later openings of the Field Editing screen are not
            ' in walk mode.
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
    ''' True hides the bar labels and the F5 cover and removes LabelHideLabels' border during Edit
    ''' Several; False puts them back. Errors are ignored so a missing control cannot stop the walk.
    ''' </summary>
    Friend Sub psubWalkThruLabelsOff(ByVal boff As Boolean)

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

    Friend Sub LabelF9_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF9.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            psubDeleteRecord()
        End If

    End Sub

    ''' <summary>
    ''' In Delete Several mode Escape cancels the selections instead of leaving the screen.
    ''' </summary>
    Friend Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If TboxMRDelete.Visible = True Then
                psubLabelApply(False)
            Else
                psubEscape()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Enters Delete Several mode. TboxMRDelete covers the panel with instructions, LabelApply
    ''' takes LabelF4's place (F4 is disabled), the list allows multiple selection and the Window
    ''' menu is disabled. Saving, Quick Totals, the Trial Balance and AutoPaste are hidden.
    ''' psubLabelApply ends the mode.
    ''' </summary>
    Friend Sub LabelDeleteSeveral_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelDeleteSeveral.MouseUp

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
            iDeletedSeveral = 0
            ' The current selection is cleared so that only rows picked in this mode are applied.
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
            With LabelApply
                .Left = LabelF4.Left
                .Top = LabelF4.Top
                .Width = LabelF4.Width
                modLabelEnable(LabelF4, False)
                LabelF4.SendToBack()
                .Visible = True
                .BringToFront()
            End With

            ' Hiding LabelSaveStay also disables menuSaveStay, and hiding LabelTrialBalance
            ' disables menuCopyList, through their VisibleChanged handlers.
            LabelSaveStay.Visible = False
            LabelF2.Visible = False
            ' Hiding LabelF2 has just hidden LblClickHeaderToSort through LabelF2_VisibleChanged,
            ' so the hint is shown again here. Column sorting still works, because Sort_Click also
            ' accepts LabelDeleteSeveral.
            LblClickHeaderToSort.Visible = True
            LabelTrialBalance.Visible = False
            LabelAutoPaste.Visible = False

            LabelEsc.Text = modLabelSetText(LabelEsc, "Escape from Flag Several")
            ToolTip1.SetToolTip(LabelEsc, " Click to cancel Flag Several. ")
            ToolTip1.SetToolTip(lblRow, " Count of records to be flagged Delete or unflagged. ")

            lblRow.Text = "Selections: 0"
            ListView1.MultiSelect = True
            mWindow.Enabled = False
        End If

    End Sub

#Region "Code"
	''' <summary>
	''' The menu items are Nothing until psubMyMainMenu creates them at Load; handlers that can run
	''' before that check for Nothing.
	''' </summary>
	Friend menuCopyList As System.Windows.Forms.MenuItem
	Friend menuNotesDisplay As System.Windows.Forms.MenuItem
	Friend bViewAllColumns As Boolean
	''' <summary>
	''' While True, psubF2(True) returns at once without sorting.
	''' </summary>
	Friend bDoNotSortList As Boolean
	Friend menuIDCopyList As System.Windows.Forms.MenuItem
	Friend menuSaveStay As System.Windows.Forms.MenuItem
	''' <summary>
	''' The tooltip and Escape texts saved at Load, restored by psubLabelApply after Delete Several
	''' mode.
	''' </summary>
	Friend slblRowNumberToolTip As String
	Friend sEscText As String
	Friend sEscToolTip As String

	''' <summary>
	''' ReDim'd to four counters at Load: 1 new records, 2 edited, 3 flagged Delete, and 0 their
	''' sum, kept by psubLabelCount. Example: one new, two edited and one flagged give 4 in slot 0.
	''' </summary>
	Friend iaChangeTotals() As Integer
#End Region
#Region "Listview ListView1"
#Region "Variables"

#End Region
#Region "Methods"

#End Region

#End Region
#Region "Label Click Events"
    ''' <summary>
    ''' Ends Delete Several mode. bOKtoDelete False cancels: the selections are cleared first, so
    ''' the branch with nothing selected reports a cancellation. True with rows selected runs
    ''' psubFlagDeletedRecords on moddata.oThread. Either way the normal layout is restored
    ''' afterwards.
    ''' </summary>
    Friend Sub psubLabelApply(ByVal bOKtoDelete As Boolean)
        Dim iaSelectedIndices As System.Windows.Forms.ListView.SelectedIndexCollection
        Dim iElement As Integer
        If bOKtoDelete = False Then
            iDeletedSeveral = 0
            ListView1.MultiSelect = False
            iaSelectedIndices = ListView1.SelectedIndices
            For Each iElement In iaSelectedIndices
                ListView1.Items(iElement).Selected = False
            Next iElement
        End If

        If ListView1.SelectedItems.Count > 0 Then
            Me.Refresh()
            Me.Cursor = Cursors.WaitCursor
            moddata.oThread = New System.Threading.Thread(AddressOf psubFlagDeletedRecords)
            qsubPBarStartoThread(Me, "Flagging deleted records")
            ' When the flagging thread has reported an error, the error is shown and the screen is
            ' forced closed through bqMustEnd.
            If moddata.bmThreadError = True Then
                qsubInternalError(Me.Name + " Flag multiple records to Delete", moddata.smThreadErrorMessage)
                qsubThrowError()
                bqMustEnd = True
                psubClose()
            End If
            Me.Refresh()
            ListView1.MultiSelect = False
            LabelApply.Visible = False
            ' Example: iflag 2 and iunflag 1 report "2 records were flagged to Delete." and "1
            ' record was unflagged."
            qsubOK(CStr(iflag) & modfunPlural(iflag, " record was ", " records were ") & "flagged to Delete." & smFeed & CStr(iunflag) & modfunPlural(iunflag, " record was ", " records were ") & "unflagged.", "Delete flag results")
        Else ' no items were selected
            ListView1.MultiSelect = False
            Dim myMsg As String = "No records were selected to flag Delete."
            If bOKtoDelete = False Then
                myMsg = "Deletion process was canceled."
            End If
            qsubOK(myMsg & smFeed & "Therefore, no records were flagged or unflagged.", "No records selected")
        End If
        TboxMRDelete.Visible = False
        TboxMRDelete.SendToBack()
        Me.Refresh()
        Me.Cursor = Cursors.Default
        lblRow.Text = "Selected row:"
        Me.ToolTip1.SetToolTip(Me.lblRow, slblRowNumberToolTip)
        iRow = -1
        Me.ToolTip1.SetToolTip(Me.LabelEsc, sEscToolTip)
        psubFocus()
        mWindow.Enabled = True
        LabelEsc.Text = modLabelSetText(LabelEsc, sEscText)
        LabelApply.Visible = False
        lblKeyin.Visible = True
        LabelApply.SendToBack()
        modLabelEnable(LabelF4, True)
        LabelF4.BringToFront()
        LabelF2.Visible = True
        LabelAutoPaste.Visible = True
        ' The net count from the thread is added to the "To delete" total; a cancel leaves
        ' iDeletedSeveral at 0, so the total does not change. psubLabelCount also shows
        ' LabelSaveStay again when anything is pending, which the mode had hidden.
        psubLabelCount(3, iDeletedSeveral)
        Me.ListView1.Focus()

    End Sub


	Friend Sub LabelApply_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelApply.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			psubLabelApply(True)
		End If
	End Sub
	
	''' <summary>
	''' Help topics shared by the context menu, the Help menu and the Create, Edit and Delete
	''' labels.
	''' </summary>
	Friend Sub C33button_click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		qsubQuickHelp("C33")
	End Sub
	
	Friend Sub C34button_click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		qsubQuickHelp("C34")
	End Sub
	
	Friend Sub C35button_click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		qsubQuickHelp("C35")
	End Sub
	
	Friend Sub LabelCreate_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelCreate.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			qsubQuickHelp("C33")
			qsubMoveCursor(alMoveCursorArray)
		End If
	End Sub
	
	Friend Sub LabelEdit_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelEdit.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			qsubQuickHelp("C34")
			qsubMoveCursor(alMoveCursorArray)
		End If
	End Sub
	
	Friend Sub LabelDelete_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelDelete.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			qsubQuickHelp("C35")
			qsubMoveCursor(alMoveCursorArray)
		End If
	End Sub
	
	Friend Sub LabelSSDemoMessage_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelSSDemoMessage.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			LabelSSDemoMessage.Visible = False
		End If
	End Sub

	Friend Sub ChangeIDClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Call psubChangeIDNumber()
		psubFocus()
	End Sub
	
	Friend Sub ChangeWhoAssignsIDClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Call psubChangeWhoAssignsIDNumber()
		psubFocus()
	End Sub
	
	Friend Sub LabelAutoPaste_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelAutoPaste.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			psubAutoPasteEditDefaultRecord()
		End If
	End Sub
	
	''' <summary>
	''' The sort hint, the ID list label and the Copy ID List menu item are shown or hidden together
	''' with LabelF2, which Delete Several mode hides.
	''' </summary>
	Friend Sub LabelF2_VisibleChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LabelF2.VisibleChanged
		LblClickHeaderToSort.Visible = LabelF2.Visible
		LabelIDList.Visible = LabelF2.Visible
		menuIDCopyList.Enabled = LabelIDList.Visible
	End Sub
	
	Friend Sub LabelIDList_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelIDList.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			' The sender passed is a new Button, since LabelIDListClick does not use its
			' arguments.
			LabelIDListClick(New System.Windows.Forms.Button, System.EventArgs.Empty)
		End If
	End Sub
	Friend Sub LabelIDListClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Call psubQuickCopyIDs()
	End Sub
	
	Friend Sub NotesReorgClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Call psubNotesReorg()
	End Sub
	
	
	''' <summary>
	''' Views all fields for this session only; the message tells how to make the setting last
	''' through the View menu.
	''' </summary>
	Friend Sub Labelviewall_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelViewAll.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			psubViewAllFields()
			Dim sTemp As String = "All column field values are now displayed." & smFeed
			sTemp = sTemp & "     View is for this session only." & smFeed
			sTemp = sTemp & "To change the setting to include future sessions as well," & smFeed
			sTemp = sTemp & "     click top row ""View, View all fields""." & smFeed
			sTemp = sTemp & smFeed
			sTemp = sTemp & "Also found under View:" & smFeed
			If bmAdditionalReporting = True Then
				sTemp = sTemp & "     Include/exclude Notes" & smFeed
			End If
			sTemp = sTemp & "     Set your own columns and column order" & smFeed
			sTemp = sTemp & smFeed
			qsubOK(sTemp & qfunPadForBiggerMsgBox(300), "Temporarily viewing all fields")
		End If
	End Sub
	
	''' <summary>
	''' Toggles the lasting setting. The file is saved before psubViewAllFields runs, and that
	''' routine sets bViewAllColumns back to True for this session. So turning the setting off
	''' writes N to the file while this session keeps all the columns, which is what the message
	''' promises.
	''' </summary>
	Friend Sub ViewAllFields_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim sTemp As String = ""
		If bViewAllColumns = True Then
			sTemp = "The Record Listing screen will display fewer column field values the next time the screen is opened." & smFeed
			qsubOK(sTemp, "View setting has been changed to fewer fields")
			bViewAllColumns = False
		Else
			sTemp = "Setting has been changed for future sessions." & smFeed
			' Element 0 of imSetupEditExtraFields counts the extra columns already listed; 0 means
			' this click will add columns now.
			If imSetupEditExtraFields(0) = 0 Then
				sTemp = sTemp & "All column field values are about to be displayed." & smFeed
			End If
            sTemp = sTemp & smFeed
            sTemp = sTemp & "To later undo the ""View all fields"" setting," & smFeed
            sTemp = sTemp & "     click top row ""View, View fewer fields""." & smFeed
            qsubOK(sTemp, "View setting has been changed to all fields")
			bViewAllColumns = True
		End If
		Me.Refresh()
		psubSetSetupEditParams()
		psubViewAllFields()
	End Sub

    ''' <summary>
    ''' Toggles whether Notes are listed and saves the choice. Turning Notes on rebuilds the list
    ''' through psubF2(False) unless the last column is already Notes; turning them off leaves the
    ''' column until the screen is opened again.
    ''' </summary>
    Friend Sub IncludeNotes_Click(sender As Object, e As EventArgs)
        Dim sTemp As String = "Notes Display choice has been saved." & smFeed
        sTemp = sTemp & smFeed
        'negates, displays choice
        If bmmodIDDisplayNotesOnSetupEdit = True Then
            bmmodIDDisplayNotesOnSetupEdit = False
            sTemp = sTemp & "The Record Listing screen will not display Notes the next time the screen is opened." & smFeed
            sTemp = sTemp & smFeed
            qsubOK(sTemp, "Notes Display")
        Else
            bmmodIDDisplayNotesOnSetupEdit = True
            sTemp = sTemp & "Notes will be displayed for subsequent sessions." & smFeed
            If UCase(ListView1.Columns(ListView1.Columns.Count - 1).Text) = "NOTES" Then
                qsubOK(sTemp, "Notes Display")
            Else
                sTemp = sTemp & smFeed
                sTemp = sTemp & "Notes are about to be displayed." & smFeed
                sTemp = sTemp & smFeed
                qsubOK(sTemp, "Notes Display")
                psubF2(False)
                bDoNotSortList = False
            End If
        End If
        Me.Refresh()
        ' The menu text is updated before the settings are written, so it always names the action
        ' the next click performs.
        psubSetIncludeNotesMenuItem()
        psubSetSetupEditParams()
    End Sub
    ''' <summary>
    ''' The menu text names the opposite of the current setting.
    ''' </summary>
    Friend Sub psubSetIncludeNotesMenuItem()
		If bmmodIDDisplayNotesOnSetupEdit = False Then ' notes display from here and not on separate reports
			menuNotesDisplay.Text = "Include &Notes on list"
		Else
			menuNotesDisplay.Text = "Exclude &Notes from list"
		End If
	End Sub
	
    Friend Sub menuTheirColumns_click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Call psubGoEditTheirColumns()
	End Sub
	
    Friend Sub psubShowMarketing_click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim fMarketingRTB As New FormMarketingRTB
        fMarketingRTB.ShowDialog(Me)

		fMarketingRTB.Dispose()
	End Sub
	
	''' <summary>
	''' Copies the listed records to the Clipboard as tab-separated text for a spreadsheet. When
	''' Notes are listed with additional reporting, a question comes first: C cancels, and N sets
	''' bmmodIDExportNotes, opens the Notes file if needed and then goes on as Y. The Notes file
	''' opened here is closed again at the end.
	''' </summary>
	Friend Sub psubCopyList_click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		
		Dim sMessage As String = ""
		Dim sResponse As String = ""
		
		bmmodIDExportNotes = False
		Dim bmNotesWasClosed As Boolean = False
		If bmAdditionalReporting = True And bmmodIDDisplayNotesOnSetupEdit = True Then
			sMessage = modIDfunNotesCopyQuestion()
			sResponse = qfunMsgBox(sMessage & qfunPadForBiggerMsgBox(200), "Preparing to copy records ....", "YNC", "Y", "")
			Me.Refresh()
			
			Select Case sResponse
				Case "C"
				Case "N"
					bmmodIDExportNotes = True
					sResponse = "Y"
					If bmmodIDNotesIsOpen = False Then
						modIDsubNotesOpen("C")
						bmNotesWasClosed = True
					End If
			End Select
		Else
			sResponse = qfunMsgBox("Click Yes to copy records for pasting to Excel or another spreadsheet." & smFeed & smFeed, "Copy records?", "YC", "Y", "")
			Me.Refresh()
		End If
		
		If sResponse = "Y" Then
			Try
				Me.Cursor = Cursors.WaitCursor
				qsubDoingPBar(QBoxGraph, QBoxPB, 1, "Copying all records", 1, almRecords.Count - 1)
				Dim alRecord As New ArrayList
				' Columns from 1 to the last are copied, so the Action column is left out; the
				' header line comes first.
				alRecord = modfunListViewCopyRangePbar(ListView1, 1, ListView1.Columns.Count - 1, True, QBoxPB)
				Me.Refresh()
				' Index 1 is the Default row, which is removed whenever there is at least one
				' record. Example: a header, the Default and five records make seven lines,
				' leaving six; with only the Default listed (two lines) it stays.
				If alRecord.Count > 2 Then
					alRecord.RemoveAt(1)
				End If
				alRecord.Add("Copied from Record Listing screen")
				' Footer lines go at the end: the source, the calculated-values note when
				' LabelViewAll is hidden, and a note that long Notes are truncated when Notes are
				' listed.
				If LabelViewAll.Visible = False Then
					alRecord.Add("Calculated field values are as of most recent Monthly Posting date")
				End If
				If bmmodIDDisplayNotesOnSetupEdit = True Then
					alRecord.Add("Lengthy Notes have been truncated to approximately 1,000 characters")
				End If
				Dim sPathAndFilename As String = ModdataFunGetOurFolderPathAndFileName(msTempFile)
				sPathAndFilename = modfungetVALRERELUserFolderpath() & msTempFile
				modDatasubSaveAnyFileNew(sPathAndFilename, "ReportView", alRecord, True)
				' The lines are written to the temporary file in the user's folder, and the
				' Clipboard is filled from that file.
				qsubSetDataObjectFromAFile(sPathAndFilename)
				qsubDoingPBar(QBoxGraph, QBoxPB, 3, "", 1, 999)
				Me.Cursor = Cursors.Default
				sMessage = moddata.smFeed
				sMessage = sMessage & CStr(ListView1.Items.Count - 1) & " records have been copied to the Clipboard." & smFeed
				sMessage = sMessage & cmItalic & cmFont08 & "(Action column and Default record were excluded)" & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "If you will be pasting records, do so now, leaving this message showing." & smFeed
				sMessage = sMessage & cmFont08 & cmItalic & "(or click ""R"" to retain Clipboard contents and paste later)" & smFeed
				sMessage = sMessage & modDocumentation.modDocfunHowToPaste()
				sMessage = sMessage & smFeed
				sMessage = sMessage & "R = Retain Clipboard contents for pasting elsewhere" & smFeed
				sMessage = sMessage & "C = Clear contents, free up system resources (choose this if you've already pasted)" & smFeed
				sMessage = sMessage & smFeed
				' Y and N are relabelled Retain and Clear; N clears the Clipboard now, and any
				' other answer leaves it filled and counted in iClipBoardCount for the question at
				' close.
				sResponse = qfunMsgBox(sMessage & qfunPadForBiggerMsgBox(400), "Copy complete", "YN-Retain-Clear", "Y", "")
				Me.Refresh()
				If sResponse = "N" Then
					qsubClearClipboard()
					iClipBoardCount = 0
				Else
					iClipBoardCount = almRecords.Count - 1
				End If
			Catch ex As Exception
				' On failure the progress box is closed and the cursor reset before the message,
				' the same as after a successful copy.
				qsubDoingPBar(QBoxGraph, QBoxPB, 3, "", 1, 999)
				Me.Cursor = Cursors.Default
				Me.Refresh()
				qsubOK("The records could not be copied." & smFeed & ex.Message & smFeed, "Copy not completed")
			End Try
		End If
		bmmodIDExportNotes = False
		If bmNotesWasClosed = True Then
			modIDNotesCloseNotes()
		End If
	End Sub
	
	Friend Sub LabelTrialBalance_VisibleChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LabelTrialBalance.VisibleChanged
        ' Copying the list is offered only with additional reporting and only while the trial
        ' balance label is visible. The designer hides the label before the menus exist.
        If menuCopyList Is Nothing Then Exit Sub
        ' Copying is enabled only with additional reporting and only while the trial balance label
        ' is visible.
        If bmAdditionalReporting Then
            menuCopyList.Enabled = LabelTrialBalance.Visible
        Else
            menuCopyList.Enabled = False
        End If
    End Sub
	
	
	Friend Sub menuLVFontFamily_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		'not used, at leat not yet.
	End Sub
	
	''' <summary>
	''' The panel and the list are widened by the extra width modColorfunHowWideAmI returns. Any
	''' control named after PanelScreens with "PB" added is given the panel's width. LabelF4 goes to
	''' the panel's right edge when qfunWin7 is true, otherwise just after the record count, and
	''' LabelEsc takes the same left position. The list fills the form height less the caption, menu
	''' and scrollbar heights.
	''' </summary>
	Friend Sub SetupEditListing_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		Dim iExtra As Integer = modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 798 + iExtra
            Dim MyControl As Windows.Forms.Control
            For Each MyControl In Me.Controls
                ' The name comparison ignores case.
                If UCase(MyControl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    MyControl.Width = PanelScreens.Width
                    Exit For
                End If
            Next MyControl
            If qfunWin7() Then
                LabelF4.Left = (PanelScreens.Width - (LabelF4.Width + 10))
                LabelF4.BringToFront()
            Else
                LabelF4.Left = lblRecordCount.Left + lblRecordCount.Width + 2
                LabelF4.BringToFront()
            End If
            'LabelEsc line added 2022 to correct faint arrows
            LabelEsc.Left = LabelF4.Left
            Dim bIsCustomerMarketing As Boolean = bmMarketing
            ListView1.Width = 799 + iExtra
            ListView1.Height = Me.Height - (ListView1.Top + System.Windows.Forms.SystemInformation.CaptionHeight + System.Windows.Forms.SystemInformation.MenuHeight + System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight)
        Catch
        End Try
    End Sub
#End Region
    Friend iAmIndex As Integer = 0
    ''' <summary>
    ''' The longest ID length found when the Master File was read.
    ''' </summary>
    Friend iLongestIDLength As Integer = 0
    ' Fields a text search looks in: the ID and the description.
    Friend iLookup() As Integer = New Integer() {30, 1}
    ''' <summary>
    ''' The field numbers of the listed columns, as strings, in the order they follow the Action and
    ''' ID columns, with "N" standing for the Notes column. psubFillScreen builds the headers from
    ''' it and pfunRowItem the rows, so the two always match.
    ''' </summary>
    Friend alColumnFields As ArrayList
    ''' <summary>
    ''' The record count when the file was read or last saved, Default included.
    ''' </summary>
    Friend iOriginalFileTotal As Integer = 0
    Friend bSystemAssignsIDs As Boolean = False
    ''' <summary>
    ''' The label texts as designed, saved at Load and restored by psubButtonSet and psubLabelCount
    ''' when no record is selected or when changes are pending.
    ''' </summary>
    Friend sF4Text As String
    Friend sF9Text As String
    Friend sF5Text As String
    Friend sF7Text As String
    ''' <summary>
    ''' Set by psubGetSetupEditParams and then used for every save of the settings.
    ''' </summary>
    Friend sSetupEditParamsFile As String

#Region "Load"

    ''' <summary>
    ''' The settings are read before the menus are built, because the View menu shows them. The
    ''' master file is read before the list is filled, because psubFillScreen needs almRecords and
    ''' alActions.
    ''' </summary>
    Friend Sub SetupEditListing_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The title gets the company's name from column 4 of samCompanies for the open company.
        Text &= " for " & samCompanies(imCompanyNumber, 4)
        ' The Sort screen lists master-file fields for this kind of application.
        smAppType = "P"
        KeyPreview = True
        qsubSetFormSizes(Me)
        With PanelScreens
            .Left = 2
            .Top = 0
        End With
        ' The menus exist before the blue fade moves the labels (a move changes their visibility): those handlers enable menu items.
        psubGetSetupEditParams()
        psubMyMainMenu()
        ModColor.psubModColorBlueFade(Me, PanelScreens)
        salPage = New ArrayList
        salPage.AddRange(Me.Controls)
        salPage.AddRange(PanelScreens.Controls)
        qsubSetControls(salPage)
        salPage = New ArrayList
        With ListView1
            .Top = PanelScreens.Top + PanelScreens.Height - 1
            .Height = iMyFormHeight - .Top
        End With

        ' Rerun-report values are restored by the Closed handler.
        bIopenedbmIamRerunningaReport = bmIamRerunningaReport
        sIopenedsmIamRerunningIDNumber = smIamRerunningIDNumber
        bmIWasCalledFromSetUpEdit = True

        ' Four counters, all zero, so nothing is pending at the start.
        ReDim iaChangeTotals(3)
        ' Nothing is pending until a record changes.
        bOkayToEnd = True
        sF4Text = Trim(LabelF4.Text)
        sF9Text = Trim(LabelF9.Text)
        sF5Text = Trim(LabelF5.Text)
        sF7Text = Trim(LabelF7.Text)
        sEscText = Trim(LabelEsc.Text)
        sEscToolTip = " Exits to System Menu. Does not update the Master File with any New, Edits or Deletes. "
        slblRowNumberToolTip = " The selected row. "
        ' Each function label is set up once with its designed text, which the saved texts below
        ' copy.
        For Each lbl As Label In New Label() {LabelF1, LabelF2, LabelF3, LabelF4, LabelEsc, LabelF5, LabelF6, LabelF7, LabelF8, LabelF9, LabelSaveStay, LabelDeleteSeveral, LabelTrialBalance, LabelAutoPaste, LabelViewAll, LabelApply, LabelIDList, LabelCreate, LabelEdit, LabelDelete}
            modLabelInit(lbl, 0, True, Trim(lbl.Text), "", True)
        Next
        LabelSaveStay.Visible = False
        LabelApply.Visible = False
        lblChangesNew.Visible = False
        lblChangesEdit.Visible = False
        lblChangesDelete.Visible = False
        ' Showing or hiding this label also sets menuCopyList through
        ' LabelTrialBalance_VisibleChanged.
        LabelTrialBalance.Visible = bmAdditionalReporting
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF5)
            .Add(LabelF6)
            .Add(LabelF7)
            .Add(LabelF8)
            .Add(LabelF9)
            .Add(LabelEsc)
            .Add(LabelF4)
        End With
        With ToolTip1
            .SetToolTip(LabelEsc, sEscToolTip)
            .SetToolTip(LabelF4, " Exits to System Menu. Updates the Master File on disk with all New, Edits and Deletes. ")
            .SetToolTip(LabelSaveStay, " Updates the Master File on disk and stays on this screen. ")
            .SetToolTip(LabelF5, " Adds a new record by copying the selected record. ")
            .SetToolTip(LabelF6, " Adds a new record by copying the Default record. ")
            .SetToolTip(LabelF7, " Opens the Field Editing screen for the selected record. ")
            .SetToolTip(LabelF8, " Edits several records, one after another. ")
            .SetToolTip(LabelF9, " Flags the selected record to be deleted when the Master File is updated, or removes the flag. ")
            .SetToolTip(lblRow, slblRowNumberToolTip)
            .SetToolTip(lblRecordCount, " Records: Existing + New - Delete. ")
        End With

        ' A demo copy says in the label how many records it can hold; psubCreateNewRecord enforces
        ' that limit.
        If bShortFile Then
            lblDemo.Text = "Demo: maximum of " & Format(ibShortCount - 1, "#0") & " records"
            lblDemo.Visible = True
        End If

        psubReadTheMasterFile()
        psubFillScreen()

        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(Me.ListView1)
        psubModColorSetFontSizes()
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch
        End Try
        Me.Cursor = Cursors.Default
        iRow = -1
        ' A blank argument puts the keyin prompt in place and clears any lookup text.
        psubKeyin(" ")
        psubFocus()
        qsubMoveCursor(alMoveCursorArray)

    End Sub

    ''' <summary>
    ''' Builds the screen's menu bar (File, Edit, View, IDNumbers, Window, Help) and merges it into
    ''' MainMenu1 after clearing that menu. The File menu takes its title from the first menu of
    ''' ModForm.MainMenu1 and reuses the shared WBarFileExit item; Help reuses WBarHelpFiles and
    ''' WBarAbout.
    ''' </summary>
    Friend Sub psubMyMainMenu()
        Dim MenuMain As New MainMenu
        With MenuMain.MenuItems
            .Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)
            With MenuMain.MenuItems(MenuMain.MenuItems.Count - 1).MenuItems
                WBarFileExit.Text = "Escape/E&xit to System Menu"
                .Add(WBarFileExit)
                .Add("-")
                menuSaveStay = New MenuItem("&Update Master File on disk now", AddressOf lbllegendSaveFile_Click)
                ' It starts in step with LabelSaveStay; LabelSaveStay_VisibleChanged keeps it in
                ' step afterwards.
                menuSaveStay.Enabled = LabelSaveStay.Visible
                .Add(menuSaveStay)
                .Add("&Finished.  Update Master File on disk and close", AddressOf btnF4_Click)
                .Add("-")
                menuCopyList = New MenuItem("&Copy records for pasting into a spreadsheet", AddressOf psubCopyList_click)
                menuCopyList.Enabled = bmAdditionalReporting And LabelTrialBalance.Visible
                .Add(menuCopyList)
                If bmMarketing Then
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                End If
            End With
            .Add("&Edit")
            With MenuMain.MenuItems(MenuMain.MenuItems.Count - 1).MenuItems
                ModColor.mEditFind = New MenuItem("&Find", AddressOf mEditFind_click)
                .Add(ModColor.mEditFind)
            End With
            .Add("&View")
            With MenuMain.MenuItems(MenuMain.MenuItems.Count - 1).MenuItems
                ' The item's text follows the setting as it stands when the menu is built.
                If bViewAllColumns Then
                    .Add("View &fewer fields", AddressOf ViewAllFields_Click)
                Else
                    .Add("View &all fields", AddressOf ViewAllFields_Click)
                End If
                menuNotesDisplay = New MenuItem("Include &Notes on list", AddressOf IncludeNotes_Click)
                menuNotesDisplay.Enabled = bmAdditionalReporting
                .Add(menuNotesDisplay)
                ' Sets the Notes item's text to offer the opposite of the current setting.
                psubSetIncludeNotesMenuItem()
                .Add("Set your own &columns and column order", AddressOf menuTheirColumns_click)
                .Add("-")
                .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
                Dim mViewFonts As New MenuItem("Font: &Size only")
                ModColor.pfunModColorGetViewMenuFonts(mViewFonts)
                ' The first item of the font submenu is removed from the size-only menu.
                mViewFonts.MenuItems.RemoveAt(0)
                .Add(mViewFonts)
            End With
            .Add("&IDNumbers")
            With MenuMain.MenuItems(MenuMain.MenuItems.Count - 1).MenuItems
                menuIDCopyList = New MenuItem("&Copy ID List", AddressOf LabelIDListClick)
                .Add(menuIDCopyList)
                .Add("C&hange the ID number of the selected record", AddressOf ChangeIDClick)
                .Add("&Assigned by ...", AddressOf ChangeWhoAssignsIDClick)
                If bmAdditionalReporting Then
                    .Add("-")
                    .Add("&Reorganize Notes file", AddressOf NotesReorgClick)
                End If
            End With
            .Add("&Window")
            ' Kept so that Delete Several mode can disable the whole Window menu.
            mWindow = MenuMain.MenuItems(MenuMain.MenuItems.Count - 1)
            With mWindow.MenuItems
                .Add("&Quick Totals  F2", AddressOf btnF2_Click)
                .Add("&Sort the list", AddressOf Sort_Click)
            End With
            .Add("&Help")
            With MenuMain.MenuItems(MenuMain.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("Screen &Tips", AddressOf btnqtips_Click)
                .Add("Add a new record", AddressOf C33button_click)
                .Add("Edit a record", AddressOf C34button_click)
                .Add("Delete a record", AddressOf C35button_click)
                .Add("Convert and add existing records", AddressOf lblClick2_Click)
                .Add("Keyin ID or Find value", AddressOf lblclick1_Click)
                .Add("-")
                .Add(WBarAbout)
            End With
        End With
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(MenuMain)
    End Sub

    Friend Sub psubReadTheMasterFile()
        ' Fills almRecords from the Master File.
        qsubReadMasterFile(1)
        ' A file without its Default record gets one, so row 0 is always the Default.
        If almRecords.Count = 0 Then almRecords.Add(modfundataReturnADefaultRecord())
        ' Builds the list of existing IDs that new and changed IDs are checked against.
        ModIDReadMasterCreateIDCreateList(False, QBoxPB)
        iLongestIDLength = imodLongestIDLength
        iOriginalFileTotal = almRecords.Count
        ' One action per record, each starting as a single space. Action tests use Trim, so " "
        ' and "" both mean unchanged.
        alActions = New ArrayList
        For i As Integer = 0 To almRecords.Count - 1
            alActions.Add(" ")
        Next
    End Sub

#End Region

#Region "Settings"

    ''' <summary>
    ''' Line 1 "Y" views all fields, line 2 "Y" shows Notes, line 3 "Y" lets the system assign new
    ''' IDs without asking, line 4 the user's own field columns ("1,2,N,26").
    ''' </summary>
    Friend Sub psubGetSetupEditParams()
        ' The settings file is named per application and company. Example: smAPPU "GLQ" and
        ' company 3 give "SetupEditglq3.txt".
        sSetupEditParamsFile = "SetupEdit" & LCase(smAPPU) & imCompanyNumber & ".txt"
        Dim al As ArrayList = modDataFunReadAnyFileNew(sSetupEditParamsFile, "Record Listing settings")
        ' Missing lines are read as blank, so a new or short file means every setting is off and
        ' the default columns are used.
        Do While al.Count < 4
            al.Add("")
        Loop
        bViewAllColumns = (Trim(al(0)) = "Y")
        ' Notes are shown only with additional reporting, whatever the file says.
        bmmodIDDisplayNotesOnSetupEdit = (Trim(al(1)) = "Y") And bmAdditionalReporting
        bSystemAssignsIDs = (Trim(al(2)) = "Y")
        smSetupEditTheirLVColumns = Trim(al(3))
    End Sub

    ''' <summary>
    ''' Writes the four settings back in the order psubGetSetupEditParams reads them.
    ''' </summary>
    Friend Sub psubSetSetupEditParams()
        Dim al As New ArrayList
        al.Add(IIf(bViewAllColumns, "Y", "N"))
        al.Add(IIf(bmmodIDDisplayNotesOnSetupEdit, "Y", "N"))
        al.Add(IIf(bSystemAssignsIDs, "Y", "N"))
        al.Add(smSetupEditTheirLVColumns)
        modDatasubSaveAnyFileNew(sSetupEditParamsFile, "Record Listing settings", al, True)
    End Sub

    ''' <summary>
    ''' FormSetupEditColumns works on the global smSetupEditTheirLVColumns. Only when that value
    ''' changed is it saved and the list rebuilt, and the actions are synced first so Delete flags
    ''' survive the rebuild.
    ''' </summary>
    Friend Sub psubGoEditTheirColumns()
        Dim sWas As String = smSetupEditTheirLVColumns
        Dim f As New FormSetupEditColumns
        Try
            f.ShowDialog(Me)
        Finally
            f.Dispose()
        End Try
        Me.Refresh()
        If sWas <> smSetupEditTheirLVColumns Then
            psubSetSetupEditParams()
            psubSyncActions()
            psubFillScreen()
        End If
        psubFocus()
    End Sub

    ''' <summary>
    ''' Not saved to the settings file, so next time the screen opens with the saved view.
    ''' </summary>
    Friend Sub psubViewAllFields()
        ' Adds every field not yet listed as a column, for this session.
        bViewAllColumns = True
        psubSyncActions()
        psubFillScreen()
        LabelViewAll.Visible = False
        psubFocus()
    End Sub

    Friend Sub psubSetColumnWidths()
        ' Widths are saved under report number 12, the number psubFillScreen uses when it loads
        ' them.
        modLVsubReopenAndSaveReportWidths(12, ListView1)
    End Sub

#End Region

#Region "List"

    Friend alActions As ArrayList

    ''' <summary>
    ''' Uses the user's own list, else the defaults. With view all, each field that has a length and
    ''' is not yet listed is appended and recorded in imSetupEditExtraFields, whose element 0 counts
    ''' them. Example: if only fields 5 and 6 are extra, the defaults become "1,2,3,4,26,9,12,5,6"
    ''' and the array {2,5,6}. "N" for Notes goes last when Notes are shown.
    ''' </summary>
    Friend Function pfunColumnFields() As ArrayList
        Dim al As New ArrayList
        If Trim(smSetupEditTheirLVColumns) <> "" Then
            For Each s As String In Split(smSetupEditTheirLVColumns, ",")
                If Trim(s) <> "" Then al.Add(Trim(s))
            Next
        Else
            ' The designer's column headers name their fields as "F\n".
            For Each s As String In New String() {"1", "2", "3", "4", "26", "9", "12"}
                al.Add(s)
            Next
        End If
        ' Reset on each call, so the extra fields reflect only this build.
        imSetupEditExtraFields = New Integer() {0}
        If bViewAllColumns Then
            For i As Integer = 1 To imMaxFields - 1
                If iaFLen(i) > 0 AndAlso Not al.Contains(CStr(i)) Then
                    al.Add(CStr(i))
                    ReDim Preserve imSetupEditExtraFields(UBound(imSetupEditExtraFields) + 1)
                    imSetupEditExtraFields(UBound(imSetupEditExtraFields)) = i
                    imSetupEditExtraFields(0) += 1
                End If
            Next
        End If
        If bmmodIDDisplayNotesOnSetupEdit AndAlso Not al.Contains("N") Then al.Add("N")
        Return al
    End Function

    ''' <summary>
    ''' Builds row i as Action, ID, then one cell per entry of alColumnFields, showing date fields
    ''' through ShowAnyDate and Notes as one cell. It unpacks record i into samRecord and overwrites
    ''' what was there, so a caller holding another record must repack it first, as psubPostOffset
    ''' does.
    ''' </summary>
    Friend Function pfunRowItem(ByVal i As Integer) As ListViewItem
        modUnpack(CStr(almRecords(i)))
        Dim filler As New ListViewItem(CStr(alActions(i)))
        filler.SubItems.Add(samRecord(30))
        For Each s As String In alColumnFields
            If s = "N" Then
                filler.SubItems.Add(modIDfunNotesAsSingleCell(modIDfunNotesGetANote(samRecord(30)), True))
            Else
                Dim iField As Integer = CInt(s)
                If saFType(iField) = "D" Then
                    filler.SubItems.Add(ShowAnyDate(samRecord(iField)))
                Else
                    filler.SubItems.Add(samRecord(iField))
                End If
            End If
        Next
        Return filler
    End Function

    ''' <summary>
    ''' Rebuilds the columns and every row from almRecords and alActions. Callers sync the actions
    ''' first, or Delete Several flags on the list would be lost.
    ''' </summary>
    Friend Sub psubFillScreen()
        alColumnFields = pfunColumnFields()
        ' The Notes file is opened when a Notes column is listed and the file is not yet open.
        If alColumnFields.Contains("N") And bmmodIDNotesIsOpen = False Then modIDsubNotesOpen("C")
        ListView1.BeginUpdate()
        ListView1.Items.Clear()
        ListView1.Columns.Clear()
        ListView1.Columns.Add("Action", 46, HorizontalAlignment.Left)
        ListView1.Columns.Add(saShortFName(30), 46, HorizontalAlignment.Left)
        For Each s As String In alColumnFields
            If s = "N" Then
                ListView1.Columns.Add("Notes", 200, HorizontalAlignment.Left)
            Else
                Dim iField As Integer = CInt(s)
                Dim align As HorizontalAlignment = HorizontalAlignment.Left
                ' Money, number and date fields are right-aligned.
                If saFType(iField) = "M" Or saFType(iField) = "N" Or saFType(iField) = "D" Then align = HorizontalAlignment.Right
                ' The starting width is seven pixels per character of the field's length, kept
                ' between 60 and 200. Example: length 10 gives 70, length 5 gives 60, length 40
                ' gives 200.
                ListView1.Columns.Add(saShortFName(iField), Math.Max(60, Math.Min(200, iaFLen(iField) * 7)), align)
            End If
        Next
        For i As Integer = 0 To almRecords.Count - 1
            ListView1.Items.Add(pfunRowItem(i))
        Next
        ListView1.EndUpdate()
        ' Report number 12 is set before modLVsubgetReportWidths is called on the list;
        ' psubSetColumnWidths saves under the same number.
        imRVWidthReportNumber = 12
        modLVsubgetReportWidths(ListView1)
        psubRecordCount()
    End Sub

    ''' <summary>Delete Several flags rows on the list only; the actions follow them before a rebuild.</summary>
    Friend Sub psubSyncActions()
        ' Copies each row's Action text, flags from Delete Several included, into alActions. The
        ' Min keeps the loop within the shorter of the two lists.
        For i As Integer = 0 To Math.Min(ListView1.Items.Count, alActions.Count) - 1
            alActions(i) = ListView1.Items(i).SubItems(0).Text
        Next
    End Sub

    Friend Sub psubRecordCount()
        ' The Default row and the rows flagged Delete are not counted. Example: the Default and
        ' ten records with two flagged show "Records: 8".
        lblRecordCount.Text = "Records: " & CStr(ListView1.Items.Count - 1 - iaChangeTotals(3))
    End Sub

    Friend Sub psubFocus()
        ' Selects iRow again; a row that no longer exists raises an error and leaves iRow at -1.
        If iRow >= 0 Then
            Try
                ListView1.Items(iRow).Selected = True
            Catch
                iRow = -1
            End Try
        End If
        psubButtonSet()
        ListView1.Focus()
    End Sub

    Friend Sub psubKeyin(ByVal sDisplay As String)
        ' A blank argument puts the prompt in place and clears the lookup; anything else shows the
        ' lookup text with the search keys.
        If Trim(sDisplay) = "" Then
            sDisplay = " Keyin ID to find:        "
            iAmIndex = 0
            sLookUp = Nothing
        Else
            sDisplay = " Find:  " & qfunampersand(sLookUp) & "   [Backspace] [Delete]   [Enter]=Find First/Next"
        End If
        lblKeyin.Text = sDisplay
        ' The next search starts at the selected row.
        iAmIndex = -1
    End Sub

    Friend Sub psubButtonSet()
        ' Only a real record counts as selected; the Default row does not. F6 is always enabled,
        ' F8 needs at least one record besides the Default, and F9 stays enabled on a flagged row
        ' so the flag can be undone.
        Dim bSelected As Boolean = (iRow > 0 And iRow < ListView1.Items.Count)
        Dim bDeleted As Boolean = False
        If bSelected Then bDeleted = (ListView1.Items(iRow).SubItems(0).Text = "Delete")
        If iRow >= 0 And iRow < ListView1.Items.Count Then
            ' The row number is shown for the Default row too, as 0.
            lblRowNumber.Text = CStr(iRow)
        Else
            lblRowNumber.Text = ""
        End If
        modLabelEnable(LabelF5, bSelected And Not bDeleted)
        modLabelEnable(LabelF6, True)
        modLabelEnable(LabelF7, bSelected And Not bDeleted)
        modLabelEnable(LabelF8, ListView1.Items.Count > 1)
        modLabelEnable(LabelF9, bSelected)
        ' With a record selected the labels name what they do to it; otherwise they say how to
        ' select one.
        If bSelected And Not bDeleted Then
            LabelF5.Text = modLabelSetText(LabelF5, "F5  Add a new record as a copy of the selected record")
            LabelF7.Text = modLabelSetText(LabelF7, "F7  Edit the selected record")
        Else
            LabelF5.Text = modLabelSetText(LabelF5, sF5Text)
            LabelF7.Text = modLabelSetText(LabelF7, sF7Text)
        End If
        If bDeleted Then
            LabelF9.Text = modLabelSetText(LabelF9, "Undo Delete Flag  F9")
        ElseIf bSelected Then
            LabelF9.Text = modLabelSetText(LabelF9, "F9  Flag the selected record to Delete")
        Else
            LabelF9.Text = modLabelSetText(LabelF9, sF9Text)
        End If
    End Sub

    Friend Sub psubDeletedIDMessage()
        Dim sMsg As String = "This record is flagged to be deleted." & smFeed
        sMsg &= "In order to edit this record, please remove the flag using F9." & smFeed
        qsubOK(sMsg, "Record flagged for deletion")
    End Sub

    ''' <summary>
    ''' Adds iCount to counter iLabel (1 new, 2 edits, 3 deletes) and recomputes the total in slot
    ''' 0. Calling it with a count of 0, as after a save or a repeated edit, only refreshes the
    ''' labels. Example: counters 1, 2 and 1 give a total of 4, which sets bOkayToEnd False.
    ''' </summary>
    Friend Sub psubLabelCount(ByVal iLabel As Integer, ByVal iCount As Integer)
        iaChangeTotals(iLabel) += iCount
        iaChangeTotals(0) = iaChangeTotals(1) + iaChangeTotals(2) + iaChangeTotals(3)
        lblChangesNew.Text = "New: " & iaChangeTotals(1)
        lblChangesNew.Visible = (iaChangeTotals(1) <> 0)
        lblChangesEdit.Text = "Edits: " & iaChangeTotals(2)
        lblChangesEdit.Visible = (iaChangeTotals(2) <> 0)
        lblChangesDelete.Text = "To delete: " & iaChangeTotals(3)
        lblChangesDelete.Visible = (iaChangeTotals(3) <> 0)
        ' Any pending change blocks a silent close and offers the save labels.
        bOkayToEnd = (iaChangeTotals(0) = 0)
        ' The save label stays visible after a sort even when no counter is set.
        LabelSaveStay.Visible = Not bOkayToEnd Or bWasFileSorted
        ' With changes pending, LabelF4 gets its designed text back.
        If Not bOkayToEnd Then LabelF4.Text = modLabelSetText(LabelF4, sF4Text)
        psubRecordCount()
    End Sub

#End Region

#Region "Records"

    ''' <summary>
    ''' Opens the Field Editing screen on samRecord. imWhat 1 adds, 2 edits, 3 deletes; the caller
    ''' unpacks the record first. Returns with bmChanged set when the record was changed.
    ''' </summary>
    Friend Overridable Sub psubGoToFields(ByVal iIndex As Integer)
        ' imListBoxNumber tells the Field Editing screen which row it is on, and bmChanged is
        ' cleared so only that screen can set it. An error inside the screen is reported and
        ' treated as no change; the form is always disposed. SetupEditGL overrides this to post an
        ' offset afterwards.
        imListBoxNumber = iIndex
        bmChanged = False
        Dim NewForm As Form = pfunFieldsScreen()
        Try
            NewForm.ShowDialog(Me)
        Catch ex As Exception
            Dim sDebugInformation As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qsubInternalError("An error occurred trying to open (or while operating within) module: " & NewForm.Name & smFeed, sDebugInformation)
            bmChanged = False
        Finally
            NewForm.Dispose()
        End Try
        Me.Refresh()
    End Sub

    ''' <summary>The Field Editing screen of this kind of record.</summary>
    Friend MustOverride Function pfunFieldsScreen() As Form

    ''' <summary>iIndex 1 copies the selected record, 0 the Default record.</summary>
    Friend Sub psubCreateNewRecord(ByVal iIndex As Integer)
        ' Items.Count includes the Default row, so a limit of ibShortCount rows allows
        ' ibShortCount - 1 records, the number the message gives.
        If bShortFile And ListView1.Items.Count >= ibShortCount Then
            qsubOK("The Demo holds a maximum of " & Format(ibShortCount - 1, "#0") & " records.", "Demo System")
            PanelHelp.Focus()
            Exit Sub
        End If
        Dim iFrom As Integer = 0
        If iIndex = 1 Then
            If iRow < 1 Or iRow >= ListView1.Items.Count Then
                qsubOK("Please select/click a record to copy.", "Add a new record")
                Exit Sub
            End If
            iFrom = iRow
        End If
        ' The record being copied is unpacked into samRecord, which becomes the new record.
        modUnpack(CStr(almRecords(iFrom)))
        ' The new ID is the highest plus one, unless the user enters another.
        ModIDAssignNextID(False)
        If Not bSystemAssignsIDs Then
            Dim sID As String = samRecord(30)
            ' The user is offered the proposed ID. modIDfunTestForValidIDNumber returns the ID to
            ' use when it is numeric and a message otherwise; a blank entry, a cancel or the
            ' smsquare value adds nothing.
            smHelpDescription = modIDFunIsThisIDOkay("N", sID)
            If qfunOpenAForm(Me, "GETONEVALUE") And modDialogResult = DialogResult.OK And smHelpDescription <> smsquare Then
                Dim sNew As String = Trim(smHelpDescription)
                Dim sErr As String = modIDfunTestForValidIDNumber(sNew, iaFLen(30), alModIDNumbers)
                If sNew = "" Or Not IsNumeric(sErr) Then
                    If sErr <> "" Then qsubOK(sErr, "ID number")
                    Exit Sub
                End If
                samRecord(30) = sErr
            Else
                Exit Sub
            End If
        End If
        ' Calculated fields start over for the new record.
        For i As Integer = 23 To 29
            ' Money fields get "0.00" and all others are blanked.
            If saFType(i) = "M" Then samRecord(i) = "0.00" Else samRecord(i) = ""
        Next
        imWhat = 1
        ' The index passed is the row the new record will take.
        psubGoToFields(almRecords.Count)
        If bmChanged Then
            ' The new ID joins alModIDNumbers zero-filled to 12, the form that
            ' psubSaveTheMasterFile and psubChangeIDNumber search for, and the list is kept
            ' sorted.
            alModIDNumbers.Add(modZeroFill(samRecord(30), 12))
            alModIDNumbers.Sort()
            almRecords.Add(modPack())
            alActions.Add("New")
            ' The new row is appended at the end of the list and becomes the current row.
            iRow = almRecords.Count - 1
            ListView1.Items.Add(pfunRowItem(iRow))
            ListView1.Items(iRow).EnsureVisible()
            psubLabelCount(1, 1)
        End If
        bmChanged = False
        psubFocus()
    End Sub

    ''' <summary>iIndex 0 edits the Default record, any other value the selected record.</summary>
    Friend Sub psubEditSelectedRecord(ByVal iIndex As Integer)
        ' Only the first edit of an unchanged record marks it Edited and counts it. Editing an
        ' Edited record again refreshes the labels, and a New record stays New and is never
        ' counted as an edit.
        Dim iEdit As Integer = 0
        If iIndex <> 0 Then
            If iRow < 0 Or iRow >= ListView1.Items.Count Then
                qsubOK("Please select/click a record for Editing.", "Edit a record")
                Exit Sub
            End If
            iEdit = iRow
        End If
        ' Rows flagged Delete cannot be edited until F9 removes the flag.
        If ListView1.Items(iEdit).SubItems(0).Text = "Delete" Then
            psubDeletedIDMessage()
            Exit Sub
        End If
        modUnpack(CStr(almRecords(iEdit)))
        imWhat = 2
        psubGoToFields(iEdit)
        If bmChanged Then
            almRecords(iEdit) = modPack()
            If Trim(alActions(iEdit)) = "" Then
                alActions(iEdit) = "Edited"
                psubLabelCount(2, 1)
            ElseIf alActions(iEdit) = "Edited" Then
                psubLabelCount(2, 0)
            End If
            ' The row is refreshed in place, cell by cell, so its position and selection stay.
            Dim item As ListViewItem = pfunRowItem(iEdit)
            For j As Integer = 0 To item.SubItems.Count - 1
                ListView1.Items(iEdit).SubItems(j).Text = item.SubItems(j).Text
            Next
        End If
        bmChanged = False
        ' Editing the Default does not change the current row.
        If iEdit > 0 Then iRow = iEdit
        psubFocus()
    End Sub

    Friend Sub psubDeleteRecord()
        ' Only a real record can be flagged; the Default is refused with its own message.
        If iRow < 1 Or iRow >= ListView1.Items.Count Then
            If iRow = 0 Then
                qsubOK("The Default record can not be deleted." & smFeed & "Please click/select another record.", "Delete a record")
            Else
                qsubOK("Please select/click a record to Delete.", "Delete a record")
            End If
            Exit Sub
        End If
        If ListView1.Items(iRow).SubItems(0).Text = "Delete" Then
            ' Undo restores "New" for a record added this session, else the edit flag or blank.
            alActions(iRow) = CStr(ListView1.Items(iRow).Tag & "")
            If Trim(alActions(iRow)) = "" Then alActions(iRow) = " "
            ListView1.Items(iRow).SubItems(0).Text = alActions(iRow)
            psubLabelCount(3, -1)
        Else
            ListView1.Items(iRow).Tag = alActions(iRow)
            alActions(iRow) = "Delete"
            ListView1.Items(iRow).SubItems(0).Text = "Delete"
            psubLabelCount(3, 1)
        End If
        psubFocus()
    End Sub

    ''' <summary>Drops the rows flagged Delete and writes the Master File.</summary>
    Friend Sub psubSaveTheMasterFile()
        ' The loop runs backwards so that RemoveAt does not shift rows not yet visited. It reads
        ' the flags from the list, so Delete Several flags not yet synced to alActions are removed
        ' as well. The list and alActions are not rebuilt here; psubStayHereSave rebuilds them and
        ' psubF4 closes the screen.
        For i As Integer = ListView1.Items.Count - 1 To 1 Step -1
            If ListView1.Items(i).SubItems(0).Text = "Delete" Then
                modUnpack(CStr(almRecords(i)))
                ' The removed record's ID leaves alModIDNumbers, so it can be used again.
                Dim iID As Integer = alModIDNumbers.IndexOf(modZeroFill(samRecord(30), 12))
                If iID >= 0 Then alModIDNumbers.RemoveAt(iID)
                almRecords.RemoveAt(i)
            End If
        Next
        Me.Cursor = Cursors.WaitCursor
        ' These records have no amortization fields, so they are saved as they stand.
        qsubSaveMasterFile(2)
        Me.Cursor = Cursors.Default
        ' All counters return to zero and the sort counts as saved.
        iaChangeTotals = New Integer(3) {}
        bWasFileSorted = False
    End Sub

    Friend Sub psubF4()
        ' Saves only when something is pending, then closes without asking.
        If Not bOkayToEnd Or bWasFileSorted Then psubSaveTheMasterFile()
        bOkayToEnd = True
        bWasFileSorted = False
        psubClose()
    End Sub

    Friend Sub psubStayHereSave()
        ' After a save every action is reset and the list refilled. psubLabelCount(0, 0) then
        ' refreshes the labels from the zeroed counters, which hides LabelSaveStay.
        If Not bOkayToEnd Or bWasFileSorted Then
            psubSaveTheMasterFile()
            iOriginalFileTotal = almRecords.Count
            alActions = New ArrayList
            For i As Integer = 0 To almRecords.Count - 1
                alActions.Add(" ")
            Next
            psubFillScreen()
            psubLabelCount(0, 0)
            qsubOK("The Master File has been updated on disk.", "Master File saved")
        End If
        ' No row stays selected after a save, since the rows may have moved.
        iRow = -1
        psubFocus()
    End Sub

    Friend Sub psubEscape()
        ' In Delete Several mode Escape only leaves the mode.
        If TboxMRDelete.Visible Then
            psubLabelApply(False)
            Exit Sub
        End If
        ' With changes or a sort pending, the user is asked, with N as the default button. Y marks
        ' nothing pending, so the screen closes; any other answer keeps the screen open.
        If Not bOkayToEnd Or bWasFileSorted Then
            Dim sMsg As String
            If Not bOkayToEnd Then
                sMsg = "Changes have occurred to the Master File but have not been saved to disk." & smFeed
                sMsg &= "If you escape, changes to the Master File will not be saved." & smFeed
            Else
                sMsg = "The Master File has been sorted but not saved to disk." & smFeed
                sMsg &= "If you escape, the sort order will revert to its original order." & smFeed
            End If
            sMsg &= smFeed & "Are you sure you want to escape?" & smFeed
            If qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(300), "Escape question", "YN", "N", "2") = "Y" Then
                bOkayToEnd = True
                bWasFileSorted = False
            End If
        End If
        If bOkayToEnd And Not bWasFileSorted Then
            psubClose()
        Else
            psubFocus()
        End If
    End Sub

    Friend Sub psubClose()
        ' Edits not written to disk are dropped: the next reader rereads the Master File.
        If Not bOkayToEnd Or bWasFileSorted Then almRecords = New ArrayList
        bOkayToEnd = True
        Me.Close()
    End Sub

    Friend Sub psubF1()
        qsubQuickHelp("C00")
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    Friend Sub psubQuickTotals()
        ' The totals are taken over the records as they are now, including unsaved changes.
        psubmodLVQuickTotal(Me, False, QBoxGraph, QBoxPB)
        psubFocus()
    End Sub

    ''' <summary>
    ''' bSort True asks the Sort screen for a column and sorts the records (Default stays first);
    ''' False only rebuilds the list.
    ''' </summary>
    Friend Sub psubF2(ByVal bSort As Boolean)
        ' Actions are synced first so flags move with their records when the list is reordered or
        ' rebuilt.
        psubSyncActions()
        If bSort Then
            If bDoNotSortList Then Exit Sub
            smDescription = Nothing
            Dim f As New FormSort
            Try
                f.ShowDialog(Me)
            Finally
                f.Dispose()
            End Try
            Me.Refresh()
            ' Nothing in smDescription means the Sort screen was cancelled.
            If smDescription Is Nothing Then Exit Sub
            Dim sCode As String = smDescription
            ' A code ending in "-" sorts in descending order. "00" sorts by the Action column and
            ' "30" by ID; any other code names the field by the characters after its first two, so
            ' a four-character code ending in "12" sorts by field 12.
            Dim bDown As Boolean = sCode.EndsWith("-")
            If bDown Then sCode = sCode.Substring(0, Len(sCode) - 1)
            Dim iField As Integer = 0
            If sCode = "00" Then
                iField = 0
            ElseIf sCode = "30" Then
                iField = 30
            Else
                iField = CInt(sCode.Substring(2))
            End If
            Dim alKeys As New ArrayList
            For i As Integer = 1 To almRecords.Count - 1
                modUnpack(CStr(almRecords(i)))
                Dim sKey As String
                If iField = 0 Then
                    sKey = CStr(alActions(i))
                ElseIf saFType(iField) = "D" Then
                    ' Dates are turned into a year-first form so that they sort in date order.
                    sKey = modDateYYYY(ChangeToMDY(samRecord(iField)))
                Else
                    sKey = ModSort.pfunModSort(iField, samRecord(iField), saFType(iField), iaFLen(iField))
                End If
                ' Each key carries the record's original index, zero-padded to nine digits, after
                ' cmChar. Records with equal keys therefore keep their original order, and the
                ' index is recovered after sorting. Example: row 7 gets its key followed by
                ' "000000007".
                alKeys.Add(sKey & cmChar & Format(i, "000000000"))
            Next
            alKeys.Sort()
            If bDown Then alKeys.Reverse()
            Dim alRecords As New ArrayList
            Dim alNewActions As New ArrayList
            ' The Default record is kept first whatever the order.
            alRecords.Add(almRecords(0))
            alNewActions.Add(alActions(0))
            For Each s As String In alKeys
                Dim i As Integer = CInt(Split(s, cmChar)(1))
                alRecords.Add(almRecords(i))
                alNewActions.Add(alActions(i))
            Next
            almRecords = alRecords
            alActions = alNewActions
            ' A sort counts as a pending change until it is saved, so closing asks and the save
            ' label appears.
            bWasFileSorted = True
            LabelSaveStay.Visible = True
        End If
        psubFillScreen()
        iRow = -1
        psubFocus()
    End Sub

#End Region

#Region "ID numbers, Notes, copies"

    Friend Sub psubChangeIDNumber()
        ' Only a real record's ID can be changed.
        If iRow < 1 Or iRow >= ListView1.Items.Count Then
            qsubOK("Please select/click a record whose ID number is to be changed.", "Change ID number")
            Exit Sub
        End If
        modUnpack(CStr(almRecords(iRow)))
        Dim sOld As String = samRecord(30)
        smHelpDescription = modIDFunIsThisIDOkay("C", sOld)
        If qfunOpenAForm(Me, "GETONEVALUE") And modDialogResult = DialogResult.OK And smHelpDescription <> smsquare Then
            ' The new ID is checked against the existing IDs; a result that is not numeric is a
            ' message, and nothing changes.
            Dim sErr As String = modIDfunTestForValidIDNumber(Trim(smHelpDescription), iaFLen(30), alModIDNumbers)
            If Not IsNumeric(sErr) Then
                If sErr <> "" Then qsubOK(sErr, "ID number")
                Exit Sub
            End If
            samRecord(30) = sErr
            almRecords(iRow) = modPack()
            ' The old zero-filled ID is replaced in alModIDNumbers by the new one, which keeps the
            ' list sorted.
            Dim iID As Integer = alModIDNumbers.IndexOf(modZeroFill(sOld, 12))
            If iID >= 0 Then alModIDNumbers.RemoveAt(iID)
            alModIDNumbers.Add(modZeroFill(sErr, 12))
            alModIDNumbers.Sort()
            ' Notes follow the record to its new ID.
            If bmAdditionalReporting Then
                If bmmodIDNotesIsOpen = False Then modIDsubNotesOpen("C")
                Dim sNote As String = modIDfunNotesGetANote(sOld)
                If Trim(sNote) <> "" Then
                    modIDsubNotesSaveANote(sErr, sNote)
                    modIDsubNotesSaveANote(sOld, "")
                    modIDsubSaveTheNotesFile()
                End If
            End If
            ' SubItems(1) is the ID column on every row.
            ListView1.Items(iRow).SubItems(1).Text = sErr
            ' The change marks the record Edited only when it was unchanged; a New record stays
            ' New.
            If Trim(alActions(iRow)) = "" Then
                alActions(iRow) = "Edited"
                ListView1.Items(iRow).SubItems(0).Text = "Edited"
                psubLabelCount(2, 1)
            End If
        End If
    End Sub

    Friend Sub psubChangeWhoAssignsIDNumber()
        ' The default button follows the current setting, and Cancel leaves it unchanged.
        Dim sMsg As String = "New ID numbers are currently assigned by "
        If bSystemAssignsIDs Then sMsg &= "the system." Else sMsg &= "you (the system proposes the next number)."
        sMsg &= smFeed & smFeed & "Y = the system assigns the next ID number without asking" & smFeed
        sMsg &= "N = the system proposes the next ID number, which you can change" & smFeed
        Dim s As String = qfunMsgBox(sMsg, "Who assigns ID numbers", "YNC", IIf(bSystemAssignsIDs, "Y", "N"), "")
        If s = "Y" Or s = "N" Then
            bSystemAssignsIDs = (s = "Y")
            psubSetSetupEditParams()
        End If
    End Sub

    Friend Sub psubQuickCopyIDs()
        ' The header is the ID field's short name, followed by every record's ID from the ID
        ' column; the Default row is skipped. Example: ten records give eleven lines and the
        ' message "10 ID numbers".
        Dim al As New ArrayList
        al.Add(saShortFName(30))
        For i As Integer = 1 To ListView1.Items.Count - 1
            al.Add(ListView1.Items(i).SubItems(1).Text)
        Next
        Dim sPathAndFilename As String = modfungetVALRERELUserFolderpath() & msTempFile
        modDatasubSaveAnyFileNew(sPathAndFilename, "ReportView", al, True)
        qsubSetDataObjectFromAFile(sPathAndFilename)
        ' Every line, header included, is added to the Clipboard count.
        iClipBoardCount += al.Count
        qsubOK(CStr(al.Count - 1) & " ID numbers have been copied to the Clipboard.", "Copy ID List")
    End Sub

    ''' <summary>Drops the Notes of IDs no longer in the Master File and saves the Notes file.</summary>
    Friend Sub psubNotesReorg()
        ' Each line of the Notes file starts with its ID before a tab. The loop runs backwards so
        ' removals do not skip lines. IDs are compared zero-filled, and records still flagged
        ' Delete remain in alModIDNumbers until a save, so their Notes are kept. The file is saved
        ' only when something was dropped.
        If bmmodIDNotesIsOpen = False Then modIDsubNotesOpen("C")
        Dim iDropped As Integer = 0
        For i As Integer = alModIDNotesFile.Count - 1 To 0 Step -1
            Dim sID As String = Split(CStr(alModIDNotesFile(i)), vbTab)(0)
            If alModIDNumbers.IndexOf(modZeroFill(sID, 12)) < 0 Then
                alModIDNotesFile.RemoveAt(i)
                iDropped += 1
            End If
        Next
        If iDropped > 0 Then
            bmmodIDNotesChanged = True
            modIDsubSaveTheNotesFile()
        End If
        qsubOK(CStr(iDropped) & modfunPlural(iDropped, " note was", " notes were") & " removed (records no longer in the Master File).", "Reorganize Notes file")
    End Sub


    ''' <summary>
    ''' Chooses AutoPaste fields and values on the Default record's Field Editing screen; the
    ''' fields it changes become alSetupEditAutoPasteFields ("field" cmChar "value").
    ''' </summary>
    Friend Sub psubAutoPasteEditDefaultRecord()
        ' The Default record is copied with Clone before editing, and each field the Field Editing
        ' screen changed becomes an AutoPaste entry. almRecords(0) is never repacked, so the
        ' Default stays as it was. Example: changing only field 9 gives one entry, "9" followed by
        ' cmChar and the new value. Field 0 is not compared.
        Dim sDefault As String = CStr(almRecords(0))
        modUnpack(sDefault)
        Dim saBefore() As String = CType(samRecord.Clone, String())
        imWhat = 2
        psubGoToFields(0)
        alSetupEditAutoPasteFields = New ArrayList
        If bmChanged Then
            For i As Integer = 1 To imMaxFields - 1
                If samRecord(i) <> saBefore(i) Then alSetupEditAutoPasteFields.Add(CStr(i) & cmChar & samRecord(i))
            Next
        End If
        bmChanged = False
        ' AutoPaste is active only when at least one field was changed.
        bmSetupEditAutoPasteIsActive = (alSetupEditAutoPasteFields.Count > 0)
        If bmSetupEditAutoPasteIsActive Then
            qsubOK("AutoPaste is active for " & alSetupEditAutoPasteFields.Count & modfunPlural(alSetupEditAutoPasteFields.Count, " field.", " fields.") & smFeed & "The Default record was not changed.", "AutoPaste")
        End If
        psubFocus()
    End Sub

    ''' <summary>Rows of a ListView from column iFirst to iLast as TAB lines, the header first.</summary>
    Friend Function modfunListViewCopyRangePbar(ByVal lv As ListView, ByVal iFirst As Integer, ByVal iLast As Integer, ByVal bHeader As Boolean, ByVal pb As ProgressBar) As ArrayList
        ' Each line joins the cells from iFirst to iLast with tabs, and the header line comes
        ' first when asked for. Example: iFirst 1 and iLast 4 give four cells per line. The
        ' progress bar moves every 100 rows, and its errors are ignored so they cannot stop the
        ' copy.
        Dim al As New ArrayList
        Dim s As String
        If bHeader Then
            s = ""
            For j As Integer = iFirst To iLast
                s &= lv.Columns(j).Text
                If j < iLast Then s &= vbTab
            Next
            al.Add(s)
        End If
        For i As Integer = 0 To lv.Items.Count - 1
            s = ""
            For j As Integer = iFirst To iLast
                s &= lv.Items(i).SubItems(j).Text
                If j < iLast Then s &= vbTab
            Next
            al.Add(s)
            Try
                If i Mod 100 = 0 Then pb.Value = Math.Min(pb.Maximum, i + 1)
            Catch
            End Try
        Next
        Return al
    End Function

#End Region

    ''' <summary>
    ''' The File menu's "Update Master File on disk now" is offered while the save label is.
    ''' </summary>
    Friend Sub LabelSaveStay_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelSaveStay.VisibleChanged
        ' menuSaveStay is Nothing until psubMyMainMenu runs, so changes to the label before that
        ' are ignored.
        If menuSaveStay IsNot Nothing Then menuSaveStay.Enabled = LabelSaveStay.Visible
    End Sub

End Class
