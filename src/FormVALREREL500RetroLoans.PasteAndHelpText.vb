' Handles the screen's F9 edit dialog, the F7 open/import action, clipboard pasting, saving of
' screen options and the text for the two rich text panes. psubF7 either passes a chosen file to
' qsubShell or fills alPastedArray through qfunOpenImport and then calls psubF6. While psubF6
' runs, bTheFileWasImported is True, and pfunPasteData returns True without touching alPastedArray
' while that flag is set. psubF9LoadSetupEditPMethods saves shared moddata and ModListView state
' before its modal dialog and restores it afterwards. pfunMoveTextToVariables calls
' pfuntesttextboxes first and parses the entry boxes into fields and samRecord slots only when
' that returns an empty string.
Imports System.IO
Partial Public Class FormVALREREL500RetroLoans
    Inherits MasterForm

    ''' <summary>
    ''' psubF7 uses this designer dialog instead of the one it creates, so the InitialDirectory,
    ''' FileName, Filter and Title it sets stay on this instance between calls.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents TboxTerm As TextBox
    Friend WithEvents TboxIncome As TextBox
    Friend WithEvents TboxEIRC As TextBox
    Friend WithEvents RB2 As RadioButton
    Friend WithEvents RB3 As RadioButton
    Friend WithEvents RB5 As RadioButton
    Friend WithEvents RB4 As RadioButton
    ''' <summary>
    ''' A blank box means no override (dEIRoverride = 0). A negative entry is made positive and
    ''' written back to this box.
    ''' </summary>
    Friend WithEvents TBoxOverride As TextBox

    Dim iMaxImportColumns As Integer
    ''' <summary>
    ''' Set True only around the psubF6 call after a non-empty import; every exit path of psubF7
    ''' sets it back to False.
    ''' </summary>
    Dim bTheFileWasImported As Boolean
    Dim bThisIsSecondPass As Boolean
    ''' <summary>
    ''' Paste failure messages are appended here; pfunPasteData only adds to it and never clears it.
    ''' </summary>
    Dim sRTB2 As String
    ''' <summary>
    ''' Fallback value for dEIR when TboxEIRC text does not convert to Double.
    ''' </summary>
    Dim dnoterate As Double
    Dim dEIR As Double
    ''' <summary>
    ''' Set to 4, 2 or 1 from the radio buttons in pfunMoveTextToVariables, with 2 as the default,
    ''' and stored as text in samRecord(20).
    ''' </summary>
    Dim dpaymentsperyear As Double
    ''' <summary>
    ''' Written to samRecord(21) with format "##0", so 365 becomes "365" and 360.4 becomes "360".
    ''' </summary>
    Dim ddaysinyear As Double
    Dim dEIRoverride As Double

    ''' <summary>
    ''' Runs only while LabelF9 is visible. It snapshots three moddata values and the
    ''' ModListView.alGraph contents, shows SetupEditPMethods modally under qsubLock("T"), then
    ''' restores the snapshot whether or not the dialog ran.
    ''' </summary>
    Private Sub psubF9LoadSetupEditPMethods()
        'LOADS API EDIT METHODS 
        If LabelF9.Visible Then
            'EDIT METHODS
            Dim bOldChanged As Boolean = moddata.bmChanged
            Dim iOldCurrent As Integer = moddata.imCurrent
            Dim iOldWhat As Integer = moddata.imWhat
            ' The graph entries are copied into a separate list and alGraph is replaced with an
            ' empty list, so the dialog runs with an empty graph and the copy is used for the
            ' restore.
            Dim alEntitiesOriginalGraph As New ArrayList
            If ModListView.alGraph.Count > 0 Then
                alEntitiesOriginalGraph.AddRange(ModListView.alGraph)
                ModListView.alGraph = New ArrayList
            End If

            Me.Cursor = Cursors.WaitCursor

            qsubLock("T")
            ' A nonzero imError after qsubLock skips the dialog and is reset to 0, so the error
            ' does not reach later code.
            If moddata.imError = 0 Then
                'EDIT BOND CLASSES
                Dim FormChild As Form
                FormChild = New SetupEditPMethods
                ModAllocate.bmWasSetupEditCalledFromFieldsScreen = True

                Try
                    FormChild.ShowDialog(Me)
                Catch ex As Exception
                    Dim sMsg As String
                    sMsg = Err.Description & moddata.smFeed & moddata.smFeed & ex.ToString & moddata.smFeed
                    Dim sSource As String = "An error occurred trying to open (or while operating within) module: " & FormChild.Name & moddata.smFeed
                    qsubInternalError(sSource, sMsg)
                Finally
                    ' The dialog is disposed and the lock released even on error. Unlock
                    ' exceptions are swallowed so the restore steps below still run. The unlock
                    ' happens only on the branch where qsubLock reported no error.
                    FormChild.Dispose()
                    Try
                        qsubUnLock("T")
                    Catch
                    End Try
                End Try

            Else
                moddata.imError = 0
            End If

            ModAllocate.bmWasSetupEditCalledFromFieldsScreen = False

            Me.Refresh()

            ' Both allocation lists are replaced with empty lists after every session, whether or
            ' not the dialog was shown.
            ModAllocate.almMethods = New ArrayList
            ModAllocate.almCostCenters = New ArrayList

            ' Both branches assign a new list, so alGraph is never the list object the dialog
            ' worked with.
            If alEntitiesOriginalGraph.Count > 0 Then
                ModListView.alGraph = New ArrayList
                ModListView.alGraph.AddRange(alEntitiesOriginalGraph)
            Else
                ModListView.alGraph = New ArrayList
            End If
            ' Restoring these values means changes the dialog made to the change flag and the
            ' current selection do not carry back to this screen.
            moddata.bmChanged = bOldChanged
            moddata.imCurrent = iOldCurrent
            moddata.imWhat = iOldWhat
            ModListView.imRVWidthReportNumber = 1
            ' The font-size list is rebuilt to hold only ListView1 before psubModColorSetFontSizes
            ' is called.
            ModColor.alModColorChangeFontsForTheseForms = New ArrayList
            ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
            ModColor.psubModColorSetFontSizes()

            Me.Cursor = Cursors.Default
            qsubMoveCursor(alMoveCursorArray)
        End If
    End Sub
    ''' <summary>
    ''' Runs when LabelF7 is visible or in marketing mode. If Excel is absent or imports are not
    ''' allowed, the chosen file goes to qsubShell. Otherwise qfunOpenImport fills alPastedArray and
    ''' psubF6 processes it.
    ''' </summary>
    Private Sub psubF7()
        'IMPORT
        If LabelF7.Visible Or ModCustomer.bmMarketing Then

            ' This new instance is replaced by OpenFileDialog1 at the first step inside the Try.
            Dim OD As OpenFileDialog = New OpenFileDialog()
            Dim sBox As String = ""
            bTheFileWasImported = False

            Try
                OD = OpenFileDialog1
                ' The default file name and note text are built only when qfunTrialDemo is True.
                ' Otherwise sBox stays empty and no note box appears before browsing.
                If qfunTrialDemo() Then
                    ' Defaults are chosen only while no file has been opened yet. After that the
                    ' dialog keeps the last file name.
                    If sExcelReportFileNameOpened = "" Then
                        OD.InitialDirectory = Directory.GetCurrentDirectory
                        If ModFormatExcel.bmTheyHaveExcel Then
                            OD.FileName = "BondFile.xlsx"
                            Try
                                ' With VALREREL53 inactive, the GeneralLedger .xlsx name falls
                                ' back to .xls when the file is missing. With it active, cost
                                ' basis gives BondsCashBasis.xlsx without an existence check;
                                ' otherwise it tries BondFile.xlsx, then
                                ' BondFile-BondIssuers.xlsx, then an empty name. File.Exists
                                ' resolves these relative names against the current directory,
                                ' which is also the InitialDirectory.
                                If ModDocVALREREL.bmVALREREL53IsActive = False Then
                                    OD.FileName = "Bond file-GeneralLedger.xlsx"
                                    If File.Exists(OD.FileName) = False Then
                                        OD.FileName = "Bond file-GeneralLedger.xls"
                                    End If

                                Else
                                    If moddata.bmCostBasisAccounting Then
                                        OD.FileName = "BondsCashBasis.xlsx"

                                    Else
                                        OD.FileName = "BondFile.xlsx"
                                        If File.Exists(OD.FileName) = False Then
                                            OD.FileName = "BondFile-BondIssuers.xlsx"
                                            If File.Exists(OD.FileName) = False Then
                                                OD.FileName = ""
                                            End If
                                        End If
                                    End If

                                End If
                            Catch
                                ' Any exception while probing files falls back to BondFile.xlsx.
                                OD.FileName = "BondFile.xlsx"
                            End Try
                        End If
                    End If
                    ' The note is built by joining moddata marker strings (cmBold, cmGreen,
                    ' cmSplit) with message text and smFeed line breaks.
                    sBox = moddata.cmBold & "Note:" & moddata.smFeed & _
                    "Multiple bond files may be listed." & moddata.smFeed
                    If sExcelReportFileNameOpened = "" Then
                        ' The suggestion line is added only when a default name is left; the
                        ' empty-name case skips it.
                        If OD.FileName <> "" Then
                            sBox = sBox & moddata.cmBold & "The system will initially default to and we suggest starting with:" & moddata.smFeed & _
                            moddata.cmBold & OD.FileName & moddata.smFeed
                        End If
                        sBox = sBox & moddata.smFeed
                    End If

                    sBox = sBox & "To view the contents of a file, select ""Open a file""" & moddata.smFeed
                    sBox = sBox & moddata.cmGreen & moddata.cmBold & "Tip!  " & moddata.cmSplit & "Row 1 column headers contain Excel comments describing column contents and values." & moddata.smFeed
                    If ModCustomer.bShortFile = False Then
                        sBox = sBox & moddata.cmGreen & moddata.cmBold & "Tip!  " & moddata.cmSplit & "Do Not add your records to sample files provided.  Instead, open and ""File, Save As"" using your file names.  This way, you can always reference the sample files at a later date." & moddata.smFeed
                    End If
                    sBox = sBox & moddata.smFeed
                End If
                ' This chooses the open-only path (no Excel or imports disallowed) or the import
                ' path.
                If ModFormatExcel.bmTheyHaveExcel = False Or moddata.bmOkayToOpenAndImportAFile = False Then

                    If sBox <> "" Then qsubOK(sBox, "Select a file")
                    Dim ocFile As New ClassOpenAFile
                    ' The filter defaults to ClassOpenAFileBrowseFilters(2) and is replaced by
                    ' entry 1 when Excel is absent.
                    OD.Filter = ocFile.ClassOpenAFileBrowseFilters(2)
                    If ModFormatExcel.bmTheyHaveExcel = False Then OD.Filter = ocFile.ClassOpenAFileBrowseFilters(1)

                    OD.Title = "Open a file to launch Excel.exe"
                    ' On OK the name is stored in sExcelReportFileNameOpened, so later calls skip
                    ' the defaults, and the file is passed to qsubShell instead of being imported.
                    If OD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        sExcelReportFileNameOpened = OD.FileName
                        Me.Cursor = Cursors.AppStarting
                        Me.Refresh()
                        qsubShell(OD.FileName, "", False)
                        bTheFileWasImported = False
                    End If

                Else

                    Try
                        Dim bImport As Boolean = False
                        Dim svpart2 As String = "" 'file version

                        ' The returned list becomes alPastedArray. The file name is stored from
                        ' the dialog even when the list is empty.
                        alPastedArray = qfunOpenImport(Me, sBox, OD, sExcelReportFileNameOpened, bImport, svpart2, iMaxImportColumns)
                        sExcelReportFileNameOpened = OD.FileName
                        ' Only a non-empty result reaches psubF6, and the flag is True only for
                        ' that call.
                        If alPastedArray.Count > 0 Then
                            bTheFileWasImported = True
                            psubF6()
                            bTheFileWasImported = False

                        End If

                    Catch
                        ' On an import failure a message is shown. The inner Try keeps a failing
                        ' message box from leaving this handler.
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

            End Try
        End If
        ' Reached after the outer Catch swallows any error. It resets the flag and the cursor,
        ' which the open-only path set to AppStarting.
        bTheFileWasImported = False
        Me.Cursor = Cursors.Default

        qsubMoveCursor(alMoveCursorArray)
    End Sub
    ''' <summary>
    ''' Returns True without reading anything when nothing was pasted or an import is running.
    ''' Otherwise it resets alExcelFileNamesAndSheets, bThisIsSecondPass and alPastedArray and loads
    ''' clipboard text. On success it returns True. On failure it returns False and appends a
    ''' message to sRTB2.
    ''' </summary>
    Private Function pfunPasteData() As Boolean
        If bTheyPasted = False Then Return True
        If bTheFileWasImported Then Return True
        moddata.alExcelFileNamesAndSheets = New ArrayList
        bThisIsSecondPass = False 'not (1st)
        alPastedArray = New ArrayList
        Dim iPasteLoop As Integer
        Dim bReturn As Boolean = True
        ' The loop runs once. Success returns from inside it, and failure falls through to the
        ' message steps before Next.
        For iPasteLoop = 1 To 1
            Dim Scopy As String = ""
            Try
                ' Non-text clipboard data and exceptions from clipboard access both set bReturn
                ' False and leave a message in Scopy for the failure steps.
                Dim IDxObject As IDataObject = Clipboard.GetDataObject()
                If IDxObject.GetDataPresent(DataFormats.Text) = False Then
                    Scopy = "Clipboard contains other than text data." & moddata.smFeed
                    Scopy = Scopy & "(one Clipboard serves ALL copy functions)" & moddata.smFeed

                    bReturn = False
                End If
            Catch ex As Exception
                Scopy = ex.Message & moddata.smFeed
                bReturn = False
            End Try

            ' The clipboard text is first written to the VALREREL copy file. On the desktop it is read
            ' back from that file, so a failed save stops the paste.
            If bReturn Then bReturn = modDatafunGetClipboardAndSaveToPasteFile(ModDocVALREREL.smUSCcopyfile)
            If bReturn Then
                ' On the web the rows in alPasteWeb are moved into alPastedArray and alPasteWeb is
                ' replaced, so the same rows are not taken twice. If alPasteWeb is empty,
                ' alPastedArray stays empty but True is still returned.
                If ModCustomer.bmWeb Then
                    If moddata.alPasteWeb.Count > 0 Then
                        alPastedArray.AddRange(moddata.alPasteWeb)
                        moddata.alPasteWeb = New ArrayList
                    End If


                Else
                    ' On the desktop alPastedArray is replaced by the lines read back from the
                    ' copy file.
                    alPastedArray = modDataFunReadAnyFile(ModDocVALREREL.smUSCcopyfile, "Importing data")

                End If

                Return bReturn
            End If

            ' Failure steps: alPastedArray is emptied, a retry hint is added to the message, and
            ' the message is appended to sRTB2.
            alPastedArray = New ArrayList
            Scopy = Scopy & moddata.smFeed & "Please copy data and paste again." & moddata.smFeed
            sRTB2 &= Scopy
            qsubDoing(False, "")
            Me.Refresh()
        Next iPasteLoop
        ' Reached only after a failure, because success returns inside the loop.
        If ModForm.qPanelDoing.Visible Then qsubDoing(False, "")

        Return bReturn

    End Function

    ''' <summary>
    ''' Stores the screen options in samRecord slots 2–6 as "T"/"F". It then saves the modPack()
    ''' result as a one-item list under "Input Data" in the presets file.
    ''' </summary>
    Private Sub psubSaveInputData()
        samRecord(2) = TboxCopyRow.Text
        If RB1.Checked Then
            samRecord(3) = "T"
        Else
            samRecord(3) = "F"
        End If
        If RB8.Checked Then
            samRecord(4) = "T"
        Else
            samRecord(4) = "F"
        End If
        ' This slot is inverted: a checked RBPremiumIsPlus stores "F".
        If RBPremiumIsPlus.Checked Then
            samRecord(5) = "F"
        Else
            samRecord(5) = "T"
        End If

        ' This slot comes from the bAppendRowNumber field, not from a control.
        If bAppendRowNumber Then
            samRecord(6) = "T"
        Else
            samRecord(6) = "F"
        End If

        Dim alTemp As New ArrayList
        alTemp.Add(modPack())
        modDatasubSaveAnyFileNew(ModDocVALREREL.smVALRERELPresets, "Input Data", alTemp, True)
    End Sub

    ''' <summary>
    ''' Builds the formatted help text for this screen. Sections depend on demo, web, Excel and
    ''' VALREREL53 settings.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        'DISPLAYED
        pfunRTB1Text = moddata.cmBold & moddata.cmGreen
        pfunRTB1Text = pfunRTB1Text & modfunUSCname(smUSCchoice) & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.cmItalic & moddata.cmFont08 & "(click F1 to enlarge this area)" & moddata.smFeed

        ' The startup text is included only outside marketing and trial demo. bmUSCisHotKeyStart
        ' is forced True for that one call and then restored, so the shared flag is left
        ' unchanged.
        If ModCustomer.bmMarketing = False And qfunTrialDemo() = False Then
            Dim boh As Boolean = moddata.bmUSCisHotKeyStart
            moddata.bmUSCisHotKeyStart = True
            pfunRTB1Text = pfunRTB1Text & qfunUSCRTB2StartUpText()
            pfunRTB1Text = pfunRTB1Text & moddata.smFeed
            moddata.bmUSCisHotKeyStart = boh
        Else
            pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        End If

        ' The demo block appears only in short-file mode. Desktop with Excel gets numbered steps,
        ' and steps 2–4 appear only when imports are not allowed. The Else branch adds text only
        ' when Excel is present, which means web with Excel.
        If ModCustomer.bShortFile Then
            If ModCustomer.bmWeb = False And ModFormatExcel.bmTheyHaveExcel Then
                pfunRTB1Text = pfunRTB1Text & moddata.cmBold & moddata.cmGreen & "Running the demo ...." & moddata.smFeed
                pfunRTB1Text = pfunRTB1Text & "     1) Click the ""Open File F7"" icon along top row." & moddata.smFeed
                If moddata.bmOkayToOpenAndImportAFile Then
                    pfunRTB1Text = pfunRTB1Text & "      You can Import a file or Open a file." & moddata.smFeed
                    pfunRTB1Text = pfunRTB1Text & "           Open:  If you Open the file, you can view the worksheet, highlight all records, copy records and paste to this software screen." & moddata.smFeed

                Else
                    pfunRTB1Text = pfunRTB1Text & "     2) Open worksheet file." & moddata.smFeed
                    pfunRTB1Text = pfunRTB1Text & "     3) Copy the entire worksheet." & moddata.smFeed
                    pfunRTB1Text = pfunRTB1Text & "     4) On this screen, click the ""Paste F6"" icon." & moddata.smFeed
                End If

            Else
                If ModFormatExcel.bmTheyHaveExcel Then
                    pfunRTB1Text = pfunRTB1Text & "Please copy worksheet records." & moddata.smFeed
                    pfunRTB1Text = pfunRTB1Text & "Then, on this screen, press click the ""Paste F6"" icon." & moddata.smFeed

                End If
            End If
            pfunRTB1Text = pfunRTB1Text & "      Note:" & moddata.smFeed
            ' The record limit shown is moddata.ibShortCount, so the text follows that value.
            pfunRTB1Text = pfunRTB1Text & "      The demo is a live version of the software restricted to an import maximum of " & moddata.ibShortCount & " records." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "      Additional records may be added to a worksheet." & moddata.smFeed

            ' The par range shown depends on whether VALREREL72 is in omnibus mode.
            If ModFASB.bmVALREREL72IsOmnibus = False Then
                pfunRTB1Text = pfunRTB1Text & "      Par must range between $76,000 and $84,000." & moddata.smFeed
            Else
                pfunRTB1Text = pfunRTB1Text & "      Par must range between $900,000 and $3,000,000." & moddata.smFeed
            End If

            ' The allocation tip is added only when bmAllocate is set.
            If moddata.bmAllocate Then
                pfunRTB1Text = pfunRTB1Text & "     To Allocate, place an Allocation Method anywhere in a general ledger account number Column." & moddata.smFeed
            End If

            pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        End If
        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & "Calculate month" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "Set to the month for which Premium and Discount recognition and balances should be calculated." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     The dd portion of the selected month is ignored." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     After importing, the date can be changed and records will be recalculated for the newly selected month as well as multiple months including quarters and an entire year." & moddata.smFeed

        pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        ' The F7 section appears only on the desktop with Excel outside marketing. The import
        ' details are added only when imports are allowed. Label captions are trimmed so section
        ' titles match the icons.
        If ModCustomer.bmWeb = False Then
            If ModFormatExcel.bmTheyHaveExcel And ModCustomer.bmMarketing = False Then
                pfunRTB1Text = pfunRTB1Text & moddata.cmBold & Trim(LabelF7.Text) & moddata.smFeed
                pfunRTB1Text = pfunRTB1Text & "Click to browse for a file and open Excel or other file types." & moddata.smFeed
                If moddata.bmOkayToOpenAndImportAFile Then
                    pfunRTB1Text = pfunRTB1Text & "     Once opened, highlight and copy data, then paste to this screen." & moddata.smFeed
                    pfunRTB1Text = pfunRTB1Text & "Import:" & moddata.smFeed
                    pfunRTB1Text = pfunRTB1Text & "     You can also Import a file directly without using copy/paste." & moddata.smFeed
                    pfunRTB1Text = pfunRTB1Text & "     If an Excel file contains multiple worksheets, you will be asked which worksheet to import." & moddata.smFeed
                    pfunRTB1Text = pfunRTB1Text & "     Non Excel files (tab delimited), can also be imported.  Select a file name with an extension that doesn't begin with ""xl"", such as "".txt"" indicating a text file." & moddata.smFeed
                End If
                pfunRTB1Text = pfunRTB1Text & moddata.smFeed
            End If
        End If
        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & Trim(LabelF6.Text) & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "Importing records using copy/paste." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     If you have copied worksheet records, press ""F6"" or click """ & Trim(LabelF6.Text) & """ to paste them to the software import screen and populate the listing." & moddata.smFeed

        pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & "About worksheet records ...." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Dollar amount and date value cell formats need to match Regional Settings for Number and Short Date, respectively." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     The system will provide a data row number for any cell value errors.  A blank row or one with insufficient column data will be excluded." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Totals for successfully pasted count and par will be provided." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     $Weighted rates will be provided (matured records are excluded from the $Weighted rate calculation)." & moddata.smFeed

        pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & "After importing records, results can be:" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Viewed" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Sent to a printer" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Copied for pasting elsewhere such as to Excel or another spreadsheet" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Recalculated by changing the date" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Viewed for all months for a record by" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "         double clicking its row" & moddata.smFeed
        ' This Trial Balance line, the F8 section and the F9 section are each added only while
        ' VALREREL53 is inactive.
        If ModDocVALREREL.bmVALREREL53IsActive = False Then
            pfunRTB1Text = pfunRTB1Text & "     Reported on Trial Balance and Journal Voucher." & moddata.smFeed
        End If
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & Trim(LabelF3.Text) & " " & moddata.cmSplit & _
        moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "After importing, records will be calculated and the schedule, which will be displayed below, can be copied and pasted elsewhere." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Always select a clean worksheet for pasting." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Do NOT copy and paste this import screen schedule to the sheet where your records are stored." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & "Months to Calculate " & moddata.cmSplit & _
        moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed

        ' Cost basis accounting replaces the default-value line with the NetCashBasis caution.
        If moddata.bmCostBasisAccounting = False Then
            pfunRTB1Text = pfunRTB1Text & "Default value of ""1""." & moddata.smFeed

        Else
            pfunRTB1Text = pfunRTB1Text & moddata.cmItalic & moddata.cmFont08 & _
            "     (Bear in mind NetCashBasis is valid only if the worksheet YYYY period coincides with your selection)" & moddata.smFeed
        End If
        pfunRTB1Text = pfunRTB1Text & "Change value to view recognition for multiple months, as well as Balances as of the end of the period." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Number of months will include the calendar date month." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Combine any calendar date with Months to Calculate.  Examples:" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "         Entire year:  Set the calendar date to January and number of months to 12." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "         Third quarter:  Set the calendar date to July and number of months to 3." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        pfunRTB1Text = pfunRTB1Text & moddata.cmBold & "Quick Dates " & moddata.cmSplit & _
        moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "Records can be calculated for current year and prior year Quarterly and Yearly periods." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Click the dropdown box to select a period." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "The system performs two calculations:" & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     First, recognition and deferral balances are calculated for the beginning month." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "     Then recognition as of the end of the period is calculated in order to obtain the difference between the two deferral balances (i.e., recognition for the period)." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & "Select ""Quick Dates"" or ""Current month"" to reset calculations to current month and year." & moddata.smFeed
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed
        'Tboxcopyrow
        If TboxCopyRow.Visible Then pfunRTB1Text = pfunRTB1Text & modfunVALRERELCopyFromRowText()

        If ModDocVALREREL.bmVALREREL53IsActive = False Then
            pfunRTB1Text = pfunRTB1Text & moddata.cmBold & Trim(LabelF8.Text) & " " & _
            moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(appears after importing)" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "Click to view Trial Balance, Journal Voucher and create a general ledger upload posting file." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "     If you have the Allocation option, this will also produce a report showing how Amounts for general ledger numbers containing an Allocation Method will be distributed to cost and revenue centers (see next item for how to allocate)." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        End If

        ' The text from pfunModDocFASBIncludeFutureBegin is always included, whatever the flags.
        pfunRTB1Text = pfunRTB1Text & pfunModDocFASBIncludeFutureBegin()
        pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        If ModDocVALREREL.bmVALREREL53IsActive = False Then
            pfunRTB1Text = pfunRTB1Text & moddata.cmBold & Trim(LabelF9.Text) & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "Visible only if you have the Allocation option." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "     Click to add, edit and delete Allocation Methods." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "To allocate:" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "     Replace the cost or revenue center portion of the general ledger account number in either Excel column with an Allocation Method for each row/record." & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "     Example:" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "     Income account = 3000-100" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "          Revenue center = ""100""" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "     To allocate using Method ""SQ""," & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & "        Income account = 3000-SQ" & moddata.smFeed
            pfunRTB1Text = pfunRTB1Text & moddata.smFeed

        End If

    End Function

    ''' <summary>
    ''' Clears RTB2 as a side effect and returns only the header, so the caller must write the
    ''' result back to the box.
    ''' </summary>
    Private Function pfunRTB2Text() As String
        Me.RTB2.Clear()
        pfunRTB2Text = "Import results:" & moddata.smFeed
    End Function
    ''' <summary>
    ''' On the web the opening line becomes "Paste results". The get-started prompt is added only
    ''' with Excel, trial demo and the desktop all true.
    ''' </summary>
    Private Function pfunRTB2TextOnOpening() As String

        pfunRTB2TextOnOpening = "Import results will be displayed here." & moddata.smFeed
        If ModCustomer.bmWeb Then
            pfunRTB2TextOnOpening = "Paste results will be displayed here."
            pfunRTB2TextOnOpening = pfunRTB2TextOnOpening & moddata.smFeed
        End If
        pfunRTB2TextOnOpening = pfunRTB2TextOnOpening & qfunUSCRTB2StartUpText()
        pfunRTB2TextOnOpening = pfunRTB2TextOnOpening & moddata.smFeed

        If ModFormatExcel.bmTheyHaveExcel Then

            If qfunTrialDemo() Then
                If ModCustomer.bmWeb = False Then
                    pfunRTB2TextOnOpening = pfunRTB2TextOnOpening & moddata.smFeed
                    pfunRTB2TextOnOpening = pfunRTB2TextOnOpening & "Please click the ""Open a File"" icon, above, to get started" & moddata.smFeed

                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the pfuntesttextboxes message unchanged. Fields and samRecord slots are assigned
    ''' only when that message is an empty string.
    ''' </summary>
    Private Function pfunMoveTextToVariables() As String
        'ALWAYS Testing, warning if invalid data entered, and moving the screen text into variable names

        pfunMoveTextToVariables = pfuntesttextboxes()
        If pfunMoveTextToVariables = "" Then

            ' Reset to False on every valid pass.
            ModFASB.bFASBZERORATEOKAY = False

            Try
                ' Text that does not convert falls back to the note rate; for example "abc" gives
                ' dEIR = dnoterate.
                dEIR = CDbl(TboxEIRC.Text)
            Catch
                dEIR = dnoterate
            End Try

            samRecord(21) = Format(ddaysinyear, "##0")

            ' The order decides the result. It starts at 2, then RB3 sets 4, RB4 sets 2 and RB5
            ' sets 1, so a later checked button overrides an earlier one. Example: only RB3
            ' checked gives 4 and samRecord(20) = "4"; none checked gives 2.
            dpaymentsperyear = 2
            If RB3.Checked Then dpaymentsperyear = 4

            If RB4.Checked Then dpaymentsperyear = 2

            If RB5.Checked Then dpaymentsperyear = 1
            samRecord(20) = CStr(dpaymentsperyear)

            ' Unparsable text gives 0. A negative entry such as "-4.5" becomes 4.5, and the box
            ' shows "4.50000".
            If Trim(TBoxOverride.Text) <> "" Then
                Try
                    dEIRoverride = CDbl(TBoxOverride.Text)
                Catch
                    dEIRoverride = 0.0#
                End Try
                If dEIRoverride < 0 Then
                    dEIRoverride *= -1
                    TBoxOverride.Text = Format(dEIRoverride, "#0.00000")


                End If

            Else
                dEIRoverride = 0.0#
            End If

            ' Each date box is copied to its picker. Text that is not a date, or a date the picker
            ' rejects, leaves that picker unchanged without any message.
            Try
                DP1.Value = CDate(TboxTerm.Text)
            Catch
            End Try
            Try
                DP2.Value = CDate(TboxIncome.Text)
            Catch
            End Try

        End If
    End Function

End Class
