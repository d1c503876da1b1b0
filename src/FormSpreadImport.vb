' Lets the user map spreadsheet columns to Master File fields, load spreadsheet data from a file
' or the Clipboard, preview it in ListView1, and save the column choices before closing. Browse or
' F5 leads to psubPopulateListView. That method reads the data into alPastedArray and starts
' psubThreadPopulate, which copies file data into the paste file and fills the list. The worker
' and the screen thread share the fields bmCancelPBar, bmThreadError, smThreadErrorMessage,
' imError and sRetainThisFileName. On OK, pfunTestAndSaveColumnLetters checks every box and
' psubSaveColumnChoices writes the list to disk before the form closes.
Imports System.Threading
Imports System.IO

Partial Public Class FormSpreadImport

    Inherits MasterForm

    ''' <summary>
    ''' Set True only when writing the column file throws. It is reset at the start of each save,
    ''' and pfunTestAndSaveColumnLetters returns its negation.
    ''' </summary>
    Private bmColumnChoicesSaveFailed As Boolean = False

    ''' <summary>
    ''' Moves focus forward through alBoxes to the next box whose iaFLen entry is above zero,
    ''' skipping Tbox1 and wrapping to index 1 past imMaxFields. The field labelled NOTES is handled
    ''' apart from the loop.
    ''' </summary>
    Private Sub psubGetNextBox()
        Dim iBoxCounter As Int32
        Try
            iBoxCounter = alBoxes.IndexOf(iCurrentBox)
            ' Leaving the NOTES box jumps straight back to box 1. Being one before the last box
            ' while the last box is NOTES goes straight to NOTES, ignoring its field length.
            If UCase(DirectCast(allabelsA(iBoxCounter), Label).Text) = "NOTES" Then
                iBoxCounter = 1
                GoTo field_found
            ElseIf iBoxCounter = allabelsA.Count - 2 Then
                If UCase(DirectCast(allabelsA(iBoxCounter + 1), Label).Text) = "NOTES" Then
                    iBoxCounter = iBoxCounter + 1
                    GoTo field_found
                End If
            End If
            ' The bound of imMaxFields + 10 ends the loop even when no box has a length. For
            ' example, with imMaxFields = 20 and the cursor at 20, the counter reaches 21 and
            ' wraps to 1.
            For iCounter As Int32 = 1 To imMaxFields + 10
                iBoxCounter += 1
                If iBoxCounter > imMaxFields Then
                    iBoxCounter = 1
                    Exit For
                End If
                iCurrentBox = DirectCast(alBoxes(iBoxCounter), TextBox)
                If iCurrentBox.Name = Tbox1.Name Then Continue For
                If iaFLen(iBoxCounter) > 0 Then
                    Exit For
                End If
            Next
        Catch
            ' If the lookup throws, TB1 gets focus, and field_found then tries again with whatever
            ' counter is left; a second failure focuses TB1 once more.
            TB1.Focus()
        End Try
field_found:
        Try
            ' iCurrentBox is updated here, so the next call starts from the box just focused.
            iCurrentBox = DirectCast(alBoxes(iBoxCounter), TextBox)
            iCurrentBox.Focus()
        Catch
            TB1.Focus()
        End Try
    End Sub

    ''' <summary>
    ''' Writes each entry of almColumnLetters as one line to sDiskFileNameToUse, creating or
    ''' overwriting that file.
    ''' </summary>
    Private Sub psubSaveColumnChoices()
        bmColumnChoicesSaveFailed = False
        ' With an empty list nothing is written, the file on disk is left as it was, and the
        ' failure flag stays False, so callers treat this as success.
        If almColumnLetters.Count <= 0 Then
            LabelF3.Visible = False
            psubFocus()
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim oColumnWriter As StreamWriter = File.CreateText(sDiskFileNameToUse)
            For i As Int32 = 0 To almColumnLetters.Count - 1 Step 1
                oColumnWriter.WriteLine(almColumnLetters(i))
            Next
            oColumnWriter.Flush()
            oColumnWriter.Close()
        Catch ex As Exception
            Dim sMessage As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            Dim sLongMessage As String = "An error occurred trying to save Spreadsheet Column selections to disk in file: " & sDiskFileNameToUse & smFeed
            sLongMessage &= "Program: " & Me.Name
            ' The flag is set before the form closes, so pfunTestAndSaveColumnLetters still
            ' reports the failure. Execution then continues to the lines below.
            bmColumnChoicesSaveFailed = True
            qsubInternalError(sLongMessage, sMessage)
            Me.Close()
        Finally
            Me.Cursor = Cursors.Default
        End Try

        ' Hiding F3 marks the choices as saved; psubEscapeNoChanges warns about unsaved Field
        ' Table changes only while F3 is visible.
        LabelF3.Visible = False
        psubFocus()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Builds almColumnLetters with "T" or "F" for the replace option first, then one trimmed entry
    ''' per box from index 1 on. Line n+1 of the saved file therefore matches box n. For example,
    ''' boxes "A" and "3,C" with append selected give F, A, 3,C.
    ''' </summary>
    Private Function pfunTestAndSaveColumnLetters() As Boolean
        Dim sString As String
        sString = Trim(TB4.Text)
        ' The field 4 column is required; without it nothing is rebuilt or saved.
        If sString = "" Then
            sString = qfunMsgBox(saFName(4) & " Column Letter required.", saFName(4) & " column", "K", "K", "1")
            Me.Refresh()
            psubFocus()
            Return False
        End If
        almColumnLetters = New ArrayList
        Dim sF As String = "F"
        If bmReplaceMasterFileWithImportedRecords Then
            sF = "T"
        End If
        almColumnLetters.Add(sF)
        Dim sColumnLetterString As String = ""
        Dim tbx As TextBox
        Dim iField As Int32
        Dim lab As Label
        For iField = 1 To alBoxes.Count - 1
            tbx = DirectCast(alBoxes(iField), TextBox)
            sString = Trim(tbx.Text)
            sColumnLetterString = sString
            If tbx.Visible Then
                lab = allabelsA(iField)
                If sString <> "" Then
                    ' One field may name several columns separated by commas. Empty pieces, as in
                    ' "A,,B", are skipped.
                    Dim saa() As String = Split(sString, ",", -1, CompareMethod.Text)
                    For i As Int32 = 0 To UBound(saa)
                        sString = saa(i)
                        If sString <> "" Then
                            Dim imColumnNumber As Int32 = 0
                            Try
                                ' A numeric piece must lie in 1–99, so "3" passes while "0" or
                                ' "100" stops validation. A non-numeric piece makes CInt throw,
                                ' which sends it to the letter check in Catch.
                                imColumnNumber = CInt(sString)
                                If imColumnNumber < 1 Or imColumnNumber > 99 Then
                                    sString = qfunMsgBox(lab.Text & smFeed & "Invalid Column Letter number: " & sString & smFeed & "Outside of range 1-99" & smFeed,
                                                      "Invalid number", "K", "K", "1")
                                    tbx.Focus()
                                    tbx.SelectionLength = Len(tbx.Text)
                                    Return False
                                End If
                            Catch
                                ' A nonzero column number from modfunGetSSColumnNumber is kept
                                ' only if every character lies between "A" and "Z". Any other
                                ' character zeroes it and the piece is rejected.
                                imColumnNumber = modfunGetSSColumnNumber(sString)
                                If imColumnNumber <> 0 Then
                                    For iLetter As Int32 = 0 To Len(sString) - 1
                                        If sString.Substring(iLetter, 1) < "A" Or sString.Substring(iLetter, 1) > "Z" Then
                                            imColumnNumber = 0
                                        End If
                                    Next
                                End If
                                If imColumnNumber = 0 Then
                                    sString = qfunMsgBox(lab.Text & smFeed & "Invalid Column Letter character: " & sString & smFeed & "Outside of range A - Z" & smFeed,
                                                      "Invalid Letter", "K", "K", "1")
                                    tbx.Focus()
                                    tbx.SelectionLength = Len(tbx.Text)
                                    Return False
                                End If
                            End Try
                        End If
                    Next
                End If
            Else
                sString = ""
            End If
            ' An entry is added for every box index, even an empty one, so positions stay aligned
            ' with alBoxes.
            almColumnLetters.Add(Trim(sColumnLetterString))
        Next iField
        ' The save is reached only when every piece passed. An earlier Return False leaves
        ' almColumnLetters partly built and writes nothing.
        psubSaveColumnChoices()
        Return Not bmColumnChoicesSaveFailed
    End Function

    ''' <summary>
    ''' Mirror of psubGetNextBox going backward. It stops at box 1 instead of wrapping, and from
    ''' NOTES it steps back one box without checking that box's length.
    ''' </summary>
    Private Sub psubGetPriorBox()
        Dim iBoxCounter As Int32
        Try
            iBoxCounter = alBoxes.IndexOf(iCurrentBox)
            If UCase(DirectCast(allabelsA(iBoxCounter), Label).Text) = "NOTES" Then
                iBoxCounter -= 1
                GoTo field_found
            End If
            For iCounter As Int32 = 1 To imMaxFields + 10
                iBoxCounter -= 1
                ' For example, from box 1 the counter becomes 0 and is held at 1, so focus stays
                ' on the first box.
                If iBoxCounter < 1 Then
                    iBoxCounter = 1
                    Exit For
                End If
                iCurrentBox = DirectCast(alBoxes(iBoxCounter), TextBox)
                If iCurrentBox.Name = Tbox1.Name Then Continue For
                If iaFLen(iBoxCounter) > 0 Then
                    Exit For
                End If
            Next
        Catch
            TB1.Focus()
        End Try
field_found:
        Try
            iCurrentBox = DirectCast(alBoxes(iBoxCounter), TextBox)
            iCurrentBox.Focus()
        Catch
            TB1.Focus()
        End Try

    End Sub

    Private Sub psubF1()
        ' Shows the documentation for all fields through qsubQuickHelp, then returns focus to the
        ' form.
        qsubQuickHelp(modFunFieldDocumentation(False))
        psubFocus()
    End Sub

    ''' <summary>
    ''' Asks only while bIAskedAboutClosing is False, so a second call during the same close goes
    ''' straight to cancelling. Yes clears the replace option and the column list and allows
    ''' closing. No re-arms the question, sets bcancelclosing and returns without setting
    ''' DialogResult.
    ''' </summary>
    Private Sub psubEscapeNoChanges()
        If Not bIAskedAboutClosing Then
            bIAskedAboutClosing = True
            Dim sMsg As String
            sMsg = "Master File records will not be changed in any way." & smFeed
            If LabelF3.Visible Then
                sMsg &= "Field Table changes will not be saved." & smFeed
            End If
            sMsg &= smFeed
            sMsg &= smFeed & "Are you sure you want to escape?" & smFeed
            Dim s As String = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Escape", "YN", "N", "1")
            If s = "Y" Then
                bmReplaceMasterFileWithImportedRecords = False
                bcancelclosing = False
                almColumnLetters = New ArrayList
            Else
                bIAskedAboutClosing = False
                bcancelclosing = True
                Me.Refresh()
                Exit Sub
            End If
        End If
        ' Both exit paths, here and in psubEndOK, put back the field lengths held in iField14 and
        ' ifield15.
        iaFLen(14) = iField14
        iaFLen(15) = ifield15
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub psubEndOK()
        ' Closes only if validation and saving succeed. A failed save has already called Me.Close
        ' inside psubSaveColumnChoices.
        If pfunTestAndSaveColumnLetters() Then
            bClosedOkay = True
            iaFLen(14) = iField14
            iaFLen(15) = ifield15
            ' sRetainThisFileName is set by the worker only when population was not cancelled, so
            ' the caller gets the file last displayed in full.
            MLVText = sRetainThisFileName
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
        Me.Refresh()
    End Sub

    Private Sub psubBrowse()
        ' Becomes True only when the dialog returns OK. The file chosen is remembered but not
        ' loaded here.
        bOpenedFileOkay = False
        Dim o As New System.Windows.Forms.OpenFileDialog
        Try
            With OpenFileDialog1
                Dim cOpenAFile2 As New ClassOpenAFile2012Dec
                .Filter = cOpenAFile2.ClassOpenAFileBrowseFilters(1)
                If sPreviousOpenedFile = "" Then
                Else
                    .FileName = sPreviousOpenedFile
                End If
                If Trim$(sPreviousOpenedFile) = "" Then
                    qsubFullFileName(smProgram)
                    .InitialDirectory = System.IO.Directory.GetCurrentDirectory
                    .FileName = ""
                End If
                ' In trial demo mode with no file name, a sample workbook is preselected for
                ' smAPPU. Other codes keep whatever sExcelFileName already held.
                If qfunTrialDemo() AndAlso .FileName = "" Then
                    Select Case UCase(smAPPU)
                        Case "DEQ"
                            sExcelFileName = "MyImportFileDEQ.xlsx"
                        Case "FXQ"
                            sExcelFileName = "MyImportFileFXQ.xlsx"
                        Case "PPQ"
                            sExcelFileName = "MyImportFilePPQ.xlsx"
                    End Select
                    .InitialDirectory = System.IO.Directory.GetCurrentDirectory
                    .FileName = sExcelFileName
                End If
                ' On OK the path is kept for later browsing, the cancel flag is cleared, and the
                ' files-opened menu is enabled to match the visibility of its first entry.
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    Me.Cursor = Cursors.WaitCursor
                    Me.Refresh()
                    sPreviousOpenedFile = Trim$(.FileName)
                    bmCancelPBar = False
                    psubUpdateClonedMenu()
                    mFilesOpened.Enabled = qFileMenuFiles(1).Visible
                    bOpenedFileOkay = True
                End If
            End With
        Catch
        End Try
        ' Reached even when the dialog code throws, because the empty Catch swallows the error.
        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    Private Sub psubF5Paste()
        Me.Cursor = Cursors.WaitCursor
        alPastedArray = New ArrayList
        ' A single-pass loop.
        For i As Int32 = 1 To 1
            Dim sMsg As String = ""
            Dim bOkay As Boolean = True
            Try
                If Clipboard.GetDataObject.GetDataPresent(DataFormats.Text) Then
                Else
                    sMsg = "Clipboard contains other than text data." & smFeed
                    sMsg &= "(one Clipboard serves ALL copy functions)" & smFeed
                    bOkay = False
                End If
            Catch ex As Exception
                sMsg = ex.Message & smFeed
                bOkay = False
            End Try
            If bOkay Then
                ' The helper is tried first. When it succeeds, the list is filled from the paste
                ' file and the method returns early.
                bOkay = modDatafunGetClipboardAndSaveToPasteFile(msPasteFile)
                If bOkay Then
                    psubPopulateListView(modDataFunGetUserFolder(msPasteFile, True))
                    ModForm.qsubMoveCursor(alMoveCursorArray)
                    Me.Cursor = Cursors.Default
                    Exit Sub
                End If
            End If
            ' Fallback for when the helper returned False although the Clipboard held text: the
            ' Clipboard string is written to the paste file directly.
            If bOkay Then
                Dim iData As IDataObject
                iData = Clipboard.GetDataObject
                Try
                    Dim oPasteWriter As StreamWriter = File.CreateText(modDataFunGetUserFolder(msPasteFile, False))
                    oPasteWriter.Write(CStr(iData.GetData(DataFormats.StringFormat)))
                    oPasteWriter.Flush()
                    oPasteWriter.Close()
                Catch ex As Exception
                    ' A write failure is reported, but population from the paste file still goes
                    ' ahead below.
                    Dim sMessage As String = Err.Description & smFeed & ex.ToString & smFeed
                    Dim sLongMessage As String = "Problem with writing Clipboard to disk." & smFeed & smFeed
                    sLongMessage &= modDataFunGetUserFolder(msPasteFile, True) & smFeed & smFeed & sMessage & smFeed
                    ModForm.qsubFileError(sLongMessage)
                End Try
                Dim sDisplay As String = CStr(iData.GetData(DataFormats.StringFormat))
                psubPopulateListView(modDataFunGetUserFolder(msPasteFile, True))
            Else
                ' Reached when the Clipboard is unreadable or holds no text; the user is asked to
                ' copy again.
                alPastedArray = New ArrayList
                sMsg &= smFeed & "Please copy spreadsheet data and paste again." & smFeed
                qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Unable to paste from Clipboard", "K", "K", "1")
                Me.Refresh()
            End If
        Next
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Works only while F6 is shown. It opens the chosen workbook in its own program through
    ''' qsubShell and imports nothing; per its tooltip, the user copies from there and pastes with
    ''' F5.
    ''' </summary>
    Private Sub psubF6()
        If LabelF6.Visible Then
            Dim o As New System.Windows.Forms.OpenFileDialog
            Try
                With OpenFileDialog1
                    Dim cOpenAFile2 As New ClassOpenAFile2012Dec
                    .Filter = cOpenAFile2.ClassOpenAFileBrowseFilters(1)
                    .Title = "Open a file to launch Excel.exe"
                    If qfunTrialDemo() AndAlso .FileName = "" Then
                        Select Case UCase(smAPPU)
                            Case "DEQ"
                                sExcelFileName = "MyImportFileDEQ.xlsx"
                            Case "FXQ"
                                sExcelFileName = "MyImportFileFXQ.xlsx"
                            Case "PPQ"
                                sExcelFileName = "MyImportFilePPQ.xlsx"
                        End Select
                        .InitialDirectory = System.IO.Directory.GetCurrentDirectory
                        .FileName = sExcelFileName
                    End If
                    If .ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' Remembered so the next Browse starts from this file.
                        sPreviousOpenedFile = .FileName
                        psubUpdateClonedMenu()
                        Me.Cursor = Cursors.AppStarting
                        Me.Refresh()
                        qsubShell(.FileName, "", False)
                    End If
                End With
            Catch
            End Try
        End If
        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    Private Sub psubPopulateListView(ByVal sFileReadName As String)
        sThreadFileName = sFileReadName
        alPastedArray = New ArrayList
        OpenFileDialog1.FileName = sFileReadName
        ' qfunExcelImportAFile reads the file into alPastedArray. An empty result skips all
        ' display work and only resets imError and bmCancelPBar at the end.
        alPastedArray = qfunExcelImportAFile(Me, OpenFileDialog1, sThreadFileName)
        If alPastedArray.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor
            ' The new thread in oThread runs psubThreadPopulate. The flags checked after
            ' qsubPBarStartoThread are the ones that thread sets.
            oThread = New Thread(AddressOf psubThreadPopulate)
            qsubPBarStartoThread(Me, "Populating display")
            Me.Cursor = Cursors.Default
            Me.Refresh()
            psubListViewSetHorizontalBar(ListView1, LBar2)
            ' A worker error is reported and its flags cleared. bmCancelPBar is set True so the
            ' first-open layout below is skipped.
            If bmThreadError Then
                qsubUnableReadFileDataError(sThreadFileName, smThreadErrorMessage)
                bmCancelPBar = True
                bmThreadError = False
                smThreadErrorMessage = ""
            End If
            ' Runs only on the first successful display. PanelFields gives up 130 pixels for
            ' ListView1; for example, a height of 600 becomes 470 and the list sits at Top + 470
            ' with a height of 130. bListViewWasOpened keeps this from repeating.
            If Not bmCancelPBar And Not bListViewWasOpened Then
                bListViewWasOpened = True
                Dim iDeduct As Int32 = 130
                PanelFields.Height -= iDeduct
                ' On forms whose maximum height is at most 650, qRTBTemp also shrinks and RTB2
                ' moves up by the same amount.
                If Me.MaximumSize.Height <= 650 Then
                    qRTBTemp.Height -= iDeduct
                    RTB2.Top -= iDeduct
                End If
                With ListView1
                    .Top = PanelFields.Top + PanelFields.Height
                    .Left = 0
                    .Height = iDeduct
                    .Visible = True
                    .BringToFront()
                    psubListViewAddHorizontalBar(ListView1, LBar2)
                End With
            End If
            If ListView1.Items.Count > 0 Then
                ListView1.SelectedItems.Clear()
            End If
            imRVWidthReportNumber = 24
            bListViewWasDisplayed = True
            ' Any failure while reading report widths is ignored.
            Try
                modLVsubgetReportWidths(ListView1)
            Catch
            End Try
        End If

        ' These are reset on every path, empty or not.
        imError = 0
        bmCancelPBar = False
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so ListView1 is changed only through the ModInvoke helpers or
    ''' ModInvokeFormStep.
    ''' </summary>
    Private Sub psubThreadPopulate()
        Try
            bmCancelPBar = False

            Try
                ModInvokeListViewBeginUpdate(ListView1)    'clear listview
                ModInvokeListViewItemsClear(ListView1)
                ModInvokeListViewEndUpdate(ListView1)
            Catch ex As Exception
            End Try
            ' A positive imError means the read failed, and the message is in alPastedArray(0).
            ' That message is handed to psubPopulateListView through bmThreadError and
            ' smThreadErrorMessage.
            If imError > 0 Then
                If Not bmCancelPBar Then
                    bmThreadError = True
                    smThreadErrorMessage = CStr(alPastedArray(0))
                    imError = 0
                    bmCancelPBar = True
                    alPastedArray = New ArrayList
                End If
            Else
                If Not bmCancelPBar Then
                    qsubPBarBeginoThread(Me)

                    ' A case-insensitive name test. When the file name does not contain the paste
                    ' file name, the data is saved into the paste file, so later steps and
                    ' sRetainThisFileName point at the paste file.
                    If InStr(UCase(sThreadFileName), UCase(msPasteFile)) = 0 Then  ' spreadsheet data came in via a file, not clipboard
                        modDatasubSaveAnyFileSetThreadError(msPasteFile, "Opened File as Paste", alPastedArray, True)
                        If bmThreadError Then
                            alPastedArray = New ArrayList
                            qsubPBarEndoThread()
                            Exit Sub
                        End If
                        sThreadFileName = modDataFunGetUserFolder(msPasteFile, False)
                    End If

                    Dim bGetLastRecord As Boolean = True
                    Dim bAllowRepeatFields As Boolean = True
                    If alPastedArray.Count > 0 Then
                        ' The progress bar runs from 1 to the number of rows read.
                        psubmodLVUpdatePbar(1, "Building display", 1, alPastedArray.Count)
                    End If
                    ' The list is filled on the screen's thread, which answers while the Please wait
                    ' box is shown.
                    ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1 = pfunBuildListViewUsingArray(Me, ListView1, alPastedArray, bGetLastRecord, bAllowRepeatFields))
                    ' If cancelled during the build, the list is replaced by a single "Canceled"
                    ' item.
                    If bmCancelPBar Then
                        ModInvokeListViewBeginUpdate(ListView1)    'clear listview
                        ModInvokeListViewItemsClear(ListView1)
                        Dim iTemp As New ListViewItem("Canceled")
                        ModInvokeListViewAddItem(ListView1, iTemp)
                        ModInvokeListViewEndUpdate(ListView1)
                    End If
                    If Not bmCancelPBar Then
                        sRetainThisFileName = sThreadFileName
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception becomes a generic message for psubPopulateListView to report, with
            ' cancel set so the layout step is skipped.
            bmThreadError = True
            smThreadErrorMessage = "Import data not compatible."
            bmCancelPBar = True
            alPastedArray = New ArrayList
            imError = 0
            qsubPBarEndoThread()
            Exit Sub
        Finally
            ' Runs on every path, including the early Exit Sub lines.
            qsubPBarEndoThread()
        End Try
        ' Reached only after a normal finish. It clears the pasted rows and flags, leaving the
        ' data in ListView1 and the paste file.
        alPastedArray = New ArrayList
        imError = 0
        bmCancelPBar = False
    End Sub

    Private Sub FormSpreadSheet_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Appends the company name taken from column 4 of samCompanies for imCompanyNumber.
        Text = Text & " for " & samCompanies(imCompanyNumber, 4)

        qsubSetFormSizes(Me)

        ' The form's and the replace panel's controls are collected only to pass to
        ' qsubSetControls, then the list is dropped.
        salPage = New ArrayList
        With salPage
            .AddRange(Me.Controls)
            .AddRange(PanelReplaceMasterFile.Controls)
        End With
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        With PanelScreens
            .Top = 0
            .Left = 0
        End With
        psubModColorBlueFade(Me, PanelScreens)
        With PanelReplaceMasterFile
            .Left = RTB2.Left
            .Top = PanelScreens.Top + PanelScreens.Height
            .BringToFront()
        End With
        With lblHeading
            .Top = PanelReplaceMasterFile.Top
            .BringToFront()
        End With
        ' The shortcut labels, used by modLabelInit below and by each qsubMoveCursor call in this
        ' form.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelEsc)

            .Add(LabelF3)
            .Add(LabelF5)

            .Add(LabelF4)
            .Add(LabelF6)
        End With
        For iLabel As Int32 = 0 To alMoveCursorArray.Count - 1 Step 1
            Dim lab As Label = CType(alMoveCursorArray(iLabel), Label)
            modLabelInit(lab, 0, True, Trim(lab.Text), "", True)
        Next iLabel

        ' The list stays hidden until psubPopulateListView first succeeds. F3 stays hidden until
        ' there are unsaved choices.
        ListView1.Visible = False
        LabelF3.Visible = False

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        RBNo.TabStop = False
        RBYes.TabStop = False
        ' Append is the default until the user picks Yes.
        bmReplaceMasterFileWithImportedRecords = False

        ToolTip1.SetToolTip(LabelF1, " View documentation for all fields as one list with option to print. ")
        ToolTip1.SetToolTip(LabelF2, " Edit default field values in the Default Record. " & smFeed &
                            " Changes are permanently saved when, and if, the Master File is Updated on disk. ")
        ToolTip1.SetToolTip(LabelF3, " Save these Column Letters and Master File Replacement option for future use. " & smFeed)
        ToolTip1.SetToolTip(LabelEsc, " Exits as if you had never been here. Whatever you were doing will be ignored." & smFeed &
                            " Terminates the import process.")
        ToolTip1.SetToolTip(LabelF4, " Save existing Column Letter choices for future use. " & smFeed &
                            " Continue with Import processing. ")
        ToolTip1.SetToolTip(LabelF5, " First, copy all records in a spreadsheet. " & smFeed &
                            " Then, click this icon to paste records at the bottom of this screen. " & smFeed &
                            " View Column A, B, C ... ")
        ToolTip1.SetToolTip(ListView1, " Dates and other columns will be formatted during the import process, " & smFeed &
                            " after the system knows which column contains what type of data. ")
        ToolTip1.SetToolTip(LabelF6, " Browse for and open an Excel worksheet.  Highlight, copy all records. " & smFeed &
                            " Paste to this screen.  Worksheet will be displayed at bottom. ")
        Dim sToolTip As String
        sToolTip = " Yes = Replace existing records in Master File with Imported records. " & smFeed &
                  " The Master File in this system will consist only of Imported records. " & smFeed &
                  " If zero records are imported, the Master File will not be cleared or changed." & smFeed &
                  " No = Append.  Add imported records to Master File."
        With ToolTip1
            .SetToolTip(PanelReplaceMasterFile, sToolTip)
            .SetToolTip(lblReplace, sToolTip)
            .SetToolTip(RBYes, sToolTip)
            .SetToolTip(RBNo, sToolTip)
        End With
        ' Saved column choices are loaded before psubInitialize and the menu are set up.
        psubLoadColumnChoices()

        psubInitialize()
        psubMyMainMenu()
        ' The initializing flag is cleared only after setup ends, just before the form is
        ' maximized and focused.
        biaminitializing = False
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
        psubFocus()
    End Sub

End Class
