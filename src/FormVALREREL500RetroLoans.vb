' Builds this form's own main menu, fills the loan list view and the quick-date choices, and
' restores saved input choices into the radio buttons and flags. psubInitialize does the setup in
' order: it saves and blanks the headings of columns 12 to 15, fills the combo boxes, sizes the
' help text boxes, calls psubRefreshInput, re-creates samRecord and then sets the list view
' headings. psubRefreshInput takes fixed defaults in web mode; otherwise it reads a presets file
' into samRecord and maps fields 3 to 6 onto the controls and bAppendRowNumber. psubPrintPrefs
' opens the print preferences dialog between a "P" lock and unlock. The menu keeps its items in
' fields, created disabled, so that they can be enabled later.
Partial Public Class FormVALREREL500RetroLoans

    Inherits MasterForm

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RB1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RB6 As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Set to True only when presets field 6 is exactly "T"; any other value, or a missing presets
    ''' file, leaves or sets it False.
    ''' </summary>
    Dim bAppendRowNumber As Boolean

    ''' <summary>
    ''' Hold the original headings of list view columns 12 to 15, which psubInitialize saves here
    ''' before replacing them with a single space.
    ''' </summary>
    Dim scol12, scol13, scol14, scol15 As String

    Dim sThisYearQC As String ' Date CCCCMM
    Dim sLastYearQC As String ' Date CCCCMM

    ''' <summary>
    ''' Passed to ModForm.qsubMoveCursor when the print preferences dialog closes.
    ''' </summary>
    Dim alMoveCursorArray As ArrayList

    Dim bIAmLoaded As Boolean

    Dim mMenuNETReport As MenuItem
    Dim mMenuNETReport2 As MenuItem

    ''' <summary>
    ''' mMenuRefresh is created here with the text "Assigned" and is enabled only after a presets
    ''' file has been unpacked.
    ''' </summary>
    Dim mMenuFP, mMenuF2, mmenuF8, mMenuF3 As MenuItem, mMenuRefresh As New MenuItem("Assigned")


    Private Sub psubMyMainMenu()
        Dim MM As New MainMenu

        With MM.MenuItems

            ' The first top-level menu copies only the text of the first item of ModForm's menu;
            ' its submenu is filled below.
            .Add(ModForm.MainMenu1.MenuItems(0).Text)

            mMenuNETReport = New System.Windows.Forms.MenuItem("Report - &NET recap: Interest +/- Discount, Premium", AddressOf btnf8_Click)
            mMenuNETReport.Enabled = False

            mMenuNETReport2 = New System.Windows.Forms.MenuItem("Report - &NET recap: Interest Earned +/- Discount, Premium", AddressOf btnf8_Click)
            mMenuNETReport2.Enabled = False

            With MM.MenuItems(MM.MenuItems.Count - 1).MenuItems

                ' In web mode the file-browse item and its separator are left out.
                If bmWeb = False Then
                    If bmTheyHaveExcel = True Then
                        .Add("Browse for and open &Excel file", AddressOf btnf7_Click)
                    Else
                        .Add("Brows&e for and open a file", AddressOf btnf7_Click)
                    End If

                    .Add("-")
                End If

                .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)

                .Add("-")

                .Add("Spreadsheet row &number:  Append to description", AddressOf psubAppendRowNumberTrue_click)
                .Add("Spreadsheet row n&umber:  Do not append to description", AddressOf psubAppendRowNumberFalse_click)

                .Add("-")

                mMenuFP = New System.Windows.Forms.MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                mMenuFP.Enabled = False

                mMenuF3 = New System.Windows.Forms.MenuItem("&Copy schedule", AddressOf btnf3_Click)
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                .Add("-")

                .Add("E&xit", AddressOf btnEscape_Click)

                If bmMarketing = True Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                    .Add("Bigger &ListView", AddressOf psubShowBiggerLV_click)
                End If

            End With

            .Add(WBarEdit)
            .Add("&Paste")
            With MM.MenuItems(MM.MenuItems.Count - 1)
                .MenuItems.Add("&Paste worksheet records", AddressOf btnf6_Click)
            End With

            ' The Reports menu puts its items in a different order and wording depending on
            ' bmVALREREL53IsActive.
            Select Case bmVALREREL53IsActive
            Case False
                .Add("&Reports")
                With MM.MenuItems(MM.MenuItems.Count - 1).MenuItems
                    mmenuF8 = New System.Windows.Forms.MenuItem("Report - &Accounting Reports List", AddressOf btnf8_Click)
                    mmenuF8.Enabled = False
                    .Add(mmenuF8)

                    mMenuF2 = New System.Windows.Forms.MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                    mMenuF2.Enabled = False
                End With
            Case Else
                .Add("&Reports")
                With MM.MenuItems(MM.MenuItems.Count - 1).MenuItems
                    mMenuF2 = New System.Windows.Forms.MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                    mMenuF2.Enabled = False

                    .Add(mMenuF2)
                    .Add("-")

                    mmenuF8 = New System.Windows.Forms.MenuItem("Reports - &Accounting Reports Listing", AddressOf btnf8_Click)
                    mmenuF8.Enabled = False
                    .Add(mmenuF8)
                End With
            End Select

            .Add("&View")
            With MM.MenuItems(MM.MenuItems.Count - 1).MenuItems

                .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)

                ' pfunModColorGetViewMenuFonts fills this submenu, and its first entry is then
                ' removed, leaving the size-only choices.
                Dim mMenuFontlist As New MenuItem("Font: &Size only")

                pfunModColorGetViewMenuFonts(mMenuFontlist)
                mMenuFontlist.MenuItems.RemoveAt(0)

                .Add(mMenuFontlist)
            End With

            .Add("&Help")
            With MM.MenuItems(MM.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", AddressOf btnf1_Click)
                .Add("-")
                ' The price, email and call items appear only when the price page link is not
                ' blank after trimming.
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

        ' Clearing before merging stops a second call from doubling every menu.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(MM)

    End Sub
    Private Sub psubPrintPrefs()
        Dim prefs As Form

        ' The wait cursor stays up through the lock, the dialog and the unlock; the cursor is
        ' moved and reset even when imError is not zero and no dialog opens.
        Me.Cursor = Cursors.WaitCursor

        qsubLock("P")

        ' The dialog is shown only when the "P" lock leaves imError at zero.
        If imError = 0 Then
            prefs = New FormPrintPrefs()

            Try
                prefs.ShowDialog(Me)
            Catch ex As Exception
                Dim Msg As String
                Msg = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim message As String
                message = "An error occurred trying to open (or while operating within) module: " + prefs.Name + smFeed
                qsubInternalError(message, Msg)
            Finally     '   Continue here in any event.
                ' The dialog is disposed whether it closed normally or threw, and any failure in
                ' the refresh or unlock is ignored so that cursor handling below still runs.
                prefs.Dispose()

                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try

        End If

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubInitialize()
        GroupBoxDisplayPremium.Visible = False

        scol12 = ListView1.Columns(12).Text
        scol13 = ListView1.Columns(13).Text
        scol14 = ListView1.Columns(14).Text
        scol15 = ListView1.Columns(15).Text

        ListView1.Columns(12).Text = " "
        ListView1.Columns(13).Text = " "
        ListView1.Columns(14).Text = " "
        ListView1.Columns(15).Text = " "

        ' The font size box offers the values 1 to 60 as text and starts at "1".
        CBFontSize.Items.Clear()
        Dim iMyCount As Int32
        For iMyCount = 1 To 60
            CBFontSize.Items.Add(CStr(iMyCount))
        Next
        CBFontSize.Text = "1"

        DP1.Value = System.DateTime.Today

        LabelMaturedRecords.Text = ""
        ToolTip1.SetToolTip(CBQuickCalcs, " Click dropdown to calculate current, prior year quarter or yearly period. " & smFeed & " Selecting ""Quick Dates"" will return to current month and year. ")

        ' Takes the four characters from index 6 of smDate as the year; for "03/15/2024" this
        ' gives "2024", and then last year is "2023". CInt throws if those characters are not a
        ' number.
        sThisYearQC = smDate.Substring(6, 4)

        Dim iLastYear As Int32
        iLastYear = CInt(sThisYearQC)
        iLastYear = iLastYear - 1
        ' The "0000" format keeps last year four digits wide, so year 999 becomes "0999".
        sLastYearQC = Format(iLastYear, "0000")

        ' The item order sets the combo index: 0 is "Quick Dates", 1 to 5 are this year's quarters
        ' and 12 months, 6 to 10 are last year's, then current month and year-to-date.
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
            ' Makes RTB2 end where RTB1 ends; with RTB1 at top 10 and height 200 and RTB2 at top
            ' 50, the height becomes 160 and both bottoms sit at 210.
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()
        End With
        psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())

        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        ' Runs before samRecord is re-created, so the values it writes into samRecord are gone
        ' after the ReDim; the radio buttons and bAppendRowNumber keep what it restored.
        psubRefreshInput()


        ' ReDim without Preserve gives imMaxFields + 1 empty slots.
        ReDim samRecord(imMaxFields)

        samRecord(0) = " " ' Unused.
        psubSetLV1ColumnNames()

        ' The discount treatment group is shown only for choices "13" and "44", and only when
        ' VALREREL53 is not active.
        Select Case smUSCchoice
        Case "13", "44"

            If bmVALREREL53IsActive = False Then
                GroupBox2.Visible = True

                Dim strToolTip As String

                With ToolTip1
                    ' The same tooltip text goes on the group box and on both of its radio
                    ' buttons.
                    strToolTip = " Income: If checked, the Journal Voucher will treat " & smFeed
                    strToolTip = strToolTip & " Discount recognition as income and credit the Column H account. " & smFeed

                    strToolTip = strToolTip & " For more about this, see ""Discounts are"" in the documentation panel, above. "

                    .SetToolTip(GroupBox2, strToolTip)
                    .SetToolTip(RB1, strToolTip)
                    .SetToolTip(RB6, strToolTip)
                End With
            End If

        End Select

        If bmCostBasisAccounting = True Then
            LabelCopyRow.Visible = False
            TboxCopyRow.Visible = False
        End If

    End Sub
    Private Sub psubRefreshInput()
        Dim bTest As Boolean

        ' Web mode uses fixed choices and column widths and never reads the presets file.
        If bmWeb = True Then
            samRecord(2) = "1"
            RB1.Checked = True

            TboxCopyRow.Text = "1" ' I added this 3.18.2023   

            RB8.Checked = True
            RBPremiumIsMinus.Checked = True

            With ListView1
                ' Only columns 0 to 9 get widths here; the other columns keep their current
                ' widths.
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

            Exit Sub
        End If

        bTest = System.IO.File.Exists(smVALRERELPresets)

        If bTest = True Then
            Try
                ' Reads the "Input Data" section and unpacks its first element; samRecord fields 3
                ' to 6 are then read as single-letter choices.
                modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))

                mMenuRefresh.Enabled = True

                ' Only the exact string "F" chooses RB6; any other value, including empty, chooses
                ' RB1. Fields 4 and 5 follow the same rule.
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

        ' Both non-web paths reset the copy row to "1", whether or not the presets loaded.
        TboxCopyRow.Text = "1"

    End Sub
    Private Sub psubSetLV1ColumnNames()

        ' Field 14 is set to "1" each time the headings are reset.
        samRecord(14) = "1"

        bFASBZERORATEOKAY = False
        ' Only columns 0, 1, 2, 4, 5, 6, 7 and 9 are renamed; columns 3 and 8 keep their existing
        ' headings.
        With ListView1
            .Columns(0).Text = "Loan"
            .Columns(1).Text = "Yield"
            .Columns(2).Text = "Discount"
            .Columns(4).Text = "Discount Balance"
            .Columns(5).Text = "Carrying Amount"
            .Columns(6).Text = "Pool Principal"
            .Columns(7).Text = "Income"
            .Columns(9).Text = "Term"
        End With

        ' All rows are cleared, so the list must be filled again after this call.
        ModInvokeListViewItemsClear(ListView1)

        ' Column widths are loaded with report number 1 only while bIAmLoaded is False, so later
        ' calls leave the widths as they are.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If

    End Sub

End Class
