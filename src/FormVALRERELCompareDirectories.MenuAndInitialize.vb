Imports RENLAVO.ModDocumentation
Imports RENLAVO.ModDocVALREREL
Imports RENLAVO.ModFASB
Imports RENLAVO.ModInvokeDelegates
Imports RENLAVO.ModListView
Imports System.Drawing.Printing
Imports System.Drawing
Imports RENLAVO.ModColor
Imports RENLAVO.ModDataGridView
Imports System.Windows.Forms


Partial Public Class FormVALRERELCompareDirectories
	Inherits MasterForm

	Private mMenuF5 As MenuItem
	Private alMoveCursorArray As ArrayList 'array of items so keep track of where the cursor is, for exiting out of child forms
	Private bIAmLoaded As Boolean

	Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
	Friend WithEvents ListView1 As System.Windows.Forms.ListView

#Region " Menu declarations "
	Private mMenuF2 As MenuItem
	Private mmenuF8 As MenuItem
	Private mmenuF11 As MenuItem
	Private mMenuF3 As MenuItem
	Private mMenuRefresh As MenuItem

#End Region

#Region " Menu Functionality "

	Private Sub psubMyMainMenu()

		Dim mMainMenu As New MainMenu


		'************************************************************************************************
		' REMEMBER: if you add, remove, or rename Menu / Menu items, you may need to adjust them in all
		' of the menu sub processes: DISABLE, ENABLE, MASTERSETMENU and MENUS_ITEM_CLICK
		'************************************************************************************************
		With mMainMenu.MenuItems

			' The first top-level menu borrows its caption from the first menu of
			' ModForm.MainMenu1, so the File header matches the main form's wording.
			.Add(ModForm.MainMenu1.MenuItems(0).Text)

			' File Menu Header
			With mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems
				.Add("Open &Excel", AddressOf btnf7_Click)
				.Add("-")
				.Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
				.Add("-")

				mMenuF3 = New MenuItem("&Copy schedule", AddressOf btnf3_Click)
				mMenuF3.Enabled = False
				.Add(mMenuF3)

				.Add("-")
				mMenuF5 = New MenuItem("&Save Input data", AddressOf btnf5_Click)
				mMenuF5.Enabled = False
				.Add(mMenuF5)
				.Add("E&xit", AddressOf btnEscape_Click)


				If bmMarketing Then
					.Add("-")
					.Add("Marketing ....")
					.Add("&Marketing Screen", AddressOf psubShowMarketing_click)
				End If
			End With

			' mMenuF2 is created in both branches below, but mmenuF8 exists only when
			' bmVALREREL53IsActive is False, and mmenuF11 only when smUSCchoice is "12"; otherwise they
			' stay Nothing.
			.Add(WBarEdit)
			.Add("&PasteExcel")
			With mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems
				.Add("&Paste worksheet records", AddressOf btnf6_Click)
			End With

			If Not bmVALREREL53IsActive Then ' Reports
				.Add("&Reports")
				With mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems
					mmenuF8 = New MenuItem("&Accounting Reports List", AddressOf btnf8_Click)
					mmenuF8.Enabled = False
					.Add(mmenuF8)

					mMenuF2 = New MenuItem("&View on larger screen, sort, print", AddressOf btnf2_Click)
					mMenuF2.Enabled = False
					.Add(mMenuF2)

					Select Case smUSCchoice
						Case "12"
							.Add("-")
							mmenuF11 = New MenuItem("&Graph", AddressOf btnf11_Click)
							mmenuF11.Enabled = False
							.Add(mmenuF11)
					End Select
				End With
			Else ' Reporting
				.Add("&Reporting")
				With mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems
					mMenuF2 = New MenuItem("&View on larger screen, sort, print", AddressOf btnf2_Click)
					mMenuF2.Enabled = False
					.Add(mMenuF2)
				End With
			End If

			.Add("&View")
			With mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems
				.Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
				' grab font sizes
				Dim MenuFontSize As New MenuItem("Font: &Size only")        ' make a temp new menu for font sizes
				pfunModColorGetViewMenuFonts(MenuFontSize)                  ' dimension to fig. out which sizes we can use
				' The filled size list starts with an unwanted item, which is dropped before the
				' menu is attached.
				MenuFontSize.MenuItems.RemoveAt(0)                      ' Remove first menu item (a pretty barren one)
				.Add(MenuFontSize)                              ' Add it officially to the menu
			End With

			.Add("&Help")
			With mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems
				.Add(WBarHelpFiles)
				.Add("-")
				.Add("&Enlarge Help display", AddressOf btnf1_Click)
				.Add("-")
				.Add(WBarAbout)
			End With
		End With

		'clear the default main menu
		Me.MainMenu1.MenuItems.Clear()
		' The default menu is cleared first so that merging leaves only the items built here.
		Me.MainMenu1.MergeMenu(mMainMenu)

	End Sub
#End Region

	Private Sub psubPrintPrefs()
		Cursor = Cursors.WaitCursor

		'lock up the screen while in progress
		qsubLock("P")

		' The dialog opens only when locking the screen left no error; the cursor is still
		' restored below either way.
		If imError = 0 Then
			Dim mFormTemp As System.Windows.Forms.Form = New FormPrintPrefs

			Try
				mFormTemp.ShowDialog(Me)
			Catch Except As System.Exception
				Dim mMessage As String = Err.Description & smFeed & smFeed & Except.ToString & smFeed
				Dim mVisibleHeader As String = "An error occurred trying to open (or while operating within) module: " & mFormTemp.Name & smFeed
				qsubInternalError(mVisibleHeader, mMessage)
			Finally
				'erase temp to free memory.
				mFormTemp.Dispose()

				' Any failure while refreshing or unlocking is swallowed so it cannot escape the
				' Finally block.
				Try
					Refresh()
					'unlock the user out of the screen
					qsubUnLock("P")
				Catch
				End Try
			End Try
		End If
		ModForm.qsubMoveCursor(alMoveCursorArray)
		Cursor = Cursors.Default
	End Sub

	Private Sub psubInitialize()
		Dim iTempCounter As Integer

		With CBFontSize.Items
			' fill the comboboxes with the fontsizes, set the text to 1
			.Clear()
			For iTempCounter = 1 To 12
				.Add(CStr(iTempCounter))
			Next
			CBFontSize.Text = "1"
		End With

		' This gives samRecord indices 0 to imMaxFields; psubRefreshInput uses indices 1 and 2, so
		' it must run after this line.
		ReDim samRecord(imMaxFields)
		samRecord(0) = " "

		DP1.Value = Date.Today

		With Me.RTB2
			' since rtb1 could not fill more than 1 screen, make rtb2 for the overflow
			.Height = RTB1.Height - (RTB2.Top - RTB1.Top)
			.BringToFront()
		End With

		Dim bFirstTime As Boolean
		bFirstTime = bShortFile
		psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
		psubRefreshInput()
		If Not bIAmLoaded Then
			imRVWidthReportNumber = 1
			modLVsubgetReportWidths(ListView1)
		End If

	End Sub


	Private Sub psubRefreshInput()

		' Any failure while loading presets is ignored, and the text boxes then keep their current
		' values.
		If IO.File.Exists(smVALRERELPresets) Then
			Try
				modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
				mMenuRefresh.Enabled = True

				TboxPayment.Text = samRecord(1)
				TboxTerm.Text = samRecord(2)
			Catch
				'do nothing.
			End Try
		Else
			' With no presets file, the record is seeded from the boxes and RB1 becomes the
			' default choice.
			samRecord(1) = Me.TboxPayment.Text
			samRecord(2) = Me.TboxTerm.Text
			Me.RB1.Checked = True

		End If
		' This runs on every path, so it shows whatever samRecord(2) holds, even after a failed
		' load.
		TboxCopyRow.Text = samRecord(2)

	End Sub

	Private Sub psubSetLV1ColumnNames()
		bFASBZERORATEOKAY = False

		modInvokeListViewItemsClear(ListView1)   'and clear the listview1

		If Not bIAmLoaded Then
			imRVWidthReportNumber = 1
			modLVsubgetReportWidths(Me.ListView1)
		End If

	End Sub

End Class
