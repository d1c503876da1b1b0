' Serves as the calculation form. It builds its own main menu and keeps two settings per company
' in a small text file: the journal posting level and whether only subtotal rows are shown. It
' also prepares the ListView columns and the month dates the calculations use. psubInitialize
' reads the settings, lays out the text boxes, loads presets, adds columns and then sets headers
' and dates through psubSetLV1ColumnNames. When the posting level changes and dated records exist,
' psubAskJVOption moves alReDoArray into alPastedArray and runs psubF6 again to rebuild the list.
Imports System.IO

Partial Public Class FormVALREREL18
    Inherits MasterForm

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents RTB2 As System.Windows.Forms.RichTextBox

    Private sUnitsA As String
    Private sUnitsB As String
    Private sUnitsC As String

    Private bAlwaysDoTotalsOnly As Boolean
    Private sJVChoice As String
    ''' <summary>
    ''' The company number is part of the file name, so each company keeps its own two settings;
    ''' psubGetJVOption reads this file and psubSetJVOption writes it.
    ''' </summary>
    Private sJVFileName As String = "JVFileChoices18-" & ModCustomer.imCompanyNumber & ".txt"

    ''' <summary>
    ''' Given a new empty list, together with iSecondPeriodMonths set to zero, before
    ''' psubAskJVOption runs psubF6 again.
    ''' </summary>
    Private alPass1Interest As ArrayList
    Private iSecondPeriodMonths As Integer

    Private iCalcCounter As Integer
    Private alPastedArray As ArrayList
    ''' <summary>
    ''' Holds the records that can be replayed; psubAskJVOption copies them into alPastedArray and
    ''' then gives this field a new empty list.
    ''' </summary>
    Private alReDoArray As ArrayList

    Private sWasDate As String         'must have date to paste

    ''' <summary>
    ''' Set to False only for the length of the replay call to psubF6 in psubAskJVOption, and set
    ''' back to True right after.
    ''' </summary>
    Private bTheyPasted As Boolean = True

    Private sCalcDate As String
    Private mMenuF5 As System.Windows.Forms.MenuItem
    Private alMoveCursorArray As ArrayList

    ''' <summary>
    ''' Held False while psubAskJVOption resets its state; psubSetLV1ColumnNames works out report
    ''' widths again only while this is False.
    ''' </summary>
    Private bIAmLoaded As Boolean
    Private mMenuF2 As System.Windows.Forms.MenuItem
    Private mMenuF3 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Enabled only when the presets file exists and its first entry unpacks without an exception.
    ''' </summary>
    Private mMenuRefresh As New MenuItem("Assigned")
    Private mMenuF6 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Builds a complete new MainMenu and merges it into MainMenu1 only after clearing it, so
    ''' calling this again replaces the menus instead of adding to them.
    ''' </summary>
    Private Sub psubMyMainMenu()

        Dim newMainMenu As New System.Windows.Forms.MainMenu()
        Dim mnuItems As Menu.MenuItemCollection = newMainMenu.MenuItems

        With mnuItems

            ' The first top-level item reuses the text of the first item of ModForm.MainMenu1 and
            ' gets the file commands below.
            .Add(ModForm.MainMenu1.MenuItems.Item(0).Text)          'system

            With newMainMenu.MenuItems(newMainMenu.MenuItems.Count - 1).MenuItems

                .Add("Open &Excel", New System.EventHandler(AddressOf btnf7_Click))
                .Add("-")
                .Add("&Print Preferences", New System.EventHandler(AddressOf btnPrintPrefs_Click))
                .Add("-")

                mMenuF2 = New MenuItem("&Reports", New EventHandler(AddressOf btnf2_Click))
                ' Reports and Copy schedule start disabled; nothing in this method enables them.
                mMenuF2.Enabled = False
                .Add(mMenuF2)

                mMenuF3 = New MenuItem("&Copy schedule", New EventHandler(AddressOf btnf3_Click))
                mMenuF3.Enabled = False
                .Add(mMenuF3)

                .Add("-")

                mMenuF6 = New System.Windows.Forms.MenuItem( _
                         "Set &Journal posting debit, credit level", _
                         New System.EventHandler(AddressOf SetJVChoice_Click))
                mMenuF6.Enabled = True
                .Add(mMenuF6)
                .Add("-")

                .Add("Set S&ubTotals Only display option", New System.EventHandler(AddressOf SetTotalsOnly_Click))
                .Add("-")

                mMenuF5 = New System.Windows.Forms.MenuItem( _
                         "Calculator - Enter &data, view amortization schedule", _
                         New System.EventHandler(AddressOf CalculateOneRecord_Click))
                mMenuF5.Enabled = True
                .Add(mMenuF5)

                .Add("-")
                .Add("E&xit", New EventHandler(AddressOf btnEscape_Click))

                ' The marketing separator, label and screen entry appear only when bmMarketing is
                ' True.
                If bmMarketing = True Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", New EventHandler(AddressOf psubShowMarketing_click))
                End If

            End With

            .Add(WBarEdit)


            .Add("&PasteExcel")
            newMainMenu.MenuItems(newMainMenu.MenuItems.Count - 1).MenuItems.Add("&Paste worksheet records", New System.EventHandler(AddressOf btnf6_Click))

            .Add("&View")               'must use same name as in form else just added again When Me_Activated() occurs

            With newMainMenu.MenuItems(newMainMenu.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", New System.EventHandler(AddressOf qsubmenuLVFontFamily_Click))

                Dim mMenuLVFontSize As New System.Windows.Forms.MenuItem("Font: &Size only")
                pfunModColorGetViewMenuFonts(mMenuLVFontSize)
                ' Removes the first entry that the helper put into the Size submenu and keeps the
                ' rest.
                mMenuLVFontSize.MenuItems.RemoveAt(0)
                .Add(mMenuLVFontSize)

            End With

            .Add("&Help")
            With newMainMenu.MenuItems(newMainMenu.MenuItems.Count - 1).MenuItems

                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", New System.EventHandler(AddressOf btnf1_Click))
                .Add("-")

                ' Prices, Email and Call are added only when smPricePageLink is not blank, and all
                ' three use the same handler.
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

        End With

        ' Clearing first keeps MergeMenu from adding a second copy of every top-level item.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(newMainMenu)

        Return

    End Sub
    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor
        qsubLock("P")

        ' The dialog opens only when imError is zero after qsubLock; the cursor steps at the end
        ' run either way.
        If imError = 0 Then
            Dim f As Form = New FormPrintPrefs()
            Try
                f.ShowDialog(Me)
            Catch ex As Exception
                Dim sMsg As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim strComment As String = "An error occurred trying to open (or while operating within) module: " _
                    & f.Name & smFeed
                qsubInternalError(strComment, sMsg)
            Finally
                ' Disposed in Finally, so the dialog is freed even when ShowDialog throws; the
                ' unlock has its own Try, so a failure there does not escape.
                f.Dispose()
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
    ''' <summary>
    ''' icount picks the wording: above 25,000 adds an advice block, above 250,000 also adds a
    ''' caution, and zero adds a note that a new choice applies to the next import. For example,
    ''' 30,000 gives the advice only, while 300,000 gives both.
    ''' </summary>
    Private Sub psubAskTotalsOnlyOption(icount As Integer)

        Dim sMsg As String

        sMsg = smFeed

        If icount > 25000 Then

            sMsg = sMsg & "Imported records count is " & Format(icount, "#,##0") & smFeed
            sMsg = sMsg & "When importing a large number of records, the system operates more efficiently when set to ""SubTotals Only""." & smFeed
            sMsg = sMsg & cmItalic & cmFont08 & "    The ""SubTotals Only"" setting can also be found and changed on the File menu dropdown." & smFeed
            sMsg = sMsg & cmItalic & cmFont08 & "    Cancel button applies to this dialog.  Any import in progress will continue under the current setting." & smFeed

            sMsg = sMsg & smFeed


            If icount > 250000 Then
                sMsg = sMsg & cmBold & cmRed & "Caution:" & smFeed
                sMsg = sMsg & "Importing more than 200,000 records without using ""SubTotals Only""" & _
                    " could, depending upon your system resources, the number of records imported and other factors," & _
                    " lead to computer memory issues." & smFeed
                sMsg = sMsg & smFeed
            End If
        End If

        sMsg = sMsg & "The current ""SubTotals Only"" setting is:"


        If bAlwaysDoTotalsOnly = True Then
            sMsg = sMsg & "     Yes" & smFeed
        Else
            sMsg = sMsg & "     No" & smFeed
        End If
        sMsg = sMsg & smFeed

        sMsg = sMsg & "Yes = General ledger SubTotal Rows only." & smFeed
        sMsg = sMsg & "      Records will not be displayed (a shorter list, faster to produce)." & smFeed
        sMsg = sMsg & "      Minimizes or eliminates computer memory issues for very large files." & smFeed
        sMsg = sMsg & "      All records will be accounted for.  They just won't clutter the list with rows and rows of detail." & smFeed
        sMsg = sMsg & "      The system will still display the first record on the first row." & smFeed
        sMsg = sMsg & "      Auditing purposes:  Set this value to ""No"", then import a single worksheet or copy/paste selected rows." & smFeed
        sMsg = sMsg & "           You'll be able to view these records and display a detail schedule for any of them." & smFeed
        sMsg = sMsg & smFeed
        sMsg = sMsg & "No = Display all records and general ledger SubTotal rows." & smFeed

        sMsg = sMsg & smFeed

        sMsg = sMsg & "Please select a choice." & smFeed
        If icount = 0 Then
            sMsg = sMsg & cmItalic & cmFont08 & "    A new choice will be applicable for the next import." & smFeed
        End If

        Dim sAns As String = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Display options", "YNC", "C", "")
        ' Cancel changes nothing. Yes when already Yes, or No when already No, exits without
        ' saving. Only a real change saves both settings and rebuilds the RTB1 text.
        Select Case sAns
            Case "C"
                Exit Sub
            Case "Y"
                If bAlwaysDoTotalsOnly = True Then
                    Exit Sub
                End If
                bAlwaysDoTotalsOnly = True
                psubSetJVOption()
                psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)
            Case "N"
                If bAlwaysDoTotalsOnly = True Then
                    bAlwaysDoTotalsOnly = False
                    psubSetJVOption()
                    psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Shows the four posting levels as options, stores the new choice and, if it changed,
    ''' recalculates any dated records already loaded.
    ''' </summary>
    Private Sub psubAskJVOption()


        Dim sMsg As String
        Dim sCurrentChoice As String
        Dim sSelection As String

        sMsg = "Set Debit and Credit creation level for Journal Voucher and posting file " & smFeed
        sMsg = sMsg & "Current level is " & sJVChoice & smFeed

        sMsg = sMsg & moddata.smFeed

        Dim stxt1 As String = "1 = Create Debit at SD level.  Create Credit at SC level."
        sMsg = sMsg & stxt1 & smFeed
        sMsg = sMsg & "       Postings are at the SubTotal level.  Creates fewest number of transactions." & smFeed
        sMsg = sMsg & "Note:  The following choices are not recommended when importing thousands of records because the number of individual posting transactions will be significant:" & smFeed

        Dim stxt2 As String = "2 = Create a Debit for each record.  Create Credit at SC level."
        sMsg = sMsg & stxt2 & smFeed

        Dim stxt3 As String = "3 = Create Debit at SD level.  Create a Credit for each record."
        sMsg = sMsg & stxt3 & smFeed

        Dim stxt4 As String = "4 = Create a Debit for each record.  Create a Credit for each record."
        sMsg = sMsg & stxt4 & smFeed

        sMsg = sMsg & "     Creates the most number of posting transactions, two for each record." & smFeed

        sMsg = sMsg & smFeed

        sMsg = sMsg & cmChar & "Transaction count" & cmChar & "150" & cmChar & "Display" & cmChar & "10"

        ' Four entries, in the order of choices 1 to 4, each a short label and the option text
        ' joined by cmChar; the list is emptied after the dialog closes and again at the end.
        alFormOptionArray = New ArrayList
        alFormOptionArray.Add("Fewest" & cmChar & stxt1)
        alFormOptionArray.Add("More" & cmChar & stxt2)
        alFormOptionArray.Add("More" & cmChar & stxt3)
        alFormOptionArray.Add("Most" & cmChar & stxt4)

        sCurrentChoice = sJVChoice

        sSelection = ModForm.qfunOptionBox(Me, sMsg, mMenuF6.Text.Replace("&", ""), "C", "C", "", True)
        Me.Refresh()

        alFormOptionArray = New ArrayList

        If sSelection <> "C" Then

            Try
                ' The number in smHelpDescription plus one becomes the choice, so 0 gives "1" and
                ' 3 gives "4"; a value that is not numeric restores the previous choice.
                Dim iNum As Integer = CInt(smHelpDescription)
                iNum = iNum + 1
                sJVChoice = iNum.ToString
            Catch
                sJVChoice = sCurrentChoice
            End Try

            ' Saving and replaying happen only when the level actually changed.
            If sJVChoice <> sCurrentChoice Then

                psubSetJVOption()

                If sWasDate <> "" Then
                    ' A replay needs both a date in sWasDate and at least one stored record.
                    If alReDoArray.Count > 0 Then      'must have dated stuff to do

                        bIAmLoaded = False

                        ' Sets the font size box back to "1" while bIAmLoaded is False.
                        CBFontSize.Text = "1"
                        iSecondPeriodMonths = 0
                        alPass1Interest = New ArrayList

                        bIAmLoaded = True
                        alPastedArray = New ArrayList

                        ' alReDoArray gets a new empty list only after its contents are copied, so
                        ' the replay works from alPastedArray alone.
                        alPastedArray.AddRange(alReDoArray)
                        alReDoArray = New ArrayList
                        bTheyPasted = False
                        psubF6()                'go; recalc and repopulate listview
                        bTheyPasted = True

                    End If
                End If
            End If
        End If

        alFormOptionArray = New ArrayList

    End Sub
    ''' <summary>
    ''' Starts from the defaults of choice "1" and full display. An empty read fills both entries
    ''' with "1" in memory only, without saving them. Any exception is swallowed, which keeps
    ''' whatever values were set before it.
    ''' </summary>
    Private Sub psubGetJVOption()

        sJVChoice = "1"
        Dim alArray As ArrayList = New ArrayList

        bAlwaysDoTotalsOnly = False

        Try
            alArray = modDataFunReadAnyFileNew(sJVFileName, "Journal Voucher Display")
            If alArray.Count = 0 Then
                alArray.Add("1")        'Create Debit at SD level.  Create Credit at SC level.
                alArray.Add("1")        'show all records and subtotals
            End If
            sJVChoice = CStr(alArray(0))

            Try
                If alArray.Count > 1 Then
                    ' Only "2" in the second entry turns on subtotals only; "1" or any other value
                    ' leaves full display.
                    If CStr(alArray(1)) = "2" Then
                        bAlwaysDoTotalsOnly = True
                    Else
                        bAlwaysDoTotalsOnly = False
                    End If
                End If
            Catch ex As Exception
            End Try

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Writes exactly two entries: the choice, then "1" for full display or "2" for subtotals only.
    ''' Exceptions are swallowed, so a failed save leaves the new values active but not stored.
    ''' </summary>
    Private Sub psubSetJVOption()


        Try
            Dim alArray As ArrayList = New ArrayList

            alArray.Add(sJVChoice)
            If bAlwaysDoTotalsOnly = False Then
                alArray.Add("1")
            Else
                alArray.Add("2")
            End If

            modDatasubSaveAnyFile(sJVFileName, "Journal Voucher Display", alArray, True)
        Catch
        End Try

    End Sub
    Private Sub psubInitialize()

        ' The settings are read first, before the RTB1 text is built and before any columns exist.
        psubGetJVOption()

        CBFontSize.Items.Clear()

        ' The font size box always holds "1" through "12" and starts at "1".
        For i As Integer = 1 To 12
            CBFontSize.Items.Add(CStr(i))
        Next

        CBFontSize.Text = "1"

        DP1.Value = Date.Today

        With RTB2
            ' Stretches RTB2 so its bottom lines up with the bottom of RTB1, then brings it in
            ' front so it covers RTB1.
            .Height = RTB1.Top + RTB1.Height - RTB2.Top
            .BringToFront()
        End With

        psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        psubRefreshInput()      'read any existing presets
        ModInvokeListViewColumnsClear(ListView1)

        With ListView1.Columns

            .Add("Row", 100, HorizontalAlignment.Left)
            .Add("Description", 300, HorizontalAlignment.Left)
            .Add("Begin Date", 100, HorizontalAlignment.Right)
            .Add("Amount", 200, HorizontalAlignment.Right)
            .Add("Term", 100, HorizontalAlignment.Right)
            .Add("For Month", 200, HorizontalAlignment.Right)
            .Add("Accumulated", 200, HorizontalAlignment.Right)
            .Add("$Balance", 200, HorizontalAlignment.Right)

            ' Four blank columns at indexes 8 to 11; psubSetLV1ColumnNames clears their header
            ' text again each time it runs.
            For i As Integer = 1 To 4
                ModInvokeListViewAddColumn(ListView1, "", 50, HorizontalAlignment.Left)
            Next

            ' The unit columns sit at indexes 12 to 14, with headers taken from sUnitsA, sUnitsB
            ' and sUnitsC.
            ModInvokeListViewAddColumn(ListView1, sUnitsA, 100, HorizontalAlignment.Right)
            ModInvokeListViewAddColumn(ListView1, sUnitsB, 100, HorizontalAlignment.Right)
            ModInvokeListViewAddColumn(ListView1, sUnitsC, 100, HorizontalAlignment.Right)
            ModInvokeListViewAddColumn(ListView1, "", 200, HorizontalAlignment.Left)
            ModInvokeListViewAddColumn(ListView1, "", 100, HorizontalAlignment.Right)
            ModInvokeListViewAddColumn(ListView1, "", 50, HorizontalAlignment.Left)

        End With

        ' ReDim without Preserve empties every element, including samRecord(2) set by
        ' psubRefreshInput, and then element 0 becomes a single space.
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "

        psubSetLV1ColumnNames()

    End Sub
    Private Sub psubRefreshInput()


        mMenuRefresh.Enabled = False

        ' With no presets file, samRecord(2) is set to "1", and that becomes the copy-row text.
        If File.Exists(smVALRERELPresets) = True Then
            Try
                modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                mMenuRefresh.Enabled = True
            Catch
            End Try
        Else
            samRecord(2) = "1"
        End If

        TboxCopyRow.Text = samRecord(2)

    End Sub
    Private Sub psubSetLV1ColumnNames()

        Dim dte As Date
        Dim dMonthDays As Double

        Try
            ' If the picker date cannot be converted, smDate is used instead. The Substring calls
            ' below expect a month in characters 0 to 1 and a four-digit year at position 6.
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
        Catch
            sCalcDate = smDate
        End Try

        bFASBZERORATEOKAY = False

        With ListView1

            .Columns.Item(5).Text = modfunGetAlphaMonthTickYear(sCalcDate)

            ' Column 4 is headed "CalcTO" when smUSCchoice is "16" and "Term" in every other case.
            Select Case smUSCchoice
                Case "16"
                    .Columns.Item(4).Text = "CalcTO"
                Case Else
                    .Columns.Item(4).Text = "Term"
            End Select

        End With

        iCalcCounter = 0

        ' amCF is resized to 15 elements and its old values are cleared. Element 1 gets the last
        ' day of the chosen month and element 2 the first day; a February in a leap year gives day
        ' 29 in amCF(1) and "/01/" in amCF(2).
        ReDim amCF(14)

        dte = DP1.Value.Date
        dMonthDays = System.DateTime.DaysInMonth(dte.Year, dte.Month)
        amCF(1) = sCalcDate.Substring(0, 2) & "/" & Format(dMonthDays, "00") & "/" & sCalcDate.Substring(6, 4)

        amCF(2) = sCalcDate.Substring(0, 2) & "/01/" & sCalcDate.Substring(6, 4)

        RTB2.Refresh()

        ListView1.Items.Clear()


        For i As Integer = 1 To 4
            ListView1.Columns.Item(7 + i).Text = ""
        Next

        ' Report widths are worked out again only before loading finishes.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)  'correct for total menu
        End If

    End Sub
End Class
