' Builds this screen's menus, handles the "SubTotals Only" display option, opens the print
' preferences dialog, prepares the controls when the screen opens, and applies queued paydown and
' balance change rows to the records. psubMyMainMenu always builds a classic MainMenu. It then
' either discards it in favour of a MenuStrip when bmUse2019MenuStrip is set, shifting the
' controls below the strip, or merges it into MainMenu1. The bAlwaysDoTotalsOnly flag is read from
' sJVFileName by psubGetJVOption during psubInitialize and written back by psubSetJVOption
' whenever psubAskTotalsOnlyOption changes it, after which RTB1 is rebuilt.
' psubAddBalanceChangesAndPaydownsToRecords handles paydowns before balance changes, gathers every
' warning in alPaydownErrorList and empties both queues.
Option Strict Off
Option Explicit On

Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.Drawing.Printing

Partial Public Class FormVALREREL501Retro
	Inherits MasterForm

    'Top menu items most visible boxes













    Private Sub psubMyMainMenu()
        ' The classic menu is assembled here in every case; the bmUse2019MenuStrip test further
        ' down decides whether it is shown or discarded.
        Dim mainM As New MainMenu
        With mainM.MenuItems
            .Add(ModForm.MainMenu1.MenuItems(0).Text) 'Set file pull-down menu
            With mainM.MenuItems(mainM.MenuItems.Count - 1).MenuItems
                ' The Excel open item and its separator are left out when bmWeb is True.
                If bmWeb = False Then
                    .Add("Open &Excel", New EventHandler(AddressOf btnf7_Click)) '7  excel files
                    .Add("-")
                End If
                .Add("P&rint Preferences", New EventHandler(AddressOf btnPrintPrefs_Click))
                .Add("-")
                ' The Copy item is kept in the mMenuF3 field and starts disabled, so other code
                ' can enable it later.
                mMenuF3 = New MenuItem("&Copy this screen", New EventHandler(AddressOf btnf3_Click))
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                .Add("-")
                .Add("S&ubTotals Only:  Set option to display or not display records", New EventHandler(AddressOf SetTotalsOnly_Click))
                .Add("-")
                .Add("E&xit", New EventHandler(AddressOf btnEscape_Click))
                If bmMarketing = True Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", New EventHandler(AddressOf psubShowMarketing_click))
                End If
            End With
            .Add(WBarEdit) 'Edit Exel bar
            .Add("&PasteExcel")
            ' Count - 1 points at the "&PasteExcel" item just added, so the paste handler becomes
            ' its only child.
            mainM.MenuItems(mainM.MenuItems.Count - 1).MenuItems.Add("&Paste worksheet records", New EventHandler(AddressOf btnf6_Click))
            ' When bmVALREREL53IsActive is set, the accounting reports list is left out and only this
            ' screen's report is offered.
            If bmVALREREL53IsActive = False Then
                .Add("&Reports")
                With mainM.MenuItems(mainM.MenuItems.Count - 1).MenuItems
                    'Use mmenuF8 because menuF8 applies to windows that are directly under me
                    'mmenuF8 opens a different window that is directly under the main Valuation screen
                    mmenuF8 = New MenuItem("Reports - &Accounting Reports List", New EventHandler(AddressOf btnf8_Click))
                    mmenuF8.Enabled = False
                    .Add(mmenuF8)
                    ' mMenuF2 is assigned in both branches, so after this method it always holds
                    ' the current "this screen" report item, whichever branch ran.
                    mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", New EventHandler(AddressOf btnf2_Click)) '8 reports
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)
                End With
            Else
                .Add("&Reporting")
                With mainM.MenuItems(mainM.MenuItems.Count - 1).MenuItems
                    mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", New EventHandler(AddressOf btnf2_Click)) '8 reports
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)
                End With
            End If
            .Add("&View")
            With mainM.MenuItems(mainM.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", New EventHandler(AddressOf qsubmenuLVFontFamily_Click))
                ' The size-only submenu is filled by pfunModColorGetViewMenuFonts, and its first
                ' generated child is then removed before the submenu is attached.
                Dim mitemtemp As New MenuItem("Font: &Size only")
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
                'If customer has then price page...
                If Trim$(smPricePageLink) <> "" Then
                    .Add("&Prices", New EventHandler(AddressOf qsubAboutHelp_Click))
                    .Add("-")
                    .Add("&Email a question", New EventHandler(AddressOf qsubAboutHelp_Click))
                    .Add("-")
                    .Add("&Call us", New EventHandler(AddressOf qsubAboutHelp_Click))
                    .Add("-")
                End If
                .Add(WBarAbout)
            End With
        End With
        ' On this path the mainM menu built above is never attached to the form; the MenuStrip
        ' replaces it.
        If bmUse2019MenuStrip = True Then
            ' Any exception from disposing the old menu or help panel is caught and ignored, so
            ' setup continues.
            Try
                'Dispose of the outdated main Menu and Help panel
                MainMenu1.Dispose()
                PanelHelp.Dispose()
            Catch ex As Exception
            End Try
            'build the menustrip1 with the menu arrangement ("FEVRH")
            menustrip1 = qfunInitializeMenuStrip("FEVRH")
            'Populate the menu with items from the menustrip1 design
            With menustrip1
                ' Top-level items are looked up by key, so the strip built from "FEVRH" must hold
                ' items with the keys File, Edit, View, Reports and Help.
                Dim menuitem1 As ToolStripMenuItem = .Items.Item("File")
                menuFileOpen = qfunInitializeToolStripItem(menuitem1, "MenuFileOpen", "&Open a file", "FileOpen", True, "Browse for a file to open", New EventHandler(AddressOf btnf7_Click))
                menuFilePasteRecords = qfunInitializeToolStripItem(menuitem1, "MenuFilePasteRecords", "Paste &worksheet records", "Paste", True, "Paste records which have been copied from a spreadsheet", New EventHandler(AddressOf btnf6_Click))
                menuFilePrintPrefs = qfunInitializeToolStripItem(menuitem1, "menuFilePrintPrefs", "P&rinter Settings", "PrintPrefs", True, "Set printer font style size", New EventHandler(AddressOf btnPrintPrefs_Click))
                ' The fifth argument is False for the copy item and both report items, the same
                ' three items that start disabled in the classic menu.
                menuFileCopy = qfunInitializeToolStripItem(menuitem1, "menuFileCopy", "&Copy the list", "Copy", False, "Copy the list and paste elsewhere", New EventHandler(AddressOf btnf3_Click))
                If bmMarketing = True Then
                    menufileMarketingScreen = qfunInitializeToolStripItem(menuitem1, "menufileMarketingscreen", "&Marketing Screen", "", True, "Open Marketing text box", New EventHandler(AddressOf psubShowMarketing_click))
                End If
                ' On this menu Exit calls btnf4_Click, while the classic menu's Exit calls
                ' btnEscape_Click.
                menufileExit = qfunInitializeToolStripItem(menuitem1, "menuFileexit", "E&xit", "Exit", True, "Close this screen", New EventHandler(AddressOf btnf4_Click))

                ' The Edit dropdown reuses the existing menuEdit items rather than creating new
                ' ones, then qsubEBarDisable runs once they are attached.
                menuitem1 = .Items.Item("Edit")
                With menuitem1.DropDownItems
                    .Add(menuEditUndo)
                    .Add(menuEditCut)
                    .Add(menuEditCopy)
                    .Add(menuEditPaste)
                    .Add(menuEditDelete)
                    .Add(menuEditSelectAll)
                End With
                qsubEBarDisable()

                menuitem1 = .Items.Item("View")

                menuViewListViewPrefs = qfunInitializeToolStripItem(menuitem1, "menuViewListViewPrefs", "&Font: Set list display style and size", "Settings", True, "Change the look of the list", New EventHandler(AddressOf qsubmenuLVFontFamily_Click))

                ' This item has no handler and serves only as the parent of the five size items
                ' below, whose captions are copied from msize6 to msize10.
                menuViewListViewFontSize = qfunInitializeToolStripItem(menuitem1, "menuViewListViewPrefs", "Font: &Size only", "Settings", True, "Change font size only", Nothing)
                menuViewlistview6 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp6", msize6.Text, "", True, "", New EventHandler(AddressOf ModColorFontSize6_Click))
                menuViewlistview7 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp7", msize7.Text, "", True, "", New EventHandler(AddressOf ModColorFontSize7_Click))
                menuViewlistview8 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp8", msize8.Text, "", True, "", New EventHandler(AddressOf ModColorFontSize8_Click))
                menuViewlistview9 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp9", msize9.Text, "", True, "", New EventHandler(AddressOf ModColorFontSize9_Click))
                menuViewlistview10 = qfunInitializeToolStripItem(menuViewListViewFontSize, "menuViewTemp10", msize10.Text, "", True, "", New EventHandler(AddressOf ModColorFontSize10_Click))

                menuitem1 = .Items.Item("Reports")
                menuReportsThisScreen = qfunInitializeToolStripItem(menuitem1, "menuReportsThisScreen", "Report - &Print, sort options for this screen", "Reports", False, "Display the list for print and sort options", New EventHandler(AddressOf btnf2_Click))

                menuReportsReportList = qfunInitializeToolStripItem(menuitem1, "menuReportsReportList", "Reports - &Accounting Reports Listing", "Reports", False, "View a list of available reports for selecting", New EventHandler(AddressOf btnf8_Click))

                menuitem1 = .Items.Item("Help")
                menuHelpTopics = qfunInitializeToolStripItem(menuitem1, "menuhelptopics", "&Help Topics", "Help", True, "View Help screens", New EventHandler(AddressOf WBarHelpFiles_Click))
                menuHelpEnlarge = qfunInitializeToolStripItem(menuitem1, "menuhelpenlarge", "&Enlarge this screen's Help section", "Tips", True, "View Help section in a larger viewing area", New EventHandler(AddressOf btnf1_Click))


                'If customer has a price page..
                If Trim$(smPricePageLink) <> "" Then
                    menuitem1.DropDownItems.Add("-")
                    menuHelpPrices = qfunInitializeToolStripItem(menuitem1, "menuhelpprices", "&Prices", "prices", True, "View price page", New EventHandler(AddressOf qsubAboutHelp_Click))
                    menuHelpEmail = qfunInitializeToolStripItem(menuitem1, "menuhelpemail", "E&mail a question", "email", True, "How to send an email", New EventHandler(AddressOf qsubAboutHelp_Click))
                    menuHelpCall = qfunInitializeToolStripItem(menuitem1, "menuhelpecall", "&Call us", "phone", True, "How to call us", New EventHandler(AddressOf qsubAboutHelp_Click))
                    menuitem1.DropDownItems.Add("-")
                End If
                menuHelpAbout = qfunInitializeToolStripItem(menuitem1, "menuhelpabout", "&About the software", "beltera", True, "Information about this software", New EventHandler(AddressOf qsubAboutHelp_Click))

                'now the menu is setup with all the menu groupings and child items
                Me.Controls.Add(menustrip1)
                menustrip1.Top = 0
                menustrip1.Visible = True
                menustrip1.BringToFront()
            End With
            'Now that the panel is on the form, we need to reposition the controls to take into
            'account the top menu section
            With menustrip1
                ' itop is the strip height plus one. PanelScreens is placed at itop outright, and
                ' the other controls keep their design offsets shifted down by itop. For example,
                ' a strip 24 high gives itop 25, and Label8 at 40 moves to 65.
                Dim itop As Integer = .Height + 1


                With PanelScreens
                    .Top = itop
                    .Left = 0
                    psubModColorBlueFade(Me, PanelScreens)
                End With
                With Label8
                    .Top = .Top + itop
                End With
                With CBFontSize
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


            End With
        Else
            ' Without the MenuStrip nothing has to shift, so PanelScreens sits at the top-left.
            ' MainMenu1 is cleared and merged with mainM so the form shows the items built above.
            With Me.PanelScreens
                .Top = 0
                .Left = 0
                psubModColorBlueFade(Me, Me.PanelScreens)
            End With
            MainMenu1.MenuItems.Clear()
            MainMenu1.MergeMenu(mainM)
        End If
    End Sub
    ''' <summary>
    ''' Shows the SubTotals Only explanation and changes the option only when the user's answer
    ''' differs from the current setting.
    ''' </summary>
    Private Sub psubAskTotalsOnlyOption(icount As Integer)
        Dim smsg As String = smFeed
        ' A count of 0 leaves out the count line. 1234567 is shown as "1,234,567".
        If icount > 0 Then
            smsg = smsg & "Imported records count is " & Format(icount, "#,##0") & smFeed
            smsg = smsg & smFeed
        End If
        If icount > dSubtotalsOnlyThresholdCount Then
            smsg = smsg & "When importing a large number of records, the system operates more efficiently when set to " & Chr(34) & "SubTotals Only" & Chr(34) & "." & smFeed
            smsg = smsg & cmItalic & cmFont08 & "    The " & Chr(34) & "SubTotals Only" & Chr(34) & " setting can also be found and changed on the File menu dropdown." & smFeed
            smsg = smsg & cmItalic & cmFont08 & "    Cancel button applies to this dialog.  Any import in progress will continue under the current setting." & smFeed
            smsg = smsg & smFeed
            ' This caution is nested inside the threshold test, so it appears only when icount is
            ' also above dSubtotalsOnlyThresholdCount.
            If icount > 200000 Then
                smsg = smsg & cmBold & cmRed & "Caution:" & smFeed
                smsg = smsg & "Importing more than 200,000 records without using " & Chr(34) & "SubTotals Only" & Chr(34) & " could, depending" &
                              " upon your system resources, the number of records imported and other factors, lead to computer memory issues." & smFeed
                smsg = smsg & smFeed
            End If
        End If
        smsg = smsg & "The current " & Chr(34) & "SubTotals Only" & Chr(34) & " setting is:"
        If bAlwaysDoTotalsOnly = True Then
            smsg = smsg & "     Yes" & smFeed
        Else
            smsg = smsg & "     No" & smFeed
        End If
        smsg = smsg & smFeed
        smsg = smsg & "Yes = SubTotal Rows only." & smFeed
        smsg = smsg & "      Records will not be displayed (a shorter list, faster to produce)." & smFeed
        smsg = smsg & "           Also minimizes or eliminates computer memory issues for very large files." & smFeed
        smsg = smsg & "      All records will be accounted for.  They just won't clutter the list with rows and rows of detail." & smFeed
        smsg = smsg & "           The system will still display the first record as a sample on the first row." & smFeed
        smsg = smsg & smFeed
        smsg = smsg & "      Auditing purposes:  Set this value to " & Chr(34) & "No" & Chr(34) & ", then import a single worksheet." & smFeed
        smsg = smsg & "           You'll be able to view these records and display a detail schedule for any of them." & smFeed
        smsg = smsg & smFeed
        smsg = smsg & "No = Not SubTotals only.  Display all records plus the general ledger SubTotal rows." & smFeed
        smsg = smsg & smFeed
        smsg = smsg & "Please select a choice." & smFeed
        ' The answer is compared as the strings "C", "Y" and "N"; any other returned value falls
        ' through the Select and changes nothing.
        Dim ianswer As String = qfunMsgBox(smsg & qfunPadForBiggerMsgBox(400), "Display options", "YNC", "C", "")
        Select Case ianswer
            Case "C"
                Exit Sub
            Case "Y"
                ' Answering Yes when the option is already Yes does not save or rebuild anything.
                If bAlwaysDoTotalsOnly = True Then
                    'nothing to do
                Else
                    bAlwaysDoTotalsOnly = True
                    ' Save first, then rebuild RTB1 from pfunRTB1Text so the text reflects the new
                    ' setting.
                    psubSetJVOption()
                    psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
                End If
            Case "N"
                ' Answering No saves and rebuilds only if the option was Yes; otherwise nothing
                ' happens.
                If bAlwaysDoTotalsOnly = True Then
                    bAlwaysDoTotalsOnly = False
                    psubSetJVOption()
                    psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Opens the print preferences dialog modally under a "P" lock, reporting any exception through
    ''' qsubInternalError.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Cursor = Cursors.WaitCursor
        qsubLock("P")
        ' The dialog opens only when imError is 0 after qsubLock, and qsubUnLock runs only in that
        ' same case.
        If imError = 0 Then
            Dim f As New FormPrintPrefs
            Try
                f.ShowDialog(CType(Me, IWin32Window))
            Catch excpt As Exception
                Dim sMsg As String = Err.Description & smFeed & smFeed & excpt.ToString & smFeed
                Dim stitle As String = "An error occurred trying to open (or while operating within) module: " & f.Name & smFeed
                qsubInternalError(stitle, sMsg)
            Finally
                ' The Finally block disposes the dialog and unlocks even when ShowDialog throws.
                ' Errors from the refresh or the unlock are swallowed.
                f.Dispose()
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch

                End Try
            End Try
        End If
        ' The cursor move and the reset to the default cursor run whether or not the dialog
        ' opened.
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Prepares the screen. The SubTotals option is loaded first because pfunRTB1Text, used below,
    ''' builds RTB1 after it.
    ''' </summary>
    Private Sub psubInitialize()
        psubGetJVOption()

        CBFontSize.Items.Clear()
        ' The font size combo offers "1" to "12" and starts at "1".
        For i = 1 To 12
            CBFontSize.Items.Add(CStr(i))
        Next i
        CBFontSize.Text = "1"

        DP1.Value = System.DateTime.Today

        LabelCopyRow.Visible = False
        TboxCopyRow.Visible = False


        With RTB2
            ' Sets RTB2's bottom edge equal to RTB1's. For example, RTB1 at top 100 and height 400
            ' ends at 500; RTB2 at top 150 gets height 350 and also ends at 500.
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()
        End With
        psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        psubRefreshInput()

        ' samRecord gets indexes 0 to imMaxFields, and index 0 is set to a single space.
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "

        psubSetLV1ColumnNames()

    End Sub
    ''' <summary>
    ''' bAlwaysDoTotalsOnly defaults to False and stays False for bmWeb, for a file with fewer than
    ''' two entries, or for any read error, which is silently caught.
    ''' </summary>
    Private Sub psubGetJVOption()
        sJVChoice = "1"
        Dim arrInput As New ArrayList
        bAlwaysDoTotalsOnly = False
        If bmWeb = False Then
            Try
                arrInput = modDataFunReadAnyFileNew(sJVFileName, "SubTotals only")
                ' An empty read gets the single entry "1", so the count stays 1 and the flag stays
                ' False.
                If arrInput.Count = 0 Then arrInput.Add("1")
                sJVChoice = "1"
                Try
                    If arrInput.Count > 1 Then
                        ' Only the exact text "2" in the second entry turns the option on; any
                        ' other value turns it off.
                        If CStr(arrInput(1)) = "2" Then
                            bAlwaysDoTotalsOnly = True
                        Else
                            bAlwaysDoTotalsOnly = False
                        End If
                    End If
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
            ' sJVChoice ends as "1" on every path.
            sJVChoice = "1"
        End If

    End Sub
    ''' <summary>
    ''' Writes the two-entry list that psubGetJVOption reads back: sJVChoice, then "1" for off or
    ''' "2" for on. With bmWeb nothing is written, and any save error is ignored.
    ''' </summary>
    Private Sub psubSetJVOption()
        'current state of journal entry preparers and posting
        sJVChoice = "1"
        Try
            Dim arrNew As New ArrayList
            arrNew.Add(sJVChoice)
            If bAlwaysDoTotalsOnly = False Then
                arrNew.Add("1")
            Else
                arrNew.Add("2")
            End If
            If bmWeb = False Then modDatasubSaveAnyFile(sJVFileName, "SubTotals Only", arrNew, True)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' With bmWeb the preset file is skipped: copy row "1", RB1 selected, and fixed widths for the
    ''' first ten columns, then the method returns.
    ''' </summary>
    Private Sub psubRefreshInput()
        If bmWeb = True Then
            samRecord(2) = "1"
            RB1.Checked = True
            TboxCopyRow.Text = "1"
            With ListView1
                .Columns(0).Width = 350
                .Columns(1).Width = 120
                .Columns(2).Width = 115
                .Columns(3).Width = 160
                .Columns(4).Width = 110
                .Columns(5).Width = 110
                .Columns(6).Width = 100
                .Columns(7).Width = 100
                .Columns(8).Width = 100
                .Columns(9).Width = 90
            End With
            Exit Sub
        End If
        ' When the presets file exists, the first "Input Data" entry is passed to modUnpack and
        ' the refresh menu item is enabled. Any failure is caught and the remaining steps in the
        ' Try are skipped.
        If System.IO.File.Exists(smVALRERELPresets) Then
            Try
                modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                mMenuRefresh.Enabled = True

                ' A value of "F" in samRecord(3) selects RB6; any other value selects RB1.
                If samRecord(3) = "F" Then
                    RB6.Checked = True
                Else
                    RB1.Checked = True
                End If

                bDisplayExpenseAsNegative = True
            Catch
            End Try
        Else
            samRecord(2) = "1"
            RB1.Checked = True
        End If

        ' This runs only off the web path, showing samRecord(2) whether it came from the presets
        ' or from the default "1".
        TboxCopyRow.Text = samRecord(2)
    End Sub
    ''' <summary>
    ''' Sets the labels for the purchase, maturity and paydown columns on ListView1 (columns 8, 9
    ''' and 11) and empties the list.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()
        sExpense = "Expense"
        sIncome = "Income"
        sPurchase = "Begin"    'label for purchase
        sMature = "Term"      'label for maturity
        sPD = "EI"            'label for paydown

        samRecord(14) = "1"         '1 is deferred;  0 is not deferred
        bFASBZERORATEOKAY = False

        With ListView1
            .Columns(8).Text = sPurchase
            .Columns(9).Text = sMature
            .Columns(11).Text = sPD
        End With
        ModInvokeListViewItemsClear(ListView1)
        ' Report widths for report number 1 are loaded only before the screen is marked as loaded,
        ' so later calls keep the current widths.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If

    End Sub
    ''' <summary>
    ''' Applies the queued paydown rows, then the queued balance change rows, to the records and
    ''' collects warnings for both in alPaydownErrorList.
    ''' </summary>
    Private Sub psubAddBalanceChangesAndPaydownsToRecords()

        ' The progress bar covers both queues together. It is shown only for more than 25 changes
        ' in total, and i keeps counting across both loops.
        Dim idimension As Integer = alBalanceChanges.Count + alPaydownChanges.Count
        If idimension > 0 Then
            If idimension > 25 Then
                qsubPBar(-1, idimension, "Checking " & Format(idimension, "#,##0") & " changes")
            End If
            Dim i, j As Integer
            i = 0 : j = 0

            If alPaydownChanges.Count > 0 Then
                For j = 0 To alPaydownChanges.Count - 1
                    Dim atemp() As String
                    ' Each queued row splits on cmChar into the ID (0), sheet row (1), column
                    ' number (2) and two values (3 and 4). The row and column are used only in
                    ' warning text.
                    atemp = Split(CStr(alPaydownChanges(j)), cmChar, -1, CompareMethod.Text)
                    Dim smTemp As String = ""
                    ' The ID is compared upper-cased and trimmed, and ArrayList.IndexOf needs an
                    ' exact match, so alVALREREL501IDs must hold IDs in that same form. Because of
                    ' AndAlso, CInt on the column runs only for unknown IDs. Columns 3 and up skip
                    ' the existence check.
                    If alVALREREL501IDs.IndexOf(UCase(Trim(atemp(0)))) < 0 AndAlso CInt(atemp(2)) < 3 Then
                        'except for the purchase, maturity and paydown date columns we'll have a balance - no balance, no record. Warn bad paydown
                        smTemp = "WARNING:  PAYDOWN error for " & Trim(atemp(0)) & " on row " & atemp(1) & ", Column " & modfunGetSSColumn(atemp(2)) & _
                                         ".  Record does not exist in the Records file."
                        alPaydownErrorList.Add(smTemp) 'list for display at end
                    End If

                    ' An empty smTemp means the ID check passed. For example, ID "A1" with values
                    ' "x" and "y" becomes "A1", "x", five empty fields, then "y", which is passed
                    ' to pfunCHANGES.
                    If smTemp = "" Then 'proceed if no error yet

                        Dim smNew As String = atemp(0) & cmChar & atemp(3) & cmChar & cmChar & cmChar & cmChar & cmChar & cmChar & atemp(4)
                        smTemp = pfunCHANGES(smNew)
                        ' pfunCHANGES returns an empty string on success; any other text is logged
                        ' as a paydown warning for that row.
                        If smTemp <> "" Then
                            alPaydownErrorList.Add("WARNING:  PAYDOWN error for " & Trim(atemp(0)) & " on row " & atemp(1) & ", Column " & modfunGetSSColumn(atemp(2)) & _
                                           ".  " & smTemp)
                        End If
                    End If
                    i = i + 1
                    If idimension > 25 Then
                        qsubPBar(i + 1, 0, " ")
                        ' A cancel stops this loop, but the queue is still replaced with an empty
                        ' list below, so unprocessed entries are dropped.
                        If bmCancelPBar = True Then
                            Exit For
                        End If
                    End If
                Next j
                alPaydownChanges = New ArrayList
            End If

            If alBalanceChanges.Count > 0 Then
                For j = 0 To alBalanceChanges.Count - 1
                    Dim atemp() As String
                    atemp = Split(CStr(alBalanceChanges(j)), cmChar, -1, CompareMethod.Text)
                    Dim smTemp As String = ""
                    If alVALREREL501IDs.IndexOf(UCase(Trim(atemp(0)))) < 0 AndAlso CInt(atemp(2)) < 3 Then
                        'except for the purchase, maturity and paydown date columns we'll have a balance - no balance, no record. Warn bad balance change
                        smTemp = "WARNING:  BALANCE change error for " & Trim(atemp(0)) & " on row " & atemp(1) & ", Column " & modfunGetSSColumn(atemp(2)) & _
                                         ".  Record does not exist in the Records file."
                        alPaydownErrorList.Add(smTemp) 'list for display at end
                    End If

                    If smTemp = "" Then 'proceed if no error yet

                        ' Balance changes pass only three fields (ID and the two values) to
                        ' pfunBALANCECHANGES, whose non-empty result is logged as a warning.
                        Dim smNew As String = atemp(0) & cmChar & atemp(3) & cmChar & atemp(4)
                        smTemp = pfunBALANCECHANGES(smNew)
                        If smTemp <> "" Then
                            alPaydownErrorList.Add("WARNING:  BALANCE change error for " & Trim(atemp(0)) & " on row " & atemp(1) & ", Column " & modfunGetSSColumn(atemp(2)) & _
                                           ".  " & smTemp)
                        End If
                    End If
                    i = i + 1
                    If idimension > 25 Then
                        qsubPBar(i + 1, 0, " ")
                        If bmCancelPBar = True Then
                            Exit For
                        End If
                    End If
                Next j
                ' The balance queue is emptied even if the loop was cancelled part way through.
                alBalanceChanges = New ArrayList
            End If

        End If
    End Sub

End Class
