Imports System.Data.OleDb
Imports System.IO
Imports System.Threading.Thread
Imports System.ComponentModel

Partial Public Class FormVALREREL84
    Inherits MasterForm

#Region " Windows Form Designer generated code "

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RB1 As System.Windows.Forms.RadioButton
#End Region

    Private sIndexFileName As String
    Private sThisYearQC, sLastYearQC As String
    Private mMenuF5 As MenuItem
    Private alMoveCursorArray As ArrayList
    Private bIAmLoaded As Boolean
    Private mMenuNETReport As New System.Windows.Forms.MenuItem
    Private mMenuNETReport2 As New System.Windows.Forms.MenuItem

    Private mMenuFP As New System.Windows.Forms.MenuItem
    Private mMenuF2 As New System.Windows.Forms.MenuItem
    Private mmenuF8 As New System.Windows.Forms.MenuItem
    Private mmenuF11 As New System.Windows.Forms.MenuItem
    Private mMenuF3 As New System.Windows.Forms.MenuItem
    Private mMenuRefresh As New System.Windows.Forms.MenuItem("Assigned")
    Private mMenuEltaLioDetail, mMenuEltaLioTotalsOnly As New System.Windows.Forms.MenuItem


    Private Sub psubMyMainMenu()

        Dim mnuMain As New MainMenu
        Dim mnuTop As System.Windows.Forms.Menu.MenuItemCollection = mnuMain.MenuItems
        Dim mnuBottom As System.Windows.Forms.Menu.MenuItemCollection

        '***************************************************************
        'FILE -----------------------------------------
        '***************************************************************
        mnuTop.Add(ModForm.MainMenu1.MenuItems.Item(0).Text)

        '-- get a hook into the menuitemcollection by the label, then add commands to it
        mnuBottom = mnuMain.MenuItems.Item(mnuMain.MenuItems.Count - 1).MenuItems
        mnuBottom.Add("Open &Excel", New System.EventHandler(AddressOf btnf7_Click))
        mnuBottom.Add("-")
        mnuBottom.Add("P&rint Preferences", New System.EventHandler(AddressOf btnPrintPrefs_Click))
        mnuBottom.Add("-")

        'All print options on indivdual form handled by SHIFT-F2 and top Custom Report menu
        mMenuFP = New MenuItem("Report - &Print, sort options for this screen", New System.EventHandler(AddressOf btnf2_Click))
        mMenuFP.Enabled = False
        mnuBottom.Add(mMenuFP)

        ' With VALREREL53 active, the report item is placed under File here and under Reports in the
        ' Else branch below.
        If bmVALREREL53IsActive Then
            mnuBottom.Add(mMenuNETReport2)
        End If

        mnuBottom.Add("-")

        mMenuF3 = New MenuItem("&Copy schedule", New System.EventHandler(AddressOf btnf3_Click))
        mMenuF3.Enabled = False
        mnuBottom.Add(mMenuF3)
        mnuBottom.Add("-")

        mMenuF5 = New MenuItem("Calc&ulator - Enter a record to calculate", New System.EventHandler(AddressOf CalculateOneBond_Click))
        mMenuF5.Enabled = True
        mnuBottom.Add(mMenuF5)
        mnuBottom.Add("-")

        mnuBottom.Add("E&xit", New System.EventHandler(AddressOf btnEscape_Click))

        '-- Marketing ....
        If bmMarketing Then

            '-- add the Marketing menus: Marketing, Enter Mkting, Preview, Print
            '-- if there are option specific menu items, add these here here subroutine pfunMyCustomMenu
            mnuBottom.Add("-")
            mnuBottom.Add("Marketing ....")
            mnuBottom.Add("&Marketing Screen", New System.EventHandler(AddressOf psubShowMarketing_click))
        End If

        mnuBottom = Nothing

        '***************************************************************
        'EDIT -----------------------------------------
        '***************************************************************
        mnuTop.Add(WBarEdit)

        'WORKSHEET EDIT -----------------------------------------
        mnuTop.Add("&PasteExcel")
        ' Each submenu hook takes the last top-level item, so it must come right after the
        ' matching mnuTop.Add.
        mnuBottom = mnuMain.MenuItems.Item(mnuMain.MenuItems.Count - 1).MenuItems
        mnuBottom.Add("&Paste worksheet records", New System.EventHandler(AddressOf btnf6_Click))


        '***************************************************************
        'REPORTS _______________________________________________________
        '***************************************************************
        If Not bmVALREREL53IsActive Then
            mnuTop.Add("&Reports")
            mnuBottom = mnuMain.MenuItems.Item(mnuMain.MenuItems.Count - 1).MenuItems

            mmenuF8 = New MenuItem("Report - &Accounting Reports List", New System.EventHandler(AddressOf btnf8_Click))
            mmenuF8.Enabled = False
            mnuBottom.Add(mmenuF8)

            mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", New System.EventHandler(AddressOf btnf2_Click))
            mMenuF2.Enabled = False
            mnuBottom.Add(mMenuF2)

            ' The EltaLio investor items are built only outside VALREREL53 and only for that client
            ' code. Otherwise both fields stay Nothing.
            Select Case sFASBClientCode
                Case "ELTALIO"
                    mnuBottom.Add("-")

                    mMenuEltaLioDetail = New MenuItem("EltaLio Investor Report - with &Detail", New System.EventHandler(AddressOf psubNerEraInvestorReportWithDetail_Click))
                    mMenuEltaLioTotalsOnly = New MenuItem("EltaLio Investor Report - &Totals only", New System.EventHandler(AddressOf psubNerEraInvestorReportTotalsOnly_Click))
                    mMenuEltaLioDetail.Enabled = False
                    mMenuEltaLioTotalsOnly.Enabled = False

                    mnuBottom.Add(mMenuEltaLioDetail)
                    mnuBottom.Add(mMenuEltaLioTotalsOnly)

            End Select

            Select Case (smUSCchoice)
                ' The Graph item exists only for choices 13, 40 and 44. For any other choice
                ' mmenuF11 stays Nothing.
                Case "13", "40", "44" '-- graph

                    mnuBottom.Add("-")

                    mmenuF11 = New MenuItem("&Graph", New System.EventHandler(AddressOf btnf11_Click))
                    mmenuF11.Enabled = False
                    mnuBottom.Add(mmenuF11)

            End Select

            mnuBottom = Nothing

        Else
            'replace with new one for u53
            mnuTop.Add("&Reports")
            mnuBottom = mnuMain.MenuItems.Item(mnuMain.MenuItems.Count - 1).MenuItems

            mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", New System.EventHandler(AddressOf btnf2_Click))
            mMenuF2.Enabled = False
            mnuBottom.Add(mMenuF2)

            mnuBottom.Add("-")

            mnuBottom.Add(mMenuNETReport)

        End If


        'VIEW -----------------------------------------
        '___________________________________________________________________________
        mnuTop.Add("&View")
        mnuBottom = mnuMain.MenuItems.Item(mnuMain.MenuItems.Count - 1).MenuItems

        '-- F O N T ---------------
        '-- font family
        mnuBottom.Add("&Font: Set display style and size", New System.EventHandler(AddressOf qsubmenuLVFontFamily_Click))

        '-- font size
        Dim mmenuFnt As New MenuItem("Font: &Size only")
        ' The filled submenu's first entry is the family item, and it is removed next because
        ' family has its own entry above. If this call adds nothing, RemoveAt(0) throws.
        ModColor.pfunModColorGetViewMenuFonts(mmenuFnt)
        '-- remove the default Family menu item
        mmenuFnt.MenuItems.RemoveAt(0)
        mnuBottom.Add(mmenuFnt)


        '***************************************************************
        'HELP -----------------------------------------
        '***************************************************************
        mnuTop.Add("&Help")
        mnuBottom = mnuMain.MenuItems.Item(mnuMain.MenuItems.Count - 1).MenuItems
        mnuBottom.Add(WBarHelpFiles)
        mnuBottom.Add("-")
        mnuBottom.Add("&Enlarge Help display", New System.EventHandler(AddressOf btnf1_Click))
        mnuBottom.Add("-")
        ' The three contact items appear only when a price link is set, and all of them share one
        ' handler.
        If Trim(smPricePageLink) <> "" Then

            '-- top right docking 
            mnuBottom.Add("&Prices", New System.EventHandler(AddressOf qsubAboutHelp_Click))
            mnuBottom.Add("-")
            mnuBottom.Add("&Email a question", New System.EventHandler(AddressOf qsubAboutHelp_Click))
            mnuBottom.Add("-")
            mnuBottom.Add("&Call us", New System.EventHandler(AddressOf qsubAboutHelp_Click))
            mnuBottom.Add("-")

        End If

        mnuBottom.Add(WBarAbout)

        mnuBottom = Nothing
        mnuTop = Nothing

        '-- merge and set main menu -------------------------------------------------------
        MainMenu1.MenuItems.Clear()
        ' Clearing first keeps repeated calls from stacking duplicate menus onto MainMenu1.
        MainMenu1.MergeMenu(mnuMain)

    End Sub

    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor
        qsubLock("P")
        ' The dialog opens only when the lock reports no error, so the unlock in Finally only
        ' pairs with a successful lock.
        If imError = 0 Then
            Dim NewForm As Form = New FormPrintPrefs()
            Try
                NewForm.ShowDialog(Me)
            Catch EXC As Exception
                Dim errString As String = Err.Description & smFeed & smFeed & EXC.ToString & smFeed
                Dim sPrompt As String = "An error occurred trying to open (or while operating within) module: " & NewForm.Name & smFeed
                qsubInternalError(sPrompt, errString)
            Finally : NewForm.Dispose() : Try : Refresh() : qsubUnLock("P") : Catch : End Try
            End Try
        End If
        ' This runs whether or not the dialog was shown, so the cursor is always moved back and
        ' reset.
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubInitialize()

        '-- per client          
        alEltaLioFiveLoanFeeKeys = New ArrayList
        alEltaLioFiveLoanFeeBalances = New ArrayList

        '-- VALREREL 80 specific variables
        '-- note: if any of these do not exist, they will be Nothing
        alVALREREL80InvestorSam = New ArrayList
        alVALREREL80InvestorRenewals = New ArrayList

        '-- other
        alExcelFileNamesAndSheets = New ArrayList
        Dim tmpAL As New ArrayList
        If bmVALREREL80isVALREREL82 Then
            '-- obtain the index file name
            '-- note sample text file in bin directory: ParamIndexFileName.txt
            tmpAL = modDataFunReadAnyFile("ParamIndexFileName.txt", "Index file name")
            ' Only the first line of the file is used. If the file yields nothing, sIndexFileName
            ' keeps its prior value.
            If tmpAL.Count > 0 Then sIndexFileName = CType(tmpAL.Item(0), String)
        End If

        'initialize components and form fields
        Dim ii As Integer

        CBFontSize.Items.Clear()
        ' Sizes are stored as the strings "1" through "12", and the default is "1".
        For ii = 1 To 12
            CBFontSize.Items.Add(CStr(ii))
        Next
        CBFontSize.Text = "1"

        DP1.Value = Date.Today
        LabelMaturedRecords.Text = ""

        Dim msgstring As String = " Click dropdown to calculate current, prior year quarter or yearly period. " &
            smFeed & " Selecting ""Quick Dates"" will return to current month and year. "

        ToolTip1.SetToolTip(CBQuickCalcs, msgstring)
        ' This takes four characters from position 6 as the year, so smDate must be at least 10
        ' characters with the year there. Otherwise Substring or CInt throws.
        sThisYearQC = smDate.Substring(6, 4)
        ii = CInt(sThisYearQC)
        ' "0000" keeps last year at four digits, matching the width of sThisYearQC.
        sLastYearQC = Format(ii - 1, "0000")

        CBQuickCalcs.Items.Clear()
        With CBQuickCalcs.Items
            ' The list order is fixed. Entry 0 is the reset item, entries 1 to 5 are this year's
            ' quarters and full year, entries 6 to 10 are last year's, and entries 11 and 12 are
            ' the current month and year-to-date.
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


        '-- go big  
        With RTB2
            '-- fill in the bottom richtextbox on the main screen showing formulas, which is actually a second smaller richtext box
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()  '.Visible = True hid behind RTB1 in ModDoc screen, so reorder is much better than .Visible = True
            psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())
        End With


        '-- fill in the documentation RTB1 the top richtextbox on the main screen
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        '-- reveal inputs and display previously selected values
        psubRefreshInput()

        ' ReDim without Preserve discards every earlier entry and leaves indices 0 through
        ' imMaxFields, so anything written to samRecord before this line is gone afterwards.
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "
        ' This must follow the ReDim above, because it writes samRecord(14) and a later ReDim
        ' would wipe that value.
        psubSetLV1ColumnNames()

        Select Case smUSCchoice
            Case "13", "44"
                ' The income tooltips apply only to choices 13 and 44 outside VALREREL53, even though
                ' GroupBox2 is hidden at the same time.
                If Not bmVALREREL53IsActive Then

                    'Screen for AM sheets that are shared with PM, do not confuse staff
                    GroupBox2.Visible = False

                    Dim tmpincstring = " Income: If checked, the Journal Voucher will treat " & smFeed
                    tmpincstring += " Discount recognition as income and credit the Column H account. " & smFeed
                    tmpincstring += " For more about this, see ""Discounts are"" in the documentation panel, above. "

                    ToolTip1.SetToolTip(GroupBox2, tmpincstring)
                    ToolTip1.SetToolTip(Me.RB1, tmpincstring)
                    ToolTip1.SetToolTip(Me.RB6, tmpincstring)

                End If
        End Select

        If bmCostBasisAccounting Then
            LabelCopyRow.Visible = False
            TboxCopyRow.Visible = False
        End If

    End Sub

    Private Sub psubRefreshInput()
        '-- fill in the variables with the presets  
        CBReconDisplay.Checked = False

        If File.Exists(ModDocVALREREL.smVALRERELPresets) Then
            Try
                ' Only the first record of the presets file is unpacked. Any exception in this
                ' block is swallowed, leaving the remaining controls as they were.
                modUnpack(modDataFunReadAnyFile(ModDocVALREREL.smVALRERELPresets, "Input Data")(0))


                '-- enable Refresh, as presets file has been saved
                mMenuRefresh.Enabled = True

                ' Only "F" selects RB6; any other value, including empty, selects RB1.
                If samRecord(3) = "F" Then
                    Me.RB6.Checked = True
                Else : Me.RB1.Checked = True
                End If

                ' Only "F" selects RB9; any other value selects RB8.
                If samRecord(4) = "F" Then
                    RB9.Checked = True
                Else : RB8.Checked = True
                End If

                ' Only "T" checks the box; any other value leaves it unchecked.
                If samRecord(6) = "T" Then
                    CBReconDisplay.Checked = True
                Else : CBReconDisplay.Checked = False
                End If


            Catch : End Try
        Else

            '-- fill in the variables with defaults
            samRecord(2) = "1"
            RB1.Checked = True
        End If
        TboxCopyRow.Text = "1"

    End Sub
    Private Sub psubSetLV1ColumnNames()
        samRecord(14) = "1"

        '-- PM screen has another column; do not let any zero rate loans 
        '-- be brought forward as the PM screen is the only place for them to be entered
        bFASBZERORATEOKAY = False

        If Not bmVALREREL80isVALREREL82 Then
            ' Column 7 must already exist in ListView1, or indexing it throws.
            ListView1.Columns.Item(7).Text = smVALREREL80BookValue
        End If

        '-- remove all ListView1 items
        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)

        '-- get column widths
        If Not bIAmLoaded Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If

    End Sub

End Class
