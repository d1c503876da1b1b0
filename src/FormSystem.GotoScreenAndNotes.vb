' Dispatches a menu screen number to the matching import, edit, report, allocation or utility
' routine, wrapping every choice in the same setup and teardown. psubGoto first checks the system
' date, updates the caption, clears the new and updated record counters and the ListView2
' selection. After the chosen case it resets the form-level working lists and flags so the next
' screen starts empty, and then optionally calls psubNotesLOG. psubNotesLOG appends a byte-count
' audit line for the notes file to a per-company text file. psubUserPrefs switches settings
' between the user level and the system level, then reloads the preferences.
Option Strict Off
Option Explicit On

Imports System.Collections
Imports System.Windows.Forms
Imports System.Drawing

Imports VB = Microsoft.VisualBasic

Partial Public Class FormSystem
    Inherits MasterForm

    ''' <summary>
    ''' sScreenNumber is matched as a string, so "1" through "29" pick a case and any other value
    ''' runs only the common setup and teardown.
    ''' </summary>
    Private Sub psubGoto(ByVal sScreenNumber As String)
        qsubTestSystemDate()
        Me.Refresh()
        psubSetMyText(True)
        imodNewRecords = 0
        imodUpdatedRecords = 0
        Dim bError As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        ' The list selection is cleared before dispatch so a highlighted row is not carried into
        ' the screen that opens next.
        If ListView2.SelectedItems.Count > 0 Then
            qsubDouseListViewIndex(ListView2)
        End If

        ' bMove stays True unless a spreadsheet import succeeds; it decides whether the cursor is
        ' moved during teardown.
        Dim bMove As Boolean = True
        Select Case sScreenNumber
            Case "1" ' $ allocations.  (Relates to SS import.)
                Dim stCase As String = "S02"
                ' The document code defaults to "S02" and is replaced only when the first
                ' company's code matches "ALQ" or "ABQ", compared without regard to case.
                If UCase(samCompanies(0, 1)) = "ALQ" Then
                    stCase = "A30"
                End If
                If UCase(samCompanies(0, 1)) = "ABQ" Then
                    stCase = "B40"
                End If
                ModLabelDoDoc(Me, stCase)

            Case "2" 'Import ALFA ReCharge
                ModCustomer.bmodSS = False
                imodOriginalRecordCount = 0
                If bALFA Then
                    Me.Cursor = Cursors.WaitCursor
                    psubLabelProgress(True, "-  ALFA Interface  -", LabelALFA)
                    psubLabelProgress(False, "", Nothing)
                    Me.Refresh()
                    bmCancelPBar = False
                    Me.Cursor = Cursors.Default
                    ' bError is still False at this point, so whenever bALFA is set the Exit
                    ' Select is taken and psubF5 runs only when bALFA is off.
                    If bError = False Then Exit Select
                End If
                psubF5()

            Case "3"
                iAmReport = 99
                psubF6(7)

            Case "4" ' Import spreadsheet
                ' The choice defaults to "Y", so the import goes ahead without a prompt unless
                ' this is a trial demo with the demo note enabled.
                Dim stChoice As String = "Y"
                If qfunTrialDemo() And bmDemoNote1 Then
                    Dim stMsg As String = smFeed & "Demo note:" & smFeed
                    stMsg = stMsg & smFeed
                    stMsg = stMsg & cmGreen & cmBold & "If your records are in Excel ...." & smFeed
                    stMsg = stMsg & "The demo contains an Excel file with sample records." & smFeed
                    stMsg = stMsg & "    You can import this file to obtain an overview of the process." & smFeed
                    stMsg = stMsg & "    After the next screen opens, click ""Open Excel""." & smFeed
                    stMsg = stMsg & smFeed
                    stMsg = stMsg & cmGreen & cmBold & "If your records are in a spreadsheet other than Excel ...." & smFeed
                    stMsg = stMsg & "     After the next screen opens, click ""Edit Field Table screen""." & smFeed
                    stMsg = stMsg & "          The Field Table screen tells the system ""which"" columns contain ""what"" data." & smFeed
                    stMsg = stMsg & "     Then open the spreadsheet with your records." & smFeed
                    stMsg = stMsg & "     Copy all of your records." & smFeed
                    stMsg = stMsg & "     On the ""Edit Field Table screen"", click the paste icon to ""see"" your records." & smFeed
                    stMsg = stMsg & smFeed
                    stMsg = stMsg & "For assistance with importing an existing worksheet or if you have other questions," & smFeed
                    stMsg = stMsg & "please call us at 1-800-555-0100." & smFeed
                    stMsg = stMsg & smFeed
                    stMsg = stMsg & "About our existing clients ...." & smFeed
                    stMsg = stMsg & "Some never imported records from a worksheet.  They entered their records to the database." & smFeed
                    stMsg = stMsg & "Some imported and converted their worksheet records to the database." & smFeed
                    stMsg = stMsg & "Some import and add new records each month because new records are generated at branch sites." & smFeed
                    stMsg = stMsg & "Some always import their entire worksheet each month (they use Excel as their primary database)." & smFeed
                    stMsg = stMsg & smFeed
                    stChoice = qfunMsgBox(stMsg & qfunPadForBiggerMsgBox(600), "Continue with import?", "YC", "O", "")
                End If
                ' Only the "C" answer skips the import; any other answer continues.
                If stChoice <> "C" Then
                    bmReplaceMasterFileWithImportedRecords = False
                    bmodSS = True
                    bmSSAddNew = True
                    bError = pfunOpenSpreadsheet(LabelSSImport)
                    ' When the master file was replaced, every record counts as original, so the
                    ' baseline is zeroed. Otherwise new records are the growth over the baseline,
                    ' e.g. 120 records after import with 100 before gives 20.
                    If bmReplaceMasterFileWithImportedRecords Then
                        imodOriginalRecordCount = 0
                    Else
                        imodNewRecords = almRecords.Count - imodOriginalRecordCount
                    End If
                    ' The replace flag is cleared straight after it is read, so a replace request
                    ' lasts for one import only.
                    bmReplaceMasterFileWithImportedRecords = False
                    If bError = True Then
                        psubF5()
                    Else
                        If bmmodIDNotesIsOpen Then modIDNotesCloseNotes()
                        ' After a successful import the cursor is left where the import put it,
                        ' because the teardown skips qsubMoveCursor.
                        bMove = False
                    End If
                End If

                'Edit a spreadsheet
            Case "5"
                bmReplaceMasterFileWithImportedRecords = False
                bmodSS = True
                ' Same flow as the import case, but with bmSSAddNew False, so the spreadsheet is
                ' opened for editing rather than for adding records.
                bmSSAddNew = False
                bError = pfunOpenSpreadsheet(LabelSSEditUsing)
                bmReplaceMasterFileWithImportedRecords = False
                imodOriginalRecordCount = 0
                If bError = True Then
                    psubF5()
                Else
                    If bmmodIDNotesIsOpen Then modIDNotesCloseNotes()
                End If

                'N/A
            Case "6"
                psubAllocate(False)

                'N/A (was direct recording)
            Case "7"
                iAmReport = 97
                psubF6(7)

                'sDS
            Case "8"
                psubDescriptions(9)

                'tDS
            Case "9"
                psubDescriptions(10)

                'dDS
            Case "10"
                psubDescriptions(11)

            Case "11"
                psubDescriptions(12)

            Case "12"
                psubDescriptions(13)

            Case "13"
                psubPrintPrefs()

            Case "14" ' View demo records only
                psubDemoOptions()

            Case "15"
                'report, next screen.
                psubDemoOptions()

                'Help
            Case "16"
                qsubAboutHelp()
                psubFocus()

            Case "17" ' My Reports
                psubMyReports()

                'allocate spreadsheet
            Case "18"
                psubAllocateASpreadsheet()
                ' The spreadsheet selection is cleared after allocating, so a later screen does
                ' not reuse it.
                smSSWhich = ""

                'g/l workpaper
            Case "19"
                bmodSS = False
                bmReplaceMasterFileWithImportedRecords = False
                Dim stMsg As String = ""
                stMsg = "In order for the import function to operate properly, an ALFA export file of ReCharge records must first be created." & smFeed
                stMsg = stMsg & smFeed
                stMsg = stMsg & "Has this file been created and does it contain current ALFA data?" & smFeed
                stMsg = stMsg & smFeed
                stMsg = stMsg & "Yes = Continue" & smFeed
                stMsg = stMsg & smFeed
                Dim stMsgChoice As String = qfunMsgBox(stMsg, "Is import file from ALFA current?", "YC", "C", "")
                ' The full ALFA file name is set only for the duration of psubF5 and cleared
                ' afterwards, so other paths through psubF5 see it empty.
                If stMsgChoice = "Y" Then
                    smALFAFullFileName = smALFAFileName
                    psubF5()
                    bmReplaceMasterFileWithImportedRecords = False
                    smALFAFullFileName = ""
                End If

            Case "20"
                ' The smaller progress bar flag is on only between the start and end of the
                ' progress thread, around the quick total.
                bmUseSmallerPbar = True
                qsubPBarBeginThread2014()
                qsubPBar(0, 100, "Reading Master file")
                psubmodLVQuickTotal(Me, True, qBoxGraph, QBoxPB)
                bmUseSmallerPbar = False
                qsubPBarEndThread2014()
                ' If the graph box is still showing after the thread ends, it is stepped and then
                ' hidden, so it does not stay on screen.
                If qBoxGraph.Visible Then
                    qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
                    qBoxGraph.Visible = False
                End If
                ' The record list is replaced after the quick total so the records read for it are
                ' not kept.
                almRecords = New ArrayList
            Case "21"
                psubEditRTQGLAccounts()
            Case "22"
                psubImportRTQTransactions()
            Case "23"
                psubviewRTQRecords()
            Case "24"
                ' The application code and company number are saved so they can be put back if the
                ' routine called below switches company.
                Dim stAppU As String = smAPPU
                Dim iCo As Integer = imCompanyNumber
                Select Case smAPPU
                    Case "U01"
                        ' The spreadsheet options are System.txt's: kept while U01 sets its own.
                        Dim stSSWhatTheyHave As String = smSSWhatTheyHave
                        bHasMasterFile = True
                        bmAllocate = True
                        bmAdditionalReporting = True
                        smSSWhich = "A"
                        smSSWhatTheyHave = "A"
                        psubU01Allocate()
                        bHasMasterFile = False
                        bmAllocate = False
                        bmAdditionalReporting = False
                        smSSWhich = ""
                        smSSWhatTheyHave = stSSWhatTheyHave
                        bDisplayReportList = False
                    Case "U02"
                        ' ibShortCount is saved and restored around the routine, and bEOM takes
                        ' the U02 month-end setting only for the duration of this call.
                        Dim iTempShortCount As Integer = ibShortCount
                        bHasMasterFile = True
                        bEOM = bmU02isEOM
                        bmAdditionalReporting = True
                        psubU02Amortize()
                        ibShortCount = iTempShortCount
                        bEOM = False
                        bmAdditionalReporting = False
                        bHasMasterFile = False
                    Case "U04"
                        ' Unlike U02, U04 always runs with bEOM True and with actual-day
                        ' calculation enabled, and both flags are cleared afterwards.
                        bmodU04CalculateActualDays = True
                        Dim iTempShortCount As Integer = ibShortCount
                        bHasMasterFile = True
                        bEOM = True
                        bmAdditionalReporting = True
                        psubU04Daily()
                        ibShortCount = iTempShortCount
                        bEOM = False
                        bmAdditionalReporting = False
                        bHasMasterFile = False
                        bmodU04CalculateActualDays = False
                    Case "U05"
                        Dim iTempShortCount As Integer = ibShortCount
                        ' ibShortCount is forced to 20 for the upload and restored afterwards,
                        ' e.g. a saved value of 6 returns to 6.
                        ibShortCount = 20
                        bmUpload = True
                        bmAdditionalReporting = True
                        bmUpload = True
                        psubU05Upload()
                        ibShortCount = iTempShortCount
                        bmUpload = False
                        bmAdditionalReporting = False
                        bmUpload = False
                    Case "U06"
                        bHasMasterFile = False
                        bmAdditionalReporting = False
                        psubU06EffectiveRate()
                    Case "U07"
                        bHasMasterFile = False
                        bmAdditionalReporting = False
                        psubU07SYD()
                    Case "VALREREL"
                        bHasMasterFile = False
                        bmAdditionalReporting = False
                        psubVALREREL()
                    ' An application code of "25" falls into this empty case and runs nothing.
                    Case "25"
                End Select
                ' With a single company, psubEnd runs after any of the routines above.
                If imCompanyCount = 1 Then
                    psubEnd()
                End If
                ' If the routine changed the application code, both the code and the company
                ' number are restored and the company display is refreshed.
                If stAppU <> smAPPU Then
                    smAPPU = stAppU
                    imCompanyNumber = iCo
                    psubDisplayCompany()
                End If
                qsubShrink()
                aGLArrayList = New ArrayList
            Case "25"
                Select Case smAPPU
                    ' Only these four application codes have an SRQ view; for any other code this
                    ' case does nothing.
                    Case "PPQ", "FXQ", "DEQ", "ACR"
                        psubSRQView()
                End Select

            Case "26"
                qfunOpenAForm(Me, "FASBKEN1")

                'activity log
            Case "27"
                psub27()

                'Companies
            Case "28"
                Dim i0 As Integer = ibShortCount
                ' In a short-file session, ibShortCount is capped at 6 while the journal form is
                ' open and restored afterwards, e.g. 50 becomes 6 and then 50 again.
                If bShortFile Then ibShortCount = 6
                psubOpenFormJournal()
                If bShortFile Then ibShortCount = i0

                'exit
            Case "29"
                End

        End Select
        ' Teardown: from here on, the code runs after every case except "29", which ends the
        ' program before reaching it.
        psubSetFonts()
        Me.Cursor = Cursors.Default

        ' The journal, allocation, clipboard, page and list-view working collections are recreated
        ' empty, so the next screen never sees data left by this one.
        almJVArray = New ArrayList
        almJVLineAmounts = New ArrayList
        smJVLineDebits = ""
        smjvlineCredits = ""
        malMultipleLines = New ArrayList()
        almMethods = New ArrayList()
        almCostCenters = New ArrayList()
        bmDidAnyAllocationsOccur = False
        balClipboardArray = New ArrayList
        salPage = New ArrayList
        MLV = New ArrayList
        MLVColumns = New ArrayList
        MLVText = ""
        ' The spreadsheet mode flags set by the import and edit cases are cleared here, whatever
        ' the outcome.
        bmodSS = False
        bmSSAddNew = False
        alMLVColumnNames = New ArrayList
        alFormOptionArray = New ArrayList
        alModIDNumbers = New ArrayList
        bmMySubtotals = False
        If bMove = True Then
            qsubMoveCursor(alMoveCursorArray)
        End If
        psubSetMyText(False)
        bmCancelPBar = False
        bmReverseJournal = False

        psubSetLVFontSizes()
        ' The audit line is written last, after the teardown, and only when notes logging is
        ' enabled.
        If bmMaintainALogOnNotes = True Then
            psubNotesLOG("GoTo: " & sScreenNumber)
        End If

    End Sub
    ''' <summary>
    ''' Appends one audit line per screen visit with the notes byte total, and marks the line when
    ''' the total differs from the previously logged one.
    ''' </summary>
    Private Sub psubNotesLOG(ByVal sScreen As String)
        Dim stFile As String
        ' The notes are opened here and closed at the end whether or not any lines were read.
        modIDsubNotesOpen("C")
        If alModIDNotesFile.Count > 0 Then
            Dim iIDNumbers As Integer
            Dim iDataLen As Integer
            iDataLen = 0
            Dim i As Integer
            ' Each notes line is split on cmChar. Its first field is compared with the ID list
            ' entry at the same index, and the length of its second field is added to the total.
            ' Every line therefore needs at least two fields, and the ID list needs at least as
            ' many entries as the notes.
            For i = 0 To alModIDNotesFile.Count - 1
                Dim aLine() As String
                aLine = Split(alModIDNotesFile(i), cmChar, , CompareMethod.Text)
                If Trim(CStr(almodIDNotesIDList(i))) <> Trim(aLine(0)) Then
                    iIDNumbers = iIDNumbers + 1
                End If
                iDataLen = iDataLen + Len(aLine(1))
            Next i
            stFile = smmodIDNotesFileName
            ' The byte total is placed in its own final field, after the "Data bytes: " label, so
            ' it can be read back as the last element of a split.
            stFile = stFile & cmChar & "Screen: " & sScreen
            stFile = stFile & cmChar & Date.Now.ToString
            stFile = stFile & cmChar & "File Date: " & smmodIDNotesFileDate
            stFile = stFile & cmChar & "ID Numbers <>: " & iIDNumbers
            stFile = stFile & cmChar & "Data bytes: "
            stFile = stFile & cmChar & iDataLen

            ' The log is kept per company, e.g. company 3 writes "NotesBytes3.txt".
            Dim stFileName2 As String = "NotesBytes" & imCompanyNumber & ".txt"
            Dim alDataFile As New ArrayList
            alDataFile = modDataFunReadAnyFile(stFileName2, "Notes Test")
            If alDataFile.Count > 0 Then
                Dim aCount() As String
                ' Only the last logged line is compared. If it ended in 5000 and the total is now
                ' 5020, the new line is prefixed with "DIFFERENT Count!!! ".
                aCount = Split(alDataFile(alDataFile.Count - 1), cmChar, , CompareMethod.Text)
                If aCount(UBound(aCount)) <> CStr(iDataLen) Then
                    stFile = "DIFFERENT Count!!! " & stFile
                End If
            End If
            ' The new line is added to the lines read back, and the whole list is saved again.
            alDataFile.Add(stFile)
            modDatasubSaveAnyFile(stFileName2, "Notes Test", alDataFile, True)
        End If
        modIDNotesCloseNotes()
    End Sub


    ''' <summary>
    ''' Menu event handler that switches where settings are stored between the user level and the
    ''' system level, after a confirmation prompt.
    ''' </summary>
    Private Sub psubUserPrefs(ByVal sender As Object, ByVal e As EventArgs)
        ' The theme setting is captured before the preferences are reloaded, so a change can be
        ' detected afterwards.
        Dim bHoldXP As Boolean = bModUseXPThemes
        Dim stWin As String = Environment.UserName.ToString
        Dim stMsgText As String = ""
        Dim stMsgTitle As String = "Change where settings are maintained"
        stMsgText = cmBold & "Settings for User Name: " & stWin & smFeed
        stMsgText = stMsgText & smFeed
        stMsgText = stMsgText & PfunModDocS("S36")
        If bmUseUserFiles Then
            stMsgText = stMsgText & "Current settings = User level (separate folders)." & smFeed
            stMsgText = stMsgText & cmBold & "Do you want to change and maintain settings at the System level?" & smFeed
            stMsgText = stMsgText & cmFont08 & "(if you later change back to User level, User settings will be restored)" & smFeed
        Else
            stMsgText = stMsgText & "Current settings = System level." & smFeed
            stMsgText = stMsgText & cmBold & "Do you want to change and maintain settings at the User level?" & smFeed
            stMsgText = stMsgText & cmFont08 & "(if the User Name folder already exists, User settings will be restored)" & smFeed
        End If
        stMsgText = stMsgText & smFeed
        stMsgText = stMsgText & smFeed
        Dim stMsg As String = qfunMsgBox(stMsgText & qfunPadForBiggerMsgBox(400), stMsgTitle, "YNC", "N", "")
        Me.Refresh()
        ' Only "Y" changes anything; "N", "C" or any other answer just refreshes the form.
        If stMsg = "Y" Then
            ' In a short-file demo, the level is never changed, and only an explanatory note is
            ' shown.
            If bShortFile Then
                stMsgText = "Demo note:" & smFeed
                stMsgText = stMsgText & "Settings are maintained at the System level only for a demo." & smFeed
                stMsgText = stMsgText & smFeed
                qsubOK(stMsgText, "System level only for demo")
            Else
                Dim stName As String = "UserPrefs.txt"
                ' In both branches bmUseUserFiles is True when the folder is looked up and the
                ' marker is saved. When moving to the system level, the flag is cleared only after
                ' "F" is written; when moving to the user level, it is set before "T" is written.
                If bmUseUserFiles Then
                    modDataFunGetUserFolder(stName, True)
                    ' salPage is reused as a one-line buffer for the marker, replacing whatever
                    ' page data it held.
                    salPage = New ArrayList
                    salPage.Add("F")
                    modDatasubSaveAnyFileNew(stName, "User Preferences", salPage, True)
                    bmUseUserFiles = False
                Else
                    bmUseUserFiles = True
                    modDataFunGetUserFolder(stName, True)
                    salPage = New ArrayList
                    salPage.Add("T")
                    modDatasubSaveAnyFileNew(stName, "User Preferences", salPage, True)
                End If
                ' The preferences are reloaded from the newly chosen level. Controls are
                ' recoloured only if that reload changed the theme setting.
                modCustomerGetUserPrefs()
                If bHoldXP <> bModUseXPThemes Then
                    psubModColorSetControlColors(Me)
                    ' The two colour menu items are kept opposite each other, so exactly one of
                    ' them is enabled for the current theme state.
                    If bModUseXPThemes = False Then
                        mColorOn.Enabled = True
                        mColorOff.Enabled = False
                    Else
                        mColorOn.Enabled = False
                        mColorOff.Enabled = True
                    End If
                End If
            End If
        End If
        Me.Refresh()
    End Sub
End Class
