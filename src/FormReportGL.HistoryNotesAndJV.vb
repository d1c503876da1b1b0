' Holds the report form's housekeeping between report runs: it resets the working collections,
' runs the reports on a worker thread behind a progress bar, and handles copying values into the
' value box and moving focus among the value boxes. It also steps and shows the calculation month
' range and finds dated history files that match the Calc From month. The per-company monthly
' notes and the Journal Voucher display settings are read and written here too. psubSaveJVDisplay
' writes bmJournalIsRecords, bmJournalBoth, bDisplayAlternates and bAlwaysIncludeNotes to one
' file, and psubGetJVDisplay sets those same flags back from it. psubCleanUp calls
' psubPanelHistoryVisible, so when history creation is on, tboxCalcFrom must hold an MM/DD/YYYY
' date before cleanup.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class FormReportGL
	Inherits MasterForm
	
    ''' <summary>
    ''' Replaces the report accumulators, JV buffers, export lists and matrix totals with empty
    ''' objects so the next report starts empty. psubOpenSetupEdit calls it as its last step.
    ''' </summary>
    Private Sub psubCleanUp()

        ModListView.alGraph = New System.Collections.ArrayList
        imError = 0
        sReportError = ""
        salPage = New System.Collections.ArrayList
        alWork = New System.Collections.ArrayList
        sList = New System.Collections.ArrayList
        almRecords = New System.Collections.ArrayList
        salLines = New System.Collections.ArrayList

        almJVArray = New System.Collections.ArrayList
        almJVLineAmounts = New System.Collections.ArrayList
        smJVLineDebits = ""
        smjvlineCredits = ""

        alReportExport = New System.Collections.ArrayList

        alFutureKeys = New System.Collections.ArrayList

        ' VB upper bounds are inclusive, so String(1) holds two elements and Double(1, 1) is a 2
        ' by 2 array.
        sMatrixHeadings = New String(1) {}
        sMatrixGraphHeadings = New String(1) {}

        dMatrixTotals = New Double(1, 1) {}
        dMatrixTotalsAccum = New Double(1, 1) {}
        dmatrixTotalsBal = New Double(1, 1) {}
        dMatrixTotalsCost = New Double(1, 1) {}
        MLV = New System.Collections.ArrayList
        MLVColumns = New System.Collections.ArrayList
        MLVText = ""

        ' Recomputes the history, method and cost center file names from the current Calc From
        ' date so the history panel matches the dates before the next run.
        psubPanelHistoryVisible()
        ' The future-value lists are reset only for report 97; other reports keep whatever those
        ' lists held.
        If imReportNumber = 97 Then
            alFutureExportRecords = New System.Collections.ArrayList
            alFAmount = New System.Collections.ArrayList
            alFThisPeriod = New System.Collections.ArrayList
            alFAccum = New System.Collections.ArrayList
            alFBalance = New System.Collections.ArrayList
            alFSalvage = New System.Collections.ArrayList
            alFEndedTerm = New System.Collections.ArrayList
        End If

        bmCancelPBar = False
        bmClipboardActive = False
        modKillClipboard()

    End Sub


    ''' <summary>
    ''' Entry point for the report thread. The progress bar is started before psubDoReports, and
    ''' bOkayToSaveMaster stays False while the reports run. A failure while ending the bar is
    ''' ignored, and any other exception goes to qsubThreadExError.
    ''' </summary>
    Friend Sub psubThreadDoReports()
        Try
            qsubPBarBeginoThread(Me)
            bOkayToSaveMaster = False
            psubDoReports()
            Try
                qsubPBarEndoThread()
            Catch exthr As System.Exception

            End Try


        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
    End Sub
	
	''' <summary>
	''' Picks which description file the copy dialog opens. Without additional reporting it is the
	''' field number plus 100 (field 9 gives 109, which skips the prompt below). With additional
	''' reporting, fields 9 to 11, 13, 14, 15 and 17 map to files 9 to 13, and the field-based
	''' number is kept in imdescriptionFileField as the alternative.
	''' </summary>
	Private Sub psubF7() 
		
		Dim sAns As String
		
		'PURPOSE:  COPY FROM
		
		If Not BtnF7.Visible Then Return

		If bmAdditionalReporting = False Then
			imDescriptionFile = iFieldNumberValue + 100
		Else
			Select Case iFieldNumberValue
				Case 9, 10, 11
					imDescriptionFile = 9
				Case 13
					imDescriptionFile = 10
				Case 14
					imDescriptionFile = 11
				Case 15
					imDescriptionFile = 12
				Case 17
					imDescriptionFile = 13
				Case Else
					imDescriptionFile = iFieldNumberValue + 100
			End Select
			imdescriptionFileField = iFieldNumberValue + 100
		End If
		sAns = "Y"
		
		' The source prompt appears only for files numbered below 100, so the field-based files
		' open directly.
		If imDescriptionFile < 100 Then
			
            Dim sMsg As String
            sMsg = "A value can be copied from entries in this field's Description File" & smFeed
			sMsg = sMsg & "or from a list of all values in Master File records." & smFeed
			sMsg = sMsg & smFeed
            sMsg = sMsg & "View and copy from:" & smFeed
			sMsg = sMsg & "D = Description File" & smFeed
			sMsg = sMsg & "M = Master File values" & smFeed
            sMsg = sMsg & smFeed
            sAns = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(100), "Copy from source", "YNC-D-M", "Y", "")
			Call Me.Refresh()
			
		End If
		' "C" skips the dialog entirely, and "N" switches to the field-based file; any other
		' answer keeps the description file chosen above.
		If sAns = "C" Then
			GoTo EarlyExit
		ElseIf sAns = "N" Then 
			imDescriptionFile = imdescriptionFileField
		End If
        Me.Cursor = Cursors.WaitCursor


        qsubDoing(True, "Reading file.")
		' This flag is True only while the dialog is open.
		bOkayToCopyMultipleDescriptions = True
		Try
            Dim FormViewDescription As New FormViewDescriptions()
            FormViewDescription.ShowDialog(Me)
            FormViewDescription.Dispose()
            imdescriptionFileField = 0

        Catch ex As Exception
            Me.Cursor = Cursors.Default
        End Try
        Me.Cursor = Cursors.Default
        bOkayToCopyMultipleDescriptions = False
		
		' Check for multiple description feature
		
		Dim sNewValues As String
		sNewValues = tboxValues.Text
		
		' A value chosen in the dialog is appended as a new line. If the existing text is "A" and
		' its last two characters are not smFeed, the result is "A", then smFeed, then the
		' description, then smFeed.
		If smDescription <> vbNullString Then
			
            sNewValues = modMakeNothing(sNewValues)
			If Len(sNewValues) > 0 Then
                If Len(sNewValues) < 2 OrElse sNewValues.Substring(Len(sNewValues) - 2, 2) <> smFeed Then sNewValues = sNewValues & smFeed
				tboxValues.Text = sNewValues & smDescription & smFeed
			Else
                tboxValues.Text = smDescription & smFeed
			End If
			
		End If
		
		qsubDoing(False, " ")
		
' The cancel path joins here as well, so the caret is always placed at the end of the text and
' focus returns to the value box.
EarlyExit: 
		
        tboxValues.SelectionLength = 0
        tboxValues.SelectionStart = Len(tboxValues.Text)

        tboxValues.Refresh()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        tboxValues.Focus()
		
	End Sub
	
	''' <summary>
	''' Works only while the value boxes are being edited, and stops as soon as tboxValues accepts
	''' focus. When iTbox is 0 it jumps to the fourth box. Otherwise it moves forward in tab order
	''' from the active control, wrapping at the end; any error while doing so is ignored.
	''' </summary>
	Private Sub psubNextBox() 
		
		If Not bUpdatingTBoxValues Then Exit Sub
		If tboxValues.Focus() Then Exit Sub
		
		If iTbox = 0 Then
			Dim tboxNot As TextBox
            tboxNot = balBoxes.Item(3)
			tboxNot.Focus()
			Exit Sub
		End If
		
		Try
            Dim tboxNot As TextBox

            tboxNot = Me.ActiveControl

            Call Me.SelectNextControl(tboxNot, True, True, True, True)


        Catch tboxError As Exception

        End Try
		
	End Sub
	
	''' <summary>
	''' Mirror of psubNextBox. When iTbox is 0 it goes to the last box in balBoxes; otherwise it
	''' moves backward in tab order from balBoxes(iTbox).
	''' </summary>
	Private Sub psubPriorBox() 
		
		If Not bUpdatingTBoxValues Then Exit Sub
		If tboxValues.Focus() Then Exit Sub
		
		If iTbox = 0 Then
			Dim tboxNot As TextBox
            tboxNot = balBoxes.Item(balBoxes.Count - 1)
			tboxNot.Focus()
			Exit Sub
		End If
		
		Dim tboxNot2 As TextBox
        tboxNot2 = balBoxes.Item(iTbox)

        Call Me.SelectNextControl(tboxNot2, False, True, True, True)

		
	End Sub


    ''' <summary>
    ''' The flag is read again after psubLeaveFields, so if that call clears it, psubleaveBoxes also
    ''' runs during the same click.
    ''' </summary>
    Private Sub psubOtherClicks()

        If bUpdatingFieldValues Then
            psubLeaveFields()
        End If
        If Not bUpdatingFieldValues Then
            psubleaveBoxes()
        End If

    End Sub


    ''' <summary>
    ''' Steps a YYYYMM string one month forward or back, rolling the year over. For example,
    ''' "202312" up gives "202401" and "200001" down gives "199912". If the new year would fall
    ''' outside 1900 to 2199, the input is returned unchanged, so "219912" up stays "219912".
    ''' </summary>
    Private Function pfunBumpCalcDates(ByVal sDate As String, ByVal bUp As Boolean) As String

        Dim iMonth As Integer
        Dim iYear As Integer
        iMonth = sDate.Substring(4, 2)
        iYear = sDate.Substring(0, 4)

        If bUp = True Then
            iMonth = iMonth + 1
            If iMonth > 12 Then
                iMonth = 1
                iYear = iYear + 1
            End If

        Else
            iMonth = iMonth - 1
            If iMonth < 1 Then
                iMonth = 12
                iYear = iYear - 1
            End If

        End If

        If iYear < 1900 Or iYear > 2199 Then
            Return sDate
        End If

        sDate = modZeroFill(iYear, 4) & modZeroFill(iMonth, 2)

        Return sDate

    End Function

	''' <summary>
	''' Shows the month names for sCalcDate1 and sCalcDate2 (both YYYYMM). It sets Calc From to the
	''' first day of the first month and Calc Thru to the last day of the second month.
	''' </summary>
	Private Sub psubDisplayNewCalcDates()
		
		Dim sDateFrom As String
		Dim sDateThru As String
        Dim dt As System.DateTime
		Dim iDays As Integer
		
		lblCalcDate1.Text = modFunGetAlphaMonth(sCalcDate1.Substring(4, 2)) & " " & sCalcDate1.Substring(0, 4)
		lblCalcDate2.Text = modFunGetAlphaMonth(sCalcDate2.Substring(4, 2)) & " " & sCalcDate2.Substring(0, 4)
		
		'Default Calc From and Thru dates

		tboxCalcFrom.Text = sCalcDate1.Substring(4, 2) & "/01/" & sCalcDate1.Substring(0, 4)
		
        ' Builds the thru date with day 28 and then replaces the day with the real month length.
        ' For "202402", "02/28/2024" becomes "02/" & "29" & "/2024" because DaysInMonth(2024, 2)
        ' is 29.
        sDateThru = sCalcDate2.Substring(4, 2) & "/28/" & sCalcDate2.Substring(0, 4)
        iDays = dt.DaysInMonth(CType(sDateThru.Substring(6, 4), Integer), CType(sDateThru.Substring(0, 2), Integer))

        tboxCalcThru.Text = sDateThru.Substring(0, 3) & modZeroFill(CType(iDays, String), 2) & sDateThru.Substring(5, 5)
        
		Dim lMonths As Long
		lMonths = modCalcTime(modGetDate(tboxCalcFrom.Text, True), modGetDate(tboxCalcThru.Text, True), 1)
		'if calc from and calc thru are the same then one month is counted.
		
		lMonths = lMonths + 1
		lblMonths.Text = CStr(lMonths)
		' Only reports that allow multiples export the real month count; every other report
		' exports 1.
		If bThisReportCanHaveMultiples Then
			iExportCalculateMonths = lMonths
		Else
			iExportCalculateMonths = 1
		End If
		' A single month keeps the panel's own colors, while a multi-month range is highlighted
		' with the NOTIFY color.
		If lMonths = 1 Then
			lblMonths.Text = lblMonths.Text & " mo"
			lblMonths.BackColor = PanelCalc.BackColor
			lblMonths.ForeColor = PanelCalc.ForeColor
		Else
			lblMonths.Text = lblMonths.Text & " mos"
			Call psubModColorSetAControlColor(lblMonths, "NOTIFY")
		End If
		
	End Sub
	
	''' <summary>
	''' Finds the history files for the Calc From month and shows or hides the history panel. The
	''' history name starts blank, and the cost center and method names start as the master names,
	''' so those defaults apply when no match is found.
	''' </summary>
	Private Sub psubPanelHistoryVisible() 
		
		Dim sVar As String
		Dim sDatedValue As String
		Dim sWork As String
		Dim iBox As Integer
		
		sHistoryFileName = ""
        sHistoryCostCenterFileName = smMasterCostCenters
        sHistoryMethodsFileName = smMasterMethodNames


        If bmCreateHistory = True Then

		If alHistoryFiles.Count > 0 Then
			
			sVar = tboxCalcFrom.Text
            ' The search key is YYYYMM plus the master file name; for example, Calc From
            ' "03/01/2024" gives "202403" followed by sqFileMaster. The first entry in
            ' alHistoryFiles that contains the key, ignoring case, is used.
            sDatedValue = sVar.Substring(6, 4) & sVar.Substring(0, 2) & sqFileMaster
			
			
			For iBox = 0 To alHistoryFiles.Count - 1
				
				sWork = alHistoryFiles.Item(iBox)
				
				If InStr(sWork, sDatedValue, CompareMethod.Text) > 0 Then
					
					sHistoryFileName = sWork
					Exit For
					
				End If
				
			Next iBox
			
			' The methods history file is searched for only when allocating, and the cost center
			' history file is searched for only if a methods file was found.
			If bmAllocate Then
				
				Dim bMethods As Boolean
				bMethods = False
				
				sVar = tboxCalcFrom.Text
                sDatedValue = sVar.Substring(6, 4) & sVar.Substring(0, 2) & smMasterMethodNames
				
				For iBox = 0 To alHistoryFiles.Count - 1
					
					sWork = alHistoryFiles.Item(iBox)
					
					If InStr(sWork, sDatedValue, CompareMethod.Text) > 0 Then
						
						sHistoryMethodsFileName = sWork
						bMethods = True
						Exit For
						
					End If
				Next iBox
				
				If bMethods = True Then
					
					sVar = tboxCalcFrom.Text
                    sDatedValue = sVar.Substring(6, 4) & sVar.Substring(0, 2) & smMasterCostCenters
					
					For iBox = 0 To alHistoryFiles.Count - 1
						
						sWork = alHistoryFiles.Item(iBox)
						
						If InStr(sWork, sDatedValue, CompareMethod.Text) > 0 Then
							
							sHistoryCostCenterFileName = sWork
							Exit For
							
						End If
					Next iBox
					
				End If
				
			End If
			
		End If
		
		' Showing or hiding the panel happens only when history creation is on; otherwise the
		' panel's visibility is left as it was.
		If Trim(sHistoryFileName) <> vbNullString Then
			
			If bAuditReport = True Or bAuditRecap = True Then
				RB1.Visible = False
				RB2.Visible = False
				
			End If
			PanelHistory.Visible = True
			Call psubModColorContrast(PanelCalc, PanelHistory)
			PanelCalc.TabStop = False
			RB1.TabStop = False
			RB2.TabStop = False
			PanelCalc.Height = 70
            PanelCalc.BorderStyle = System.Windows.Forms.BorderStyle.None

        Else
			PanelHistory.Visible = False
			' With no matching history, PanelCalc grows by the height of the hidden history panel.
			PanelCalc.Height = 70 + PanelHistory.Height
            PanelCalc.BorderStyle = System.Windows.Forms.BorderStyle.None

        End If

        End If
		
		lblCalcFrom.BackColor = PanelCalc.BackColor
		lblCaclThru.BackColor = PanelCalc.BackColor
		
		
	End Sub

    ''' <summary>
    ''' These return fixed history codes; pfunHistory3 returns an empty string.
    ''' </summary>
    Friend Function pfunHistory1() As String

        pfunHistory1 = "H01"

    End Function

    Private Function pfunHistory2() As String

        pfunHistory2 = "H02"

    End Function

    Private Function pfunHistory3() As String

        pfunHistory3 = ""
    End Function

    ''' <summary>
    ''' Runs only at end of month. It loads "Notes" plus the company number plus ".txt" into the
    ''' notes box one line per item, leaving an empty box if reading fails. It then lays out the
    ''' label and box below the history panel.
    ''' </summary>
    Private Sub psubOpenNotes()

        Dim sNotesFile As String
        Dim almNotes As System.Collections.ArrayList
        Dim sMsg As String
        Dim iBox As Integer
        Dim cBox As System.Windows.Forms.Control

        If bEOM = False Then Exit Sub

        sMsg = " Enter reminder notes of any kind. "
        ToolTip1.SetToolTip(LblNotes, sMsg)
        ToolTip1.SetToolTip(TboxNotes, sMsg)

        LblNotes.Text = "If you need to do something beforehand each month, enter a reminder note:"

        sNotesFile = "Notes" & CStr(imCompanyNumber) & ".txt"
        almNotes = New System.Collections.ArrayList
        almNotes = modDataFunReadAnyFile(sNotesFile, "Monthly Posting Notes")

        TboxNotes.Text = vbNullString
        Try
            For iBox = 0 To almNotes.Count - 1
                TboxNotes.Text = TboxNotes.Text & almNotes.Item(iBox) & smFeed
            Next iBox

        Catch noteError As Exception
            TboxNotes.Text = ""
        End Try

        ' Cleared after the text is loaded, so psubSaveNotes prompts only if something sets the
        ' flag again afterwards.
        bDidNotesChange = False

        With LblNotes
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

        ' The reversal checkbox appears only when the custom journal upload setting is not blank,
        ' and it is unchecked each time the notes open.
        If Trim(smSSJournalCustomUploadCreate) <> vbNullString Then
            With CBRP
                .Checked = False
                .Left = LblNotes.Left
                .Top = TboxNotes.Top + TboxNotes.Height + 5
                .Width = LblNotes.Width
                .Text = "Reversal Box: Check to undo previous journal debits and credits)"
                .Visible = True
            End With
            sMsg = " Creates a file to reverse or undo a file that was accidentally posted twice. " & smFeed & " If checked, the Journal Voucher and " & smFeed & " postings in the general ledger upload file will be reversed. " & smFeed & "  Debits will be credits." & smFeed & "  Credits will be debits."
            ToolTip1.SetToolTip(CBRP, sMsg)
        End If

    End Sub

	''' <summary>
	''' Saves the whole notes text as a single item, and only at end of month after a change. The
	''' change flag is cleared whether the user saves or declines, so the question is not asked
	''' again for the same edit.
	''' </summary>
	Private Sub psubSaveNotes()
		
		Dim sNotesFile As String
		Dim almNotes As System.Collections.ArrayList
		
		If bEOM = False Or bDidNotesChange = False Then Exit Sub
        If qfunMsgBox("Save Notes change?", "Notes file has changed", "YN", "Y", "") <> "Y" Then GoTo ExitNow
		
		almNotes = New System.Collections.ArrayList
		Call almNotes.Add(TboxNotes.Text)
		
		sNotesFile = "Notes" & CStr(imCompanyNumber) & ".txt"
		
		Call modDatasubSaveAnyFile(sNotesFile, "Monthly Posting Notes", almNotes, False)
		
ExitNow: 
		bDidNotesChange = False
		
	End Sub
	
	''' <summary>
	''' Reads the JV display file, where item 0 is the option code (0, 1 or 2), then cmChar, then
	''' the alternates flag T or F, and item 1 is the notes flag T or F. If the file is empty, it
	''' writes defaults built from the current flags and rereads it once. If the reread is still
	''' empty, it uses those defaults from memory.
	''' </summary>
	Private Sub psubGetJVDisplay()
		
		Dim smJVInfo As New System.Collections.ArrayList
		Dim sOption As String
		Dim iTry As Integer
		
TryAgain: 
		smJVInfo = modDataFunReadAnyFileNew(sJVFormat, "Journal Voucher Display")
		
		If smJVInfo.Count = 0 Then
			
			sOption = "0"
			If bmJournalIsRecords Then sOption = "1"
			If bmJournalBoth Then sOption = "2"
			smJVInfo = New System.Collections.ArrayList
			smJVInfo.Add(sOption)
			smJVInfo.Add("F")
			Call psubSaveJVDisplay(sOption)
			iTry = iTry + 1
			If iTry <= 1 Then GoTo TryAgain
			
		End If
		
		sOption = smJVInfo.Item(0)
        ' An item 0 without the separator is treated as having alternates on.
        If InStr(sOption, cmChar) = 0 Then sOption = sOption & cmChar & "T"
		
		Dim smUB() As String
		smUB = Split(sOption, cmChar, , CompareMethod.Text)
		
		sOption = smUB(0)
		
		bDisplayAlternates = True
		If UBound(smUB) > 0 Then
			If smUB(1) = "F" Then
				bDisplayAlternates = False
			End If
		End If
        ' An smAPPU value starting with "U" always turns the alternates line off, whatever the
        ' file says.
        If smAPPU.Substring(0, 1) = "U" Then bDisplayAlternates = False
		' Code "1" means one posting per record, "2" means one posting per record and per offset,
		' and any other value means subtotals only.
		Select Case sOption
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
		
		If smJVInfo.Count > 0 Then
			' If item 1 is missing, the lookup throws and notes default to off.
			Try
				If smJVInfo.Item(1) = "T" Then
					
					bAlwaysIncludeNotes = True
					NotesMenu.Text = "&Display Notes: Set default to unchecked"
					Me.CBNotes.Checked = True
					
				Else
					
					bAlwaysIncludeNotes = False
					NotesMenu.Text = "&Display Notes: Set default to checked"
					Me.CBNotes.Checked = False
					
				End If
			Catch eError As Exception
				bAlwaysIncludeNotes = False
			End Try
		End If
		
	End Sub
	
	''' <summary>
	''' An empty argument rebuilds the option code from the flags; if both flags are True, "2" wins
	''' because it is assigned last. For example, records only, alternates on and notes off are
	''' saved as "1" &amp; cmChar &amp; "T" followed by "F".
	''' </summary>
	Private Sub psubSaveJVDisplay(ByVal sJVOption As String)

        'Save the current JV display
        If sJVOption = vbNullString Then
            'get option from variables
            sJVOption = "0"
            If bmJournalIsRecords Then sJVOption = "1"
            If bmJournalBoth Then sJVOption = "2"
        End If
        
		'save alternates option with the JV  option
		If bDisplayAlternates Then
            sJVOption = sJVOption & cmChar & "T"
		Else
            sJVOption = sJVOption & cmChar & "F"
		End If
		
		Dim smJVInfo As System.Collections.ArrayList
		Dim sFilename As String
		
		smJVInfo = New System.Collections.ArrayList
		Call smJVInfo.Add(sJVOption)
		If bAlwaysIncludeNotes = False Then
			Call smJVInfo.Add("F")
		Else
			Call smJVInfo.Add("T")
		End If

        Call modDatasubSaveAnyFile(sJVFormat, "Journal Voucher Display", smJVInfo, True)

    End Sub
	
	''' <summary>
	''' Shows the three JV formats in an option box; alFormOptionArray feeds that box and is cleared
	''' right after. When a thread is active, the box is owned by the progress bar form, and
	''' cancelling sets bmCancelPBar to stop the run. Without a thread, cancelling just leaves.
	''' </summary>
	Private Sub psubSetJVDisplay(ByVal bThreadActive As Boolean)
		
		Dim sNote1 As String
		
		Dim sMsg As String
		
		sNote1 = ""
		If bThreadActive And bShortFile Then
            sNote1 = "Demo note:" & smFeed
            sNote1 = sNote1 & "The Journal Voucher display format is set using the Report Options screen File menu." & smFeed
            sNote1 = sNote1 & cmItalic & cmFont08 & "(a live system uses the selected format whereas the demo allows you to view formats and select one at this point)" & smFeed
		End If
		
        sNote1 = sNote1 & smFeed
        sNote1 = sNote1 & cmBold & "Current display choice =" & smFeed & "    "
		
		Dim sFewestOption As String
		Dim sMostOption As String
		Dim sMoreOption As String
		
		sFewestOption = "Postings and offsets are general ledger subtotals."
		sMoreOption = "A separate posting is created for each record.  Offsets are general ledger subtotals."
		sMostOption = "A separate posting is created for each record and its offset."
		
		If bmJournalIsRecords = False And bmJournalBoth = False Then
            sNote1 = sNote1 & sFewestOption & smFeed
        End If
		
		If bmJournalIsRecords Then
            sNote1 = sNote1 & sMoreOption & smFeed
        End If
		
		If bmJournalBoth Then
            sNote1 = sNote1 & sMostOption & smFeed
		End If
        sNote1 = sNote1 & smFeed
		
        sNote1 = sNote1 & "Double click a desired Journal Voucher display format"

        If bThreadActive = False Then
            sNote1 = sNote1 & " (Cancel to retain current choice)." & smFeed
        Else
            sNote1 = sNote1 & "." & smFeed
        End If
        sNote1 = sNote1 & smFeed

        ' The settings after the last cmChar follow the notes text in the same string passed to
        ' the option box.
        sNote1 = sNote1 & cmChar
		sNote1 = sNote1 & "Transaction count" & cmChar
		sNote1 = sNote1 & "150" & cmChar
		sNote1 = sNote1 & "Display" & cmChar
        sNote1 = sNote1 & "10"
		
		alFormOptionArray = New System.Collections.ArrayList
		
		alFormOptionArray.Add("Fewest" & cmChar & sFewestOption)
		alFormOptionArray.Add("More" & cmChar & sMoreOption)
		alFormOptionArray.Add("Most" & cmChar & sMostOption)
		
		Dim sAns As String
		sAns = ""
		If bThreadActive Then
			sAns = ModForm.qfunOptionBox(FPBarForm, sNote1, "Journal Voucher display option", "C", "C", "", True)
			alFormOptionArray = New System.Collections.ArrayList
		Else
            sAns = ModForm.qfunOptionBox(Me, sNote1, "Journal Voucher display option", "C", "C", "", True)
            alFormOptionArray = New System.Collections.ArrayList
			If sAns = "C" Then GoTo LeaveEarly
		End If
		
		If sAns = "C" Then
			bmCancelPBar = True
			Exit Sub
		End If
		
		' The choice is read from smHelpDescription as 0, 1 or 2, the same codes psubSaveJVDisplay
		' stores. Saving and then rereading the file sets the flags. Any other or non-numeric
		' value changes nothing.
		Dim iValue As Integer
		Try
			iValue = CInt(smHelpDescription)
			Select Case iValue
				Case 0, 1, 2
					Dim sValue As String
					sValue = CType(iValue, String)
					Call psubSaveJVDisplay(sValue)
					Call psubGetJVDisplay()
			End Select
		Catch iError As Exception
			iValue = 0
		End Try
		
LeaveEarly: 
		
	End Sub
	
	''' <summary>
	''' Asks whether the Trial Balance prints its Alternate Fields line. Only Yes or No change the
	''' setting; any other answer leaves it alone. The empty argument passed to psubSaveJVDisplay
	''' keeps the current JV option code.
	''' </summary>
	Private Sub psubSetAlternatesDisplay() 
		
		Dim sNote1 As String
		sNote1 = "When sent to a printer, the Trial Balance report prints a second line of information for a record if any of the Alternate Fields have a value." & smFeed
        If smAPPU = "FXQ" Then
            sNote1 = sNote1 & "     This same line also contains any Salvage Value." & smFeed
        End If

        sNote1 = sNote1 & smFeed

        sNote1 = sNote1 & "Current option is: "
		If bDisplayAlternates = True Then
            sNote1 = sNote1 & "Yes" & smFeed
        Else
            sNote1 = sNote1 & "No" & smFeed
		End If
		
        sNote1 = sNote1 & smFeed
        sNote1 = sNote1 & "Do you want to print the second line?" & smFeed
		sNote1 = sNote1 & "Yes (normal response)" & smFeed
		sNote1 = sNote1 & "No  (suppress the second line)" & smFeed
        sNote1 = sNote1 & smFeed

        Dim sAns As String

        sAns = qfunMsgBox(sNote1, "Print Alternate Fields line", "YNC", "C", "")

        If sAns <> "Y" And sAns <> "N" Then Exit Sub

        If sAns = "Y" Then
            bDisplayAlternates = True
        Else
            bDisplayAlternates = False
        End If

        Call psubSaveJVDisplay("")

    End Sub

	''' <summary>
	''' True loads the future date range from "U02-&lt;company&gt;-Dates.txt" and False saves it.
	''' Fewer than two saved items default to the whole year after imYear; for example, 2024 gives
	''' 01/01/2025 through 12/31/2025.
	''' </summary>
	Private Sub psubU02FutureDates(ByVal bSetGet As Boolean)
		
		Dim sFile As String
		
		sFile = "U02" & "-" & imCompanyNumber & "-Dates.txt"
		
		salPage = New System.Collections.ArrayList
		
		If bSetGet Then
			
			salPage = modDataFunReadAnyFile(sFile, "Future Dates")
			
            If salPage.Count > 1 Then
                tboxCalcFrom.Text = salPage.Item(0)
                tboxCalcThru.Text = salPage.Item(1)
            Else
                tboxCalcFrom.Text = "01/01/" & CStr(imYear + 1)
                tboxCalcThru.Text = "12/31/" & CStr(imYear + 1)
            End If

            Dim iPage As Integer
            saDates(1, 1) = modDateYYYY(tboxCalcFrom.Text)
            saDates(1, 2) = modDateYYYY(tboxCalcThru.Text)

            ' Converts the MM/DD/YYYY text to YYYYMM for psubDisplayNewCalcDates, so "03/15/2025"
            ' gives "202503".
            sCalcDate1 = tboxCalcFrom.Text.Substring(6, 4) & tboxCalcFrom.Text.Substring(0, 2)
            sCalcDate2 = tboxCalcThru.Text.Substring(6, 4) & tboxCalcThru.Text.Substring(0, 2)
            Call psubDisplayNewCalcDates()
			
		Else
			
			salPage.Add(ChangeToMDY(tboxCalcFrom.Text))
			salPage.Add(ChangeToMDY(tboxCalcThru.Text))
			Call modDatasubSaveAnyFile(sFile, "Future Dates", salPage, True)
			
		End If
		
		' salPage is only scratch space here and is left empty for the report code that also uses
		' it.
		salPage = New System.Collections.ArrayList
		
	End Sub
	
	''' <summary>
	''' Outside end of month it takes lock "M" and skips the edit if qsubLock leaves imError
	''' nonzero; at end of month no lock is taken. The Finally block restores bEOM, resets the
	''' editing flag and cursor, and releases the lock.
	''' </summary>
	Private Sub psubOpenSetupEdit() 
		
		Dim bEOMValue As Boolean
		
		If bEOM = False Then
            qsubLock("M")
		Else
			imError = 0
		End If
		
		If imError <> 0 Then GoTo ExitTheSub
		
		bmCancelPBar = False
		
		bEOMValue = bEOM
		
		Try
			bIAmEditingFields = True
            Cursor = Cursors.WaitCursor

        Catch et As System.Exception
            bEOM = bEOMValue
            Dim ss As String
            ss = Err.Description & smFeed & smFeed & et.ToString & smFeed

        Finally

            bEOM = bEOMValue
            bIAmEditingFields = False
            Cursor = Cursors.Default
            almColumnLetters = New System.Collections.ArrayList

            If bEOM = False Then
                Try
                    qsubUnLock("M")
                Catch lockError As Exception
                End Try
            End If

        End Try
		
		
' Reached on a lock failure as well, so the wait and the cleanup always run.
ExitTheSub: 
		
		Try
            ' Polls every 500 ms until qfunIs2014NthreadAlive reports False, so the collections
            ' are not reset while that thread runs.
            Do While qfunIs2014NthreadAlive()

                System.Threading.Thread.Sleep(500)

            Loop
        Catch eg As Exception

        End Try
		
		bmCancelPBar = False
		
		imError = 0
		aGLArrayList = New System.Collections.ArrayList

        Call psubCleanUp()

    End Sub

End Class
