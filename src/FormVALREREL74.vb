' Builds the menu bar and the first state of a form that shows schedule rows in a list view beside
' two rich-text documentation panels. psubMyMainMenu puts every menu into a scratch MainMenu and
' merges it into MainMenu1. Which Reports items it offers depends on
' ModDocVALREREL.bmVALREREL53IsActive and smUSCchoice. psubInitialize fills the controls, loads
' both panels, then calls psubRefreshInput and psubSetLV1ColumnNames in that order.
' psubRefreshInput sets the radio buttons from a presets file or from fixed defaults. samRecord
' holds the input fields that these steps share.
Option Strict Off
Option Explicit On
Imports System.IO
Partial Public Class FormVALREREL74
    Inherits MasterForm

    ''' <summary>
    ''' Four-digit year strings for the quick-date dropdown. The current year comes from characters
    ''' 7 to 10 of smDate, and the prior year is that number minus one, padded with Format "0000".
    ''' </summary>
    Dim sThisYearQC As String
    Dim sLastYearQC As String
    ''' <summary>
    ''' The calculator item is the only action item psubMyMainMenu creates already enabled. The
    ''' report, print and copy items start disabled.
    ''' </summary>
    Dim mMenuF5 As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Handed to ModForm.qsubMoveCursor after the print preferences dialog closes.
    ''' </summary>
    Dim alMoveCursorArray As ArrayList

    ''' <summary>
    ''' While False, psubSetLV1ColumnNames also loads the saved list view column widths.
    ''' </summary>
    Dim bIAmLoaded As Boolean

    ''' <summary>
    ''' The two NET report items have the same caption and handler. Both are added only when
    ''' VALREREL53 is active: the second goes in the first menu and the first goes in Reports. When
    ''' it is inactive, neither is shown.
    ''' </summary>
    Dim mMenuNETReport As System.Windows.Forms.MenuItem
    Dim mMenuNETReport2 As System.Windows.Forms.MenuItem
    Dim mMenuFP As System.Windows.Forms.MenuItem
    Dim mMenuF2 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Placeholder items keep these fields non-null when psubMyMainMenu does not replace them. That
    ''' happens for F8 when VALREREL53 is active, and for F11 unless the choice is 13, 40 or 44.
    ''' </summary>
    Dim mmenuF8 As New System.Windows.Forms.MenuItem("Assigned")
    Dim mmenuF11 As New System.Windows.Forms.MenuItem("Assigned")
    Dim mMenuF3 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' This code never puts this item in a menu. psubRefreshInput enables it after the presets file
    ''' is unpacked without error.
    ''' </summary>
    Dim mMenuRefresh As New MenuItem("Assigned")

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RB1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RB6 As System.Windows.Forms.RadioButton
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents RTB2 As System.Windows.Forms.RichTextBox

    Private Sub psubMyMainMenu()

        ' Menus are built in a separate MainMenu so MainMenu1 is cleared and merged only once, at
        ' the end.
        Dim mm1 As MainMenu = New MainMenu
        Dim MMEachMenu As Menu.MenuItemCollection = mm1.MenuItems
        ' Only the caption of the first ModForm menu is copied, not its items.
        MMEachMenu.Add(ModForm.MainMenu1.MenuItems(0).Text)

        mMenuNETReport = New MenuItem("Report - Accrual Basis &NET: Interest +/- Discount, Premium", _
                                 New EventHandler(AddressOf btnf8_Click))
        mMenuNETReport.Enabled = False

        mMenuNETReport2 = New MenuItem("Report - Accrual Basis &NET: Interest +/- Discount, Premium", _
                        New EventHandler(AddressOf btnf8_Click))
        mMenuNETReport2.Enabled = False

        ' Each Add appends a top-level menu, so the item at Count - 1 is always the one just
        ' added.
        Dim SMEach As Menu.MenuItemCollection = mm1.MenuItems(mm1.MenuItems.Count - 1).MenuItems

        ' The Excel entry and its separator are left out in web mode.
        If ModCustomer.bmWeb = False Then
            SMEach.Add("Open &Excel", New EventHandler(AddressOf btnf7_Click))
            SMEach.Add("-")
        End If
        SMEach.Add("P&rint Preferences", New EventHandler(AddressOf btnPrintPrefs_Click))
        SMEach.Add("-")

        mMenuFP = New MenuItem("Report - &Print, sort options for this screen", New EventHandler(AddressOf btnf2_Click))
        mMenuFP.Enabled = False
        SMEach.Add(mMenuFP)

        If ModDocVALREREL.bmVALREREL53IsActive = True Then
            SMEach.Add(mMenuNETReport2)
        End If
        SMEach.Add("-")
        mMenuF3 = New MenuItem("&Copy schedule", New EventHandler(AddressOf btnf3_Click))
        mMenuF3.Enabled = False
        SMEach.Add(mMenuF3)

        SMEach.Add("-")
        mMenuF5 = New MenuItem("Calculator - Enter a &bond to calculate", New EventHandler(AddressOf CalculateOneBond_Click))

        mMenuF5.Enabled = True
        SMEach.Add(mMenuF5)

        SMEach.Add("-")
        SMEach.Add("E&xit", New EventHandler(AddressOf btnEscape_Click))
        If ModCustomer.bmMarketing = True Then
            SMEach.Add("-")
            SMEach.Add("Marketing ....")
            SMEach.Add("&Marketing Screen", New EventHandler(AddressOf psubShowMarketing_click))
        End If
        SMEach = Nothing

        ' The Edit menu is the shared WBarEdit item, placed as a whole top-level menu.
        MMEachMenu.Add(WBarEdit)
        MMEachMenu.Add("&PasteExcel")
        mm1.MenuItems(mm1.MenuItems.Count - 1).MenuItems.Add("&Paste worksheet records", New EventHandler(AddressOf btnf6_Click))

        ' With VALREREL53 inactive, Reports gets the accounting list and print items, plus Graph
        ' for some choices. With it active, Reports gets the print item and the NET report.
        If ModDocVALREREL.bmVALREREL53IsActive = False Then
            MMEachMenu.Add("&Reports")
            SMEach = mm1.MenuItems(mm1.MenuItems.Count - 1).MenuItems

            mmenuF8 = New MenuItem("Report - &Accounting Reports List", New EventHandler(AddressOf btnf8_Click))
            mmenuF8.Enabled = False
            SMEach.Add(mmenuF8)

            mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", New EventHandler(AddressOf btnf2_Click))
            mMenuF2.Enabled = False
            SMEach.Add(mMenuF2)

            Select Case ModDocVALREREL.smUSCchoice
                Case "13", "40", "44"
                    SMEach.Add("-")
                    mmenuF11 = New MenuItem("&Graph", New EventHandler(AddressOf btnf11_Click))
                    mmenuF11.Enabled = False
                    SMEach.Add(mmenuF11)
            End Select

            SMEach = Nothing
        Else
            MMEachMenu.Add("&Reports")
            Dim SMEach2 As Menu.MenuItemCollection = mm1.MenuItems(mm1.MenuItems.Count - 1).MenuItems
            mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", New EventHandler(AddressOf btnf2_Click))
            mMenuF2.Enabled = False
            SMEach2.Add(mMenuF2)
            SMEach2.Add("-")
            SMEach2.Add(mMenuNETReport)
        End If

        MMEachMenu.Add("&View")
        Dim myMenuItems As Menu.MenuItemCollection = mm1.MenuItems(mm1.MenuItems.Count - 1).MenuItems
        myMenuItems.Add("&Font: Set display style and size", New EventHandler(AddressOf qsubmenuLVFontFamily_Click))

        Dim MMENUFonts As MenuItem = New MenuItem("Font: &Size only")
        ' The helper fills the submenu with font entries, and then its first entry is removed.
        pfunModColorGetViewMenuFonts(MMENUFonts)
        MMENUFonts.MenuItems.RemoveAt(0)
        myMenuItems.Add(MMENUFonts)

        MMEachMenu.Add("&Help")

        Dim mmHelp As Menu.MenuItemCollection = mm1.MenuItems(mm1.MenuItems.Count - 1).MenuItems
        mmHelp.Add(WBarHelpFiles)

        mmHelp.Add("-")
        mmHelp.Add("&Enlarge Help display", New EventHandler(AddressOf btnf1_Click))
        mmHelp.Add("-")

        ' The Prices, Email and Call entries appear only when a price page link is set. All three
        ' share one handler.
        If Trim(smPricePageLink) <> "" Then
            mmHelp.Add("&Prices", New EventHandler(AddressOf qsubAboutHelp_Click))
            mmHelp.Add("-")
            mmHelp.Add("&Email a question", New EventHandler(AddressOf qsubAboutHelp_Click))
            mmHelp.Add("-")
            mmHelp.Add("&Call us", New EventHandler(AddressOf qsubAboutHelp_Click))
            mmHelp.Add("-")
        End If

        mmHelp.Add(WBarAbout)
        mmHelp = Nothing
        MMEachMenu = Nothing

        ' The old menus are cleared first so the merge does not append a second copy of every
        ' menu.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(mm1)

    End Sub

    ''' <summary>
    ''' Opens print preferences between qsubLock and qsubUnLock. If imError is nonzero after
    ''' locking, the dialog is skipped, but the cursor is still moved and reset.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim pForm As Form = New FormPrintPrefs
            Try
                pForm.ShowDialog(Me)
            Catch exc As Exception
                ' The message combines the VB Err text and the full exception text so the internal
                ' error report shows both.
                Dim smExtraMsg As String = Err.Description & smFeed & smFeed & exc.ToString & smFeed
                Dim smMod As String = "An error occurred trying to open (or while operating within) module: " & pForm.Name & smFeed
                qsubInternalError(smMod, smExtraMsg)
            Finally
                pForm.Dispose()
                ' Any failure while refreshing or unlocking is swallowed so it cannot replace an
                ' exception from the dialog.
                Try
                    Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub psubInitialize()
        CBFontSize.Items.Clear()

        ' Font sizes 1 to 12 are stored as strings, with "1" selected.
        For N As Integer = 1 To 12
            CBFontSize.Items.Add(CStr(N))
        Next N
        CBFontSize.Text = "1"

        DP1.Value = Date.Today

        LabelMaturedRecords.Text = ""

        ToolTip1.SetToolTip(CBQuickCalcs, " Click dropdown to calculate current, prior year quarter or yearly period. " & smFeed _
         & " Selecting ""Quick Dates"" will return to current month and year. ")

        ' smDate must have at least 10 characters with a numeric year at offset 6. Otherwise
        ' Substring or CType throws.
        sThisYearQC = smDate.Substring(6, 4)
        Dim iThisYearQC As Integer = CType(sThisYearQC, Integer)
        sLastYearQC = Format(iThisYearQC - 1, "0000")

        ' The item order fixes each index: 0 is Quick Dates, 1 to 5 are this year's quarters and
        ' 12 months, 6 to 10 are last year's, and 11 and 12 are the current month and
        ' year-to-date.
        With CBQuickCalcs.Items
            CBQuickCalcs.Items.Clear()
            .Add("Quick Dates")
            .Add(sThisYearQC + "  Qtr 1")
            .Add(sThisYearQC + "  Qtr 2")
            .Add(sThisYearQC + "  Qtr 3")
            .Add(sThisYearQC + "  Qtr 4")
            .Add(sThisYearQC + "  12 months")
            .Add(sLastYearQC + "  Qtr 1")
            .Add(sLastYearQC + "  Qtr 2")
            .Add(sLastYearQC + "  Qtr 3")
            .Add(sLastYearQC + "  Qtr 4")
            .Add(sLastYearQC + "  12 months")
            .Add("Current month")
            .Add("Current Year-to-Date")
        End With

        LabelCopyRow.Visible = False
        TboxCopyRow.Visible = False

        With RTB2
            ' Ends RTB2 at RTB1's bottom edge. For example, RTB1 at top 10 with height 200 ends at
            ' 210; RTB2 at top 50 gets 200 - 40 = 160 and also ends at 210.
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()
        End With

        ModDocumentation.psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        psubRefreshInput()

        ' Resizes samRecord to imMaxFields + 1 elements and sets element 0 to a single space.
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "
        psubSetLV1ColumnNames()

        Select Case ModDocVALREREL.smUSCchoice
            Case "13", "44"
                ' The discount-as-income group is shown only for choices 13 and 44, and only when
                ' VALREREL53 is inactive.
                If ModDocVALREREL.bmVALREREL53IsActive = False Then
                    GroupBox2.Visible = True

                    With ToolTip1
                        Dim sT As String = " Income: If checked, the Journal Voucher will treat "
                        sT = sT & smFeed & " Discount recognition as income and credit the Column H account. "
                        sT = sT & smFeed & " For more about this, see ""Discounts are"" in the documentation panel, above. "

                        .SetToolTip(GroupBox2, sT)
                        .SetToolTip(RB1, sT)
                        .SetToolTip(RB6, sT)
                    End With
                End If
        End Select

        If bmCostBasisAccounting = True Then
            LabelCopyRow.Visible = False
            TboxCopyRow.Visible = False
        End If

    End Sub

    Private Sub psubRefreshInput()

        ' Web mode skips the presets file. It uses fixed radio defaults and sets pixel widths for
        ' list view columns 0 to 9.
        If bmWeb = True Then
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
        Else
            If File.Exists(ModDocVALREREL.smVALRERELPresets) = True Then
                Try
                    ' Only the first entry read under "Input Data" is unpacked.
                    modUnpack(CStr(modDataFunReadAnyFile(ModDocVALREREL.smVALRERELPresets, "Input Data")(0)))
                    mMenuRefresh.Enabled = True

                    ' Fields 3, 4 and 5 are flags. "F" selects RB6, RB9 and premium-plus; any
                    ' other value, including empty, selects RB1, RB8 and premium-minus.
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
                Catch
                End Try
            Else
                ' With no presets file, field 2 becomes "1" and RB1 is checked.
                samRecord(2) = "1"
                RB1.Checked = True
            End If
            TboxCopyRow.Text = "1"
        End If
    End Sub

    Private Sub psubSetLV1ColumnNames()
        ' Field 14 is set to "1" and the zero-rate flag is cleared each time the headers are
        ' reset.
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False
        With ListView1
            .Columns(2).Text = saFName(8)
            .Columns(4).Text = "P/D Balance"        'P/D balance
            .Columns(5).Text = "BookValue"          'book value
            .Columns(6).Text = sPrincipal

            ' Column 7 is titled EarnedInterest under cost basis accounting and CouponInterest
            ' otherwise.
            If bmCostBasisAccounting Then
                .Columns(7).Text = "EarnedInterest"
            Else
                .Columns(7).Text = "CouponInterest"
            End If

            .Columns(8).Text = sPurchase

            .Columns(9).Text = sMature        'maturity value

            .Columns(11).Text = sPD
        End With

        ' All list rows are removed through the invoke helper when the headers change.
        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)
        If bIAmLoaded = False Then
            ' Saved widths are requested as report number 1, and only before the form is marked
            ' loaded.
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If

    End Sub

    ''' <summary>
    ''' Header captions for columns 6, 8, 9 and 11 in psubSetLV1ColumnNames.
    ''' </summary>
    Private sPrincipal As String
    Private sPurchase As String
    Private sMature As String
    Private sPD As String

End Class
