' Builds the form's own main menu, runs the print-preferences dialog and prepares the controls
' when the form starts. psubMyMainMenu assembles a fresh MainMenu and merges it into MainMenu1,
' keeping field references to report items that it adds disabled. psubInitialize resets the
' investor and Excel lists, fills the font-size and quick-date combos and the help panels. It then
' calls psubRefreshInput to load saved presets into samRecord and the option buttons, resizes
' samRecord, and ends with psubSetLV1ColumnNames.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class FormVALREREL80
    Inherits MasterForm
#Region " Windows Forms Designer generated code "

    ''' <summary>
    ''' Report heading text, set only in VALREREL82 mode and only when the parameter file returns at
    ''' least one item.
    ''' </summary>
    Private sIndexFileName As String
    ''' <summary>
    ''' Four-digit current and prior year strings that label the quick-date choices.
    ''' </summary>
    Private sThisYearQC As String, sLastYearQC As String

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RB1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RB6 As System.Windows.Forms.RadioButton
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Private mMenuF5 As System.Windows.Forms.MenuItem


#End Region


    ''' <summary>
    ''' Passed to ModForm.qsubMoveCursor after the print-preferences dialog closes.
    ''' </summary>
    Private alMoveCursorArray As ArrayList
    ''' <summary>
    ''' While False, psubSetLV1ColumnNames also loads the report widths.
    ''' </summary>
    Private bIAmLoaded As Boolean

    ''' <summary>
    ''' These NET report items get no text or handler here; mMenuNETReport2 goes into the File menu
    ''' and mMenuNETReport into Reports, both only when bmVALREREL53IsActive is True.
    ''' </summary>
    Private mMenuNETReport As New System.Windows.Forms.MenuItem
    Private mMenuNETReport2 As New System.Windows.Forms.MenuItem

    ''' <summary>
    ''' psubMyMainMenu replaces most of these; mmenuF11 and the two EltaLio items are replaced only
    ''' when their conditions hold, otherwise they stay as the unattached instances created here, so
    ''' they are never Nothing.
    ''' </summary>
    Private mMenuFP As New System.Windows.Forms.MenuItem
    Private mMenuF2 As New System.Windows.Forms.MenuItem
    Private mmenuF8 As New System.Windows.Forms.MenuItem
    Private mmenuF11 As New System.Windows.Forms.MenuItem
    Private mMenuF3 As New System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Enabled by psubRefreshInput once the presets file unpacks without error.
    ''' </summary>
    Private mMenuRefresh As New System.Windows.Forms.MenuItem("Assigned")
    Private mMenuEltaLioDetail As New System.Windows.Forms.MenuItem
    Private mMenuEltaLioTotalsOnly As New System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Builds every top-level menu into a new MainMenu, then swaps it into MainMenu1; the order of
    ''' Add calls fixes the order the user sees.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim mMainMenuCustomized As New System.Windows.Forms.MainMenu()

        With mMainMenuCustomized.MenuItems
            ' Only the text of the existing first menu is copied; its sub-items are rebuilt below.
            .Add(ModForm.MainMenu1.MenuItems(0).Text)   'Keep the File menu from original

            ' .Count - 1 addresses the menu that was just added, a pattern repeated for each
            ' top-level menu.
            With .Item(.Count - 1).MenuItems
                .Add("Open &Excel", AddressOf btnf7_Click)
                .Add("-")
                .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
                .Add("-")

                ' Starts disabled; the same handler is also bound to mMenuF2 in the Reports menu.
                mMenuFP = New MenuItem("Report - &Print, sort options for this screen", New EventHandler(AddressOf btnf2_Click))
                mMenuFP.Enabled = False
                .Add(mMenuFP)

                If bmVALREREL53IsActive = True Then
                    .Add(mMenuNETReport2)
                End If

                .Add("-")
                mMenuF3 = New MenuItem("&Copy schedule", New EventHandler(AddressOf btnf3_Click))
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                .Add("-")
                mMenuF5 = New MenuItem("Calc&ulator - Enter a record to calculate", New EventHandler(AddressOf CalculateOneBond_Click))
                mMenuF5.Enabled = True
                .Add(mMenuF5)

                .Add("-")
                .Add("E&xit", AddressOf btnEscape_Click)

                ' Add marketing screen to menu
                If bmMarketing = True Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", New System.EventHandler(AddressOf psubShowMarketing_click))
                End If
            End With
            .Add(WBarEdit)
            .Add("&PasteExcel")
            .Item(.Count - 1).MenuItems.Add("&Paste worksheet records", New EventHandler(AddressOf btnf6_Click))
            ' In NET mode the Reports menu holds only the print item and mMenuNETReport, so
            ' mmenuF8, the EltaLio items and mmenuF11 keep their field-initializer instances.
            If bmVALREREL53IsActive = False Then
                .Add("&Reports")
                With .Item(.Count - 1).MenuItems

                    ' binding accounnting reports
                    mmenuF8 = New MenuItem("Report - &Accounting Reports List", New EventHandler(AddressOf btnf8_Click))
                    mmenuF8.Enabled = False
                    .Add(mmenuF8)

                    ' Report of row display.  Non-binding; for status.
                    mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", New EventHandler(AddressOf btnf2_Click))
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)

                    ' Exact string match on the client code, so another spelling or casing adds no
                    ' EltaLio items.
                    If sFASBClientCode = "ELTALIO" Then
                        .Add("-")
                        mMenuEltaLioDetail = New MenuItem("EltaLio Investor Report - with &Detail", New System.EventHandler(AddressOf psubNerEraInvestorReportWithDetail_Click))
                        mMenuEltaLioTotalsOnly = New MenuItem("EltaLio Investor Report - &Totals only", New System.EventHandler(AddressOf psubNerEraInvestorReportTotalsOnly_Click))
                        mMenuEltaLioDetail.Enabled = False
                        mMenuEltaLioTotalsOnly.Enabled = False
                        .Add(mMenuEltaLioDetail)
                        .Add(mMenuEltaLioTotalsOnly)
                    End If
                    ' The Graph item is added only for choices 13, 40 and 44.
                    Select Case smUSCchoice
                        Case "13", "40", "44"
                            .Add("-")
                            mmenuF11 = New MenuItem("&Graph", New EventHandler(AddressOf btnf11_Click))
                            mmenuF11.Enabled = False
                            .Add(mmenuF11)
                    End Select
                End With
            Else
                'with FP and net reports ... last one is always for NET 
                .Add("&Reports")
                With .Item(.Count - 1).MenuItems

                    ' Report of row display.  Non-binding; for status.
                    mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", New EventHandler(AddressOf btnf2_Click))
                    mMenuF2.Enabled = False
                    .Add(mMenuF2)
                    .Add("-")
                    .Add(mMenuNETReport)
                End With
            End If

            .Add("&View")
            With .Item(.Count - 1).MenuItems
                .Add("&Font: Set display style and size", New EventHandler(AddressOf qsubmenuLVFontFamily_Click))
                ' The helper fills this submenu, then its first entry is removed before it is
                ' attached.
                Dim MenuItem As New MenuItem("Font: &Size only")
                pfunModColorGetViewMenuFonts(MenuItem)
                MenuItem.MenuItems.RemoveAt(0)
                .Add(MenuItem)
            End With

            .Add("&Help")
            With .Item(.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", AddressOf btnF1_Click)
                .Add("-")
                ' The three contact items appear only when the price page link is not blank after
                ' Trim, and all share one handler.
                If Trim(moddata.smPricePageLink) <> "" Then
                    .Add("&Prices", New System.EventHandler(AddressOf Me.qsubAboutHelp_Click))
                    .Add("-")
                    .Add("&Email a question", New System.EventHandler(AddressOf Me.qsubAboutHelp_Click))
                    .Add("-")
                    .Add("&Call us", New System.EventHandler(AddressOf Me.qsubAboutHelp_Click))
                    .Add("-")
                End If
                .Add(WBarAbout)
            End With
        End With
        ' Clearing first keeps the original items from mixing with the customized ones during the
        ' merge.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(mMainMenuCustomized)
    End Sub


    ''' <summary>
    ''' Shows FormPrintPrefs modally under a wait cursor, but only if qsubLock("P") leaves imError
    ''' at 0.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor

        Call qsubLock("P")
        If moddata.imError = 0 Then
            Dim dlgPrefs As Form = New FormPrintPrefs()
            Try
                dlgPrefs.ShowDialog(Me)

            Catch ex As Exception
                ' Combines the VB Err description with the full exception text for the
                ' internal-error report.
                Dim sPriorErr As String = Err.Description & moddata.smFeed & moddata.smFeed & ex.ToString & moddata.smFeed
                Dim sMsg As String = "An error occurred trying to open (or while operating within) module: " & dlgPrefs.Name & moddata.smFeed
                qsubInternalError(sMsg, sPriorErr)
            Finally
                ' Disposal and unlock run on every path through the dialog; any error from refresh
                ' or unlock is swallowed.
                dlgPrefs.Dispose()
                Try
                    Call Me.Refresh()
                    Call qsubUnLock("P")
                Catch
                End Try

            End Try
        End If
        ' Runs whether or not the dialog was shown, so the cursor is always restored.
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' One-time setup of lists, combos and help panels; psubRefreshInput must run before the ReDim
    ''' of samRecord and psubSetLV1ColumnNames.
    ''' </summary>
    Private Sub psubInitialize()
        alVALREREL80InvestorSam = New ArrayList
        alVALREREL80InvestorRenewals = New ArrayList

        alExcelFileNamesAndSheets = New ArrayList

        Dim alParams As New ArrayList
        ' alParam will contain the params from the file name, 
        ' each item will be short just like original params read from menu list

        ' Get index file name for adding to reports heading
        If bmVALREREL80isVALREREL82 = True Then

            ' The first item read becomes the index file name; an empty result leaves it
            ' unchanged.
            alParams = ModData.modDataFunReadAnyFile("ParamIndexFileName.txt", "Index file name")
            If alParams.Count > 0 Then
                sIndexFileName = alParams.Item(0)
            End If

        End If

        Me.CBFontSize.Items.Clear()
        ' Font sizes 1 through 12 as strings, with "1" selected below.
        For imcounter As Integer = 1 To 12
            Me.CBFontSize.Items.Add(CStr(imcounter))
        Next

        Me.CBFontSize.Text = "1"

        Me.DP1.Value = System.DateTime.Today


        LabelMaturedRecords.Text = ""
        ' Calculate quick dates
        ToolTip1.SetToolTip(CBQuickCalcs, " Click dropdown to calculate current, prior year quarter or yearly period. " & moddata.smFeed & " Selecting ""Quick Dates"" will return to current month and year. ")
        ' Four characters from index 6 of smDate are taken as the year; CInt throws if they are
        ' not digits.
        sThisYearQC = moddata.smDate.Substring(6, 4)
        Dim iLast As Integer = CInt(sThisYearQC)
        ' Format pads to four digits, so a year of 0100 gives "0099".
        sLastYearQC = Format(iLast - 1, "0000")

        ' Index 0 is "Quick Dates", 1–5 are this year, 6–10 last year, then current month and
        ' year-to-date.
        CBQuickCalcs.Items.Clear()
        With Me.CBQuickCalcs.Items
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

        With Me.RTB2
            'Me.Screen Help control, display it, and size it to the screen help area
            .Height = Me.RTB1.Height - (Me.RTB2.Top - Me.RTB1.Top)

            .BringToFront()

            ModDocumentation.psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())
        End With

        ' Set rich text boxes
        Call ModDocumentation.psubModDocCreateRichTextBox(Me.RTB1, True, pfunRTB1Text())

        ' initialize the input records and the file begining with large file list 

        Call psubRefreshInput()

        ' ReDim without Preserve resizes to imMaxFields + 1 slots and clears every element,
        ' including values psubRefreshInput unpacked; the option buttons it set keep their state.
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "

        Call psubSetLV1ColumnNames()

        ' For choices 13 and 44 outside NET mode the group is hidden, though its tooltips are
        ' still set.
        Select Case smUSCchoice
            Case "13", "44"
                If Not bmVALREREL53IsActive Then
                    GroupBox2.Visible = False
                    With Me.ToolTip1
                        Const ss As String = " Income: If checked, the Journal Voucher will treat "
                        Dim sTemp As String = ss & moddata.smFeed
                        sTemp = sTemp & " Discount recognition as income and credit the Column H account. " & moddata.smFeed
                        sTemp = sTemp & " For more about this, see ""Discounts are"" in the documentation panel, above. "
                        .SetToolTip(Me.GroupBox2, sTemp)
                        .SetToolTip(Me.RB1, sTemp)
                        .SetToolTip(Me.RB6, sTemp)
                    End With
                End If
        End Select


        If bmCostBasisAccounting = True Then
            LabelCopyRow.Visible = False
            TboxCopyRow.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Loads the first line of the presets file into samRecord and mirrors fields 3, 4 and 6 onto
    ''' the controls; with no file it selects RB1 and sets field 2 to "1".
    ''' </summary>
    Private Sub psubRefreshInput()
        CBReconDisplay.Checked = False
        If File.Exists(smVALRERELPresets) Then
            Try
                ' Index 0 on an empty read throws, and the Catch below swallows it, leaving the
                ' controls partly set.
                Call modUnpack(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0))
                mMenuRefresh.Enabled = True

                ' Field 3 "F" selects RB6 and field 4 "F" selects RB9; any other value, blank
                ' included, selects RB1 or RB8.
                If samRecord(3) = "F" Then
                    Me.RB6.Checked = True
                Else
                    Me.RB1.Checked = True
                End If
                If samRecord(4) = "F" Then
                    Me.RB9.Checked = True
                Else
                    Me.RB8.Checked = True
                End If

                If samRecord(6) = "T" Then
                    Me.CBReconDisplay.Checked = True
                Else
                    Me.CBReconDisplay.Checked = False
                End If
            Catch
                ' ignore
            End Try
        Else
            samRecord(2) = "1"
            Me.RB1.Checked = True

        End If
        ' The copy row resets to 1 whether or not presets were loaded.
        Me.TboxCopyRow.Text = "1"

    End Sub

    ''' <summary>
    ''' Sets ListView1 headings, resets field 14 and the zero-rate flag, and clears the rows.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()
        ' Set column headers 
        Me.ListView1.Columns(5).Text = "Book Value"
        Me.ListView1.Columns(6).Text = smVALREREL80FaceValue
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False

        ' Column 7 is relabelled only outside VALREREL82 mode.
        If bmVALREREL80isVALREREL82 = False Then Me.ListView1.Columns(7).Text = smVALREREL80BookValue

        ModInvokeDelegates.ModInvokeListViewItemsClear(Me.ListView1)

        ' Report widths are loaded only before the form is marked loaded.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 1
            Call modLVsubgetReportWidths(ListView1)
        End If
    End Sub
End Class
