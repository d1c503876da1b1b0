' Runs the form's function-key actions: copying the list to a tab-delimited file and the
' clipboard, importing records and filling the list on a progress-bar thread, building a journal
' voucher and its upload file, and opening the graph and setup dialogs. Import flows from psubF7,
' where qfunOpenImport fills alPastedArray, into psubF6, which resets per-import state, may ask
' about the subtotals-only option, and starts the thread that calls psubFillListViewForPPQ. After
' the fill, whether mMenuF2 was enabled decides which key labels appear. The dialog handlers save
' alGraph and other shared module state before ShowDialog and put it back afterwards.
Imports System.IO
Partial Public Class FormVALREREL17
    Inherits MasterForm

#Region "Variables"

#Region "discrete"
    ''' <summary>
    ''' When not empty, psubF7 imports this cancellations file through psubGetCancellations before
    ''' any record import, and stops if that read fails.
    ''' </summary>
    Private sCancellationsFile As String

    ''' <summary>
    ''' Set True by psubF7 just before it runs psubF6 for a successful import.
    ''' </summary>
    Private bDoTheCancellationsLookup As Boolean
    ''' <summary>
    ''' After an import, the F11 label is shown only when this is True and alGraph holds more than
    ''' three rows.
    ''' </summary>
    Private bDoGraphs As Boolean
    ''' <summary>
    ''' psubF6 compares the imported row count with this. With bAlwaysDoTotalsOnly off, the
    ''' subtotals-only question is asked above it; with it on, at or below it. Example: threshold
    ''' 500 and 800 pasted rows with the option off asks the question.
    ''' </summary>
    Private dSubtotalsOnlyThresholdCount As Integer

    ''' <summary>
    ''' Keeps the demo note after import to one showing per form instance.
    ''' </summary>
    Private bIShowedDemoMessage As Boolean

    ''' <summary>
    ''' Worksheet name shown in psubF7's start text beside sPercentFile.
    ''' </summary>
    Private sPercentSheetName As String
    ''' <summary>
    ''' Passed to qfunOpenImport as the column limit for the import.
    ''' </summary>
    Private iMaxImportColumns As Integer  ' for importing a percentage file

    'record import/pasting
    Private bTheFileWasImported As Boolean
#End Region
#Region "arrays"
    ''' <summary>
    ''' Cleared by psubF6 only when bTheyPasted is True.
    ''' </summary>
    Private alPass1Interest As ArrayList
    ''' <summary>
    ''' Cleared at the start of psubF6; if the import sets it, psubF6 afterwards shows the first-row
    ''' message.
    ''' </summary>
    Private bFirstRowPastedOkay As Boolean

    ''' <summary>
    ''' alKeepJV1 and alkeepJV2 are copied into almJVLineAmounts and almJVArray at the start of the
    ''' journal-voucher thread; a non-empty alKeepJV1 also shows the F8 label after an import in
    ''' upload mode.
    ''' </summary>
    Private alKeepJV1 As ArrayList
    Private alkeepJV2 As ArrayList
    ''' <summary>
    ''' Imported rows: psubF7 fills it, psubF6 reads its count and empties it when done.
    ''' </summary>
    Private alPastedArray As ArrayList
    Private alReDoArray As ArrayList
    Private alSTarray As ArrayList
#End Region
#Region "booleans"

    ''' <summary>
    ''' Starts True, so each psubF6 run resets alReDoArray, the font size, iSecondPeriodMonths and
    ''' alPass1Interest unless it is turned off.
    ''' </summary>
    Private bTheyPasted As Boolean = True
    ''' <summary>
    ''' Set after a copy: True when the list held more than 30 items.
    ''' </summary>
    Private bLVwasCopied As Boolean

#End Region
#Region "menus and controls"
    ''' <summary>
    ''' psubF6 disables mMenuF2 before importing; if the import enables it again, psubF6 takes that
    ''' as the sign that results exist and shows the F2 and F3 labels.
    ''' </summary>
    Private mMenuF2 As System.Windows.Forms.MenuItem
    Private mMenuF3 As System.Windows.Forms.MenuItem

    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
#End Region


#End Region
#Region "Sub"

    'copy and alcopy Don't update the listview
    Private Sub psubCopyListView()
        ' Builds salPage as one header line of column titles followed by one cmChar-joined line
        ' per row, saves it to smUSCcopyfile and loads the clipboard from that file. The
        ' all-or-selected question appears only when the list has more than one item and some
        ' selection; otherwise every row is copied.
        Me.Cursor = Cursors.WaitCursor
        Dim sDoCopy As String = ""
        Dim bDoAllCopying As Boolean = True
        Dim sDoAllText As String = "Y"
        If ListView1.Items.Count > 1 AndAlso ListView1.SelectedItems.Count > 0 Then
            Dim alCopyMe As New ListView.SelectedIndexCollection(ListView1)
            Dim i As Integer = alCopyMe.Count
            ' Example: 2 of 50 rows highlighted gives "2 rows are selected (highlighted).".
            sDoCopy = i & modfunPlural(i, " row is ", " rows are ") & "selected (highlighted)." & smFeed
            sDoCopy = sDoCopy & smFeed
            sDoCopy = sDoCopy & "Do you want to copy all rows?" & smFeed
            sDoCopy = sDoCopy & "Y = all rows" & smFeed
            sDoCopy = sDoCopy & "N = no, selected row(s) only" & smFeed
            sDoCopy = sDoCopy & smFeed

            ' The answer is "Y", "N" or "C", with "Y" as the default.
            sDoAllText = qfunMsgBox(sDoCopy, "Copy all rows?", "YNC", "Y", "")
            Me.Refresh()

            ' Cancel leaves salPage, the copy file and the clipboard untouched; the list takes the keyboard back.
            If sDoAllText = "C" Then
                Me.Cursor = Cursors.Default
                ListView1.Focus()
                Exit Sub
            ElseIf sDoAllText = "N" Then
                bDoAllCopying = False
            End If
        End If
        Try
            If sDoAllText <> "C" Then
                qsubDoing(True, "Copying schedule")
                Me.Cursor = Cursors.WaitCursor
                salPage = New ArrayList
                Dim icElvisWasHere As Integer = 0
                Dim sElvisWasHere As String = ListView1.Columns.Item(0).Text
                ' Column 0 starts the header; each further column title is appended after cmChar.
                For icElvisWasHere = 1 To ListView1.Columns.Count - 1
                    sElvisWasHere = sElvisWasHere & cmChar & ListView1.Columns.Item(icElvisWasHere).Text
                Next
                salPage.Add(sElvisWasHere)
                Dim alCopyMe As New ListView.SelectedIndexCollection(ListView1)
                ' Selecting every item counts as copying all rows even when the answer was N.
                If alCopyMe.Count = ListView1.Items.Count Then
                    bDoAllCopying = True
                End If
                If bDoAllCopying Then
                    For icElvisWasHere = 0 To ListView1.Items.Count - 1
                        ' Progress text updates at rows 0, 100, 200 and so on, not on every row.
                        If icElvisWasHere Mod 100 = 0 Then
                            qsubDoing(True, icElvisWasHere & " of " & ListView1.Items.Count)
                        End If
                        ' A row that throws is left out of salPage; a subitem that throws is
                        ' skipped inside its row, so that line ends up shorter.
                        Try
                            sElvisWasHere = ListView1.Items(icElvisWasHere).SubItems(0).Text
                            For xxa As Integer = 1 To ListView1.Items(icElvisWasHere).SubItems.Count - 1
                                Try
                                    sElvisWasHere = sElvisWasHere & cmChar & ListView1.Items(icElvisWasHere).SubItems.Item(xxa).Text
                                Catch
                                End Try
                            Next
                            salPage.Add(sElvisWasHere)
                        Catch
                        End Try
                    Next
                    qsubDoing(False, "")
                Else
                    With alCopyMe
                        For icElvisWasHere = 0 To .Count - 1
                            If icElvisWasHere Mod 100 = 0 Then
                                qsubDoing(True, icElvisWasHere & " of " & alCopyMe.Count)
                            End If
                            ' Converts the position in the selection into the item index in the
                            ' list.
                            Dim ix As Integer = alCopyMe.Item(icElvisWasHere)
                            Try
                                sElvisWasHere = ListView1.Items(ix).SubItems(0).Text
                                For xxa As Integer = 1 To ListView1.Items(ix).SubItems.Count - 1
                                    Try
                                        sElvisWasHere = sElvisWasHere & cmChar & ListView1.Items(ix).SubItems.Item(xxa).Text
                                    Catch
                                    End Try
                                Next
                                salPage.Add(sElvisWasHere)
                            Catch
                            End Try
                        Next
                    End With
                    qsubDoing(False, "")
                End If
            End If
        Catch
        End Try
        If ListView1.Items.Count > 30 Then
            bLVwasCopied = True
        Else
            bLVwasCopied = False
        End If
        Try
            ' Runs even when building salPage failed, so the file and the clipboard receive
            ' whatever lines were gathered.
            modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
            qsubSetDataObjectFromAFile(smUSCcopyfile)
            ' The header line is not counted, so copying 10 rows reports "10 rows were
            ' copied".
            Dim i As Integer = salPage.Count - 1
            sDoCopy = i & modfunPlural(i, " row was ", " rows were ") _
            & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
            sDoCopy = sDoCopy & smFeed
            sDoCopy = sDoCopy & cmBold & cmGreen & "Tip!" & smFeed
            sDoCopy = sDoCopy & "     When ready to delete fully amortized records in your spreadsheet, use this routine and copy all rows.  Paste them to Row 1 in the first unused column.  Delete applicable rows.  When done, delete the pasted columns." & smFeed
            sDoCopy = sDoCopy & smFeed
            sDoCopy = sDoCopy & "The copied data was also saved in this tab delimited file:" & smFeed
            sDoCopy = sDoCopy & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
            sDoCopy = sDoCopy & smFeed
            sDoCopy = sDoCopy & smFeed
            qsubOK(sDoCopy & qfunPadForBiggerMsgBox(300), "Copy complete")
        Catch ex As Exception
            Dim sMsg As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try
        qsubDoing(False, "")
        ' Empties the shared page buffer so the copied lines do not carry into a later report.
        salPage = New ArrayList
        ' The list takes the keyboard back from the copy's question and note, so F2 and F3 are heard again.
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubF6() ' View
        ' Resets per-import state, runs the list fill on a progress-bar thread through
        ' psubF6ThreadForPPQ, then shows labels and messages according to what the fill produced.
        bFirstRowPastedOkay = False
        almRecords = New ArrayList
        alSTarray = New ArrayList
        If bTheyPasted Then
            alReDoArray = New ArrayList
            ' bIAmLoaded is False only while CBFontSize.Text is reset to 1.
            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
            bIAmLoaded = True
        End If

        Label1.Visible = False

        Me.Cursor = Cursors.WaitCursor
        ' Every key label and the F2 and F3 menus are switched off first; only results of the
        ' import bring them back below.
        LabelF2.Visible = False
        LabelF3.Visible = False
        LabelF8.Visible = False
        LabelF11.Visible = False
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        CBFontSize.Visible = False
        RTB2.Text = pfunRTB2Text()
        psubSetLV1ColumnNames()

        ' Nothing is filled when pfunPasteData returns False; the label and message steps below
        ' still run.
        If pfunPasteData() Then
            If Not bAlwaysDoTotalsOnly Then
                ' Example with threshold 500: option off and 800 rows asks; option on and 300 rows
                ' asks; option on and 800 rows does not.
                If bTheyPasted AndAlso alPastedArray.Count > dSubtotalsOnlyThresholdCount Then
                    psubAskTotalsOnlyOption(alPastedArray.Count)
                End If
            ElseIf alPastedArray.Count <= dSubtotalsOnlyThresholdCount Then
                psubAskTotalsOnlyOption(alPastedArray.Count)
            End If

            oThread = New System.Threading.Thread(AddressOf psubF6ThreadForPPQ)
            qsubPBarStartoThread(Me, "Importing a file")
        End If
        ListView1.Refresh()
        Me.Refresh()

        If mMenuF2.Enabled Then
            LabelF2.Visible = True
            LabelF3.Visible = True
            If Not bCancellationsFileShouldExist Then
                CBFontSize.Visible = True
            End If
            ' Fewer than four graph rows hides F11 and empties alGraph, so psubF11 later works
            ' from an empty list.
            If alGraph.Count > 3 Then
                If bDoGraphs Then
                    LabelF11.Visible = True
                    LabelF11.BringToFront()
                End If
            Else
                LabelF11.Visible = False
                alGraph = New ArrayList
            End If
            If bmUpload AndAlso alKeepJV1.Count > 0 Then
                LabelF8.Visible = True
            End If
        End If
        alPastedArray = New ArrayList

        Try
            ' Scrolls RTB2 to its last character and clears the selection; any error here is
            ' ignored and Finally always returns focus to the list.
            RTB2.SelectionStart = RTB2.TextLength - 1
            RTB2.SelectionLength = 1
            RTB2.ScrollToCaret()
            RTB2.Focus()
            RTB2.SelectionLength = 0
        Catch
        Finally
            ListView1.Focus()
        End Try

        ' The cancel flag is cleared here so the next operation does not start canceled.
        If bmCancelPBar Then
            bmCancelPBar = False
            qsubOK("All records may not be accounted for.", "Operation canceled")
        Else
            If bFirstRowPastedOkay Then
                qsubOK(modfunVALRERELFirstPastedRow(), "First row appears to be a record")
            End If
            ' Label1 is hidden at the start, so the demo note appears only when the import made it
            ' visible again.
            If Label1.Visible AndAlso qfunTrialDemo() AndAlso Not bIShowedDemoMessage Then
                'done importing
                Dim S As String = ""
                S = cmBold & "Demo note" & smFeed
                S = S & "The system has:" & smFeed
                S = S & "     Imported deferred income records" & smFeed
                S = S & "          LD = Long term Deferred liability account number and description" & smFeed
                S = S & "          SC = Subtotal Credit income account number and description" & smFeed
                S = S & "          SD = Short term Deferred liability account number and description" & smFeed
                S = S & "          Supports any chart of accounts" & smFeed
                S = S & "     Calculated deferral recognition as of the selected calendar month" & smFeed
                S = S & "     Calculated deferral balances for the selected calendar month" & smFeed
                S = S & "     Calculated applicable transfers from and to Short Term and Long Term accounts" & smFeed
                S = S & "     Generated general ledger recap totals for all of the above" & smFeed
                S = S & smFeed
                S = S & "You can now" & smFeed
                If Not bAlwaysDoTotalsOnly Then ' not custom's option
                    S = S & "     Double click a row and view lifetime amortization for a record." & smFeed
                Else
                    S = S & "     Double click the first row and view lifetime amortization for the first record in the file." & smFeed
                End If
                S = S & "     Change the calendar date and calculate ""as of"" a different month." & smFeed
                S = S & "     Click """ & Trim(LabelF2.Text) & """ and generate reports." & smFeed
                S = S & "     Click """ & Trim(LabelF3.Text) & """ and paste to Excel." & smFeed
                If bTheyHaveTheTaxOption Then
                    S = S & "     Click to check the white box alongside ""BOOK"" to calculate TAX recognition" & smFeed
                End If
                If qfunTrialDemo() Then
                    S = S & "     Open (not Import) the Excel file and add records and change account numbers to your general ledger accounts." & smFeed
                End If
                S = S & smFeed
                If Not qfunTrialDemo() Then
                    If bAlwaysDoTotalsOnly Then
                        S = S & "SubTotals Only display option = Yes" & smFeed
                    Else
                        S = S & "SubTotals Only display option = No" & smFeed
                    End If
                    S = S & "     Click the File menu dropdown to learn more about this setting." & smFeed

                End If
                qsubOK(S & qfunPadForBiggerMsgBox(500), "Done with import")
                bIShowedDemoMessage = True
            End If
        End If
        imRVWidthReportNumber = 1

        ' Font sizes are reapplied to the list alone after the import.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ' The list takes the keyboard back from the import's notes, so F2 and F3 are heard.
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub



    ''' <summary>
    ''' Thread body for the import: resets imError and the cancel flag, fills the list and ends the
    ''' progress bar; an exception goes to qsubThreadExError, and imError is zeroed in either case.
    ''' </summary>
    Private Sub psubF6ThreadForPPQ()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False

            psubFillListViewForPPQ()

            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        imError = 0
    End Sub

    Private Sub psubF8ThreadForJV()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubF8ThreadSub()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            ' An exception also leaves bmCancelPBar True, so later checks of that flag read the
            ' job as canceled.
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0
    End Sub
    ''' <summary>
    ''' Runs in order: copy the kept voucher lines, optionally allocate them, build and show the
    ''' voucher, then create the upload file, save it and put it on the clipboard.
    ''' </summary>
    Private Sub psubF8ThreadSub() ' The JOURNAL VOUCHER Thread
        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        If alKeepJV1.Count > 0 Then
            Try
                almJVLineAmounts.AddRange(alKeepJV1)
                almJVArray.AddRange(alkeepJV2)
            Catch
            End Try
        End If


        ' Both lists are emptied just above, so the Count = 0 checks below are always true and an
        ' allocation run always reads methods and cost centers again.
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        imError = 0

        salPage = New ArrayList
        bmCancelPBar = False

        Me.Cursor = Cursors.WaitCursor


        If bmAllocate Then
            If almMethods.Count = 0 Then
                modAllocateReadMasterMethods()
            End If
            ' A nonzero imError from reading the methods skips the cost-center read and the
            ' allocation.
            If imError = 0 AndAlso almCostCenters.Count = 0 Then
                modAllocateReadCostCenters()
            End If
            If imError = 0 Then
                bmDidAnyAllocationsOccur = False
                smJVLineDebits = ""
                ' Three title lines (the company entry samCompanies(0, 4), the run time and a
                ' counter note), matching imTitleLines = 3.
                salPage.Add(samCompanies(0, 4))
                salPage.Add("As of: " & Date.Now)
                salPage.Add("In, Out = counters for system purposes only.")
                imTitleLines = 3

                ' The allocation result replaces almJVArray, so the voucher below is built from
                ' the allocated lines.
                almJVArray = modfunAllocateAllocate(almJVArray, False, True)


                If bmDidAnyAllocationsOccur Then
                    salPage.Add(" ")

                    bmReportPrinter = False

                    salPage.Add(" ")
                    ' The allocation report opens with width report number 9 only when MLVColumns
                    ' has columns; the number is set back to 1 afterwards.
                    If MLVColumns.Count > 0 Then
                        imRVWidthReportNumber = 9
                        qfunOpenAForm(FPBarForm, "REPORTVIEW")
                        imRVWidthReportNumber = 1
                    End If
                    salPage = New ArrayList
                End If
            End If
        End If

        imError = 0
        If Not bmCancelPBar Then
            modJVCreateALittleJournalVoucher("")

            ' Checked again because building the voucher can itself set the cancel flag.
            If Not bmCancelPBar Then
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                imRVWidthReportNumber = 1
            End If

        End If
        salPage = New ArrayList

        ' Clears the report-view buffers so the upload step starts from empty state.
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""

        If Not bmCancelPBar Then
            bmAllowPBarToCancel = True
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
            If Not bmCancelPBar AndAlso salPage.Count > 0 Then

                ' Saved to smUSCcopyfile, the same file psubCopyListView writes, so a posting run
                ' replaces the last copied schedule.
                modDatasubSaveAnyFile(smUSCcopyfile, "Posting file", salPage, False)

                ' no flipping header
                Dim ta As New ArrayList

                ' Strips smFeed from every line before the clipboard copy; a line "A" & smFeed
                ' becomes "A".
                For i As Integer = 0 To salPage.Count - 1
                    ta.Add(CStr(salPage(i)).Replace(smFeed, ""))
                Next
                qsubCopyToClipboard(ta, True, smUSCcopyfile)
                qsubViewClipboard()
                Me.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the graph input dialog with the FASB bonds-loans flag set, then puts the flags back
    ''' and rebuilds alGraph from a copy taken before the dialog.
    ''' </summary>
    Private Sub psubF11() ' Chart
        Me.Cursor = Cursors.WaitCursor
        psubInitializealProgressBar()

        imGraphInputLV2Highlight = 0
        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)

        ' open and close Graphing Screen
        Dim alGraphRows As New ArrayList
        ' The copy lets alGraph be restored after the dialog, whatever the dialog did to it.
        alGraphRows.AddRange(alGraph)

        Dim ic As Integer = alGraph.Count

        bmGraphIsTHRIFTYPstuff = False
        bmGraphisFASBBondsLoans = True
        bmGraphCountIsZero = False



        Dim FormGraph As Form = New FormGraphInput()
        Try
            FormGraph.ShowDialog(Me)
        Catch ex As Exception
            ic = alGraph.Count
            Dim sMsg As String = ex.ToString & smFeed
            qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "An error occurred")
        Finally
            FormGraph.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            ' The flags are set to fixed values after the dialog, not to what they held before it.
            bmGraphisFASBBondsLoans = False
            bmGraphIsTHRIFTYPstuff = True
            ' If rebuilding alGraph fails, the F6 label is hidden.
            Try
                alGraph = New ArrayList
                alGraph.AddRange(alGraphRows)
            Catch
                LabelF6.Visible = False
            End Try

            smHelpDescription = ""
            imError = 0
        End Try
        ' Errors in clearing the progress bar are ignored.
        Try
            psubmodLVUpdatePbar(3, "", 0, 0)
            alProgressBar = New ArrayList
        Catch
        End Try

        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs only when the F9 label is visible. Saves bmChanged, imCurrent, imWhat and alGraph,
    ''' locks "T", shows the setup dialog, unlocks, then restores them.
    ''' </summary>
    Private Sub psubF9LoadSetupEditPMethods()
        If LabelF9.Visible Then  ' set up
            Dim bWasChanged As Boolean = bmChanged
            Dim iSaveCurrent As Integer = imCurrent
            Dim iCurrentWhat As Integer = imWhat
            Dim albackup As New ArrayList
            If alGraph.Count > 0 Then
                albackup.AddRange(alGraph)
                alGraph = New ArrayList

            End If
            Me.Cursor = Cursors.WaitCursor
            qsubLock("T")
            ' imError is checked right after qsubLock; a nonzero value skips the dialog and is
            ' cleared.
            If imError = 0 Then
                Dim FormSetup As Form = New SetupEditPMethods()
                ' True only while the setup dialog is open.
                bmWasSetupEditCalledFromFieldsScreen = True
                Try
                    FormSetup.ShowDialog(Me)
                Catch ex As Exception
                    Dim sMsg As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                    Dim sAns As String = "An error occurred trying to open (or while operating within) module: " & FormSetup.Name & smFeed
                    qsubInternalError(sAns, sMsg)
                Finally
                    ' Dispose and unlock sit in Finally, so both run even when the dialog throws;
                    ' unlock errors are ignored.
                    FormSetup.Dispose()
                    Try
                        qsubUnLock("T")
                    Catch
                    End Try
                End Try
            Else
                imError = 0
            End If

            bmWasSetupEditCalledFromFieldsScreen = False
            Me.Refresh()

            ' Emptied after setup so the next journal-voucher allocation reads methods and cost
            ' centers again.
            almMethods = New ArrayList
            almCostCenters = New ArrayList
            ' An empty backup leaves alGraph as a new empty list.
            If albackup.Count > 0 Then
                alGraph = New ArrayList
                alGraph.AddRange(albackup)

            Else
                alGraph = New ArrayList
            End If
            bmChanged = bWasChanged
            imCurrent = iSaveCurrent
            imWhat = iCurrentWhat
            imRVWidthReportNumber = 1
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(ListView1)
            psubModColorSetFontSizes()
            Me.Cursor = Cursors.Default
            qsubMoveCursor(alMoveCursorArray)
        End If
    End Sub


    ''' <summary>
    ''' Runs only when the F7 label is visible. Reads the percentages file and then the
    ''' cancellations file when they are set, stopping if either fails. Then it either opens a
    ''' chosen file in its own application or imports records through qfunOpenImport and runs
    ''' psubF6.
    ''' </summary>
    Private Sub psubF7() ' Document
        If LabelF7.Visible Then  ' open a file
            Dim OpenFileDialog1 As New OpenFileDialog
            Dim sStartText As String = ""
            bTheFileWasImported = False

            If sPercentFile <> "" Then
                qsubDoing(True, "Reading Percentages file")
                Dim bOK As Boolean = psubGetPercentages()
                qsubDoing(False, "")
                If Not bOK Then
                    Me.Cursor = Cursors.Default
                    qsubMoveCursor(alMoveCursorArray)
                    Exit Sub
                End If
            End If
            If sCancellationsFile <> "" Then
                qsubDoing(True, "Import the Cancellations File")
                Dim bOK1 As Boolean = psubGetCancellations()
                qsubDoing(False, "")
                If Not bOK1 Then
                    Me.Cursor = Cursors.Default
                    qsubMoveCursor(alMoveCursorArray)
                    Exit Sub
                End If
            End If
            Try
                ' The form's own dialog replaces the local one, so its file name carries over
                ' between calls.
                OpenFileDialog1 = Me.OpenFileDialog1

                ' In demo mode with no file opened yet, the dialog starts in the current directory
                ' with a preset file name.
                If qfunTrialDemo() Then
                    If sExcelReportFileNameOpened = "" Then
                        OpenFileDialog1.InitialDirectory = Directory.GetCurrentDirectory
                        OpenFileDialog1.FileName = "BELTERA-LongTermIncome.xlsx"
                        sStartText = ""
                    End If
                    sStartText = sStartText & smFeed
                    sStartText = sStartText & "To view the contents of a file, select ""Open a file""" & smFeed
                End If
                ' In this branch the chosen file is only opened with qsubShell; it is marked not
                ' imported and alExcelFileNamesAndSheets is emptied.
                If Not bmOkayToOpenAndImportAFile Then
                    Dim fol As New ClassOpenAFile2012Dec
                    OpenFileDialog1.Filter = fol.ClassOpenAFileBrowseFilters(2)
                    OpenFileDialog1.Title = "Open a file to import records"

                    If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                        sExcelReportFileNameOpened = OpenFileDialog1.FileName
                        Me.Cursor = Cursors.AppStarting
                        Me.Refresh()
                        qsubShell(OpenFileDialog1.FileName, "", False)
                        bTheFileWasImported = False
                        alExcelFileNamesAndSheets = New ArrayList
                    End If

                Else
                    ' Reports the cancellation count, for example 1234 records shown as "1,234",
                    ' or a caution when none were imported.
                    If bCancellationsFileShouldExist Then
                        sStartText = sStartText & smFeed
                        If alCancellationRecords.Count = 0 Then
                            sStartText = sStartText & cmBold & cmRed & "Caution:  " & cmSplit & "Zero Cancellation records were imported." & smFeed
                        Else
                            sStartText = sStartText & "Cancellation records imported: " & Format(alCancellationRecords.Count, "#,##0") & smFeed
                        End If
                        sStartText = sStartText & smFeed
                    End If
                    If sPercentFile <> "" Then
                        sStartText = sStartText & cmBold & "To edit the Percentages file, select ""Open a file"" and open:" & smFeed
                        sStartText = sStartText & sPercentFile & smFeed
                        sStartText = sStartText & cmItalic & "(copy above, paste as file name to open when browsing for a file)" & smFeed
                        sStartText = sStartText & "Worksheet name: " & sPercentSheetName & smFeed & smFeed
                    End If

                    Try
                        ' Imports must keep the same column count; sMustHaveSameData becomes
                        ' "Records" when bShortFile is set or smExpirationDate differs from the
                        ' fixed value tested.
                        Dim bMustHaveSameColumnCount As Boolean = True
                        Dim sMustHaveSameData As String = ""
                        If bShortFile Or smExpirationDate <> "12/31/2199" Then
                            sMustHaveSameData = "Records"
                        End If
                        alPastedArray = qfunOpenImport(Me, sStartText, OpenFileDialog1, sExcelReportFileNameOpened, bMustHaveSameColumnCount, sMustHaveSameData, iMaxImportColumns)
                        sExcelReportFileNameOpened = OpenFileDialog1.FileName
                        ' Only a non-empty import turns on the flags and runs psubF6.
                        If alPastedArray.Count > 0 Then
                            bTheFileWasImported = True
                            'done importing
                            bDoTheCancellationsLookup = True
                            psubF6()
                            bTheFileWasImported = False
                        End If
                    Catch ex As Exception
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

            Catch ex As Exception
                qsubOK(ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
        End If
        ' Whatever branch ran, the import flag ends False and the cursor and its move list are
        ' restored.
        bTheFileWasImported = False
        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub


#End Region
End Class
