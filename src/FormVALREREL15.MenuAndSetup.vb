' Builds this form's menu bar, runs the print-preferences dialog, asks the user for the "SubTotals
' Only" display option and the journal posting level, and prepares the form's controls. Both
' options live in sJVChoice and bAlwaysDoTotalsOnly. psubGetJVOption reads them from a per-company
' file and psubSetJVOption writes them back together. psubInitialize calls the reader first, then
' loads presets through psubRefreshInput, builds the ListView1 columns, and finally calls
' psubSetLV1ColumnNames, which names the month column and seeds amCF from DP1. When the posting
' level changes after a schedule exists, psubAskJVOption feeds the saved rows back through psubF6.
Imports System.Math

Partial Public Class FormVALREREL15
    Inherits MasterForm

    '   Charity Contribution and Passage of Time
    Private bAlwaysDoTotalsOnly As Boolean              '  selected by user and, possibly stored in data file. Not altered by Preparers panel.
    ''' <summary>
    ''' Holds "1" to "4", the option number picked in psubAskJVOption; it is the first line of the
    ''' JV settings file.
    ''' </summary>
    Private sJVChoice As String                         '  selected by user and, possibly stored in data file. Not altered by Preparers panel.
    ''' <summary>
    ''' The company number is part of the name, so each company keeps its own settings file; as a
    ''' field initializer it is evaluated when the form is constructed.
    ''' </summary>
    Private sJVFileName As String = "JVFileChoices15-" & ModCustomer.imCompanyNumber & ".txt"

    Private mMenuF5 As MenuItem                             '   New MenuItem: F5 - Calculate one time period and schedule

    ''' <summary>
    ''' Passed to ModForm.qsubMoveCursor after the print-preferences dialog closes.
    ''' </summary>
    Private alMoveCursorArray As ArrayList
    ''' <summary>
    ''' Replaced with an empty list before a posting-level change re-runs psubF6.
    ''' </summary>
    Private alPass1Interest As ArrayList                '   First pass calculations.

    ''' <summary>
    ''' Reset to 0 before a posting-level change re-runs psubF6.
    ''' </summary>
    Private iSecondPeriodMonths As Integer              '   Length in months of the subperiod, beyond the first whole year
    Private iCalcCounter As Integer

    ''' <summary>
    ''' While False, psubSetLV1ColumnNames recomputes report widths; psubAskJVOption clears it
    ''' briefly while resetting CBFontSize.
    ''' </summary>
    Private bIAmLoaded As Boolean
    ''' <summary>
    ''' Rows handed to psubF6; on a re-run it is refilled from alReDoArray.
    ''' </summary>
    Private alPastedArray As ArrayList

    Private mMenuF2 As MenuItem             '   Report
    Private mMenuF3 As MenuItem             '   Copy
    ''' <summary>
    ''' A non-empty value, together with rows in alReDoArray, is what psubAskJVOption takes as "a
    ''' schedule exists".
    ''' </summary>
    Private sWasDate As String              '   first user selected date.
    ''' <summary>
    ''' Emptied after its rows are moved into alPastedArray for a re-run.
    ''' </summary>
    Private alReDoArray As ArrayList
    ''' <summary>
    ''' Stays True except during the psubF6 call that psubAskJVOption makes to re-run.
    ''' </summary>
    Private bTheyPasted As Boolean = True
    ''' <summary>
    ''' Expected in MM/dd/yyyy form, because psubSetLV1ColumnNames cuts the month and year out by
    ''' fixed positions.
    ''' </summary>
    Private sCalcDate As String

    ''' <summary>
    ''' Enabled only when psubRefreshInput manages to unpack the presets file.
    ''' </summary>
    Dim mMenuRefresh As New MenuItem("Assigned")

    Dim mMenuF6 As MenuItem

    '==========================================================================================
    '

#Region "- Define Form Controls -"

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView

    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents RTB2 As System.Windows.Forms.RichTextBox

#End Region

    '=========================================================================================
    '================================ MENU AND PREFERENCES ===================================
    '=========================================================================================

#Region "--------- Menu and Preferences ---------"


    ''' <summary>
    ''' Builds a complete new menu and then merges it into MainMenu1, replacing what was there.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim NewMainMenu As New System.Windows.Forms.MainMenu     '   GRAY MENU NEW
        With NewMainMenu.MenuItems

            'TEXT ------------------------------------------------------------------------------------------------
            .Add(ModForm.MainMenu1.MenuItems(0).Text)
            ' MenuItems(Count - 1) is the top-level item just added, so the entries below become
            ' its dropdown.
            With NewMainMenu.MenuItems(NewMainMenu.MenuItems.Count - 1).MenuItems
                '--------------------------------------------------------------------------------------------------
                .Add("Open &Excel", AddressOf btnf7_Click)
                .Add("-")
                .Add("&Print Preferences", AddressOf btnPrintPrefs_Click)
                .Add("-")

                ' Reports and Copy schedule start disabled.
                mMenuF2 = New MenuItem("&Reports", New System.EventHandler(AddressOf btnf2_Click))
                mMenuF2.Enabled = False
                .Add(mMenuF2)

                mMenuF3 = New MenuItem("&Copy schedule", New System.EventHandler(AddressOf btnf3_Click))
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                .Add("-")

                mMenuF6 = New MenuItem("Set &Journal posting debit, credit level", New System.EventHandler(AddressOf SetJVChoice_Click))
                mMenuF6.Enabled = True
                .Add(mMenuF6)
                .Add("-")

                .Add("Set S&ubTotals Only display option", AddressOf SetTotalsOnly_Click)
                .Add("-")

                ' The Calculator entry stays reachable even when nothing has been imported.
                mMenuF5 = New MenuItem("Calculator - Enter &data, view amortization schedule", New System.EventHandler(AddressOf CalculateOneRecord_Click))
                mMenuF5.Enabled = True
                .Add(mMenuF5)

                .Add("-")

                .Add("E&xit", AddressOf btnEscape_Click)

                '   Marketing
                If bmMarketing = True Then
                    '   add Line
                    .Add("-")

                    '   add marketing MenuItem
                    .Add("Marketing ....")

                    '   add sub menu items
                    .Add("&Marketing Screen", New System.EventHandler(AddressOf psubShowMarketing_click))
                End If

            End With


            '--------------------------------------------------------------------------------------------------
            .Add(WBarEdit)

            '--------------------------------------------------------------------------------------------------
            .Add("&PasteExcel")
            ' Same pattern: the entries go under the "&PasteExcel" item just added.
            With NewMainMenu.MenuItems(NewMainMenu.MenuItems.Count - 1).MenuItems
                '--------------------------------------------------------------------------------------------------
                .Add("&Paste worksheet records", AddressOf btnf6_Click)
            End With

            '--------------------------------------------------------------------------------------------------
            .Add("&View")
            ' The entries go under the "&View" item just added.
            With NewMainMenu.MenuItems(NewMainMenu.MenuItems.Count - 1).MenuItems
                '--------------------------------------------------------------------------------------------------
                .Add("&Font: Set display style and size", New System.EventHandler(AddressOf qsubmenuLVFontFamily_Click))

                Dim xMenuItem As New MenuItem("Font: &Size only")
                ' The helper fills xMenuItem with the font-size entries; the first of these is
                ' then removed.
                ModColor.pfunModColorGetViewMenuFonts(xMenuItem)
                xMenuItem.MenuItems.RemoveAt(0)
                .Add(xMenuItem)

            End With

            '--------------------------------------------------------------------------------------------------
            .Add("&Help")
            'CAPTION --------------------------------------------------------------------------------------------
            With NewMainMenu.MenuItems(NewMainMenu.MenuItems.Count - 1).MenuItems
                '--------------------------------------------------------------------------------------------------
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", New System.EventHandler(AddressOf btnf1_Click))
                .Add("-")

                ' Prices, Email and Call appear only when a price link is configured, and all
                ' three share one click handler.
                If Trim(smPricePageLink) <> "" Then
                    .Add("&Prices", New System.EventHandler(AddressOf qsubAboutHelp_Click))
                    .Add("-")

                    .Add("&Email a question", New System.EventHandler(AddressOf qsubAboutHelp_Click))
                    .Add("-")

                    .Add("&Call us", New System.EventHandler(AddressOf qsubAboutHelp_Click))
                    .Add("-")

                End If

                .Add(WBarAbout)
            End With

            ' Clearing before the merge keeps repeated rebuilds from duplicating entries.
            MainMenu1.MenuItems.Clear()
            MainMenu1.MergeMenu(NewMainMenu)


        End With
    End Sub

    ''' <summary>
    ''' The dialog opens only if locking "P" left imError at 0; the cursor is restored either way.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim frmPP As Form = New FormPrintPrefs

            Try
                frmPP.ShowDialog(Me)

            Catch ex As Exception
                ' Err.Description and the full exception text both go into the internal-error
                ' report.
                Dim sErrorMessage As String = Err.Description & smFeed & smFeed & ex.ToString() & smFeed
                Dim sErrorTitle As String = "An error occurred trying to open (or while operating within) module: " & frmPP.Name & smFeed

                qsubInternalError(sErrorTitle, sErrorMessage)

            Finally
                ' The dialog is disposed even after an error; Refresh and the unlock are in their
                ' own Try, so a failure there is swallowed.
                frmPP.Dispose()
                Try
                    Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If
        ' Runs whether or not the dialog was shown.
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

#End Region

    '========================================================================================
    '=================================== Setup ==============================================
    '========================================================================================

    Private Sub psubAskTotalsOnlyOption(icount As Integer)
        ' The counts only add warnings. For example, 30,000 adds the efficiency note, while
        ' 300,000 adds both that note and the red caution block, which needs more than 250,000.
        Dim sMessage As String = smFeed
        If icount > 25000 Then
            sMessage &= "Imported records count is " & Format(icount, "#,##0") & smFeed
            sMessage &= "When importing a large number of records, the system operates more efficiently when set to " & Chr(34) & "SubTotals Only" & Chr(34) & "." & smFeed
            sMessage &= cmItalic & cmFont08 & "    The " & Chr(34) & "SubTotals Only" & Chr(34) & " setting can also be found and changed on the File menu dropdown." & smFeed
            sMessage &= cmItalic & cmFont08 & "    Cancel button applies to this dialog.  Any import in progress will continue under the current setting." & smFeed
            sMessage &= smFeed
            If icount > 250000 Then
                sMessage &= cmBold & cmRed & "Caution:" & smFeed
                sMessage &= "Importing more than 200,000 records without using " & Chr(34) & "SubTotals Only" & Chr(34) & " could, depending upon your system resources, the number of records imported and other factors, lead to computer memory issues." & smFeed
                sMessage &= smFeed
            End If
        End If
        sMessage &= "The current " & Chr(34) & "SubTotals Only" & Chr(34) & " setting is:"

        If bAlwaysDoTotalsOnly Then
            sMessage &= "     Yes" & smFeed
        Else
            sMessage &= "     No" & smFeed
        End If

        sMessage &= smFeed
        sMessage &= "Yes = General ledger SubTotal Rows only." & smFeed
        sMessage &= "      Records will not be displayed (a shorter list, faster to produce)." & smFeed
        sMessage &= "      Minimizes or eliminates computer memory issues for very large files." & smFeed
        sMessage &= "      All records will be accounted for.  They just won't clutter the list with rows and rows of detail." & smFeed
        sMessage &= "      The system will still display the first record on the first row." & smFeed
        sMessage &= "      Auditing purposes:  Set this value to " & Chr(34) & "No" & Chr(34) & ", then import a single worksheet or copy/paste selected rows." & smFeed
        sMessage &= "           You'll be able to view these records and display a detail schedule for any of them." & smFeed
        sMessage &= smFeed
        sMessage &= "No = Display all records and general ledger SubTotal rows." & smFeed
        sMessage &= smFeed
        sMessage &= "Please select a choice." & smFeed
        ' With a count of 0, a note says the choice takes effect on the next import.
        If icount = 0 Then
            sMessage &= cmItalic & cmFont08 & "    A new choice will be applicable for the next import." & smFeed
        Else
            '   do nothing
        End If
        ' The answer is "Y", "N" or "C"; "C" leaves everything unchanged.
        Dim sAnswer As String = qfunMsgBox(sMessage & qfunPadForBiggerMsgBox(400), "Display options", "YNC", "C", "")

        Select Case sAnswer
            Case "C"
                Exit Sub
            Case "Y"
                ' Only a real change saves the settings and rebuilds the RTB1 documentation, so
                ' re-selecting the current value does nothing.
                If bAlwaysDoTotalsOnly = True Then
                    '   already yes
                Else
                    bAlwaysDoTotalsOnly = True
                    ' psubSetJVOption writes both settings, so sJVChoice is saved again with its
                    ' current value.
                    psubSetJVOption()

                    '   The choice changes the documentation.
                    ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
                End If

            Case "N"
                If bAlwaysDoTotalsOnly = True Then
                    bAlwaysDoTotalsOnly = False
                    psubSetJVOption()
                    ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())
                Else
                    '   Already say No
                End If

        End Select

    End Sub

    '   Charity TimePassage
    Private Sub psubAskJVOption()
        ' The message lists the four posting levels in the same order as alFormOptionArray below,
        ' so option position n matches choice n.
        Dim sMessage As String = "Set Debit and Credit creation level for Journal Voucher and posting file " & smFeed
        sMessage &= "Current level is " & sJVChoice & smFeed
        sMessage &= smFeed
        Dim sMsgPart1 As String = "1 = Create Debit at SD level.  Create Credit at SC level."
        sMessage &= sMsgPart1 & smFeed
        sMessage &= "       Postings are at the SubTotal level.  Creates fewest number of transactions." & smFeed

        sMessage &= "Note:  The following choices are not recommended when importing thousands of records because the number of individual posting transactions will be significant:" & smFeed

        Dim sMsgPart2 As String = "2 = Create a Debit for each record.  Create Credit at SC level."
        sMessage &= sMsgPart2 & smFeed

        Dim sMsgPart3 As String = "3 = Create Debit at SD level.  Create a Credit for each record."
        sMessage &= sMsgPart3 & smFeed

        Dim sMsgPart4 As String = "4 = Create a Debit for each record.  Create a Credit for each record."
        sMessage &= sMsgPart4 & smFeed

        sMessage &= "     Creates the most number of posting transactions, two for each record." & smFeed

        sMessage &= smFeed
        '   Do not change the order!
        sMessage &= cmChar & "Transaction count" & cmChar & "150" & cmChar & "Display" & cmChar & "10"

        ' Each entry is a short label, cmChar, and the option text; the four entries map to
        ' choices 1 to 4 in order.
        alFormOptionArray = New ArrayList
        alFormOptionArray.Add("Fewest" & cmChar & sMsgPart1)
        alFormOptionArray.Add("More" & cmChar & sMsgPart2)
        alFormOptionArray.Add("More" & cmChar & sMsgPart3)
        alFormOptionArray.Add("Most" & cmChar & sMsgPart4)
        Dim sHoldJV As String = sJVChoice
        ' An answer of "C" means cancel; otherwise the selection is read from smHelpDescription.
        Dim sAnswer As String = ModForm.qfunOptionBox(Me, sMessage, mMenuF6.Text.Replace("&", ""),
                                                      "C",
                                                      "C", "", True)
        Refresh()
        ' Cleared right after the box closes, and cleared again on exit.
        alFormOptionArray = New ArrayList

        If sAnswer <> "C" Then
            Try
                ' The number is taken as zero-based and one is added, so "0" becomes choice "1"
                ' and "3" becomes "4"; a non-numeric value restores the previous choice.
                Dim iNum1 As Integer = CInt(smHelpDescription)
                iNum1 += 1
                sJVChoice = CStr(iNum1)
            Catch
                sJVChoice = sHoldJV
            End Try

            ' A real change is saved; if a schedule was already built, it is recalculated at once,
            ' because the posting level changes its outcome.
            If sJVChoice <> sHoldJV Then
                psubSetJVOption()
                '   This setting could easily change the outcome of the schedule, so if the schedule has been created, quickly redo it.
                If sWasDate <> "" AndAlso alReDoArray.Count > 0 Then
                    '   turn off checking
                    bIAmLoaded = False
                    ' Done while bIAmLoaded is False, so checking stays off during the reset.
                    CBFontSize.Text = "1"       ' Resets List view font size to 1.

                    '   Length in months of the subperiod, beyond the first whole year
                    iSecondPeriodMonths = 0

                    '   Initialize array for first pass of interest calculations
                    alPass1Interest = New ArrayList

                    '   resume checking
                    bIAmLoaded = True

                    ' The saved rows move into alPastedArray, and alReDoArray starts empty for
                    ' psubF6 to refill.
                    alPastedArray = New ArrayList
                    alPastedArray.AddRange(alReDoArray)
                    alReDoArray = New ArrayList
                    ' psubF6 runs with bTheyPasted False, and the flag goes back to True
                    ' afterward.
                    bTheyPasted = False

                    psubF6()
                    bTheyPasted = True

                End If
            End If
        End If
        alFormOptionArray = New ArrayList
    End Sub

    '   Charity Contribution
    Private Sub psubGetJVOption()
        ' These defaults ("1" and not totals-only) remain if the file cannot be read.
        sJVChoice = "1"     'create two lines.  Debit and Credit.  One each.
        Dim alpassedinfo As New ArrayList

        '  selected by user and, possibly stored in data file. Not altered by Preparers panel.
        bAlwaysDoTotalsOnly = False

        Try
            alpassedinfo = modDataFunReadAnyFileNew(sJVFileName, "Journal Voucher Display")
            ' An empty result is given defaults so the indexing below has elements.
            If alpassedinfo.Count = 0 Then
                alpassedinfo.Add("1")   'Contribution per
                alpassedinfo.Add("1")   'AlwaysDoTotalsOnly
            End If
            ' The first line is taken as the posting level without any check on its range.
            sJVChoice = CStr(alpassedinfo(0))

            '   Do not put into an array, there are other ways in which the array can not have the second element.
            Try
                ' Only a second line of exactly "2" turns totals-only on; any other value, or no
                ' second line, leaves it off. The inner Try keeps a bad element from discarding
                ' the choice already read.
                If alpassedinfo.Count > 1 Then

                    If CStr(alpassedinfo(1)) = "2" Then
                        bAlwaysDoTotalsOnly = True
                    Else
                        bAlwaysDoTotalsOnly = False
                    End If

                End If
            Catch ex As Exception
            End Try

        Catch
            '   Quiet fail
        End Try


    End Sub

    ''' <summary>
    ''' Writes two lines, the level and then "1" or "2" for totals-only, matching what
    ''' psubGetJVOption reads. Errors are swallowed, so a failed save leaves the old file while the
    ''' in-memory values have changed.
    ''' </summary>
    Private Sub psubSetJVOption()
        Try
            Dim alpassedinfo As New ArrayList

            'sJVChoice, should already be set.
            alpassedinfo.Add(sJVChoice)
            If bAlwaysDoTotalsOnly = False Then
                alpassedinfo.Add("1")
            Else
                alpassedinfo.Add("2")
            End If

            modDatasubSaveAnyFile(sJVFileName, "Journal Voucher Display", alpassedinfo, True)

        Catch
            '   Quiet Fail
        End Try
    End Sub

    ''' <summary>
    ''' The order matters: settings are read before the documentation text is built, and the columns
    ''' must exist before psubSetLV1ColumnNames sets their headers.
    ''' </summary>
    Private Sub psubInitialize()
        bmUpload = True

        psubGetJVOption()

        CBFontSize.Items.Clear()
        ' Font size choices are 1 to 12, starting at 1.
        For i As Integer = 1 To 12
            CBFontSize.Items.Add(CStr(i))
        Next
        CBFontSize.Text = "1"

        DP1.Value = Date.Today()

        With RTB2
            ' Stretches RTB2 so its bottom lines up with RTB1's bottom. For example, with RTB1.Top
            ' 100, RTB1.Height 300 and RTB2.Top 150, the height becomes 250.
            .Height = RTB1.Top + RTB1.Height - RTB2.Top
            .BringToFront()
        End With

        ModDocumentation.psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        psubRefreshInput()

        '************************************************************************************
        '    Columns Are Set
        '************************************************************************************
        ModInvokeDelegates.ModInvokeListViewColumnsClear(ListView1)
        ' The eight visible columns take indexes 0 to 7; later code addresses column 4 (Term),
        ' column 5 (month) and columns 8 to 11 by number.
        With ListView1.Columns
            .Add("Row", 100, HorizontalAlignment.Left)
            .Add("Description", 300, HorizontalAlignment.Left)
            .Add("Begin Date", 100, HorizontalAlignment.Right)

            .Add("Amount", 200, HorizontalAlignment.Right)
            .Add("Term", 100, HorizontalAlignment.Right)
            .Add("For Month", 200, HorizontalAlignment.Right)
            .Add("Accumulated", 200, HorizontalAlignment.Right)
            .Add("Balance", 200, HorizontalAlignment.Right)
        End With
        '   Must add 4 hidden columns to compensate for Worksheet Selected Rows and Sort By Column(s)
        For i As Integer = 1 To 4
            ' These four unnamed columns become indexes 8 to 11, whose headers
            ' psubSetLV1ColumnNames blanks.
            ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, "", 50, HorizontalAlignment.Left)
        Next

        ' Two extra columns are added only when several worksheets may be imported.
        If bmOkayToImportMultipleWorksheets = True Then
            ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, "", 200, HorizontalAlignment.Left)
            ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, "", 100, HorizontalAlignment.Right)
        End If

        ' One more column is always appended last.
        ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, "", 50, HorizontalAlignment.Left)
        ' ReDim without Preserve gives imMaxFields + 1 empty elements and drops whatever
        ' psubRefreshInput unpacked earlier in this method; TboxCopyRow has already taken element
        ' 2.
        ReDim moddata.samRecord(moddata.imMaxFields)
        moddata.samRecord(0) = " "
        psubSetLV1ColumnNames()
    End Sub

    '   Charity EndowWithDoner
    Private Sub psubRefreshInput()
        '   Menu Refresh
        mMenuRefresh.Enabled = False
        ' If the presets file exists, the first element of its "Input Data" record is unpacked; if
        ' there is no file, element 2 defaults to "1".
        If IO.File.Exists(ModDocVALREREL.smVALRERELPresets) = True Then
            Try

                ' A failure while unpacking is swallowed and leaves the menu disabled.
                modUnpack(CStr(modDataFunReadAnyFile(ModDocVALREREL.smVALRERELPresets, "Input Data")(0)))

                '   it loaded, so enable the menu system
                mMenuRefresh.Enabled = True

            Catch
            End Try
        Else
            moddata.samRecord(2) = "1"
        End If

        TboxCopyRow.Text = moddata.samRecord(2)
    End Sub

    '   Charity contribution
    'Subroutine to Refresh dg1 column headers to match report type
    Private Sub psubSetLV1ColumnNames()
        ' If conversion of the picker date fails, moddata.smDate is used instead.
        Try
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
        Catch
            sCalcDate = moddata.smDate
        End Try
        ' Cleared every time the column names are reset.
        bFASBZERORATEOKAY = False

        With ListView1
            ' The month header is built from sCalcDate.
            .Columns(5).Text = modfunGetAlphaMonthTickYear(sCalcDate)  'convert mm/dd/yyyy to format for report
            ' Both cases currently set the same header.
            Select Case ModDocVALREREL.smUSCchoice
                Case "16"
                    '   For Charity Contribution
                    .Columns(4).Text = "Term"
                Case Else
                    '   For Charity Contribution
                    .Columns(4).Text = "Term"
            End Select
        End With
        iCalcCounter = 0            'Initialize Counter for Form Clear
        ' Gives amCF 15 elements (0 to 14); this method fills only elements 1 and 2.
        ReDim amCF(14)

        '   get last day of user selected month
        Dim mdate As Date = DP1.Value.Date
        ' The day count comes from DP1, for example 29 for February 2024.
        Dim iLastDay As Double = DateTime.DaysInMonth(mdate.Year, mdate.Month)

        ' Month and year are cut from sCalcDate at positions 0 and 6. For example, 02/15/2024
        ' gives "02/29/2024", the last day of the selected month, and "02/01/2024".
        Dim sLastDayLastMonth As String = sCalcDate.Substring(0, 2) & "/" & Format(iLastDay, "00") & "/" & sCalcDate.Substring(6, 4)
        Dim sFirstDayThisMonth As String = sCalcDate.Substring(0, 2) & "/01/" & sCalcDate.Substring(6, 4)

        '   SubTotal
        amCF(1) = sLastDayLastMonth

        '    Beginning Date
        amCF(2) = sFirstDayThisMonth

        RTB2.Refresh()

        ListView1.Items.Clear()

        ' Blanks the headers of the four columns at indexes 8 to 11.
        For i As Integer = 1 To 4
            ListView1.Columns(7 + i).Text = ""
        Next

        ' Report widths are recalculated only while the form is not flagged as loaded.
        If bIAmLoaded = False Then
            ModListView.imRVWidthReportNumber = 1           '   just a guess as to which report moving to may need.  So far always was 1
            ModListView.modLVsubgetReportWidths(ListView1)
        End If

    End Sub

End Class
