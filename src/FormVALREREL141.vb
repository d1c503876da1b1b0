' Builds and wires up an import screen that shows its text in two rich text boxes and a list view.
' psubMyMainMenu builds a classic MainMenu and then either replaces the designer menu with a
' MenuStrip or merges the classic menu into it. psubInitialize sets the screen's starting state in
' a fixed order: it loads the saved "SubTotals only" choice, draws both text boxes, reloads
' presets, resets samRecord and names the list columns. The "SubTotals only" flag,
' bAlwaysDoTotalsOnly, is read from a per-company text file by psubGetJVOption.
' psubAskTotalsOnlyOption changes it after an import, and psubSetJVOption writes it back.
Imports RENLAVO.ModFASB
Imports RENLAVO.moddata
Imports RENLAVO.modDocumentation

Partial Public Class FormVALREREL141
    Inherits RENLAVO.MasterForm

    Private menustrip1 As System.Windows.Forms.MenuStrip
    Private menuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Private menuFilePrintPrefs As System.Windows.Forms.ToolStripMenuItem
    Private menuFileCopy As System.Windows.Forms.ToolStripMenuItem
    Private menufileExit As System.Windows.Forms.ToolStripMenuItem
    Private menufileMarketingScreen As System.Windows.Forms.ToolStripMenuItem
    Private menuCashFlow As System.Windows.Forms.ToolStripMenuItem
    Private menufileFind As System.Windows.Forms.ToolStripMenuItem
    Private menuViewListViewPrefs As System.Windows.Forms.ToolStripMenuItem
    Private menuViewListViewFontSize As System.Windows.Forms.ToolStripMenuItem
    Private menuReportsReportList As System.Windows.Forms.ToolStripMenuItem
    Private menuReportsThisScreen As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpTopics As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpEnlarge As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpPrices As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpEmail As System.Windows.Forms.ToolStripMenuItem
    Private menuHelpCall As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Set by psubRefreshInput from field 4 of the unpacked presets: "F" makes it False and any
    ''' other value makes it True. When no presets file exists it is left unchanged.
    ''' </summary>
    Private bDisplayExpenseAsNegative As Boolean
    ''' <summary>
    ''' True means only subtotal rows are listed. It is stored in the settings file as its second
    ''' item, "2" for True and "1" for False, and psubGetJVOption and psubSetJVOption convert
    ''' between the two forms.
    ''' </summary>
    Private bAlwaysDoTotalsOnly As Boolean
    ''' <summary>
    ''' An import count strictly greater than this adds the efficiency advice to the totals-only
    ''' prompt. At a threshold of 50,000, for example, 50,000 records get no advice and 50,001 do.
    ''' </summary>
    Private dSubtotalsOnlyThresholdCount As Integer
    ''' <summary>
    ''' Forced to "1" on every read and write of the settings file, so the first stored item is
    ''' always written as "1" and is never acted on when read.
    ''' </summary>
    Private sJVChoice As String
    ''' <summary>
    ''' Built once, when the form is created, from the current company number, so each company keeps
    ''' its own settings file. Company 7, for example, reads and writes "JVFileChoices141-7.txt".
    ''' </summary>
    Private sJVFileName As String = "JVFileChoices141-" & ModCustomer.imCompanyNumber & ".txt"
    Private mMenuF5 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Passed to ModForm.qsubMoveCursor after the print preferences dialog closes.
    ''' </summary>
    Private alMoveCursorArray As System.Collections.ArrayList
    ''' <summary>
    ''' While False, psubSetLV1ColumnNames also picks report width number 1 and reloads the list
    ''' view column widths.
    ''' </summary>
    Private bIAmLoaded As Boolean
    Private mMenuF2 As System.Windows.Forms.MenuItem
    Private mmenuF8 As System.Windows.Forms.MenuItem
    Private mmenucash As System.Windows.Forms.MenuItem
    Private mMenuF3 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Enabled by psubRefreshInput only once the presets file has been unpacked without error.
    ''' </summary>
    Private mMenuRefresh As New System.Windows.Forms.MenuItem("Assigned")
    Private sPrincipal As String
    Private sPurchase As String
    Private sMature As String
    Private sPD As String

    ' Declare the components to use as variables

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox

    ''' <summary>
    ''' Always builds the classic menu in mymenu. When bmUse2019MenuStrip is True it then disposes
    ''' the designer menu, builds a MenuStrip with parallel items and shifts the controls below it.
    ''' Otherwise it merges mymenu into MainMenu1. The View font items depend on the setup described
    ''' in the note further down, so this must run after that setup.
    ''' </summary>
    Private Sub psubMyMainMenu()
        ' Held only in memory. It is shown only in the fallback branch at the end, where it is
        ' merged into MainMenu1.
        Dim mymenu As MainMenu = New MainMenu()
        Dim iCount As Integer
        Dim mmenuitems As MainMenu.MenuItemCollection = mymenu.MenuItems


        'MasterForm default menu system

        mmenuitems.Add(ModForm.MainMenu1.MenuItems.Item(0).Text)
        ' Each With block targets the last top-level item, which is the one just added. A new
        ' top-level menu must therefore be added before its With block fills it.
        With mymenu.MenuItems(mymenu.MenuItems.Count - 1).MenuItems

            .Add("&Import a file", AddressOf btnf7_Click)
            .Add("-")
            .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
            .Add("-")

            mMenuF3 = New MenuItem("&Copy this screen", AddressOf btnf3_Click)
            ' Starts disabled, so copying is unavailable until the item is enabled elsewhere.
            mMenuF3.Enabled = False
            .Add(mMenuF3)
            .Add("-")
            mMenuF5 = New MenuItem("Calculator - Enter a &loan to calculate", AddressOf CalculateOneLoan_Click)
            mMenuF5.Enabled = True
            .Add(mMenuF5)

            .Add("-")
            .Add(mMenuDisplayExpenseAsNegative)
            .Add(mMenuDoNotDisplayExpenseAsNegative)
            .Add("-")
            .Add("E&xit", AddressOf btnEscape_Click)
            ' The marketing items are added only when bmMarketing is set.
            If bmMarketing Then

                .Add("-")
                .Add("Marketing ....")
                .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
            End If

        End With

        mmenuitems.Add(WBarEdit)
        ' When bmVALREREL53IsActive is True, the reports menu is named Reporting and holds only the
        ' print/sort item.
        If bmVALREREL53IsActive = False Then
            'Add project specific widgets here:

            mmenuitems.Add("&Reports")
            With mymenu.MenuItems(mymenu.MenuItems.Count - 1).MenuItems
                ' All three report items start disabled.
                mmenuF8 = New MenuItem("Reports - &Accounting Reports List", AddressOf btnf8_Click)
                mmenuF8.Enabled = False
                .Add(mmenuF8)
                mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                mMenuF2.Enabled = False
                .Add(mMenuF2)
                mmenucash = New MenuItem("Report - &Remaining Terms + Cash Flow Report", AddressOf CashFlowReport_click)
                mmenucash.Enabled = False

                .Add(mmenucash)
            End With

        Else
            ' In this branch only the print/sort item is built, so mmenuF8 and mmenucash are not
            ' created here.
            mmenuitems.Add("&Reporting")

            With mymenu.MenuItems(mymenu.MenuItems.Count - 1).MenuItems
                mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                mMenuF2.Enabled = False
                .Add(mMenuF2)

            End With
        End If

        '------------------------------------------------------------------------------
        ' Below, the two subs pfunModColorGetViewMenuFonts and qsubmenuLVFontFamily_Click
        ' can be called only after both (1) SessionSettings is set up with call of  pfunModColorLVUserSelect
        ' and (2) modListView has had the list view column widths chosen by call of modLVSetReportNumbers
        '-------------------------------------------------------------------------------

        mmenuitems.Add("&View")
        With mymenu.MenuItems(mymenu.MenuItems.Count - 1).MenuItems
            .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
            Dim menuViewTemp As New MenuItem("Font: &Size only")
            ' Fills menuViewTemp with font-size subitems. The first of them is then removed, so
            ' the submenu starts at the second entry.
            pfunModColorGetViewMenuFonts(menuViewTemp)
            menuViewTemp.MenuItems.RemoveAt(0)
            .Add(menuViewTemp)
        End With

        mmenuitems.Add("&Help")


        With mymenu.MenuItems(mymenu.MenuItems.Count - 1).MenuItems
            .Add(WBarHelpFiles)
            .Add("-")
            .Add("&Enlarge Help display", AddressOf btnf1_Click)
            .Add("-")
            ' Trim makes a value of only spaces count as blank. In that case the Prices, Email and
            ' Call items and their separators are all left out.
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
        '------------
        'Rescreen and Apply it.

        'replaced in 2020 with a ToolStripMenu creation 

        If bmUse2019MenuStrip = True Then

            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            'additional controls needed because of MenuStrip:
            '
            '     RichTextBox1 
            '     ListView1
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            Try
                ' Removes the designer's menu and help panel before the MenuStrip is added. Any
                ' exception is caught and its text kept only in a local, so a failure here does
                ' not stop the MenuStrip from being built.
                MainMenu1.Dispose()
                PanelHelp.Dispose()
            Catch ex As Exception

                Dim sError As String = ""
                sError = ex.ToString & smFeed
            End Try

            ' The lookups below fetch the File, Edit, View, Reports and Help items by key, so the
            ' strip returned here must contain items with those keys.
            menustrip1 = qfunInitializeMenuStrip("FEVRH")
            Dim tsmi As ToolStripMenuItem
            Dim itop, idepth As Integer
            Dim iXLeft As Integer

            '1) File Menu
            tsmi = DirectCast(menustrip1.Items("File"), ToolStripMenuItem)
            menuFileOpen = qfunInitializeToolStripItem(tsmi, "MenuFileOpen", "&Import a file", "FileOpen",
                                                       True,
                                                       "Browse for a file to open",
                                                       AddressOf btnf7_Click)
            menuFilePrintPrefs = qfunInitializeToolStripItem(tsmi, "menuFilePrintPrefs", "P&rinter Settings", "PrintPrefs",
                                                       True,
                                                       "Set printer font style size",
                                                       AddressOf btnPrintPrefs_Click)
            tsmi.DropDownItems.Add("-")
            ' The two "next import" items set the expense display choice in opposite directions.
            ' The choice takes effect on the next import, not on the list already shown.
            menuFileAppendA = qfunInitializeToolStripItem(tsmi, "menuFileAppendA", "With next import, &display expense as (negative)", "Settings", True, "Set the display option", AddressOf DisplayExpenseNegative_Click)
            menuFileAppendB = qfunInitializeToolStripItem(tsmi, "menuFileAppendB", "With next import, d&o not display expense as (negative)", "Settings", True, "Set the display option", AddressOf DoNotDisplayExpenseNegative_Click)
            tsmi.DropDownItems.Add("-")

            menuFileCopy = qfunInitializeToolStripItem(tsmi, "menuFileCopy", "&Copy the list", "Copy",
                                                       False,
                                                       "Copy the list and paste elsewhere",
                                                       AddressOf btnf3_Click)

            If bmMarketing Then
                menufileMarketingScreen = qfunInitializeToolStripItem(tsmi, "menufileMarketingscreen", "&Marketing Screen", "",
                                                           True,
                                                           "Open Marketing text box",
                                                           AddressOf psubShowMarketing_click)
            End If

            ' In the MenuStrip, Exit runs btnf4_Click, while the classic menu's Exit runs
            ' btnEscape_Click.
            menufileExit = qfunInitializeToolStripItem(tsmi, "menuFileexit", "E&xit", "Exit",
                                                       True,
                                                       "Close this screen",
                                                       AddressOf btnf4_Click)

            '2) Edit Menu
            tsmi = DirectCast(menustrip1.Items("Edit"), ToolStripMenuItem)
            With tsmi.DropDownItems
                .Add(menuEditUndo)
                .Add(menuEditCut)
                .Add(menuEditCopy)
                .Add(menuEditPaste)
                .Add(menuEditDelete)
                .Add(menuEditSelectAll)
            End With
            ' Called after the standard edit items are added, so the disable step acts on items
            ' that are already in the menu.
            qsubEBarDisable()

            menufileFind = qfunInitializeToolStripItem(tsmi, "find", "&Find a value", "Find",
                                                       True,
                                                       "Find a value in a column when more than one record is listed",
                                                       AddressOf mEditFind_click)

            '3) View Menu
            tsmi = DirectCast(menustrip1.Items("View"), ToolStripMenuItem)


            menuViewListViewPrefs = qfunInitializeToolStripItem(tsmi, "menuViewListViewPrefs", "&Font: Set list display style and size", "Settings",
                                                       True,
                                                       "Change the look of the list",
                                                       AddressOf qsubmenuLVFontFamily_Click)
            ' This parent gets no click handler. Only its five children, sizes 6 to 10, respond,
            ' and each child takes its caption from the matching msize item.
            menuViewListViewFontSize = qfunInitializeToolStripItem(tsmi, "menuViewListViewPrefs", "Font: &Size only", "Settings",
                                                True,
                                                "Change font size only",
                                                Nothing)
            menuViewlistview6 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp6", msize6.Text, "",
                                                True,
                                                "",
                                                AddressOf ModColorFontSize6_Click)
            menuViewlistview7 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp7", msize7.Text, "",
                                    True,
                                    "",
                                    AddressOf ModColorFontSize7_Click)
            menuViewlistview8 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp8", msize8.Text, "",
                        True,
                        "",
                        AddressOf ModColorFontSize8_Click)
            menuViewlistview9 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp9", msize9.Text, "",
            True,
            "",
            AddressOf ModColorFontSize9_Click)
            menuViewlistview10 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp10", msize10.Text, "",
                True,
                "",
                AddressOf ModColorFontSize10_Click)


            '4) Reports menu
            tsmi = DirectCast(menustrip1.Items("Reports"), ToolStripMenuItem)


            ' The report items are created with False, matching the classic menu, where the report
            ' items start disabled.
            menuReportsThisScreen = qfunInitializeToolStripItem(tsmi, "menuReportsThisScreen", "Report - &Print, sort options for this screen", "Reports",
                                                           False,
                                                           "Display the list for print and sort options",
                                                           AddressOf btnf2_Click)

            menuReportsReportList = qfunInitializeToolStripItem(tsmi, "menuReportsReportList", "Reports - &Accounting Reports Listing", "Reports",
                                                           False,
                                                           "View a list of available reports for selecting",
                                                           AddressOf btnf8_Click)



            menuCashFlow = qfunInitializeToolStripItem(tsmi, "menuReportsReportList", "Reports - &Remaining Terms + Cash Flow Report", "Reports",
                                                   False,
                                                   "Generat the Cash Flow report to Excel",
                                                   AddressOf CashFlowReport_click)

            ' The fees report item is added only when bmFASBGrossFees is set. Its return value is
            ' not kept, so no field refers to this item.
            If bmFASBGrossFees Then

                qfunInitializeToolStripItem(tsmi, "menuReportsReportList", "Reports - &Fees Distribution Report", "Reports",
                                               True,
                                               "Generate Fees Distribution Report as of Calendar Month",
                                               AddressOf btnFeesReport_Click)
            End If
            '5) Help Menu
            tsmi = DirectCast(menustrip1.Items("Help"), ToolStripMenuItem)

            menuHelpTopics = qfunInitializeToolStripItem(tsmi, "menuhelptopics", "&Help Topics", "Help",
                                                         True,
                                                         "View Help screens",
                                                         AddressOf WBarHelpFiles_Click)
            menuHelpEnlarge = qfunInitializeToolStripItem(tsmi, "menuhelpenlarge", "&Enlarge this screen's Help section", "Tips",
                                                         True,
                                                         "View Help section in a larger viewing area",
                                                         AddressOf btnf1_Click)
            If Trim(smPricePageLink) <> "" Then

                tsmi.DropDownItems.Add("-")


                menuHelpPrices = qfunInitializeToolStripItem(tsmi, "menuhelpprices", "&Prices", "prices",
                                                         True,
                                                         "View price page",
                                                         AddressOf qsubAboutHelp_Click)


                menuHelpEmail = qfunInitializeToolStripItem(tsmi, "menuhelpemail", "E&mail a question", "email",
                                                             True,
                                                             "How to send an email",
                                                             AddressOf qsubAboutHelp_Click)

                menuHelpCall = qfunInitializeToolStripItem(tsmi, "menuhelpecall", "&Call us", "phone",
                                                             True,
                                                             "How to call us",
                                                             AddressOf qsubAboutHelp_Click)

                tsmi.DropDownItems.Add("-")


            End If

            menuHelpAbout = qfunInitializeToolStripItem(tsmi, "menuhelpabout", "&About the software", "beltera",
                                                         True,
                                                         "Information about this software",
                                                         AddressOf qsubAboutHelp_Click)




            ' BringToFront keeps the strip drawn above the panels, whose tops are moved down below
            ' to clear it.
            Me.Controls.Add(menustrip1)

            menustrip1.Top = 0
            menustrip1.Visible = True
            menustrip1.BringToFront()

            If Not bmUse2019MenuStrip Then
                iXLeft = 0
            Else
                iXLeft = 0
            End If


            ' The gap left for the strip. A strip 24 pixels high gives 25, for example.
            itop = menustrip1.Height + 1


            ' PanelScreens is placed at an absolute position, but the controls below are moved
            ' relative to where they already are. This block must therefore run once per form: a
            ' second run would push those controls down by itop again.
            With PanelScreens
                .Top = itop
                .Left = iXLeft


            End With

            'sets color for original 7 objects on this form--the ones other than menus and labels
            psubModColorBlueFade(Me, PanelScreens)

            'psubModColorBlueFade has already changed the foreColor for the labels and checkboxes 
            'on PanelScreens to the forecolor of that panel


            'Others, typically seen with Panels shifted down by the amount of the height of the menustrip 
            'position in the Y direction only:

            With Label8
                ' With a 24-pixel strip, a label at top 40 moves to 65. The same shift is applied
                ' to every control in this list, so their layout relative to each other is kept.
                .Top = .Top + itop
            End With
            With CBFontSize
                .Top = .Top + itop
            End With
            With LabelFileName
                .Top = .Top + itop
            End With
            With RTB1
                .Top = .Top + itop

            End With
            With RTB2
                .Top = .Top + itop
            End With
            With LabelClick
                .Top = .Top + itop
            End With
            With DP1
                .Top = .Top + itop
            End With
            With Label1
                .Top = .Top + itop
            End With
            With Panel1
                .Top = .Top + itop
            End With

        Else
            'fallback if the user is on 2015 but had some major menu error (extremely unlikely but just in case...)
            'restore the temporary mainmenu control.
            '------------------

            With PanelScreens
                ' With no MenuStrip, the panel sits at the form's origin and no other control is
                ' moved.
                .Top = 0
                .Left = 0
            End With

            'Note that this screen is receiving its data in two RTBs: One at form level and one at Panel level.
            'Don't alter the section below.

            psubModColorBlueFade(Me, PanelScreens)


            ' Clearing first keeps the designer's items from appearing next to the merged copies
            ' built in mymenu.
            MainMenu1.MenuItems.Clear()
            MainMenu1.MergeMenu(mymenu)
        End If


    End Sub

    ''' <summary>
    ''' Builds the prompt in stages. The count line appears only when icount is above 0, the
    ''' efficiency advice only above dSubtotalsOnlyThresholdCount, and the red caution only above
    ''' 200,000 within that advice. For example, 250,000 records with a threshold of 100,000 show
    ''' all three parts, while 150,000 show only the count and the advice. The answer changes the
    ''' stored setting only when it differs from the current one.
    ''' </summary>
    Private Sub psubAskTotalsOnlyOption(icount As Integer)
        Dim sMsg As String
        Dim sResponse As String
        sMsg = smFeed
        If icount > 0 Then
            sMsg += "Imported records count is " & Format(icount, "#,##0") & smFeed
            sMsg += smFeed
        End If
        If icount > dSubtotalsOnlyThresholdCount Then
            sMsg += "When importing a large number of records, the system operates more efficiently when set to ""SubTotals Only""." & smFeed
            sMsg += cmItalic & cmFont08 & "    The ""SubTotals Only"" setting can also be found and changed on the File menu dropdown." & smFeed

            sMsg += cmItalic & cmFont08 & "    Cancel button applies to this dialog.  Any import in progress will continue under the current setting." & smFeed

            sMsg += smFeed

            If icount > 200000 Then
                sMsg += cmBold & cmRed & "Caution:" & smFeed
                sMsg += "Importing more than 200,000 records without using ""SubTotals Only"" could, depending upon your system resources, the number of records imported and other factors, lead to computer memory issues." & smFeed

                sMsg += smFeed
            End If

        End If
        sMsg += "The current ""SubTotals Only"" setting is:"

        If bAlwaysDoTotalsOnly = True Then
            sMsg += "     Yes" & smFeed
        Else
            sMsg += "     No" & smFeed

        End If
        sMsg += smFeed
        sMsg += "Yes = SubTotal Rows only." & smFeed
        sMsg += "      Records will not be displayed (a shorter list, faster to produce)." & smFeed
        sMsg += "           Also minimizes or eliminates computer memory issues for very large files." & smFeed
        sMsg += "      All records will be accounted for.  They just won't clutter the list with rows and rows of detail." & smFeed
        sMsg += "           The system will still display the first record as a sample on the first row." & smFeed
        sMsg += smFeed
        sMsg += "      Auditing purposes:  Set this value to ""No""." & smFeed
        sMsg += "           You'll be able to view these records and display a detail schedule for any of them." & smFeed
        sMsg += smFeed
        sMsg += "No = Not SubTotals only.  Display all records plus the general ledger SubTotal rows." & smFeed
        sMsg += smFeed
        sMsg += "Please select a choice." & smFeed


        ' The reply is compared against "Y", "N" and "C". "C", and any other reply, leaves the
        ' setting and the file untouched.
        sResponse = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Display options", "YNC", "C", "")
        Select Case sResponse
            Case "C"
            Case "Y"
                ' Choosing Yes when the setting is already on returns early, so the file is not
                ' rewritten and RTB1 is not redrawn.
                If bAlwaysDoTotalsOnly = True Then
                    Exit Sub
                End If
                bAlwaysDoTotalsOnly = True


                ' The choice is saved before RTB1 is redrawn, so the file and the displayed text
                ' agree.
                psubSetJVOption()
                psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

            Case "N"
                ' Choosing No acts only when the setting was on. If it was already off, nothing is
                ' saved or redrawn.
                If bAlwaysDoTotalsOnly Then
                    bAlwaysDoTotalsOnly = False
                    psubSetJVOption()
                    psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

                End If
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Locks with "P" and opens the dialog only when imError is 0 after the lock. The dialog is
    ''' disposed and the lock released in Finally, so both happen even if the dialog throws. The
    ''' cursor restore at the end runs whether or not the dialog opened.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Dim formDialog As Form

        Me.Cursor = Cursors.WaitCursor

        qsubLock("P")

        If imError = 0 Then

            formDialog = New FormPrintPrefs()
            Try

                formDialog.ShowDialog(Me)
            Catch ex As Exception


                ' Combines the Err description and the full exception text for qsubInternalError,
                ' with the dialog's name in the title.
                Dim sErrMsg As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim sMsgTitle As String = "An error occurred trying to open (or while operating within) module: " & formDialog.Name & smFeed
                qsubInternalError(sMsgTitle, sErrMsg)

            Finally
                formDialog.Dispose()

                ' Errors from the refresh or the unlock are swallowed, so they cannot escape from
                ' inside the Finally block.
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch ex As Exception

                End Try
            End Try
        End If


        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' The order of steps matters here. The saved totals-only flag is loaded before RTB1 is drawn,
    ''' so the text reflects it. RTB2 is sized before its text is drawn. samRecord is re-dimensioned
    ''' only after psubRefreshInput has used it.
    ''' </summary>
    Private Sub psubInitialize()
        Dim idisplaycount As Integer
        ' When no custom code is set, the FASB client code is used instead, as long as that code
        ' is not blank.
        If smVALREREL310CustomCode = "" AndAlso sFASBClientCode <> "" Then
            smVALREREL310CustomCode = sFASBClientCode
        End If


        LabelF6.Visible = False 'screen has no data.
        '----------------------
        psubGetJVOption()

        CBFontSize.Items.Clear()
        ' Offers the font sizes "1" through "12" as text, with "1" selected.
        For idisplaycount = 1 To 12
            CBFontSize.Items.Add(CStr(idisplaycount))
        Next
        CBFontSize.Text = "1"
        DP1.Value = Date.Today

        LabelCopyRow.Visible = False
        TboxCopyRow.Visible = False
        With RTB2
            ' Makes RTB2 end where RTB1 ends. For example, RTB1 at top 100 with height 400, and
            ' RTB2 at top 150, gives RTB2 a height of 350, so both bottoms sit at 500.
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()

        End With

        ' RTB2 gets the opening text and RTB1 the text built from the current settings.
        psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
        psubRefreshInput()


        ' ReDim without Preserve discards whatever psubRefreshInput unpacked. The result is a
        ' fresh array of imMaxFields + 1 slots with slot 0 set to a single space.
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "
        psubSetLV1ColumnNames()

    End Sub

    ''' <summary>
    ''' Loads the totals-only flag from the per-company file. Any read failure leaves the default,
    ''' False.
    ''' </summary>
    Private Sub psubGetJVOption()

        Dim samJVArray As ArrayList
        Dim iCount As Integer

        'new 8/3/2021
        'pre-setup this form settings FileLocations.vb ... can be changed if user choices are enabled
        If False AndAlso bmVALREREL310IsActive Then
            Try

                Dim array1 As ArrayList = New ArrayList
                '***WE ARE NOT ACTIVATING THE BROWSE/SETTING FILE PATH CHOICES FOR SOFTWARE USERS
                '***AS OF 8/3/2021.  SO THE LINES BELOW ARE FOR FUTURE USE.

                If array1.Count >= 5 Then
                    If Trim(array1.Item(1)) <> "" Then
                        smVALREREL310BrowseFileTypes = Trim(array1.Item(1))
                    End If
                    If Trim(array1.Item(2)) <> "" Then
                        smVALREREL310ServiceBureauImportFolder = Trim(array1.Item(2))

                    End If
                    If Trim(array1.Item(3)) <> "" Then
                        smVALREREL310ExcelMasterFilesFolder = Trim(array1.Item(3))
                    End If

                    If Trim(array1.Item(4)) <> "" Then
                        smVALREREL310ServiceBureauImportFileSheetName = Trim(array1.Item(4))
                    End If

                End If
            Catch ex As Exception

            End Try

        End If
        '*** end 8/3/2021


        'xls and xlsx both
        sJVChoice = "1"
        ' The defaults are set before the read, so a missing or unreadable file leaves the flag
        ' False.
        samJVArray = New ArrayList
        bAlwaysDoTotalsOnly = False

        Try
            samJVArray = modDataFunReadAnyFileNew(sJVFileName, "SubTotals only")
            ' An empty result gets a single placeholder item. With a count of 1, the check below
            ' is skipped and the flag stays False.
            If samJVArray.Count = 0 Then
                samJVArray.Add("1")
            End If
            sJVChoice = "1"
            Try
                ' Only the second item decides the flag. "2" turns it on, and any other value, for
                ' example "1" or "", turns it off.
                If samJVArray.Count > 1 Then 'this one uses samJVArray, not moddata.samRecord
                    If CStr(samJVArray.Item(1)) = "2" Then
                        bAlwaysDoTotalsOnly = True
                    Else
                        bAlwaysDoTotalsOnly = False

                    End If
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

        sJVChoice = "1"

    End Sub


    ''' <summary>
    ''' Writes two items under the "SubTotals Only" heading: the choice, which is always "1", and
    ''' then "1" or "2" for the flag. This is the layout psubGetJVOption reads back. A failed save
    ''' is swallowed, so the setting holds only in memory until the next successful save.
    ''' </summary>
    Private Sub psubSetJVOption()
        Dim iImportDetailsChoice As Integer
        sJVChoice = "1"

        Try
            Dim dataitems As New ArrayList

            dataitems.Add(sJVChoice)
            If bAlwaysDoTotalsOnly = False Then
                dataitems.Add("1")
            Else
                dataitems.Add("2")
            End If

            modDatasubSaveAnyFile(sJVFileName, "SubTotals Only", dataitems, True)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' When the presets file exists, its first "Input Data" item is unpacked into samRecord. Field
    ''' 3 picks the radio button ("F" selects RB6, anything else RB1), and field 4 sets the expense
    ''' sign. Without the file, field 2 becomes "1" and RB1 is selected. Either way the expense
    ''' option is then applied and the copy-row box shows field 2.
    ''' </summary>
    Private Sub psubRefreshInput()
        If System.IO.File.Exists(smVALRERELPresets) = True Then
            Try

                modUnpack(modDataFunReadAnyFile(smVALRERELPresets, "Input Data").Item(0))
                mMenuRefresh.Enabled = True
                ' Any error while unpacking skips the remaining steps, leaving the radio buttons
                ' and the expense flag as they were before.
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

            Catch ex As Exception

            End Try
        Else
            samRecord(2) = "1"
            RB1.Checked = True
        End If
        psubIsExpenseNegative()
        ' In both branches this copies field 2 into the text box, which is "1" when there was no
        ' presets file.
        TboxCopyRow.Text = samRecord(2)

    End Sub


    ''' <summary>
    ''' Sets field 14 of the freshly re-dimensioned samRecord to "1" and turns bFASBZERORATEOKAY
    ''' off. It then renames columns 0, 6, 8, 9 and 11, so ListView1 must have at least 12 columns.
    ''' Last, it clears the list items.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()
        'dont forget to create names in ucConstructors too 
        samRecord(14) = "1" 'use secondary columns 8/3/2021 per msg on date/value
        ' With list view 1

        bFASBZERORATEOKAY = False


        With ListView1

            .Columns(0).Text = "Identifier"
            sPrincipal = "CPR Principal"
            ' The caption is also kept in sPrincipal, and the begin-month caption in sPurchase, so
            ' other code can reuse the same text.
            .Columns(6).Text = sPrincipal
            sPurchase = "Begin Month"
            .Columns(8).Text = sPurchase
            .Columns(9).Text = sMature
            .Columns(11).Text = sPD

        End With
        ModInvokeListViewItemsClear(ListView1)
        ' Column widths are loaded only while bIAmLoaded is False. Once the flag is True, later
        ' calls keep the widths already set.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If
    End Sub

End Class
