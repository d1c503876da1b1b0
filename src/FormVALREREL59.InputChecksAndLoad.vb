' Drives the input side of this screen: loading the form, validating the entered bond values,
' bringing rows in from the clipboard or a file, and keeping help text and presets. F7 either
' launches a chosen file in its own program or imports it into alPastedArray and then runs psubF6.
' pfunPasteData fills alPastedArray from clipboard text, unless bTheFileWasImported says an import
' already did. pfuntesttextboxes turns the par, rate, date and price strings into numbers and
' samRecord slots, and returns the error text. Load must run first, because it builds
' alMoveCursorArray, which every handler here passes to qsubMoveCursor.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class FormVALREREL59
	Inherits RENLAVO.MasterForm
	
	''' <summary>
	''' Opens SetupEditPMethods modally, and does nothing when the F9 label is hidden. bmChanged,
	''' imCurrent, imWhat and alGraph are shared module fields, so they are saved before the dialog
	''' and put back afterwards, keeping this screen's state as it was.
	''' </summary>
	Private Sub psubF9LoadSetupEditPMethods()
		If LabelF9.Visible = False Then Exit Sub
		'Saves the object's current state:
		Dim bmSaveChanged As Boolean
		bmSaveChanged = moddata.bmChanged 'this setting is saved so F1 does not override it
		Dim iSavecurrent As Integer
		iSavecurrent = moddata.imCurrent
		Dim iSaveWhat As Integer
		iSaveWhat = moddata.imWhat
		Dim alSaveAlGraph As New System.Collections.ArrayList
		' Copies the items out and gives alGraph a fresh list, so the dialog starts with an empty
		' graph list while the saved copy stays intact.
		If ModListView.alGraph.Count > 0 Then
			alSaveAlGraph.AddRange(ModListView.alGraph)
			ModListView.alGraph = New System.Collections.ArrayList
		End If
		Me.Cursor = Cursors.WaitCursor
		qsubLock("T")
		' When the lock reports an error, the flag is cleared and the dialog is skipped, but the
		' state restoration at Done still runs.
		If moddata.imError <> 0 Then
			moddata.imError = 0
			GoTo Done
		End If
		Dim frmSelect As Form
		frmSelect = New SetupEditPMethods
		' Tells the dialog it was opened from this screen; the flag is cleared at Done on every
		' path.
		ModAllocate.bmWasSetupEditCalledFromFieldsScreen = True
		Try
			frmSelect.ShowDialog(Me)
		Catch ex As Exception
			qsubInternalError("An error occurred trying to open (or while operating within) module: " & frmSelect.Name & moddata.smFeed, Err.Description & moddata.smFeed & moddata.smFeed & ex.ToString & moddata.smFeed)
		Finally
			' Disposing in Finally releases the dialog even when it throws. The unlock has its own
			' empty Catch so that an unlock failure cannot escape the handler.
			frmSelect.Dispose()
			Try
				qsubUnLock("T")
			Catch
			End Try
		End Try
Done: 
		ModAllocate.bmWasSetupEditCalledFromFieldsScreen = False
		Me.Refresh()
		' The method and cost-center lists are left empty after the dialog closes, whatever it
		' loaded into them.
		ModAllocate.almMethods = New System.Collections.ArrayList
		ModAllocate.almCostCenters = New System.Collections.ArrayList
		If alSaveAlGraph.Count > 0 Then
			'restore the prior object's list:
			ModListView.alGraph = New System.Collections.ArrayList
			ModListView.alGraph.AddRange(alSaveAlGraph)
		Else
			ModListView.alGraph = New System.Collections.ArrayList
		End If
		'This restores the object's current state:
		moddata.bmChanged = bmSaveChanged
		moddata.imCurrent = iSavecurrent
		moddata.imWhat = iSaveWhat
		
		ModListView.imRVWidthReportNumber = 1
		
		'Set all controls to reset font sizes:
		ModColor.alModColorChangeFontsForTheseForms = New System.Collections.ArrayList
		ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
		ModColor.psubModColorSetFontSizes()
		
		ModListView.alGraph = New System.Collections.ArrayList
		
		Me.Cursor = Cursors.Default
		qsubMoveCursor(alMoveCursorArray)
	End Sub
	''' <summary>
	''' moddata.bmOkayToOpenAndImportAFile picks the mode. When it is False, the chosen file is
	''' launched through qsubShell. When it is True, qfunOpenImport reads rows into alPastedArray,
	''' and psubF6 runs only if at least one row came back.
	''' </summary>
	Private Sub psubF7()
		If LabelF7.Visible = True Then
			Dim dlgOpenFile As New OpenFileDialog
			Dim sMsg As String = ""
			bTheFileWasImported = False
			Try
				' The form's OpenFileDialog1 is used from here on, so the folder and file name
				' picked last time stay for the next press.
				dlgOpenFile = OpenFileDialog1
				If qfunTrialDemo() = True Then
					' In the trial demo, the first press points the dialog at the current
					' directory and the sample workbook. Later presses keep the last file.
					If sExcelReportFileNameOpened = "" Then
						dlgOpenFile.InitialDirectory = System.IO.Directory.GetCurrentDirectory
						dlgOpenFile.FileName = "Calculator-OneBond.xls"
					End If
					sMsg = cmBold & "Demo Note:" & moddata.smFeed & "Multiple files may be listed." & moddata.smFeed & "For this program, a sample record is in" & moddata.smFeed & cmBold & dlgOpenFile.FileName & moddata.smFeed
					sMsg = sMsg & moddata.smFeed
					sMsg = sMsg & "To view the contents of a file, select ""Open a file""" & moddata.smFeed & moddata.smFeed
				End If
				If moddata.bmOkayToOpenAndImportAFile = False Then
					' The demo note is only shown in open mode; in import mode the same text is
					' handed to qfunOpenImport.
					If Not sMsg = "" Then qsubOK(sMsg, "Select a file")
					Dim OpenAFile As New ClassOpenAFile
					dlgOpenFile.Filter = OpenAFile.ClassOpenAFileBrowseFilters(2)
					dlgOpenFile.Title = "Open a file to launch Excel.exe"
					If dlgOpenFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
						sExcelReportFileNameOpened = dlgOpenFile.FileName
						Me.Cursor = Cursors.AppStarting
						Me.Refresh()
						qsubShell(dlgOpenFile.FileName, "", False)
						bTheFileWasImported = False
					End If
				Else
					Dim bTesting As Boolean = True ' True gives a test file, good for debugging.
					' False gives a close approximation of some other function result.
					
					Try
						Dim sUseSheet As String = ""
						alPastedArray = qfunOpenImport(Me, sMsg, dlgOpenFile, sExcelReportFileNameOpened, bTesting, sUseSheet, iMaxImportColumns)
						sExcelReportFileNameOpened = dlgOpenFile.FileName
						
						If alPastedArray.Count > 0 Then
							' While the flag is True, pfunPasteData returns without touching the
							' clipboard, so the imported rows survive psubF6. The flag is dropped
							' again at once.
							bTheFileWasImported = True
							psubF6()
							bTheFileWasImported = False
						End If
					Catch
						' Any import failure, including one inside psubF6, ends in a short message
						' box. The message box has its own guard so the handler cannot throw.
						bTheFileWasImported = False
						Try
							Me.Refresh()
							qsubOK("Could not import the file.", "Error")
						Catch
						End Try
					Finally
						bTheFileWasImported = False
					End Try
				End If
			Catch
				Try
					Me.Refresh()
					qsubOK("Could not open the file.", "Error")
				Catch
				End Try
			End Try
		End If
		' Cleared on every exit so that a later F6 paste reads the clipboard again.
		bTheFileWasImported = False
		Me.Cursor = Cursors.Default
		qsubMoveCursor(alMoveCursorArray)
	End Sub
	''' <summary>
	''' Returns True at once when bTheyPasted is False or a file import is in progress. Otherwise
	''' clipboard text is saved to smUSCcopyfile and read back into alPastedArray. On failure,
	''' alPastedArray is left empty, a hint is appended to sRTB2, and the result is False.
	''' </summary>
	Private Function pfunPasteData() As Boolean
		'****************************************************************************************************
		'Purpose: To populate the Paste Area RichTextBox with all data receive in the Clipboard object.  Re: ModAtoZData.modDatafunGetClipboardAndSaveToPasteFile
		'CALLED FROM: RichTextBox_KeyDown
		'Changes:
		'  02/21/2020 Original.
		'****************************************************************************************************
		If bTheyPasted = False Then
			pfunPasteData = True
			Exit Function
		End If
		If bTheFileWasImported = True Then
			pfunPasteData = True
			Exit Function
		End If
		alExcelFileNamesAndSheets = New System.Collections.ArrayList
		bThisIsSecondPass = False
		alPastedArray = New System.Collections.ArrayList
		qsubDoing(True, "Importing data") ' Data may not need this qPanel if clipboard does not have to be converted.
		Dim iKounter As Integer
		Dim bOkay As Boolean = True
		' Runs exactly once; a successful read leaves the function from inside the loop, so
		' reaching the loop end means failure.
		For iKounter = 1 To 1
			Dim sMsg As String = ""
			Try
				Dim MyiData As System.Windows.Forms.IDataObject = System.Windows.Forms.Clipboard.GetDataObject()
				If MyiData.GetDataPresent(DataFormats.Text) = False Then
					sMsg = "Clipboard contains other than text data." & moddata.smFeed
					sMsg = sMsg & "(one Clipboard serves ALL copy functions)" & moddata.smFeed
					bOkay = False
				End If
			Catch ex As Exception
				sMsg = ex.Message & moddata.smFeed
				bOkay = False
			End Try
			If bOkay = True Then
				' If saving the clipboard to the file fails, sMsg may be empty, and the user still
				' gets the "copy and paste again" hint below.
				bOkay = moddata.modDatafunGetClipboardAndSaveToPasteFile(smUSCcopyfile)
				If bOkay = True Then
					alPastedArray = moddata.modDataFunReadAnyFile(smUSCcopyfile, "Importing data")
					qsubDoing(False, "")
					pfunPasteData = bOkay
					Exit Function
				End If
			End If
			alPastedArray = New System.Collections.ArrayList
			sMsg = sMsg & moddata.smFeed & "Please copy data and paste again." & moddata.smFeed
			sRTB2 = sRTB2 & sMsg
			qsubDoing(False, "")
			Me.Refresh()
		Next iKounter
		' Extra guard so the busy panel is never left showing.
		If moddata.ModForm.qPanelDoing.Visible = True Then
			qsubDoing(False, "")
		End If
		pfunPasteData = bOkay
	End Function
	''' <summary>
	''' Writes two preset files. The first holds moddata.modPack, taken after the copy-row text and
	''' skip count are placed in samRecord(2) and (3). The second holds four values in a fixed
	''' order: CB1 as T/F, the ending fiscal month, CBJumpTo as T/F, and the skip count. Anything
	''' reading sQuarterFile must expect that order.
	''' </summary>
	Private Sub psubSaveInputData()
		samRecord(2) = TboxCopyRow.Text
		samRecord(3) = CStr(iSkipRows)
		Dim alSave As New System.Collections.ArrayList
		alSave.Add(moddata.modPack)
			
		moddata.modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alSave, True)
		
		alSave = New System.Collections.ArrayList
		If Me.CB1.Checked = True Then
			alSave.Add("T")
		Else
			alSave.Add("F")
		End If
		
		alSave.Add(CStr(iEndingFiscalMonth))
		
		If Me.CBJumpTo.Checked = True Then
			alSave.Add("T")
		Else
			alSave.Add("F")
		End If
		alSave.Add(CStr(iSkipRows))
		moddata.modDatasubSaveAnyFileNew(sQuarterFile, "Input Data", alSave, True)
		
	End Sub
	
	''' <summary>
	''' Builds the F1 help text with the cmBold/cmGreen markers. The demo steps appear only when
	''' bShortFile is set, and the import paragraphs only when file import is enabled. The EIR
	''' section comes from PfunModVALRERELDocF("F02").
	''' </summary>
	Private Function pfunRTB1Text() As String
		'****************************************************************************************************
		'Changes:
		'  02/02/2018 Original.
		'****************************************************************************************************
		Dim sMsg As String
		sMsg = cmBold & cmGreen & ModDocVALREREL.modfunUSCname(smUSCchoice) & moddata.smFeed
		If bShortFile = True Then
			sMsg = sMsg & moddata.smFeed
			sMsg = sMsg & cmBold & "Demo Note:" & moddata.smFeed
			sMsg = sMsg & "     The demo restricts Par to $5,000,000.00." & moddata.smFeed
			sMsg = sMsg & "     Other data values have no restrictions." & moddata.smFeed
		End If
		sMsg = sMsg & moddata.smFeed
		If bShortFile = True Then
			sMsg = sMsg & cmBold & cmGreen & "Running the demo ...." & moddata.smFeed
			sMsg = sMsg & "     1) Press ""F7"" or click the ""Open Excel F7"" icon along top row." & moddata.smFeed
			If moddata.bmOkayToOpenAndImportAFile = True Then
				sMsg = sMsg & "      You can Import a file or Open a file." & moddata.smFeed
				sMsg = sMsg & "           Open:  If you Open the file, you can view the worksheet, highlight all records, copy records and paste to this software screen." & moddata.smFeed
			Else
				sMsg = sMsg & "     2) Open worksheet file." & moddata.smFeed
				sMsg = sMsg & "     3) Copy the entire worksheet." & moddata.smFeed
				sMsg = sMsg & "     4) On this screen, press ""F6"" or click the ""Paste F6"" icon." & moddata.smFeed
			End If
			If moddata.bmAllocate = True Then
				sMsg = sMsg & "     To Allocate, place an Allocation Method anywhere in a general ledger account number Column." & moddata.smFeed
			End If
			sMsg = sMsg & moddata.smFeed
		End If
		sMsg = sMsg & moddata.smFeed
		' Uses the labels' current captions so the help matches the buttons on screen.
		sMsg = sMsg & cmBold & Trim(LabelF7.Text) & moddata.smFeed
		sMsg = sMsg & "Click to browse for a file and open Excel or other file types." & moddata.smFeed
		If moddata.bmOkayToOpenAndImportAFile = True Then
			sMsg = sMsg & "     Once opened, highlight and copy data, then paste to this screen." & moddata.smFeed
			sMsg = sMsg & "Import:" & moddata.smFeed
			sMsg = sMsg & "     You can also Import a file directly without using copy/paste." & moddata.smFeed
			sMsg = sMsg & "     If an Excel file contains multiple worksheets, you will be asked which worksheet to import." & moddata.smFeed
			sMsg = sMsg & "     Non Excel files (tab delimited), can also be imported.  Select a file name with an extension that doesn't begin with ""xl"", such as "".txt"" indicating a text file." & moddata.smFeed
		End If
		sMsg = sMsg & moddata.smFeed
		sMsg = sMsg & moddata.smFeed
		sMsg = sMsg & cmBold & Trim(LabelF6.Text) & moddata.smFeed
		sMsg = sMsg & "Importing records using copy/paste." & moddata.smFeed
		sMsg = sMsg & "     If you have highlighted and copied worksheet records, press ""F6"" or click """ & Trim(LabelF6.Text) & """ to paste them to the software import screen and populate the listing." & moddata.smFeed
		
		sMsg = sMsg & moddata.smFeed
		sMsg = sMsg & cmBold & "After importing:" & moddata.smFeed
		sMsg = sMsg & "     Totals for Changes will be provided." & moddata.smFeed
		sMsg = sMsg & "     The system will calculate an effective interest rate and prepare the amortization schedule." & moddata.smFeed
		
		sMsg = sMsg & moddata.smFeed
		sMsg = sMsg & cmBold & "Notes:" & moddata.smFeed
		sMsg = sMsg & "Schedule column D" & moddata.smFeed
		sMsg = sMsg & "     Final recognition amount is the remaining premium or discount deferral balance, which is not necessarily the difference between columns C and E, explaining why C, D and E totals may not foot." & moddata.smFeed
		sMsg = sMsg & moddata.smFeed
		sMsg = sMsg & "After importing, results can be:" & moddata.smFeed
		sMsg = sMsg & "     Viewed" & moddata.smFeed
		sMsg = sMsg & "     Sent to a printer" & moddata.smFeed
		sMsg = sMsg & "     Copied to Excel" & moddata.smFeed
		sMsg = sMsg & moddata.smFeed
		sMsg = sMsg & cmBold & "View" & moddata.smFeed
		sMsg = sMsg & cmItalic & cmFont08 & "(at top of screen)" & moddata.smFeed
		sMsg = sMsg & "Click ""View"" to set:" & moddata.smFeed
		sMsg = sMsg & "     Font size" & moddata.smFeed
		sMsg = sMsg & "     Font selection" & moddata.smFeed
		sMsg = sMsg & "     The number of ""blank"" rows to appear between major categories on a schedule to allow for easier viewing." & moddata.smFeed
		sMsg = sMsg & moddata.smFeed
		sMsg = sMsg & cmBold & "EIR Effective Interest Rate" & moddata.smFeed
		sMsg = sMsg & ModDocVALREREL.PfunModVALRERELDocF("F02")
		sMsg = sMsg & moddata.smFeed
		
		pfunRTB1Text = sMsg
	End Function
	Private Function pfunRTB2Text() As String
		'****************************************************************************************************
		'Purpose: Prepare the RTB2 text for the paste/import error and information display.
		'Changes:
		'  08/20/2007 Original.
		'****************************************************************************************************
		RTB2.Clear()
		' Besides returning the header, this clears RTB2 as a side effect; callers append results
		' after it.
		pfunRTB2Text = "Import results ...." & moddata.smFeed
	End Function
	Private Function pfunRTB2TextOnOpening() As String
		'****************************************************************************************************
		'Purpose: Prepare the RTB2 text for the message displayed when the Import function is opened.
		'Changes:
		'  08/20/2007 Original.
		'****************************************************************************************************
		Dim sMsg As String = "Import results, including any errors, will be displayed here." & moddata.smFeed
		sMsg = sMsg & moddata.smFeed
		pfunRTB2TextOnOpening = sMsg
	End Function
	''' <summary>
	''' Returns all problems joined with smFeed, so an empty result means the input is valid. It
	''' also sets dprincipal, dnoterate, dpayment and ddeferral and fills samRecord slots. bPassOne
	''' selects the column letters in messages (B/C/D/F against J/K/M). On pass one it also
	''' validates the purchase date and derives the premium or discount; pass two instead works out
	''' an adjustment against samRecord(8).
	''' </summary>
	Private Function pfuntesttextboxes(ByVal bPassOne As Boolean, ByVal bPurchasePercentOK As Boolean) As String
		'****************************************************************************************************
		'Purpose: Check the Input data entered by the user on the screen.
		'Changes:
		'  08/23/2018 Added bPurchasePercentOK. BD-113
		'  08/07/2007 Original.
		'****************************************************************************************************
		Dim sError As String = ""
		' Reset on each call so that no earlier override carries into this validation.
		dEIRoverride = 0
		'Preparation tests:
		Try
			' An unparsable value becomes the -1 sentinel and is reported below, as is a typed
			' negative. In demo mode, any par other than exactly 5,000,000.00 is rejected.
			dprincipal = CDbl(sPrincipalBox)
			samRecord(2) = Format(dprincipal, "#,##0.00")
			If bShortFile = True Then
				If dprincipal < 5000000.0# Then sError = sError & " For demo only, Par must be 5,000,000.00" & moddata.smFeed
				If dprincipal > 5000000.0# Then sError = sError & " For demo only, Par must be 5,000,000.00" & moddata.smFeed
			End If
		Catch
			dprincipal = -1
		End Try
		If dprincipal < 0 Then
			If bPassOne = True Then
				sError = sError & "Invalid column B " & saFName(2) & ": " & sPrincipalBox & moddata.smFeed
			Else
				sError = sError & "Invalid column J " & saFName(2) & ": " & sPrincipalBox & moddata.smFeed
			End If
		End If
		Try
			dnoterate = CDbl(sNoteRateBox)
			samRecord(1) = Format(dnoterate, "#0.00000")
		Catch
			dnoterate = -1
		End Try
		If dnoterate < 0 Then
			sError = sError & "Invalid " & saFName(1) & ": " & sNoteRateBox & moddata.smFeed
		End If
		Dim sColumn As String = ""
		Dim i As Integer = 0
		If bPassOne = True Then
			' modTestDateFast reports failure through imError. The code is kept in i and imError
			' is cleared before the message is built, so later date checks start clean. On pass
			' two the purchase date is copied without checking.
			samRecord(3) = modTestDateFast(sPurchaseDateBox)
			i = imError
			sColumn = saFName(3) & " in column B"
			If imError <> 0 Then
				imError = 0
				sError = sError & "Invalid Column C " & sColumn & ": " & sPurchaseDateBox & moddata.smFeed & "   " & modErrorMessage(i) & moddata.smFeed
			Else
				samRecord(3) = ChangeToMDY(samRecord(3))
			End If
		Else
			samRecord(3) = sPurchaseDateBox
		End If
		samRecord(22) = modTestDateFast(sMatDateBox)
		i = imError
		If imError <> 0 Then
			sColumn = saFName(22) & " in column D"
			If bPassOne = False Then
				sColumn = saFName(32) & " in column K"
			End If
			imError = 0
			sError = sError & "Invalid " & sColumn & ": " & sMatDateBox & modErrorMessage(i) & moddata.smFeed
		Else
			samRecord(22) = ChangeToMDY(samRecord(22))
		End If
		If sError = "" Then
			' Only runs when nothing has failed yet, so both dates parsed. The two dates are
			' compared through modDateYYYY, and a purchase value above the maturity value is
			' rejected.
			If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
				sColumn = saFName(22) & " in column D"
				If bPassOne = False Then
					sColumn = saFName(32) & " in column K"
				End If
				imError = 0
				sError = sError & sColumn & " must be greater than " & saFName(3) & "." & moddata.smFeed
				sError = sError & "   " & sPurchaseDateBox & " TO " & sMatDateBox & moddata.smFeed
			End If
		End If
		'Check purchase price has a value:
		Try
			dpayment = CDbl(sPurchasePricebox)
			' dpayment 0.00    should pass. (treat purchase price as par)
			' dpayment >=100.00 is a % = 100% (treat purchase price as par)
			' dpayment <100.00  is a % (treat purchase price as % of par)
			If dpayment > 0 Then
				If sError = "" Then
					If bPassOne = True Then
						' On pass one with percentages allowed, a value under 200 is a percent of
						' par. Example: par 1,000,000 and price 98.5 give dpayment 985,000 with
						' samRecord(28) = "98.50000". A value of 100 maps straight to par.
						If dpayment < 200 And bPurchasePercentOK = True Then
							samRecord(28) = Format(dpayment, "#0.00000")
							'convert purchase % to dollars given par J
							If dpayment = 100.0# Then
								dpayment = dprincipal ' handles the 100.00% case
							Else
								dpayment = dprincipal * (dpayment / 100)
							End If
						Else
							' Otherwise the value is dollars and the percent is derived: 1,020,000
							' / 1,000,000 * 100 gives "102.00000". The explicit throw is needed
							' because Double division by zero returns infinity instead of raising
							' an error.
							Try
								If dprincipal = 0 Then Throw New DivideByZeroException()
								samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
							Catch
								sColumn = saFName(28) & " in column F"
								If bPassOne = False Then
									sColumn = saFName(34) & " in column M"
								End If
								sError = sError & "Invalid " & sColumn & " " & sPurchasePricebox & moddata.smFeed
								sError = sError & "   Can not determine a %" & moddata.smFeed
							End Try
						End If
						samRecord(27) = Format(dpayment, "#,##0.00")
						' Discount goes in slot 4 and premium in slot 5, with D or P in slot 6.
						' Example: par 1,000,000 and price 985,000 give "15,000.00" and "D". When
						' price equals par, both stay "0.00" and slot 6 keeps its earlier value.
						samRecord(4) = "0.00"
						samRecord(5) = "0.00"
						If dprincipal > dpayment Then
							samRecord(4) = Format(dprincipal - dpayment, "#,##0.00")
							samRecord(6) = "D" '+/-
						End If
						If dpayment > dprincipal Then
							samRecord(5) = Format(dpayment - dprincipal, "#,##0.00")
							samRecord(6) = "P" '+/-
						End If
					Else
						' Par will be 0 on bPurchasePercentOK = false.
						If dprincipal = 0 Then
							sError = sError & "Column J " & sOutRow1(9) & " is zero but column M " & sOutRow1(12) & " is: " & sPurchasePricebox & moddata.smFeed
						End If
					End If
				End If
			Else
				' A price of zero or less lands here. On pass two, zero means the price equals
				' par; a negative price is reported below.
				If bPassOne = False Then
					' Pass 2: If payment is 0.00 then payment = new principal.
					If dpayment = 0 Then
						dpayment = dprincipal
					End If
				End If
			End If
		Catch
			dpayment = -1
		End Try
		If dpayment < 0 Then
			If bPassOne = True Then
				sError = sError & "Invalid column F " & saFName(27) & ": " & sPurchasePricebox & moddata.smFeed
			Else
				' On pass two a bad price is only reported when par itself parsed, avoiding a
				' second message for the same row.
				If dprincipal >= 0 Then
					sError = sError & "Invalid column M " & saFName(34) & ": " & sPurchasePricebox & moddata.smFeed
				End If
			End If
		End If
		If sError = "" Then
			' Determine income, expense field entries, if any, for passone = true.
			If bPassOne = True Then
				samRecord(19) = samRecord(6) 'strictly, not necessary unchanged if buy/sell dates are used.
				samRecord(14) = "1" 'byPurDate = 1
				'Create bogus records for other chunks of pack not used:
				samRecord(24) = "0.00"
				
				'Set affect for sugdeferral, calculated later:
				dincome = CDbl(samRecord(4))
				dexpense = CDbl(samRecord(5))
				dadjustedprincipal = (dprincipal - dincome) + dexpense
				ddeferral = dincome - dexpense
				If ddeferral < 0 Then ddeferral = ddeferral * -1
				samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
				
				'block 27 must always have a value in order to compare to values in block 21.
				'See modpostprocessing.modpostold
				samRecord(25) = "0.00"
				samRecord(8) = Format(ddeferral, "#,##0.00")
				samRecord(26) = samRecord(8)
				'sugdeferral is same as samRecord(26) except has a decimal between dollars and cents.
			Else
				' Pass two measures the deferral as the absolute difference between samRecord(2)
				' and the price. The adjustment is samRecord(8) minus that amount, so slot 8 must
				' already hold a number, or CDbl raises an error here. Example: slot 2
				' "1,000,000.00", price 990,000 and slot 8 "15,000.00" give a deferral of
				' 10,000.00 and an adjustment of 5,000.00.
				samRecord(29) = Format(dpayment, "#,##0.00")
				ddeferral = CDbl(samRecord(2)) - CDbl(samRecord(29))
				If ddeferral < 0 Then ddeferral = ddeferral * -1
				samRecord(26) = Format(ddeferral, "#,##0.00")
				'calculate an adjustment (if any) such as commission cost to reflect effective interest rate.
				Dim dadjust As Double
				dadjust = 0
				dadjust = CDbl(samRecord(8)) - ddeferral
				
				samRecord(25) = Format(dadjust, "#,##0.00")
			End If
		End If
		pfuntesttextboxes = sError
	End Function
	
	Private Sub psubdisplayerror(ByVal serror As String)
		' An empty error string still produces a generic message, so the user never sees a blank
		' error box.
		If serror = "" Then serror = "A result could not be obtained based on the Input data."
		qfunMsgBox(serror, "Error", "O", "O", "")
	End Sub
	Private Sub psubEscape()
		' Escape behaves exactly like the close action.
		psubclose()
	End Sub
	Private Sub psubclose()
		Me.Close()
	End Sub
	Private Sub psubF1()
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		' Shows the text from pfunRTB1Text in the quick help panel and then returns focus to the
		' function-key labels.
		moddata.ModForm.qsubQuickHelp(pfunRTB1Text)
		moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub FormVALREREL59_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' The window title comes from column 4 of the current company's row in samCompanies.
		Me.Text = ModCustomer.samCompanies(ModCustomer.imCompanyNumber, 4)
		qsubSetFormSizes(Me)
		
		ModCustomer.salPage = New System.Collections.ArrayList
		' Every top-level control is handed to qsubSetControls through salPage, and salPage is
		' emptied again afterwards.
		ModCustomer.salPage.AddRange(Controls)
		moddata.ModForm.qsubSetControls(ModCustomer.salPage)
		
		ModCustomer.salPage = New System.Collections.ArrayList
		
		iKeepMyFormHeight = moddata.iMyFormHeight
		
		With PanelScreens
			.Top = 0
			.Left = 0
		End With
		ModColor.psubModColorBlueFade(Me, PanelScreens)
		ModListView.alMLVColumnNames = New System.Collections.ArrayList
		With Panel1
			' Panel1 fills the space below RTB1. Example: RTB1 at top 40 with height 200 and a
			' form height of 700 gives Top 242 and Height 454.
			.Top = RTB1.Top + RTB1.Height + 2
			.Height = moddata.iMyFormHeight - (Panel1.Top + 4)
		End With
		
		Dim bAllowAllocate As Boolean
		bAllowAllocate = moddata.bmAllocate
		LabelF5.Visible = False
		' The order here is the order used by qsubMoveCursor. F5 is hidden above and left out of
		' the list.
		alMoveCursorArray = New System.Collections.ArrayList
		With alMoveCursorArray
			.Add(LabelF1)
			.Add(LabelF2)
			.Add(LabelF3)
			.Add(LabelF4)
			.Add(LabelF6)
			.Add(LabelF7)
		End With
		LabelF11.Visible = False
		CBFontSize.Visible = False
		
		Dim i As Integer
		For i = 0 To alMoveCursorArray.Count - 1
			Dim lbl As Label : lbl = alMoveCursorArray(i)
			modLabelInit(lbl, 0, True, Trim(lbl.Text), "", True)
		Next i
		
		With ToolTip1
			.SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
			.SetToolTip(CBJumpTo, " If checked, the display will ""jump to"" and display the row for the current month. ")
			.SetToolTip(LabelF2, " Click to preview and print the schedule. ")
			.SetToolTip(LabelF3, " Click to copy schedule and paste elsewhere, such as to an Excel worksheet. ")
			.SetToolTip(CB1, " Check to have the schedule generate totals for each fiscal year quarter and annual period. ")
			.SetToolTip(LabelFiscal, " Set your fiscal year ending period so the schedule can generate appropriate quarterly and annual totals. ")
			.SetToolTip(CBFiscalMonth, .GetToolTip(LabelFiscal))
			.SetToolTip(LabelF4, " Click to close this screen. ")
			.SetToolTip(LabelF6, " Click when ready to paste data copied from a worksheet. ")
		End With
		
		Select Case smUSCchoice
			' Choices 9, 10 and 11 set sPD to "EI"; other choices keep whatever value sPD already
			' has.
			Case "9", "10", "11"
				sPD = "EI"
		End Select
		
		Dim sVALREREL As String
		sVALREREL = "40"
		LabelF7.Visible = True
		If bShortFile = True Then
			' The "#" in the layout file pattern becomes "40". When that file is missing, the name
			' is cleared and bOurExcelFileExists is set to False.
			sExcelFileName = smVALRERELExcelLayoutFile.Replace("#", sVALREREL)
			If System.IO.File.Exists(sExcelFileName) = False Then bOurExcelFileExists = False : sExcelFileName = "" Else bOurExcelFileExists = True
		End If
		ToolTip1.SetToolTip(LabelF7, " Click to open an Excel file. ")
		psubMyMainMenu()
		psubInitialize()
		
		ModColor.alModColorChangeFontsForTheseForms = New System.Collections.ArrayList
		ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
		ModColor.psubModColorSetFontSizes()
		
		' Any failure while maximizing is ignored so that loading can finish.
		Try
			Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
		Catch ex As Exception
		End Try
		
		Label1.Visible = False
		
		' Set only after all setup above has run.
		bIAmLoaded = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
	End Sub
End Class
