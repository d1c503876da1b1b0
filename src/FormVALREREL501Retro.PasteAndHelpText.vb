' Partial form code that imports or pastes worksheet rows, opens the allocation-method setup
' dialog, builds the help and results text, saves input presets and copies validated textbox
' values into calculation variables. Rows from a file import (psubF7) or from the clipboard
' (pfunPasteData) both land in alPastedArray. bTheFileWasImported is True only while psubF7 calls
' psubF6 after a successful import, and pfunPasteData returns at once while it is set, so the
' clipboard is not read. psubF9LoadSetupEditPMethods saves and restores shared form state around
' its modal dialog. pfunMoveTextToVariables moves textbox values into fields only when
' pfuntesttextboxes returns an empty message.
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic

Partial Public Class FormVALREREL501Retro
    Inherits MasterForm









    ''' <summary>
    ''' Rows from the latest file import or clipboard paste; pfunPasteData and psubF7 each replace
    ''' the whole list rather than adding to it.
    ''' </summary>
    Private alPastedArray As ArrayList










    ''' <summary>
    ''' Runs only while LabelF9 is visible. It saves the changed flag, the current and "what"
    ''' indexes and the graph list, opens SetupEditPMethods modally, then restores them, so the
    ''' dialog cannot leave this screen's state altered.
    ''' </summary>
    Private Sub psubF9LoadSetupEditPMethods()
        If LabelF9.Visible = False Then Exit Sub

        ' These shared fields may be changed while the dialog is open, so they are saved here and
        ' put back after the baddesign label.
        Dim bHold As Boolean = bmChanged
        Dim iHoldCurrent As Integer = imCurrent
        Dim iHoldWhat As Integer = imWhat

        Dim alGraphHold As New ArrayList
        ' The graph entries are copied aside and the shared list emptied, so the dialog sees an
        ' empty graph list; they are copied back after the dialog.
        If ModListView.alGraph.Count > 0 Then
            alGraphHold.AddRange(ModListView.alGraph)
            ModListView.alGraph = New ArrayList
        End If

        Cursor = Cursors.WaitCursor

        qsubLock("T")
        ' qsubLock reports failure through imError. The error is reset and the dialog is skipped,
        ' but the jump still lands on the restore code, so the saved state is put back on this
        ' path too.
        If imError <> 0 Then
            imError = 0
            GoTo baddesign
        End If

        Dim frmSetupEdit As System.Windows.Forms.Form
        frmSetupEdit = New SetupEditPMethods

        ' True only while the dialog runs; it is reset at baddesign on both the normal and the
        ' lock-failure paths.
        bmWasSetupEditCalledFromFieldsScreen = True
        Try
            frmSetupEdit.ShowDialog(Me)

        Catch exError As Exception
            Dim sHold As String
            ' Holds both the legacy Err description and the full exception text, so the internal
            ' error report carries the stack trace.
            sHold = Err.Description & smFeed & smFeed & exError.ToString & smFeed

            Dim sError As String
            sError = "An error occurred trying to open (or while operating within) module: " & frmSetupEdit.Name & smFeed

            qsubInternalError(sError, sHold)

        Finally
            ' The form is disposed first, then the unlock is wrapped in its own Try so that an
            ' unlock failure cannot throw out of the Finally block.
            frmSetupEdit.Dispose()
            Try
                qsubUnLock("T")
            Catch
            End Try

        End Try

baddesign:
        bmWasSetupEditCalledFromFieldsScreen = False

        Refresh()
        ' The cached method and cost-center lists are emptied once the dialog closes, so entries
        ' from before the dialog are not reused.
        almMethods = New ArrayList
        almCostCenters = New ArrayList

        ' Both branches leave a fresh list; only when entries were held are they copied back into
        ' it.
        If alGraphHold.Count > 0 Then
            ModListView.alGraph = New ArrayList
            ModListView.alGraph.AddRange(alGraphHold)
        Else
            ModListView.alGraph = New ArrayList
        End If

        'events have changed
        bmChanged = bHold
        imCurrent = iHoldCurrent
        imWhat = iHoldWhat

        ModListView.imRVWidthReportNumber = 1

        ' The font list holds only ListView1, so psubModColorSetFontSizes is given just that
        ' control.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        Cursor = Cursors.Default

        qsubMoveCursor(alMoveCursorArray)

    End Sub

    ''' <summary>
    ''' Runs only when LabelF7 is visible. If import is not allowed, the chosen file is launched
    ''' with qsubShell. Otherwise qfunOpenImport loads the rows, and psubF6 is called with
    ''' bTheFileWasImported set. Every path clears the flag and restores the cursor.
    ''' </summary>
    Private Sub psubF7()
        If LabelF7.Visible = True Then

            ' The new dialog is replaced at once by the form's own OpenFileDialog1, so its
            ' directory and file name carry over between calls.
            Dim dlg As OpenFileDialog = New OpenFileDialog()
            Dim sFilters As String = ""
            bTheFileWasImported = False

            Try
                dlg = OpenFileDialog1
                If qfunTrialDemo() Then
                    ' Defaults are set only before any file has been opened; choice "11" keeps the
                    ' current file name while other choices get the sample name.
                    If sExcelReportFileNameOpened = "" Then
                        dlg.InitialDirectory = Directory.GetCurrentDirectory
                        Select Case smUSCchoice
                            Case "11"
                            Case Else
                                dlg.FileName = "RetroRecords.xlsx"
                        End Select
                    End If

                    ' The note is built only in trial-demo mode. Otherwise sFilters stays empty,
                    ' so the message at the qsubOK call is skipped, and qfunOpenImport receives an
                    ' empty string.
                    sFilters = cmBold & "Note:" & smFeed
                    sFilters = sFilters & "Multiple files might be listed." & smFeed
                    sFilters = sFilters & "For this program, individual records are in:" & smFeed
                    ' Shows whatever the dialog's FileName holds now: the sample name on the first
                    ' call, or the last file picked.
                    sFilters = sFilters & cmBold & dlg.FileName & smFeed

                    sFilters = sFilters & smFeed
                    sFilters = sFilters & "To view the contents of a file, select ""Open a file""" & smFeed
                    sFilters = sFilters & cmGreen & cmBold & "Tip!  " & cmSplit & "Row 1 column headers contain Excel comments describing column contents and values." & smFeed

                    If bShortFile = False Then
                        sFilters = sFilters & cmGreen & cmBold & "Tip!  " & cmSplit & "Do Not add and replace records in the sample file.  Instead, open and ""File, Save As"" using your file name.  This way, you can always reference the sample file at a later date." & smFeed
                    End If
                    sFilters = sFilters & smFeed
                End If

                If bmOkayToOpenAndImportAFile = False Then
                    If sFilters <> "" Then qsubOK(sFilters, "Select a file")

                    Dim oOpenAFile As ClassOpenAFile = New ClassOpenAFile
                    dlg.Filter = oOpenAFile.ClassOpenAFileBrowseFilters(2)
                    dlg.Title = "Open a file to launch Excel.exe"

                    If dlg.ShowDialog() = DialogResult.OK Then
                        ' Remembering the name keeps the directory and file-name defaults above
                        ' from being applied again on later calls.
                        sExcelReportFileNameOpened = dlg.FileName
                        Cursor = Cursors.AppStarting
                        Refresh()
                        qsubShell(dlg.FileName, "", False)
                        bTheFileWasImported = False
                    End If
                Else
                    Try
                        Dim bSearchForTradetypeToDefaultImportFileType As Boolean = True
                        Dim saSequence As String = ""
                        ' The dialog, the last opened name and iMaxImportColumns are passed in;
                        ' the returned list becomes alPastedArray.
                        alPastedArray = qfunOpenImport(Me, sFilters, dlg, sExcelReportFileNameOpened, bSearchForTradetypeToDefaultImportFileType, saSequence, iMaxImportColumns)
                        ' The name is recorded even when the import returned no rows.
                        sExcelReportFileNameOpened = dlg.FileName
                        If alPastedArray.Count > 0 Then
                            ' The flag is True only for the duration of psubF6, so pfunPasteData
                            ' returns True without touching the clipboard; it is cleared straight
                            ' after.
                            bTheFileWasImported = True 'ok to paste
                            psubF6()
                            bTheFileWasImported = False
                        End If
                    Catch
                        ' Any exception from the import or from psubF6 ends here; the message box
                        ' is itself guarded so a failure showing it is ignored.
                        bTheFileWasImported = False
                        Try
                            Refresh()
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
        ' Cleared again on every path, including when LabelF7 was hidden, so the flag never stays
        ' True after this method returns.
        bTheFileWasImported = False
        Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)

    End Sub
    ''' <summary>
    ''' Returns True without doing anything unless the user pasted and no import is in progress.
    ''' Otherwise it checks that the clipboard holds text and saves it to the paste file. Rows then
    ''' come from alPasteWeb in web mode or from reading the paste file back. It returns False when
    ''' the clipboard cannot be used.
    ''' </summary>
    Private Function pfunPasteData() As Boolean
        If bTheyPasted = False Then Return True
        If bTheFileWasImported = True Then Return True

        alExcelFileNamesAndSheets = New ArrayList
        bThisIsSecondPass = False

        alPastedArray = New ArrayList
        Dim bGoodClipboard As Boolean = True
        ' A single pass; the For loop exists only to bound the steps below.
        Const iLoopCount As Integer = 1

        For l = 1 To iLoopCount
            Dim sError As String = ""

            Try
                Dim didAllow As Boolean
                ' False for non-text clipboard content such as an image; an exception here, for
                ' example when the clipboard is busy, is turned into the error message instead.
                didAllow = System.Windows.Forms.Clipboard.GetDataObject.GetDataPresent(DataFormats.Text)
                If didAllow = False Then
                    sError = "Clipboard contains other than text data." & smFeed
                    sError = sError & "(one Clipboard serves ALL copy functions)" & smFeed
                    bGoodClipboard = False
                End If
            Catch ex As Exception
                sError = ex.Message & smFeed
                bGoodClipboard = False
            End Try

            If bGoodClipboard = True Then
                ' The result of saving the clipboard replaces the flag, so a failed save drops
                ' through to the error branch below with only the "copy and paste again" text.
                bGoodClipboard = modDatafunGetClipboardAndSaveToPasteFile(smUSCcopyfile)
                If bGoodClipboard = True Then
                    If bmWeb = True Then
                        ' In web mode the rows are moved out of alPasteWeb, which is then emptied
                        ' so the same rows are not pasted twice. An empty alPasteWeb still returns
                        ' True, with alPastedArray empty.
                        If alPasteWeb.Count > 0 Then
                            alPastedArray.AddRange(alPasteWeb)
                            alPasteWeb = New ArrayList
                        End If
                    Else
                        ' In desktop mode the rows are read back from the file just written.
                        alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Importing data")
                        If ModForm.qPanelDoing.Visible Then
                            qsubDoing(False, "")
                        End If
                    End If
                    Return bGoodClipboard
                End If

            End If
            If bGoodClipboard = True Then
                Dim dataObject As System.Windows.Forms.IDataObject
                dataObject = System.Windows.Forms.Clipboard.GetDataObject
                Try
                    Dim OutFile As StreamWriter
                    OutFile = File.CreateText(modDataFunGetUserFolder(smUSCcopyfile, False))
                    OutFile.Write(CStr(dataObject.GetData(System.Windows.Forms.DataFormats.StringFormat)))
                    OutFile.Flush()
                    OutFile.Close()
                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Pasted date")
                Catch ex As Exception
                    bGoodClipboard = False
                    Dim sError2 As String
                    sError2 = Err.Description & smFeed & ex.ToString & smFeed

                    Dim sError3 As String
                    sError3 = "Problem pasting clipboard data to disk." & smFeed & smFeed
                    sError3 = sError3 & "File: " & smUSCcopyfile & smFeed & smFeed & sError2 & smFeed

                    ModForm.qsubFileError(sError3)
                End Try
                qsubDoing(False, "")
            Else
                'how many records did you copy?
                'did you click the row header to copy the entire row or two?
                alPastedArray = New ArrayList
                ' sError may be empty here when only the save failed, leaving just the retry
                ' request appended to sRTB2.
                sError = sError & smFeed & "Please copy data and paste again." & smFeed

                sRTB2 += sError
                qsubDoing(False, "")
                Refresh()
            End If
        Next
        ' Hides the progress panel if any step above left it showing.
        If ModForm.qPanelDoing.Visible Then
            qsubDoing(False, "")
        End If
        Return bGoodClipboard

    End Function
    ''' <summary>
    ''' Slot 2 receives the copy-row text and slots 3 and 4 receive "T" or "F" for RB1 and the
    ''' expense-as-negative setting. The packed record is saved as the single "Input Data" entry of
    ''' the presets file.
    ''' </summary>
    Private Sub psubSaveInputData()

        samRecord(2) = TboxCopyRow.Text
        If RB1.Checked = True Then
            samRecord(3) = "T"
        Else
            samRecord(3) = "F"
        End If

        If bDisplayExpenseAsNegative = True Then
            samRecord(4) = "T"
        Else
            samRecord(4) = "F"
        End If

        Dim alInputData As New ArrayList
        alInputData.Add(modPack())
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alInputData, True)

    End Sub
    ''' <summary>
    ''' The help text is built by appending to the function's own return variable, with the
    ''' cm-prefixed markers placed ahead of segments. Button captions are read from the live LabelF
    ''' controls so headings match the screen, and each section depends on the flags tested at the
    ''' moment the text is built.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        pfunRTB1Text = ""
        pfunRTB1Text = cmBold & cmGreen & "File import screen for " & modfunUSCname("501") & smFeed

        If ModFASB.bmFASBLoanFeesAreInsteadPrincipal Then
            pfunRTB1Text = pfunRTB1Text & cmBold & cmGreen & "(as a modificaion of our effective interest method deferred loan fees software)" & smFeed
        End If

        pfunRTB1Text = pfunRTB1Text & cmItalic & cmFont08 & "(click F1 to enlarge this area)" & smFeed
        pfunRTB1Text = pfunRTB1Text & smFeed

        ' The demo steps appear only for the short file; the web version gets a two-line
        ' copy-and-paste instruction instead.
        If bShortFile = True Then
            If bmWeb = False Then
                pfunRTB1Text = pfunRTB1Text & cmBold & cmGreen & "Running the demo ...." & smFeed
                pfunRTB1Text = pfunRTB1Text & "     1) Press ""F7"" or click ""Open a file F7"" in the top row." & smFeed
                ' When import is allowed only step 1 is listed, followed by the import/open lines;
                ' otherwise steps 2 to 4 describe the copy-and-paste route.
                If bmOkayToOpenAndImportAFile = True Then
                    pfunRTB1Text = pfunRTB1Text & "      You can Import a file or Open a file." & smFeed
                    pfunRTB1Text = pfunRTB1Text & "           Open:  If you Open the file, you can view the worksheet, highlight all records, copy records and paste to this software screen." & smFeed
                Else
                    pfunRTB1Text = pfunRTB1Text & "     2) Open worksheet file." & smFeed
                    pfunRTB1Text = pfunRTB1Text & "     3) Copy the entire worksheet." & smFeed
                    pfunRTB1Text = pfunRTB1Text & "     4) On this screen, press ""F6"" or click the ""Paste F6"" icon." & smFeed
                End If
            Else
                pfunRTB1Text = pfunRTB1Text & "Please copy worksheet loans." & smFeed
                pfunRTB1Text = pfunRTB1Text & "Then, on this screen, press ""F6"" or click the ""Paste F6"" icon." & smFeed
            End If

            ' Choice "11" omits the demo-limit line; other choices show ibShortCount as the record
            ' limit.
            Select Case smUSCchoice
                Case "11"
                Case Else
                    pfunRTB1Text = pfunRTB1Text & "     The demo is a live version of the software restricted to an import maximum of " & ibShortCount & " records with Par ranging from $2,000,000 through $4,000,000." & smFeed
            End Select
            If bmAllocate = True Then
                pfunRTB1Text = pfunRTB1Text & "     To Allocate, place an Allocation Method anywhere in a general ledger account number Column." & smFeed
            End If
            pfunRTB1Text = pfunRTB1Text & smFeed

        End If

        pfunRTB1Text = pfunRTB1Text & cmBold & "Calendar Date" & smFeed
        pfunRTB1Text = pfunRTB1Text & "Set to the month for which deferral recognition, accumulated and balances should be calculated." & smFeed
        pfunRTB1Text = pfunRTB1Text & "     The dd portion of the selected month is ignored." & smFeed
        pfunRTB1Text = pfunRTB1Text & "     After importing, the date can be changed and records will be recalculated for the newly selected month." & smFeed
        pfunRTB1Text = pfunRTB1Text & smFeed

        ' The F7 open and import section is left out in web mode.
        If bmWeb = False Then
            pfunRTB1Text = pfunRTB1Text & cmBold & Trim(LabelF7.Text) & smFeed
            pfunRTB1Text = pfunRTB1Text & "Click to browse for a file and open Excel or other file types." & smFeed
            If bmOkayToOpenAndImportAFile = True Then
                pfunRTB1Text = pfunRTB1Text & "     Once opened, highlight and copy data, then paste to this screen." & smFeed
                pfunRTB1Text = pfunRTB1Text & "Import:" & smFeed
                pfunRTB1Text = pfunRTB1Text & "     You can also Import a file directly without using copy/paste." & smFeed
                pfunRTB1Text = pfunRTB1Text & "     If an Excel file contains multiple worksheets, you will be asked which worksheet to import." & smFeed
                pfunRTB1Text = pfunRTB1Text & "     Non Excel files (tab delimited), can also be imported.  Select a file name with an extension that doesn't begin with ""xl"", such as "".txt"" indicating a text file." & smFeed


            End If
            pfunRTB1Text = pfunRTB1Text & smFeed
        End If

        pfunRTB1Text = pfunRTB1Text & cmBold & Trim(LabelF6.Text) & smFeed
        pfunRTB1Text = pfunRTB1Text & "Importing records using copy/paste." & smFeed
        pfunRTB1Text = pfunRTB1Text & "     If you have highlighted and copied worksheet records, press ""F6"" or click """ & Trim(LabelF6.Text) & """ to paste them to the software import screen and populate the listing." & smFeed
        pfunRTB1Text = pfunRTB1Text & smFeed

        pfunRTB1Text = pfunRTB1Text & cmBold & "About worksheet records ...." & smFeed
        pfunRTB1Text = pfunRTB1Text & "     Dollar amount and date value cell formats need to match Regional Settings for Number and Short Date, respectively." & smFeed
        pfunRTB1Text = pfunRTB1Text & "     The system will provide a data row number for any cell value errors.  A blank row or one with insufficient column data will be excluded." & smFeed
        pfunRTB1Text = pfunRTB1Text & "     Totals for successfully pasted count and par will be provided." & smFeed
        pfunRTB1Text = pfunRTB1Text & smFeed


        pfunRTB1Text = pfunRTB1Text & cmBold & "After importing records, results can be:" & smFeed
        pfunRTB1Text = pfunRTB1Text & "     Viewed" & smFeed
        pfunRTB1Text = pfunRTB1Text & "     Sent to a printer" & smFeed
        pfunRTB1Text = pfunRTB1Text & "     Sent to Excel" & smFeed
        pfunRTB1Text = pfunRTB1Text & "     Recalculated by changing the date" & smFeed
        pfunRTB1Text = pfunRTB1Text & "     Viewed for all months for a record by" & smFeed
        pfunRTB1Text = pfunRTB1Text & "         double clicking its row" & smFeed
        ' The trial balance line, and later the F8, F9, graph, EIR and discount sections, are all
        ' left out while bmVALREREL53IsActive is True.
        If bmVALREREL53IsActive = False Then
            pfunRTB1Text = pfunRTB1Text & "     Reported on Trial Balance and Journal Voucher." & smFeed
        End If

        pfunRTB1Text = pfunRTB1Text & smFeed
        ' Reflects the setting at the time the text is built, so the help must be rebuilt after
        ' the setting changes.
        If bAlwaysDoTotalsOnly = True Then
            pfunRTB1Text = pfunRTB1Text & cmBold & "SubTotals Only = Yes  " & cmSplit & "(Do not display records)." & smFeed
        Else
            pfunRTB1Text = pfunRTB1Text & cmBold & "SubTotals Only = No  " & cmSplit & "(Display all records)." & smFeed
        End If
        pfunRTB1Text = pfunRTB1Text & cmItalic & cmFont08 & "   Change setting or find out more about ""SubTotals Only"" on the File menu dropdown" & smFeed

        pfunRTB1Text = pfunRTB1Text & smFeed

        pfunRTB1Text = pfunRTB1Text & cmBold & "Column EI" & smFeed
        pfunRTB1Text = pfunRTB1Text & "     E=Expense, I=Income,  N=Neither/No fees or Netted to zero" & smFeed

        pfunRTB1Text = pfunRTB1Text & smFeed

        pfunRTB1Text = pfunRTB1Text & cmBold & "Column File Row" & smFeed
        pfunRTB1Text = pfunRTB1Text & "The row number from the import file to help trace back the record to the source file." & smFeed
        pfunRTB1Text = pfunRTB1Text & smFeed

        pfunRTB1Text = pfunRTB1Text & cmBold & Trim(LabelF3.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        pfunRTB1Text = pfunRTB1Text & "After importing, records will be calculated and the schedule, which will be displayed below, can be copied and pasted elsewhere." & smFeed

        pfunRTB1Text = pfunRTB1Text & smFeed

        If bmVALREREL53IsActive = False Then
            ' F8 help covers the trial balance, the journal voucher and the allocation report.
            pfunRTB1Text = pfunRTB1Text & cmBold & Trim(LabelF8.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
            pfunRTB1Text = pfunRTB1Text & "Click to view Trial Balance, Journal Voucher and create a general ledger upload posting file." & smFeed
            pfunRTB1Text = pfunRTB1Text & "     If you have the Allocation option, this will also produce a report showing how Amounts for general ledger numbers containing an Allocation Method will be distributed to cost and revenue centers (see next item for how to allocate)." & smFeed

            pfunRTB1Text = pfunRTB1Text & smFeed

            ' The Graph and EIR sections are shown only for choice "13", and only when
            ' bmVALREREL53IsActive is False.
            Select Case smUSCchoice
                Case "13"
                    pfunRTB1Text = pfunRTB1Text & cmBold & Trim(LabelF11.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
                    pfunRTB1Text = pfunRTB1Text & "Click to view data in various Graph formats." & smFeed
                    pfunRTB1Text = pfunRTB1Text & smFeed

                    pfunRTB1Text = pfunRTB1Text & cmBold & "EIR Effective Interest Rate" & smFeed
                    pfunRTB1Text = pfunRTB1Text & PfunModVALRERELDocF("F02")
            End Select
        End If

        pfunRTB1Text = pfunRTB1Text & smFeed

        ' The number-of-months section is shown only when loan fees are not treated as principal.
        If ModFASB.bmFASBLoanFeesAreInsteadPrincipal = False Then
            pfunRTB1Text = pfunRTB1Text & cmBold & "Number of months to calculate " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
            pfunRTB1Text = pfunRTB1Text & "Normally a value of ""1""." & smFeed
            pfunRTB1Text = pfunRTB1Text & "Change value to view recognition for multiple months, as well as Accumulated and Balances as of the end of the period." & smFeed
            pfunRTB1Text = pfunRTB1Text & "     Number of months will include the calendar date month." & smFeed
            pfunRTB1Text = pfunRTB1Text & "     Combine any calendar date and up to 12 months.  Examples:" & smFeed
            pfunRTB1Text = pfunRTB1Text & "         Entire year:  Set the calendar date to January and number of months to 12." & smFeed
            pfunRTB1Text = pfunRTB1Text & "         Third quarter:  Set the calendar date to July and number of months to 3." & smFeed
            pfunRTB1Text = pfunRTB1Text & smFeed

        End If

        ' The discount text needs both choice "13" and bmVALREREL53IsActive False.
        Select Case smUSCchoice
            Case "13"
                If bmVALREREL53IsActive = False Then
                    pfunRTB1Text = pfunRTB1Text & cmBold & Trim(GroupBox2.Text) & " - Income, Expense buttons" & smFeed
                    pfunRTB1Text = pfunRTB1Text & pfunModDocFASBDiscount()
                End If
        End Select

        If bmVALREREL53IsActive = False Then
            pfunRTB1Text = pfunRTB1Text & cmBold & Trim(LabelF9.Text) & smFeed
            pfunRTB1Text = pfunRTB1Text & "Visible only if you have the Allocation option." & smFeed
            pfunRTB1Text = pfunRTB1Text & "     Click to add, edit and delete Allocation Methods." & smFeed
            pfunRTB1Text = pfunRTB1Text & "To allocate:" & smFeed
            pfunRTB1Text = pfunRTB1Text & "     Replace the cost or revenue center portion of the general ledger account number in either Excel column with an Allocation Method for each row/record." & smFeed
            pfunRTB1Text = pfunRTB1Text & "     Example:" & smFeed
            pfunRTB1Text = pfunRTB1Text & "     Income account = 3000-100" & smFeed
            pfunRTB1Text = pfunRTB1Text & "          Revenue center = ""100""" & smFeed
            pfunRTB1Text = pfunRTB1Text & "     To allocate using Method ""SQ""," & smFeed
            pfunRTB1Text = pfunRTB1Text & "        Income account = 3000-SQ" & smFeed

            pfunRTB1Text = pfunRTB1Text & smFeed
        End If
        pfunRTB1Text = pfunRTB1Text & smFeed

        If ModFASBClients.smDisclaimerMessage = True Then
            Dim sDisclaimer As String
            sDisclaimer = modfunFASBDisclaimer(ModFASBClients.sFASBClientCode)
            ' A disclaimer that is blank after trimming adds no heading at all.
            If Trim(sDisclaimer) <> "" Then
                pfunRTB1Text = pfunRTB1Text & cmBold & "DISCLAIMER:" & smFeed
                pfunRTB1Text = pfunRTB1Text & sDisclaimer
                pfunRTB1Text = pfunRTB1Text & smFeed
            End If
        End If


    End Function
    ''' <summary>
    ''' Clears RTB2 as a side effect, then returns only the header line, so callers start from an
    ''' empty results box.
    ''' </summary>
    Private Function pfunRTB2Text() As String

        RTB2.Clear()

        Return "Import results:" & smFeed

    End Function
    ''' <summary>
    ''' The later steps replace rather than append in two places. A visible copy-row box discards
    ''' the default lines, and web mode in the trial demo discards everything built before it. The
    ''' loan-fees note is appended at the end in every case.
    ''' </summary>
    Private Function pfunRTB2TextOnOpening() As String
        pfunRTB2TextOnOpening = "Import results will be displayed here." & smFeed
        pfunRTB2TextOnOpening = pfunRTB2TextOnOpening & qfunUSCRTB2StartUpText()
        If TboxCopyRow.Visible = True Then
            ' Replaces, not appends: the two default lines above are dropped.
            pfunRTB2TextOnOpening = modfunVALRERELCopyFromRowText()
        End If

        If qfunTrialDemo() Then
            If bmWeb = True Then

                pfunRTB2TextOnOpening = "Paste results will be displayed here."
                pfunRTB2TextOnOpening = pfunRTB2TextOnOpening & smFeed
            Else
                pfunRTB2TextOnOpening = pfunRTB2TextOnOpening & smFeed
                pfunRTB2TextOnOpening = pfunRTB2TextOnOpening & "Please click the ""Open Excel"" icon, above, to get started" & smFeed

            End If
        End If

        If bmFASBLoanFeesAreInsteadPrincipal = True Then
            pfunRTB2TextOnOpening = pfunRTB2TextOnOpening & smFeed
            pfunRTB2TextOnOpening = pfunRTB2TextOnOpening & "Note:" & smFeed
            pfunRTB2TextOnOpening = pfunRTB2TextOnOpening & "If a loan has not begun amortization or a loan has finished amortizing, the Payment column for that loan will be 0.00 so that the sum of Principal Amortization + Interest will equal Total Payments." & smFeed
        End If

    End Function
    ''' <summary>
    ''' Returns the validation message from pfuntesttextboxes. Only when that message is empty are
    ''' the EIR, payment frequency, override rate and date pickers loaded, so a non-empty result
    ''' means no value was moved.
    ''' </summary>
    Private Function pfunMoveTextToVariables() As String
        pfunMoveTextToVariables = ""

        pfunMoveTextToVariables = pfuntesttextboxes()

        If pfunMoveTextToVariables = "" Then
            'ok
            ModFASB.bFASBZERORATEOKAY = False

            Try
                ' The text is converted implicitly; a blank or non-numeric entry throws, and the
                ' note rate is used instead.
                dEIR = TboxEIRC.Text
            Catch
                dEIR = dnoterate
            End Try

            ' Days in year are stored as text with the "##0" format, for example 365 becomes "365"
            ' and 360 becomes "360".
            samRecord(21) = Format(ddaysinyear, "##0")

            ' Defaults to 2. RB3 gives 4, RB4 gives 2 and RB5 gives 1, and the later tests win, so
            ' with RB3 checked, slot 20 receives 4.
            dpaymentsperyear = 2

            If RB3.Checked = True Then
                dpaymentsperyear = 4
            End If

            If RB4.Checked = True Then
                dpaymentsperyear = 2
            End If
            If RB5.Checked = True Then
                dpaymentsperyear = 1
            End If

            samRecord(20) = dpaymentsperyear

            ' A blank box means no override (0). Non-numeric text also gives 0. A negative value
            ' is made positive and written back, so "-5.25" becomes 5.25 and the box shows
            ' "5.25000".
            If Trim(TBoxOverride.Text) <> "" Then
                'ok
                Try
                    dEIRoverride = TBoxOverride.Text
                Catch
                    dEIRoverride = 0
                End Try
                If dEIRoverride < 0 Then
                    dEIRoverride *= -1
                    TBoxOverride.Text = Format(dEIRoverride, "#0.00000")
                End If
            Else
                dEIRoverride = 0 'for reference as the overridden interest rate, if any
            End If

            Try
                ' A date text that will not convert is ignored, leaving the picker's current value
                ' unchanged; the same holds for DP2.
                DP1.Value = TboxTerm.Text
            Catch
            End Try
            Try
                DP2.Value = TboxIncome.Text
            Catch
            End Try

        End If

    End Function

End Class
