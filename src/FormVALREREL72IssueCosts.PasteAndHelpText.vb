' Handles getting bond rows into the issue-costs import form, opening the allocation method setup,
' saving screen options and building the form's help text. Rows reach alPastedArray in one of two
' ways: pfunPasteData reads them from the clipboard, or psubF7 imports a file through
' qfunOpenImport and then calls psubF6 with bTheFileWasImported set, so a paste during that call
' leaves the imported rows alone. psubF9LoadSetupEditPMethods shows the setup dialog modally and
' restores the shared moddata values and graph list afterwards. psubSaveInputData writes the
' screen options into moddata.samRecord and saves them as presets. The pfunRTB functions return
' formatted text for the two rich text boxes.
Partial Public Class FormVALREREL72IssueCosts
    Inherits MasterForm

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Saved as "T" or "F" in slot 6 of the presets record by psubSaveInputData.
    ''' </summary>
    Private bAppendRowNumber As Boolean
    ''' <summary>
    ''' Passed to qfunOpenImport with the other import arguments each time psubF7 imports a file.
    ''' </summary>
    Private iMaxImportColumns As Integer

#End Region
    ''' <summary>
    ''' True only while psubF6 runs after a successful file import, so pfunPasteData returns at once
    ''' instead of reading the clipboard. Every exit path of psubF7 sets it back to False.
    ''' </summary>
    Private bTheFileWasImported As Boolean
    ''' <summary>
    ''' Cleared at the start of each clipboard paste in pfunPasteData.
    ''' </summary>
    Private bThisIsSecondPass As Boolean
    ''' <summary>
    ''' Collects paste error text in pfunPasteData, one message per failed paste, each followed by a
    ''' request to copy and paste again.
    ''' </summary>
    Private sRTB2 As String
    ''' <summary>
    ''' Holds the last file chosen or imported through F7. While it is empty, psubF7 proposes a
    ''' default sample file name and mentions it in the note it shows.
    ''' </summary>
    Private sExcelReportFileNameOpened As String

    ''' <summary>
    ''' Opens the allocation method setup dialog modally and undoes its effect on shared state: the
    ''' change flag, the current and what indexes, and the graph rows are saved first and put back
    ''' afterwards. It does nothing unless the F9 label is visible. The dialog only opens when
    ''' qsubLock leaves moddata.imError at zero; otherwise the error is cleared and the dialog is
    ''' skipped, but the cleanup steps still run.
    ''' </summary>
    Private Sub psubF9LoadSetupEditPMethods()
        If LabelF9.Visible = False Then Exit Sub
        Dim imCurrentSave As Integer
        Dim imWhatSave As Integer
        Dim bmWasChanged As Boolean
        Dim alSave As New ArrayList
        Dim frm As Form
        ' The three moddata values are snapshotted here and restored after the dialog, whether or
        ' not the dialog opened or threw.
        bmWasChanged = moddata.bmChanged
        imCurrentSave = moddata.imCurrent
        imWhatSave = moddata.imWhat

        ' Graph rows are copied out and the shared list is replaced with an empty one, so the
        ' dialog starts with no graph data and this form's rows can be added back later.
        If ModListView.alGraph.Count > 0 Then
            alSave.AddRange(ModListView.alGraph)
            ModListView.alGraph = New ArrayList
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' qsubLock reports failure through moddata.imError, which the next line checks.
        qsubLock("T")
        If moddata.imError = 0 Then
            frm = New SetupEditPMethods
            ' Tells the setup dialog it was opened from this screen. The flag is cleared again
            ' after the If block on every path.
            ModAllocate.bmWasSetupEditCalledFromFieldsScreen = True

            Try
                frm.ShowDialog(Me)
            Catch exError As Exception
                ' The message combines Err.Description with the full exception text and names the
                ' dialog's form for qsubInternalError.
                Dim smError As String = Err.Description & moddata.smFeed &
                    moddata.smFeed & exError.ToString & moddata.smFeed
                Dim smMessage As String = "An error occurred trying to open (or while operating within) module: " & frm.Name & moddata.smFeed
                qsubInternalError(smMessage, smError)

            Finally
                ' Disposal and unlock run whether or not the dialog threw. An unlock failure is
                ' swallowed so it cannot replace the error already reported.
                frm.Dispose()
                Try
                    qsubUnLock("T")
                Catch
                End Try
            End Try
        Else
            ' The lock failed, so the error flag is reset to keep a later check of imError from
            ' seeing this failure.
            moddata.imError = 0
        End If
        ModAllocate.bmWasSetupEditCalledFromFieldsScreen = False
        Me.Refresh()

        ' Both cached allocation lists are emptied after every visit, including one where the
        ' dialog was skipped.
        ModAllocate.almMethods = New ArrayList
        ModAllocate.almCostCenters = New ArrayList

        ' Both branches start from a new list. The saved rows are added back only when there were
        ' any, so an empty graph stays empty.
        If alSave.Count > 0 Then
            ModListView.alGraph = New ArrayList
            ModListView.alGraph.AddRange(alSave)
        Else
            ModListView.alGraph = New ArrayList
        End If

        moddata.bmChanged = bmWasChanged
        moddata.imCurrent = imCurrentSave
        moddata.imWhat = imWhatSave

        ' Font sizing is reapplied only to ListView1: it becomes the single entry of the shared
        ' list before psubModColorSetFontSizes runs.
        ModListView.imRVWidthReportNumber = 1

        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)

        ModColor.psubModColorSetFontSizes()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        qsubMoveCursor(alMoveCursorArray)

    End Sub
    ''' <summary>
    ''' Rows from the latest paste or import. Each paste replaces it, and it is left empty when
    ''' reading the clipboard fails.
    ''' </summary>
    Private alPastedArray As ArrayList
    ''' <summary>
    ''' When False, pfunPasteData returns True immediately without reading anything.
    ''' </summary>
    Private bTheyPasted As Boolean = True
    ''' <summary>
    ''' Handles F7 when the F7 label is visible or the customer is in marketing mode. In trial/demo
    ''' mode it first builds a note and a suggested sample file name. When Excel is missing or
    ''' importing is not allowed, it opens the chosen file externally with qsubShell and imports
    ''' nothing. Otherwise it imports the file through qfunOpenImport and hands the rows to psubF6.
    ''' </summary>
    Private Sub psubF7()
        If LabelF7.Visible = True Or ModCustomer.bmMarketing = True Then
            Dim OpenFileDialogX1 As New OpenFileDialog
            Dim smDetail As String = ""
            ' Reset before any other work. Every path through this method leaves the flag False.
            bTheFileWasImported = False
            Try
                ' The form's own OpenFileDialog1 is used from here on, replacing the dialog
                ' created above.
                OpenFileDialogX1 = OpenFileDialog1
                If qfunTrialDemo() = True Then
                    ' A default name is proposed only before any file has been opened in this
                    ' form, and only when Excel is present.
                    If sExcelReportFileNameOpened = "" Then
                        OpenFileDialogX1.InitialDirectory = System.IO.Directory.GetCurrentDirectory()

                        If ModFormatExcel.bmTheyHaveExcel = True Then
                            OpenFileDialogX1.FileName = "BondFile.xlsx"
                            Try
                                ' The default depends on the mode. With VALREREL53 inactive, a
                                ' general ledger bond file is used, .xlsx first and .xls
                                ' otherwise. Under cost basis accounting, a cash basis file is
                                ' used. Otherwise BondFile.xlsx is tried, then the issuers file,
                                ' and if neither exists there is no default. File.Exists tests the
                                ' bare name against the current directory set above.
                                If ModDocVALREREL.bmVALREREL53IsActive = False Then
                                    OpenFileDialogX1.FileName = "Bond file-GeneralLedger.xlsx"

                                    If System.IO.File.Exists(OpenFileDialogX1.FileName) = False Then
                                        OpenFileDialogX1.FileName = "Bond file-GeneralLedger.xls"
                                    End If
                                ElseIf moddata.bmCostBasisAccounting = True Then
                                    OpenFileDialogX1.FileName = "BondsCashBasis.xlsx"
                                    If System.IO.File.Exists(OpenFileDialogX1.FileName) = False Then
                                    End If
                                Else
                                    OpenFileDialogX1.FileName = "BondFile.xlsx"

                                    If System.IO.File.Exists(OpenFileDialogX1.FileName) = False Then
                                        OpenFileDialogX1.FileName = "BondFile-BondIssuers.xlsx"

                                        If System.IO.File.Exists(OpenFileDialogX1.FileName) = False Then
                                            OpenFileDialogX1.FileName = ""
                                        End If
                                    End If
                                End If

                            Catch
                                ' Any exception while probing for files falls back to the basic
                                ' sample name.
                                OpenFileDialogX1.FileName = "BondFile.xlsx"
                            End Try

                        End If
                    End If

                    ' The note is only built in trial/demo mode. Outside it, smDetail stays empty
                    ' and no message box appears before the file dialog.
                    smDetail = moddata.cmBold & "Note:" & moddata.smFeed &
                        "Multiple bond files may be listed." & moddata.smFeed

                    If sExcelReportFileNameOpened = "" Then
                        ' The suggestion is mentioned only when probing left a name. For example,
                        ' when neither issuer sample exists the name is empty and only the blank
                        ' line is added.
                        If OpenFileDialogX1.FileName <> "" Then
                            smDetail &= moddata.cmBold &
                            "The system will initially default to and we suggest starting with:" & moddata.smFeed &
                        moddata.cmBold & OpenFileDialogX1.FileName & moddata.smFeed
                        End If
                        smDetail &= moddata.smFeed
                    End If

                    smDetail &= "To view the contents of a file, select ""Open a file""" & moddata.smFeed

                    smDetail &= moddata.cmGreen & moddata.cmBold & "Tip!  " &
                        moddata.cmSplit & "Row 1 column headers contain Excel comments describing column contents and values." & moddata.smFeed

                    If ModCustomer.bShortFile = False Then
                        smDetail &= moddata.cmGreen & moddata.cmBold & "Tip!  " &
                        moddata.cmSplit & "Do Not add your bonds to sample files provided.  Instead, open and ""File, Save As"" using your file names.  This way, you can always reference the sample files at a later date." & moddata.smFeed
                    End If
                    smDetail &= moddata.smFeed
                End If
                ' Open-only path: the chosen file is launched outside the program, and
                ' bTheFileWasImported stays False.
                If ModFormatExcel.bmTheyHaveExcel = False Or moddata.bmOkayToOpenAndImportAFile = False Then
                    If smDetail <> "" Then qsubOK(smDetail, "Select a file")

                    Dim bsc As New ClassOpenAFile
                    ' Browse filter set 2 is used by default and set 1 replaces it when Excel is
                    ' not available.
                    OpenFileDialogX1.Filter = bsc.ClassOpenAFileBrowseFilters(2)
                    If ModFormatExcel.bmTheyHaveExcel = False Then
                        OpenFileDialogX1.Filter = bsc.ClassOpenAFileBrowseFilters(1)
                    End If
                    OpenFileDialogX1.Title = "Open a file"
                    If OpenFileDialogX1.ShowDialog = DialogResult.OK Then
                        ' Remembering the file makes the next F7 skip the default-name proposal.
                        sExcelReportFileNameOpened = OpenFileDialogX1.FileName
                        Me.Cursor = Cursors.AppStarting
                        qsubShell(OpenFileDialogX1.FileName, "", False)
                        bTheFileWasImported = False
                    End If

                Else
                    Try
                        ' Fresh locals are passed to qfunOpenImport on every import, starting as
                        ' False and empty.
                        Dim bThisIsSecondPass As Boolean
                        Dim smWorksheetName As String
                        bThisIsSecondPass = False
                        smWorksheetName = ""
                        Try
                            ' qfunOpenImport gets the form, the note, the dialog, the last opened
                            ' name, the two locals and the column limit, and returns the imported
                            ' rows.
                            alPastedArray = qfunOpenImport(Me, smDetail, OpenFileDialogX1, sExcelReportFileNameOpened, bThisIsSecondPass, smWorksheetName, iMaxImportColumns)
                            sExcelReportFileNameOpened = OpenFileDialogX1.FileName
                            ' Only a non-empty result goes to psubF6. While the flag is True, a
                            ' call to pfunPasteData returns True without touching the clipboard or
                            ' alPastedArray, so the imported rows are kept. The flag is cleared
                            ' right after.
                            If alPastedArray.Count > 0 Then
                                bTheFileWasImported = True
                                psubF6()
                                bTheFileWasImported = False
                            End If
                        Catch
                            ' Any exception here gives one generic message. This includes a
                            ' Nothing result, whose Count then fails. The message call is itself
                            ' guarded so a second failure is swallowed.
                            bTheFileWasImported = False
                            Try
                                Me.Refresh()
                                qsubOK("Could not import the file.", "Error")
                            Catch
                            End Try
                        End Try
                    Finally
                        bTheFileWasImported = False
                    End Try
                End If

            Catch

            End Try
        End If

        ' The final reset, cursor restore and cursor move run even when the outer Try swallowed an
        ' error or the method did nothing.
        bTheFileWasImported = False
        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub
    ''' <summary>
    ''' Fills alPastedArray from the clipboard and returns whether that worked. It returns True at
    ''' once when pasting is turned off or a file import is under way, leaving the existing rows in
    ''' place. Otherwise it checks that the clipboard holds text and saves it to the paste file
    ''' through modDatafunGetClipboardAndSaveToPasteFile. It then takes the rows from
    ''' moddata.alPasteWeb in web mode, or reads the paste file back otherwise.
    ''' </summary>
    Private Function pfunPasteData() As Boolean
        Dim bOkay As Boolean
        Dim iCounter As Integer

        If bTheyPasted = False Then
            Return True
        ElseIf bTheFileWasImported Then
            Return True
        End If

        ' Clears the sheet list, the second-pass flag and the row list left by any earlier paste
        ' before reading.
        moddata.alExcelFileNamesAndSheets = New ArrayList
        bThisIsSecondPass = False
        alPastedArray = New ArrayList
        bOkay = True

        For iCounter = 1 To 1

            Dim smError As String = ""
            Try
                ' Non-text clipboard content, or an exception while reading the clipboard, sets
                ' bOkay False and leaves a message for the failure branch below.
                If Not System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then
                    smError = "Clipboard contains other than text data." & moddata.smFeed
                    smError &= "(one Clipboard serves ALL copy functions)" & moddata.smFeed
                    bOkay = False
                End If

            Catch ex As Exception
                smError = ex.Message & moddata.smFeed
                bOkay = False
            End Try

            If bOkay = True Then
                bOkay = moddata.modDatafunGetClipboardAndSaveToPasteFile(ModDocVALREREL.smUSCcopyfile)

                If bOkay = True Then
                    ' In web mode the rows are copied from moddata.alPasteWeb, and that list is
                    ' then replaced with an empty one so the same rows are not pasted twice. An
                    ' empty alPasteWeb leaves alPastedArray empty but still returns True.
                    If ModCustomer.bmWeb = True Then
                        If moddata.alPasteWeb.Count > 0 Then
                            alPastedArray.AddRange(moddata.alPasteWeb)
                            moddata.alPasteWeb = New ArrayList
                        End If
                    Else
                        alPastedArray = moddata.modDataFunReadAnyFile(ModDocVALREREL.smUSCcopyfile, "Importing data")
                    End If
                    ' A successful read returns from inside the loop, so the steps after it only
                    ' run when bOkay is already False.
                    Return bOkay
                End If
            End If

            If bOkay = True Then
                Dim di As System.Windows.Forms.IDataObject = System.Windows.Forms.Clipboard.GetDataObject()

                Try
                    'Copy the paste structure into a text file
                    Dim sw As IO.StreamWriter = IO.File.CreateText(moddata.modDataFunGetUserFolder(ModDocVALREREL.smUSCcopyfile, False))
                    ' Writes the clipboard string to the copy file in the user folder, then reads
                    ' it back as rows through modDataFunReadAnyFile.
                    sw.Write(CStr(di.GetData(DataFormats.StringFormat)))
                    sw.Flush()
                    sw.Close()

                    alPastedArray = moddata.modDataFunReadAnyFile(ModDocVALREREL.smUSCcopyfile, "Pasted date")

                Catch ex As Exception
                    ' A write or read failure sends the file name and exception details to
                    ' qsubFileError and makes the function return False.
                    bOkay = False
                    Dim smError1 As String = Err.Description & moddata.smFeed & _
                        ex.ToString & moddata.smFeed

                    Dim smError2 As String = "Problem pasting clipboard data to disk." & moddata.smFeed & _
                        moddata.smFeed & "File: " & ModDocVALREREL.smUSCcopyfile & moddata.smFeed & _
                        moddata.smFeed & smError1 & moddata.smFeed
                    moddata.ModForm.qsubFileError(smError2)
                End Try
                qsubDoing(False, "")

            Else
                ' Failure text is appended to sRTB2 instead of being shown, and alPastedArray is
                ' left empty so callers see no rows.
                sRTB2 &= smError & moddata.smFeed & _
                "Please copy data and paste again." & moddata.smFeed
                alPastedArray = New ArrayList
                qsubDoing(False, "")
                Me.Refresh()

            End If

        Next iCounter

        ' Hides the busy panel if any step left it showing.
        If moddata.ModForm.qPanelDoing.Visible Then
            qsubDoing(False, "")
        End If
        Return bOkay

    End Function

    ''' <summary>
    ''' Copies the screen settings into slots 2 to 6 of moddata.samRecord as text, packs the record
    ''' with modPack, and saves it as the single "Input Data" entry of the presets file. Slot 5 is
    ''' the opposite of its control: "F" when premium-is-plus is checked and "T" otherwise.
    ''' </summary>
    Private Sub psubSaveInputData()
        moddata.samRecord(2) = TboxCopyRow.Text
        If RB1.Checked Then
            moddata.samRecord(3) = "T"
        Else
            moddata.samRecord(3) = "F"
        End If

        If RB8.Checked Then
            moddata.samRecord(4) = "T"
        Else
            moddata.samRecord(4) = "F"
        End If

        If Me.RBPremiumIsPlus.Checked = True Then
            moddata.samRecord(5) = "F"
        Else
            moddata.samRecord(5) = "T"
        End If

        If bAppendRowNumber = True Then
            moddata.samRecord(6) = "T"
        Else
            moddata.samRecord(6) = "F"
        End If

        Dim alWrite As New ArrayList
        ' modPack is called only after every slot has been set, so the packed record holds all
        ' five new values.
        alWrite.Add(moddata.modPack())
        moddata.modDatasubSaveAnyFileNew(ModDocVALREREL.smVALRERELPresets, "Input Data", alWrite, True)

    End Sub

    ''' <summary>
    ''' Builds the formatted help text for the upper box, using moddata's format markers (bold,
    ''' colour, italic, small font, split) and smFeed line breaks. Sections are added or left out
    ''' depending on marketing, web and demo mode, Excel availability, import permission, cost basis
    ''' accounting, whether VALREREL53 is active, and the current choice code. Button names come
    ''' from the F-key labels, so the text matches their current captions.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        Dim sRTB1 As String

        sRTB1 = moddata.cmBold & moddata.cmGreen & ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & moddata.smFeed
        sRTB1 &= moddata.cmItalic & moddata.cmFont08 & "(click F1 to enlarge this area)" & moddata.smFeed

        ' Outside marketing and trial/demo mode, the start-up text is built with
        ' bmUSCisHotKeyStart forced True. The saved value is then put back so the temporary
        ' setting does not carry into later calls.
        If ModCustomer.bmMarketing = False And qfunTrialDemo() = False Then
            Dim bUSCisHotKeyStartSave As Boolean
            bUSCisHotKeyStartSave = moddata.bmUSCisHotKeyStart
            moddata.bmUSCisHotKeyStart = True
            sRTB1 &= qfunUSCRTB2StartUpText()
            sRTB1 &= moddata.smFeed
            moddata.bmUSCisHotKeyStart = bUSCisHotKeyStartSave
        Else
            sRTB1 &= moddata.smFeed
        End If

        ' Step-by-step copy-and-paste instructions appear only when Excel is not available.
        If ModFormatExcel.bmTheyHaveExcel = False Then
            sRTB1 &= moddata.cmBold & moddata.cmGreen & _
            "About bond spreadsheets ...." & moddata.smFeed
            sRTB1 &= moddata.cmBold & "If you have not already created a bond spreadsheet," & moddata.smFeed
            sRTB1 &= "     Click ""File"" at the top of this screen." & moddata.smFeed
            sRTB1 &= "     Click ""Copy Header row to a spreadsheet -"" for either" & moddata.smFeed
            sRTB1 &= "           Bond Purchasers if you own or buy bonds or" & moddata.smFeed
            sRTB1 &= "           Bond Issuers if you issue bonds" & moddata.smFeed
            sRTB1 &= "More instructions will follow." & moddata.smFeed
            sRTB1 &= moddata.smFeed
            sRTB1 &= moddata.cmBold & "If you have created a bond spreadsheet," & moddata.smFeed
            sRTB1 &= "     Open the spreadsheet" & moddata.smFeed
            sRTB1 &= "           Highlight entire sheet, then copy all bonds or" & moddata.smFeed
            sRTB1 &= "           Select all rows and columns, then copy all bonds." & moddata.smFeed
            sRTB1 &= "     Paste bonds to this software import screen by clicking ""Paste  F6""" & moddata.smFeed
            sRTB1 &= moddata.smFeed
        End If

        ' Demo instructions give numbered open, copy and paste steps when importing is not
        ' allowed, and an import-or-open explanation when it is. The bond limit shown comes from
        ' moddata.ibShortCount.
        If ModCustomer.bShortFile = True Then
            If ModCustomer.bmWeb = False And ModFormatExcel.bmTheyHaveExcel = True Then
                sRTB1 &= moddata.cmBold & moddata.cmGreen & _
                    "Running the demo ...." & moddata.smFeed

                sRTB1 &= "     1) Click the ""Open Excel F7"" icon along top row." & _
                    moddata.smFeed
                If moddata.bmOkayToOpenAndImportAFile = True Then
                    sRTB1 &= "      You can Import a file or Open a file." & moddata.smFeed
                    sRTB1 &= "           Open:  If you Open the file, you can view the worksheet, highlight all records, copy records and paste to this software screen." & moddata.smFeed
                Else
                    sRTB1 &= "     2) Open worksheet file." & moddata.smFeed
                    sRTB1 &= "     3) Copy the entire worksheet." & moddata.smFeed
                    sRTB1 &= "     4) On this screen, click the ""Paste F6"" icon." & moddata.smFeed
                End If
            ElseIf ModFormatExcel.bmTheyHaveExcel = True Then
                sRTB1 &= "Please copy worksheet bonds." & moddata.smFeed
                sRTB1 &= "Then, on this screen, press click the ""Paste F6"" icon." & moddata.smFeed
            End If

            sRTB1 &= "      Note:" & moddata.smFeed & _
                "      The demo is a live version of the software restricted to an import maximum of " & _
                moddata.ibShortCount & " bonds." & moddata.smFeed & _
                "      Additional bonds may be added to a worksheet." & moddata.smFeed & _
                "      Par must range between $100,000 and $250,000." & moddata.smFeed


            ' Allocation guidance is added to the demo note only when the allocation option is on.
            If moddata.bmAllocate = True Then
                sRTB1 &= "     To Allocate, place an Allocation Method anywhere in a general ledger account number Column." & moddata.smFeed
            End If

            sRTB1 &= moddata.smFeed
        End If

        sRTB1 &= moddata.cmBold & "Calculate month" & moddata.smFeed & _
            "Set to the month for which Premium and Discount recognition and balances should be calculated." & moddata.smFeed & _
            "     The dd portion of the selected month is ignored." & moddata.smFeed & _
            "     After importing, the date can be changed and records will be recalculated for the newly selected month as well as multiple months including quarters and an entire year." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        ' All three conditions must hold: not web, Excel present and not marketing. The import
        ' details are added only when importing is allowed.
        If ModCustomer.bmWeb = False AndAlso ModFormatExcel.bmTheyHaveExcel = True And ModCustomer.bmMarketing = False Then
            sRTB1 &= moddata.cmBold & Trim(LabelF7.Text) & moddata.smFeed & _
                "Click to browse for a file and open Excel or other file types." & moddata.smFeed
            If moddata.bmOkayToOpenAndImportAFile = True Then
                sRTB1 &= "     Once opened, highlight and copy data, then paste to this screen." & moddata.smFeed
                sRTB1 &= "Import:" & moddata.smFeed
                sRTB1 &= "     You can also Import a file directly without using copy/paste." & moddata.smFeed
                sRTB1 &= "     If an Excel file contains multiple worksheets, you will be asked which worksheet to import." & moddata.smFeed
                sRTB1 &= "     Non Excel files (tab delimited), can also be imported.  Select a file name with an extension that doesn't begin with ""xl"", such as "".txt"" indicating a text file." & moddata.smFeed
            End If
            sRTB1 &= moddata.smFeed
        End If

        sRTB1 &= moddata.cmBold & Trim(LabelF6.Text) & moddata.smFeed & _
            "Importing records using copy/paste." & moddata.smFeed & _
            "     If you have copied worksheet records, press ""F6"" or click """ & Trim(LabelF6.Text) & """ to paste them to the software import screen and populate the listing." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        sRTB1 &= moddata.cmBold & "About worksheet records ...." & moddata.smFeed & _
            "     Dollar amount and date value cell formats need to match Regional Settings for Number and Short Date, respectively." & moddata.smFeed & _
            "     The system will provide a data row number for any cell value errors.  A blank row or one with insufficient column data will be excluded." & moddata.smFeed & _
            "     Totals for successfully pasted count and par will be provided." & moddata.smFeed & _
            "     $Weighted rates will be provided (matured records are excluded from the $Weighted rate calculation)." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        sRTB1 &= moddata.cmBold & "After importing records, results can be:" & moddata.smFeed & _
        "     Viewed" & moddata.smFeed & _
        "     Sent to a printer" & moddata.smFeed & _
        "     Copied for pasting elsewhere such as to Excel or another spreadsheet" & moddata.smFeed & _
        "     Recalculated by changing the date" & moddata.smFeed & _
        "     Viewed for all months for a record by" & moddata.smFeed & _
        "         double clicking its row" & moddata.smFeed

        ' The trial balance and journal voucher line is shown only while VALREREL53 is inactive.
        If ModDocVALREREL.bmVALREREL53IsActive = False Then
            sRTB1 &= "     Reported on Trial Balance and Journal Voucher." & moddata.smFeed
        End If

        sRTB1 &= moddata.smFeed

        sRTB1 &= moddata.cmBold & Trim(LabelF3.Text) & " " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed & _
            "After importing, bonds will be calculated and the schedule, which will be displayed below, can be copied and pasted elsewhere." & moddata.smFeed & _
            "     Always select a clean worksheet for pasting." & moddata.smFeed & _
            "     Do NOT copy and paste this import screen schedule to the sheet where your bonds are stored." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        sRTB1 &= moddata.cmBold & "Months to Calculate " & moddata.cmSplit & moddata.cmItalic & _
            moddata.cmFont08 & "(appears after importing)" & moddata.smFeed

        ' Without cost basis accounting the default month count is stated. With it, a note about
        ' matching the worksheet year is shown instead.
        If moddata.bmCostBasisAccounting = False Then
            sRTB1 &= "Default value of ""1""." & moddata.smFeed
        Else
            sRTB1 &= moddata.cmItalic & moddata.cmFont08 & _
            "     (Bear in mind NetCashBasis is valid only if the worksheet YYYY period coincides with your selection)" & moddata.smFeed
        End If

        sRTB1 &= "Change value to view premium and discount recognition for multiple months, as well as Balances as of the end of the period." & moddata.smFeed
        sRTB1 &= "     Number of months will include the calendar date month." & moddata.smFeed
        sRTB1 &= "     Combine any calendar date and up to 60 months.  Examples:" & moddata.smFeed
        sRTB1 &= "         Entire year:  Set the calendar date to January and number of months to 12." & moddata.smFeed
        sRTB1 &= "         Third quarter:  Set the calendar date to July and number of months to 3." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        sRTB1 &= moddata.cmBold & "Quick Dates " & moddata.cmSplit & moddata.cmItalic & _
            moddata.cmFont08 & "(appears after importing)" & moddata.smFeed
        sRTB1 &= "Records can be calculated for current year and prior year Quarterly and Yearly periods." & moddata.smFeed
        sRTB1 &= "     Click the dropdown box to select a period." & moddata.smFeed

        sRTB1 &= "The system performs two calculations:" & moddata.smFeed
        sRTB1 &= "     First, recognition and deferral balances are calculated for the beginning month." & moddata.smFeed
        sRTB1 &= "     Then recognition as of the end of the period is calculated in order to obtain the difference between the two deferral balances (i.e., recognition for the period)." & moddata.smFeed
        sRTB1 &= "Select ""Quick Dates"" or ""Current month"" to reset calculations to current month and year." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        ' Copy-from-row help is included only while its text box is visible.
        If TboxCopyRow.Visible Then
            sRTB1 &= modfunVALRERELCopyFromRowText()
        End If

        If ModDocVALREREL.bmVALREREL53IsActive = False Then
            sRTB1 &= moddata.cmBold & Trim(LabelF8.Text) & " " & moddata.cmSplit & moddata.cmItalic & _
            moddata.cmFont08 & "(appears after importing)" & moddata.smFeed & _
                "Click to view Trial Balance, Journal Voucher and create a general ledger upload posting file." & moddata.smFeed & _
                "     If you have the Allocation option, this will also produce a report showing how Amounts for general ledger numbers containing an Allocation Method will be distributed to cost and revenue centers (see next item for how to allocate)." & moddata.smFeed
            sRTB1 &= moddata.smFeed
        End If

        sRTB1 &= moddata.cmBold & Trim(LabelF11.Text) & " " & moddata.cmSplit & moddata.cmItalic & _
    moddata.cmFont08 & "(appears after importing)" & moddata.smFeed & _
        "Click to view data in various Graph formats." & moddata.smFeed & _
        "     Graphed data can be copied to Excel or another spreadsheet program to create enhanced graphical displays." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        ' The EIR explanation text comes from PfunModVALRERELDocF using the "F02" key.
        sRTB1 &= moddata.cmBold & "EIR  Effective Interest Rate" & moddata.smFeed & _
            PfunModVALRERELDocF("F02")


        sRTB1 &= moddata.smFeed

        sRTB1 &= pfunModDocFASBIncludeFutureBegin()

        sRTB1 &= moddata.cmBold & "Display Premium as negative" & moddata.smFeed & _
          "Both premium and discount recognition are normally positive values." & moddata.smFeed & _
          "     For bond purchasers, it can be helpful to see Premium recognition as a negative in order to more easily distinguish between Premiums and Discounts." & moddata.smFeed & _
          "Note:  Recap and total rows always show Recognition column amount as Discount minus Premium." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        ' The OID column note is left out while issue costs are being processed.
        If ModFASB.bmVALREREL72DoingIssueCosts = False Then
            sRTB1 &= moddata.cmBold & """Discount - OID"" column" & moddata.smFeed & _
                "This column will contain a value if a bond was purchased at a Discount and is also amortizing an OID Original Issue Discount." & moddata.smFeed & _
              "     The column provides the net difference between the two amortizations." & moddata.smFeed
            sRTB1 &= moddata.smFeed


        End If

        ' The income and expense button help applies only to choices "13" and "44", and only when
        ' VALREREL53 is not active.
        Select Case ModDocVALREREL.smUSCchoice
            Case "13", "44"
                If ModDocVALREREL.bmVALREREL53IsActive = False Then
                    sRTB1 &= moddata.cmBold & Trim(GroupBox2.Text) & " - Income, Expense buttons" & moddata.smFeed & pfunModDocFASBDiscount()
                End If
        End Select
        sRTB1 &= moddata.smFeed

        If ModDocVALREREL.bmVALREREL53IsActive = False Then
            sRTB1 &= moddata.cmBold & Trim(LabelF9.Text) & moddata.smFeed & _
              "Visible only if you have the Allocation option." & moddata.smFeed & _
              "     Click to add, edit and delete Allocation Methods." & moddata.smFeed & _
              "To allocate:" & moddata.smFeed & _
              "     Replace the cost or revenue center portion of the general ledger account number in either Excel column with an Allocation Method for each row/record." & moddata.smFeed & _
              "     Example:" & moddata.smFeed & _
                "     Income account = 3000-100" & moddata.smFeed & _
                "          Revenue center = ""100""" & moddata.smFeed & _
                "     To allocate using Method ""SQ""," & moddata.smFeed & _
                "        Income account = 3000-SQ" & moddata.smFeed
            sRTB1 &= moddata.smFeed
        End If

        ' The red recognition example appears only when cost basis accounting is off.
        If moddata.bmCostBasisAccounting = False Then
            sRTB1 &= moddata.cmBold & moddata.cmRed & "Monthly recognition column" & _
        "   - Red" & moddata.smFeed & _
        "     Example:  A bond has a Price of 101, a Premium.  And a Call Price of 104." & moddata.smFeed & _
        "     The Cost basis, instead of decreasing as it normally would for a Premium, will be increasing so as to reach the Call Price." & moddata.smFeed & _
        "     The amount being amortized in this example represents the difference between Call Price and Premium." & moddata.smFeed & _
        "            For an investor, if premium amortization is negative (red), income is being earned due to Call Price amortization/recognition being greater than Premium expense." & moddata.smFeed
            sRTB1 &= moddata.smFeed

        End If

        Return sRTB1

    End Function
    ''' <summary>
    ''' Clears RTB2 as a side effect and returns only the heading, so the results area starts empty
    ''' before new results are added.
    ''' </summary>
    Private Function pfunRTB2Text() As String

        RTB2.Clear()
        Return "Import results:" & moddata.smFeed
    End Function
    ''' <summary>
    ''' Builds the results-area text shown before anything is imported. In web mode the first
    ''' sentence is replaced, not extended, with paste wording. The start-up text and the bond print
    ''' settings follow. A prompt to click Open Excel is added only for non-web trial/demo users who
    ''' have Excel.
    ''' </summary>
    Private Function pfunRTB2TextOnOpening() As String
        Dim sRTB2 As String
        sRTB2 = "Import results will be displayed here." & moddata.smFeed
        If ModCustomer.bmWeb = True Then
            sRTB2 = "Paste results will be displayed here."
            sRTB2 &= moddata.smFeed
        End If

        sRTB2 &= qfunUSCRTB2StartUpText()
        sRTB2 &= moddata.smFeed

        sRTB2 &= modfunPrintPrefsBondSettings()

        If ModFormatExcel.bmTheyHaveExcel = True AndAlso qfunTrialDemo() = True Then
            If ModCustomer.bmWeb = False Then
                sRTB2 &= moddata.smFeed
                sRTB2 &= "Please click the ""Open Excel"" icon, above, to get started" & moddata.smFeed
            End If
        End If
        Return sRTB2
    End Function



End Class
