' Builds this form's File/Edit/View/Help menu and keeps the input text boxes and option buttons in
' step with the shared samRecord string array. It also writes the column captions and header rows
' of a ListView schedule. psubInitialize sets up the rich text box, the ListView headers and key
' handlers, then calls psubRefreshInput. psubRefreshInput fills samRecord from a presets file or
' from defaults, reads the totals settings, and calls psubSetBoxes to copy samRecord into the
' controls. psubSetSamRecord copies the other way. Enter and the arrow keys move focus through the
' alBoxes list, and iCurrentBox tracks the box that has focus.
Option Strict On
Option Explicit On

Partial Public Class FormVALREREL81
	Inherits MasterForm

	''' <summary>
	''' Builds the menu in a separate MainMenu, then clears MainMenu1 and merges the new one into
	''' it, so MainMenu1 ends up holding only these items.
	''' </summary>
	Private Sub psubMyMainMenu()


		Dim mmain As New MainMenu
		Dim mwork As Menu.MenuItemCollection


		mwork = mmain.MenuItems
		' The File caption is copied from the first top-level item of ModForm's menu, so both
		' menus show the same text.
		mwork.Add(ModForm.MainMenu1.MenuItems(0).Text) ' (File)

		' Count - 1 addresses the top-level item that was just added, so each With block fills the
		' newest menu.
		With mmain.MenuItems(mmain.MenuItems.Count - 1).MenuItems

			.Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
			.Add("-")
			' These items are kept in fields so other code can enable them later; psubRefreshInput
			' enables mMenuRefresh only after the presets file loads.
			mMenuF2 = New MenuItem("&Print schedule", AddressOf btnf2_Click)
			mMenuF2.Enabled = False
			.Add(mMenuF2)
			mMenuF3 = New MenuItem("&Copy schedule", AddressOf btnf3_Click)
			mMenuF3.Enabled = False
			.Add(mMenuF3)
			mmenuF6 = New MenuItem("&Graph schedule", AddressOf btnf6_Click)
			mmenuF6.Enabled = False
			.Add(mmenuF6)
			.Add("-")
			mMenuF5 = New MenuItem("&Save Input data", AddressOf btnf5_Click)
			mMenuF5.Enabled = False
			.Add(mMenuF5)
			.Add("-")
			mMenuRefresh = New MenuItem("Refresh &Input data", AddressOf InputRefresh_Click)
			mMenuRefresh.Enabled = False
			.Add(mMenuRefresh)
			.Add("-")

			.Add("E&xit", AddressOf btnEscape_Click)

			If bmMarketing Then
				.Add("-")
				.Add("Marketing ....")
				.Add("&Marketing Screen", AddressOf psubShowMarketing_click)

			End If

		End With


		mwork.Add(WBarEdit)
		mwork.Add("&View")
		With mmain.MenuItems(mmain.MenuItems.Count - 1).MenuItems
			.Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)

			Dim mItemFontSize As New MenuItem("Font: &Size only")
			pfunModColorGetViewMenuFonts(mItemFontSize)
			' Removes the first entry of the submenu that pfunModColorGetViewMenuFonts built,
			' before the submenu is added.
			mItemFontSize.MenuItems.RemoveAt(0)
			.Add(mItemFontSize)
		End With
		mwork.Add("&Help")

		With mmain.MenuItems(mmain.MenuItems.Count - 1).MenuItems
			.Add(WBarHelpFiles)
			.Add("-")
			.Add("&Enlarge Help display", AddressOf btnf1_Click)
			.Add("-")
			.Add(WBarAbout)
			MainMenu1.MenuItems.Clear()

		End With

		MainMenu1.MergeMenu(mmain)

	End Sub

	Private Sub psubPrintPrefs()
		Cursor = Cursors.WaitCursor

		' The dialog opens only when the lock leaves imError at 0; otherwise the code goes
		' straight to restoring the cursor.
		qsubLock("P")
		If imError = 0 Then

			Dim frmChild As Form = New FormPrintPrefs
			Try


				frmChild.ShowDialog(Me)

			Catch ex As System.Exception
				Dim sMsg As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
				Dim sTitle As String = "An error occurred trying to open (or while operating within) module: " & frmChild.Name & smFeed

				qsubInternalError(sTitle, sMsg)

			Finally
				' Runs whether or not the dialog threw. Errors from Refresh or the unlock are
				' swallowed so the cursor is still restored below.
				frmChild.Dispose()
				Try
					Refresh()
					qsubUnLock("P")
				Catch
				End Try
			End Try

		End If

		ModForm.qsubMoveCursor(alMoveCursorArray)
		Cursor = Cursors.Default
	End Sub

	Private Sub psubInitialize()

		' Choice "5" changes nothing, and choice "4" hides RB6, which psubSetBoxes uses for a
		' 365-day year.
		If (smUSCchoice = "5") Then
		ElseIf smUSCchoice = "4" Then

			RB6.Visible = False

		End If

		psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)
		psubSetLV1ColumnNames()

		psubSetDesiredBlank()
		TBoxDesired.Text = ""
		TBoxDesired.Visible = False

		'Attach a KeyPress handler to all TextBoxes on the form.
		Dim imControl As Integer
		' Only the form's direct child controls are scanned, and the exact type test skips TextBox
		' subclasses.
		For imControl = 0 To Controls.Count - 1
			Dim oControl As Object = Controls.Item(imControl)
			If oControl.GetType Is GetType(TextBox) Then

				Try
					AddHandler CType(oControl, TextBox).KeyPress, AddressOf qsubWin7TextBoxKeyPress
				Catch
				End Try
			End If
		Next

		'==================
		'Set up handlers for  TextBoxes that will use the up/down arrow keys or enter key.
		'Note that the first box is not to be used and is only a placeholder so indexes work correoctly.
		alBoxes = New ArrayList
		' The placeholder at index 0 means the six real boxes sit at indexes 1 to 6, which the
		' navigation code counts on.
		Dim iBox As New TextBox
		With alBoxes
			.Add(iBox)
			.Add(TboxPrincipal)
			.Add(TboxRate)
			.Add(TboxPayment)
			.Add(TboxTerm)
			.Add(TboxIncome)
			.Add(TBoxCallDate)

		End With
		' Starts at 1 so the placeholder gets no handlers.
		For imControl = 1 To alBoxes.Count - 1
			With CType(alBoxes(imControl), TextBox)
				AddHandler .Enter, AddressOf TB1_Enter
				AddHandler .Enter, AddressOf TB1_Leave
				AddHandler .KeyDown, AddressOf MyBoxes_KeyDown

			End With
		Next

		psubRefreshInput()

	End Sub

	Private Sub TB1_Enter(ByVal sender As Object, ByVal e As EventArgs)

		Try

			Dim imIndex As Integer
			' If the sender is not in alBoxes, IndexOf returns -1 and the cast below throws, so
			' focus goes to RTB1 instead.
			imIndex = alBoxes.IndexOf(sender)
			iCurrentBox = CType(alBoxes(imIndex), TextBox)
			imCurrent = imIndex
			' Selects the whole text so that typing replaces the old value.
			iCurrentBox.SelectionStart = 0
			iCurrentBox.SelectionLength = Len(iCurrentBox.Text)

		Catch
			RTB1.Focus()

		End Try

	End Sub
	Private Sub TB1_Leave(ByVal sender As Object, ByVal e As EventArgs)
	End Sub
	Private Sub MyBoxes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

		' CStr of a Keys value gives its number, so Enter is "13", Down is "40" and Up is "38".
		smKeyDown = CStr(e.KeyCode)

		Select Case smKeyDown
			Case "13", "40" '   'Enter key and downward arrow
				psubGetNextBox()
				Exit Sub
			Case "38" '     'Up arrow
				psubGetPriorBox()
				Exit Sub
		End Select

	End Sub

	Private Sub psubGetNextBox()

		Dim imindex As Integer
		imindex = alBoxes.IndexOf(iCurrentBox)

		Try
			' With seven entries, index 3 moves to 4 and the last index, 6, wraps to 1. A box not
			' in the list gives -1, which becomes 0 and is then clamped to 1.
			Select Case imindex
				Case Is < alBoxes.Count - 1
					imindex = imindex + 1
					If imindex < 1 Then
						imindex = 1
					End If
				Case Else
					imindex = 1 '   is last box
			End Select

		Catch
			RTB1.Focus()

		End Try

		Try
			'Focusing on the desired textbox causes the underlying Textbox code to
			'get control
			iCurrentBox = CType(alBoxes(imindex), TextBox)
			iCurrentBox.Focus()
		Catch
			RTB1.Focus()
		End Try

	End Sub
	Private Sub psubGetPriorBox()

		Dim imindex As Integer
		imindex = alBoxes.IndexOf(iCurrentBox)

		Try
			' Index 4 moves to 3, but index 1 stays at 1, so there is no wrap. A box not in the
			' list keeps -1, the lookup below throws, and focus falls back to RTB1.
			Select Case imindex
				Case Is > 1
					imindex = imindex - 1
				Case Else
					'    'is first box
			End Select

		Catch
			RTB1.Focus()

		End Try

		Try
			'Focusing on the desired textbox causes the underlying Textbox code to
			'get control
			iCurrentBox = CType(alBoxes(imindex), TextBox)
			iCurrentBox.Focus()

		Catch
			RTB1.Focus()


		End Try

	End Sub


	Private Sub psubRefreshInput()

		' Stays disabled unless the presets file is read and unpacked without an exception.
		mMenuRefresh.Enabled = False	'disable the Refresh menu


		Dim sInputFileFullName As String

		Dim dPrin As Double

		' Presets and defaults are applied only outside cross-app mode. In cross-app mode
		' samRecord is used as it already is.
		If (bmUSCcrossapp = False) Then
			dPrin = 49200
			Dim sPrin As String = "49,200.00"
			' The literal "49,200.00" is kept for our culture; other cultures get the current
			' culture's formatting of 49200.
			If modCultureIsOurCulture = False Then
				sPrin = dPrin.ToString
				TboxPrincipal.Text = sPrin
			End If

			sInputFileFullName = smVALRERELPresets

			If System.IO.File.Exists(sInputFileFullName) Then

				Try

					' Only the first item read from the file is passed to modUnpack. A read or
					' unpack failure is swallowed and leaves the Refresh menu disabled.
					modUnpack(CStr(modDataFunReadAnyFile(sInputFileFullName, "Input Data")(0)))
					mMenuRefresh.Enabled = True
					' A zero convertible rate is stored as empty, so the box shows blank.
					If samRecord(38) = "0.00000" Then samRecord(38) = ""

				Catch

				End Try

				If bShortFile Then samRecord(2) = sPrin

				' Fields 48 to 52 are reset after loading: 49 copies the rate in field 1, and 51
				' and 52 copy field 22.
				samRecord(48) = ""
				samRecord(49) = samRecord(1)
				samRecord(50) = ""    '   later process will determine the real index
				samRecord(51) = samRecord(22)    '   later process will determine the real call date
				samRecord(52) = samRecord(22)    '   redeem date

			Else
				If bShortFile Then TboxPrincipal.Text = sPrin
				Select Case smUSCchoice
					Case "171"
						TboxPayment.Text = "500.00"
					Case "271"
						TboxPayment.Text = "500.00"
				End Select

				TboxEIRC.Text = ""
				TBoxOverride.Text = ""
				RB2.Checked = True
				TboxTerm.Text = ShowAnyDate(smDate)

				' Replaces the fourth and fifth characters of smDate with "15" before converting
				' it to a date.
				Dim sDate As String = smDate.Substring(0, 3) & "15" & smDate.Substring(5)
				TboxIncome.Text = ChangeDateToString(modAddTime(modGetDate(sDate, True), 60, 1), False)

				' Stores these defaults in samRecord so that psubSetBoxes, called below, writes
				' them back into the boxes.
				psubSetSamRecord()

			End If

		End If    'bmUSCcrossapp = False then


		' These defaults stand unless the quarter file's first item is "F", which turns off both
		' totals, or "A", which sets these same annual-only values.
		CB1.Checked = False
		CB2.Checked = True
		bShowQuarterlyTotals = False
		bShowAnnualTotals = True

		Dim alInput As New ArrayList


		iEndingFiscalMonth = 12

		Try
			alInput = modDataFunReadAnyFile(sQuarterFile, "Input Data")
			If alInput.Count > 0 Then
				If CStr(alInput(0)) = "F" Then
					CB1.Checked = False
					bShowQuarterlyTotals = False
					CB2.Checked = False
					bShowAnnualTotals = False
				ElseIf CStr(alInput(0)) = "A" Then
					CB1.Checked = False
					bShowQuarterlyTotals = False
					CB2.Checked = True
					bShowAnnualTotals = True
				End If

			End If

			' A second item sets the ending fiscal month; a value that will not convert falls back
			' to 12.
			If alInput.Count > 1 Then
				Try
					iEndingFiscalMonth = CInt(alInput(1))

				Catch
					iEndingFiscalMonth = 12

				End Try
			End If

		Catch

		End Try

		CBFiscalMonth.Text = CStr(iEndingFiscalMonth)

		psubSetBoxes()
		mMenuF5.Enabled = False
		LabelF5.Visible = False

		psubsetRB1text()
		psubsetRB3text()
	End Sub
	Private Sub psubSetBoxes()
		TboxPrincipal.Text = samRecord(2)
		TboxRate.Text = samRecord(1)

		' In cross-app mode dates go through ShowAnyDate, and the rate and payment come from
		' fields 40 and 27. Otherwise the raw field strings are shown.
		If bmUSCcrossapp Then

			TboxRate.Text = samRecord(40)
			TboxTerm.Text = ShowAnyDate(samRecord(3))
			TboxIncome.Text = ShowAnyDate(samRecord(22))
			TBoxOverride.Text = "" '15 correct
			TboxPayment.Text = Trim(samRecord(27))

			Try
				TBoxCallDate.Text = ShowAnyDate(samRecord(31))
			Catch
				TBoxCallDate.Text = ""
			End Try

			Try
				If Trim(samRecord(37)) <> "" Then
					TBoxConvertibleDate.Text = ShowAnyDate(samRecord(37))
				Else
					TBoxConvertibleDate.Text = ""
				End If
			Catch
				TBoxConvertibleDate.Text = ""
			End Try


			If Trim(samRecord(37)) = "" Then
				TBoxConvertibleRate.Text = ""
			Else
				TBoxConvertibleRate.Text = samRecord(38)
			End If

			Try
				If Trim(samRecord(43)) <> "" Then
					TboxNewCallDate.Text = ShowAnyDate(samRecord(43))
				Else
					TboxNewCallDate.Text = ""
				End If
			Catch
				TboxNewCallDate.Text = ""
			End Try

			Try
				TboxNewCallPrice.Text = Trim(samRecord(44))
				' A call price of "100.00" or "0.00" is shown as blank.
				If (samRecord(44) = "100.00") Or (samRecord(44) = "0.00") Then
					TboxNewCallPrice.Text = ""
				End If

			Catch
				TboxNewCallPrice.Text = ""

			End Try

		Else

			TboxTerm.Text = samRecord(3)
			TboxIncome.Text = samRecord(22)
			TBoxOverride.Text = Trim(samRecord(15)) '15 correct
			TboxPayment.Text = samRecord(17)
			TBoxCallDate.Text = samRecord(31)
			TBoxConvertibleDate.Text = samRecord(37)
			TBoxConvertibleRate.Text = samRecord(38)

			TboxNewCallDate.Text = ""
			TboxNewCallPrice.Text = ""
			Try
				TboxNewCallDate.Text = samRecord(43)
				TboxNewCallPrice.Text = samRecord(44)
				If samRecord(44) = "0.00" Then
					TboxNewCallPrice.Text = ""

				End If

			Catch

			End Try

		End If


		TboxExpense.Text = ""

		TboxEIRC.Text = samRecord(16)

		' Maps the day-count field to an option button; any other value selects RB1, the 360
		' button.
		Select Case samRecord(21)
			Case "360"
				RB1.Checked = True
			Case "365"
				RB6.Checked = True
			Case "366"
				RB7.Checked = True
			Case "361"
				RB361.Checked = True
			Case Else
				RB1.Checked = True
		End Select

		' "26" leaves the buttons as they are; "12" and any unlisted value select RB2.
		Select Case samRecord(20)
			Case "26"
			Case "4"
				RB3.Checked = True
			Case "2"
				RB4.Checked = True
			Case "1"
				RB5.Checked = True
			Case Else
				RB2.Checked = True
		End Select

		Try
			' Falls back to today when the box text is not a valid date.
			DP1.Value = CDate(TboxTerm.Text)

		Catch
			DP1.Value = Date.Today

		End Try

		Try
			DP2.Value = CDate(TboxIncome.Text)

		Catch
			DP2.Value = Date.Today

		End Try

		psubsetRB1text()
		psubsetRB3text()
	End Sub
	Private Sub psubSetSamRecord()

		samRecord(14) = "1" 'Effective at payment time

		samRecord(2) = Trim(TboxPrincipal.Text)
		samRecord(1) = Trim(TboxRate.Text)
		samRecord(17) = Trim(TboxPayment.Text)
		samRecord(3) = Trim(TboxTerm.Text)
		samRecord(22) = Trim(TboxIncome.Text)
		' Field 5 is always reset to "0.00" here. psubSetLV1ColumnNames compares it with field 4
		' to pick its captions.
		samRecord(5) = "0.00"
		samRecord(16) = Trim(TboxEIRC.Text)
		samRecord(15) = Trim(TBoxOverride.Text)
		samRecord(31) = Trim(TBoxCallDate.Text)
		samRecord(37) = Trim(TBoxConvertibleDate.Text)
		samRecord(38) = Trim(TBoxConvertibleRate.Text)
		samRecord(43) = Trim(TboxNewCallDate.Text)
		samRecord(44) = Trim(TboxNewCallPrice.Text)

		' RB1 gives 360, RB6 gives 365 and anything else gives 366. A checked RB361 then overrides
		' this with 361.
		If RB1.Checked Then
			samRecord(21) = "360"
		ElseIf RB6.Checked Then
			samRecord(21) = "365"
		Else
			samRecord(21) = "366"
		End If

		If RB361.Checked Then samRecord(21) = "361"
		'Periods
		If RB2.Checked = False Then RB2.Checked = True

		' RB2 is forced on first, so field 20 is always set to "12". A later line replaces it only
		' while its own button is still checked.
		If RB2.Checked Then samRecord(20) = "12"
		If RB3.Checked Then samRecord(20) = "4"
		If RB4.Checked Then samRecord(20) = "2"
		If RB5.Checked Then samRecord(20) = "1"

		' The periods and day count become doubles here, for example "12" gives 12.0 payments per
		' year.
		dpaymentsperyear = CDbl(samRecord(20))
		ddaysinyear = CDbl(samRecord(21))

	End Sub
	Private Sub psubSetLV1ColumnNames()
		samRecord(14) = "1" 'Effective at payment time
		bFASBZERORATEOKAY = False


		ModInvokeListViewItemsClear(ListView1)

		With ListView1
			.Columns(0).Text = "Activity"
			.Columns(1).Text = "B=C+or-D"

			Try
				' Column 1 shows "B=C-D" when field 5 exceeds field 4 and "B=C+D" otherwise. A
				' non-numeric field keeps the generic caption.
				If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
					.Columns(1).Text = "B=C-D"

				Else
					.Columns(1).Text = "B=C+D"

				End If
			Catch
				.Columns(1).Text = "B=C+or-D"

			End Try

			' The actual rate and EIR appear in the captions only once a schedule is loaded or
			' comes from a file.
			If bIAmLoaded = False And bIamAfile = False Then
				.Columns(2).Text = "C=H*Rate"
			Else
				.Columns(2).Text = "C=H*" & Trim(TboxRate.Text)
			End If

			If dincome > dexpense Then
				.Columns(3).Text = "D=E-C"

			Else
				.Columns(3).Text = "D=C-E"

			End If


			If bIAmLoaded = False And bIamAfile = False Then
				.Columns(4).Text = "E=PriorG*EIR"
			Else
				.Columns(4).Text = "E=PriorG*" & Format(dEIR, "#0.00000")
			End If


			If bIAmLoaded = False And bIamAfile = False Then
				.Columns(5).Text = "F=PriorF-D"
			Else
				.Columns(5).Text = "F=PriorF-D"
			End If


			If dexpense > dincome Then
				.Columns(6).Text = "G=H+F"

			Else
				.Columns(6).Text = "G=H-F"

			End If


			.Columns(7).Text = "H"
		End With


		Dim lvItem As New ListViewItem("Activity") 'Create a new item for the listview
		With lvItem
			.SubItems.Add("Days---------------")
			.SubItems.Add("C")
			.SubItems.Add("D")
			.SubItems.Add("E")
			.SubItems.Add("F")
			.SubItems.Add("G")
			.SubItems.Add("H")
		End With

		' The extra title row is added only when bIWasCalledByReports is set. It shows the ID in
		' field 30 and, when present, the index in field 48.
		If bIWasCalledByReports Then 'only if program is run from a parameter file
			Dim sTitle As String
			sTitle = "ID " & samRecord(30)
			If Trim(samRecord(48)) <> "" Then
				sTitle = sTitle & "  Index: " & samRecord(48) & "   " & "Excel column E Base Rate: " & samRecord(49) '09/08/09
			End If

			lvItem = New ListViewItem(sTitle)

			With lvItem
				.SubItems.Add(" ")

				If bmCostBasisAccounting Then
					.SubItems.Add("Earned(calculated)") 'Convertible bullet
				Else
					.SubItems.Add(" ") 'Traditional bullet
				End If

				.SubItems.Add(" ")
				.SubItems.Add(" ")
				.SubItems.Add(" ")
				.SubItems.Add(" ")
				.SubItems.Add(" ")
			End With

			ModInvokeListViewAddItem(ListView1, lvItem) 'Add the item to the listview
		End If

		Dim sColFor5 As String = "Income/Discount"
		Dim sColFor4 As String = sColFor5
		Dim sColFor3 As String = "Amortization"
		Dim sColFor6 As String = "Balance"

		If smUSCchoice = "271" Then
			sColFor5 = "Premium"
			sColFor3 = "Amortization"
		End If
		If smUSCchoice = "171" Then
			sColFor3 = "Amortization"
		End If

		' When field 5 exceeds field 4, the headers become Expense/Premium. Non-numeric fields
		' fall back to Income/Discount.
		If bIAmLoaded Or bmUSCcrossapp Then
			Try
				If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
					sColFor5 = "Expense/Premium"
					sColFor4 = sColFor5
					sColFor3 = "Amortization"

					Try
						Dim dNewCallPrice As Double = CDbl(samRecord(44)) 'just testing to see if it is double
					Catch
					End Try
				Else
					sColFor5 = "Income/Discount"
					sColFor4 = sColFor5
					Try
						Dim dNewCallPrice As Double = CDbl(samRecord(44)) 'just testing to see if it is double
					Catch
					End Try
				End If


			Catch
				sColFor5 = "Income/Discount"
				sColFor4 = sColFor5
				sColFor3 = "Amortization"

			End Try
		End If


		' These conversions are not inside a Try, so fields 4, 5 and 44 must be numeric here. When
		' 5 equals 4 and the price is not 100, the call-recognition labels apply. For example, a
		' price of 102 gives "H=Par+G" and 98 gives "H=Par-G".
		If CDbl(samRecord(5)) = CDbl(samRecord(4)) Then
			If CDbl(samRecord(44)) <> 100 Then
				If bIAmLoaded Or bmUSCcrossapp Then
					sColFor5 = "Call"
					sColFor4 = sColFor5
					sColFor3 = "Recognition"
					sColFor6 = "Recognized"
					ListView1.Columns(6).Text = "G=PriorG+D"
					If CDbl(samRecord(44)) > 100 Then
						ListView1.Columns(7).Text = "H=Par+G"
					Else
						ListView1.Columns(7).Text = "H=Par-G"
					End If
				End If
			End If
		End If

		lvItem = New ListViewItem("Accrual days,")
		' A false flag gives "Calculation days", "Proceeds" and "Book Value"; a true flag gives
		' "Accrual days", "Book" and "Value".
		If bmVALREREL80isVALREREL82 = False Then
			lvItem.Text = "Calculation days,"
		End If
		With lvItem
			.SubItems.Add("Interest")
			.SubItems.Add("Interest at")
			.SubItems.Add(sColFor5)
			.SubItems.Add("Interest at")
			.SubItems.Add(sColFor4)
			If bmVALREREL80isVALREREL82 = False Then
				.SubItems.Add("Proceeds")
			Else
				.SubItems.Add("Book")

			End If
			.SubItems.Add("Face")
		End With
		ModInvokeListViewAddItem(ListView1, lvItem)

		lvItem = New ListViewItem("Month'Year")
		With lvItem

			Try
				If CDbl(samRecord(5)) > CDbl(samRecord(4)) Then
					.SubItems.Add("minus Column D")

				Else
					.SubItems.Add("plus Column D")

				End If
			Catch
				.SubItems.Add("")

			End Try

			.SubItems.Add("Rate")
			.SubItems.Add(sColFor3)
			.SubItems.Add("Effective Rate")
			.SubItems.Add(sColFor6)


			If bmVALREREL80isVALREREL82 = False Then
				.SubItems.Add("Book Value")
			Else
				.SubItems.Add("Value")

			End If
			.SubItems.Add("Value")    'Cumulative Market Value

		End With

		ModInvokeListViewAddItem(ListView1, lvItem)    'Add the item to the listview

		' Report widths are measured only before a schedule is loaded.
		If bIAmLoaded = False Then
			imRVWidthReportNumber = 1
			modLVsubgetReportWidths(ListView1)
		End If


	End Sub

End Class
