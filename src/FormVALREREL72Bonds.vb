' Builds this bond screen's menus, shows the print preferences dialog, and prepares the list view,
' the font size list, the quick-date list and the option buttons when the screen opens.
' psubMyMainMenu always builds a classic MainMenu. It then either merges that menu into MainMenu1,
' or, when bmUse2019MenuStrip is set, builds a MenuStrip in its place and moves the screen's
' controls down below it. psubInitialize saves and blanks the captions of list columns 12 to 15,
' fills the combo boxes, and fills both rich text boxes. It then calls psubRefreshInput and
' psubSetLV1ColumnNames in that order. psubRefreshInput reads saved "F"/"T" flags from samRecord
' into the radio buttons and into the paired append-row-number menu items. The menu fields, the
' samRecord array and bAppendRowNumber are shared across these routines. The Win64 compile
' constant adds the Security.Permissions and SafeHandles imports to the common set.
#If Win64 Then
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Security.Permissions
Imports Microsoft.Win32.SafeHandles
Imports System.Runtime.CompilerServices
#Else
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Runtime.CompilerServices
#End If
Partial Public Class FormVALREREL72Bonds
    Inherits MasterForm
#Region "   Windows Form Designer generated code "


























#End Region

#Region "    Controls, Modular variables "
    ' Docu: TFS1843, commented a windows menu item code for reports, view tabs etc. since we were
    ' changing the approach to Top middle of the list box and using the radio buttons instead
    Dim menustrip1 As MenuStrip
    ''' <summary>
    ''' ToolStrip items that are assigned only in the MenuStrip branch of psubMyMainMenu; in the
    ''' classic-menu layout they keep whatever value they had before.
    ''' </summary>
    Dim menuFileOpen, menuFilePasteRecords, menuFilePrintPrefs, menuFileBondPrefs As ToolStripMenuItem
    Dim menuFileAppendA, menuFileAppendB As ToolStripMenuItem
    Dim menuFileCalculator, menufileExit, menufileMarketingScreen, menufileMarketingExpandLV As ToolStripMenuItem
    Dim menuViewListViewPrefs, menuViewListViewFontSize As ToolStripMenuItem
    Dim menuReportsReportList As ToolStripMenuItem
    Dim menuHelpTopics, menuHelpEnlarge, menuHelpAbout As ToolStripMenuItem
    Dim menuHelpPrices, menuHelpEmail, menuHelpCall As ToolStripMenuItem

    ''' <summary>
    ''' Original captions of list columns 12 to 15, saved by psubInitialize before it replaces each
    ''' caption with a single space.
    ''' </summary>
    Dim scol12, scol13, scol14, scol15 As String
    ''' <summary>
    ''' Four-digit current and prior years, used as prefixes for the quarter and twelve-month
    ''' entries in CBQuickCalcs.
    ''' </summary>
    Dim sThisYearQC, sLastYearQC As String
    ''' <summary>
    ''' Calculator entry in the classic File menu; it is the one File entry that psubMyMainMenu
    ''' creates already enabled.
    ''' </summary>
    Dim mMenuF5 As System.Windows.Forms.MenuItem


    '

    Dim mmenuF8 As MenuItem

    ''' <summary>
    ''' Enabled by psubRefreshInput once the presets file has been read without error.
    ''' </summary>
    Dim mMenuRefresh As MenuItem
    ''' <summary>
    ''' Used as the caption of list column 6 each time psubSetLV1ColumnNames runs.
    ''' </summary>
    Dim sPrincipal As String
#End Region
#Region " Menu Controls "
    Private Sub psubMyMainMenu()
        '
        ' Docu: TFS7441
        Dim mnu As New MainMenu
        '
        With mnu.MenuItems
            ' The first top-level entry takes its caption from the first item of ModForm's
            ' MainMenu1. Each later With on .Item(mnu.MenuItems.Count - 1) targets whichever
            ' top-level entry was added last, so a submenu must be filled right after its parent
            ' is added and before the next top-level Add.
            .Add(ModForm.MainMenu1.MenuItems(0).Text) ' doc title like "VALREREL 151 ...."
            '
            mMenuNETReport = New MenuItem("Report - &NET recap: Interest +/- Discount, Premium",
                                           AddressOf btnF8_Click)
            mMenuNETReport.Enabled = False
            mMenuNETReport2 = New MenuItem("Report - &NET recap: Interest Earned +/- Discount, Premium",
                                           AddressOf btnF8_Click)
            mMenuNETReport2.Enabled = False
            '
            With .Item(mnu.MenuItems.Count - 1).MenuItems
                ' The open-file entry and its separator are left out entirely in web mode. Outside
                ' web mode the caption depends on bmTheyHaveExcel, but both captions call
                ' btnF7_Click.
                If bmWeb = False Then
                    If bmTheyHaveExcel = True Then
                        .Add("Browse for and open &Excel file", AddressOf btnF7_Click)
                    Else
                        .Add("Brows&e for and open a file", AddressOf btnF7_Click)
                    End If
                    .Add("-")
                End If
                ' Print Preferences and Bond Settings call the same handler, btnPrintPrefs_Click.
                .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
                .Add("Bond Settin&gs", AddressOf btnPrintPrefs_Click)
                .Add("-")
                ' The two append-row-number entries are alternatives. In the MenuStrip version,
                ' psubRefreshInput keeps the entry that matches the current setting disabled.
                .Add("Spreadsheet row &number:  Append to description",
                     AddressOf psubAppendRowNumberTrue_click)
                .Add("Spreadsheet row n&umber:  Do not append to description",
                     AddressOf psubAppendRowNumberFalse_click)
                .Add("-")
                '
                mMenuFP = New MenuItem("Report - &Print, sort options for this screen",
                                        AddressOf btnF2_Click)
                ' Created disabled and assigned to mMenuFP; the shown code adds it to no menu.
                mMenuFP.Enabled = False
                '
                mMenuF3 = New MenuItem("&Copy schedule", AddressOf btnF3_Click)
                ' Copy schedule is added to the File menu but starts disabled.
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                .Add("-")
                '
                mMenuF5 = New MenuItem("Calculator - Enter a &bond to calculate",
                                       AddressOf CalculateOneBond_Click)
                ' The calculator entry is the only one of the assigned File menu fields that is
                ' enabled from the start.
                mMenuF5.Enabled = True
                .Add(mMenuF5)
                .Add("-")
                .Add("E&xit", AddressOf btnEscape_Click)
                '
                If bmMarketing = True Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                    .Add("Bigger &ListView", AddressOf psubShowBiggerLV_click)
                End If
            End With
            '
            '
            .Add(WBarEdit)
            ' Paste is added as a plain top-level caption, and its only child, the worksheet paste
            ' entry, is attached through the last-item index on the next statement.
            .Add("&Paste")
            .Item(mnu.MenuItems.Count - 1).MenuItems.
            Add("&Paste worksheet records", AddressOf btnF6_Click)

            ' Two Reports layouts. Without VALREREL53, the accounting list comes first and a Graph item
            ' is added for choices 13, 40 and 44. With VALREREL53, print/sort comes first, then the NET
            ' recap, then the accounting listing.
            If bmVALREREL53IsActive = False Then
                .Add("&Reports")
                ' reports in Master Form ...
                '
                With .Item(mnu.MenuItems.Count - 1).MenuItems
                    ' The accounting reports list is left out when bmNoBondReports is set. The
                    ' print/sort entry is always present.
                    If bmNoBondReports = False Then
                        mmenuF8 = New MenuItem("Report - &Accounting Reports List",
                                               AddressOf btnF8_Click)
                        mmenuF8.Enabled = False
                        .Add(mmenuF8)
                    End If
                    mMenuF2 = New MenuItem("Report - &Print, sort options for this screen",
                                           AddressOf btnF2_Click)
                    mMenuF2.Enabled = False
                        '
                    .Add(mMenuF2)

                    ' Graph is created disabled, behind its own separator, only for these three
                    ' choice codes and only in the non-VALREREL53 layout.
                    Select Case smUSCchoice
                        Case "13", "40", "44"
                            .Add("-")
                            mmenuF11 = New MenuItem("&Graph", AddressOf btnF11_Click)
                            mmenuF11.Enabled = False
                            .Add(mmenuF11)
                    End Select

                End With
            Else
                .Add("&Reports")
                ' reports in Master Form ...
                '
                With .Item(mnu.MenuItems.Count - 1).MenuItems
                    mMenuF2 = New MenuItem("Report - &Print, sort options for this screen",
                                           AddressOf btnF2_Click)
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)
                    .Add("-")
                    .Add(mMenuNETReport)
                    ' In this layout the accounting list comes after the NET recap. It has its own
                    ' preceding separator, so when bmNoBondReports is set no trailing separator is
                    ' left.
                    If bmNoBondReports = False Then
                        .Add("-")
                        mmenuF8 = New MenuItem("Reports - &Accounting Reports Listing",
                                               AddressOf btnF8_Click)
                        mmenuF8.Enabled = False
                        .Add(mmenuF8)
                    End If
                End With
            End If

            ' View holds two entries: the font family dialog and a Font: Size only submenu.
            .Add("&View")
            '' The only choice allowed:
            With .Item(mnu.MenuItems.Count - 1).MenuItems
                '
                .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
                Dim qmifont As New MenuItem("Font: &Size only")
                ' pfunModColorGetViewMenuFonts fills qmifont with child items. The first child it
                ' adds is then removed before the submenu is attached.
                pfunModColorGetViewMenuFonts(qmifont)
                qmifont.MenuItems.RemoveAt(0)
                .Add(qmifont)
                '
            End With
            '
            .Add("&Help")
            '
            With .Item(mnu.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", AddressOf btnF1_Click)
                .Add("-")
                ' Prices, Email and Call us are shown only when smPricePageLink is not blank after
                ' trimming. All three share qsubAboutHelp_Click, as does the About entry from
                ' WBarAbout.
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
            '
        End With
        '
        If bmUse2019MenuStrip Then ' Docu: TFS7441
            '
            Try
                ' In the MenuStrip layout the classic MainMenu1 and PanelHelp are disposed rather
                ' than only removed. The freshly built mnu is then never merged.
                MainMenu1.Dispose()
                PanelHelp.Dispose()
                ' These remain in the form even if Me.Controls.Remove
            Catch ex As Exception
                ' A failure while disposing is captured into a local string and not raised, so the
                ' strip is still built.
                Dim sErrorMessage As String = ex.ToString & smFeed
            End Try
            '
            menustrip1 = qfunInitializeMenuStrip("FEVRH")
            ' The strip's top-level items are looked up by their names File, Edit, View, Reports
            ' and Help. Each section below reassigns mnuL1 to the matching item before adding
            ' children.
            Dim mnuL1 As ToolStripMenuItem = menustrip1.Items("File")
            '
            menuFileCalculator = qfunInitializeToolStripItem(mnuL1,
                                                  "menuFileCalculator",
                                                  "Calculator screen - Enter a &bond to calculate",
                                                  "Calculator",
                                                   True,
                                                  "Open a screen and enter bond data to generate a schedule",
                                                  New System.EventHandler(AddressOf CalculateOneBond_Click))
            '
            menuFileOpen = qfunInitializeToolStripItem(mnuL1,
                                                 "MenuFileOpen",
                                                 "&Open a file",
                                                 "FileOpen",
                                                 True,
                                                  "Browse for a file to open",
                                                  New System.EventHandler(AddressOf btnF7_Click))

            ' Entries built by qfunInitializeToolStripItem take the parent, an item name, the
            ' caption, a key string, an enabled flag, a tooltip and a handler. The flag is False
            ' only for the report and copy entries, which matches the classic menu, where those
            ' start disabled.
            menuFilePasteRecords = qfunInitializeToolStripItem(mnuL1,
                                                  "MenuFilePasteRecords",
                                                  "Paste &worksheet records",
                                                  "Paste",
                                                   True,
                                                  "Paste records which have been copied from a spreadsheet",
                                                  New System.EventHandler(AddressOf btnF6_Click))
            '
            menuFilePrintPrefs = qfunInitializeToolStripItem(mnuL1,
                                                  "menuFilePrintPrefs",
                                                  "P&rinter Settings",
                                                  "PrintPrefs",
                                                   True,
                                                  "Set printer font style size",
                                                  New System.EventHandler(AddressOf btnPrintPrefs_Click))
            '
            menuFileBondPrefs = qfunInitializeToolStripItem(mnuL1,
                                                  "menuFileBondPrefs",
                                                  "Bond Settin&gs",
                                                  "Settings",
                                                   True,
                                                  "Set parameters for how certain bonds should be handled",
                                                  New System.EventHandler(AddressOf btnPrintPrefs_Click))

            ' Separators are added by passing "-" as the item text.
            mnuL1.DropDownItems.Add("-")
            '
            menuFileAppendA = qfunInitializeToolStripItem(mnuL1,
                                                   "menuFileAppendA",
                                                   "Spreadsheet row &number:  Append to description",
                                                   "Settings", True,
                                                   "Append the row number to Description",
                                              New System.EventHandler(AddressOf psubAppendRowNumberTrue_click))
            ' This entry and menuFileAppendA are the pair whose Enabled states psubRefreshInput
            ' sets opposite to each other.
            menuFileAppendB = qfunInitializeToolStripItem(mnuL1,
                                                   "menuFileAppendB",
                                                   "Spreadsheet row n&umber:  Do not append to description",
                                                   "Settings", True,
                                                   "Do not append the row number to Description",
                                              New System.EventHandler(AddressOf psubAppendRowNumberFalse_click))

            mnuL1.DropDownItems.Add("-")
            '
            menuFileReports = qfunInitializeToolStripItem(mnuL1,
                                                  "menuFileReports",
                                                  "Report - &Print, sort options for this screen",
                                                  "Reports",
                                                  False,
                                                  "Display the list for print and sort options",
                                                  New System.EventHandler(AddressOf btnF2_Click))
            '
            menuFileCopy = qfunInitializeToolStripItem(mnuL1,
                                                  "menuFileCopy",
                                                  "&Copy the list",
                                                  "Copy",
                                                  False,
                                                  "Copy the list and paste elsewhere",
                                                  New System.EventHandler(AddressOf btnF3_Click))
            '
            If bmMarketing Then
                ' The marketing entries appear in the strip only under bmMarketing, the same
                ' condition as in the classic menu.
                menufileMarketingExpandLV = qfunInitializeToolStripItem(mnuL1,
                                                      "menufileMarketingExpandLV",
                                                      "Bigger &ListView",
                                                      "",
                                                       True,
                                                      "Expand LV",
                                                      New System.EventHandler(AddressOf psubShowBiggerLV_click))
                menufileMarketingScreen = qfunInitializeToolStripItem(mnuL1,
                                                      "menufileMarketingscreen",
                                                      "&Marketing Screen",
                                                      "",
                                                       True,
                                                      "Open Marketing text box",
                                                      New System.EventHandler(AddressOf psubShowMarketing_click))
            End If
            '' Exit -----
            menufileExit = qfunInitializeToolStripItem(mnuL1,
                                                  "menuFileexit",
                                                  "E&xit",
                                                  "Exit",
                                                   True,
                                                  "Close this screen",
                                                  New System.EventHandler(AddressOf btnF4_Click))
            '
            mnuL1 = menustrip1.Items("Edit")
            ' The shared edit items are attached first, and qsubEBarDisable is then called on
            ' them.
            With mnuL1.DropDownItems
                .Add(menuEditUndo)
                .Add(menuEditCut)
                .Add(menuEditCopy)
                .Add(menuEditPaste)
                .Add(menuEditDelete)
                .Add(menuEditSelectAll)
            End With
            ' Shortened the edit menu in the USCs
            qsubEBarDisable()
            ''''''''''''''''''''''''''''''''''''''''''''''''''
            ''           VIEW MENU
            mnuL1 = menustrip1.Items("View")
            '
            menuViewListViewPrefs = qfunInitializeToolStripItem(mnuL1,
                                            "menuViewListViewPrefs",
                                            "&Font: Set list display style and size",
                                            "Settings", True,
                                            "Change the look of the list",
                                           New System.EventHandler(AddressOf qsubmenuLVFontFamily_Click))
            '
            menuViewListViewFontSize = qfunInitializeToolStripItem(mnuL1,
                                            "menuViewListViewPrefs",
                                            "Font: &Size only",
                                            "Settings", True,
                                            "Change font size only", Nothing)
            '
            ' 6s thru 10, show with each font size number (1s thru 60s removed)
            '
            menuviewlistview6 = qfunInitializeToolStripItem(menuViewListViewFontSize,
             "menuViewTemp6",
             msize6.Text, "", True, "", New System.EventHandler(AddressOf ModColorFontSize6_Click))
            '
            menuviewlistview7 = qfunInitializeToolStripItem(menuViewListViewFontSize,
             "menuViewTemp7",
             msize7.Text, "", True, "", New System.EventHandler(AddressOf ModColorFontSize7_Click))
            '
            menuviewlistview8 = qfunInitializeToolStripItem(menuViewListViewFontSize,
             "menuViewTemp8",
             msize8.Text, "", True, "", New System.EventHandler(AddressOf ModColorFontSize8_Click))
            '
            menuviewlistview9 = qfunInitializeToolStripItem(menuViewListViewFontSize,
             "menuViewTemp9",
             msize9.Text, "", True, "", New System.EventHandler(AddressOf ModColorFontSize9_Click))
            '
            menuviewlistview10 = qfunInitializeToolStripItem(menuViewListViewFontSize,
             "menuViewTemp10",
             msize10.Text, "", True, "", New System.EventHandler(AddressOf ModColorFontSize10_Click))
            '
            '''''''''''''''''''''''''''''''''''''''''''''''''''
            ''        REPORTS
            mnuL1 = menustrip1.Items("Reports")
            '
            menuReportsThisScreen = qfunInitializeToolStripItem(mnuL1,
                                          "menuReportsThisScreen",
                                          "Report - &Print, sort options for this screen",
                                          "Reports",
                                          False,
                                          "Display the list for print and sort options",
                                          New System.EventHandler(AddressOf btnF2_Click))
            ' As in the classic menu, the accounting reports listing is left out under
            ' bmNoBondReports.
            If bmNoBondReports = False Then
                menuReportsReportList = qfunInitializeToolStripItem(mnuL1,
                                             "menuReportsReportList",
                                             "Reports - &Accounting Reports Listing",
                                             "Reports",
                                             False,
                                             "View a list of available reports for selecting",
                                             New System.EventHandler(AddressOf btnF8_Click))
            End If
            ''''''''''       HELP       '''''''''''''''''''
            mnuL1 = menustrip1.Items("Help")
            menuHelpTopics = qfunInitializeToolStripItem(mnuL1,
                                                 "menuhelptopics",
                                                 "&Help Topics",
                                                 "Help",
                                                  True,
                                                 "View Help screens",
                                                 New System.EventHandler(AddressOf WBarHelpFiles_Click))
            menuHelpEnlarge = qfunInitializeToolStripItem(mnuL1,
                                                       "menuhelpenlarge",
                                                       "&Enlarge this screen's Help section",
                                                       "Tips",
                                                        True,
                                                       "View Help section in a larger viewing area",
                                                       New System.EventHandler(AddressOf btnF1_Click))

            ' The Help contact entries follow the same smPricePageLink test as the classic menu.
            ' Here they are enclosed by a separator on each side.
            If Trim(smPricePageLink) <> "" Then
                mnuL1.DropDownItems.Add("-")
                menuHelpPrices = qfunInitializeToolStripItem(mnuL1,
                            "menuhelpprices", "&Prices", "prices", True, "View price page",
                            New System.EventHandler(AddressOf qsubAboutHelp_Click))
                menuHelpEmail = qfunInitializeToolStripItem(mnuL1,
                            "menuhelpemail", "E&mail a question", "email", True, "How to send an email",
                            New System.EventHandler(AddressOf qsubAboutHelp_Click))
                menuHelpCall = qfunInitializeToolStripItem(mnuL1,
                            "menuhelpecall", "&Call us", "phone", True, "How to call us",
                            New System.EventHandler(AddressOf qsubAboutHelp_Click))
                mnuL1.DropDownItems.Add("-")
            End If

            menuHelpAbout = qfunInitializeToolStripItem(mnuL1,
                        "menuhelpabout", "&About the software", "beltera", True,
                        "Information about this software",
                       New System.EventHandler(AddressOf qsubAboutHelp_Click))

            ' The strip is added to the form's controls at the top and brought to the front, so it
            ' sits above PanelScreens.
            Me.Controls.Add(menustrip1)
            menustrip1.Top = 0
            menustrip1.Visible = True
            menustrip1.BringToFront()
            '
            Dim iPanelTopM As Integer
            ' Every control below is shifted down by the strip height plus one pixel. For example,
            ' a 24-pixel strip gives an offset of 25, which moves a control at Top 40 to 65.
            ' PanelScreens is instead placed absolutely at that offset.
            iPanelTopM = menustrip1.Height + 1
            With PanelScreens
                .Top = iPanelTopM
                .Left = 0
            End With
            ' The blue fade is applied after PanelScreens has been positioned, in both layouts.
            psubModColorBlueFade(Me, PanelScreens)
            With RTB1
                .Top = .Top + iPanelTopM
            End With
            With RTB2
                .Top = .Top + iPanelTopM
            End With
            With LabelClick
                .Top = .Top + iPanelTopM
            End With
            With DP1
                .Top = .Top + iPanelTopM
            End With
            With LabelMonthsToCalculate
                .Top = .Top + iPanelTopM
            End With
            With CBFontSize
                .Top = .Top + iPanelTopM
            End With
            With CBQuickCalcs
                .Top = .Top + iPanelTopM
            End With
            With GroupBoxBeginDate
                .Top = .Top + iPanelTopM
            End With
            With GroupBoxDisplayPremium
                .Top = .Top + iPanelTopM
                ' GroupBoxDisplayPremium is the only control that is also resized, widened by 60
                ' pixels.
                .Width = .Width + 60
            End With
            With LabelMaturedRecords
                .Top = .Top + iPanelTopM
            End With
            With Label1
                .Top = .Top + iPanelTopM
            End With
            With Panel1 ' For Delegates
                .Top = .Top + iPanelTopM
            End With
        Else
            ' In the classic layout no offset is applied. MainMenu1 is cleared before merging, so
            ' entries from an earlier merge are not duplicated.
            With PanelScreens
                .Top = 0
                .Left = 0
            End With
            psubModColorBlueFade(Me, PanelScreens)
            MainMenu1.MenuItems.Clear()
            MainMenu1.MergeMenu(mnu)
        End If
        '
    End Sub
    ''
    Private Sub psubPrintPrefs()
        '
        Me.Cursor = Cursors.WaitCursor
        '
        qsubLock("P")
        ' The dialog opens only if imError is still 0 after qsubLock("P"). When it is not 0,
        ' neither the dialog nor qsubUnLock runs, but the cursor is still restored.
        If imError = 0 Then
            Dim F As New FormPrintPrefs
            Try
                F.ShowDialog(Me)
            Catch ex As Exception
                ' Both the Err description and the full exception text go into the message, and
                ' the dialog's name goes into the heading passed to qsubInternalError.
                Dim sMessage As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed, ' because printing teased focus to hide this form
                    sError As String = "An error occurred trying to open (or while operating within) module: " & F.Name & smFeed
                qsubInternalError(sError, sMessage)
            Finally
                ' The Finally block disposes the dialog and unlocks "P" whether the dialog closed
                ' normally or threw. A failure to unlock is swallowed.
                F.Dispose()
                '
                Try
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If
        ' The cursor is moved and reset to the default on every path out of this routine.
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
        '
    End Sub
#End Region
#Region "  Initialize, Listview,  Refresh LV1 column names"
    Private Sub psubInitialize()
        '
        scol12 = ListView1.Columns(12).Text
        ' Columns 12 to 15 must exist in ListView1, or these index reads throw.
        scol13 = ListView1.Columns(13).Text
        scol14 = ListView1.Columns(14).Text
        scol15 = ListView1.Columns(15).Text
        ' The blank single-space captions stay in place. The real captions remain available in
        ' scol12 to scol15.
        ListView1.Columns(12).Text = " "
        ListView1.Columns(13).Text = " "
        ListView1.Columns(14).Text = " "
        ListView1.Columns(15).Text = " "
        '
        CBFontSize.Items.Clear()
        ' Font sizes 1 to 60 are listed as strings, and the selection starts at "1".
        For i = 1 To 60
            CBFontSize.Items.Add(CStr(i))
        Next
        CBFontSize.Text = "1"
        DP1.Value = System.DateTime.Today
        LabelMaturedRecords.Text = ""
        '
        ToolTip1.SetToolTip(CBQuickCalcs, " Click dropdown to calculate current, prior year quarter or yearly period. " & smFeed & " Selecting ""Quick Dates"" will return to current month and year. ")
        ' Takes four characters starting at index 6, the year in a value laid out as two-digit
        ' month and day with separators. smDate must be at least ten characters long, and the
        ' slice must convert to an Integer.
        sThisYearQC = smDate.Substring(6, 4)
        Dim iyear As Integer = sThisYearQC
        ' Format "0000" keeps the prior year at four digits; for example, year 1000 yields "0999".
        sLastYearQC = Format((iyear - 1), "0000")
        CBQuickCalcs.Items.Clear()
        ' Thirteen entries: index 0 is Quick Dates, 1 to 4 are this year's quarters, 5 is this
        ' year's twelve months, 6 to 9 are last year's quarters, 10 is last year's twelve months,
        ' 11 is the current month and 12 is year-to-date.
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
        '
        LabelCopyRow.Visible = False
        TboxCopyRow.Visible = False
        '
        With RTB2
            ' Sizes RTB2 so its bottom edge lines up with RTB1's. For example, with RTB1 at Top 40
            ' and Height 300 and RTB2 at Top 60, RTB2 gets Height 280 and both end at 340.
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()
        End With
        ' Each box gets its text from its own function; RTB2 uses the text meant for when the
        ' screen opens.
        psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        ' psubRefreshInput runs before the ReDim. ReDim without Preserve then allocates
        ' imMaxFields + 1 empty slots, and only slot 0 is set, to a space.
        psubRefreshInput()
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "
        ' psubSetLV1ColumnNames writes samRecord(14), so imMaxFields must be at least 14.
        psubSetLV1ColumnNames()
        '
        Select Case smUSCchoice
            ' Only choices 13 and 44, and only when VALREREL53 is not active, show GroupBox2 with the
            ' discount-income tooltip on the group and both buttons.
            Case "13", "44"
                If bmVALREREL53IsActive = False Then
                    GroupBox2.Visible = True
                    With ToolTip1
                        ' The three-line tooltip is joined with smFeed and attached to the group
                        ' box and to both RB1 and RB6.
                        Dim sToolTip = " Income: If checked, the Journal Voucher will treat " &
                              smFeed
                        sToolTip = sToolTip & " Discount recognition as income and credit the Column H account. " &
                                     smFeed
                        sToolTip = sToolTip & " For more about this, see ""Discounts are"" in the documentation panel, above. "
                        .SetToolTip(GroupBox2, sToolTip)
                        .SetToolTip(RB1, sToolTip)
                        .SetToolTip(RB6, sToolTip)
                    End With
                End If
        End Select
        '
        If bmCostBasisAccounting = True Then
            ' Under cost basis accounting the copy-row controls are hidden again. They are already
            ' hidden a few lines earlier.
            LabelCopyRow.Visible = False
            TboxCopyRow.Visible = False
        End If
    End Sub
    '
    Private Sub psubRefreshInput()
        '
        If bAppendRowNumber = True Then
            ' The entry matching the current bAppendRowNumber value is disabled, so only the
            ' opposite choice can be picked.
            menuFileAppendA.Enabled = False
            menuFileAppendB.Enabled = True
        Else
            menuFileAppendA.Enabled = True
            menuFileAppendB.Enabled = False
        End If
        '
        If bmWeb Then
            ' Web mode sets fixed defaults and widths for columns 0 to 9, then returns before the
            ' presets file is read.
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
            Return
        End If

        If System.IO.File.Exists(smVALRERELPresets) = True Then
            Try
                ' The first record of the Input Data section is unpacked, and samRecord slots 3 to
                ' 6 are then read. Any exception leaves the buttons and menu states as they were
                ' before this block.
                modUnpack(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0))
                mMenuRefresh.Enabled = True
                ' Slots 3, 4 and 5 select their alternate button only for exactly "F"; a blank or
                ' any other value selects RB1, RB8 or RBPremiumIsMinus.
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
                ' Slot 6 works the other way: only exactly "T" turns row-number appending on, and
                ' anything else, including blank, turns it off.
                If samRecord(6) = "T" Then
                    bAppendRowNumber = True
                    menuFileAppendA.Enabled = False
                    menuFileAppendB.Enabled = True
                Else
                    bAppendRowNumber = False
                    menuFileAppendA.Enabled = True
                    menuFileAppendB.Enabled = False
                End If
            Catch
                ' our default settings will remain in affect
            End Try
        Else
            ' When there is no presets file, slot 2 defaults to "1" and RB1 is selected. The other
            ' radio buttons and the append setting keep their current values.
            samRecord(2) = "1"
            RB1.Checked = True
        End If
        '
        TboxCopyRow.Text = "1"
        '
    End Sub
    Private Sub psubSetLV1ColumnNames()
        ' Sets slot 14 to "1" and clears bFASBZERORATEOKAY on every call.
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False
        With ListView1
            .Columns(5).Text = "Book Value"
            .Columns(6).Text = sPrincipal
            ' Column 7 is captioned "Earned Interest" whichever value bmCostBasisAccounting has.
            If bmCostBasisAccounting = True Then
                .Columns(7).Text = "Earned Interest"
            Else
                .Columns(7).Text = "Earned Interest"
            End If
        End With
        ' The list's items are cleared every time the column names are set.
        ModInvokeListViewItemsClear(ListView1)
        '
        If bIAmLoaded = False Then
            ' The width setup runs only while bIAmLoaded is False, after imRVWidthReportNumber has
            ' been set to 1.
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1) ' sets widths for each reportnumber on FilePrintPrefs1
        End If
    End Sub

#End Region
End Class
