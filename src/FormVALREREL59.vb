' Imports pasted worksheet rows for bonds, checks them, fills ListView1 and writes a change
' summary into RTB2. psubMyMainMenu builds the form's menu, and psubInitialize sets up the
' controls and loads presets through psubRefreshInput. psubFillListViewForBonds then reads
' alPastedArray, the dChanges counters and the samRecord fields. The menu must be built before
' psubRefreshInput runs, because that routine enables mMenuRefresh.
Imports System.IO

Partial Public Class FormVALREREL59
    Inherits MasterForm

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView

    ''' <summary>
    ''' Holds six slots, 0 to 5. The summary reports slot 1 as paydown count, 2 as paydown amount, 3
    ''' as rate changes, 4 as maturity changes and 5 as new fees. Slot 0 is never reported.
    ''' </summary>
    Private dChanges(5) As Double

    'THIS CODE WRITTEN 6/17/2001
    Private iEndingFiscalMonth As Integer
    Private bShowQuarterlyTotals As Boolean
    ''' <summary>
    ''' Evaluated once, when the form instance is created, so later changes to the path, choice or
    ''' company number are not picked up. For example, choice "12" and company 3 give
    ''' "VALREREL-12More-3Presets.txt" under the path.
    ''' </summary>
    Private sQuarterFile As String = smVALRERELFilePath & "VALREREL-" & smUSCchoice & "More-" & imCompanyNumber & "Presets.txt" ' as FormVALREREL71 names it
    Private iSkipRows As Integer
    Private bCanTheyCopytoNextMonthExcel As Boolean

    Private alExcelNextMonthOut As ArrayList
    Private sScheduleTotalLines As String
    Private iAmScheduleTotalLines As Integer

    Private sRTB2 As String
    Private alPastedArray As ArrayList
    Private sWasDate As String
    ''' <summary>
    ''' Starts True and is copied into bImportWasOkay at the start of each fill.
    ''' </summary>
    Private bTheyPasted As Boolean = True

    Private sCalcDate As String
    Private bUseYield As Boolean
    Private iAmImportErrorCount As Integer

    Private alMoveCursorArray As ArrayList

    Private mMenuF2 As MenuItem
    Private mMenuF3 As MenuItem
    Private mMenuRefresh As MenuItem

    ''' <summary>
    ''' Builds a new menu tree and merges it into MainMenu1. References to Print, Copy and Refresh
    ''' are kept in fields so they can be enabled later, since all three start disabled.
    ''' </summary>
    Private Sub psubMyMainMenu()
        'start with a new main menu
        Dim oNewMainMenu As New MainMenu

        Dim mnuMenuItems As Menu.MenuItemCollection
        Dim m2 As Menu.MenuItemCollection

        mnuMenuItems = oNewMainMenu.MenuItems
        ' The first top-level caption is taken from the first menu of ModForm.MainMenu1.
        mnuMenuItems.Add(ModForm.MainMenu1.MenuItems(0).Text)
        With oNewMainMenu.MenuItems(oNewMainMenu.MenuItems.Count - 1).MenuItems
            .Add("Open &Excel", New EventHandler(AddressOf Me.btnf7_Click))
            .Add("-")
            .Add("P&rint Preferences", New EventHandler(AddressOf Me.btnPrintPrefs_Click))
            .Add("-")
            mMenuF2 = New MenuItem("Print &Schedule", New EventHandler(AddressOf Me.btnf2_Click))
            mMenuF2.Enabled = False
            .Add(mMenuF2)
            .Add("-")
            mMenuF3 = New MenuItem("&Copy Schedule", New EventHandler(AddressOf Me.btnf3_Click))
            mMenuF3.Enabled = False
            .Add(mMenuF3)
            mMenuRefresh = New MenuItem("Refresh &Input data", New EventHandler(AddressOf Me.InputRefresh_Click))
            mMenuRefresh.Enabled = False
            .Add(mMenuRefresh)
            .Add("E&xit", New EventHandler(AddressOf Me.btnEscape_Click))
            If bmMarketing Then
                .Add("-")
                .Add("Marketing ....")
                .Add("&Marketing Screen", New EventHandler(AddressOf Me.psubShowMarketing_click))
            End If
        End With

        mnuMenuItems.Add(WBarEdit)
        mnuMenuItems.Add("&PasteExcel")
        With oNewMainMenu.MenuItems(oNewMainMenu.MenuItems.Count - 1).MenuItems
            .Add("&Paste worksheet", New EventHandler(AddressOf Me.btnf6_Click))
        End With

        mnuMenuItems.Add("&View")

        m2 = oNewMainMenu.MenuItems(oNewMainMenu.MenuItems.Count - 1).MenuItems

        m2.Add("&Font: Set display style and size", New EventHandler(AddressOf qsubmenuLVFontFamily_Click))
        Dim mFontSizes As New MenuItem("Font: &Size only")
        ModColor.pfunModColorGetViewMenuFonts(mFontSizes)
        ' Drops the first entry that the shared font-size builder adds, leaving only the size
        ' choices.
        mFontSizes.MenuItems.RemoveAt(0)
        m2.Add(mFontSizes)
        m2.Add("-")
        m2.Add("&Blank rows for schedule", New EventHandler(AddressOf Me.iSkiprows_Click))

        mnuMenuItems.Add("&Help")
        With oNewMainMenu.MenuItems(oNewMainMenu.MenuItems.Count - 1).MenuItems
            .Add(WBarHelpFiles)
            .Add("-")
            .Add("&Enlarge Help display", New EventHandler(AddressOf Me.btnf1_Click))
            .Add("-")
            .Add(WBarAbout)
        End With

        ' Cleared first so that merging does not append a second copy of every item.
        MainMenu1.MenuItems.Clear()

        'this is a landmine:
        MainMenu1.MergeMenu(oNewMainMenu)
    End Sub

    ''' <summary>
    ''' Opens the print preferences dialog only when the "P" lock succeeds, meaning imError stays 0.
    ''' The cursor reposition and reset run either way.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim oForm As System.Windows.Forms.Form
            oForm = New FormPrintPrefs
            Try
                oForm.ShowDialog(Me)
            Catch ex As Exception
                Dim sMsg As String
                Dim sProcedureName As String
                sMsg = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                ' oForm.Name is read after the dialog has failed, so the report names the form
                ' that raised the error.
                sProcedureName = "An error occurred trying to open (or while operating within) module: " & oForm.Name & smFeed
                Call qsubInternalError(sProcedureName, sMsg)
            Finally
                ' Dispose runs on success and failure alike. Errors from the refresh or unlock
                ' that follow are swallowed, so cleanup cannot raise a second error.
                oForm.Dispose()
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If
        Call ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fills the font-size box with 1 to 12 and shows "1", sets the date picker to today, then
    ''' stacks RTB2 and GroupBoxTotals within RTB1's height before loading the input presets.
    ''' </summary>
    Private Sub psubInitialize()

        CBFontSize.Items.Clear()
        Dim iTemp As Integer
        For iTemp = 1 To 12
            CBFontSize.Items.Add(CStr(iTemp))
        Next
        CBFontSize.Text = "1"
        DP1.Value = Date.Today

        With RTB2
            ' Leaves room for the totals box. For example, an RTB1 height of 400 and a group
            ' height of 100 give RTB2 a height of 296, and the group then sits 2 pixels below
            ' RTB2.
            .Height = RTB1.Height - (GroupBoxTotals.Height + 4)
            .BringToFront()
        End With
        Call ModDocumentation.psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())

        With GroupBoxTotals
            .Left = RTB2.Left
            .Top = RTB2.Location.Y + RTB2.Height + 2
            .BringToFront()
        End With
        Call ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
        Call psubRefreshInput()
        ReDim samRecord(imMaxFields)
        samRecord(0) = " " 'this is necessary only for testing...
        Call psubSetLV1ColumnNames()

    End Sub
    Private Sub psubSetOutRowColumns()

    End Sub
    Private Sub psubSetRow2Only()

    End Sub
    ''' <summary>
    ''' Unpacks the first entry of the presets file when it exists. Otherwise, record fields 2 and 3
    ''' default to "1" and "2". Field 2 then becomes the copy-row text.
    ''' </summary>
    Private Sub psubRefreshInput()

        If File.Exists(smVALRERELPresets) Then
            Try
                Call modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                mMenuRefresh.Enabled = True
            Catch
            End Try
        Else
            samRecord(2) = "1"
            samRecord(3) = "2"
        End If
        TboxCopyRow.Text = samRecord(2)

        CB1.Checked = True
        bShowQuarterlyTotals = True
        Dim alQuarter As ArrayList
        alQuarter = New ArrayList
        ' Defaults are set before the quarter file is read, so a missing or short file leaves a
        ' 12-month fiscal year, quarterly totals on and no skipped rows.
        iEndingFiscalMonth = 12
        iSkipRows = 0
        Try
            alQuarter = modDataFunReadAnyFile(sQuarterFile, "Input Data")
            If alQuarter.Count > 0 Then
                ' Entry 0 "F" turns quarterly totals off, and any other value keeps them on.
                ' Entries 1 to 3 are the ending fiscal month, the jump-to flag ("T" means on) and
                ' the blank-row count. Each entry falls back to its default when it cannot be
                ' parsed.
                If CStr(alQuarter(0)) = "F" Then
                    CB1.Checked = False
                    bShowQuarterlyTotals = False
                End If
            End If
            If alQuarter.Count > 1 Then
                Try
                    iEndingFiscalMonth = CInt(alQuarter(1))
                Catch
                    iEndingFiscalMonth = 12
                End Try
            End If

            If alQuarter.Count > 2 Then
                Try
                    If CStr(alQuarter(2)) = "T" Then
                        CBJumpTo.Checked = True
                    Else
                        CBJumpTo.Checked = False
                    End If
                Catch
                    CBJumpTo.Checked = False
                End Try
            End If

            If alQuarter.Count > 3 Then
                Try
                    iSkipRows = CInt(alQuarter(3))
                Catch
                    iSkipRows = 0
                End Try
            End If
        Catch
        End Try
        CBFiscalMonth.Text = CStr(iEndingFiscalMonth)
    End Sub
    ''' <summary>
    ''' Resets all per-run totals and flags, then checks the pasted rows and either fills the list
    ''' view or lists the errors. The summary is written to RTB2 at the end, whatever the outcome.
    ''' </summary>
    Private Sub psubFillListViewForBonds()

        Cursor = Cursors.WaitCursor

        Me.TboxCopyRow.Text = "1"

        ' Begin and end update bracket every list view change so it redraws once. The end call is
        ' reached on every path because Exit For only leaves the loop.
        Call ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        alExcelNextMonthOut = New ArrayList
        Dim iBlankRowsForCopying As Integer = 0
        Dim bImportWasOkay As Boolean = bTheyPasted
        alGraph = New ArrayList
        Dim lvItemTopRow As New ListViewItem
        sRTB2 = ""
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0
        bCanTheyCopytoNextMonthExcel = False
        bUseYield = False
        Dim bYieldChoice As Boolean = smUSCchoice = "12"

        iAmImportErrorCount = 0

        'Loop Through listview items to find all values - sum them and put values in Listview...
        Dim iRowCount As Integer
        Dim ri As Integer
        Dim sLastDate As String

        Dim sImportedDate As String
        If sCalcDate <> "" Then
            'sCalcDate was set prior to 2.6.0 code...
        End If

        ' At least two pasted rows are needed, because the check starts at index 1.
        If alPastedArray.Count > 1 Then 'these values wil probably be in a different order, when other schedules are addesd and other are removed...
            'this is the top row at which we are looking at what is in SamRecord...
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
            sWasDate = sCalcDate

            ListView1.Columns(3).Text = modfunGetAlphaMonthTickYear(sCalcDate)

            sRTB2 = "Imported Rows count: " & alPastedArray.Count & smFeed

            ' The loop runs only for row 1, so Exit For here just skips adding the error row.
            For ri = 1 To 1
                If pfunIsSamRecordOkayForBonds(ri, CStr(alPastedArray(ri))) Then
                    'CodeCopied from WinForm1 _pfunIsSamRecordOkayForBonds
                    sRTB2 &= "   Rate changes, count: " & Format(dChanges(3), "#0") & smFeed
                    sRTB2 &= "   Maturity date changes, count: " & Format(dChanges(4), "#0") & smFeed
                    sRTB2 &= "   New fees, count: " & Format(dChanges(5), "#0") & smFeed
                    sRTB2 &= "   Paydowns, count: " & Format(dChanges(1), "#0") & smFeed
                    sRTB2 &= "   Paydowns, amount: " & Format(dChanges(2), "#,##0.00") & smFeed
                    Call psubFillListView()

                    ' The created-row count is reported only when more than 5 rows exist.
                    If ListView1.Items.Count > 5 Then
                        sRTB2 &= "Rows created count: " & ListView1.Items.Count & smFeed
                    End If
                    sRTB2 &= "(click ""View"" on top row to increase/decrease monthly ""Blank rows"")" & smFeed
                Else
                    ' More than 99 import errors stops the run with a red, bold message instead of
                    ' the "Errors" placeholder row.
                    If iAmImportErrorCount > 99 Then
                        Call qsubImportErrorCountExceeded(99)
                        sRTB2 &= CStr(cmRed) & CStr(cmBold) & "ERROR COUNT EXCEEDED" & smFeed
                        sRTB2 &= "Please fix problem and import again." & smFeed
                        Exit For
                    End If
                    sRTB2 &= smFeed
                    Dim lvItem As New ListViewItem("Errors - see above")
                    Call ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                End If
            Next
        Else
            sRTB2 = "Insufficient number of rows imported." & smFeed
        End If

        Call ModDocumentation.psubModDocCreateRichTextBox(RTB2, True, sRTB2)
        Call ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        Cursor = Cursors.Default

    End Sub

End Class
