Option Strict Off
Option Explicit On

Partial Public Class FormVALREREL10
    Inherits RENLAVO.MasterForm

    ' The loan fee screen (calculator menu code 10): its load, its menus and its imports, as
    ' its twins FormVALREREL141 and FormVALREREL501Retro set them up.
    Private menustrip1 As MenuStrip
    ''' <summary>
    ''' The MenuStrip items below are created only when bmUse2019MenuStrip is set. Otherwise they
    ''' stay Nothing, which is why psubF6 checks menuFileCopy before touching it.
    ''' </summary>
    Private menuFileOpen As ToolStripMenuItem
    Private menuFilePasteRecords As ToolStripMenuItem
    Private menuFilePrintPrefs As ToolStripMenuItem
    Private menuFileCopy As ToolStripMenuItem
    Private menuFileTotalsOnly As ToolStripMenuItem
    Private menufileExit As ToolStripMenuItem
    Private menufileFind As ToolStripMenuItem
    Private menuViewListViewPrefs As ToolStripMenuItem
    Private menuViewListViewFontSize As ToolStripMenuItem
    Private menuHelpTopics As ToolStripMenuItem
    Private menuHelpEnlarge As ToolStripMenuItem
    Private menuHelpAbout As ToolStripMenuItem
    ''' <summary>
    ''' mMenuRefresh is never added to a menu here. psubRefreshInput enables it once the presets
    ''' file has been read.
    ''' </summary>
    Private mMenuRefresh As New MenuItem("Assigned")
    Private alMoveCursorArray As New ArrayList
    ''' <summary>
    ''' This is set only at the end of Load. psubSetLV1ColumnNames reads report column widths only
    ''' while it is still False, so that happens on the first call only.
    ''' </summary>
    Private bIAmLoaded As Boolean = False
    ''' <summary>
    ''' True means psubF6 reads its rows from the clipboard. btnf7_Click sets it False after loading
    ''' file rows, and psubF6 sets it back to True when it finishes, so the next F6 pastes again.
    ''' </summary>
    Private bTheyPasted As Boolean = True
    ''' <summary>
    ''' This is passed to qfunOpenImport as the starting file name. It is updated only when the
    ''' import returns at least one row.
    ''' </summary>
    Private sExcelReportFileNameOpened As String = ""
    ''' <summary>
    ''' With SubTotals Only off, a run of more rows than this asks the user first. For example,
    ''' 25,001 rows prompts, but 25,000 does not.
    ''' </summary>
    Private dSubtotalsOnlyThresholdCount As Integer = 25000
    ''' <summary>
    ''' This is written as the first entry of the choices file and is always reset to "1" before
    ''' use. The option itself is the second entry.
    ''' </summary>
    Private sJVChoice As String = "1"
    ' The SubTotals Only choice of this screen, kept per company.
    Private sJVFileName As String = "JVFileChoices10-" & ModCustomer.imCompanyNumber & ".txt"
    ' Widest row a loan file can have.
    Private Const iMaxLoanFileColumns As Integer = 400

    ''' <summary>
    ''' Load order matters: controls are set up, then labels, menus, inputs and fonts, and
    ''' bIAmLoaded is set last. salPage only carries the form's controls to qsubSetControls and is
    ''' emptied straight after.
    ''' </summary>
    Private Sub FormVALREREL10_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        imMaxFASBimporterrors = 200
        Me.Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)
        salPage = New ArrayList
        salPage.AddRange(Me.Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        alMLVColumnNames = New ArrayList
        ' Panel1 sits 2 pixels below Label1 and stretches down to 4 pixels short of iMyFormHeight.
        With Panel1
            .Top = Label1.Top + Label1.Height + 2
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With
        ' Without allocation, F9 is hidden.
        LabelF9.Visible = bmAllocate

        ' These F labels are each set up by modLabelInit below, and the whole list is handed to
        ' qsubMoveCursor at the end of nearly every action on this screen.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelF4)
            .Add(LabelF5)
            .Add(LabelF6)
            .Add(LabelF7)
            .Add(LabelF8)
            .Add(LabelF9)
            .Add(LabelF11)
        End With
        For i As Integer = 0 To alMoveCursorArray.Count - 1
            Dim l As Label = CType(alMoveCursorArray.Item(i), Label)
            modLabelInit(l, 0, True, Trim(l.Text), "", True)
        Next
        CBFontSize.Visible = False

        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(LabelF3, " Click to copy the list for pasting elsewhere, such as Excel. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
            .SetToolTip(LabelF6, " Click to paste the copied worksheet records. ")
            .SetToolTip(LabelF7, " Click to import a file. ")
            .SetToolTip(DP1, " Click dropdown to change a calculation ""as of"" month for records in this file only. ")
            .SetToolTip(TboxCopyRow, " Set to the first row number being copied from the spreadsheet. " & smFeed & " When doing column copies, set value to 1 ")
            .SetToolTip(LabelCopyRow, .GetToolTip(TboxCopyRow))
        End With
        LabelF7.Visible = True
        LabelF6.Visible = True

        ' The menus are built before psubInitialize runs, so mMenuF2 and mMenuF3 already exist
        ' when later steps and psubF6 enable or disable them.
        psubMyMainMenu()
        psubInitialize()

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        LabelExcel.Visible = False
        ListView1.BackColor = Color.White
        ' A failure to maximize is ignored, and the form keeps its set size.
        Try
            WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try
        Label1.Visible = False
        Label8.Visible = False

        ' This is set only after every setup step, so the input and radio-button handlers that
        ' check it ignore the changes Load makes.
        bIAmLoaded = True
        Cursor = Cursors.Default
        ModForm.qsubMoveCursor(alMoveCursorArray)
    End Sub

    ''' <summary>
    ''' Builds a classic MainMenu first. It is either merged into MainMenu1 or, when
    ''' bmUse2019MenuStrip is set, replaced by a MenuStrip with the same commands, after which the
    ''' controls are shifted down.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim mainM As New MainMenu
        With mainM.MenuItems
            ' The File menu takes its title from the first top-level item of ModForm.MainMenu1.
            .Add(ModForm.MainMenu1.MenuItems(0).Text)
            With mainM.MenuItems(mainM.MenuItems.Count - 1).MenuItems
                .Add("&Import a file", New EventHandler(AddressOf btnf7_Click))
                .Add("&Paste worksheet records", New EventHandler(AddressOf btnf6_Click))
                .Add("-")
                .Add("P&rint Preferences", New EventHandler(AddressOf btnPrintPrefs_Click))
                .Add("-")
                ' Copy starts disabled. psubF6 shows LabelF3 and the strip's copy item from
                ' mMenuF3's state after each fill.
                mMenuF3 = New MenuItem("&Copy this screen", New EventHandler(AddressOf btnf3_Click))
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                .Add("-")
                .Add("S&ubTotals Only:  Set option to display or not display records", New EventHandler(AddressOf SetTotalsOnly_Click))
                .Add("-")
                .Add("E&xit", New EventHandler(AddressOf btnEscape_Click))
            End With
            .Add(WBarEdit)
            .Add("&View")
            With mainM.MenuItems(mainM.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", New EventHandler(AddressOf qsubmenuLVFontFamily_Click))
                Dim mitemtemp As New MenuItem("Font: &Size only")
                ' The size submenu is filled by pfunModColorGetViewMenuFonts, and its first entry
                ' is then removed.
                pfunModColorGetViewMenuFonts(mitemtemp)
                mitemtemp.MenuItems.RemoveAt(0)
                .Add(mitemtemp)
            End With
            .Add("&Help")
            With mainM.MenuItems(mainM.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", New EventHandler(AddressOf btnf1_Click))
                .Add("-")
                .Add(WBarAbout)
            End With
        End With
        ' The list fill enables mMenuF2 with the copy item; this screen's menus have no report item.
        mMenuF2 = New MenuItem("Assigned")

        ' On the MenuStrip path, the old MainMenu1 and PanelHelp are disposed. Any error while
        ' disposing is ignored.
        If bmUse2019MenuStrip = True Then
            Try
                MainMenu1.Dispose()
                PanelHelp.Dispose()
            Catch ex As Exception
            End Try
            ' The strip's top items are then fetched by the names File, Edit, View and Help.
            menustrip1 = qfunInitializeMenuStrip("FEVH")
            With menustrip1
                Dim menuitem1 As ToolStripMenuItem = .Items.Item("File")
                menuFileOpen = qfunInitializeToolStripItem(menuitem1, "MenuFileOpen", "&Import a file", "FileOpen", True, "Browse for a file to import", New EventHandler(AddressOf btnf7_Click))
                menuFilePasteRecords = qfunInitializeToolStripItem(menuitem1, "MenuFilePasteRecords", "Paste &worksheet records", "Paste", True, "Paste records which have been copied from a spreadsheet", New EventHandler(AddressOf btnf6_Click))
                menuFilePrintPrefs = qfunInitializeToolStripItem(menuitem1, "menuFilePrintPrefs", "P&rinter Settings", "PrintPrefs", True, "Set printer font style size", New EventHandler(AddressOf btnPrintPrefs_Click))
                ' The copy item is created disabled, matching mMenuF3.
                menuFileCopy = qfunInitializeToolStripItem(menuitem1, "menuFileCopy", "&Copy the list", "Copy", False, "Copy the list and paste elsewhere", New EventHandler(AddressOf btnf3_Click))
                menuFileTotalsOnly = qfunInitializeToolStripItem(menuitem1, "menuFileTotalsOnly", "S&ubTotals Only:  Set option to display or not display records", "Settings", True, "Set the display option", New EventHandler(AddressOf SetTotalsOnly_Click))
                menufileExit = qfunInitializeToolStripItem(menuitem1, "menuFileexit", "E&xit", "Exit", True, "Close this screen", New EventHandler(AddressOf btnEscape_Click))

                menuitem1 = .Items.Item("Edit")
                With menuitem1.DropDownItems
                    .Add(menuEditUndo)
                    .Add(menuEditCut)
                    .Add(menuEditCopy)
                    .Add(menuEditPaste)
                    .Add(menuEditDelete)
                    .Add(menuEditSelectAll)
                End With
                ' The shared Edit items start disabled once they are added.
                qsubEBarDisable()
                menufileFind = qfunInitializeToolStripItem(menuitem1, "find", "&Find a value", "Find", True, "Find a value in a column when more than one record is listed", New EventHandler(AddressOf mEditFind_click))

                menuitem1 = .Items.Item("View")
                menuViewListViewPrefs = qfunInitializeToolStripItem(menuitem1, "menuViewListViewPrefs", "&Font: Set list display style and size", "Settings", True, "Change the look of the list", New EventHandler(AddressOf qsubmenuLVFontFamily_Click))
                ' The size item has no handler of its own. Its five children, sizes 6 to 10, carry
                ' the click handlers.
                menuViewListViewFontSize = qfunInitializeToolStripItem(menuitem1, "menuViewListViewPrefs", "Font: &Size only", "Settings", True, "Change font size only", Nothing)
                menuViewlistview6 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp6", msize6.Text, "", True, "", New EventHandler(AddressOf ModColorFontSize6_Click))
                menuViewlistview7 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp7", msize7.Text, "", True, "", New EventHandler(AddressOf ModColorFontSize7_Click))
                menuViewlistview8 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp8", msize8.Text, "", True, "", New EventHandler(AddressOf ModColorFontSize8_Click))
                menuViewlistview9 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp9", msize9.Text, "", True, "", New EventHandler(AddressOf ModColorFontSize9_Click))
                menuViewlistview10 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp10", msize10.Text, "", True, "", New EventHandler(AddressOf ModColorFontSize10_Click))

                menuitem1 = .Items.Item("Help")
                menuHelpTopics = qfunInitializeToolStripItem(menuitem1, "menuhelptopics", "&Help Topics", "Help", True, "View Help screens", New EventHandler(AddressOf WBarHelpFiles_Click))
                menuHelpEnlarge = qfunInitializeToolStripItem(menuitem1, "menuhelpenlarge", "&Enlarge this screen's Help section", "Tips", True, "View Help section in a larger viewing area", New EventHandler(AddressOf btnf1_Click))
                menuHelpAbout = qfunInitializeToolStripItem(menuitem1, "menuhelpabout", "&About the software", "beltera", True, "Information about this software", New EventHandler(AddressOf qsubAboutHelp_Click))

                Me.Controls.Add(menustrip1)
                menustrip1.Top = 0
                menustrip1.Visible = True
                menustrip1.BringToFront()
            End With
            ' The controls below the strip move down by its height (once per form).
            Dim itop As Integer = menustrip1.Height + 1
            PanelScreens.Top = itop
            PanelScreens.Left = 0
            psubModColorBlueFade(Me, PanelScreens)
            For Each c As Control In New Control() {Label8, CBFontSize, RTB1, RTB2, LabelClick, DP1, Label1, Panel1}
                c.Top += itop
            Next
        Else
            ' Without the MenuStrip, MainMenu1 is emptied and given this screen's menu through
            ' MergeMenu.
            PanelScreens.Top = 0
            PanelScreens.Left = 0
            psubModColorBlueFade(Me, PanelScreens)
            MainMenu1.MenuItems.Clear()
            MainMenu1.MergeMenu(mainM)
        End If
    End Sub

    ''' <summary>
    ''' The SubTotals Only option is read first, so the help text built by pfunRTB1Text below shows
    ''' the stored setting.
    ''' </summary>
    Private Sub psubInitialize()
        psubGetJVOption()
        CBFontSize.Items.Clear()
        ' The font-size box gets choices 1 to 12 and starts at 1, but it was hidden in Load.
        For i As Integer = 1 To 12
            CBFontSize.Items.Add(CStr(i))
        Next
        CBFontSize.Text = "1"
        ' The calendar month defaults to today. The help text says the day part is ignored.
        DP1.Value = Date.Today
        LabelCopyRow.Visible = False
        TboxCopyRow.Visible = False
        With RTB2
            ' RTB2's bottom is lined up with RTB1's. For example, RTB1 at top 100 with height 400
            ' and RTB2 at top 150 gives RTB2 height 350, so both end at 500.
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()
        End With
        psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
        psubRefreshInput()
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "
        psubSetLV1ColumnNames()
    End Sub

    ' SubTotals Only: the second entry of the choices file, "2" on and "1" off.
    Private Sub psubGetJVOption()
        ' The option defaults to off, so a missing or unreadable choices file, or one with a
        ' single entry, leaves SubTotals Only off. Only a second entry of exactly "2" turns it on.
        sJVChoice = "1"
        bAlwaysDoTotalsOnly = False
        Try
            Dim alChoices As ArrayList = modDataFunReadAnyFileNew(sJVFileName, "SubTotals only")
            If alChoices.Count > 1 Then bAlwaysDoTotalsOnly = (CStr(alChoices(1)) = "2")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes two entries, "1" and then "2" or "1" for the option. A save failure is ignored, so
    ''' the setting then holds only for this session.
    ''' </summary>
    Private Sub psubSetJVOption()
        sJVChoice = "1"
        Try
            Dim alChoices As New ArrayList
            alChoices.Add(sJVChoice)
            alChoices.Add(If(bAlwaysDoTotalsOnly, "2", "1"))
            modDatasubSaveAnyFile(sJVFileName, "SubTotals Only", alChoices, True)
        Catch ex As Exception
        End Try
    End Sub

    ' The presets of the screen: field 2 the first copied row, field 3 "F" for RB6.
    Private Sub psubRefreshInput()
        ' Without a presets file, the first copied row defaults to 1 and RB1 is chosen. A read
        ' error leaves samRecord as it was, but TboxCopyRow is still set from field 2.
        If System.IO.File.Exists(smVALRERELPresets) Then
            Try
                modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                mMenuRefresh.Enabled = True
                ' Any value other than "F" in field 3 selects RB1.
                If samRecord(3) = "F" Then RB6.Checked = True Else RB1.Checked = True
            Catch ex As Exception
            End Try
        Else
            samRecord(2) = "1"
            RB1.Checked = True
        End If
        TboxCopyRow.Text = samRecord(2)
    End Sub

    ''' <summary>
    ''' Runs on every F6, so each paste or import starts with an empty list and with columns 8, 9
    ''' and 11 relabelled.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()
        sExpense = "Expense"
        sIncome = "Income"
        sPD = "EI"
        samRecord(14) = "1"         '1 is deferred;  0 is not deferred
        bFASBZERORATEOKAY = False
        With ListView1
            .Columns(8).Text = "1stPayment"
            .Columns(9).Text = "Term"
            .Columns(11).Text = sPD
        End With
        ModInvokeListViewItemsClear(ListView1)
        ' Report widths are read only during Load, because bIAmLoaded becomes True once Load ends.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If
    End Sub

    ''' <summary>
    ''' The help text depends on bAlwaysDoTotalsOnly, so it is rebuilt whenever
    ''' psubAskTotalsOnlyOption changes that option.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        Dim sText As String = cmBold & cmGreen & "File import screen for " & modfunUSCname(smUSCchoice) & smFeed
        sText &= cmItalic & cmFont08 & "(click F1 to enlarge this area)" & smFeed
        sText &= smFeed
        ' In the demo, the note states ibShortCount as the import limit.
        If bShortFile = True Then
            sText &= cmBold & cmGreen & "Running the demo ...." & smFeed
            sText &= "     The demo is a live version of the software restricted to an import maximum of " & ibShortCount & " records." & smFeed
            sText &= smFeed
        End If
        sText &= cmBold & "Calendar Date" & smFeed
        sText &= "Set to the month for which fee recognition, accumulated and balances should be calculated." & smFeed
        sText &= "     The dd portion of the selected month is ignored." & smFeed
        sText &= smFeed
        sText &= cmBold & Trim(LabelF7.Text) & smFeed
        sText &= "Click to browse for a file, then import its loans (ID, first payment date, term, fee income, fee expense, principal, rate, payment)." & smFeed
        sText &= smFeed
        sText &= cmBold & Trim(LabelF6.Text) & smFeed
        sText &= "Copy the worksheet records, then click to paste and calculate them." & smFeed
        sText &= smFeed
        sText &= cmBold & "SubTotals Only" & smFeed
        If bAlwaysDoTotalsOnly Then
            sText &= "Set: only the general ledger subtotal rows are listed." & smFeed
        Else
            sText &= "Not set: every record and the general ledger subtotal rows are listed." & smFeed
        End If
        sText &= smFeed
        sText &= cmBold & "DISCLAIMER:" & smFeed
        sText &= "Results depend on the values imported.  Please review them before posting." & smFeed
        Return sText
    End Function

    ''' <summary>
    ''' Shown in RTB2 until the first paste or import.
    ''' </summary>
    Private Function pfunRTB2TextOnOpening() As String
        Dim sText As String = "Import results will be displayed here." & smFeed
        sText &= qfunUSCRTB2StartUpText()
        Return sText
    End Function

    ''' <summary>
    ''' Clears RTB2 as a side effect and returns the heading that psubF6 puts in RTB2.
    ''' </summary>
    Private Function pfunRTB2Text() As String
        RTB2.Clear()
        Return "Import results:" & smFeed
    End Function

    ''' <summary>
    ''' Reads the copied worksheet rows from the clipboard into alPastedArray (saved first to the
    ''' paste file). Rows imported from a file are already loaded.
    ''' </summary>
    Private Function pfunPasteData() As Boolean
        ' For a file import, alPastedArray already holds the file's rows from btnf7_Click, so the
        ' clipboard is not read.
        If bTheyPasted = False Then Return True
        alExcelFileNamesAndSheets = New ArrayList
        bThisIsSecondPass = False
        alPastedArray = New ArrayList
        Dim bGoodClipboard As Boolean = True
        Dim sError As String = ""
        Try
            ' Both a non-text clipboard and an exception while reading the clipboard are reported
            ' in the same way, through sError.
            If System.Windows.Forms.Clipboard.GetDataObject.GetDataPresent(DataFormats.Text) = False Then
                sError = "Clipboard contains other than text data." & smFeed
                bGoodClipboard = False
            End If
        Catch ex As Exception
            sError = ex.Message & smFeed
            bGoodClipboard = False
        End Try
        If bGoodClipboard Then
            ' The clipboard is saved to smUSCcopyfile and the rows are read back from that file,
            ' so alPastedArray holds what was saved.
            bGoodClipboard = modDatafunGetClipboardAndSaveToPasteFile(smUSCcopyfile)
            If bGoodClipboard Then
                alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Importing data")
            Else
                sError = "Problem pasting clipboard data to disk: " & smUSCcopyfile & smFeed
            End If
        End If
        ' On failure RTB2 shows the reason, and because False is returned, psubF6 starts no
        ' calculation.
        If bGoodClipboard = False Then
            psubModDocCreateRichTextBox(RTB2, True, sError & smFeed & "Please copy data and paste again." & smFeed)
        End If
        Return bGoodClipboard
    End Function

    ''' <summary>
    ''' Paste (or the rows of an imported file): the loans are calculated as of the calendar month
    ''' under the progress bar (psubFillListViewForLoans); the copy item follows the list.
    ''' </summary>
    Private Sub psubF6()
        ' Per-run state is cleared first. alReDoArray, iSecondPeriodMonths and alPass1Interest are
        ' reset only for a paste; a file import keeps their current contents.
        iMaturedEarly = 0
        bFirstRowPastedOkay = False
        almRecords = New ArrayList
        If bTheyPasted Then
            alReDoArray = New ArrayList
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
        End If
        bThisIsSecondPass = False
        Label1.Visible = False
        Label8.Visible = False
        Cursor = Cursors.WaitCursor
        LabelF3.Visible = False
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        RTB2.Text = pfunRTB2Text()
        psubSetLV1ColumnNames()
        If pfunPasteData() Then
            ' The prompt appears only while SubTotals Only is off and the row count is over
            ' dSubtotalsOnlyThresholdCount.
            If bAlwaysDoTotalsOnly = False Then
                If alPastedArray.Count > dSubtotalsOnlyThresholdCount Then psubAskTotalsOnlyOption(alPastedArray.Count)
            End If
            ' The fill runs as psubF6ThreadForLoans, started through qsubPBarStartoThread. The
            ' lines after it read flags the fill sets, bmCancelPBar and bFirstRowPastedOkay.
            oThread = New System.Threading.Thread(AddressOf psubF6ThreadForLoans)
            qsubPBarStartoThread(Me, "Importing")
        End If
        LabelF3.Visible = mMenuF3.Enabled
        If menuFileCopy IsNot Nothing Then menuFileCopy.Enabled = mMenuF3.Enabled
        ' The rows are dropped and bTheyPasted is reset, so the next F6 reads the clipboard even
        ' after a file import.
        alPastedArray = New ArrayList
        bTheyPasted = True
        ListView1.Refresh()
        ' The cancel flag is cleared before the message so the next run starts clear. A cancel
        ' message takes the place of the first-row warning.
        If bmCancelPBar Then
            bmCancelPBar = False
            qsubOK("All records may not be accounted for.", "Operation canceled")
        ElseIf bFirstRowPastedOkay Then
            qsubOK(modfunVALRERELFirstPastedRow(), "First row appears to be a record")
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Any exception in the fill is reported through qsubThreadExError rather than raised. imError
    ''' is cleared whichever way the fill ends.
    ''' </summary>
    Private Sub psubF6ThreadForLoans()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubFillListViewForLoans()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        imError = 0
    End Sub

    ''' <summary>
    ''' With icount 0, as from the menu, the count line is left out; 30000 shows as "30,000". Yes
    ''' and No save the option and rebuild the help only when they change it, while Cancel, the
    ''' default, changes nothing.
    ''' </summary>
    Private Sub psubAskTotalsOnlyOption(ByVal icount As Integer)
        Dim sMsg As String = smFeed
        If icount > 0 Then sMsg &= "Imported records count is " & Format(icount, "#,##0") & smFeed & smFeed
        sMsg &= "The current ""SubTotals Only"" setting is:" & If(bAlwaysDoTotalsOnly, "     Yes", "     No") & smFeed
        sMsg &= smFeed
        sMsg &= "Yes = SubTotal Rows only.  Records will not be displayed (a shorter list, faster to produce)." & smFeed
        sMsg &= "No = Not SubTotals only.  Display all records plus the general ledger SubTotal rows." & smFeed
        sMsg &= smFeed
        sMsg &= "Please select a choice." & smFeed
        Select Case qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Display options", "YNC", "C", "")
            Case "Y"
                If Not bAlwaysDoTotalsOnly Then
                    bAlwaysDoTotalsOnly = True
                    psubSetJVOption()
                    psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
                End If
            Case "N"
                If bAlwaysDoTotalsOnly Then
                    bAlwaysDoTotalsOnly = False
                    psubSetJVOption()
                    psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Import a file (F7): browse for the loan file, read its rows into alPastedArray and calculate
    ''' them as of the calendar month, as a paste would.
    ''' </summary>
    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The dialog starts from the last file opened. Rows are limited to iMaxLoanFileColumns
        ' columns, and only a non-empty result runs the calculation.
        Dim sFileName As String = sExcelReportFileNameOpened
        Dim bFirstRowHasNames As Boolean = True
        Dim sOtherFile As String = ""
        alExcelFileNamesAndSheets = New ArrayList
        Dim alRows As ArrayList = qfunOpenImport(Me, "", OpenFileDialog1, sFileName, bFirstRowHasNames, sOtherFile, iMaxLoanFileColumns)
        Refresh()
        If alRows.Count > 0 Then
            sExcelReportFileNameOpened = sFileName
            alPastedArray = alRows
            bTheyPasted = False
            psubF6()
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' bTheyPasted is forced True so this always reads the clipboard.
    ''' </summary>
    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bTheyPasted = True
        psubF6()
    End Sub

    Private Sub SetTotalsOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubAskTotalsOnlyOption(0)
    End Sub

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The preferences dialog opens only when qsubLock("P") leaves imError at 0. The unlock is in
    ''' Finally, so it runs even if the dialog throws.
    ''' </summary>
    Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim f As New FormPrintPrefs
            Try
                f.ShowDialog(Me)
            Finally
                f.Dispose()
                qsubUnLock("P")
            End Try
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp(pfunRTB1Text)
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mEditFind_click(ByVal sender As Object, ByVal e As System.EventArgs)
        qsubFind(Me, ListView1)
    End Sub

    ''' <summary>
    ''' Copies every list row to the clipboard and to the copy file, after confirmation.
    ''' </summary>
    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The count reported is every line in salPage.
        Dim sMsg As String = "Copy all rows for pasting elsewhere, such as to Excel?" & smFeed
        If qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(200), "Copy rows?", "YC", "Y", "") = "Y" Then
            Cursor = Cursors.WaitCursor
            salPage = modfunListViewCopyRegular(ListView1, False)
            modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
            qsubSetDataObjectFromAFile(smUSCcopyfile)
            sMsg = salPage.Count & modfunPlural(salPage.Count, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
            sMsg &= modDocfunHowToPaste() & smFeed
            sMsg &= "The same data was also saved in this tab delimited file:" & smFeed
            sMsg &= ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
            qsubOK(sMsg & qfunPadForBiggerMsgBox(300), "Copy complete")
            ' The shared salPage is emptied after use.
            salPage = New ArrayList
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Double-click a record: its lifetime schedule on the one-loan calculator (code 2, as its twin
    ''' FormVALREREL310 opens it), the record handed over through samRecord; a straight-line ("SL")
    ''' loan opens the straight-line schedule (code 7). This screen's choice is put back after.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListView1.DoubleClick
        ' qsubGetListViewIndex sets qIndex, and alindex maps it to a position in almRecords. A row
        ' whose entry is "NO" or is not a number, or a position outside almRecords, opens nothing.
        If ListView1.Items.Count = 0 Then Exit Sub
        qsubGetListViewIndex(ListView1)
        ' In totals-only mode only the sample first row has a record.
        If bAlwaysDoTotalsOnly AndAlso qIndex <> 0 Then Exit Sub
        Dim iIndex As Integer
        Try
            If UCase(CStr(alindex(qIndex))) = "NO" Then Exit Sub
            iIndex = CInt(alindex(qIndex))
        Catch ex As Exception
            Exit Sub
        End Try
        If iIndex < 0 Or iIndex >= almRecords.Count Then Exit Sub
        ' The demo count and this screen's choice are saved here and restored after the calculator
        ' closes, even when opening it throws.
        Dim iHoldShortCount As Integer = ibShortCount
        Dim sHoldUSCchoice As String = smUSCchoice
        Try
            modUnpack(almRecords(iIndex))
            ' Field 19 takes field 23's value before the choice is switched to code 2.
            samRecord(15) = ""
            samRecord(19) = samRecord(23)
            smUSCchoice = "2"
            ' For an SL record, the fields are rewritten for the straight-line screen: field 3
            ' becomes the first paid-to date, field 4 takes field 8, rate and flag fields are set
            ' to zero or blank, maturity becomes 12/31/2199, and the ID gets a straight-line note.
            If UCase(samRecord(53)) = "SL" Then
                samRecord(3) = modfunFASBCreateFirstPaidToDate(samRecord(3), samRecord(44))
                samRecord(4) = samRecord(8)
                samRecord(5) = "0.00"
                samRecord(6) = "1"
                samRecord(8) = ""
                samRecord(12) = "12/31/2199"
                samRecord(14) = ""
                samRecord(18) = ""
                samRecord(19) = "0.00"
                samRecord(20) = "0"
                samRecord(21) = ""
                samRecord(30) = "Loan ID: " & samRecord(30) & "  (Straight line amortization schedule)"
                smUSCchoice = "7"
            End If
            ' The working file names follow the new choice, and bmUSCcrossapp tells the opened
            ' screen that its data came from here.
            modsetVALRERELWorkingFileNames(smUSCchoice)
            bmUSCcrossapp = True
            Dim alTempMemory As New ArrayList
            ' Graph data is set aside and emptied before the calculator opens, then put back after
            ' it returns.
            If alGraph.Count > 0 Then
                alTempMemory.AddRange(alGraph)
                alGraph = New ArrayList
            End If
            qfunOpenAForm(Me, "VALREREL")
            alGraph = New ArrayList
            alGraph.AddRange(alTempMemory)
        Catch ex As Exception
        End Try
        ' Put back this screen's choice, file names, cross-app flag and demo count, then reapply
        ' ListView1's fonts, which the other screen may have changed.
        smUSCchoice = sHoldUSCchoice
        modsetVALRERELWorkingFileNames(smUSCchoice)
        bmUSCcrossapp = False
        ibShortCount = iHoldShortCount
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ' Labels F3, F6 and F7 do what their menu items do; Methods F9 (shown with allocation) opens
    ' the allocation methods setup, as on 141 and 501.
    Private Sub LabelF_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF3.MouseUp, LabelF6.MouseUp, LabelF7.MouseUp, LabelF1.MouseUp, LabelF4.MouseUp, LabelF9.MouseUp
        ' Each label is tested separately against sender, and only the matching handler runs.
        If sender Is LabelF1 Then btnf1_Click(sender, e)
        If sender Is LabelF3 Then btnf3_Click(sender, e)
        If sender Is LabelF4 Then btnEscape_Click(sender, e)
        If sender Is LabelF6 Then btnf6_Click(sender, e)
        If sender Is LabelF7 Then btnf7_Click(sender, e)
        If sender Is LabelF9 Then psubF9LoadSetupEditPMethods()
    End Sub

    ''' <summary>
    ''' The methods setup opens only when qsubLock("T") leaves imError at 0. It is unlocked in
    ''' Finally, and imError is cleared afterwards either way.
    ''' </summary>
    Private Sub psubF9LoadSetupEditPMethods()
        Cursor = Cursors.WaitCursor
        qsubLock("T")
        If imError = 0 Then
            Dim f As New SetupEditPMethods
            Try
                f.ShowDialog(Me)
            Finally
                f.Dispose()
                qsubUnLock("T")
            End Try
        End If
        imError = 0
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

End Class
