' Shows a calculator screen that amortizes an amount over a term of months (choices "6" and "7")
' or a Begin-to-TO date range (choice "8"), then lists the result month by month in ListView1,
' with optional fiscal quarter and annual subtotal rows. Input moves from the text boxes and radio
' buttons into the shared samRecord array through psubSetSamRecord and pfunMoveTextToVariables.
' psubFillListView then calls the straight-line amortization module for the month lines and asks
' psubQuarterlyTotals to insert subtotals. Presets are read by psubRefreshInput and written by
' psubSaveInputData into two files: the packed record, and a quarterly flag with the fiscal month.
' Load runs psubMyMainMenu before psubInitialize, so the Enabled flags set while refreshing land
' on the menu items actually shown. LabelF5 being visible marks unsaved edits and drives the save
' prompt on closing.
Imports System.IO

Public Class FormVALREREL08More
	Inherits MasterForm

	''' <summary>
	''' Text boxes in navigation order. Slot 0 holds a placeholder box that is never put on the
	''' form, so the real boxes sit at indexes 1 and up, and the navigation code clamps to 1.
	''' </summary>
	Dim alBoxes As ArrayList
	''' <summary>
	''' The box last entered or moved to. psubGetNextBox and psubGetPriorBox start from its index in
	''' alBoxes.
	''' </summary>
	Dim iCurrentBox As TextBox
	Dim bIwidenedform As Boolean = False
	''' <summary>
	''' Last month of the fiscal year, 1 to 12. 12 gives calendar-year totals. It is loaded from
	''' line two of sQuarterFile and saved back there.
	''' </summary>
	Dim iEndingFiscalMonth As Integer = 12
	Dim bShowQuarterlyTotals As Boolean = True
	''' <summary>
	''' The preset file for the quarterly settings is keyed by choice and company number. Line one
	''' is "T" or "F" and line two is the fiscal month.
	''' </summary>
	Dim sQuarterFile As String = ModDocVALREREL.smVALRERELFilePath & "VALREREL-" & ModDocVALREREL.smUSCchoice & "More8-" & imCompanyNumber & "Presets.txt"
	''' <summary>
	''' Set after the first date-order error in short-file mode, so the second and later errors also
	''' append the regional settings note.
	''' </summary>
	Dim bIShowedTwice As Boolean = False
	Dim mMenuF5 As New MenuItem("Assigned")
	''' <summary>
	''' True when the last copy put more than 30 rows on the Clipboard. Closing then asks
	''' qfunShouldClipboardbeCleared.
	''' </summary>
	Dim bLVwasCopied As Boolean = False
	Dim bIAmReadingSAMrecords As Boolean = False

	Dim iKeepMyFormHeight As Integer
	Dim alMoveCursorArray As ArrayList
	Dim sRTBLinks() As String

	''' <summary>
	''' False while the form loads, so the change handlers do not flag unsaved edits.
	''' psubFiscalMonthChanged also clears it for a moment while it resets the combo text.
	''' </summary>
	Dim bIAmLoaded As Boolean = False

	''' <summary>
	''' Placeholders only. psubMyMainMenu replaces each with the real item, and the context menu
	''' adds those same item objects.
	''' </summary>
	Dim mMenuF2 As New MenuItem("Assigned")
	Dim mMenuF3 As New MenuItem("Assigned")
	Dim mMenuRefresh As New MenuItem("Assigned")
	Dim mmenuF6 As New MenuItem("Assigned")

	''' <summary>
	''' dprincipal and dterm are filled by pfunMoveTextToVariables and written back, formatted, into
	''' samRecord(4) and samRecord(7).
	''' </summary>
	Dim dprincipal As Double = 0
	Dim dnoterate As Double = 0
	Dim dterm As Double = 0
	Dim dpayment As Double = 0
	Dim dEIR As Double = 0
	Dim dpaymentsperyear As Double = 12
	Dim ddaysinyear As Double = 360
	Dim dadjustedprincipal As Double = 0
	Dim dincome As Double = 0
	Dim dexpense As Double = 0
	Dim ddeferral As Double = 0

#Region " Subs and Functions "

	''' <summary>
	''' Builds a fresh MainMenu and merges it into MainMenu1 in place of the designer menu. Print,
	''' copy, graph, save and refresh start disabled; later code enables them after a fill, an edit
	''' or a preset read.
	''' </summary>
	Private Sub psubMyMainMenu()
		Dim MyMainMenu As New MainMenu
		Dim mi As System.Windows.Forms.MenuItem
		Dim miItems As System.Windows.Forms.Menu.MenuItemCollection
		Dim miSubs As System.Windows.Forms.Menu.MenuItemCollection
		miItems = MyMainMenu.MenuItems
		' Only the caption of the application menu's first item is copied. Its sub items are built
		' here.
		miItems.Add(ModForm.MainMenu1.MenuItems.Item(0).Text)

		' Count - 1 selects the top-level item that was just added, so the sub items go under it.
		miSubs = MyMainMenu.MenuItems.Item(MyMainMenu.MenuItems.Count - 1).MenuItems
		miSubs.Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
		miSubs.Add("-")
		mMenuF2 = New MenuItem("&Print schedule", AddressOf btnf2_Click)
		mMenuF2.Enabled = False
		miSubs.Add(mMenuF2)
		mMenuF3 = New MenuItem("&Copy schedule", AddressOf btnf3_Click)
		mMenuF3.Enabled = False
		miSubs.Add(mMenuF3)
		mmenuF6 = New MenuItem("&Graph schedule", AddressOf btnf6_Click)
		mmenuF6.Enabled = False
		miSubs.Add(mmenuF6)
		miSubs.Add("-")
		mMenuF5 = New MenuItem("&Save Input data", AddressOf btnf5_Click)
		mMenuF5.Enabled = False
		miSubs.Add(mMenuF5)
		miSubs.Add("-")
		mMenuRefresh = New MenuItem("Refresh &Input data", AddressOf InputRefresh_Click)
		mMenuRefresh.Enabled = False
		miSubs.Add(mMenuRefresh)
		miSubs.Add("-")
		miSubs.Add("E&xit", AddressOf btnEscape_Click)
		' The marketing entries appear only when the shared bmMarketing flag is set.
		If bmMarketing Then
			miSubs.Add("-")
			miSubs.Add("Marketing ....")
			miSubs.Add("&Marketing Screen", AddressOf psubShowMarketing_click)
		End If
		miSubs = Nothing
		miItems.Add(WBarEdit)
		miItems.Add("&View")
		miSubs = MyMainMenu.MenuItems.Item(MyMainMenu.MenuItems.Count - 1).MenuItems
		miSubs.Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
		mi = New MenuItem("Font: &Size only")
		pfunModColorGetViewMenuFonts(mi)
		' The first entry that pfunModColorGetViewMenuFonts adds is removed, so the submenu starts
		' with the second one.
		mi.MenuItems.RemoveAt(0)
		miSubs.Add(mi)
		miItems.Add("&Help")
		miSubs = MyMainMenu.MenuItems.Item(MyMainMenu.MenuItems.Count - 1).MenuItems
		miSubs.Add(WBarHelpFiles)
		miSubs.Add("-")
		miSubs.Add("&Enlarge Help display", AddressOf btnf1_Click)
		miSubs.Add("-")
		miSubs.Add(WBarAbout)

		' Clearing first makes the merge replace the existing items instead of appending to them.
		MainMenu1.MenuItems.Clear()
		MainMenu1.MergeMenu(MyMainMenu)

	End Sub

	''' <summary>
	''' The printer preferences dialog opens only if qsubLock("P") leaves imError at 0. Finally
	''' disposes the dialog and unlocks even when the dialog throws, and errors while unlocking are
	''' swallowed.
	''' </summary>
	Private Sub psubPrintPrefs()
		Dim FormSelectPrinterPrefs As Form
		Me.Cursor = Cursors.WaitCursor
		qsubLock("P")
		If imError = 0 Then
			FormSelectPrinterPrefs = New FormPrintPrefs
			Try
				FormSelectPrinterPrefs.ShowDialog(Me)
			Catch oExcept As Exception
				Dim sMsg As String = Err.Description & smFeed & smFeed & oExcept.ToString & smFeed
				Dim sCaption As String = "An error occurred trying to open (or while operating within)" & " module: " & FormSelectPrinterPrefs.Name & smFeed
				qsubInternalError(sCaption, sMsg)
			Finally
				FormSelectPrinterPrefs.Dispose()
				Try
					Me.Refresh()
					qsubUnLock("P")
				Catch
				End Try
			End Try
		End If
		ModForm.qsubMoveCursor(alMoveCursorArray)
		Me.Cursor = Cursors.Default
	End Sub

	''' <summary>
	''' Loads the help text and column widths, wires key handling, builds the navigation list, and
	''' then fills the inputs from presets or defaults.
	''' </summary>
	Private Sub psubInitialize()
		ModDocumentation.psubModDocCreateRichTextBox(Me.RTB1, True, pfunRTB1Text)
		psubSetLV1ColumnNames()
		Dim i As Integer
		For i = 0 To Me.Controls.Count - 1
			Dim tMyControl As Object
			tMyControl = Me.Controls.Item(i)
			' Is compares the exact runtime type, and Me.Controls holds only the form's direct
			' children, so text boxes inside panels and TextBox subclasses get no handler here.
			If tMyControl.GetType Is GetType(System.Windows.Forms.TextBox) Then
				Try
					AddHandler CType(tMyControl, System.Windows.Forms.TextBox).KeyPress, AddressOf qsubWin7TextBoxKeyPress
				Catch
				End Try
			End If
		Next i
		alBoxes = New ArrayList
		Dim FakeBox1 As New System.Windows.Forms.TextBox
		With alBoxes
			.Add(FakeBox1)
			.Add(TboxPrincipal)
			.Add(TboxIncome)
			.Add(TboxExpense)
		End With

		' The loop starts at 1, so the placeholder in slot 0 gets no handlers.
		For i = 1 To alBoxes.Count - 1
			AddHandler CType(alBoxes.Item(i), TextBox).Enter, AddressOf TB1_Enter
			AddHandler CType(alBoxes.Item(i), TextBox).Enter, AddressOf TB1_Leave
			AddHandler CType(alBoxes.Item(i), TextBox).KeyDown, AddressOf MyBoxes_KeyDown
		Next

		' The change handlers ignore these text updates because bIAmLoaded is still False.
		psubRefreshInput()


	End Sub

	''' <summary>
	''' Records the entered box and its index (also in the shared imCurrent) and selects all of its
	''' text. A sender not in alBoxes gives index -1, Item(-1) throws, and focus moves to RTB1.
	''' </summary>
	Private Sub TB1_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
		Try
			Dim iBox As Integer = alBoxes.IndexOf(sender)
			iCurrentBox = CType(alBoxes.Item(iBox), TextBox)
			imCurrent = iBox
			iCurrentBox.SelectionStart = 0
			iCurrentBox.SelectionLength = Len(iCurrentBox.Text)
		Catch err As Exception
			RTB1.Focus()
		End Try
	End Sub

	Private Sub TB1_Leave(ByVal sender As Object, ByVal e As System.EventArgs)

	End Sub

	''' <summary>
	''' Enter and Down move forward and wrap from the last box to the first. Up moves back and stops
	''' at the first box.
	''' </summary>
	Private Sub MyBoxes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
		smKeyDown = e.KeyCode
		Select Case smKeyDown
			Case "13", "40" 'enter, down
				psubGetNextBox()
			Case "38" 'up
				psubGetPriorBox()
		End Select
	End Sub

	''' <summary>
	''' Example with four entries (placeholder plus three boxes): from index 3, which equals Count -
	''' 1, it wraps to 1; from 1 it goes to 2. If the current box is not in the list, -1 becomes 0
	''' and is raised to 1.
	''' </summary>
	Private Sub psubGetNextBox()
		Dim iBox As Integer
		iBox = alBoxes.IndexOf(iCurrentBox)
		Try
			If iBox < alBoxes.Count - 1 Then
				iBox += 1
				If iBox < 1 Then
					iBox = 1
				End If
			Else
				iBox = 1
			End If
		Catch err As Exception
			RTB1.Focus()
		End Try
		Try
			iCurrentBox = CType(alBoxes.Item(iBox), TextBox)
			iCurrentBox.Focus()
		Catch
			RTB1.Focus()
		End Try
	End Sub

	''' <summary>
	''' From index 2 it goes to 1, and at 1 it stays there with no wrap. A current box not in the
	''' list leaves -1, Item(-1) throws, and focus goes to RTB1.
	''' </summary>
	Private Sub psubGetPriorBox()
		Dim iBox As Integer
		iBox = alBoxes.IndexOf(iCurrentBox)
		Try
			If iBox > 1 Then iBox -= 1
		Catch err As Exception
			RTB1.Focus()
		End Try
		Try
			iCurrentBox = CType(alBoxes.Item(iBox), TextBox)
			iCurrentBox.Focus()
		Catch
			RTB1.Focus()
		End Try
	End Sub

	''' <summary>
	''' Re-reads the saved input. In cross-app mode samRecord already holds the caller's row, so the
	''' preset file is skipped and only the quarterly settings and boxes are refreshed.
	''' </summary>
	Private Sub psubRefreshInput()
		' Refresh stays disabled unless a preset record is read successfully below.
		mMenuRefresh.Enabled = False
		Dim alList As ArrayList
		If Not bmUSCcrossapp Then
			If File.Exists(ModDocVALREREL.smVALRERELPresets) Then
				Try
					' Unpacks the first line of the "Input Data" section into samRecord. If the
					' read or unpack fails, samRecord is left as it was and refresh stays
					' disabled.
					modUnpack(modDataFunReadAnyFile(ModDocVALREREL.smVALRERELPresets, "Input Data").Item(0))
					mMenuRefresh.Enabled = True
				Catch
				End Try
				' In short-file mode the saved amount is replaced by a fixed amount per choice,
				' matching the read-only amount box set in Load.
				If bShortFile Then
					Select Case ModDocVALREREL.smUSCchoice
						Case "6"
							samRecord(4) = "780.00"
						Case "7"
							samRecord(4) = "1,200.01"
						Case "8"
							samRecord(4) = "365.00"
					End Select
				End If
			Else
				' With no preset file, defaults are built. The TO date is modAddTime of the Begin
				' date by 12 with kind 1, the same call pfunMoveTextToVariables uses to turn a
				' term into a TO date.
				TboxIncome.Text = ShowAnyDate(smDate)
				TboxExpense.Text = ChangeDateToString(modAddTime(modGetDate(smDate, True), 12, 1), False)
				TboxPayment.Text = "12"
				TboxEIRC.Text = ""
				Select Case ModDocVALREREL.smUSCchoice
					Case "6"
						TboxPrincipal.Text = "780.00"
					Case "7"
						TboxPrincipal.Text = "1,200.01"
					Case "8"
						TboxPrincipal.Text = "365.00"
				End Select
				' Copies the defaults into samRecord so psubSetBoxes below reads them back in one
				' place.
				psubSetSamRecord()
			End If
		End If

		' Quarterly settings are reset before the file is read, so a missing or unreadable file
		' keeps totals on with fiscal month 12.
		iEndingFiscalMonth = 12
		CB1.Checked = True
		bShowQuarterlyTotals = True
		alList = New ArrayList
		Try
			alList = modDataFunReadAnyFile(sQuarterFile, "Input Data")
			If alList.Count > 0 Then
				' Only an exact "F" turns totals off. Any other first line leaves them on.
				If CStr(alList.Item(0)) = "F" Then
					CB1.Checked = False
					bShowQuarterlyTotals = False
				End If
			End If
			If alList.Count > 1 Then
				Try
					' Non-numeric text falls back to 12. Numbers outside 1 to 12 are kept here,
					' and psubQuarterlyTotals then writes no subtotals for them.
					iEndingFiscalMonth = CInt(alList.Item(1))
				Catch
					iEndingFiscalMonth = 12
				End Try
			End If
		Catch
		End Try
		CBFiscalMonth.Text = CStr(iEndingFiscalMonth)

		' Loading is not an edit. Setting the boxes raises TextChanged, which shows LabelF5 once
		' the form is loaded, so the save marker is cleared after it.
		psubSetBoxes()
		mMenuF5.Enabled = False
		LabelF5.Visible = False
	End Sub

	''' <summary>
	''' Maps the basis radio buttons to samRecord(6): RB1 gives "1", RB3 gives "3", and anything
	''' else gives "2", with RB2 forced on so the screen matches the record. Fields 15 and 16 are
	''' blanked on each call.
	''' </summary>
	Private Sub psubSetSamRecord()
		samRecord(6) = "2"
		If RB1.Checked Then samRecord(6) = "1"
		If RB3.Checked Then samRecord(6) = "3"
		If samRecord(6) = "2" Then RB2.Checked = True
		samRecord(4) = Trim(TboxPrincipal.Text)
		samRecord(3) = Trim(TboxIncome.Text)
		samRecord(12) = Trim(TboxExpense.Text)
		samRecord(7) = Trim(TboxPayment.Text)

		samRecord(16) = ""
		samRecord(15) = ""
	End Sub

	''' <summary>
	''' Shows samRecord in the boxes. An unknown samRecord(6) leaves the radio buttons as they were.
	''' Cross-app dates go through ShowAnyDate for display.
	''' </summary>
	Private Sub psubSetBoxes()
		TboxPrincipal.Text = samRecord(4)
		Select Case samRecord(6)
			Case "1"
				RB1.Checked = True
			Case "2"
				RB2.Checked = True
			Case "3"
				RB3.Checked = True
		End Select
		If bmUSCcrossapp Then
			TboxIncome.Text = ShowAnyDate(samRecord(3))
			TboxExpense.Text = ShowAnyDate(samRecord(12))
			TboxPayment.Text = samRecord(7)
		Else
			TboxIncome.Text = samRecord(3)
			TboxExpense.Text = samRecord(12)
			TboxPayment.Text = samRecord(7)
		End If
		' Setting a picker value raises its ValueChanged handler when the value differs, and that
		' handler rewrites the box as a short date. Text that CDate cannot parse is replaced with
		' the same default used for a missing preset file.
		Try
			DP1.Value = CDate(TboxIncome.Text)
		Catch
			TboxIncome.Text = ShowAnyDate(smDate)
		End Try
		Try
			DP2.Value = CDate(TboxExpense.Text)
		Catch
			TboxExpense.Text = ChangeDateToString(modAddTime(modGetDate(smDate, True), 12, 1), False)
		End Try
	End Sub

	''' <summary>
	''' Rows are cleared on every call, but saved column widths are applied only before loading
	''' ends, so later fills keep widths the user changed.
	''' </summary>
	Private Sub psubSetLV1ColumnNames()
		ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)
		If bIAmLoaded Then Exit Sub
		imRVWidthReportNumber = 1
		modLVsubgetReportWidths(ListView1)
	End Sub

	''' <summary>
	''' Builds the schedule: it sets the basis in samRecord, gets one delimited line per month from
	''' the amortization module, and adds one row per month with subtotal rows between them. In
	''' parallel it builds graph records in alGraph. It stops at the last planned month or at the
	''' first month whose balance column reaches zero.
	''' </summary>
	Private Sub psubFillListView()
		Me.Cursor = Cursors.WaitCursor
		ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
		qsubDoing(True, "Calculating")

		Dim sPresent As String = modPack()
		' A negative amount is made positive for the calculation, and dReversal -1 flips each
		' shown amount back. Example: an amount of -1,200.00 becomes "1,200.00" in samRecord(4),
		' and a month amount of 100 appears as -100.00.
		Dim dReversal As Double = 1
		If CDbl(samRecord(4)) < 0 Then
			dReversal = dReversal * -1
			samRecord(4) = Format(CDbl(samRecord(4)) * dReversal, "#,##0.00")
		End If

		Dim sGraphRecord As String
		alGraph = New ArrayList
		sGraphRecord = ""
		' The graph header record "C" carries the list's column captions plus the fixed "Desc" and
		' "Count" labels.
		sGraphRecord = "C" & cmChar & ListView1.Columns(0).Text
		sGraphRecord = sGraphRecord & cmChar & "Desc"
		sGraphRecord = sGraphRecord & cmChar & "Count"
		sGraphRecord = sGraphRecord & cmChar & ListView1.Columns(1).Text & cmChar & ListView1.Columns(2).Text & cmChar & ListView1.Columns(3).Text
		alGraph.Add(sGraphRecord)

		' Re-dimensioning clears the month and result arrays, so no values carry over from a
		' previous fill.
		ReDim amCF(14)
		ReDim amCR(7)

		Dim dTotalDays As Double = 0

		' Snapshot of samRecord (sPresent), restored at the end so that the basis, copy and month
		' fields set below do not outlive this fill. It is taken before the sign flip, so the
		' restored amount keeps its sign.

		samRecord(21) = "365"

		If RB1.Checked Then samRecord(21) = "360"
		If RB3.Checked Then samRecord(21) = "366"

		samRecord(2) = samRecord(4)
		samRecord(20) = "12" 'set so each month gets calculated

		Dim alList As ArrayList

		' The module takes its input from samRecord as set above and returns one cmChar-delimited
		' line per month. imError is reset afterwards so a leftover code does not block later
		' steps.
		alList = ModFASBbondAmortizeStraightLine.modfunFASBStraightLineAmortization("", "")
		imError = 0

		Dim sPieces() As String
		Dim i As Integer = 0
		Dim iLastMonth As Integer = alList.Count - 1
		dTotalDays = 0

		' Field 8 of each line is summed for the caption. Example: months with 31, 28 and 31 in
		' field 8 give "Total Days:90".
		For i = 0 To iLastMonth
			sPieces = Split(alList.Item(i), cmChar, -1, CompareMethod.Text)
			dTotalDays = dTotalDays + sPieces(8)
		Next i

		Dim sCaption As String = "Total Days:" & Format(dTotalDays, "#,##0")
		' Choices 6 and 7 caption by months and bound the loop by the term's months instead of the
		' list length: a record with a salvage value never reaches a zero balance, so its last
		' month ends the loop.
		Select Case ModDocVALREREL.smUSCchoice
			Case "6", "7"
				sCaption = "Months:" & samRecord(7)
				iLastMonth = CInt(samRecord(7)) - 1
		End Select

		' Rows are cleared only after the calculation, just before the new rows are added.
		psubSetLV1ColumnNames()

		Dim FillerLVI As ListViewItem

		' The first row carries the caption and the full amount, with its sign restored, in the
		' fourth column.
		FillerLVI = ModListView.pfunLVNewWHITEFiller(sCaption)
		With FillerLVI
			.SubItems.Add(" ")
			.SubItems.Add(" ")

			Try
				.SubItems.Add(Format(CDbl(samRecord(4)) * dReversal, "#,##0.00"))
			Catch
				.SubItems.Add(" ")
			End Try
		End With
		ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, FillerLVI)

		' dAccumulatedPrincipal is the running quarter total and dTotalAccumulated the running
		' annual total. Both add the first amount of each month.
		Dim dAccumulatedPrincipal As Decimal = 0
		Dim dTotalAccumulated As Decimal = 0
		Dim sThisMonth As String
		For i = 0 To iLastMonth
			' Month i's first day is counted from the Begin date in samRecord(3). Later code reads
			' the month from characters 0-1 and the year from 6-9 of this text.
			sThisMonth = ChangeDateToMDY(ModDataFunGetFirstDayofPeriod(i, samRecord(3)))

			Dim sMonthName As String
			sMonthName = MonthName(modGetDate(sThisMonth, True).Month, True)
			amCF(1) = sThisMonth
			amCF(2) = amCF(1)
			sPieces = Split(alList.Item(i), cmChar, -1, CompareMethod.Text)
			Dim sCode As String = sPieces(0)
			If ModDocVALREREL.smUSCchoice = "6" Or ModDocVALREREL.smUSCchoice = "7" Then
				' Over the Term by months, moddata.modCalculate for this month: sum of the years
				' digits (method 2, as code 14 calculates it) for 6, straight line in 30-day months
				' (method 1, as code 15 calculates it) for 7.
				samRecord(6) = If(ModDocVALREREL.smUSCchoice = "6", "2", "1")
				qsubCalcOneRecord(1)
			Else
				' For choice 8 the three shown amounts come straight from fields 3, 7 and 6 of the
				' module line. The balance tested for zero below is field 6.
				amCR(1) = CDec(sPieces(3))
				amCR(2) = CDec(sPieces(7))
				amCR(3) = CDec(sPieces(6))
			End If
			' Reapplies the sign of a negative input amount to all three amounts.
			If dReversal < 0 Then
				amCR(1) = amCR(1) * -1
				amCR(2) = amCR(2) * -1
				amCR(3) = amCR(3) * -1
			End If

			dAccumulatedPrincipal = dAccumulatedPrincipal + amCR(1)
			dTotalAccumulated = dTotalAccumulated + amCR(1)

			' The row label is the alpha month with year, followed by "/" and that month's field
			' 8.
			FillerLVI = ModListView.pfunLVNewWHITEFiller(modfunGetAlphaMonthTickYear(amCF(1)) & "/" & sPieces(8))

			With FillerLVI
				.SubItems.Add(Format(amCR(1), "#,##0.00"))
				.SubItems.Add(Format(amCR(2), "#,##0.00"))
				.SubItems.Add(Format(amCR(3), "#,##0.00"))
			End With

			ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, FillerLVI)
			Dim sHoldGraphDate As String
			' Turns the MM/DD/YYYY text into "YYYY-MM" plus the full month name, then "/" and
			' field 8, so graph labels sort by year and month.
			sHoldGraphDate = amCF(1).Substring(6, 4) & "-" & amCF(1).Substring(0, 2) & " " & ModFunGetAlphaFullMonth(amCF(1))
			sHoldGraphDate = sHoldGraphDate & "/" & sPieces(8)
			Dim sGraphDate As String
			' A type "1" graph record reads its label and amounts back from the row just added, so
			' the graph matches the list's formatting.
			sGraphDate = "1" & cmChar & sHoldGraphDate & cmChar & ListView1.Items(ListView1.Items.Count - 1).SubItems(0).Text & cmChar & "0"
			sGraphDate = sGraphDate & cmChar & ListView1.Items(ListView1.Items.Count - 1).SubItems(1).Text
			sGraphDate = sGraphDate & cmChar & ListView1.Items(ListView1.Items.Count - 1).SubItems(2).Text
			sGraphDate = sGraphDate & cmChar & ListView1.Items(ListView1.Items.Count - 1).SubItems(3).Text
			alGraph.Add(sGraphDate)

			Dim bLastMonth As Boolean = False
			' The month counts as last either at the planned final index or when the balance is
			' zero, so psubQuarterlyTotals can close with a Final quarter and annual row.
			If i = iLastMonth Or Convert.ToDouble(amCR(3)) = 0 Then bLastMonth = True
			Try
				' When a subtotal row was written, the quarter total restarts. The annual total
				' restarts only when this month is the fiscal year end. Example: with fiscal month
				' 12, December resets both.
				If psubQuarterlyTotals(bShowQuarterlyTotals, ListView1, bLastMonth, iEndingFiscalMonth, amCF(1), dAccumulatedPrincipal, dTotalAccumulated) Then
					dAccumulatedPrincipal = 0
					If iEndingFiscalMonth = CInt(amCF(1).Substring(0, 2)) Then
						dTotalAccumulated = 0
					End If
				End If
			Catch
			End Try

			' A zero balance ends the schedule even if iLastMonth has not been reached.
			If Convert.ToDouble(amCR(3)) = 0 Then
				Exit For
			End If
		Next i

		' The last row gets the closing color, whether it is a month row or a subtotal row.
		If ListView1.Items.Count > 0 Then
			ListView1.Items(ListView1.Items.Count - 1).BackColor = ModColor.ModColorST2
		End If
		' More than two records means the header plus at least two month rows. Otherwise the graph
		' data is cleared and the graph label is hidden.
		If alGraph.Count > 2 Then
			Dim sTotals As String
			sTotals = "T" & cmChar & "Totals"
			sTotals = sTotals & cmChar & " " & cmChar & "0"
			sTotals = sTotals & cmChar & ListView1.Items(0).SubItems(3).Text
			sTotals = sTotals & cmChar & ListView1.Items(0).SubItems(3).Text & "SKIPT"
			sTotals = sTotals & cmChar & ListView1.Items(0).SubItems(3).Text & "SKIPT"
			alGraph.Add(sTotals)
			LabelF6.Visible = True
			LabelF6.BringToFront()
		Else
			alGraph = New ArrayList()
			LabelF6.Visible = False
		End If

		ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
		ListView1.Refresh()
		qsubDoing(False, "")
		' Restores the snapshot taken at the start, with the original sign of the amount.
		modUnpack(sPresent)

		ModForm.qsubMoveCursor(alMoveCursorArray)

		' Print and copy become available once a schedule is shown.
		LabelF2.Visible = True
		LabelF3.Visible = True
		mMenuF2.Enabled = True
		mMenuF3.Enabled = True

		Me.Cursor = Cursors.Default
		psubListViewSetHorizontalBar(ListView1, LBar2)

	End Sub

	''' <summary>
	''' Adds a quarter subtotal row and, at fiscal year end or on the last month, an annual row. It
	''' returns True only when it added a row. It adds nothing when totals are off, the fiscal month
	''' is outside 1 to 12, or the quarter total is zero.
	''' </summary>
	Private Function psubQuarterlyTotals(ByVal bQuarterlyIsActive As Boolean, ByVal MyLV As ListView, ByVal bIsLVdone As Boolean, ByVal iFiscalMonth As Integer, ByVal sThisMonth As String, ByVal DQ1 As Decimal, ByVal DA1 As Decimal) As Boolean
		If Not bQuarterlyIsActive Then Return False
		If iFiscalMonth < 1 Or iFiscalMonth > 12 Then Return False
		If DQ1 = 0 Then Return False
		Dim bHaveFiscalQuarter As Boolean = False
		Dim iThisMonth As Integer = CInt(sThisMonth.Substring(0, 2))
		Dim sAnnual As String = ""
		If iFiscalMonth = 12 Then sAnnual = sThisMonth.Substring(6, 4) & " "
		sAnnual = sAnnual & "Annual Total"

		' A positive result is the number (1 to 4) of the fiscal quarter this month closes. Any
		' other value means the month is not a quarter end.
		Dim iQuarter As Integer = ModFASBbondAmortizeStraightLine.modfunGetaFiscalQuarter(iThisMonth, iFiscalMonth)
		If iQuarter > 0 Then
			bHaveFiscalQuarter = True
		End If
		Dim sQuarter As String = ""
		' A month that closes no quarter still gets a "Final Quarter total" row when it is the
		' last month of the schedule.
		If Not bHaveFiscalQuarter Then
			If bIsLVdone Then
				bHaveFiscalQuarter = True
				sQuarter = "Final"
			End If
		Else
			sQuarter = "1st"
			Select Case iQuarter
				Case 2
					sQuarter = "2nd"
				Case 3
					sQuarter = "3rd"
				Case 4
					sQuarter = "4th"
			End Select
		End If
		If Not bHaveFiscalQuarter Then
			Return False
		Else
			sQuarter = sQuarter & " Quarter total"
		End If
		Dim FillerLVI As ListViewItem
		FillerLVI = ModListView.pfunLVNewWHITEFiller("")
		FillerLVI = ModListView.pfunLVNewWHITEFiller(sQuarter)
		' Turning off UseItemStyleForSubItems lets the first two cells keep their own BackColor
		' instead of taking the item's style.
		FillerLVI.UseItemStyleForSubItems = False
		With FillerLVI
			.SubItems.Add(Format(DQ1, "#,##0.00"))
			.SubItems.Add(" ")
			.SubItems.Add(" ")
			.SubItems.Add(" ")
		End With
		FillerLVI.SubItems(0).BackColor = ModColor.ModColorST1
		FillerLVI.SubItems(1).BackColor = ModColor.ModColorST1
		ModInvokeDelegates.ModInvokeListViewAddItem(MyLV, FillerLVI)

		' The annual row appears when this month equals the fiscal year-end month, or when the
		' schedule ends early.
		If iThisMonth = iFiscalMonth Or bIsLVdone Then
			Dim sYr As String = ""
			If iFiscalMonth = 12 Then
				' With fiscal month 12 the label is "YYYY Annual Total". Otherwise it is prefixed
				' with the alpha month, such as "Jun YYYY Annual Total".
				sYr = sThisMonth.Substring(6, 4) & " Annual Total"
			Else
				sYr = ModFunGetAlphaMonth(sThisMonth) & " " & sThisMonth.Substring(6, 4) & " Annual Total"
			End If
			FillerLVI = ModListView.pfunLVNewWHITEFiller(sYr)
			With FillerLVI
				.SubItems.Add(Format(DA1, "#,##0.00"))
				.SubItems.Add(" ")
				.SubItems.Add(" ")
				.SubItems.Add(" ")
			End With
			FillerLVI.BackColor = ModColor.ModColorST2
			FillerLVI = ModListView.pfunLVBlue(FillerLVI, 5, "3", False)
			ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, FillerLVI)
		End If
		Return True
	End Function

	''' <summary>
	''' Opens the graph input dialog with alGraph as built by the last fill. Shared graph flags are
	''' reset first. A copy of the records is restored afterwards so a later graph starts from the
	''' same data.
	''' </summary>
	Private Sub psubf6()
		If LabelF6.Visible = False Then Exit Sub
		smCalculateGraphDate = ""
		bmGraphRecordsHaveNotBeenCalculated = False
		bmGraphDidNegativeAmountsExist = False
		imGraphMultipleMonths = 0

		Dim alHoldGraph As New ArrayList
		alHoldGraph.AddRange(alGraph)

		qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Creating Graph Input", 1, 100)
		psubInitializealProgressBar()

		Dim FormDoTheGraph As Form = New FormGraphInput
		Try
			FormDoTheGraph.ShowDialog(Me)
		Catch oExcept As Exception
			Dim iC As Integer = alGraph.Count
			Dim sMsg As String = oExcept.ToString & smFeed
			Debug.Print(sMsg)
			' A failure in the dialog hides the graph label until the next fill.
			LabelF6.Visible = False
		Finally
			FormDoTheGraph.Dispose()
			qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
			qBoxGraph.Visible = False

			Try
				alGraph = New ArrayList()
				alGraph.AddRange(alHoldGraph)
			Catch
				LabelF6.Visible = False
			End Try
			smHelpDescription = ""
			imError = 0
		End Try
		' Font sizes are reapplied to ListView1 after the dialog.
		imRVWidthReportNumber = 1
		ModColor.alModColorChangeFontsForTheseForms = New ArrayList
		ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
		ModColor.psubModColorSetFontSizes()
		Me.Cursor = Cursors.Default
		qsubMoveCursor(alMoveCursorArray)
	End Sub

	''' <summary>
	''' Builds salPage as a title block plus one joined line for the column header and one for each
	''' list row, four cells each, then prints it. Choice 8 adds the date range to the title.
	''' </summary>
	Private Sub psubPrintListView()
		Me.Cursor = Cursors.WaitCursor
		qsubDoing(True, "Preparing")
		Dim iColumnCount As Integer = 4

		salPage = New ArrayList
		salPage.Add(cmLineOne)
		Dim sSlistTitle As String = ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice)
		If ModDocVALREREL.smUSCchoice = "8" Then
			sSlistTitle = sSlistTitle & ".  From " & TboxIncome.Text & " to " & TboxExpense.Text
		End If
		salPage.Add(sSlistTitle)
		salPage.Add("<Underline>")

		imTitleLines = 4

		' bmReportPrinter is held False only for this print and restored on both the success and
		' the error path.
		Dim bCopyPrinterSetting As Boolean = bmReportPrinter
		Try
			Dim i As Integer

			ReDim RF(4)
			ReDim RD(4)

			RF(0) = "L45"
			RF(1) = "R20"
			RF(2) = "R20"
			RF(3) = "R20"
			RF(4) = "R20"

			For i = 0 To 3
				RD(i) = Trim(ListView1.Columns(i).Text)
			Next i

			RD(4) = " "
			salPage.Add(modListView.modfunListViewJoin("N"))

			For i = 0 To ListView1.Items.Count - 1
				For iColumn As Integer = 0 To 3
					RD(iColumn) = Trim(ListView1.Items.Item(i).SubItems(iColumn).Text)
				Next iColumn
				salPage.Add(modListView.modfunListViewJoin("N"))
			Next i
			bmReportPrinter = False
			qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
			bmReportPrinter = bCopyPrinterSetting
		Catch oExcept As System.Exception
			bmReportPrinter = bCopyPrinterSetting
			Dim sMsg As String = Err.Description & smFeed & smFeed & oExcept.ToString & smFeed
			qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "An error occurred")
		End Try
		salPage = New ArrayList
		qsubDoing(False, "")
		ModForm.qsubMoveCursor(alMoveCursorArray)
		Me.Cursor = Cursors.Default
	End Sub

	''' <summary>
	''' Yes copies rows as shown, No swaps rows and columns, and Cancel does nothing. The data is
	''' first saved to a tab-delimited file and then placed on the Clipboard from that file.
	''' </summary>
	Private Sub psubCopyListView()
		Me.Cursor = Cursors.WaitCursor
		Dim sMessage As String = "The schedule can be copied in its current format or columns and rows can be switched." & smFeed
		sMessage = sMessage & smFeed
		sMessage = sMessage & "Yes = Current format" & smFeed
		sMessage = sMessage & "No  = Switch columns and rows" & smFeed
		sMessage = sMessage & smFeed
		Dim sResponse As String = qfunMsgBox(sMessage, "Output format?", "YNC", "Y", "")
		Me.Refresh()
		If sResponse = "C" Then
		Else
			qsubDoing(True, "Copying schedule")
			Me.Cursor = Cursors.WaitCursor

			Dim i As Integer
			Dim s As String
			Dim sData As String
			Dim iColumnCount As Integer = 4

			salPage = New ArrayList

			If sResponse = "Y" Then salPage = modListView.modfunListViewCopyRegular(ListView1, False)
			If sResponse <> "Y" Then salPage = modListView.modfunListViewCopySwitch(ListView1, 2, False)

			' Only copies of more than 30 rows cause the Clipboard prompt on closing.
			If ListView1.Items.Count > 30 Then
				bLVwasCopied = True
			Else
				bLVwasCopied = False
			End If
			Try
				modDatasubSaveAnyFileNew(ModDocVALREREL.smUSCcopyfile, "Schedule", salPage, True)
				qsubSetDataObjectFromAFile(ModDocVALREREL.smUSCcopyfile)
				Dim iCount As Integer = salPage.Count
				' The count reported is the number of lines the copy helper produced, which is not
				' necessarily the number of list rows.
				sMessage = iCount & modfunPlural(iCount, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "The same data was also saved in this tab delimited file:" & smFeed
				sMessage = sMessage & modDataFunGetOurFolderPathAndFileName(ModDocVALREREL.smUSCcopyfile) & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & smFeed
				qsubOK(sMessage & qfunPadForBiggerMsgBox(100), "Copy complete")
			Catch oExcept As System.Exception
				Dim sMsg As String = Err.Description & smFeed & smFeed & oExcept.ToString & smFeed
				qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "An error occurred")
			End Try
			qsubDoing(False, "")
		End If
		salPage = New ArrayList
		ModForm.qsubMoveCursor(alMoveCursorArray)
		Me.Cursor = Cursors.Default
	End Sub

	''' <summary>
	''' Refreshes samRecord from the boxes before packing, so the save holds what is on screen. The
	''' quarterly flag and fiscal month go to the separate sQuarterFile.
	''' </summary>
	Private Sub psubSaveInputData()
		psubSetSamRecord()
		Dim alList As ArrayList
		alList = New ArrayList
		alList.Add(modPack())
		modDatasubSaveAnyFileNew(ModDocVALREREL.smVALRERELPresets, "Input Data", alList, True)
		alList = New ArrayList
		If CB1.Checked Then
			alList.Add("T")
		Else
			alList.Add("F")
		End If
		alList.Add(CStr(iEndingFiscalMonth))
		modDatasubSaveAnyFileNew(sQuarterFile, "Input Data", alList, True)

		LabelF5.Visible = False
		mMenuF5.Enabled = False
		' A preset now exists, so refresh becomes available and the unsaved marker is cleared.
		mMenuRefresh.Enabled = True
	End Sub

	''' <summary>
	''' Builds the help text shown in RTB1 and the larger help screen. The cm* values are formatting
	''' markers read by the rich text helpers.
	''' </summary>
	Private Function pfunRTB1Text() As String
		Dim sOut As String
		sOut = cmBold & cmGreen & "Calculator screen for " & modfunUSCname(ModDocVALREREL.smUSCchoice) & smFeed

		If bShortFile Then
			sOut = sOut & "Note:  The demo allows input values other than Amount to be changed." & smFeed
			sOut = sOut & smFeed
		End If

		sOut = sOut & cmItalic & cmFont08
		sOut = sOut & "(click Update Schedule or press F7 at any time to refresh the amortization display)" & smFeed
		sOut = sOut & smFeed

		If bmUSCcrossapp Then
			' A cross-app reference that contains "ID" is shown as is. Otherwise it is treated as
			' a row number and prefixed with "Row".
			If InStr(samRecord(30), "ID") > 0 Then
				sOut = sOut & samRecord(30) & smFeed
			Else
				sOut = sOut & "Row " & samRecord(30) & smFeed
			End If
			sOut = sOut & "being viewed on data input screen." & smFeed
			sOut = sOut & "Modify values if desired." & smFeed
			sOut = sOut & smFeed
		End If

		sOut = sOut & cmBold & "Values" & smFeed
		sOut = sOut & "Amount to amortize (can be negative)." & smFeed
		sOut = sOut & smFeed
		sOut = sOut & "Begin date." & smFeed
		sOut = sOut & "     Amortization will include this date." & smFeed
		sOut = sOut & ModDocVALREREL.pfunModDocUSCYY()
		sOut = sOut & smFeed
		sOut = sOut & "Calculate to date." & smFeed
		sOut = sOut & "     Amortization will be calculated TO this date, not through." & smFeed
		sOut = sOut & "     To calculate for an entire year(s), the month and day portion of both dates should be the same." & smFeed
		sOut = sOut & ModDocVALREREL.pfunModDocUSCYY()
		sOut = sOut & smFeed

		sOut = sOut & cmBold & "Basis" & smFeed
		sOut = sOut & "360 = All months have 30 days." & smFeed
		sOut = sOut & "      TO date of the 30th = 29 days." & smFeed
		sOut = sOut & "      TO date ot the 31st = 29 days." & smFeed
		sOut = sOut & "365 = Actual days in each month, all years have 365 days." & smFeed
		sOut = sOut & "366 = Actual days in each month, leap years have 366 days." & smFeed
		sOut = sOut & smFeed

		sOut = sOut & cmBold & Trim(BtnDisplay.Text) & smFeed
		sOut = sOut & "Click to view an amortization schedule." & smFeed
		sOut = sOut & "     The schedule can be sent to a printer and copy/pasted elsewhere, such as Excel." & smFeed
		sOut = sOut & "     Copy options include retaining row and column format or switching rows to columns and columns to rows." & smFeed
		sOut = sOut & smFeed

		sOut = sOut & "Odd amount" & smFeed
		sOut = sOut & "Any rounding difference resulting in an odd amount is recognized in the final month." & smFeed
		sOut = sOut & smFeed

		sOut = sOut & cmBold & CB1.Text & smFeed
		sOut = sOut & "If checked, schedule provides Quarterly and Annual totals." & smFeed
		sOut = sOut & smFeed

		sOut = sOut & cmBold & Trim(LabelFiscal.Text) & smFeed
		sOut = sOut & "The ending month of your fiscal year (applicable when displaying quarterly and annual totals)." & smFeed
		sOut = sOut & "     For calendar year results, set to ""12""" & smFeed
		sOut = sOut & smFeed

		Return sOut
	End Function

	''' <summary>
	''' Validates the inputs, collects every error into one message, and returns True only when
	''' there are none. Outside cross-app mode samRecord is first refreshed from the boxes; in
	''' cross-app mode the amount and term come from samRecord as the caller set it.
	''' </summary>
	Private Function pfunMoveTextToVariables() As Boolean
		Dim sErrors As String = ""

		Try
			If Not bmUSCcrossapp Then psubSetSamRecord()

			Try
				dprincipal = CDbl(samRecord(4))
			Catch
				sErrors = sErrors & "Invalid amount " & samRecord(4) & smFeed
			End Try

			' modDataTestImportDate reports failure through the shared imError. It is copied and
			' reset to 0 so later checks start clean.
			samRecord(3) = modDataTestImportDate(TboxIncome.Text)
			If imError <> 0 Then
				Dim iError As Integer = imError
				imError = 0
				sErrors = sErrors & "Begin date error: " & modErrorMessage(iError) & smFeed
			Else
				samRecord(3) = ChangeToMDY(samRecord(3))
			End If
			' For choice 8 the term is derived from the two dates. For the other choices the TO
			' date is derived from the term.
			Select Case ModDocVALREREL.smUSCchoice
				Case "8"
					samRecord(12) = modDataTestImportDate(TboxExpense.Text)
					If imError <> 0 Then
						Dim iError As Integer = imError
						imError = 0
						sErrors = sErrors & "TO date error: " & modErrorMessage(iError) & smFeed
					Else
						samRecord(12) = ChangeToMDY(samRecord(12))
					End If

					If sErrors = "" Then
						' ">=" rejects equal dates as well as a TO date before the Begin date.
						If modDateYYYY(samRecord(3)) >= modDateYYYY(samRecord(12)) Then
							sErrors = sErrors & "TO date must be greater than Begin date." & smFeed
							If bShortFile Then
								If bIShowedTwice Then
									sErrors = sErrors & "If this error persists and you are certain the TO date is correct, please refer to the following about Regional Settings ...." & smFeed
									sErrors = sErrors & smFeed
									sErrors = sErrors & ModDocVALREREL.pfunModdocVALREREL("S70")
								End If
								bIShowedTwice = True
							End If
						Else
							' The month count is made inclusive: a modCalcTime result of 11 gives
							' a term of 12, stored as "12".
							dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(12), True), 1)
							dterm += 1
							samRecord(7) = Format(dterm, "##0")
						End If
					End If
				Case Else
					Try
						dterm = CDbl(samRecord(7))
					Catch
						sErrors = sErrors & "Invalid Term " & samRecord(7) & smFeed
						dterm = 0
					End Try
					' Terms above 999 become -999 so they fail the negative check. Example: 1200
					' reports "Invalid Term 1200". A term of 0 passes.
					If dterm > 999 Then dterm = -999
					If dterm < 0 Then
						sErrors = sErrors & "Invalid Term " & samRecord(7) & smFeed
					Else
						samRecord(12) = ChangeDateToString(modAddTime(modGetDate(samRecord(3), True), CInt(dterm), 1), False)
					End If
			End Select
		Catch
			sErrors = sErrors & "Unable to calculate this record." & smFeed
		End Try

		' On success the amount and term are written back in display format and the date pickers
		' are synced. A picker that rejects the date is left as it was.
		If sErrors = "" Then
			samRecord(4) = Format(dprincipal, "#,##0.00")
			samRecord(7) = Format(dterm, "#0")
			Dim sDate As String = ShowAnyDate(samRecord(3))
			Try
				DP1.Value = CDate(sDate)
			Catch
			End Try
			sDate = ShowAnyDate(samRecord(12))
			Try
				DP2.Value = CDate(sDate)
			Catch
			End Try
			Return True
		End If
		qfunMsgBox(sErrors, "Input data error", "O", "O", "")
		Return False
	End Function

	''' <summary>
	''' An empty message is replaced by a general one before it is shown.
	''' </summary>
	Private Sub psubdisplayerror(ByVal serror As String)
		If serror = "" Then serror = "A result could not be obtained based on the Input data."
		qfunMsgBox(serror, "Error", "O", "O", "")
	End Sub

	Private Sub psubEscape()
		psubclose()
	End Sub

	Private Sub psubclose()
		Me.Close()
	End Sub

	Private Sub psubF1()
		Me.Cursor = Cursors.WaitCursor

		ModForm.qsubQuickHelp(pfunRTB1Text)

		ModForm.qsubMoveCursor(alMoveCursorArray)
		Me.Cursor = Cursors.Default
	End Sub

#End Region

	''' <summary>
	''' Sizes and colors the form, lays out the function labels, adapts the inputs to the choice,
	''' builds the menu, and loads input. In cross-app mode it fills the schedule at once.
	''' bIAmLoaded is set only at the end, so edits made during load are not flagged.
	''' </summary>
	Private Sub FormVALREREL08More_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Text = samCompanies(imCompanyNumber, 4)
		qsubSetFormSizes(Me)
		salPage = New ArrayList
		salPage.AddRange(Me.Controls)
		ModForm.qsubSetControls(salPage)
		salPage = New ArrayList
		iKeepMyFormHeight = iMyFormHeight
		With PanelScreens

			.Top = 0
			.Left = 0
		End With


		ModColor.psubModColorBlueFade(Me, PanelScreens)
		' On Windows 7 the function labels are laid out in one row, 150 wide and 10 apart, in the
		' order F1, F2, F3, F8, F6, F5.
		If qfunWin7() Then
			LabelF1.Width = 150
			LabelF2.Width = LabelF1.Width
			LabelF2.Left = LabelF1.Left + LabelF1.Width + 10
			LabelF3.Width = LabelF1.Width
			LabelF3.Left = LabelF2.Left + LabelF2.Width + 10
			LabelF8.Top = LabelF1.Top
			LabelF8.Width = LabelF1.Width
			LabelF8.Left = LabelF3.Left + LabelF3.Width + 10
			LabelF6.Width = LabelF1.Width
			LabelF6.Left = LabelF8.Left + LabelF8.Width + 10
			LabelF5.Width = LabelF1.Width
			LabelF5.Left = LabelF6.Left + LabelF6.Width + 10
			LabelF4.Width = 150
		End If

		alMLVColumnNames = New ArrayList

		Select Case ModDocVALREREL.smUSCchoice
			' Term-based choices hide the date range controls, move the term box into the Begin
			' date's place, rename its label to the term caption, and raise Panel1 to 116.
			Case "6", "7"
				TboxIncome.Visible = False
				TboxIncome.SendToBack()
				TboxExpense.Visible = False
				TboxExpense.SendToBack()
				LabelExpense.Visible = False
				LabelExpense.SendToBack()
				DP2.Visible = False
				DP2.SendToBack()
				TboxPayment.Visible = True

				TboxPayment.Top = TboxIncome.Top
				TboxPayment.Left = TboxIncome.Left
				TboxPayment.BringToFront()
				LabelIncome.Text = LabelTerm.Text
				Panel1.Top = 116
		End Select

		Panel1.Height = iMyFormHeight - Panel1.Top
		RTB1.Height = iMyFormHeight - RTB1.Top
		LabelF6.Visible = False

		alMoveCursorArray = New ArrayList
		With alMoveCursorArray
			.Add(LabelF1)
			.Add(LabelF2)
			.Add(LabelF3)
			.Add(LabelF5)
			.Add(LabelF4)
			.Add(LabelF6)
			.Add(LabelF8)
		End With
		Dim i As Integer
		Dim lb As Label
		' Each function label gets the shared label setup, keeping its own trimmed text.
		For i = 0 To alMoveCursorArray.Count - 1
			lb = CType(alMoveCursorArray.Item(i), Label)
			modLabelInit(lb, 0, True, Trim(lb.Text), "", True)
		Next i

		With ToolTip1
			.SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
			.SetToolTip(TboxPrincipal, " The dollar amount to be amortized. ")
			.SetToolTip(TboxTerm, " The amortization term from 1 - 999 months. ")
			.SetToolTip(BtnDisplay, " Click to calculate amortization and update the schedule. ")
			.SetToolTip(LabelF2, " Click to preview and print the schedule. ")
			.SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
			.SetToolTip(LabelF8, " Click to automatically populate Excel with the list, then open Excel. ")
			.SetToolTip(LabelF4, " Click to close this screen. ")
			.SetToolTip(LabelF5, " Save input data for next time. ")
			.SetToolTip(LabelF6, " View data on a graph. ")
			.SetToolTip(DP1, " Select a Begin date. ")
			.SetToolTip(DP2, " Select a TO date. ")
		End With

		psubMyMainMenu()
		psubInitialize()
		ModColor.alModColorChangeFontsForTheseForms = New ArrayList
		ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
		ModColor.psubModColorSetFontSizes()
		Try
			Me.WindowState = FormWindowState.Maximized
		Catch ex As Exception

		End Try
		' Cross-app mode shows the schedule at once. The shared flag is then cleared so later
		' validation reads the boxes.
		If bmUSCcrossapp Then
			psubFillListView()
			bmUSCcrossapp = False
		End If
		' In short-file mode the amount cannot be edited, so focus starts on the first editable
		' box for the choice.
		If bShortFile Then
			TboxPrincipal.ReadOnly = True
			Select Case ModDocVALREREL.smUSCchoice
				Case "8"
					TboxIncome.Focus()
				Case Else
					TboxPayment.Focus()
			End Select
		End If
		ListView1.BackColor = Color.White
		bIAmLoaded = True
		Me.Cursor = Cursors.Default
		ModForm.qsubMoveCursor(alMoveCursorArray)
	End Sub

	''' <summary>
	''' Keys are compared by numeric code. A function key runs only while its label is visible, and
	''' Ctrl+C copies like F3.
	''' </summary>
	Private Sub FormJournalPaste_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		smKeyDown = e.KeyCode
		Select Case smKeyDown
			Case "27"    'esc
				psubEscape()
			Case "112"    'f1 or listview column help
				psubF1()
			Case "113" 'f2
				' In a single-line If, the Dim and the call after the colon both run only when the
				' label is visible.
				If LabelF2.Visible Then Dim eArgs As New System.EventArgs : btnf2_Click(sender, eArgs)
			Case "114" 'f3
				If LabelF3.Visible Then Dim eArgs As New System.EventArgs : btnf3_Click(sender, eArgs)
			Case "67" 'c
				If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
					If LabelF3.Visible Then Dim eArgs As New System.EventArgs : btnf3_Click(sender, eArgs)
				End If
			Case "115" 'f4
				If LabelF4.Visible Then Dim eArgs As New System.EventArgs : btnf4_Click(sender, eArgs)
			Case "116" 'f5
				If LabelF5.Visible Then Dim eArgs As New System.EventArgs : btnf5_Click(sender, eArgs)
			Case "117" 'f6
				If LabelF6.Visible Then Dim eArgs As New System.EventArgs : btnf6_Click(sender, eArgs)
			Case "118"  'f7
				If BtnDisplay.Visible Then Dim eArgs As New System.EventArgs : btnf7_Click(sender, eArgs)
			Case "119" 'F8
				If LabelF8.Visible Then Dim eArgs As New System.EventArgs : btnf8_Click(sender, eArgs)
			Case Else
		End Select
	End Sub

	''' <summary>
	''' Rebuilds the context menu from the same item objects the main menu uses. When the source
	''' control is unknown, or RTB1 was clicked, RTB1 is taken as the source. Text boxes also get
	''' the box editing items.
	''' </summary>
	Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
		Dim c As Control = ContextMenu1.SourceControl
		If c Is Nothing Then
			c = RTB1
		ElseIf qfunWasIClicked(RTB1) Then
			c = RTB1
		End If

		ContextMenu1.MenuItems.Clear()
		Dim cm As New System.Windows.Forms.ContextMenu

		Dim bAmInABox As Boolean = ModForm.qfunAmIABox(c)

		With cm.MenuItems
			.Add(Trim(LabelF1.Text).Replace("F1", ""), AddressOf btnf1_Click)
			.Add("-")
			.Add(mMenuF2)
			.Add(mMenuF3)
			.Add(mmenuF6)
			.Add("-")
			.Add(mMenuF5)
			If bAmInABox Then
				Try
					.Add("-")
					QsubBoxMenuAddTo(cm)
				Catch
				End Try
			End If
		End With


		' The freshly built menu and the live ContextMenu1 are both handed to
		' qsubAreMenusIdentical.
		qsubAreMenusIdentical(Me.ContextMenu1, cm)

	End Sub

	''' <summary>
	''' The label handlers act on the left mouse button only and route to the same click methods as
	''' the menu and keys.
	''' </summary>
	Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		Dim eArgs As New System.EventArgs
		btnf4_Click(sender, eArgs)
	End Sub
	Private Sub btnf4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		psubEscape()
	End Sub

	Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		psubEscape()
	End Sub

	Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		psubF1()
	End Sub

	Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		psubPrintPrefs()
	End Sub

	Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		psubF1()
	End Sub

	''' <summary>
	''' Saves column widths for report 1 and resets the shared graph, column name and method lists
	''' so the next screen starts empty.
	''' </summary>
	Private Sub FormJournalPaste_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
		ModListView.modLVsubReopenAndSaveReportWidths(1, ListView1)
		ModListView.bmDoTheGraph = False
		ModListView.alGraph = New ArrayList
		ModListView.alMLVColumnNames = New ArrayList
		ModAllocate.almMethods = New ArrayList
		ListView1.Dispose()
	End Sub

	Private Sub RTB1_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseUp
		If e.Button <> Windows.Forms.MouseButtons.Left Then
			Exit Sub
		End If
		ListView1.SelectedItems.Clear()
		Try
			ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Stretches the top panel to 800 plus the width helper's value and also sizes a same-named
	''' control ending in "PB", matched case-insensitively. The first time RTB1 would exceed 900,
	''' 100 pixels move from it to Panel1; bIwidenedform stops this from repeating. Errors during
	''' resizing are ignored.
	''' </summary>
	Private Sub FormVALREREL08More_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
		Dim iL As Integer = modColor.modColorfunHowWideAmI(Me)
		Try
			PanelScreens.Width = 800 + iL
			Dim tcontrol As Control
			For Each tcontrol In Me.Controls
				If UCase(tcontrol.Name) = UCase(PanelScreens.Name) & "PB" Then
					tcontrol.Width = PanelScreens.Width
					Exit For
				End If
			Next

			If qfunWin7() Then
				LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
				LabelF4.BringToFront()
			End If

			RTB1.Width = 800 - RTB1.Left + iL
			If RTB1.Width > 900 AndAlso Not bIwidenedform Then
				bIwidenedform = True
				With RTB1
					.Width = .Width - 100
					.Left = .Left + 100
				End With
				With Panel1
					.Width = .Width + 100
				End With
			End If
			' Panel and help heights subtract the caption, menu and, for the panel, scroll bar
			' heights from the form height.
			Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
			ListView1.Height = Panel1.Height - ListView1.Top
			RTB1.Height = Me.Height - (RTB1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + 10)


			' The horizontal bar is added for the list and then shifted by Panel1's offset.
			psubListViewAddHorizontalBar(ListView1, LBar2)
			With LBar2
				.Top = .Top + Panel1.Top
				.Left = .Left + Panel1.Left

			End With
		Catch
		End Try
	End Sub
	Private Sub BtnPrincipal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrincipal.Click

	End Sub

	Private Sub BtnRate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRate.Click

	End Sub

	Private Sub BtnPayment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPayment.Click

	End Sub

	Private Sub BtnTerm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTerm.Click

	End Sub

	Private Sub BtnEIR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEIR.Click

	End Sub

	''' <summary>
	''' The schedule is rebuilt only when validation passes. F7 and the F7 menu route here.
	''' </summary>
	Private Sub BtnDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDisplay.Click
		If pfunMoveTextToVariables() Then psubFillListView()
	End Sub

	Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		psubPrintListView()
	End Sub
	Private Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF2.MouseUp
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		Dim eArgs As New System.EventArgs
		btnf2_Click(sender, eArgs)
	End Sub

	Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		psubCopyListView()
	End Sub
	Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		Dim eArgs As New System.EventArgs
		btnf3_Click(sender, eArgs)
	End Sub

	Private Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		Dim eArgs As New System.EventArgs
		btnf5_Click(sender, eArgs)
	End Sub

	Private Sub btnf5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		psubSaveInputData()
	End Sub

	Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		If LabelF6.Visible = False Then Exit Sub
		psubf6()
	End Sub

	''' <summary>
	''' Passes a fresh EventArgs to the display handler, so F7 behaves exactly like the button.
	''' </summary>
	Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim eArgs As New System.EventArgs
		BtnDisplay_Click(sender, eArgs)
	End Sub

	''' <summary>
	''' After loading, any input edit marks unsaved changes and hides the graph label, because the
	''' graph no longer matches the inputs. Hiding the label also disables the graph menu through
	''' LabelF6_VisibleChanged.
	''' </summary>
	Private Sub TboxPrincipal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TboxPrincipal.TextChanged, TboxPayment.TextChanged, TboxIncome.TextChanged, TboxExpense.TextChanged
		If bIAmLoaded Then
			LabelF5.Visible = True
			mMenuF5.Enabled = True
			LabelF6.Visible = False
		End If
	End Sub

	Private Sub RB1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RB1.CheckedChanged, RB2.CheckedChanged, RB3.CheckedChanged
		If bIAmLoaded Then
			LabelF5.Visible = True
			mMenuF5.Enabled = True
			LabelF6.Visible = False
		End If
	End Sub

	Private Sub LabelF6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF6.MouseUp
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		psubf6()
	End Sub
	Private Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		Dim eArgs As New System.EventArgs
		btnf8_Click(sender, eArgs)
	End Sub

	''' <summary>
	''' Exports the list to Excel with one format letter per column.
	''' </summary>
	Private Sub btnf8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		If LabelF8.Visible = False Then Exit Sub
		Dim sChangeColumnsToFormat As String = "A,M,M,M"
		smPopulateExcelWithColorColumnFormats = ""
		Dim sDirectory As String = ModListView.modLVfunPopulateExcel(Me, samCompanies(0, 15), Me.ListView1, True, 0, 0, sChangeColumnsToFormat, Me.lblDark)

		If sDirectory = "" Then Exit Sub
	End Sub

	''' <summary>
	''' With unsaved changes, Yes saves, No closes without saving, and Cancel keeps the form open.
	''' After a large copy, closing can also be cancelled by the Clipboard prompt.
	''' </summary>
	Private Sub FormVALREREL08More_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		If LabelF5.Visible Then
			Dim sResponse As String
			sResponse = qfunMsgBox("Save data and parameters for next time?", "Changes detected", "YNC", "Y", "")
			Me.Refresh()
			Select Case sResponse
				Case "Y"
					psubSaveInputData()
				Case "C"
					e.Cancel = True
			End Select
		End If
		If Not e.Cancel Then
			If bLVwasCopied Then
				If Not qfunShouldClipboardbeCleared(False) Then
					e.Cancel = True
					Me.Refresh()
				End If
			End If
		End If
	End Sub

	Private Sub InputRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		psubRefreshInput()
	End Sub
	Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim f As Form = New FormMarketingRTB
		f.ShowDialog(Me)
		f.Dispose()
	End Sub

	Private Sub DP1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP1.CloseUp

	End Sub

	Private Sub DP2_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP2.CloseUp

	End Sub

	''' <summary>
	''' Writing the short date into the box raises its TextChanged handler, so a picker change
	''' counts as an edit.
	''' </summary>
	Private Sub DP1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP1.ValueChanged
		TboxIncome.Text = DP1.Value.ToShortDateString()
	End Sub

	Private Sub DP2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP2.ValueChanged
		TboxExpense.Text = DP2.Value.ToShortDateString()
	End Sub

	''' <summary>
	''' Keeps the graph menu item in step with the F6 label.
	''' </summary>
	Private Sub LabelF6_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF6.VisibleChanged
		mmenuF6.Enabled = LabelF6.Visible
	End Sub

	''' <summary>
	''' Toggling totals takes effect on the next fill and marks the settings unsaved once loading is
	''' done.
	''' </summary>
	Private Sub CB1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB1.CheckedChanged
		If CB1.Checked Then
			bShowQuarterlyTotals = True
		Else
			bShowQuarterlyTotals = False
		End If
		If bIAmLoaded Then
			LabelF5.Visible = True
			mMenuF5.Enabled = True
		End If
	End Sub

	''' <summary>
	''' On leaving the combo, a changed or non-numeric value is checked and, if valid, applied. An
	''' invalid value is reset by psubFiscalMonthChanged.
	''' </summary>
	Private Sub CBFiscalMonth_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFiscalMonth.Leave
		If Not bIAmLoaded Then Exit Sub
		Try
			If CInt(CBFiscalMonth.Text) <> iEndingFiscalMonth Then
				psubFiscalMonthChanged()
				LabelF5.Visible = True
				mMenuF5.Enabled = True
			End If
		Catch
			psubFiscalMonthChanged()
			LabelF5.Visible = True
			mMenuF5.Enabled = True
		End Try
	End Sub

	Private Sub CBFiscalMonth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFiscalMonth.TextChanged
		If Not bIAmLoaded Then Exit Sub
		psubFiscalMonthChanged()
		LabelF5.Visible = True
		mMenuF5.Enabled = True
	End Sub

	''' <summary>
	''' Applies a fiscal month of 1 to 12. Non-numeric text counts as 0. An out-of-range value
	''' restores the previous month, with bIAmLoaded briefly False so the TextChanged raised by the
	''' reset does not apply it again. Example: "13" returns to "12" when 12 was the last valid
	''' month.
	''' </summary>
	Private Sub psubFiscalMonthChanged()
		Dim iMonth As Integer
		Try
			iMonth = CInt(CBFiscalMonth.Text)
		Catch
			iMonth = 0
		End Try
		If iMonth < 1 Or iMonth > 12 Then
			bIAmLoaded = False
			CBFiscalMonth.Text = CStr(iEndingFiscalMonth)
			bIAmLoaded = True
			Exit Sub
		End If
		iEndingFiscalMonth = iMonth
		If bIAmLoaded Then
			LabelF5.Visible = True
			mMenuF5.Enabled = True
		End If
	End Sub

	''' <summary>
	''' The Excel export label shows and hides together with the copy label.
	''' </summary>
	Private Sub LabelF3_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF3.VisibleChanged
		LabelF8.Visible = LabelF3.Visible
	End Sub
End Class
