''' <summary>
''' Shows a pick list in ListView1 and hands the chosen first-column values back through
''' smDescription. Load maps the requested file number, then psubLoadFile fills the list in one of
''' two ways: from a description file (numbers below 100), or from one field of the master file
''' records (numbers 100 and up, reduced by 100). While loading it records in sFN the field number
''' behind each column. Header clicks go to psubSortListView, which reorders rows using sFN and
''' aSortFiller. psubClose gathers the selection and closes with OK, while psubUpdate opens the
''' description editor under lock "D" and then reloads the list.
''' </summary>
Public Class FormViewDescriptions
    ''' <summary>
    ''' Set to 16 for description lists and 17 for master-field lists, and passed at close so the
    ''' column widths are saved under that same number.
    ''' </summary>
    Private iamLocalFormwidths As Integer = 0   'marks THIS screen for reopen
    ''' <summary>
    ''' Holds the ListViewItems in the order they are displayed. A sort key carries a row's display
    ''' index, and psubSortListView uses that index to look the item up here, so this list must
    ''' always match ListView1's order.
    ''' </summary>
    Private aSortFiller As New ArrayList
    Private sFN As String = "" 'Sort Fields , holds the FileNumbers of each column in the report.
    ''' <summary>
    ''' Holds the field number (not the column index) that was sorted last, so a second click on the
    ''' same field reverses the direction. psubLoadFile resets it to -1 on every reload.
    ''' </summary>
    Dim iWasLastSortColumn As Integer = -1    'Beginning value
    ''' <summary>
    ''' "D" means the last sort was ascending and "U" that it was reversed. It is empty before any
    ''' sort.
    ''' </summary>
    Dim sWasSortUporDown As String = ""
    Private alMoveCursorArray As ArrayList
    Private sFileName As String = Nothing
    Private filler As ListViewItem
    Private sColumn1 As String = "Value"
    Private sColumn2 As String = "Description"
    ''' <summary>
    ''' Caps how many characters of each selected value psubClose copies. It is set from the label's
    ''' second part or from the field length table.
    ''' </summary>
    Private iMaxLength As Integer = 10
    Dim aArray As ArrayList
    ''' <summary>
    ''' When set, the context menu leaves out the "Add, Edit or Sort Description items" entry.
    ''' </summary>
    Dim bNotADescriptionFile As Boolean = False

    ''' <summary>
    ''' Builds smDescription from the first column of every selected row and then closes. If nothing
    ''' is selected, the result is an empty string; Escape instead leaves the Nothing that
    ''' psubLoadFile stored.
    ''' </summary>
    Private Sub psubClose()
        smDescription = ""

        If ListView1.SelectedItems.Count > 0 Then
            Dim iCount As Integer = 0
            ' Walks the whole list in index order rather than SelectedItems, so values are joined
            ' top to bottom as they appear on screen.
            For iIncrementListSelection = 0 To ListView1.Items.Count - 1
                If ListView1.Items(iIncrementListSelection).Selected Then
                    ' iCount counts every selected row, including blank ones. The separator test
                    ' therefore depends on the row's position in the selection, not on how many
                    ' values have been kept.
                    iCount += 1
                    Dim sTemp As String = Trim(ListView1.Items(iIncrementListSelection).SubItems(0).Text)
                    Dim iLen As Integer = Len(sTemp)
                    ' Each value is cut to iMaxLength characters. For example, with iMaxLength 10,
                    ' "ABCDEFGHIJKL" is copied as "ABCDEFGHIJ".
                    If iLen > iMaxLength Then
                        iLen = iMaxLength
                    End If
                    If iLen > 0 Then
                        If iCount > 1 Then
                            smDescription = smDescription & smFeed
                        End If
                        If iLen <> 99 Then
                            smDescription = smDescription & sTemp.Substring(0, iLen)
                        Else
                            smDescription = smDescription & sTemp
                        End If
                    End If
                End If
            Next
        End If

        psubEscape()

    End Sub
    ''' <summary>
    ''' Every way of closing reports OK through this line, because a modal form closes once
    ''' DialogResult is set. Callers tell the cases apart only by smDescription.
    ''' </summary>
    Private Sub psubEscape()
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Clears all list state and refills ListView1, its columns, Label1 and the header style from
    ''' the shared file number imDescriptionFile. It is called from Load and again after the editor
    ''' closes in psubUpdate.
    ''' </summary>
    Private Sub psubLoadFile()
        'smDescription null clears even the First Item
        smDescription = Nothing
        aArray = New ArrayList
        Dim sTemp, sLabel As String
        sTemp = Nothing

        ' Sorting state is reset because the rows are rebuilt, so old display indexes and the
        ' last-sorted field no longer apply.
        aSortFiller = New ArrayList
        sFN = ""    'new array of active filenumbers
        iWasLastSortColumn = -1
        sWasSortUporDown = ""

        For x = 1 To 1
            ' Numbers below 100 name a company description file, read from the samCompanies table.
            ' Numbers of 100 or more switch to the master file, set by sqFileMaster.
            If imDescriptionFile < 100 Then
                imRVWidthReportNumber = 16
                iamLocalFormwidths = 16
                If smAPPU <> "RTQ" Then
                    sFileName = samCompanies(0, imDescriptionFile)
                End If
            Else
                imRVWidthReportNumber = 17
                iamLocalFormwidths = 17
                sFileName = sqFileMaster
                bNotADescriptionFile = True
            End If

            ' When editing fields from a master-file choice, the rows come from the in-memory
            ' almRecords, and copying more than one value is turned off.
            If bIAmEditingFields And imDescriptionFile > 100 Then
                aArray.AddRange(almRecords)
                bOkayToCopyMultipleDescriptions = False
            Else
                'is bIAmEditing, must read unassigned file for full list.
                If smAPPU <> "RTQ" Then
                    aArray = modDataFunReadAnyFile(sFileName, "Descriptions")
                ElseIf imDescriptionFile = 4 Or imDescriptionFile = 24 Or imDescriptionFile = 25 Then
                    bNotADescriptionFile = True
                    salPage = modfunRTQGetGeneralLedger()
                    If salPage.Count > 0 Then
                        For z = 0 To salPage.Count - 1
                            Try
                                Dim xArray() As String = Split(salPage.Item(z), cmChar, -1, CompareMethod.Text)

                                If Trim(xArray(0)) <> "" Then

                                    Select Case imDescriptionFile
                                        Case 4
                                            aArray.Add(xArray(0) & cmChar & xArray(1))
                                        Case 24
                                            ' List 24 uses the sixth part, zero-filled to 2
                                            ' digits, as the value, and parts 0 and 1 joined by a
                                            ' space as the description.
                                            aArray.Add(modZeroFill(xArray(5), 2) & cmChar & xArray(0) & " " & xArray(1))
                                        Case 25
                                            ' List 25 drops rows whose third part is blank.
                                            If Trim(xArray(2)) <> "" Then
                                                aArray.Add(xArray(2) & cmChar & xArray(3))
                                            End If
                                    End Select
                                End If

                            Catch
                            End Try
                        Next

                        ' salPage is shared, so the ledger rows are replaced once they have been
                        ' copied.
                        salPage = New ArrayList
                    End If

                Else
                    aArray = modDataFunReadAnyFile(sFileName, "Descriptions")
                End If
            End If

            ' A description file holding one blank record is treated as empty. The "No
            ' Descriptions on file" text then appears instead of a blank row.
            If aArray.Count = 1 AndAlso Not bNotADescriptionFile Then
                Try
                    If Trim(aArray.Item(0)) = "" Then
                        aArray = New ArrayList
                    End If
                Catch
                End Try
            End If
        Next x

        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)

        ' Keeps the number as requested, because the master branch below subtracts 100 from
        ' imDescriptionFile and the empty-list message needs the original value.
        Dim iOpenedDescriptionFile As Integer = imDescriptionFile

        Select Case imDescriptionFile
            Case Is < 100
                sLabel = ""
                If smAPPU <> "RTQ" Then
                    ' The file name table is indexed from 8, so description file 9 reads entry 1.
                    sLabel = smXAPPFileNames(imDescriptionFile - 8)
                End If
                If aArray.Count > 0 Then
                    Dim iCount As Integer = 0
                    For iCount = 0 To aArray.Count - 1
                        ' qsubBreak leaves the record's parts in ModForm.aBreak. Parts 0 and 1
                        ' become the value column and the description column.
                        moddata.ModForm.qsubBreak(aArray(iCount))
                        filler = New ListViewItem(moddata.ModForm.aBreak(0))
                        filler.SubItems.Add(moddata.ModForm.aBreak(1))
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)
                        ' Each item is also kept in aSortFiller at the same index it has in the
                        ' list, which sorting depends on.
                        aSortFiller.Add(filler)

                    Next
                    Select Case UCase(samCompanies(0, 1))
                        ' No sFN is set for SLQ, so psubSortListView finds no numeric field number
                        ' and a header click does nothing.
                        Case "SLQ"
                            'look 'em up instance done above
                        Case "RTQ"
                            Select Case imDescriptionFile
                                Case 4
                                    ' Each sFN entry gives the field number whose type and length
                                    ' decide how that column sorts. Entry 0 is for the value
                                    ' column and entry 1 for the description column.
                                    sFN = "4,1"
                                    sLabel = saFName(4) & cmChar & iaFLen(4)
                                Case 24
                                    sFN = "24,1"
                                    ' List 24 always uses a length of 30 instead of a length from
                                    ' iaFLen.
                                    sLabel = saFName(24) & cmChar & "30"
                                Case 25
                                    sFN = "25,1"
                                    sLabel = saFName(25) & cmChar & iaFLen(25)
                            End Select
                        Case Else
                            Select Case imDescriptionFile
                                Case 9
                                    sFN = "9,1"
                                Case 10
                                    sFN = "13,1"
                                Case 11
                                    sFN = "14,1"
                                Case 12
                                    sFN = "15,1"
                                Case 13
                                    sFN = "17,1"
                            End Select
                    End Select
                End If

                sTemp = Nothing
                ' sLabel holds a name, cmChar, then a number. Without the second part (an empty
                ' RTQ list) iMaxLength keeps its value, and a non-numeric second part fails the
                ' implicit conversion to Integer.
                Dim sArray As String() = Split(sLabel, cmChar, -1, CompareMethod.Text)
                sColumn1 = sArray(0)
                If sArray.Length > 1 Then
                    iMaxLength = sArray(1)
                End If
                ' With sColumn1 "Code", for instance, the label reads "Codes and their
                ' descriptions."
                sTemp = sColumn1 & "s and their descriptions."
                Label1.Text = sTemp

                With ListView1

                    .Columns(0).Text = sColumn1
                    .Columns(1).Text = sColumn2
                End With
            Case Else
                'Master File
                'change to file user opened from calling screen
                imDescriptionFile = imDescriptionFile - 100

                Dim I As Integer = imDescriptionFile
                ' z is the next free slot in iaFN and also the number of columns added so far.
                Dim z As Integer = 1        'continue to use for Array index.
                Select Case smAppType
                    Case "L"
                        'reset the columns names in listview object:sort.
                        ModCommonSetUpEditCreateColumns(ListView1, imDescriptionFile)

                        If aArray.Count > 1 Then
                            For iRow = 1 To aArray.Count - 1
                                modUnpack(aArray.Item(iRow))

                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModCommonpfunSetUpEditCreateFillerRow(samRecord(imDescriptionFile), imDescriptionFile))

                            Next
                        End If

                    Case Else
                        Dim iaFN() As Integer
                        Select Case UCase(samCompanies(0, 1))
                            Case "SLQ"
                                ' The array bounds allow for the most columns each branch can add:
                                ' 7 slots for SLQ, 6 for RTQ and 21 otherwise.
                                ReDim iaFN(6)
                            Case "RTQ"
                                ReDim iaFN(5)
                            Case Else
                                ReDim iaFN(20)
                        End Select

                        'save the first 
                        iaFN(0) = I

                        Dim iresizer As Integer = 8
                        Dim iminimum As Integer = 50
                        ' The first column's width is 8 pixels per character of the field length
                        ' or the short name, whichever is longer, kept between 50 and 210. For
                        ' example, length 12 and a 6-letter name give 96, and length 40 gives 320,
                        ' which is cut to 210.
                        If iaFLen(I) > Len(saShortFName(I)) Then
                            iminimum = iaFLen(I) * iresizer
                        Else
                            iminimum = Len(saShortFName(I)) * iresizer
                        End If
                        If iminimum < 50 Then
                            iminimum = 50
                        ElseIf iminimum > 210 Then
                            iminimum = 210
                        End If

                        ModInvokeDelegates.ModInvokeListViewColumnsClear(ListView1)

                        ' Fields of type N, M and D are right-aligned. All other types are
                        ' left-aligned.
                        If saFType(I) = "N" Or saFType(I) = "M" Or saFType(I) = "D" Then
                            ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(I), iminimum, System.Windows.Forms.HorizontalAlignment.Right)
                        Else
                            ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(I), iminimum, System.Windows.Forms.HorizontalAlignment.Left)
                        End If
                        'add when point is available
                        If I <> 30 Then
                            ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, "ID", 80, System.Windows.Forms.HorizontalAlignment.Left)
                            ' Every column added is recorded in iaFN at the same position as its
                            ' column, so sFN can later map a column index to a field.
                            iaFN(z) = 30
                            z += 1
                        End If

                        If I <> 1 Then
                            ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(1), 350, System.Windows.Forms.HorizontalAlignment.Left)
                            iaFN(z) = 1
                            z += 1
                        End If

                        Select Case UCase(samCompanies(0, 1))
                            Case "SLQ"
                                ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(2), 80, System.Windows.Forms.HorizontalAlignment.Right)
                                iaFN(z) = 2
                                sFN = sFN & ",2"
                                z += 1
                                ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(3), 80, System.Windows.Forms.HorizontalAlignment.Right)

                                iaFN(z) = 3
                                z += 1
                                ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(4), 110, System.Windows.Forms.HorizontalAlignment.Left)

                                iaFN(z) = 4
                                z += 1
                                If I <> 5 Then
                                    ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(5), 90, System.Windows.Forms.HorizontalAlignment.Right)
                                    iaFN(z) = 5
                                    z += 1
                                End If
                            Case "RTQ"
                                ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(2), 80, System.Windows.Forms.HorizontalAlignment.Right)
                                iaFN(z) = 2
                                sFN = sFN & ",2"
                                z += 1
                                ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(3), 100, System.Windows.Forms.HorizontalAlignment.Right)

                                iaFN(z) = 3
                                z += 1

                                If I <> 21 Then
                                    ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(21), 90, System.Windows.Forms.HorizontalAlignment.Right)
                                    iaFN(z) = 21
                                    z += 1
                                End If
                            Case Else

                                If I <> 2 Then
                                    ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(2), 165, System.Windows.Forms.HorizontalAlignment.Left)
                                    iaFN(z) = 2
                                    z += 1
                                End If
                                ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(3), 68, System.Windows.Forms.HorizontalAlignment.Right)
                                iaFN(z) = 3
                                z += 1
                                ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(18), 68, System.Windows.Forms.HorizontalAlignment.Right)
                                iaFN(z) = 18
                                z += 1
                                ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(8), 68, System.Windows.Forms.HorizontalAlignment.Right)
                                iaFN(z) = 8
                                z += 1

                                If I <> 4 Then
                                    ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(4), 80, System.Windows.Forms.HorizontalAlignment.Right)
                                    iaFN(z) = 4
                                    z += 1
                                End If

                                If I <> 26 Then
                                    Dim iref As Integer = 26
                                    ' For LSQ, field 25 takes the place of field 26 in this
                                    ' column.
                                    If smAPPU = "LSQ" Then
                                        iref = 25
                                    End If
                                    ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(iref), 80, System.Windows.Forms.HorizontalAlignment.Right)
                                    iaFN(z) = iref
                                    z += 1
                                End If

                                If I <> 9 Then
                                    ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(9), 110, System.Windows.Forms.HorizontalAlignment.Left)
                                    iaFN(z) = 9
                                    z += 1
                                End If

                                If I <> 10 Then
                                    ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, saFName(10), 110, System.Windows.Forms.HorizontalAlignment.Left)
                                    iaFN(z) = 10
                                    z += 1
                                End If
                                If I = 30 Then
                                    ListView1.Columns(0).TextAlign = HorizontalAlignment.Left
                                End If

                        End Select

                        Dim IStartAt As Integer = 0
                        sFN = iaFN(0)
                        For IStartAt = 1 To z - 1
                            sFN = sFN & "," & iaFN(IStartAt)
                        Next

                        ' When not editing, the first record in aArray is skipped. Rows taken from
                        ' almRecords while editing are all used.
                        Dim i2 As Integer = 1
                        If bIAmEditingFields Then
                            i2 = 0
                        End If

                        If aArray.Count > i2 Then
                            ' Remembers first-column values already listed, so later records with
                            ' the same value add no row. Blank values are never listed.
                            Dim alSkipDuplicates As New ArrayList

                            For IStartAt = i2 To aArray.Count - 1
                                modUnpack(aArray.Item(IStartAt))
                                Dim sTempString As String = samRecord(I)
                                Dim bDoFill As Boolean = False

                                If Trim(sTempString) <> "" Then

                                    ' Field 30 values skip the duplicate check and are always
                                    ' listed.
                                    If I = 30 Then
                                        bDoFill = True
                                    Else

                                        If alSkipDuplicates.IndexOf(sTempString) < 0 Then
                                            'remove notes for Report -- future listview items do not yet have notes
                                            If smAPPU = "ACR" AndAlso I = 10 Then
                                                Try
                                                    Dim xaray() As String = Split(samRecord(10), "Notes", -1, CompareMethod.Text)
                                                    samRecord(10) = xaray(0)
                                                Catch
                                                End Try
                                            End If


                                            bDoFill = True
                                            alSkipDuplicates.Add(sTempString)
                                        End If
                                    End If

                                    If bDoFill Then
                                        filler = New ListViewItem(samRecord(I))

                                        For iIncrementField = 1 To z - 1
                                            ' Slots holding field number 0 add no subitem.
                                            If iaFN(iIncrementField) <> 0 Then
                                                If saFType(iaFN(iIncrementField)) <> "D" Then
                                                    filler.SubItems.Add(samRecord(iaFN(iIncrementField)))
                                                Else
                                                    'convert to mm-dd-yyyy
                                                    filler.SubItems.Add(ShowAnyDate(samRecord(iaFN(iIncrementField))))
                                                End If
                                            End If
                                        Next
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, filler)
                                        aSortFiller.Add(filler)
                                    End If

                                End If
                            Next
                            alSkipDuplicates = New ArrayList
                        End If
                End Select

                Label1.Text = "The first column contains " & ListView1.Items.Count.ToString & " unique, non-blank field values for records in the Master File"
                If ListView1.Items.Count > 0 Then
                    ' Adding smFeed lets the shared instruction text below start on its own line.
                    Label1.Text &= " (subsequent records with the same value are not listed)." & smFeed
                Else
                    Label1.Text &= "." & smFeed
                End If
                ' The F8 edit link is hidden for master-file lists. This stops psubUpdate from
                ' reloading while imDescriptionFile holds the reduced number.
                LabelF8.Visible = False

                If Not bIAmEditingFields Then
                    Me.Text = "Get values from records in the Master File"
                Else
                    Me.Text = "Get a value from an existing record"
                End If

                ' The field's name and length now set the first-column title and the copy length.
                ' If looking up the length fails, 5 is used.
                sColumn1 = saFName(imDescriptionFile)
                Try
                    iMaxLength = iaFLen(imDescriptionFile)
                Catch
                    iMaxLength = 5
                End Try
        End Select

        ' Header clicks are allowed only when there are at least two rows to reorder.
        ListView1.HeaderStyle = ColumnHeaderStyle.Nonclickable
        If ListView1.Items.Count > 0 Then
            Label1.Text &= smFeed & "To copy a value from the first column:"
            If ListView1.Items.Count > 1 Then
                Label1.Text &= " (click any column heading to sort by column values)"
            End If
            Label1.Text &= smFeed
            Label1.Text &= "     Double click an item or" & smFeed
            Label1.Text &= "     use UpDown Arrows to select, then press Enter or F7 to copy" & smFeed
            LabelF7.Visible = False

            ' Ctrl-click multiple selection is allowed only while bOkayToCopyMultipleDescriptions
            ' is set; the master-editing path clears it.
            If bOkayToCopyMultipleDescriptions Then
                Label1.Text &= "     or, to copy multiple values, hold the Control key down while clicking selections, then F7 to copy" & smFeed
                ListView1.MultiSelect = True
            End If
            If ListView1.Items.Count > 1 Then
                ListView1.HeaderStyle = ColumnHeaderStyle.Clickable
            End If
        Else

            Label1.Text &= smFeed
            If iOpenedDescriptionFile < 100 Then
                Label1.Text &= smFeed & "No Descriptions on file." & smFeed
                Label1.Text &= "Click the above link """ & Trim(LabelF8.Text) & """ to add entries.  Descriptions can also be accessed from the System Menu." & smFeed
            Else
                Label1.Text &= "No records have a value in this field." & smFeed
            End If
            LabelF7.Visible = False
            ListView1.HeaderStyle = ColumnHeaderStyle.Nonclickable

        End If

        ' Called once all columns exist, so the width handling sees the final column set.
        ModListView.modLVsubgetReportWidths(ListView1)

        ' The Select button stays disabled until SelectedIndexChanged sees a selection.
        btnSelect.Enabled = False
        ListView1.Focus()

    End Sub

    Private Sub psubfocus()
        ListView1.Focus()
    End Sub

    ''' <summary>
    ''' Sorts the rows by the column clicked, using that column's field number from sFN to build a
    ''' sortable key for each row. It then refills ListView1 and aSortFiller in the new order.
    ''' </summary>
    Private Sub psubSortListView(ByVal icol As Integer)
        Dim saSortFields As String() = Split(sFN, ",", -1, CompareMethod.Text)
        ' The guard does nothing when the column index falls outside the columns or sFN, or when
        ' its sFN entry is not numeric. This covers an empty sFN, which splits into a single ""
        ' entry.
        If icol > -1 And icol < ListView1.Columns.Count AndAlso icol < saSortFields.Length AndAlso IsNumeric(saSortFields(icol)) Then

            With LabelSorting
                .Text = "Sorting: Step 1"
                .ForeColor = Color.Blue
                .BringToFront()
                .Visible = True
                .Refresh()
            End With

            'Determine file number and type of sort by looking at element;
            Dim iFN As Integer = saSortFields(icol)

            Dim aSortNumber As New ArrayList
            For x = 0 To ListView1.Items.Count - 1
                Dim sTemp As String = ListView1.Items(x).SubItems.Item(icol).Text

                'key for between sorting AND unsorting
                Select Case saFType(iFN)
                    Case "D"
                        'Dates to a sortable year-first format
                        sTemp = modDateYYYY(ChangeToMDY(sTemp))
                    Case Else
                        ' Non-date values are turned into keys by pfunModSort using the field's
                        ' type and length, so they compare as text in the order that field needs.
                        sTemp = pfunModSort(iFN, sTemp, saFType(iFN), iaFLen(iFN))
                End Select

                ' The display index is added after cmChar, so the sorted key still points to its
                ' item. For example, "Smith" in row 3 becomes "Smith" & cmChar & "3".
                aSortNumber.Add(sTemp & cmChar & x)
            Next

            ' A new field always sorts ascending. Clicking the same field again swaps between an
            ' ascending sort and a reversal of the current order. Because the keys were built in
            ' display order, the reversal turns an ascending list into a descending one.
            If iFN = iWasLastSortColumn Then
                If sWasSortUporDown = "D" Then
                    sWasSortUporDown = "U"
                Else
                    sWasSortUporDown = "D"
                End If
            Else
                'Always Defined in Ascending order by default
                sWasSortUporDown = "D"
            End If
            iWasLastSortColumn = iFN

            LabelSorting.Text = "Sorting: Step 2"
            LabelSorting.Refresh()
            If sWasSortUporDown = "D" Then
                aSortNumber.Sort()
            Else
                aSortNumber.Reverse()
            End If

            LabelSorting.Text = "Sorting: Step 3"
            LabelSorting.Refresh()
            ModInvokeDelegates.ModInvokeListViewBeginUpdate(Me.ListView1)
            ModInvokeDelegates.ModInvokeListViewItemsClear(Me.ListView1)
            Dim aSorted As New ArrayList
            For x = 0 To aSortNumber.Count - 1
                ' Progress is shown every 200 rows. With 1000 rows, the first update at x = 199
                ' shows "19.90%".
                If (x + 1) Mod 200 = 0 Then
                    LabelSorting.Text = Format((x / aSortNumber.Count) * 100, "#0.00") & "%"
                    LabelSorting.Refresh()
                End If
                ' The index part of the key picks the item from aSortFiller, which still holds the
                ' old display order at this point.
                Dim iTemp As Integer = Split(aSortNumber.Item(x), cmChar, -1, CompareMethod.Text)(1)
                ModInvokeDelegates.ModInvokeListViewAddItem(Me.ListView1, aSortFiller.Item(iTemp))
                aSorted.Add(aSortFiller.Item(iTemp))
            Next
            ' aSortFiller is replaced with the new order, keeping it matched to the list for the
            ' next sort.
            aSortFiller = New ArrayList
            aSortFiller.AddRange(aSorted)
            aSorted = New ArrayList

            ModInvokeDelegates.ModInvokeListViewEndUpdate(Me.ListView1)

            LabelSorting.Visible = False
            Me.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Opens the description editor for adding, editing or sorting entries, then reloads the list
    ''' so the changes show.
    ''' </summary>
    Private Sub psubUpdate()

        Dim sFileAlpha As String = Microsoft.VisualBasic.Left(sFileName, 2)

        ' The editor opens only if imError is still 0 after asking for lock "D".
        moddata.ModForm.qsubLock("D")

        If imError = 0 Then

            Dim FormD As Form = New FormDescriptions
            Try
                Me.Cursor = Cursors.WaitCursor
                FormD.ShowDialog(Me)

            Catch ex As Exception
                Dim sMsg As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim sTitle As String = "An error occurred trying to open (or while operating within) module: " & FormD.Name & smFeed
                moddata.ModForm.qsubInternalError(sTitle, sMsg)
            Finally
                FormD.Dispose()
                moddata.ModForm.qsubUnLock("D")
            End Try
            ' The reload runs after the lock is released, and it resets the sorting state and the
            ' selection.
            psubLoadFile()
            Me.Cursor = Cursors.Default
            moddata.ModForm.qsubMoveCursor(alMoveCursorArray)

        End If

    End Sub

    ''' <summary>
    ''' Sizes the form, maps the file number, loads the list, then sets tooltips, fonts and the
    ''' final layout. psubLoadFile runs after the column title is set, so the caption still shows
    ''' the default "Value" unless the master branch replaces it.
    ''' </summary>
    Private Sub ViewDescriptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        moddata.ModForm.qsubSetFormSizes(Me)
        salPage = New ArrayList
        salPage.AddRange(Me.Controls)

        moddata.ModForm.qsubSetControls(salPage)
        ' The stored top and height are shifted by one menu height, and the form height is set
        ' from the result.
        iMyFormTop = iMyFormTop - SystemInformation.MenuHeight
        iMyFormHeight = iMyFormHeight + SystemInformation.MenuHeight
        Me.Height = iMyFormHeight

        psubModColorBlueFade(Me, PanelScreens)

        Me.Text = "Selecting a " & sColumn1 & " from the Description file"

        ListView1.Top = Label1.Top + Label1.Height

        ' The three action labels are kept in one list for modLabelInit and for qsubMoveCursor,
        ' which is called after Load and again after each update.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF7)
            .Add(LabelF8)
            .Add(LabelEsc)
        End With

        For x = 0 To alMoveCursorArray.Count - 1
            Dim LLabel As Label = CType(alMoveCursorArray.Item(x), Label)
            modLabelInit(LLabel, 0, True, Trim(LLabel.Text), "", True)
        Next

        ' Except for app type "P", a description number is mapped through imXAPPFile before
        ' loading. Master numbers of 100 and up pass through unchanged.
        If imDescriptionFile < 100 Then
            Select Case UCase(smAppType)
                Case "P"
                Case Else
                    imDescriptionFile = imXAPPFile(imDescriptionFile)
            End Select
        End If

        psubLoadFile()

        Dim sResult As String = " Double click to copy/paste " & sColumn1 & " "

        If ListView1.Items.Count > 1 Then
            sResult &= smFeed & " Click a column heading to sort by those column values. "
        End If
        ToolTip1.SetToolTip(ListView1, sResult)
        ToolTip1.SetToolTip(LabelF8, " Edit or sort Description items. ")
        ToolTip1.SetToolTip(LabelEsc, " Close screen without copying. ")
        ToolTip1.SetToolTip(LabelF7, " Copy selection. ")

        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ' ListView1 is registered here so that the shared font size setting applies to it.
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)

        ModColor.psubModColorSetFontSizes()

        ' If maximizing throws, the exception is ignored and the form keeps its set size.
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception

        End Try
        ' The list fills the height left below its top edge, using the height stored earlier.
        ListView1.Height = iMyFormHeight - ListView1.Top
        Me.Cursor = Cursors.Default
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        psubListViewSetHorizontalBar(ListView1, LBar1)
    End Sub

    Private Sub FormViewDescriptions_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        smKeyDown = e.KeyCode
        ' KeyCode values are compared as number strings: 67 is C, 118 is F7, 119 is F8, 27 is
        ' Escape and 13 is Enter.
        Select Case smKeyDown
            Case "67"
                'Ctrl+C copies the selection
                If (Control.ModifierKeys And Keys.Control) = Keys.Control AndAlso LabelF7.Visible Then
                    psubClose()
                End If

            Case "118"
                'F7
                If LabelF7.Visible Then
                    psubClose()
                End If

            Case "119"
                'F8
                If LabelF8.Visible Then
                    psubUpdate()
                End If

            Case "27"
                'Escape
                psubEscape()

            ' Enter closes without checking the selection, so with nothing selected it returns an
            ' empty string.
            Case "13"
                'Enter
                psubClose()

        End Select

    End Sub

    ''' <summary>
    ''' Also used by the context menu's copy item. The focus call comes after psubClose has set
    ''' DialogResult.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        psubClose()
        psubfocus()

    End Sub

    Private Sub btnEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubEscape()

    End Sub

    Private Sub BtnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubUpdate()

    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        'select more than one to copy..
        If ListView1.SelectedItems.Count > 0 Then
            ' The Select button and the F7 link are available only while something is selected.
            btnSelect.Enabled = True
            modLabelEnable(LabelF7, True)
            LabelF7.Visible = True
        Else
            btnSelect.Enabled = False
            LabelF7.Visible = False
        End If

    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        psubClose()
    End Sub

    ''' <summary>
    ''' The menu is rebuilt on every popup, so the copy item's wording and enabled state follow the
    ''' current selection and F8 state.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        moddata.ModForm.qfunAmIABox(ContextMenu1.SourceControl)

        Dim CMXMarketing As New System.Windows.Forms.ContextMenu
        With CMXMarketing.MenuItems
            ' The copy item's wording changes with how many rows are selected. It is enabled only
            ' when the Select button is.
            .Add("Copy selected " & sColumn1 & modfunPlural(ListView1.SelectedItems.Count, " choice", " choices"), New System.EventHandler(AddressOf Me.btnSelect_Click)).Enabled = btnSelect.Enabled
            .Add("-")
            If Not bNotADescriptionFile Then
                .Add("Add, Edit or Sort Description items", New System.EventHandler(AddressOf Me.BtnEdit_Click)).Enabled = LabelF8.Visible
                .Add("-")
            End If
            .Add("&Font: Set display style and size", New System.EventHandler(AddressOf moddata.ModForm.qsubmenuLVFontFamily_Click))

            If bmMarketing Then
                .Add("-")
                .Add("Marketing screen", New System.EventHandler(AddressOf psubShowMarketing_click))

            End If

            Dim menuitem3 As New System.Windows.Forms.MenuItem("Font: &Size only")
            ModColor.pfunModColorGetViewMenuFonts(menuitem3)
            ' The first entry of the font-size submenu is removed before it is added here.
            menuitem3.MenuItems.RemoveAt(0)
            .Add(menuitem3)
            .Add("-")
            .Add("Escape. Close screen without copying", New System.EventHandler(AddressOf btnEscape_Click))
        End With
        moddata.ModForm.qsubAreMenusIdentical(ContextMenu1, CMXMarketing)

    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim FM As New FormMarketingRTB

        FM.ShowDialog(Me)
        FM.Dispose()


    End Sub
    ''' <summary>
    ''' Saves the column widths under iamLocalFormwidths and then disposes ListView1. The shared
    ''' font list, which Load filled with ListView1, is then replaced with an empty one.
    ''' </summary>
    Private Sub FormViewDescriptions_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ModListView.modLVsubReopenAndSaveReportWidths(iamLocalFormwidths, ListView1)
        ListView1.Dispose()

        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        Dim e2 As New System.EventArgs
        moddata.ModForm.New22October2014_Closed(sender, e2)
    End Sub
    Private Sub LabelF7_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF7.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubClose()
        End If

    End Sub
    Private Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubUpdate()
        End If

    End Sub
    Private Sub Labelesc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubEscape()
        End If

    End Sub

    ''' <summary>
    ''' Fewer than two rows gives nothing to reorder, so the click is ignored.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        If ListView1.Items.Count > 1 Then
            psubSortListView(e.Column)
        End If

    End Sub

    ''' <summary>
    ''' Stretches the panel, the list and the label to 800 pixels plus the extra width given by
    ''' modColorfunHowWideAmI. Any exception stops the remaining steps without a message.
    ''' </summary>
    Private Sub FormViewDescriptions_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Dim iWideBy As Integer = modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 800 + iWideBy

            For Each c As Control In Me.Controls
                ' The match is case-insensitive on the panel's name with "PB" added, and only the
                ' first matching control is resized.
                If UCase(c.Name) = UCase(PanelScreens.Name) & "PB" Then
                    c.Width = PanelScreens.Width
                    Exit For
                End If
            Next

            If moddata.ModForm.qfunWin7() Then
                ' The F7 link sits 10 pixels in from the panel's right edge, and Escape sits 10
                ' pixels to its left. For example, with iWideBy 224 the panel is 1024 wide,
                ' LabelF7.Left is 814 and LabelEsc.Left is 694.
                LabelF7.Width = 200
                LabelF7.Left = Me.PanelScreens.Width - (LabelF7.Width + 10)

                LabelEsc.Width = 110
                LabelEsc.Left = Me.LabelF7.Left - (LabelEsc.Width + 10)

            End If


            ListView1.Width = 800 - ListView1.Left + iWideBy

            ' The list height leaves room for the caption bar plus a 10-pixel margin below the
            ' list's top position.
            ListView1.Height = Me.Height - (ListView1.Top + SystemInformation.CaptionHeight + 10)
            Label1.Width = 800 - Label1.Left + iWideBy

            psubListViewAddHorizontalBar(ListView1, LBar1)
        Catch
        End Try

    End Sub
End Class
