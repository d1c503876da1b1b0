' Builds the form's menus in one of two ways, chosen by bmUse2019MenuStrip. A classic MainMenu
' (File, Format, View, Help) is always assembled first, with several File entries enabled or
' disabled by bm* permission flags. When the flag is off, that menu replaces the contents of
' MainMenu1 and PanelScreens sits at the top of the client area. When the flag is on, MainMenu1
' and PanelHelp are disposed and a ToolStrip-based menu is built instead; the screen and report
' panels are then moved down by the strip's height.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Partial Public Class FormSystem
    Inherits MasterForm

    ''' <summary>
    ''' Builds whichever menu style the form uses and lays out the panels around it; the File
    ''' entries' Enabled states are fixed at build time from the bm* flags.
    ''' </summary>
    Private Sub psubMyMainMenu()

        ' Assembled before the branch on bmUse2019MenuStrip, but only merged into MainMenu1 in the
        ' Else branch below.
        Dim mymenu As New MainMenu
        With mymenu

            ' The File heading's text comes from the first top-level item of
            ' moddata.ModForm.MainMenu1, so both menus show the same caption.
            .MenuItems.Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)

            ' .MenuItems.Count - 1 always points at the heading just added, so the entries below
            ' go under that heading.
            With .MenuItems(.MenuItems.Count - 1).MenuItems
                .Add("&Open records", AddressOf BtnEditAdd_Click)
                .Add("-")
                '----------------------MYQT STUFF----------------
                '2023 ..menu option
                .Add("&Quick Totals", AddressOf btnQuickTotals_Click)
                .Add("-")
                '----------------------MYQT STUFF----------------
                .Add("&Export records", AddressOf btnSSOut_Click).Enabled = bmExport
                .Add("-")
                .Add("&Import records", AddressOf BtnSSIn_Click).Enabled = bmImport
                .Add("-")
                .Add("E&dit records: spreadsheet", AddressOf btnSS_Click).Enabled = bmEditUsing
                .Add("-")
                .Add("Allocation &Methods", AddressOf btnAllocate_Click).Enabled = bmAllocate
                .Add("-")
                .Add("&Future Projections", AddressOf btnFuture_Click).Enabled = bmFutureProjections
                .Add("-")
                .Add("My&Reports", AddressOf MyReportsWasClicked).Enabled = bmAdditionalReporting
                .Add("-")
                ' The Change submenu is only built when bShortFile is False; FileMenuChange stays
                ' unassigned by this method otherwise.
                If bShortFile = False Then
                    FileMenuChange = New MenuItem("Change ....")
                    With FileMenuChange.MenuItems
                        .Add("&Displayed company name", AddressOf HelpQuestionMarkWasClicked)
                        .Add("&Company/File name", AddressOf HelpQuestionMarkWasClicked)
                        .Add("&Add Company/File", AddressOf HelpQuestionMarkWasClicked)
                    End With
                    .Add(FileMenuChange)
                    .Add("-")
                End If
                ' The program name is appended to WBarFileExit's current text rather than
                ' replacing it.
                With WBarFileExit
                    .Text += "  " & smProgram
                End With
                AddHandler WBarFileExit.Click, AddressOf btnF4_Click
                .Add(WBarFileExit)
            End With
            .MenuItems.Add("Fo&rmat")
            .MenuItems(.MenuItems.Count - 1).MenuItems.Add(
                    "&Print Preferences", AddressOf btnPP_Click)
            .MenuItems.Add("&View")
            With .MenuItems(.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set list style and size",
                            AddressOf qsubmenuLVFontFamily_Click)
                Dim SubMenu5 As New MenuItem("Font: &Size only")
                pfunModColorGetViewMenuFonts(SubMenu5)
                ' The first entry that pfunModColorGetViewMenuFonts put into SubMenu5 is removed,
                ' so only the entries after it appear under Font: Size only.
                SubMenu5.MenuItems.RemoveAt(0)
                .Add(SubMenu5)

                'Giving colors their own section so the windows option is not seen...
                bModUseXPThemes = True
                mColorOn = New MenuItem("Display: &Windows color scheme", AddressOf ColorOn_Click)
                mColorOn.Enabled = False
                mColorOff = New MenuItem("Display: Windows &Classic Standard (gray)", AddressOf ColorOFF_Click)
                mColorOff.Enabled = True
                Dim submenuDisplay As New MenuItem("&Display ....")
                Dim dis As Menu.MenuItemCollection = submenuDisplay.MenuItems
            End With
            .MenuItems.Add("&Help")
            With .MenuItems(.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("System Menu &Tips", AddressOf btnQtips_Click)
                .Add("-")
                .Add("&Reports: Report Options", AddressOf lblClick1_Click)
                .Add("Reports: Report F&ield filters", AddressOf lblClick2_Click)
                .Add("-")
                .Add("Records: &Convert existing", AddressOf lblClick4_Click)
                .Add("Records: Adjust &Balance or Term", AddressOf lblClick5_Click)
                .Add("Records: &Field listing", AddressOf lblclick7_Click)
                .Add("-")
                .Add(WBarAbout)
            End With
        End With
        ' From here on, the ToolStrip path replaces the classic menu, and the assembled mymenu is
        ' not attached to the form.
        If bmUse2019MenuStrip = True Then

            ' If disposal throws, the exception is caught, so the strip is still built.
            Try
                MainMenu1.Dispose()
                PanelHelp.Dispose()
            Catch exp2 As Exception
                Dim mess As String = exp2.ToString & smFeed
            End Try

            menustrip1 = qfunInitializeMenuStrip("FVH")

            'File
            Dim subfilemenu As ToolStripMenuItem
            ' The File, View and Help headings are looked up by name in the returned strip, so
            ' qfunInitializeMenuStrip must create items with exactly those names.
            subfilemenu = CType(menustrip1.Items("File"), ToolStripMenuItem)
            menuFilePrintPrefs = qfunInitializeToolStripItem(subfilemenu,
                    "menuFilePrintPrefs", "P&rinter Settings", "PrintPrefs",
                    True, "Set printer font style size", AddressOf PrintPrefs_Click)
            If bmMarketing = True Then
                menufileMarketingScreen = qfunInitializeToolStripItem(
                        subfilemenu, "menufileMarketingscreen", "&Marketing Screen", "",
                        True, "Open Marketing text box",
                        AddressOf psubShowMarketing_click)
            End If
            menufileExit = qfunInitializeToolStripItem(subfilemenu, "menuFileexit", "E&xit", "Exit",
                            True, "Exit the software", AddressOf btnF4_Click)

            'View
            Dim subviewmenu As ToolStripMenuItem
            subviewmenu = CType(menustrip1.Items("View"), ToolStripMenuItem)
            menuViewListViewPrefs = qfunInitializeToolStripItem(subviewmenu, "menuViewListViewPrefs",
                    "&Font: Set list display style and size", "Settings", True, "Change the look of the list", AddressOf qsubmenuLVFontFamily_Click)

            ' This entry gets no click handler because it only serves as the parent of the five
            ' font-size entries that follow.
            menuViewListViewFontSize = qfunInitializeToolStripItem(subviewmenu, "menuViewListViewPrefs",
                    "Font: &Size only", "Settings", True, "Change font size only", Nothing)
            ' Each size entry copies its caption from the matching msize6 to msize10 item and
            ' keeps its own handler for that size.
            menuViewlistview6 = qfunInitializeToolStripItem(menuViewListViewFontSize,
                    "menuViewTemp6", msize6.Text, "", True, "", AddressOf ModColorFontSize6_Click)
            menuViewlistview7 = qfunInitializeToolStripItem(menuViewListViewFontSize,
                    "menuViewTemp7", msize7.Text, "", True, "", AddressOf ModColorFontSize7_Click)
            menuViewlistview8 = qfunInitializeToolStripItem(menuViewListViewFontSize,
                    "menuViewTemp8", msize8.Text, "", True, "", AddressOf ModColorFontSize8_Click)
            menuViewlistview9 = qfunInitializeToolStripItem(menuViewListViewFontSize,
                    "menuViewTemp9", msize9.Text, "", True, "", AddressOf ModColorFontSize9_Click)
            menuViewlistview10 = qfunInitializeToolStripItem(menuViewListViewFontSize,
                    "menuViewTemp10", msize10.Text, "", True, "", AddressOf ModColorFontSize10_Click)


            'Help
            Dim SubHelpMenu As ToolStripMenuItem
            SubHelpMenu = CType(menustrip1.Items("Help"), ToolStripMenuItem)
            menuHelpTopics = qfunInitializeToolStripItem(SubHelpMenu, "menuhelptopics", "&Help Topics",
                    "Help", True, "View Help screens", AddressOf WBarHelpFiles_Click)
            menuHelpEnlarge = qfunInitializeToolStripItem(SubHelpMenu, "menuhelpenlarge",
                    "&Enlarge this screen's Help section", "Tips", True,
                    "View Help section in a larger viewing area", AddressOf Tips_Click)

            'Have a price page
            If Trim(smPricePageLink) = "" Then
            Else
                SubHelpMenu.DropDownItems.Add("-")
                menuHelpPrices = qfunInitializeToolStripItem(SubHelpMenu, "menuhelpprices",
                        "&Prices", "prices", True, "View price page", AddressOf qsubAboutHelp_Click)
                menuHelpEmail = qfunInitializeToolStripItem(SubHelpMenu, "menuhelpemail",
                        "E&mail a question", "email", True, "How to send an email",
                        AddressOf qsubAboutHelp_Click)
                menuHelpCall = qfunInitializeToolStripItem(SubHelpMenu, "menuhelpecall",
                         "&Call us", "phone", True, "How to call us", AddressOf qsubAboutHelp_Click)
                SubHelpMenu.DropDownItems.Add("-")
            End If

            ' About is added after the optional contact block, so it is always the last Help
            ' entry.
            menuHelpAbout = qfunInitializeToolStripItem(SubHelpMenu, "menuhelpabout",
                    "&About the software", "beltera", True, "Information about this software",
                    AddressOf qsubAboutHelp_Click)

            ' The strip becomes a child control of the form, not a form-level menu, so it takes
            ' space inside the client area.
            Me.Controls.Add(menustrip1)

            menustrip1.Top = 0
            menustrip1.Visible = True
            ' BringToFront keeps the strip above other controls that overlap the top of the form.
            menustrip1.BringToFront()

            If bmUse2019MenuStrip Then
                ' Panels start one pixel below the strip; for example, a strip 24 pixels high puts
                ' PanelScreens, PanelReports and RTBHeader at Top 25.
                Dim MenuHeight As Integer = CInt(menustrip1.Height + 1)
                With Me.PanelScreens
                    .Top = MenuHeight
                    .Left = 0
                End With
                ' The blue fade is applied after PanelScreens has been moved, so it uses the
                ' panel's final position.
                Call ModColor.psubModColorBlueFade(Me, PanelScreens)
                PanelReports.Top = MenuHeight
                RTBHeader.Top = MenuHeight
            End If
        Else
            ' A classic MainMenu is drawn outside the client area, so the panel can start at the
            ' top with no offset.
            With Me.PanelScreens
                .Top = 0
                .Left = 0
            End With
            Call ModColor.psubModColorBlueFade(Me, PanelScreens)
            ' MainMenu1 is cleared first so the merge leaves only the entries from mymenu.
            MainMenu1.MenuItems.Clear()
            MainMenu1.MergeMenu(mymenu)
        End If
    End Sub


End Class
