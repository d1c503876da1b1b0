' Builds this screen's own main menu, fills its date and font dropdowns, sizes its two rich text
' panels and sets its list view headers, then restores radio button choices from a presets file
' when one exists. psubInitialize drives the setup: it fills CBFontSize and CBQuickCalcs, aligns
' RTB2 with RTB1, loads both panels, calls psubRefreshInput, resizes samRecord and calls
' psubSetLV1ColumnNames. Menu items that start disabled are kept in fields so other code can
' enable them later. The shared state is the samRecord array and the module-level flags
' bmVALREREL53IsActive and bmCostBasisAccounting, which decide which menus, columns and controls
' appear.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Public Class FormVALREREL78
	Inherits RENLAVO.MasterForm

	'TC-04/23/2001 / Copied from FormVALREREL54. 
	'TC 10/18/2002 - Revised.
	Private mMenuF5 As System.Windows.Forms.MenuItem
	''' <summary>
	''' Passed to ModForm.qsubMoveCursor once the print preferences dialog has closed.
	''' </summary>
	Dim alMoveCursorArray As ArrayList
	''' <summary>
	''' While False, psubSetLV1ColumnNames resets the report width number to 1 and reads the list
	''' view report widths again.
	''' </summary>
	Dim bIAmLoaded As Boolean
	Private mMenuNETReport As MenuItem
	Private mMenuNETReport2 As MenuItem
	Private mMenuFP As MenuItem
	Private mMenuF2 As MenuItem
	Private mMenuF3 As System.Windows.Forms.MenuItem
	Private mMenuRefresh As New MenuItem("Assigned")
	Private sThisYearQC As String
	Private sLastYearQC As String
	Private sPrincipal As String
	Private sPurchase As String
	Private sMature As String
	Private sPD As String

	''' <summary>
	''' These start as placeholder items, so they are not Nothing even when the Reports branch that
	''' replaces them does not run; mmenuF11 is replaced only for some choices.
	''' </summary>
	Private mmenuF8 As New MenuItem("Assigned")
	Private mmenuF11 As New MenuItem("Assigned")

#Region "Windows Form Designer generated code "
	Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
	Friend WithEvents ListView1 As System.Windows.Forms.ListView
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents RB1 As System.Windows.Forms.RadioButton
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents RB6 As System.Windows.Forms.RadioButton
	Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
	Friend WithEvents RTB2 As System.Windows.Forms.RichTextBox
#End Region

	''' <summary>
	''' Builds a complete menu in a local MainMenu and then swaps it into the form's MainMenu1.
	''' </summary>
	Private Sub psubMyMainMenu()
		'19990612
		' This subroutine builds a main menu for the screen it is executed from
		'Create an instance of class MainMenu.

		Dim mMainMenu1 As New MainMenu

		Dim mMenuMenuItemCollection As System.Windows.Forms.Menu.MenuItemCollection
		Dim mMenuChoice As String

		mMenuMenuItemCollection = mMainMenu1.MenuItems
		' Each With below uses MenuItems.Count - 1, which is the top-level item added most
		' recently, so the order of these top-level Add calls decides which submenu each block
		' fills.
		mMenuMenuItemCollection.Add(ModForm.MainMenu1.MenuItems.Item(0).Text)

		' Both NET report items use the btnf8_Click handler. mMenuNETReport2 goes into the first
		' menu and mMenuNETReport goes under Reports, and each is added only when
		' bmVALREREL53IsActive is set.
		mMenuNETReport = New MenuItem("Report - Accrual Basis &NET: Interest +/- Discount, Premium", New System.EventHandler(AddressOf btnf8_Click))
		mMenuNETReport.Enabled = False 'TC20240201 always false during JV conversion.

		mMenuNETReport2 = New MenuItem("Report - Accrual Basis &NET: Interest +/- Discount, Premium", New System.EventHandler(AddressOf btnf8_Click))
		mMenuNETReport2.Enabled = False 'TC20240201 always false during JV conversion.


		With mMainMenu1.MenuItems(mMainMenu1.MenuItems.Count - 1).MenuItems
			.Add("Open &Excel", New System.EventHandler(AddressOf btnf7_Click))
			.Add("-")
			.Add("P&rint Preferences", New System.EventHandler(AddressOf btnPrintPrefs_Click))
			.Add("-")
			mMenuFP = New MenuItem("Report - &Print, sort options for this screen", New System.EventHandler(AddressOf btnf2_Click))
			mMenuFP.Enabled = False
			.Add(mMenuFP)
			' AND 20220126 THEN JV CONVERSION
			If bmVALREREL53IsActive Then .Add(mMenuNETReport2)
			'
			.Add("-")
			mMenuF3 = New MenuItem("&Copy schedule", New System.EventHandler(AddressOf btnf3_Click))
			mMenuF3.Enabled = False
			.Add(mMenuF3)

			' 7 BOND CALCULATOR
			.Add("-")
			mMenuF5 = New MenuItem("Calculator - Enter a &bond to calculate", New System.EventHandler(AddressOf CalculateOneBond_Click))
			mMenuF5.Enabled = True
			.Add(mMenuF5)
			.Add("-")
			.Add("E&xit", New System.EventHandler(AddressOf btnEscape_Click))

			'9217
			If ModCustomer.bmMarketing Then
				.Add("-")
				.Add("Marketing ....")
				.Add("&Marketing Screen", New System.EventHandler(AddressOf psubShowMarketing_click))
			End If

		End With
		' WBarEdit becomes a top-level menu of its own between the first menu and PasteExcel.
		mMenuMenuItemCollection.Add(WBarEdit)

		mMenuMenuItemCollection.Add("&PasteExcel")
		mMainMenu1.MenuItems(mMainMenu1.MenuItems.Count - 1).MenuItems.Add("&Paste worksheet records", New System.EventHandler(AddressOf btnf6_Click))

		'TC20170206 VALREREL reports
		If bmVALREREL53IsActive = False Then 'TC20220126

			mMenuMenuItemCollection.Add("&Reports")

			With mMainMenu1.MenuItems(mMainMenu1.MenuItems.Count - 1).MenuItems
				mmenuF8 = New MenuItem("Report - &Accounting Reports List", New System.EventHandler(AddressOf btnf8_Click))
				mmenuF8.Enabled = False
				.Add(mmenuF8)
				mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", New System.EventHandler(AddressOf btnf2_Click))
				mMenuF2.Enabled = False
				.Add(mMenuF2)

				mMenuChoice = ModDocVALREREL.smUSCchoice
				' The Graph item is added only for the choices "13", "40", "44" and "49"; for any
				' other choice mmenuF11 keeps its placeholder item.
				Select Case mMenuChoice
					Case "13", "40", "44", "49" '13=50, 40=103, 44=78, 49=148 
						.Add("-")
						mmenuF11 = New MenuItem("&Graph", New System.EventHandler(AddressOf btnf11_Click))
						mmenuF11.Enabled = False
						.Add(mmenuF11)
				End Select

			End With
		Else
			' When bmVALREREL53IsActive is set, the NET report sits under Reports here and in the first
			' menu. Both copies stay disabled.
			mMenuMenuItemCollection.Add("&Reports")
			With mMainMenu1.MenuItems(mMainMenu1.MenuItems.Count - 1).MenuItems
				mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", New System.EventHandler(AddressOf btnf2_Click))
				mMenuF2.Enabled = False
				.Add(mMenuF2)

				.Add("-")
				.Add(mMenuNETReport)
			End With

		End If


		mMenuMenuItemCollection.Add("&View")

		With mMainMenu1.MenuItems(mMainMenu1.MenuItems.Count - 1).MenuItems
			.Add("&Font: Set display style and size", New System.EventHandler(AddressOf qsubmenuLVFontFamily_Click))
			Dim mMenuItem As New MenuItem("Font: &Size only")
			pfunModColorGetViewMenuFonts(mMenuItem)
			' pfunModColorGetViewMenuFonts fills the submenu, and removing its first child leaves
			' only the size entries under "Font: Size only".
			mMenuItem.MenuItems.RemoveAt(0)
			.Add(mMenuItem)
		End With

		mMenuMenuItemCollection.Add("&Help")

		With mMainMenu1.MenuItems(mMainMenu1.MenuItems.Count - 1).MenuItems
			.Add(WBarHelpFiles)
			.Add("-")
			.Add("&Enlarge Help display", New System.EventHandler(AddressOf btnf1_Click))
			.Add("-")

			' The Prices, Email and Call items appear only when smPricePageLink is not blank, and
			' all three share qsubAboutHelp_Click.
			If Trim(smPricePageLink) <> "" Then
				.Add("&Prices", New System.EventHandler(AddressOf qsubAboutHelp_Click))
				.Add("-")
				.Add("&Email a question", New System.EventHandler(AddressOf qsubAboutHelp_Click))
				.Add("-")
				.Add("&Call us", New System.EventHandler(AddressOf qsubAboutHelp_Click))
				.Add("-")
			End If

			.Add(WBarAbout)
		End With

		' The form menu is cleared before the merge so that building the menu again does not add a
		' second copy of every item.
		MainMenu1.MenuItems.Clear()
		MainMenu1.MergeMenu(mMainMenu1)

	End Sub
	Private Sub psubPrintPrefs()
		'19990603
		Me.Cursor = Cursors.WaitCursor
		' The dialog opens only when qsubLock leaves imError at 0. The cursor is still moved and
		' reset afterwards in either case.
		qsubLock("P")
		If imError = 0 Then
			Dim frmPrintPrefs As Form = New FormPrintPrefs
			Try
				frmPrintPrefs.ShowDialog(Me)
			Catch ex As Exception
				' 7163  7239
				Dim sMess As String 'Combine these two
				' The message joins the VB Err description with the full exception text.
				sMess = Err.Description & smFeed & smFeed & ex.ToString & smFeed
				qsubInternalError("An error occurred trying to open (or while operating within) module: " & frmPrintPrefs.Name & smFeed, sMess)
			Finally
				frmPrintPrefs.Dispose()
				' Errors from Refresh or from unlocking are swallowed here, so the dialog has
				' already been disposed before that point and the unlock failure does not escape.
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

	Private Sub psubInitialize()

		Dim iLoop As Integer
		Dim iYear As Integer
		Dim taki As String

		' AccInt screen component defaults
		CBFontSize.Items.Clear()
		' The size list runs from "1" to "12" and starts at "1".
		For iLoop = 1 To 12
			CBFontSize.Items.Add(CStr(iLoop))
		Next iLoop
		CBFontSize.Text = "1"
		'END OF AccInt CODE

		DP1.Value = Date.Today
		LabelMaturedRecords.Text = ""

		' CBQuickCalcs code added 1/25/10
		ToolTip1.SetToolTip(CBQuickCalcs, " Click dropdown to calculate current, prior year quarter or yearly period. " & smFeed & _
			" Selecting ""Quick Dates"" will return to current month and year. ")
		' The year is read from characters 7 to 10 of smDate. For "01/25/2010" this gives "2010",
		' and the prior year is formatted as "2009". A shorter or non-numeric smDate throws here.
		sThisYearQC = smDate.Substring(6, 4)
		iYear = CInt(sThisYearQC)
		sLastYearQC = Format((iYear - 1), "0000")

		' The positions are fixed: 0 is "Quick Dates", 1 to 5 are this year's quarters and 12
		' months, 6 to 10 are last year's, then come current month and year-to-date.
		CBQuickCalcs.Items.Clear()
		With CBQuickCalcs.Items
			.Add("Quick Dates")
			.Add(sThisYearQC & "  Qtr 1")
			.Add(sThisYearQC & "  Qtr 2")
			.Add(sThisYearQC & "  Qtr 3")
			.Add(sThisYearQC & "  Qtr 4")
			.Add(sThisYearQC & "  12 months")
			.Add(sLastYearQC & "  Qtr 1")
			.Add(sLastYearQC & "  Qtr 2")
			.Add(sLastYearQC & "  Qtr 3")
			.Add(sLastYearQC & "  Qtr 4")
			.Add(sLastYearQC & "  12 months")
			.Add("Current month")
			.Add("Current Year-to-Date")
		End With

		' added 20090816
		LabelCopyRow.Visible = False
		TboxCopyRow.Visible = False

		With RTB2
			' Sets the height so that both boxes end at the same bottom edge. With RTB1 at top 10
			' and height 200 and RTB2 at top 50, RTB2 gets height 160 and its bottom is at 210.
			.Height = RTB1.Height - (RTB2.Top - RTB1.Top)
			.BringToFront()
		End With

		psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening)
		psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)
		psubRefreshInput()

		' ReDim without Preserve makes a fresh array with indexes 0 to imMaxFields, clearing
		' anything stored before, and element 0 is then set to a space.
		ReDim samRecord(imMaxFields)
		samRecord(0) = " "
		psubSetLV1ColumnNames()

		Select Case (smUSCchoice)
			Case "13", "44", "49"
				' The discount group is shown only for choices 13, 44 and 49, and only when
				' bmVALREREL53IsActive is off.
				If bmVALREREL53IsActive = False Then
					' The same income tooltip text goes on the group box and on both of its radio
					' buttons.
					GroupBox2.Visible = True 'TC20200409

					With ToolTip1
						taki = " Income: If checked, the Journal Voucher will treat " & smFeed
						taki &= " Discount recognition as income and credit the Column H account. " & smFeed
						taki &= " For more about this, see ""Discounts are"" in the documentation panel, above. "

						.SetToolTip(GroupBox2, taki)
						.SetToolTip(RB1, taki)
						.SetToolTip(RB6, taki)

					End With

				End If

		End Select

		If bmCostBasisAccounting = True Then
			' TC20180129
			LabelCopyRow.Visible = False
			TboxCopyRow.Visible = False
		End If

	End Sub
	Private Sub psubRefreshInput()

		' Any exception from reading, unpacking or setting the buttons is swallowed, and the radio
		' buttons keep their current state.
		If System.IO.File.Exists(smVALRERELPresets) Then

			Try
				modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))

				mMenuRefresh.Enabled = True 'TC20180215
				' Only the exact value "F" picks the first button of each pair. Blank or any other
				' value in samRecord(3), (4) or (5) picks RB1, RB8 or RBPremiumIsMinus.
				If samRecord(3) = "F" Then 'Arbitrarily, I assigned F to be last years, T to be this years ---- TC20180208
					RB6.Checked = True
				Else
					RB1.Checked = True
				End If
				If samRecord(4) = "F" Then 'Arbitrarily, I assigned F to be last years, T to be this years ---- TC20180208
					RB9.Checked = True
				Else
					RB8.Checked = True
				End If
				If samRecord(5) = "F" Then 'Arbitrarily, I assigned F to be last years, T to be this years ---- TC20180208
					RBPremiumIsPlus.Checked = True
				Else
					RBPremiumIsMinus.Checked = True
				End If
			Catch
			End Try
		Else
			' When there is no presets file, samRecord(2) is set to "1" and RB1 becomes the
			' default.
			samRecord(2) = "1" 'TC20190926

			RB1.Checked = True
		End If

		' The copy row box is reset to "1" on both paths, whether or not presets were loaded.
		TboxCopyRow.Text = "1"
	End Sub
	Private Sub psubSetLV1ColumnNames()
		'TC20130319
		'TC20200107
		samRecord(14) = "1"
		bFASBZERORATEOKAY = False 'TC20170316

		With ListView1
			' Column 0 keeps its designer text. Columns 1 to 10 are renamed here, and column 6
			' reads EarnedInterest under cost basis accounting.
			.Columns(1).Text = saFName(8)
			.Columns(2).Text = "ThisPeriod"
			.Columns(3).Text = "P/D Balance"
			.Columns(4).Text = "BookValue"
			.Columns(5).Text = sPrincipal
			If bmCostBasisAccounting Then
				.Columns(6).Text = "EarnedInterest"
			Else
				.Columns(6).Text = "CouponInterest"
			End If
			.Columns(7).Text = sPurchase
			.Columns(8).Text = sMature
			.Columns(9).Text = "Coupon"
			.Columns(10).Text = sPD

		End With


		' Clears the rows through the delegate helper, so headers change while no old rows remain.
		ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)

		'12330
		If bIAmLoaded = False Then
			imRVWidthReportNumber = 1 'TC20170123
			modLVsubgetReportWidths(ListView1)
		End If

	End Sub
End Class
