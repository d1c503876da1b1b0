' Builds this form's menu bar, prepares its controls at startup, restores saved input settings and
' opens the print-preferences dialog. psubInitialize fills the combo boxes and both rich-text
' panels, then calls psubRefreshInput to load the presets file into samRecord and the option
' buttons. It then resizes samRecord and calls psubSetLV1ColumnNames to label and empty ListView1.
' The flag bmVALREREL53IsActive and the code in smUSCchoice decide which report items the menu
' offers and whether the discount option group is shown. The menu items that need later handling
' are created disabled and kept in form fields.
Imports System.IO
Imports System.Data.OleDb
Imports System.ComponentModel

Partial Public Class FormVALREREL49
    Inherits MasterForm

    Private Sub psubMyMainMenu()

        'final menu
        'File  Edit  PasteExcel  Reports  View  Help

        Dim tempmainmenu As MainMenu
        ' The whole menu is assembled in this temporary MainMenu, then merged into MainMenu1 after
        ' that is cleared, so the form's menu is replaced rather than appended to.
        tempmainmenu = New MainMenu
        Dim tempmenuitemcollection As Menu.MenuItemCollection

        tempmenuitemcollection = tempmainmenu.MenuItems
        ' Only the caption of the shared menu's first top-level item is reused; its subitems are
        ' rebuilt below.
        tempmenuitemcollection.Add(ModForm.MainMenu1.MenuItems.Item(0).Text) 'File

        ' Two separate items are needed because one MenuItem instance can sit in only one menu at
        ' a time. When bmVALREREL53IsActive is True the NET report appears under both File and
        ' Reports, and both run btnf8_Click.
        mMenuNETReport = New MenuItem("&NET report: Interest +/- Discount, Premium", AddressOf btnf8_Click)
        mMenuNETReport.Enabled = False
        mMenuNETReport2 = New MenuItem("&NET report: Interest +/- Discount, Premium", AddressOf btnf8_Click)
        mMenuNETReport2.Enabled = False

        ' Count - 1 selects the top-level item just added, here File, so the following Adds fill
        ' its submenu; the same pattern is used for each later top-level menu.
        tempmenuitemcollection = tempmainmenu.MenuItems.Item(tempmainmenu.MenuItems.Count - 1).MenuItems
        tempmenuitemcollection.Add("Open &Excel", AddressOf btnf7_Click)
        tempmenuitemcollection.Add("-")
        tempmenuitemcollection.Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
        tempmenuitemcollection.Add("-")

        mMenuFP = New MenuItem("&Print, sort options", AddressOf btnf2_Click)
        mMenuFP.Enabled = False
        tempmenuitemcollection.Add(mMenuFP)
        If bmVALREREL53IsActive Then
            tempmenuitemcollection.Add(mMenuNETReport2)
        End If
        tempmenuitemcollection.Add("-")

        mMenuF3 = New MenuItem("&Copy schedule", AddressOf btnf3_Click)
        mMenuF3.Enabled = False
        tempmenuitemcollection.Add(mMenuF3)
        tempmenuitemcollection.Add("-")

        mMenuF5 = New MenuItem("&Save Input data", AddressOf btnf5_Click)
        mMenuF5.Enabled = False
        tempmenuitemcollection.Add("E&xit", AddressOf btnEscape_Click)
        ' The "Marketing ...." entry has no handler and acts only as a caption above the Marketing
        ' Screen item.
        If ModCustomer.bmMarketing Then
            tempmenuitemcollection.Add("-")
            tempmenuitemcollection.Add("Marketing ....")
            tempmenuitemcollection.Add("&Marketing Screen", AddressOf psubShowMarketing_click)
        End If
        tempmenuitemcollection = Nothing

        tempmenuitemcollection = tempmainmenu.MenuItems
        tempmenuitemcollection.Add(WBarEdit) 'Edit 
        tempmenuitemcollection.Add("&PasteExcel")
        tempmenuitemcollection.Item(tempmainmenu.MenuItems.Count - 1).MenuItems.Add("&Paste worksheet records", AddressOf btnf6_Click)

        ' Without VALREREL53 the Reports menu lists the accounting reports and sort options. With
        ' it, Reports holds sort options and the NET report, and mmenuF8 and mmenuF11 are not
        ' created here.
        If bmVALREREL53IsActive = False Then

            tempmenuitemcollection.Add("&Reports")
            tempmenuitemcollection = tempmainmenu.MenuItems.Item(tempmainmenu.MenuItems.Count - 1).MenuItems

            mmenuF8 = New MenuItem("&Accounting Reports List", AddressOf btnf8_Click)
            mmenuF8.Enabled = False
            tempmenuitemcollection.Add(mmenuF8)
            mMenuF2 = New MenuItem("&Print, sort options", AddressOf btnf2_Click)
            mMenuF2.Enabled = False
            tempmenuitemcollection.Add(mMenuF2)

            ' The Graph item is added only for the choices 13, 40, 44 and 49; for any other code
            ' mmenuF11 is not created here.
            Select Case smUSCchoice
                Case "13", "40", "44", "49"
                    tempmenuitemcollection.Add("-")
                    mmenuF11 = New MenuItem("&Graph", AddressOf btnf11_Click)
                    mmenuF11.Enabled = False
                    tempmenuitemcollection.Add(mmenuF11)
            End Select

            tempmenuitemcollection = Nothing

        Else
            tempmenuitemcollection.Add("&Reports")
            tempmenuitemcollection = tempmainmenu.MenuItems.Item(tempmainmenu.MenuItems.Count - 1).MenuItems

            mMenuF2 = New MenuItem("&Print, sort options", AddressOf btnf2_Click)
            mMenuF2.Enabled = False
            tempmenuitemcollection.Add(mMenuF2)
            tempmenuitemcollection.Add("-")
            tempmenuitemcollection.Add(mMenuNETReport)

        End If

        tempmenuitemcollection = tempmainmenu.MenuItems
        tempmenuitemcollection.Add("&View")

        tempmenuitemcollection = tempmainmenu.MenuItems.Item(tempmainmenu.MenuItems.Count - 1).MenuItems
        tempmenuitemcollection.Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)

        ' The helper fills this item's submenu, and RemoveAt(0) then drops its first entry. This
        ' throws if the helper added no subitems.
        Dim mymenulvfontsize As New MenuItem("Font: &Size only")
        pfunModColorGetViewMenuFonts(mymenulvfontsize)
        mymenulvfontsize.MenuItems.RemoveAt(0)
        tempmenuitemcollection.Add(mymenulvfontsize)

        tempmenuitemcollection = tempmainmenu.MenuItems
        tempmenuitemcollection.Add("&Help")

        tempmenuitemcollection = tempmainmenu.MenuItems.Item(tempmainmenu.MenuItems.Count - 1).MenuItems

        tempmenuitemcollection.Add(WBarHelpFiles)
        tempmenuitemcollection.Add("-")
        tempmenuitemcollection.Add("&Enlarge Help display", AddressOf btnf1_Click)
        tempmenuitemcollection.Add("-")
        tempmenuitemcollection.Add(WBarAbout)

        tempmenuitemcollection = Nothing

        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(tempmainmenu)

    End Sub

    Private Sub psubPrintPrefs()

        Me.Cursor = Cursors.WaitCursor
        ' The lock with key "P" is released in the Finally block, so it is undone whether the
        ' dialog closes normally or throws.
        qsubLock("P")

        ' The dialog opens only when imError is 0 after the lock call; otherwise only the cursor
        ' handling below runs.
        If imError = 0 Then
            Dim FormNormal As Form = New FormPrintPrefs
            Try
                FormNormal.ShowDialog(Me)

            Catch ex As Exception
                Dim sMsg As String
                Dim sModName As String
                sMsg = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                sModName = "An error occurred trying to open (or while operating within) module: " & FormNormal.Name & smFeed
                ' The message combines Err.Description with the full exception text, and names the
                ' dialog form so the module can be identified.
                qsubInternalError(sModName, sMsg)
            Finally
                FormNormal.Dispose()
                ' Errors from refresh or unlock are swallowed so that the cursor reset below
                ' always runs.
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch ex As Exception

                End Try
            End Try
        End If

        ModForm.qsubMoveCursor(Me.alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub psubInitialize()

        CBFontSize.Items.Clear()
        Dim xx As Integer
        ' Font sizes 1 to 12 are stored as strings, and "1" is preselected.
        For xx = 1 To 12
            CBFontSize.Items.Add(CStr(xx))
        Next
        CBFontSize.Text = "1"
        DP1.Value = Date.Today
        LabelMaturedRecords.Text = ""

        ToolTip1.SetToolTip(CBQuickCalcs, " Click dropdown to calculate current, prior year quarter or yearly period. " & smFeed &
                            " Selecting ""Quick Totals"" will return to current month and year. ")

        ' The year is read from characters 6 to 9 of smDate, which assumes a 10-character date
        ' with the year last. A shorter string throws on Substring, and non-digits throw on CInt.
        sThisYearQC = smDate.Substring(6, 4)
        Dim nbr As Integer
        nbr = CInt(sThisYearQC)
        ' The "0000" format keeps four digits, so a year value of 1000 yields "0999".
        sLastYearQC = Format((nbr - 1), "0000")

        'quick calcs
        CBQuickCalcs.Items.Clear()

        ' The item order is fixed: index 0 is the heading, 1 to 5 are this year's quarters and 12
        ' months, 6 to 10 are the same for last year, and 11 is the current month. Year and label
        ' are separated by two spaces.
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
        End With

        With RTB2
            ' This aligns RTB2's bottom edge with RTB1's. For example, with RTB1 at Top 10 and
            ' Height 300 and RTB2 at Top 60, the height becomes 250 and both bottoms sit at 310.
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()
        End With

        ' With bShortFile set, the panel text is replaced by a prompt to open Excel and the
        ' copy-row controls are hidden.
        If bShortFile Then
            psubModDocCreateRichTextBox(RTB2, True, smFeed & "")
            RTB2.Text = smFeed & smFeed
            RTB2.Text &= "Please click the ""Open Excel"" icon, above, to get started" & smFeed
            LabelCopyRow.Visible = False
            TboxCopyRow.Visible = False
        Else
            psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())
        End If

        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        psubRefreshInput()

        ' ReDim without Preserve gives imMaxFields + 1 empty slots and discards what
        ' psubRefreshInput put in samRecord. The controls have already received those values, and
        ' slot 0 is then set to a single space.
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "

        'fill in blank
        psubSetLV1ColumnNames()

        ' The discount option group and its tooltip apply only to choices 13, 44 and 49, and only
        ' when VALREREL53 is not active.
        Select Case smUSCchoice

            Case "13", "44", "49" 'gain/loss on sale of assets
                If bmVALREREL53IsActive = False Then
                    GroupBox2.Visible = True

                    With ToolTip1
                        Dim sTemp As String
                        sTemp = " Income: If checked, the Journal Voucher will treat " & smFeed
                        sTemp &= " Discount recognition as income and credit the Column H account. " & smFeed
                        sTemp &= " For more about this, see ""Discounts are"" in the documentation panel, above. "
                        .SetToolTip(GroupBox2, sTemp)
                        .SetToolTip(RB1, sTemp)
                        .SetToolTip(RB6, sTemp)
                    End With
                End If
        End Select

    End Sub

    Private Sub psubRefreshInput()

        ' An existing presets file means saved input is restored. Otherwise defaults are set: copy
        ' row 1 and RB1.
        If File.Exists(smVALRERELPresets) Then 'already in use
            Try
                ' Only the first record of the "Input Data" section is unpacked.
                modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                mMenuRefresh.Enabled = True
                ' Field 3 equal to "F" selects RB6, and any other value selects RB1. Field 4
                ' likewise chooses between RB9 and RB8.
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
            Catch ex As Exception
            End Try

        Else 'start new
            samRecord(2) = "1"
            RB1.Checked = True
        End If

        ' The copy-row box shows field 2 on both paths. If reading the presets fails, it shows
        ' whatever samRecord(2) held before.
        TboxCopyRow.Text = samRecord(2)

    End Sub

    Private Sub psubSetLV1ColumnNames()

        ' Writing field 14 requires samRecord to have at least 15 slots, so imMaxFields must be 14
        ' or more.
        samRecord(14) = "1" 'start a first
        bFASBZERORATEOKAY = False
        With ListView1
            ' Headers are set for columns 1 to 10 only, so ListView1 must already have at least 11
            ' columns, and column 0 keeps its caption.
            .Columns(1).Text = saFName(8)
            .Columns(2).Text = "ThisPeriod"
            .Columns(3).Text = "Accumulated"
            .Columns(4).Text = saFName(26)
            .Columns(5).Text = sPrincipal
            .Columns(6).Text = "Book Value"
            .Columns(7).Text = sPurchase
            .Columns(8).Text = sMature
            .Columns(9).Text = "Coupon"
            .Columns(10).Text = sPD
        End With

        ModInvokeListViewItemsClear(ListView1)

        ' Report widths are loaded only before the form reports itself loaded, using report number
        ' 1.
        If Me.bIAmLoaded = False Then
            imRVWidthReportNumber = 1
            Call modLVsubgetReportWidths(ListView1)
        End If

    End Sub

End Class
