' Routes keyboard, mouse and menu input on the spreadsheet import form to a small set of shared
' routines, so that F1 to F6, Escape, Enter, the arrow keys, the function-key labels and the
' context menu each reach the same handler. The TB column-letter boxes are found by their index in
' alBoxes; that index picks the help shown in RTB2 and the label updated when a box is left.
' LabelF3.Visible serves as a pending-save flag: edits set it, and F3 and the "Save Field Table"
' menu item only work while it is shown. The closing handlers, the saved file list and the resize
' layout code complete the form's lifetime.
Imports System.IO
Imports VB = Microsoft.VisualBasic

Partial Public Class FormSpreadImport
    Inherits MasterForm

    Private Sub MasterPPQ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' CStr on the Keys enum gives its numeric value, so each case below compares against key
        ' codes: 13 Enter, 40 Down, 38 Up, 27 Escape, 112 to 117 for F1 to F6, and 86 for V.
        smKeyDown = CStr(e.KeyCode) 'RECEIVES F1-F12, KEYS AS NUMBER VALUE STRING
        Select Case smKeyDown
            Case "13", "40"
                psubGetNextBox()
            Case "38"
                psubGetPriorBox()
            Case "27"
                psubEscapeNoChanges()
            Case "112"
                psubF1()
            Case "113"
                psubEditDefaultRecord()
            Case "114"
                ' F3 only saves while LabelF3 is visible, which the TextChanged and radio-button
                ' handlers set after an edit.
                If LabelF3.Visible Then
                    Call btnf3_Click(btnF3, System.EventArgs.Empty)
                End If
            Case "115"
                psubEndOK()
            Case "116"
                If LabelF5.Visible Then Paste_Click(sender, New System.EventArgs())
            Case "117"
                If LabelF6.Visible Then Call btnf6_Click(sender, New System.EventArgs())
            Case "86"
                ' Ctrl+V is handled like F5, and only while the F5 label is shown.
                If (ModifierKeys And Keys.Control) = Keys.Control Then 'v
                    If LabelF5.Visible Then
                        Paste_Click(sender, New System.EventArgs())
                    End If
                End If
        End Select
    End Sub


    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEditDefaultRecord()
    End Sub

    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If pfunTestAndSaveColumnLetters() Then psubFocus()
    End Sub

    Private Sub btnf4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEndOK()
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF1()
    End Sub

    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sResult As String = ""
        ' A trial/demo build is forced down the "N" path, so it never reaches the open-or-import
        ' question.
        If qfunTrialDemo() Then
            sResult = "N"
        Else
            sResult = qfunExcelOpenOrImport()
        End If
        ' UCase makes "y" and "n" count too. Any other answer, such as a cancelled prompt, only
        ' repaints the form and restores the cursor.
        Select Case UCase(sResult)
            Case "Y"
                Call OpenFile_Click(btnF3, New System.EventArgs())
            Case "N"
                psubF6()
            Case Else
                Me.Refresh()
                Me.Cursor = Cursors.Default
                qsubMoveCursor(alMoveCursorArray)
        End Select
    End Sub

    Private Sub LabelF6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF6.MouseUp
        If e.Button <> MouseButtons.Left Then Exit Sub
        Call btnf6_Click(sender, New System.EventArgs())
        ModForm.qsubMoveCursor(alMoveCursorArray)
    End Sub

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEscapeNoChanges()
        ' When the escape routine sets bcancelclosing, both flags are reset so that the next
        ' escape or close asks the question again.
        If bcancelclosing = True Then
            bIAskedAboutClosing = False
            bcancelclosing = False
        End If
    End Sub

    Private Sub lblClick1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblClick1.Click
        qsubQuickHelp("FIELDS01")
        psubFocus()
    End Sub
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ' SourceControl is Nothing when the menu was not opened over a control. In that case
        ' bWhichRTB, set in RTB2_Enter, chooses between RTB2 and qRTBTemp.
        Dim iControl As Control = Me.ContextMenu1.SourceControl
        If iControl Is Nothing Then
            If bWhichRTB Then
                iControl = RTB2
            Else
                iControl = qRTBTemp
            End If
        Else
            If bWhichRTB Then
                If qfunWasIClicked(RTB2) Then iControl = RTB2
            Else
                If qfunWasIClicked(qRTBTemp) Then iControl = qRTBTemp
            End If
        End If

        ' The menu is rebuilt on every popup, so each Enabled state reflects the form as it is at
        ' that moment.
        Dim NewContextMenu As New System.Windows.Forms.ContextMenu()
        Dim mi As System.Windows.Forms.Menu.MenuItemCollection = NewContextMenu.MenuItems
        Dim bWhichBox As Boolean = ModForm.qfunAmIABox(iControl)
        ' The box editing items are added only when the target is a box and, unless bmRTB is set,
        ' qBox accepts focus.
        If bWhichBox Then
            If Not bmRTB Then
                If Not qBox.Focus() Then
                    bWhichBox = False
                End If
            End If
        End If
        mi.Add("Help: Convert existing records", AddressOf Me.lblClick1_Click)
        mi.Add("View documentation for all fields", AddressOf btnf1_Click)
        mi.Add("-")
        mi.Add("Edit Default Record", AddressOf btnf2_Click)
        mi.Add("-")
        ' MenuItems.Add returns the new MenuItem, so Enabled can be set in the same statement. The
        ' save item is greyed out until there are unsaved edits.
        mi.Add("Save Field Table", AddressOf btnf3_Click).Enabled = LabelF3.Visible
        mi.Add("-")

        mi.Add("Clear all column letters", AddressOf Me.lblClick2_Click)

        mi.Add("-")

        Dim bPastedOkay As Boolean = qsubIsPastingOkay()
        mi.Add("Paste your records to view column headings", AddressOf Me.Paste_Click).Enabled = bPastedOkay

        mi.Add("-")

        If bWhichBox Then
            Try

                qMenu = New ContextMenu
                qMenu.MenuItems.Clear()
                QsubBoxMenuAddTo(NewContextMenu)
                mi.Add("-")
            Catch
                ContextMenu1.MenuItems.Clear()
                Exit Sub
            End Try
        End If
        mi.Add("Escape", AddressOf btnEscape_Click).Enabled = btnEscape.Visible

        mi = Nothing
        ' Control of the visible menu passes to qsubAreMenusIdentical, which receives both the
        ' current ContextMenu1 and the menu just built.
        qsubAreMenusIdentical(Me.ContextMenu1, NewContextMenu)

    End Sub

    Private Sub FormSpreadImport_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' A close that was already approved skips the escape prompt.
        If bClosedOkay Then Exit Sub
        psubEscapeNoChanges()
        If bcancelclosing = True Then
            bIAskedAboutClosing = False
            bcancelclosing = False
            ' Cancelling here keeps the form open when the user declines to leave. The flags are
            ' reset first so a later close attempt asks again.
            e.Cancel = True
        End If
    End Sub

    Private Sub TB1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        TB1.Enter, TB2.Enter, TB3.Enter, _
        TB4.Enter, TB5.Enter, TB6.Enter, _
        TB7.Enter, TB8.Enter, TB9.Enter, _
        TB10.Enter, TB11.Enter, TB20.Enter, _
        TB30.Enter, TB12.Enter, TB13.Enter, TB14.Enter, _
        TB15.Enter, TB16.Enter, TB17.Enter, TB18.Enter, TB19.Enter
        ' No help is shown while the form is still being set up, so filling the boxes does not
        ' cause the help pane to flicker.
        If biaminitializing Then Exit Sub
        Try
            Dim iWhichBox As Integer
            Dim sHelp As String
            ' IndexOf returns -1 for a sender that is not in alBoxes. alBoxes(-1) then throws, and
            ' the Catch shows the fallback text.
            iWhichBox = alBoxes.IndexOf(sender)
            sHelp = ""
            ' Box 2 gets an extra multi-column heading, but only when bmAdditionalReporting is on.
            If iWhichBox = 2 Then
                If bmAdditionalReporting Then
                    sHelp = cmBold & cmFont12 & cmGreen & saFName(2) & " - Unique feature" & smFeed
                    sHelp = sHelp & "Import up to 4 column values." & smFeed
                    sHelp = sHelp & "Separate a second, third, fourth column request with a comma ""," & """" & smFeed
                    sHelp = sHelp & "Examples:" & smFeed
                    sHelp = sHelp & "     R  (single column request)" & smFeed
                    sHelp = sHelp & "     R,K  (import column R and K)" & smFeed
                    sHelp = sHelp & "     R,K,I,D  (4 column maximum)" & smFeed
                    sHelp = sHelp & "     When multiple columns are imported, the system will delineate import values with a backslash ""\"" to enable reporting and other capabilities discussed in the below field description." & smFeed
                    sHelp = sHelp & "     " & cmSplit & cmItalic & cmFont08 & "(if a value contains a backslash, the " & """" & "\" & """" & " will be replaced with a dash ""-"")" & smFeed
                    sHelp = sHelp & smFeed
                End If
            End If
            ' Box 6 gets the Method 6 units heading only when bmPPQMethod6 is on. For example, a
            ' cell of "6|1000\100\50" stands for 1000 total units, 100 in month 1 and 50 in month
            ' 2.
            If iWhichBox = 6 Then
                If bmPPQMethod6 Then
                    sHelp = cmBold & cmFont12 & cmGreen & saFName(6) & " 6 - Importing Total Units and Monthly Units" & smFeed
                    sHelp = sHelp & "Importing Total Units and Monthly Units can be accomplished two different ways." & smFeed
                    sHelp = sHelp & "1)  Set the worksheet Column containing Method to:" & smFeed
                    sHelp = sHelp & "    6|1000\100\50\20 and so forth " & smFeed
                    sHelp = sHelp & "    6=Method 6 followed by the " & """" & "|" & """" & " separator" & smFeed
                    sHelp = sHelp & "      1000 = Total Units" & smFeed
                    sHelp = sHelp & "           \100 = Month1 Units consumed" & smFeed
                    sHelp = sHelp & "                 \20 = Month2 Units consumed and so forth" & smFeed
                    sHelp = sHelp & "and/or" & smFeed
                    sHelp = sHelp & "2)  Set the worksheet Column containing Method to:" & smFeed
                    sHelp = sHelp & "     6R   (or 6T or 6W ...)" & smFeed
                    sHelp = sHelp & "     6=Method 6" & smFeed
                    sHelp = sHelp & "      R = Column letter containing Total Units.  Monthly Units need to be located in subsequent Columns:" & smFeed
                    sHelp = sHelp & "        Month1 Units consumed should be located in Column S." & smFeed
                    sHelp = sHelp & "        Month2 Units consumed should be located in Column T and so forth." & smFeed
                    sHelp = sHelp & smFeed
                End If
            End If
            ' The optional heading is placed before the general field help from
            ' ModCustomerFunFIeldHelp, and the result is drawn into RTB2.
            psubModDocCreateRichTextBox(RTB2, True, sHelp & ModCustomerFunFIeldHelp(iWhichBox, "I"))
            iCurrentBox = alBoxes(iWhichBox)
            ' All existing text is selected, so typing a new column letter replaces the old one
            ' rather than adding to it.
            iCurrentBox.SelectionStart = 0
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)
        Catch
            RTB2.Clear()
            RTB2.AppendText("No field help available")
        End Try
    End Sub
    Private Sub TBNotes_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBNotes.Enter
        ' The Notes box has its own fixed help text instead of the per-field help. It uses the
        ' same fallback when its index lookup fails.
        If biaminitializing Then Exit Sub
        Try
            Dim iWhichBox As Integer = alBoxes.IndexOf(sender)
            Dim smHelp As String
            smHelp = cmFont12 & cmBold & cmGreen & "Notes" & smFeed
            smHelp = smHelp & "Any notes about a record for placement into the Notes file." & smFeed
            smHelp = smHelp & smFeed
            smHelp = smHelp & "Import one column by entering a single column letter(s):" & smFeed
            smHelp = smHelp & "     G" & smFeed
            smHelp = smHelp & "     AF" & smFeed
            smHelp = smHelp & "Import multiple columns by separating then with a comma:" & smFeed
            smHelp = smHelp & "     G,X,AF" & smFeed
            smHelp = smHelp & "     imports column G value into Notes, appends column X and column AF to Notes, each on a separate line as" & smFeed
            smHelp = smHelp & "              value (from G)" & smFeed
            smHelp = smHelp & "              value (from X)" & smFeed
            smHelp = smHelp & "              value (from AF)" & smFeed
            smHelp = smHelp & cmGreen & cmBold & "Tip:" & smFeed
            smHelp = smHelp & "Place any Excel ""Comments"" into an unused column to import those comments as Notes." & smFeed
            smHelp = smHelp & smFeed

            psubModDocCreateRichTextBox(RTB2, True, smHelp)
            iCurrentBox = alBoxes(iWhichBox)
            iCurrentBox.SelectionStart = 0
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)
        Catch
            RTB2.Clear()
            RTB2.AppendText("No field help available")
        End Try
    End Sub
    Private Sub lblClick2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblClick2.Click
        Dim iCT As Integer
        ' Only entries 1 through imMaxFields are cleared, so alBoxes index 0 is left untouched.
        ' Each cleared box raises TextChanged, which shows LabelF3.
        For iCT = 1 To imMaxFields
            CType(alBoxes(iCT), TextBox).Text = ""
        Next iCT
        Me.Refresh()
    End Sub

    Private Sub RBYes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBYes.CheckedChanged, RBNo.CheckedChanged
        ' Both radio buttons share this handler. Reading RBYes.Checked gives the correct state
        ' whichever of the two raised the event.
        bmReplaceMasterFileWithImportedRecords = RBYes.Checked
        If Not biaminitializing Then LabelF3.Visible = True  'LF#3 ENABLE
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Tab is caught here, before normal focus handling, so it follows the same box order as
        ' Enter and Down.
        smKeyDown = keyData.ToString
        Select Case UCase(smKeyDown)
            Case Is = "TAB"
                psubGetNextBox()
                ' Returning True marks Tab as handled. Any other key reaches the function's
                ' default False value and is not marked as handled here.
                Return True
        End Select
    End Function
    Private Sub RTB2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTB2.Enter
        ' Under its Handles clause the sender is RTB2, so bWhichRTB becomes True. The False branch
        ' applies only to another sender. ContextMenu1_Popup reads this flag.
        If Not sender Is RTB2 Then
            bWhichRTB = False
        Else
            bWhichRTB = True
        End If

    End Sub

    Private Sub RTB2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB2.MouseDown
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' A left click passes the caret position to qsubRTBGetNextLink on whichever rich text box
        ' was clicked. Any failure there is ignored, so a click away from a link does nothing.
        If Not sender Is qRTBTemp Then
            Try
                qsubRTBGetNextLink(RTB2.SelectionStart, RTB2)
            Catch
            End Try
        Else
            Try
                qsubRTBGetNextLink(qRTBTemp.SelectionStart, qRTBTemp)
            Catch
            End Try
        End If
    End Sub

    Private Sub TB1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB1.Leave, TB2.Leave, TB3.Leave, _
        TB4.Leave, TB5.Leave, TB6.Leave, TB7.Leave, TB8.Leave, TB9.Leave, TB10.Leave, TB11.Leave, TB20.Leave, _
        TB30.Leave, TB12.Leave, TB13.Leave, TB14.Leave, TB15.Leave, TB16.Leave, TB17.Leave, TB18.Leave, TB19.Leave
        Try
            Dim iWhichBox As TextBox = CType(sender, TextBox)
            ' When trimming changes the text, assigning it raises TextChanged, which shows LabelF3
            ' as a pending save.
            iWhichBox.Text = Trim(iWhichBox.Text)
            Dim iINT As Integer = alBoxes.IndexOf(iWhichBox)
            ' The label beside the box is refreshed using the box's position in alBoxes. An
            ' unknown sender passes -1, and any exception is swallowed.
            psubSetLabelText(iINT)
        Catch
        End Try

    End Sub

    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        ' Each function-key label reacts only to the left button. Every label then calls the same
        ' routine as its key or button, so mouse and keyboard behave the same.
        If e.Button <> MouseButtons.Left Then Exit Sub
        psubF1()
    End Sub

    Private Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF2.MouseUp
        If e.Button <> MouseButtons.Left Then Exit Sub
        Call btnf2_Click(sender, New System.EventArgs())
    End Sub

    Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button <> MouseButtons.Left Then Exit Sub
        Call btnf3_Click(sender, New System.EventArgs())
    End Sub

    Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        If e.Button <> MouseButtons.Left Then Exit Sub
        Call btnEscape_Click(sender, New System.EventArgs())
    End Sub
    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button <> MouseButtons.Left Then Exit Sub
        Call btnf4_Click(sender, New System.EventArgs())
    End Sub
    Private Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp
        If e.Button <> MouseButtons.Left Then Exit Sub
        Call Paste_Click(sender, New System.EventArgs())
    End Sub
    Private Sub Paste_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The clipboard is checked before pasting. Invalid content gets a message box, and
        ' psubF5Paste is never called.
        If qsubIsPastingOkay() Then
            psubF5Paste()
        Else
            qfunMsgBox("Clipboard contains invalid paste data", "Invalid Clipboard contents", "O", "O", "1")
        End If
    End Sub

    Private Sub TB1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB1.TextChanged, _
        TB2.TextChanged, TB3.TextChanged, TB4.TextChanged, TB5.TextChanged, TB6.TextChanged, TB7.TextChanged, _
        TB8.TextChanged, TB9.TextChanged, TB10.TextChanged, TB11.TextChanged, TB20.TextChanged, _
        TB30.TextChanged, TB12.TextChanged, TB13.TextChanged, TB14.TextChanged, _
        TB15.TextChanged, TB16.TextChanged, TB17.TextChanged, TB18.TextChanged, TB19.TextChanged, _
        TBNotes.TextChanged
        If Not biaminitializing Then LabelF3.Visible = True
    End Sub


    Private Sub OpenFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Call psubBrowse()
        ' psubBrowse sets bOpenedFileOkay and sPreviousOpenedFile. The list view is filled only
        ' after a successful pick, while the cursor is restored either way.
        If bOpenedFileOkay Then
            Dim e1 As New System.EventArgs()

            ' bReadImportFile is set before the list view is filled, as in SetFileName1_Click.
            bReadImportFile = True
            psubPopulateListView(sPreviousOpenedFile)
        End If
        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    Private Sub SetFileNameTrue_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Both the True and False menu items hand their own sender on, so SetFileName1_Click reads
        ' the number from whichever item was clicked.
        Dim e1 As New System.EventArgs()
        Call SetFileName1_Click(sender, e1)
    End Sub
    Private Sub SetFileNameFalse_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim e1 As New System.EventArgs()
        Call SetFileName1_Click(sender, e1)
    End Sub
    Private Sub SetFileName1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The first two characters of the item caption must parse as a number. For example, a
        ' caption starting "12" picks sqModFileNames(12). A caption that does not start with a
        ' number throws here.
        Dim iWhichMenuItem As Integer = System.Convert.ToInt32(CDec(CType(sender, MenuItem).Text.Substring(0, 2)))
        Dim sFileName As String = sqModFileNames(iWhichMenuItem)
        ' The existence check uses the list entry, but the path actually opened is read from
        ' sqModFullFileName.
        If qfunDoesFileExist(sFileName) Then
            sPreviousOpenedFile = VB.Trim(sqModFullFileName)
            psubUpdateClonedMenu()

            Dim e1 As New System.EventArgs()

            bReadImportFile = True
            psubPopulateListView(sPreviousOpenedFile)
            ' bmCancelPBar is cleared after loading, so a later progress bar does not start out
            ' cancelled.
            bmCancelPBar = False
        Else
            qfunMsgBox(sFileName & smFeed & "Path\File does not exist." & smFeed & Me.Text & smFeed & smFeed, "Invalid path/file", "O", "O", "1")
        End If

        ' The recent-files menu is enabled only while its first file entry is visible.
        mFilesOpened.Enabled = qFileMenuFiles(1).Visible
        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)

    End Sub
    Private Sub FormSpreadImport_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' The recent-file list is saved on every close. Column widths are saved only if the list
        ' view was ever shown, so widths that were never laid out are not stored.
        Call psubmodLVSaveMenuFiles(sFilesToOpenName)
        If bListViewWasDisplayed Then
            Call modLVsubReopenAndSaveReportWidths(24, ListView1)
        End If
        alMLVColumnNames = New ArrayList
        ' The column-name list is replaced and ListView1 disposed once the form has closed, after
        ' the widths have been read from it.
        ListView1.Dispose()
    End Sub
    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frm As RENLAVO.FormMarketingRTB = New RENLAVO.FormMarketingRTB
        ' The dialog is modal to this form and is disposed as soon as it closes.
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub
    Private Sub FormSpreadImport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Every width is set as a base of 800 plus the extra width. For example, an extra width of
        ' 200 makes PanelScreens 1000 wide, sets LabelF4.Left to 912 and makes ListView1 996 wide.
        Dim iRemainder As Integer = modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 800 + iRemainder
            Dim iOK As Control
            For Each iOK In Me.Controls
                ' The loop looks for a control named after PanelScreens with "PB" added, ignoring
                ' case, and gives it the panel's width. Only the first match is changed.
                If UCase(iOK.Name) = UCase(PanelScreens.Name) + "PB" Then
                    iOK.Width = PanelScreens.Width
                    Exit For
                End If
            Next
            LabelF4.Left = 712 + iRemainder
            LBar6.Left = 700
            LabelEsc.Left = 620 + iRemainder
            ' This branch lays the function labels out from left to right with gaps of 10. LabelF4
            ' is then anchored to the right edge: with a 1000-wide panel it sits at 840, and
            ' LabelEsc sits at 840 - 170 = 670.
            If qfunWin7() Then
                LabelF1.Width = 200
                LabelF6.Left = LabelF1.Left + LabelF1.Width + 10
                LabelF5.Width = 150
                LabelF5.Left = LabelF6.Left + LabelF6.Width + 10
                LabelF2.Width = 200
                LabelF2.Left = LabelF5.Left + LabelF5.Width + 10
                LabelF3.Width = 150
                LabelF3.Left = LabelF2.Left + LabelF2.Width + 10
                LabelF4.Width = 150
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
                LabelEsc.Width = 160
                LabelEsc.Left = LabelF4.Left - (LabelEsc.Width + 10)
            End If

            'COLUMN VALUE SETTINGS
            ListView1.Width = 796 + iRemainder
            ' The height fills the form below the list view's top, less the caption, menu and
            ' horizontal scrollbar heights.
            ListView1.Height = Me.Height - (ListView1.Top + System.Windows.Forms.SystemInformation.CaptionHeight + System.Windows.Forms.SystemInformation.MenuHeight + System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight)
            If Not ListView1.Visible Then
                ' RTB2 takes up that space only while the list view is hidden.
                RTB2.Height = Me.Height - (RTB2.Top + System.Windows.Forms.SystemInformation.CaptionHeight + System.Windows.Forms.SystemInformation.MenuHeight + System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight)
            End If
            psubListViewAddHorizontalBar(ListView1, LBar2)
            ' The horizontal bar is hidden when the list view is hidden, matching
            ' ListView1_VisibleChanged.
            If Not ListView1.Visible Then LBar2.Visible = False

            ' RTB2 reaches the same right edge as the panel. The replace-master panel, qRTBTemp
            ' and qlblRTB copy its width so the stacked controls line up.
            RTB2.Width = 800 - RTB2.Left + iRemainder
            PanelReplaceMasterFile.Width = RTB2.Width
            PanelReplaceMasterFile.BringToFront()
            qRTBTemp.Width = RTB2.Width
            qlblRTB.Width = RTB2.Width
            RTB2.Refresh()
            qRTBTemp.Refresh()
        Catch
        End Try
    End Sub

    Private Sub ListView1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.VisibleChanged
        ' LBar2 is shown and hidden together with the list view, so it never appears without one.
        LBar2.Visible = ListView1.Visible
    End Sub
End Class
