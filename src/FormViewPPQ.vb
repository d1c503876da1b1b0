' Shows the record set held in moddata.almRecords as a sortable list of six fields and opens a
' single record when a row is double-clicked or Enter is pressed. On load the list is filled by
' psubInitialize on moddata.oThread, with progress reporting. A column click runs psubSortListView
' on that same thread field. The sort builds its copy of the rows once, in aSortFiller, and keeps
' that copy in step with the row order on screen. Opening a record looks its ID up in alids, which
' keeps the original record order, so the lookup still works after any sort.
Imports System.Threading
Public Class FormViewPPQ : Inherits MasterForm
    ''' <summary>
    ''' Hands the clicked column index to the sort thread, because the ThreadStart body takes no
    ''' parameter.
    ''' </summary>
    Dim iThreadSortColumn As Integer = 0
    Dim iKeepMyFormHeight As Integer
    Dim alMoveCursorArray As ArrayList
    Dim bIAmLoaded As Boolean = False
    Dim filler As ListViewItem

    Dim alPostings As New ArrayList

    ''' <summary>
    ''' Once True, aSortFiller is reused instead of being rebuilt from the ListView.
    ''' </summary>
    Dim bWasFileSorted As Boolean = False  'sort only builds sort keys the first time 
    Dim bIsSortingAllowed As Boolean = False
    ''' <summary>
    ''' Copies of the display rows. Row i of aSortFiller must match row i of the ListView, because
    ''' sort keys carry the ListView row index and that index is used to pick the item from this
    ''' list.
    ''' </summary>
    Dim aSortFiller As ArrayList
    'for the List View
    Dim sFN As String = ""
    ''' <summary>
    ''' Holds the field number (iCase) of the last sort, not the column index, and -1 until the
    ''' first sort.
    ''' </summary>
    Dim iWasLastSortColumn As Integer = -1
    ''' <summary>
    ''' "D" means the next rebuild uses an ascending Sort, "U" means the current order is reversed.
    ''' </summary>
    Dim sWasSortUporDown As String = ""
    Dim iSortColumns As Integer = 0
    ''' <summary>
    ''' Record IDs in load order: entry k belongs to almRecords(k + 1), because record 0 is never
    ''' shown.
    ''' </summary>
    Dim alids As ArrayList
    ''' <summary>
    ''' Builds a screen menu of File (its text copied from the main form's first menu) with Exit,
    ''' Edit/Find, View fonts and Help. It then clears MainMenu1 and merges the new menu into it, so
    ''' only these items appear.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim mnuScreen As New MainMenu
        With mnuScreen.MenuItems
            .Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)

            mnuScreen.MenuItems(mnuScreen.MenuItems.Count - 1).MenuItems.Add( _
                "E&xit screen", New System.EventHandler(AddressOf Me.btnEscape_Click))
            '--------
            .Add("&Edit")
            With mnuScreen.MenuItems(mnuScreen.MenuItems.Count - 1).MenuItems
                mEditFind = New MenuItem("&Find", New System.EventHandler(AddressOf mEditFind_click))
                .Add(mEditFind)
            End With
            '--------
            .Add("&View")
            With mnuScreen.MenuItems(mnuScreen.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", New System.EventHandler(AddressOf qsubmenuLVFontFamily_Click))
                Dim subFontMenu As New MenuItem("Font: &Size only")
                pfunModColorGetViewMenuFonts(subFontMenu)
                ' Drops the first entry that pfunModColorGetViewMenuFonts put into the submenu, so
                ' only the size choices are left.
                subFontMenu.MenuItems.RemoveAt(0)
                .Add(subFontMenu)
            End With
            '--------
            .Add("&Help")
            With mnuScreen.MenuItems(mnuScreen.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add(WBarAbout)
            End With
        End With
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(mnuScreen)
    End Sub
#Region " screen variables and settings "
#End Region
    ''' <summary>
    ''' Fills the ListView from the loaded records. It runs as the body of moddata.oThread, which is
    ''' why control changes go through Invoke or the ModInvoke helpers.
    ''' </summary>
    Private Sub psubInitialize()
        qsubPBarBeginoThread(Me)

        bmAllowPBarToCancel = False 'used with animation
        alProgressBar = New ArrayList

        psubmodLVUpdatePbar(1, "Building display", 1, moddata.almRecords.Count)

        'now begin get the fields to display
        iSortColumns = 5
        bIsSortingAllowed = False
        sFN = "30,1,2,3,4,"
        If moddata.smAPPU = "DEQ" Then
            sFN &= "10"
        Else
            sFN &= "9"
        End If

        Dim i As Integer
        alids = New ArrayList
        'build a list of columnheader text 
        ' While the screen loads, the list (not the screen) knows its thread, so the list is invoked.
        ListView1.Invoke(New MethodInvoker(Sub()
            ' Headers come from saFName using the same field numbers as sFN, so the header text
            ' and the sort field of each column agree.
            For i = 0 To 5
                Select Case i
                    Case 0
                        ListView1.Columns.Item(i).Text = "ID"
                    Case 1
                        ListView1.Columns.Item(i).Text = moddata.saFName(1)
                    Case 2
                        ListView1.Columns.Item(i).Text = moddata.saFName(2)
                    Case 3
                        ListView1.Columns.Item(i).Text = moddata.saFName(3)
                    Case 4
                        ListView1.Columns.Item(i).Text = moddata.saFName(4)
                    Case 5
                        If moddata.smAPPU = "DEQ" Then
                            ListView1.Columns.Item(i).Text = moddata.saFName(10)
                        Else
                            ListView1.Columns.Item(i).Text = moddata.saFName(9)
                        End If
                End Select
            Next i
        End Sub))

        'add a column so the columns look right
        ModInvokeListViewAddColumn(ListView1, " ", 100, HorizontalAlignment.Left)

        ModInvokeListViewItemsClear(ListView1)
        ' Record 0 is skipped, so a list with one entry or none shows no rows.
        If moddata.almRecords.Count > 1 Then
            modLVStart()
            Dim iBump As Double = 0
            For i = 1 To moddata.almRecords.Count - 1
                'step through each record and add what I need into the display
                iBump += 1
                ' Reports progress only every N records, where N is returned by qfunBumpPbar for
                ' this record count.
                If iBump Mod moddata.ModForm.qfunBumpPbar(moddata.almRecords.Count) = 0 Then
                    psubmodLVUpdatePbar(2, "", i, moddata.almRecords.Count)
                End If

                ' modUnpack fills moddata.samRecord from the packed record, and each field below
                ' is read from it.
                modUnpack(CStr(moddata.almRecords(i)))

                filler = New ListViewItem(moddata.samRecord(30))
                ' Stored in the same order as the records, so psubOkayToView can find the record
                ' from the ID after the rows are re-sorted.
                alids.Add(moddata.samRecord(30))
                With filler.SubItems
                    .Add(moddata.samRecord(1))
                    .Add(moddata.samRecord(2))
                    ' Field 3 is shown through ShowAnyDate. This is why the sort converts date
                    ' fields back instead of comparing the text that is displayed.
                    .Add(ShowAnyDate(moddata.samRecord(3)))
                    .Add(moddata.samRecord(4))
                    If moddata.smAPPU = "DEQ" Then
                        .Add(moddata.samRecord(10))
                    Else
                        .Add(moddata.samRecord(9))
                    End If
                End With
                modLVAdd(ListView1, filler)
            Next i
            modLVDone(ListView1)
        End If
        'now end the progress bar
        psubmodLVUpdatePbar(3, "", i, moddata.almRecords.Count)

        imRVWidthReportNumber = 11
        ListView1.Invoke(New MethodInvoker(Sub() modLVsubgetReportWidths(Me.ListView1)))

        ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, LabelExplain, "Double click a record to view.")
        Try
            ' Sorting is only allowed with two or more rows. The Try guards reading Items.Count
            ' from this thread.
            If ListView1.Items.Count > 1 Then
                bIsSortingAllowed = True
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, LabelExplain, LabelExplain.Text & moddata.smFeed & "Click any column header to sort on column values.")
            End If
        Catch
        End Try
        qsubPBarEndoThread()
    End Sub
    ''' <summary>
    ''' Starts the sort on moddata.oThread, passing the column through iThreadSortColumn.
    ''' </summary>
    Private Sub psubSortListView(ByVal icol As Integer)
        iThreadSortColumn = icol
        moddata.oThread = New Thread(AddressOf psubSortListViewThread)
        qsubPBarStartoThread(Me, "Sorting")
    End Sub
    Private Sub psubSortListViewThread()
        Dim iCol As Integer = iThreadSortColumn
        ' Accepts columns 0 to iSortColumns (5). A click on the padding column, index 6, does
        ' nothing.
        If iCol > -1 And iCol < iSortColumns + 1 Then
            qsubPBarBeginoThread(Me)
            qsubPBar(0, ListView1.Items.Count, "Creating Sort keys")
            Dim i As Integer = 0 'common row tracking
            Dim j As Integer = 0 'common column tracking
            'check the sort key, if it does not exist, build it
            If bWasFileSorted = False Then
                aSortFiller = New ArrayList
                'populate the aSortFiller array with the information in the ListView
                For i = 0 To ListView1.Items.Count - 1
                    filler = New ListViewItem(ListView1.Items.Item(i).SubItems.Item(0).Text)
                    For j = 1 To iSortColumns
                        filler.SubItems.Add(ListView1.Items.Item(i).SubItems.Item(j).Text)
                    Next 'j
                    aSortFiller.Add(filler)
                    If (i + 1) Mod qfunBumpPbar(ListView1.Items.Count) = 0 Then qsubPBar(i + 1, 0, "")
                Next 'i
            End If
            bWasFileSorted = True 'no more building of sort keys

            qsubPBar(3, 100, "Building Sort keys")
            ' Turns the column index into a field number through sFN, e.g. column 3 gives "3", so
            ' iCase is 3 and the field type and length of field 3 are used.
            Dim iCase As Integer = CInt(Split(sFN, ",", -1, CompareMethod.Text)(iCol))

            Dim alKeys As New ArrayList

            'before the sort need to remove the totals line if it is there
            If smFormReportViewTotals <> "" Then
                If UCase(Trim(ListView1.Items.Item(ListView1.Items.Count - 1).SubItems.Item(0).Text)) = "TOTALS:" Then
                    ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Items.RemoveAt(ListView1.Items.Count - 1))
                End If
            End If
            qsubPBar(0, ListView1.Items.Count, "Sorting records")

            Dim sSortOnThis As String
            For i = 0 To ListView1.Items.Count - 1
                sSortOnThis = ListView1.Items.Item(i).SubItems.Item(iCol).Text
                ' Date fields are converted through ChangeToMDY and modDateYYYY. Other types are
                ' shaped by pfunModSort using the field's type and length.
                If moddata.saFType(iCase) = "D" Then
                    sSortOnThis = moddata.modDateYYYY(moddata.ChangeToMDY(sSortOnThis))
                Else
                    sSortOnThis = ModSort.pfunModSort(iCase, sSortOnThis, moddata.saFType(iCase), moddata.iaFLen(iCase))
                End If
                If (i + 1) Mod qfunBumpPbar(ListView1.Items.Count) = 0 Then qsubPBar(i + 1, 0, "")
                ' The row index is appended after cmChar. This makes every key distinct and lets
                ' the sorted key lead back to its item in aSortFiller.
                alKeys.Add(sSortOnThis & cmChar & i)
            Next
            qsubPBar(3, ListView1.Items.Count, "Step 2")
            'sort  
            'need to detect if already sorted on this item, reverse it.
            If iCase = iWasLastSortColumn Then
                If sWasSortUporDown = "D" Then
                    sWasSortUporDown = "U"
                Else
                    sWasSortUporDown = "D"
                End If
            Else
                sWasSortUporDown = "D"
            End If
            'if it is the same column as last time, reverse the sort, otherwise down
            iWasLastSortColumn = iCase

            ' "U" does not sort again. It reverses keys that were built in the current display
            ' order, so this only gives a descending list because the rows are still in ascending
            ' order of this field from the last click.
            If sWasSortUporDown = "D" Then
                alKeys.Sort()
            Else
                'reverse 
                alKeys.Reverse()
            End If
            qsubPBar(0, ListView1.Items.Count, "Adding records to display list")
            ModInvokeListViewBeginUpdate(ListView1)
            ModInvokeListViewItemsClear(Me.ListView1)
            'build a list of the arrayfiller items
            Dim alFiller As New ArrayList

            '-Start of code to listview items and split on cmchar
            modLVStart()
            For i = 0 To alKeys.Count - 1
                If (i + 1) Mod qfunBumpPbar(alKeys.Count) = 0 Then qsubPBar(i + 1, 0, "")
                ' The second piece of the key is the original row index, which selects the
                ' matching copy in aSortFiller.
                Dim iItem As Integer = CInt(Split(CStr(alKeys(i)), CStr(cmChar), -1, CompareMethod.Text)(1))
                modLVAdd(ListView1, DirectCast(aSortFiller.Item(iItem), ListViewItem))
                alFiller.Add(aSortFiller.Item(iItem))
            Next
            modLVDone(Me.ListView1)
            qsubPBar(3, ListView1.Items.Count, "Step 3")

            ' Replaces aSortFiller with the rows in their new order, so the next sort's row
            ' indexes again point to the right copies.
            aSortFiller = New ArrayList
            aSortFiller.AddRange(alFiller)
            alFiller = New ArrayList

            ' Puts back the totals row that was removed before the sort.
            If smFormReportViewTotals <> "" Then psubmodLVAddTotalsLine(ListView1)
            ModInvokeListViewEndUpdate(ListView1)
            qsubPBarEndoThread()
            ModInvokeDelegates.ModInvokeFormStep(Me, AddressOf Refresh)
        End If
    End Sub

#Region " View a single record "

    ''' <summary>
    ''' For the listed app codes with additional reporting, it opens the notes file only once,
    ''' tracked by bmmodIDNotesIsOpen, and loads the note for the current record's ID (field 30)
    ''' before the record is shown.
    ''' </summary>
    Private Sub psubViewTheRecord()

        Select Case smAPPU
            Case "PPQ", "DEQ", "FXQ", "ACR"
                If bmAdditionalReporting Then


                    If bmmodIDNotesIsOpen = False Then
                        qsubDoing(True, "Opening Notes file")
                        modIDsubNotesOpen("C")
                        qsubDoing(False, "")
                    End If
                    smmodIDNotesForOneId = modIDfunNotesGetANote(moddata.samRecord(30))

                End If
        End Select


        qsubViewARecord(Me)

        ' Clears the note after viewing so it cannot carry over to the next record.
        smmodIDNotesForOneId = "" 'clean it up

        ' Applies the font settings to the ListView again after the record view returns.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(Me.ListView1)
        psubModColorSetFontSizes()
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
#End Region

    Private Sub psubEscape()
        psubclose()
    End Sub
    ''' <summary>
    ''' Builds the quick-help text using the formatting markers (cmBold, cmFont12 and others) and
    ''' smFeed line breaks. The history line uses the name of field 3 and modAmoType.
    ''' </summary>
    Private Sub psubF1()
        Me.Cursor = Cursors.WaitCursor

        Dim ss As String = cmBold & cmFont12 & cmGreen & "View a record" & smFeed
        ss &= smFeed
        ss &= cmBold & "Select a record" & smFeed
        ss &= "Double click a row to view a record." & smFeed
        ss &= "     Or, if a record is highlighted, press Enter." & smFeed
        ss &= "     Navigate using UpDown arrows." & smFeed
        ss &= smFeed
        ss &= cmBold & "Sort list" & smFeed
        ss &= "Click any column header to sort by that column value." & smFeed
        ss &= smFeed
        ss &= cmBold & "While viewing a record" & smFeed
        ss &= "     The record can be sent to the printer." & smFeed
        ss &= "     All or selected data can be copy/pasted elsewhere, such as a spreadsheet or email." & smFeed
        ss &= smFeed
        ss &= cmBold & "Histories" & smFeed
        ss &= "If the software contains the History option:" & smFeed
        ss &= "     Historical " & modAmoType & " from a record's " & moddata.saFName(3) & " forward will be included." & smFeed
        ss &= "     Changes to field values from one month to the next will be displayed." & smFeed
        ss &= "     " & cmSplit & cmItalic & cmFont08 & "(History files created by Monthly Posting must exist for the above to function properly)" & smFeed
        ss &= smFeed
        qsubQuickHelp(ss)
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

#Region " Form functions "

    Private Sub psubclose()
        'closes this screen
        Me.Close()
    End Sub
#End Region
#Region " Form events "
    ''' <summary>
    ''' Sets up labels, tooltips and the menu, then starts psubInitialize on moddata.oThread to fill
    ''' the list while the rest of the layout is done here.
    ''' </summary>
    Private Sub FormViewPPQ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = "View a record for " & samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)

        salPage = New ArrayList
        ' Gives this form's controls to ModForm.qsubSetControls, then resets salPage so it is not
        ' kept afterwards.
        salPage.AddRange(Me.Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        iKeepMyFormHeight = moddata.iMyFormHeight

        With Me.PanelScreens
            .Top = 0
            .Left = 0
        End With

        psubModColorBlueFade(Me, PanelScreens)

        alMLVColumnNames = New ArrayList 'for listview

        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelEsc)
            .Add(LabelF4)

            'get ready, set up the buttons object
            For ibtn As Integer = 0 To .Count - 1
                Dim lblButton As Label = DirectCast(alMoveCursorArray.Item(ibtn), Label)
                modLabelInit(lblButton, 0, True, Trim(lblButton.Text), "", True)
            Next
        End With

        With Me.ToolTip1
            .SetToolTip(Me.LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(Me.LabelF4, " Click when finished. ")
            .SetToolTip(Me.LabelEsc, " Click to escape. ")
        End With

        psubMyMainMenu()

        moddata.oThread = New Thread(AddressOf psubInitialize)
        qsubPBarStartoThread(Me, "Building display")

        With Me.ListView1
            ' Places the ListView one pixel above the bottom of PanelScreens and fills the height
            ' that is left.
            .Top = PanelScreens.Top + PanelScreens.Height - 1
            .Height = moddata.iMyFormHeight - Me.ListView1.Top
        End With

        'call this procedure to set the text sizes.
        '------------this section checks to see if this form has a scaled textbox.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(Me.ListView1)
        psubModColorSetFontSizes()

        'this code sets the form to maximum size.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try

        bIAmLoaded = True
        Me.Cursor = Cursors.Default

        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        ' Selects the first row if any rows exist yet, so Enter can open a record straight away.
        If ListView1.Items.Count > 0 Then
            ListView1.Focus()
            ListView1.Items(0).Selected = True
        End If
        Try
            ' Stops the 2014 progress thread if qfunIs2014NthreadAlive reports it is still
            ' running. Any error is ignored.
            If qfunIs2014NthreadAlive() Then qsubPBarEndThread2014()
        Catch ex As Exception
            ex.ToString()
        End Try

        psubListViewSetHorizontalBar(ListView1, LBar2)
    End Sub
    ''' <summary>
    ''' CStr of e.KeyCode gives the numeric key code: 13 is Enter, 27 is Escape, 112 is F1, 115 is
    ''' F4 and 116 is F5. F5 has no action.
    ''' </summary>
    Private Sub FormImportSRQ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        smKeyDown = CStr(e.KeyCode)
        Select Case smKeyDown
            Case "13"
                'enter
                psubOkayToView()

            Case "27"
                'escape
                psubEscape()
            Case "112"
                'F1 - help key
                psubF1()
            Case "115"
                'F4
                If LabelF4.Visible = True Then
                    Dim eee As EventArgs = New EventArgs
                    btnf4_Click(sender, eee)
                End If
            Case "116"
                'F5

        End Select
    End Sub
    Private Sub btnEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub
    Private Sub btnf4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub
    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim eee As EventArgs = New EventArgs
            btnf4_Click(sender, eee)
        End If
    End Sub
    Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim eee As EventArgs = New EventArgs
            btnEscape_Click(sender, eee)
        End If
    End Sub
    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = MouseButtons.Left Then
            psubF1()
        End If
    End Sub
    ''' <summary>
    ''' Saves the column widths under report number 11, the same number set when loading. It then
    ''' clears the shared record list and font list and closes the notes file if it was opened for
    ''' this view.
    ''' </summary>
    Private Sub FormViewPPQ_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ModListView.modLVsubReopenAndSaveReportWidths(11, ListView1)

        ListView1.Dispose()

        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        moddata.almRecords = New ArrayList

        iSortColumns = 0
        bIsSortingAllowed = False

        sFN = ""

        If bmmodIDNotesIsOpen = True Then modIDNotesCloseNotes()

    End Sub
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        psubOkayToView()
    End Sub
    ''' <summary>
    ''' The selected row's ID is looked up in alids, not taken from the row position, because
    ''' sorting changes positions. The +1 allows for the skipped record 0. With duplicate IDs,
    ''' IndexOf returns the first match.
    ''' </summary>
    Private Sub psubOkayToView()
        qsubGetListViewIndex(ListView1)
        Dim iIndex As Integer = qIndex
        ' Rejects a missing selection (a negative index) or an index past the record count before
        ' the row is read.
        If iIndex >= 0 AndAlso iIndex <= moddata.almRecords.Count - 1 Then
            Dim sID As String = ListView1.Items(iIndex).SubItems(0).Text
            iIndex = alids.IndexOf(sID)
            If iIndex >= 0 Then
                iIndex += 1
                modUnpack(CStr(moddata.almRecords(iIndex)))
                psubViewTheRecord()
            End If
        End If
    End Sub
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        If bIsSortingAllowed AndAlso ListView1.Items.Count > 1 Then
            psubSortListView(e.Column)
        End If
    End Sub
    ''' <summary>
    ''' FindListView is set before the dialog opens, so FormFind searches this list. The dialog is
    ''' always disposed and the cursor reset, even after an error.
    ''' </summary>
    Private Sub mEditFind_click(ByVal sender As Object, ByVal e As System.EventArgs)
        FindListView = ListView1
        Dim frmFind As Form = New FormFind
        Try
            frmFind.ShowDialog(Me)
        Catch ex As Exception
            Dim sErr As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            Dim sMsg As String = "An error occurred trying to open (or while operating within) module: " & frmFind.Name & smFeed
            qsubInternalError(sMsg, sErr)
        Finally
            Me.Cursor = Cursors.Default
            frmFind.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Widens the panel to 800 plus the extra width from modColorfunHowWideAmI and matches the
    ''' width of the progress bar, found by the panel's name plus "PB" without regard to case. Any
    ''' layout error is ignored.
    ''' </summary>
    Private Sub FormViewPPQ_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim ihowfar As Integer = modColorfunHowWideAmI(Me)
        Try

            'sets up the progress bar so as the form is resized, it grows as well.
            With Me.PanelScreens
                .Width = 800 + ihowfar
                Dim oCtrl As Control
                For Each oCtrl In Me.Controls
                    If UCase(oCtrl.Name) = UCase(Me.PanelScreens.Name) & "PB" Then
                        oCtrl.Width = Me.PanelScreens.Width
                        Exit For
                    End If
                Next
            End With

            ' On Windows 7, the F4 and Esc labels are right-aligned inside the panel with 10-pixel
            ' gaps.
            If qfunWin7() Then
                Me.LabelF4.Width = 200
                Me.LabelF4.Left = Me.PanelScreens.Width - (Me.LabelF4.Width + 10)
                Me.LabelF4.BringToFront()
                Me.LabelEsc.Width = 110
                Me.LabelEsc.Left = Me.LabelF4.Left - (Me.LabelEsc.Width + 10)
            End If

            With Me.ListView1
                .Width = 800 - Me.ListView1.Left + ihowfar
                ' Takes the caption, menu and horizontal scroll bar heights away from the form
                ' height so the bottom row is not hidden.
                .Height = Me.Height - (Me.ListView1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            End With
            psubListViewAddHorizontalBar(ListView1, LBar2)

        Catch

        End Try
    End Sub

    'End Resize

#End Region
End Class
