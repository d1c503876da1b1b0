' Builds the form's own menu bar, opens the print preferences dialog, sets up controls from saved
' presets, and turns pasted Excel worksheet rows into 78-cell header rows for a schedule that has
' five columns per month. Pasted text arrives in alPastedArray with cells separated by cmChar.
' psubSetOutRowColumns joins the two rows it builds into alExcelNextMonthOut and writes row 1
' headings back into the saFName label slots and their short forms. psubSetRow2Only builds only
' row 2, starting at the DP1 month, saves it and puts it on the clipboard. psubInitialize must
' call psubRefreshInput before it reads iSkipRows from samRecord(3), and it must reset samRecord
' before psubSetLV1ColumnNames writes samRecord(14).
Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms

Imports System.Security.Permissions
Imports PdfSharp.Pdf

Partial Public Class FormVALREREL40Omnibus
    Inherits RENLAVO.MasterForm

#Region "Declarations"
    ''' <summary>
    ''' RTB1 and RTB2 are filled through ModDocumentation in psubInitialize, and RTB2 is sized to
    ''' end level with RTB1.
    ''' </summary>
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    ''' <summary>
    ''' The month of this date starts the generated row 2 and the month labels; the day part is not
    ''' used.
    ''' </summary>
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents RTB2 As System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' Shows samRecord(2) once presets or defaults are loaded.
    ''' </summary>
    Friend WithEvents TboxCopyRow As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Read from samRecord(3) in psubInitialize and kept within 0 to 9; the fallback is 2.
    ''' </summary>
    Dim iSkipRows As Integer

    ''' <summary>
    ''' Appended to the text of cell A2 after "Start", the month and the year part.
    ''' </summary>
    Dim sExtraCellA2 As String
    Dim sNextYY As String                               ' used to set end of column B heading for gregorian year
    Dim sStartDate As String
    ''' <summary>
    ''' Upper bound of the first pasted row; the month presets in columns 17 to 21 are used only
    ''' when this exceeds 20.
    ''' </summary>
    Dim iHighestColumnPasted As Integer
    ''' <summary>
    ''' Cells 0 to 77 of worksheet row 1; sOutRow2 is sized to match.
    ''' </summary>
    Dim sOutRow1() As String
    Dim sOutRow2() As String

    Dim alExcelNextMonthOut As ArrayList                  'array to hold data to save as next month

    Dim sNextMonthFirstofMonth As String
    ''' <summary>
    ''' Entries 0 and 1 are read as worksheet rows 1 and 2.
    ''' </summary>
    Dim alPastedArray As ArrayList
    ''' <summary>
    ''' Overwritten from DP1 in psubSetRow2Only before it is used for the month labels.
    ''' </summary>
    Dim sCalcDate As String
    Dim mMenuF5 As MenuItem
    ''' <summary>
    ''' Passed to ModForm.qsubMoveCursor after the print preferences dialog closes.
    ''' </summary>
    Dim alMoveCursorArray As ArrayList
    ''' <summary>
    ''' While False, psubSetLV1ColumnNames also loads the report column widths.
    ''' </summary>
    Dim bIAmLoaded As Boolean
    ''' <summary>
    ''' Menu items kept as fields start disabled when the menu is built, so they can be enabled
    ''' later.
    ''' </summary>
    Dim mMenuF2 As System.Windows.Forms.MenuItem

    Dim mmenuF8 As System.Windows.Forms.MenuItem
    Dim mmenuF11 As System.Windows.Forms.MenuItem
    Dim mMenuF3 As MenuItem
    Dim mMenuRefresh As System.Windows.Forms.MenuItem
#End Region

#Region " PRIVATE SUBROUTINES AND FUNCTIONS"

    ''' <summary>
    ''' Builds a fresh MainMenu whose first top-level entry reuses the text of the first entry in
    ''' ModForm.MainMenu1, then swaps it into this form.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim mnuMain As New MainMenu

        With mnuMain.MenuItems
            .Add(ModForm.MainMenu1.MenuItems(0).Text)

            ' Item(Count - 1) is the top-level entry just added, so the submenu items attach to
            ' it.
            With .Item(mnuMain.MenuItems.Count - 1).MenuItems
                .Add("Open &Excel", AddressOf btnf7_Click)
                .Add("-")
                .Add("P&rint Preferences", AddressOf btnPrintPrefs_Click)
                .Add("-")
                mMenuF3 = New MenuItem("&Initialize a New Year", AddressOf btnf3_Click)
                mMenuF3.Enabled = False
                .Add(mMenuF3)
                .Add("&Generate Start Row 2 Headers only", AddressOf btnSetRow2Only_Click)
                .Add("-")
                mMenuF5 = New MenuItem("&Save Input data", AddressOf btnf5_Click)
                mMenuF5.Enabled = False
                .Add(mMenuF5)
                .Add("E&xit", AddressOf btnEscape_Click)
                ' The marketing entries appear only when ModCustomer.bmMarketing is set.
                If ModCustomer.bmMarketing Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                End If
            End With

            .Add(WBarEdit)

            .Add("&PasteExcel")
            .Item(mnuMain.MenuItems.Count - 1).MenuItems.Add("&Paste worksheet records", AddressOf btnf6_Click)

            .Add("&Reports")
            With .Item(mnuMain.MenuItems.Count - 1).MenuItems
                mmenuF8 = New MenuItem("Reports - &Accounting Reports List", AddressOf btnf8_Click)
                mmenuF8.Enabled = False
                .Add(mmenuF8)
                mMenuF2 = New MenuItem("Report - &Print, sort options for this screen", AddressOf btnf2_Click)
                mMenuF2.Enabled = False
                .Add(mMenuF2)

                ' The Graph item is created only for choices "13" and "40"; for any other choice
                ' mmenuF11 is not created here.
                Select Case smUSCchoice
                    Case "13", "40"
                        .Add("-")

                        mmenuF11 = New MenuItem("&Graph", AddressOf btnf11_Click)
                        mmenuF11.Enabled = False
                        .Add(mmenuF11)

                End Select

            End With

            .Add("&View")

            With .Item(mnuMain.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)

                Dim mMenuViewFonts2 As New MenuItem("Font: &Size only")
                pfunModColorGetViewMenuFonts(mMenuViewFonts2)
                ' Drops the first entry that pfunModColorGetViewMenuFonts put in this submenu.
                mMenuViewFonts2.MenuItems.RemoveAt(0)
                .Add(mMenuViewFonts2)

                .Add("-")

                .Add("&Blank rows for schedule", AddressOf iSkiprows_Click)
            End With

            .Add("&Help")

            With .Item(mnuMain.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Enlarge Help display", AddressOf btnf1_Click)
                .Add("-")

                ' The Prices, Email and Call entries all share qsubAboutHelp_Click and appear only
                ' when a price page link is set.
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

        ' Clearing first means the merge leaves just the new items; merging alone would add them
        ' beside the old ones.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(mnuMain)

    End Sub

    Private Sub psubPrintPrefs()

        Cursor = Cursors.WaitCursor
        ' The dialog opens only if taking lock "P" leaves imError at 0. The Finally block disposes
        ' it and releases the lock even when the dialog throws, and a failure while releasing is
        ' ignored.
        qsubLock("P")
        If imError = 0 Then
            Dim FBv2 As Form = New FormPrintPrefs()

            Try
                FBv2.ShowDialog(Me)
            Catch ex As Exception
                Dim smsg As String = Err.Description + smFeed + smFeed + ex.ToString + smFeed
                Dim sSubName As String = "An error occurred trying to open (or while operating within) module: " & FBv2.Name + smFeed
                qsubInternalError(sSubName, smsg)
            Finally
                FBv2.Dispose()
                Try
                    Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub
    Private Sub psubInitialize()

        Dim ix As Integer
        'populate the cbFontSizeCombo box
        CBFontSize.Items.Clear()
        For ix = 1 To 12
            CBFontSize.Items.Add(CStr(ix))
        Next
        CBFontSize.Text = "1"

        DP1.Value = Date.Today
        With RTB2
            ' Makes RTB2 end where RTB1 ends. For example, with RTB1 at top 10 and height 300 and
            ' RTB2 at top 60, the height is 300 - 50 = 250, so both bottoms sit at 310.
            .Height = RTB1.Height - (RTB2.Top - RTB1.Top)
            .BringToFront()
        End With
        ModDocumentation.psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening)
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)

        psubRefreshInput()

        Try
            ' A stored "12" is out of range and becomes 2, and text that CInt cannot convert also
            ' falls back to 2.
            iSkipRows = CInt(samRecord(3))
            If iSkipRows < 0 Or iSkipRows > 9 Then iSkipRows = 2
        Catch
            iSkipRows = 2
        End Try

        'reset to zero
        ReDim samRecord(imMaxFields)
        ' The ReDim empties every field, and then slot 0 is given a single space.
        samRecord(0) = " "

        ' This runs after the reset so the samRecord(14) value it writes is kept.
        psubSetLV1ColumnNames()

    End Sub
    Private Sub psubSetOutRowColumns()


        ' Indexes 0 to 77 cover the columns up to the "Delay Start" column.
        ReDim sOutRow1(77)
        ReDim sOutRow2(UBound(sOutRow1))

        alExcelNextMonthOut = New ArrayList
        iHighestColumnPasted = 0

        modsubUSCsetSamRecord(smUSCchoice)

        ' Any exception skips the rest silently, leaving sOutRow1/sOutRow2 part filled and
        ' alExcelNextMonthOut possibly empty. A short row 2 is read as blank cells.
        Try

            modGetDate(sStartDate, True)

            Dim sPasteArray() As String = Split(CStr(alPastedArray(0)), cmChar, -1, CompareMethod.Text)
            Dim sPasteArray2() As String = Split(CStr(alPastedArray(1)), cmChar, -1, CompareMethod.Text)
            ' Pads row 2 to row 1's length, so indexing row 2 by any index up to
            ' UBound(sPasteArray) cannot go out of range.
            If UBound(sPasteArray2) < UBound(sPasteArray) Then ReDim Preserve sPasteArray2(UBound(sPasteArray))
            iHighestColumnPasted = UBound(sPasteArray)
            Dim sCol6Start As String = "Start"
            Dim ix As Integer

            ' For columns 0 to 16, a non-blank pasted cell wins. Cell A2 is always rebuilt as
            ' "Start", the alpha month of sNextMonthFirstofMonth, and its characters from index 6
            ' on. A blank cell inside the pasted width is left empty.
            For ix = 0 To 16
                If ix <= UBound(sPasteArray) Then
                    If Trim(sPasteArray(ix)) <> "" Then
                        sOutRow1(ix) = Trim(sPasteArray(ix))
                        If ix = 0 Then
                            sOutRow2(ix) = "Start" & modFunGetAlphaMonth(sNextMonthFirstofMonth) &
                                                                    sNextMonthFirstofMonth.Substring(6)
                            sOutRow2(ix) &= sExtraCellA2
                        Else
                            sOutRow2(ix) = Trim(sPasteArray2(ix))
                        End If
                    End If
                Else
                    ' Columns past the pasted width take the current labels. Columns 6 to 8 leave
                    ' row 2 blank, and columns 9 to 16 put "Start" in row 2.
                    Select Case ix
                        'arrays are zero based:
                        Case 6
                            'fee
                            sOutRow1(ix) = saFName(21)
                            sOutRow2(ix) = ""
                        Case 7
                            'name
                            sOutRow1(ix) = saFName(9)
                            sOutRow2(ix) = ""
                        Case 8
                            'smAcctTermFirstLast
                            sOutRow1(ix) = saFName(10)
                            sOutRow2(ix) = ""
                        Case 9
                            sOutRow1(ix) = saFName(31)
                            sOutRow2(ix) = sCol6Start
                        Case 10
                            sOutRow1(ix) = saFName(32)
                            sOutRow2(ix) = sCol6Start
                        Case 11
                            sOutRow1(ix) = saFName(33)
                            sOutRow2(ix) = sCol6Start
                        Case 12
                            sOutRow1(ix) = saFName(34)
                            sOutRow2(ix) = sCol6Start
                        Case 13
                            sOutRow1(ix) = saFName(41)
                            sOutRow2(ix) = sCol6Start
                        Case 14
                            sOutRow1(ix) = saFName(50)
                            sOutRow2(ix) = sCol6Start
                        Case 15
                            sOutRow1(ix) = saFName(51)
                            sOutRow2(ix) = sCol6Start
                        Case 16
                            sOutRow1(ix) = saFName(54)
                            sOutRow2(ix) = sCol6Start

                    End Select
                End If

                ' Copies the row 1 headings of columns 0 to 8 back into the label slots (column 4
                ' goes to saFName(1), for example), so a blank pasted heading blanks its label.
                Select Case ix

                    Case 0
                        saFName(30) = sOutRow1(ix)
                    Case 1
                        saFName(2) = sOutRow1(ix)
                    Case 2
                        saFName(3) = sOutRow1(ix)
                    Case 3
                        saFName(22) = sOutRow1(ix)
                    Case 4
                        saFName(1) = sOutRow1(ix)
                    Case 5
                        saFName(27) = sOutRow1(ix)
                    Case 6
                        saFName(21) = sOutRow1(ix)
                    Case 7
                        saFName(9) = sOutRow1(ix)
                    Case 8
                        saFName(10) = sOutRow1(ix)

                End Select

            Next

            ' Index 0 is unused; slots 1 to 5 are the five headings repeated for every month.
            Dim saNewMonth(5) As String

            saNewMonth(1) = "New " & sOutRow1(4)
            saNewMonth(2) = "New " & sOutRow1(3)
            saNewMonth(3) = "New Fees$ (Expense)"
            saNewMonth(4) = "Paydown Day(dd)"
            saNewMonth(5) = sOutRow1(1) & " Paydown$ (Increase)"

            'pre paste the predetermined month pattern if applicable
            If iHighestColumnPasted > 20 Then
                For ix = 17 To 21
                    'eg ix = 17 to set column q value (field 16) if field 17 is 0 from arrays
                    'the you increment ix by 1 to 18 and set column r values if field 18 is 1 from arrays
                    If Trim(sPasteArray(ix)) <> "" Then
                        saNewMonth(ix - 16) = sPasteArray(ix)
                    End If
                Next
            End If

            Dim sNEXTMONTH As String
            sNEXTMONTH = sNextMonthFirstofMonth

            ' ix runs 17, 22, …, 72, which gives twelve groups of five cells. The last group
            ' covers 72 to 76. Row 2 gets the month label, an apostrophe and the year part, and
            ' each pass moves one month on.
            For ix = 17 To 76 Step 5
                'starting in col Q each row is the next month -- copy the month headers for each 3 rows each to col headings
                sOutRow1(ix) = saNewMonth(1)
                sOutRow1(ix + 1) = saNewMonth(2)
                sOutRow1(ix + 2) = saNewMonth(3)
                sOutRow1(ix + 3) = saNewMonth(4)
                sOutRow1(ix + 4) = saNewMonth(5)


                sOutRow2(ix) = modFunGetAlphaMonth(sNEXTMONTH) & "'" & sNEXTMONTH.Substring(6)
                sOutRow2(ix + 1) = sOutRow2(ix)
                sOutRow2(ix + 2) = sOutRow2(ix)
                sOutRow2(ix + 3) = sOutRow2(ix)
                sOutRow2(ix + 4) = sOutRow2(ix)

                'get next month
                sNEXTMONTH = ChangeDateToMDY(modAddTime(modGetDate(sNEXTMONTH, True), 1, 1))
                ' After the loop, sNextYY holds the year part of the month after the twelfth
                ' group.
                sNextYY = sNEXTMONTH.Substring(6)
            Next ix

            ' Column 77 keeps a non-blank pasted row 1 heading and copies pasted row 2 as is. If
            ' row 1 is still blank it becomes "Delay Start".
            ix = 77
            If UBound(sPasteArray) >= ix Then
                If sPasteArray(ix) <> "" Then
                    sOutRow1(ix) = sPasteArray(ix)
                End If
                sOutRow2(ix) = sPasteArray2(ix)
            End If

            If sOutRow1(ix) = "" Then sOutRow1(ix) = "Delay Start"

            ' Row 1 becomes entry 0 and row 2 becomes entry 1.
            alExcelNextMonthOut.Add(Join(sOutRow1, cmChar))
            alExcelNextMonthOut.Add(Join(sOutRow2, cmChar))

            For ix = 1 To 30
                Select Case ix
                    Case 1, 2, 3, 9, 10, 21, 22, 27, 30
                        ' A short name is the first space-separated word of the label, so
                        ' "Beginning Balance" gives "Beginning".
                        Dim sWork() As String = Split(saFName(ix), " ", -1, CompareMethod.Text)
                        saShortFName(ix) = sWork(0)
                End Select
            Next

            ' Slots 42 to 49 copy short names from other slots, so they pick up the values just
            ' derived.
            saShortFName(42) = saShortFName(2)
            saShortFName(43) = saShortFName(3)
            saShortFName(44) = saShortFName(22)
            saShortFName(45) = saShortFName(1)
            saShortFName(46) = saShortFName(16)
            saShortFName(47) = saShortFName(27)
            saShortFName(48) = saShortFName(8)
            saShortFName(49) = saShortFName(29)

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Builds only row 2: A2 from the DP1 month, columns 1 to 16 from pasted row 2 or defaults,
    ''' then twelve five-column month groups.
    ''' </summary>
    Private Sub psubSetRow2Only()
        Dim sPasteArray(77) As String                     'only used to write new row 2 and pre paste monthly values when opening new Excel
        Dim sPasteArray2() As String
        iHighestColumnPasted = 0

        Try

            modGetDate(sCalcDate, True)

            Try
                ' With nothing pasted, row 2 becomes one empty cell, so every column takes its
                ' default.
                sPasteArray2 = Split(CStr(alPastedArray(1)), cmChar, -1, CompareMethod.Text)
            Catch
                ReDim sPasteArray2(0)
                sPasteArray2(0) = ""
            End Try

            'ok good - time to get to work

            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
            ' Only the month and the characters from index 6 on are used, so the day picked in DP1
            ' has no effect.
            sPasteArray(0) = "Start" & modFunGetAlphaMonth(sCalcDate) & sCalcDate.Substring(6)
            sPasteArray(0) &= sExtraCellA2
            Dim ix As Integer
            Dim sCol6Start As String = "Start"

            ' Defaults for cells that are still blank: 1 to 5 get "Original", 6 to 8 stay empty
            ' and 9 to 16 get "Start". Unset cells compare equal to "".
            For ix = 1 To 16
                If ix <= UBound(sPasteArray2) Then
                    If Trim(sPasteArray2(ix)) <> "" Then
                        sPasteArray(ix) = sPasteArray2(ix)
                    End If
                End If

                If sPasteArray(ix) = "" Then
                    Select Case ix
                        'arrays are zero based:
                        Case 1 To 5
                            sPasteArray(ix) = "Original"
                        Case 6 To 8

                            sPasteArray(ix) = ""

                        Case 9 To 16
                            sPasteArray(ix) = sCol6Start
                    End Select
                End If


            Next

            Dim sNEXTMONTH As String
            sNEXTMONTH = sCalcDate

            ' The same twelve month groups, but the first group is the DP1 month rather than the
            ' next month.
            For ix = 17 To 76 Step 5
                'starting in col Q each row is the next month

                'copy the month headers for each 3 rows each to col headings

                sPasteArray(ix) = modFunGetAlphaMonth(sNEXTMONTH) & "'" & sNEXTMONTH.Substring(6)
                sPasteArray(ix + 1) = sPasteArray(ix)
                sPasteArray(ix + 2) = sPasteArray(ix)
                sPasteArray(ix + 3) = sPasteArray(ix)
                sPasteArray(ix + 4) = sPasteArray(ix)

                'get next month
                sNEXTMONTH = ChangeDateToMDY(modAddTime(modGetDate(sNEXTMONTH, True), 1, 1))
                sNextYY = sNEXTMONTH.Substring(6)
            Next ix

            ix = 77
            ' Column 77 is set only when pasted row 2 reaches index 77.
            If UBound(sPasteArray2) >= ix Then
                If sPasteArray2(ix) <> "" Then
                    sPasteArray(ix) = sPasteArray2(ix)
                Else
                    sPasteArray(ix) = ""

                End If
            End If


            Dim alrow As New ArrayList

            alrow.Add(Join(sPasteArray, cmChar))
            ' In web mode the file save and clipboard copy are skipped, and only the message is
            ' shown.
            If Not bmWeb Then
                modDatasubSaveAnyFileNew(smUSCcopyfile, "Row2", alrow, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)
            End If


            Dim sMsg As String


            sMsg = "The system has created column headers for Excel Row 2." & smFeed

            sMsg &= "     Cell A2 Start date is " & sPasteArray(0) & smFeed
            sMsg &= smFeed
            sMsg &= "To create a Row 2 using a different Start date, cancel and set the calendar date to the desired Start month (dd day portion is ignored)." & smFeed
            sMsg &= smFeed
            sMsg &= "Otherwise, to use new Row 2:" & smFeed
            sMsg &= "     1) Open Excel" & smFeed
            sMsg &= "     2) Click cell A2" & smFeed
            sMsg &= "     3) Click Excel Paste icon" & smFeed
            sMsg &= smFeed
            ' ix is still 77 here, so the note appears whenever pasted row 2 had fewer than 78
            ' cells, including when nothing was pasted.
            If UBound(sPasteArray2) < ix Then
                sMsg &= cmRed & "Note:" & smFeed
                sMsg &= "Row 2 Headers consist of system generated defaults." & smFeed
                sMsg &= "     If you have modifed Row 2 Headers for columns B through Q, " &
                    "you should first copy/paste a worksheet to the software and " &
                      "then run this routine." & smFeed
                sMsg &= smFeed
            End If

            qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(600), "Copy/paste Excel Row 2", "YC", "C", "")

            Refresh()

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Loads presets when the file exists: the first entry of the "Input Data" section is unpacked.
    ''' Any failure is ignored and leaves samRecord unchanged.
    ''' </summary>
    Private Sub psubRefreshInput()
        'refresh input data from presets if presets file exists:
        If File.Exists(smVALRERELPresets) Then
            Try
                Dim alImportedData As ArrayList = modDataFunReadAnyFile(smVALRERELPresets, "Input Data")
                Dim sPackedString As String = CStr(alImportedData(0))
                modUnpack(sPackedString)
                mMenuRefresh.Enabled = True
            Catch
            End Try
        Else
            'set default values from system level defaults
            samRecord(2) = "1"
            ' Without a presets file, the defaults are 1 for the copy row and 2 for the skip-rows
            ' value that psubInitialize reads next.
            samRecord(3) = "2"
        End If

        TboxCopyRow.Text = samRecord(2)
    End Sub

    Private Sub psubSetLV1ColumnNames()

        ' bFASBZERORATEOKAY is also reset each time the headers are set.
        samRecord(14) = "1"                               'this is 1 if rows in spreadsheet are blank for cash flow schedule
        bFASBZERORATEOKAY = False
        With ListView1

            ' Headers come from the short names, so a new paste changes them only after the short
            ' names have been rebuilt.
            .Columns.Item(0).Text = saShortFName(30)
            .Columns.Item(1).Text = "EffectiveRate"       'eff rate
            .Columns.Item(2).Text = saShortFName(8)      'payment

            .Columns.Item(3).Text = saShortFName(24)
            .Columns.Item(4).Text = saShortFName(25)
            .Columns.Item(5).Text = saShortFName(26)
            .Columns.Item(6).Text = saShortFName(2)       'begbal
            .Columns.Item(7).Text = saShortFName(29)      'time
            .Columns.Item(8).Text = saShortFName(3)       'rate
            .Columns.Item(9).Text = saShortFName(22)      'monthly rate
            .Columns.Item(10).Text = saShortFName(1)      'interest
            .Columns.Item(11).Text = saShortFName(6)      'paydown

            .Columns.Item(12).Text = "Row"
            .Columns.Item(13).Text = ""
        End With

        ' Clears the rows through the invoke helper before report widths are applied.
        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)
        If Not bIAmLoaded Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If
    End Sub

#End Region

End Class
