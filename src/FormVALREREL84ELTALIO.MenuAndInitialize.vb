' Builds the form's main menu, opens the print-preferences dialog, and sets up the form's controls
' and input state when the form starts. psubMyMainMenu assembles a fresh MainMenu whose content
' depends on bmVALREREL53IsActive, sFASBClientCode, smUSCchoice and smPricePageLink, then swaps it
' into MainMenu1. psubInitialize resets the shared lists and fills the combo boxes and rich text
' boxes. It then calls psubRefreshInput, resizes samRecord and calls psubSetLV1ColumnNames, in
' that order. samRecord is the record array shared by these routines, so later steps write into
' the array the earlier ones leave.
Imports System.Drawing.Printing
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Drawing.Layout
Imports PdfSharp.Pdf
Imports System
Imports System.IO
Imports System.Reflection
Imports RENLAVO.ModMasterFile
Imports RENLAVO.ModGlobals
Imports RENLAVO.ModListView
Imports RENLAVO.User32

Partial Public Class FormVALREREL84ELTALIO
    Inherits MasterForm

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RB1 As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Filled from ParamIndexFileName.txt in psubInitialize, and only when bmVALREREL80isVALREREL82
    ''' is set.
    ''' </summary>
    Private sIndexFileName As String
    ''' <summary>
    ''' Four-character years taken from smDate in psubInitialize, used to label the CBQuickCalcs
    ''' entries; sLastYearQC is one less, zero-padded.
    ''' </summary>
    Private sThisYearQC As String
    Private sLastYearQC As String
    Private mMenuF5 As MenuItem
    ''' <summary>
    ''' Passed to ModForm.qsubMoveCursor after the print-preferences dialog closes.
    ''' </summary>
    Private alMoveCursorArray As ArrayList
    ''' <summary>
    ''' While False, psubSetLV1ColumnNames also loads the report column widths; nothing in this file
    ''' sets it.
    ''' </summary>
    Private bIAmLoaded As Boolean
    ''' <summary>
    ''' Each of these is created with New so it is never Nothing, even where psubMyMainMenu skips
    ''' the branch that replaces it. mMenuNETReport and mMenuNETReport2 are only added to the menu
    ''' here; this file gives them no text or handler.
    ''' </summary>
    Private mMenuNETReport As New MenuItem
    Private mMenuNETReport2 As New MenuItem
    Private mMenuFP As New MenuItem
    Private mMenuF2 As New MenuItem
    Private mmenuF8 As New MenuItem
    Private mmenuF11 As New MenuItem
    Private mMenuF3 As New MenuItem
    Private mMenuRefresh As New MenuItem("Assigned")
    Private mMenuEltaLioDetail As New MenuItem
    Private mMenuEltaLioTotalsOnly As New MenuItem
    ''' <summary>
    ''' Builds the whole menu in a local MainMenu, then clears MainMenu1 and merges the new one in,
    ''' so calling it again rebuilds rather than appends. Each top-level group is filled through
    ''' MenuItems(Count - 1), which is the item just added. Groups are added in this order: File,
    ''' edit bar, PasteExcel, Reports, View, Help.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim miMain As MainMenu = New MainMenu
        Dim mnuS As Menu.MenuItemCollection = miMain.MenuItems

        ' Only the caption of the first item in ModForm's menu is copied; its submenu is rebuilt
        ' below.
        mnuS.Add(ModForm.MainMenu1.MenuItems(0).Text)             'add the file item


        With miMain.MenuItems(miMain.MenuItems.Count - 1).MenuItems
            'submenus of Header menu item "File"

            .Add("Open &Excel", New System.EventHandler(AddressOf btnF7_Click))
            .Add("-")

            'add the printer setup submenu item
            .Add("P&rint Preferences", New System.EventHandler(AddressOf btnPrintPrefs_Click))
            .Add("-")

            'add in this order: Print screen, Sort
            mMenuFP = New MenuItem("Report - &Print, sort options for this screen", New System.EventHandler(AddressOf btnF2_Click))
            mMenuFP.Enabled = False
            .Add(mMenuFP)

            If ModDocVALREREL.bmVALREREL53IsActive Then
                ' This is added only when VALREREL53 is active, and the item must already exist before
                ' this menu is built. The same holds for mMenuNETReport below.
                .Add(mMenuNETReport2)
            End If
            .Add("-")
            'add the duplicate schedule item 
            mMenuF3 = New MenuItem("&Copy schedule", New System.EventHandler(AddressOf btnF3_Click))
            mMenuF3.Enabled = False

            .Add(mMenuF3)
            .Add("-")

            ' Unlike the other F-key items built here, the calculator starts enabled.
            mMenuF5 = New MenuItem("Calc&ulator - Enter a record to calculate", New System.EventHandler(AddressOf CalculateOneBond_Click))    'F5  132.1  5/30/2007
            mMenuF5.Enabled = True

            .Add(mMenuF5)
            .Add("-")

            'add the Exit menu item
            .Add("E&xit", New System.EventHandler(AddressOf btnEscape_Click))
            If ModCustomer.bmMarketing Then
                .Add("-")
                ' A caption with no handler, set above the marketing entry below it as a heading.
                .Add("Marketing ....")
                .Add("&Marketing Screen", New System.EventHandler(AddressOf psubShowMarketing_click))
            End If
        End With

        mnuS.Add(WBarEdit)
        ' Adds the top-level item and, on the same line, its single submenu entry.
        mnuS.Add("&PasteExcel") : miMain.MenuItems(miMain.MenuItems.Count - 1).MenuItems.Add("&Paste worksheet records", New EventHandler(AddressOf btnF6_Click))

        ' The Reports menu has two layouts. Without VALREREL53 it holds the accounting list, the
        ' print screen, and optionally the EltaLio and Graph items. With VALREREL53 it holds only
        ' the print screen and mMenuNETReport.
        If Not ModDocVALREREL.bmVALREREL53IsActive Then
            mnuS.Add("&Reports")
            With miMain.MenuItems(miMain.MenuItems.Count - 1).MenuItems
                mmenuF8 = New MenuItem("Report - &Accounting Reports List", New System.EventHandler(AddressOf btnF8_Click))       'F8 is the Report List
                mmenuF8.Enabled = False
                .Add(mmenuF8)
                'add in this order: Print screen, Sort
                mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", New System.EventHandler(AddressOf btnF2_Click))
                mMenuF2.Enabled = False
                .Add(mMenuF2)
                ' The two investor-report items appear only for this client code, and both start
                ' disabled.
                If sFASBClientCode = "ELTALIO" Then
                    .Add("-")
                    mMenuEltaLioDetail = New MenuItem("EltaLio Investor Report - with &Detail", New System.EventHandler(AddressOf psubNerEraInvestorReportWithDetail_Click))
                    mMenuEltaLioTotalsOnly = New MenuItem("EltaLio Investor Report - &Totals only", New System.EventHandler(AddressOf psubNerEraInvestorReportTotalsOnly_Click))
                    mMenuEltaLioDetail.Enabled = False
                    mMenuEltaLioTotalsOnly.Enabled = False
                    .Add(mMenuEltaLioDetail)
                    .Add(mMenuEltaLioTotalsOnly)
                End If
                ' The Graph item is built only for these choices and only when VALREREL53 is inactive.
                ' Otherwise this routine does not set mmenuF11.
                Select Case smUSCchoice
                    Case "13", "40", "44"
                        .Add("-")
                        mmenuF11 = New MenuItem("&Graph", New EventHandler(AddressOf btnF11_Click))      '5/4/2011
                        mmenuF11.Enabled = False
                        .Add(mmenuF11)
                End Select
            End With
        Else
            mnuS.Add("&Reports")
            With miMain.MenuItems(miMain.MenuItems.Count - 1).MenuItems
                'add in this order: Print screen, Sort
                mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", New System.EventHandler(AddressOf btnF2_Click))
                mMenuF2.Enabled = False
                .Add(mMenuF2)
                .Add("-")
                .Add(mMenuNETReport)
            End With
        End If

        mnuS.Add("&View")
        With miMain.MenuItems(miMain.MenuItems.Count - 1).MenuItems
            .Add("&Font: Set display style and size", New System.EventHandler(AddressOf qsubmenuLVFontFamily_Click))
            ' pfunModColorGetViewMenuFonts fills this item's submenu, and its first entry is then
            ' dropped. The call therefore has to leave at least one entry, or RemoveAt(0) throws.
            Dim mMenuFontSize As New MenuItem("Font: &Size only")              '6/26/06
            Call pfunModColorGetViewMenuFonts(mMenuFontSize)   'load the Font:Size selections 6/26/06 6/25/06
            mMenuFontSize.MenuItems.RemoveAt(0)          'remove the listheader #0; it's not text.; 9/15/04  6/26/06
            .Add(mMenuFontSize)                                        'add the fontsize item
        End With

        mnuS.Add("&Help")
        With miMain.MenuItems(miMain.MenuItems.Count - 1).MenuItems
            .Add(WBarHelpFiles)
            .Add("-")
            .Add("&Enlarge Help display", New System.EventHandler(AddressOf btnF1_Click))      'F1
            .Add("-")

            ' The Prices, Email and Call entries all share qsubAboutHelp_Click, and they appear
            ' only when smPricePageLink has non-blank text.
            If Not Trim$(smPricePageLink) = "" Then
                .Add("&Prices", New System.EventHandler(AddressOf qsubAboutHelp_Click))
                .Add("-")
                .Add("&Email a question", New System.EventHandler(AddressOf qsubAboutHelp_Click))
                .Add("-")
                .Add("&Call us", New System.EventHandler(AddressOf qsubAboutHelp_Click))
                .Add("-")
            End If
            .Add(WBarAbout)
        End With

        ' Clearing before merging stops items from earlier builds from staying next to the new
        ' ones.
        MainMenu1.MenuItems.Clear()                 'remove the old window menu
        MainMenu1.MergeMenu(miMain)                 'add the new window menu

    End Sub
    ''' <summary>
    ''' Shows FormPrintPrefs modally. The dialog opens only when imError is 0 after qsubLock("P").
    ''' </summary>
    Private Sub psubPrintPrefs()            '4/21/06
        Me.Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim FormPrintPrefs As Form = New FormPrintPrefs
            Try
                FormPrintPrefs.ShowDialog(Me)
            Catch muError As Exception
                ' Any exception from opening or running the dialog is reported through
                ' qsubInternalError rather than passed on.
                Call qsubInternalError("An error occurred trying to open (or while operating within) module: " & FormPrintPrefs.Name & smFeed, Err.Description & smFeed & smFeed & muError.ToString & smFeed)
            Finally
                FormPrintPrefs.Dispose()
                ' Runs in Finally, so the lock is released even when ShowDialog throws. Errors
                ' from the refresh or the unlock are ignored.
                Try : Me.Refresh() : qsubUnLock("P") : Catch : End Try
            End Try
        End If
        ' Runs whether or not the dialog opened.
        Call ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default               'set the cursor back to normal

    End Sub
    Private Sub psubInitialize()

        ' Fresh lists on every initialize, so nothing from an earlier load of the form carries
        ' over.
        alEltaLioFiveLoanFeeKeys = New ArrayList
        alEltaLioFiveLoanFeeBalances = New ArrayList
        alVALREREL80InvestorSam = New ArrayList
        alVALREREL80InvestorRenewals = New ArrayList
        alExcelFileNamesAndSheets = New ArrayList
        Dim alFileRecord As New ArrayList
        ' sIndexFileName is set only for VALREREL82 and only when the file returns a line. Otherwise it
        ' keeps its prior value.
        If ModFASBClients.bmVALREREL80isVALREREL82 Then
            alFileRecord = modDataFunReadAnyFile("ParamIndexFileName.txt", "Index file name")  'read the index file name
            If alFileRecord.Count > 0 Then
                sIndexFileName = alFileRecord(0)
            End If
        End If
        '6/15/2011
        '5/4/2011
        Me.CBFontSize.Items.Clear()
        ' The font-size dropdown offers "1" through "12" as text, and "1" is selected to start.
        For X As Integer = 1 To 12                            'specify the font size items for the dropdown screen list
            Me.CBFontSize.Items.Add(CStr(X))
        Next
        Me.CBFontSize.Text = "1"                          'set the font size to 1

        '7/22/2008
        Me.DP1.Value = Date.Today                        'set the color calendar date to the user's computer
        Me.LabelMaturedRecords.Text = ""
        Me.ToolTip1.SetToolTip(Me.CBQuickCalcs, " Click dropdown to calculate current, prior year quarter or yearly period. " & smFeed & " Selecting ""Quick Dates"" will return to current month and year. ") '5/20/09
        ' smDate must have at least ten characters, with digits at positions 6 to 9, or Substring
        ' or CInt throws. Those four characters are taken as the current year.
        sThisYearQC = smDate.Substring(6, 4)                   'from the string for running month, extract the year
        Dim iLast As Integer = CInt(sThisYearQC)
        ' The "0000" format keeps four digits, so a year of 0999 gives "0998".
        sLastYearQC = Format(iLast - 1, "0000")
        Me.CBQuickCalcs.Items.Clear()
        ' Thirteen entries in a fixed order. Index 0 is "Quick Dates", 1 to 5 are this year's
        ' quarters and 12 months, 6 to 10 are last year's, then Current month and Current
        ' Year-to-Date. Each label has two spaces after the year.
        With CBQuickCalcs.Items
            '3/16/10
            .Add("Quick Dates")                             '3/16/10
            .Add(sThisYearQC & "  Qtr 1")                   '7/3/09
            .Add(sThisYearQC & "  Qtr 2")                   '7/3/09
            .Add(sThisYearQC & "  Qtr 3")                   '7/3/09
            .Add(sThisYearQC & "  Qtr 4")                   '7/3/09
            .Add(sThisYearQC & "  12 months")
            .Add(sLastYearQC & "  Qtr 1")                   '7/3/09
            .Add(sLastYearQC & "  Qtr 2")                   '7/3/09
            .Add(sLastYearQC & "  Qtr 3")                   '7/3/09
            .Add(sLastYearQC & "  Qtr 4")                   '7/3/09
            .Add(sLastYearQC & "  12 months")
            .Add("Current month")
            .Add("Current Year-to-Date")
        End With

        Me.LabelCopyRow.Visible = False                 '5/20/09
        Me.TboxCopyRow.Visible = False                  '5/20/09
        With RTB2                                       '7/23/08
            ' Makes RTB2's bottom edge match RTB1's. For example, RTB1 at Top 10 with Height 200
            ' and RTB2 at Top 50 gives RTB2 a Height of 160, so both end at 210. BringToFront
            ' keeps RTB2 drawn over RTB1.
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)    '4/18/09
            .BringToFront()                                 '4/18/09
        End With
        psubModDocCreateRichTextBox(Me.RTB2, True, pfunRTB2TextOnOpening)          'show the current information in the APR text box 7/23/08    4/18/09
        psubModDocCreateRichTextBox(Me.RTB1, True, pfunRTB1Text())                 'show the Debt Management documentation 7/23/08    4/18/09
        ' Sets the radio buttons and the recon check box from presets, and it writes into
        ' samRecord before the array is reallocated on the next line.
        Call psubRefreshInput()           'load the Input fields from presets.txt, else set defaults
        ' ReDim without Preserve creates a new array of imMaxFields + 1 empty entries. Values
        ' psubRefreshInput wrote into samRecord do not carry over, but the control states it set
        ' do. imMaxFields must be at least 14 for psubSetLV1ColumnNames.
        ReDim samRecord(imMaxFields)      '5/20/09
        samRecord(0) = " "
        Call psubSetLV1ColumnNames()
        ' For choices 13 and 44 without VALREREL53, GroupBox2 is hidden. The same income tooltip
        ' is still attached to it and to RB1 and RB6.
        Select Case smUSCchoice
            Case "13", "44"
                If Not bmVALREREL53IsActive Then
                    GroupBox2.Visible = False      '5/20/09
                    With Me.ToolTip1
                        Dim ts1 As String = " Income: If checked, the Journal Voucher will treat "
                        ts1 &= smFeed & " Discount recognition as income and credit the Column H account. " & smFeed
                        ts1 &= " For more about this, see ""Discounts are"" in the documentation panel, above. "
                        .SetToolTip(Me.GroupBox2, ts1)
                        .SetToolTip(Me.RB1, ts1)
                        .SetToolTip(Me.RB6, ts1)
                    End With
                End If
        End Select
        If bmCostBasisAccounting Then  '5/20/09
            Me.LabelCopyRow.Visible = False        '5/20/09
            Me.TboxCopyRow.Visible = False         '5/20/09
        End If
    End Sub
    ''' <summary>
    ''' Reads only the first line of the presets file and unpacks it into samRecord. Field 3 picks
    ''' RB6 or RB1, field 4 picks RB9 or RB8, and field 6 sets CBReconDisplay.
    ''' </summary>
    Private Sub psubRefreshInput()          'load the Input fields from presets.txt, else set defaults

        '7/27/2008
        CBReconDisplay.Checked = False                  '2/15/2010
        If File.Exists(smVALRERELPresets) Then               '3/16/10
            Dim alInputData As ArrayList
            ' An empty file makes alInputData(0) throw. The empty Catch then leaves the controls
            ' as set up to that point.
            Try
                alInputData = modDataFunReadAnyFile(smVALRERELPresets, "Input Data")
                modUnpack(alInputData(0))         'put the saved data in the record array
                mMenuRefresh.Enabled = True
                ' Only "F" picks RB6; any other value, including Nothing, picks RB1. Field 4
                ' follows the same rule.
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
                If samRecord(6) = "T" Then
                    CBReconDisplay.Checked = True               '2/15/2010
                Else
                    CBReconDisplay.Checked = False              '2/15/2010
                End If

            Catch
            End Try
        Else
            ' Without a presets file, this default is written into whatever samRecord already
            ' holds, so it must already have at least three entries.
            samRecord(2) = "1"                  'set the effective interest method code to interest algorithm
            Me.RB1.Checked = True               'set the effective interest method code to interest algorithm

        End If
        ' Set on both paths, so the copy-row box always starts at "1".
        Me.TboxCopyRow.Text = "1"
    End Sub
    ''' <summary>
    ''' Besides naming columns, this resets samRecord(14) and bFASBZERORATEOKAY and empties
    ''' ListView1. ListView1 must already have at least eight columns for the Columns(7) assignment.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()
        samRecord(14) = "1"

        '4/9/2010
        '10/20/2009
        '9/28/2009
        bFASBZERORATEOKAY = False         '6/10/2010
        With ListView1
            ' Column 7 takes the book-value caption except in the VALREREL82 case, where its
            ' existing header is left unchanged.
            If Not bmVALREREL80isVALREREL82 Then      '1/10/2016
                .Columns(7).Text = smVALREREL80BookValue  '6/22/2010
            End If
            Call ModInvokeListViewItemsClear(ListView1)           'clear the list box of items  5/6/10  3/29/2010
        End With
        ' Report widths are loaded with report number 1 only while bIAmLoaded is False.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 1                                         '2/1/09
            Call modLVsubgetReportWidths(ListView1)                      '2/1/09
        End If
    End Sub
End Class
