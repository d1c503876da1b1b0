' Handles the label, menu-item, visibility and resize events of the record listing form.
' Left-button mouse-ups on labels route to helpers that show quick help, copy IDs or records, run
' the trial balance, change view settings, or finish a multi-record delete-flagging pass. The View
' and Notes toggles flip flags and then call psubSetSetupEditParams. Visibility handlers keep
' related labels and menu items in step with LabelF2 and LabelTrialBalance. The delete apply path
' runs psubFlagDeletedRecords on a thread through the progress-bar helper, then restores the label
' and tooltip layout of the normal listing.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Public Class SetupEdit
	Inherits RENLAVO.MasterForm
#Region "Code"
	''' <summary>
	''' Its Enabled state follows LabelTrialBalance.Visible, but only when bmAdditionalReporting is
	''' set.
	''' </summary>
	Private menuCopyList As System.Windows.Forms.MenuItem
	''' <summary>
	''' Its text is rewritten by psubSetIncludeNotesMenuItem to name the action the next click
	''' performs.
	''' </summary>
	Private menuNotesDisplay As System.Windows.Forms.MenuItem
	''' <summary>
	''' Flipped by ViewAllFields_Click; True means every column is shown in later sessions as well.
	''' </summary>
	Private bViewAllColumns As Boolean
	''' <summary>
	''' Cleared after IncludeNotes_Click rebuilds the list through psubF2.
	''' </summary>
	Private bDoNotSortList As Boolean
	''' <summary>
	''' Its Enabled state follows LabelIDList.Visible, which in turn follows LabelF2.
	''' </summary>
	Private menuIDCopyList As System.Windows.Forms.MenuItem
	''' <summary>
	''' Restored onto lblRow when the delete-apply pass ends.
	''' </summary>
	Private slblRowNumberToolTip As String
	''' <summary>
	''' Restored into LabelEsc text and tooltip when the delete-apply pass ends.
	''' </summary>
	Private sEscText As String
	Private sEscToolTip As String

	''' <summary>
	''' Element 0 must be zero before the trial balance may run.
	''' </summary>
	Private iaChangeTotals() As Integer
#End Region
#Region "Listview ListView1"
#Region "Variables"
    ''' <summary>
    ''' Passed to psubListViewAddHorizontalBar on each resize.
    ''' </summary>
    Friend WithEvents LBarListView As System.Windows.Forms.Label

#End Region
#Region "Methods"

#End Region

#End Region
#Region "Label Click Events"
    ''' <summary>
    ''' True applies the flags to the selected rows; False cancels. Either way the method ends by
    ''' resetting the labels, tooltips and row state to the normal listing layout.
    ''' </summary>
    Private Sub psubLabelApply(ByVal bOKtoDelete As Boolean)
        Dim iaSelectedIndices As System.Windows.Forms.ListView.SelectedIndexCollection
        Dim iElement As Integer
        ' On cancel every selection is cleared, so the Count test below falls into the branch that
        ' reports the cancellation.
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
            ' The flagging work is psubFlagDeletedRecords on moddata.oThread; qsubPBarStartoThread
            ' receives the form and the caption for the progress display.
            moddata.oThread = New System.Threading.Thread(AddressOf psubFlagDeletedRecords)
            qsubPBarStartoThread(Me, "Flagging deleted records")
            ' The worker reports failure through moddata.bmThreadError and smThreadErrorMessage;
            ' the form then reports it, sets bqMustEnd and closes.
            If moddata.bmThreadError = True Then
                qsubInternalError(Me.Name + " Flag multiple records to Delete", moddata.smThreadErrorMessage)
                qsubThrowError()
                bqMustEnd = True
                psubClose()
            End If
            Me.Refresh()
            ListView1.MultiSelect = False
            LabelApply.Visible = False
            ' Reports the iflag and iunflag counts, with modfunPlural choosing between the
            ' singular and plural phrase for each count.
            qsubOK(CStr(iflag) & modfunPlural(iflag, " record was ", " records were ") & "flagged to Delete." & smFeed & CStr(iunflag) & modfunPlural(iunflag, " record was ", " records were ") & "unflagged.", "Delete flag results")
        Else ' no items were selected
            ListView1.MultiSelect = False
            Dim myMsg As String = "No records were selected to flag Delete."
            ' The same branch serves both "nothing selected" and a cancel, so the wording depends
            ' on bOKtoDelete.
            If bOKtoDelete = False Then
                myMsg = "Deletion process was canceled."
            End If
            qsubOK(myMsg & smFeed & "Therefore, no records were flagged or unflagged.", "No records selected")
        End If
        ' From here on the steps run on every path, hiding the delete box and Apply label and
        ' bringing back F2, F4, AutoPaste and the key-in label.
        TboxMRDelete.Visible = False
        TboxMRDelete.SendToBack()
        Me.Refresh()
        Me.Cursor = Cursors.Default
        lblRow.Text = "Selected row:"
        Me.ToolTip1.SetToolTip(Me.lblRow, slblRowNumberToolTip)
        ' A value of -1 leaves no row marked as selected.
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
        ' After a cancel, iDeletedSeveral was zeroed above, so the count label receives 0.
        psubLabelCount(3, iDeletedSeveral)
        Me.ListView1.Focus()

    End Sub


	''' <summary>
	''' Only a left click applies; right and middle clicks are ignored.
	''' </summary>
	Private Sub LabelApply_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelApply.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			psubLabelApply(True)
		End If
	End Sub
	
	Private Sub C33button_click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		qsubQuickHelp("C33")
	End Sub
	
	Private Sub C34button_click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		qsubQuickHelp("C34")
	End Sub
	
	Private Sub C35button_click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		qsubQuickHelp("C35")
	End Sub
	
	''' <summary>
	''' Create, Edit and Delete labels show help topics C33, C34 and C35, the same topics as the
	''' button handlers above, and then move the cursor using alMoveCursorArray.
	''' </summary>
	Private Sub LabelCreate_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelCreate.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			qsubQuickHelp("C33")
			qsubMoveCursor(alMoveCursorArray)
		End If
	End Sub
	
	Private Sub LabelEdit_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelEdit.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			qsubQuickHelp("C34")
			qsubMoveCursor(alMoveCursorArray)
		End If
	End Sub
	
	Private Sub LabelDelete_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelDelete.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			qsubQuickHelp("C35")
			qsubMoveCursor(alMoveCursorArray)
		End If
	End Sub
	
	Private Sub LabelSSDemoMessage_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelSSDemoMessage.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			LabelSSDemoMessage.Visible = False
		End If
	End Sub

	Private Sub ChangeIDClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Call psubChangeIDNumber()
		psubFocus()
	End Sub
	
	Private Sub ChangeWhoAssignsIDClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Call psubChangeWhoAssignsIDNumber()
		psubFocus()
	End Sub
	
	Private Sub LabelAutoPaste_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelAutoPaste.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			psubAutoPasteEditDefaultRecord()
		End If
	End Sub
	
	''' <summary>
	''' Hiding F2 also hides the sort hint and the ID list label, and that disables the ID copy menu
	''' item.
	''' </summary>
	Private Sub LabelF2_VisibleChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LabelF2.VisibleChanged
		LblClickHeaderToSort.Visible = LabelF2.Visible
		LabelIDList.Visible = LabelF2.Visible
		menuIDCopyList.Enabled = LabelIDList.Visible
	End Sub
	
	''' <summary>
	''' A new Button is created only to act as the sender, so the mouse-up shares LabelIDListClick
	''' with the menu path.
	''' </summary>
	Private Sub LabelIDList_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelIDList.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			Dim Button_Renamed As New System.Windows.Forms.Button
			Dim e As System.EventArgs = System.EventArgs.Empty
			LabelIDListClick(Button_Renamed, e)
		End If
	End Sub
	Private Sub LabelIDListClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Call psubQuickCopyIDs()
	End Sub
	
	Private Sub NotesReorgClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Call psubNotesReorg()
	End Sub
	
	Private Sub LabelTrialBalance_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelTrialBalance.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			' Runs only when there are no pending change totals and the Save label is hidden;
			' otherwise the user is asked to update the Master File first.
			If iaChangeTotals(0) = 0 And (LabelSaveStay.Visible = False) Then
				psubRunTrialBalance()
			Else
				Dim sMsg As String = "The Master File needs to be updated with current changes before the Trial Balance can be run." & smFeed
				qsubOK(sMsg, "Please Update Master File first")
			End If
		End If
	End Sub
	
	''' <summary>
	''' Shows all fields for this session only, then explains how to make the change permanent; the
	''' Notes line is listed only when bmAdditionalReporting is set.
	''' </summary>
	Private Sub Labelviewall_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelViewAll.MouseUp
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
			' qfunPadForBiggerMsgBox(300) is appended to widen the message box.
			qsubOK(sTemp & qfunPadForBiggerMsgBox(300), "Temporarily viewing all fields")
		End If
	End Sub
	
	''' <summary>
	''' Toggles the persistent all-fields setting. Turning it off takes effect only the next time
	''' the screen opens. Turning it on says the fields are about to appear only when
	''' imSetupEditExtraFields(0) is 0. Both branches then call psubSetSetupEditParams and
	''' psubViewAllFields.
	''' </summary>
	Private Sub ViewAllFields_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim sTemp As String = ""
		If bViewAllColumns = True Then
			sTemp = "The Record Listing screen will display fewer column field values the next time the screen is opened." & smFeed
			qsubOK(sTemp, "View setting has been changed to fewer fields")
			bViewAllColumns = False
		Else
			sTemp = "Setting has been changed for future sessions." & smFeed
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

    Private Sub IncludeNotes_Click(sender As Object, e As EventArgs)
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
            ' The header of the last column is compared without regard to case; if it already
            ' reads NOTES, the list is not rebuilt.
            If UCase(ListView1.Columns(ListView1.Columns.Count - 1).Text) = "NOTES" Then
                qsubOK(sTemp, "Notes Display")
            Else
                sTemp = sTemp & smFeed
                sTemp = sTemp & "Notes are about to be displayed." & smFeed
                sTemp = sTemp & smFeed
                qsubOK(sTemp, "Notes Display")
                ' psubF2(False) rebuilds the list so the Notes column appears now rather than in a
                ' later session.
                psubF2(False)
                bDoNotSortList = False
            End If
        End If
        Me.Refresh()
        psubSetIncludeNotesMenuItem()
        psubSetSetupEditParams()
    End Sub
    ''' <summary>
    ''' When notes are off, the item offers to include them; when they are on, it offers to exclude
    ''' them.
    ''' </summary>
    Private Sub psubSetIncludeNotesMenuItem()
		If bmmodIDDisplayNotesOnSetupEdit = False Then ' notes display from here and not on separate reports
			menuNotesDisplay.Text = "Include &Notes on list"
		Else
			menuNotesDisplay.Text = "Exclude &Notes from list"
		End If
	End Sub
	
    Private Sub menuTheirColumns_click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Call psubGoEditTheirColumns()
	End Sub
	
    Private Sub psubShowMarketing_click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim fMarketingRTB As New FormMarketingRTB
        ' The dialog is modal, so Dispose runs only after the user closes it.
        fMarketingRTB.ShowDialog(Me)

		fMarketingRTB.Dispose()
	End Sub
	
	''' <summary>
	''' With extra reporting and notes shown, a Yes/No/Cancel prompt is used. "C" leaves the
	''' response unchanged, so nothing is copied. "N" sets bmmodIDExportNotes, becomes "Y", and
	''' opens Notes if they were closed. "Y" copies without notes. Otherwise a plain Yes/Cancel
	''' prompt is used.
	''' </summary>
	Private Sub psubCopyList_click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		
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
						' Remembers that Notes were opened here, so the end of the method closes
						' them again.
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
				' Progress mode 1 runs over 1 to almRecords.Count - 1. The mode 3 call further
				' down ends it, and it is called on both the success and the failure path.
				qsubDoingPBar(QBoxGraph, QBoxPB, 1, "Copying all records", 1, almRecords.Count - 1)
				Dim alRecord As New ArrayList
				' Starting at column 1 skips column 0, which the message below calls the Action
				' column.
				alRecord = modfunListViewCopyRangePbar(ListView1, 1, ListView1.Columns.Count - 1, True, QBoxPB)
				Me.Refresh()
				' Drops the line at index 1 when there are more than two lines; the message below
				' reports the Default record as excluded.
				If alRecord.Count > 2 Then
					alRecord.RemoveAt(1)
				End If
				' Footer lines record where the data came from, whether calculated values are as
				' of the last Monthly Posting, and whether notes were truncated.
				alRecord.Add("Copied from Record Listing screen")
				If LabelViewAll.Visible = False Then
					alRecord.Add("Calculated field values are as of most recent Monthly Posting date")
				End If
				If bmmodIDDisplayNotesOnSetupEdit = True Then
					alRecord.Add("Lengthy Notes have been truncated to approximately 1,000 characters")
				End If
				Dim sPathAndFilename As String = ModdataFunGetOurFolderPathAndFileName(msTempFile)
				sPathAndFilename = modfungetVALRERELUserFolderpath() & msTempFile
				' The rows are written to msTempFile in the user folder, and the clipboard is then
				' filled from that file.
				modDatasubSaveAnyFileNew(sPathAndFilename, "ReportView", alRecord, True)
				qsubSetDataObjectFromAFile(sPathAndFilename)
				qsubDoingPBar(QBoxGraph, QBoxPB, 3, "", 1, 999)
				Me.Cursor = Cursors.Default
				sMessage = moddata.smFeed
				' Items.Count - 1 leaves out the Default record, matching the note on the next
				' line.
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
				sResponse = qfunMsgBox(sMessage & qfunPadForBiggerMsgBox(400), "Copy complete", "YN-Retain-Clear", "Y", "")
				Me.Refresh()
				' "N" is the Clear choice: it empties the clipboard and zeroes iClipBoardCount;
				' any other answer records almRecords.Count - 1 as the clipboard count.
				If sResponse = "N" Then
					qsubClearClipboard()
					iClipBoardCount = 0
				Else
					iClipBoardCount = almRecords.Count - 1
				End If
			Catch ex As Exception
				qsubDoingPBar(QBoxGraph, QBoxPB, 3, "", 1, 999)
				Me.Cursor = Cursors.Default
				Me.Refresh()
				qsubOK("The records could not be copied." & smFeed & ex.Message & smFeed, "Copy not completed")
			End Try
		End If
		' Runs whether the copy succeeded, was canceled or failed: the export flag is reset and
		' Notes are closed only if this method opened them.
		bmmodIDExportNotes = False
		If bmNotesWasClosed = True Then
			modIDNotesCloseNotes()
		End If
	End Sub
	
	Private Sub LabelTrialBalance_VisibleChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LabelTrialBalance.VisibleChanged
        ' Without additional reporting the copy menu item stays disabled whatever the label shows.
        If bmAdditionalReporting Then
            menuCopyList.Enabled = LabelTrialBalance.Visible
        Else
            menuCopyList.Enabled = False
        End If
    End Sub
	
	
	Private Sub menuLVFontFamily_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		'not used, at leat not yet.
	End Sub
	
	''' <summary>
	''' Widths are 798 or 799 plus the extra width from modColorfunHowWideAmI. For example, with
	''' Height 600, list Top 100, caption 23, menu 20 and scrollbar 17, the list height is 600 - 160
	''' = 440. Any exception is swallowed, so a resize never raises.
	''' </summary>
	Private Sub SetupEdit_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		Dim iExtra As Integer = modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 798 + iExtra
            Dim MyControl As Windows.Forms.Control
            For Each MyControl In Me.Controls
                ' The progress-bar control is found by name, the panel name plus "PB" compared
                ' without case, and is given the panel width.
                If UCase(MyControl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    MyControl.Width = PanelScreens.Width
                    Exit For
                End If
            Next MyControl
            ' When qfunWin7 is true, F4 is placed 10 pixels in from the panel's right edge;
            ' otherwise it sits 2 pixels after the record-count label.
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
            psubListViewAddHorizontalBar(ListView1, LBarListView)
        Catch
        End Try
    End Sub
#End Region
End Class
