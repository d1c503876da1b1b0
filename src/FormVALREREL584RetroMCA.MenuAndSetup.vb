' Builds this screen's menus and prepares its first display. psubMyMainMenu always assembles a
' MainMenu with File, Edit, Reports or Reporting, View and Help menus. When
' moddata.bmUse2019MenuStrip is set, it discards MainMenu1 and PanelHelp, builds a MenuStrip
' instead, and moves the screen's controls down by the strip's height. Otherwise it merges the
' assembled menu into MainMenu1. psubInitialize fills the font-size box, date picker and help text
' boxes, loads saved input into the shared moddata.samRecord array, and then sets the ListView1
' column headers through psubSetLV1ColumnNames; psubPrintPrefs opens the print preferences dialog
' while the screen is locked.
Partial Public Class FormVALREREL584RetroMCA : Inherits MasterForm
    '*** begin abstract  menu code

    '*** end abstract menu code

    '********
    Private Sub psubMyMainMenu()
        '*** Store in MM the main menu:
        Dim MM As New System.Windows.Forms.MainMenu
        ' Each top-level menu is added and then reached through .Item(.Count - 1), so its submenu
        ' items always attach to the menu just added.
        With MM.MenuItems
            ' The File caption is copied from the first menu of the shared main form, so both
            ' forms show the same text.
            .Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)            'File menu
            With .Item(.Count - 1).MenuItems 'add file submenu items
                .Add("&Import a File", AddressOf btnf7_Click)
                .Add("&Calculate a different fee", AddressOf CalculateAnotherFee_click)
                .Add("-")
                .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
                .Add("-")
                ' The Copy item is kept in a field rather than added inline so other code can
                ' enable it later; like the report items below, it starts disabled.
                mMenuF3 = New System.Windows.Forms.MenuItem("&Copy this screen", AddressOf btnf3_Click)
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                .Add("-")
                '*** FIXED UNIQUE ITEMS 
                .Add("E&xit", AddressOf btnEscape_Click)
                ' Marketing entries appear only for customers with the marketing flag; "Marketing
                ' ...." has no handler and serves as a heading.
                If ModCustomer.bmMarketing = True Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                End If
            End With
            ' WBarEdit is an existing edit menu object added as is, not rebuilt here.
            .Add(WBarEdit)             'Edit menu
            'Reports depends on ACC version
            If ModDocVALREREL.bmVALREREL53IsActive = False Then
                .Add("&Reports")            'Reports menu
                With .Item(.Count - 1).MenuItems 'add file submenu items
                    mmenuF8 = New System.Windows.Forms.MenuItem("Reports - &Accounting Reports List", AddressOf btnf8_Click)
                    mmenuF8.Enabled = False

                    .Add(mmenuF8)
                    mMenuF2 = New System.Windows.Forms.MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                    mMenuF2.Enabled = False

                    .Add(mMenuF2) 'this screen
                End With
            Else
                'ACC51
                .Add("&Reporting")
                With .Item(.Count - 1).MenuItems
                    'this screen
                    mMenuF2 = New System.Windows.Forms.MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                    mMenuF2.Enabled = False

                    .Add(mMenuF2)
                End With
            End If
            .Add("&View")
            With .Item(.Count - 1).MenuItems 'add file submenu items
                .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)

                ' pfunModColorGetViewMenuFonts fills this item with font entries; its first entry,
                ' the family choice, is removed because the &Font item above already offers it.
                Dim MTemp4 As New System.Windows.Forms.MenuItem("Font: &Size only")
                ModColor.pfunModColorGetViewMenuFonts(MTemp4)
                'remove the font families which is first item 
                MTemp4.MenuItems.RemoveAt(0)
                .Add(MTemp4)

            End With
            .Add("&Help")                       'Help menu

            With .Item(.Count - 1).MenuItems 'add file submenu items
                '*** FIXED HELP ITEMS:
                .Add(WBarHelpFiles)    'file
                .Add("-")
                'online 2017
                .Add("&Enlarge Help display", AddressOf btnf1_Click)
                .Add("-")


                ' Prices, Email and Call are added only when the price page link is non-blank
                ' after trimming, and all three share qsubAboutHelp_Click.
                If Trim(moddata.smPricePageLink) <> "" Then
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
        ' In the MenuStrip path the MainMenu built above is not attached to the form.
        If moddata.bmUse2019MenuStrip = True Then

            ' Disposal errors are caught and discarded so that building the MenuStrip still goes
            ' ahead.
            Try
                MainMenu1.Dispose()
                PanelHelp.Dispose()
            Catch ex As Exception
                'nothing
                Dim sTemp = ex.ToString & moddata.smFeed
            End Try
            ' The code below looks up top-level items named File, Edit, View, Reports and Help by
            ' key, so the strip returned here must already contain them.
            menustrip1 = qfunInitializeMenuStrip("FEVRH")

            Dim oParent As ToolStripMenuItem
            '<<<<<<<<<<<<<<<<<<<<<<<<FILE>>>>>>>>>>>>>>>>>>>
            'file 
            oParent = menustrip1.Items("File")

            ' The enabled argument follows the MainMenu path: Copy and both report items start as
            ' False, and the rest start as True.
            menuFileOpen = qfunInitializeToolStripItem(oParent, "MenuFileOpen", "&Open a file", "FileOpen", True, "Browse for a file to open", AddressOf btnf7_Click)

            mMenuCalculateAnotherFee = qfunInitializeToolStripItem(oParent, "MenuFileOpen", "&Amortize A Different Deferral", "Calculator", False, "If you have multiple deferrals, Click to select and amortize a different deferral", AddressOf CalculateAnotherFee_click)

            menuFilePrintPrefs = qfunInitializeToolStripItem(oParent, "menuFilePrintPrefs", "P&rinter Settings", "PrintPrefs", True, "Set printer font style size", AddressOf btnPrintPrefs_Click)

            menuFileCopy = qfunInitializeToolStripItem(oParent,
                                                   "menuFileCopy", "&Copy the list", _
                                                   "Copy", False, "Copy the list and paste elsewhere", _
                                                   AddressOf btnf3_Click)
            ' As in the MainMenu path, the Marketing Screen item exists only when the marketing
            ' flag is set, so menufileMarketingScreen stays unassigned otherwise.
            If ModCustomer.bmMarketing = True Then
                menufileMarketingScreen = qfunInitializeToolStripItem(oParent, "menufileMarketingscreen", "&Marketing Screen", "", True, "Open Marketing text box", AddressOf psubShowMarketing_click)
            End If

            menufileExit = qfunInitializeToolStripItem(oParent, "menuFileexit", "E&xit", "Exit", True, "Close this screen", AddressOf btnf4_Click)
            '<<<<<<<<<<<<<<<<<<<<  EDIT>>>>>>>>>>>>>>>>>>>>>>
            'edit
            oParent = menustrip1.Items("Edit")
            ' The Edit items are shared objects held in ModColor and are placed under this strip's
            ' Edit menu rather than created per screen.
            oParent.DropDownItems.Add(ModColor.menuEditUndo)
            oParent.DropDownItems.Add(ModColor.menuEditCut)
            oParent.DropDownItems.Add(ModColor.menuEditCopy)
            oParent.DropDownItems.Add(ModColor.menuEditPaste)
            oParent.DropDownItems.Add(ModColor.menuEditDelete)
            oParent.DropDownItems.Add(ModColor.menuEditSelectAll)

            qsubEBarDisable()


            'edit menu already has those items only need find
            menufileFind = qfunInitializeToolStripItem(oParent, "find", "&Find a value", "Find", True, "Find a value in a column when more than one  record is listed", AddressOf mEditFind_click)

            '<<<<<<<<<<<<<<<< VIEW>>>>>>>>>>>>>>>>>>>>>>>>>
            'view
            oParent = menustrip1.Items("View")
            menuViewListViewPrefs = qfunInitializeToolStripItem(oParent, "menuViewListViewPrefs", "&Font: Set list display style and size", "Settings", True, "Change the look of the list", AddressOf qsubmenuLVFontFamily_Click)
            ' This item gets no handler because it only serves as the parent of the font size
            ' choices added next.
            menuViewListViewFontSize = qfunInitializeToolStripItem(oParent, "menuViewListViewPrefs", "Font: &Size only", "Settings", True, "Change font size only", Nothing)


            ' Each size item is stored back into a ModColor field and uses that module's click
            ' handler and caption, so font sizing is handled outside this form.
            ModColor.menuViewlistview6 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp6", ModColor.msize6.Text, "", True, "", AddressOf ModColor.ModColorFontSize6_Click)
            ModColor.menuViewlistview7 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp7", ModColor.msize7.Text, "", True, "", AddressOf ModColor.ModColorFontSize7_Click)
            ModColor.menuViewlistview8 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp8", ModColor.msize8.Text, "", True, "", AddressOf ModColor.ModColorFontSize8_Click)
            ModColor.menuViewlistview9 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp9", ModColor.msize9.Text, "", True, "", AddressOf ModColor.ModColorFontSize9_Click)
            ModColor.menuViewlistview10 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp10", ModColor.msize10.Text, "", True, "", AddressOf ModColor.ModColorFontSize10_Click)


            '<<<<<<<<<<<<<<<<<<<<<REPORTS>>>>>>>>>>>>>>>>>>>>>

            oParent = menustrip1.Items("Reports")
            menuReportsThisScreen = qfunInitializeToolStripItem(oParent, "menuReportsThisScreen", "Report - &Print, sort options for this screen", "Reports", False, "Display the list for print and sort options", AddressOf btnf2_Click)
            menuReportsReportList = qfunInitializeToolStripItem(oParent, "menuReportsReportList", "Reports - &Accounting Reports Listing", "Reports", False, "View a list of available reports for selecting", AddressOf btnf8_Click)

            '<<<<<<<<<<<<<<<<<<<<HELP>>>>>>>>>>>>>>>>>>>>>>
            'help
            oParent = menustrip1.Items("Help")
            menuHelpTopics = qfunInitializeToolStripItem(oParent, "menuhelptopics", "&Help Topics", "Help", True, "View Help screens", AddressOf WBarHelpFiles_Click)
            'helpenlarge
            menuHelpEnlarge = qfunInitializeToolStripItem(oParent, "menuhelpenlarge", "&Enlarge this screen's Help section", "Tips", True, "View Help section in a larger viewing area", AddressOf btnf1_Click)
            'helpPrices
            If Trim(moddata.smPricePageLink) <> "" Then
                ' Separators placed before and after the Prices, Email and Call items set them
                ' apart from the topic items and from About.
                oParent.DropDownItems.Add("-")
                menuHelpPrices = qfunInitializeToolStripItem(oParent, "menuhelpprices", "&Prices", "prices", True, "View price page", AddressOf qsubAboutHelp_Click)
                'helpEmail
                menuHelpEmail = qfunInitializeToolStripItem(oParent, "menuhelpemail", "E&mail a question", "email", True, "How to send an email", AddressOf qsubAboutHelp_Click)
                'helpCall
                menuHelpCall = qfunInitializeToolStripItem(oParent, "menuhelpecall", "&Call us", "phone", True, "How to call us", AddressOf qsubAboutHelp_Click)
                'line
                oParent.DropDownItems.Add("-")
            End If
            'about
            menuHelpAbout = qfunInitializeToolStripItem(oParent, "menuhelpabout", "&About the software", "beltera", True, "Information about this software", AddressOf qsubAboutHelp_Click)


            ' The strip is added at the top and brought to front so it is not hidden by controls
            ' that were laid out from the top of the form.
            Me.Controls.Add(menustrip1)

            menustrip1.Top = 0
            menustrip1.Visible = True
            menustrip1.BringToFront()
            ' The offset is one pixel more than the strip. For example, a 24-pixel strip gives j =
            ' 25, so PanelScreens moves to Top 25 and each control below moves 25 pixels down from
            ' its designer position.
            Dim j As Integer = menustrip1.Height + 1


            ' PanelScreens is set to an absolute Top, while the other controls keep their relative
            ' layout by adding j.
            With PanelScreens
                .Top = j
                .Left = 0
                ModColor.psubModColorBlueFade(Me, PanelScreens)
            End With
            With Label8
                .Top = .Top + j
            End With
            With CBFontSize
                .Top = .Top + j
            End With
            With RTB1
                .Top = .Top + j
            End With
            With RTB2
                .Top = .Top + j
            End With
            With LabelClick
                .Top = .Top + j
            End With
            With DP1
                .Top = .Top + j
            End With
            With Label1
                .Top = .Top + j
            End With
            With Panel1
                .Top = .Top + j
            End With
        Else
            'NOT online

            With PanelScreens
                ' Without a strip, the panel starts at the form's top edge.
                .Top = 0
                .Left = 0
                ModColor.psubModColorBlueFade(Me, PanelScreens)

            End With
            '*** REMOVE THIS LINE FOR OLD SCREENS ONLY:
            MainMenu1.MenuItems.Clear()
            ' MainMenu1 is cleared first so the merge does not append a second set of menus beside
            ' the designer's items.
            MainMenu1.MergeMenu(MM)

        End If


    End Sub

    Private Sub psubAskTotalsOnlyOption(ByVal icount As Integer)
        Dim sTemp As String
        sTemp = moddata.smFeed
        bAlwaysDoTotalsOnly = False


    End Sub

    ''' <summary>
    ''' The dialog opens only when qsubLock("P") leaves moddata.imError at zero; the wait cursor
    ''' shows until the end.
    ''' </summary>
    Private Sub psubPrintPrefs()

        Me.Cursor = Cursors.WaitCursor

        qsubLock("P")
        If moddata.imError = 0 Then
            Dim MM As System.Windows.Forms.Form
            MM = New FormPrintPrefs

            Try
                ' The dialog is modal, so everything after it waits until the user closes it.
                MM.ShowDialog(Me)
            Catch excpt As Exception
                Dim sTemp As String
                ' The error report joins Err.Description with the full exception text, separated
                ' by moddata.smFeed.
                sTemp = (Err.Description & moddata.smFeed) _
                    & (moddata.smFeed & excpt.ToString) & moddata.smFeed
                Dim stemp2 As String = _
                    "An error occurred trying to open (or while operating within) module: " _
                    & MM.Name & moddata.smFeed
                Me.qsubInternalError(stemp2, sTemp)
            Finally
                ' Finally disposes the dialog and releases the "P" lock even after an error;
                ' errors from Refresh or the unlock are ignored.
                MM.Dispose()
                Try
                    Me.Refresh()
                    Me.qsubUnLock("P")
                Catch ex As Exception
                End Try
            End Try

        End If
        ' Moving the cursor and restoring the default cursor happen whether or not the lock
        ' succeeded.
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubInitialize()
        ' When this screen has no custom code of its own, the FASB client code is used instead.
        ' This has to happen before psubSetLV1ColumnNames, which picks the client-specific column
        ' layout from smVALREREL310CustomCode.
        If ModDocVALREREL.smVALREREL310CustomCode = "" AndAlso ModFASBClients.sFASBClientCode <> "" Then
            ModDocVALREREL.smVALREREL310CustomCode = ModFASBClients.sFASBClientCode
        End If

        LabelF6.Visible = False
        '*** JV
        psubGetJVOption()
        'CBFontSize
        With CBFontSize
            .Items.Clear()
            ' The font-size box offers "1" through "11" as text, and "1" is preselected.
            For i As Integer = 1 To 11
                CBFontSize.Items.Add(CStr(i))
            Next
            .Text = "1"
        End With

        DP1.Value = Date.Today
        LabelCopyRow.Visible = False
        TboxCopyRow.Visible = False

        'RTB2.Height
        With RTB2
            ' This makes RTB2 end at RTB1's bottom edge. For example, RTB1 at Top 100 with Height
            ' 300 and RTB2 at Top 140 gives 300 - 40 = 260, so both end at 400.
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()
        End With

        ' RTB2 gets its opening text and RTB1 its fixed help text before psubRefreshInput runs.
        ModDocumentation.psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        '*** refresh must be after RTB2 initializeds because it sets RTB2 back to zero.
        psubRefreshInput()

        ' ReDim without Preserve replaces the array, so the record loaded by psubRefreshInput is
        ' gone afterwards. Only what was copied out earlier, such as TboxCopyRow's text, survives.
        ReDim moddata.samRecord(moddata.imMaxFields)
        moddata.samRecord(0) = " "

        ' Column setup comes last because it writes samRecord(14) into the freshly sized array and
        ' reads the custom code set at the top of this method.
        psubSetLV1ColumnNames()


    End Sub
    Private Sub psubGetJVOption()

        sJVChoice = "1"
        Dim alTemp2 As New ArrayList
        bAlwaysDoTotalsOnly = False
        Try
            ' Reads the "SubTotals only" section of the JV file. If the file read throws, the
            ' outer Catch ignores the error and leaves the defaults set above.
            alTemp2 = moddata.modDataFunReadAnyFileNew(sJVFileName, "SubTotals only")
            ' An empty section is treated as holding the single value "1", so index 0 always
            ' exists below.
            If alTemp2.Count = 0 Then
                alTemp2.Add("1")
            End If
            sJVChoice = "1"
            Try


                ' Index 1, when present, holds the totals-only flag, and "2" means on; this
                ' matches the two-entry list psubSetJVOption writes.
                If alTemp2.Count > 1 Then
                    If CStr(alTemp2(1)) = "2" Then
                        bAlwaysDoTotalsOnly = True

                    Else
                        bAlwaysDoTotalsOnly = False
                    End If
                End If
            Catch ex As Exception
                'nothing
            End Try
        Catch
        End Try
        bAlwaysDoTotalsOnly = False
        sJVChoice = "1"


    End Sub
    Private Sub psubSetJVOption()
        bAlwaysDoTotalsOnly = False

        sJVChoice = "1"

        Try
            Dim alTemp As New ArrayList
            ' The saved list always has two entries: sJVChoice first, then "1" or "2" for the
            ' totals-only flag.
            alTemp.Add(sJVChoice)
            If bAlwaysDoTotalsOnly = False Then
                alTemp.Add("1")
            Else
                alTemp.Add("2")
            End If
            ' Save errors are swallowed, so a failed write leaves the screen running with the
            ' previous file contents.
            moddata.modDatasubSaveAnyFile(sJVFileName, "SubTotals Only", alTemp, True)

        Catch
        End Try


    End Sub

    Private Sub psubRefreshInput()
        ' Saved input is reloaded only when the presets file exists. Any read or unpack error is
        ' ignored, leaving the radio buttons as they were.
        If IO.File.Exists(ModDocVALREREL.smVALRERELPresets) = True Then
            Try
                '*** modUNPACK stores the retreived record in moddata.samRecord()
                moddata.modUnpack(CStr(moddata.modDataFunReadAnyFile(ModDocVALREREL.smVALRERELPresets, "Input Data")(0)))

                ' The refresh item is enabled only after a successful unpack, because an exception
                ' skips this line.
                mMenuRefresh.Enabled = True
                '*** interst rate field is 3
                If moddata.samRecord(3) = "F" Then
                    ' A field value of "F" selects RB6; any other value, including blank, selects
                    ' RB1.
                    RB6.Checked = True
                Else
                    RB1.Checked = True
                End If
                If moddata.samRecord(4) = "F" Then
                    bDisplayExpenseAsNegative = True
                Else
                    bDisplayExpenseAsNegative = True
                End If
                bDisplayExpenseAsNegative = False
            Catch
            End Try
        Else
            ' With no presets file, the copy row defaults to "1" and RB1 is selected.
            moddata.samRecord(2) = "1"
            RB1.Checked = True
        End If

        psubIsExpenseNegative()


        ' This runs in both branches, so the box shows either the unpacked field 2 or the default
        ' "1".
        TboxCopyRow.Text = moddata.samRecord(2)

    End Sub
    Private Sub psubSetLV1ColumnNames()
        '*** 1. columns
        If ModDocVALREREL.bmVALREREL584UseHistoryFiles = True Then
            psubSetLV1ColumnNamesHistories()
            Exit Sub
        End If


        sExpense = "Expense"
        sIncome = "Income"
        sPurchase = "First Due"
        sMature = "Final Due"
        sPD = "EI"

        ' Field 14 is set to "1" on each non-history call.
        moddata.samRecord(14) = "1"

        ModFASB.bFASBZERORATEOKAY = False
        ' Headers are rewritten only on the first fee, not when another fee is being calculated;
        ' the item list is cleared in both cases.
        If bCalculatingAnotherFee = False Then
            With ListView1
                .Columns(1).Text = "IRR"
                .Columns(8).Text = sPurchase
                .Columns(9).Text = sMature
                .Columns(10).Text = sPD
                ListView1.Columns(0).Text = "Record ID"
                ListView1.Columns(5).Text = "Face Value"
                ListView1.Columns(6).Text = "Deferral Balance"
                ListView1.Columns(7).Text = "Carrying Balance"

                ListView1.Columns(2).Text = "% Owned"


            End With
        End If
        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)
        ' bIAmLoaded and biSetExtraColumns both become True after the first pass, so later calls
        ' never append the extra columns again.
        If bIAmLoaded = False And bCalculatingAnotherFee = False Then
            If biSetExtraColumns = True Then
            Else
                'if option is fivebridge then label percent owned as fv
                Select Case Trim(UCase(ModDocVALREREL.smVALREREL310CustomCode))
                    ' The custom code is trimmed and uppercased before matching. For these codes,
                    ' column 12 is relabelled and four columns are appended, the last with a blank
                    ' caption.
                    Case "BELLAFEN", "VELVELOR20230516", "SPARTAN20231227"
                        bPercentOwnedFV = True
                        ListView1.Columns(12).Text = "%Owned Face Value"
                        ListView1.Columns(ListView1.Columns.Count - 1).TextAlign = HorizontalAlignment.Right
                        ListView1.Columns.Add("Monthly Portion of Accumulated")
                        ListView1.Columns(ListView1.Columns.Count - 1).TextAlign = HorizontalAlignment.Right
                        ListView1.Columns.Add("Year to Date Portion of Accumulated")
                        ListView1.Columns(ListView1.Columns.Count - 1).TextAlign = HorizontalAlignment.Right
                        ListView1.Columns.Add("Since Inception Portion of Accumulated")
                        ListView1.Columns(ListView1.Columns.Count - 1).TextAlign = HorizontalAlignment.Right

                        ListView1.Columns.Add(" ")

                    Case Else
                        bPercentOwnedFV = False
                End Select

                ' Report width number 1 is set, and the width step then runs after any extra
                ' columns exist, so it sees the final column count.
                ModListView.imRVWidthReportNumber = 1
                ModListView.modLVsubgetReportWidths(ListView1)
                bIAmLoaded = True
                biSetExtraColumns = True
            End If
        End If
    End Sub


End Class
