' Maintains the list of saved custom reports held in a text file. psubFillScreen reads each packed
' record into alMyReports and mirrors it row for row in ListView1, whose first column carries a
' pending action ("New", "Edited", "Delete" or blank). Create, edit and delete go through
' psubGoToFields, which unpacks a record into the shared samMethod array and, for new and edit,
' shows the FieldsMyReports dialog; psubUpdateRecords then packs samMethod back into both lists.
' Changes stay in memory, counted in iaChangeTotals, until psubF4 removes the rows flagged Delete
' and writes the file; Escape or closing the form with pending changes asks before discarding
' them. F3 runs the selected report through the report options form chosen by smAPPU, and
' printable keystrokes build a lookup string shown in lblKeyin.
Imports System.ComponentModel
Public Class SetupEditMyReports
   Inherits MasterForm
   ''' <summary>
   ''' Placeholder record used when the file yields no records; Load appends separator-delimited
   ''' fields (a blank, "2" or "3", and filter flag "N") so it unpacks like a saved record.
   ''' </summary>
   Private sDisplayIfNoFile As String = "My name for this report"
   ''' <summary>
   ''' The F-key label texts are captured at Load so psubButtonSet and psubLabelCount can put the
   ''' designer wording back after showing state-specific text.
   ''' </summary>
   Private sF4Text As String
   Private sF5Text As String
   Private sF3Text As String
   Private sF7Text As String
   Private sF9Text As String
   Private sEscText As String
   Private sEscToolTip As String
   Private iDeletedSeveral As Integer = 0
   ''' <summary>
   ''' Labels in the order handed to qsubMoveCursor whenever a dialog, help window or report screen
   ''' returns control to this form.
   ''' </summary>
   Private alMoveCursorArray As ArrayList
   ''' <summary>
   ''' One packed string per report, index-aligned with ListView1 rows; psubUpdateRecords,
   ''' psubDeleteRecord and psubF4 rely on row i and item i being the same report.
   ''' </summary>
   Private alMyReports As ArrayList
   ''' <summary>
   ''' Base file name; Load may insert a program letter into it or replace it with a per-company
   ''' name, and psubFillScreen must only read it after that.
   ''' </summary>
   Private sReportFileName As String = "MyReports.txt"
   Private bIAmOpen As Boolean = False
   ''' <summary>
   ''' Slot 1 counts new reports, slot 2 edit sessions, slot 3 rows flagged for deletion; slot 0 is
   ''' recomputed as their sum by psubLabelCount.
   ''' </summary>
   Private iaChangeTotals(3) As Integer
   ''' <summary>
   ''' True while nothing unsaved is pending; psubEscape and the Closing handler prompt when it is
   ''' False.
   ''' </summary>
   Private bOkayToEnd As Boolean = True
   ''' <summary>
   ''' Record count as loaded; rows at or beyond this index were added during the session, so
   ''' undoing their delete flag restores "New" rather than a blank.
   ''' </summary>
   Private iOriginalFileTotal As Integer = 0
   Private bScreenFilled As Boolean = False
   ''' <summary>
   ''' Lookup text typed over the list, capped at 15 characters; Nothing when empty.
   ''' </summary>
   Private sLookUp As String = Nothing
   ''' <summary>
   ''' Set to -1 by every psubKeyin call and to the found row after a successful search.
   ''' </summary>
   Private iAmIndex As Integer = 0
   Private filler As ListViewItem
   Private bIsIndexSet As Boolean
   ''' <summary>
   ''' Selected row, shared by ListView1 and alMyReports, or -1 when no row is selected.
   ''' </summary>
   Private iRow As Integer = -1
   ''' <summary>
   ''' Indexes into samMethod that the lookup compares against.
   ''' </summary>
   Private iLookup() As Integer = New Integer() {1, 2}
   ''' <summary>
   ''' Set once psubThreadSort has reordered the list; like pending changes, it makes psubF4 save
   ''' and psubEscape ask before leaving.
   ''' </summary>
   Private bWasFileSorted As Boolean = False
   ''' <summary>
   ''' Held True from the Shift KeyDown (code 16) until Shift's KeyUp, so shifted digits and
   ''' punctuation are mapped to their symbols.
   ''' </summary>
   Private bShiftKey As Boolean = False
   ''' <summary>
   ''' Slots (1,0) and (1,1) hold the menu index and item index of the Finished entry so
   ''' psubLabelCount can enable and retitle it later.
   ''' </summary>
   Private iFile(2, 2) As Integer
   Private iView(2, 2) As Integer
   Private iW(2, 3) As Integer
   Private sMethodNameToCopy As String = ""

#Region " Local Methods "

   ''' <summary>
   ''' Builds the form's menu from scratch: File reuses the caption of the main form's first menu
   ''' and starts with Finished disabled until a change is counted; the result replaces MainMenu1's
   ''' items through MergeMenu.
   ''' </summary>
   Private Sub psubMyMainMenu()
      Dim MenuMain As New MainMenu
      With MenuMain.MenuItems
         .Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)
         With MenuMain.MenuItems(MenuMain.MenuItems.Count - 1).MenuItems
            WBarFileExit.Text = "Escape/E&xit to System Menu"
            .Add(WBarFileExit)
            .Add("-")
            .Add("&Finished.  Update Master Reports File on disk and close", AddressOf btnF4_Click).Enabled = False
            ' File is the only top menu so far and Finished its third item (exit, separator,
            ' Finished), so the stored indexes come out as 0 and 2.
            iFile(1, 0) = MenuMain.MenuItems.Count - 1
            iFile(1, 1) = MenuMain.MenuItems(iFile(0, 0)).MenuItems.Count - 1
         End With
         .Add("&Edit")
         With MenuMain.MenuItems(MenuMain.MenuItems.Count - 1).MenuItems
            ModColor.mEditFind = New MenuItem("&Find", AddressOf mEditFind_click)
            .Add(ModColor.mEditFind)
         End With
         .Add("&View")
         With MenuMain.MenuItems(MenuMain.MenuItems.Count - 1).MenuItems
            .Add("&Font: Set display style and size", AddressOf qsubmenuLVFontFamily_Click)
            Dim mViewFonts As New MenuItem("Font: &Size only")
            ' ModColor fills the size submenu with its shared font entries, and the first of them
            ' is removed before the submenu is added.
            ModColor.pfunModColorGetViewMenuFonts(mViewFonts)
            mViewFonts.MenuItems.RemoveAt(0)
            .Add(mViewFonts)
         End With
         .Add("&Help")
         With MenuMain.MenuItems(MenuMain.MenuItems.Count - 1).MenuItems
            .Add(WBarHelpFiles)
            .Add("-")
            .Add("MyReports Overview", AddressOf lblChanges_DoubleClick)
            .Add("-")
            .Add(WBarAbout)
         End With
      End With
      ' Clearing first means MergeMenu leaves only the menus built here on the form.
      MainMenu1.MenuItems.Clear()
      MainMenu1.MergeMenu(MenuMain)
   End Sub

   ''' <summary>
   ''' Runs the selected report: unpacks row iRow into samMethod, copies its title, options and
   ''' filters into the ModCustomer report settings, then opens the report options form for the
   ''' current application code.
   ''' </summary>
   Private Sub psubRunTheReport()
      modAllocateUnpackMethod(alMyReports.Item(iRow))

      ReDim ModCustomer.smMyReportOptions(5)
      ModCustomer.smMyReportOptions(0) = samMethod(2) 'Customer Wantsxmit Data Filters
      ModCustomer.smMyReportOptions(1) = samMethod(3) 'Customer wants labels
      ' Slots 4 and 5 repeat slots 0 and 1, so the six-slot array carries the same two options
      ' twice.
      ModCustomer.smMyReportOptions(4) = ModCustomer.smMyReportOptions(0)
      ModCustomer.smMyReportOptions(5) = ModCustomer.smMyReportOptions(1)
      ModCustomer.samReports(0, 1) = samMethod(1) '                                                     Title
      ModCustomer.samReports(0, 2) = "READ CW00 CPMYREPORT SW01 PW01"  'Selection lines, readwrite data
      ModCustomer.smMyReportFilters = ""
      ' Filters are passed only when samMethod(4) is "Y"; with any other flag the report gets an
      ' empty filter string.
      If samMethod(4) = "Y" Then ModCustomer.smMyReportFilters = samMethod(5) '                         Filters
      ModCustomer.bEOM = False
      ModCustomer.imReportNumber = 96 '                                                                 ReportNumber not important, but not "0"
      sShellProgramName = ""
      smPrintOptions = " 1111"
      Dim iy As Integer
      iy = Cursor.Position.Y
      Me.Cursor = Cursors.WaitCursor
      ModCustomer.bmMyReportsIsActive = True
      ' samMethod is packed before the report form opens and unpacked after it returns, so the
      ' checks below see this report's stored values again.
      Dim sMethodHold As String = modAllocatePackMethod()
      ' The application code picks the options form; "ILE" and "ILI" share one, and any code not
      ' listed opens "REPORTS".
      Select Case smAPPU
         Case "SRQ"
            qfunOpenAForm(Me, "REPORTSSRQ")
         Case "RTQ"
            qfunOpenAForm(Me, "REPORTSRTQ")
         Case "ILE", "ILI"
            qfunOpenAForm(Me, "REPORTSILF")
         Case "LSQ"
            qfunOpenAForm(Me, "REPORTSLSBO")
         Case Else
            qfunOpenAForm(Me, "REPORTS")
      End Select
      modAllocateUnpackMethod(sMethodHold)
      ' Only for reports with filters on: compares the filters left by the report form with the
      ' stored ones and asks which to keep.
      If samMethod(4) = "Y" Then
         Me.Refresh()
         If smMyReportFilters <> samMethod(5) Then
            Dim sMsg As String
            sMsg = "While on the Report Options screen, Field Filters were changed from what they had been." & smFeed
            sMsg &= smFeed
            sMsg &= "Previous= " & samMethod(5) & smFeed
            sMsg &= "Current= " & smMyReportFilters & smFeed
            sMsg &= cmItalic & "Layout: FieldNumber" & smsquare & "Filter1" & smsquare & "Filter2" & smdot & "NextFieldNumber" & smsquare & "Filter1 ...." & smFeed
            sMsg &= smFeed
            sMsg &= smFeed
            sMsg &= "Do you want to retain the Current Field Filters?" & smFeed
            sMsg &= smFeed
            sMsg &= "Yes = retain Current Field Filters." & smFeed
            sMsg &= "No = retain Previous Field Filters." & smFeed
            ' Yes stores the new filters as an edit: imWhat 2 with bmChanged True makes
            ' psubUpdateRecords repack samMethod into row iRow and count one edit, which also
            ' marks the session as unsaved. No leaves the stored filters as they were.
            If qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Retain changed Field Filters?", "YN", "Y", "") = "Y" Then
               samMethod(5) = ModCustomer.smMyReportFilters
               bmChanged = True
               imWhat = 2
               psubUpdateRecords()
            End If
         End If

      End If
      ' Cleared once the report form has returned and any filter change has been applied.
      ModCustomer.bmMyReportsIsActive = False
      qsubMoveCursor(alMoveCursorArray)
      Me.Refresh()

   End Sub

   ''' <summary>
   ''' Sets the text and enabled state of the F3, F7 and F9 labels from iRow and the selected row's
   ''' action column; the keyboard and context menu both read these states.
   ''' </summary>
   Private Sub psubButtonSet()
      Dim bEnable7 As Boolean = False
      Dim bEnable9 As Boolean = False

      modLabelEnable(LabelF3, False)
      Dim iTotalMyReports As Integer = alMyReports.Count
      'may be new report with no actions
      Select Case iRow
         ' With no selection, run, edit and delete stay disabled; F9 says delete is inactive when
         ' the list holds fewer than two rows, since the only one would be the undeletable first
         ' report.
         Case -1
            LabelF7.Text = modLabelSetText(LabelF7, "Double click a Method to edit")
            If ListView1.Items.Count < 2 Then
               LabelF9.Text = modLabelSetText(LabelF9, "Delete is inactive")
            Else
               LabelF9.Text = modLabelSetText(LabelF9, sF9Text)
            End If

         ' Any selected row first enables run, edit and delete, then narrows them: row 0 can't be
         ' deleted, and a row flagged "Delete" allows only undoing the flag.
         Case 0 To 999999
            bEnable7 = True
            bEnable9 = True
            modLabelEnable(LabelF3, True)
            If iRow = 0 Then
               LabelF9.Text = modLabelSetText(LabelF9, "1st can't be deleted")
               bEnable9 = False
            Else
               LabelF9.Text = modLabelSetText(LabelF9, "Flag to Delete  F9")
            End If
            If ListView1.Items(iRow).SubItems(0).Text = "Delete" Then
               modLabelEnable(LabelF3, False)
               bEnable7 = False
               LabelF7.Text = modLabelSetText(LabelF7, "To edit, undo delete flag")
               LabelF9.Text = modLabelSetText(LabelF9, "Undo Delete Flag  F9")
            Else
               ' The edit hint replaces F7's text only while no lookup text is being typed.
               If Trim(sLookUp) = "" Then
                  If iRow >= 0 Then LabelF7.Text = modLabelSetText(LabelF7, "Edit this Report:  F7 or Enter")
               End If
            End If


      End Select
      ' F3 shows its run wording only when enabled; otherwise the captured designer text returns.
      If LabelF3.Enabled = True Then
         LabelF3.Text = modLabelSetText(LabelF3, "Run this report  F3")
      Else
         LabelF3.Text = modLabelSetText(LabelF3, sF3Text)
      End If

      modLabelEnable(LabelF7, bEnable7)
      modLabelEnable(LabelF9, bEnable9)

   End Sub

   ''' <summary>
   ''' Re-selects iRow; if that row no longer exists the exception resets iRow to -1, so
   ''' psubButtonSet then sees no selection.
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

   ''' <summary>
   ''' Refreshes lblKeyin. A blank argument clears the lookup and narrows the label to 90; any other
   ''' argument is only a signal, and the label shows sLookUp, passed through qfunampersand, with
   ''' key hints at width 575.
   ''' </summary>
   Private Sub psubKeyin(ByVal sDisplay As String)

      If Trim(sDisplay) = "" Then

         sDisplay = "Find:        "
         iAmIndex = 0
         sLookUp = Nothing
         lblKeyin.Width = 90
      Else
         Dim sAmpersand As String = qfunampersand(sLookUp)
         sDisplay = "Find:  " & sAmpersand & "   [Backspace] [Delete]   [Enter]=Find First/Next"
         lblKeyin.Width = 575

      End If
      lblKeyin.Text = sDisplay
      ' Both branches end here, so any later search begins at the current row rather than the one
      ' after it.
      iAmIndex = -1

   End Sub

   Private Sub psubDeletedIDMessage()
      Dim sMsg As String
      sMsg = "You have flagged this Report to be deleted." & smFeed
      sMsg &= "In order to edit this Report," & smFeed
      sMsg &= "please remove the flag using F9" & smFeed
      qsubOK(sMsg & qfunPadForBiggerMsgBox(200), "Report flagged for deletion")
   End Sub

   Private Sub psubF1()
      qsubQuickHelp("M01")
      qsubMoveCursor(alMoveCursorArray)
   End Sub


   ''' <summary>
   ''' Unpacks record iUnpack into samMethod and, unless deleting, opens FieldsMyReports as a modal
   ''' dialog; psubUpdateRecords acts on the result only when bmChanged is True afterwards.
   ''' </summary>
   Friend Sub psubGoToFields(ByVal iUnpack As Integer)
      modAllocateUnpackMethod(alMyReports.Item(iUnpack))

      ' The dialog receives iRow, not iUnpack; for a new report iUnpack is 0 while iRow is
      ' whatever row was selected.
      imListBoxNumber = iRow

      If imWhat = 3 Then
         Exit Sub
      End If
      ' For a new report, fields 0 to 5 of the record just unpacked are overwritten with
      ' blank-report defaults, filter flag "N" and no filters.
      If imWhat = 1 Then
         samMethod(0) = " "
         samMethod(1) = "Report Name"
         samMethod(2) = ""
         samMethod(3) = ""
         samMethod(4) = "N"
         samMethod(5) = ""
      End If

      Dim NewForm As Form
      NewForm = New FieldsMyReports
      ' Any error while opening or using the dialog is reported with its details, and the form is
      ' disposed in Finally either way.
      Try
         NewForm.ShowDialog(Me)

      Catch ex As Exception
         Dim sDebugInformation As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
         Dim sMsg As String = "An error occurred trying to open (or while operating within) module: " & NewForm.Name & smFeed
         qsubInternalError(sMsg, sDebugInformation)

      Finally
         NewForm.Dispose()

      End Try
      qsubMoveCursor(alMoveCursorArray)

   End Sub

   ''' <summary>
   ''' Writes samMethod back after a dialog and does nothing unless bmChanged is True. New records
   ''' are appended to alMyReports and ListView1 and become iRow; edits and delete flags overwrite
   ''' item iRow and all six of its columns. Example: with 5 reports, a new one becomes item 5 in
   ''' both lists and iRow becomes 5.
   ''' </summary>
   Private Sub psubUpdateRecords()

      If bmChanged = True Then

         Dim sActionText As String = Nothing
         If imWhat = 1 Then psubAssignNextID()
         ' Cleared at once, so a second call without a further change does nothing.
         bmChanged = False
         Dim sMethodHold As String
         sMethodHold = modAllocatePackMethod()
         If imWhat = 1 Then
            alMyReports.Add(sMethodHold)

            iRow = alMyReports.Count - 1
         Else
            alMyReports.Item(iRow) = sMethodHold
         End If
         Dim smTest As String = alMyReports.Item(iRow)
         ' imWhat chooses the action text and is also the iaChangeTotals slot counted below.
         Select Case imWhat
            Case 1
               sActionText = "New"
            Case 2
               sActionText = "Edited"
            Case 3
               sActionText = "Delete"
         End Select

         filler = New ListViewItem(sActionText)
         ' A new record gets a full row; its index equals its alMyReports index because both lists
         ' grow together.
         If imWhat = 1 Then
            With filler.SubItems
               .Add(samMethod(1))
               .Add(samMethod(2))
               .Add(samMethod(3))
               .Add(samMethod(4))
               .Add(samMethod(5))
            End With
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)
            iRow = ListView1.Items.Count - 1
            ListView1.Items(iRow).EnsureVisible()
            ListView1.Refresh()
         Else
            ListView1.Items(iRow).SubItems(0).Text = sActionText
            ListView1.Items(iRow).SubItems(1).Text = samMethod(1)
            ListView1.Items(iRow).SubItems(2).Text = samMethod(2)
            ListView1.Items(iRow).SubItems(3).Text = samMethod(3)
            ListView1.Items(iRow).SubItems(4).Text = samMethod(4)
            ListView1.Items(iRow).SubItems(5).Text = samMethod(5)
         End If

         ' One more for the imWhat slot, then the row is re-selected and the labels refreshed.
         psubLabelCount(imWhat, 1)
         psubFocus()
      End If

   End Sub

   ''' <summary>
   ''' Starts a new report; iIndex is not read.
   ''' </summary>
   Private Sub psubCreateNewRecord(ByVal iIndex As Integer)

      ' Demo installs (bShortFile) refuse a new report once the list holds 11 or more rows.
      If bShortFile And ListView1.Items.Count >= 11 Then
         qsubOK("The Demo holds a maximum of 10 MyReports.", "Demo System")
         'running the warning message cancelled the label outline
         PanelHelp.Focus()
         Exit Sub
      End If


      ' imWhat is set before psubGoToFields so the dialog opens on defaults and psubUpdateRecords
      ' appends rather than overwrites.
      imWhat = 1
      psubGoToFields(0)
      psubUpdateRecords()
      psubFocus()

   End Sub

   Private Sub psubAssignNextID()
   End Sub

   ''' <summary>
   ''' With a row selected, opens the edit dialog on it with imWhat 2, applies any change and
   ''' re-selects; with none selected it only asks the user to pick a report. iIndex is not read.
   ''' </summary>
   Private Sub psubEditSelectedRecord(ByVal iIndex As Integer)

      Dim sTitle As String = "Edit Report:"
      If iRow >= 0 Then
         Dim sAction As String = " "
         If iRow >= 0 Then
            Dim sRowAction As String = ListView1.Items(iRow).SubItems(0).Text
         End If
         If sAction = "Delete" Then
            psubDeletedIDMessage()

         Else
            imWhat = 2
            psubGoToFields(iRow)
            psubUpdateRecords()
         End If

         psubFocus()

      Else
         qsubOK("Please select/click a report for Editing.", sTitle)
      End If

   End Sub

   ''' <summary>
   ''' Toggles the delete flag on row iRow; row 0 and "no selection" are refused with their own
   ''' messages.
   ''' </summary>
   Private Sub psubDeleteRecord()
      Dim sTitle As String = "Delete Report:"
      If iRow > 0 Then
         Dim sAction As String
         sAction = ListView1.Items(iRow).SubItems(0).Text
         If sAction = "Delete" Then

            sAction = " "
            ' Undo restores the action column to blank, or to "New" for rows added this session:
            ' with 4 reports loaded, rows 0 to 3 get a blank back and row 4 gets "New". The delete
            ' count drops by one; new and edit counts stay as they were.
            If iRow >= iOriginalFileTotal Then sAction = "New"
            ListView1.Items(iRow).SubItems(0).Text = sAction
            psubLabelCount(3, -1)
            psubFocus()

         Else
            ' With imWhat 3, psubGoToFields only unpacks the record, so psubUpdateRecords repacks
            ' it unchanged, writes "Delete" into column 0 and adds one to the delete count.
            imWhat = 3
            psubGoToFields(iRow)
            imWhat = 999
            If imWhat = 999 Then
               imWhat = 3
               bmChanged = True
               psubUpdateRecords()
            Else
               If bmChanged Then
                  imWhat = 2
                  psubUpdateRecords()
               End If
            End If
            psubFocus()

         End If
      Else
         If iRow = 0 Then
            qsubOK("First report is not allowed to be deleted." & smFeed & "Please click/select another report.", sTitle)
         Else
            qsubOK("Please select/click a report to Delete.", sTitle)
         End If
      End If

   End Sub
   ''' <summary>
   ''' Adds iCount to slot iLabel (1 new, 2 edit, 3 delete), re-sums slot 0 and shows or hides only
   ''' that slot's label; an Integer tested by If is True when nonzero, so a count back at 0 hides
   ''' its label.
   ''' </summary>
   Private Sub psubLabelCount(ByVal iLabel As Integer, ByVal iCount As Integer)
      iaChangeTotals(iLabel) += iCount
      iaChangeTotals(0) = iaChangeTotals(1) + iaChangeTotals(2) + iaChangeTotals(3)
      Select Case iLabel
         Case 1
            If iaChangeTotals(1) Then
               lblChangesNew.Text = "New: " & iaChangeTotals(1)
               lblChangesNew.Visible = True
               lblChangesNew.BringToFront()
            Else
               lblChangesNew.Visible = False
            End If
         Case 2
            If iaChangeTotals(2) Then
               lblChangesEdit.Text = "Edits: " & iaChangeTotals(2)
               lblChangesEdit.Visible = True
               lblChangesEdit.BringToFront()
            Else
               lblChangesEdit.Visible = False
            End If
         Case 3
            If iaChangeTotals(3) Then
               lblChangesDelete.Text = "To delete: " & iaChangeTotals(3)
               lblChangesDelete.BringToFront()
               lblChangesDelete.Visible = True
            Else
               lblChangesDelete.Visible = False
            End If
      End Select
      ' Any pending total clears bOkayToEnd and reveals F4, Esc and the Finished menu entry; a
      ' total back at 0 only sets bOkayToEnd, leaving them shown. Example: one new report plus a
      ' delete flagged then undone leaves slots 1,0,0, so slot 0 is 1 and closing still prompts.
      If iaChangeTotals(0) = 0 Then
         bOkayToEnd = True
      Else
         bOkayToEnd = False
         modLabelSetText(LabelF4, sF4Text)
         LabelF4.Visible = True
         LabelEsc.Visible = True
         ' Uses the indexes recorded when the menu was built to enable Finished and give it F4's
         ' text.
         MainMenu1.MenuItems(iFile(1, 0)).MenuItems(iFile(1, 1)).Enabled = True
         MainMenu1.MenuItems(iFile(1, 0)).MenuItems(iFile(1, 1)).Text = Trim(LabelF4.Text)
      End If
      psubRecordCount()
   End Sub
   Private Sub psubRecordCount()

      '    Returns with total count of Methods records less deleted records.
      '
      Dim iRecordsTotal As Integer

      ' Example: 7 rows with 2 flagged for deletion shows "Active count: 5".
      iRecordsTotal = ListView1.Items.Count - 0 - iaChangeTotals(3)
      lblRecordCount.Text = "Active count: " & iRecordsTotal

   End Sub

   ''' <summary>
   ''' Reloads alMyReports from the file and rebuilds ListView1 with one row per record: a blank
   ''' action column followed by fields 1 to 5. An empty result is replaced by the placeholder
   ''' record, so row 0 always exists.
   ''' </summary>
   Private Sub psubFillScreen()

      Try
         ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)

         alMyReports = New ArrayList
         'Read the file on disk and load it into the arraylist
         alMyReports = modDataFunReadAnyFileNew(sReportFileName, "MyReport Names")
         If alMyReports.Count = 0 Then
            'no records loaded, maybe file has not yet been created to hold records
            alMyReports.Add(sDisplayIfNoFile)
         End If
         ' Taken after the placeholder is added, so a new file counts one original row and only
         ' later additions show "New" after an undone delete.
         iOriginalFileTotal = alMyReports.Count
         'load the listview
         Dim iCounter As Integer = 0
         Dim iTotal As Integer = iOriginalFileTotal
         If iTotal > 0 Then iTotal -= 1
         Dim sHoldAction As String = " "
         For iCounter = 0 To iTotal
            modAllocateUnpackMethod(alMyReports.Item(iCounter))
            ' Records that unpack to fewer than five fields are rebuilt from fields 1 to 3 with
            ' filter flag "N", stored back into alMyReports and unpacked again before their row is
            ' built.
            If UBound(samMethod) < 4 Then
               'Ignore THE method's title at position 0 as it will be used as the Listview.Items.Item.Text
               Dim s As String
               s = samMethod(1) _
                   & cmChar & samMethod(2) _
                   & cmChar & samMethod(3) _
                   & cmChar & "N" & cmChar
               alMyReports.Item(iCounter) = s
               modAllocateUnpackMethod(s)
            End If
            filler = New ListViewItem(sHoldAction)
            With filler.SubItems
               .Add(samMethod(1))
               .Add(samMethod(2))
               .Add(samMethod(3))
               .Add(samMethod(4))
               .Add(samMethod(5))
            End With
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)
            sHoldAction = " "
         Next

         ' The filters column header gains a description of the filter layout, the same one shown
         ' when filters change after a run.
         With ListView1.Columns(5)
            .Text &= "  Layout: FieldNumber" & smsquare & "Filter1" & smsquare & "Filter2" & smdot & "NextFieldNumber" & smsquare & "Filter1 and so on"
         End With
         ' Width set 14 is the same one the Closed handler saves column widths under.
         imRVWidthReportNumber = 14
         modLVsubgetReportWidths(ListView1)

         psubRecordCount()
      Catch Ex As Exception
         qsubQuickError("None", "Error loading MyReports file" & smFeed & smFeed, Ex.ToString)
         psubClose()

      End Try

   End Sub

   ''' <summary>
   ''' Asks before leaving with unsaved work. Pending changes get the discard warning, plus a
   ''' filters note when lblFiltersChanged is visible; with no changes but a sort, the message
   ''' becomes a sort warning. Yes clears both flags, and the form closes only when nothing is left
   ''' pending; otherwise focus returns to the list.
   ''' </summary>
   Private Sub psubEscape()

      Dim sMsg As String
      sMsg = "Changes have occurred to the Reports master file but have not been saved to disk." & smFeed
      If Not bOkayToEnd Then
         sMsg &= "(and you might have reason to not save the changes)" & smFeed
         sMsg &= smFeed
         If lblFiltersChanged.Visible Then
            sMsg &= "One reason this message is appearing is because Field Filters were changed." & smFeed
            sMsg &= smFeed
         End If
         sMsg &= "If you escape, changes to the Reports master file will not be saved." & smFeed
         sMsg &= smFeed
      End If
      ' With no pending changes, a sort replaces the message built above rather than adding to it.
      If bOkayToEnd Then
         If bWasFileSorted Then
            sMsg = "The Reports file has been sorted but not saved to disk." & smFeed
            sMsg &= "If you escape, the sort order will revert to its original order" & smFeed
            sMsg &= "the next time you load this screen." & smFeed
            sMsg &= smFeed
         End If
      End If
      ' The question defaults to No, so pressing Enter keeps the form open.
      If Not bOkayToEnd Or bWasFileSorted Then
         sMsg &= "Are you sure you want to escape?" & smFeed
         If qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Escape question", "YN", "N", "2") = "Y" Then
            bOkayToEnd = True 'yes don't save changes
            bWasFileSorted = False
         End If
      End If

      ' With nothing pending and no unsaved sort, Escape closes without asking.
      If bOkayToEnd And Not bWasFileSorted Then psubClose()
      psubFocus()

   End Sub

   Private Sub psubF2()
   End Sub

   ''' <summary>
   ''' Reorders reports 1 onward by sort keys built from smDescription, keeps report 0 first, then
   ''' rebuilds ListView1 and marks the list as sorted so it gets saved or confirmed on exit.
   ''' </summary>
   Private Sub psubThreadSort()

      Dim iSortOrder As Integer
      Dim iField As Integer
      Dim iSpaces As Integer
      Dim sReportNumber As String = Nothing
      Dim smOrder As String = smDescription
      Dim imOrder As Integer
      Dim iCount As Integer

      ' The progress bar updates every 25 records for lists under 500, otherwise every 100.
      Dim iFrequency As Integer = 100
      If alMyReports.Count < 500 Then iFrequency = 25

      imOrder = Len(smOrder)
      For iSortOrder = 1 To imOrder Step 2
         iField = CInt(smOrder.Substring(iSortOrder - 1, 2))
         If iField = 0 Then
            iSpaces += 8
         Else
            iSpaces += iaFLen(iField)
         End If
         If iField = 4 Or iField = 26 Then iSpaces += 1
      Next
      iSpaces = iSpaces + 6
      Dim alKeys As New ArrayList '               A place to put all of the SortKeys
      Dim alSorted As New ArrayList '             Slot for, eventually, sorted Keys

      Dim iTotal As Integer = alMyReports.Count
      Dim dCount As Decimal = 0
      qsubPBar(0, iTotal, "Creating sort keys")
      ' Starts at 1, so report 0 gets no key and keeps its place at the top.
      For iCount = 1 To iTotal - 1
         dCount += 1
         If dCount Mod iFrequency = 0 Then qsubPBar(dCount, 0, " ")
         Dim iField2 As Integer = 0
         Dim sKey2 As String = Nothing
         modAllocateUnpackMethod(alMyReports.Item(iCount))
         Dim sTextKey As String = Nothing
         ' smDescription is read as two-digit field numbers from last to first, so the last field
         ' listed leads each key. Example: "0102" builds field 02 first, then field 01.
         For iSortOrder = imOrder To 1 Step -2
            iField = CInt(smOrder.Substring(iSortOrder - 2, 2))
            Dim sBeforeFix As String = ModAllocate.samMethod(iField)
            Dim sFix As String = UCase(Trim(sBeforeFix))
            If sFix = Nothing Then sFix = " "
            iField2 = iaFLen(iField)
            ' Field 0 uses the row's action text, with "z" in place of a blank; the listed date
            ' fields go through modDateYYYY at width 8; field 30 is zero-filled to 5; other fields
            ' are compared upper-cased.
            Select Case iField
               Case Is = 0
                  sKey2 = ListView1.Items(iCount).SubItems(0).Text
                  If Trim(sKey2) = "" Then sKey2 = "z"
               Case Is = 3, Is = 8, Is = 12, Is = 18, Is = 21, Is = 23
                  sKey2 = modDateYYYY(sFix)
                  iField2 = 8
               ' Money fields take one extra leading character for the sign. The digits are
               ' right-aligned in the remaining width, so the key keeps its fixed length; a
               ' negative key takes the lower sign and inverted digits (as ModSort's).
               Case Is = 4, Is = 26
                  'cents add a char for sign
                  iField2 += 1
                  Dim sSign As String = "1"
                  If InStr(sFix, "-", CompareMethod.Text) Then
                     sSign = "0"
                     sFix = Replace(sFix, "-", " ")
                  End If
                  sKey2 = modFormatRight(sFix, iField2 - 1)
                  If sSign = "0" Then sKey2 = ModSort.modSortfunNegativeKey(sKey2)
                  sKey2 = sSign & sKey2
               Case Is = 30
                  sKey2 = modZeroFill(sFix, 5)
               Case Else
                  sKey2 = UCase(sFix)
            End Select


            ' Money keys already carry their full width; every other piece is brought to its
            ' iaFLen width so fields line up from key to key.
            If iField = 4 Or iField = 26 Then
               sTextKey &= sKey2
            Else
               sTextKey &= modFormatLeft(sKey2, iField2)
            End If



         Next
         ' Each key ends with the record number right-aligned in 6 characters and the action text
         ' in 6, so the last 12 characters locate the record and its flag after sorting.
         sTextKey &= modFieldRight(iCount, 6)
         Dim sAction As String = ListView1.Items(iCount).SubItems(0).Text
         sTextKey &= modFormatLeft(sAction, 6)
         alKeys.Add(sTextKey)

      Next

      'sort the bezingas
      alKeys.Sort()
      qsubPBar(iTotal + 1, 0, " ")

      qsubPBar(0, iTotal, "Sorting Reports")
      dCount = 0
      Dim alMethodsSorted As New ArrayList
      '  with the arraylist sorted, we'll put all the method's data
      '  into the sorted ArrayList
      alMethodsSorted.Add(alMyReports.Item(0))
      Dim iTotalKeys As Integer = alKeys.Count - 1
      For iSortOrder = 0 To iTotalKeys
         dCount += 1
         If dCount Mod iFrequency = 0 Then qsubPBar(dCount, 0, " ")
         Dim Key As String = CStr(alKeys.Item(iSortOrder))
         ' Example: a key whose last 12 characters are the number 7 right-aligned in six places
         ' followed by "Delete" yields record 7.
         Dim iRecordNumber As Integer = CInt(Key.Substring(Len(Key) - 12, 6))
         alMethodsSorted.Add(alMyReports.Item(iRecordNumber))
      Next
      'alMethods is now the original array sorted in SortKeys order
      alMyReports = New ArrayList  'start with a fresh array
      ' The sorted list replaces alMyReports, so list items again line up with the rows built
      ' below.
      alMyReports = alMethodsSorted 'get the sorted array content

      'Now we can load the Listview with the methods
      qsubPBar(iTotal + 1, 0, " ")
      '
      qsubPBar(0, iTotal, "Adding Reports to display list")
      dCount = 0
      ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)
      ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
      ' Row 0 gets "Default"; row n takes its action from key n-1, because report 0 has no key.
      Dim sHoldAction As String = "Default"
      For iSortOrder = 0 To iTotal - 1
         dCount += 1
         If dCount Mod iFrequency = 0 Then qsubPBar(dCount, 0, " ")
         If iSortOrder > 0 Then
            Dim Key As String = CStr(alKeys.Item(iSortOrder - 1))
            sHoldAction = Key.Substring(Len(Key) - 6, 6)
         End If

         modAllocateUnpackMethod(alMyReports.Item(iSortOrder))

         filler = New ListViewItem(sHoldAction)
         With filler.SubItems
            'Removed item number 0 since it is the first column in the Listview.
            .Add(samMethod(1))
            .Add(samMethod(2))

         End With
         ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)

      Next
      qsubPBar(iTotal + 1, 0, " ")
      ' When no other change is pending, btnF4 is relabelled and btnF4 and btnEscape are shown so
      ' the new order can be saved or dropped.
      bWasFileSorted = True
      If bOkayToEnd Then
         btnF4.Text = "Finished F4. Save new sort order."
         btnF4.Visible = True
         btnEscape.Visible = True
      End If
   End Sub

   ''' <summary>
   ''' Saves and closes. Only when changes or a sort are pending does it remove rows flagged
   ''' "Delete" from alMyReports and write the file; it closes in every case.
   ''' </summary>
   Private Sub psubF4()
      Dim i As Integer
      If Not bOkayToEnd Or bWasFileSorted Then
         i = 0
         If ListView1.Items.Count > 1 Then
            i = ListView1.Items.Count - 1
            ' Walks from the last row down to row 1, so removing one row never shifts rows still
            ' to be checked, and row 0 is never removed. Example: with rows 2 and 4 flagged out of
            ' 5, item 4 goes first, then item 2.
            Do While i >= 1
               If ListView1.Items(i).SubItems(0).Text = "Delete" Then alMyReports.RemoveAt(i)
               i = i - 1
            Loop
         End If
         ' A failed save is swallowed, and the form still closes.
         Try
            modDatasubSaveAnyFileNew(sReportFileName, "MyReport Names", alMyReports, True)
         Catch
         End Try
      End If
      ' Cleared before psubClose so the Closing handler raises no prompt.
      bOkayToEnd = True 'don't ask again
      bWasFileSorted = False
      psubClose()

   End Sub


   Private Sub psubThreadSaveMaster()
   End Sub


   ''' <summary>
   ''' Resets almMethods and almCostCenters to empty lists and sets bOkayToEnd, so when no sort is
   ''' pending the Closing handler lets the close through without a prompt.
   ''' </summary>
   Private Sub psubClose()

      'Reset the Arraylist if used within a called program
      almMethods = New ArrayList
      almCostCenters = New ArrayList

      bOkayToEnd = True
      Me.Close()

   End Sub
#End Region

#Region " Class Control Events "

   ''' <summary>
   ''' Load order matters: sizing and help panel first, label texts captured before modLabelInit
   ''' changes them, then the file name is worked out before psubFillScreen reads the file and
   ''' psubMyMainMenu builds the menu; selection starts at -1.
   ''' </summary>
   Private Sub SetupEditMyReports_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

      Text &= " for " & samCompanies(imCompanyNumber, 4)

      qsubSetFormSizes(Me)
      With PanelScreens
         .Left = 2
         .Top = 0
      End With
      ModColor.psubModColorBlueFade(Me, PanelScreens)
      salPage = New ArrayList
      'code added to enable the function key to list the options for labels
      'on this screen after one is clicked with dollar formating
      'the salPage arraylist was skipping over the normal system page arraylist and will be excluded
      'from the first "setcontrols" line in the system menu procedure
      salPage.AddRange(Me.Controls)
      qsubSetControls(salPage)
      ' After qsubSetControls has used this form's controls, salPage is replaced with a new empty
      ' list.
      salPage = New ArrayList
      With ListView1
         .Top = PanelScreens.Top + PanelScreens.Height - 1
         ' The list fills the form's height below the panel, leaving 140 for the help text box
         ' placed under it.
         .Height = iMyFormHeight - (.Top + 140)
      End With

      ' Captured here because psubButtonSet and psubLabelCount later overwrite these label texts.
      sF4Text = Trim(LabelF4.Text)
      sF3Text = Trim(LabelF3.Text)
      sF5Text = Trim(LabelF5.Text)
      sF7Text = Trim(LabelF7.Text)
      sF9Text = Trim(LabelF9.Text)
      sEscText = Trim(LabelEsc.Text)
      'Define the labels on this form
      modLabelInit(LabelF1, 0, True, Trim(LabelF1.Text), "", True)
      modLabelInit(LabelF4, 0, True, Trim(LabelF4.Text), "", True)
      modLabelInit(LabelEsc, 0, True, Trim(LabelEsc.Text), "", True)
      modLabelInit(LabelF3, 0, True, Trim(LabelF3.Text), "", True)
      modLabelInit(LabelF5, 0, True, Trim(LabelF5.Text), "", True)
      modLabelInit(LabelF7, 0, True, Trim(LabelF7.Text), "", True)
      modLabelInit(LabelF9, 0, True, Trim(LabelF9.Text), "", True)

      ' F4 stays hidden until psubLabelCount counts a first change.
      LabelF4.Visible = False
      ' Order in which qsubMoveCursor is offered the labels.
      alMoveCursorArray = New ArrayList
      With alMoveCursorArray
         .Add(LabelF4)
         .Add(LabelEsc)
         .Add(LabelF1)
         .Add(LabelF3)
         .Add(LabelF5)
         .Add(LabelF7)
         .Add(LabelF9)
      End With
      '
      With ListView1
         ' The help text box fills the space between the bottom of the list and the bottom of the
         ' form.
         qsubRTBHelp(.Left, .Top + .Height + 2, .Width, iMyFormHeight - (.Top + .Height + 2), "M02", "FALSE")
      End With

      ' For program names other than the two listed, the 8th character of smProgram (index 7) goes
      ' after the first two characters of the file name: a program whose 8th character is "Q"
      ' reads "MyQReports.txt".
      If smProgram <> "THRIFTYP" And UCase(IO.Path.GetFileNameWithoutExtension(smProgram)) <> "RENLAVO" Then


         If smProgram.Substring(7, 1) = "Q" Then

         ElseIf UCase(smProgram) = "THRIFTYX.EXE" Then
            'do nothing
         End If
         Dim sFileName As String = sReportFileName
         sReportFileName = sFileName.Substring(0, 2) & smProgram.Substring(7, 1) & sFileName.Substring(2)
      End If
      'the name must have the company number appended to distinguish it from multiple company reports
      Dim s As String = UCase(samCompanies(0, 1))
      ' Company code "SLQ" replaces the name with one per company, e.g. company 3 uses
      ' "MyReportsSLQ3.txt", and its placeholder carries "2" in the third field where all others
      ' carry "3".
      If s = "SLQ" Then
         sReportFileName = "MyReportsSLQ" & imCompanyNumber & ".txt"
         sDisplayIfNoFile &= cmChar & " " & cmChar & "2" & cmChar & "N" & cmChar
      Else
         sDisplayIfNoFile &= cmChar & " " & cmChar & "3" & cmChar & "N" & cmChar
      End If
      WBarEdit.Visible = False


      With qToolTip1
         .SetToolTip(LabelF1, " Click for an overview on MyReports. ")
      End With
      Dim tooltip As New ToolTip

      With ToolTip1
         .SetToolTip(LabelCreate, " Create a new report. ")
         .SetToolTip(LabelEdit, " Make changes to an existing report. " & smFeed & " Click a report in the report listing to edit. ")
         .SetToolTip(LabelDelete, " Flag an existing report to be deleted." & smFeed & " The first report can be edited but not deleted. ")
         .SetToolTip(LabelEsc, " Exits to System Menu. Does not update Reports file with any New, Edits or Deletes.")
         .SetToolTip(LabelF4, " Click to update (save) the Reports file on Disk. Exits to System Menu.")
         .SetToolTip(LabelF5, " Click here or press F5 to create a new Report and open the editing screen.")
         .SetToolTip(LabelF7, " Click here or press F7 to edit the selected Report.")
         .SetToolTip(LabelF9, " Click here or press F9 to delete the selected Report by flagging it to be removed upon exit." & Environment.NewLine & " If already flagged to Delete, removes the Delete flag." & smFeed & " (the first Report can not be deleted but can be edited)")
         .SetToolTip(lblRecordCount, " TotalReports: Existing + New - Delete. ")
         .SetToolTip(lblChangesNew, " Reports added during this session.")
         .SetToolTip(lblChangesEdit, " Number of editing sessions.")
         .SetToolTip(lblChangesDelete, " Reports to be deleted upon finishing the session.")
         .SetToolTip(LabelF3, " Click here or press F3 to open the Report Options screen " & smFeed & " and run this report. ")
         .SetToolTip(lblFiltersChanged, " While running the report, Field Filters were changed. " & smFeed & " These current Field Filters will be retained upon Finished F4. " & smFeed & " (Escape will not retain these current Field Filters) ")
      End With

      ' Runs only after the file name has been settled above.
      psubFillScreen()
      psubMyMainMenu()

      ' Registers ListView1 as the control that the View menu's font choices change.
      ModColor.alModColorChangeFontsForTheseForms = New ArrayList
      ModColor.alModColorChangeFontsForTheseForms.Add(Me.ListView1)
      psubModColorSetFontSizes()
      Try
         Me.WindowState = FormWindowState.Maximized
      Catch ex As Exception

      End Try
      Try
         qRTBTemp.ContextMenu = ContextMenu1
      Catch
      End Try
      ' No row selected at start, so F3, F7 and F9 begin disabled.
      iRow = -1 'The row isn't selected
      psubFocus()
      qsubMoveCursor(alMoveCursorArray)

   End Sub

   ''' <summary>
   ''' Form-level key handler: smKeyDown holds the key code as text, and each branch below compares
   ''' that text.
   ''' </summary>
   Private Sub MasterPPQ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

      smKeyDown = e.KeyCode
      ' Navigation keys become "00", which matches no case below, so they do nothing here.
      Select Case e.KeyData
         Case Keys.Tab, Keys.End, Keys.Home, Keys.Pause, Keys.PageUp, Keys.PageDown, Keys.PrintScreen, Keys.Scroll
            smKeyDown = "00"
      End Select

      ' Shift is key code 16; the flag stays set until the KeyUp handler sees Shift released.
      If smKeyDown = "16" Then
         bShiftKey = True
      End If
      ' Shifted keys are renamed to their symbol so the lookup branch can tell, for example,
      ' Shift+1 from 1; the symbol is turned back into a character code further down.
      If bShiftKey = True Then
         Select Case smKeyDown
            Case "187" '+=
               smKeyDown = "+"
            Case "49" '1!
               smKeyDown = "!"
            Case "50" '2@
               smKeyDown = "@"
            Case "51" '3#
               smKeyDown = "#"
            Case "52" '4$
               smKeyDown = "$"
            Case "53" '5%
               smKeyDown = "%"
            Case "54" '6^
               smKeyDown = "^"
            Case "55" '7&
               smKeyDown = "&"
            Case "56" '8*
               smKeyDown = "*"
            Case "57" '"9(
               smKeyDown = "("
            Case "48" '0)
               smKeyDown = ")"
            Case "219" '[{
               smKeyDown = "{"
            Case "221" ']}
               smKeyDown = "}"
            Case "220" '\|
               smKeyDown = "|"
            Case "186" ';:
               smKeyDown = ":"
            Case "222" ''"
               smKeyDown = "quotes"
            Case "188" ',<
               smKeyDown = "<"
            Case "190" '.>
               smKeyDown = ">"
            Case "191" '/?
               smKeyDown = "?"
            Case "192" '`~
               smKeyDown = "~"
         End Select
      End If
      ' Ranges such as "65" To "90" in these cases compare text, not numbers.
      Select Case smKeyDown
         ' Backspace drops the last lookup character; removing the only character resets the
         ' display to an empty lookup.
         Case "8" 'Backspace allows Edit & Enter Upper and Lower case letters 0-9 and space
            If Len(sLookUp) > 0 Then
               If Len(sLookUp) = 1 Then
                  sLookUp = Nothing
                  psubKeyin(" ")
               Else
                  sLookUp = sLookUp.Substring(0, Len(sLookUp) - 1)
                  psubKeyin("Display")
               End If
            End If
         Case "27" ' escape
            psubEscape()
         ' Delete clears the whole lookup string.
         Case "46" '            Delete
            psubKeyin(" ")
         Case "112" ' F1 - Quick help
            psubF1()

         Case "113" ' F2 - 

         ' F keys act only when their label currently allows it, so the keyboard follows the
         ' states psubButtonSet sets.
         Case "114" ' F3
            If LabelF3.Enabled Then psubRunTheReport()


         Case "115" ' F4 - check labels before run
            If LabelF4.Visible Then psubF4()

         Case "116" ' F5
            If LabelF5.Enabled Then psubCreateNewRecord(1)

         Case "117" ' F6


         Case "118" ' F7
            If LabelF7.Enabled Then psubEditSelectedRecord(1)


         Case "119" ' F8

         Case "120" ' F9
            If LabelF9.Enabled Then psubDeleteRecord()

         Case "40", "38"
         ' Printable keys and Enter; Enter edits, and the others extend the lookup string.
         Case "~", "{", "}", "|", ":", "quotes", "<", ">", "?", "!", "@", "#", "$", "%", "^", "&", "*", "(", ")", "+", "33", "35" To "36", "41" To "43", "64", "94", "13", "32", "65" To "90", "48" To "57", "186" To "192", "96", "97", "98", "99", "100", "101", "102", "103", "104", "105", "219" To "222", "106" To "111"
            'letters, numbers and some select characters
            'enable incremental search
            Dim sLetter As String
            Dim iIndex As Integer
            Dim iTotal As Integer
            Dim bFound As Boolean
            Dim bID As Boolean
            Dim iTest As Integer
            Dim iSubTest As Integer
            Dim iParse As Integer
            Dim i As Integer
            Dim sTest As String = Nothing
            Dim sActualTest As String = sLookUp
            Dim iStart As Integer = 0
            Dim iStop As Integer = UBound(iLookup)
            Dim sOperator As String
            Dim sOperand As String
            ' Symbols become character codes: Shift+1 arrives as "49", became "!" above and
            ' becomes "33" here, so ChrW gives "!".
            If bShiftKey Then
               Select Case smKeyDown
                  Case "!"
                     smKeyDown = "33"
                  Case "@"
                     smKeyDown = "64"
                  Case "#"
                     smKeyDown = "35"
                  Case "$"
                     smKeyDown = "36"
                  Case "%"
                     smKeyDown = "37"
                  Case "^"
                     smKeyDown = "94"
                  Case "&"
                     smKeyDown = "38"
                  Case "*"
                     smKeyDown = "42"
                  Case "("
                     smKeyDown = "40"
                  Case ")"
                     smKeyDown = "41"
                  Case "+"
                     smKeyDown = "43"
                  Case "{"
                     smKeyDown = "123"
                  Case "}"
                     smKeyDown = "125"
                  Case "|"
                     smKeyDown = "124"
                  Case ":"
                     smKeyDown = "58"
                  Case "quotes"
                     smKeyDown = "34"
                  Case "<"
                     smKeyDown = "60"
                  Case ">"
                     smKeyDown = "62"
                  Case "?"
                     smKeyDown = "63"
                  Case "~"
                     smKeyDown = "126"
               End Select
            End If
            ' Letter keys 65 to 90 give capitals here, since their key codes equal the capital
            ' letters' character codes.
            sLetter = ChrW(CInt(smKeyDown))
            ' Key codes that differ from character codes are corrected: numpad 3 is key 99, which
            ' ChrW turns into "c", so it is replaced by "3"; codes 186 to 222 get their unshifted
            ' punctuation.
            Select Case smKeyDown
               Case "96" '     [numpad]0
                  sLetter = "0"
               Case "97" '      [numpad]1
                  sLetter = "1"
               Case "98" '      [numpad]2
                  sLetter = "2"
               Case "99" '         [numpad]3
                  sLetter = "3"
               Case "100" '      [numpad]4
                  sLetter = "4"
               Case "101" '      [numpad]5
                  sLetter = "5"
               Case "102" '      [numpad]6
                  sLetter = "6"
               Case "103" '      [numpad]7
                  sLetter = "7"
               Case "104" '      [numpad]8
                  sLetter = "8"
               Case "105" '      [numpad]9
                  sLetter = "9"
               Case "106" '      [numpad]*
                  sLetter = "*"
               Case "107" '      [numpad]+
                  sLetter = "+"
               Case "186" '   ;
                  sLetter = ";"
               Case "187" '   =
                  sLetter = "="
               Case "188" '     ,
                  sLetter = ","
               Case "189" ' - [hyphen]
                  sLetter = "-"
               Case "109"
                  sLetter = "-"
               Case "190" ' . [period]
                  sLetter = "."
               Case "110" '  [numpad].
                  sLetter = "."
               Case "191" '    /
                  sLetter = "/"
               Case "111" '    [numpad]/
                  sLetter = "/"
               Case "192" '
                  sLetter = "`"
               Case "219"  '  [
                  sLetter = "["
               Case "220" '    \
                  sLetter = "\"
               Case "221" '  ]
                  sLetter = "]"
               Case "222" '   '
                  sLetter = "'"
            End Select
            ' Enter opens the edit dialog on the selected row, or explains the delete flag when
            ' the row is flagged.
            If smKeyDown = "13" Then
               If iRow >= 0 Then
                  If ListView1.Items(iRow).SubItems(0).Text <> "Delete" Then
                     psubEditSelectedRecord(1)
                  Else
                     psubDeletedIDMessage()
                  End If
               End If
            Else
               ' Typed characters extend the lookup only while lblKeyin is visible.
               If lblKeyin.Visible Then
                  If smKeyDown <> "13" Then
                     ' The lookup is capped at 15 characters; further keys are ignored until
                     ' Backspace or Delete.
                     If Len(sLookUp) < 15 Then
                        sLookUp &= sLetter
                        If sLookUp <> Nothing Then
                           psubKeyin("Display")
                        Else
                           psubKeyin(" ")
                        End If
                     End If
                  Else
                     If sLookUp <> Nothing Then
                        If InStr(lblKeyin.Text, "No matches", CompareMethod.Text) > 0 Then
                           'ignore ENTER if previous message said there were no more matches
                        Else
                           lblKeyin.Text = "Find: " & sLookUp & "              Searching ..."
                           lblKeyin.Visible = False
                           lblKeyin.Visible = True
                           qsubGetListViewIndex(ListView1)
                           iTest = 1
                           If qIndex > 0 Then iTest = qIndex

                           If iAmIndex >= 0 Then
                              'Not the first keystroke, so start a level lower
                              iTest += 1
                           End If
                           iTotal = ListView1.Items.Count - 1
                           If iTest > iTotal Then iTest = 1
                           Dim iHow As Integer = 0
                           bFound = False
                           bID = False
                           iSubTest = 0
                           iParse = 0
                           sTest = ""
                           sActualTest = sLookUp
                           iStart = 0
                           iStop = UBound(iLookup)
                           If Len(sLookUp) > 0 Then
                              For i = 0 To Len(sLookUp) - 1
                                 If sLookUp.Substring(i, 1) >= "0" AndAlso sLookUp.Substring(i, 1) <= "9" Then
                                    iHow += 1
                                 End If
                                 iHow = 0
                              Next
                              If iHow = Len(sActualTest) Then
                                 bID = True
                                 iStart = 6  'MethodID
                                 iStop = 6
                              Else
                                 Dim iCheck As Integer
                                 iCheck = InStr(sActualTest, "=", CompareMethod.Text)
                                 If iCheck > 0 Then
                                    If Len(sActualTest) > iCheck + 1 Then
                                       sTest = sActualTest
                                       Try
                                          sActualTest = sTest.Substring(iCheck)
                                       Catch

                                       End Try
                                    End If
                                 End If
                              End If
                           End If
                           iHow = 1
                           Do
                              For i = iTest To iTotal
                                 modAllocateUnpackMethod(alMyReports.Item(i))
                                 For iSubTest = iStart To iStop
                                    If bID Then
                                       If samRecord(30) = sActualTest Then  'MethodID
                                          iTest = 0
                                          bFound = True
                                          Exit For
                                       Else
                                          'not found yet.  try next i
                                       End If
                                    Else
                                       sTest = samMethod(iLookup(iSubTest))
                                       If InStr(sTest, sActualTest, CompareMethod.Text) > 0 Then
                                          'found it, no need to try any more of these fields
                                          iTest = 0
                                          Exit For
                                       End If
                                    End If
                                 Next
                                 If iTest = 0 Then Exit For
                                 If i Mod 200 = 0 Then
                                    If lblKeyin.Enabled Then
                                       lblKeyin.Enabled = False
                                    Else
                                       lblKeyin.Enabled = True
                                    End If
                                 End If
                              Next
                              If iTest = 0 Then Exit Do
                              iTotal = iTest
                              iTest = 1
                              iHow += 1
                           Loop Until iHow > 2
                           sOperator = ""
                           sOperand = qfunampersand(sLookUp)
                           If i > 0 And i <= iTotal Then
                              If qIndex >= 0 And qIndex < ListView1.Items.Count Then
                                 ListView1.Items(qIndex).Focused = False
                                 ListView1.Items(qIndex).Selected = False
                              End If
                              iRow = i
                              psubFocus()
                              ListView1.Items(iRow).EnsureVisible()
                              ListView1.Items(iRow).Focused = True
                              iAmIndex = iRow
                              If bID Then
                                 sOperator = "Found ID: " & sOperand
                              Else
                                 sOperator = "Found: " & sOperand & "  [Enter] for next"
                              End If
                              lblKeyin.Text = "Find:  " & sOperand & "   [Backspace][Delete]    " & sOperator
                           Else
                              If bID Then
                                 sOperator = "Can't find ID: " & sOperand
                              Else
                                 sOperator = "Can't find: " & sOperand
                              End If
                              lblKeyin.Text = "Find:  " & sOperand & "   [Backspace][Delete]    " & sOperator
                           End If
                           If bFound Then
                              psubKeyin(" ")
                           End If
                           lblKeyin.Enabled = True
                        End If
                     End If
                  End If
               End If

            End If

      End Select

   End Sub

   Private Sub btnF1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      psubF1()
   End Sub

   Private Sub btnF3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      psubRunTheReport()
   End Sub

   ''' <summary>
   ''' Target of the Finished entry in the File menu and of the context menu's Close and Finished
   ''' entries.
   ''' </summary>
   Private Sub btnF4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      psubF4()
   End Sub

   ''' <summary>
   ''' Target of the context menu's Create New Report entry.
   ''' </summary>
   Private Sub btnF5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      psubCreateNewRecord(1)

   End Sub

   Private Sub btnF6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      psubCreateNewRecord(0)

   End Sub

   Private Sub btnF7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      psubEditSelectedRecord(1)

   End Sub

   Private Sub btnF8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      psubEditSelectedRecord(0)

   End Sub

   Private Sub btnF9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      psubDeleteRecord()
   End Sub

   Private Sub btnEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      psubEscape()
   End Sub

   Private Sub lboxRecords_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
      imTracer = 0
   End Sub

   Private Sub lboxrecords_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
      Select Case e.KeyCode
         Case Keys.D, Keys.Space
            If iRow >= 0 And iRow < ListView1.Items.Count Then
               ListView1.Items(iRow).Selected = False
               ListView1.Items(iRow).Focused = False
               iRow = -1
            End If
      End Select


   End Sub

   ''' <summary>
   ''' After a key inside the list, the row comes from the qIndex that qsubGetListViewIndex leaves,
   ''' and the labels are refreshed to match.
   ''' </summary>
   Private Sub ListView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyUp

      qsubGetListViewIndex(ListView1)
      iRow = qIndex
      psubButtonSet()

   End Sub

   ''' <summary>
   ''' Double-click edits the clicked row, or explains why a row flagged for deletion can't be
   ''' edited.
   ''' </summary>
   Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick

      qsubGetListViewIndex(ListView1)
      iRow = qIndex
      If ListView1.Items(iRow).SubItems(0).Text <> "Delete" Then
         psubEditSelectedRecord(iRow)

      Else
         psubDeletedIDMessage()

      End If
   End Sub

   Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
   End Sub

   ''' <summary>
   ''' Rebuilds the context menu each time it opens: takes the current row, resolves the source
   ''' control (qRTBTemp when none is reported or when it was clicked) and builds ContextMenu2,
   ''' whose entries mirror the F5, F7 and F9 label states; both menus are then handed to
   ''' qsubAreMenusIdentical.
   ''' </summary>
   Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

      qsubGetListViewIndex(ListView1)
      iRow = qIndex
      psubButtonSet()
      Dim cControl As Control
      cControl = ContextMenu1.SourceControl
      ' When no source control is reported, the help text box is treated as the source.
      If cControl Is Nothing Then
         cControl = qRTBTemp
      Else
         'if toggling between the RTB and the header and listview, cControl was null, always the RTB
         If qfunWasIClicked(qRTBTemp) Then
            cControl = qRTBTemp
         End If
      End If
      ModForm.qfunAmIABox(cControl)
      Dim s As String = UCase(cControl.Name)
      Dim ContextMenu2 As New ContextMenu
      qX = cControl.Location.X
      qY = cControl.Location.Y
      With ContextMenu2.MenuItems
         .Add("Edit selected Report", AddressOf btnF7_Click).Enabled = LabelF7.Enabled
         .Add("-").Enabled = False
         .Add("Create New Report", AddressOf btnF5_Click).Enabled = LabelF5.Enabled
         .Add("-").Enabled = False
         Dim sWord As String = "Delete selected Report"
         If iRow >= 0 Then
            If ListView1.Items(iRow).SubItems(0).Text = "Delete" Then
               sWord = "Undo Delete for selected Report"
            End If
         End If
         ' The delete entry's wording follows the selected row's flag, and it is enabled exactly
         ' when F9 is.
         .Add(sWord, AddressOf btnF9_Click).Enabled = LabelF9.Enabled
         .Add("-")
         .Add("        - Help -")
         .Add("MyReports overview", AddressOf lblChanges_DoubleClick)
         .Add("-")
         ' With F4 hidden no change has been counted yet, so a single Close entry is offered;
         ' otherwise Escape and Finished are offered.
         If Not LabelF4.Visible Then
            .Add("Close. Exit to System Menu", AddressOf btnF4_Click)
         Else
            .Add("Escape. Do not save Report file changes", AddressOf btnEscape_Click)
            .Add("-")
            .Add("Finished. Save Report file changes to disk", AddressOf btnF4_Click)
         End If
      End With
      ' Both menus are handed on together: the one that opened and the one just built.
      qsubAreMenusIdentical(ContextMenu1, ContextMenu2)

   End Sub

   ''' <summary>
   ''' Reads the row after a mouse click and refreshes the labels; bIsIndexSet is reset after every
   ''' click.
   ''' </summary>
   Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp
      If bIsIndexSet = False Then
         qsubGetListViewIndex(ListView1)
         iRow = qIndex
         psubButtonSet()
      End If
      bIsIndexSet = False

   End Sub

   ''' <summary>
   ''' On a user close with unsaved changes or an unsaved sort, prompts through psubEscape and
   ''' cancels the close if anything is still pending. bqMustEnd, set by the timer, skips the check
   ''' once and is then cleared.
   ''' </summary>
   Private Sub Fields_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

      If Not bqMustEnd Then
         If Not bOkayToEnd Or bWasFileSorted Then
            psubEscape()
            If Not bOkayToEnd Or bWasFileSorted Then e.Cancel = True
         End If
      Else
         bqMustEnd = False
      End If

   End Sub

   ''' <summary>
   ''' Saves the list's column widths under set 14, the one psubFillScreen loaded, then disposes the
   ''' list and clears the font list registered at Load.
   ''' </summary>
   Private Sub SetupEditPMethods_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

      ModListView.modLVsubReopenAndSaveReportWidths(14, ListView1)

      ListView1.Dispose()
      ModColor.alModColorChangeFontsForTheseForms = New ArrayList
   End Sub

   Private Sub lblKeyin_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblKeyin.DoubleClick

   End Sub

   ''' <summary>
   ''' Ends the shifted state that the KeyDown handler started.
   ''' </summary>
   Private Sub SetupEditPMethods_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
      If e.KeyCode = Keys.ShiftKey Then bShiftKey = False
   End Sub

   Private Sub SetupEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
      Dim sMsg As String
      sMsg = "To Edit or Delete an existing Report," & smFeed
      sMsg &= "click the Report to select it, then click an available function." & smFeed
      sMsg &= "Double clicking a Report also loads the Edit screen." & smFeed
      sMsg &= "     (the first report can not be deleted, but may be edited)" & smFeed
      qsubOK(sMsg, "Existing reports")
   End Sub

   Private Sub lblChanges_DoubleClick(sender As Object, e As System.EventArgs)
      qsubQuickHelp("M01")
      psubFocus()
   End Sub

   ''' <summary>
   ''' Forced close: bqMustEnd is set first, so the Closing handler neither prompts nor cancels.
   ''' </summary>
   Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
      bqMustEnd = True
      psubClose()
      Timer1.Stop()
   End Sub

#Region " Menu event handlers - F1 through F10 "

   ''' <summary>
   ''' Each label acts on a left-button release only; other buttons are left to the context menu.
   ''' </summary>
   Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
      If e.Button = Windows.Forms.MouseButtons.Left Then psubF1()

   End Sub

   Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
      If e.Button = Windows.Forms.MouseButtons.Left Then psubRunTheReport()

   End Sub


   Private Sub Labelesc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
      If e.Button = Windows.Forms.MouseButtons.Left Then psubEscape()

   End Sub

   Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
      If e.Button = Windows.Forms.MouseButtons.Left Then psubF4()

   End Sub

   Private Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp
      If e.Button = Windows.Forms.MouseButtons.Left Then psubCreateNewRecord(1)

   End Sub

   Private Sub LabelF7_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF7.MouseUp
      If e.Button = Windows.Forms.MouseButtons.Left Then psubEditSelectedRecord(1)

   End Sub

   Private Sub LabelF9_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF9.MouseUp
      If e.Button = Windows.Forms.MouseButtons.Left Then psubDeleteRecord()

   End Sub

   ''' <summary>
   ''' Points ModColor.FindListView at this list before FormFind opens; the cursor is reset to the
   ''' default and the form disposed in Finally.
   ''' </summary>
   Private Sub mEditFind_click(ByVal sender As Object, ByVal e As System.EventArgs)
      ModColor.FindListView = ListView1
      Dim NewForm As Form
      NewForm = New FormFind
      Try
         NewForm.ShowDialog(Me)

      Catch ex As Exception
         Dim sDebugInformation As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
         Dim sMsg As String = "An error occurred trying to open (or while operating within) module: " & NewForm.Name & smFeed
         qsubInternalError(sMsg, sDebugInformation)

      Finally
         Me.Cursor = Cursors.Default
         NewForm.Dispose()

      End Try
   End Sub
#End Region

#End Region

    ''' <summary>
    ''' Widths follow the extra width reported by modColorfunHowWideAmI: the panel gets 798 plus it
    ''' and the list 799 plus it. Any exception during the resize is swallowed.
    ''' </summary>
    Private Sub SetupEditMyReports_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Dim iWidth As Integer = ModColor.modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 798 + iWidth
            Dim ctl As Control
            For Each ctl In Me.Controls
                ' The bar is the control named after the panel plus "PB", matched regardless of
                ' case, and it gets the panel's width.
                If UCase(ctl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    ctl.Width = PanelScreens.Width  'extends bottom orange bar
                    Exit For
                End If
            Next
            ' Under qfunWin7, F4 and Esc are 200 wide and right-aligned 10 inside the panel: a
            ' panel 1000 wide puts both at left 790.
            If qfunWin7() Then
                LabelF4.Width = 200
                LabelF4.Left = (PanelScreens.Width) - (LabelF4.Width + 10)
                LabelF4.BringToFront()
                LabelEsc.Width = LabelF4.Width
                LabelEsc.Left = LabelF4.Left
            End If
            ListView1.Width = 799 + iWidth
            qRTBTemp.Width = ListView1.Width
            ModListView.psubListViewAddHorizontalBar(ListView1, LBar2)
        Catch

        End Try
    End Sub
End Class
