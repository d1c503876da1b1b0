' Sets up the spreadsheet import form: its menu, the field table of name labels, column-letter
' boxes and default-value labels, and the saved column choices. psubLoadColumnChoices fills
' almColumnLetters, where element 0 is the "T"/"F" Replace Master File flag and element n is the
' column letter for field n. psubInitialize reads that list while placing rows into PanelFields
' through three parallel ArrayLists indexed by field number. It ends with
' psubAssignDefaultRecordValues, which unpacks almRecords(0) and labels each row through
' psubSetLabelText. psubUpdateClonedMenu edits the "Import previous file" submenu that
' psubMyMainMenu builds.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Drawing.Drawing2D
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.ComponentModel
Partial Public Class FormSpreadImport
    Inherits RENLAVO.MasterForm

	Private Sub psubMyMainMenu() 'sleeping 9/5/24
		' qFileMenuFiles is refreshed first; its items from index 1 up get a click handler and are
		' reused below as children of the recent-files submenu.
		ModListView.psubmodLVReadMenuFiles(sFilesToOpenName) 'monitors all code changes to sfiles-to-open-name()
		'DON'T CHANGE A SINGLE THING WITHOUT ALSO CHANGING psubUpdateMenuFileList. SEE THAT CODE.
		'see also ModListView.psubmodLvUpdateMenuFileList

		Dim iCnt As Integer
		For iCnt = 1 To UBound(qFileMenuFiles)
			AddHandler qFileMenuFiles(iCnt).Click, AddressOf SetFileNameFalse_Click
		Next iCnt

		Dim mm As New MainMenu
		With mm.MenuItems
			' The first top-level menu copies its caption from ModForm's first menu item; each
			' "Count - 1" lookup here addresses the item just added.
			.Add(ModForm.MainMenu1.MenuItems(0).Text)
			With mm.MenuItems(mm.MenuItems.Count - 1).MenuItems
				' Excel and import entries appear only when bmSSAddNew is set; the import entries
				' are also left out when qfunTrialDemo is True.
				If bmSSAddNew Then
					.Add("Open E&xcel", New System.EventHandler(AddressOf btnf6_Click))
					.Add("-")
					If qfunTrialDemo() = False Then
						mMenuFileOpen = New MenuItem("&Import a file", New EventHandler(AddressOf OpenFile_Click))
						.Add(mMenuFileOpen)
						mMenuFileOpen.Enabled = True
						mMenuFileOpen.Visible = True
						mFilesOpened = New MenuItem("Import &previous file")
						' The qFileMenuFiles items themselves become children here, so child iCnt
						' - 1 corresponds to qFileMenuFiles(iCnt), the mapping
						' psubUpdateClonedMenu relies on.
						For iCnt = 1 To UBound(qFileMenuFiles)
							mFilesOpened.MenuItems.Add(qFileMenuFiles(iCnt))
						Next iCnt
						.Add(mFilesOpened)
						' A blank first slot means no previous file, so the submenu is disabled.
						If Trim(qFileMenuFiles(1).Text) = "" Then mFilesOpened.Enabled = False
						.Add("-") 'Marketing and File Folder
					End If 'demo
				End If 'Add New allowed
				.Add("&Escape", New System.EventHandler(AddressOf btnEscape_Click))
				' iFile(0,0) holds the first menu's top-level index (0) and iFile(0,1) the
				' position of Escape in it, e.g. 5 after Open Excel, separator, two import entries
				' and a separator, or 0 when bmSSAddNew is off.
				iFile(0, 0) = mm.MenuItems.Count - 1
				iFile(0, 1) = mm.MenuItems(iFile(0, 0)).MenuItems.Count - 1
				.Add("&Finished", New System.EventHandler(AddressOf btnf4_Click))
				If bmMarketing Then
					.Add("-")
					' Added without a handler, so it acts only as a caption above the Marketing
					' Screen entry.
					.Add("Marketing ....")
					.Add("&Marketing Screen", New System.EventHandler(AddressOf psubShowMarketing_click))
				End If
			End With
			.Add(WBarEdit)
			Dim mClear As New MenuItem("&Clear")
			mClear.MenuItems.Add("Cle&ar all column letters", New System.EventHandler(AddressOf lblClick2_Click))
			.Add(mClear)
			.Add("&Window")
			mm.MenuItems(mm.MenuItems.Count - 1).MenuItems.Add("Edit &Default Record", New System.EventHandler(AddressOf btnf2_Click))
			.Add("&Help")
			With mm.MenuItems(mm.MenuItems.Count - 1).MenuItems
				.Add(WBarHelpFiles)
				.Add("-")
				.Add("&Convert existing records to this system", New System.EventHandler(AddressOf lblClick1_Click))
				.Add("View documentation for all fields", New System.EventHandler(AddressOf btnf1_Click))
				.Add("-")
				.Add(WBarAbout)
			End With
		End With
		' Clearing first leaves MainMenu1 with only the items built above once mm is merged in.
		MainMenu1.MenuItems.Clear()
		MainMenu1.MergeMenu(mm)
	End Sub

	''' <summary>
	''' Returns in trial demo, where psubMyMainMenu builds no recent-files submenu; otherwise the
	''' new name is pushed into the list and each submenu child takes the text of the matching
	''' qFileMenuFiles slot.
	''' </summary>
	Private Sub psubUpdateClonedMenu()
		'don't change even one thing without also changing in psubMyMainMenu.
		If qfunTrialDemo() Then Exit Sub
		ModListView.psubmodLVUpdateMenuFileList(sPreviousOpenedFile)
		Dim iCnt As Integer
		For iCnt = 1 To UBound(qFileMenuFiles)
			mFilesOpened.MenuItems(iCnt - 1).Text = qFileMenuFiles(iCnt).Text
		Next iCnt
	End Sub

	Private Sub psubInitialize()
		Dim iOffset As Integer = 0
		' On qfunWin7 the panels grow by 100 pixels; iOffset also widens every default-value label
		' in the row loop below.
		If qfunWin7() Then
			iOffset = 100
			PanelReplaceMasterFile.Width += iOffset
			PanelReplaceMasterFile.Left += iOffset
			lblReplace.Width += iOffset
			PanelFields.Width += iOffset
			lblHeading.Width = PanelFields.Width
		End If

		' The three lists are parallel: index n holds field n's name label, default-value label
		' and column-letter box, and index 0 is filler so indexes match field numbers.
		allabelsA = New ArrayList
		allabelsB = New ArrayList
		alBoxes = New ArrayList
		Dim sHelpText As String = ""
		' The help text joins smFeed line breaks with the cm formatting markers and inserts field
		' names from saFName(4) and saFName(26).
		sHelpText = sHelpText & "Enter a Column Letter containing spreadsheet values into a Field box." & smFeed
		sHelpText = sHelpText & "   Enter Letters: A, D, C, AF.   or column numbers: 1, 4, 3." & smFeed
		sHelpText = sHelpText & cmItalic & cmFont08 & "(click any Field box to view field documentation in the below panel)" & smFeed
		sHelpText = sHelpText & smFeed
		sHelpText = sHelpText & cmBold & cmGreen & "Tip!" & smFeed
		sHelpText = sHelpText & "To view your spreadsheet along the bottom of this screen:" & smFeed
		sHelpText = sHelpText & "     Open your spreadsheet." & smFeed
		sHelpText = sHelpText & "     Copy all column headings and data rows." & smFeed
		sHelpText = sHelpText & "     Click ""Paste F5"" (above)." & smFeed
		sHelpText = sHelpText & smFeed
		sHelpText = sHelpText & "It is not necessary to place a Column Letter in every Field Box." & smFeed
		sHelpText = sHelpText & cmItalic & cmFont08 & "     Only a description, date, amount and term are required.  Field values from the Default Record can be incorporated." & smFeed
		sHelpText = sHelpText & smFeed
		sHelpText = sHelpText & "If your spreadsheet contains ""scattered data"" or lacks column values such as general ledger numbers, create a second spreadsheet.  Copy appropriate column values to the second spreadsheet, then create necessary data using column fill.  Import the second spreadsheet." & smFeed
		sHelpText = sHelpText & smFeed
		sHelpText = sHelpText & cmBold & "Default Record field values" & smFeed
		sHelpText = sHelpText & "The system has a Default Record.  It contains a default (constant) value for every field, such as Method which normally has a value of '1' (calculate using a Straight Line basis)." & smFeed
		sHelpText = sHelpText & "   Except for " & saFName(4) & ", you can assign your own default values:" & smFeed
		sHelpText = sHelpText & "   click " & Trim(LabelF2.Text) & " (at top of screen) or press F2" & smFeed
		sHelpText = sHelpText & "   " & cmSplit & cmItalic & cmFont08 & "(also see Blank Cell, below)" & smFeed
		sHelpText = sHelpText & smFeed
		sHelpText = sHelpText & "For all Field boxes that do not contain a Column Letter," & smFeed
		sHelpText = sHelpText & "   the displayed Default value will be imported." & smFeed
		sHelpText = sHelpText & "   " & cmSplit & cmFont08 & cmItalic & "(including a blank value if nothing appears)" & smFeed
		sHelpText = sHelpText & smFeed
		sHelpText = sHelpText & cmBold & "Blank Cell and required fields" & smFeed
		sHelpText = sHelpText & "Description, Begin Date, Term, Debit and Credit General Ledger accounts require a value." & smFeed
		sHelpText = sHelpText & "   If a required field contains a Column Letter," & smFeed
		sHelpText = sHelpText & "   and the spreadsheet cell value is blank," & smFeed
		sHelpText = sHelpText & "   and the Default Record field value is blank," & smFeed
		sHelpText = sHelpText & "      the 'Blank cell=' value will be assigned." & smFeed
		sHelpText = sHelpText & smFeed
		sHelpText = sHelpText & cmBold & "Dates" & smFeed
		sHelpText = sHelpText & "   Spreadsheet date formats vary.  In order for a date to import correctly, all three elements of a date should be visible: Day, month and year (regardless of their order or format).  A m/yy date will import okay and be assigned a day value of the 1st." & smFeed
		sHelpText = sHelpText & smFeed
		sHelpText = sHelpText & cmBold & "Preserve Current " & saFName(26) & smFeed
		sHelpText = sHelpText & modAmoType & " will be calculated from the Begin Date forward unless your spreadsheet contains a current " & saFName(26) & " which you'd like to import and calculate forward." & smFeed
		sHelpText = sHelpText & "   To import a current " & saFName(26) & ":" & smFeed
		sHelpText = sHelpText & "      Enter a Field Box Column Letter for " & saFName(26) & "." & smFeed
		sHelpText = sHelpText & "      If " & saFName(26) & " is as of the previous month end, the system will insert the 1st of the current month as a " & saFName(26) & " Begin Date and also calculate a Remaining Term (when operating within this system, these fields are called Alternate Begin Date and Alternate Remaining Term)." & smFeed
		sHelpText = sHelpText & smFeed
		sHelpText = sHelpText & "      If not as of previous month end, enter a Field Box Column Letter for " & saFName(26) & " Begin Date which should be the 1st day of the month that follows " & saFName(26) & " as of month.  The system will calculate Remaining Term." & smFeed
		sHelpText = sHelpText & smFeed
		sHelpText = sHelpText & "      To preserve your own Remaining Terms, enter a Field Box Column Letter." & smFeed
		sHelpText = sHelpText & "        " & cmSplit & cmFont08 & cmItalic & "(click 'Help, Convert existing' for more information about Alternates)" & smFeed
		sHelpText = sHelpText & smFeed
		sHelpText = sHelpText & cmBold & "Replace Master File with Import Records?" & smFeed
		sHelpText = sHelpText & "Yes = The Master File in this system will consist only of Imported records.  If zero records are imported, the Master File will not be cleared or changed." & smFeed
		sHelpText = sHelpText & "No = Append.  Add imported records to Master File." & smFeed
		sHelpText = sHelpText & smFeed
		If bShortFile Then
		End If
		' The help box goes just below PanelReplaceMasterFile, as wide as RTB2 and 220 pixels
		' high.
		qsubRTBHelp(PanelReplaceMasterFile.Left, PanelReplaceMasterFile.Top + PanelReplaceMasterFile.Height, RTB2.Width, 220, sHelpText, "How to use the Field Table")
		qRTBTemp.ContextMenu = ContextMenu1

		With qlblRTB
			.BackColor = lblHeading.BackColor
			.ForeColor = lblHeading.ForeColor
			' Shifting right one pixel while shrinking one keeps the label's right edge in place.
			.Width = .Width - 1
			.Left = .Left + 1
		End With

		Dim i2Gap As Integer = iMyFormHeight
		With RTB2
			' RTB2 sits 2 pixels under the help box and stretches to 4 pixels above iMyFormHeight,
			' e.g. help box top 40 and height 220 give RTB2 a top of 262.
			.Top = qRTBTemp.Top + qRTBTemp.Height + 2
			.Height = iMyFormHeight - (RTB2.Top + 4)
			.Font = qRTBTemp.Font
			.Left = qRTBTemp.Left
		End With

		i2Gap = TB1.Top
		Dim iGap As Integer = lblA2.Top - lblA1.Top
		' Positions: 0 heading, 1-22 field labels, 23-29 heading fillers, 30 lblA30, 31 Notes, 32
		' entries in all; the fillers keep later indexes equal to field numbers and get no row.
		With allabelsA 'add the lbls to the array
			.Add(lblHeading) 'add two because it increments from element 0
			.Add(lblA1)
			.Add(lblA2)
			.Add(lblA3)
			.Add(lblA4)
			.Add(lblA5)
			.Add(lblA6)
			.Add(lblA7)
			.Add(lblA8)
			.Add(lblA9)
			.Add(lblA10)
			.Add(lblA11)
			.Add(lblA12)
			.Add(lblA13)
			.Add(lblA14)
			.Add(lblA15)
			.Add(lblA16)
			.Add(lblA17)
			.Add(lblA18)
			.Add(lblA19)
			.Add(lblA20)
			.Add(LblA21)
			.Add(LblA22)
			.Add(lblHeading) 'used to be A21 then A22. Deleted 21-A22.
			.Add(lblHeading) 'add two because it increments from element 0
			.Add(lblHeading) 'add two because it increments from element 0
			.Add(lblHeading) 'add two because it increments from element 0
			.Add(lblHeading) 'add two because it increments from element 0
			.Add(lblHeading) 'add two because it increments from element 0
			.Add(lblHeading) 'add two because it increments from element 0
			.Add(lblA30)
			.Add(LblANotes)
		End With
		With allabelsB
			.Add(lblHeading) 'add two because it increments from element 0
			.Add(LblB1)
			.Add(LblB2)
			.Add(LblB3)
			.Add(lblB4)
			.Add(lblB5)
			.Add(lblB6)
			.Add(lblB7)
			.Add(lblB8)
			.Add(lblB9)
			.Add(lblB10)
			.Add(lblB11)
			.Add(lblB12)
			.Add(lblB13)
			.Add(lblB14)
			.Add(lblB15)
			.Add(lblB16)
			.Add(lblB17)
			.Add(lblB18)
			.Add(lblB19)
			.Add(lblB20)
			.Add(LblB21)
			.Add(LblB22)
			.Add(lblHeading) 'used to be A21. Deleted 21-A22.
			.Add(lblHeading) 'add two because it increments from element 0
			.Add(lblHeading) 'add two because it increments from element 0
			.Add(lblHeading) 'add two because it increments from element 0
			.Add(lblHeading) 'add two because it increments from element 0
			.Add(lblHeading) 'add two because it increments from element 0
			.Add(lblHeading) 'add two because it increments from element 0
			.Add(lblB30)
			.Add(LblBNotes)
		End With
		' Tbox1 fills positions 0 and 23-29 so TB30 and TBNotes land at indexes 30 and 31,
		' matching the label lists.
		With alBoxes 'add the txtboxes to the array
			.Add(Tbox1) 'add one because the texts array increments from element 0
			.Add(TB1)
			.Add(TB2)
			.Add(TB3)
			.Add(TB4)
			.Add(TB5)
			.Add(TB6)
			.Add(TB7)
			.Add(TB8)
			.Add(TB9)
			.Add(TB10)
			.Add(TB11)
			.Add(TB12)
			.Add(TB13)
			.Add(TB14)
			.Add(TB15)
			.Add(TB16)
			.Add(TB17)
			.Add(TB18)
			.Add(TB19)
			.Add(TB20)
			.Add(TB21)
			.Add(TB22)
			.Add(Tbox1) 'nec.  see qfunAssignDefaultValue 
			.Add(Tbox1) 'nec.  see qfunAssignDefaultValue .
			.Add(Tbox1) 'nec.  see qfunAssignDefaultValue .
			.Add(Tbox1) 'nec.  see qfunAssignDefaultValue 
			.Add(Tbox1) 'nec.  see qfunAssignDefaultValue 
			.Add(Tbox1) 'nec.  see qfunAssignDefaultValue 
			.Add(Tbox1) 'nec.  see qfunAssignDefaultValue .
			.Add(TB30)
			.Add(TBNotes)
		End With
		Dim iSwitch As Integer = 0
		Dim lblHold As Label
		Dim tbhold As TextBox
		Dim lblIDhold As Label
		' iGap becomes the running row Top: field 1 sits at 0 and each later shown field adds
		' lblA1.Height, so with height 20 fields 1, 2, 3 get tops 0, 20, 40, and if field 2 is
		' hidden field 3 moves up to 20.
		iGap = 0
		For iSwitch = 1 To imMaxFields
			tbhold = CType(alBoxes.Item(iSwitch), TextBox)
			AddHandler tbhold.KeyPress, AddressOf qsubWin7TextBoxKeyPress
			tbhold.Text = ""
			tbhold.Left = TB1.Left 'use b lefts and tops and appear to work just fine
			' Fields 23-29 have no row and are skipped.
			If iSwitch < 23 Or iSwitch > 29 Then
				lblHold = CType(allabelsA.Item(iSwitch), Label)
				' A field is shown only when iaFLen gives it a positive length; otherwise its
				' label and box are hidden.
				If iaFLen(iSwitch) > 0 Then
					lblHold.Text = saFName(iSwitch)
					Try
						' A missing list entry, or a list never loaded, lands in the Catch and
						' leaves the box blank.
						tbhold.Text = Trim(CStr(almColumnLetters(iSwitch)))
					Catch
						tbhold.Text = ""
					End Try
					ToolTip1.SetToolTip(tbhold, " Click box for information about this field. ")
					lblIDhold = CType(allabelsB.Item(iSwitch), Label)
					lblIDhold.Width += iOffset
					If bmMarketing Then
						lblIDhold.Visible = False
					End If
					' Field 1 keeps its designer settings; every later row copies fonts, casing,
					' lefts and context menus from the field 1 controls.
					If iSwitch > 1 Then
						tbhold.CharacterCasing = TB1.CharacterCasing
						tbhold.Font = TB1.Font
						tbhold.Left = TB1.Left
						lblHold.Font = LblB1.Font
						lblHold.Left = lblA1.Left
						iGap = iGap + lblA1.Height
						tbhold.ContextMenu = TB1.ContextMenu
						lblHold.ContextMenu = TB1.ContextMenu
						lblIDhold.ContextMenu = TB1.ContextMenu
						lblIDhold.Left = LblB1.Left
					End If
					' All three controls of a row get the same Top and are added to PanelFields so
					' they scroll together.
					With PanelFields.Controls
						lblHold.Top = iGap
						tbhold.Top = iGap
						lblIDhold.Top = iGap
						.Add(lblHold)
						.Add(tbhold)
						.Add(lblIDhold)
					End With
				Else
					lblHold.Visible = False
					tbhold.Visible = False
				End If
			End If
		Next iSwitch

		' The Notes row exists only with bmAdditionalReporting; TB2 then grows by 40 pixels while
		' LblB2 shrinks and moves right by the same amount.
		If bmAdditionalReporting Then
			With TB2
				.Width = .Width + 40
				.MaxLength = 20
			End With
			With LblB2
				.Width = .Width - 40
				.Left = .Left + 40
			End With

			' Count - 2 is 30, so the Notes label, default label and box are placed one row below
			' field 30's controls.
			Dim i3 As Integer = allabelsA.Count - 2
			lblHold = CType(allabelsA.Item(i3), Label)
			With LblANotes
				.Font = lblHold.Font
				.Top = lblHold.Top + lblHold.Height
				.Left = lblHold.Left
				.Height = lblHold.Height
				.Visible = True
			End With
			lblIDhold = CType(allabelsB.Item(i3), Label)
			With LblBNotes
				.Font = lblIDhold.Font
				.Top = lblIDhold.Top + lblIDhold.Height
				.Left = lblIDhold.Left
				.Height = lblIDhold.Height
				.Visible = True
				.Text = ""
			End With
			tbhold = CType(alBoxes.Item(i3), TextBox)
			With TBNotes
				.CharacterCasing = TB1.CharacterCasing
				.Font = TB1.Font
				.ContextMenu = TB1.ContextMenu
				.Text = ""
				.Top = tbhold.Top + tbhold.Height
				.Left = tbhold.Left
				.Height = tbhold.Height
				' TBNotes gains 80 pixels and LblBNotes loses 80 and moves right 80, keeping its
				' right edge fixed.
				.Width = .Width + 80
				.BringToFront()
				lblHold = LblBNotes
				LblBNotes.Width -= 80
				LblBNotes.Left += 80
				.Visible = True
				.Font = tbhold.Font
			End With

			tbhold = TBNotes
			ToolTip1.SetToolTip(tbhold, " Click box for information about this field. ")
			Try
				' The Notes column letter is entry 31, read only when the saved list holds at
				' least 32 entries.
				If almColumnLetters.Count > 31 Then tbhold.Text = Trim(CStr(almColumnLetters(31)))
			Catch
				TBNotes.Text = ""
			End Try
			PanelFields.Controls.Add(LblANotes)
			PanelFields.Controls.Add(TBNotes)
			PanelFields.Controls.Add(LblBNotes)
		End If
		' Labels are filled after the boxes hold their letters, since psubSetLabelText checks each
		' box for a column letter.
		psubAssignDefaultRecordValues()
		With PanelFields
			' PanelFields sits 2 pixels under the heading and reaches 4 pixels above the form
			' height.
			.Top = lblHeading.Top + lblHeading.Height + 2
			.Height = iMyFormHeight - (PanelFields.Top + 4)
		End With
    End Sub

	Private Sub psubEditDefaultRecord()
		' Record 0 of almRecords is the Default Record; it is unpacked, and imWhat and
		' imListBoxNumber are set, before the FieldsABC dialog opens.
		modUnpack(CStr(almRecords(0)))
		imWhat = 2
		imListBoxNumber = 0
		Dim sform As Form = New FieldsABC
		' Any exception from the dialog is reported through qsubInternalError, and the Finally
		' disposes the form on both paths.
		Try
			sform.ShowDialog(Me)
		Catch ex1 As Exception
			Dim explain As String = Err.Description & smFeed & smFeed & ex1.ToString & smFeed
			Dim Message As String = "An error occurred trying to open (or while operating within) module: " & sform.Name & smFeed
			qsubInternalError(Message, explain)
		Finally
			sform.Dispose()
		End Try
		Me.Refresh()
		' Only when bmChanged is set is the edited record packed back into almRecords(0) and the
		' default labels redrawn.
		If bmChanged Then
			almRecords(0) = modPack()
			psubAssignDefaultRecordValues()
			Dim sMessage As String = smFeed
			sMessage = "About the Default Record:" & smFeed
			sMessage = sMessage & smFeed
			sMessage = sMessage & "The Default Record is part of the Master File." & smFeed
			sMessage = sMessage & "Therefore, changes to the Default Record" _
			 & " are temporary until, following a successful import" _
			 & " and while on the Record Listing screen," _
			 & " the Master File is Updated on disk." & smFeed
			sMessage = sMessage & smFeed
			sMessage = sMessage & smFeed
			qsubOK(sMessage, "Default Record field changes")
		End If
		' Restores the cursor and returns focus to the current field box whether or not anything
		' changed.
		ModForm.qsubMoveCursor(alMoveCursorArray)
		psubFocus()
	End Sub

	Private Sub psubAssignDefaultRecordValues()
		Dim iMyCntr As Integer
		' Unpacks the Default Record first because psubSetLabelText reads samRecord; allabelsB
		' must already be filled by psubInitialize.
		modUnpack(CStr(almRecords(0)))
		For iMyCntr = 1 To imMaxFields
			psubSetLabelText(iMyCntr)
		Next
	End Sub

	''' <summary>
	''' Sets field ilab's default-value label from the Default Record and whether the field's box
	''' holds a column letter; fields 23-29 have no row and are ignored.
	''' </summary>
	Private Sub psubSetLabelText(ByVal ilab As Integer)
		If ilab < 23 Or ilab > 29 Then
			Dim lblHold As Label = CType(allabelsB.Item(ilab), Label)
			lblHold.Font = lblA1.Font
			lblHold.BackColor = lblA1.BackColor
			lblHold.Text = ""
			Dim tbhold As TextBox = CType(alBoxes(ilab), TextBox)
			Dim bHasCol As Boolean = False
			If Not Trim(tbhold.Text) = "" Then bHasCol = True
			If iaFLen(ilab) > 0 Then
				' Field 30 is the ID: with no column letter it shows the next ID, e.g.
				' LmHighestIDNumber 125 gives "Next assigned ID: 126"; with a letter the label
				' stays blank.
				If Not ilab = 30 Then
					Dim s As String = Trim(samRecord(ilab))

					' Blank or zero defaults get a substitute, such as "12" for field 7 or "New
					' record " plus the date for field 1; field 4 always enters here so its
					' mandatory check runs.
					If s = "" Or s = "0" Or s = "0.00" Or ilab = 4 Then
						Select Case ilab
							Case 1
								s = "New record " & modGetDate(smDate, True)
							Case 3
								s = smDate
							Case 4
								' Field 4 has no usable default, so without a column letter the
								' label turns red to demand one.
								If bHasCol = False Then
									s = "Column Letter is mandatory"
									lblHold.BackColor = Color.Red
								Else
									s = ""
								End If
							Case 6
								s = "1"
							Case 7
								s = "12"
							Case 8
								If bHasCol Then
								Else
								End If
							Case 9
								s = "Debit Account"
							Case 10
								s = "Credit Account"
							Case 12
								If samRecord(6) = "1" Or samRecord(6) = "2" Or samRecord(6) = "6" Then
									If bHasCol Then
									Else
									End If
								Else
								End If
							Case 18
								If Not bHasCol Then s = ""
								lblA18.Text = saFName(18)
							Case 19
								If Not bHasCol Then
									s = ""
								Else
									s = ""
								End If
								lblA19.Text = saFName(19)
							Case 20
								If Not bHasCol Then
									s = ""
								Else
									s = ""
								End If
								lblA20.Text = saFName(20)
						End Select
					Else
						' With a non-blank default and a column letter, fields 1, 3, 4, 6, 7, 9
						' and 10 keep their default text; every other field's label is cleared.
						If bHasCol Then
							Select Case ilab
								Case 1
								Case 2
									s = ""
								Case 3
								Case 4
								Case 5
									s = ""
								Case 6
								Case 7
								Case 8
									s = ""
								Case 9
								Case 10
								Case Else
									s = ""
							End Select
						End If
					End If
					lblHold.Text = s
				Else
					If Not bHasCol Then
						lblHold.Text = "Next assigned ID"
						Dim m As Long = LmHighestIDNumber
						lblHold.Text = lblHold.Text & ": " & CStr(LmHighestIDNumber + 1)
					End If
				End If

				' For these fields a column letter makes the label the value used for blank cells,
				' e.g. field 7 with a letter and a blank default reads "Blank cell= 12".
				Select Case ilab
					Case 1, 3, 6, 7, 9, 10
						If bHasCol Then
							Dim holdlbl As String = lblHold.Text
							lblHold.Text = "Blank cell= " & holdlbl
							ToolTip1.SetToolTip(lblHold, " If a cell is blank, the system will insert the displayed value.")
						Else
							ToolTip1.SetToolTip(lblHold, " The system will insert this displayed value.")
						End If
				End Select
			Else
				' Fields with zero length hide their default label as well.
				lblHold.Visible = False
			End If
		End If
	End Sub

	Private Sub psubLoadColumnChoices() 'sleeping 9/4/24
		' Reads one entry per line from sDiskFileNameToUse; any failure, or a file with no lines,
		' builds a default list instead.
		Dim alsub As StreamReader = Nothing
		almColumnLetters = New ArrayList
		Try
			alsub = File.OpenText(sDiskFileNameToUse)
			Do While alsub.Peek <> -1
				almColumnLetters.Add(alsub.ReadLine)
			Loop
			alsub.Close()
			' An empty file is thrown so it reaches the same default branch as a read failure.
			If almColumnLetters.Count = 0 Then Throw New EndOfStreamException()
		Catch
			If alsub IsNot Nothing Then alsub.Close()
			' The default list is "F", then imMaxFields blanks, with columns A, B, C and D
			' assigned to fields 1, 3, 4 and 7.
			almColumnLetters.Add("F")
			Dim iSwitch As Integer
			For iSwitch = 1 To imMaxFields
				almColumnLetters.Add(" ")
			Next iSwitch
			almColumnLetters(1) = "A"
			almColumnLetters(3) = "B"
			almColumnLetters(4) = "C"
			almColumnLetters(7) = "D"
		End Try
		Dim s As String = CStr(almColumnLetters.Item(0))
		' Element 0 must be "T" or "F"; anything else becomes "F", and the value selects the Yes
		' or No radio button.
		If Not s = "T" And Not s = "F" Then s = "F"
		almColumnLetters(0) = s
		If s = "T" Then
			RBYes.Checked = True
		Else
			RBNo.Checked = True
		End If
	End Sub 'sleeping 9/4/24

	''' <summary>
	''' Focuses iCurrentBox with no selection; if that fails, for example when no box is current,
	''' TB1 gets focus instead.
	''' </summary>
	Private Sub psubFocus()
		Try
			iCurrentBox.Focus()
			iCurrentBox.SelectionLength = 0
		Catch
			TB1.Focus()
			TB1.SelectionLength = 0
		End Try
    End Sub

End Class
