' Sets up a report form's calculation period, picks matching history files, handles month-end
' reminder notes and the journal voucher display setting, and runs a report as a list of task
' codes. The YYYYMM values in sCalcDate1/sCalcDate2 become MM/dd/yyyy text in
' tboxCalcFrom/tboxCalcThru, and the year and month in tboxCalcFrom are used to find history
' files. psubDoReports copies the thru and from dates into amCF(1) and amCF(2), then runs each
' task in order, starting with psubReadMaster for "RE". Failures pass through the shared imError
' and sReportError, and bmCancelPBar ends the task loop.
Option Strict Off
Option Explicit On
Partial Public Class FormReportU04
	Inherits MasterForm
	
	
	Private Sub psubDisplayNewCalcDates()
		
		' Characters 0-3 of the YYYYMM value are the year and 4-5 are the month.
		lblCalcDate1.Text = modFunGetAlphaMonth(sCalcDate1.Substring(4, 2)) & " " & sCalcDate1.Substring(0, 4)
		lblCalcDate2.Text = modFunGetAlphaMonth(sCalcDate2.Substring(4, 2)) & " " & sCalcDate2.Substring(0, 4)
		
		tboxCalcFrom.Text = sCalcDate1.Substring(4, 2) & "/01/" & sCalcDate1.Substring(0, 4)
		
		' Day 28 exists in every month, so this string is only used to get the month and year for
		' DaysInMonth. For example, "202402" gives "02/28/2024", DaysInMonth(2024, 2) returns 29,
		' and the thru box shows "02/29/2024".
		Dim sDate As String = sCalcDate2.Substring(4, 2) & "/28/" & sCalcDate2.Substring(0, 4)
		Dim lLastDay As Long = System.DateTime.DaysInMonth(sDate.Substring(6, 4), sDate.Substring(0, 2))
		' Rebuilds the date as "MM/", the zero-filled last day, then "/yyyy". Substring(5,5) is
		' the "/yyyy" part.
		tboxCalcThru.Text = sDate.Substring(0, 3) & modZeroFill(CStr(lLastDay), 2) & sDate.Substring(5, 5)
		
		Dim lTime As Long = modCalcTime(modGetDate(tboxCalcFrom.Text, True), modGetDate(tboxCalcThru.Text, True), 1)
		' Adds 1 to the difference so that a period covering a single month shows as 1.
		lTime = lTime + 1
		
		lblMonths.Text = CStr(lTime)
		' A report that can't have multiples always exports one month, even when the period covers
		' several.
		If bThisReportCanHaveMultiples Then
			iExportCalculateMonths = lTime
		Else
			iExportCalculateMonths = 1
		End If
		' A one-month period uses the panel's normal colours. A longer period is shown with the
		' NOTIFY colour.
		If lTime = 1 Then
			lblMonths.Text = lblMonths.Text & " mo"
			lblMonths.BackColor = PanelCalc.BackColor
			lblMonths.ForeColor = PanelCalc.ForeColor
		Else
			lblMonths.Text = lblMonths.Text & " mos"
			psubModColorSetAControlColor(lblMonths, "NOTIFY")
		End If
		
	End Sub
	
	Private Sub psubDisplayDays()
		
		Dim lTime As Double = - 1
		Try 
			' The count includes both end days. For example, 03/01 to 03/31 gives 30 + 1 = 31
			' days.
			lTime = DateDiff(DateInterval.Day, CDate(tboxCalcFrom.Text), CDate(tboxCalcThru.Text))
			lTime = lTime + 1
		Catch
			lTime = - 1
		End Try
		
		' If either date can't be parsed the value is -1. If the thru date is before the from date
		' it is 0 or less. Both cases show "Invalid period".
		If lTime > 0 Then
			lblMonths.Text = CStr(lTime) & modfunPlural(CInt(lTime), " Day", " Days")
		Else
			lblMonths.Text = "Invalid period"
		End If
		
	End Sub
	
	Private Sub psubPanelHistoryVisible()
		
		' Starts from the master defaults, so a month with no history match falls back to the
		' master cost-center and method names and to no history file.
		sHistoryFileName = ""
		sHistoryCostCenterFileName = smMasterCostCenters
		sHistoryMethodsFileName = smMasterMethodNames
		
		If bmCreateHistory Then
			
			If alHistoryFiles.Count > 0 Then
				
				Dim sDate As String = tboxCalcFrom.Text
				' The search key is yyyy + MM from the from date, followed by sqFileMaster. The
				' first list entry containing it, ignoring case, is used.
				Dim sSearch As String = sDate.Substring(6, 4) & sDate.Substring(0, 2) & sqFileMaster
				
				Dim s As String
				Dim i As Integer
				For i = 0 To alHistoryFiles.Count - 1
					s = CStr(alHistoryFiles(i))
					If InStr(s, sSearch, CompareMethod.Text) > 0 Then
						sHistoryFileName = s
						Exit For
					End If
				Next 
				
				' Method and cost-center history files are only looked up when allocating. The
				' cost-center lookup runs only if a method file was found, so if there is no
				' method history the cost centers stay on the master name.
				If bmAllocate Then
					Dim bFoundMethod As Boolean = False
					sDate = tboxCalcFrom.Text
					sSearch = sDate.Substring(6, 4) & sDate.Substring(0, 2) & smMasterMethodNames
					
					For i = 0 To alHistoryFiles.Count - 1
						s = CStr(alHistoryFiles(i))
						If InStr(s, sSearch, CompareMethod.Text) > 0 Then
							sHistoryMethodsFileName = s
							bFoundMethod = True
							Exit For
						End If
					Next 
					If bFoundMethod Then
						sDate = tboxCalcFrom.Text
						sSearch = sDate.Substring(6, 4) & sDate.Substring(0, 2) & smMasterCostCenters
						
						For i = 0 To alHistoryFiles.Count - 1
							s = CStr(alHistoryFiles(i))
							If InStr(s, sSearch, CompareMethod.Text) > 0 Then
								sHistoryCostCenterFileName = s
								Exit For
							End If
						Next 
					End If
				End If
			End If
			
			' The history panel is shown only when a history file for the from month exists.
			If Trim(sHistoryFileName) <> "" Then
				
				If bAuditReport Or bAuditRecap Then
					RB1.Visible = False
					RB2.Visible = False
				End If
				
				PanelHistory.Visible = True
				psubModColorContrast(PanelCalc, PanelHistory)
				PanelCalc.TabStop = False
				RB1.TabStop = False
				RB2.TabStop = False
				PanelCalc.Height = 70
				PanelCalc.BorderStyle = System.Windows.Forms.BorderStyle.None
				
			Else
				
				PanelHistory.Visible = False
				' When the panel is hidden, PanelCalc grows by the panel's height to fill the
				' space it would have used.
				PanelCalc.Height = 70 + PanelHistory.Height
				PanelCalc.BorderStyle = System.Windows.Forms.BorderStyle.None
				
			End If
			
		End If
		
		' These label colours are set even when bmCreateHistory is off.
		lblCalcFrom.BackColor = PanelCalc.BackColor
		lblCaclThru.BackColor = PanelCalc.BackColor
		
	End Sub
	
	Friend Function pfunHistory1() As String
		pfunHistory1 = "H01"
	End Function
	
	Private Function pfunHistory2() As String
		pfunHistory2 = "H02"
	End Function
	
	Private Function pfunHistory3() As String
		pfunHistory3 = ""
	End Function
	
	Private Sub psubOpenNotes()
		
		' Notes are only loaded at end of month, one notes file per company number.
		If bEOM Then
			Dim sToolTip As String = " Enter reminder notes of any kind. "
			ToolTip1.SetToolTip(LblNotes, sToolTip)
			ToolTip1.SetToolTip(TboxNotes, sToolTip)
			LblNotes.Text = "If you need to do something beforehand, enter a reminder note:"
			
			Dim sFilename As String = "Notes" & imCompanyNumber & ".txt"
			Dim alNotes As New System.Collections.ArrayList
			alNotes = modDataFunReadAnyFile(sFilename, "Monthly Posting Notes")
			
			TboxNotes.Text = ""
			Try 
				Dim i As Integer
				For i = 0 To alNotes.Count - 1
					' Each stored line is added back with smFeed after it. psubSaveNotes later
					' writes the whole box text as one item.
					TboxNotes.Text = TboxNotes.Text & CStr(alNotes(i)) & smFeed
				Next 
			Catch
				TboxNotes.Text = ""
			End Try
			
			' Cleared once the box has been filled. psubSaveNotes only asks to save when this flag
			' is set.
			bDidNotesChange = False
			
			With LblNotes
				' Places the notes label and box below PanelHistory, as wide as the history and
				' fields panels together.
				.Left = PanelHistory.Left
				.Top = PanelHistory.Top + PanelHistory.Height + 40
				.Width = PanelHistory.Width + PanelFields.Width - 10
				.Visible = True
				.BringToFront()
			End With
			
			With TboxNotes
				.Left = LblNotes.Left
				.Top = LblNotes.Top + LblNotes.Height + 2
				.Width = LblNotes.Width
				.Height = 200
				.Visible = True
				.BringToFront()
			End With
			
		End If
		
	End Sub
	
	Private Sub psubSaveNotes()
		
		If bEOM And bDidNotesChange Then
			
			If qfunMsgBox("Save Notes change?", "Notes file has changed", "YN", "Y", "") = "Y" Then
				
				Dim sFilename As String = "Notes" & imCompanyNumber & ".txt"
				Dim alNotes As New System.Collections.ArrayList
				alNotes.Add(TboxNotes.Text)
				
				modDatasubSaveAnyFile(sFilename, "Monthly Posting Notes", alNotes, False)
			End If
			' The flag is cleared whether or not the user chose to save, so each change triggers
			' the prompt only once.
			bDidNotesChange = False
		End If
		
	End Sub
	
	Private Sub psubGetJVDisplay()
		
		Dim sJvDisplayArray As New ArrayList
		Dim sChoice As String = ""
		Dim iChoice As Integer = 0
		
		' Reads the stored choice. If the file is empty, the current flags are written as the
		' default and the file is read again. After a second empty read the loop stops and keeps
		' the default it just wrote, so the file is written at most twice.
		Do 
			
			sJvDisplayArray = modDataFunReadAnyFileNew(sJVFormat, "Journal Voucher Display")
			If sJvDisplayArray.Count <> 0 Then Exit Do
			
			' Code "0" means neither flag is set, "1" means bmJournalIsRecords, and "2" means
			' bmJournalBoth.
			sChoice = "0"
			If bmJournalIsRecords Then sChoice = "1"
			If bmJournalBoth Then sChoice = "2"
			sJvDisplayArray = New ArrayList
			sJvDisplayArray.Add(sChoice)
			modDatasubSaveAnyFile(sJVFormat, "Journal Voucher Display", sJvDisplayArray, True)
			
			iChoice = iChoice + 1
			If iChoice > 1 Then Exit Do
			
		Loop 
		
		
		sChoice = CStr(sJvDisplayArray(0))
		' Any value other than "1" or "2" falls back to subtotals. This leaves at most one of the
		' two flags set.
		Select Case sChoice
			Case "1"
				bmJournalIsRecords = True
				bmJournalBoth = False
			Case "2"
				bmJournalBoth = True
				bmJournalIsRecords = False
			Case Else
				bmJournalIsRecords = False
				bmJournalBoth = False
		End Select
		
		
	End Sub
	
	Private Sub psubSetJVDisplay(ByVal bThreadActive As Boolean)
		
		Dim sMsg As String = ""
		' The demo note is only added when the call runs under the progress-bar thread on a short
		' (demo) file.
		If bThreadActive And bShortFile Then
			sMsg = "Demo note:" & smFeed
			sMsg = sMsg & "The Journal Voucher display format is set using the Report Options screen File menu." & smFeed
			sMsg = sMsg & cmItalic & cmFont08 & "(a live system uses the selected format whereas the demo allows you to view formats and select one at this point)" & smFeed
		End If
		
		sMsg = sMsg & smFeed
		sMsg = sMsg & cmBold & "Current display choice:" & smFeed & "    "
		Dim sChoice1 As String = "Postings and offsets are general ledger subtotals."
		Dim sChoice2 As String = "A separate posting is created for each record.  Offsets are general ledger subtotals."
		Dim sChoice3 As String = "A separate posting is created for each record and its offset."
		If Not bmJournalIsRecords And Not bmJournalBoth Then sMsg = sMsg & sChoice1 & smFeed
		If bmJournalIsRecords Then sMsg = sMsg & sChoice2 & smFeed
		If bmJournalBoth Then sMsg = sMsg & sChoice3 & smFeed
		sMsg = sMsg & smFeed
		sMsg = sMsg & "Double click a desired Journal Voucher display format"
		' The "Cancel to retain current choice" text is only added when not under the thread.
		' There, cancelling just leaves the current setting unchanged.
		If Not bThreadActive Then sMsg = sMsg & " (Cancel to retain current choice)." & smFeed Else sMsg = sMsg & "." & smFeed
		sMsg = sMsg & smFeed
		
		sMsg = sMsg & cmChar
		sMsg = sMsg & "Transaction count" & cmChar
		sMsg = sMsg & "150" & cmChar
		sMsg = sMsg & "Display" & cmChar
		sMsg = sMsg & "10"
		
		' The options are listed as Fewest, More, Most, in the same order as the stored codes 0,
		' 1, 2. The list is filled only for the option box call and reset straight after it.
		alFormOptionArray = New System.Collections.ArrayList
		alFormOptionArray.Add("Fewest" & cmChar & sChoice1)
		alFormOptionArray.Add("More" & cmChar & sChoice2)
		alFormOptionArray.Add("Most" & cmChar & sChoice3)
		
		Dim sChoice As String = ""
		If bThreadActive Then
			sChoice = ModForm.qfunOptionBox(FPBarForm, sMsg, "Journal Voucher display option", "C", "C", "", True)
			alFormOptionArray = New System.Collections.ArrayList
		Else
			sChoice = ModForm.qfunOptionBox(Me, sMsg, "Journal Voucher display option", "C", "C", "", True)
			alFormOptionArray = New System.Collections.ArrayList
			If sChoice = "C" Then Exit Sub
		End If
		
		' Under the thread, cancelling sets bmCancelPBar, which stops psubDoReports after the
		' current task.
		If sChoice = "C" Then
			bmCancelPBar = True
			Exit Sub
		End If
		
		Dim iChoice As Integer
		Try 
			' The chosen option is read from smHelpDescription as a number. Anything that isn't an
			' integer from 0 to 2 is ignored and the saved setting stays as it was.
			sChoice = smHelpDescription
			iChoice = CInt(sChoice)
			If iChoice >= 0 And iChoice <= 2 Then
				sChoice = CStr(iChoice)
				Dim sJVDisplay As New System.Collections.ArrayList
				sJVDisplay.Add(sChoice)
				modDatasubSaveAnyFile(sJVFormat, "Journal Voucher Display", sJVDisplay, True)
				' Reads the file back so the two flags are set from what was just saved.
				psubGetJVDisplay()
			End If
		Catch
			iChoice = 0
		End Try
		
	End Sub
	
	Friend Sub psubDoReports()
		
		' amCF is rebuilt with 15 slots. Slot 1 holds the thru date and slot 2 the from date, both
		' in MDY form. psubReadMaster relies on this order.
		ReDim amCF(14)
		amCF(1) = ChangeToMDY(tboxCalcThru.Text)
		amCF(2) = ChangeToMDY(tboxCalcFrom.Text)
		
		Dim sTaskList As String
		' The task list is the third column of the first report row, upper-cased, with codes
		' separated by spaces. For example, "RE00 CW01 PW02" splits into "RE" item 0, "CW" item 1
		' and "PW" item 2.
		sTaskList = UCase(samReports(0, 2))
		
		If CBExportReport.Checked Then
			' ER has no action in the Select below.
			sTaskList = sTaskList & " ER00"
		End If
		
		Dim sTaskArray() As String = Split(sTaskList, " ", -1, CompareMethod.Text)
		
		Dim sTask1 As String
		Dim sTask2 As String
		
		Dim iTaskItemNumber As Integer
		
		' iTaskNumber is a shared field rather than a local variable, so psubReadMaster can move
		' it forward to skip the next task.
		For iTaskNumber = 0 To UBound(sTaskArray)
			sTask1 = sTaskArray(iTaskNumber).Substring(0, 2)
			sTask2 = sTaskArray(iTaskNumber).Substring(2)
			bColumnsShifted = False
			Try 
				iTaskItemNumber = CInt(sTask2)
			Catch
				' If the characters after the two-letter code aren't numeric, the preset number
				' becomes 0.
				iTaskItemNumber = 0
			End Try
			' Codes with empty branches (ER, CP, EW, FP, FE, AR, A2) do nothing here.
			Select Case sTask1
				Case "ER"
					
				Case "CP"
					
				Case "RE"
					
					Call psubReadMaster()
					If imError > 0 Then
						If imError = 101 Then
							sReportError = "There was a problem unpacking the number of fields in the first record."
						ElseIf imError = 102 Then 
							sReportError = modDatafunMasterRecordsLackFields()
						ElseIf imError = 103 Then 
						Else
							Call psubReportError("A problem occurred during the Read Master File routine.")
						End If
						Exit For
					End If
					' Index 0 is not treated as a data record, because psubReadMaster unpacks
					' almRecords(1) as the first record. This means fewer than two entries counts
					' as an empty file.
					If imTotalRecords < 2 Then
						imError = 1
						sReportError = "There are no records in the Master File."
						Exit For
					End If
					
				Case "SA"
					Call psubSaveMaster()
				Case "CW"
					Call psubCreateWork(iTaskItemNumber)
					' The empty-work check comes before the error check, so a filter that matches
					' nothing gets its own message.
					If iWorkCount = 0 Then
						imError = 1
						sReportError = "No records meet the Filter value selection criteria"
						Exit For
					End If
					If imError > 0 Then
						Call psubReportError("Problem creating the work file.")
						Exit For
					End If
					Call qsubShrink()
				Case "SW"
					Call psubSortWork(iTaskItemNumber)
					If imError > 0 Then
						' An error of 100 or more is cleared with no message, but the task loop
						' still stops.
						If imError >= 100 Then
							imError = 0
						Else
							Call psubReportError("Problem with Sort Work Preset Number " & iTaskItemNumber)
						End If
						Exit For
					End If
				Case "EW"
					
				Case "FP"
					
				Case "PW"
					Call psubPrintWork(iTaskItemNumber, True)
					If imError > 0 Then
						If imError >= 100 Then
							imError = 0
						Else
							Call psubReportError("Problem with Print Work Preset Number " & iTaskItemNumber)
						End If
						Exit For
					End If
				Case "UW"
					
					Call psubPrintWork(iTaskItemNumber, False)
					If imError > 0 Then
						If imError >= 100 Then
							imError = 0
						Else
							Call psubReportError("Problem creating the Upload file.  Preset Number " & iTaskItemNumber)
						End If
						Exit For
					End If
				Case "AQ"
					
					If bmAllocate Then
						Call psubALLOCATE()
						' Once allocation is done, the method and cost-center lists are released.
						almMethods = New System.Collections.ArrayList
						almCostCenters = New System.Collections.ArrayList
					End If
					If imError > 0 Then
						Call psubReportError("Problem with Allocating.  Preset# " & iTaskItemNumber)
						Exit For
					End If
				Case "JA"
					
					If bmAllocate Then
						' The allocation journal voucher is only printed when allocations actually
						' happened.
						If bmDidAnyAllocationsOccur Then
							Call psubJVPRINTARRAY()
							If imError > 0 Then
								Call psubReportError("Problem with Second Journal Voucher for Allocations.")
								Exit For
							End If
						End If
					End If
				Case "FE"
					
				Case "UC", "UN"
					If bmUpload Then
						' UC and UN call the same routine. UC passes True and UN passes False,
						' along with the text after the code.
						If sTask1 = "UC" Then psubUCUNCustomUploadFile(sTask2, True)
						If sTask1 = "UN" Then psubUCUNCustomUploadFile(sTask2, False)
						If imError > 0 Then
							Call psubReportError("Problem creating the Upload File.")
							Exit For
						End If
					End If
				Case "AR"
					
				Case "A2"
					
			End Select
			
			If bmCancelPBar Then Exit For
		Next 
		
		' Runs after the loop however it ended, and releases the work, list and journal voucher
		' arrays.
		Call qsubShrink()
		alWork = New System.Collections.ArrayList
		sList = New System.Collections.ArrayList
		almJVArray = New System.Collections.ArrayList
		
	End Sub
	
	Private Sub psubReportError(ByVal sDefault As String)
		Dim sReportMsg As String = sDefault
		If Trim(sReportError) <> "" Then
			' The default text goes first and any earlier detail follows on a new line, for
			' example "Problem creating the work file." then the filter message. The result is
			' stored back in sReportError, so repeated calls stack their messages.
			sReportMsg = sReportMsg & smFeed & sReportError
		End If
		sReportError = sReportMsg
	End Sub
	
	Private Sub psubReadMaster()
		
		Dim bOkayToReadMaster As Boolean = True
		' The history file is read only when history creation is on, it is not end of month, the
		' history panel is visible and RB2 is checked. In every other case the master file is
		' read.
		If bmCreateHistory Then
			If Not bEOM Then
				If PanelHistory.Visible Then
					If RB2.Checked Then bOkayToReadMaster = False
				End If
			End If
		End If
		
		If bOkayToReadMaster Then
			Call qsubReadMasterFile(-1)
			' After a master read, the history names go back to the master defaults.
			sHistoryFileName = ""
			sHistoryCostCenterFileName = smMasterCostCenters
			sHistoryMethodsFileName = smMasterMethodNames
		Else
			Call qsubReadRENLAVOile(-1, sHistoryFileName, "History file")
		End If
		
		If bmCancelPBar Then Exit Sub
		If imTotalRecords < 2 Then Exit Sub
		
		Try 
			imError = 0
			Call modUnpack(CStr(almRecords(1)))
			' Checks the field count of the first data record against imMaxFields. A mismatch
			' gives 102 for the master file and 101 for a history file.
			If UBound(samRecord) <> imMaxFields Then
				If bOkayToReadMaster Then
					imError = 102
				Else
					imError = 101
				End If
				Exit Sub
			End If
			
		Catch
			imError = 101
			Exit Sub
		End Try
		
		' Because of the order set in psubDoReports, sCalcFrom holds the thru date and sCalcThru
		' holds the from date.
		Dim sCalcFrom As String = amCF(1)
		Dim sCalcThru As String = amCF(2)
		
		Dim iTransCount As Integer = 0
		' For multi-month exports the master is calculated for a single month: the thru month if
		' it was already calculated, otherwise the month before the from month.
		If bCreateMultipleExportRecords Then
			If bFinalMonthWasCalculated Then
				amCF(2) = amCF(1)
			Else
				Dim dDate As Date = modGetDate(sCalcThru, True)
				dDate = modAddTime(dDate, -1, 1)
				amCF(2) = ChangeDateToMDY(dDate)
				amCF(1) = amCF(2)
			End If
		End If
		
		' Report 97 and audit reports skip the calculation step.
		If imReportNumber <> 97 And Not bAuditReport Then
			Call qsubCalculateMasterFile(amCF(2), amCF(1), "")
		End If
		' The original period is put back after the single-month calculation.
		amCF(1) = sCalcFrom
		amCF(2) = sCalcThru
		
		If bmCancelPBar Then Exit Sub
		
		If bCreateMultipleExportRecords Then
			
			' Builds the work file here, so the caller's CW step isn't needed.
			psubCreateWork(0)
			If iWorkCount = 0 Then
				imError = 103
				sReportError = "No records meet the Filter value selection criteria"
				bmCancelPBar = True
				Exit Sub
			End If
			If imError > 0 Then
				Call psubReportError("Problem creating the work file.")
				bmCancelPBar = True
				Exit Sub
			End If
			
			' If the final month wasn't calculated earlier, each work record is now recalculated
			' for the thru month, because both amCF slots hold the thru date.
			If Not bFinalMonthWasCalculated Then
				amCF(1) = sCalcFrom
				amCF(2) = amCF(1)
				For iTransCount = 0 To alWork.Count - 1
					Call modUnpack(CStr(alWork(iTransCount)))
					Call qsubCalcOneRecord(iTransCount + 1)
					Call qsubUpdateSamRecord()
					alWork(iTransCount) = modPack()
					If iTransCount Mod 100 = 0 Then
						If iTransCount > 0 Then
							Call qsubPBar(iTransCount, 0, "")
							If bmCancelPBar Then Exit Sub
						End If
					End If
				Next 
			End If
			
			amCF(1) = sCalcFrom
			amCF(2) = sCalcThru
			almRecords = New System.Collections.ArrayList
			almRecords.AddRange(alWork)
			Dim dDate As Date = modGetDate(amCF(1), True)
			
			' The last heading slot belongs to the thru month. The loop below fills the earlier
			' slots, moving back one step each time.
			sMatrixHeadings(iExportCalculateMonths) = modFunGetAlphaMonth(amCF(1)) & " " & amCF(1).Substring(6)
			
			For iTransCount = iExportCalculateMonths - 1 To 1 Step - 1
				Call qsubPBar( - 1, almRecords.Count, "Expanding File: Adding calculations for prior month " & CStr(iTransCount) & " of " & CStr(iExportCalculateMonths))
				dDate = modAddTime(dDate, - 1, 1)
				amCF(1) = ChangeDateToMDY(dDate)
				amCF(2) = amCF(1)
				
				sMatrixHeadings(iTransCount) = modFunGetAlphaMonth(amCF(1)) & " " & amCF(1).Substring(6)
				Dim k As Integer
				' almRecords is recalculated in place for each earlier month, and each result is
				' appended to alWork. With 3 months and 50 records, alWork ends with 150 entries.
				For k = 0 To almRecords.Count - 1
					Call modUnpack(CStr(almRecords(k)))
					Call qsubCalcOneRecord(k + 1)
					Call qsubUpdateSamRecord()
					almRecords(k) = modPack()
					If k Mod 100 = 0 Then
						If k > 0 Then
							Call qsubPBar(k, 0, "")
							If bmCancelPBar Then Exit Sub
						End If
					End If
				Next 
				alWork.AddRange(almRecords)
				Call qsubPBar(almRecords.Count, 0, "")
			Next 
			
			amCF(1) = sCalcFrom
			amCF(2) = sCalcThru
			' Moves the shared task index forward, so psubDoReports skips the task code that comes
			' right after RE.
			iTaskNumber += 1
			iWorkCount = alWork.Count
			almRecords = New System.Collections.ArrayList
			
		End If
		
		If Not bEOM Then
			If bmAllocate Then
				Select Case imReportNumber
					Case 97, 98, 99
						' The expand step only runs for reports 97 to 99 when allocating outside
						' end of month.
						Call psubExpandSamRecords()
				End Select
			End If
		End If
		
		If bmCancelPBar Then Exit Sub
		' bOkayToSaveMaster is true only when the records came from the master file rather than a
		' history file.
		If bOkayToReadMaster Then
			bOkayToSaveMaster = True
		Else
			bOkayToSaveMaster = False
		End If
		
	End Sub
	
End Class
