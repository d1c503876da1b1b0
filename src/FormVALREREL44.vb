' Builds this form's own menu bar, fills its controls at start-up and loads saved input from a
' presets file. psubInitialize drives start-up: it fills the font-size and quick-date lists, sizes
' and fills both rich text panels, calls psubRefreshInput and then psubSetLV1ColumnNames.
' samRecord is shared by all three: psubRefreshInput reads fields 2 to 4 into controls before
' psubInitialize re-dimensions the array. psubSetLV1ColumnNames then writes field 14 and relabels
' list view columns from saFName and the four caption strings.
Imports System.Math
Imports System.IO

Partial Public Class FormVALREREL44
    Inherits MasterForm

    Private sThisYearQC As String
    Private sLastYearQC As String
    Private mMenuF5 As MenuItem
    Private alMoveCursorArray As ArrayList
    Private bIAmLoaded As Boolean

    Private mMenuNETReport As MenuItem
    Private mMenuNETReport2 As MenuItem
    Private mMenuFP As MenuItem
    Private mMenuF2 As MenuItem
    Private mmenuF8 As New MenuItem("Assigned")
    Private mmenuF11 As New MenuItem("Assigned")
    Private mMenuF3 As MenuItem
    Private mMenuRefresh As New MenuItem("Assigned")
    Private sPrincipal As String
    Private sPurchase As String
    Private sMature As String
    Private sPD As String

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView

    Private Sub psubMyMainMenu()
        'This sub generates a second row of menu items that
        'appear when the screen is clicked into / made active.
        'It provides shortcuts to commonly used functionality
        'of this screen.
        Dim mMainMenu As New MainMenu
        With mMainMenu.MenuItems
            ' Adds a top-level item that copies the text of the shared menu's first item; the next
            ' With block reaches it by Count - 1 to fill its submenu.
            .Add(ModForm.MainMenu1.MenuItems(0).Text)

            ' There are two separate items with the same handler because a MenuItem can sit under
            ' only one parent. Only one of them is added, depending on bmVALREREL53IsActive.
            mMenuNETReport = New MenuItem("&NET report: Interest +/- Discount, Premium", AddressOf btnf8_Click)
            mMenuNETReport.Enabled = False
            mMenuNETReport2 = New MenuItem("&NET report: Interest +/- Discount, Premium", AddressOf btnf8_Click)
            mMenuNETReport2.Enabled = False

            ' Count - 1 points at the item just added, so this block must follow that Add
            ' directly.
            With mMainMenu.MenuItems(mMainMenu.MenuItems.Count - 1).MenuItems
                .Add("Open &Excel", AddressOf btnf7_Click)
                .Add("-")
                .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
                .Add("-")
                mMenuFP = New MenuItem("&Print, sort options", AddressOf btnf2_Click)
                mMenuFP.Enabled = False
                .Add(mMenuFP)
                If bmVALREREL53IsActive Then
                    .Add(mMenuNETReport2)
                End If
                .Add("-")
                mMenuF3 = New MenuItem("&Copy schedule", AddressOf btnf3_Click)
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                .Add("-")
                mMenuF5 = New MenuItem("&Save Input data", AddressOf btnf5_Click)
                mMenuF5.Enabled = False
                .Add("E&xit", AddressOf btnEscape_Click)
                If bmMarketing Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                End If
            End With
            .Add(WBarEdit)
            .Add("&PasteExcel")
            ' Count - 1 here is the "&PasteExcel" item added on the line above.
            .Item(.Count - 1).MenuItems.Add("&Paste worksheet records", AddressOf btnf6_Click)
            If Not bmVALREREL53IsActive Then
                .Add("&Reports")
                ' Count - 1 here is the "&Reports" item just added, so its two items and any Graph
                ' item go under Reports.
                With .Item(.Count - 1).MenuItems
                    mmenuF8 = New MenuItem("&Accounting Reports List", AddressOf btnf8_Click)
                    mmenuF8.Enabled = False
                    .Add(mmenuF8)
                    mMenuF2 = New MenuItem("&Print, sort options", AddressOf btnf2_Click)
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)
                    Select Case smUSCchoice
                        ' mmenuF11 is created only here. It stays Nothing for other choices and
                        ' whenever bmVALREREL53IsActive is set.
                        Case "13", "40", "44"
                            .Add("-")
                            mmenuF11 = New MenuItem("&Graph", AddressOf btnf11_Click)
                            mmenuF11.Enabled = False
                            .Add(mmenuF11)
                    End Select
                End With
            Else
                .Add("&Reports")
                With .Item(.Count - 1).MenuItems
                    mMenuF2 = New MenuItem("&Print, sort options", AddressOf btnf2_Click)
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)
                    .Add("-")
                    .Add(mMenuNETReport)
                End With
            End If
            .Add("&View")
            With .Item(.Count - 1).MenuItems
                .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
                Dim mMenuI As New MenuItem("Font: &Size only")
                pfunModColorGetViewMenuFonts(mMenuI)
                ' Removes the first entry of mMenuI's submenu after the call above has filled it;
                ' this throws if that submenu is empty.
                mMenuI.MenuItems.RemoveAt(0)
                .Add(mMenuI)
            End With
            .Add("&Help")
            With .Item(.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", AddressOf btnf1_Click)
                .Add("-")
                .Add(WBarAbout)
            End With
        End With

        ' The shared menu is cleared before merging, so the finished menu holds only the items
        ' built here and not a copy added to the old ones.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(mMainMenu)

    End Sub

    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor
        ' The dialog opens only when locking leaves imError at 0.
        qsubLock("P")
        If imError = 0 Then
            Dim f As Form = New FormPrintPrefs
            Try
                f.ShowDialog(Me)
            Catch ex As Exception
                qsubInternalError("An error occurred trying to open (or while operating within) module: " & f.Name & smFeed, Err.Description & smFeed & smFeed & ex.ToString & smFeed)
            Finally
                ' The Finally disposes the dialog and unlocks even when ShowDialog throws.
                f.Dispose()
                ' Errors from Refresh or the unlock are swallowed, so the cursor below is still
                ' put back.
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If
        ' Runs whether or not the dialog opened, so the wait cursor never stays on.
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubInitialize()
        Dim ch As Integer
        Dim nYear As Integer
        With CBFontSize.Items
            .Clear()
            ' Offers sizes "1" through "12" as strings, with "1" as the starting value.
            For ch = 1 To 12
                .Add(CStr(ch))
            Next
        End With
        CBFontSize.Text = "1"

        DP1.Value = Date.Today

        LabelMaturedRecords.Text = ""

        ToolTip1.SetToolTip(CBQuickCalcs, " Click dropdown to calculate current, prior year quarter or yearly period. " & smFeed _
                                        & " Selecting " & DDQuote & "Quick Totals" & DDQuote & " will return to current month and year. ")
        ' Reads four characters from index 6 of smDate, so smDate must be at least ten characters
        ' with the year there; "03/15/2024" gives "2024", and Format then gives "2023" for last
        ' year. A shorter or non-numeric value throws.
        sThisYearQC = smDate.Substring(6, 4)
        nYear = CInt(sThisYearQC)
        sLastYearQC = Format(nYear - 1, "0000")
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
        End With

        With RTB2
            ' Makes RTB2 end at RTB1's bottom edge: with RTB1 at top 10 and height 200, and RTB2
            ' at top 50, RTB2 gets height 160, so both end at 210.
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()
        End With

        ' With bShortFile set, RTB2 shows only a prompt to open Excel, and the copy-row label and
        ' box are hidden.
        If bShortFile Then
            psubModDocCreateRichTextBox(RTB2, True, smFeed & "")
            RTB2.Text = CStr(smFeed & smFeed)
            RTB2.Text &= "Please click the " & DDQuote & "Open Excel" & DDQuote & " icon, above, to get started" & smFeed
            LabelCopyRow.Visible = False
            TboxCopyRow.Visible = False
        Else
            psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening)
        End If

        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
        psubRefreshInput()

        ' ReDim without Preserve clears the fields psubRefreshInput just loaded, so their values
        ' must already be in the radio buttons and TboxCopyRow before this line.
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "

        Call psubSetLV1ColumnNames()

        Select Case smUSCchoice
            ' The discount-income choice is offered only for choices 13 and 44, and only when
            ' bmVALREREL53IsActive is not set.
            Case "13", "44"
                If Not bmVALREREL53IsActive Then
                    GroupBox2.Visible = True
                    With ToolTip1
                        Dim s As String
                        s = " Income: If checked, the Journal Voucher will treat " & smFeed
                        s &= " Discount recognition as income and credit the Column H account. " & smFeed
                        s &= " For more about this, see " & DDQuote & "Discounts are" & DDQuote & " in the documentation panel, above. "

                        ' The same tooltip text goes on the group box and both of its radio
                        ' buttons.
                        .SetToolTip(GroupBox2, s)
                        .SetToolTip(RB1, s)
                        .SetToolTip(RB6, s)
                    End With
                End If
        End Select

    End Sub

    Private Sub psubRefreshInput()
        ' With no presets file, field 2 defaults to "1" and RB1 is checked.
        If File.Exists(smVALRERELPresets) Then
            Try
                ' Unpacks the first entry of the "Input Data" section. Any error here is
                ' swallowed, which leaves the radio buttons unchanged and the refresh menu
                ' disabled.
                modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                mMenuRefresh.Enabled = True
                ' Field 3 equal to "F" checks RB6, and any other value checks RB1; field 4 chooses
                ' between RB9 and RB8 in the same way.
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
            Catch
            End Try
        Else
            samRecord(2) = "1"
            RB1.Checked = True
        End If
        ' Runs on both paths, so TboxCopyRow always shows field 2 as it stands after loading or
        ' defaulting.
        TboxCopyRow.Text = samRecord(2)
    End Sub

    Private Sub psubSetLV1ColumnNames()
        ' Field 14 is set after the ReDim in psubInitialize, so imMaxFields must be at least 14.
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False

        ' The indexes used here need ListView1 to have at least 12 columns already defined.
        With ListView1
            .Columns(2).Text = saFName(8)      'K
            .Columns(5).Text = saFName(26)     '  current ytd cost column
            .Columns(6).Text = sPrincipal        'sum of D,E, & F

            .Columns(8).Text = sPurchase        'K + value of purch sold forward
            .Columns(9).Text = sMature
            .Columns(11).Text = sPD
        End With
        ' Items are cleared each time the headers are set, so rows from any earlier run do not
        ' stay under the new captions.
        ModInvokeListViewItemsClear(ListView1)
        ' Stored report widths are loaded only while bIAmLoaded is False, with
        ' imRVWidthReportNumber set to 1 before that load.
        If Not bIAmLoaded Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If

    End Sub

End Class
