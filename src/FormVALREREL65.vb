' Takes journal-entry rows from the clipboard, from a spreadsheet file, or from the rows saved at
' the last run, and shows them in ListView1. On F7 it turns those rows into a journal voucher,
' optionally allocates and consolidates it, and writes an upload file that is also copied to the
' clipboard. Every load path ends in psubPopulateListView, which fills alTheirRecords;
' psubF7Process saves that list and psubProcessTheRecords posts it. Much state is shared through
' module globals such as salPage, almJVArray, imError and bmCancelPBar, so methods reset them
' after each use. Function keys, labels, the main menu and the context menu all route to the same
' btn handlers.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Data
Public Class FormVALREREL65
    Inherits MasterForm

#Region "Variables"


    ''' <summary>
    ''' Captures the global allocation flag as it was before this screen existed; the Load handler
    ''' forces moddata.bmAllocate to True and the Closed handler writes this saved value back.
    ''' </summary>
    Private bWasAllocation As Boolean = moddata.bmAllocate
	Private sColumnWidths As String = ""
    ''' <summary>
    ''' True only while btnSamFile_Click drives psubF2Paste, so that the paste path uses the rows
    ''' already read into alPastedArray instead of clearing it and reading the clipboard.
    ''' </summary>
    Private bIAmReadingSAMrecords As Boolean = False
    Private sMethod As String = "1"
    ''' <summary>
    ''' Copy of the rows last shown in ListView1, header row included. psubF7Process saves it as the
    ''' previous-records file and psubProcessTheRecords builds transactions from it, so it must
    ''' always match what was displayed.
    ''' </summary>
    Private alTheirRecords As New ArrayList
   ''' <summary>
   ''' Which list view a paste targets; psubPopulateListView records it but always builds ListView1.
   ''' </summary>
   Private iAmListView1or2 As Integer = 1

   Private bDidTheyPaste As Boolean = False

    Private bListView1WasUpdated As Boolean = False
    Private bListView2WasUpdated As Boolean = False

    Private alLV1DataToSave As New ArrayList
    Private alLV2DataToSave As New ArrayList
    Private sLV1DataFileName As String = moddata.modfungetVALRERELUserFolderpath() & "VALREREL65Parameters.txt"
    Private sLV2DataFileName As String = moddata.modfungetVALRERELUserFolderpath() & "VALREREL65PastedHow.txt"

    Private sNotesFile As String = moddata.modfungetVALRERELUserFolderpath() & "VALREREL65ReminderNotes.txt"
    Private sDescriptionFile As String = moddata.modfungetVALRERELUserFolderpath() & "VALREREL65Description.txt"
    Private sPreviousrecordsFile As String = moddata.modfungetVALRERELUserFolderpath() & "VALREREL65PreviousJournalRecords.txt"

   Private alMoveCursorArray As ArrayList
    Private bOpenMultipleSheets As Boolean = False
    Private bIHaveShownThisMessage As Boolean = False
    ''' <summary>
    ''' Recent-file list kept per company number; psubMyMainMenu reads it into
    ''' moddata.qFileMenuFiles and the Closed handler writes it back.
    ''' </summary>
    Private sFilesToOpenName As String = moddata.smAPPU & "BrowseFiles-" & ModCustomer.imCompanyNumber & ".txt"

    Private bOverrideMethodInUse As Boolean = False
    Private sThreadFileName As String = ""
    Private iKeepMyFormHeight As Integer
    Private iGLColumn As Integer = 0
    Private iAmtColumn As Integer = 0
    Private mMenuF2 As MenuItem = New MenuItem("Assigned")
	Private mMenuF3 As MenuItem = New MenuItem("Assigned")
    Private mMenuF7 As MenuItem = New MenuItem("Assigned")

	Private mMenuSAMFile As MenuItem = New MenuItem("Assigned")
	Private mMenuSaveWhat As MenuItem = New MenuItem("Assigned")
	Private mMenuSaveHow As MenuItem = New MenuItem("Assigned")
	Private alPastedArray As New ArrayList
	Private sAllocateError As String
	Private iRTB1IncomingHeight As Integer
	Private sRTBLinks() As String
	Private bIAmLoaded As Boolean = False

#End Region

#Region "Main Menu"
    ''' <summary>
    ''' One clone per recent-file item, so the same file can be offered in the all-worksheets
    ''' submenu; slot 0 stays empty because both filling loops start at 1.
    ''' </summary>
    Private menuclone(0) As MenuItem
	Private mFilesOpened As MenuItem

	''' <summary>
	''' Last file picked in the dialog or from the recent list; it seeds the dialog's file name and
	''' is pushed onto the recent list before reading.
	''' </summary>
	Private sPreviousOpenedFile As String

#End Region




	'Build Menu	
	Private Sub psubMyMainMenu()

        ' Loads the recent-file items first, because the sizing of menuclone and both submenus
        ' depend on how many there are.
        ModListView.psubmodLVReadMenuFiles(sFilesToOpenName)
		ReDim menuclone(UBound(moddata.qFileMenuFiles))
		Dim i As Integer
        For i = 1 To UBound(moddata.qFileMenuFiles)
            ' The original recent-file item opens one worksheet (flag False) and its clone opens
            ' all worksheets (flag True); both end in SetFileName1_Click, which reads the file
            ' number from the caption.
            AddHandler moddata.qFileMenuFiles(i).Click, AddressOf SetFileNameFalse_Click
            menuclone(i) = New MenuItem(moddata.qFileMenuFiles(i).Text)
            AddHandler menuclone(i).Click, AddressOf SetFileNameTrue_Click

        Next

        Dim thisMainMenu As New MainMenu

        With thisMainMenu
            With .MenuItems
                ' Only the caption of the shared main form's first menu is reused; its items are
                ' rebuilt here for this screen.
                .Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)
                'File->Various Menu
                With .Item(.Count - 1).MenuItems
                    ' mMenuSAMFile and mMenuF2 replace the placeholder items created with the
                    ' fields, so code that sets their Enabled state must run after this method;
                    ' Load calls psubInitialize afterwards for that reason.
                    mMenuSAMFile = New MenuItem("Use previous&ly processed records", AddressOf btnSamFile_Click)
                    .Add(mMenuSAMFile)
                    .Add("-")
                    mMenuF2 = New MenuItem("Past&e records", AddressOf btnf2_Click)
                    .Add(mMenuF2)
                    .Add("-")
                    .Add("&Import a file", AddressOf btnBrowse_Click)
                    .Add("Import a file, &all worksheets", AddressOf btnBrowseMultiple_Click)
                    ' Previously imported files: one worksheet, or all worksheets through the clones.
                    mFilesOpened = New MenuItem("Import &previous file")
                    Dim mAllSheets As New MenuItem("Import previous file, all &worksheets")
                    For i = 1 To UBound(moddata.qFileMenuFiles)
                        mFilesOpened.MenuItems.Add(moddata.qFileMenuFiles(i))
                        mAllSheets.MenuItems.Add(menuclone(i))
                    Next
                    ' The recent-file submenu is enabled only when the first recent item is
                    ' visible; the same test is repeated after each browse or recent-file open.
                    mFilesOpened.Enabled = moddata.qFileMenuFiles(1).Visible
                    .Add(mFilesOpened)
                    .Add(mAllSheets)

                    .Add("-")
                    ' The caption comes from LabelF7 with its "F7" prefix removed, so the label
                    ' text must be set before the menu is built; it starts disabled and follows
                    ' LabelF7.Visible through LabelF7_VisibleChanged.
                    mMenuF7 = New MenuItem("&" & Trim(LabelF7.Text).Replace("F7", ""), AddressOf btnf7_Click)
                    mMenuF7.Enabled = False
                    .Add(mMenuF7)
                    .Add("-")

                    .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)

                    .Add("-")


                    .Add("E&xit", AddressOf btnEscape_Click)
                    If ModCustomer.bmMarketing Then
                        .Add("-")
                        .Add("Marketing ....")
                        .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                    End If
                End With

                .Add(WBarEdit)

                .Add("&View")
                With .Item(.Count - 1).MenuItems
                    .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
                    Dim oSubMenu As New MenuItem("Font: &Size only")
                    ModColor.pfunModColorGetViewMenuFonts(oSubMenu)
                    ' The first generated font-size entry is removed from the submenu before it is
                    ' added to View.
                    oSubMenu.MenuItems.RemoveAt(0)
                    .Add(oSubMenu)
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
            ' The form's menu is emptied and the new one merged in, so calling this method again
            ' replaces rather than duplicates the items.
            MainMenu1.MenuItems.Clear()
            MainMenu1.MergeMenu(thisMainMenu)
        End With
    End Sub

    Private Sub psubUpdateClonedMenu()

        ' Moves the chosen file into the shared recent list, then copies each item's caption and
        ' visibility onto its clone so the two submenus stay aligned index for index.
        ModListView.psubmodLVUpdateMenuFileList(sPreviousOpenedFile)
        Dim i As Integer
        For i = 1 To UBound(moddata.qFileMenuFiles)
            menuclone(i).Text = moddata.qFileMenuFiles(i).Text
            menuclone(i).Visible = moddata.qFileMenuFiles(i).Visible
        Next

    End Sub

    Private Sub psubPrintPrefs()

		' The dialog opens only if qsubLock("P") leaves imError at 0; the unlock sits in the
		' Finally so a failure inside the dialog still releases it, and its own Try keeps an
		' unlock error from escaping.
		Cursor = System.Windows.Forms.Cursors.WaitCursor
		qsubLock("P")
		If moddata.imError = 0 Then

			Dim fb1 As Form = New FormPrintPrefs
			Try
				fb1.ShowDialog(Me)
			Catch ex As Exception
				Dim sMsg As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
				Dim sError As String = "An error occurred trying to open (or while operating within) module: " & fb1.Name & smFeed
				qsubInternalError(sError, sMsg)
			Finally
				fb1.Dispose()
				Try
					Refresh()
					qsubUnLock("P")
				Catch
				End Try
			End Try
		End If
		ModForm.qsubMoveCursor(alMoveCursorArray)
		Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs once from Load, after the menu exists. It restores notes, decides whether F3 can recall
    ''' the last run and shows or hides the four posting fields.
    ''' </summary>
    Private Sub psubInitialize()
        If smU05CustomInput = "" Then
            smU05CustomInput = "STANDARD"
        End If
        psubOpenNotes()
        salPage = New ArrayList
        ' F3 and its menu item are offered only when psubF7Process has saved records on an earlier
        ' run; the file is written just before processing.
        If System.IO.File.Exists(sPreviousrecordsFile) Then
            mMenuSAMFile.Enabled = True
            LabelF3.Visible = True
        Else
            mMenuSAMFile.Enabled = False
            LabelF3.Visible = False
        End If
        ' Each of the four characters switches one field pair: posting date, effective date,
        ' journal voucher number and description. With "YYYY", as set here, every test passes and
        ' all four pairs stay visible.
        smU05CODES = "YYYY"
        If smU05CODES.Substring(0, 1) <> "Y" Then
            LblPostDate.Visible = False
            DP1.Visible = False
        End If
        If smU05CODES.Substring(1, 1) <> "Y" Then
            LblEffectiveDate.Visible = False
            DP2.Visible = False
        End If
        If smU05CODES.Substring(2, 1) <> "Y" Then
            LblJV.Visible = False
            TboxJV.Visible = False
        End If
        If smU05CODES.Substring(3, 1) <> "Y" Then
            Label1.Visible = False
            TBoxDescription.Visible = False
        End If

        ' The help pane text is built from the current label captions by pfunRTB1Text.
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)
        ' Report number 19 is set before every width read or save for ListView1 on this screen, so
        ' the stored column widths belong to this list.
        ModListView.imRVWidthReportNumber = 19
        ModListView.modLVsubgetReportWidths(ListView1)
    End Sub

    Private Sub psubOpenNotes()
        Dim i As Integer = 0
        TBoxNotes.Text = "My notes"
        ' Reads the notes file into the shared salPage; when it has lines they replace the default
        ' text, each followed by smFeed. salPage is then reset so later users start empty.
        salPage = moddata.modDataFunReadAnyFile(sNotesFile, "Notes")
        If salPage.Count > 0 Then
            TBoxNotes.Text = ""
            For i = 0 To salPage.Count - 1
                TBoxNotes.Text &= CStr(salPage.Item(i)) & smFeed
            Next
        End If
        salPage = New ArrayList
        TboxJV.Text = ""
        TBoxDescription.Text = ""
    End Sub

    Private Sub psubSaveNotes()
        ' Blank notes are stored as the default text, so the notes file is never written empty;
        ' the whole box is saved as one entry.
        If Trim(TBoxNotes.Text) = "" Then
            TBoxNotes.Text = "My notes"
        End If

        salPage = New ArrayList
        salPage.Add(TBoxNotes.Text)
        modDatasubSaveAnyFile(sNotesFile, "Notes", salPage, False)
        salPage = New ArrayList
    End Sub

    ''' <summary>
    ''' Help text for RTB1 and the F1 window, built from label captions so it matches whatever the
    ''' labels currently say; the LabelF6 section appears only when that label is visible, which
    ''' Load ties to allocation being enabled.
    ''' </summary>
    Private Function pfunRTB1Text() As String

        Dim s As String = cmBold & cmGreen
        If Not bmAllocate Then
            s &= "Paste records to the software.  Create a file for importing to your general ledger."
        Else
            s &= "Paste records to the software.  Allocate and create a file for importing to your general ledger."

        End If
        s &= smFeed & smFeed

        s &= cmBold & "To Import Records" & smFeed

        ' The quoted icon name is the current F2 label caption.
        s &= "Highlight and copy data from Excel or another spreadsheet.  Then click """ & Trim(LabelF2.Text) & """." & smFeed
        If qfunTrialDemo() Then
            s &= cmItalic & "     Sample import records have been provided in: AllocationExample.xlsx" & smFeed

        End If


        s &= smFeed

        s &= cmBold & Trim(LabelF7.Text) & smFeed
        s &= "Click to generate an allocation report stream beginning with a journal voucher." & smFeed
        s &= cmItalic & cmFont08 & "Reports icon does not appear until records have been imported." & smFeed
        s &= smFeed

        If LabelF6.Visible = True Then
            s &= cmBold & Trim(LabelF6.Text) & smFeed
            s &= "Click to open a screen for adding and editing Allocation Methods and Recipients." & smFeed
            s &= smFeed
        End If

        s &= cmBold & Trim(LabelF2.Text) & smFeed

        s &= "Copy rows and columns from Excel or another spreadsheet." & smFeed
        s &= "Click this icon to paste records and view them at the bottom of this screen." & smFeed
        s &= smFeed

        s &= cmBold & Trim(LabelF3.Text) & smFeed
        s &= "If visible, click this icon to display the most recently processed records and make them available for processing again." & smFeed
        s &= smFeed

        s &= cmBold & "Reverse Debits and Credits" & smFeed
        s &= "The box should be unchecked for normal postings." & smFeed
        s &= "If checked, Debits will become Credits and Credits will become Debits.  This box is typically checked in order to reverse posting transactions from a previous file that was posted in error." & smFeed
        s &= smFeed

        s &= smFeed
        s &= cmBold & "Posting date:" & smFeed
        s &= "The date to be placed into the upload posting file." & smFeed
        s &= smFeed


        s &= cmBold & "Effective date (applicable only if your upload format supports this):" & smFeed
        s &= "An effective date to be placed into the upload posting file, typically different from Posting date to indicate postings are to be backdated to a previous day or month." & smFeed
        s &= smFeed

        s &= cmBold & Trim(LabelF1.Text) & smFeed
        s &= "Opens a larger Help screen displaying this information plus your Notes, all of which can also be sent to a printer." & smFeed

        s &= smFeed
        s &= smFeed

        s &= cmBold & "Notes:" & smFeed
        s &= "Notes are always saved when closing the screen or Escape." & smFeed
        s &= smFeed

        Return s

    End Function

    Private Function pfunRTB2Text() As String

        Dim s As String = ""

        Return s

    End Function

    Private Sub psubLoadSetupEditPMethods()
        ' Acts only when LabelF6 is visible, which Load allows only with allocation on.
        If LabelF6.Visible = True Then
            Cursor = System.Windows.Forms.Cursors.WaitCursor
            qsubLock("T")
            If moddata.imError = 0 Then
                Dim f1 As Form = New SetupEditPMethods
                ' This flag is True only for the lifetime of the setup dialog and is cleared after
                ' it closes.
                bmWasSetupEditCalledFromFieldsScreen = True
                Try
                    f1.ShowDialog(Me)
                Catch ex As Exception
                    Dim sMsg As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                    Dim sError As String = "An error occurred trying to open (or while operating within) module: " & f1.Name & smFeed
                    qsubInternalError(sError, sMsg)
                Finally
                    f1.Dispose()
                    Try
                        qsubUnLock("T")
                    Catch
                    End Try
                End Try
            Else
                ' A failed lock is cleared here so the next action is not blocked by a stale
                ' error.
                moddata.imError = 0
            End If
            bmWasSetupEditCalledFromFieldsScreen = False
            Refresh()
            ' Emptying the cached methods and cost centres makes psubProcessTheRecords read them
            ' again, because it reloads each only when its count is 0, so edits made in the dialog
            ' take effect at the next F7.
            almMethods = New ArrayList
            almCostCenters = New ArrayList
            Cursor = System.Windows.Forms.Cursors.Default
            qsubMoveCursor(alMoveCursorArray)
        End If
       
    End Sub

    Private Sub psubEscape()
		psubclose()
	End Sub

	''' <summary>
	''' Saves notes and drops the unused save lists before closing. Escape reaches this method
	''' twice, once directly and once from the Closed handler, so the notes are written twice with
	''' the same text.
	''' </summary>
	Private Sub psubclose()
		psubSaveNotes()

		alLV1DataToSave = New ArrayList
		alLV2DataToSave = New ArrayList
        Me.Close()
	End Sub

	Private Sub psubF1()
		Cursor = System.Windows.Forms.Cursors.WaitCursor
		' The enlarged help shows the same text as RTB1 followed by the user's notes.
		ModForm.qsubQuickHelp(pfunRTB1Text() & smFeed & smFeed & cmBold & "YOUR NOTES:" & smFeed & TBoxNotes.Text & smFeed)
		ModForm.qsubMoveCursor(alMoveCursorArray)
		Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Passes the file name through sThreadFileName, which psubThreadReadFile reads; the read runs
	''' inline here. Any exception is shown, and the first-row check still runs.
	''' </summary>
	Private Sub psubReadExcelFile(ByVal sName As String)
		sThreadFileName = sName
		Try
			psubThreadReadFile()
		Catch ex As Exception
			qfunMsgBox(ex.ToString, "Opening ProgressBar open in FormSpreadImport", "K", "K", "1")

		End Try
		psubCheckFirstRecord()

		Refresh()
		qsubMoveCursor(alMoveCursorArray)
		Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	Private Sub psubThreadReadFile()
		qsubPBarBeginThread2014()
		ModForm.qsubPBar(-1, 100, "Reading Import File. Please wait ....")
		bDidTheyPaste = False
		alPastedArray = New ArrayList
		Dim c5 As New ClassOpenAFile
		' The reader returns the rows; when it sets imError, the first element holds the error
		' message shown below instead of data.
		alPastedArray = c5.ClassOpenAFileReadAFile(Me, sThreadFileName, "", "", bOpenMultipleSheets, True)
		Refresh()
		If imError > 0 Then
			' On error the progress bar is marked cancelled so nothing further is built from this
			' read.
			bmCancelPBar = True
			Dim sMsg As String = CStr(alPastedArray(0))
			qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(200), "Error reading file", "O", "O", "1")
			Refresh()
		ElseIf Not bmCancelPBar Then
			bDidTheyPaste = True
			' Rows from a file are treated like a paste; ListView1 is marked updated only if the
			' build was not cancelled and produced items.
			psubPopulateListView(1, alPastedArray, True)
			If Not bmCancelPBar Then
				If ListView1.Items.Count > 0 Then
					bListView1WasUpdated = True
				End If
			End If
		End If
		qsubPBarEndThread2014()
		' Error and cancel flags are reset and the pasted rows dropped, so the next action starts
		' clean.
		imError = 0
		bmCancelPBar = False
		alPastedArray = New ArrayList
	End Sub

	''' <summary>
	''' Sets the target list and paste flag read by psubThreadPaste before the worker starts, then
	''' shows F7 only when ListView1 holds more than one item, that is a header row plus at least
	''' one record.
	''' </summary>
	Private Sub psubF2Paste(ByVal iListView As Integer, ByVal bTheirPaste As Boolean)
		iAmListView1or2 = iListView
		bDidTheyPaste = bTheirPaste
		Cursor = System.Windows.Forms.Cursors.WaitCursor
		' When recalling saved records, alPastedArray already holds them from btnSamFile_Click and
		' must not be cleared.
		If Not bIAmReadingSAMrecords Then
			alPastedArray = New ArrayList
		End If
		LabelF7.Visible = False
		' oThread is assigned before qsubPBarStartoThread is called; psubF7Process uses the same
		' pairing.
		oThread = New System.Threading.Thread(AddressOf psubStartThreadPaste)
		qsubPBarStartoThread(Me, "Journal Voucher")
		If ListView1.Items.Count > 1 Then
			LabelF7.Visible = True
		Else
			LabelF7.Visible = False
		End If

		psubCheckFirstRecord()

		Refresh()
		qsubMoveCursor(alMoveCursorArray)
		Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	Private Sub psubStartThreadPaste()
		Try
			qsubPBarBeginoThread(Me)
			imError = 0
			bmCancelPBar = False
			' This flag is raised only around the paste step and lowered after it; the Catch also
			' resets imError and marks the progress bar cancelled.
			bmClipboardOutputIsAJournalVoucher = True
            ' The clipboard is read and the list filled on the screen's thread, which answers
            ' while the Please wait box is shown.
            ModInvokeDelegates.ModInvokeFormStep(Me, AddressOf psubThreadPaste)
            bmClipboardOutputIsAJournalVoucher = False
		Catch ex As Exception
			qsubThreadExError(ex.Message, ex.ToString)
			imError = 0
			bmCancelPBar = True
		Finally
			qfunIs2014NthreadAlive()
			qsubPBarEndoThread()
		End Try
		imError = 0
	End Sub

    Private Sub psubThreadPaste()


        Dim sClipboardHasProblem As String

        Dim s As String = "Reading Clipboard."
        If bIAmReadingSAMrecords = True Then
            s = "Importing records."
        End If
        ModForm.qsubPBar(-1, 100, s & "  Please wait ....")
        Dim i100 As Integer = 1
        ' The loop body runs once: i100 starts at 1 and is 2 after the first pass.
        Do
            sClipboardHasProblem = ""

            Dim bValidClipboardContents As Boolean = True
            ' The clipboard checks are skipped when recalling saved records, since those rows are
            ' already in alPastedArray.
            If Not bIAmReadingSAMrecords Then
                Try
                    Dim iData As IDataObject = Clipboard.GetDataObject()
                    ' Only text clipboard contents are accepted; anything else, or an exception
                    ' while reading the clipboard, leads to the message below and no list rebuild.
                    If Not iData.GetDataPresent(DataFormats.Text) Then
                        sClipboardHasProblem = "Clipboard contains other than text data." & smFeed
                        sClipboardHasProblem &= "(one Clipboard serves ALL copy functions)" & smFeed
                        bValidClipboardContents = False
                    End If
                Catch ex As Exception
                    sClipboardHasProblem = ex.Message & smFeed
                    bValidClipboardContents = False
                End Try
            End If
            If bValidClipboardContents Then
                If Not bIAmReadingSAMrecords Then
                    Dim iData As IDataObject = Clipboard.GetDataObject()
                    Try
                        ' The clipboard text is written to the paste file and read back line by
                        ' line, so clipboard rows and file rows reach psubPopulateListView in the
                        ' same form; a write failure is reported, and the read still happens.
                        Dim sw2 As StreamWriter = File.CreateText(modDataFunGetUserFolder(msPasteFile, False))
                        sw2.Write(CStr(iData.GetData(DataFormats.StringFormat)))
                        sw2.Flush()
                        sw2.Close()

                    Catch ex As Exception
                        Dim smsg As String = Err.Description & smFeed & ex.ToString & smFeed
                        Dim sError As String = "Problem with writing clipboard to disk." & smFeed & smFeed
                        sError &= msPasteFile & smFeed & smFeed & smsg & smFeed
                        ModForm.qsubFileError(sError)
                    End Try
                    alPastedArray = modDataFunReadAnyFileNew(msPasteFile, "Pasted data")
                End If
                ' Column names are cleared so the list builds its headers from the new rows.
                alMLVColumnNames = New ArrayList
                psubPopulateListView(iAmListView1or2, alPastedArray, bDidTheyPaste)
            Else
                sClipboardHasProblem &= smFeed
                sClipboardHasProblem &= "Please copy spreadsheet data and paste again." & smFeed
                qfunMsgBox(sClipboardHasProblem, "Unable to paste from Clipboard", "K", "K", "1")
            End If
            i100 += 1
        Loop Until i100 > 1

        imError = 0
        bmCancelPBar = False
        alPastedArray = New ArrayList
    End Sub

    Private Sub psubPopulateListView(ByVal ilistview2 As Integer, ByVal alArray As ArrayList, ByVal bDidTheyPaste As Boolean)
        Try
            ModListView.imRVWidthReportNumber = 19
            ' Saves the current ListView1 column widths before the list is rebuilt; errors are
            ' ignored so a width problem never stops the load.
            ModListView.modLVsubReopenAndSaveReportWidths(ModListView.imRVWidthReportNumber, ListView1)
        Catch ex As Exception

        End Try
        iAmListView1or2 = ilistview2
        labelWhatToAllocate.Visible = False

        If qfunIsEitherThreadAlive() Then
            ModForm.qsubPBar(-1, alArray.Count, "Building display")
        End If
        ' With more than two rows, rows are removed from the bottom up while their first
        ' cmChar-separated field is blank, stopping at the first non-blank one. For example, five
        ' rows whose last two start with a blank field leave three rows.
        If alArray.Count > 2 Then
            Try
                Dim i As Integer = 0
                For i = alArray.Count - 1 To 0 Step -1

                    If Trim(Split(CStr(alArray.Item(i)), cmChar, -1, CompareMethod.Text)(0)) = "" Then
                        alArray.RemoveAt(i)
                    Else
                        Exit For

                    End If
                Next
            Catch ex As Exception

            End Try

        End If

        ' The trimmed rows become the records F7 will save and post, so what is processed is
        ' exactly what is displayed.
        alTheirRecords = New ArrayList
        alTheirRecords.AddRange(alArray)
        Dim bWithborders As Boolean = True
        Dim bW As Boolean = True
        ListView1 = ModListView.pfunBuildListViewUsingArray(Me, ListView1, alArray, bWithborders, bW)

        ' With more than three columns, columns 1 to 3 are relabelled as account, amount (right
        ' aligned) and description; column 0 keeps the caption the builder gave it.
        If ListView1.Columns.Count > 3 Then
            Try
                ListView1.Columns.Item(1).Text = "A) AccountNumber"
                With ListView1.Columns.Item(2)
                    .Text = "B) Amount"
                    .TextAlign = HorizontalAlignment.Right
                End With
                ListView1.Columns.Item(3).Text = "C) Description"
            Catch
            End Try
        End If

        Dim i200 As Integer = ListView1.Items.Count
        If qfunIsEitherThreadAlive() Then
            ModForm.qsubPBar((alArray.Count + 1), 0, "Done")
        End If

        ' Reapplies this screen's stored widths to the rebuilt columns.
        Try
            ModListView.imRVWidthReportNumber = 19
            ModListView.modLVsubgetReportWidths(ListView1)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Warns when the first row's amount cell, column 2, looks like a number, since that row is
    ''' taken as the header and left out of posting. Lists with one row or fewer are skipped.
    ''' </summary>
    Private Sub psubCheckFirstRecord()
        If ListView1.Items.Count > 1 Then
        Else
            Exit Sub
        End If
        Try
            Dim s As String = ListView1.Items(0).SubItems.Item(2).Text
            Try
                ' With Option Strict Off this assignment converts the text implicitly; a
                ' non-numeric header such as "Amount" throws and skips the warning, while "125.50"
                ' converts and the caution below is shown.
                Dim d1 As Double = s

                Dim s5 As String = smFeed
                s5 &= cmBold & "Caution:" & smFeed
                s5 &= "The system expects the first imported row to contain column headers and, while displayed on the schedule, first row data is excluded from further processing." & smFeed
                s5 &= smFeed
                s5 &= "First row Amount is: " & s & smFeed
                s5 &= "This appears to be a valid amount which could be a record.  If so, it will not be processed because it is the first row (and may likely prevent Total Debits and Total Credits from agreeing)." & smFeed


                s5 &= ""
                s5 &= "You may continue but might want to verify the correct rows were imported." & smFeed


                qsubOK(s5, "First row appears to be a record")

            Catch ex As Exception

            End Try

        Catch

        End Try
    End Sub

    Private Sub psubF7Process()
        ' Needs at least two rows: the header and one entry.
        If ListView1.Items.Count < 2 Then
            Dim s5 As String = smFeed
            s5 &= "A header row with column descriptions and" & smFeed
            s5 &= "at least 1 journal entry is required." & smFeed
            s5 &= smFeed
            qsubOK(s5, "Insufficient number of records")

            Refresh()
            Exit Sub

        End If

        Dim i100 As Integer = 0
        ' A single-pass loop, so Exit For can leave early and still run the font and cursor reset
        ' after Next; the two Exit Sub paths for missing entries skip that reset.
        For i100 = 1 To 1
            If CheckBox1.Checked Then
                Dim s As String = "Reverse Debits and Credits box is checked." & smFeed
                s &= "     Debits will be Credits." & smFeed
                s &= "     Credit will be Debits." & smFeed
                s &= "     Normally used to reverse a previously posted file." & smFeed
                s &= smFeed
                s &= "Are you sure you want to reverse Debits and Credits?" & smFeed
                s &= smFeed
                ' Only an explicit Yes continues when reversal is checked; Cancel leaves without
                ' processing.
                If qfunMsgBox(s & qfunPadForBiggerMsgBox(300), "Reverse Debits and Credits?", "YC", "C", "") = "Y" Then
                    Refresh()
                Else
                    Exit For
                End If

            End If
            If alTheirRecords.Count = 0 Then
                qfunMsgBox("Nothing for a Journal", "No records", "O", "O", "")
                Exit For
            End If
            ' The voucher number and description are required only when their boxes are visible.
            If Me.TboxJV.Visible Then
                If Trim(TboxJV.Text) = "" Then
                    qsubOK("Please enter a Journal Voucher number.", "Required entry")
                    Exit Sub
                End If
            End If
            If TBoxDescription.Visible Then
                If Trim(TBoxDescription.Text) = "" Then
                    qsubOK("Please enter a Posting Description.", "Required entry")
                    Exit Sub
                End If
            End If

            ' The records are saved before processing, which is what makes F3 and the
            ' previous-records menu item available on the next load.
            modDatasubSaveAnyFile(sPreviousrecordsFile, "Imported records", alTheirRecords, True)
            bmCancelPBar = False
            ' bmMoreReportsAreComing is True only while the processing thread is started and is
            ' cleared right after.
            bmMoreReportsAreComing = True
            oThread = New System.Threading.Thread(AddressOf psubThreadProcess)
            qsubPBarStartoThread(Me, "Create import file")
            bmMoreReportsAreComing = False
            Refresh()
            qsubMoveCursor(alMoveCursorArray)
            Cursor = System.Windows.Forms.Cursors.Default
        Next

        ModListView.imRVWidthReportNumber = 19

        Refresh()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = System.Windows.Forms.Cursors.Default
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()

    End Sub

    Private Sub psubThreadProcess()
        Try
            qsubPBarBeginoThread(Me)

            ' The progress bar is closed only when processing finishes normally; on an exception
            ' the error is reported instead, and both flags are reset either way.
            psubProcessTheRecords()
            qsubPBarEndoThread()

        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        imError = 0
        bmCancelPBar = False
    End Sub

    Private Sub psubProcessTheRecords()
        ' Both dates default to smDate. The posting date goes to amCF(2) and the effective date to
        ' amCF(1); when only the posting date is shown, the effective date copies it.
        amCF(2) = smDate
        amCF(1) = smDate

        If DP1.Visible Then
            amCF(2) = ChangeDateToMDY(DP1.Value.Date.ToShortDateString)
        End If

        If DP2.Visible Then
            amCF(1) = ChangeDateToMDY(DP2.Value.Date.ToShortDateString)
        ElseIf DP1.Visible Then
            amCF(1) = amCF(2)
        End If

        Dim sPostDescription As String = ""
        If TBoxDescription.Visible = True Then
            sPostDescription = TBoxDescription.Text
        End If
        Dim sJournalVoucher As String = ""
        If TboxJV.Visible = True Then
            sJournalVoucher = TboxJV.Text
        End If
        Dim bTransx As Boolean = False
        If CheckBox1.Checked Then bTransx = True
        ' Builds transactions from the displayed rows, including the header row; the checkbox
        ' passes the reversal flag. The first journal is then shown.
        modsubU05CreateTransactions(alTheirRecords, sPostDescription, sJournalVoucher, bTransx, 1)
        psubCreateAndPrintJournal()
        ' Holds the transaction count before allocation, so the added number can be reported. For
        ' example, 10 before and 14 after gives "adding 4 transactions".
        Dim iTransactionCount As Integer = almJVArray.Count

        ' Allocation runs only when there are transactions, allocation is on and nothing was
        ' cancelled; methods and cost centres are read only when their lists are empty, and each
        ' read must leave imError at 0.
        If almJVArray.Count <> 0 AndAlso bmAllocate AndAlso Not bmCancelPBar Then
            If almMethods.Count = 0 Then
                modAllocateReadMasterMethods()
            End If
            If imError = 0 AndAlso almCostCenters.Count = 0 Then
                modAllocateReadCostCenters()
            End If
            If imError = 0 Then
                bmDidAnyAllocationsOccur = False
                salPage = New ArrayList
                ' These title lines prefix the allocation report, and imTitleLines records how
                ' many there are.
                salPage.Add(cmLineOne)
                salPage.Add("Allocation Report")

                salPage.Add("    Tx#=Journal Voucher Transaction Numbers.  In=the first Journal.  Out=the second Journal, after Allocations.")
                imTitleLines = salPage.Count

                almJVArray = modfunAllocateAllocate(almJVArray, False, True)
                almJVLineAmounts = New ArrayList

                If Not bmCancelPBar Then
                    ' The second journal is shown only when the allocation step reports that at
                    ' least one allocation happened.
                    If bmDidAnyAllocationsOccur Then
                        qfunOpenAForm(FPBarForm, "REPORTVIEW")
                        salPage = New ArrayList
                        If Not bmCancelPBar Then
                            alFASBErrors = New ArrayList
                            iTransactionCount = almJVArray.Count - iTransactionCount
                            MLVText = "Journal Voucher after allocating and adding " & iTransactionCount & modfunPlural(iTransactionCount, " transaction. ", " transactions. ")
                            psubCreateAndPrintJournal()
                        End If
                    End If
                End If
            End If
        End If
        imError = 0

        If Not bmCancelPBar Then
            ' Consolidation can only shrink the journal; a second journal is shown only when the
            ' count changed and something remains. For example, 14 before and 9 after reports
            ' "consolidating 5 transactions".
            If bmConsolidateJournal Then
                iTransactionCount = almJVArray.Count
                almJVArray = modfunConsolidateJournal(almJVArray)
                If iTransactionCount <> almJVArray.Count Then
                    If almJVArray.Count > 0 Then
                        iTransactionCount = iTransactionCount - almJVArray.Count
                        MLVText = "Journal Voucher after consolidating " & iTransactionCount & modfunPlural(iTransactionCount, " transaction. ", " transactions. ")
                        psubCreateAndPrintJournal()
                    End If
                End If
            End If
        End If

        Dim bIsDataNew As Boolean = False
        If Not bmCancelPBar Then

            If almJVArray.Count > 0 Then
                bIsDataNew = True
                ' Upload lines are built only from a non-empty journal; when none are produced a
                ' single space is stored, so the upload file is still written with one line.
                salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
            Else
                salPage = New ArrayList
            End If
            If salPage.Count = 0 Then
                salPage.Add(" ")
            End If
        End If

        If bmCancelPBar = False Then
            Dim al As New ArrayList
            Dim i As Integer = 0
            For i = 0 To salPage.Count - 1
                ' Each line is stripped of smFeed before saving, so the file and the clipboard
                ' copy hold one record per element.
                al.Add(CStr(salPage.Item(i)).Replace(smFeed, ""))
            Next

            salPage = New ArrayList
            ' The upload file name is taken from company row 0, column 17; only new data is copied
            ' to the clipboard and shown.
            modDatasubSaveAnyFile(samCompanies(0, 17), "Upload file", al, True)
            If bIsDataNew Then
                qsubCopyToClipboard(al, True, samCompanies(0, 17))
                qsubViewClipboard()
            End If
        End If
        ' Shared report and journal globals are cleared so the next run or screen starts empty.
        balClipboardArray = New ArrayList
        bmClipboardActive = False
        almJVArray = New ArrayList
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""
    End Sub

    Private Sub psubCreateAndPrintJournal()
        ' Report number 15 is set before the journal view is opened; this screen's list returns to
        ' 19 in psubF7Process.
        ModListView.imRVWidthReportNumber = 15
        If bmCancelPBar = False Then
            ' Each step is skipped once the progress bar is cancelled, while the report globals
            ' are cleared regardless so the next report starts empty.
            modsubU05CreateJournalVoucher()
        End If
        If bmCancelPBar = False Then
           qfunOpenAForm(Me, "REPORTVIEW")
        End If
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""
    End Sub

    Private Sub psubBrowse()
        Dim oFileDialog As New OpenFileDialog
        Try
            ' The form's own dialog replaces the new one, so its filter and last location carry
            ' over between uses.
            oFileDialog = OpenFileDialog1
            With oFileDialog
                Dim c5 As New ClassOpenAFile
                .Filter = c5.ClassOpenAFileBrowseFilters(1)
                .FileName = sPreviousOpenedFile
                ' With no previous file, the dialog opens at the root of the drive holding the
                ' program.
                If Trim(sPreviousOpenedFile) = "" Then
                    qsubFullFileName(smProgram)
                    .InitialDirectory = Path.GetPathRoot(sqFullFileName)
                    .FileName = ""
                End If
            End With
            If oFileDialog.ShowDialog() = DialogResult.OK Then
                Cursor = System.Windows.Forms.Cursors.WaitCursor
                Refresh()
                ' The chosen file goes onto the recent list before reading, so it appears there
                ' even if the read reports an error.
                sPreviousOpenedFile = Trim(oFileDialog.FileName)
                psubUpdateClonedMenu()
                mFilesOpened.Enabled = qFileMenuFiles(1).Visible
                psubReadExcelFile(sPreviousOpenedFile)

                bmCancelPBar = False
            End If

        Catch ex As Exception
            qfunMsgBox(ex.Message.ToString & smFeed & ex.ToString & smFeed, "Open file dialog error", "O", "O", "1")
        End Try
        Cursor = System.Windows.Forms.Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    Private Sub FormVALREREL65_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Allocation is forced on for this screen; the Closed handler restores the value saved in
        ' bWasAllocation.
        moddata.bmAllocate = True
        Text = "Import journal postings for " & samCompanies(ModCustomer.imCompanyNumber, 4)
        qsubSetFormSizes(Me)

        salPage = New ArrayList
        salPage.AddRange(Controls)
        moddata.ModForm.qsubSetControls(salPage)
        salPage = New ArrayList
        If ModCustomer.imCompanyCount > 1 Then
        Else

            Dim bShowInTaskbar As Boolean = ShowInTaskbar
        End If
        ' Keeps the form height for later; Panel1 is sized to reach 4 pixels short of that height.
        iKeepMyFormHeight = iMyFormHeight
        With PanelScreens
            .Top = 0
            .Left = 0
        End With

        ModColor.psubModColorBlueFade(Me, PanelScreens)
        alMLVColumnNames = New ArrayList
        Panel1.Height = iMyFormHeight - (Panel1.Top + 4)

        Dim p2 As Panel = Panel2

        ' The order of these labels is the order used for label setup and cursor moves; LabelF6
        ' joins only when allocation is on.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelF7)
            .Add(LabelF4)
            If bmAllocate Then
                LabelF6.Visible = True
                .Add(LabelF6)
                ToolTip1.SetToolTip(LabelF6, " Click to edit Allocation methods. ")
                If Not bShortFile Then
                    LabelF6.Top = 10
                End If
            Else
                LabelF6.Visible = False
            End If
        End With
        ' On Windows 7 the labels are laid out left to right with 10-pixel gaps and 40 before F7.
        ' For example, LabelF1 at Left 10 and width 150 puts F2 at 170, F3 at 330 and F6 at 490.
        If qfunWin7() Then
            LabelF1.Width = 150
            LabelF2.Width = LabelF1.Width
            LabelF2.Left = LabelF1.Left + LabelF1.Width + 10
            LabelF3.Width = LabelF1.Width
            LabelF3.Left = LabelF2.Left + LabelF2.Width + 10
            LabelF6.Left = LabelF3.Left + LabelF3.Width + 10
            LabelF7.Width = LabelF1.Width
            LabelF7.Left = LabelF6.Left + LabelF6.Width + 40
        End If
        Dim sToolTipF10 As String
        Dim i As Integer
        For i = 0 To alMoveCursorArray.Count - 1
            With CType(alMoveCursorArray.Item(i), Label)
                modLabelInit(CType(alMoveCursorArray.Item(i), Label), 0, True, Trim(.Text), "", True)
            End With
        Next
        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(LabelF2, " Click to paste records that you just copied from a spreadsheet. ")
            .SetToolTip(LabelF3, " Click to recall most recently processed records. ")
            .SetToolTip(LabelF7, " Click to begin the process. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
            sToolTipF10 = " Click to check and uncheck. " & smFeed
            sToolTipF10 &= " If checked, normal Debits become Credits, Credits become Debits. " & smFeed
            sToolTipF10 &= " Typically used to reverse a file posted in error. "
            .SetToolTip(CheckBox1, sToolTipF10)
        End With

        ' The menu must be built before psubInitialize, which sets Enabled on mMenuSAMFile; run
        ' earlier, that would only change the placeholder item that psubMyMainMenu replaces.
        psubMyMainMenu()
        psubInitialize()

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()

        Try


            Me.WindowState = FormWindowState.Maximized

        Catch

        End Try
        If qfunTrialDemo() Then
            sToolTipF10 = ""
            ' In the trial version the overview text is reused in this variable and shown once at
            ' load.
            sToolTipF10 = ModDocVALREREL.PfunModVALRERELDocS("S40")

            qfunMsgBox(sToolTipF10 & qfunPadForBiggerMsgBox(300), "Overview", "O", "O", "")
        End If
        ' bIAmLoaded becomes True only after every setup step has run.
        bIAmLoaded = True
        Cursor = System.Windows.Forms.Cursors.Default
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)

        RTB1.Focus()
    End Sub

    Private Sub FormJournalPaste_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		moddata.smKeyDown = e.KeyCode
		' Each function key acts only while its label is visible, so keys follow the same
		' availability as the on-screen icons.
		Select Case moddata.smKeyDown
			Case Keys.Escape   'Exit, quit and save
				psubEscape()
			Case Keys.F1       'F1 Help
				psubF1()
			Case Keys.F2
				If LabelF2.Visible Then
					btnf2_Click(sender, New System.EventArgs)
				End If
			Case Keys.F3
				If LabelF3.Visible Then
					btnf3_Click(sender, New System.EventArgs)
				End If
			Case Keys.F4
				If LabelF4.Visible Then
					btnf4_Click(sender, New System.EventArgs)
				End If
			Case Keys.F6
				If LabelF6.Visible Then
					btnf6_Click(sender, New System.EventArgs)
				End If
			Case Keys.F7
				If LabelF7.Visible Then
					btnf7_Click(sender, New System.EventArgs)
				End If

		End Select
	End Sub

	Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ContextMenu1.Popup
		' When there is no source control, or RTB1 was clicked, the menu is built for RTB1.
		Dim c1 As System.Windows.Forms.Control = Me.ContextMenu1.SourceControl
		If c1 Is Nothing Then
			c1 = RTB1
		ElseIf qfunWasIClicked(RTB1) Then
			c1 = RTB1
		End If
		' The menu is rebuilt on every popup, with each item enabled only while its label is
		' visible.
		Me.ContextMenu1.MenuItems.Clear()

		Dim ThisContextMenu As New ContextMenu
		Dim bAreYouABox As Boolean = ModForm.qfunAmIABox(c1)
		With ThisContextMenu.MenuItems
			.Add(Trim(LabelF1.Text).Replace("F1", ""), AddressOf btnf1_Click)

            ' Box editing commands are added only for text boxes; errors while adding them are
            ' ignored.
            If bAreYouABox Then
                Try
                .Add("-")
                QsubBoxMenuAddTo(ThisContextMenu)


                Catch ex As Exception

                End Try
            End If
            .Add("-")
            .Add(Trim(LabelF2.Text).Replace("F2", ""), AddressOf btnf2_Click).Enabled = LabelF2.Visible
			.Add("-")
			.Add(Trim(LabelF3.Text).Replace("F3", ""), AddressOf btnf3_Click).Enabled = LabelF3.Visible
			.Add("-")
			.Add(Trim(LabelF7.Text).Replace("F7", ""), AddressOf btnf7_Click).Enabled = LabelF7.Visible
			.Add("-")
			.Add(Trim(LabelF4.Text).Replace("F4", ""), AddressOf btnf4_Click).Enabled = LabelF4.Visible
		End With

		qsubAreMenusIdentical(Me.ContextMenu1, ThisContextMenu)
	End Sub

	Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		psubEscape()
	End Sub

	Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		psubF1()
	End Sub

	Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		' Pasting starts only when the clipboard check passes; otherwise a message is shown and
		' nothing changes.
		If qsubIsPastingOkay() Then
			psubF2Paste(1, True)
		Else
			qfunMsgBox("Clipboard contains invalid paste data", "Invalid Clipboard contents", "O", "O", "1")
		End If


	End Sub

	Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)

		btnSamFile_Click(sender, New System.EventArgs)


	End Sub
	Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		psubF7Process()
		Refresh()
	End Sub

	Private Sub btnSamFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Refresh()
		' Reads the rows saved at the last F7. Nothing happens when the file is empty or missing,
		' apart from updating F7 visibility.
		alPastedArray = moddata.modDataFunReadAnyFile(sPreviousrecordsFile, "Previously imported records")
		If alPastedArray.Count > 0 Then
			Refresh()
			' The flag must be set before psubF2Paste so the rows read here survive into
			' psubThreadPaste, and it is cleared straight after.
			bIAmReadingSAMrecords = True
			bDidTheyPaste = True

			psubF2Paste(1, True)
			bIAmReadingSAMrecords = False
			alPastedArray = New ArrayList
		End If
		' F7 appears only when the list holds a header and at least one record.
		If ListView1.Items.Count > 1 Then
			LabelF7.Visible = True
		Else
			LabelF7.Visible = False
		End If

		' moddata.almRecords is cleared after every recall.
		moddata.almRecords = New ArrayList
		Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	Private Sub btnf5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		If bShortFile Then

		Else

		End If

	End Sub

	Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		' The setup screen is reachable only with allocation on.
		If bmAllocate Then


			psubLoadSetupEditPMethods()

		End If
	End Sub

	Private Sub btnf4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		psubEscape()
	End Sub

	Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs)
		' Each browse entry sets the worksheet flag first, because psubThreadReadFile passes it to
		' the file reader.
		bOpenMultipleSheets = False
		psubBrowse()
	End Sub

	Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As EventArgs)
		psubPrintPrefs()
	End Sub

	Private Sub btnBrowseMultiple_Click(ByVal sender As Object, ByVal e As EventArgs)
		bOpenMultipleSheets = True
		psubBrowse()
	End Sub

#Region "Label Click"
	Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		Dim e1 As New System.EventArgs
		btnEscape_Click(sender, e1)
	End Sub

	Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		psubF1()
	End Sub

	Private Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF2.MouseUp
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		Dim e2 As New System.EventArgs
		btnf2_Click(sender, e2)
	End Sub

	Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		Dim e4 As New System.EventArgs
		btnf4_Click(sender, e4)
	End Sub

	Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		Dim e3 As New System.EventArgs
		btnf3_Click(sender, e3)
	End Sub
	Private Sub LabelF7_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF7.MouseUp
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		Dim e8 As New System.EventArgs
		btnf7_Click(sender, e8)
	End Sub

	Private Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		Dim ef5 As New System.EventArgs
		btnf5_Click(sender, ef5)
	End Sub

	Private Sub LabelF6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF6.MouseUp
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		Dim ef6 As New System.EventArgs
		btnf6_Click(sender, ef6)
	End Sub

	Private Sub LabelF7_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF7.VisibleChanged
		' Keeps the menu item enabled state equal to the label visibility; hiding LabelF7 at the
		' start of a paste therefore also disables the menu entry.
		mMenuF7.Enabled = LabelF7.Visible
	End Sub


	Private Sub LabelF2_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF2.VisibleChanged
		mMenuF2.Enabled = LabelF2.Visible
	End Sub

	Private Sub LabelF3_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF3.VisibleChanged
		mMenuF3.Enabled = LabelF3.Visible
	End Sub

#End Region

    Private Sub FormJournalPaste_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
		' Saves notes, the recent-file list and ListView1 column widths under report number 19,
		' then restores the allocation flag and empties the shared journal, method, cost centre
		' and report globals used by this screen.
		psubclose()
		ModListView.psubmodLVSaveMenuFiles(sFilesToOpenName)
		ModListView.imRVWidthReportNumber = 19
		ModListView.modLVsubReopenAndSaveReportWidths(ModListView.imRVWidthReportNumber, ListView1)
        moddata.bmAllocate = bWasAllocation
        almJVArray = New ArrayList
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        alFASBErrors = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        almMethods = New ArrayList
        ListView1.Dispose()
        ListView2.Dispose()
    End Sub

    Private Sub RTB1_mouseup(sender As Object, e As MouseEventArgs) Handles RTB1.MouseUp
		If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
		' A left click in the help pane clears the list selection and opens any help link at the
		' click position; link errors are ignored.
		ListView1.SelectedItems.Clear()
		Try
			moddata.ModForm.qsubRTBOpenHelpLink(RTB1.SelectionStart, RTB1, sRTBLinks)
		Catch
		End Try
	End Sub
	Private Sub SetFileNameTrue_Click(sender As Object, e As EventArgs)
		' The worksheet flag must be set before the shared handler, which reads the file through
		' psubReadExcelFile.
		bOpenMultipleSheets = True
		SetFileName1_Click(sender, New System.EventArgs)
	End Sub
	Private Sub SetFileNameFalse_Click(sender As Object, e As EventArgs)
		bOpenMultipleSheets = False
		SetFileName1_Click(sender, New System.EventArgs)
	End Sub
	Private Sub SetFileName1_Click(sender As Object, e As EventArgs)
		Dim c1 As MenuItem = CType(sender, MenuItem)

		' The first two characters of the menu caption are read as a number that indexes the
		' recent-file names. For example, a caption starting "2 " selects entry 2.
		Dim sName As String = sqModFileNames(CType(c1.Text.Substring(0, 2), Decimal))
		If qfunDoesFileExist(sName) Then
			' The name stored comes from sqModFullFileName after the existence check, not from
			' sName.
			sPreviousOpenedFile = Trim(sqModFullFileName)
			psubUpdateClonedMenu()
			psubReadExcelFile(sPreviousOpenedFile)

			bmCancelPBar = False

		Else
			qfunMsgBox(sName & smFeed & "Path\File does not exist." & smFeed & Text & smFeed & smFeed, "Invalid path/file", "O", "O", "1")
		End If
		' Recomputed after every attempt because opening a file can change the recent list.
		mFilesOpened.Enabled = qFileMenuFiles(1).Visible

		Cursor = System.Windows.Forms.Cursors.Default

		qsubMoveCursor(alMoveCursorArray)
	End Sub

	Private Sub CheckBox1_Click(sender As Object, e As EventArgs) Handles CheckBox1.Click
		' With AutoCheck, Checked already holds the new state when Click fires, so the caption
		' always describes the current setting.
		If CheckBox1.Checked Then
			CheckBox1.Text = "Reversal = Yes. Debits become Credits, Credits become Debits"
		Else
			CheckBox1.Text = "Reverse Debits and Credits = No"
		End If
	End Sub
	Private Sub psubShowMarketing_click(sender As Object, e As EventArgs)
		Dim f1 As FormMarketingRTB = New FormMarketingRTB

		f1.ShowDialog(Me)
		f1.Dispose()
	End Sub
	Private Sub FormVALREREL65_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
		' Every width is 800 plus the value returned for this form. For example, 200 gives
		' PanelScreens a width of 1000 and RTB1 a width of 1000 minus its Left.
		Dim w As Integer = ModColor.modColorfunHowWideAmI(Me)
		Try

			PanelScreens.Width = 800 + w

			For Each c1 As System.Windows.Forms.Control In Me.Controls
				' The panel named after PanelScreens with "PB" appended, compared without case, is
				' given the same width; the search stops at the first match.
				If UCase(c1.Name) = UCase(PanelScreens.Name) & "PB" Then
					c1.Width = PanelScreens.Width
					Exit For
				End If
			Next

			If qfunWin7() Then
				LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
				LabelF4.BringToFront()
			End If

            RTB1.Width = 800 - RTB1.Left + w
            RTB1.Height = GroupBox1.Height
			RTB1.Refresh()

			Panel1.Width = 800 - Panel1.Left + w
			' Panel1 fills the form height less its top, the caption, the menu and a horizontal
			' scroll bar, and ListView1 fills Panel1 below its own top; any layout error is
			' ignored.
			Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            ListView1.Height = Panel1.Height - ListView1.Top
            ListView1.Width = Panel1.Width
        Catch
		End Try
	End Sub

End Class
