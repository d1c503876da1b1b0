Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Collections
Imports System.Drawing
Imports System.IO
Partial Public Class FormVALREREL01Trinity
	Inherits RENLAVO.MasterForm

	Private Sub psubMyMainMenu()
		'##MODID  Removes all Ctrl shortcuts and rebuilds menu control
		'BUILD MENU CONTROL
		Dim oMain As New MainMenu
		
		With oMain.MenuItems
			
			' The first top-level caption is copied from the main form's first menu.
			.Add(ModData.ModForm.MainMenu1.MenuItems(0).Text)
			
			With .Item(.Count - 1).MenuItems
				.Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
				.Add("-")
				
				' Print, copy, graph, save and refresh all start disabled. psubRefreshInput
				' enables refresh only after saved input is read.
				mMenuF2 = New MenuItem("&Print schedule", AddressOf btnf2_Click)
				mMenuF2.Enabled = False
				.Add(mMenuF2)
				
				mMenuF3 = New MenuItem("&Copy schedule", AddressOf btnf3_Click)
				mMenuF3.Enabled = False
				.Add(mMenuF3)
				
				
				mMenuF6 = New MenuItem("&Graph schedule", AddressOf btnf6_Click)
				mMenuF6.Enabled = False
				.Add(mMenuF6)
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
				
				'MARKETING SCREEN 
				If ModCustomer.bmMarketing Then
					.Add("-")
					.Add("Marketing ....")
					.Add("&Marketing Screen", AddressOf psubShowMarketing_click)
				End If
				
			End With
			
			
			.Add(WBarEdit)
			
			.Add("&View")
			'V101:  Use common module subroutine for reacquiring font sizes to get the menu names.
			With .Item(.Count - 1).MenuItems
				.Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
				Dim oView As New System.Windows.Forms.MenuItem("Font: &Size only")
				ModColor.pfunModColorGetViewMenuFonts(oView)
				' This drops the first entry the shared font routine adds, leaving only the size
				' choices.
				oView.MenuItems.RemoveAt(0)
				
				.Add(oView)
			End With
			
			.Add("&Help")
			With .Item(.Count - 1).MenuItems
				.Add(WBarHelpFiles)
				.Add("-")
				.Add("&Enlarge Help display", AddressOf btnf1_Click)
				.Add("-")
				.Add(WBarAbout)
			End With
			
		End With
		
		' Clearing before merging replaces the whole menu rather than adding to it.
		MainMenu1.MenuItems.Clear()
		MainMenu1.MergeMenu(oMain)
		
	End Sub
	
	
	Private Sub psubSetLabelTerm()
		'##MODID  Changes LabelTerm by note types
		If RB1.Checked Then
			' RB1 counts payments rather than months, so the term and reprice prompts change
			' wording with it.
			LabelTerm.Text = "Payments (ex: 480)"
			Dim smTooltip As String = " The total number of payments to be made (not term in months). " & smFeed & " Note: The system will also calculate, and use that result " & smFeed & " when calculating an Effective Rate and schedule. "
			ToolTip1.SetToolTip(LabelTerm, smTooltip)
			ToolTip1.SetToolTip(TboxTerm, smTooltip)
			
			LabelTermBalloon.Text = "BalloonPay (ex: 121)"
			BtnTerm.Text = "Calculate total Payments"
			
			smTooltip = " The payment number AFTER which a rate change should occur. "
			ToolTip1.SetToolTip(LabelRepriceAt, smTooltip)
			ToolTip1.SetToolTip(TBoxRepriceAt, smTooltip)
			
		Else
			LabelTerm.Text = sLabelTermText
			ToolTip1.SetToolTip(LabelTerm, sLabelTermToolTipText)
			ToolTip1.SetToolTip(TboxTerm, sLabelTermToolTipText)
			
			LabelTermBalloon.Text = sBalloonLabelTermText
			BtnTerm.Text = "Calculate Term"
			
			Dim smTooltip As String = " The month AFTER which a rate change should occur. "
			ToolTip1.SetToolTip(LabelRepriceAt, smTooltip)
			ToolTip1.SetToolTip(TBoxRepriceAt, smTooltip)
			
		End If
		ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)
		
	End Sub
	
	Private Sub psubPrintPrefs()
		'##MODID  Fires print preferences form
		'191225 New
		
		Me.Cursor = Cursors.WaitCursor
		' The form is unlocked only inside this branch, after the dialog closes. Errors during
		' refresh or unlock are ignored, so the cursor is still restored.
		qsubLock("P")
		If imError = 0 Then
			
			Dim oPrefsForm As New FormPrintPrefs
			
			Try
				oPrefsForm.ShowDialog(Me)
				
			Catch ex As Exception
				Dim smerr As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
				Dim smemsg As String = "An error occurred trying to open (or while operating within) module: " & oPrefsForm.Name & smFeed
				qsubInternalError(smemsg, smerr)
				
			Finally
				oPrefsForm.Dispose()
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
		'##MODID  PLACES VALUES ONTO FORM AS APPROPRIATE
		
		'5.50  Do not allow a BiWeekly payment option if 310 is active
		If ModDocVALREREL.bmVALREREL310IsActive Or Not bmVALREREL10BiWeeklyIsOkay Then
			' RB1 cannot stay selected once hidden, so the selection moves to RB2 first. RB3 and
			' RB4 are then shifted left to close the gap.
			If RB1.Checked Then
				RB1.Checked = False
				RB2.Checked = True
			End If
			RB1.Visible = False
			RB3.Left = 150
			RB4.Left = 300
		End If
		
		'2.20 Set LV1 column names
		If ModDocVALREREL.bmVALREREL310IsActive Then
			'2.40
			LabelRepriceAt.Visible = False
			LabelRepriceBy.Visible = False
			TBoxRepriceAt.Visible = False
			TBoxRepriceBy.Visible = False
		End If
		
		psubSetLV1ColumnNames()
		
		'190925 Do not add LOSTFOCUS code for None Chose Next Repricing, but add
		'       KeyPress to control entries from being bad.  Add GotFocus to highlight contents
		
		Dim i As Integer
		For i = 0 To Controls.Count - 1
			With Controls.Item(i)
				' Only top-level controls of exactly type TextBox get the key filter. Boxes inside
				' containers, or boxes of a derived type, are not reached by this loop.
				If .GetType Is GetType(TextBox) Then
					Try
						AddHandler .KeyPress, AddressOf qsubWin7TextBoxKeyPress
					Catch
					End Try
				End If
			End With
		Next
		
		'2.48
		alBoxes = New ArrayList
		' Index 0 holds a placeholder box that is never placed on the form, so the real boxes
		' start at index 1. The handler loop and both navigation routines rely on that and never
		' focus index 0.
		Dim oadd As New TextBox
		With alBoxes
			.Add(oadd)
			.Add(TboxPrincipal)
			.Add(TboxRate)
			'3.22
			.Add(TboxPayment)
			.Add(TboxTerm)
			.Add(TboxIncome)
			.Add(TboxExpense)
			
			'2.48
			Select Case smUSCchoice
				' Choices "1" and "9" leave the balloon box out of the list, so Enter and the
				' arrow keys skip it.
				Case "1", "9"
				Case Else
					.Add(TBoxTermBalloon)
			End Select
			'2.40
			.Add(TBoxRepriceAt)
			.Add(TBoxRepriceBy)
			'5.10
			.Add(TBoxConstantPrincipal)
		End With
		'2.48
		For i = 1 To alBoxes.Count - 1
			AddHandler CType(alBoxes(i), TextBox).Enter, AddressOf TB1_Enter
			'5.45  Add second handler to test for SelAll
			AddHandler CType(alBoxes(i), TextBox).Enter, AddressOf TB1_Leave
			AddHandler CType(alBoxes(i), TextBox).KeyDown, AddressOf MyBoxes_KeyDown
		Next
		
		'ACCESS SAVED DATA, MUST BE LAST IN THIS ROUTIN
		psubRefreshInput()
		
	End Sub
	
	Private Sub TB1_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
		'##MODID  Tracks current textbox
		Try
			' A sender not in alBoxes gives -1 here, the lookup throws, and focus moves to RTB1
			' instead of tracking a box.
			Dim iIndex As Integer = alBoxes.IndexOf(sender)
			iCurrentBox = alBoxes(iIndex)
			imCurrent = iIndex
			iCurrentBox.SelectionStart = 0
			iCurrentBox.SelectionLength = Len(iCurrentBox.Text)
		Catch
			RTB1.Focus()
		End Try
		
	End Sub
	
	Private Sub TB1_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
		
	End Sub

	Private Sub MyBoxes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
		'##MODID   Pass keys to textboxes
		smKeyDown = e.KeyCode
		Select Case smKeyDown
			Case "13", "40"  'enter, down arrow
				psubGetNextBox()
			Case "38"  'up arrow key
				psubGetPriorBox()
		End Select
		
	End Sub
	
	
	Private Sub psubGetNextBox()
		'##MODID  gets the next control in the tabindex order
		
		'Search for object to focus on, including skipping invisible labels
		Dim iTabIndex As Integer = alBoxes.IndexOf(iCurrentBox)
		
		Try
			
			' Moving past the last box wraps to index 1. If the current box is not in the list,
			' IndexOf gives -1, the step makes it 0, and it is raised to 1, so focus lands on the
			' first real box.
			If iTabIndex < alBoxes.Count - 1 Then
				iTabIndex = iTabIndex + 1
				If iTabIndex < 1 Then
					iTabIndex = 1
				End If
			Else
				iTabIndex = 1
			End If
			
		Catch
			RTB1.Focus()
		End Try
		
		Try
			iCurrentBox = alBoxes(iTabIndex)
			iCurrentBox.Focus()
		Catch
			RTB1.Focus()
		End Try
		
	End Sub
	
	
	Private Sub psubGetPriorBox()
		'##MODID  Gets the next prior control
		Dim iTabIndex As Integer = alBoxes.IndexOf(iCurrentBox)
		
		Try
			
			' Moving up stops at index 1 and does not wrap. A box not in the list leaves the index
			' at -1, the lookup below throws, and focus falls back to RTB1.
			If iTabIndex > 1 Then
				iTabIndex = iTabIndex - 1
			End If
			
		Catch
			RTB1.Focus()
		End Try
		
		Try
			iCurrentBox = alBoxes(iTabIndex)
			iCurrentBox.Focus()
		Catch
			RTB1.Focus()
		End Try
		
	End Sub
	
	Private Sub psubRefreshInput()
		'GETS OLD RECORD DATA OR CLEARS RECORD IF NEW
		
		'5.35 Disable the refresh menu
		mMenuRefresh.Enabled = False
		
		' Cross-app loading skips both the preset file and the reset, leaving samRecord as it is
		' for psubSetBoxes.
		If Not bmUSCcrossapp Then
			If File.Exists(smVALRERELPresets) And Not ModCustomer.bmWeb Then
				' A failed read or unpack is swallowed. The boxes keep their current values and
				' the refresh menu stays disabled.
				Try
					'WHEN THIS IS SUCCESSFUL, BOXES ARE FILLED
					modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
					
					'5.42 Alert user
					mMenuRefresh.Enabled = True
					
				Catch
				End Try
				
				'2.20 Reset the column heading if active to match the new value:
				If bShortFile Then
					' This copies the box text into samRecord(19). psubSetBoxes below copies
					' samRecord(19) back into the box.
					ModData.samRecord(19) = TboxPrincipal.Text
				End If
				
			Else
				'RESET ALL 'L' VARIABLES TO ZERO
				TboxEIRC.Text = ""
				TBoxOverride.Text = ""
				'3.14
				RB2.Checked = True
				psubSetSamRecord()
			End If
		End If
		
		'TAKE THE L VARIABLE VALUES & PLACE INTO THEIR TEXTBOXES
		psubSetBoxes()
		
		'300r  DISABLE F5 SAVE DATA BUTTON & LABEL UNTIL DATA CHANGES
		mMenuF5.Enabled = False
		LabelF5.Visible = False
		
	End Sub
	
	Private Sub psubSetBoxes()
		'##MODID  PLACES VALUES ONTO FORM AS APPROPRIATE
		
		'V260 Convert to single 
		TboxPrincipal.Text = samRecord(19)
		TboxRate.Text = samRecord(1)
		TboxPayment.Text = samRecord(2)
		TboxTerm.Text = samRecord(7)
		TboxIncome.Text = samRecord(4)
		TboxExpense.Text = samRecord(5)
		TBoxTermBalloon.Text = samRecord(17)
		TboxEIRC.Text = samRecord(16)
		TBoxOverride.Text = samRecord(15)
		'2.40
		TBoxRepriceAt.Text = samRecord(31)
		TBoxRepriceBy.Text = samRecord(32)
		'5.10  Add
		TBoxConstantPrincipal.Text = samRecord(52)
		
		Dim i As Integer
		For i = 1 To 12
			Dim oBox As New TextBox
			Select Case i
				Case Is = 1
					oBox = TboxPrincipal
				Case Is = 2
					oBox = TboxRate
				Case Is = 3
					oBox = TboxPayment
				Case Is = 4
					oBox = TboxTerm
				Case Is = 5
					oBox = TboxIncome
				Case Is = 6
					oBox = TboxExpense
				Case Is = 7
					oBox = TBoxTermBalloon
				Case Is = 8
					oBox = TboxEIRC
				Case Is = 9
					oBox = TBoxOverride
					'2.40
				Case Is = 10
					oBox = TBoxRepriceAt
				Case Is = 11
					oBox = TBoxRepriceBy
					'5.10
				Case Is = 12
					oBox = TBoxConstantPrincipal
			End Select
			
			' Whitespace-only text is cleared, and any value that parses to zero, such as "0.00",
			' is shown blank. Text that does not parse is left as it is.
			With oBox
				If Trim(.Text) = "" Then
					.Text = ""
				End If
				Dim svallue As String = .Text
				If svallue <> "" Then
					svallue = Trim(.Text)
					Try
						If CDbl(svallue) = 0 Then
							.Text = ""
						End If
					Catch
					End Try
				End If
			End With
			
		Next
		
		'MARK THE RADIO BUTTON
		Select Case samRecord(20)
			' Codes 26, 4, 2 and 1 select RB1, RB3, RB4 and RB5. Anything else, including blank,
			' selects RB2.
			Case Is = "26"
				RB1.Checked = True
			Case Is = "4"
				RB3.Checked = True
			Case Is = "2"
				RB4.Checked = True
			Case Is = "1"
				RB5.Checked = True
			Case Else
				RB2.Checked = True
		End Select
		
	End Sub
	
	Private Sub psubSetSamRecord()
		
	End Sub
	
	Private Function psubSetVariables(ByVal sskip As String) As String
		'##MODID  Set L variables OR skip and set sskip true
		
		'Changes as of 150119 2.43
		'                    Critical Bug!
		'   Due to explicit declaration of integers in functions turning to doubles an error
		'   in the following input logic I believe explains the NAN results observed by clients
		'   of the EIR function.
		
		'FINDS AND WARNS ABOUT BAD DATA OR SETS VARIABLES FOR USE OR WARNING LATER
		'AS WARNINGS, THESE VARIABLES SHOULD BE SET TO TRUE FIRST:
		'   BSKIP AND THE FORM SPECIFIC TEST LOGIC IN THE upsubproutine
		'   WHEN THESE SKIPS ARE MADE, THE VARIABLES ARE EITHER EXIT OR NOT EVALUATED
		'   AT ALL IN THIS SUBROUTINE
		
		'CLEAN UP OLD SCREEN VALUES
		If Not bmUSCcrossapp Then
			psubSetSamRecord()
		End If
		
		'CLEAR THE TEXT CONSTRUCTION BUILDER VARIABLE, THE NEW ERROR MESSAGE,
		'AND THE FASB SWITCH
		Dim smErrorMsg As String = ""
		bFASBisBalloon = False
		
		'AT THIS POINT PRINCIPAL, RATE, IF USED PAYMENT AND/OR TERM, INCOME AND
		'EXPENSE AMOUNTS, AND THE TERM OF BALLOON AMOUNT, IF APPLICABLE,
		'MUST BE SET TO SAM VARIABLES FOR USE BELOW
		'FIRST IS PRINCIPAL
		If UCase(sskip) <> "B" Then
			If modfunVALRERELTestField(samRecord(19), 19, "#,##0.00") Then
				'principal IS GOOD, 2.42
				dprincipal = CDbl(samRecord(19))
			Else
				'principal IS BAD
				dprincipal = 0
				smErrorMsg = smErrorMsg & "Invalid Principal" & smFeed
			End If
			
		End If
		
		If UCase(sskip) <> "R" Then
			If modfunVALRERELTestField(samRecord(1), 1, "#0.00000") Then
				'RATE IS GOOD
				dnoterate = CDbl(samRecord(1))
			Else
				'RATE IS BAD
				dnoterate = 0
				smErrorMsg = smErrorMsg & "Invalid Rate" & smFeed
			End If
		End If
		
		If UCase(sskip) <> "T" Then
			If modfunVALRERELTestField(samRecord(7), 7, "#0") Then
				'TERM IS GOOD
				dterm = CDbl(samRecord(7))
			Else
				'TERM IS BAD
				dterm = 0
				'2.40.  Use correct word if payments active
				If samRecord(20) = "26" Then
					smErrorMsg = smErrorMsg & "Invalid number of Payments" & smFeed
				Else
					smErrorMsg = smErrorMsg & "Invalid Term" & smFeed
				End If
			End If
		End If
		
		If UCase(sskip) <> "P" Then
			If modfunVALRERELTestField(samRecord(2), 2, "#,##0.00") Then
				'PAYMENT IS GOOD
				dpayment = CDbl(samRecord(2))
			Else
				'PAYMENT IS BAD
				dpayment = 0
				smErrorMsg = smErrorMsg & "Invalid Payment" & smFeed
			End If
		End If
		
		'5.10
		If Trim(TBoxConstantPrincipal.Text) <> "" Then
			' This value is read from the box, not from samRecord. Blank is allowed; only a
			' negative or non-numeric entry is reported.
			Try
				If CDbl(TBoxConstantPrincipal.Text) < 0 Then
					smErrorMsg = smErrorMsg & "Constant Principal $ or % can not be Negative." & smFeed
				End If
			Catch ex As Exception
				smErrorMsg = smErrorMsg & "Invalid Constant Principal $ or %" & smFeed
			End Try
		End If
		
		'SET DIVISIBLE BY NUMBER. TERM IS DONE ABOVE
		dTermForCalcs = 1
		If rb3.Checked Then dTermForCalcs = 3
		If rb4.Checked Then dTermForCalcs = 6
		If rb5.Checked Then dTermForCalcs = 12
		If rb1.Checked Then dTermForCalcs = 1
		
		
		' Any non-blank sskip returns here, after only principal, rate, term, payment and constant
		' principal are read. The letter compared above (B, R, T or P, in any case) leaves that
		' one variable holding its earlier value.
		If Trim(sskip) <> "" Then
			'REQUIRED RATE REPORTING DOES NOT NEED THE INCOME OR EXPENSE VARIABLES SO THEY ARE SKIPPED
			Return smErrorMsg
		End If
		
		'WHEN NO ERROR MESSAGE, ALL VARIABLES CAN LATER BE SET
		dEIRoverride = 0
		' Income, expense, balloon, override and repricing are read only when the first checks
		' produced no message. The returned text is empty only when every read succeeded.
		If smErrorMsg = "" Then
			'V142  Set EIR variable here  (included in module 8 but bombs with bad EIR)
			Try
				' A blank or non-numeric EIR falls back to the note rate instead of being
				' reported.
				dEIR = CDbl(samRecord(16))
				
			Catch
				dEIR = dnoterate
			End Try
			
			
			'GET AND VALIDATE DATA FOR NON-REQUIRED RATE REPORTING SCHEDULE
			
			'TEST DATA INPUT
			dtermballoon = 0
			If modfunVALRERELTestField(samRecord(17), 17, "#0") Then
				'BALLOON TERM IS GOOD
				'FIRST ENSURE NOT BLANK
				dtermballoon = CDbl(samRecord(17))
			Else
				'TERM IS BAD
				dtermballoon = 0
				smErrorMsg = smErrorMsg & "Invalid " & sballoon & " Term" & smFeed
			End If
			
			'SET ADJUSTED PRINCIPAL
			dadjustedprincipal = dprincipal
			
			'INCOME
			dincome = 0
			If modfunVALRERELTestField(samRecord(4), 4, "#,##0.00") Then
				'INCOME IS GOOD
				dincome = CDbl(samRecord(4))
			Else
				'INCOME IS BAD
				dincome = 0
				smErrorMsg = smErrorMsg & "Invalid Income" & smFeed
			End If
			
			'EXPENSE
			dexpense = 0
			If modfunVALRERELTestField(samRecord(5), 5, "#,##0.00") Then
				'EXPENSE IS GOOD
				dexpense = CDbl((samRecord(5)))
			Else
				'EXPENSE IS BAD
				dexpense = 0
				smErrorMsg = smErrorMsg & "Invalid Expense" & smFeed
			End If
			
			'SET ADJUSTED PRINCIPAL AND DEFFERAL BASED ON INCOME AND EXPENSE
			If smErrorMsg = "" Then
				'USE BROADEST DEFINITION OF NET LOAN PROCEEDS, LARGEST DEFFERAL AMOUNT
				dadjustedprincipal = dadjustedprincipal - dincome + dexpense
				samRecord(27) = Format(dadjustedprincipal, "#,##0.00")
				ddeferral = dincome - dexpense
				If ddeferral < 0 Then ddeferral = ddeferral * -1
				samRecord(8) = Format(ddeferral, "#,##0.00")
				
			End If
			
			'GET AND SET OTHER VARIABLES
			'NOTE RATE IS DONE ABOVE
			'TERM IS DONE ABOVE
			
			If smErrorMsg = "" Then
				'TEST data AND SET OVERRIDE
				If Trim(samRecord(15)) <> "" Then
					'IS CORRECT AMOUNT
					Try
						' A negative override is made positive and stored back at five decimals,
						' so -6.5 becomes "6.50000". Text that does not parse is reported.
						dEIRoverride = CDbl(samRecord(15))
						'To get correct EIR for pushback
						If dEIRoverride < 0 Then dEIRoverride = dEIRoverride * -1
						'2.40
						samRecord(15) = Format(dEIRoverride, "#0.00000")
					Catch
						dEIRoverride = 0
						smErrorMsg = smErrorMsg & "Invalid OVERRIDE" & smFeed
					End Try
				Else
					dEIRoverride = 0
				End If
				
				'CHECK BALLOON TERM FOR SPECIAL CONDITIONS
				If dtermballoon > dterm Then
					'301.  For terms of single repricing BalloonPmts can mean # of payments) not due to Balloon option per se.  Ignore for that.
					If dterm = 0 Then
						' The reprice check further down compares against this replaced term. When
						' the term is replaced here, the FASB balloon flag is not set in this
						' pass.
						dterm = dtermballoon
					Else
						'2.40  Check for payments option
						If samRecord(20) = "26" Then
							smErrorMsg = smErrorMsg & "If active, Balloon payments must be less than Total payments." & smFeed
						Else
							smErrorMsg = smErrorMsg & sballoon & " Term can not exceed Term." & smFeed
						End If
					End If
				ElseIf dpayment = 0 Or dtermballoon > 0 Then
					'SET FOR FASB BALLOON SHOWING
					bFASBisBalloon = True
					'SHOW BALLOON VALUE IN BEGINNING BALANCE, Column F
					samRecord(29) = Format(dprincipal, "#,##0.00")
				End If
				
				'2.40 New options.  Check and prepare for use as applicable
				Dim sSingle As String = "Invalid REPRICE AFTER: "
				Dim sRepriceBy As String = "Invalid REPRICE BY: "
				
				If smErrorMsg = "" Then
					'5.20 Test that these dimensions are now not in error and can be relayed
					Dim dtestval As Double = 0
					' A blank entry means no repricing and is stored as "0". A value must satisfy
					' 0 <= value < term, and also value < balloon term when a balloon term is set.
					If Trim(samRecord(31)) <> "" Then
						Try
							dtestval = CDbl(samRecord(31))
							If dtestval < 0 Then
								smErrorMsg = smErrorMsg & sSingle & "Can't be negative" & smFeed
							End If
							If dtestval >= dterm Then
								smErrorMsg = smErrorMsg & sSingle & "Must be less than Term" & smFeed
							End If
							If dtermballoon > 0 Then
								If dtestval >= dtermballoon Then
									smErrorMsg = smErrorMsg & sSingle & "Must be less than Balloon Term" & smFeed
								End If
							End If
							' The value is reformatted only when none of the range tests above
							' added a message, since this block is only entered with an empty
							' message.
							If smErrorMsg = "" Then
								samRecord(31) = Format(dtestval, "#0")
							End If
						Catch
							smErrorMsg = smErrorMsg & sSingle & "Can't be " & samRecord(31) & smFeed
							dtestval = 0
						End Try
					Else 'the value is BLANK, set it to 0
						samRecord(31) = "0"
					End If
					' This is also nonzero when the reprice-after value parsed but failed a range
					' test, so REPRICE BY is still checked then. Only a parse failure resets it to
					' 0 and skips this check.
					If dtestval <> 0 Then
						'Check the reprice by value
						If Trim(samRecord(32)) <> "" Then
							Try
								dtestval = CDbl(samRecord(32))
								samRecord(32) = Format(dtestval, "#0.00000")
								' The repriced rate must stay above zero. With a note rate of 5, a
								' change of -5 is rejected and -4.99999 is accepted.
								If Not (dnoterate + dtestval > 0) Then
									'450r
									smErrorMsg = smErrorMsg & sRepriceBy & "Can not exceed note rate." & smFeed
								End If
							Catch
								smErrorMsg = smErrorMsg & sRepriceBy & "Can't be: " & samRecord(32) & smFeed
							End Try
						Else
							samRecord(32) = "0.00000"
						End If
					End If
				End If
			End If
			
		End If
		
		'CHECK FOR ERRORS AND RETURN TO SENDER, I MEAN CALLER, EH...THE RATER!
		'OF COURSE, WHEN ERRORS ARE PRESENT, SEVERAL OF THE THINGS DONE ABOVE, 
		'AS WELL AS BELOW, WILL BE SKIPPED
		Return smErrorMsg
		
	End Function
	
	Private Sub psubSetLV1ColumnNames()
		'##MODID  SETS LISTVIEW 1 COLUMN HEADINGS BASED ON VARIABLES OR LOADED FILE
		
		'MAKE IT SO MAKING NONSUBSIDIZED PAYMENTS __WILL NOT__ CHANGE THE EIR!
		samRecord(14) = "1"
		
		'CLEAR THE behavior VARIABLE DECREASING THE EIR FOR NONSUBSIDIZED PAYMENTS 310 & 315.
		'SINCE THIS IS THE TRINITY, THE VALUE IS NOT SET TO TRUE.
		bFASBZERORATEOKAY = False
		
		'CLEAR THE LISTVIEW AND COMMON DATA TO SHOW DURING FIRST CONSTRUCTION
		ModInvokeListViewItemsClear(ListView1)
		
		With ListView1
			'CLEAR THE STANDARD COLUMN HEADERS
			.Columns.Item(0).Text = "A=Date"
			.Columns.Item(1).Text = "B=Activity"
			'3.34 
			'Do not show the old EIR in FB or SL
			If Not bIAmLoaded And Not bIamAfile Then
				' Rate values are written into the headings only for a loaded screen or a file.
				' Otherwise the generic words are shown.
				.Columns.Item(2).Text = "C=PriorF*Rate"
			Else
				.Columns.Item(2).Text = "C=PriorF*" & Trim(samRecord(1))
			End If
			
			'CLEAR THE COLUMN SPECIFIC HEADERS FOR THIS ROUTINE
			'COLUMN HEADING D
			If dincome > dexpense Then
				' The fee headings follow whichever of income and expense is larger. When they are
				' equal, the expense wording is used: D=C-E, H=F-G and Fee Expense.
				.Columns.Item(3).Text = "D=E-C"
			Else
				.Columns.Item(3).Text = "D=C-E"
			End If
			
			'3.34 
			'Do not show the old EIR in FB or SL
			If Not bIAmLoaded And Not bIamAfile Then
				.Columns.Item(4).Text = "E=PriorH*EIR"
			Else
				.Columns.Item(4).Text = "E=PriorH*" & samRecord(16)
			End If
			
			.Columns.Item(5).Text = "F=PriorF-(B-C)"
			.Columns.Item(6).Text = "G=PriorG-D"
			If dexpense > dincome Then
				.Columns.Item(7).Text = "H=F+G"
			Else
				.Columns.Item(7).Text = "H=F-G"
			End If
			
		End With
		
		'SETUP THE INITIAL LISTVIEW HEADING ITEMS
		'FIRST LINE ALPHA
		Dim loItem As ListViewItem = ModListView.pfunLVNewWHITEFiller("A")
		With loItem
			.SubItems.Add("B")
			.SubItems.Add("C")
			.SubItems.Add("D")
			.SubItems.Add("E")
			.SubItems.Add("F")
			.SubItems.Add("G")
			.SubItems.Add("H")
		End With
		
		'2.44  ADD A BEGINNING BALANCE LINE FOR MODIFIED CALL FROM tgl FILE ACCESS
		If bIWasCalledByImport Then
			' This adds a beginning-balance row dated from samRecord(30). Each heading row carries
			' eight cells to fill the eight columns.
			loItem = ModListView.pfunLVNewWHITEFiller(samRecord(30))
			With loItem
				.SubItems.Add(" ")
				.SubItems.Add(" ")
				.SubItems.Add(" ")
				.SubItems.Add(" ")
				.SubItems.Add(" ")
				.SubItems.Add(" ")
				.SubItems.Add(" ")
			End With
			ModInvokeListViewAddItem(ListView1, loItem)
		End If
		
		'SECOND LINE SPECIFICS
		loItem = ModListView.pfunLVNewWHITEFiller("Date")
		With loItem
			.SubItems.Add("Principal+")
			.SubItems.Add("Interest at")
			'2.44  The extra budget accounts were in error. Removed differences from ProjB and VALREREL02pro regarding the two accounts
			If dincome > dexpense Then
				.SubItems.Add("Fee Income")
			Else
				.SubItems.Add("Fee Expense")
			End If
			If bmFASBLoanFeesAreInsteadPrincipal Then
				' The date text is cell 0, so SubItems(3) is the D cell just added, and
				' SubItems(6) further down is the G cell.
				loItem.SubItems(3).Text = "Principal"
			End If
			.SubItems.Add("Interest at")
			.SubItems.Add("Principal")
			If dincome > dexpense Then
				.SubItems.Add("Fee Income")
			Else
				.SubItems.Add("Fee Expense")
			End If
			If bmFASBLoanFeesAreInsteadPrincipal Then
				loItem.SubItems(6).Text = " "
			End If
			.SubItems.Add("Book")
		End With
		ModInvokeListViewAddItem(ListView1, loItem)
		
		'THIRD LINE SPECIFICS
		'5.01
		Dim sMonthColheading As String = "Mo#/ToGo"
		If bIamAfile Then
			sMonthColheading = "Month"
		End If
		If samRecord(20) = "26" Then
			sMonthColheading = "Month"
		End If
		loItem = ModListView.pfunLVNewWHITEFiller(sMonthColheading)
		With loItem
			If samRecord(20) = "26" Then
				.SubItems.Add("Int+Accrued")
			Else
				.SubItems.Add("Interest")
			End If
			.SubItems.Add("Note rate")
			.SubItems.Add("Amortization")
			.SubItems.Add("Effective rate")
			.SubItems.Add("Balance")
			.SubItems.Add("Deferral Balance")
			.SubItems.Add("Value")
		End With
		ModInvokeListViewAddItem(ListView1, loItem)
		
		'300s Set the column widths if not cross-loading.
		If Not bIAmLoaded Then
			' Widths are set only on a fresh screen. Report number 1 is set before the width
			' routine runs.
			imRVWidthReportNumber = 1
			ModListView.modLVsubgetReportWidths(ListView1)
		End If
		
	End Sub

End Class
