' Builds this form's main menu, fills its setup controls and restores saved input choices before
' bond rows are shown in ListView1. psubInitialize runs the setup in order: it fills the font-size
' and quick-date lists, renders the two RichTextBox panels, calls psubRefreshInput to load web
' defaults or the presets file, resizes samRecord, and then calls psubSetLV1ColumnNames to label
' and clear the grid. samRecord, the radio buttons and bAppendRowNumber are the state these steps
' share. psubMyMainMenu builds a complete replacement menu and swaps it in, and psubPrintPrefs
' wraps the print-preferences dialog in a lock and unlock.
Partial Public Class FormVALREREL72CyleVia
    Inherits MasterForm

    ''' <summary>
    ''' Set from the presets flag samRecord(6): True only when that flag is "T".
    ''' </summary>
    Private bAppendRowNumber As Boolean

    ''' <summary>
    ''' Four-character year cut from smDate. It labels the current-year entries in CBQuickCalcs.
    ''' </summary>
    Private sThisYearQC As String   'used for quick calcs
    ''' <summary>
    ''' The year before sThisYearQC, formatted "0000" so it always has four digits.
    ''' </summary>
    Private sLastYearQC As String

    Private mMenuF5 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Passed to ModForm.qsubMoveCursor after the print-preferences dialog closes.
    ''' </summary>
    Private alMoveCursorArray As ArrayList
    Private bIAmLoaded As Boolean



    ''' <summary>
    ''' Placeholder items. psubMyMainMenu replaces them with the real Reports entries. mmenuF11 is
    ''' only replaced for choices 13, 40 and 44.
    ''' </summary>
    Private mmenuF8 As New MenuItem("Assigned")
    Private mmenuF11 As New MenuItem("Assigned")

    ''' <summary>
    ''' Not replaced by the menu builder. psubRefreshInput enables it once the presets file has been
    ''' read.
    ''' </summary>
    Private mMenuRefresh As New MenuItem("Assigned")

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RB1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RB6 As System.Windows.Forms.RadioButton
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker

    ''' <summary>
    ''' Builds the whole menu in a new MainMenu (MM2). Each top-level item is added first, and its
    ''' entries are then attached through .Item(Count - 1), the item just added. The result replaces
    ''' MainMenu1 at the end.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim MM2 As New MainMenu
        With MM2.MenuItems
            ' The first top-level item copies only the caption of ModForm's first menu. Its
            ' entries are built below.
            .Add(ModForm.MainMenu1.MenuItems(0).Text)

            mMenuNETReport = New MenuItem("Report - &NET recap: Interest +/- Discount, Premium", AddressOf btnf8_Click)
            mMenuNETReport.Enabled = False
            mMenuNETReport2 = New MenuItem("Report - &NET recap: Interest Earned +/- Discount, Premium", AddressOf btnf8_Click)
            mMenuNETReport2.Enabled = False

            With .Item(MM2.MenuItems.Count - 1).MenuItems
                ' File browsing is offered only in the desktop build. The caption names Excel when
                ' it is installed.
                If bmWeb = False Then
                    If bmTheyHaveExcel Then
                        .Add("Browse for and open &Excel file", AddressOf btnf7_Click)
                    Else
                        .Add("Brows&e for and open a file", AddressOf btnf7_Click)
                    End If
                    .Add("-")
                End If

                .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
                ' Shares the Print Preferences handler, so both entries run the same code.
                .Add("Bond Settin&gs", AddressOf btnPrintPrefs_Click)

                .Add("-")
                ' Two entries with separate handlers that choose whether the spreadsheet row
                ' number is appended to the description.
                .Add("Spreadsheet row &number:  Append to description", AddressOf psubAppendRowNumberTrue_click)
                .Add("Spreadsheet row n&umber:  Do not append to description", AddressOf psubAppendRowNumberFalse_click)

                .Add("-")
                mMenuFP = New MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                mMenuFP.Enabled = False
                ' Starts disabled. Only this item from the pair is placed in the menu.
                mMenuF3 = New MenuItem("&Copy schedule", AddressOf btnf3_Click)
                mMenuF3.Enabled = False
                .Add(mMenuF3)

                .Add("-")
                mMenuF5 = New MenuItem("Calculator - Enter a &bond to calculate", AddressOf CalculateOneBond_Click)
                mMenuF5.Enabled = True
                .Add(mMenuF5)

                .Add("-")
                .Add("E&xit", AddressOf btnEscape_Click)

                ' The marketing entries are added only when bmMarketing is set. "Marketing ...."
                ' has no handler and serves as a caption.
                If bmMarketing Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                    .Add("Bigger &ListView", AddressOf psubShowBiggerLV_click)
                End If
            End With

            .Add(WBarEdit)

            .Add("&Paste")
            With .Item(MM2.MenuItems.Count - 1).MenuItems
                .Add("&Paste worksheet records", AddressOf btnf6_Click)
            End With

            ' With VALREREL53 active, Reports holds only the print and sort entry; the accounting list
            ' and graph are left out.
            If bmVALREREL53IsActive = False Then
                .Add("&Reports")

                With .Item(MM2.MenuItems.Count - 1).MenuItems
                    mmenuF8 = New MenuItem("Report - &Accounting Reports List", AddressOf btnf8_Click)
                    mmenuF8.Enabled = False
                    .Add(mmenuF8)

                    mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)

                    ' The Graph entry exists only for choices 13, 40 and 44. For other choices
                    ' mmenuF11 stays the placeholder.
                    Select Case smUSCchoice
                        Case "13", "40", "44"
                            .Add("-")
                            mmenuF11 = New MenuItem("&Graph", AddressOf btnf11_Click)
                            mmenuF11.Enabled = False
                            .Add(mmenuF11)
                    End Select
                End With
            Else
                .Add("&Reports")

                With .Item(MM2.MenuItems.Count - 1).MenuItems
                    mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)
                End With
            End If

            .Add("&View")
            With .Item(MM2.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
                ' pfunModColorGetViewMenuFonts fills this submenu, then its first entry is removed
                ' so only size choices remain.
                Dim mMenuFont As New MenuItem("Font: &Size only")
                pfunModColorGetViewMenuFonts(mMenuFont)
                mMenuFont.MenuItems.RemoveAt(0)
                .Add(mMenuFont)
            End With

            .Add("&Help")
            With .Item(MM2.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)

                .Add("-")
                .Add("&Enlarge Help display", AddressOf btnf1_Click)

                .Add("-")
                ' Prices, Email and Call entries appear only when a price page link is set. All
                ' three share qsubAboutHelp_Click.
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

        ' Clearing before the merge keeps repeated calls from stacking duplicate menus.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(MM2)
    End Sub

    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor

        ' The dialog opens only if taking the "P" lock leaves imError at 0.
        qsubLock("P")

        If imError = 0 Then
            Dim FormPP As Form = New FormPrintPrefs
            Try
                FormPP.ShowDialog(Me)

            Catch ex2 As Exception
                Dim sMsg As String = Err.Description & smFeed & smFeed & ex2.ToString & smFeed
                Dim sMsg2 As String
                sMsg2 = "An error occurred trying to open (or while operating within) module: " & FormPP.Name & smFeed
                qsubInternalError(sMsg2, sMsg)
            Finally
                FormPP.Dispose()

                Try
                    Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If

        ModForm.qsubMoveCursor(alMoveCursorArray)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubInitialize()

        CBFontSize.Items.Clear()
        Dim n As Integer
        ' Font sizes 1 to 60 as text, with 1 selected.
        For n = 1 To 60
            CBFontSize.Items.Add(CStr(n))
        Next
        CBFontSize.Text = "1"

        DP1.Value = Date.Today
        LabelMaturedRecords.Text = ""

        ToolTip1.SetToolTip(CBQuickCalcs, " Click dropdown to calculate current, prior year quarter or yearly period. " & smFeed & " Selecting ""Quick Dates"" will return to current month and year. ")

        sThisYearQC = smDate.Substring(6, 4)
        Dim iQ As Integer = CInt(sThisYearQC)
        sLastYearQC = Format(iQ - 1, "0000")

        ' Order is fixed: 0 is "Quick Dates", 1–4 are this year's quarters, 5 is this year's 12
        ' months, 6–10 repeat these for last year, 11 is the current month and 12 is year-to-date.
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
            ' Sizes RTB2 so its bottom lines up with RTB1's. Example: RTB1 at top 10 with height
            ' 200 and RTB2 at top 40 gives RTB2 height 170, so both end at 210.
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()

            Call psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())
        End With

        Call psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        Call psubRefreshInput()                          'in invo module-specific
        ' ReDim without Preserve gives a new, empty array of imMaxFields + 1 slots. Values
        ' psubRefreshInput wrote into samRecord are therefore not kept; only the control states it
        ' set remain.
        ReDim samRecord(imMaxFields)

        samRecord(0) = " "

        Call psubSetLV1ColumnNames()     'choice-specific   *** this sets Lv1 widths

        Select Case smUSCchoice
            ' The discount-treatment choice appears only for choices 13 and 44, and not when VALREREL53
            ' is active.
            Case "13", "44"
                ' The discount-treatment group is shown only for choices 13 and 44 when VALREREL53
                ' is inactive. Otherwise it keeps its designer visibility.
                If bmVALREREL53IsActive = False Then
                    GroupBox2.Visible = True

                    Dim sMsg As String
                    With ToolTip1
                        sMsg = " Income: If checked, the Journal Voucher will treat " & smFeed
                        sMsg = sMsg & " Discount recognition as income and credit the Column H account. " & smFeed
                        sMsg = sMsg & " For more about this, see ""Discounts are"" in the documentation panel, above. "

                        .SetToolTip(GroupBox2, sMsg)
                        .SetToolTip(RB1, sMsg)
                        .SetToolTip(RB6, sMsg)
                    End With
                End If
        End Select

        ' Cost-basis accounting keeps the copy-row controls hidden.
        If bmCostBasisAccounting Then
            LabelCopyRow.Visible = False
            TboxCopyRow.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Web sessions get fixed defaults and column widths. Desktop sessions restore choices from the
    ''' presets file when it exists. Both paths set the copy row to 1.
    ''' </summary>
    Private Sub psubRefreshInput()
        If bmWeb Then
            samRecord(2) = "1"
            RB1.Checked = True
            TboxCopyRow.Text = "1"
            RB8.Checked = True
            RBPremiumIsMinus.Checked = True

            ' Widths for columns 0 to 9 only. Columns 10 to 12 keep their current widths.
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
        Else

            If IO.File.Exists(smVALRERELPresets) Then
                Try
                    ' Unpacks the first "Input Data" record. The flags read below come from
                    ' samRecord after this call.
                    modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))

                    mMenuRefresh.Enabled = True

                    ' Each flag equal to "F" selects the alternative button: RB6, RB9 or
                    ' RBPremiumIsPlus. Any other value, including blank, selects the default.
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
            TboxCopyRow.Text = "1"
        End If

    End Sub

    ''' <summary>
    ''' Headings give each column a letter and a formula using those letters. For example, B = H*L
    ''' is par times rate and C = D-B. Column 0 keeps its designer heading.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()
        ' Sets samRecord(14) to "1" and clears bFASBZERORATEOKAY every time the headings are set.
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False

        With ListView1
            .Columns.Item(1).Text = "B=Par Interest(H*L)"
            .Columns.Item(2).Text = "C=D-B"
            .Columns.Item(3).Text = "D=(G*L)"
            .Columns.Item(4).Text = "E=To Add To G"
            .Columns.Item(5).Text = "F=Added to G"
            .Columns.Item(6).Text = "G=Par+Compounded"
            .Columns.Item(7).Text = "H=Par"
            .Columns.Item(8).Text = "I=Code"
            .Columns.Item(9).Text = "J=Begin"
            .Columns.Item(10).Text = "K=Maturity"
            .Columns.Item(11).Text = "L=Rate"
            .Columns.Item(12).Text = ""
            ' Clears all rows so the grid starts empty under the new headings.
            ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)
        End With

        ' Report widths are recorded only while bIAmLoaded is False, with imRVWidthReportNumber
        ' set to 25 first.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 25
            Call modLVsubgetReportWidths(ListView1)
        End If

    End Sub


End Class
