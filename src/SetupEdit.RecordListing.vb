Option Strict Off
Option Explicit On

''' <summary>
''' Record Listing screen: row i of ListView1 shows almRecords(i); row 0 is the Default record.
''' Column 0 holds the pending action (blank, "New", "Edited" or "Delete"), column 1 the ID
''' (field 30), and each further column the field number held in alColumnFields (or "N" for
''' Notes). Rows flagged "Delete" stay in both lists until F4 writes the Master File.
''' </summary>
Partial Public Class SetupEdit

    ''' <summary>
    ''' Search position for the Keyin find; psubKeyin sets it to 0 for a blank prompt but always
    ''' leaves it at -1 before it returns, whichever text it shows.
    ''' </summary>
    Private iAmIndex As Integer = 0
    ''' <summary>
    ''' Width used to zero-fill a new record's ID so it matches the Master File's IDs; it is taken
    ''' from imodLongestIDLength after the ID list is built in psubReadTheMasterFile.
    ''' </summary>
    Private iLongestIDLength As Integer = 0
    ' Fields a text search looks in: the ID and the description.
    Private iLookup() As Integer = New Integer() {30, 1}
    ''' <summary>
    ''' Rebuilt by pfunColumnFields on every psubFillScreen; pfunRowItem walks the same list, so
    ''' cell k+2 of each row always sits under column header k+2 after the Action and ID columns.
    ''' </summary>
    Private alColumnFields As ArrayList
    ''' <summary>
    ''' Record count including the Default record, taken after the read and again after each
    ''' stay-here save.
    ''' </summary>
    Private iOriginalFileTotal As Integer = 0
    Private bSystemAssignsIDs As Boolean = False
    ''' <summary>
    ''' Designer texts of four labels, trimmed at load, so psubButtonSet and psubLabelCount can put
    ''' back the generic wording after showing record-specific text.
    ''' </summary>
    Private sF4Text As String
    Private sF9Text As String
    Private sF5Text As String
    Private sF7Text As String
    ''' <summary>
    ''' Settings file name, built once in psubGetSetupEditParams; psubSetSetupEditParams writes to
    ''' the same name, so the read must run before any save.
    ''' </summary>
    Private sSetupEditParamsFile As String

#Region "Load"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Order matters here: settings are read before the menu is built because the View menu wording
    ''' depends on them, the Master File is read before the list is filled, and the list exists
    ''' before psubFocus selects anything.
    ''' </summary>
    Private Sub SetupEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The title gains the company name held in column 4 of this company's row of samCompanies.
        Text &= " for " & samCompanies(imCompanyNumber, 4)
        ' The Sort screen lists master-file fields for this kind of application.
        smAppType = "P"
        KeyPreview = True
        qsubSetFormSizes(Me)
        With PanelScreens
            .Left = 2
            .Top = 0
        End With
        ' The menus exist before the blue fade moves the labels (a move changes their visibility): those handlers enable menu items.
        psubGetSetupEditParams()
        psubMyMainMenu()
        ModColor.psubModColorBlueFade(Me, PanelScreens)
        ' salPage gathers the form's own controls and the panel's controls for qsubSetControls,
        ' then is replaced with an empty list.
        salPage = New ArrayList
        salPage.AddRange(Me.Controls)
        salPage.AddRange(PanelScreens.Controls)
        qsubSetControls(salPage)
        salPage = New ArrayList
        ' The list starts one pixel above the bottom of the button panel and takes the rest of the
        ' form's height.
        With ListView1
            .Top = PanelScreens.Top + PanelScreens.Height - 1
            .Height = iMyFormHeight - .Top
        End With

        ' Rerun-report values are restored by the Closed handler.
        bIopenedbmIamRerunningaReport = bmIamRerunningaReport
        sIopenedsmIamRerunningIDNumber = smIamRerunningIDNumber
        bmIWasCalledFromSetUpEdit = True

        ' iaChangeTotals slots: 0 the sum, 1 new records, 2 edited records, 3 records flagged to
        ' delete, as psubLabelCount keeps them.
        ReDim iaChangeTotals(3)
        ' Nothing is pending until a record changes.
        bOkayToEnd = True
        ' The texts are captured before modLabelInit runs on these labels, so they are the
        ' designer wording.
        sF4Text = Trim(LabelF4.Text)
        sF9Text = Trim(LabelF9.Text)
        sF5Text = Trim(LabelF5.Text)
        sF7Text = Trim(LabelF7.Text)
        sEscText = Trim(LabelEsc.Text)
        sEscToolTip = " Exits to System Menu. Does not update the Master File with any New, Edits or Deletes. "
        slblRowNumberToolTip = " The selected row. "
        For Each lbl As Label In New Label() {LabelF1, LabelF2, LabelF4, LabelEsc, LabelF5, LabelF6, LabelF7, LabelF8, LabelF9, LabelSaveStay, LabelDeleteSeveral, LabelTrialBalance, LabelAutoPaste, LabelViewAll, LabelApply, LabelIDList, LabelCreate, LabelEdit, LabelDelete}
            modLabelInit(lbl, 0, True, Trim(lbl.Text), "", True)
        Next
        ' The save and change-count labels stay hidden until psubLabelCount finds a nonzero count
        ' or the list is sorted.
        LabelSaveStay.Visible = False
        LabelApply.Visible = False
        lblChangesNew.Visible = False
        lblChangesEdit.Visible = False
        lblChangesDelete.Visible = False
        LabelTrialBalance.Visible = bmAdditionalReporting
        ' Labels in the order handed to qsubMoveCursor, here at the end of load and again after F1
        ' help.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF5)
            .Add(LabelF6)
            .Add(LabelF7)
            .Add(LabelF8)
            .Add(LabelF9)
            .Add(LabelEsc)
            .Add(LabelF4)
        End With
        With ToolTip1
            .SetToolTip(LabelEsc, sEscToolTip)
            .SetToolTip(LabelF4, " Exits to System Menu. Updates the Master File on disk with all New, Edits and Deletes. ")
            .SetToolTip(LabelSaveStay, " Updates the Master File on disk and stays on this screen. ")
            .SetToolTip(LabelF5, " Adds a new record by copying the selected record. ")
            .SetToolTip(LabelF6, " Adds a new record by copying the Default record. ")
            .SetToolTip(LabelF7, " Opens the Field Editing screen for the selected record. ")
            .SetToolTip(LabelF8, " Edits several records, one after another. ")
            .SetToolTip(LabelF9, " Flags the selected record to be deleted when the Master File is updated, or removes the flag. ")
            .SetToolTip(lblRow, slblRowNumberToolTip)
            .SetToolTip(lblRecordCount, " Records: Existing + New - Delete. ")
        End With

        ' The limit shown is one less than ibShortCount because the Default record is a row too;
        ' with ibShortCount 26 the label reads 25, and psubCreateNewRecord refuses an add once the
        ' list holds 26 rows.
        If bShortFile Then
            lblDemo.Text = "Demo: maximum of " & Format(ibShortCount - 1, "#0") & " records"
            lblDemo.Visible = True
        End If

        psubReadTheMasterFile()
        psubFillScreen()

        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(Me.ListView1)
        psubModColorSetFontSizes()
        ' A failure to maximize is ignored and the form keeps the size set earlier.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch
        End Try
        Me.Cursor = Cursors.Default
        ' With iRow -1 nothing is selected, so psubFocus leaves the record labels in their "select
        ' a record" state.
        iRow = -1
        ' A blank argument shows the ID prompt and clears any earlier search text.
        psubKeyin(" ")
        psubFocus()
        qsubMoveCursor(alMoveCursorArray)

    End Sub

    ''' <summary>
    ''' A new menu is built each time and merged into MainMenu1 after it is cleared, so a rebuild
    ''' replaces the old items instead of adding to them; the File heading copies the text of
    ''' ModForm's first menu.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim MenuMain As New MainMenu
        With MenuMain.MenuItems
            .Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)
            With MenuMain.MenuItems(MenuMain.MenuItems.Count - 1).MenuItems
                WBarFileExit.Text = "Escape/E&xit to System Menu"
                .Add(WBarFileExit)
                .Add("-")
                .Add("&Update Master File on disk now", AddressOf lbllegendSaveFile_Click)
                .Add("&Finished.  Update Master File on disk and close", AddressOf btnF4_Click)
                .Add("-")
                ' Kept in a field so its Enabled state can be changed outside this method.
                menuCopyList = New MenuItem("&Copy records for pasting into a spreadsheet", AddressOf psubCopyList_click)
                menuCopyList.Enabled = bmAdditionalReporting And LabelTrialBalance.Visible
                .Add(menuCopyList)
                If bmMarketing Then
                    .Add("&Marketing Screen", AddressOf psubShowMarketing_click)
                End If
            End With
            .Add("&Edit")
            With MenuMain.MenuItems(MenuMain.MenuItems.Count - 1).MenuItems
                ModColor.mEditFind = New MenuItem("&Find", AddressOf mEditFind_click)
                .Add(ModColor.mEditFind)
            End With
            .Add("&View")
            With MenuMain.MenuItems(MenuMain.MenuItems.Count - 1).MenuItems
                ' The wording follows bViewAllColumns as it stands when the menu is built, which
                ' is why the settings are read first.
                If bViewAllColumns Then
                    .Add("View &fewer fields", AddressOf ViewAllFields_Click)
                Else
                    .Add("View &all fields", AddressOf ViewAllFields_Click)
                End If
                menuNotesDisplay = New MenuItem("Include &Notes on list", AddressOf IncludeNotes_Click)
                menuNotesDisplay.Enabled = bmAdditionalReporting
                .Add(menuNotesDisplay)
                psubSetIncludeNotesMenuItem()
                .Add("Set your own &columns and column order", AddressOf menuTheirColumns_click)
                .Add("-")
                .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
                ' ModColor fills the size submenu, and its first entry is then removed.
                Dim mViewFonts As New MenuItem("Font: &Size only")
                ModColor.pfunModColorGetViewMenuFonts(mViewFonts)
                mViewFonts.MenuItems.RemoveAt(0)
                .Add(mViewFonts)
            End With
            .Add("&IDNumbers")
            With MenuMain.MenuItems(MenuMain.MenuItems.Count - 1).MenuItems
                menuIDCopyList = New MenuItem("&Copy ID List", AddressOf LabelIDListClick)
                .Add(menuIDCopyList)
                .Add("C&hange the ID number of the selected record", AddressOf ChangeIDClick)
                .Add("&Assigned by ...", AddressOf ChangeWhoAssignsIDClick)
                If bmAdditionalReporting Then
                    .Add("-")
                    .Add("&Reorganize Notes file", AddressOf NotesReorgClick)
                End If
            End With
            .Add("&Window")
            ' The Window menu is kept in mWindow.
            mWindow = MenuMain.MenuItems(MenuMain.MenuItems.Count - 1)
            With mWindow.MenuItems
                .Add("&Quick Totals  F2", AddressOf btnF2_Click)
                .Add("&Sort the list", AddressOf Sort_Click)
            End With
            .Add("&Help")
            With MenuMain.MenuItems(MenuMain.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("Screen &Tips", AddressOf btnqtips_Click)
                .Add("Add a new record", AddressOf C33button_click)
                .Add("Edit a record", AddressOf C34button_click)
                .Add("Delete a record", AddressOf C35button_click)
                .Add("Convert and add existing records", AddressOf lblClick2_Click)
                .Add("Keyin ID or Find value", AddressOf lblclick1_Click)
                .Add("-")
                .Add(WBarAbout)
            End With
        End With
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(MenuMain)
    End Sub

    ''' <summary>
    ''' Fills almRecords through qsubReadMasterFile and then builds the lists that run beside it:
    ''' alActions, one blank action per record, and aGLArrayList.
    ''' </summary>
    Private Sub psubReadTheMasterFile()
        qsubReadMasterFile(1)
        ' A file without its Default record gets one, so row 0 is always the Default.
        If almRecords.Count = 0 Then almRecords.Add(modfundataReturnADefaultRecord())
        ' The ID list is built before iLongestIDLength is read, since that value comes from it.
        ModIDReadMasterCreateIDCreateList(False, QBoxPB)
        iLongestIDLength = imodLongestIDLength
        iOriginalFileTotal = almRecords.Count
        alActions = New ArrayList
        ' aGLArrayList: each distinct set of debit, credit and control accounts the records use,
        ' offered by the Field Editing screen when a record's debit account is blank.
        aGLArrayList = New ArrayList
        For i As Integer = 0 To almRecords.Count - 1
            alActions.Add(" ")
            modUnpack(CStr(almRecords(i)))
            ' The set joins trimmed fields 9, 10 and 11 with cmChar; a record with 9 = "1200", 10
            ' = "4000" and 11 blank gives "1200" cmChar "4000" cmChar "".
            Dim sSet As String = Trim(samRecord(9)) & cmChar & Trim(samRecord(10)) & cmChar & Trim(samRecord(11))
            ' The Default record (row 0) and records with a blank field 9 are skipped, and a set
            ' already listed is not added again.
            If i > 0 And Trim(samRecord(9)) <> "" And Not aGLArrayList.Contains(sSet) Then aGLArrayList.Add(sSet)
        Next
    End Sub

#End Region

#Region "Settings"

    ''' <summary>
    ''' Line 1 "Y" views all fields, line 2 "Y" shows Notes, line 3 "Y" lets the system assign new
    ''' IDs without asking, line 4 the user's own field columns ("1,2,N,26").
    ''' </summary>
    Private Sub psubGetSetupEditParams()
        ' For example, smAPPU "AR" and company 3 give "SetupEditar3.txt", so each application and
        ' company keeps its own settings.
        sSetupEditParamsFile = "SetupEdit" & LCase(smAPPU) & imCompanyNumber & ".txt"
        Dim al As ArrayList = modDataFunReadAnyFileNew(sSetupEditParamsFile, "Record Listing settings")
        ' A missing or short file is padded with blank lines, which read as: fewer fields, no
        ' Notes, the user confirms IDs, default columns.
        Do While al.Count < 4
            al.Add("")
        Loop
        bViewAllColumns = (Trim(al(0)) = "Y")
        ' Notes show only when the file says "Y" and additional reporting is on.
        bmmodIDDisplayNotesOnSetupEdit = (Trim(al(1)) = "Y") And bmAdditionalReporting
        bSystemAssignsIDs = (Trim(al(2)) = "Y")
        smSetupEditTheirLVColumns = Trim(al(3))
    End Sub

    ''' <summary>
    ''' Writes the four lines in the order psubGetSetupEditParams reads them; the Notes flag written
    ''' is the combined value, so a saved "Y" becomes "N" if it is saved while additional reporting
    ''' is off.
    ''' </summary>
    Private Sub psubSetSetupEditParams()
        Dim al As New ArrayList
        al.Add(IIf(bViewAllColumns, "Y", "N"))
        al.Add(IIf(bmmodIDDisplayNotesOnSetupEdit, "Y", "N"))
        al.Add(IIf(bSystemAssignsIDs, "Y", "N"))
        al.Add(smSetupEditTheirLVColumns)
        modDatasubSaveAnyFileNew(sSetupEditParamsFile, "Record Listing settings", al, True)
    End Sub

    Private Sub psubGoEditTheirColumns()
        ' Only a changed column string after the dialog closes saves the settings and rebuilds the
        ' list; psubSyncActions runs first so Delete flags held only on the rows survive the
        ' rebuild.
        Dim sWas As String = smSetupEditTheirLVColumns
        Dim f As New FormSetupEditColumns
        Try
            f.ShowDialog(Me)
        Finally
            f.Dispose()
        End Try
        Me.Refresh()
        If sWas <> smSetupEditTheirLVColumns Then
            psubSetSetupEditParams()
            psubSyncActions()
            psubFillScreen()
        End If
        psubFocus()
    End Sub

    Private Sub psubViewAllFields()
        ' Adds every field not yet listed as a column, for this session.
        bViewAllColumns = True
        ' The rebuild redraws the actions from alActions, so the row flags are copied back into it
        ' first.
        psubSyncActions()
        psubFillScreen()
        LabelViewAll.Visible = False
        psubFocus()
    End Sub

    Private Sub psubSetColumnWidths()
        ' Report number 12 is the same number psubFillScreen sets before it calls
        ' modLVsubgetReportWidths.
        modLVsubReopenAndSaveReportWidths(12, ListView1)
    End Sub

#End Region

#Region "List"

    ''' <summary>
    ''' Parallel to almRecords: entry i is the action of record i and of row i (" ", "New", "Edited"
    ''' or "Delete"); every add, reorder or rebuild of almRecords here is mirrored in this list.
    ''' </summary>
    Private alActions As ArrayList

    ''' <summary>
    ''' Returns field numbers as strings plus "N" for Notes; the user's column string wins over the
    ''' default seven fields, View-all appends each field with a nonzero length not already listed,
    ''' and "N" is appended last if Notes are on.
    ''' </summary>
    Private Function pfunColumnFields() As ArrayList
        Dim al As New ArrayList
        If Trim(smSetupEditTheirLVColumns) <> "" Then
            ' Blank entries from doubled or trailing commas are skipped and entries are trimmed,
            ' so "1,,2, 26 ," gives "1", "2", "26".
            For Each s As String In Split(smSetupEditTheirLVColumns, ",")
                If Trim(s) <> "" Then al.Add(Trim(s))
            Next
        Else
            ' The designer's column headers name their fields as "F\n".
            For Each s As String In New String() {"1", "2", "3", "4", "26", "9", "12"}
                al.Add(s)
            Next
        End If
        ' Element 0 counts the fields View-all appended and the following elements hold them; with
        ' fields 5 and 7 appended the array is {2, 5, 7}.
        imSetupEditExtraFields = New Integer() {0}
        If bViewAllColumns Then
            For i As Integer = 1 To imMaxFields - 1
                If iaFLen(i) > 0 AndAlso Not al.Contains(CStr(i)) Then
                    al.Add(CStr(i))
                    ReDim Preserve imSetupEditExtraFields(UBound(imSetupEditExtraFields) + 1)
                    imSetupEditExtraFields(UBound(imSetupEditExtraFields)) = i
                    imSetupEditExtraFields(0) += 1
                End If
            Next
        End If
        ' Users who placed "N" in their own column string keep it where they put it.
        If bmmodIDDisplayNotesOnSetupEdit AndAlso Not al.Contains("N") Then al.Add("N")
        Return al
    End Function

    ''' <summary>
    ''' Unpacks record i into the shared samRecord, overwriting it, so callers pack any edited
    ''' record before calling; the cells follow Action, ID, then alColumnFields.
    ''' </summary>
    Private Function pfunRowItem(ByVal i As Integer) As ListViewItem
        modUnpack(CStr(almRecords(i)))
        Dim filler As New ListViewItem(CStr(alActions(i)))
        filler.SubItems.Add(samRecord(30))
        For Each s As String In alColumnFields
            If s = "N" Then
                ' The note is looked up by the record's ID; psubFillScreen opens the Notes file
                ' whenever "N" is a column.
                filler.SubItems.Add(modIDfunNotesAsSingleCell(modIDfunNotesGetANote(samRecord(30)), True))
            Else
                Dim iField As Integer = CInt(s)
                If saFType(iField) = "D" Then
                    filler.SubItems.Add(ShowAnyDate(samRecord(iField)))
                Else
                    filler.SubItems.Add(samRecord(iField))
                End If
            End If
        Next
        Return filler
    End Function

    ''' <summary>
    ''' Clears and rebuilds every column and row from almRecords and alActions, so a Delete flag
    ''' that exists only on a row is lost unless psubSyncActions ran first.
    ''' </summary>
    Private Sub psubFillScreen()
        alColumnFields = pfunColumnFields()
        If alColumnFields.Contains("N") And bmmodIDNotesIsOpen = False Then modIDsubNotesOpen("C")
        ' BeginUpdate and EndUpdate keep the list from redrawing once per added row.
        ListView1.BeginUpdate()
        ListView1.Items.Clear()
        ListView1.Columns.Clear()
        ListView1.Columns.Add("Action", 46, HorizontalAlignment.Left)
        ListView1.Columns.Add(saShortFName(30), 46, HorizontalAlignment.Left)
        For Each s As String In alColumnFields
            If s = "N" Then
                ListView1.Columns.Add("Notes", 200, HorizontalAlignment.Left)
            Else
                Dim iField As Integer = CInt(s)
                Dim align As HorizontalAlignment = HorizontalAlignment.Left
                ' Money, number and date fields are right-aligned.
                If saFType(iField) = "M" Or saFType(iField) = "N" Or saFType(iField) = "D" Then align = HorizontalAlignment.Right
                ' Width is 7 pixels per character held between 60 and 200: length 4 gives 60,
                ' length 20 gives 140, length 40 gives 200.
                ListView1.Columns.Add(saShortFName(iField), Math.Max(60, Math.Min(200, iaFLen(iField) * 7)), align)
            End If
        Next
        For i As Integer = 0 To almRecords.Count - 1
            ListView1.Items.Add(pfunRowItem(i))
        Next
        ListView1.EndUpdate()
        imRVWidthReportNumber = 12
        modLVsubgetReportWidths(ListView1)
        psubRecordCount()
    End Sub

    ''' <summary>Delete Several flags rows on the list only; the actions follow them before a rebuild.</summary>
    Private Sub psubSyncActions()
        ' Copies column 0 of each row into alActions; the bound is the shorter of the two lists so
        ' a length difference cannot index past either.
        For i As Integer = 0 To Math.Min(ListView1.Items.Count, alActions.Count) - 1
            alActions(i) = ListView1.Items(i).SubItems(0).Text
        Next
    End Sub

    Private Sub psubRecordCount()
        ' Rows minus the Default row minus the flagged deletes: 11 rows with 2 flagged show
        ' "Records: 8"; new records count because they are already rows.
        lblRecordCount.Text = "Records: " & CStr(ListView1.Items.Count - 1 - iaChangeTotals(3))
    End Sub

    ''' <summary>
    ''' Reselects iRow; an index no longer on the list throws, and the catch resets iRow to -1
    ''' before the labels are set.
    ''' </summary>
    Private Sub psubFocus()
        If iRow >= 0 Then
            Try
                ListView1.Items(iRow).Selected = True
            Catch
                iRow = -1
            End Try
        End If
        psubButtonSet()
        ListView1.Focus()
    End Sub

    Private Sub psubKeyin(ByVal sDisplay As String)
        ' A blank argument clears the search text and shows the prompt; otherwise the current
        ' sLookUp is shown with the keys the search accepts.
        If Trim(sDisplay) = "" Then
            sDisplay = " Keyin ID to find:        "
            iAmIndex = 0
            sLookUp = Nothing
        Else
            sDisplay = " Find:  " & qfunampersand(sLookUp) & "   [Backspace] [Delete]   [Enter]=Find First/Next"
        End If
        lblKeyin.Text = sDisplay
        ' The next search starts at the selected row.
        iAmIndex = -1
    End Sub

    ''' <summary>
    ''' bSelected needs iRow above 0, so the Default row counts as unselected for F5, F7 and F9 even
    ''' though its number 0 shows in lblRowNumber; F6 always works, and F8 needs at least one record
    ''' besides the Default.
    ''' </summary>
    Private Sub psubButtonSet()
        Dim bSelected As Boolean = (iRow > 0 And iRow < ListView1.Items.Count)
        Dim bDeleted As Boolean = False
        If bSelected Then bDeleted = (ListView1.Items(iRow).SubItems(0).Text = "Delete")
        If iRow >= 0 And iRow < ListView1.Items.Count Then
            lblRowNumber.Text = CStr(iRow)
        Else
            lblRowNumber.Text = ""
        End If
        modLabelEnable(LabelF5, bSelected And Not bDeleted)
        modLabelEnable(LabelF6, True)
        modLabelEnable(LabelF7, bSelected And Not bDeleted)
        modLabelEnable(LabelF8, ListView1.Items.Count > 1)
        modLabelEnable(LabelF9, bSelected)
        ' With a record selected the labels name what they do to it; otherwise they say how to
        ' select one.
        If bSelected And Not bDeleted Then
            LabelF5.Text = modLabelSetText(LabelF5, "F5  Add a new record as a copy of the selected record")
            LabelF7.Text = modLabelSetText(LabelF7, "F7  Edit the selected record")
        Else
            LabelF5.Text = modLabelSetText(LabelF5, sF5Text)
            LabelF7.Text = modLabelSetText(LabelF7, sF7Text)
        End If
        If bDeleted Then
            LabelF9.Text = modLabelSetText(LabelF9, "Undo Delete Flag  F9")
        ElseIf bSelected Then
            LabelF9.Text = modLabelSetText(LabelF9, "F9  Flag the selected record to Delete")
        Else
            LabelF9.Text = modLabelSetText(LabelF9, sF9Text)
        End If
    End Sub

    Private Sub psubDeletedIDMessage()
        Dim sMsg As String = "This record is flagged to be deleted." & smFeed
        sMsg &= "In order to edit this record, please remove the flag using F9." & smFeed
        qsubOK(sMsg, "Record flagged for deletion")
    End Sub

    ''' <summary>
    ''' Adds iCount to slot iLabel and recomputes slot 0 as the sum of slots 1 to 3; a count of 0
    ''' only refreshes the labels. With 1 new, 2 edits and 1 delete, slot 0 is 4 and bOkayToEnd
    ''' becomes False.
    ''' </summary>
    Private Sub psubLabelCount(ByVal iLabel As Integer, ByVal iCount As Integer)
        iaChangeTotals(iLabel) += iCount
        iaChangeTotals(0) = iaChangeTotals(1) + iaChangeTotals(2) + iaChangeTotals(3)
        lblChangesNew.Text = "New: " & iaChangeTotals(1)
        lblChangesNew.Visible = (iaChangeTotals(1) <> 0)
        lblChangesEdit.Text = "Edits: " & iaChangeTotals(2)
        lblChangesEdit.Visible = (iaChangeTotals(2) <> 0)
        lblChangesDelete.Text = "To delete: " & iaChangeTotals(3)
        lblChangesDelete.Visible = (iaChangeTotals(3) <> 0)
        ' Any pending change blocks a silent close and offers the save labels.
        bOkayToEnd = (iaChangeTotals(0) = 0)
        ' Save-and-stay is offered for pending changes or for a sort not yet written.
        LabelSaveStay.Visible = Not bOkayToEnd Or bWasFileSorted
        If Not bOkayToEnd Then LabelF4.Text = modLabelSetText(LabelF4, sF4Text)
        psubRecordCount()
    End Sub

#End Region

#Region "Records"

    ''' <summary>
    ''' Opens the Field Editing screen on samRecord. imWhat 1 adds, 2 edits, 3 deletes; the caller
    ''' unpacks the record first. Returns with bmChanged set when the record was changed.
    ''' </summary>
    Private Sub psubGoToFields(ByVal iIndex As Integer)
        ' imListBoxNumber receives the index and bmChanged is cleared before the dialog, so a True
        ' afterwards can only come from this run of the Field Editing screen.
        imListBoxNumber = iIndex
        bmChanged = False
        Dim NewForm As Form = New FieldsABC
        Try
            NewForm.ShowDialog(Me)
        Catch ex As Exception
            Dim sDebugInformation As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qsubInternalError("An error occurred trying to open (or while operating within) module: " & NewForm.Name & smFeed, sDebugInformation)
            bmChanged = False
        Finally
            NewForm.Dispose()
        End Try
        Me.Refresh()
    End Sub

    ''' <summary>iIndex 1 copies the selected record, 0 the Default record.</summary>
    Private Sub psubCreateNewRecord(ByVal iIndex As Integer)
        ' Items.Count includes the Default row, matching the limit shown at load.
        If bShortFile And ListView1.Items.Count >= ibShortCount Then
            qsubOK("The Demo holds a maximum of " & Format(ibShortCount - 1, "#0") & " records.", "Demo System")
            PanelHelp.Focus()
            Exit Sub
        End If
        Dim iFrom As Integer = 0
        If iIndex = 1 Then
            ' Copying needs a real record (row 1 or higher); the Default record is copied with F6
            ' instead.
            If iRow < 1 Or iRow >= ListView1.Items.Count Then
                qsubOK("Please select/click a record to copy.", "Add a new record")
                Exit Sub
            End If
            iFrom = iRow
        End If
        modUnpack(CStr(almRecords(iFrom)))
        ' The new ID is the highest plus one, unless the user enters another.
        ModIDAssignNextID(False)
        If Not bSystemAssignsIDs Then
            Dim sID As String = samRecord(30)
            smHelpDescription = modIDFunIsThisIDOkay("N", sID)
            ' The user's ID is used only when the form returns OK with a value other than
            ' smsquare; any other outcome abandons the add.
            If qfunOpenAForm(Me, "GETONEVALUE") And modDialogResult = DialogResult.OK And smHelpDescription <> smsquare Then
                Dim sNew As String = Trim(smHelpDescription)
                ' The test returns either the accepted ID, which is numeric, or a message; a
                ' non-numeric result or a blank entry stops the add, and an empty result stops it
                ' without a message.
                Dim sErr As String = modIDfunTestForValidIDNumber(sNew, iaFLen(30), alModIDNumbers)
                If sNew = "" Or Not IsNumeric(sErr) Then
                    If sErr <> "" Then qsubOK(sErr, "ID number")
                    Exit Sub
                End If
                samRecord(30) = sErr
            Else
                Exit Sub
            End If
        End If
        ' The new ID takes the zero-filled form of the Master File's IDs, as "000000000004".
        samRecord(30) = modZeroFill(samRecord(30), iLongestIDLength)
        ' Calculated fields start over for the new record.
        For i As Integer = 23 To 29
            ' Fields 23 to 29 are cleared, money fields to "0.00" and the rest to blank, so the
            ' copy carries none of the source record's values there.
            If saFType(i) = "M" Then samRecord(i) = "0.00" Else samRecord(i) = ""
        Next
        imWhat = 1
        ' almRecords.Count is the index the new record will take once appended.
        psubGoToFields(almRecords.Count)
        If bmChanged Then
            ' IDs in alModIDNumbers are zero-filled to 12 places, so "4" is stored as
            ' "000000000004", the same form every lookup in this class uses.
            alModIDNumbers.Add(modZeroFill(samRecord(30), 12))
            alModIDNumbers.Sort()
            ' The record, its "New" action and its row are appended together, keeping row i,
            ' almRecords(i) and alActions(i) aligned.
            almRecords.Add(modPack())
            alActions.Add("New")
            iRow = almRecords.Count - 1
            ListView1.Items.Add(pfunRowItem(iRow))
            ListView1.Items(iRow).EnsureVisible()
            psubLabelCount(1, 1)
        End If
        bmChanged = False
        psubFocus()
    End Sub

    ''' <summary>iIndex 0 edits the Default record, any other value the selected record.</summary>
    Private Sub psubEditSelectedRecord(ByVal iIndex As Integer)
        ' iIndex 0 edits the Default record without looking at the selection; otherwise row 0 is
        ' accepted too, since the check here is iRow < 0, unlike copy and delete.
        Dim iEdit As Integer = 0
        If iIndex <> 0 Then
            If iRow < 0 Or iRow >= ListView1.Items.Count Then
                qsubOK("Please select/click a record for Editing.", "Edit a record")
                Exit Sub
            End If
            iEdit = iRow
        End If
        ' A flagged row is refused; the flag is read from the row's Action cell.
        If ListView1.Items(iEdit).SubItems(0).Text = "Delete" Then
            psubDeletedIDMessage()
            Exit Sub
        End If
        modUnpack(CStr(almRecords(iEdit)))
        imWhat = 2
        psubGoToFields(iEdit)
        If bmChanged Then
            almRecords(iEdit) = modPack()
            ' A blank action becomes "Edited" and counts once; an "Edited" row only refreshes the
            ' labels; a "New" row stays "New" and is not counted as an edit.
            If Trim(alActions(iEdit)) = "" Then
                alActions(iEdit) = "Edited"
                psubLabelCount(2, 1)
            ElseIf alActions(iEdit) = "Edited" Then
                psubLabelCount(2, 0)
            End If
            ' The new cell texts are copied into the existing row, so the row object and its Tag,
            ' which holds the action saved by a Delete flag, stay in place.
            Dim item As ListViewItem = pfunRowItem(iEdit)
            For j As Integer = 0 To item.SubItems.Count - 1
                ListView1.Items(iEdit).SubItems(j).Text = item.SubItems(j).Text
            Next
        End If
        bmChanged = False
        ' After editing the Default record through iIndex 0, iRow keeps whatever selection it had.
        If iEdit > 0 Then iRow = iEdit
        psubFocus()
    End Sub

    ''' <summary>
    ''' F9 toggles: the first press saves the current action in the row's Tag and flags it, the
    ''' second puts the saved action back.
    ''' </summary>
    Private Sub psubDeleteRecord()
        If iRow < 1 Or iRow >= ListView1.Items.Count Then
            If iRow = 0 Then
                qsubOK("The Default record can not be deleted." & smFeed & "Please click/select another record.", "Delete a record")
            Else
                qsubOK("Please select/click a record to Delete.", "Delete a record")
            End If
            Exit Sub
        End If
        If ListView1.Items(iRow).SubItems(0).Text = "Delete" Then
            ' Undo restores "New" for a record added this session, else the edit flag or blank.
            alActions(iRow) = CStr(ListView1.Items(iRow).Tag & "")
            ' An empty action is stored as one space, the same value fresh records get.
            If Trim(alActions(iRow)) = "" Then alActions(iRow) = " "
            ListView1.Items(iRow).SubItems(0).Text = alActions(iRow)
            psubLabelCount(3, -1)
        Else
            ListView1.Items(iRow).Tag = alActions(iRow)
            alActions(iRow) = "Delete"
            ListView1.Items(iRow).SubItems(0).Text = "Delete"
            psubLabelCount(3, 1)
        End If
        psubFocus()
    End Sub

    ''' <summary>Drops the rows flagged Delete, recalculates and writes the Master File.</summary>
    Private Sub psubSaveTheMasterFile()
        ' Walks backwards so RemoveAt does not shift rows not yet visited, and stops at 1 so the
        ' Default record is never removed; the flags are read from the rows, not from alActions.
        For i As Integer = ListView1.Items.Count - 1 To 1 Step -1
            If ListView1.Items(i).SubItems(0).Text = "Delete" Then
                modUnpack(CStr(almRecords(i)))
                ' The record's ID is dropped from the ID list too, looked up in its 12-place
                ' zero-filled form.
                Dim iID As Integer = alModIDNumbers.IndexOf(modZeroFill(samRecord(30), 12))
                If iID >= 0 Then alModIDNumbers.RemoveAt(iID)
                almRecords.RemoveAt(i)
            End If
        Next
        Me.Cursor = Cursors.WaitCursor
        qsubCalculateMasterFile(smDate, smDate, "Calculating records")
        qsubSaveMasterFile(2)
        Me.Cursor = Cursors.Default
        ' Counts and the sort flag are reset here; bOkayToEnd is set by the callers, directly in
        ' psubF4 or through psubLabelCount in psubStayHereSave.
        iaChangeTotals = New Integer(3) {}
        bWasFileSorted = False
    End Sub

    Private Sub psubF4()
        ' The file is written only when there is a pending change or a sort.
        If Not bOkayToEnd Or bWasFileSorted Then psubSaveTheMasterFile()
        bOkayToEnd = True
        bWasFileSorted = False
        psubClose()
    End Sub

    Private Sub psubStayHereSave()
        If Not bOkayToEnd Or bWasFileSorted Then
            psubSaveTheMasterFile()
            ' After the save almRecords no longer holds the deleted records, so the actions are
            ' rebuilt blank at the new length before the list is refilled.
            iOriginalFileTotal = almRecords.Count
            alActions = New ArrayList
            For i As Integer = 0 To almRecords.Count - 1
                alActions.Add(" ")
            Next
            psubFillScreen()
            ' With the totals zeroed this hides the change labels and sets bOkayToEnd back to
            ' True.
            psubLabelCount(0, 0)
            qsubOK("The Master File has been updated on disk.", "Master File saved")
        End If
        iRow = -1
        psubFocus()
    End Sub

    Private Sub psubEscape()
        ' While TboxMRDelete is showing, Escape hands over to psubLabelApply(False) and returns
        ' without closing.
        If TboxMRDelete.Visible Then
            psubLabelApply(False)
            Exit Sub
        End If
        If Not bOkayToEnd Or bWasFileSorted Then
            Dim sMsg As String
            If Not bOkayToEnd Then
                sMsg = "Changes have occurred to the Master File but have not been saved to disk." & smFeed
                sMsg &= "If you escape, changes to the Master File will not be saved." & smFeed
            Else
                sMsg = "The Master File has been sorted but not saved to disk." & smFeed
                sMsg &= "If you escape, the sort order will revert to its original order." & smFeed
            End If
            sMsg &= smFeed & "Are you sure you want to escape?" & smFeed
            ' The default answer is "N"; only "Y" clears the flags so the screen closes.
            If qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(300), "Escape question", "YN", "N", "2") = "Y" Then
                bOkayToEnd = True
                bWasFileSorted = False
            End If
        End If
        If bOkayToEnd And Not bWasFileSorted Then
            psubClose()
        Else
            psubFocus()
        End If
    End Sub

    Private Sub psubClose()
        ' Edits not written to disk are dropped: the next reader rereads the Master File.
        If Not bOkayToEnd Or bWasFileSorted Then almRecords = New ArrayList
        bOkayToEnd = True
        Me.Close()
    End Sub

    Private Sub psubF1()
        ' Help topic "C00" is shown, then the cursor labels are passed to qsubMoveCursor again.
        qsubQuickHelp("C00")
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    Private Sub psubQuickTotals()
        ' The totals are taken over the records as they are now, including unsaved changes.
        psubmodLVQuickTotal(Me, False, QBoxGraph, QBoxPB)
        psubFocus()
    End Sub

    ''' <summary>
    ''' bSort True asks the Sort screen for a column and sorts the records (Default stays first);
    ''' False only rebuilds the list.
    ''' </summary>
    Private Sub psubF2(ByVal bSort As Boolean)
        ' Row flags are copied into alActions first, both because psubFillScreen rebuilds from it
        ' and because sorting on the Action column uses it.
        psubSyncActions()
        If bSort Then
            If bDoNotSortList Then Exit Sub
            smDescription = Nothing
            Dim f As New FormSort
            Try
                f.ShowDialog(Me)
            Finally
                f.Dispose()
            End Try
            Me.Refresh()
            ' smDescription is cleared before the dialog, so Nothing afterwards means no column
            ' was chosen.
            If smDescription Is Nothing Then Exit Sub
            Dim sCode As String = smDescription
            ' A trailing "-" means descending; "00" sorts on the Action column and "30" on the ID,
            ' and any other code skips its first two characters, so a four-character code ending
            ' "12" sorts on field 12.
            Dim bDown As Boolean = sCode.EndsWith("-")
            If bDown Then sCode = sCode.Substring(0, Len(sCode) - 1)
            Dim iField As Integer = 0
            If sCode = "00" Then
                iField = 0
            ElseIf sCode = "30" Then
                iField = 30
            Else
                iField = CInt(sCode.Substring(2))
            End If
            Dim alKeys As New ArrayList
            ' Sorting starts at 1 so the Default record keeps row 0.
            For i As Integer = 1 To almRecords.Count - 1
                modUnpack(CStr(almRecords(i)))
                Dim sKey As String
                If iField = 0 Then
                    sKey = CStr(alActions(i))
                ElseIf saFType(iField) = "D" Then
                    sKey = modDateYYYY(ChangeToMDY(samRecord(iField)))
                Else
                    sKey = ModSort.pfunModSort(iField, samRecord(iField), saFType(iField), iaFLen(iField))
                End If
                ' Each key carries the record's old index as nine digits, which keeps keys
                ' distinct, keeps equal keys in their old order and finds the record again: row 7
                ' keyed "SMITH" becomes "SMITH" cmChar "000000007".
                alKeys.Add(sKey & cmChar & Format(i, "000000000"))
            Next
            alKeys.Sort()
            ' Reversing the sorted keys also reverses the order of equal keys.
            If bDown Then alKeys.Reverse()
            Dim alRecords As New ArrayList
            Dim alNewActions As New ArrayList
            ' Records and actions are rebuilt together with the Default first, keeping both lists
            ' parallel.
            alRecords.Add(almRecords(0))
            alNewActions.Add(alActions(0))
            For Each s As String In alKeys
                Dim i As Integer = CInt(Split(s, cmChar)(1))
                alRecords.Add(almRecords(i))
                alNewActions.Add(alActions(i))
            Next
            almRecords = alRecords
            alActions = alNewActions
            ' A sort alone counts as unsaved, so F4 writes the file and Escape asks first.
            bWasFileSorted = True
            LabelSaveStay.Visible = True
        End If
        ' With bSort False only the sync and this rebuild run.
        psubFillScreen()
        iRow = -1
        psubFocus()
    End Sub

#End Region

#Region "ID numbers, Notes, copies"

    Private Sub psubChangeIDNumber()
        ' The Default record's ID can not be changed; a record must be selected at row 1 or
        ' higher.
        If iRow < 1 Or iRow >= ListView1.Items.Count Then
            qsubOK("Please select/click a record whose ID number is to be changed.", "Change ID number")
            Exit Sub
        End If
        modUnpack(CStr(almRecords(iRow)))
        Dim sOld As String = samRecord(30)
        smHelpDescription = modIDFunIsThisIDOkay("C", sOld)
        If qfunOpenAForm(Me, "GETONEVALUE") And modDialogResult = DialogResult.OK And smHelpDescription <> smsquare Then
            ' Same rule as a new ID: a numeric result is the accepted ID, anything else is a
            ' message or a silent stop.
            Dim sErr As String = modIDfunTestForValidIDNumber(Trim(smHelpDescription), iaFLen(30), alModIDNumbers)
            If Not IsNumeric(sErr) Then
                If sErr <> "" Then qsubOK(sErr, "ID number")
                Exit Sub
            End If
            samRecord(30) = sErr
            almRecords(iRow) = modPack()
            ' The old ID is replaced in the sorted ID list in its 12-place zero-filled form.
            Dim iID As Integer = alModIDNumbers.IndexOf(modZeroFill(sOld, 12))
            If iID >= 0 Then alModIDNumbers.RemoveAt(iID)
            alModIDNumbers.Add(modZeroFill(sErr, 12))
            alModIDNumbers.Sort()
            ' Notes follow the record to its new ID.
            If bmAdditionalReporting Then
                If bmmodIDNotesIsOpen = False Then modIDsubNotesOpen("C")
                Dim sNote As String = modIDfunNotesGetANote(sOld)
                ' A non-blank note is saved under the new ID, cleared under the old one, and the
                ' Notes file is written at once, not with the Master File.
                If Trim(sNote) <> "" Then
                    modIDsubNotesSaveANote(sErr, sNote)
                    modIDsubNotesSaveANote(sOld, "")
                    modIDsubSaveTheNotesFile()
                End If
            End If
            ListView1.Items(iRow).SubItems(1).Text = sErr
            ' Only a blank action becomes "Edited" and counts; "New" and "Edited" rows keep their
            ' action.
            If Trim(alActions(iRow)) = "" Then
                alActions(iRow) = "Edited"
                ListView1.Items(iRow).SubItems(0).Text = "Edited"
                psubLabelCount(2, 1)
            End If
        End If
    End Sub

    Private Sub psubChangeWhoAssignsIDNumber()
        Dim sMsg As String = "New ID numbers are currently assigned by "
        If bSystemAssignsIDs Then sMsg &= "the system." Else sMsg &= "you (the system proposes the next number)."
        sMsg &= smFeed & smFeed & "Y = the system assigns the next ID number without asking" & smFeed
        sMsg &= "N = the system proposes the next ID number, which you can change" & smFeed
        ' The current setting is the default answer; any answer other than Y or N leaves the
        ' setting and the file alone.
        Dim s As String = qfunMsgBox(sMsg, "Who assigns ID numbers", "YNC", IIf(bSystemAssignsIDs, "Y", "N"), "")
        If s = "Y" Or s = "N" Then
            bSystemAssignsIDs = (s = "Y")
            psubSetSetupEditParams()
        End If
    End Sub

    Private Sub psubQuickCopyIDs()
        ' The header line is the ID field's short name, followed by column 1 of every row after
        ' the Default; the message subtracts the header, while iClipBoardCount adds all lines.
        Dim al As New ArrayList
        al.Add(saShortFName(30))
        For i As Integer = 1 To ListView1.Items.Count - 1
            al.Add(ListView1.Items(i).SubItems(1).Text)
        Next
        Dim sPathAndFilename As String = modfungetVALRERELUserFolderpath() & msTempFile
        modDatasubSaveAnyFileNew(sPathAndFilename, "ReportView", al, True)
        qsubSetDataObjectFromAFile(sPathAndFilename)
        iClipBoardCount += al.Count
        qsubOK(CStr(al.Count - 1) & " ID numbers have been copied to the Clipboard.", "Copy ID List")
    End Sub

    ''' <summary>Drops the Notes of IDs no longer in the Master File and saves the Notes file.</summary>
    Private Sub psubNotesReorg()
        If bmmodIDNotesIsOpen = False Then modIDsubNotesOpen("C")
        Dim iDropped As Integer = 0
        ' The ID of each note line is the text before its first TAB; lines run backwards so
        ' RemoveAt does not skip any.
        For i As Integer = alModIDNotesFile.Count - 1 To 0 Step -1
            Dim sID As String = Split(CStr(alModIDNotesFile(i)), vbTab)(0)
            ' IDs are compared zero-filled to 12 places; notes of records added this session are
            ' kept, and so are notes of flagged records, whose IDs leave the list only when the
            ' Master File is saved.
            If alModIDNumbers.IndexOf(modZeroFill(sID, 12)) < 0 Then
                alModIDNotesFile.RemoveAt(i)
                iDropped += 1
            End If
        Next
        If iDropped > 0 Then
            ' The changed flag is set before the Notes file is saved.
            bmmodIDNotesChanged = True
            modIDsubSaveTheNotesFile()
        End If
        qsubOK(CStr(iDropped) & modfunPlural(iDropped, " note was", " notes were") & " removed (records no longer in the Master File).", "Reorganize Notes file")
    End Sub

    Private Sub psubRunTrialBalance()
        ' Report 1 is the Trial Balance subsidiary listing.
        imReportNumber = 1
        ' The report screen opens with imReportNumber 1.
        qfunOpenAForm(Me, "REPORTS")
        psubFocus()
    End Sub

    ''' <summary>
    ''' Chooses AutoPaste fields and values on the Default record's Field Editing screen; the
    ''' fields it changes become alSetupEditAutoPasteFields ("field" cmChar "value").
    ''' </summary>
    Private Sub psubAutoPasteEditDefaultRecord()
        Dim sDefault As String = CStr(almRecords(0))
        modUnpack(sDefault)
        ' A copy of the Default's fields is taken before editing so the changed fields can be
        ' found afterwards.
        Dim saBefore() As String = CType(samRecord.Clone, String())
        imWhat = 2
        psubGoToFields(0)
        ' Each run replaces the earlier AutoPaste list; with no change the list stays empty and
        ' AutoPaste turns off.
        alSetupEditAutoPasteFields = New ArrayList
        If bmChanged Then
            For i As Integer = 1 To imMaxFields - 1
                ' Fields 1 to imMaxFields - 1 are compared, and a changed field 9 set to "1200"
                ' gives "9" cmChar "1200"; samRecord is not packed back into almRecords(0), so the
                ' Default record stays as it was.
                If samRecord(i) <> saBefore(i) Then alSetupEditAutoPasteFields.Add(CStr(i) & cmChar & samRecord(i))
            Next
        End If
        bmChanged = False
        bmSetupEditAutoPasteIsActive = (alSetupEditAutoPasteFields.Count > 0)
        If bmSetupEditAutoPasteIsActive Then
            qsubOK("AutoPaste is active for " & alSetupEditAutoPasteFields.Count & modfunPlural(alSetupEditAutoPasteFields.Count, " field.", " fields.") & smFeed & "The Default record was not changed.", "AutoPaste")
        End If
        psubFocus()
    End Sub

    ''' <summary>Rows of a ListView from column iFirst to iLast as TAB lines, the header first.</summary>
    Private Function modfunListViewCopyRangePbar(ByVal lv As ListView, ByVal iFirst As Integer, ByVal iLast As Integer, ByVal bHeader As Boolean, ByVal pb As ProgressBar) As ArrayList
        Dim al As New ArrayList
        Dim s As String
        ' Columns iFirst to iLast are both included, TAB-separated with no TAB after the last.
        If bHeader Then
            s = ""
            For j As Integer = iFirst To iLast
                s &= lv.Columns(j).Text
                If j < iLast Then s &= vbTab
            Next
            al.Add(s)
        End If
        ' Every row is copied, the Default row 0 among them.
        For i As Integer = 0 To lv.Items.Count - 1
            s = ""
            For j As Integer = iFirst To iLast
                s &= lv.Items(i).SubItems(j).Text
                If j < iLast Then s &= vbTab
            Next
            al.Add(s)
            Try
                ' The bar moves on rows 0, 100, 200 and so on to i + 1 capped at its Maximum, so
                ' row 200 sets 201; any error setting it is ignored.
                If i Mod 100 = 0 Then pb.Value = Math.Min(pb.Maximum, i + 1)
            Catch
            End Try
        Next
        Return al
    End Function

#End Region

End Class
