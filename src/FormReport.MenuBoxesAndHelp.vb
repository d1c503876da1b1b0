' Builds the report options form's menu bar, handles entering and leaving the date filter boxes
' and the field-filter values, and drives the shared help panel qRTBTemp with its caption qlblRTB.
' The panel switches between two displays. psubHelpdouse shows the general report help and sets
' bIHaveShownReportsInfo. psubBoxAndFieldHelp clears that flag and shows help for the current date
' box or field, so F1 in psubF1 moves between the two. Leaving a date box checks its value, tags a
' bad box "Error" and disables the print and screen labels, and psubEnterBox later reads that tag.
' The menu builder stores the F7 Window entry's position in iw so psubLeaveFields can disable it.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports PdfSharp.Drawing
Imports System
Imports System.IO
Imports System.Data.OleDb
Partial Public Class FormReport
    Inherits RENLAVO.MasterForm

    ''' <summary>
    ''' Shows the Yes/No expand choice with its caption and gives the label and both radio buttons
    ''' the same tooltip, so hovering over any of the three points to the Help entry.
    ''' </summary>
    Private Sub psubSetLblReportFormat()
        Dim sOutput As String
        sOutput = ""
        RBExpandYes.Visible = True
        RBExpandNo.Visible = True
        lblReportFormat.Text = "Expand Allocation records?"
        lblReportFormat.Visible = True
        sOutput = " Click Help(?) for an overview about Expanding Allocation records " & smFeed & " and why you might want to expand them. "
        ToolTip1.SetToolTip(lblReportFormat, sOutput)
        ToolTip1.SetToolTip(RBExpandYes, sOutput)
        ToolTip1.SetToolTip(RBExpandNo, sOutput)
    End Sub

    ''' <summary>
    ''' Builds the whole menu in a temporary MainMenu and then merges it into MainMenu1. The order
    ''' of the top-level Add calls fixes the indexes that later lines read back through Count - 1.
    ''' </summary>
    Private Sub psubMyMainMenu()
        'To help with testing purposes, this sub does some objects as COLLECTIONS
        'vs the individual objects of Mainmenu1.
        'Mainmenu1 has to be the one to which the others are MERGED
        Dim imainMenu As New MainMenu()
        ' Create a new MenuItem collection
        Dim miCol As Menu.MenuItemCollection = imainMenu.MenuItems
        'At present, no matter the app, everybody gets the same menu file option
        sFileMenuText = ModForm.MainMenu1.MenuItems(0).Text
        ' The File entry copies only the text of the first top-level item of ModForm.MainMenu1.
        ' Its submenu is filled below through tempCol.
        miCol.Add(sFileMenuText)

        'First, change the ELEMENT
        Dim tempCol As Menu.MenuItemCollection = imainMenu.MenuItems(imainMenu.MenuItems.Count - 1).MenuItems
        'But FIRST, deal with the ADDs
        If bEOM Or CStr(smAPPU.Substring(0, 1)) <> "U" Then
            ' JVMenu, AltMenu and NotesMenu are kept in form-level fields, so their handlers can
            ' reach the live items after the merge.
            JVMenu = New MenuItem("Set &Journal Voucher Display", AddressOf JVMenu_Click)
            tempCol.Add(JVMenu)
            ' The FXQ application gets " and Salvage?" in this caption. Every other application
            ' gets a plain "?".
            AltMenu = New MenuItem("Display &Alternates" & If(smAPPU = "FXQ", " and Salvage?", "?"), AddressOf AltMenu_Click)
            tempCol.Add(AltMenu)
            If bmAdditionalReporting Then
                Dim sLabel As String
                ' The text of the previous NotesMenu is kept, so a caption set by
                ' psubAlwaysIncludeNotes_click survives a rebuild. The default text is used only
                ' when the old caption is empty.
                sLabel = NotesMenu.Text
                If sLabel = "" Then sLabel = "&Display Notes: Set default to checked"
                NotesMenu = New MenuItem(sLabel, AddressOf psubAlwaysIncludeNotes_click)
                tempCol.Add(NotesMenu)
            End If
            tempCol.Add("-")
        End If
        ' Exit is always added, whether or not the block above ran.
        tempCol.Add("E&xit.  Close Report Options screen", AddressOf btnEscape_Click)
        If bmMarketing Then
            tempCol.Add("&Marketing Screen", AddressOf psubShowMarketing_click)
        End If
        tempCol = Nothing

        'Now , deal with the INSERTs
        miCol.Add(WBarEdit)

        'Deal with the WINDOWS
        miCol.Add("&Window")
        'Now, see if I can get F7 listed.
        Dim tmpColW As Menu.MenuItemCollection = imainMenu.MenuItems(imainMenu.MenuItems.Count - 1).MenuItems

        ' Records the Window menu's index and its last item index before the F7 entry is added.
        ' The Window menu is empty at this point, so iw(0, 1) is -1.
        iw(0, 0) = imainMenu.MenuItems.Count - 1
        iw(0, 1) = imainMenu.MenuItems(iw(0, 0)).MenuItems.Count - 1
        ' The caption drops "F7" from the button text, so a button reading "F7 Fields" gives
        ' "&Fields". The entry starts disabled.
        tmpColW.Add("&" & Trim(BtnF7.Text.Replace("F7", "")), AddressOf BtnF7_Click).Enabled = False
        ' iw(1, 0) and iw(1, 1) now point to the F7 entry itself. psubLeaveFields uses them to
        ' find it in MainMenu1.
        iw(1, 0) = imainMenu.MenuItems.Count - 1
        iw(1, 1) = imainMenu.MenuItems(iw(1, 0)).MenuItems.Count - 1

        miCol.Add("&Help")
        Dim helpCol As Menu.MenuItemCollection = imainMenu.MenuItems(imainMenu.MenuItems.Count - 1).MenuItems
        helpCol.Add(WBarHelpFiles)
        helpCol.Add("-")

        helpCol.Add("Report &Options - enlarge view", AddressOf lblnavigate_Click)
        helpCol.Add("-")
        ' The caption ends with " &For Date" for end-of-month runs, because those calculate one
        ' date. Otherwise it ends with " &From/Through Dates".
        Dim sAmoTypeCalc As String = "&Calculate " & modAmoType
        If bEOM Then
            sAmoTypeCalc = sAmoTypeCalc & " &For Date"
        Else
            sAmoTypeCalc = sAmoTypeCalc & " &From/Through Dates"
        End If
        helpCol.Add(sAmoTypeCalc,
                AddressOf lblcalcdate1_Click).Enabled = lblCalcDate1.Visible
        If CStr(smAPPU.Substring(0, 1)) <> "U" Then helpCol.Add("Date and Field F&ilters", AddressOf lblDisposedThru_DoubleClick)
        ' The Expand Allocation entry needs bmAllocate and report 97 or 99. Report 97 also gets
        ' Future Projections and report 99 gets Export records. Both use the same click handler.
        If bmAllocate AndAlso (imReportNumber = 97 Or imReportNumber = 99) Then
            helpCol.Add("&Expand Allocation records", AddressOf lblReportFormat_Click)
        End If
        If imReportNumber = 97 Then helpCol.Add("Future &Projections", AddressOf lblFutureText_Click)
        If imReportNumber = 99 Then helpCol.Add("E&xport records", AddressOf lblFutureText_Click)
        helpCol.Add("-")
        helpCol.Add(WBarAbout)
        helpCol = Nothing

        ' Clearing MainMenu1 first leaves it holding only the merged items, so the stored iw
        ' positions match MainMenu1's items.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(imainMenu)

    End Sub

    ''' <summary>
    ''' Opens the print preferences dialog while holding the "P" lock, and shows the wait cursor for
    ''' as long as the dialog is open.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor
        qsubLock("P")
        ' If taking the lock sets imError, the dialog, the dispose and the unlock are all skipped.
        ' Only the cursor is restored.
        If imError <> 0 Then GoTo PrintPrefsError
        Dim PrintPrefs As Form = New FormPrintPrefs()
        Try
            PrintPrefs.ShowDialog(Me)
            ' The GoTo out of the Try still runs the Finally block, so the dialog is disposed and
            ' the lock released before the cursor is reset.
            GoTo PrintPrefsExit
        Catch ex As Exception
            Dim Msg As String
            ' The message joins the legacy Err description with the full exception text, and the
            ' module line names the dialog, for qsubInternalError.
            Msg = Err().Description & smFeed & smFeed & ex.ToString & smFeed
            Dim ProcModule As String
            ProcModule = "An error occurred trying to open (or while operating within) module: " & PrintPrefs.Name & smFeed
            qsubInternalError(ProcModule, Msg)
            GoTo PrintPrefsExit
        Finally
            PrintPrefs.Dispose()
            ' Failures while refreshing or unlocking are swallowed, so the cursor reset below
            ' still runs.
            Try
                Me.Refresh()
                qsubUnLock("P")
            Catch
            End Try
        End Try
PrintPrefsError:
PrintPrefsExit:
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Sets the box's colour for entry and the F1 caption. A box tagged "Error" by psubleaveBoxes
    ''' also reopens date help and the date picker.
    ''' </summary>
    Private Sub psubEnterBox(ByVal bBox As TextBox)
        ModColor.psubModColorSetAControlColor(bBox, "")
        If CStr(bBox.Tag) = "Error" Then
            LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
            LabelF1.Visible = True
            ' The help index comes from the form field iTbox, not from bBox. Callers such as
            ' psubEnter must set iTbox to this box first.
            psubBoxAndFieldHelp(iTbox)
            lblDP1.Visible = True
            DP1.Visible = True
        Else
            ' The report name box and the two value boxes advertise screen help. Every other box
            ' is treated as a date box.
            Select Case bBox.Name
                Case "tboxReportName", "tboxValuesDisplay", "tboxValues"
                    LabelF1.Text = modLabelSetText(LabelF1, "Screen Help  F1")
                    LabelF1.Visible = True
                Case Else
                    LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
                    LabelF1.Visible = True
            End Select
        End If
    End Sub

    Private Sub psubEnter(ByVal iTbox As Integer)
        Dim bBox As TextBox
        bBox = balBoxes(iTbox)
        ' Removes the "Any Date" placeholder on entry so the user types into an empty box.
        ' psubleaveBoxes puts it back when the box is left blank.
        If bBox.Text = "Any Date" Then
            bBox.Text = Nothing
        End If
        psubEnterBox(bBox)
    End Sub
    ''' <summary>
    ''' Runs when focus leaves a date box. It restores the general help, then checks the box at
    ''' index iTbox, but only while bUpdatingTBoxValues is set. The flag is cleared at the end.
    ''' </summary>
    Private Sub psubleaveBoxes()
        Dim sHold As String
        lblError.Visible = False
        psubHelpdouse()
        LabelF1.Text = modLabelSetText(LabelF1, "Screen Help  F1")
        LabelF1.Visible = True
        If bUpdatingTBoxValues Then
            Dim bBox As TextBox
            bBox = balBoxes(iTbox)
            sHold = Trim(bBox.Text)

            'The numeric box may not have been tested THROUGH
            If UCase(sHold) = "ANY DATE" Then
                sHold = ""
                bBox.Text = ""
            End If
            ' The last box in balBoxes is not a date box and skips all date handling. Boxes 0 to 2
            ' are never given "Any Date".
            If iTbox < (balBoxes.Count - 1) Then
                If Trim(sHold) = "" Then
                    ' Example: box 4 left blank shows "Any Date" in panel colour. Box 4 holding a
                    ' value turns light yellow.
                    If iTbox > 2 Then 'Do not change or test the default asterisks
                        sHold = "Any Date"
                        ModColor.psubModColorSetAControlColor(bBox, "PANEL")
                    End If
                Else
                    If iTbox > 2 Then bBox.BackColor = Color.LightYellow
                End If
            End If
            bBox.Text = sHold
            Dim bTBox As TextBox
            bTBox = balBoxes(iTbox)
            ' Checks the box again after the rewrite above. A value that is neither blank nor "Any
            ' Date" goes through modTestDate, and the code reads imError afterwards to decide
            ' whether it failed.
            If iTbox < (balBoxes.Count - 1) Then
                sHold = UCase(Trim(bTBox.Text))
                If sHold <> "ANY DATE" And sHold <> Nothing Then
                    sHold = modTestDate(bTBox.Text)
                Else
                    ' A blank From/Through box clears the error state. A blank box 0 to 2 forces
                    ' imError 9, so those boxes must hold a value.
                    If iTbox > 2 Then
                        imError = 0
                        sHold = "Any Date"
                    Else
                        imError = 9
                    End If
                End If
                ' On error the box is coloured, tagged "Error" for psubEnterBox, and the Escape
                ' button is shown. On success, boxes above 2 take the value modTestDate returned.
                If imError > 0 Then
                    bTBox.BackColor = FColors.LblError.BackColor
                    bTBox.Tag = "Error"
                    btnEscape.Visible = True
                Else
                    If iTbox > 2 Then bTBox.Text = sHold
                    bTBox.Tag = Nothing
                End If
            End If
            ' The decision below uses imError as it stands after psubTestTag.
            psubTestTag()
            If imError > 0 Then
                'Just quit when they try to go to "Print Records:", until this date value has been fixed.
                bLetMeThrough = True
                ' While any error remains, all four print and screen labels stay disabled, so no
                ' report runs with a bad date.
                modLabelEnable(LabelPrintRecords, False)
                modLabelEnable(LabelPrintTotals, False)
                modLabelEnable(LabelCRTRecords, False)
                modLabelEnable(LabelCRTTotals, False)
            Else
                modLabelEnable(LabelPrintRecords, True)
                modLabelEnable(LabelPrintTotals, True)
                modLabelEnable(LabelCRTRecords, True)
                modLabelEnable(LabelCRTTotals, True)
                lblError.Visible = False
                psubHelpdouse()
            End If
            bLetMeThrough = False
            bUpdatingTBoxValues = False
        End If
    End Sub

    ''' <summary>
    ''' Runs when focus leaves the field filters. It hides F7 and disables its Window menu entry at
    ''' the iw(1, *) position saved by psubMyMainMenu.
    ''' </summary>
    Private Sub psubLeaveFields()
        lblError.Visible = False
        psubHelpdouse()
        BtnF7.Visible = False
        MainMenu1.MenuItems(iw(1, 0)).MenuItems(iw(1, 1)).Enabled = False
        If bUpdatingFieldValues Then
            ' List item 0 is the prompt line, so only indexes from 1 to the item count minus 1 are
            ' saved as a filter.
            If iLboxNumber > 0 And iLboxNumber < lboxFields.Items.Count Then
                Dim sHold As String = Nothing
                ' An empty value box passes Nothing, which psubDisplaySearchFields trims and
                ' stores as that field's filter, clearing it.
                If tboxValues.Text <> Nothing Then sHold = modMakeNothing(tboxValues.Text)
                psubDisplaySearchFields(iFieldNumberValue, sHold)
                bLetMeThrough = True
                ' bLetMeThrough is set around the list change, so the list box's own change
                ' handlers can tell the edit came from code.
                lboxFields.Items(0) = "(click to assign filter values)"
                bLetMeThrough = False
            End If
            tboxValues.Text = Nothing
            tboxValues.Enabled = False
        End If
        bUpdatingFieldValues = False
    End Sub

    ''' <summary>
    ''' Stores the filter text for field ifld. It then recounts the active filters, marks or unmarks
    ''' that field's list line, and updates the summary label.
    ''' </summary>
    Private Sub psubDisplaySearchFields(ByVal ifld As Integer, ByVal st As String)
        bLetMeThrough = True
        saFValues(ifld) = Trim(st)
        ' iPos maps a field number to its list index. Each list line begins with the field number
        ' in two digits, so a line at index 5 that starts "07" gives iPos(7) = 5.
        Dim iPos(imMaxFields + 1) As Integer
        Dim i As Integer
        Dim sthis As String
        Dim sTemp As String
        Dim pos As Integer
        iFieldsToSearch = 0
        For i = 1 To imMaxFields
            If saFValues(i) <> Nothing Then iFieldsToSearch += 1
            If i < lboxFields.Items.Count Then
                Try
                    ' A line whose first two characters are not a number is skipped. The catch
                    ' zeroes iPos(i) for that index.
                    pos = CInt(CStr(lboxFields.Items(i)).Substring(0, 2))
                    iPos(pos) = i
                Catch
                    iPos(i) = 0
                End Try
            End If
        Next i
        sthis = lboxFields.Items(iPos(ifld))
        sTemp = sthis
        Dim length As Integer
        length = 0
        length = InStr(1, sthis, smdot, vbTextCompare)
        ' Removes an earlier marker. InStr gives the 1-based position of the first smdot, and the
        ' marker starts with four spaces. For a 9-character name, the smdot is at 14, so
        ' Substring(0, 9) returns the bare name.
        If length > 0 Then sthis = sTemp.Substring(0, length - 5)
        ' A non-blank filter appends the marker again, so a line always carries at most one
        ' marker.
        If Trim(saFValues(ifld)) <> Nothing Then
            sthis = sthis & "    " & smdot & "  Filter  " & smdot
        End If
        bLetMeThrough = True
        lboxFields.Items(iPos(ifld)) = sthis

        ' With no active filters, the list and label blend into the panel and read inactive.
        ' Otherwise the label is framed and counts the active filters.
        If iFieldsToSearch = 0 Then
            With lblNoSearch
                .BorderStyle = BorderStyle.None
                lboxFields.BackColor = PanelFields.BackColor
                .BackColor = lboxFields.BackColor
                .Text = "Field Filters are inactive."
            End With
        Else
            With lblNoSearch
                .BorderStyle = BorderStyle.FixedSingle
                ModColor.psubModColorSetAControlColor(lblNoSearch, "INFO")
                Dim sMore As String = " field has"
                If iFieldsToSearch > 1 Then sMore = " fields have"
                .Text = iFieldsToSearch & sMore & " a  " & smdot & "  Filter  " & smdot
            End With
        End If
        bLetMeThrough = False
    End Sub
    Private Sub psubClose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Puts focus back on the box being edited, with the caret where it was and no selection. With
    ''' no edit in progress, the form itself takes focus.
    ''' </summary>
    Private Sub psubFocus()
        Try
            Dim id As Integer
            If bUpdatingTBoxValues Then
                Dim bBox As New TextBox
                bBox = balBoxes(iTbox)
                ' The caret position is read before Focus and set again afterwards.
                id = bBox.SelectionStart
                bBox.Focus()
                bBox.SelectionStart = id
                bBox.SelectionLength = 0
            ElseIf bUpdatingFieldValues Then
                Dim bBox As New TextBox
                bBox = tboxValues
                id = bBox.SelectionStart
                bBox.Focus()
                bBox.SelectionStart = id
                bBox.SelectionLength = 0
            Else
                Me.Focus()
            End If
        Catch
            Me.Focus()
        End Try
    End Sub
    ''' <summary>
    ''' The F1 handler picks a help display by mode: field values, a date box, the last (title) box,
    ''' or neither.
    ''' </summary>
    Private Sub psubF1()
        If bUpdatingFieldValues Then
            psubBoxAndFieldHelp(iLboxNumber)
            'Refer psubLeaveFields for direction on how to program for when FIELDS are shown:
        ElseIf bUpdatingTBoxValues Then
            If iTbox < (balBoxes.Count - 1) Then
                ' For date boxes, F1 works as a toggle. If the general help is showing, date help
                ' replaces it. Otherwise psubHelpdouse brings the general help back.
                If bIHaveShownReportsInfo Then
                    psubBoxAndFieldHelp(iTbox)
                    psubFocus()
                Else
                    lblError.Visible = False
                    psubHelpdouse()
                End If
                LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
                LabelF1.Visible = True
            Else
                LabelF1.Text = modLabelSetText(LabelF1, "Screen Help  F1")
                LabelF1.Visible = True
                psubHelpdouse()
            End If
        Else
            ' Index 99 falls through to the branch that is neither a date box nor a field edit,
            ' which shows the short "Change values" text. That branch sets
            ' bIJustDisplayedFieldValue, so psubHelpdouse then leaves that display up.
            psubBoxAndFieldHelp(99)
            psubHelpdouse()
        End If
    End Sub
    ''' <summary>
    ''' Fills smTempStore and a screen rectangle for the current date box, the title box or the
    ''' field-value editor, then shows them through qsubRTBHelp. For date boxes it also places the
    ''' date picker.
    ''' </summary>
    Private Sub psubBoxAndFieldHelp(ByVal iHelpbox As Integer)
        ' The general help is hidden first, and its flag is cleared. That is why the next F1 in
        ' psubF1 returns to it.
        If bIHaveShownReportsInfo Then
            qRTBTemp.Visible = False
            qlblRTB.Visible = False
            Me.Refresh()
            bIHaveShownReportsInfo = False
        End If
        bDisplayingDateHelp = False
        Dim smTempStore As String = ""
        Dim RTBLeft As Integer = 0
        Dim RTBTop As Integer = 0
        Dim RTBWidth As Integer = 0
        Dim RTBHeight As Integer = 0
        Dim RTBlabel As String = ""
        If bUpdatingTBoxValues Then
            bIJustDisplayedFieldValue = False
            Dim bBox As TextBox
            bBox = balBoxes(iHelpbox)
            If iHelpbox < (balBoxes.Count - 1) Then
                ' Boxes 0 to 2 get no help text. They still receive the panel rectangle and the
                ' date picker below.
                If iHelpbox < 3 Then
                    'other number fields
                Else
                    ' The box and its selection are saved, so focus and selection can be put back
                    ' after the help appears.
                    bTempHelpBox = bBox
                    iBoxSelectionStartHelp = bBox.SelectionStart
                    iboxSelectionLengthHelp = bBox.SelectionLength
                    Dim sfield As String = ""
                    Dim iToUse As Integer
                    ' Date boxes come in From/Through pairs starting at box 3. Each pair maps to
                    ' one field index whose name is shown. Boxes 7 and 8 use a fixed caption
                    ' instead.
                    Select Case iHelpbox
                        Case 3 To 4 'Date Begins
                            iToUse = 3
                            sfield = saFName(iToUse)
                        Case 5 To 6
                            iToUse = 12
                            sfield = saFName(iToUse)
                        Case 7 To 8
                            iToUse = 18
                            sfield = "Alternate Begin Date"
                        Case 9 To 10 'Sale Date
                            iToUse = 8
                            sfield = saFName(iToUse)
                        Case 11 To 12
                            iToUse = 21
                            sfield = saFName(iToUse)
                        ' A box index past 12 leaves the sub before anything is shown.
                        Case Else
                            'other number fields
                            Exit Sub
                    End Select
                    Try
                        ' The picker opens on the box's date. When the text does not parse, it is
                        ' seeded below.
                        DP1.Value = modGetDate(bTempHelpBox.Text, False)
                    Catch ex As Exception
                        Dim sSeedDate As String = ""
                        'new default
                        Select Case iHelpbox
                            ' Odd boxes are From dates and seed on the first of the month of
                            ' smDate, so "MM/DD/YYYY" becomes "MM/01/YYYY". Even boxes are Through
                            ' dates and seed on smDate itself.
                            Case 1, 3, 5, 7, 9, 11
                                'From dates
                                sSeedDate = smDate.Substring(0, 3) & "01" & smDate.Substring(5)
                            Case 2, 4, 6, 8, 10, 12
                                'Through dates
                                sSeedDate = smDate
                        End Select
                        DP1.Value = modGetDate(sSeedDate, True)
                    End Try
                    Dim sPattern As String
                    sPattern = modfunGetDatePattern()
                    ' The help text is built with inline tokens such as cmBold and cmGreen that
                    ' qsubRTBHelp reads. The leading blank lines leave space for the date picker
                    ' placed over the top of the panel.
                    smTempStore = smFeed & smFeed & smFeed
                    smTempStore &= cmBold & cmFont10 & cmGreen & sfield & " Filter" & smFeed
                    smTempStore &= smFeed
                    smTempStore &= "Filters allow a report to only include certain records." & smFeed
                    Dim sYear As String = smYear.Substring(2, 2)
                    smTempStore &= "Inactive date filters display ""Any Date""." & smFeed
                    smTempStore &= cmFont08 & cmItalic & "     " & "To delete an active date filter, set value to blank.  Do not enter ""Any Date""." & smFeed
                    smTempStore &= smFeed
                    smTempStore &= cmBold & "From: Any Date    Through: Any Date" & smFeed
                    smTempStore &= "Do not test " & sfield & "s." & smFeed
                    smTempStore &= """Any Date"" means to bypass the Filter.  Records with any value in this field will be included." & smFeed
                    smTempStore &= "     If all date Filters are ""Any Date"" and no other field Filters are in use, the report will be comprised of all records." & smFeed
                    smTempStore &= smFeed
                    smTempStore &= cmBold & "From: Any Date    Through: " & sPattern & smFeed
                    smTempStore &= "Only include a record if its " & sfield & " is less than or equal to the Through date." & smFeed
                    smTempStore &= "     A record with a blank field value will be included." & smFeed
                    smTempStore &= smFeed
                    smTempStore &= cmBold & "From: " & sPattern & "     Through: Any Date" & smFeed
                    smTempStore &= "Only include a record if its " & sfield & " contains a " & sPattern & " date AND the date is equal to or greater than From date." & smFeed
                    smTempStore &= "     A record with a blank field value will not be included." & smFeed
                    smTempStore &= smFeed
                    smTempStore &= cmBold & "From: " & sPattern & "     Through: " & sPattern & "." & smFeed
                    smTempStore &= "Only include a record if its " & sfield & " contains a " & sPattern & " date within or equal to the test range dates." & smFeed
                    smTempStore &= "     A record with a blank field value will not be included." & smFeed
                    smTempStore &= smFeed
                    smTempStore &= cmBold & "From: " & ShowAnyDate("01/01/1901") & "    Through: Any Date" & smFeed
                    smTempStore &= "Only include a record if its " & sfield & " IS NOT blank." & smFeed
                    smTempStore &= smFeed
                    smTempStore &= cmBold & "From: Any Date     Through: " & ShowAnyDate("01/01/1901") & smFeed
                    smTempStore &= "Only include a record if its " & sfield & " IS blank." & smFeed
                    smTempStore &= smFeed
                    smTempStore &= "For test purposes, the system sets" & smFeed
                    smTempStore &= "     Filter date From Any Date to: 0/0/0000" & smFeed
                    smTempStore &= "     Filter date Through Any Date to: " & ShowAnyDate("12/31/2199") & smFeed
                    smTempStore &= "     Field value of blank to: 0/0/0000" & smFeed
                    smTempStore &= "Filters can be used in multiple date fields, such as using a range for Begin Date AND Review/Maturity Date." & smFeed
                    smTempStore &= smFeed
                    smTempStore &= moddataType(2)
                End If
                RTBTop = PanelReportName.Top
                RTBWidth = PanelReportName.Width
                RTBLeft = PanelReportName.Left
                ' The date help covers the report name panel and runs down over most of the fields
                ' panel.
                RTBHeight = PanelReportName.Height + PanelFields.Height - 20
                RTBlabel = "F1 or click Help display to close"
                bDisplayingDateHelp = True
                ' Showing the help can take focus away. The saved box is refocused with its
                ' selection restored.
                If iHelpbox > 2 AndAlso Me.ActiveControl.Name <> bTempHelpBox.Name Then
                    bTempHelpBox.Focus()
                    bTempHelpBox.SelectionStart = iBoxSelectionStartHelp
                    bTempHelpBox.SelectionLength = iboxSelectionLengthHelp
                    bIHaveShownReportsInfo = False
                End If
            Else
                'But create an error message for a blank title
                lblError.Top = PanelReportName.Top + PanelReportName.Height + 10
                lblError.Left = PanelReportName.Left + tboxReportName.Left
                lblError.Height = 16
                lblError.Width = tboxReportName.Width
                smTempStore = "Report title can not be blank."
            End If
        Else
            ' Field help sits over the values panel, widened 100 pixels to the left, and the F7
            ' button moves to the top-right corner of the field list.
            RTBTop = PanelValues.Top + tboxValuesDisplay.Top - 10
            RTBWidth = PanelValues.Width + 100
            RTBLeft = PanelValues.Left - 100
            RTBHeight = PanelValues.Height - tboxValuesDisplay.Top - 10
            bIJustDisplayedFieldValue = True
            With BtnF7
                .Top = PanelFields.Top + lboxFields.Top
                .Left = PanelFields.Left + lboxFields.Left + lboxFields.Width - BtnF7.Width
            End With
            RTBlabel = "Field Filters (click here or press Tab to close this display)"
            If bUpdatingFieldValues Then
                ' Index 0 is the list's prompt line. It only resets lblValues and leaves before
                ' any help is displayed.
                If iHelpbox > 0 Then
                    lblValues.Text = saFName(iFieldNumberValue) & ": Only include values matching:"
                    smTempStore = cmBold & "Filter1" & smFeed
                    smTempStore &= cmBold & "Filter2 ...." & smFeed
                    smTempStore &= "Enter one or more Filters to only include records with those values." & smFeed
                    smTempStore &= cmBold & cmGreen & "Field " & CStr(iFieldNumberValue) & " " & saFName(iFieldNumberValue) & smFeed
                    ' The field number selects the example text. Method 6 text appears only when
                    ' bmPPQMethod6 is set, and field 30 takes IDs and ranges.
                    Select Case iFieldNumberValue
                        Case 6  'Amo Method
                            smTempStore &= "Filter value.  Only include records if field is:" & smFeed
                            smTempStore &= cmBold & "1 " & cmSplit & "= Straight line monthly" & smFeed
                            smTempStore &= cmBold & "2 " & cmSplit & "= Sum-of-the-years digits" & smFeed
                            smTempStore &= cmBold & "3 " & cmSplit & "= Straight line, date to date" & smFeed
                            smTempStore &= cmBold & "4 " & cmSplit & "= Accrual disbursement" & smFeed
                            smTempStore &= cmBold & "5 " & cmSplit & "= Balancing adjustment or recurring item" & smFeed
                            If bmPPQMethod6 Then
                                smTempStore &= cmBold & "6 " & cmSplit & "= Total Units and Monthly Units " & smFeed
                                smTempStore &= "   To obtain ""pure"" Method 6 records, you'll need to exclude Total Units and Monthly Units." & smFeed
                                smTempStore &= "   Apply the following partial field value filter, then 6 for Method=6." & smFeed
                                smTempStore &= "   #1.1" & smFeed
                                smTempStore &= "   6" & smFeed
                                smTempStore &= smFeed
                                smTempStore &= pfunIncludeAlpha()
                            End If
                        Case 9, 10  'Open/Sold
                            smTempStore &= pfunIncludeAlpha()
                        Case 4, 5, 19, 22, 24, 25, 26   'number fields
                            smTempStore &= pfunIncludeNumeric()
                        Case 7, 20, 27, 28, 29 'month & year fields
                            smTempStore &= pfunIncludeMonth()
                        Case 30 'Location
                            smTempStore &= "Randomly enter ID numbers and/or range(s)." & smFeed
                            smTempStore &= "Filter values to only include one or more IDs:" & smFeed
                            smTempStore &= "145" & smFeed
                            smTempStore &= "268-379" & smFeed
                            smTempStore &= "12" & smFeed
                            smTempStore &= "10-20*" & smFeed
                            smTempStore &= "    (*If above were all filters, ID 12 would be selected only once)" & smFeed
                        Case Else   'Other fields; alpha
                            smTempStore &= pfunIncludeAlpha()
                    End Select
                    ' Fields 24 to 29 get a note about when their calculated values are taken.
                    If (iFieldNumberValue > 23 And iFieldNumberValue < 30) Then
                        smTempStore &= cmBold & "Note:" & smFeed
                        smTempStore &= "Calculated field values are ""as of"" the Calculate " & modAmoType & " Through Date unless spanning and viewing dates on a month by month basis, in which case Calculated field values can be Filtered before or at the end of the date range." & smFeed
                    End If
                    tboxValues.Focus()
                ElseIf iHelpbox = 0 Then 'Making sure field has the screen help for NOT being current
                    lblValues.Text = "Enter one or more filter values"
                    Exit Sub
                End If
            Else
                smTempStore = "Change values to suit your purpose." & smFeed
                If bEOM Then
                    smTempStore &= "Calculation Date range can be for one month only." & smFeed
                End If
            End If
        End If
        ' Every path that reaches this point shows smTempStore in the rectangle worked out above.
        qsubRTBHelp(RTBLeft, RTBTop, RTBWidth, RTBHeight, smTempStore, RTBlabel)
        BtnF7.BringToFront()
        ' Puts the caret at the start of the help text and gives the panel the shared context
        ' menu.
        qRTBTemp.SelectionStart = 0

        qRTBTemp.ContextMenu = ContextMenu1


        ' Date boxes, including 0 to 2 but not the title box, get the date picker and its label
        ' pinned 4 pixels inside the help panel's top-left corner.
        If bUpdatingTBoxValues Then
            If (iHelpbox < balBoxes.Count - 1) Then
                With lblDP1
                    .Top = qRTBTemp.Top + 4
                    .Left = qRTBTemp.Left + 4
                    .Height = 16
                    .Width = DP1.Width - 2 'this gives a little better view, so it's not the entire viewable area
                    .BringToFront()
                    .Visible = True
                End With
                With DP1
                    .Top = lblDP1.Top + lblDP1.Height
                    .Left = lblDP1.Left
                    .BringToFront()
                    .Visible = True
                End With
            End If
        End If
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Shows the general report help over the values panel, but only when it is not already up and
    ''' no field-value help is showing. It hides the date picker first.
    ''' </summary>
    Private Sub psubHelpdouse()
        If bIHaveShownReportsInfo = False Then
            If bIJustDisplayedFieldValue = False Then
                lblDP1.Visible = False
                DP1.Visible = False
                qRTBTemp.Visible = False
                qlblRTB.Visible = False
                Me.Refresh()
                ' The help key defaults to "R04". Later checks win: with bAuditReport and
                ' bHistoryReconIsMonthly both set, the key ends up "R44".
                Dim Rx As String = "R04"
                If bAuditReport Then
                    Rx = "R40"
                End If

                If bAuditRecap Then Rx = "R41"
                If bHistoryReconIsMonthly Then Rx = "R44"
                ' The height is reduced by the caption label's height, so the panel and its
                ' caption together fill the values panel.
                qsubRTBHelp(PanelValues.Left, PanelValues.Top, PanelValues.Width, PanelValues.Height + 1 - qlblRTB.Height, Rx, smMouseRightClick & " mouse for more Help")
                qRTBTemp.SelectionStart = 0
                qRTBTemp.ContextMenu = ContextMenu1
                ' Setting bIHaveShownReportsInfo makes repeat calls do nothing, and psubF1 reads
                ' it to decide which display F1 switches to.
                bIHaveShownReportsInfo = True
                qRTBTemp.Visible = True
                qlblRTB.Visible = True
                bDisplayingDateHelp = False
                Me.Refresh()
            Else
                'Not sure what to do here.  IDEA is that F1 wouldn't be displayed in 
                'the right bottom corner.
            End If
        End If
    End Sub

End Class
