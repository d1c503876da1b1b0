' Runs the record import screen: worksheet rows arrive from the clipboard or a file, are listed in
' ListView1, and can then be printed, turned into a journal voucher or opened one by one in the
' calculator. Keys, function labels and button handlers all funnel into the psub routines, so a
' key and its label always do the same thing. F6 and F7 set bTheyPasted and bTheFileWasImported
' before calling psubF6, and pfunPasteData reads those flags to decide whether to reuse
' alPastedArray or read the clipboard again. Reports and the calculator share module-wide state
' (salPage, alGraph, smUSCchoice, almRecords). Each caller saves that state before opening another
' form and restores it afterwards.
Option Strict Off
Option Explicit On

Partial Public Class FormVALREREL20New

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub FormVALREREL20New_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The caption comes from column 4 of the current company's row in samCompanies.
        Me.Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)
        ' The function labels' panel goes to the top, over the base form's button bar, as 017's
        ' Load places its own.
        With PanelScreens
            .Top = 0
            .Left = 0
        End With
        psubModColorBlueFade(Me, PanelScreens)
        ' Opened for U02 or U04 from the System Menu, the screen names its working files (copy and
        ' posting file) as the Amortization Schedules menu names them before it opens the screen.
        If smAPPU <> "VALREREL" Then modsetVALRERELWorkingFileNames(smUSCchoice)
        AddHandler ListView1.DoubleClick, AddressOf ListView1_DoubleClick
        psubMyMainMenu()
        psubInitialize()
        ' The font list is rebuilt to hold only ListView1 before the font sizes are applied. The
        ' double-click handler does the same after the calculator closes.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        Try
            ' If maximizing fails, the error is ignored and the form keeps the size
            ' qsubSetFormSizes gave it.
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try
        ' bIAmLoaded is set only after every step above has run.
        bIAmLoaded = True
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub FormVALREREL20New_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' smKeyDown is a String, so with Option Strict Off the key code is stored as its number
        ' text. Each Case compares against CStr of a Keys value, which is also number text: F1,
        ' for example, gives "112" on both sides.
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case CStr(Keys.Escape) : psubEscape()
            Case CStr(Keys.F1) : psubF1()
            ' F2 and F3 run only while their menu entries are enabled. F6 and F7 run whatever the
            ' menu state.
            Case CStr(Keys.F2) : If mMenuF2.Enabled Then btnf2_Click(sender, New System.EventArgs)
            Case CStr(Keys.F3) : If mMenuF3.Enabled Then btnf3_Click(sender, New System.EventArgs)
            ' Ctrl+C copies the schedule and Ctrl+V pastes worksheet records, like F3 and F6.
            Case CStr(Keys.C)
                ' Ctrl is tested through the form's live ModifierKeys, not e.Modifiers. This
                ' matters because the label handler builds its KeyEventArgs with no modifiers. A
                ' plain C press does nothing.
                If (ModifierKeys And Keys.Control) = Keys.Control AndAlso mMenuF3.Enabled Then btnf3_Click(sender, New System.EventArgs)
            Case CStr(Keys.F6) : btnf6_Click(sender, New System.EventArgs)
            Case CStr(Keys.V)
                If (ModifierKeys And Keys.Control) = Keys.Control Then btnf6_Click(sender, New System.EventArgs)
            Case CStr(Keys.F7) : btnf7_Click(sender, New System.EventArgs)
            ' F4 closes the screen, the same as Escape.
            Case CStr(Keys.F4) : psubEscape()
            Case CStr(Keys.F8)
                ' The journal voucher thread is only created while LabelF8 is showing. It is then
                ' handed, with the progress bar title, to qsubPBarStartoThread.
                If LabelF8.Visible Then
                    oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
                    qsubPBarStartoThread(Me, "Journal Voucher")
                End If
        End Select
    End Sub

    ' A function label does what its key does.
    Private Sub LabelF_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF1.MouseUp, LabelF2.MouseUp, LabelF3.MouseUp, LabelF4.MouseUp, LabelF6.MouseUp, LabelF7.MouseUp, LabelF8.MouseUp
        ' The label name minus its first five characters is parsed as a key name, so "LabelF8"
        ' gives "F8" and then Keys.F8. Only a left-button release acts. Both sender.Name and the
        ' Object returned by Enum.Parse are resolved late under Option Strict Off.
        If e.Button = MouseButtons.Left Then FormVALREREL20New_KeyDown(sender, New KeyEventArgs([Enum].Parse(GetType(Keys), Mid(sender.Name, 6))))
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
        ' Clearing the imported flag makes pfunPasteData read the clipboard rather than reuse the
        ' last file's rows.
        bTheFileWasImported = False
        psubF6()
    End Sub

    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF7()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The dialog is modal, so Dispose runs only after the user closes it.
        Dim obj As New FormMarketingRTB
        obj.ShowDialog(Me)
        obj.Dispose()
    End Sub


    Private Sub psubEscape()
        Me.Close()
    End Sub

    Private Sub psubF1()
        Me.Cursor = Cursors.WaitCursor
        ' Quick help shows the same text that pfunRTB1Text builds for the screen.
        ModForm.qsubQuickHelp(pfunRTB1Text())
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubF7()
        Dim OpenFileDialog1 As New OpenFileDialog
        bTheFileWasImported = False
        ' A file's rows are new input, as pasted rows are: psubF6 starts its lists over.
        bTheyPasted = True
        ' When bmOkayToOpenAndImportAFile is False, the chosen file is only handed to qsubShell
        ' and nothing is imported. When True, qfunOpenImport reads the file into alPastedArray.
        If Not bmOkayToOpenAndImportAFile Then
            Dim fol As New ClassOpenAFile2012Dec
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
            ' psubF6 runs only if the file gave rows. With the imported flag set, pfunPasteData
            ' then returns these rows instead of reading the clipboard.
            If alPastedArray.Count > 0 Then
                bTheFileWasImported = True
                psubF6()
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Function pfunPasteData() As Boolean
        ' After a file import, or when no paste is pending, the rows already in alPastedArray are
        ' the answer: True if there is at least one.
        If bTheFileWasImported OrElse Not bTheyPasted Then Return alPastedArray.Count > 0
        alPastedArray = New ArrayList
        Dim smsg As String = ""
        Try
            Dim iData As IDataObject = Clipboard.GetDataObject
            ' A clipboard holding, say, only an image fails this test. The message is set, the
            ' file is never written or read, and the user is told and False is returned.
            If iData Is Nothing OrElse iData.GetDataPresent(DataFormats.Text) = False Then
                smsg = "Clipboard contains other than text data." & smFeed & "(one Clipboard serves ALL copy functions)" & smFeed
            End If
        Catch ex As Exception
            smsg = ex.Message & smFeed
        End Try
        ' The clipboard text is first written to the copy file named by smUSCcopyfile, and the
        ' rows are then read back from that file.
        If smsg = "" AndAlso modDatafunGetClipboardAndSaveToPasteFile(smUSCcopyfile) Then
            alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Importing data")
        End If
        If alPastedArray.Count = 0 Then
            ' A clipboard error message takes priority; the "no records" text is used only when no
            ' error was recorded.
            If smsg = "" Then smsg = "No worksheet records were found on the clipboard." & smFeed
            qsubOK(smsg & modDocfunHowToPaste(), "Nothing to import")
            Return False
        End If
        Return True
    End Function

    Private Sub psubF2PrintAReport()
        alFormOptionArray = New ArrayList
        alFormOptionArray.Add("Trial Balance: records, calculations and subtotals by general ledger accounts.  Print and sort options")
        alFormOptionArray.Add("Journal Voucher and general ledger posting file (Change level of detail using File menu: " & mMenuF6.Text.Replace("&", "") & ")")
        ' U04 also offers the reports of its Report Options screen, from the company's Reports file.
        Dim alReports As New ArrayList
        ' Only U04 adds report choices, one per line of the company's Reports file. Each line's
        ' text before the first cmChar becomes the option title.
        If smAPPU = "U04" Then alReports = modDataFunReadAnyFile(samCompanies(0, 14), "Reports")
        For Each sReport As String In alReports
            alFormOptionArray.Add(Split(sReport, cmChar)(0))
        Next
        Dim sanswer As String = ModForm.qfunOptionBox(Me, smFeed & "Please double click desired report." & smFeed & smFeed & cmChar & "Report", "Report Selection", "C", "C", "", True)
        Me.Refresh()
        Dim iselect As Integer = -1
        ' The option box returns "C" on cancel. Otherwise the chosen zero-based index is passed
        ' back through smHelpDescription, which is cleared at once so it cannot leak into a later
        ' prompt.
        If sanswer <> "C" Then iselect = CInt(smHelpDescription)
        smHelpDescription = ""
        alFormOptionArray = New ArrayList
        Dim alGraphTemp As New ArrayList
        If alGraph.Count > 0 Then
            ' alGraph is moved aside while the report runs and put back afterwards, so a report
            ' cannot change the graph data of the screen.
            alGraphTemp.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        Select Case iselect
            Case 0
                psubPrintListView()
            Case 1
                oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
                qsubPBarStartoThread(Me, "Journal Voucher")
            Case Is > 1
                psubU04Reports(iselect - 1, Split(alReports(iselect - 2) & cmChar, cmChar))
        End Select
        alGraph = New ArrayList
        If alGraphTemp.Count > 0 Then alGraph.AddRange(alGraphTemp)
        imRVWidthReportNumber = 1
        ListView1.Focus()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' U04's report iReport (title and tasks in saReport) on its Report Options screen: the pasted
    ''' records, less the subtotal, skip and error rows, become the master file after the Default
    ''' record, and FormReportU04 reads them, calculates their days for its dates as U04 does, and
    ''' prints the journal voucher and writes the upload file.
    ''' </summary>
    Private Sub psubU04Reports(ByVal iReport As Integer, ByVal saReport() As String)
        imReportNumber = iReport
        samReports(0, 1) = saReport(0)
        samReports(0, 2) = saReport(1)
        ' Its printer and screen icons, as the System Menu offers them for a report title with no tags.
        smPrintOptions = " 1111"
        ' The master file starts with the default record, then takes only real records. Subtotal,
        ' grand total, SC/SD, SKIP and ERROR rows are left out.
        Dim alMaster As New ArrayList
        alMaster.Add(modfundataReturnADefaultRecord())
        For Each s As String In almRecords
            modUnpack(s)
            Select Case UCase(samRecord(1))
                Case "ST", "GT", "SC", "SD", "SKIP", "ERROR"
                Case Else
                    alMaster.Add(s)
            End Select
        Next
        modDatasubSaveAnyFile(sqFileMaster, "Master File", alMaster, True)
        ' The screen's cleanup empties almRecords and its Closing clears bEOM (set by the System
        ' Menu for U04): both are kept for the next report.
        Dim alPasted As ArrayList = almRecords
        Dim bEOMHold As Boolean = bEOM
        bmodU04CalculateActualDays = True
        ' bmodU04CalculateActualDays is True only while the report screen is open.
        qfunOpenAForm(Me, "REPORTSU04")
        bmodU04CalculateActualDays = False
        almRecords = alPasted
        bEOM = bEOMHold
    End Sub

    ''' <summary>
    ''' Builds the trial balance page in salPage: the first line, the title with page number, an
    ''' optional period note, an underline, the column headings, then one row per list item.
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
        imTitleLines = 4
        If iSecondPeriodMonths > 1 Then
            Dim smessage As String = "Calculation period spans " & iSecondPeriodMonths & " months.  Accumulated and Balances are ""as of"" ending month."
            MLVText = MLVText & smessage & smFeed
            salPage.Add(smessage)
            ' imTitleLines counts the heading lines: 4 normally, 5 when the period note is added.
            imTitleLines += 1
        End If
        salPage.Add("<Underline>")
        Dim iLast As Integer = ListView1.Columns.Count - 1
        ReDim RF(iLast)
        ReDim RD(iLast)
        For iCol As Integer = 0 To iLast
            ' The first column is laid out as "L16" and every other column as "R13". RD holds the
            ' current row's cell texts for modfunListViewJoin.
            If iCol = 0 Then RF(iCol) = "L16" Else RF(iCol) = "R13"
            RD(iCol) = Trim(ListView1.Columns(iCol).Text)
        Next
        salPage.Add(modfunListViewJoin("C"))
        For Each lvi As ListViewItem In ListView1.Items
            For iCol As Integer = 0 To iLast
                ' Rows with fewer sub-items than there are columns get blank cells, so every
                ' printed row has the same width.
                If iCol < lvi.SubItems.Count Then RD(iCol) = Trim(lvi.SubItems(iCol).Text) Else RD(iCol) = ""
            Next
            salPage.Add(modfunListViewJoin("Y"))
        Next
        Dim bReportPrinterHold As Boolean = bmReportPrinter
        Dim bLandscapeHold As Boolean = bmLandscape
        ' The viewer is forced to landscape with the report printer off. The user's two settings
        ' are restored once it closes.
        bmLandscape = True
        bmReportPrinter = False
        qfunOpenAForm(Me, "REPORTVIEW")
        bmReportPrinter = bReportPrinterHold
        bmLandscape = bLandscapeHold
        smFormReportViewSortStuff = ""
        smFormReportViewSalPageStuff = ""
        ' The page and column arrays are emptied after viewing so the next report starts from
        ' nothing.
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
    End Sub

    Private Sub psubF8ThreadSub()
        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        ' The voucher starts from a copy of the kept lines in alKeepJV1 and alkeepJV2, so those
        ' kept lists stay unchanged.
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
            ' Each allocation step runs only if the one before left imError at 0. Cost centers are
            ' read only when the methods were read without error.
            If imError = 0 Then modAllocateReadCostCenters()
            If imError = 0 Then
                bmDidAnyAllocationsOccur = False
                smJVLineDebits = ""
                almJVArray = modfunAllocateAllocate(almJVArray, False, True)
            End If
        End If
        ' imError is reset here, so an allocation error does not stop the voucher from being
        ' built.
        imError = 0
        salPage = New ArrayList
        ' Cancelling the progress bar at any stage skips the steps that follow, including saving
        ' the posting file.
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
    ''' Cross-field checks on the record unpacked in samRecord. Every failed rule adds a line, and
    ''' an empty result means the record passed. For example, Method "2" with field 7 equal to "0"
    ''' adds "... must be greater than 0 for Method 2."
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
        ' A nonzero field 19 needs field 18 filled. A blank or non-numeric field 19 passes.
        If IsNumeric(samRecord(19)) AndAlso CDec(samRecord(19)) <> 0 AndAlso Trim(samRecord(18)) = "" Then
            sError &= saFName(19) & " requires " & saFName(18) & "." & smFeed
        End If
        If Trim(samRecord(21)) <> "" AndAlso Trim(samRecord(3)) <> "" AndAlso modGetDate(samRecord(21), True) < modGetDate(samRecord(3), True) Then
            sError &= saFName(21) & " is earlier than " & saFName(3) & "." & smFeed
        End If
        Return sError
    End Function

    Private Function pfunRTB2Text() As String
        ' Clears RTB2 as a side effect and returns only the heading text for the results that
        ' follow.
        RTB2.Clear()
        Return "Import results:" & smFeed
    End Function

    Private Function pfunRTB2TextOnOpening() As String
        Return modfunVALRERELCopyFromRowText()
    End Function

    Private Function pfunRTB1Text() As String
        Dim str As String = cmBold & cmGreen & "File import screen for " & modfunUSCname(smUSCchoice) & smFeed
        str = str & cmItalic & cmFont08 & "(click F1 to enlarge this area)" & smFeed & smFeed
        str = str & cmBold & "Calculate from (include) date, Calculate TO (exclude) date" & smFeed
        str = str & "Set to the period for which recognition, accumulated and balances should be calculated; Days to calculate shows its days." & smFeed
        str = str & "     Records are calculated for the dates set when they are pasted or imported: after changing a date, paste or import them again." & smFeed & smFeed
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

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs)

        ' In totals-only mode, only the first row (index 0) can be opened; any other selected row
        ' ends the handler.
        If bDoTotalsOnly = True Then
            qsubGetListViewIndex(ListView1)
            If qIndex > 0 Then
                Exit Sub
            End If
        End If
        qsubGetListViewIndex(ListView1)
        Dim iInd = qIndex
        If iInd < 0 Then Exit Sub
        ' List rows match almRecords by index. A selection past the end of the records, or no
        ' selection at all, does nothing.
        If iInd >= almRecords.Count Then Exit Sub

        Try
            Dim bLoadForm As Boolean = True
            modUnpack(almRecords.Item(iInd))
            Select Case UCase(samRecord(1))
                ' Subtotal, grand total, SC/SD, SKIP and ERROR rows are not records, so they never
                ' open the calculator.
                Case "ST", "GT", "SC", "SD", "SKIP", "ERROR"
                    bLoadForm = False
            End Select

            If bLoadForm = True Then
                Dim sOldVALRERELChoice As String = smUSCchoice
                Dim bCont As Boolean = True
                ' The record's method in field 6 picks the calculator: "2" gives "6", "1" gives
                ' "7", and "3" or "7" gives "8" with calling menu "PPQ4". Any other value opens
                ' nothing, unless it starts with "6", which gives "7".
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
                            ' An empty method makes Substring throw. The error is caught and bCont
                            ' stays False.
                            If samRecord(6).Substring(0, 1) = "6" Then
                                smUSCchoice = "7"
                                bCont = True
                            End If
                        Catch ex As Exception
                        End Try

                End Select

                If bCont = True Then
                    Try
                        samRecord(13) = ""
                        samRecord(14) = ""
                        ' When the row has worksheet and row columns, fields 13 and 14 carry the
                        ' source worksheet and row into the calculator.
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

                    ' ibShortCount and alGraph are saved before the calculator opens and restored
                    ' after it closes, because the calculator can change them.
                    Dim iShortCount As Integer = ibShortCount
                    bCont = qfunOpenAForm(Me, "VALREREL")
                    ' As after the import and Reports: the list takes the keyboard back from the closed
                    ' schedule, so F2 and F3 are heard again.
                    ListView1.Focus()

                    ibShortCount = iShortCount

                    sUSCcallingMenu = ""

                    If alKeepGraph.Count > 0 Then
                        alGraph = New ArrayList
                        alGraph.AddRange(alKeepGraph)
                    Else
                        alGraph = New ArrayList
                    End If
                    imRVWidthReportNumber = 1
                    alModColorChangeFontsForTheseForms = New System.Collections.ArrayList
                    alModColorChangeFontsForTheseForms.Add(ListView1)
                    psubModColorSetFontSizes()
                End If

                ' The screen's own choice and working file names are restored whether or not the
                ' calculator was opened.
                smUSCchoice = sOldVALRERELChoice
                modsetVALRERELWorkingFileNames(smUSCchoice)
            End If

            ModForm.qsubMoveCursor(alMoveCursorArray)
            Cursor = Cursors.Default
        Catch
        End Try
        ' The cross-app flag is cleared after the Try, so it is reset even when an error was
        ' swallowed.
        bmUSCcrossapp = False
    End Sub
    Private Sub SetJVChoice_Click(sender As Object, e As EventArgs)
        psubAskJVOption()
    End Sub

    Private Sub SetTotalsOnly_Click(sender As Object, e As EventArgs)
        psubAskTotalsOnlyOption(0)
    End Sub


    ''' <summary>
    ''' The days calculated: from the DP1 date up to (not including) the "Calculate TO" date DP2, shown in
    ''' TboxCalcDays and returned. The same window is put in amCF as modCalculate counts actual days:
    ''' amCF(2) the first day, amCF(1) the last day included (the day before DP2).
    ''' </summary>
    Private Function pfunAssignDays() As Integer
        ' Dates have no time part, so TotalDays is whole. A DP1 on the 1st of a 31-day month and a
        ' DP2 on the 1st of the next month give 31.
        Dim iDays As Integer = CInt((DP2.Value.Date - DP1.Value.Date).TotalDays)
        TboxCalcDays.Text = CStr(iDays)
        ' ReDim Preserve keeps the existing amCF values while making sure indexes up to 14 exist.
        ReDim Preserve amCF(14)
        amCF(2) = ChangeDateToMDY(DP1.Value.Date)
        amCF(1) = ChangeDateToMDY(DP2.Value.Date.AddDays(-1))
        Return iDays
    End Function

End Class
