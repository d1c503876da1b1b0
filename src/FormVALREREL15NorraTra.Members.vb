' Imports worksheet records into a list view, either from the clipboard or from a chosen file, and
' checks and calculates each row before it is shown. From the list, it prints a trial balance,
' builds a journal voucher and posting file on a worker thread, copies the schedule to the
' clipboard, or opens the calculator form on one record. The methods share module-level state:
' samRecord holds the current record, smUSCchoice selects the working files, and alGraph is set
' aside and restored around each child form. The paste and import paths must set bTheyPasted or
' bTheFileWasImported before psubF6 runs, because pfunPasteData reads those flags to decide where
' the rows come from.
Option Strict Off
Option Explicit On

Partial Public Class FormVALREREL15NorraTra

    ''' <summary>
    ''' Builds the designer controls before the Load handler runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Takes the caption from column 4 of the current company's row in samCompanies. bIAmLoaded is
    ''' set only after the menus, the initialization and the font setup have all run.
    ''' </summary>
    Private Sub FormVALREREL15NorraTra_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)
        ' ListView1_DoubleClick has no Handles clause, so this AddHandler is the only thing that
        ' connects double-clicks on the list to the calculator.
        AddHandler ListView1.DoubleClick, AddressOf ListView1_DoubleClick
        psubMyMainMenu()
        psubInitialize()
        ' The font-sizing list is reset to hold only ListView1 before the sizes are applied; the
        ' double-click handler repeats this after the calculator closes.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ' Maximizing is wrapped in a Try so that a failure there cannot stop the form from
        ' finishing its load.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try
        bIAmLoaded = True
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Each case compares smKeyDown with CStr of a Keys value, so a key matches only when both give
    ''' the same text form of the key code.
    ''' </summary>
    Private Sub FormVALREREL15NorraTra_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case CStr(Keys.Escape) : psubEscape()
            Case CStr(Keys.F1) : psubF1()
            ' F2 and F3 run only while their menu items are enabled; psubF6 disables both items
            ' while a new import is loading.
            Case CStr(Keys.F2) : If mMenuF2.Enabled Then btnf2_Click(sender, New System.EventArgs)
            Case CStr(Keys.F3) : If mMenuF3.Enabled Then btnf3_Click(sender, New System.EventArgs)
            ' Ctrl+C copies the schedule and Ctrl+V pastes worksheet records, like F3 and F6.
            Case CStr(Keys.C)
                ' A plain C press with no Control held does nothing; F3 and Ctrl+C both depend on
                ' mMenuF3 being enabled.
                If (ModifierKeys And Keys.Control) = Keys.Control AndAlso mMenuF3.Enabled Then btnf3_Click(sender, New System.EventArgs)
            Case CStr(Keys.F6) : btnf6_Click(sender, New System.EventArgs)
            Case CStr(Keys.V)
                ' Ctrl+V goes through btnf6_Click rather than straight to psubF6, so the paste
                ' flag is set first.
                If (ModifierKeys And Keys.Control) = Keys.Control Then btnf6_Click(sender, New System.EventArgs)
            Case CStr(Keys.F7) : btnf7_Click(sender, New System.EventArgs)
        End Select
    End Sub

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF1()
    End Sub

    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF2PrintAReport()
    End Sub

    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubCopyListView()
    End Sub

    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' F6 takes the records from the clipboard.
        bTheyPasted = True
        bTheFileWasImported = False
        psubF6()
    End Sub

    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF7()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    ''' <summary>
    ''' The marketing dialog is shown modally with this form as owner and is disposed once it
    ''' closes.
    ''' </summary>
    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New FormMarketingRTB
        obj.ShowDialog(Me)
        obj.Dispose()
    End Sub

    ''' <summary>
    ''' Opens the calculator with a blank record under choice "8". Before opening, it saves the
    ''' current choice, alGraph and ibShortCount; afterwards it restores them, so the child form's
    ''' changes to these globals do not carry back into this form.
    ''' </summary>
    Private Sub CalculateOneRecord_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sOldVALRERELChoice As String = smUSCchoice
        Dim alKeepGraph As New ArrayList
        ' The graph list is moved aside so the calculator starts with an empty alGraph; it is put
        ' back after the calculator closes.
        If alGraph.Count > 0 Then
            alKeepGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        ' ReDim without Preserve empties every field; only field 0 gets a single space.
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "
        smUSCchoice = "8"
        sUSCcallingMenu = ""
        ' The working file names must follow smUSCchoice, so they are reset both before opening
        ' the calculator and again after the choice is restored.
        modsetVALRERELWorkingFileNames(smUSCchoice)
        bmUSCcrossapp = True
        Dim iShortCount As Integer = ibShortCount
        qfunOpenAForm(Me, "VALREREL")
        ibShortCount = iShortCount
        bmUSCcrossapp = False
        smUSCchoice = sOldVALRERELChoice
        modsetVALRERELWorkingFileNames(smUSCchoice)
        alGraph = New ArrayList
        If alKeepGraph.Count > 0 Then alGraph.AddRange(alKeepGraph)
        ' The report-width number is set back to 1 after every child form or report in this form.
        imRVWidthReportNumber = 1
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubEscape()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows the help text from pfunRTB1Text in the quick-help viewer, with a wait cursor while it
    ''' loads.
    ''' </summary>
    Private Sub psubF1()
        Me.Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp(pfunRTB1Text())
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Both paste flags are cleared first. When bmOkayToOpenAndImportAFile is False, the chosen
    ''' file is only handed to qsubShell and nothing is imported. When it is True, qfunOpenImport
    ''' loads rows into alPastedArray, and psubF6 runs only if at least one row came back.
    ''' </summary>
    Private Sub psubF7()
        Dim OpenFileDialog1 As New OpenFileDialog
        bTheFileWasImported = False
        bTheyPasted = False
        If Not bmOkayToOpenAndImportAFile Then
            Dim fol As New ClassOpenAFile2012Dec
            ' The file-type filter comes from entry 2 of the browse filters in
            ' ClassOpenAFile2012Dec.
            OpenFileDialog1.Filter = fol.ClassOpenAFileBrowseFilters(2)
            OpenFileDialog1.Title = "Open a file to import records"
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                Me.Cursor = Cursors.AppStarting
                Me.Refresh()
                qsubShell(OpenFileDialog1.FileName, "", False)
            End If
        Else
            Dim sFileName As String = ""
            alPastedArray = qfunOpenImport(Me, "", OpenFileDialog1, sFileName, True, "", 0)
            If alPastedArray.Count > 0 Then
                ' With this flag set, pfunPasteData keeps the imported rows instead of reading the
                ' clipboard.
                bTheFileWasImported = True
                psubF6()
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns True when alPastedArray holds rows to load. For an import, or when neither flag is
    ''' set, it only reports the current row count. For a paste, it writes the clipboard text to
    ''' smUSCcopyfile and reads it back as rows. For example, if the clipboard holds an image,
    ''' GetDataPresent(Text) is False, smsg is set, the file step is skipped, and the user sees the
    ''' message with paste instructions while the function returns False.
    ''' </summary>
    Private Function pfunPasteData() As Boolean
        If bTheFileWasImported OrElse Not bTheyPasted Then Return alPastedArray.Count > 0
        alPastedArray = New ArrayList
        Dim smsg As String = ""
        Try
            Dim iData As IDataObject = Clipboard.GetDataObject
            If iData Is Nothing OrElse iData.GetDataPresent(DataFormats.Text) = False Then
                smsg = "Clipboard contains other than text data." & smFeed & "(one Clipboard serves ALL copy functions)" & smFeed
            End If
        Catch ex As Exception
            ' A clipboard access failure is reported through the same message box instead of
            ' escaping.
            smsg = ex.Message & smFeed
        End Try
        ' The short-circuit AndAlso means the copy file is written only when no clipboard problem
        ' was found.
        If smsg = "" AndAlso modDatafunGetClipboardAndSaveToPasteFile(smUSCcopyfile) Then
            alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Importing data")
        End If
        If alPastedArray.Count = 0 Then
            ' The generic message is used only when the clipboard was text but produced no rows.
            If smsg = "" Then smsg = "No worksheet records were found on the clipboard." & smFeed
            qsubOK(smsg & modDocfunHowToPaste(), "Nothing to import")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Starts a new load by clearing the record, subtotal and list state and disabling F2 and F3.
    ''' alReDoArray is cleared only for a fresh paste or import, so a call with neither flag set
    ''' keeps it.
    ''' </summary>
    Private Sub psubF6()
        bFirstRowPastedOkay = False
        almRecords = New ArrayList
        alSTarray = New ArrayList
        If bTheyPasted OrElse bTheFileWasImported Then alReDoArray = New ArrayList
        Me.Cursor = Cursors.WaitCursor
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        RTB2.Clear()
        psubSetLV1ColumnNames()
        If pfunPasteData() Then
            ' The thread object is only created here; qsubPBarStartoThread runs it with the
            ' progress bar.
            oThread = New System.Threading.Thread(AddressOf psubF6ThreadForPPQ)
            qsubPBarStartoThread(Me, "Importing a file")
        End If
        ' Both flags are cleared whether or not data was found, so the next load has to come
        ' through its own button again.
        bTheyPasted = False
        bTheFileWasImported = False
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on the worker thread: it opens the progress bar, clears the error and cancel state,
    ''' fills the list, and closes the progress bar. imError is cleared again on both the success
    ''' and failure paths.
    ''' </summary>
    Private Sub psubF6ThreadForPPQ()
        ' Exceptions are reported through qsubThreadExError instead of escaping the worker thread.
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

    ''' <summary>
    ''' Builds one line of column headers, then one line per row, with cells joined by cmChar, and
    ''' copies the lines to the clipboard through smUSCcopyfile. For example, headers Account and
    ''' Amount with one row 100 and 5.00 give two lines, each holding two cells. A row with fewer
    ''' subitems gives a shorter line; it is not padded.
    ''' </summary>
    Private Sub psubCopyListView()
        Dim alCopy As New ArrayList
        Dim s As String = ""
        For iCol As Integer = 0 To ListView1.Columns.Count - 1
            If iCol > 0 Then s &= cmChar
            s &= ListView1.Columns(iCol).Text
        Next
        alCopy.Add(s)
        For Each lvi As ListViewItem In ListView1.Items
            s = ""
            For iCol As Integer = 0 To lvi.SubItems.Count - 1
                If iCol > 0 Then s &= cmChar
                s &= lvi.SubItems(iCol).Text
            Next
            alCopy.Add(s)
        Next
        qsubCopyToClipboard(alCopy, True, smUSCcopyfile)
        ' Records that the listing has been copied.
        bLVwasCopied = True
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Offers two reports in an option box and runs the one chosen. The trial balance prints
    ''' directly; the journal voucher runs on a progress-bar thread. The list of options is cleared
    ''' again afterwards, and alGraph is set aside and restored the same way as around the
    ''' calculator.
    ''' </summary>
    Private Sub psubF2PrintAReport()
        alFormOptionArray = New ArrayList
        alFormOptionArray.Add("Trial Balance: records, calculations and subtotals by general ledger accounts.  Print and sort options")
        ' Ampersands are removed from the menu caption so its accelerator markers do not appear in
        ' the option text.
        alFormOptionArray.Add("Journal Voucher and general ledger posting file (Change level of detail using File menu: " & mMenuF6.Text.Replace("&", "") & ")")
        Dim sanswer As String = ModForm.qfunOptionBox(Me, smFeed & "Please double click desired report." & smFeed & smFeed & cmChar & "Report", "Report Selection", "C", "C", "", True)
        Me.Refresh()
        Dim iselect As Integer = -1
        ' Any answer other than the "C" default is taken as a choice, and the chosen option's
        ' index is read from smHelpDescription. On cancel, iselect stays -1, so neither report
        ' case runs.
        If sanswer <> "C" Then iselect = CInt(smHelpDescription)
        ' smHelpDescription is cleared right after reading so a stale choice cannot be read later.
        smHelpDescription = ""
        alFormOptionArray = New ArrayList
        Dim alGraphTemp As New ArrayList
        If alGraph.Count > 0 Then
            alGraphTemp.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        Select Case iselect
            Case 0
                psubPrintListView()
            Case 1
                oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
                qsubPBarStartoThread(Me, "Journal Voucher")
        End Select
        alGraph = New ArrayList
        If alGraphTemp.Count > 0 Then alGraph.AddRange(alGraphTemp)
        imRVWidthReportNumber = 1
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds the trial balance page lines from ListView1: a first-line marker, the titled page
    ''' line, an optional period note, an underline, the header line, and one line per row. It then
    ''' shows them in the report viewer in landscape and afterwards clears the shared report state.
    ''' </summary>
    Private Sub psubPrintListView()
        bmCancelPBar = False
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = sCellTitle & smFeed
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(sCellTitle & cmPageNumber)
        ' Four title lines, or five when the period note is added.
        imTitleLines = 4
        ' For example, when iSecondPeriodMonths is 3, the note "Calculation period spans 3
        ' months..." is added both to MLVText and as a page line, and imTitleLines becomes 5.
        If iSecondPeriodMonths > 1 Then
            Dim smessage As String = "Calculation period spans " & iSecondPeriodMonths & " months.  Accumulated and Balances are ""as of"" ending month."
            MLVText = MLVText & smessage & smFeed
            salPage.Add(smessage)
            imTitleLines += 1
        End If
        salPage.Add("<Underline>")
        Dim iLast As Integer = ListView1.Columns.Count - 1
        ReDim RF(iLast)
        ReDim RD(iLast)
        For iCol As Integer = 0 To iLast
            ' The first column gets its own format code and every other column shares a second
            ' code; RD holds the text of the current line.
            If iCol = 0 Then RF(iCol) = "L16" Else RF(iCol) = "R13"
            RD(iCol) = Trim(ListView1.Columns(iCol).Text)
        Next
        salPage.Add(modfunListViewJoin("C"))
        For Each lvi As ListViewItem In ListView1.Items
            For iCol As Integer = 0 To iLast
                ' A row with fewer subitems than there are columns gets blank cells, so every
                ' joined line has the same column count.
                If iCol < lvi.SubItems.Count Then RD(iCol) = Trim(lvi.SubItems(iCol).Text) Else RD(iCol) = ""
            Next
            salPage.Add(modfunListViewJoin("Y"))
        Next
        ' The report-printer and landscape settings are changed only while the viewer is open and
        ' are restored afterwards.
        Dim bReportPrinterHold As Boolean = bmReportPrinter
        Dim bLandscapeHold As Boolean = bmLandscape
        bmLandscape = True
        bmReportPrinter = False
        qfunOpenAForm(Me, "REPORTVIEW")
        bmReportPrinter = bReportPrinterHold
        bmLandscape = bLandscapeHold
        smFormReportViewSortStuff = ""
        smFormReportViewSalPageStuff = ""
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
    End Sub

    ''' <summary>
    ''' Wraps the journal voucher work for the progress-bar thread. On an exception, the error is
    ''' reported and bmCancelPBar is set so that the cancel state is left in place.
    ''' </summary>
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
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0
    End Sub

    ''' <summary>
    ''' Builds the journal voucher, starting from any saved lines in alKeepJV1 and alkeepJV2. When
    ''' bmAllocate is on, it reads the methods and cost centers and then runs the allocation, each
    ''' step going ahead only while imError is still 0. The voucher is then shown in the report
    ''' viewer with FPBarForm as owner. The posting file is saved only if the user has not
    ''' cancelled.
    ''' </summary>
    Private Sub psubF8ThreadSub()
        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        If alKeepJV1.Count > 0 Then
            almJVLineAmounts.AddRange(alKeepJV1)
            almJVArray.AddRange(alkeepJV2)
        End If
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        imError = 0
        salPage = New ArrayList
        bmCancelPBar = False
        If bmAllocate Then
            modAllocateReadMasterMethods()
            If imError = 0 Then modAllocateReadCostCenters()
            If imError = 0 Then
                bmDidAnyAllocationsOccur = False
                smJVLineDebits = ""
                almJVArray = modfunAllocateAllocate(almJVArray, False, True)
            End If
        End If
        ' imError is cleared here, so an allocation error does not stop the voucher from being
        ' built; only bmCancelPBar does.
        imError = 0
        salPage = New ArrayList
        If Not bmCancelPBar Then
            modJVCreateALittleJournalVoucher("")
            If Not bmCancelPBar Then
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                imRVWidthReportNumber = 1
            End If
        End If
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""
        If Not bmCancelPBar Then
            qsubSaveJVPostingFile()
        End If
        salPage = New ArrayList
    End Sub



    ''' <summary>
    ''' The text for RTB2 when the form opens comes from the copy-from-row text routine.
    ''' </summary>
    Private Function pfunRTB2TextOnOpening() As String
        Return modfunVALRERELCopyFromRowText()
    End Function

    ''' <summary>
    ''' Builds the help text, with the cmBold, cmGreen, cmItalic and cmFont08 markers setting its
    ''' formatting.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        Dim str As String = cmBold & cmGreen & "File import screen for " & modfunUSCname(smUSCchoice) & smFeed
        str = str & cmItalic & cmFont08 & "(click F1 to enlarge this area)" & smFeed & smFeed
        str = str & cmBold & "Calculate month" & smFeed
        str = str & "Set to the month for which recognition, accumulated and balances should be calculated." & smFeed
        str = str & "     After importing, the date can be changed and records are recalculated for the newly selected month, or for several months (Months to Calculate)." & smFeed & smFeed
        str = str & cmBold & "File, Open Excel" & smFeed
        str = str & "Browse for a worksheet or a tab-delimited text file and import its records." & smFeed & smFeed
        str = str & cmBold & "PasteExcel, Paste worksheet records" & smFeed
        str = str & "     Highlight and copy worksheet records, then paste them here to populate the listing." & smFeed & smFeed
        str = str & cmBold & "File, Reports" & smFeed
        str = str & "     Trial Balance, Journal Voucher and the general ledger posting file." & smFeed & smFeed
        str = str & cmBold & "File, Copy schedule" & smFeed
        str = str & "     Copies the listing for pasting elsewhere, such as Excel." & smFeed & smFeed
        str = str & cmBold & "Double click a record" & smFeed
        str = str & "     Opens the calculator with that record and its full recognition schedule." & smFeed
        Return str
    End Function

    ''' <summary>
    ''' Opens the calculator on the double-clicked record. Control rows and failed rows do not open
    ''' it. Every path, including an exception, ends with bmUSCcrossapp cleared.
    ''' </summary>
    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs)

        ' In totals-only mode, any selection after the first row returns at once.
        If bDoTotalsOnly = True Then
            qsubGetListViewIndex(ListView1)
            If qIndex > 0 Then
                Exit Sub
            End If
        End If
        qsubGetListViewIndex(ListView1)
        Dim iInd = qIndex
        If iInd < 0 Then Exit Sub
        ' The row index must also be a valid index into almRecords, because the record is unpacked
        ' by that index.
        If iInd >= almRecords.Count Then Exit Sub

        Try
            Dim bLoadForm As Boolean = True
            modUnpack(almRecords.Item(iInd))
            Select Case UCase(samRecord(1))
                ' Subtotal, tracking, skipped and error rows carry these types in field 1, and
                ' none of them has a calculator record.
                Case "ST", "GT", "SC", "SD", "SKIP", "ERROR"
                    bLoadForm = False
            End Select

            If bLoadForm = True Then
                Dim sOldVALRERELChoice As String = smUSCchoice
                Dim bCont As Boolean = True
                ' Maps the method in field 6 to a calculator choice: "2" gives "6", "1" gives "7",
                ' and "3" or "7" gives "8" with the PPQ4 calling menu. Any value starting with
                ' "6", such as "61", gives "7". Every other value opens nothing; an empty method
                ' throws in Substring, which the Try catches, and bCont stays False.
                Select Case samRecord(6)
                    Case "2"
                        smUSCchoice = "6"
                    Case "1"
                        smUSCchoice = "7"
                    Case "3", "7"
                        smUSCchoice = "8"
                        sUSCcallingMenu = "PPQ4"
                    Case Else
                        bCont = False
                        Try
                            If samRecord(6).Substring(0, 1) = "6" Then
                                smUSCchoice = "7"
                                bCont = True
                            End If
                        Catch ex As Exception
                        End Try

                End Select

                If bCont = True Then
                    Try
                        ' Fields 13 and 14 are rewritten to the worksheet name and row from
                        ' subitems 12 and 13. If subitem 13 is missing, the Try lets the open
                        ' continue, with field 13 already set and field 14 left empty.
                        samRecord(13) = ""
                        samRecord(14) = ""
                        If ListView1.Items.Item(iInd).SubItems.Count > 12 Then
                            If Trim(ListView1.Items.Item(iInd).SubItems.Item(12).Text) <> "" Then
                                samRecord(13) = "Worksheet: " & ListView1.Items.Item(iInd).SubItems.Item(12).Text
                                samRecord(14) = "   Row: " & ListView1.Items.Item(iInd).SubItems.Item(13).Text
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    modsetVALRERELWorkingFileNames(smUSCchoice)
                    bmUSCcrossapp = True
                    Dim alKeepGraph As New ArrayList
                    If alGraph.Count > 0 Then
                        alKeepGraph.AddRange(alGraph)
                        alGraph = New ArrayList
                    End If

                    ' ibShortCount is saved before the calculator opens and restored after it
                    ' closes, as in CalculateOneRecord_Click.
                    Dim iShortCount As Integer = ibShortCount
                    bCont = qfunOpenAForm(Me, "VALREREL")

                    ibShortCount = iShortCount

                    sUSCcallingMenu = ""

                    If alKeepGraph.Count > 0 Then
                        alGraph = New ArrayList
                        alGraph.AddRange(alKeepGraph)
                    Else
                        alGraph = New ArrayList
                    End If
                    imRVWidthReportNumber = 1
                    ' The font-sizing list is rebuilt and applied to ListView1 again after the
                    ' calculator closes, the same way as in the Load handler.
                    alModColorChangeFontsForTheseForms = New System.Collections.ArrayList
                    alModColorChangeFontsForTheseForms.Add(ListView1)
                    psubModColorSetFontSizes()
                End If

                ' The original choice and its working files are restored whenever a loadable
                ' record was unpacked, even when no calculator opened.
                smUSCchoice = sOldVALRERELChoice
                modsetVALRERELWorkingFileNames(smUSCchoice)
            End If

            ModForm.qsubMoveCursor(alMoveCursorArray)
            Cursor = Cursors.Default
        Catch
        End Try
        bmUSCcrossapp = False
    End Sub
    ''' <summary>
    ''' Checks one cmChar-delimited row and fills samRecord from it, appending any error text to
    ''' sRTB2. The function always returns True. The outcome is the value left in field 1: "SKIP"
    ''' for blank or short rows, a two-letter type code for control rows, "ERROR" for rows that
    ''' fail, and "OK" for rows that pass.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForPPQ(ByVal idorow As Integer, _
                                         ByVal sRow As String) As Boolean
        Dim sError As String
        Dim sLoanType As String
        Dim sEntryType As String
        Dim dSign As Double
        Dim dConversionBalance As Double
        Dim dAmount As Double
        Dim idx As Integer
        Dim sData(2) As String

        sError = ""
        ' The row label starts as the formatted row number, so 1234 becomes "1,234", and the text
        ' of the first column is appended to it below.
        samRecord(30) = Format(idorow, "#,##0")
        sdesc0 = samRecord(30)
        sdesc1 = ""
        sWorksheetName = ""
        sWorksheetRow = ""
        dSign = 1 ' not negative
        ' The default is "SKIP" with no error text, so blank rows, rows with fewer than four
        ' columns and rows with a blank column D are dropped without a message.
        samRecord(1) = "SKIP"

        Try
            ' A row made up only of delimiters counts as blank.
            If Trim(sRow.Replace(cmChar, "")) = "" Then Exit Try
            sData = Split(sRow, cmChar, -1, CompareMethod.Text)

            Try
                samRecord(30) &= " " & sData(0)
                sdesc1 = Trim(sData(0))
            Catch
            End Try

            ' When several sheets are loaded, a last column of the form EFN/index/row gives the
            ' sheet index and the row. For example, "EFN/2/15" gives row 15 and the second cmChar
            ' field of entry 2 in alExcelFileNamesAndSheets as the sheet name. This tag is looked
            ' for only when the row has more than two columns, and any parse error leaves the name
            ' blank.
            If bmOkayToImportMultipleWorksheets Then
                If alExcelFileNamesAndSheets.Count > 1 Then
                    Try
                        idx = UBound(sData)
                        If idx > 1 Then
                            Dim stmp() As String
                            stmp = Split(sData(idx), "/", -1, CompareMethod.Text)
                            If stmp(0) = "EFN" Then

                                idx = stmp(1)
                                Dim iRow As Integer
                                iRow = stmp(2)
                                sWorksheetRow = stmp(2)

                                stmp = Split(alExcelFileNamesAndSheets(idx), cmChar, -1, CompareMethod.Text)

                                sWorksheetName = stmp(1)
                            End If
                        End If
                    Catch ex As Exception
                        'Just eat the error.
                    End Try
                Else
                    ' With a single sheet, the sheet name comes from sSingleWorksheetName and the
                    ' row is the formatted row number.
                    sWorksheetName = sSingleWorksheetName
                    sWorksheetRow = Format(idorow, "#,##0")
                End If
            End If

            ' The type code is either the whole first column when it is exactly two characters, or
            ' its first three characters trimmed and uppercased. So only a value whose third
            ' character is white space, such as "ST 500/2", gives a two-letter code.
            sLoanType = ""
            If Len(sData(0)) = 2 Then
                sLoanType = UCase(sData(0))
            ElseIf Len(sData(0)) > 2 Then
                sLoanType = Trim(UCase(sData(0).Substring(0, 3)))
            End If

            ' This must be 2 bytes. Hard to Test first record
            If Len(sLoanType) = 2 Then
                Select Case sLoanType
                    Case "GT", "SC", "SD", "ST"
                        '    gt    Graphically Track
                        '    sd    same table straight line Direct
                        '    st    same table Compacting loan t-bills
                        '    sc    same table Compacting loan dsc
                        ' look for a change in ppq or dsc data
                        samRecord(2) = ""
                        ' For a control row, the text after the code is split on "/": "ST 500/2"
                        ' gives field 2 = "500" and field 15 = "2".
                        samRecord(15) = ""
                        samRecord(1) = sLoanType
                        If Len(sData(0)) > 2 Then
                            samRecord(2) = sData(0).Substring(2)
                            Try
                                Dim astr() As String
                                astr = Split(samRecord(2), "/", -1, CompareMethod.Text)
                                If UBound(astr) > 0 Then
                                    samRecord(2) = Trim(astr(0))
                                    samRecord(15) = Trim(astr(1))
                                End If
                            Catch
                            End Try

                            If Trim(samRecord(15)) <> "" Then
                            End If
                        End If
                        ' The row label and field 14 are rebuilt for the control row, and the Try
                        ' is left, so no calculation runs.
                        samRecord(30) = Format(idorow, "#,##0") & " " & UCase(sLoanType) & " " & sData(0)
                        samRecord(14) = idorow
                        Exit Try
                    Case Else
                        ' will add new  record to samRecord
                End Select
            End If

            ' A data row needs at least four columns and a non-blank column D.
            If UBound(sData) < 3 Then Exit Try
            If Trim(sData(3)) = "" Then Exit Try

            ' From here the record is marked "ERROR" and changes to "OK" only if no check adds to
            ' sError.
            samRecord(1) = "ERROR"
            samRecord(2) = ""
            samRecord(3) = ""
            samRecord(4) = "0.00"

            samRecord(5) = "0.00"

            ' The method comes from smUSCchoice: "14" gives "2", and "16" gives "3", or "7" when
            ' bmVALREREL16isMethod7 is set. Every other choice gives "1". sEntryType keeps this
            ' starting method.
            Select Case smUSCchoice
                Case "14"
                    samRecord(6) = "2"
                Case "16"
                    samRecord(6) = "3"
                    If bmVALREREL16isMethod7 Then
                        samRecord(6) = "7"
                    End If
                Case Else
                    samRecord(6) = "1"
            End Select
            sEntryType = samRecord(6)
            samRecord(7) = "0"
            samRecord(8) = "" ' changed from zero
            ' Fields 9 and 10 hold the current counts of alDebit and alCredit.
            samRecord(9) = alDebit.Count
            samRecord(10) = alCredit.Count
            samRecord(12) = ""
            samRecord(13) = ""
            samRecord(15) = "" ' For ppq value and chars for future
            samRecord(18) = "" ' changed from zero
            samRecord(19) = "0.00" ' changed "" for reporting number
            samRecord(20) = "0"
            samRecord(21) = "" ' changed from zero
            samRecord(22) = "0.00" ' changed "" for reporting numbers
            samRecord(23) = ""  ' different than all other models
            samRecord(24) = "0.00" '  changed "" for reporting numbers
            samRecord(25) = "0.00" ' changed  "" for reporting numbers
            samRecord(26) = "0.00" ' changed "" for reporting numbers
            samRecord(27) = "0"    ' record interestThruDate for Trial and loi Authorizations
            samRecord(28) = "0"  ' record if sam is in a ppq file
            samRecord(29) = "0"  ' record if there are odd transactions

            ' ModDataTestImportDate reports failure through imError. The code reads the error
            ' first and then clears imError so later checks start clean, and modErrorMessage turns
            ' the saved code into text.
            samRecord(3) = ModDataTestImportDate(sData(1)) ' this is OrigLoanDate
            Dim ierror As Integer = imError
            If imError Then
                imError = 0
                sError &= "Invalid column B, Begin Date: " & sData(1) & smFeed & "   " & _
                    modErrorMessage(ierror) & smFeed
            Else
                samRecord(3) = ChangeToMDY(samRecord(3))
            End If

            ' LBAmount with a space in rbReportScrub.txt is { AMOUNT}
            dAmount = 0
            ' A negative amount is stored as positive, with dSign set to -1, and the sign is put
            ' back after the calculation. For example, "-1200" is stored in field 4 as "1,200.00"
            ' with dSign = -1. Text that CDbl cannot convert adds an error.
            Try
                dAmount = CDbl(sData(2))
                If dAmount < 0 Then ' calculations need Amount as positive number
                    dSign *= -1
                    dAmount *= dSign
                End If
                samRecord(4) = Format(dAmount, "#,##0.00")
            Catch
                dAmount = 0
                sError &= "Invalid column C, Amount: " & sData(2) & smFeed
            End Try

            If Len(sData(3)) > 3 OrElse Len(sData(3)) > 0 Then
            End If

            ' Column D means different things by method. For methods "3" and "7" it is a
            ' calculate-to date, which fills field 12 and field 2 and must compare later than the
            ' begin date under modDateYYYY; the month count from modCalcTime goes into field 7.
            ' For other methods it is a term in months.
            Select Case samRecord(6)
                Case "3", "7"
                    ' this if logic is the same as VALREREL14
                    If Len(sData(3)) > 3 Then
                        samRecord(12) = ModDataTestImportDate(sData(3))
                        Dim i As Integer = imError
                        If imError Then
                            imError = 0
                            sError &= "Invalid column D, CalculateTo date: " & sData(3) & smFeed & "   " & _
                                modErrorMessage(i) & smFeed
                        Else
                            samRecord(12) = ChangeToMDY(samRecord(12))
                            samRecord(2) = samRecord(12)
                            If modDateYYYY(samRecord(12)) <= modDateYYYY(samRecord(3)) Then
                                sError &= "Column D, " & "CalculateTo: " & sData(3) & _
                                    " must be later than " & sData(1) & "." & smFeed
                            Else
                                dAmount = modCalcTime(modGetDate(samRecord(3), True), _
                                            modGetDate(samRecord(12), True), 1)
                                If samRecord(3).Substring(3, 2) <> "01" Then dAmount += 1 ' if the first is not a 1st of a month do an extra month
                                samRecord(7) = Format(dAmount, "#0")
                            End If
                        End If
                    Else
                        sError &= "Invalid column D, CalculateTo date: " & sData(3) & smFeed
                    End If
                Case Else
                    Try ' here if a number in months
                        ' A negative term is made positive and formatted as a whole number, so
                        ' "-36" gives "36". A term over 999 is an error. When there are no errors
                        ' so far, the end date is the begin date plus the term, stored in field
                        ' 12.
                        dAmount = CDbl(sData(3))
                        If dAmount < 0 Then dAmount *= -1
                        samRecord(7) = Format(dAmount, "#0")
                        samRecord(2) = samRecord(7) ' this is sam2.loanterm
                        If dAmount > 999 Then
                            sError &= "Column D, Term " & sData(3) & _
                                " can not exceed 999." & smFeed
                        End If
                        If sError = "" Then
                            Try
                                Dim tmp As Date = modGetDate(samRecord(3), True)
                                tmp = modAddTime(tmp, samRecord(7), 1)
                                samRecord(12) = ChangeDateToMDY(tmp)
                            Catch
                                'nothing T BE DONE HERE
                            End Try
                        End If
                    Catch
                        dAmount = 0
                        sError &= "Invalid column D, Term: " & sData(3) & smFeed
                    End Try
            End Select

            Dim bDoSamDates As Boolean ' an ok date in sam1

            bDoSamDates = False

            ' The optional columns I (alternate begin date, field 18) and J (field 8) are checked
            ' only while there is no error. Each valid date sets bDoSamDates, which turns on the
            ' cross-field test further down.
            If sError = "" Then ' if above test error skip try
                ' ImportData record has one extra empty column than Bank.xls 
                ' ATL [Trim(sData(4))]]  is not ImportData to have ATL
                If UBound(sData) > 7 Then ' date in sam1

                    If Trim(sData(8)) <> "" Then
                        samRecord(18) = ModDataTestImportDate(sData(8))
                        ierror = imError
                        If imError Then
                            imError = 0
                            sError &= "Invalid column I, AlternateBeginDate: " & sData(8) & smFeed & "   " & _
                                modErrorMessage(ierror) & smFeed
                        Else
                            samRecord(18) = ChangeToMDY(samRecord(18))
                            bDoSamDates = True

                        End If
                    End If
                End If
            End If

            If sError = "" Then ' if above test error skip try
                ' ImportData record has one extra empty column than Bank.xls 
                ' ATL [Trim(sData(4))]]  is not ImportData to have ATL
                If UBound(sData) > 8 Then ' date in sam1

                    If Trim(sData(9)) <> "" Then
                        samRecord(8) = ModDataTestImportDate(sData(9))
                        ierror = imError
                        If imError Then
                            imError = 0
                            sError &= "Invalid column J, TakePriorThruDate: " & sData(9) & smFeed & "   " & _
                                modErrorMessage(ierror) & smFeed
                        Else
                            samRecord(8) = ChangeToMDY(samRecord(8))
                            bDoSamDates = True
                        End If
                    End If
                End If
            End If

            ' Column K, the conversion balance, must have the same sign as the amount and, once
            ' made positive, cannot exceed it. For example, an amount of -1000 with a balance of
            ' -400 stores "400.00", which is made negative again after the calculation.
            If sError = "" Then
                If UBound(sData) > 9 Then ' CBAmount
                    If Trim(sData(10)) <> "" Then
                        dConversionBalance = 0
                        Try
                            dConversionBalance = CDbl(sData(10))
                            If dConversionBalance <> 0 Then
                                bDoSamDates = True
                                If dConversionBalance < 0 Then
                                    If dSign < 0 Then
                                        dConversionBalance *= -1
                                    Else
                                        sError &= "Column K, ConversionBalance: " & sData(10) & _
                                        " must be the same sign as column C, Amount." & smFeed
                                    End If
                                ElseIf dSign < 0 Then
                                    sError &= "Column K, ConversionBalance: " & sData(10) & _
                                    " must be the same sign as column C, Amount." & smFeed
                                End If
                                If sError = "" Then
                                    Dim amt As Double = samRecord(4)
                                    If dConversionBalance > amt Then
                                        sError &= "Column K, ConversionBalance: " & sData(10) & _
                                        " can not exceed column C, Amount." & smFeed
                                    End If
                                End If
                                If sError = "" Then
                                    samRecord(19) = Format(dConversionBalance, "#,##0.00")
                                    ' For methods other than "3" with an alternate begin date,
                                    ' field 20 gets the term minus the months from begin to the
                                    ' alternate begin date, with a minimum of 1. For example, a
                                    ' term of 60 with 24 elapsed months gives 36, and 70 elapsed
                                    ' months gives 1.
                                    If samRecord(6) <> "3" Then
                                        If Trim(samRecord(18)) <> "" Then
                                            Try
                                                Dim lterm As Integer
                                                lterm = CInt(samRecord(7))
                                                If lterm > 0 Then
                                                    Dim lRemainingTerm As Long
                                                    lRemainingTerm = modCalcTime(modGetDate(samRecord(3), True), _
                                                        modGetDate(samRecord(18), True), 1)
                                                    lterm = lterm - CInt(lRemainingTerm)
                                                    If lterm <= 0 Then lterm = 1
                                                    samRecord(20) = CStr(lterm)
                                                End If
                                            Catch
                                                sError &= "Unable to calculate a remaining Term for column K, ConversionBalance: " & _
                                                    sData(10) & smFeed
                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            sError &= "Invalid column K, ConversionBalance: " & _
                            sData(10) & smFeed
                        End Try
                    End If
                End If
            End If


            ' Column L is read only when bmVALREREL15EarlyWriteOffTerm is set, and under
            ' modDateYYMM it may not fall before the begin date.
            If sError = "" AndAlso bmVALREREL15EarlyWriteOffTerm AndAlso UBound(sData) > 10 Then
                If Trim(sData(11)) <> "" Then
                    samRecord(21) = ModDataTestImportDate(sData(11))  ' this is EarlyWriteOffDate - calculate date
                    ierror = imError
                    If imError Then
                        imError = 0
                        sError &= "Invalid column L, Early Write Off date: " & sData(11) & smFeed & "   " & _
                            modErrorMessage(ierror) & smFeed
                    Else
                        samRecord(21) = ChangeToMDY(samRecord(21))
                        If modDateYYMM(samRecord(21)) < modDateYYMM(samRecord(3)) Then
                            sError &= "Invalid column L, Early Write Off date: " & sData(11) & _
                                    " can not be earlier than Begin Date: " & sData(1) & smFeed
                        End If
                    End If
                End If
            End If


            ' The cross-field test runs only when an optional date or a non-zero conversion
            ' balance was supplied.
            If sError = "" Then
                If bDoSamDates Then
                    Dim serror1 As String = pfunTestFieldToField()
                    imError = 0
                    If serror1 <> "" Then
                        sError &= serror1
                    End If
                End If
            End If


            If sError = "" Then
                ' do this calculation pivot
                iCalcCounter += 1
                ' Each calculated row gets the next value of iCalcCounter, and the calculation's
                ' result is read from imError.
                qsubCalcOneRecord(iCalcCounter)

                If imError = 0 Then
                    qsubUpdateSamRecord()
                    If sEntryType <> samRecord(6) Then
                    End If
                    Select Case smUSCchoice
                        Case "16" ' VALREREL16 method should adjust only for T/VALREREL16_VALREREL22 term loans
                            If samRecord(6) <> "3" Then
                            End If
                        Case Else
                            If samRecord(6) = "3" Or samRecord(6) = "7" Then
                            End If
                    End Select

                    ' For rows whose amount was negative, the amount, the result fields 24 to 26
                    ' and a non-zero conversion balance are made negative again.
                    If dSign < 0 Then
                        samRecord(4) = Format(CDbl(samRecord(4)) * dSign, "#,##0.00")
                        ' calc result
                        samRecord(24) = Format(CDbl(samRecord(24)) * dSign, "#,##0.00")
                        samRecord(25) = Format(CDbl(samRecord(25)) * dSign, "#,##0.00")
                        samRecord(26) = Format(CDbl(samRecord(26)) * dSign, "#,##0.00")
                        If CDbl(samRecord(19)) <> 0 Then
                            samRecord(19) = Format(CDbl(samRecord(19)) * dSign, "#,##0.00")
                        End If
                    End If

                    ' Columns E to H, as far as the row has them, are joined with backslashes into
                    ' field 13. For example, a row that ends at column F gives "E\F".
                    If UBound(sData) > 3 Then
                        samRecord(13) = sData(4)
                        If UBound(sData) > 4 Then
                            samRecord(13) &= "\" & sData(5)
                            If UBound(sData) > 5 Then
                                samRecord(13) &= "\" & sData(6)
                                If UBound(sData) > 6 Then
                                    samRecord(13) &= "\" & sData(7)
                                End If
                            End If
                        End If
                    End If
                Else
                    imError = 0
                    sError &= "Error detected in calculation routine." & smFeed
                End If
            End If


            ' A passing row is marked "OK", with field 2 holding the first column's text and field
            ' 16 holding the row number.
            If Trim(sError) = "" Then ' if made it to the end then save record.
                samRecord(1) = "OK"  ' used in calculation
                samRecord(2) = sData(0)
                samRecord(16) = idorow
            End If

        Catch
            ' Any unexpected exception in the checks adds a general message, so the row is
            ' reported instead of stopping the load.
            sError &= "Unable to calculate this record" & smFeed
        End Try

        ' Row 0 is the heading row, so its errors are never written. With fewer than two sheets,
        ' the report names the row label; otherwise it names the first column, the sheet and the
        ' row. Each report ends with a blank line.
        If sError <> "" And idorow > 0 Then ' that is the heading row
            ' now create errors 
            If alExcelFileNamesAndSheets.Count < 2 Then
                sRTB2 &= cmRed & cmBold & "ERROR " & cmSplit & _
                    "on Row " & samRecord(30) & smFeed
            Else
                sRTB2 &= cmRed & cmBold & "ERROR for: " & _
                    sData(0) & smFeed
                If sRTB2 <> "" Then
                    sRTB2 &= "   Sheet: " & sWorksheetName & smFeed
                    sRTB2 &= "     Row: " & sWorksheetRow & smFeed
                End If
            End If
            sRTB2 &= sError
            sRTB2 &= smFeed
        End If

        ' The caller reads field 1 of samRecord to see how the row came out, not this return
        ' value.
        Return True
    End Function

    ''' <summary>
    ''' Returns the cross-field errors, each with its label from saFName, or an empty string when
    ''' all checks pass. Methods "1", "2", "6" and "8" need a positive numeric term in field 7.
    ''' Methods "3" and "7" need field 12, and it must not be before field 3. For every method, a
    ''' non-zero field 19 needs field 18, and field 21 may not be before field 3.
    ''' </summary>
    Private Function pfunTestFieldToField() As String
        Dim sError As String = ""
        Dim sMethod As String = modGetSam6()
        Select Case sMethod
            Case "1", "2", "6", "8"
                If Not IsNumeric(samRecord(7)) OrElse CDec(samRecord(7)) <= 0 Then
                    sError &= saFName(7) & " must be greater than 0 for Method " & sMethod & "." & smFeed
                End If
            Case "3", "7"
                If Trim(samRecord(12)) = "" Then
                    sError &= saFName(12) & " is required for Method " & sMethod & "." & smFeed
                ElseIf Trim(samRecord(3)) <> "" AndAlso modGetDate(samRecord(12), True) < modGetDate(samRecord(3), True) Then
                    sError &= saFName(12) & " is earlier than " & saFName(3) & "." & smFeed
                End If
        End Select
        If IsNumeric(samRecord(19)) AndAlso CDec(samRecord(19)) <> 0 AndAlso Trim(samRecord(18)) = "" Then
            sError &= saFName(19) & " requires " & saFName(18) & "." & smFeed
        End If
        If Trim(samRecord(21)) <> "" AndAlso Trim(samRecord(3)) <> "" AndAlso modGetDate(samRecord(21), True) < modGetDate(samRecord(3), True) Then
            sError &= saFName(21) & " is earlier than " & saFName(3) & "." & smFeed
        End If
        Return sError
    End Function

End Class
