' Imports bond or issue-cost rows that are pasted from the clipboard or read from a file, and has
' a worker thread fill ListView1 with the calculated schedule. Afterwards the user can print, copy
' or graph the schedule, or build accounting reports, a journal voucher and a posting file from
' almRecords. Function keys and their clickable labels go through one key handler and one mouse
' handler to the psub routines. Shared state such as alGraph, smUSCchoice and the working file
' names is saved and restored around every child form. alReDoArray lets a change in the month
' count replay the import through btnSecondPass_Click into psubF6 with bTheyPasted off.
Option Strict Off
Option Explicit On

Imports System.Threading

Partial Public Class FormVALREREL72IssueCostsVALREREL574

    Public Sub New()
        ' The base form is constructed before InitializeComponent, so the designer controls exist
        ' by the time the Load handler reads and rearranges them.
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub FormVALREREL72IssueCostsVALREREL574_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The caption comes from column 4 of the company table row for the current company. The
        ' journal code later saves and restores row 0 of that same column around its worker
        ' thread.
        Me.Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)

        ' salPage briefly holds every top-level control so qsubSetControls can walk them. It is
        ' then replaced with an empty list because the same shared list is the page buffer used
        ' later by copy, print and allocation output.
        salPage = New ArrayList
        salPage.AddRange(Me.Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        ' The screens panel is pinned to the form's top-left corner before the blue fade is
        ' painted onto it.
        With PanelScreens
            .Top = 0 : .Left = 0
        End With
        psubModColorBlueFade(Me, PanelScreens)

        ' alMLVColumnNames starts empty here. The print thread and the report builder refill it
        ' and empty it again when they finish.
        alMLVColumnNames = New ArrayList
        With Panel1
            ' Panel1 is stretched from its current top down to 4 pixels above iMyFormHeight, the
            ' form height set up by the sizing call above.
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With
        ' The F9 label shows only when the allocation option is on. Both input handlers and
        ' psubF9LoadSetupEditPMethods check this visibility, so hiding the label turns F9 off
        ' everywhere.
        LabelF9.Visible = bmAllocate

        ' alMoveCursorArray lists the function-key labels in display order. Every action ends by
        ' passing it to qsubMoveCursor, and the loop below sets up each label with its own trimmed
        ' text.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1) : .Add(LabelF2) : .Add(LabelF3) : .Add(LabelF4) : .Add(LabelF5)
            .Add(LabelF6) : .Add(LabelF7) : .Add(LabelF8) : .Add(LabelF9) : .Add(LabelF11)
        End With
        ' F11 starts hidden. psubF6 shows it again only when an import yields more than one record
        ' under choice 13, 40 or 44.
        LabelF11.Visible = False
        Dim i As Integer, Lbl As Label
        For i = 0 To alMoveCursorArray.Count - 1
            Lbl = alMoveCursorArray.Item(i)
            modLabelInit(Lbl, 0, True, Trim(Lbl.Text), "", True)
        Next i
        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(LabelF2, " Click to preview and print the schedule. ")
            .SetToolTip(LabelF3, " Click to copy the schedule for pasting elsewhere, such as Excel. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
            .SetToolTip(LabelF5, " Click to view required column layout and cell values. ")
            .SetToolTip(LabelF6, " Click when ready to paste data. ")
            .SetToolTip(LabelF7, " Click to open an Excel file. ")
            .SetToolTip(LabelF8, " Click to select from a list of available reports. ")
            .SetToolTip(LabelF9, " Click to edit Allocation Methods and cost/revenue centers. ")
            .SetToolTip(LabelF11, " Click to open the Graph screen. ")
            .SetToolTip(DP1, " Click dropdown to set Processing Month. ")
            .SetToolTip(TboxCopyRow, " Set to the first row number being copied from the spreadsheet. ")
            ' The copy-row label reuses the text box's tooltip, so hovering over either one
            ' explains the same setting.
            .SetToolTip(LabelCopyRow, ToolTip1.GetToolTip(TboxCopyRow))
        End With

        ' Rows 1 to 4 of the totals tables are debt, costs, premium and discount; columns 0 (count)
        ' to 19 hold the amounts the import adds up.
        imatrixrows = 4 : imatrixcount = 19
        ' ReDim zeroes all four tables, which share the shape 0 to 4 by 0 to 19. The display
        ' routines read and clear dDebtTotals for subgroups, dGroupTotals for groups and dtotals
        ' for the file. Row 0 is never shown.
        ReDim dRecordTotals(imatrixrows, imatrixcount)
        ReDim dDebtTotals(imatrixrows, imatrixcount)
        ReDim dGroupTotals(imatrixrows, imatrixcount)
        ReDim dtotals(imatrixrows, imatrixcount)
        ' alIDindex runs parallel to the ListView1 rows. Each entry holds either a record's index
        ' in almRecords as text, or "RH" or "Group" for heading and total rows. The double-click
        ' handler relies on that marker.
        alIDindex = New ArrayList

        ' The menu is built before psubInitialize, which fills the month and quick-date lists.
        ' Because bIAmLoaded is still False at that point, psubInitialize also loads the saved
        ' column widths for report 25.
        psubMyMainMenu()
        psubInitialize()

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ' Failure to maximize is ignored so that loading still completes.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try
        Label1.Visible = False
        ' bIAmLoaded is raised only once setup is done. psubCalculateMonths returns at once while
        ' it is False, so no recalculation can start during loading.
        bIAmLoaded = True
        Me.Cursor = Cursors.Default

        ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub

    Private Sub FormJournalPaste_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Under Option Strict Off, assigning the Keys value to smKeyDown stores its numeric text.
        ' Each Case below compares against CStr of the same Keys member, so the two sides always
        ' match in form.
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case CStr(Keys.Escape) : psubEscape()
            Case CStr(Keys.F1) : psubF1()
            ' Every function key acts only while its label is visible. The keyboard therefore
            ' offers exactly the actions shown on screen, such as print and copy, which appear
            ' only after a successful import.
            Case CStr(Keys.F2) : If LabelF2.Visible Then btnf2_Click(sender, New System.EventArgs)
            Case CStr(Keys.F3) : If LabelF3.Visible Then btnf3_Click(sender, New System.EventArgs)
            ' Ctrl+C acts like F3 and copies the list.
            Case CStr(Keys.C)
                ' A plain C press does nothing. The copy runs only while Control is held and the
                ' F3 label is showing.
                If (ModifierKeys And Keys.Control) = Keys.Control AndAlso LabelF3.Visible Then btnf3_Click(sender, New System.EventArgs)
            Case CStr(Keys.F4) : If LabelF4.Visible Then btnEscape_Click(sender, New System.EventArgs)
            Case CStr(Keys.F5) : If LabelF5.Visible Then btnf5_Click(sender, New System.EventArgs)
            Case CStr(Keys.F6) : If LabelF6.Visible Then btnf6_Click(sender, New System.EventArgs)
            ' Ctrl+V acts like F6 and pastes.
            Case CStr(Keys.V)
                If (ModifierKeys And Keys.Control) = Keys.Control AndAlso LabelF6.Visible Then btnf6_Click(sender, New System.EventArgs)
            Case CStr(Keys.F7) : If LabelF7.Visible Then btnf7_Click(sender, New System.EventArgs)
            Case CStr(Keys.F8) : If LabelF8.Visible Then btnf8_Click(sender, New System.EventArgs)
            ' F9 calls the setup routine directly. That routine checks the label's visibility
            ' again before doing anything.
            Case CStr(Keys.F9) : If LabelF9.Visible Then psubF9LoadSetupEditPMethods()
            Case CStr(Keys.F11) : If LabelF11.Visible Then btnf11_Click(sender, New System.EventArgs)
        End Select
    End Sub

    Private Sub LabelFKeys_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp, LabelF2.MouseUp, LabelF3.MouseUp, LabelF4.MouseUp, LabelF5.MouseUp, LabelF6.MouseUp, LabelF7.MouseUp, LabelF8.MouseUp, LabelF9.MouseUp, LabelF11.MouseUp
        ' Only the left mouse button acts. The sender's identity picks the action, and the F4
        ' label maps to the same close routine as Escape.
        If e.Button <> MouseButtons.Left Then Exit Sub
        Select Case True
            Case sender Is LabelF1 : btnf1_Click(sender, New System.EventArgs)
            Case sender Is LabelF2 : btnf2_Click(sender, New System.EventArgs)
            Case sender Is LabelF3 : btnf3_Click(sender, New System.EventArgs)
            Case sender Is LabelF4 : btnEscape_Click(sender, New System.EventArgs)
            Case sender Is LabelF5 : btnf5_Click(sender, New System.EventArgs)
            Case sender Is LabelF6 : btnf6_Click(sender, New System.EventArgs)
            Case sender Is LabelF7 : btnf7_Click(sender, New System.EventArgs)
            Case sender Is LabelF8 : btnf8_Click(sender, New System.EventArgs)
            Case sender Is LabelF9 : psubF9LoadSetupEditPMethods()
            Case sender Is LabelF11 : btnf11_Click(sender, New System.EventArgs)
        End Select
    End Sub

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Closing the form raises the Closed event, which saves column widths and input presets
        ' before the shared record lists are emptied.
        psubEscape()
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF1()
    End Sub

    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' psubF7 either opens a file for viewing or imports it straight into psubF6, depending on
        ' the spreadsheet and import permissions.
        psubF7()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Both the Print Preferences and Bond Settings menu entries end up here.
        psubPrintPrefs()
    End Sub

    Private Sub btnf2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' alGraph is set aside while the report prints and put back afterward.
        Dim alGraphSave As New ArrayList
        ' A copy is taken only when alGraph has rows. The print runs against an empty alGraph.
        If alGraph.Count > 0 Then
            alGraphSave.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        ' The width selector goes back to 1 after printing so that later list views use the basic
        ' schedule widths, not the report's.
        psubPrintListView(True) : imRVWidthReportNumber = 1
        ' alGraph is replaced unconditionally, so anything the report put into it is discarded
        ' before the saved graph rows are put back.
        alGraph = New ArrayList
        If alGraphSave.Count > 0 Then alGraph.AddRange(alGraphSave)
    End Sub

    Private Sub btnf8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The graph rows are set aside the same way as for F2. The Accounting Reports menu item
        ' also reaches this handler.
        Dim alGraphSave As New ArrayList
        If alGraph.Count > 0 Then
            alGraphSave.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        ' psubF8PrintJournal runs the report selection, the report thread and all flag resets.
        ' Only the width selector is reset here as well.
        psubF8PrintJournal() : imRVWidthReportNumber = 1
        ' The list takes the keyboard back from the closed reports, so F8 and F3 are heard again.
        ListView1.Focus()
        alGraph = New ArrayList
        If alGraphSave.Count > 0 Then alGraph.AddRange(alGraphSave)
    End Sub

    Private Sub btnf5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' F5 shows the pictures of the import column layouts.
        qfunOpenAForm(Me, "USCLAYOUTS") : ModForm.qsubMoveCursor(alMoveCursorArray) : Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Pasting and file import both end in psubF6. btnSecondPass_Click also calls this handler
        ' to replay an import with a new month count.
        psubF6()
    End Sub

    Private Sub btnf11_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The visibility check matters because the Graph menu item routes here too, even when the
        ' label is hidden.
        If LabelF11.Visible = True Then
            psubF11()
        End If
    End Sub

    Private Sub btnf3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' psubCopyListView copies the whole schedule to the clipboard and, on the desktop, to a
        ' tab-delimited file.
        psubCopyListView()
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The marketing form is shown modally and disposed as soon as it closes.
        Dim obj As New FormMarketingRTB
        obj.ShowDialog(Me)
        obj.Dispose()
    End Sub

    Private Sub FormVALREREL72IssueCostsVALREREL574_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' The widths are saved under report number 1, the basic schedule layout. psubSaveInputData
        ' then writes the radio-button and row-number choices to the presets file.
        imRVWidthReportNumber = 1
        modLVsubReopenAndSaveReportWidths(1, ListView1)
        psubSaveInputData()
        ' The shared lists are emptied so the next opening of this screen starts with no records.
        alMLVColumnNames = New ArrayList : almMethods = New ArrayList
        almRecords = New ArrayList : alFASBErrors = New ArrayList
    End Sub

    ''' <summary>
    ''' Double-click on a record row opens the one-bond calculator with that record (header and
    ''' blank rows are skipped); the screen's choice code is put back afterwards.
    ''' </summary>

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ' qsubGetListViewIndex leaves the selected row's position in qIndex, which is used to look
        ' up the parallel entry in alIDindex.
        qsubGetListViewIndex(ListView1)
        Dim iIndex As Integer = qIndex
        Try
            ' The Try covers a row with no alIDindex entry and an entry that is not numeric.
            ' Either case simply ends the handler, as do heading and total rows.
            If CStr(alIDindex.Item(iIndex)) = "RH" Or CStr(alIDindex.Item(iIndex)) = "Group" Then Exit Sub
            iIndex = CInt(alIDindex.Item(iIndex))
        Catch
            Exit Sub
        End Try
        ' The range check keeps a stale index from reaching almRecords, for example after the
        ' records list was emptied by a new import.
        If iIndex < 0 OrElse iIndex >= almRecords.Count Then Exit Sub
        ' The current choice is saved so the catch path and the normal path can both restore it,
        ' along with its working file names.
        Dim sPriorID As String = smUSCchoice
        Try
            ' The packed record is unpacked into the shared samRecord fields before the choice
            ' changes to "71" and its file names are set.
            modUnpack(CStr(almRecords.Item(iIndex)))
            smUSCchoice = "71"
            modsetVALRERELWorkingFileNames(smUSCchoice)
            ' bmUSCcrossapp is True only while this call runs. It is cleared at the end whether or
            ' not opening the form succeeded.
            bmUSCcrossapp = True
            Dim alGraphSave As New ArrayList
            ' Both statements after Then belong to the single-line If, so alGraph is replaced only
            ' when it had rows to save.
            If alGraph.Count > 0 Then alGraphSave.AddRange(alGraph) : alGraph = New ArrayList
            qfunOpenAForm(Me, "VALREREL")
            ' The list takes the keyboard back from the closed schedule, so F8 and F3 are heard again.
            ListView1.Focus()
            alGraph = New ArrayList
            If alGraphSave.Count > 0 Then alGraph.AddRange(alGraphSave)
            ' Putting back the prior choice and file names makes later imports, reports and saves
            ' on this screen use their own files again.
            smUSCchoice = sPriorID
            modsetVALRERELWorkingFileNames(smUSCchoice)
            imRVWidthReportNumber = 1
            ' Font sizes are reapplied to ListView1 after the child form closes, since that form
            ' may change the shared font list.
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(ListView1)
            psubModColorSetFontSizes()
            ModForm.qsubMoveCursor(alMoveCursorArray)
            Me.Cursor = Cursors.Default
        Catch
            ' On any failure the choice and file names are still restored. The flag reset after
            ' the Try covers both paths.
            smUSCchoice = sPriorID
            modsetVALRERELWorkingFileNames(smUSCchoice)
        End Try
        bmUSCcrossapp = False
    End Sub


    Private Sub psubEscape()
        ' Closing goes through the Closed handler, so Escape, F4 and the Exit menu all save
        ' presets and widths the same way.
        Me.Close()
    End Sub


    Private Sub psubF1()
        ' The help text is rebuilt on every press, so it reflects the current flags and label
        ' captions, not those from when the form opened.
        Me.Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp(pfunRTB1Text())
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub


    Private Function pfunRTB1Text() As String
        Dim sRTB1 As String

        ' Each paragraph starts with markup constants such as cmBold or cmGreen and ends with
        ' smFeed. psubModDocCreateRichTextBox and qsubQuickHelp read those markers when they
        ' render the text.
        sRTB1 = moddata.cmBold & moddata.cmGreen & ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & moddata.smFeed
        sRTB1 &= moddata.cmItalic & moddata.cmFont08 & "(click F1 to enlarge this area)" & moddata.smFeed

        ' Startup text is added only for a licensed, non-marketing run. bmUSCisHotKeyStart is
        ' forced True while that text is built and then put back, so the flag's prior value
        ' survives.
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

        ' The spreadsheet how-to appears only when no spreadsheet program was detected, because
        ' the F7 section below covers the other case.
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

        ' The demo section needs bShortFile. Its first steps differ between desktop users with a
        ' spreadsheet program and everyone else.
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

            ' The demo note quotes ibShortCount, the import limit in force for short files, so the
            ' text follows whatever limit is set.
            sRTB1 &= "      Note:" & moddata.smFeed & _
                "      The demo is a live version of the software restricted to an import maximum of " & _
                moddata.ibShortCount & " bonds." & moddata.smFeed & _
                "      Additional bonds may be added to a worksheet." & moddata.smFeed & _
                "      Par must range between $10,000,000 and $15,000,000." & moddata.smFeed


            ' The allocation hint appears only when the allocation option is on, matching the F9
            ' label's visibility.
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

        ' The F7 section appears only on the desktop, with a spreadsheet program present and
        ' outside marketing mode, which is when the F7 file dialog is useful.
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

        ' The F6 caption is read from the label itself, so the help text matches whatever the
        ' label currently says.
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

        ' The trial balance and journal lines are left out while VALREREL53 is active, matching
        ' the reduced Reports menu built for that case.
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

        ' The month-count advice depends on the accounting mode: the default-of-1 note without
        ' cost basis, and a cash-basis caution with it.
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

        ' The copy-from-row text is included only when that text box is visible. psubInitialize
        ' hides it at open.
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

        ' The effective interest rate text comes from the shared documentation function under key
        ' "F02".
        sRTB1 &= moddata.cmBold & "EIR  Effective Interest Rate" & moddata.smFeed & _
            PfunModVALRERELDocF("F02")


        sRTB1 &= moddata.smFeed

        sRTB1 &= pfunModDocFASBIncludeFutureBegin()

        sRTB1 &= moddata.cmBold & "Display Premium as negative" & moddata.smFeed & _
          "Both premium and discount recognition are normally positive values." & moddata.smFeed & _
          "     For bond purchasers, it can be helpful to see Premium recognition as a negative in order to more easily distinguish between Premiums and Discounts." & moddata.smFeed & _
          "Note:  Recap and total rows always show Recognition column amount as Discount minus Premium." & moddata.smFeed
        sRTB1 &= moddata.smFeed

        ' The "Discount - OID" column note is left out while issue costs are being processed.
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

        ' The red-column call-price example appears only without cost-basis accounting.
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

    Private Sub psubCopyListView()

        ' The wait cursor is set before the copy and put back to default at the end, even when an
        ' error is reported.
        Me.Cursor = Cursors.WaitCursor

        Dim sMsg As String = "The report can be copied in its current format or columns and rows can be switched." & smFeed
        sMsg &= smFeed
        sMsg &= "Yes = Current format" & smFeed
        sMsg &= "No  = Switch columns and rows" & smFeed
        sMsg &= smFeed

        ' With sAns set to "Y", the current-format copy is made. "N" would switch columns and
        ' rows, and "C" would skip the copy.
        Dim sAns As String = "Y"

        Me.Refresh()


        If sAns <> "C" Then

            qsubDoing(True, "Copying schedule")

            Me.Cursor = Cursors.WaitCursor

            ' salPage is reset before the copy fills it. Its row count is what the completion
            ' message reports.
            salPage = New ArrayList

            If sAns = "Y" Then

                'current
                salPage = modfunListViewCopyRegular(ListView1, False)

            Else

                'switched
                salPage = modfunListViewCopySwitch(ListView1, 2, False)

            End If 'sAns = "Y"

            bLVwasCopied = False

            ' bLVwasCopied is set True only when the schedule has more than 30 rows. It is reset
            ' to False on every copy.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True

            End If 'ListView1.Items.Count > 30

            Try

                ' On the desktop the rows are saved to smUSCcopyfile and the clipboard is then
                ' loaded from that file. On the web neither happens, but the message is still
                ' built from salPage.
                If bmWeb = False Then
                    modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                    qsubSetDataObjectFromAFile(smUSCcopyfile)
                End If 'bmWeb = False

                Dim iCount As Integer = salPage.Count

                ' modfunPlural picks the singular or plural wording. For example, 42 rows give "42
                ' rows were copied...".
                sMsg = iCount & modfunPlural(iCount, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sMsg &= modDocfunHowToPaste()
                sMsg &= smFeed
                sMsg &= "The same data was also saved in this tab delimited file:" & smFeed
                sMsg &= ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                sMsg &= smFeed
                sMsg &= smFeed

                qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "Copy complete")

            Catch ex As Exception

                ' Any failure in saving or loading the clipboard is reported with both the error
                ' description and the exception text. The progress panel is still closed
                ' afterwards.
                qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")

            End Try

            qsubDoing(False, "")

        End If 'sAns <> "C"

        salPage = New ArrayList 'clear this as we can consume a lot of memory

        ' The list takes the keyboard back from the copy's note, so F8 and F3 are heard again.
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)

        Me.Cursor = Cursors.Default

    End Sub 'psubCopyListView

    Private Sub psubF11()

        Me.Cursor = Cursors.WaitCursor

        Dim imRecord As Integer = 0
        Dim alGraphInput As ArrayList
        Dim FormGrInput As Form
        Dim i As Integer
        Dim j As Integer
        Dim imReportLine As Integer = 0
        Dim Group() As Double

        ' The progress bar list is reset before the bar is scaled to the record count below.
        psubInitializealProgressBar()

        imGraphInputLV2Highlight = 4
        '   just set this so ctrl-F11 wont come up

        If alGraph.Count = 0 Then

            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)

            Dim smText As String = ""

            Select Case smUSCchoice
                Case "13", "40", "44"

                    '   C  Maturity Month                       ml mm  aoCl Number 7  MMxxxxxxxxxllllllllllllllllllxxxxxxxxxxxxxxxxRRRRRRRRRRRRRRx
                    smText = "C"
                    ' Fields are joined with cmChar. Inside the first field, the descriptive
                    ' headings are separated by backslashes, matching the backslash-joined values
                    ' on each record line.
                    smText = smText & cmChar & "Maturity Month"
                    smText = smText & "\" & "Begin Month"
                    smText = smText & "\" & "PD  Premium or Discount code"
                    If bmVALREREL53IsActive = False Then
                        smText = smText & "\" & "GL Income Account"
                        smText = smText & "\" & "GL Expense Account"
                        smText = smText & "\" & "Net Income/Expense"
                        smText = smText & "\" & "GL Liability Account"
                        smText = smText & "\" & "GL Asset Account"
                        smText = smText & "\" & "Net Liability/Asset"
                    Else
                        smText = smText & "\" & "N/A - General ledger module Income Account"
                        smText = smText & "\" & "N/A - General ledger module Expense Account"
                        smText = smText & "\" & "N/A - General ledger module Net Income/Expense"
                        smText = smText & "\" & "N/A - General ledger module Liability Account"
                        smText = smText & "\" & "N/A - General ledger module Asset Account"
                        smText = smText & "\" & "N/A - General ledger module Net Liability/Asset"
                    End If
                    smText = smText & "\" & "ID Record"
                    smText = smText & "\" & "Coupon Rate"
                    smText = smText & "\" & "Effective (EIR) Rate"
                    smText = smText & "\" & "Coupon Rate, rounded .25"
                    smText = smText & "\" & "Effective (EIR) Rate, rounded .25"
                    '   us53. Schg rh group, then group. Need an input value, Maturity Year, for the group id of 4.
                    If bmVALREREL53IsActive = False Then
                        smText = smText & "\" & "RH-Row Headger Group"
                    Else
                        smText = smText & "\" & "N/A - General ledger module RH Group"
                    End If
                    smText = smText & "\" & "Group"
                    smText = smText & "\" & "Maturity year"
                    smText = smText & cmChar & "Desc" & cmChar & "Count"
                    ' The amount headings reuse the current ListView1 column texts, so the graph
                    ' labels carry the calculated month.
                    smText = smText & cmChar & ListView1.Columns(1).Text
                    ' The heading of column 2 (the month) must be at least 6 characters long or
                    ' Substring throws. Its first 6 characters prefix several headings below.
                    Dim sPText As String = ListView1.Columns(2).Text.Substring(0, 6)
                    If iSecondPeriodMonths > 1 Then
                        smText = smText & cmChar & ListView1.Columns(2).Text
                    Else
                        smText = smText & cmChar & sPText & " Inc/Exp"
                    End If
                    smText = smText & cmChar & sPText & " Accumulated"
                    smText = smText & cmChar & sPText & saFName(26)
                    smText = smText & cmChar & ListView1.Columns(4).Text
                    smText = smText & cmChar & sPText & "CostBasis"
                    smText = smText & cmChar & "$Weighted Coupon Rate"
                    smText = smText & cmChar & "$Weighted EIR"

                    alGraph.Add(smText)

                    ' Group(1) to Group(8) collect the sums for the eight amount columns in the
                    ' order of the loop below. Group(0) is not used.
                    ReDim Group(8)

                    Dim sText As String

                    For imRecord = 0 To almRecords.Count - 1

                        ' The single-pass inner loop lets Exit For skip the current record without
                        ' leaving the record loop.
                        For imReportLine = 1 To 1

                            If ((imRecord + 1) Mod 50) = 0 Then
                                ' The progress bar moves every 50 records. For example, record
                                ' index 49 is the 50th record.
                                psubmodLVUpdatePbar(2, "", imRecord, 1)
                            End If

                            modUnpack(almRecords(imRecord))

                            ' With RB9 checked, records whose begin month is later than the
                            ' amortize-thru date are left out of the detail rows and of the T
                            ' line's count below.
                            If RB9.Checked AndAlso _
                                    modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                                Exit For
                            End If

                            smText = "1"

                            '   maturity month

                            sText = samRecord(22)
                            ' The maturity date comes from samRecord(22) by default. A non-blank
                            ' samRecord(43) replaces it, and a non-blank samRecord(31) wins over
                            ' both.
                            If Not Trim(samRecord(43)) = "" Then
                                sText = samRecord(43)
                            End If
                            If Not Trim(samRecord(31)) = "" Then
                                sText = Trim(samRecord(31))
                            End If
                            ' sText2 keeps the raw date because sText is reformatted next. The
                            ' maturity year at the end of the line is cut from sText2.
                            Dim sText2 = sText
                            If Not sText = "" Then
                                ' The date is read as MM?DD?YYYY. For "03/15/2030", Substring(6,
                                ' 4) gives "2030" and Substring(0, 2) gives "03", producing
                                ' "2030-03 " followed by the month text.
                                sText = sText.Substring(6, 4) & "-" & sText.Substring(0, 2) & " " & modFunGetAlphaMonth(sText)
                            Else
                                sText = "<blank value>"
                            End If

                            smText = smText & cmChar & sText

                            '   begin month

                            sText = samRecord(3)
                            If Not sText = "" Then
                                sText = sText.Substring(6, 4) & "-" & sText.Substring(0, 2) & " " & modFunGetAlphaMonth(sText)
                            Else
                                sText = "<blank value>"
                            End If
                            smText = smText & "\" & sText '   begin month
                            smText = smText & "\" & UCase(samRecord(6))  '   PD

                            ' For a "D" code, samRecord(9) goes under the income heading and
                            ' samRecord(10) under the liability heading, with SKIP in the expense
                            ' and asset slots. Any other code puts them under expense and asset
                            ' instead.
                            If UCase(samRecord(6)) = "D" Then
                                smText = smText & "\" & samRecord(9)    '   gl income acct
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & "Net Income"
                                smText = smText & "\" & samRecord(10)    '   gl asset
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & "Net Liability"
                            Else
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & samRecord(9)    '   gl income acct
                                smText = smText & "\" & "Net Expense"
                                smText = smText & "\" & "SKIP"
                                smText = smText & "\" & samRecord(10)    '   gl asset
                                smText = smText & "\" & "Net Asset"
                            End If

                            ' In heading order, these values fill ID Record, Coupon Rate, EIR, the
                            ' two blank rounded rates, the RH group, Group and the maturity year.
                            ' For example, samRecord(30) lands under ID Record.
                            smText = smText & "\" & samRecord(30)      '   group
                            '   row header group
                            smText = smText & "\" & samRecord(1)    '   rec
                            smText = smText & "\" & samRecord(16)    '   prm
                            smText = smText & "\" & ""    '   prm
                            smText = smText & "\" & ""    '   prm
                            smText = smText & "\" & samRecord(32)      '   group
                            smText = smText & "\" & samRecord(41)   '   YY
                            '   mat year
                            smText = smText & "\" & If(sText2 = "", "<blank value>", sText2.Substring(6, 4))

                            ' The first cmChar opens an empty Desc field and the second carries a
                            ' count of "1", matching the "Desc" and "Count" headings.
                            smText = smText & cmChar
                            smText = smText & cmChar & "1"

                            '   accumulate sum 
                            Dim c As Decimal = 1
                            If UCase(samRecord(6)) = "D" Then
                                c = -1
                            End If

                            Dim v As Integer

                            v = 0
                            ' The loop maps Group slots to record fields: 1 to 8, 2 to 24, 3 to
                            ' 25, 4 to 26, 5 to 42, 6 to 29, 7 to 1 and 8 to 16. Slots 5, 7 and 8
                            ' keep their sign whatever the code.
                            For i = 1 To UBound(Group)
                                '   group amount fields
                                Dim DoMinusOne As Boolean = True
                                Select Case i

                                    Case 1
                                        '   income
                                        v = 8
                                    Case 2
                                        '   amort
                                        v = 24

                                    Case 3
                                        '   accrual
                                        v = 25

                                    Case 4
                                        '   accu amort
                                        v = 26

                                    Case 5
                                        '   extension
                                        v = 42
                                        DoMinusOne = False

                                    Case 6
                                        '   cost basis
                                        v = 29

                                    Case 7
                                        '   col rate%
                                        v = 1
                                        DoMinusOne = False

                                    Case 8
                                        '   eir rate%
                                        v = 16
                                        DoMinusOne = False

                                End Select

                                Select Case i
                                    '   col rate
                                    '   eir rate
                                    Case 7, 8
                                        ' The rates are written as stored, without formatting, and
                                        ' their raw values are added into Group(7) and Group(8).
                                        smText = smText & cmChar & samRecord(v)
                                        Group(i) = Group(i) + CDbl(samRecord(v))

                                    Case Else
                                        If DoMinusOne Then
                                            smText = smText & cmChar & Format(CDec(samRecord(v)) * c, "#,##0.00")
                                            Group(i) = Group(i) + CDbl(CDec(samRecord(v)) * c)
                                        Else
                                            smText = smText & cmChar & Format(CDec(samRecord(v)), "#,##0.00")
                                            Group(i) = Group(i) + CDbl(CDec(samRecord(v)))
                                        End If
                                End Select

                            Next

                            alGraph.Add(smText)

                        Next imReportLine

                    Next imRecord

                    ' The count is every line after the "C" heading. For example, 40 records with
                    ' 3 skipped by RB9 leave 37 detail lines, so the T line reads 37.
                    smText = "T" & cmChar & cmChar & cmChar & (alGraph.Count - 1)

                    Dim Ubnd As Integer
                    Ubnd = UBound(Group)
                    For i = 1 To Ubnd
                        Select Case i
                            Case 7, 8
                                ' The rate sums are written with five decimals and the money sums
                                ' with thousands separators, matching the detail formats above.
                                smText = smText & cmChar & Format(Group(i), "#0.00000")
                            Case Else
                                smText = smText & cmChar & Format(Group(i), "#,##0.00")
                        End Select
                    Next

                    alGraph.Add(smText)

                    imGraphInputLV2Highlight = 4

                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)

            End Select

        End If

        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)

        '   even though we are leaving this alone (this data cannot
        '   have column headings in Excel mode), we preserve this data
        '   from being modified

        alGraphInput = New ArrayList
        ' alGraphInput keeps a copy so that whatever the graph form does to alGraph is undone in
        ' the Finally block.
        alGraphInput.AddRange(alGraph)

        ' These two flags tell the graph form which data family it is showing. The Finally block
        ' sets them back to their prior values.
        bmGraphIsTHRIFTYPstuff = False
        bmGraphisFASBBondsLoans = True

        bmGraphCountIsZero = False

        FormGrInput = New FormGraphInput()

        Try
            FormGrInput.ShowDialog(Me)
        Catch ex As Exception
            Dim i1 As Integer = alGraph.Count
            Dim s As String = ex.ToString & smFeed
        Finally
            ' The Finally block always disposes the form, hides the graph progress box and
            ' restores alGraph, whether the dialog closed normally or threw.
            FormGrInput.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)

            qBoxGraph.Visible = False
            bmGraphisFASBBondsLoans = False
            bmGraphIsTHRIFTYPstuff = True
            Try
                alGraph = New ArrayList
                alGraph.AddRange(alGraphInput)
                '   reset to original
            Catch ex As Exception
                ' If alGraph cannot be restored, the F6 label is hidden so no new paste starts
                ' from a broken state.
                LabelF6.Visible = False
            End Try
            smHelpDescription = ""
            imError = 0
        End Try

        Try
            ' Progress bar cleanup is wrapped on its own, so a failure there cannot stop the
            ' cursor and font resets below.
            psubmodLVUpdatePbar(3, "", 0, 0)
            alProgressBar = New ArrayList
        Catch ex As Exception
        End Try

        imRVWidthReportNumber = 1

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub psubF6()
        'import

        alIDindex = New ArrayList
        alIDNumbers = New ArrayList
        bFirstRowPastedOkay = False
        almRecords = New ArrayList
        sImportHeader = ""

        iMatured = 0 'this is mainly to keep it from being greater than 1 erroneously
        iMaturedEarly = 0

        If bTheyPasted = True Then

            bErrorWithImport = False

            ' The year-to-date flag survives only under cost basis when smDate's month is not
            ' January and DP1 shows smDate's month and year. In that case DP1 moves to January 1.
            ' For example, smDate "06/10/2025" with DP1 in June 2025 sets DP1 to "01/01/2025".
            If bmCostBasisAccounting Then
                If bCostBasisInitialFileImportGenerateYTD Then
                    If CInt(smDate.Substring(0, 2)) <> 1 Then
                        If CInt(smDate.Substring(6, 4)) = DP1.Value.Year Then
                            If CInt(smDate.Substring(0, 2)) = DP1.Value.Month Then
                                DP1.Value = modGetDate("01/01/" & smDate.Substring(6, 4), True)
                            Else
                                bCostBasisInitialFileImportGenerateYTD = False
                            End If
                        Else
                            bCostBasisInitialFileImportGenerateYTD = False
                        End If
                    Else
                        bCostBasisInitialFileImportGenerateYTD = False
                    End If
                Else
                    bCostBasisInitialFileImportGenerateYTD = False

                End If 'bCostBasisInitialFileImportGenerateYTD
            Else
                bCostBasisInitialFileImportGenerateYTD = False
            End If 'bmCostBasisAccounting Then

            ' The paydown, rate-change and increase lists are emptied so events from the previous
            ' paste cannot apply to the new rows.
            alFASBLoanPaydownNumbers = New ArrayList
            alFASBLoanPaydownAmounts = New ArrayList
            alFASBLoanRateChangeNumbers = New ArrayList
            alFASBLoanRateChangeRates = New ArrayList
            alFASBLoanIncreaseNumbers = New ArrayList
            alFASBLoanIncreaseAmounts = New ArrayList

            alFASBUSCPar2PaydownNumbers = New ArrayList
            alFASBUSCPar2PaydownAmounts = New ArrayList
            alFASBUSCPar2RateChangeNumbers = New ArrayList
            alFASBUSCPar2RateChangeRates = New ArrayList

            bDoingIssueCosts = False ' set upor each pass so we dont cross perform
            alReDoArray = New ArrayList

            ' bIAmLoaded is lowered while the month count returns to "1". psubCalculateMonths
            ' returns early while it is False, so no recalculation can start from this reset.
            bIAmLoaded = False

            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList

            bIAmLoaded = True

        End If 'bTheyPasted = True

        Label1.Visible = False

        Me.Cursor = Cursors.WaitCursor

        ' Print, copy, report and graph actions are hidden before the import. Afterwards
        ' mMenuF2.Enabled is the signal used to bring them back.
        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF3.Visible = False
        LabelF11.Visible = False

        mMenuFP.Enabled = False
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        mMenuNETReport.Enabled = False
        mMenuNETReport2.Enabled = False

        CBFontSize.Visible = False
        CBQuickCalcs.Visible = False
        LabelMonthsToCalculate.Visible = False

        ' pfunRTB2Text clears RTB2 and returns a fresh "Import results:" heading for this run.
        RTB2.Text = pfunRTB2Text()

        psubSetLV1ColumnNames()

        Dim sAns As String = ""
        Dim sMsg As String = ""
        Dim bCancel As Boolean = False

        ' pfunPasteData returns True without touching the clipboard for a replay or a file import,
        ' so both paths reach the import thread.
        If pfunPasteData() Then

            Dim i As Integer = 0
            Dim sFields() As String
            Dim bIssueCostColumnHasValues As Boolean

            ' For example, with rows 0 to 9 where row 6's first field is "Stop here", only rows 0
            ' to 5 are kept. The test needs at least four characters and ignores case.
            If bTheyPasted AndAlso alPastedArray.Count > 1 Then
                'drop everything from a row beginning with STOP
                Try
                    For i = 0 To alPastedArray.Count - 1
                        sFields = Split(CStr(alPastedArray(i)), cmChar, -1, CompareMethod.Text)
                        If Trim(sFields(0)) <> "" Then
                            Dim sFirst As String = Trim(sFields(0))
                            If Len(sFirst) > 3 AndAlso UCase(sFirst.Substring(0, 4)) = "STOP" Then
                                Dim alKeep As New ArrayList
                                For j As Integer = 0 To i - 1
                                    alKeep.Add(alPastedArray(j))
                                Next
                                alPastedArray = New ArrayList
                                alPastedArray.AddRange(alKeep)
                                alKeep = New ArrayList
                            End If 'STOP
                        End If 'Trim(sFields(0)) <> ""
                    Next
                Catch ex As Exception

                End Try
            End If 'bTheyPasted

            bIssueCostColumnHasValues = False
            bmCancelPBar = False

            ' The issue-cost question is asked only if the header row has a non-blank 15th column
            ' and some data row holds a non-zero number there. Non-numeric cells are skipped by
            ' the inner Catch.
            If Not bmVALREREL53IsActive AndAlso bTheyPasted AndAlso alPastedArray.Count > 1 Then
                Try
                    sFields = Split(CStr(alPastedArray(0)), cmChar, -1, CompareMethod.Text)
                    If UBound(sFields) > 13 AndAlso Trim(sFields(14)) <> "" Then
                        Try
                            i = 0
                            For i = 1 To alPastedArray.Count - 1
                                sFields = Split(CStr(alPastedArray(i)), cmChar, -1, CompareMethod.Text)
                                If UBound(sFields) > 13 AndAlso sFields(14) <> "" Then
                                    Try
                                        If CDbl(sFields(14)) <> 0 Then
                                            bIssueCostColumnHasValues = True
                                            Exit For
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                            Next
                        Catch ex As Exception
                            bIssueCostColumnHasValues = False
                            bDoingIssueCosts = False
                        End Try
                    End If 'issue cost column header
                Catch ex As Exception
                    bIssueCostColumnHasValues = False
                    bDoingIssueCosts = False
                End Try
            End If 'Not bmVALREREL53IsActive

            If bIssueCostColumnHasValues Then
                sMsg = pfunModDocFASBPasteCost()
                ' "C" cancels the import, and "N" amortizes issue costs. Any other answer,
                ' including the default "Y", keeps premium and discount.
                sAns = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(150), "Amortize which?", "YNC-P-O", "Y", "")
                If sAns = "C" Then
                    bmCancelPBar = True
                    bCancel = True
                ElseIf sAns = "N" Then
                    bDoingIssueCosts = True
                Else
                    bDoingIssueCosts = False
                End If 'sAns
            End If 'bIssueCostColumnHasValues

            If Not bmCancelPBar Then
                ' The import runs psubF6ThreadForBonds on oThread, and qsubPBarStartoThread
                ' launches it under the "Importing" progress bar.
                oThread = New Threading.Thread(AddressOf psubF6ThreadForBonds)
                qsubPBarStartoThread(Me, "Importing")
            End If 'Not bmCancelPBar

        End If 'pfunPasteData

        ' A successful import leaves mMenuF2 enabled. Only then do the report, copy, month-count
        ' and quick-date controls return.
        If mMenuF2.Enabled Then
            LabelF8.Visible = True
            LabelF3.Visible = True
            CBFontSize.Visible = True
            CBQuickCalcs.Visible = True
            LabelMonthsToCalculate.Visible = True
            LabelF11.Visible = False

            ' The F11 label needs more than one imported record and VALREREL choice 13, 40 or 44.
            If almRecords.Count > 1 Then
                Select Case smUSCchoice
                    Case "13", "40", "44"
                        LabelF11.Visible = True
                End Select
            End If 'almRecords.Count > 1

            sExcelReportFileName = sExcelReportFileNameOpened
        End If 'mMenuF2.Enabled

        ' GroupBox2 is shown only for premium/discount under choices 13 or 44 when VALREREL53 is not
        ' active. The demo message below refers to it only when visible.
        If bDoingIssueCosts Then
            GroupBox2.Visible = False
        Else
            Select Case smUSCchoice
                Case "13", "44"
                    If Not bmVALREREL53IsActive Then
                        GroupBox2.Visible = True
                    Else
                        GroupBox2.Visible = False
                    End If
                Case Else
                    GroupBox2.Visible = False
            End Select
        End If 'bDoingIssueCosts

        ' The pasted rows are dropped once the import has run, since a replay reads alReDoArray
        ' instead.
        alPastedArray = New ArrayList

        Try
            ' When errors were reported, the caret goes back to the start so the first message is
            ' in view. Otherwise RTB2 scrolls to its last line.
            If Not bListViewIsBigger Then
                RTB2.SelectionStart = RTB2.TextLength - 1
                RTB2.SelectionLength = 1
                If Not bThereWereErrors Then
                    RTB2.ScrollToCaret()
                Else
                    RTB2.SelectionStart = 0
                End If
                RTB2.Focus()
                RTB2.SelectionLength = 0
            Else
                ' When the enlarged list view is in use, RTB2 stays hidden behind it, so no
                ' scrolling is needed.
                RTB2.Visible = False
                RTB2.SendToBack()
            End If 'Not bListViewIsBigger
        Catch ex As Exception

        Finally
            ListView1.Focus()
        End Try

        ' The cancel state is captured before the flag is cleared, because the CashInterest
        ' message below checks it.
        Dim bWasCanceled As Boolean = bmCancelPBar

        If bmCancelPBar Then

            bmCancelPBar = False
            ' bCancel marks the user's own cancel at the issue-cost question, which needs no
            ' message. Other cancels report either a general problem or missing cash-basis
            ' columns.
            If Not bCancel Then
                If bExcelColumnHeaderError = False Then
                    qsubOK("Operation was canceled or errors occurred which will be displayed for review." & smFeed _
                          & "All bonds may not be accounted for.", "Operation canceled")
                Else
                    sMsg = smFeed & "Could not find required Cash Basis column(s) in worksheet." & smFeed & smFeed
                    sMsg &= "If Calendar is incorrect, please change Calendar date Year and import again." & smFeed
                    sMsg &= smFeed
                    sMsg &= "Otherwise, please import a file having these two header columns on Row 1:" & smFeed
                    ' The required column names take the year from sWasDate. For example, a date
                    ' of "01/01/2025" asks for CashInterest2025 and PurchasedInterest2025.
                    sMsg &= "     CashInterest" & sWasDate.Substring(6, 4) & smFeed
                    sMsg &= "     PurchasedInterest" & sWasDate.Substring(6, 4) & smFeed
                    sMsg &= cmItalic & cmFont08 & "     (other rows do not have to contain values but columns must exist for selected Calendar date Year)" & smFeed

                    qsubOK(sMsg & qfunPadForBiggerMsgBox(300), "Column(s) missing")

                    Try
                        alReDoArray = New ArrayList
                        alPastedArray = New ArrayList

                    Catch ex As Exception

                    End Try

                End If 'bExcelColumnHeaderError = False

            End If 'bCancel = False

        Else

            If bFirstRowPastedOkay Then
                ' modfunVALRERELFirstPastedRow explains why the first pasted row was taken as a
                ' record, not a header.
                qsubOK(modfunVALRERELFirstPastedRow(), "First row appears to be a record")
            End If 'bFirstRowPastedOkay

            ' psubF6 hides Label1 at the start, so its visibility here means the import turned it
            ' back on.
            If Label1.Visible = True Then

                If qfunTrialDemo() = True Then
                    ' The demo summary is shown once per session and never under cost-basis
                    ' accounting.
                    If bIShowedDemoMessage = False And bmCostBasisAccounting = False Then
                        sMsg = "Note ...." & smFeed
                        sMsg &= "The system has:" & smFeed
                        sMsg &= "     Imported bond records" & smFeed
                        sMsg &= "     Calculated an effective interest rate for each bond" & smFeed
                        sMsg &= "     Calculated recognition and balances for the selected calendar month" & smFeed
                        sMsg &= smFeed
                        sMsg &= "You can now" & smFeed
                        sMsg &= "Double click a row to view lifetime recognition for a bond." & smFeed
                        sMsg &= "Change the calendar date and calculate ""as of"" a different month." & smFeed
                        sMsg &= "     Set to the end of your fiscal year for a projection." & smFeed

                        If bmVALREREL53IsActive Then

                            sMsg &= "Click """ & Trim(LabelF8.Text) & """ and generate reports." & smFeed
                            ' The discount-treatment hint is added only while that box is visible.
                            If GroupBox2.Visible Then
                                sMsg &= "     First verify the correct """ & Trim(GroupBox2.Text) & """ Income or Expense button is selected." & smFeed
                                sMsg &= "     (located above the schedule, to the right)" & smFeed
                            End If 'GroupBox2.Visible
                        End If 'bmVALREREL53IsActive

                        sMsg &= "Set ""Number of Months to Calculate"" (to the right of the Calendar) to span multiple months (a period)." & smFeed

                        sMsg &= "Export screen contents:" & smFeed
                        sMsg &= "     Click """ & Trim(LabelF3.Text) & """ and paste the calculated file elsewhere." & smFeed

                        If bmTheyHaveExcel Then
                            sMsg &= "     Click """ & Trim(LabelF5.Text) & """ and automatically populate an Excel worskheet with results." & smFeed

                        End If 'bmTheyHaveExcel

                        sMsg &= smFeed
                        sMsg &= "To calculate a quarter, year-to-date or an entire year:" & smFeed
                        sMsg &= "     Select a period from the Quick Dates dropdown box" & smFeed
                        sMsg &= "     or" & smFeed
                        sMsg &= "     Set the Calendar Month date to the beginning of a future or prior period and" & smFeed
                        sMsg &= "          set ""Months to Calculate"" to 3 or 12 or ...." & smFeed
                        sMsg &= smFeed

                        sAns = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Done with import", "O", "O", "")

                        bIShowedDemoMessage = True

                    End If 'bIShowedDemoMessage = False 

                End If 'qfunTrialDemo() = True

                Dim bDidQuickCalcToOneTime As Boolean = False

                If Not bErrorWithImport Then
                    If Not bWasCanceled Then
                        ' A replay runs with bTheyPasted False, so the nested call skips this
                        ' block and cannot start another replay.
                        If bTheyPasted Then
                            If Label1.Visible Then

                                ' A month count above 1 from before the paste is reapplied. For
                                ' example, a count of 3 selects index 2, and the handler replays
                                ' the import for 3 months.
                                If iWasNumberOfCalendarMonthsToCalculate > 1 Then
                                    'If customer selected to calculate greater than 1 month, prior to import, attempt an automatic replacement of that number
                                    Try
                                        CBFontSize.SelectedIndex = iWasNumberOfCalendarMonthsToCalculate - 1 'replace their prior selection from before the import

                                        Dim e As New EventArgs

                                        CBFontSize_SelectionChangeCommitted(CBFontSize, e)

                                        bDidQuickCalcToOneTime = True

                                    Catch ex As Exception

                                    End Try
                                End If 'iWasNumberOfCalendarMonthsToCalculate > 1

                                ' For the year-to-date case, index iMonth - 1 covers January
                                ' through smDate's month. For example, June selects index 5, which
                                ' gives 6 months.
                                If bCostBasisInitialFileImportGenerateYTD Then
                                    Dim iMonth As Integer = CInt(smDate.Substring(0, 2))
                                    Try
                                        ' Index iMonth - 1 is January through the calendar month. If
                                        ' selecting it fails, the flag is cleared so the CashInterest
                                        ' message does not claim a year-to-date run.
                                        CBFontSize.SelectedIndex = iMonth - 1
                                        Dim e As New EventArgs
                                        CBFontSize_SelectionChangeCommitted(CBFontSize, e)

                                    Catch ex As Exception
                                        bCostBasisInitialFileImportGenerateYTD = False

                                    End Try

                                Else
                                    bCostBasisInitialFileImportGenerateYTD = False

                                End If 'bCostBasisInitialFileImportGenerateYTD 

                            End If 'Label1.Visible
                        End If 'bTheyPasted

                    End If 'Not bWasCanceled
                End If 'bErrorWithImport = False

                ' The CashInterest explanation needs a non-zero net interest total or cost-basis
                ' accounting, and a clean pasted import. Outside cost basis it is shown once per
                ' session.
                If (dFileNetInterestYTD <> 0 Or bmCostBasisAccounting = True) AndAlso (bOkayToDisplayNetYTDMessage = True And bTheyPasted = True And bErrorWithImport = False) Then
                    If bWasCanceled = False Then
                        sMsg = ""
                        If bmCostBasisAccounting = False Then
                            bOkayToDisplayNetYTDMessage = False
                            sMsg = cmItalic & cmFont08 & "This message will be displayed only once per session." & smFeed
                        End If 'bmCostBasisAccounting = False
                        sMsg &= smFeed
                        sMsg &= cmBold & "About importing  ""CashInterestYYYY""  from a worksheet, where YYYY = a calendar year ...." & smFeed
                        sMsg &= "Worksheet columns  ""CashInterestYYYY""  typically contain coupon interest as received during the applicable year." & smFeed
                        sMsg &= "     But the system does not know ""how much"" of the year you may have entered into the worksheet." & smFeed
                        sMsg &= cmItalic & cmFont08 & "       Many people enter CashInterest received off their annual statements (for a static file, you could simply enter a total for all bonds in one cell)." & smFeed

                        If bCostBasisInitialFileImportGenerateYTD Then
                            sMsg &= cmItalic & cmRed & "     For this initial import, the system set Calendar date to January and calculated the file "
                            ' For example, six months gives "for 6 months, Year-to-Date." and
                            ' twelve gives "the entire year.". Above twelve, no period wording is
                            ' added.
                            If iSecondPeriodMonths > 1 Then
                                sMsg &= "for " & iSecondPeriodMonths & " months,"
                            End If 'iSecondPeriodMonths > 1

                            If iSecondPeriodMonths < 12 Then
                                sMsg &= " Year-to-Date." & smFeed

                            ElseIf iSecondPeriodMonths = 12 Then
                                sMsg &= " the entire year." & smFeed

                                If bShortFile Then
                                    sMsg &= cmItalic & cmRed & "     Demo worksheets exemplify year end reporting, after annual coupon CashInterest has been entered (even if not entered until the following year)." & smFeed
                                End If 'bShortFile
                            End If 'iSecondPeriodMonths < 12
                        End If 'bCostBasisInitialFileImportGenerateYTD

                        ' This note reports the month count carried over from before the paste,
                        ' when that count was reapplied above.
                        If bDidQuickCalcToOneTime Then
                            sMsg &= cmItalic & cmRed & "     (for this import, the system has retained the Calendar month and performed calculations for " & iWasNumberOfCalendarMonthsToCalculate & " months)" & smFeed
                        End If 'bDidQuickCalcToOneTime

                        sMsg &= smFeed
                        sMsg &= "For accurate reporting, the premium, discount Calculation period must coincide with the period for which CashInterest has been entered." & smFeed
                        sMsg &= smFeed
                        sMsg &= cmBold & "About Calculation periods ...." & smFeed
                        sMsg &= "The Quick Dates dropdown box in the upper right section of the screen help define calculation periods." & smFeed
                        sMsg &= "     To obtain Year-to-Date premium and discount recognition, click" & smFeed
                        sMsg &= "          Quick Dates dropdown box" & smFeed
                        sMsg &= "          Select: Current Year-to-Date  (or other applicable period coinciding with the worksheet  ""CashInterestYYYY""  period)." & smFeed
                        sMsg &= cmItalic & cmFont08 & "     The dropdown Calendar and dropdown ""Months to Calculate"" will also establish a period." & smFeed
                        sMsg &= smFeed
                        sMsg &= cmItalic & cmFont08 & "Some people maintain multiple worksheets (or files) for each YYYY and import the applicable YYYY worksheet for reporting." & smFeed
                        sMsg &= cmItalic & cmFont08 & "Others maintain multiple worksheets having the same YYYY, wherein CashInterest in each might be 6 months only.  Or 3 months." & smFeed

                        sMsg &= cmItalic & cmFont08 & "   Tip!  Worksheet CashInterestYYYY cell can be a calculated sum of multiple interest entries.  For a bond on row 25, the cell might be" & smFeed
                        sMsg &= cmItalic & cmFont08 & "         ""=Sum(W25:X25)"" where ""W25"" might be interest received during first 6 months and ""X25"" is interest during final 6 months." & smFeed

                        sMsg &= cmItalic & cmFont08 & "         or ""=Sum(W25:AH25)"" where each of the 12 columns is interest received by month." & smFeed

                        sMsg &= smFeed
                        sMsg &= cmBold & "About importing  ""PurchasedInterestYYYY""  from a worksheet, where YYYY = a calendar year ...." & smFeed
                        sMsg &= "Worksheet columns ""PurchasedInterestYYYY"" generally contain Purchased Interest for bonds obtained during the YYYY year." & smFeed

                        sMsg &= "     The schedule will display Purchased Interest totals as a ""Receivable Amount""." & smFeed
                        sMsg &= "If CashInterest is imported for the same YYYY," & smFeed
                        sMsg &= "     the schedule will display Purchased Interest as a negative amount, signifying it has been received (as a portion of CashInterest) and" & smFeed
                        sMsg &= "     will be excluded from Purchased Interest column ""Receivable Amount"" totals." & smFeed
                        sMsg &= "If no CashInterest is received during the YYYY year, Purchased Interest should be entered into worksheet column next year's PurchasedInterest YYYY column so as to carry over the receivable into the next year." & smFeed
                        sMsg &= smFeed
                        sMsg &= "CashInterestYYYY and PurchasedInterestYYYY can be any column to the right of ""SaleProceeds"" (maximum rightmost column is ""EZ"")." & smFeed

                        sMsg &= smFeed
                        qsubOK(sMsg & qfunPadForBiggerMsgBox(2000), "CashInterestYYYY")

                    End If 'bWasCanceled = False
                End If 'bmCostBasisAccounting = True . . . and success

            End If 'Label1.Visible

            LabelMaturedRecords.Text = ""

            ' Matured and early-matured counts are shown together. For example, 2 plus 1 gives "*
            ' = 3 Finalized records".
            If iMatured > 0 Or iMaturedEarly > 0 Then LabelMaturedRecords.Text = "* = " & iMatured + iMaturedEarly & modfunPlural(iMatured + iMaturedEarly, " Finalized record", " Finalized records")


            ToolTip1.SetToolTip(LabelMaturedRecords, " See Help Topics about Matured records. ")

            ' The excluded-records notice appears once per session, and only after an import that
            ' succeeded.
            If Label1.Visible AndAlso iTotalRecordsExcluded > 0 AndAlso bIToldThemAboutExcludedRecords = False Then
                qsubOK(pfunModDocBondRecordsWereExcluded() & qfunPadForBiggerMsgBox(200), "About records that appear to be missing")
                bIToldThemAboutExcludedRecords = True
                Me.Refresh()
            End If 'iTotalRecordsExcluded > 0

            Try
                ' The quick-date box returns to its first entry. Errors are ignored if the list is
                ' empty.
                CBQuickCalcs.Text = CBQuickCalcs.Items(0)
            Catch ex As Exception
            End Try

        End If 'bmCancelPBar

        ' The final month count of every run is kept so that the next real paste can reapply it.
        iWasNumberOfCalendarMonthsToCalculate = iSecondPeriodMonths


        ' The list takes the keyboard back from the import's notes, so F8 and F3 are heard.
        ListView1.Focus()
        ' The cursor moves to the function-key labels last, after any messages, so it lands on the
        ' labels now showing.
        ModForm.qsubMoveCursor(alMoveCursorArray) 'leave this at end of import so we can backtrack

        Me.Cursor = Cursors.Default

    End Sub 'F6

    Private Sub psubF7()
        ' Marketing mode can open files even while the F7 label is hidden.
        If LabelF7.Visible = True Or ModCustomer.bmMarketing = True Then
            Dim OpenFileDialogX1 As New OpenFileDialog
            Dim smDetail As String = ""
            bTheFileWasImported = False
            Try
                ' The form's own dialog is used, so FileName and the folder carry over between
                ' calls.
                OpenFileDialogX1 = OpenFileDialog1
                If qfunTrialDemo() = True Then
                    ' In the demo, before any file was opened, the dialog starts in the current
                    ' directory with a sample name chosen by the module flags and by which files
                    ' exist.
                    If sExcelReportFileNameOpened = "" Then
                        OpenFileDialogX1.InitialDirectory = System.IO.Directory.GetCurrentDirectory()

                        If ModFormatExcel.bmTheyHaveExcel = True Then
                            OpenFileDialogX1.FileName = "BondFile.xlsx"
                            Try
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

                                        ' If neither issuer sample exists, the name is cleared, so
                                        ' no suggested file is shown in the note below.
                                        If System.IO.File.Exists(OpenFileDialogX1.FileName) = False Then
                                            OpenFileDialogX1.FileName = ""
                                        End If
                                    End If
                                End If

                            Catch
                                OpenFileDialogX1.FileName = "BondFile.xlsx"
                            End Try

                        End If
                    End If

                    smDetail = moddata.cmBold & "Note:" & moddata.smFeed &
                        "Multiple bond files may be listed." & moddata.smFeed

                    If sExcelReportFileNameOpened = "" Then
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
                ' Without a spreadsheet program, or without import permission, the chosen file is
                ' only opened for viewing through qsubShell. Nothing is imported, and the user
                ' must copy and paste.
                If ModFormatExcel.bmTheyHaveExcel = False Or moddata.bmOkayToOpenAndImportAFile = False Then
                    If smDetail <> "" Then qsubOK(smDetail, "Select a file")

                    Dim bsc As New ClassOpenAFile
                    OpenFileDialogX1.Filter = bsc.ClassOpenAFileBrowseFilters(2)
                    If ModFormatExcel.bmTheyHaveExcel = False Then
                        OpenFileDialogX1.Filter = bsc.ClassOpenAFileBrowseFilters(1)
                    End If
                    OpenFileDialogX1.Title = "Open a file"
                    If OpenFileDialogX1.ShowDialog = DialogResult.OK Then
                        sExcelReportFileNameOpened = OpenFileDialogX1.FileName
                        Me.Cursor = Cursors.AppStarting
                        qsubShell(OpenFileDialogX1.FileName, "", False)
                        bTheFileWasImported = False
                    End If

                Else
                    Try
                        Dim bThisIsSecondPass As Boolean
                        Dim smWorksheetName As String
                        bThisIsSecondPass = False
                        smWorksheetName = ""
                        Try
                            ' qfunOpenImport fills alPastedArray from the file.
                            ' bTheFileWasImported is True only while psubF6 runs, so pfunPasteData
                            ' skips the clipboard.
                            alPastedArray = qfunOpenImport(Me, smDetail, OpenFileDialogX1, sExcelReportFileNameOpened, bThisIsSecondPass, smWorksheetName, iMaxImportColumns)
                            sExcelReportFileNameOpened = OpenFileDialogX1.FileName
                            If alPastedArray.Count > 0 Then
                                bTheFileWasImported = True
                                psubF6()
                                bTheFileWasImported = False
                            End If
                        Catch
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

        ' Whatever path was taken, the import flag is cleared and the cursor and label focus are
        ' reset.
        bTheFileWasImported = False
        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    Private Sub psubF8PrintJournal()
        ' Print the journal "for real"

        ' Set report parameters
        ModFASB.alVALREREL72ReportViewBondKeys = New ArrayList
        ModFASB.alVALREREL72ReportViewBondSamRecords = New ArrayList
        Dim bTellUserAboutLackOfSupportForButton As Boolean = False
        bInterestAmoNETreport = False
        bDoingRowHeaderReport = False
        bIncludeDetail = True
        bIncludeTheJournal = True
        bNewRecordsReport = False
        bFinalizedReport = False
        bTakeAllThisMonth = False
        bInterestAccrualReport = False
        bCouponStatusReport = False
        bInterestAccrualActualReport = False
        bInterestAccrualReversal = False
        bCashDueReport = False
        sAccrualJVisFor = ""
        sExtraReportTitle = ""
        bParAmortizationReport = False

        ' This is only a reminder and does not stop the print. It is skipped when VALREREL53 is active.
        If iSecondPeriodMonths > 1 AndAlso bmVALREREL53IsActive = False Then
            qsubOK("Reminder ..." & smFeed & "Calculation month is a period spanning " & iSecondPeriodMonths & " months." & smFeed & "Balances are ""as of"" ending month." & smFeed, "Multiple months")
        End If

        ' Print the Journal
        Dim sResp As String = ""
        Dim sTopLine As String = ""
        Dim imMaxRep As Integer = -1

        ' The question text depends on whether issue costs are being processed. qfunOptionBox
        ' returns "C" when the user cancels.
        sTopLine = pfunModReportSetBondReportQuestionsVALREREL72IssueCosts(bDoingIssueCosts)
        sResp = ModForm.qfunOptionBox(Me, sTopLine, "Report Selection", "C", "C", "", True)

        If sResp <> "C" Then
            ' The option box returns the chosen position through smHelpDescription. Position 0 is
            ' the plain bond listing.
            imMaxRep = CInt(smHelpDescription)
        End If
        smReportViewBigTitle = ""

        ' Position 0 opens the bond listing through the F2 print path, with the big title set to
        ' "Bond listing".
        If imMaxRep = 0 Then
            smHelpDescription = ""
            alFormOptionArray = New ArrayList

            'Rename smReportViewBigTitle to force title change ---


            Dim e As System.EventArgs = New System.EventArgs()
            Dim oButton As System.Windows.Forms.Button = New System.Windows.Forms.Button
            smReportViewBigTitle = "Bond listing"
            btnf2_Click(oButton, e)

        Else


            'start to change smReportViewBigTitle to force title change---------------------------------


            If sResp <> "C" Then
                imMaxRep = imMaxRep + 1 ' Because sResp does not count the first report of the list (PAR)
                imReportNumber = imMaxRep
                bIncludeDetail = True
                ' The report title comes from the title list for the report number, with feeds
                ' removed so it fits on a single line.
                smReportViewBigTitle = pfunModReportingVALREREL72ReportTitlesIssueCosts(imReportNumber).Replace(smFeed, "")
                sExtraReportTitle = smReportViewBigTitle

                'done changing--------------------------------------------

                Try
                    'Include the journal entry for that month?
                    bIncludeTheJournal = False
                    ' Each report number sets its own flags. For example, report 8 turns on the
                    ' actual accrual and sets the accrual voucher marker to "1", while report 4
                    ' only sets the finalized flag.
                    Select Case imReportNumber
                        Case 2
                            sExtraReportTitle = "" ' Means do not change the m.mSTitle
                            bTellUserAboutLackOfSupportForButton = False
                            If bmVALREREL72BusinessVersion Then
                                bmMoreReportsAreComing = True
                                bTellUserAboutLackOfSupportForButton = True
                            End If
                        Case 3
                            ' Accrued interest is refused while only issue costs are being
                            ' imported. Nothing prints, but the resets at the end of this
                            ' method still run.
                            If Not bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly Then

                                sExtraReportTitle = "" ' Means do not change the m.mSTitle
                                'VALREREL - Accrued bond interest
                                bInterestAmoNETreport = True
                                bInterestAccrualReport = True
                                bIncludeTheJournal = False ' Don't do this for Issue Costs!
                                bNewRecordsReport = False
                                bTellUserAboutLackOfSupportForButton = False
                                If bmVALREREL72BusinessVersion Then
                                    bmMoreReportsAreComing = True
                                    bTellUserAboutLackOfSupportForButton = True
                                End If
                            Else
                                qsubOK("Invalid selection", "Selection is invalid")
                                sResp = "C"
                            End If


                        Case 4
                            'VALREREL - "Final" bond amortization - detailed (recalcs from issue)
                            bFinalizedReport = True
                            bIncludeTheJournal = False ' There's no need to enter a journal for any of these reports - they're calcs

                        Case 5
                            'VALREREL - Bond amortization - detailed
                            bIncludeTheJournal = False ' There's no need to enter a journal for any of these reports - they're calcs

                        Case 6
                            'VALREREL - Bond coupon status report
                            bInterestAccrualReport = True
                            bTellUserAboutLackOfSupportForButton = True
                            bCouponStatusReport = True
                        Case 7
                            'VALREREL - Bond cash due report
                            bInterestAccrualReport = True
                            bTellUserAboutLackOfSupportForButton = True
                            bCashDueReport = True
                        Case 8
                            'VALREREL - Bond interest accrual
                            bTellUserAboutLackOfSupportForButton = True
                            bInterestAccrualReport = True
                            bmMoreReportsAreComing = True
                            bInterestAccrualActualReport = True
                            sAccrualJVisFor = "1"
                        Case 9
                            'VALREREL - Bond interest accrual reversal
                            bInterestAccrualReport = True
                            bTellUserAboutLackOfSupportForButton = True
                            bInterestAccrualReversal = True
                            bmMoreReportsAreComing = True
                            sAccrualJVisFor = "1"
                        Case 1
                            'Straight listing
                            ' No additional settings required
                    End Select

                Catch
                    imMaxRep = 0
                End Try
            End If
            smHelpDescription = ""
            alFormOptionArray = New ArrayList

            ' Reports marked single-month are refused when the thru-date month differs from
            ' amCF(2). sResp "C" then skips printing.
            If bTellUserAboutLackOfSupportForButton AndAlso modDateYYMM(sParAmortizeThruDate) <> modDateYYMM(amCF(2)) Then
                sTopLine = smFeed
                sTopLine = sTopLine & "This report does not support multiple months." & smFeed
                sTopLine = sTopLine & smFeed
                sTopLine = sTopLine & "Please set Calendar to desired Calculation month with Number of Months to Calculate = 1" & smFeed
                sTopLine = sTopLine & smFeed
                qsubOK(sTopLine, "Set reporting period to 1 month")
                sResp = "C"
            End If

            If sResp <> "C" Then ' Do we want to print?
                bFASBDiscountIsIncome = True
                Dim SaveTheCompanyID As String
                ' The company ID is saved before the journal thread runs and written back
                ' afterwards, so whatever the run leaves there is replaced.
                SaveTheCompanyID = samCompanies(0, 4)
                oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
                qsubPBarStartoThread(Me, "Journal Voucher")
                ' After report 3, the issue-costs-only flag is cleared so later reports use the
                ' normal path.
                If imReportNumber = 3 Then
                    bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = False
                End If
                samCompanies(0, 4) = SaveTheCompanyID
                modReportingClearAll()
            End If
        End If

        alVALREREL72ReportViewBondKeys = New ArrayList
        alVALREREL72ReportViewBondSamRecords = New ArrayList
        bmOkayToEditAReportRecord = False
        smReportViewBigTitle = ""
        ' Reset defaults in case user wants to print other reports

        If bInterestAccrualReport Or bParAmortizationReport Then
            amCF(1) = sCalcDate
            amCF(2) = amCF(1)
            bParAmortizationReport = False
        End If
        bFASBDiscountIsIncome = True
        bInterestAmoNETreport = False
        imRVWidthReportNumber = 1

        'Setup for printing with formatting
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ' Cancel, multi-report and error flags are cleared so the next report starts clean.
        bmCancelPBar = False
        bmMoreReportsAreComing = False
        imError = 0

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub psubF8ThreadSub()

        ' The journal, method and cost-center lists are emptied, so allocation reloads methods and
        ' cost centers when it needs them.
        ModAllocate.almJVLineAmounts = New ArrayList
        ModAllocate.almJVArray = New ArrayList
        ModAllocate.almMethods = New ArrayList
        ModAllocate.almCostCenters = New ArrayList
        imError = False
        salPage = New ArrayList
        bmCancelPBar = False
        Me.Cursor = Cursors.WaitCursor

        ' smAPPU and imMaxFields are switched only for psubModCustomerPPQ and are restored right
        ' after it.
        Dim sTemp As String = smAPPU
        Dim imTemp As Integer = imMaxFields
        imMaxFields = 30
        smAPPU = "PPQ"

        psubModCustomerPPQ()
        smAPPU = sTemp
        imMaxFields = imTemp

        saShortFName(29) = "BookValue"
        modsubInitializeExtraBondFields()

        bmAllowPBarToCancel = True
        qsubPBar(-1, almRecords.Count, "Building report records ....")
        Dim imCounter As Integer
        Dim almNewRecords As New ArrayList

        ' For accrual and par reports, amCF(2) keeps the span's begin date and amCF(1) takes the
        ' thru-date. psubF8PrintJournal resets both afterwards.
        If bParAmortizationReport Or bInterestAccrualReport Then
            'Save the real date at [2]
            amCF(2) = sWasDate

            amCF(1) = sParAmortizeThruDate
        End If

        ' The YYMM strings bound the report span: the lower bound is the begin month and the upper
        ' bound is the thru month.
        Dim sAmortizeThruYYMM As String = modDateYYMM(sParAmortizeThruDate)
        Dim sReportSpanBeginDateYYMM As String = modDateYYMM(sWasDate)

        smVALREREL72ReportSpanBeginMonth = sWasDate

        Dim sUpperReportDateYYMM As String = sAmortizeThruYYMM
        Dim sLowerReportDateYYMM As String = sReportSpanBeginDateYYMM


        Dim imPercentIncrement As Integer = 25
        ' Progress is reported every 25 records, or every 5 for report 5, which does much more
        ' work per record. Cancel is checked at the same points.
        If imReportNumber = 5 Then imPercentIncrement = 5


        Dim sTest() As String

        For imCounter = 0 To almRecords.Count - 1
            'Every 25th record, increment progress bar...

            If (imCounter + 1) Mod imPercentIncrement = 0 Then
                qsubPBar(imCounter + 1, 0, " ")
                If bmCancelPBar Then
                    Exit For
                End If
            End If

            '//////////////////////////////////////////////////////////////////////////////////////
            'Translate record to sam... (used to write/rewrite record to disk)...
            modUnpack(CStr(almRecords.Item(imCounter)))
            '//////////////////////////////////////////////////////////////////////////////////////

            '//////////////////////////////////////////////////////////////////////////////////////
            If bmVALRERELPar2 Then
                dEIR = modfunFASBBondCalculateRate()
            End If
            '//////////////////////////////////////////////////////////////////////////////////////


            '//////////////////////////////////////////////////////////////////////////////////////
            'DEFAULT SAMRECORD[62] to 0.00
            samRecord(62) = "0.00"
            '//////////////////////////////////////////////////////////////////////////////////////

            Dim sBondKeyNumber As String = samRecord(30)
            'BondKey*1
            If InStr(sBondKeyNumber, "*") > 0 Then
                Try
                    sBondKeyNumber = Trim(Split(sBondKeyNumber, "*", -1, CompareMethod.Text)(0))
                Catch
                End Try
            End If

            ' Report 3 adds its view entries later, after the record has been recalculated for
            ' issue costs.
            Select Case imReportNumber
                Case 3
                    'Don't include in review listview for issue costs
                Case Else
                    alVALREREL72ReportViewBondKeys.Add(sBondKeyNumber)
                    alVALREREL72ReportViewBondSamRecords.Add(almRecords.Item(imCounter))
                    bmOkayToEditAReportRecord = True
            End Select

            Dim bAddedToATable As Boolean

            bAddedToATable = False
            If Not bParAmortizationReport Then
                Dim bAddToView As Boolean

                Select Case smUSCchoice

                    Case "13", "40", "44", "49"
                        '13 amortized cost / ifrs
                        '40 rollforward (no longer on the menu)
                        '44 bond trial balance
                        '49 benefit sharing (no longer on the menu)


                        If bInterestAccrualReport Or bFinalizedReport Then

                            smVALREREL72AccrualReportingMonth = sParAmortizeThruDate

                            ' samRecord(36) is zeroed when the month of samRecord(31) falls
                            ' outside the report span.
                            If Trim(samRecord(31)) <> "" Then
                                Select Case True
                                    Case modDateYYMM(samRecord(31)) < sLowerReportDateYYMM
                                        samRecord(36) = "0.00"
                                    Case modDateYYMM(samRecord(31)) > sUpperReportDateYYMM
                                        samRecord(36) = "0.00"
                                End Select
                            End If

                            Dim almFASBBondDescriptionArray As New ArrayList

                            ' Report 3 recalculates the record as an issue cost, rebuilds the
                            ' payment stream to the accrual month, and takes the account pair from
                            ' parts 1 and 2 of samRecord(13).
                            If imReportNumber = 3 Then
                                pfunCalculateOID()
                                samRecord(16) = samRecord(49)
                                samRecord(34) = samRecord(16)
                                samRecord(45) = "0.00"
                                samRecord(46) = "0.00"
                                samRecord(36) = "0.00"
                                bmIncludeCalendarGraphInterest = False
                                almFASBBondDescriptionArray = modfunFASBConvertibleBondPaymentStream(bUseYield, smVALREREL72AccrualReportingMonth, samRecord(31))
                                bmIncludeCalendarGraphInterest = False
                                Try
                                    Dim sAccounts() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                                    If UBound(sAccounts) > 1 Then
                                        samRecord(9) = sAccounts(1)
                                        samRecord(10) = sAccounts(2)
                                    End If
                                Catch ex As Exception
                                    samRecord(9) = "Unknown"
                                    samRecord(10) = "Unknown offset"
                                End Try
                                alVALREREL72ReportViewBondKeys.Add(sBondKeyNumber)
                                alVALREREL72ReportViewBondSamRecords.Add(modPack())
                                bmOkayToEditAReportRecord = True
                            End If

                            modPack()

                        End If


                        ' For choices 13, 40, 44 and 49, fields 14, 17 and 12 take 42, 29 and 22.
                        ' Other choices take 19 and 27 and leave 12 blank.
                        samRecord(14) = samRecord(42)
                        samRecord(17) = samRecord(29)
                        samRecord(12) = samRecord(22)
                        '//////////////////////////////////////////////////////////////////////////////


                    Case Else   'Not a discount and premium method

                        samRecord(14) = samRecord(19)
                        samRecord(17) = samRecord(27)
                        samRecord(12) = ""

                End Select

                ' Field 8 moves into 4 and is cleared, 11 takes 6 and 15 takes 1, before the
                ' report-specific work below.
                samRecord(4) = samRecord(8)
                samRecord(8) = ""
                samRecord(11) = samRecord(6)    '/// Beginning balances
                samRecord(15) = samRecord(1)    '/// Maturity balances

                ' For the issue-costs-only trial balance, the account and its offset come from
                ' parts 1 and 2 of samRecord(13). Unknown placeholders are used if that split
                ' fails.
                If imReportNumber = 2 Then
                    If bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly Then
                        Try
                            Dim sSample() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                            If UBound(sSample) > 1 Then
                                samRecord(9) = sSample(1)
                                samRecord(10) = sSample(2)
                            End If
                        Catch ex As Exception
                            samRecord(9) = "Unknown issue account"      'account
                            samRecord(10) = "Unknown issue account offset" 'offset
                        End Try
                    End If
                End If
                bAddToView = True

                'IF SINGLE DAY REPORT THEN DO NOT ADD RECORDS AFTER THIS DATE
                If imReportNumber = 5 Then
                    ' Report 5 leaves out records that begin after the thru-month, and records
                    ' whose samRecord(59) month falls before DP1's month.
                    If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                        bAddToView = False
                    End If
                    ' Don't include issue cost bonds with installment payments known to be paid after the report period
                    If samRecord(59) <> "" Then
                        Dim sTempPremDsc As String = ChangeToMDY(DP1.Value.ToShortDateString)
                        'Check to see if first interest payment date is later than the report period...

                        If modDateYYMM(samRecord(59)) < modDateYYMM(sTempPremDsc) Then
                            bAddToView = False
                        End If
                    End If

                    If bAddToView Then
                        ' samRecord(13) first gets a placeholder of fields 2, 8 and 33 followed by
                        ' eight zeros. That version is packed, so the record can be restored after
                        ' the stream calculations change samRecord.
                        samRecord(13) = samRecord(2) & smdot & samRecord(8) & smdot & samRecord(33) & smdot & _
                        "0.00" & smdot & "0.00" & smdot & "0.00" & smdot & "0.00" & smdot & "0.00" & smdot & "0.00" & smdot & "0.00" & smdot & "0.00"

                        Dim sPackedRecord As String = modPack()
                        Dim almCurrentPeriodNewLoans As New ArrayList
                        Dim sAmortizeAmount As String
                        Dim sRegularAmoAmount As String
                        Dim sLeftoverAmoAmount As String
                        Dim CRNTStartDate As String
                        Dim dAmoBalAtStart As Double
                        Dim dOIDLeftAtStart As Double
                        Dim dAmoBalthruEndOfRPT As Double
                        Dim dOIDLeftthruEndOfRPT As Double

                        ' The record is unpacked again from almRecords, and fields 1, 29 and 16
                        ' take 40, 33 and 34 before each payment stream is built.
                        modUnpack(almRecords.Item(imCounter))
                        samRecord(1) = samRecord(40)
                        samRecord(29) = samRecord(33)
                        samRecord(16) = samRecord(34)

                        ' The first stream runs to a date derived from the span's begin month by
                        ' modAddTime. Its last row supplies the amortize, regular and leftover
                        ' amounts from parts 5, 6 and 7.
                        CRNTStartDate = ChangeDateToMDY(modAddTime(modGetDate(smVALREREL72ReportSpanBeginMonth, True), -1, 1))
                        bmIncludeCalendarGraphInterest = False
                        almCurrentPeriodNewLoans = modfunFASBConvertibleBondPaymentStream(False, CRNTStartDate, samRecord(31))
                        bmIncludeCalendarGraphInterest = False
                        sAmortizeAmount = "0.00"
                        sRegularAmoAmount = "0.00"
                        sLeftoverAmoAmount = "0.00"
                        dAmoBalAtStart = 0.0
                        dOIDLeftAtStart = 0.0
                        dAmoBalthruEndOfRPT = 0.0
                        dOIDLeftthruEndOfRPT = 0.0

                        If almCurrentPeriodNewLoans.Count > 0 Then
                            sTest = Split(almCurrentPeriodNewLoans.Item(almCurrentPeriodNewLoans.Count - 1), cmChar, -1, CompareMethod.Text)
                            sAmortizeAmount = sTest(5)
                            sRegularAmoAmount = sTest(6)
                            sLeftoverAmoAmount = sTest(7)

                            samRecord(1) = samRecord(40)
                            samRecord(29) = samRecord(33)
                            samRecord(16) = samRecord(34)

                            bmIncludeCalendarGraphInterest = False
                            almCurrentPeriodNewLoans = modfunFASBConvertibleBondPaymentStream(False, sParAmortizeThruDate, samRecord(31))
                            bmIncludeCalendarGraphInterest = False
                            Dim imBackupPeriod As Integer = iSecondPeriodMonths
                            If imBackupPeriod = 0 Then imBackupPeriod = 1
                            ' Only the last rows of the thru-date stream are summed, one per month
                            ' of the period with a minimum of 1. For example, 40 rows and 3 months
                            ' sum rows 37 to 39.
                            Dim imSkipBackupPeriod As Integer = almCurrentPeriodNewLoans.Count - imBackupPeriod
                            If imSkipBackupPeriod < 0 Then imSkipBackupPeriod = 0
                            For imCounter2 As Integer = imSkipBackupPeriod To almCurrentPeriodNewLoans.Count - 1
                                sTest = Split(almCurrentPeriodNewLoans.Item(imCounter2), cmChar, -1, CompareMethod.Text)
                                ' Part 2 adds into the end-of-period OID sum. The backslash lists
                                ' in parts 14 and 19 feed the start OID, start amortization and
                                ' end amortization sums, each when present.
                                dOIDLeftthruEndOfRPT += sTest(2)
                                If UBound(sTest) > 13 Then
                                    Dim sTest2() As String = Split(sTest(14), "\", -1, CompareMethod.Text)
                                    Try
                                        If UBound(sTest2) > 1 Then
                                            dOIDLeftAtStart += sTest2(2)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                If UBound(sTest) > 18 Then
                                    Dim sTest2() As String = Split(sTest(19), "\", -1, CompareMethod.Text)
                                    Try
                                        If UBound(sTest2) > 1 Then
                                            dAmoBalAtStart += sTest2(2)
                                        End If
                                        If UBound(sTest2) > 12 Then
                                            dAmoBalthruEndOfRPT += sTest2(13)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            Next
                        End If

                        Dim sIssueCostIRRAmt As String = "0.00"
                        dIssueCostBalance = 0.0

                        ' A non-blank samRecord(53) marks an issue-cost record. It is recalculated
                        ' through pfunCalculateOID, and its IRR amount and balance come from part
                        ' 6 of the last row of each stream.
                        If samRecord(53) <> "" Then
                            modUnpack(almRecords.Item(imCounter))
                            samRecord(1) = samRecord(40)
                            samRecord(29) = samRecord(33)
                            samRecord(16) = samRecord(34)
                            pfunCalculateOID()
                            samRecord(16) = samRecord(49)
                            samRecord(34) = samRecord(16)
                            samRecord(45) = "0.00"
                            samRecord(46) = "0.00"
                            samRecord(36) = "0.00"
                            dIssueCostBalance = samRecord(8)

                            CRNTStartDate = ChangeDateToMDY(modAddTime(modGetDate(smVALREREL72ReportSpanBeginMonth, True), -1, 1))
                            bmIncludeCalendarGraphInterest = False
                            almCurrentPeriodNewLoans = modfunFASBConvertibleBondPaymentStream(False, CRNTStartDate, samRecord(31))
                            bmIncludeCalendarGraphInterest = False

                            If almCurrentPeriodNewLoans.Count > 0 Then
                                sTest = Split(almCurrentPeriodNewLoans.Item(almCurrentPeriodNewLoans.Count - 1), cmChar, -1, CompareMethod.Text)
                                sIssueCostIRRAmt = sTest(6)

                                samRecord(1) = samRecord(40)
                                samRecord(29) = samRecord(33)
                                samRecord(16) = samRecord(34)

                                bmIncludeCalendarGraphInterest = False
                                almCurrentPeriodNewLoans = modfunFASBConvertibleBondPaymentStream(False, sParAmortizeThruDate, samRecord(31))
                                bmIncludeCalendarGraphInterest = True
                                For imCounter2 As Integer = almCurrentPeriodNewLoans.Count - 1 To almCurrentPeriodNewLoans.Count - 1
                                    sTest = Split(almCurrentPeriodNewLoans.Item(imCounter2), cmChar, -1, CompareMethod.Text)
                                    dIssueCostBalance = sTest(6)
                                Next
                            End If
                        End If

                        ' The placeholder record is restored, and samRecord(13) is rebuilt with
                        ' eleven parts: the three amounts, four summed balances, the issue-cost
                        ' IRR amount and balance, and two zeros.
                        modUnpack(sPackedRecord)
                        samRecord(13) = sAmortizeAmount & smdot & sRegularAmoAmount & smdot & sLeftoverAmoAmount & smdot & _
                                            Format(dOIDLeftAtStart, "#,##0.00") & smdot & _
                                            Format(dAmoBalAtStart, "#,##0.00") & smdot & _
                                            Format(dAmoBalthruEndOfRPT, "#,##0.00") & smdot & _
                                            Format(dOIDLeftthruEndOfRPT, "#,##0.00")

                        samRecord(13) = samRecord(13) & smdot & sIssueCostIRRAmt & smdot & Format(dIssueCostBalance, "#,##0.00") & smdot & "0.00" & smdot & "0.00"
                    End If

                End If

            End If


            'Adds view items...
            For imCounter2 As Integer = 1 To 1
                If (RB9.Checked AndAlso modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate)) OrElse _
                    (bAddedToATable AndAlso modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) AndAlso _
                    (bInterestAccrualActualReport Or bInterestAccrualReversal Or bCashDueReport Or bCouponStatusReport)) OrElse _
                    (bFinalizedReport AndAlso samRecord(59) = "") Then
                    Exit For
                End If
                almNewRecords.Add(modPack)
            Next

        Next

        qsubPBar(almRecords.Count + 1, 0, " ")
        If Not bmCancelPBar Then

            bmAllowPBarToCancel = True

            ' For a new-records report, the list is narrowed to records new as of sCalcDate.
            If bNewRecordsReport Then
                almNewRecords = pfunModReportNewRecordsOnly(almNewRecords, sCalcDate)
            End If

            imRVWidthReportNumber = 2
            Try

                bmAllowPBarToCancel = True
                ' With nothing to report, an explanation is shown and bmCancelPBar is set, which
                ' skips the report view, allocation, journal and posting file.
                If almNewRecords.Count = 0 Then
                    psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    psubmodLVUpdatePbar(3, "", 11, 0)
                    Dim sMsg As String = smFeed
                    sMsg = sMsg & "No records meet the requirements for this report." & smFeed
                    Select Case imReportNumber
                        Case 8
                            sMsg = sMsg & smFeed & "Typically due to all Begin Dates being later than the selected Calendar month." & smFeed

                        Case 9
                            sMsg = sMsg & smFeed & "Typically due to no Coupon Payment Due dates, Maturity Dates or other finalization causes falling within the selected Calendar month." & smFeed

                    End Select
                    sMsg = sMsg & smFeed
                    If qfunTrialDemo() Then
                        sMsg = sMsg & "Demo tip:  Try setting the Calendar to a different month and running this report again." & smFeed
                    End If
                    qsubOK(sMsg, "Nothing to report")
                    bmCancelPBar = True

                Else
                    ' Accrual, par and finalized reports each pick their own program name, total
                    ' columns and spreadsheet column formats. The journal flag is set per report.
                    If bInterestAccrualReport Or bParAmortizationReport Or bFinalizedReport Then
                        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
                        If bParAmortizationReport Then
                            imRVWidthReportNumber = 3
                            modReportingSortWork(almNewRecords, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                        Else
                            If bFinalizedReport Then
                                'Report 41 is the J.E. listing
                                bmMoreReportsAreComing = False
                                smPopulateExcelWithColorColumnFormats = "A,D,M,M,M,M,M,M,A"
                                bIncludeTheJournal = False
                                modReportingSortWork(almNewRecords, "", "41", "VALREREL72FINALIZEDREPORT", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                                imRVWidthReportNumber = 16
                            End If

                            If bInterestAmoNETreport Then
                                imRVWidthReportNumber = 5
                                Dim sTotalsColumns As String = ""
                                Dim sSubtotalColumns As String = "41"   ' Always total the Journal Entry Amounts
                                Select Case imReportNumber
                                    Case 3
                                        sTotalsColumns = "3,9,10,11"
                                        sSubtotalColumns = "9,10,11"
                                        bIncludeTheJournal = True
                                        bmMoreReportsAreComing = True
                                        Dim sProgramName As String = "USCFASBTB"
                                        smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,D,R,A"
                                        bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = True
                                        modReportingSortWork(almNewRecords, sTotalsColumns, sSubtotalColumns, sProgramName, bIncludeDetail, _
                                                             ListView1.Columns(2).Text, sExtraReportTitle)
                                        imRVWidthReportNumber = 17
                                End Select
                            Else

                                If bCouponStatusReport Then
                                    bmMoreReportsAreComing = False
                                    smPopulateExcelWithColorColumnFormats = "A,D,M,M,M,M,M,M,D,D,D,A"
                                    bIncludeTheJournal = False
                                    modReportingSortWork(almNewRecords, "9,10", "9,10", "VALREREL72COUPONSTATUSREPORT", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                                    imRVWidthReportNumber = 15
                                End If
                                If bCashDueReport Then
                                    bmMoreReportsAreComing = False
                                    smPopulateExcelWithColorColumnFormats = "A,D,D,M,M,M,M,M,M,M,D,D,D,D,A"
                                    bIncludeTheJournal = False
                                    modReportingSortWork(almNewRecords, "9,10", "9,10", "VALREREL72CASHDUEREPORT", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                                    imRVWidthReportNumber = 14
                                End If
                                If bInterestAccrualActualReport Then
                                    bmMoreReportsAreComing = True
                                    smPopulateExcelWithColorColumnFormats = "A,D,M,M,M,M,D,D,D,M,M,A"
                                    modReportingSortWork(almNewRecords, "9,10", "9,10", "VALREREL72INTERESTACCRUAL", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                                    imRVWidthReportNumber = 12
                                    bIncludeTheJournal = True
                                End If
                                If bInterestAccrualReversal Then
                                    bmMoreReportsAreComing = True
                                    smPopulateExcelWithColorColumnFormats = "A,D,M,M,M,D,D,D,D,A"
                                    modReportingSortWork(almNewRecords, "9,10", "9,10", "VALREREL72INTERESTACCRUALREVERSAL", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                                    bIncludeTheJournal = True
                                    imRVWidthReportNumber = 13
                                End If
                            End If
                        End If
                        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
                    Else

                        Select Case smUSCchoice
                            Case "13", "44"
                                ' With RB6 checked, and outside issue-cost runs, discount
                                ' recognition is treated as something other than income in the
                                ' journal.
                                If RB6.Checked Then
                                    If Not bDoingIssueCosts Then
                                        bFASBDiscountIsIncome = False
                                    End If
                                End If

                                If bColumnFisIssueCosts Or bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly Then
                                    sExtraReportTitle &= ""
                                Else
                                    sExtraReportTitle &= ""

                                End If
                        End Select

                        If Not bDoingRowHeaderReport Then
                            '/////////////////////////////////////////////////////////////////////////////////////////////////////////////
                            'COUPON OUTPUT
                            If imReportNumber = 5 Then
                                smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,M,M,M,M,M,M,M,M,D,D,R,R,A"
                                Dim sTotalsColumns As String = "3,9,10,11"
                                Dim sSubtotalColumns As String = "9,10,11"
                                Dim sProgramName As String = "VALREREL72RECONCILIATIONREPORTFORISSUERS"
                                imRVWidthReportNumber = 18
                                sExtraReportTitle = ""
                                smReportViewBigTitle = "Reconciliation Report for the selected period"
                                Dim sResponse As String
                                Dim sMsg As String = smFeed
                                sMsg &= "Report Period: " & ListView1.Columns(2).Text & smFeed
                                sMsg &= cmItalic & cmFont08 & "(period can be from any calendar month for 1 to 60 months)" & smFeed
                                sMsg &= smFeed
                                sMsg &= "The Reconciliation Report can be run with or without subtotals" & smFeed
                                If bmVALREREL72BusinessVersion Then
                                    sMsg &= "by general ledger Balance Sheet accounts." & smFeed
                                Else
                                    sMsg &= "by column U values." & smFeed
                                End If
                                sMsg &= smFeed
                                sMsg &= "Y = Yes, include subtotals" & smFeed
                                sMsg &= "N = No subtotals (listing only with Report Totals)" & smFeed
                                sMsg &= smFeed
                                sResponse = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Which output format", "YNC", "N", "")
                                If sResponse = "C" Then
                                    bmCancelPBar = True
                                    GoTo M00
                                ElseIf sResponse = "N" Then
                                    sTotalsColumns = ""
                                    sSubtotalColumns = ""
                                End If
                                If sResponse = "Y" And bmVALREREL72BusinessVersion = False Then
                                    sTotalsColumns = "3,9,10"
                                    sSubtotalColumns = "9,10"
                                End If
                                modReportingSortWork(almNewRecords, sTotalsColumns, sSubtotalColumns, sProgramName, bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                            Else
                                'INTEREST OUTPUT AND TRIAL BALANCES
                                smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,D,R,A"
                                Dim sTotalsColumns As String = ""
                                Dim sSubtotalColumns As String = ""
                                ' The trial balance adds the journal only for report 2 in the
                                ' business version. Outside the business version, the program name
                                ' changes and totals use columns 9 and 10.
                                If imReportNumber = 2 Then
                                    sTotalsColumns = "3,9,10,11"
                                    sSubtotalColumns = "9,10,11"
                                    If bmVALREREL72BusinessVersion Then
                                        bIncludeTheJournal = True
                                        bmMoreReportsAreComing = True
                                    End If
                                Else
                                    bIncludeTheJournal = False
                                    bmMoreReportsAreComing = False
                                End If

                                Dim sProgramName As String = "USCFASBTB"
                                If Not bmVALREREL72BusinessVersion Then
                                    sProgramName = "VALREREL72TRIALBALANCE"
                                    sTotalsColumns = "9,10"
                                    sSubtotalColumns = "9,10"
                                End If
                                modReportingSortWork(almNewRecords, sTotalsColumns, sSubtotalColumns, sProgramName, bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                            End If
                            '/////////////////////////////////////////////////////////////////////////////////////////////////////////////
                        Else
                            '/////////////////////////////////////////////////////////////////////////////////////////////////////////////
                            Dim sTotalsColumns As String = ""
                            ' With bmVALREREL53IsActive only column 32 is subtotaled and nothing is
                            ' totaled. Otherwise columns 41 and 32 get both.
                            Dim sSubtotalColumns As String = "32"
                            If Not bmVALREREL53IsActive Then
                                sTotalsColumns = "41,32"
                                sSubtotalColumns = "41,32"
                            End If
                            smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,D,R,A"
                            Dim sProgramName As String = "USCFASBTB"
                            If Not bmVALREREL72BusinessVersion Then sProgramName = "VALREREL72TRIALBALANCE"
                            modReportingSortWork(almNewRecords, sTotalsColumns, sSubtotalColumns, sProgramName, bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                            bIncludeTheJournal = False
                            '/////////////////////////////////////////////////////////////////////////////////////////////////////////////
                        End If
                    End If
                End If

            Catch ex As Exception
                ' A failure while sorting or building is reported, and bmCancelPBar stops every
                ' later stage.
                qsubInternalError("An error occurred while building the report." & smFeed, ex.ToString & smFeed)
                bmCancelPBar = True
            End Try
        End If
M00:
        ' The M00 target also frees the built records before the view opens.
        almNewRecords = New ArrayList

        bmAllowPBarToCancel = False
        If Not bmCancelPBar Then
            Dim bCurrentPrinter As Boolean = bmReportPrinter
            Dim bCurrentLandscape As Boolean = bmLandscape
            ' The view opens in landscape and not sent straight to the printer. The user's printer
            ' and orientation settings are restored afterwards.
            bmLandscape = True
            bmReportPrinter = False
            bmAllowPBarToCancel = True
            qfunOpenAForm(FPBarForm, "REPORTVIEW")
            '/////////////////////////////////////////////////////////////////////////////// CLEAR
            imRVWidthReportNumber = 1 'Reset to basic report view value when leaving the SUB so FORMS does not use last report number
            '/////////////////////////////////////////////////////////////////////////////// CLEAR
            bmReportPrinter = bCurrentPrinter
            bmLandscape = bCurrentLandscape
        End If

        '//////////////////////////////////////////////////////////////////////////////////
        smPopulateExcelWithColorColumnFormats = ""
        bmAllowPBarToCancel = False
        modReportingClear()

        If Not bmVALREREL72BusinessVersion Then bIncludeTheJournal = False

        ' Without a journal, bmCancelPBar is set, so allocation, the journal voucher and the
        ' posting file below are all skipped. Outside the business version this always happens.
        If Not bIncludeTheJournal Then bmCancelPBar = True
        '//////////////////////////////////////////////////////////////////////////////////

        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        If Not bmCancelPBar And bmAllocate Then
            ' Methods and cost centers are read only when their lists are empty.
            ' psubF9LoadSetupEditPMethods and this routine empty them, so edits are picked up.
            If almMethods.Count = 0 Then modAllocateReadMasterMethods()
            If imError = False Then
                If almCostCenters.Count = 0 Then modAllocateReadCostCenters()
                If imError = False Then
                    bmDidAnyAllocationsOccur = False
                    smJVLineDebits = ""

                    ' salPage gets three title lines: the company, the run time and a note on the
                    ' in and out counters. imTitleLines tells the view how many there are.
                    salPage.Add(samCompanies(0, 4))
                    salPage.Add("As of: " & Date.Now)
                    salPage.Add("In, Out = counters for system purposes only.")
                    imTitleLines = 3
                    almJVArray = modfunAllocateAllocate(almJVArray, False, True)
                    If bmDidAnyAllocationsOccur Then
                        salPage.Add(" ")
                        Dim bAllocPrinterHold As Boolean = bmReportPrinter
                        bmReportPrinter = False
                        salPage.Add(" ")
                        ' The allocation report opens under width layout 9, and only when there
                        ' are view columns to show.
                        If MLVColumns.Count > 0 Then
                            imRVWidthReportNumber = 9
                            bmAllowPBarToCancel = True
                            qfunOpenAForm(FPBarForm, "REPORTVIEW")
                            bmAllowPBarToCancel = False
                            imRVWidthReportNumber = 1
                        End If
                        bmReportPrinter = bAllocPrinterHold
                        salPage = New ArrayList
                    End If
                End If
            End If
        End If
        imError = 0 'reset error


        If Not bmCancelPBar Then
            ' modJVCreateALittleJournalVoucher can set bmCancelPBar, which is checked again before
            ' the voucher is shown.
            modJVCreateALittleJournalVoucher(sExtraReportTitle)
            If Not bmCancelPBar Then
                bmAllowPBarToCancel = True
                smReportViewBigTitle = "Journal Voucher"
                qfunOpenAForm(Me, "REPORTVIEW")
                smReportViewBigTitle = ""
                '/////////////////////////////////////////////////////////////////////////////// CLEAR
                imRVWidthReportNumber = 1 'Reset to basic report view value when leaving the SUB so FORMS does not use last report number
                '/////////////////////////////////////////////////////////////////////////////// CLEAR
            End If
        End If

        'SET SMSAMRECORD AFTER QFUN OPEN FORM BECAUSE QFUNOPENFORM CLEARS ALL VARS!
        modsubUSCsetSamRecord(smUSCchoice)

        If bParAmortizationReport Then
            amCF(2) = amCF(1)
            bParAmortizationReport = False
        End If

        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""

        If Not bmCancelPBar Then

            ' The posting file is saved under samCompanies(0, 17). Its lines are copied to the
            ' clipboard with feeds removed and then shown for review.
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
            If Not bmCancelPBar Then
                If salPage.Count > 0 Then
                    modDatasubSaveAnyFile(samCompanies(0, 17), "Posting file", salPage, False)

                    Dim salCTPage As New ArrayList
                    For imCounter = 0 To salPage.Count - 1
                        salCTPage.Add(CStr(salPage.Item(imCounter)).Replace(smFeed, ""))
                    Next
                    qsubCopyToClipboard(salCTPage, True, samCompanies(0, 17))

                    bmAllowPBarToCancel = True
                    smReportViewBigTitle = "General Ledger Postings"
                    qsubViewClipboard()
                    smReportViewBigTitle = ""
                End If
            End If
        End If

        bmAllowPBarToCancel = False
    End Sub

    Private Sub psubF9LoadSetupEditPMethods()
        ' Returns at once when the F9 label is hidden, so allocation setup opens only when the
        ' option is on.
        If LabelF9.Visible = False Then Exit Sub
        Dim imCurrentSave As Integer
        Dim imWhatSave As Integer
        Dim bmWasChanged As Boolean
        Dim alSave As New ArrayList
        Dim frm As Form
        ' The current record state and alGraph are saved before the setup form opens, and all are
        ' put back afterwards.
        bmWasChanged = moddata.bmChanged
        imCurrentSave = moddata.imCurrent
        imWhatSave = moddata.imWhat

        If ModListView.alGraph.Count > 0 Then
            alSave.AddRange(ModListView.alGraph)
            ModListView.alGraph = New ArrayList
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' qsubLock leaves imError non-zero when the lock is not obtained. The form then does not
        ' open and imError is reset.
        qsubLock("T")
        If moddata.imError = 0 Then
            frm = New SetupEditPMethods
            ModAllocate.bmWasSetupEditCalledFromFieldsScreen = True

            Try
                frm.ShowDialog(Me)
            Catch exError As Exception
                Dim smError As String = Err.Description & moddata.smFeed &
                    moddata.smFeed & exError.ToString & moddata.smFeed
                qsubInternalError("An error occurred trying to open (or while operating within) module: " & frm.Name & moddata.smFeed, smError)

            Finally
                ' The Finally block disposes the form and releases the "T" lock even when the form
                ' throws.
                frm.Dispose()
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

        ' The allocation caches are emptied so the next journal run reads the methods and cost
        ' centers as edited.
        ModAllocate.almMethods = New ArrayList
        ModAllocate.almCostCenters = New ArrayList

        If alSave.Count > 0 Then
            ModListView.alGraph = New ArrayList
            ModListView.alGraph.AddRange(alSave)
        Else
            ModListView.alGraph = New ArrayList
        End If

        moddata.bmChanged = bmWasChanged
        moddata.imCurrent = imCurrentSave
        moddata.imWhat = imWhatSave

        ModListView.imRVWidthReportNumber = 1

        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)

        ModColor.psubModColorSetFontSizes()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        qsubMoveCursor(alMoveCursorArray)

    End Sub

    Private Sub psubInitialize()

        CBFontSize.Items.Clear()
        Dim n As Integer
        ' Entries "1" to "60" sit at indexes 0 to 59. psubCalculateMonths turns index n into n + 1
        ' months.
        For n = 1 To 60
            CBFontSize.Items.Add(CStr(n))
        Next
        CBFontSize.Text = "1"

        DP1.Value = Date.Today
        LabelMaturedRecords.Text = ""

        ToolTip1.SetToolTip(CBQuickCalcs, " Click dropdown to calculate current, prior year quarter or yearly period. " & smFeed & " Selecting ""Quick Dates"" will return to current month and year. ")

        ' Both quick-date years come from smDate. For example, "04/02/2025" gives "2025" and
        ' "2024", the prior year padded to four digits.
        sThisYearQC = smDate.Substring(6, 4)
        Dim iQ As Integer = CInt(sThisYearQC)
        sLastYearQC = Format(iQ - 1, "0000")

        CBQuickCalcs.Items.Clear()
        With CBQuickCalcs.Items
            .Add("Quick Dates")
            .Add(sThisYearQC & "  Qtr 1")
            .Add(sThisYearQC & "  Qtr 2")
            .Add(sThisYearQC & "  Qtr 3")
            .Add(sThisYearQC & "  Qtr 4")
            .Add(sThisYearQC & "  12 months")
            .Add(sLastYearQC & "  Qtr 1")
            .Add(sLastYearQC & "  Qtr 2")
            .Add(sLastYearQC & "  Qtr 3")
            .Add(sLastYearQC & "  Qtr 4")
            .Add(sLastYearQC & "  12 months")
            .Add("Current month")
            .Add("Current Year-to-Date")
        End With

        LabelCopyRow.Visible = False
        TboxCopyRow.Visible = False

        With RTB2
            ' RTB2 is sized to end level with RTB1 and brought to the front so import results
            ' cover the lower part of the help area.
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()

            Call psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())
        End With

        Call psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        ' Presets are unpacked into samRecord before it is resized and cleared to imMaxFields, so
        ' their values reach the controls first.
        Call psubRefreshInput()                          'in invo module-specific
        ReDim samRecord(imMaxFields)

        samRecord(0) = " "

        Call psubSetLV1ColumnNames()     'choice-specific   *** this sets Lv1 widths

        Select Case smUSCchoice
            ' The discount-treatment choice appears only for choices 13 and 44, and not when VALREREL53
            ' is active.
            Case "13", "44"
                ' The tooltip explains the Income choice and is attached to the box and to both of
                ' its radio buttons.
                If bmVALREREL53IsActive = False Then
                    GroupBox2.Visible = True

                    Dim sMsg As String
                    With ToolTip1
                        sMsg = " Income: If checked, the Journal Voucher will treat " & smFeed
                        sMsg = sMsg & " Discount recognition as income and credit the Column H account. " & smFeed
                        sMsg = sMsg & " For more about this, see ""Discounts are"" in the documentation panel, above. "

                        .SetToolTip(GroupBox2, sMsg)
                        .SetToolTip(RB1, sMsg)
                        .SetToolTip(RB6, sMsg)
                    End With
                End If
        End Select

        If bmCostBasisAccounting Then
            LabelCopyRow.Visible = False
            TboxCopyRow.Visible = False
        End If
    End Sub

    Private Sub psubMyMainMenu()
        ' Builds a fresh menu, naming its first entry after ModForm.MainMenu1's first item, then
        ' clears this form's MainMenu1 and merges the new menu in. Fields such as mMenuF2 and
        ' mMenuF3 keep references so psubF6 can enable them.
        Dim MM2 As New MainMenu
        With MM2.MenuItems
            .Add(ModForm.MainMenu1.MenuItems(0).Text)

            mMenuNETReport = New MenuItem("Report - &NET recap: Interest +/- Discount, Premium", AddressOf btnf8_Click)
            mMenuNETReport.Enabled = False
            mMenuNETReport2 = New MenuItem("Report - &NET recap: Interest Earned +/- Discount, Premium", AddressOf btnf8_Click)
            mMenuNETReport2.Enabled = False

            With .Item(MM2.MenuItems.Count - 1).MenuItems
                ' The open-file entry is left out on the web. Its wording depends on whether a
                ' spreadsheet program is present.
                If bmWeb = False Then
                    If bmTheyHaveExcel Then
                        .Add("Browse for and open &Excel file", AddressOf btnf7_Click)
                    Else
                        .Add("Brows&e for and open a file", AddressOf btnf7_Click)
                    End If
                    .Add("-")
                End If

                .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
                .Add("Bond Settin&gs", AddressOf btnPrintPrefs_Click)

                .Add("-")
                .Add("Spreadsheet row &number:  Append to description", AddressOf psubAppendRowNumberTrue_click)
                .Add("Spreadsheet row n&umber:  Do not append to description", AddressOf psubAppendRowNumberFalse_click)

                .Add("-")
                ' The print and copy entries start disabled and are enabled only after an import
                ' succeeds.
                mMenuFP = New MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                mMenuFP.Enabled = False
                mMenuF3 = New MenuItem("&Copy schedule", AddressOf btnf3_Click)
                mMenuF3.Enabled = False
                .Add(mMenuF3)

                .Add("-")
                mMenuF5 = New MenuItem("Calculator - Enter a &bond to calculate", AddressOf CalculateOneBond_Click)
                mMenuF5.Enabled = True
                .Add(mMenuF5)

                .Add("-")
                .Add("E&xit", AddressOf btnEscape_Click)

                If bmMarketing Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                    .Add("Bigger &ListView", AddressOf psubShowBiggerLV_click)
                End If
            End With

            .Add(WBarEdit)

            .Add("&Paste")
            With .Item(MM2.MenuItems.Count - 1).MenuItems
                .Add("&Paste worksheet records", AddressOf btnf6_Click)
            End With

            ' With VALREREL53 active, Reports holds only the print and sort entry; the accounting list
            ' and graph are left out.
            If bmVALREREL53IsActive = False Then
                .Add("&Reports")

                With .Item(MM2.MenuItems.Count - 1).MenuItems
                    mmenuF8 = New MenuItem("Report - &Accounting Reports List", AddressOf btnf8_Click)
                    mmenuF8.Enabled = False
                    .Add(mmenuF8)

                    mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)

                    ' The Graph entry exists only for choices 13, 40 and 44, the same choices
                    ' psubF11 builds graph rows for.
                    Select Case smUSCchoice
                        Case "13", "40", "44"
                            .Add("-")
                            mmenuF11 = New MenuItem("&Graph", AddressOf btnf11_Click)
                            mmenuF11.Enabled = False
                            .Add(mmenuF11)
                    End Select
                End With
            Else
                .Add("&Reports")

                With .Item(MM2.MenuItems.Count - 1).MenuItems
                    mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)
                End With
            End If

            .Add("&View")
            With .Item(MM2.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
                Dim mMenuFont As New MenuItem("Font: &Size only")
                pfunModColorGetViewMenuFonts(mMenuFont)
                ' The first font-size entry is removed after the shared builder fills the submenu.
                mMenuFont.MenuItems.RemoveAt(0)
                .Add(mMenuFont)
            End With

            .Add("&Help")
            With .Item(MM2.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)

                .Add("-")
                .Add("&Enlarge Help display", AddressOf btnf1_Click)

                .Add("-")
                ' The price, email and phone entries appear only when a price page link is set.
                If Trim(smPricePageLink) <> "" Then
                    .Add("&Prices", AddressOf qsubAboutHelp_Click)
                    .Add("-")
                    .Add("&Email a question", AddressOf qsubAboutHelp_Click)
                    .Add("-")
                    .Add("&Call us", AddressOf qsubAboutHelp_Click)
                    .Add("-")
                End If

                .Add(WBarAbout)
            End With
        End With

        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(MM2)
    End Sub

    Private Sub psubPrintListView(ByVal buseRV As Boolean)
        ' bUseReportView tells the print thread whether to open the report view or print directly.
        bUseReportView = buseRV
        Me.Cursor = Cursors.WaitCursor
        bmCancelPBar = False
        ' psubPrintListViewThreadStart runs on oThread under the "Print schedule" progress bar.
        oThread = New Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Print schedule")


        '11/16/17 set up colors for the listview
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        'header for listview
        salPage = New ArrayList

        bmCancelPBar = False
        qsubDoing(False, "")

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor

        ' qsubLock("P") leaves imError non-zero when the lock fails. The preferences form opens
        ' only when it stays 0.
        qsubLock("P")

        If imError = 0 Then
            Dim FormPP As Form = New FormPrintPrefs
            Try
                FormPP.ShowDialog(Me)

            Catch ex2 As Exception
                Dim sMsg As String = Err.Description & smFeed & smFeed & ex2.ToString & smFeed
                qsubInternalError("An error occurred trying to open (or while operating within) module: " & FormPP.Name & smFeed, sMsg)
            Finally
                ' The form is disposed and the "P" lock released even when the form throws. Unlock
                ' errors are ignored.
                FormPP.Dispose()

                Try
                    Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If

        ModForm.qsubMoveCursor(alMoveCursorArray)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubSaveInputData()
        ' Preferences are written into the shared samRecord, replacing whatever record was
        ' unpacked there. Fields 3 to 6 hold "T" or "F" in the layout that psubRefreshInput reads
        ' back.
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

        ' Field 5 is "F" when premium shows as plus and "T" when it shows as minus.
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
        alWrite.Add(moddata.modPack())
        ' The packed line is saved as the single line of the presets file, which psubRefreshInput
        ' reads on the next open.
        moddata.modDatasubSaveAnyFileNew(ModDocVALREREL.smVALRERELPresets, "Input Data", alWrite, True)

    End Sub

    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted
        '2005.11.17
        'Font Size changed will be used as the number of months to add
        Try
            ' The dropdown is closed before the slow recalculation so it does not stay open.
            CBFontSize.DroppedDown = False
        Catch exc As Exception
        End Try
        psubCalculateMonths()
        ' A count of 0 is shown as "1". For example, index 11 gives 12 months and shows "12".
        If iSecondPeriodMonths = 0 Then CBFontSize.Text = "1" Else CBFontSize.Text = iSecondPeriodMonths
        CBFontSize.Refresh()
    End Sub

    Private Sub CalculateOneBond_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The VALREREL choice and working file names are switched for the single-bond form and restored
        ' afterwards, so this screen's files are used again on return.
        Dim sSaveChoice As String = ModDocVALREREL.smUSCchoice
        ' Cost basis opens the calculator under choice "71" and all other cases under "54". Unlike
        ' the double-click path, bmUSCcrossapp stays False.
        If moddata.bmUseCostBasis Then
            ModDocVALREREL.smUSCchoice = "71"
        Else
            ModDocVALREREL.smUSCchoice = "54"
        End If
        ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
        ModDocVALREREL.bmUSCcrossapp = False
        Dim alSave As New ArrayList
        If ModListView.alGraph.Count > 0 Then
            alSave.AddRange(ModListView.alGraph)
            ModListView.alGraph = New ArrayList
        End If
        ' ibShortCount is saved because the calculator can change the import limit this screen
        ' uses.
        Dim iSaveShortCount As Integer = moddata.ibShortCount
        qfunOpenAForm(Me, "VALREREL")
        moddata.ibShortCount = iSaveShortCount
        If alSave.Count > 0 Then
            ModListView.alGraph = New ArrayList
            ModListView.alGraph.AddRange(alSave)
        Else
            ModListView.alGraph = New ArrayList
        End If
        ModDocVALREREL.smUSCchoice = sSaveChoice
        ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
        ModListView.imRVWidthReportNumber = 1
        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
        ModDocVALREREL.bmUSCcrossapp = False
    End Sub

    Private Function pfunCalculateOID() As String
        'this routine also calculates issue costs.
        'in vb6 it was part of the oid filter even though it had a different menu option
        ' since this routine uses the SAM RECORD
        'run this on a loan by loan basis
        'returns an error message in case of trouble or a null string
        'samrecord(3) is set to samrecord(53), the closing date from the loan billing screen
        'principal is in samrecord(2)
        'OID in samrecord(54)


        Dim serrmessage As String = ""
        Try

            'set the dates the same here.


            Dim ddiscount As Double
            samRecord(3) = samRecord(53) ' set closing date same as last billing date that we have already updated for screen memory
            dprincipal = CDbl(samRecord(2))   'principal
            ddiscount = dprincipal * CDbl(samRecord(54)) / 100 'dollar discount
            ' With issue costs, samRecord(54) is taken as a dollar amount. For example, 15,000 on
            ' 1,000,000 principal gives field 4 "15,000.00", fields 29, 33 and 27 "985,000.00",
            ' and field 8 "15,000.00".
            If bOIDcolumnisIssueCosts Then
                ddiscount = CDbl(samRecord(54)) ' this is an issue cost.
                samRecord(44) = "100.00"
            Else
                ddiscount = dprincipal - ddiscount 'dollar adjusted principal
            End If
            samRecord(4) = Format(ddiscount, "#,##0.00") 'adjusted principal
            samRecord(5) = "0.00" 'adjusted principal expense
            samRecord(6) = "D" 'D


            dincome = samRecord(4)  'adjusted principal
            dexpense = samRecord(5)      'adjusted principal expense
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            samRecord(33) = samRecord(29)
            samRecord(27) = samRecord(29)
            ddiscount = dincome - dexpense 'reuse for OID amount always a debit
            ' The amount is made positive before it is stored in field 8.
            If ddiscount < 0 Then ddiscount = ddiscount * -1
            samRecord(8) = Format(ddiscount, "#,##0.00") 'OID issue costs


        Catch ex As Exception

            ' The error text names the OID or issue-cost portion, matching bOIDcolumnisIssueCosts.
            If bOIDcolumnisIssueCosts = False Then
                serrmessage &= "Error during attempt to create data for OID calculation portion" & smFeed

            Else
                serrmessage &= "Error during attempt to create data for Issue Cost calculation portion" & smFeed

            End If

            serrmessage &= ex.ToString & smFeed
        End Try

        Return serrmessage


    End Function

    Private Function pfunPasteData() As Boolean
        ' Reads the clipboard through the copy file into alPastedArray. Replays and file imports
        ' return True without reading anything.
        Dim bOkay As Boolean
        Dim iCounter As Integer

        If bTheyPasted = False Then
            Return True
        ElseIf bTheFileWasImported Then
            Return True
        End If

        moddata.alExcelFileNamesAndSheets = New ArrayList
        bThisIsSecondPass = False
        alPastedArray = New ArrayList
        bOkay = True

        ' The single-pass loop groups the clipboard check, the save and the reply.
        For iCounter = 1 To 1

            Dim smError As String = ""
            Try
                ' Non-text clipboard data, or a clipboard error, sets bOkay False and records an
                ' explanation for RTB2.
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
                ' The clipboard text is saved to smUSCcopyfile. On the web the rows come from
                ' alPasteWeb, and on the desktop they are read back from the file.
                bOkay = moddata.modDatafunGetClipboardAndSaveToPasteFile(ModDocVALREREL.smUSCcopyfile)

                If bOkay = True Then
                    If ModCustomer.bmWeb = True Then
                        If moddata.alPasteWeb.Count > 0 Then
                            alPastedArray.AddRange(moddata.alPasteWeb)
                            moddata.alPasteWeb = New ArrayList
                        End If
                    Else
                        alPastedArray = moddata.modDataFunReadAnyFile(ModDocVALREREL.smUSCcopyfile, "Importing data")
                    End If
                    Return bOkay
                End If
            End If

            If bOkay = True Then
                Dim di As System.Windows.Forms.IDataObject = System.Windows.Forms.Clipboard.GetDataObject()

                Try
                    'Copy the paste structure into a text file
                    Dim sw As IO.StreamWriter = IO.File.CreateText(moddata.modDataFunGetUserFolder(ModDocVALREREL.smUSCcopyfile, False))
                    sw.Write(CStr(di.GetData(DataFormats.StringFormat)))
                    sw.Flush()
                    sw.Close()

                    alPastedArray = moddata.modDataFunReadAnyFile(ModDocVALREREL.smUSCcopyfile, "Pasted date")

                Catch ex As Exception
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
                ' The error is appended to sRTB2 with a request to copy again, and alPastedArray
                ' is left empty.
                sRTB2 &= smError & moddata.smFeed & _
                "Please copy data and paste again." & moddata.smFeed
                alPastedArray = New ArrayList
                qsubDoing(False, "")
                Me.Refresh()

            End If

        Next iCounter

        ' The progress panel is closed if it is still showing.
        If moddata.ModForm.qPanelDoing.Visible Then
            qsubDoing(False, "")
        End If
        Return bOkay

    End Function

    Private Function pfunRTB2Text() As String

        ' RTB2 is cleared here, and the returned heading becomes its new content.
        RTB2.Clear()
        Return "Import results:" & moddata.smFeed
    End Function

    Private Function pfunRTB2TextOnOpening() As String
        Dim sRTB2 As String
        sRTB2 = "Import results will be displayed here." & moddata.smFeed
        ' The web wording says "Paste" instead of "Import".
        If ModCustomer.bmWeb = True Then
            sRTB2 = "Paste results will be displayed here."
            sRTB2 &= moddata.smFeed
        End If

        sRTB2 &= qfunUSCRTB2StartUpText()
        sRTB2 &= moddata.smFeed

        sRTB2 &= modfunPrintPrefsBondSettings()

        ' The demo prompt to open a spreadsheet appears only on the desktop with a spreadsheet
        ' program present.
        If ModFormatExcel.bmTheyHaveExcel = True AndAlso qfunTrialDemo() = True Then
            If ModCustomer.bmWeb = False Then
                sRTB2 &= moddata.smFeed
                sRTB2 &= "Please click the ""Open Excel"" icon, above, to get started" & moddata.smFeed
            End If
        End If
        Return sRTB2
    End Function

    Private Sub psubAppendRowNumberFalse_click(sender As Object, e As EventArgs)
        bAppendRowNumber = False
        ' The choice is saved at once, so the next import and the next session both use it.
        psubSaveInputData()
        qsubOK(moddata.smFeed & "The spreadsheet row number will not be appended to each column A description during import.", _
                "Row numbers will not be appended")
    End Sub

    Private Sub psubAppendRowNumberTrue_click(sender As Object, e As EventArgs)
        bAppendRowNumber = True
        psubSaveInputData()
        qsubOK(moddata.smFeed & "The spreadsheet row number will be appended to each column A description during import.", _
                "Row numbers will be appended")
    End Sub

    Private Sub psubF6ThreadForBonds()
        ' this is a threaded procedure

        Try

            qsubPBarBeginoThread(Me)

            imError = 0
            bmCancelPBar = False

            psubFillListViewForBonds()

            If Not bmCancelPBar Then

                Dim bDoIt As Boolean = False

                ' The monthly-amount export below runs only when bDoIt is True.
                If imGraphPeriodInMonths > 1 Then
                    If bmCostBasisAccounting Then
                        bDoIt = False
                    End If 'bmCostBasisAccounting
                End If 'imGraphPeriodInMonths > 1

                If bDoIt Then
                    'create the monthly data here

                    Dim sMonthlyAmounts As New ArrayList

                    Dim dMultiplier As Double = 1
                    Dim sTitleForAmount As String = "Coupon Interest + Discount - Premium: "
                    If bIssueCostsAreGreaterThanZero = True Then sTitleForAmount = "Interest + Discount - Premium + Issue Cost: "

                    ' A negative grand total flips the sign of every amount. For example, -5,000
                    ' becomes "5,000.00" and each month is multiplied by -1.
                    If imGraphMonthlyAmounts(0) < 0 Then
                        dMultiplier = -1
                        imGraphMonthlyAmounts(0) *= dMultiplier
                    End If

                    sMonthlyAmounts.Add(cmChar & sTitleForAmount & Format(imGraphMonthlyAmounts(0), "#,##0.00"))  'add the grand total

                    Dim i As Integer = 0
                    For i = 1 To imGraphPeriodInMonths
                        sMonthlyAmounts.Add(smGraphRowDescriptions(i) & cmChar & Format((imGraphMonthlyAmounts(i) * dMultiplier), "#,##0.00"))
                    Next

                    ' The monthly lines are saved to samCompanies(0, 15) and loaded onto the
                    ' clipboard on the desktop. The graph accumulators are then cleared.
                    Dim sFile As String = samCompanies(0, 15)

                    If bmWeb = False Then
                        modDatasubSaveAnyFileNew(sFile, "ReportView", sMonthlyAmounts, True)
                        ModForm.qsubSetDataObjectFromAFile(sFile)
                    End If 'bmWeb = False

                    ModForm.qsubOK(moddatafunHowToCreateAGraph() & ModForm.qfunPadForBiggerMsgBox(200), "Open Excel or another spreadsheet and view a graph")

                    bmGraphAccumulateData = False
                    imGraphPeriodInMonths = 0
                    imGraphMonthlyAmounts = New Double(1) {}
                    smGraphRowDescriptions = New String(1) {}

                End If 'bDoIt
            End If 'bmCancelPBar = False

            qsubPBarEndoThread()
            ' The horizontal scroll bar is sized to the filled list after the progress bar closes.
            psubListViewSetHorizontalBar(ListView1, LBar2)


        Catch ex As Exception

            qsubThreadExError(ex.Message, ex.ToString)

        End Try 'Primary error trapping

        ' imError is cleared whether or not the thread failed.
        imError = 0

    End Sub 'psubF6ThreadForBonds

    Private Sub psubRefreshInput()
        ' On the web, the defaults and fixed column widths are set and no presets file is read.
        If bmWeb Then
            samRecord(2) = "1"
            RB1.Checked = True
            TboxCopyRow.Text = "1"
            RB8.Checked = True
            RBPremiumIsMinus.Checked = True

            With ListView1
                .Columns(0).Width = 350
                .Columns(1).Width = 85
                .Columns(2).Width = 105
                .Columns(3).Width = 135
                .Columns(4).Width = 110
                .Columns(5).Width = 110
                .Columns(6).Width = 100
                .Columns(7).Width = 100
                .Columns(8).Width = 100
                .Columns(9).Width = 90
            End With
        Else

            ' The first line of the presets file is unpacked. Fields 3 to 6 set the radio buttons
            ' and row-number choice in the layout psubSaveInputData writes.
            If IO.File.Exists(smVALRERELPresets) Then
                Try
                    modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))

                    mMenuRefresh.Enabled = True

                    If samRecord(3) = "F" Then
                        RB6.Checked = True
                    Else
                        RB1.Checked = True
                    End If

                    If samRecord(4) = "F" Then
                        RB9.Checked = True
                    Else
                        RB8.Checked = True
                    End If

                    If samRecord(5) = "F" Then
                        RBPremiumIsPlus.Checked = True
                    Else
                        RBPremiumIsMinus.Checked = True
                    End If

                    If samRecord(6) = "T" Then
                        bAppendRowNumber = True
                    Else
                        bAppendRowNumber = False
                    End If

                Catch
                End Try
            Else
                samRecord(2) = "1"
                RB1.Checked = True
            End If
            ' On the desktop the copy row always starts at "1".
            TboxCopyRow.Text = "1"
        End If

    End Sub

    Private Sub psubSetLV1ColumnNames()
        ' samRecord(14) is set to "1" and the zero-rate flag is cleared before the headings are
        ' written.
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False

        ' The headings of what the fill writes in each column; the fill names column 2 by the
        ' calculated month ("Dec'2026 Reduction"). Index 12 needs a 13th column.
        With ListView1
            .Columns.Item(1).Text = "Prem/Disc"
            .Columns.Item(2).Text = "Reduction"
            .Columns.Item(3).Text = "Accumulated"
            .Columns.Item(4).Text = "P/D Balance"
            .Columns.Item(5).Text = "Code"
            .Columns.Item(6).Text = "EIR"
            .Columns.Item(7).Text = "Coupon"
            .Columns.Item(8).Text = "Coupon Interest"
            .Columns.Item(9).Text = "Begin Date"
            .Columns.Item(10).Text = "Action Date"
            .Columns.Item(11).Text = "Maturity"
            .Columns.Item(12).Text = ""
            ' The rows are cleared through the invoke helper, so the headings change with an empty
            ' list.
            ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)
        End With

        ' Saved widths for layout 25 load only while the form is still loading, so later resets
        ' keep the user's widths.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 25
            Call modLVsubgetReportWidths(ListView1)
        End If

    End Sub

    Private Sub psubShowBiggerLV_click(ByVal sender As Object, ByVal e As System.EventArgs)
        'After hiding the side buttons, expand the list view
        'ONLY FOR VALREREL63 and VALREREL17 

        bListViewIsBigger = True

        RTB2.Visible = False
        RTB2.SendToBack()

        RTB1.Visible = False
        RTB1.SendToBack()

        GroupBoxBeginDate.Top = DP1.Top + DP1.Height + 6
        GroupBoxDisplayPremium.Top = GroupBoxBeginDate.Top
        LabelMaturedRecords.Top = GroupBoxBeginDate.Top
        Label1.Top = LabelMaturedRecords.Top + LabelMaturedRecords.Height

        LabelClick.Left = GroupBoxBeginDate.Left
        DP1.Width += 10
        DP1.Left = LabelClick.Left + LabelClick.Width + 2
        GroupBoxDisplayPremium.Left = DP1.Left
        LabelMonthsToCalculate.Width = 110
        LabelMonthsToCalculate.Left = DP1.Left + DP1.Width + 2
        CBFontSize.Left = LabelMonthsToCalculate.Left + LabelMonthsToCalculate.Width + 2
        CBQuickCalcs.Left = CBFontSize.Left + CBFontSize.Width + 4
        LabelMaturedRecords.Left = LabelMonthsToCalculate.Left + 10
        Label1.Left = LabelMaturedRecords.Left

        Panel1.Top = GroupBoxBeginDate.Top + GroupBoxBeginDate.Height + 4
        ' Panel1 takes the form height minus its top, the caption, the menu and one scroll bar.
        Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight + _
            SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
        ListView1.Height = Panel1.Height - ListView1.Top
        Panel1.BringToFront()

    End Sub


    Private Sub psubCalculateMonths()
        ' Returns while loading, so no recalculation can start before the form is ready.
        If bIAmLoaded = False Then Return
        'Calculate the indicated number of months besides the built-in month
        Dim iTempSecond As Integer
        Try
            ' No selection gives -1, which yields 0 months; the handler then shows "1".
            iTempSecond = CBFontSize.SelectedIndex
        Catch
            iTempSecond = 1
        End Try
        ' With one month already in effect and index 0 chosen, nothing is recalculated.
        If iSecondPeriodMonths = 0 And iTempSecond = 0 Then Return
        iTempSecond += 1
        iSecondPeriodMonths = iTempSecond
        'simulate pasting
        Dim e As New EventArgs
        Dim f As New Button
        ' The month change replays the import through btnSecondPass_Click.
        btnSecondPass_Click(f, e)
    End Sub

    Private Sub btnSecondPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'simulates button f6 
        'Must save the pasted array in order to be recalculated
        bThisIsSecondPass = True
        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)

        alReDoArray = New ArrayList
        bTheyPasted = False
        Me.btnf6_Click(sender, New EventArgs())
        bTheyPasted = True

        bThisIsSecondPass = False
        ' alGraph is emptied so psubF11 rebuilds graph rows from the recalculated records.
        alGraph = New ArrayList

    End Sub


    ''' <summary>
    ''' A "C" (costs) row is a credit: its amounts are made negative before they are added to the totals.
    ''' </summary>
    Private Sub psubMakeSamCreditNegative()
        ' Non-blank fields 8, 24, 25 and 26 become negative. For example, "1,500.00" becomes
        ' "-1,500.00" and "-200.00" stays "-200.00". Unparsable text is left as it is.
        For Each iField As Integer In New Integer() {8, 24, 25, 26}
            Try
                If Trim(samRecord(iField)) <> "" Then
                    samRecord(iField) = Format(-Math.Abs(CDbl(samRecord(iField))), "#,##0.00")
                End If
            Catch
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Adds to ListView1 one subtotal line for each of debt, costs, premium and discount rows of dTotalsTable
    ''' that have a count: the caption, then columns 1 to 4 (amount, this period, accumulated, balance)
    ''' and the NPV-is-debt amount.
    ''' </summary>
    Private Sub psubDisplayTotalsTable(ByVal sCaption As String, ByVal dTotalsTable(,) As Double, ByVal dNPVisDebt As Double)
        ' Names match table rows 1 to 4. Row 0 is unused, and row 1 is labelled with sDebt.
        Dim saRowNames() As String = {"", sDebt, "Costs", "Premium", "Discount"}
        For iRow As Integer = 1 To imatrixrows
            ' Rows with a zero count are skipped, so empty categories produce no line.
            If dTotalsTable(iRow, 0) = 0 Then Continue For
            Dim lvi As ListViewItem = pfunLVNewWHITEFiller(sCaption & " " & saRowNames(iRow) & " Count: " & CStr(dTotalsTable(iRow, 0)))
            lvi.BackColor = ModColorST1
            With lvi
                ' Subitems 1 to 4 hold the amounts and 5 to 12 stay blank. Subitem 13 holds the
                ' NPV for row 1 only, and subitem 14 holds table column 14.
                For iCol As Integer = 1 To 4
                    .SubItems.Add(Format(dTotalsTable(iRow, iCol), "#,##0.00"))
                Next
                For iCol As Integer = 5 To 12
                    .SubItems.Add("")
                Next
                If iRow = 1 Then .SubItems.Add(Format(dNPVisDebt, "#,##0.00")) Else .SubItems.Add("")
                .SubItems.Add(Format(dTotalsTable(iRow, 14), "#,##0.00"))
            End With
            modLVAdd(ListView1, pfunLVBlue(lvi, 1, "1", True))
            ' The "Group" marker keeps alIDindex parallel to the rows, so double-clicking a total
            ' line does nothing.
            alIDindex.Add("Group")
        Next
    End Sub

    ''' <summary>
    ''' A SUBGROUP row closes the records above it: their totals (rolled into dDebtTotals record by record)
    ''' are shown under the subgroup's name and cleared for the next subgroup.
    ''' </summary>
    Private Sub PsubDisplaySUBGROUPTotals(ByVal sSubGroupname As String, ByVal srow As String)
        ' After the subtotal lines are shown, every column of dDebtTotals and the subgroup count
        ' and NPV are zeroed.
        psubDisplayTotalsTable("SubTotal " & Trim(sSubGroupname) & ":", dDebtTotals, dSUBGROUPNPVisDebt)
        For iRow As Integer = 1 To imatrixrows
            For iCol As Integer = 0 To imatrixcount
                dDebtTotals(iRow, iCol) = 0
            Next
        Next
        dSubGroupCount = 0
        dSUBGROUPNPVisDebt = 0
    End Sub

    ''' <summary>
    ''' A GROUP row closes the records above it: the group totals are shown under the group's name and
    ''' cleared, together with any open subgroup.
    ''' </summary>
    Private Sub PsubDisplayGroupTotals(ByVal sGroupname As String, ByVal srow As String)
        ' A group total clears the subgroup table too, so the next group starts with no open
        ' subgroup.
        psubDisplayTotalsTable("Total " & Trim(sGroupname) & ":", dGroupTotals, dGroupNPVisDebt)
        For iRow As Integer = 1 To imatrixrows
            For iCol As Integer = 0 To imatrixcount
                dGroupTotals(iRow, iCol) = 0
                dDebtTotals(iRow, iCol) = 0
            Next
        Next
        dGroupCount = 0 : dSubGroupCount = 0
        dGroupNPVisDebt = 0 : dSUBGROUPNPVisDebt = 0
    End Sub

    ''' <summary>
    ''' The file totals, shown after the last record.
    ''' </summary>
    Private Sub psubdoFileTotals()
        Dim lviBlank As ListViewItem = pfunLVNewWHITEFiller("")
        ' The blank separator has 15 subitems to match the list's columns and is marked "Group" in
        ' alIDindex.
        lviBlank.SubItems.AddRange({"", "", "", "", "", "", "", "", "", "", "", "", "", "", ""})
        modLVAdd(ListView1, lviBlank)
        alIDindex.Add("Group")
        psubDisplayTotalsTable("File Total:", dtotals, dTotalNPVisDebt)
        modLVDone(ListView1)
    End Sub

    Private Sub psubPrintListViewThreadStart()
        ' Runs the print on the worker thread under the progress bar. Any exception is reported
        ' through qsubThreadExError.
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False

            psubPrintListViewThread()

            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try

        imError = 0
    End Sub

    Private Sub psubPrintListViewThread()

        Dim i As Integer = ListView1.Items.Count

        qsubPBar(-1, i, "Formatting " & CStr(i) & " rows ....")

        alMLVColumnNames = New ArrayList()
        MLVColumns = New ArrayList()
        MLV = New ArrayList()

        MLVText = modfunUSCname(smUSCchoice) & smFeed

        MLVText = MLVText & "Calculation and Balances as of " & ListView1.Columns(2).Text & smFeed

        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        imTitleLines = 4

        Dim bSaveReportPrinter As Boolean = bmReportPrinter
        Dim bSaveLandscape As Boolean = bmLandscape
        Try

            ' RF and RD get 12 entries, 14 with field 46 active, or 16 with fields 46 and 47. Each
            ' entry is read from the list column of the same index, so ListView1 needs that many
            ' columns.
            If bField46Active Then

                ReDim RF(13)
                ReDim RD(13)

                imTitleLines = imTitleLines + 1

                If bField47Active Then
                    ReDim RF(15)
                    ReDim RD(15)
                End If

            Else

                ReDim RF(11)
                ReDim RD(11)

            End If

            RF(0) = "L17"               '   Group desc
            RF(1) = "R07"               '   ttl cnt

            RF(2) = "R13"               '   eop $
            RF(3) = "R13"               '   amortization
            RF(4) = "R13"               '   accrual
            RF(5) = "R13"               '   accumulated amort
            RF(6) = "R14"               '   extension
            RF(7) = "R14"               '   cost basis

            RF(8) = "R08"               '   coupon rate
            RF(9) = "R08"               '   eir rate
            RF(10) = "R07"              '   gap

            RF(11) = "R02"              '   group number

            If bField46Active Then
                RF(12) = "R13"              '   eop $
                RF(13) = "R13"              '  amortization
                If bField47Active Then
                    RF(14) = "R13"              '   eop $
                    RF(15) = "R13"              '  amortization
                End If
            End If

            smFormReportViewSortStuff = ""

            Dim j As Integer
            Dim s As String
            Dim m As Integer

            ' Each heading is trimmed into RD and its format code added to the sort string,
            ' separated by cmChar.
            For j = 0 To UBound(RD)
                RD(j) = Trim(ListView1.Columns(j).Text)
                smFormReportViewSortStuff = smFormReportViewSortStuff & RF(j) & cmChar
            Next

            If bField46Active Then

                ' With field 46 active, the heading splits into two lines. The second puts the
                ' extra headings in slots 4 to 7.
                salPage.Add(modfunListViewJoin("C"))
                salPage.Add("<Underline>")
                salPage(salPage.Count - 2) = modfunListViewJoinSalPageOnly(0, 11)

                RD(0) = "  "
                RD(1) = " "
                RD(2) = " "
                RD(3) = " "
                RD(4) = ""
                RD(5) = ""
                RD(6) = ""
                RD(7) = ""
                RD(8) = ""
                RD(9) = ""
                RD(10) = ""
                RD(11) = ""

                If bField46Active Then
                    RD(4) = RD(12)
                    RD(5) = RD(13)
                    RD(12) = ""
                    RD(13) = ""
                    If bField47Active Then
                        RD(6) = RD(14)
                        RD(7) = RD(15)
                        RD(14) = ""
                        RD(15) = ""
                    End If
                End If

                salPage.Add(modfunListViewJoinSalPageOnly(0, 11))

            Else

                salPage.Add("<Underline>")
                salPage.Add(modfunListViewJoin("C"))

            End If

            ' The field list follows the format codes in the sort string. With field 46, and with
            ' field 47, two more "4" entries are added each.
            s = "9,4,5,8,24,25,26,27,3,22,29,10"

            If bField46Active Then
                s = s & ",4,4"
            End If

            If bField46Active AndAlso bField47Active Then
                s = s & ",4,4"
            End If

            smFormReportViewSortStuff = smFormReportViewSortStuff & s
            smFormReportViewTotals = sScheduleTotalLines

            For m = 0 To ListView1.Items.Count - 1

                If (m + 1) Mod 25 = 0 Then
                    qsubPBar((m + 1), 0, " ")
                    ' Cancel is checked every 25 rows. Exit Try skips printing and goes straight
                    ' to the cleanup.
                    If bmCancelPBar = True Then
                        Exit Try
                    End If
                End If

                Dim k As Integer
                For k = 0 To UBound(RD)
                    RD(k) = Trim(ListView1.Items(m).SubItems(k).Text)
                Next

                '   "U", "RECAP FOR    2020"
                If Not RD(0) = "" Then
                    ' A recap row switches the first five formats to a wider description and
                    ' narrower date columns. These formats stay for later rows, since RF is not
                    ' reset inside the loop.
                    If InStr(UCase(RD(0)), "RECAP FOR") > 0 Then
                        RF(0) = "L35"   '   Group desc
                        RF(1) = "R01"   '   eop date 
                        RF(2) = "R01"   '   eop date
                        RF(3) = "R13"   '   eop $
                        RF(4) = "R13"   '   extension
                    End If
                End If

                salPage.Add(modfunListViewJoin("Y"))

                ' The main line keeps columns 0 to 11. When columns 12 to 15 hold text, a second
                ' line shows them in slots 4 to 7.
                If bField46Active Then
                    salPage(salPage.Count - 1) = modfunListViewJoinSalPageOnly(0, 11)
                    Dim bPrint As Boolean = False
                    If Trim(RD(12)) <> "" Or Trim(RD(13)) <> "" Then
                        bPrint = True
                    End If
                    If bField47Active Then
                        If Trim(RD(14)) <> "" Or Trim(RD(15)) <> "" Then
                            bPrint = True
                        End If
                    End If
                    If bPrint = True Then
                        RD(0) = ""
                        RD(1) = ""
                        RD(2) = ""
                        RD(3) = ""
                        RD(4) = ""
                        RD(5) = ""
                        RD(6) = ""
                        RD(7) = ""
                        RD(8) = ""
                        RD(9) = ""
                        RD(10) = ""
                        RD(11) = ""

                        If bField46Active Then
                            RD(4) = RD(12)
                            RD(5) = RD(13)
                            RD(12) = ""
                            RD(13) = ""
                            If bField47Active Then
                                RD(6) = RD(14)
                                RD(7) = RD(15)
                                RD(14) = ""
                                RD(15) = ""
                            End If
                        End If
                        salPage.Add(modfunListViewJoinSalPageOnly(0, 11))
                    End If
                End If

            Next

            Try
                ' When MLV holds more entries than iAmScheduleTotalLines, that many entries are
                ' removed from its end. Errors here are ignored.
                If iAmScheduleTotalLines > 0 Then
                    If MLV.Count > iAmScheduleTotalLines Then
                        For m = 0 To iAmScheduleTotalLines - 1
                            MLV.RemoveAt(MLV.Count - 1)
                        Next
                    End If
                End If

            Catch ex As Exception
                '   ok if error
            End Try

            bmLandscape = True

            bmReportPrinter = False

            ' The schedule prints directly or opens under report view layout 10, depending on
            ' bUseReportView.
            If bUseReportView = False Then
                qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Else
                bmAllowFormListViewToRebuildSalPage = False
                imRVWidthReportNumber = 10
                bmAllowPBarToCancel = True
                smReportViewBigTitle = "Bond Listing"
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                smReportViewBigTitle = ""
                imRVWidthReportNumber = 1
                bmCancelPBar = False
            End If

            ' The user's printer and orientation settings are restored on both the success and
            ' error paths.
            bmReportPrinter = bSaveReportPrinter
            bmLandscape = bSaveLandscape

        Catch ex As Exception
            bmReportPrinter = bSaveReportPrinter
            bmLandscape = bSaveLandscape

            qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")

        End Try

        ' The view globals are reset: sort and totals strings are cleared and list rebuilding is
        ' allowed again.
        bmAllowPBarToCancel = False
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""
        bmAllowFormListViewToRebuildSalPage = True
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        qsubPBar((i + 1), 0, " ")

        alMLVColumnNames = New ArrayList()
        MLVColumns = New ArrayList()
        MLV = New ArrayList()
        MLVText = MLVText & ""
        salPage = New ArrayList

    End Sub

End Class
