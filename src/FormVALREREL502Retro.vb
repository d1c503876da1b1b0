' Builds the menus, the startup state and the "SubTotals Only" display option for a form that
' imports source and master files and lists their records. psubInitialize sets up the screen
' controls, loads the saved SubTotals option through psubGetJVOption, fills the RichTextBox help
' panes and loads presets through psubRefreshInput. psubMyMainMenu builds either a classic
' MainMenu or a MenuStrip, depending on bmUse2019MenuStrip. psubAskTotalsOnlyOption and
' psubSetJVOption keep bAlwaysDoTotalsOnly, the per-company option file and the RTB1 text in step.
' samRecord is shared across these methods as the working record of input settings.
Imports System.IO

Partial Public Class FormVALREREL502Retro
    Inherits MasterForm

#Region " System Generated Code - DO NOT MODIFY"
    ''' <summary>
    ''' RTB1 is rebuilt from pfunRTB1Text whenever the SubTotals option changes, so its text can
    ''' reflect the current setting.
    ''' </summary>
    Friend WithEvents RTB1 As RichTextBox
    Friend WithEvents ListView1 As ListView
    Friend WithEvents PanelScreens As Panel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents LabelClick As Label
    Friend WithEvents RB1 As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents RB6 As RadioButton
    Friend WithEvents DP1 As DateTimePicker
#End Region

    Private menuFileOpen As ToolStripMenuItem
    Private menuFilePasteRecords As ToolStripMenuItem
    Private menuFilePrintPrefs As ToolStripMenuItem
    Private menuFileBondPrefs As ToolStripMenuItem
    Private menuFileCopy As New ToolStripMenuItem
    Private menufileExit As ToolStripMenuItem
    Private menufileMarketingScreen As ToolStripMenuItem

    Private menustrip1 As MenuStrip

    Private menuViewListViewFontSize As ToolStripMenuItem
    Private menuViewListViewPrefs As ToolStripMenuItem

    Private menuReportsReportList As New ToolStripMenuItem
    Private menuReportsThisScreen As New ToolStripMenuItem

    Private menuHelpTopics As ToolStripMenuItem
    Private menuHelpEnlarge As ToolStripMenuItem
    Private menuHelpAbout As ToolStripMenuItem
    Private menuHelpPrices As ToolStripMenuItem
    Private menuHelpEmail As ToolStripMenuItem
    Private menuHelpCall As ToolStripMenuItem


    ''' <summary>
    ''' Set from samRecord(4) in psubRefreshInput: "F" makes it False, and any other value makes it
    ''' True.
    ''' </summary>
    Private bDisplayExpenseAsNegative As Boolean

    Private sVALREREL310ParamFile As String
    ''' <summary>
    ''' True means only subtotal rows are listed. It is loaded from sJVFileName by psubGetJVOption
    ''' and written back by psubSetJVOption.
    ''' </summary>
    Private bAlwaysDoTotalsOnly As Boolean
    ''' <summary>
    ''' Import counts above this value make psubAskTotalsOnlyOption add its efficiency advice to the
    ''' prompt.
    ''' </summary>
    Private dSubtotalsOnlyThresholdCount As Integer
    ''' <summary>
    ''' Every path that assigns this sets it to "1", so slot 0 of the saved option list is always
    ''' "1".
    ''' </summary>
    Private sJVChoice As String
    ''' <summary>
    ''' The company number is part of the name, so each company keeps its own SubTotals option file.
    ''' </summary>
    Private sJVFileName As String = "JVFileChoices502-" & ModCustomer.imCompanyNumber & ".txt"

    ''' <summary>
    ''' Passed to ModForm.qsubMoveCursor after the print preferences dialog closes.
    ''' </summary>
    Private alMoveCursorArray As ArrayList
    ''' <summary>
    ''' While False, psubSetLV1ColumnNames also loads the report column widths for ListView1.
    ''' </summary>
    Private bIAmLoaded As Boolean

    Private mMenuF2 As New MenuItem
    Private mmenuF8 As New MenuItem
    Private mMenuF3 As MenuItem
    ''' <summary>
    ''' Enabled by psubRefreshInput only after a presets file has been read without error.
    ''' </summary>
    Private mMenuRefresh As New MenuItem("Assigned")

    ''' <summary>
    ''' Builds the classic menu tree in all cases, then either swaps it for a MenuStrip with
    ''' matching items or merges it into MainMenu1. Copy, report and print items start disabled, so
    ''' other code has to enable them once there is data.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim mMainMenu As New MainMenu
        With mMainMenu.MenuItems
            ' The File menu takes its caption from the first top-level item of ModForm.MainMenu1.
            ' Later items are appended to whichever top-level menu was added last.
            .Add(ModForm.MainMenu1.MenuItems.Item(0).Text)
            ' --- File Menu  -------

            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("&Import a Source File", AddressOf btnf7_Click)
            ' The Enabled state is copied from LabelF6.Visible at build time. psubInitialize sets
            ' that label from whether the master files folder exists, so the item follows the
            ' folder only if that runs first.
            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("Import a Master &File", AddressOf btnf6_Click).Enabled = LabelF6.Visible
            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("-")
            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("-")
            ' Kept in a field so that code elsewhere can enable copying once the list has content.
            mMenuF3 = New MenuItem("&Copy this screen", AddressOf Me.btnf3_Click)
            mMenuF3.Enabled = False
            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add(mMenuF3)
            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("-")
            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("S&ubTotals Only:  Set option to display or not display records", AddressOf SetTotalsOnly_Click)
            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("-")
            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("E&xit", AddressOf btnEscape_Click)
            ' --- End of File Menu  -------

            If modCustomer.bmMarketing Then
                mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("-")
                mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("Marketing ....")
                mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("&Marketing Screen", AddressOf psubShowMarketing_click)
            End If

            ' --- Edit Menu -------
            .Add(WBarEdit)

            ' --- Reports Menu  -------
            If modDocVALREREL.bmVALREREL53IsActive = False Then
                .Add("&Reports")
                mmenuF8 = New MenuItem("Reports - &Accounting Reports List", AddressOf Me.btnf8_Click)
                mmenuF8.Enabled = False
                mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add(mmenuF8)
                mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", AddressOf Me.btnf2_Click)
                mMenuF2.Enabled = False
                mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add(mMenuF2)
            Else
                .Add("&Reporting")
                mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", AddressOf Me.btnf2_Click)
                mMenuF2.Enabled = False
                mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add(mMenuF2)
            End If

            ' --- View Menu -------
            .Add("&View")
            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
            Dim mMenuSizeOnlyMenu As New MenuItem("Font: &Size only")
            ' The shared routine fills the size submenu, and its first entry is then removed.
            modColor.pfunModColorGetViewMenuFonts(mMenuSizeOnlyMenu)
            mMenuSizeOnlyMenu.MenuItems.RemoveAt(0)
            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add(mMenuSizeOnlyMenu)

            ' --- Help Menu  -------

            .Add("&Help")
            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add(WBarHelpFiles)
            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("-")
            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("&Enlarge Help display", AddressOf btnf1_Click)
            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("-")

            ' The price, email and call items appear only when a price page link is configured, in
            ' both menu styles.
            If Trim(smPricePageLink) <> "" Then
                mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("&Prices", AddressOf qsubAboutHelp_Click)
                mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("-")
                mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("&Email a question", AddressOf qsubAboutHelp_Click)
                mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("-")
                mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("&Call us", AddressOf qsubAboutHelp_Click)
                mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add("-")
            End If

            mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems.Add(WBarAbout)
        End With
        ' MenuStrip path: the old MainMenu1 and PanelHelp are disposed first, and any failure
        ' there is caught and ignored so the strip is still built.
        If bmUse2019MenuStrip Then
            Dim menuParent As ToolStripMenuItem
            Try
                MainMenu1.Dispose()
                PanelHelp.Dispose()
            Catch ex As Exception
                Dim sErrorText As String = ex.ToString & smFeed
            End Try

            ' Create menu to convert to menu strip
            menustrip1 = qfunInitializeMenuStrip("FEVRH")

            menuParent = CType(menustrip1.Items.Item("File"), ToolStripMenuItem)

            menuFileOpen = qfunInitializeToolStripItem(menuParent, "MenuFileOpen", "&Import a loan file", "FileOpen", True, "Browse for a file to open", AddressOf btnf7_Click)

            menuFilePasteRecords = qfunInitializeToolStripItem(menuParent, "MenuFilePasteRecords", "Import a Master &File", "FileOpen", True, "Browse for and import a Master File from the Master folder", AddressOf btnf6_Click)

            menuFilePrintPrefs = qfunInitializeToolStripItem(menuParent, "menuFilePrintPrefs", "P&rinter Settings", "PrintPrefs", True, "Set printer font style size", AddressOf btnPrintPrefs_Click)

            menuFileBondPrefs = qfunInitializeToolStripItem(menuParent, "menuFileBondPrefs", "S&ubTotals Only:  Set option to display or not display records", "Settings", True, "Set a parameter whether or not to show records", AddressOf SetTotalsOnly_Click)

            ' Passing False starts this item disabled, like mMenuF3 in the classic menu.
            menuFileCopy = qfunInitializeToolStripItem(menuParent, "menuFileCopy", "&Copy the list", "Copy", False, "Copy the list and paste elsewhere", AddressOf btnf3_Click)

            If modCustomer.bmMarketing = True Then
                menufileMarketingScreen = qfunInitializeToolStripItem(menuParent, "menufileMarketingscreen", "&Marketing Screen", "", True, "Open Marketing text box", AddressOf psubShowMarketing_click)
            End If
            menufileExit = qfunInitializeToolStripItem(menuParent, "menuFileexit", "E&xit", "Exit", True, "Close this screen", AddressOf btnf4_Click)


            menuParent = CType(menustrip1.Items.Item("Edit"), ToolStripMenuItem)
            ' Reinitialize color menus for enabling
            With menuParent.DropDownItems
                .Add(menuEditUndo)
                .Add(menuEditCut)
                .Add(menuEditCopy)
                .Add(menuEditPaste)
                .Add(menuEditDelete)
                .Add(menuEditSelectAll)
            End With

            ' Leaves the Edit strip items disabled until an edit target is active.
            qsubEBarDisable()


            menuParent = CType(menustrip1.Items.Item("View"), ToolStripMenuItem)
            ' Reinitialize color menus for enabling
            menuViewListViewPrefs = qfunInitializeToolStripItem(menuParent, "menuViewListViewPrefs", "&Font: Set list display style and size", "Settings", True, "Change the look of the list", AddressOf qsubmenuLVFontFamily_Click)

            ' Has no click handler of its own; it only serves as the parent of the five font size
            ' items below.
            menuViewListViewFontSize = qfunInitializeToolStripItem(menuParent, "menuViewListViewPrefs", "Font: &Size only", "Settings", True, "Change font size only", Nothing)

            menuViewlistview6 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp6", msize6.Text, "", True, "", AddressOf ModColorFontSize6_Click)
            menuViewlistview7 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp7", msize7.Text, "", True, "", AddressOf ModColorFontSize7_Click)
            menuViewlistview8 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp8", msize8.Text, "", True, "", AddressOf ModColorFontSize8_Click)
            menuViewlistview9 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp9", msize9.Text, "", True, "", AddressOf ModColorFontSize9_Click)
            menuViewlistview10 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp10", msize10.Text, "", True, "", AddressOf ModColorFontSize10_Click)


            menuParent = CType(menustrip1.Items.Item("Reports"), ToolStripMenuItem)
            ' Both report items start disabled. Unlike the classic menu, the strip always adds the
            ' accounting reports list, whether or not VALREREL53 is active.
            menuReportsThisScreen = qfunInitializeToolStripItem(menuParent, "menuReportsThisScreen", "Report - &Print, sort options for this screen", "Reports", False, "Display the list for print and sort options", AddressOf btnf2_Click)

            menuReportsReportList = qfunInitializeToolStripItem(menuParent, "menuReportsReportList", "Reports - &Accounting Reports Listing", "Reports", False, "View a list of available reports for selecting", AddressOf btnf8_Click)

            menuParent = CType(menustrip1.Items.Item("Help"), ToolStripMenuItem)
            menuHelpTopics = qfunInitializeToolStripItem(menuParent, "menuhelptopics", "&Help Topics", "Help", True, "View Help screens", AddressOf WBarHelpFiles_Click)

            menuHelpEnlarge = qfunInitializeToolStripItem(menuParent, "menuhelpenlarge", "&Enlarge this screen's Help section", "Tips", True, "View Help section in a larger viewing area", AddressOf btnf1_Click)

            If Trim(smPricePageLink) <> "" Then
                menuParent.DropDownItems.Add("-")

                menuHelpPrices = qfunInitializeToolStripItem(menuParent, "menuhelpprices", "&Prices", "prices", True, "View price page", AddressOf qsubAboutHelp_Click)

                menuHelpEmail = qfunInitializeToolStripItem(menuParent, "menuhelpemail", "E&mail a question", "email", True, "How to send an email", AddressOf qsubAboutHelp_Click)

                menuHelpCall = qfunInitializeToolStripItem(menuParent, "menuhelpecall", "&Call us", "phone", True, "How to call us", AddressOf qsubAboutHelp_Click)

                menuParent.DropDownItems.Add("-")

            End If

            menuHelpAbout = qfunInitializeToolStripItem(menuParent, "menuhelpabout", "&About the software", "beltera", True, "Information about this software", AddressOf qsubAboutHelp_Click)


            ' The strip is added at the top of the form and brought to the front so it is not
            ' hidden behind PanelScreens.
            Controls.Add(menustrip1)
            menustrip1.Top = 0
            menustrip1.Visible = True
            menustrip1.BringToFront()

            With PanelScreens
                ' Every control below is pushed down by the strip height plus one pixel. For
                ' example, a 24-pixel strip moves RTB1 from Top 40 to Top 65.
                Dim iAdjustForMenuStrip As Integer = menustrip1.Height + 1
                .Top = iAdjustForMenuStrip
                .Left = 0
                modColor.psubModColorBlueFade(Me, PanelScreens)

                Label8.Top = Label8.Top + iAdjustForMenuStrip
                CBFontSize.Top = CBFontSize.Top + iAdjustForMenuStrip
                LabelFileName.Top = LabelFileName.Top + iAdjustForMenuStrip
                RTB1.Top = RTB1.Top + iAdjustForMenuStrip
                RTB2.Top = RTB2.Top + iAdjustForMenuStrip
                LabelClick.Top = LabelClick.Top + iAdjustForMenuStrip
                DP1.Top = DP1.Top + iAdjustForMenuStrip
                Label1.Top = Label1.Top + iAdjustForMenuStrip
                Panel1.Top = Panel1.Top + iAdjustForMenuStrip
            End With
        Else
            With PanelScreens
                .Top = 0
                .Left = 0
                modColor.psubModColorBlueFade(Me, PanelScreens)
            End With

            ' Classic path: the form's existing items are cleared before the merge so entries are
            ' not duplicated.
            MainMenu1.MenuItems.Clear()
            MainMenu1.MergeMenu(mMainMenu)  ' menuitem defined in modcolor
        End If

    End Sub

    ''' <summary>
    ''' Builds the SubTotals Only prompt for an import of icount records, with a three-way
    ''' Yes/No/Cancel dialog that defaults to Cancel. Only an actual change of the setting is saved
    ''' and redrawn in RTB1; choosing the current value does nothing. For example, icount = 150000
    ''' with a lower threshold shows "150,000", the efficiency advice and the current setting, but
    ''' no caution, because the caution needs more than 200,000.
    ''' </summary>
    Private Sub psubAskTotalsOnlyOption(ByVal icount As Integer)
        Dim sMsg As String
        sMsg = smFeed

        ' With zero or negative counts the record count line is left out.
        If icount > 0 Then
            sMsg = sMsg & "Imported records count is " & Format(icount, "#,##0") & smFeed
            sMsg = sMsg & smFeed
        End If

        If icount > dSubtotalsOnlyThresholdCount Then
            sMsg = sMsg & "When importing a large number of records, the system operates more efficiently when set to ""SubTotals Only""." & smFeed
            sMsg = sMsg & cmItalic & cmFont08 & "    The ""SubTotals Only"" setting can also be found and changed on the File menu dropdown." & smFeed
            sMsg = sMsg & cmItalic & cmFont08 & "    Cancel button applies to this dialog.  Any import in progress will continue under the current setting." & smFeed

            sMsg = sMsg & smFeed

            If icount > 200000 Then
                sMsg = sMsg & cmBold & cmRed & "Caution:" & smFeed
                sMsg = sMsg & "Importing more than 200,000 records without using ""SubTotals Only"" could, depending upon your system resources, the number of records imported and other factors, lead to computer memory issues." & smFeed
                sMsg = sMsg & smFeed


            End If
        End If

        sMsg = sMsg & "The current ""SubTotals Only"" setting is:"
        If bAlwaysDoTotalsOnly = True Then
            sMsg = sMsg & "     Yes" & smFeed
        Else
            sMsg = sMsg & "     No" & smFeed
        End If
        sMsg = sMsg & smFeed

        sMsg = sMsg & "Yes = SubTotal Rows only." & smFeed
        sMsg = sMsg & "      Records will not be displayed (a shorter list, faster to produce)." & smFeed
        sMsg = sMsg & "           Also minimizes or eliminates computer memory issues for very large files." & smFeed
        sMsg = sMsg & "      All records will be accounted for.  They just won't clutter the list with rows and rows of detail." & smFeed
        sMsg = sMsg & "           The system will still display the first record as a sample on the first row." & smFeed

        sMsg = sMsg & smFeed

        sMsg = sMsg & "      Auditing purposes:  Set this value to ""No""." & smFeed
        sMsg = sMsg & "           You'll be able to view these records and display a detail schedule for any of them." & smFeed

        sMsg = sMsg & smFeed

        sMsg = sMsg & "No = Not SubTotals only.  Display all records plus the general ledger SubTotal rows." & smFeed

        sMsg = sMsg & smFeed

        sMsg = sMsg & "Please select a choice." & smFeed

        ' The padding widens the message box for this long text. The returned letter selects the
        ' branch below.
        Select Case qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Display options", "YNC", "C", "")
            Case "C"
                ' no change

            Case "Y"
                If bAlwaysDoTotalsOnly = True Then
                    ' no change
                Else
                    ' Saves the new value to the company option file, then regenerates RTB1 so the
                    ' displayed text matches.
                    bAlwaysDoTotalsOnly = True
                    psubSetJVOption()
                    ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)
                End If

            Case "N"
                If bAlwaysDoTotalsOnly = True Then
                    bAlwaysDoTotalsOnly = False
                    psubSetJVOption()
                    ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)
                End If

                ' no change
        End Select
    End Sub

    Private sExpense As String
    Private sIncome As String
    Private sPurchase As String
    Private sMature As String
    Private sPD As String

    ''' <summary>
    ''' Shows the print preferences dialog only when qsubLock("P") leaves imError at 0. The dialog
    ''' is always disposed and unlocked in Finally, and cursor movement and cursor reset happen even
    ''' when the lock fails.
    ''' </summary>
    Private Sub psubPrintPrefs()

        Me.Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim objFrm As Form

            objFrm = New FormPrintPrefs

            Try
                objFrm.ShowDialog(Me)

            Catch ex As Exception
                ' Errors from opening or using the dialog are reported through qsubInternalError
                ' instead of being raised to the caller.
                Dim sText As String = Err.Description & smFeed & smFeed & ex.ToString() & smFeed
                Dim sSubject As String = "An error occurred trying to open (or while operating within) module: " & objFrm.Name & smFeed
                qsubInternalError(sSubject, sText)

            Finally
                objFrm.Dispose()
                ' Refresh and unlock failures are swallowed so that cleanup cannot raise after the
                ' dialog has closed.
                Try
                    Me.Refresh()
                    qsubUnLock("P")


                Catch ex As Exception
                    ' nothing to do.  :)
                End Try
            End Try

        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Order matters here. The JV option is loaded before RTB1 is built from pfunRTB1Text, and
    ''' presets are read into the radio buttons before samRecord is re-created.
    ''' </summary>
    Private Sub psubInitialize()
        Dim iLoop As Integer

        ' Init data
        If smVALREREL310CustomCode = "" AndAlso sFASBClientCode <> "" Then
            smVALREREL310CustomCode = sFASBClientCode
        End If


        ' Init screen

        If Directory.Exists(qfunGetWorkingFolder(smProgram) & "\" & smVALREREL310ExcelMasterFilesFolder) Then
            LabelF6.Visible = True
        Else
            LabelF6.Visible = False
        End If

        psubGetJVOption()

        CBFontSize.Items.Clear()
        ' The font size box is filled with "1" through "12", and "1" is selected.
        For iLoop = 1 To 12
            CBFontSize.Items.Add(CStr(iLoop))
        Next
        CBFontSize.Text = "1"

        DP1.Value = Date.Today

        LabelCopyRow.Visible = False
        TboxCopyRow.Visible = False

        ' Finishing touches
        With RTB2
            ' Ends RTB2 at the same bottom edge as RTB1. For example, RTB1 Top 40 and Height 400
            ' with RTB2 Top 100 gives RTB2 a Height of 340, so both end at 440.
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()
        End With

        ModDocumentation.psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening)
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)

        psubRefreshInput()
        ' ReDim without Preserve replaces the array with imMaxFields + 1 empty slots. Later code
        ' sees only values set after this line, such as slot 0 here and slot 14 in
        ' psubSetLV1ColumnNames.
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "

        psubSetLV1ColumnNames() ' names of columns may vary

    End Sub

    ''' <summary>
    ''' Reads the "SubTotals only" section of the company option file. Slot 1 equal to "2" turns
    ''' SubTotals Only on, and anything else, a missing slot or a read error leaves it False.
    ''' </summary>
    Private Sub psubGetJVOption()
        Dim alJVOption As ArrayList

        sJVChoice = "1"
        alJVOption = New ArrayList
        bAlwaysDoTotalsOnly = False
        Try
            alJVOption = modDataFunReadAnyFileNew(sJVFileName, "SubTotals only")
            ' An empty read is padded with one default entry, so slot 0 always exists afterwards.
            If alJVOption.Count = 0 Then
                alJVOption.Add("1")
            End If
            sJVChoice = "1"
            Try
                If alJVOption.Count > 1 Then
                    If CStr(alJVOption(1)) = "2" Then
                        bAlwaysDoTotalsOnly = True
                    Else
                        bAlwaysDoTotalsOnly = False
                    End If
                End If
            Catch ex As Exception
            End Try
        Catch
        End Try
        sJVChoice = "1"
    End Sub

    ''' <summary>
    ''' Writes the list [sJVChoice, flag], where flag "2" means SubTotals Only and "1" means all
    ''' records. This is the slot layout that psubGetJVOption reads back. Save errors are ignored.
    ''' </summary>
    Private Sub psubSetJVOption()
        sJVChoice = "1"
        Try
            Dim alJVOption As New ArrayList
            alJVOption.Add(sJVChoice)
            If bAlwaysDoTotalsOnly = False Then
                alJVOption.Add("1")
            Else
                alJVOption.Add("2")
            End If
            modDatasubSaveAnyFile(sJVFileName, "SubTotals Only", alJVOption, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Loads the saved input presets into samRecord and the controls. Slot 3 "F" selects RB6, and
    ''' any other value selects RB1. With no presets file, copy row "1" and RB1 are the defaults.
    ''' </summary>
    Private Sub psubRefreshInput()
        If File.Exists(smVALRERELPresets) Then
            Try
                ' Only the first entry of the "Input Data" section is unpacked. If reading or
                ' unpacking throws, the Catch leaves the controls as they were.
                modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                mMenuRefresh.Enabled = True
                If samRecord(3) = "F" Then
                    RB6.Checked = True
                Else
                    RB1.Checked = True
                End If
                If samRecord(4) = "F" Then
                    bDisplayExpenseAsNegative = False
                Else
                    bDisplayExpenseAsNegative = True
                End If
            Catch
            End Try
        Else
            samRecord(2) = "1"
            RB1.Checked = True
        End If
        ' Runs in both branches, so the expense sign handling follows bDisplayExpenseAsNegative
        ' whether or not presets were found.
        psubIsExpenseNegative()
        TboxCopyRow.Text = samRecord(2)
    End Sub


    ''' <summary>
    ''' Sets the column headers for ListView1 and empties the list. The report widths are fetched
    ''' only on the first load, while bIAmLoaded is False.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()
        'Initial Setup of Column Names
        ' ----- Change several of the columns depending on user selection
        sExpense = "Expense"
        sIncome = "Income"
        sPurchase = "Begin"
        sMature = "Term"
        sPD = "EI"

        samRecord(14) = "1" ' rate increases

        ' Reset on every call, so zero-rate handling starts off until other code sets it.
        bFASBZERORATEOKAY = False

        With ListView1

            ' Columns 8, 9 and 11 are indexed directly, so ListView1 must already have at least 12
            ' columns.
            .Columns.Item(8).Text = sPurchase
            .Columns.Item(9).Text = sMature

            .Columns.Item(11).Text = sPD

        End With


        ' Clears the list through the invoke helper, so any earlier records disappear whenever the
        ' column names are reset.
        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)

        If bIAmLoaded = False Then
            ' Sets the report number before modLVsubgetReportWidths reads the widths for
            ' ListView1.
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If
    End Sub


End Class
