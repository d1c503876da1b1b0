' Edits a two-column list of values and their descriptions from a description file in the DG1 grid
' beside a help box, and writes it back when the user finishes. On load, aList lines are split by
' psubUnpackArrayList into the parallel lists aLister1 and aLister2, which MakeParentTable copies
' into a DataSet table bound to DG1; sorting and importing rebuild aList and reuse the same unpack
' plus psubReplaceCells path. pfunCleanUp reads the grid back into value-cmChar-description lines
' for saving, printing, sorting and exporting. sOldValue, iOldRow and iOldCol track edits, and
' bOkayToLeave with bFileHasBeenSorted decide in psubClose whether to ask, save or just close.
Partial Public Class FormDescriptions

    ''' <summary>
    ''' Report-width slot number used to load and save column widths; it stays 0 for SubTotal files,
    ''' which skips width loading in Load and width saving in Closed.
    ''' </summary>
    Dim iamLocalWidths As Int32 = 0
    ''' <summary>
    ''' Scratch list view that carries the two column widths to and from the width load and save
    ''' helpers.
    ''' </summary>
    Dim LVtemp As ListView

    ''' <summary>
    ''' Sum of both grid column widths after Load; psubSetFinalColumn treats it as the minimum total
    ''' width the columns should fill.
    ''' </summary>
    Dim iamTotalColumnsWidth As Int32 = 0

    ''' <summary>
    ''' Grid width recorded at the last form resize; starts at 496, the base grid width also used in
    ''' the resize formula.
    ''' </summary>
    Dim iDGPixelWidth As Int32 = 496
    Dim bHelpisNarrow As Boolean = False
    ''' <summary>
    ''' Function-key labels, in the order passed to qsubMoveCursor after load, help and print.
    ''' </summary>
    Dim alMoveCursorArray As ArrayList
    ''' <summary>
    ''' Set by psubClose when the user chooses to stay; the Closing handler turns it into e.Cancel.
    ''' </summary>
    Dim bCancelClosing As Boolean = False
    ''' <summary>
    ''' Guards against psubClose running twice: once True, the Closing handler no longer calls
    ''' psubClose when the form actually closes.
    ''' </summary>
    Dim bLetMeClose As Boolean = False
    Dim sFileName As String = Nothing
    ''' <summary>
    ''' False means the grid holds edits not yet saved; psubClose then asks on Escape or saves on
    ''' Finished.
    ''' </summary>
    Dim bOkayToLeave As Boolean = True
    Dim sDescription As String = Nothing
    Dim filler As ListViewItem
    ''' <summary>
    ''' Column names serve as DataColumn names, as keys into the grid column styles, and as headings
    ''' on screen, in print and in messages, so Load must set them before the table is built.
    ''' </summary>
    Dim sColumn1 As String = "Value"
    Dim sColumn2 As String = "Description"

    ''' <summary>
    ''' Raw lines of the form value, cmChar, description, as read from the file or rebuilt by sort
    ''' and import.
    ''' </summary>
    Dim aList As ArrayList

    ''' <summary>
    ''' Parallel lists filled by psubUnpackArrayList; entry i of aLister1 is a value and entry i of
    ''' aLister2 its description, so both must keep the same count.
    ''' </summary>
    Dim aLister1 As ArrayList
    Dim aLister2 As ArrayList

    ''' <summary>
    ''' Maximum value length, replaced in Load from the file settings; longer values are cut when
    ''' loaded into the grid.
    ''' </summary>
    Dim iMaxLength As Int32 = 10
    ''' <summary>
    ''' Maximum description length; longer descriptions are cut on load and trigger a warning when
    ''' typed.
    ''' </summary>
    Dim imax2length As Int32 = 100
    Dim myDataSet As System.Data.DataSet  'provides functionality to create and access other objects

    ''' <summary>
    ''' Replaced by a new style in BindToDataGrid; its column styles own the edit text boxes read by
    ''' psubTestNewValue and BtnF2_Click.
    ''' </summary>
    Dim oTblStyle As System.Windows.Forms.DataGridTableStyle = New System.Windows.Forms.DataGridTableStyle
    ''' <summary>
    ''' Same collection as the bound table style's column styles, kept so resize, help narrowing and
    ''' width saving can set widths by name or index.
    ''' </summary>
    Dim ChangingColumnStyles As System.Windows.Forms.GridColumnStylesCollection
    ''' <summary>
    ''' Set by either sort; makes psubClose save on leaving even when no cell was typed in, because
    ''' the grid was reloaded in a new order.
    ''' </summary>
    Dim bFileHasBeenSorted As Boolean = False
    ''' <summary>
    ''' Tracked cell: its row, column and the value it held when entered, compared against the
    ''' cell's text to detect edits.
    ''' </summary>
    Dim sOldValue As String = ""
    Dim iOldRow As Int32 = 0
    Dim iOldCol As Int32 = 0
    ''' <summary>
    ''' While False, DG1_CurrentCellChanged ignores cell moves; routines that move the current cell
    ''' themselves clear it first and set it again at the end.
    ''' </summary>
    Dim bIAmInCellBox As Boolean = True
    ''' <summary>
    ''' Once set by a closing call of psubTestNewValue, both edit checks stop running for the rest
    ''' of the form's life.
    ''' </summary>
    Dim bIHaveTestedNewValue As Boolean = False
    ''' <summary>
    ''' Count of non-blank rows found by the last pfunCleanUp, shown after export.
    ''' </summary>
    Dim iDG1Count As Int32 = 0
    ''' <summary>
    ''' Rows written by the last psubReplaceCells, reported after an import.
    ''' </summary>
    Dim iNewRowCount As Int32 = 0
    Dim sImportLabel As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Rebuilds this form's menu from a temporary MainMenu: a first menu titled like the first item
    ''' of ModForm.MainMenu1 with Escape and Exit, a View menu for grid fonts, and a Help menu
    ''' holding the shared help and about items. MainMenu1 is cleared before MergeMenu so the new
    ''' items replace the existing ones instead of being added beside them.
    ''' </summary>
    Private Sub psubMyMainMenu()
        'Workaround after changing forms from MDI forms
        ' Initialize a temporary working menu.
        Dim oMenuTemp As New MainMenu
        With oMenuTemp.MenuItems
            .Add(ModForm.MainMenu1.MenuItems.Item(0).Text)
            ' Each With block targets the submenu just added, found as the last item of the
            ' top-level collection.
            With oMenuTemp.MenuItems.Item( _
                oMenuTemp.MenuItems.Count - 1).MenuItems
                .Add("&Escape", AddressOf btnEsc_Click)
                .Add("-")
                .Add("E&xit", AddressOf btnFinished_Click)
            End With
            .Add("&View")
            With oMenuTemp.MenuItems.Item( _
                oMenuTemp.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", AddressOf menuLocalLVFontFamily_Click)
                Dim mnuVU As New MenuItem("Font: &Size only")
                ' The size submenu is filled by pfunModColorGetViewMenuFonts and then loses its
                ' first entry, leaving only the entries after it under Font: Size only.
                pfunModColorGetViewMenuFonts(mnuVU)
                mnuVU.MenuItems.RemoveAt(0)
                .Add(mnuVU)
            End With
            .Add("&Help")
            With oMenuTemp.MenuItems.Item( _
                oMenuTemp.MenuItems.Count - 1).MenuItems
                .Add(ModForm.WBarHelpFiles)
                .Add("-")
                .Add(ModForm.WBarAbout)
            End With
        End With
        MainMenu1.MenuItems.Clear()
        ' Merge the new menu with the existing menu.
        MainMenu1.MergeMenu(oMenuTemp)
    End Sub
    ''' <summary>
    ''' Builds the DataSet table, binds it and the column styles to DG1, caps typing in each edit
    ''' box at the value and description lengths, then pads the table with empty rows. Must run
    ''' after psubUnpackArrayList because MakeParentTable reads aLister1 and aLister2; any exception
    ''' is shown in a message box and the grid may be left partly built.
    ''' </summary>
    Private Sub psubMakeDataTable()

        Try

            MakeParentTable()
            BindToDataGrid()
            ' The column styles exist only after BindToDataGrid added the table style, so this
            ' order matters; index 0 is the value column and 1 the description column.
            CType(DG1.TableStyles(0).GridColumnStyles(0), DataGridTextBoxColumn).TextBox.MaxLength = iMaxLength
            CType(DG1.TableStyles(0).GridColumnStyles(1), DataGridTextBoxColumn).TextBox.MaxLength = imax2length

            psubAddBlankRows()

        Catch ex As Exception
            MsgBox("Row 518" & smFeed & ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Creates a DataTable named ParentTable, the name BindToDataGrid and the table style rely on,
    ''' with two non-null string columns defaulting to a single space, then adds one row per entry
    ''' of aLister1.
    ''' </summary>
    Private Sub MakeParentTable()
        ' Create a new DataTable.
        Dim myDataTable As DataTable = New DataTable("ParentTable")

        ' Create a DataColumn and set various properties.
        Dim myDataColumn As DataColumn = New DataColumn

        ' Add the column to the table.
        myDataColumn.DataType = System.Type.GetType("System.String")
        myDataColumn.ColumnName = sColumn1
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        ' The table also caps values at 50 and descriptions at 200 characters, independent of
        ' iMaxLength and imax2length.
        myDataColumn.MaxLength = 50
        myDataColumn.DefaultValue = " "
        myDataColumn.AllowDBNull = False
        myDataTable.Columns.Add(myDataColumn)

        ' Create a second column.
        myDataColumn = New DataColumn()
        myDataColumn.DataType = System.Type.GetType("System.String")
        myDataColumn.ColumnName = sColumn2
        myDataColumn.AutoIncrement = False
        myDataColumn.Caption = myDataColumn.ColumnName
        myDataColumn.ReadOnly = False
        myDataColumn.Unique = False
        myDataColumn.MaxLength = 200
        myDataColumn.DefaultValue = " "
        myDataColumn.AllowDBNull = False
        myDataTable.Columns.Add(myDataColumn)


        ' Create a DataSet and put the table in it.
        myDataSet = New DataSet()
        myDataSet.Tables.Add(myDataTable)
        Dim i As Int32

        '  Fills the parent table.
        Dim oRow1 As DataRow
        ' With an empty list a single row holding a space is added so the grid starts with one
        ' editable line.
        If aLister1.Count > 0 Then
            For i = 0 To aLister1.Count - 1
                '  Create new DataRow objects and add to DataTable.
                oRow1 = myDataTable.NewRow()
                ' Long values are cut in aLister1 itself, not just in the row; e.g. with
                ' iMaxLength 4 the value 123456 becomes 1234 in both places.
                If Len(aLister1.Item(i)) > iMaxLength Then
                    Dim sit As String = CType(aLister1.Item(i), String)
                    sit = sit.Substring(0, iMaxLength)
                    aLister1.Item(i) = sit
                End If
                Trim(CStr(aLister2.Item(i)))

                If Len(aLister2.Item(i)) > imax2length Then
                    Dim sit As String = CType(aLister2.Item(i), String)
                    sit = sit.Substring(0, imax2length)
                    aLister2.Item(i) = sit
                End If

                ' If a value cannot be assigned, the whole fill stops and later entries are not
                ' loaded; a row that fails to add is skipped and the loop goes on.
                Try
                    oRow1.Item(sColumn1) = CStr(aLister1.Item(i))
                    oRow1.Item(sColumn2) = CStr(aLister2.Item(i))

                Catch
                    Exit Sub
                End Try
                Try
                    myDataTable.Rows.Add(oRow1)
                Catch ex As Exception
                    ex.ToString()
                End Try
            Next
        Else
            oRow1 = myDataTable.NewRow()
            oRow1.Item(sColumn1) = " "
            myDataTable.Rows.Add(oRow1)
        End If
    End Sub

    ''' <summary>
    ''' Binds DG1 to ParentTable and attaches a new table style whose MappingName matches, which
    ''' makes the grid create a text-box column style for each table column. Header-click sorting is
    ''' off, so order only changes through the F5 and F6 sorts.
    ''' </summary>
    Private Sub BindToDataGrid()
        ' Bind the DataGrid control to the DataSet and
        'set the table and column properties.
        DG1.SetDataBinding(myDataSet, "ParentTable")

        oTblStyle = New DataGridTableStyle
        oTblStyle.MappingName = "ParentTable"
        oTblStyle.AllowSorting = False
        Dim ColStyleX As System.Windows.Forms.GridColumnStylesCollection = oTblStyle.GridColumnStyles


        DG1.TableStyles.Add(oTblStyle)

        Dim ColStyle As System.Windows.Forms.GridColumnStylesCollection = DG1.TableStyles(0).GridColumnStyles


        ' The value column is fixed at 126 pixels and the description column takes the rest less
        ' 55 and the scroll bar width plus 16; e.g. a 496 wide grid with a 17 pixel scroll bar
        ' gives 496 - (126 + 55 + 1) = 314.
        ColStyle.Item(sColumn1).Width = 126
        ColStyle.Item(sColumn2).Width = DG1.Width - (126 + 55 + SystemInformation.VerticalScrollBarWidth - 16)

        ChangingColumnStyles = ColStyle
    End Sub
    ''' <summary>
    ''' Splits each raw line of aList on cmChar into a value and a description and appends them to
    ''' fresh aLister1 and aLister2. Only the first two parts are used, so text after a second
    ''' separator is dropped; lines with both parts blank are skipped, and a blank part on a kept
    ''' line becomes one space. With a semicolon separator, 17;Branch gives 17 and Branch, ;Main
    ''' gives a space and Main, and a line of spaces around the separator is skipped.
    ''' </summary>
    Private Sub psubUnpackArrayList()

        Try
            aLister1 = New ArrayList
            aLister2 = New ArrayList

            Dim i As Int32 = 0
            Dim ss As String = ""
            If aList.Count > 0 Then

                For i = 0 To aList.Count - 1
                    Try

                        ' An item that cannot convert to a string is treated as empty and so is
                        ' skipped.
                        ss = Trim(CStr(aList.Item(i)))
                    Catch
                        ss = ""
                    End Try


                    Dim sSplit() As String
                    Dim sV1 As String = ""
                    Dim sD1 As String = ""
                    Try
                        sSplit = Split(ss, cmChar)
                        If UBound(sSplit) >= 0 Then
                            sV1 = Trim(sSplit(0))
                            If UBound(sSplit) > 0 Then
                                sD1 = Trim(sSplit(1))

                            End If
                            If sV1 = "" And sD1 = "" Then
                            Else
                                If sV1 = "" Then
                                    ' Keeping a space instead of an empty string keeps the two
                                    ' lists aligned and gives the row a value MakeParentTable can
                                    ' store.
                                    sV1 = " "
                                End If
                                If sD1 = "" Then
                                    sD1 = " "
                                End If
                                aLister1.Add(sV1)
                                aLister2.Add(sD1)
                            End If
                        End If

                    Catch

                    End Try
                Next
            End If
        Catch ex As Exception
            MsgBox("Row 684" & smFeed & ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces every row of the bound table with the contents of aLister1 and aLister2, trimming
    ''' and cutting each pair to the length limits, then pads with blank rows. The first pair is
    ''' always written even when blank, later pairs only if the value or description is non-blank;
    ''' iNewRowCount ends as the number of data rows written.
    ''' </summary>
    Private Sub psubReplaceCells()

        Dim myDataTable As DataTable = myDataSet.Tables(0)

        myDataTable.Rows.Clear()
        iNewRowCount = 0

        Dim oRow1 As DataRow
        ' An empty list gets one blank pair so the grid keeps a first row; starting the count at
        ' -1 makes that row count as zero, so an empty import reports 0 rows.
        If aLister1.Count = 0 Then
            aLister1.Add("")
            aLister2.Add("")
            iNewRowCount -= 1
        End If


        Dim i As Int32
        For i = 0 To aLister1.Count - 1

            Dim sNa As String = Trim(CStr(aLister1.Item(i)))
            If Len(sNa) > iMaxLength Then sNa = sNa.Substring(0, iMaxLength)
            Dim sNm As String = Trim(CStr(aLister2.Item(i)))
            If Len(sNm) > imax2length Then sNm = sNm.Substring(0, imax2length)

            If i = 0 Or sNa <> "" Or sNm <> "" Then

                '  Create new DataRow objects and add to DataTable.
                oRow1 = myDataTable.NewRow()

                Try
                    oRow1.Item(sColumn1) = sNa
                    oRow1.Item(sColumn2) = sNm

                Catch
                    ' A failed assignment ends the rebuild, leaving only the rows written so far
                    ' before padding.
                    Exit For
                End Try

                myDataTable.Rows.Add(oRow1)
                iNewRowCount += 1
            End If
        Next


        psubAddBlankRows()

    End Sub
    ''' <summary>
    ''' Pads the table so the grid shows a screen of editable rows. The loop runs from the current
    ''' count up to 60 inclusive, so a table with 3 rows gains 58 and ends with 61; a table with 60
    ''' or more rows is left as is. Added rows hold the column default, a single space, which
    ''' pfunCleanUp trims to empty and leaves out.
    ''' </summary>
    Private Sub psubAddBlankRows()


        Dim x As Int32

        If myDataSet.Tables(0).Rows.Count < 60 Then
            For x = myDataSet.Tables(0).Rows.Count To 60
                Dim oRow1 As DataRow

                '  Create new DataRow objects and add to DataTable.
                oRow1 = myDataSet.Tables(0).NewRow()
                myDataSet.Tables(0).Rows.Add(oRow1)

            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes the grid to the description file as lines from pfunCleanUp, guarded by a temporary
    ''' copy. Steps run in order: qsubArchive, copy the file to the Temp-prefixed name, overwrite
    ''' the file, delete the copy; imError set by any step skips the later ones, so a failed write
    ''' leaves the copy in place. All failure text is collected in sAns and shown once, and
    ''' bOkayToLeave is set True whether or not the save worked.
    ''' </summary>
    Private Sub psubSave()

        Dim sList As String = pfunCleanUp()
        Dim sAns As String = " " & smFeed

        ' qsubFullFileName leaves the full path in ModForm.sqFullFileName, captured here for the
        ' messages before the call for the main file replaces it.
        Dim sTempFilename As String = "Temp" & sFileName
        ModForm.qsubFullFileName(sTempFilename)
        Dim sTempFullFileName As String = ModForm.sqFullFileName

        ModForm.qsubFullFileName(sFileName)
        imError = 0                        'reset error flag
        ' Whether the file existed decides below whether a temporary copy is made and later
        ' deleted; a new file skips both.
        Dim bFileExisted As Boolean = System.IO.File.Exists(sFileName)

        ModForm.qsubArchive(sFileName, 0)

        imError = 0                        'reset error flag
        ' =====================================
        'Copy File to Temp file
        '========================================
        If bFileExisted Then
            Try

                System.IO.File.Copy(sFileName, sTempFilename)
            Catch ex As Exception
                sAns &= "===========  Windows Error Message ==============" & smFeed
                sAns &= ex.ToString & smFeed
                sAns &= "========================================" & smFeed
                sAns &= " " & smFeed
                sAns &= "Can't Copy Description File:" & smFeed & smFeed
                sAns &= ModForm.sqFullFileName & smFeed & smFeed
                sAns &= "to" & smFeed & smFeed
                sAns &= sTempFullFileName & smFeed & smFeed
                sAns &= "Prior to saving updates in Description File " & sFileName & ", a temporary copy is created." & smFeed
                sAns &= "Description File " & sFileName & " is safe, but changes/updates can not be saved." & smFeed
                imError = 1
            End Try
        End If
        '========================================
        '  WRITE ALL ACCUMULATED RECORDS TO THE FILE
        '========================================
        If imError = 0 Then

            Try

                ' Opening with append False overwrites the whole file with the joined list.
                Using SalesInvoiceStreamWriter As System.IO.StreamWriter = _
                    New System.IO.StreamWriter(sFileName, False)
                    SalesInvoiceStreamWriter.WriteLine(sList)
                    SalesInvoiceStreamWriter.Flush()
                    SalesInvoiceStreamWriter.Close()
                End Using
            Catch ex As Exception
                sAns &= "===========  Windows Error Message ==============" & smFeed
                sAns &= ex.ToString & smFeed
                sAns &= "========================================" & smFeed
                sAns &= " " & smFeed
                sAns &= "Can't write updated records to Description File:" & smFeed & smFeed
                sAns &= ModForm.sqFullFileName & smFeed & smFeed
                sAns &= "Data in the Description File is probably corrupted." & smFeed
                sAns &= "However, your records (prior to updating) reside in Temporary File:" & smFeed & smFeed
                sAns &= sTempFullFileName & smFeed & smFeed
                sAns &= "To verify that the Temporary file contains your records, open it using Notepad." & smFeed
                sAns &= "If so, then:" & smFeed
                sAns &= "Delete: " & sFileName & smFeed
                sAns &= "Rename: " & sTempFilename & " to " & sFileName & smFeed
                imError = 1
            End Try
        End If
        '========================================
        'Temporary file should not exist
        '========================================
        If imError = 0 Then
            If bFileExisted Then
                Try

                    System.IO.File.Delete(sTempFilename)

                Catch ex As Exception
                    sAns &= "===========  Windows Error Message ==============" & smFeed
                    sAns &= ex.ToString & smFeed
                    sAns &= "========================================" & smFeed
                    sAns &= " " & smFeed
                    sAns &= "Problem deleting Temporary Description file: " & sTempFullFileName & smFeed
                    imError = 1
                End Try
            End If
        End If
        If imError > 0 Then

            Dim sProgramName As String = Nothing
            Try
                ' Me.Name goes into the message header; if it cannot be read a fixed phrase is
                ' used instead.
                sProgramName = Me.Name
            Catch
                sProgramName = "During a form event"
            End Try
            Dim sError As String = "Program: " & sProgramName & smFeed & sAns
            ModForm.qfunMsgBox(sError, "Disk file error", "K", "K", "2")
        End If

        bOkayToLeave = True

    End Sub
    ''' <summary>
    ''' Central exit path for Escape, Finished, F4, the menu and the window close button. It first
    ''' commits the cell being edited, then decides: unsaved edits with bSentByF4 False ask whether
    ''' to leave, where Cancel sets bCancelClosing and returns; unsaved edits with bSentByF4 True
    ''' save; no edits but a sort also saves. Both flags are then cleared and, on the first pass
    ''' only, DialogResult is set to OK, which closes a form shown as a dialog.
    ''' </summary>
    Private Sub psubClose(ByVal bSentByF4 As Boolean)

        ' Passing True also sets bIHaveTestedNewValue, so no later cell move re-runs the edit
        ' checks while closing.
        psubTestNewValue(True)
        bCancelClosing = False
        Dim sMsg As String = ""
        Dim sAns As String

        Dim bSomeChanged As Boolean = bFileHasBeenSorted
        If Not bOkayToLeave Then
            'changes have been made but have not been saved/printed

            If Not bSentByF4 Then
                'sent by other than F4/Finished.  
                sMsg = "Changes have occurred." & smFeed
                sMsg &= "If you escape, changes will not be saved." & smFeed
                sMsg &= smFeed & smFeed & "Yes = Escape, do not save changes" & smFeed
                sMsg &= "Cancel = Remain on this screen" & smFeed
                ' Answering Yes falls through to close without saving.
                sAns = ModForm.qfunMsgBox(sMsg, "File changes", "YC", "C", "1")
                If sAns = "C" Then
                    bCancelClosing = True
                    Exit Sub
                End If
            Else
                'no need to test if they want to leave or not--bSentByF4 is True
                'finished button clicked. If there have been changes, go ahead and save
                psubSave()
                bmSetXAappToNewArray = True
            End If
        Else

            If bFileHasBeenSorted Then
                'file has been sorted. No changes were made to the screen directly but the array was sorted, then records were loaded into the screen grid for this new array
                psubSave()
                bmSetXAappToNewArray = True
            End If

        End If
        bOkayToLeave = True
        bFileHasBeenSorted = False

        ' Setting bLetMeClose before DialogResult stops the Closing handler, which fires as a
        ' result, from calling psubClose again.
        If Not bLetMeClose Then
            bLetMeClose = True
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
    ''' <summary>
    ''' Builds the print page lines in salPage from the current grid and hands them to
    ''' qsubPrintDocument. Rows come from pfunCleanUp, so blank-value rows are left out; each row
    ''' uses the same two-column layout markers as the heading line, and a final line gives the row
    ''' count.
    ''' </summary>
    Private Sub psubPrintDescriptions()

        psubTestNewValue(False)
        bIAmInCellBox = False
        Dim linecount As Int32 = 0

        Dim sList As String = pfunCleanUp()

        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(sDescription & cmPageNumber)
        salPage.Add("<Underline>")
        salPage.Add("L36" & LB & sColumn1 & LB & "L90" & LB & sColumn2)

        Dim sPieces() As String
        Dim sNumberDescription() As String
        Dim iColumns As Int32 = 4
        sPieces = Split(sList, smFeed)
        Dim i As Int32 = 0
        If UBound(sPieces) >= 0 Then
            For i = 0 To UBound(sPieces)
                sNumberDescription = Split(sPieces(i), cmChar)
                ' pfunCleanUp returns an empty string for an empty grid, so the only piece then
                ' has an empty value and the loop ends with a count of 0.
                If sNumberDescription(0) = "" Then Exit For
                Dim s1 As String = " "
                Dim s2 As String = " "
                Try
                    s1 = sNumberDescription(0)
                Catch
                    s1 = " "      'value can be "" for brand new file
                End Try
                Try
                    ' A line without a separator has no second part; the Try leaves the
                    ' description as a space.
                    s2 = sNumberDescription(1)
                Catch
                    s2 = " "
                End Try
                salPage.Add("L36" & LB & s1 & LB & "L90" & LB & s2)
                linecount += 1


            Next
        End If
        salPage.Add(" ")
        salPage.Add("Item count: " & linecount)
        bmReportPrinter = False
        ModForm.qsubPrintDocument(iColumns, "Descriptions", False)
        Me.Refresh()

        ' Printing moved the current row through pfunCleanUp, so the tracked cell is reset to
        ' (0,0) and its value written back before editing resumes.
        Try
            sOldValue = DG1.Item(0, 0)
            iOldRow = 0
            iOldCol = 0
            DG1.Item(0, 0) = sOldValue
        Catch
        End Try
        ModForm.qsubMoveCursor(alMoveCursorArray)
        DG1.Focus()
        bIAmInCellBox = True
    End Sub

    ''' <summary>
    ''' Reads the grid into text, one line per row with a non-blank value, as the trimmed value,
    ''' cmChar and trimmed description, lines joined by smFeed. It walks rows from 0 until reading
    ''' column 0 throws, which is how the end of the table is found. Setting CurrentRowIndex on each
    ''' row moves the grid, so callers clear bIAmInCellBox first or reset the tracked cell after;
    ''' iDG1Count ends as the number of lines returned.
    ''' </summary>
    Private Function pfunCleanUp() As String

        ' Moving focus off the grid first ends any edit in progress so its text is in the cell
        ' before reading.
        RTB1.Focus()


        Dim sList As String = ""
        Dim x As Int32 = 0

        iDG1Count = 0
        For x = 0 To 999999
            Dim sA As String = "" : Dim sV As String = ""

            '=============  
            Try
                sA = Trim(DG1.Item(x, 0))
                DG1.CurrentRowIndex = x
            Catch
                Return (sList)
            End Try
            '============== 


            If sA <> "" Then               'ignore fully empty lines


                Try

                    sV = Trim(DG1.Item(x, 1))
                Catch
                    sV = ""
                End Try

                If sList <> "" Then sList &= smFeed
                ' With the semicolon separator noted in PsubSortF5, rows (17, Branch A), (space,
                ' x) and (20, empty) give 17;Branch A and 20; joined by smFeed; the second row is
                ' dropped because its value trims to empty.
                sList &= sA & cmChar & sV

                iDG1Count += 1
                Try
                    DG1.UnSelect((x))
                Catch
                End Try
            End If
        Next

        Return (sList)

    End Function

    ''' <summary>
    ''' Shows help for the grid. SubTotal files, whose names start with SU, get a fixed explanation
    ''' passed as the text itself; other files map imDescriptionFile 9 to 13 onto the codes S80 to
    ''' S84, and any other number leaves the code empty. The F7 label text is stored in
    ''' smDocVariable1 before the help screen opens.
    ''' </summary>
    Private Sub Psubhelp()
        DG1.Focus()
        Dim sCode As String = ""

        If UCase(sFileName.Substring(0, 2)) = "SU" Then
            sCode &= "Alphanumeric SubTotal values allow import file records sharing the same value to be grouped." & smFeed
            sCode &= smFeed
            sCode &= "If values and their descriptions have been entered, descriptions will all also appear when the SubTotal value is reported." & smFeed
            sCode &= smFeed
            sCode &= "For example:  If this SubTotal contains branch numbers, and you'd like to see the branch name appear on the report, enter a branch number (the SubTotal value) in the first column and the branch name in the Description column." & smFeed

        Else


            Select Case imDescriptionFile
                Case 9
                    sCode = "S80"
                Case 10
                    sCode = "S81"
                Case 11
                    sCode = "S82"
                Case 12
                    sCode = "S83"
                Case 13
                    sCode = "S84"

            End Select
        End If
        smDocVariable1 = Trim(LabelF7.Text)
        ModForm.qsubQuickHelp(sCode)      'Call My Help screen
        ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub


    ''' <summary>
    ''' Sorts rows by value. Each line from pfunCleanUp is prefixed with a sort key and cmChar, the
    ''' list is sorted as strings, the key is stripped, and the result goes through
    ''' psubUnpackArrayList and psubReplaceCells. Except for imDescriptionFile 9, a value that
    ''' converts to a whole number and fits iMaxLength gets a right-aligned key, as the inline note
    ''' shows for 17, so numbers line up by width; all other values get a left-aligned key and sort
    ''' as text. An empty grid becomes two blank lines, both skipped, leaving a single blank row.
    ''' </summary>
    Private Sub PsubSortF5()
        psubTestNewValue(False)
        bIAmInCellBox = False



        'array list contains the values as first item and descriptions as the second sub item 
        'Separated by cmChar (; semicolon)
        aList = New ArrayList
        Dim aSort As New ArrayList
        Dim sList As String = pfunCleanUp()
        If Len(sList) < 1 Then
            sList = " " & smFeed & " "
        End If

        Dim sL() As String = Split(sList, smFeed)

        Dim ss As String = ""
        Dim i As Int32 = 0
        For i = 0 To UBound(sL)

            ss = Trim(sL(i))
            If Trim(ss) <> "" Then

                Dim sSplit() As String
                Dim sV As String
                Try
                    sSplit = Split(ss, cmChar)
                    Dim bV As Boolean = True
                    If imDescriptionFile <> 9 Then
                        Try
                            Dim x As Int64
                            ' CLng throws for non-numeric text such as A1, which routes the value
                            ' to the text key.
                            x = CLng(sSplit(0))
                            'Task: convert "17" to value "    17"
                            If Len(sSplit(0)) <= iMaxLength Then
                                sV = modFormatRight(CStr(x), iMaxLength)
                                bV = False
                            End If
                        Catch
                            bV = True
                        End Try
                    End If
                    If bV Then
                        sV = modFormatLeft(sSplit(0), iMaxLength)
                    End If
                Catch
                    sSplit = Split(" " & cmChar & " ", cmChar)
                End Try

                ' The line becomes key, value and description; after sorting only parts 1 and 2
                ' are kept.
                ss = sV & cmChar & sSplit(0) & cmChar & sSplit(1)
                If ss <> "" Then aSort.Add(ss)
            End If
        Next
        aSort.Sort()
        For i = 0 To aSort.Count - 1
            Dim sSplit() As String = Split(CStr(aSort(i)), cmChar)
            aList.Add(sSplit(1) & cmChar & sSplit(2))
        Next


        psubUnpackArrayList()
        psubReplaceCells()
        ' Marks the grid as reordered so psubClose saves it even without typed changes.
        bFileHasBeenSorted = True
        iOldRow = 0
        iOldCol = DG1.CurrentCell.ColumnNumber

        ' Column numbers outside 0 to 3 are replaced by 0 before the value of the new tracked cell
        ' is read.
        If iOldCol < 0 Or iOldCol > 3 Then iOldCol = 0
        Try
            sOldValue = CStr(DG1.Item(iOldRow, iOldCol))
        Catch
            sOldValue = ""
        End Try
        psubFocus()
        Dim ocell As New DataGridCell(0, 0)
        DG1.CurrentCell = ocell
        bIAmInCellBox = True

    End Sub
    ''' <summary>
    ''' Sorts rows by description. Each line is prefixed with its description and smFeed, the list
    ''' is sorted as strings, the prefix is removed, and the lines are reloaded through
    ''' psubUnpackArrayList and psubReplaceCells. Processing stops at the first empty line.
    ''' </summary>
    Private Sub PsubSortF6()
        psubTestNewValue(False)
        bIAmInCellBox = False

        Dim sList As String = pfunCleanUp()
        If Len(sList) < 1 Then
            sList = " " & smFeed & " "
        End If

        Dim sL() As String = Split(sList, smFeed)

        Dim aSort As New ArrayList
        Dim i As Int32 = 0
        For i = 0 To UBound(sL)
            Dim s As String = sL(i)
            If s = "" Then Exit For
            Dim sName As String = " "
            Dim z As Int32
            ' InStr gives the 1-based position of the separator, so Substring(z) is the text just
            ' after it; e.g. 17;Branch gives z = 3 and Branch. A missing separator (0), one at the
            ' start (1) or one at the end all give a key of one space.
            z = InStr(s, cmChar)
            If z < 2 Or z = Len(s) Then
                sName = " "
            Else
                Try
                    sName = s.Substring((z))
                Catch
                    sName = s
                End Try
            End If
            aSort.Add(sName & smFeed & s)

        Next
        aSort.Sort()
        aList = New ArrayList
        For i = 0 To aSort.Count - 1
            Dim sLine As String = CType(aSort(i), String)
            Dim g As Int32
            ' InStr finds where smFeed starts in 1-based terms; Substring(g + 1) skips the key
            ' plus two more characters, which removes the separator when smFeed is two characters
            ' long.
            g = InStr(sLine, smFeed)
            Dim s As String = sLine
            If g > 0 And (g < Len(sLine)) Then
                Try
                    s = sLine.Substring(g + 1)
                Catch
                    s = sLine
                End Try
            End If
            aList.Add(s)
        Next

        psubUnpackArrayList()
        psubReplaceCells()
        bFileHasBeenSorted = True
        iOldRow = 0
        iOldCol = DG1.CurrentCell.ColumnNumber
        If iOldCol < 0 Or iOldCol > 3 Then iOldCol = 0
        Try
            sOldValue = CStr(DG1.Item(iOldRow, iOldCol))
        Catch
            sOldValue = ""
        End Try
        psubFocus()
        ' After this sort the cursor is placed on the description column of the first row.
        Dim ocell As New DataGridCell(0, 1)
        DG1.CurrentCell = ocell
        bIAmInCellBox = True
    End Sub

    ''' <summary>
    ''' Copies the grid text from pfunCleanUp to the clipboard through qsubSetDataObjectFromText and
    ''' reports the row count from iDG1Count with paste instructions. Focus returns to cell (0,0)
    ''' both before and after the message.
    ''' </summary>
    Private Sub psubExport()
        RTB1.Focus()
        psubTestNewValue(False)
        bIAmInCellBox = False
        Dim sList As String = pfunCleanUp()
        ModForm.qsubSetDataObjectFromText(sList)
        psubFocus()
        ModForm.qsubDGCFocus(DG1, 0, 0)

        Dim s As String = Format(iDG1Count, "#,###0") & _
        "  " & sImportLabel & " have been copied to the Clipboard and are currently available for pasting elsewhere." & smFeed
        s &= smFeed
        s &= modDocfunHowToPaste()
        s &= smFeed
        ModForm.qsubOK(s, "Copied okay")
        Me.Refresh()
        Try
            DG1.UnSelect(0)
        Catch
        End Try
        psubFocus()
        ModForm.qsubDGCFocus(DG1, 0, 0)
        bIAmInCellBox = True

    End Sub

    ''' <summary>
    ''' Pastes clipboard text into the grid. Yes replaces all rows, No appends the clipboard lines
    ''' after the current rows from pfunCleanUp, and any other answer does nothing. Each pasted line
    ''' passes through modfunRemoveMOSTExcelCharacters before the usual unpack and rebuild, and the
    ''' grid is then marked changed so leaving will ask or save. If the clipboard is not usable
    ''' text, a message says nothing was imported.
    ''' </summary>
    Private Sub psubImport()
        Me.RTB1.Focus()
        bIAmInCellBox = False
        Dim sImport As String = ""
        sImport = "Imported Descriptions can:" & smFeed
        sImport &= "     Completely replace existing Descriptions." & smFeed
        sImport &= "     Be added/appended to existing Descriptions." & smFeed
        sImport &= smFeed
        sImport &= "Replace all existing Descriptions?" & smFeed
        sImport &= "Yes = Replace." & smFeed
        sImport &= "No  = Do not replace.  Add/append to existing Descriptions." & smFeed
        sImport &= "Cancel = cancel Import process." & smFeed

        sImport &= smFeed
        sImport &= cmItalic & cmFont08 & "    (if an error is discovered after selecting Yes or No, use Escape to close the screen and start over)" & smFeed

        sImport &= smFeed
        sImport &= smFeed

        Dim sAns As String = ModForm.qfunMsgBox(sImport & ModForm.qfunPadForBiggerMsgBox(400), "Paste Descriptions.  Replace existing or add to?", "YNC", "C", "")
        Me.Refresh()
        If sAns = "Y" Or sAns = "N" Then

            aList = New ArrayList            'clears it

            If sAns = "N" Then
                'add/append to existing descriptions. Retrieve contents of the screen
                Dim sList As String = pfunCleanUp()
                Dim sLn() As String = Split(sList, smFeed)

                ' An empty grid yields one empty line, which is not carried over.
                If Not (UBound(sLn) = 0 And Trim(sLn(0)) = "") Then
                    Dim x As Int32
                    For x = 0 To UBound(sLn)
                        aList.Add(sLn(x))
                    Next
                End If

            End If

            Dim bClipBoardOrImportOkay As Boolean = False

            If ModForm.qsubIsPastingOkay() Then     'make sure it's text from the clipboard

                sImport = ModForm.qfunGetClipboardArray()
                ' A result equal to this marker is treated as nothing to paste.
                If sImport <> "PASTE NOT TEXT" Then
                    Try

                        Dim sLines() As String = Split(sImport, smFeed)
                        If UBound(sLines) >= 0 Then
                            Dim x As Int32
                            For x = 0 To UBound(sLines)
                                aList.Add(modfunRemoveMOSTExcelCharacters(sLines(x)))
                            Next
                            psubUnpackArrayList()
                            psubReplaceCells()

                            ' Leaving now requires a choice, and LabelF4 below makes Finished
                            ' available to save.
                            bOkayToLeave = False      'will come up when they later try to leave

                            bClipBoardOrImportOkay = True               'let ppl know that it's now okay to save
                            sImport = "The Description file now contains " & _
                                Format(iNewRowCount, "#,###0") & " Imported rows." & smFeed
                            sImport &= smFeed
                            sImport &= "If Description file entries are incorrect, click Escape and do NOT save changes." & smFeed
                            ModForm.qsubOK(sImport & ModForm.qfunPadForBiggerMsgBox(300), "Import/pasted OK")
                            LabelF4.Visible = True
                        End If
                    Catch
                        ' An exception here also marks the grid changed, and
                        ' bClipBoardOrImportOkay stays False so the nothing-imported message
                        ' follows.
                        bOkayToLeave = False
                    End Try

                End If
            End If
            If Not bClipBoardOrImportOkay Then
                sAns = ModForm.qfunMsgBox("Nothing to import/paste or Clipboard contents not text.", "Clipboard does not contain text", "K", "K", "1")
                Me.Refresh()
            End If
        End If
        psubFocus()
        Dim oCell As New DataGridCell(0, 0)
        DG1.CurrentCell = oCell
        bIAmInCellBox = True
    End Sub
    Private Sub psubFocus()
        DG1.Focus()
    End Sub
    ''' <summary>
    ''' Commits the text being typed in the current cell. It only acts when the current cell is
    ''' still the tracked cell: it copies that column's edit box text into the cell and, if it
    ''' differs from sOldValue, marks the grid changed, shows Finished and makes that text the new
    ''' reference value. With bIAmClosing True this is the last check made, since
    ''' bIHaveTestedNewValue then stays set.
    ''' </summary>
    Private Sub psubTestNewValue(ByVal bIAmClosing As Boolean)
        If Not bIHaveTestedNewValue Then
            Dim sNewValue As String = ""
            Dim rw As Int32 = DG1.CurrentCell.RowNumber
            Dim cl As Int32 = DG1.CurrentCell.ColumnNumber
            If rw >= 0 AndAlso rw = iOldRow And cl = iOldCol Then

                Try
                    ' The column style's text box holds typed text before the grid receives it, so
                    ' reading it catches an edit not yet committed by leaving the cell.
                    sNewValue = CType(oTblStyle.GridColumnStyles.Item(cl), DataGridTextBoxColumn).TextBox.Text
                    DG1.Item(rw, cl) = sNewValue
                    If sNewValue <> sOldValue Then      'something has changed.  You can escape but not close using the X
                        bOkayToLeave = False
                        LabelF4.Visible = True          'make Finished button available
                        sOldValue = sNewValue
                        iOldRow = rw
                        iOldCol = cl
                    End If
                Catch
                End Try
            End If

            If bIAmClosing Then bIHaveTestedNewValue = True

        End If
    End Sub
    ''' <summary>
    ''' Sets up the form in a fixed order: layout and labels, file name and column settings from the
    ''' description file number, reading the file into aList, unpacking it, building and binding the
    ''' table, restoring the saved value column width, help text, tooltips, menu and fonts, then
    ''' focus. Unpacking must come before psubMakeDataTable and the column names before both, since
    ''' the table and column styles are keyed by sColumn1 and sColumn2.
    ''' </summary>
    Private Sub FormDescriptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ModForm.qsubSetFormSizes(Me)
            ' When qfunWin7 returns True, the F1 and F2 labels are widened and the F5 to F8 labels
            ' widened and laid out again to their right.
            If ModForm.qfunWin7() Then
                LabelF1.Width += 50
                LabelF2.Width += 30
                LabelF2.Left = LabelF1.Left + LabelF1.Width + 10

                LabelF5.Width = 300
                LabelF5.Left = LabelF2.Left + LabelF2.Width + 10
                LabelF6.Width = LabelF5.Width
                LabelF6.Left = LabelF5.Left

                LabelF7.Width = 300
                LabelF7.Left = LabelF5.Left + LabelF5.Width + 10
                LabelF8.Width = LabelF7.Width
                LabelF8.Left = LabelF7.Left
            End If

            Me.Height = iMyFormHeight

            psubModColorBlueFade(Me, PanelScreens)
            Dim i As Int32
            alMoveCursorArray = New ArrayList
            With alMoveCursorArray
                .Add(LabelF1)
                .Add(LabelF2)
                .Add(LabelF3)
                .Add(LabelF4)
                .Add(LabelF5)
                .Add(LabelF6)
                .Add(LabelF7)
                .Add(LabelF8)
                .Add(LabelEsc)

            End With
            For i = 0 To alMoveCursorArray.Count - 1
                Dim lbl As Label = CType(alMoveCursorArray.Item(i), Label)
                modLabelInit(lbl, 0, True, Trim(lbl.Text), "", True)
            Next
            LabelF4.Visible = False

            ' The description file number indexes the file name table and, below, the SubTotal
            ' number and the settings entry.
            sFileName = samCompanies(0, imDescriptionFile)

            aList = New ArrayList            'clears it
            aList = modDataFunReadAnyFile(sFileName, "Descriptions")

            Dim sSub As String = Nothing

            Dim sField As String = "S80"


            ' SubTotal files: number 9 becomes SubTotal 1, 10 SubTotal 2 and so on, with the value
            ' length from iaFLen(9). They set no width slot, so iamLocalWidths stays 0.
            If UCase(sFileName.Substring(0, 2)) = "SU" Then
                'SU1-SU5 file name can vary by name
                sSub = "SubTotal " & imDescriptionFile - 8

                sColumn1 = sSub & " Value"
                sSub &= " values and their descriptions"
                iMaxLength = iaFLen(9)
                sColumn2 = "Description"
                sImportLabel = sColumn1 & "s and " & sColumn2 & "s"
            Else
                'BR SL OR GL files are hardcoded
                Dim ss() As String
                Try
                    ' Settings entry imDescriptionFile - 8 is split by cmChar into column name,
                    ' maximum length and help field code; the width slot is the file number plus
                    ' 9, e.g. 10 gives 19.
                    ss = Split(smXAPPFileNames(imDescriptionFile - 8), cmChar)
                    sColumn1 = ss(0)
                    ' A non-numeric length throws here and the remaining settings keep their
                    ' defaults.
                    iMaxLength = CInt(ss(1))
                    sField = ss(2)
                    sSub = sColumn1 & "s and their descriptions"
                    sImportLabel = sSub
                    iamLocalWidths = imDescriptionFile + 9
                    imRVWidthReportNumber = iamLocalWidths

                Catch ex As Exception
                    MsgBox("row 1415" & smFeed & ex.ToString, MsgBoxStyle.Critical)
                End Try

            End If
            sDescription = sSub

            Text = "Editing " & sColumn1 & " Description items"
            LabelF5.Text = modLabelSetText(LabelF5, "Sort by " & sColumn1 & "  F5")

            psubUnpackArrayList()
            ' Grid and help box take the form height less the help box's top and a 10 pixel
            ' margin.
            RTB1.Height = iMyFormHeight - (RTB1.Top + 10)
            DG1.Height = RTB1.Height

            Me.Cursor = Cursors.Default
            With LblCloseHelp
                psubModColorSetAControlColor(LblCloseHelp, "PANEL")

                .Left = RTB1.Left + 2
                .Top = RTB1.Top + RTB1.Height - (LblCloseHelp.Height + 2)
                .Visible = True
                .BringToFront()
            End With
            Try
                DG1.BeginInit()
                psubMakeDataTable()
                DG1.EndInit()

            Catch ex As Exception
                MsgBox("Row 1439" & smFeed & ex.ToString(), MsgBoxStyle.Critical)
            End Try

            ' LVtemp gets two columns at the current grid widths and is passed to
            ' modLVsubgetReportWidths; each width is then held between 10 and 300 pixels, e.g. 450
            ' becomes 300, and only the value column width is copied back to the grid.
            If iamLocalWidths > 0 Then
                Try
                    imRVWidthReportNumber = CInt(iamLocalWidths)
                    LVtemp = New ListView

                    Dim iCol As Int32
                    For iCol = 0 To 1

                        '================================================

                        ModInvokeListViewAddColumn _
                            (LVtemp, CStr(iCol), _
                            ChangingColumnStyles(iCol).Width, _
                            HorizontalAlignment.Left)

                    Next
                    '4-15-2013
                    modLVsubgetReportWidths(LVtemp)
                    For iCol = 0 To 1
                        If LVtemp.Columns(iCol).Width > 300 Then LVtemp.Columns(iCol).Width = 300
                        If LVtemp.Columns(iCol).Width < 10 Then LVtemp.Columns(iCol).Width = 10
                    Next
                    Try
                        For iCol = 0 To 0
                            DG1.TableStyles(0).GridColumnStyles(iCol).Width = LVtemp.Columns(iCol).Width
                        Next
                    Catch ex As Exception
                        MsgBox("Row 1476" & smFeed & ex.ToString(), MsgBoxStyle.Critical)
                    End Try
                    '4-15-2013
                Catch ex As Exception
                    MsgBox("Row 1482" & smFeed & ex.ToString(), MsgBoxStyle.Critical)


                End Try

            End If

            Dim sMyL As String = "After adding new items, Sort to arrange list." & smFeed
            sMyL &= "Delete first column value to remove an entire line upon Sort or Finish." & smFeed
            sMyL &= smFeed & PfunModDoc(sField) & smFeed & sColumn1 & " characters = " & CStr(iMaxLength) & "." & smFeed

            Try
                psubModDocCreateRichTextBox(RTB1, True, sMyL)
                RTB1.ContextMenu = ContextMenu1
            Catch ex As Exception
                MsgBox("Row 1499" & smFeed & ex.ToString(), MsgBoxStyle.Critical)

            End Try

            bOkayToLeave = True

            Me.ToolTip1.SetToolTip(Me.LabelF1, " Open the larger Help screen.")
            Me.ToolTip1.SetToolTip(Me.LabelF2, " Removes highlighting and moves cursor to end of text.")
            Me.ToolTip1.SetToolTip(Me.LabelF3, " View listing with option to print. ")
            Me.ToolTip1.SetToolTip(Me.LabelF4, " Save changes and close this screen. ")
            Me.ToolTip1.SetToolTip(Me.LabelF5, " Sort list by " & sColumn1 & " values.")
            Me.ToolTip1.SetToolTip(Me.LabelF6, " Sort list by " & sColumn2 & " values.")
            Me.ToolTip1.SetToolTip(Me.LabelF7, " Copy Descriptions to Clipboard for pasting to a spreadsheet. " & smFeed & " Use a spreadsheet you're familiar with to edit this file. ")
            Me.ToolTip1.SetToolTip(Me.LabelF8, " Paste Descriptions from the Clipboard which have been copied from a spreadsheet. " & smFeed & " Pasted Descriptions can replace existing entries or be added/appended to. ")
            Me.ToolTip1.SetToolTip(Me.LabelEsc, " Close screen.  Do not save any changes. ")
            Me.ToolTip1.SetToolTip(Me.DG1, " Left column contains field values or partial values if field is separated by a hyphen. " & smFeed & " Right column contains description for each value. ")

            Try
                ' The first cell becomes the tracked cell so the first cell move compares against
                ' its loaded value.
                sOldValue = CStr(DG1.Item(0, 0))
                iOldRow = 0
                iOldCol = 0
            Catch ex As Exception
                MsgBox("Row 1523" & smFeed & ex.ToString(), MsgBoxStyle.Critical)
            End Try
            Try
                psubMyMainMenu()

                ' The grid becomes the only control psubModColorSetFontSizes resizes; Closed
                ' empties this list again.
                alModColorChangeFontsForTheseForms = New ArrayList
                alModColorChangeFontsForTheseForms.Add(DG1)
                psubModColorSetFontSizes()
                Me.WindowState = FormWindowState.Maximized

            Catch ex As Exception
            End Try

            Try
                Dim i2 As Int32 = 0
                ' Total of both widths after any restore; psubSetFinalColumn keeps the columns at
                ' least this wide in sum.
                iamTotalColumnsWidth = 0


                For i2 = 0 To 1

                    iamTotalColumnsWidth += DG1.TableStyles(0).GridColumnStyles(i2).Width

                Next
            Catch ex As Exception
                MsgBox("Row 1466" & smFeed & ex.ToString, MsgBoxStyle.Critical)
            End Try

            ModForm.qsubMoveCursor(alMoveCursorArray)
            DG1.Focus()

            ' Focus visits the description cell and then the value cell of the first row, ending
            ' on the value cell.
            ModForm.qsubDGCFocus(DG1, 0, 1)
            ModForm.qsubDGCFocus(DG1, 0, 0)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the pressed key's code as a numeric string in smKeyDown.
    ''' </summary>
    Private Sub FormDescriptions_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        smKeyDown = CStr(e.KeyCode)

        Select Case smKeyDown
            Case "67", "86"

            Case "112"

            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Finished: True makes psubClose save changes instead of asking.
    ''' </summary>
    Private Sub btnFinished_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubClose(True)

    End Sub

    Private Sub BtnF3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintDescriptions()
        psubFocus()
    End Sub

    Private Sub BtnF5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PsubSortF5()
    End Sub

    Private Sub BtnF6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PsubSortF6()
    End Sub

    ''' <summary>
    ''' Validates and tracks the cell being left each time the current cell moves, unless a routine
    ''' has cleared bIAmInCellBox. The left cell's value is read at iOldRow, iOldCol: an over-long
    ''' value warns but is kept, while an over-long description warns, puts the cursor back into the
    ''' edit box and returns without moving the tracked cell. Any difference from sOldValue marks
    ''' the grid changed, then the new cell becomes the tracked cell with its current value.
    ''' </summary>
    Private Sub DG1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG1.CurrentCellChanged
        If bIAmInCellBox Then
            If Not bIHaveTestedNewValue Then
                Dim sNewValue As String = ""
                Try
                    sNewValue = DG1.Item(iOldRow, iOldCol)
                Catch
                    sNewValue = ""
                End Try

                If iOldCol = 0 Then

                    ' Over-long values only warn; the row stays as typed and the tracked cell
                    ' moves on.
                    If Len(sNewValue) > iMaxLength Then
                        Dim sT As String = sColumn1 & smFeed & sNewValue & smFeed
                        sT &= "Exceeds field length." & smFeed
                        sT &= "Its " & sColumn2 & " will never be referenced." & smFeed
                        ModForm.qfunMsgBox(sT, sColumn1 & " field length exceeded", "K", "K", "1")
                    End If
                Else
                    If iOldCol = 1 Then
                        If Len(sNewValue) > imax2length Then
                            Dim sT As String = sColumn2 & smFeed & sNewValue & smFeed
                            sT &= "Exceeds " & CStr(imax2length) & " characters." & smFeed
                            sT &= "Complete value may not be printed on a report."
                            If Len(sNewValue) > imax2length Then
                                ModForm.qfunMsgBox(sT, sColumn2 & " length issue", "K", "K", "1")
                                CType(oTblStyle.GridColumnStyles.Item(iOldCol), System.Windows.Forms.DataGridTextBoxColumn).TextBox.Focus()
                                Exit Sub
                            End If
                        End If
                    End If

                End If
                ' Compares the left cell's final value with the value it had when entered; e.g.
                ' entering 17 and leaving 18 shows Finished.
                If sNewValue <> sOldValue Then      'something has changed.  You can escape but not close using the X
                    bOkayToLeave = False
                    LabelF4.Visible = True          'make Finished button available
                End If
            End If

            Try
                iOldCol = DG1.CurrentCell.ColumnNumber
                iOldRow = DG1.CurrentCell.RowNumber
                Try
                    sOldValue = CStr(DG1.Item(iOldRow, iOldCol))
                Catch
                End Try

            Catch
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Builds a reference context menu with help, sort, print, Finished and Escape entries whose
    ''' enabled state mirrors the labels, and hands it with ContextMenu1 to qsubAreMenusIdentical.
    ''' Finished is enabled only while LabelF4 is visible, that is after a change.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        Dim oContextMenuTesting As New ContextMenu
        ModForm.qfunAmIABox(ContextMenu1.SourceControl)
        With oContextMenuTesting.MenuItems
            .Add("Enlarge Help", New EventHandler(AddressOf Me.BtnHelp_Click))
            .Add("Narrow/widen Help", New EventHandler(AddressOf Me.NarrowHelp_Click))
            .Add("-")
            .Add("Sort by " & sColumn1, New EventHandler(AddressOf BtnF5_Click)).Enabled = LabelF5.Enabled
            .Add("Sort by " & sColumn2, New EventHandler(AddressOf BtnF6_Click)).Enabled = LabelF6.Enabled
            .Add("-")
            .Add("Print Descriptions", New EventHandler(AddressOf BtnF3_Click)).Enabled = LabelF3.Enabled
            .Add("-")
            .Add("Finished. Close window", New EventHandler(AddressOf btnFinished_Click)).Enabled = LabelF4.Visible
            .Add("Escape, do not save changes", New EventHandler(AddressOf btnEsc_Click))
        End With
        ModForm.qsubAreMenusIdentical(ContextMenu1, oContextMenuTesting)

    End Sub
    ''' <summary>
    ''' Maps keys before the grid sees them. keyData.ToString lists the key and modifiers, e.g.
    ''' Ctrl+C gives C, Control, so cases match the upper-cased form. Returning True consumes the
    ''' key; cases that reach End Select without a Return give the function's default False, so F1
    ''' to F8 other than F5 run their action and still let the key pass on.
    ''' </summary>
    Overrides Protected Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        smKeyDown = CStr(keyData.ToString)
        Select Case Microsoft.VisualBasic.UCase(smKeyDown)

            Case "C, CONTROL"
                ' Ctrl+C is passed on while the export label is visible so normal copying in the
                ' edit box works.
                If (Control.ModifierKeys And Keys.Control) = Keys.Control AndAlso (LabelF7.Visible) Then

                    Return False       'unsuccessful allows it to bubble up to the next form
                End If

            Case "ENTER"
                ' Enter is turned into Tab so it moves to the next cell.
                SendKeys.Send("{Tab}")
                Return True

            ' Keypad plus and minus are swallowed.
            Case "ADD", "SUBTRACT"
                Return True

            Case "F1"
                Psubhelp()

            Case "F4"
                If LabelF4.Visible Then
                    psubClose(True)       'True = sent by F4 key.  Means that they don't have to go to the Finished option to save changes
                End If

            Case "ESCAPE"
                psubClose(False)

            Case "F2"
                Dim e As New EventArgs
                BtnF2_Click(Me.LabelF2, e)
            Case "F3"
                psubPrintDescriptions()

            Case "F5"

                PsubSortF5()
                Return True
            Case "F6"
                PsubSortF6()
            Case "F7"
                psubExport()

            Case "F8"
                psubImport()

            ' At the end of non-blank text with nothing selected, Right is consumed so the grid
            ' does not act on it; elsewhere it passes on and moves the caret within the text. The
            ' column comes from the tracked cell iOldCol.
            Case "RIGHT"
                Dim GBx As DataGridTextBoxColumn = _
                    DirectCast(DG1.TableStyles(0).GridColumnStyles(iOldCol), DataGridTextBoxColumn)
                If Trim(GBx.TextBox.Text) <> "" AndAlso GBx.TextBox.SelectionLength = 0 AndAlso GBx.TextBox.SelectionStart >= Len(GBx.TextBox.Text) Then
                    Return True 'move cursor right.


                End If
            ' Same rule for Left at the start of the text.
            Case "LEFT"
                Dim GBx As DataGridTextBoxColumn = DirectCast((DG1.TableStyles(0).GridColumnStyles(iOldCol)), DataGridTextBoxColumn)
                If Trim(GBx.TextBox.Text) <> "" AndAlso GBx.TextBox.SelectionLength = 0 AndAlso GBx.TextBox.SelectionStart < 1 Then
                    Return True

                End If
            Case "SHIFT, SPACE", "SPACE, SHIFT"
                Return True
            Case Else
                Return False       'unsuccessful allows it to bubble up to the next form
        End Select

    End Function
    ''' <summary>
    ''' Opens the shared edit helper on the current column's edit box: qBox is set to that text box
    ''' before ModForm.QsubEditAdd runs, and the caret is scrolled into view afterwards. Failures
    ''' are ignored.
    ''' </summary>
    Private Sub BtnF2_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            Dim i As Int32 = DG1.CurrentCell.ColumnNumber
            If i >= 0 Then
                Dim b As DataGridTextBoxColumn = CType(oTblStyle.GridColumnStyles(i), DataGridTextBoxColumn)
                DG1.Focus()        'pushes the text into the cell

                qBox = b.TextBox                 'qBox = textbox to edit 
                ModForm.QsubEditAdd()
                b.TextBox.Focus()
                b.TextBox.ScrollToCaret()

            End If

        Catch

        End Try



    End Sub


    Private Sub DG1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG1.SizeChanged

    End Sub


    Private Sub BtnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Psubhelp()
        psubFocus()
    End Sub

    Private Sub btnOut_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubExport()
    End Sub
    Private Sub btnIn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubImport()
    End Sub

    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = MouseButtons.Left Then Psubhelp()
    End Sub

    Private Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF2.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim e1 As New EventArgs
            BtnF2_Click(sender, e1)
        End If
    End Sub

    Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = MouseButtons.Left Then
            psubPrintDescriptions()
            psubFocus()
        End If
    End Sub

    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = MouseButtons.Left Then psubClose(True)

    End Sub

    Private Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp
        If e.Button = MouseButtons.Left Then
            PsubSortF5()
        End If
    End Sub

    Private Sub LabelF6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF6.MouseUp
        If e.Button = MouseButtons.Left Then
            PsubSortF6()
        End If
    End Sub

    Private Sub LabelF7_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF7.MouseUp
        If e.Button = MouseButtons.Left Then
            psubExport()
        End If
    End Sub

    Private Sub LabelF8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF8.MouseUp
        If e.Button = MouseButtons.Left Then
            psubImport()
        End If
    End Sub

    ''' <summary>
    ''' Only when Load set a width slot, copies the grid's current two column widths into LVtemp and
    ''' passes them to modLVsubReopenAndSaveReportWidths for that slot. The shared font list is then
    ''' emptied so later font changes no longer reach this grid, and ModForm's close handler is
    ''' called with this form.
    ''' </summary>
    Private Sub FormDescriptions_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        If iamLocalWidths > 0 Then
            Try
                Dim i As Int32
                For i = 0 To 1
                    LVtemp.Columns(i).Width = ChangingColumnStyles(i).Width
                Next
                modLVsubReopenAndSaveReportWidths(iamLocalWidths, LVtemp)

            Catch
            End Try
        End If
        alModColorChangeFontsForTheseForms = New ArrayList
        Dim e99 As New EventArgs
        ModForm.New22October2014_Closed(CObj(Me), e99)

    End Sub

    ''' <summary>
    ''' A close not started by psubClose, such as the window's close button, goes through the same
    ''' change check; choosing to stay cancels it.
    ''' </summary>
    Private Sub FormDescriptions_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not bLetMeClose Then psubClose(False)
        If bCancelClosing Then e.Cancel = True

    End Sub

    Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        If e.Button = MouseButtons.Left Then

            psubClose(False)


        End If
    End Sub

    ''' <summary>
    ''' Escape from the menu asks before discarding changes.
    ''' </summary>
    Private Sub btnEsc_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubClose(False)


    End Sub

    Private Sub LblCloseHelp_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LblCloseHelp.MouseUp
        NarrowHelp_Click(sender, EventArgs.Empty)

    End Sub
    ''' <summary>
    ''' Toggles the help box between wide and narrow by moving 220 pixels between it and the grid.
    ''' The value column gets 40 of them and the description column the other 180, so narrowing the
    ''' help turns widths of 126 and 314 into 166 and 494; widening reverses each change. The
    ''' close-help label then moves to the help box's new lower left corner.
    ''' </summary>
    Private Sub NarrowHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Readjust form column sizes
        Const iHelpWidthChange As Int32 = 220
        If Not bHelpisNarrow Then


            'Make the Help box narrow.  Adjust column sizes to compensate.
            DG1.Width += iHelpWidthChange
            RTB1.Width -= iHelpWidthChange
            RTB1.Left = DG1.Width
            bHelpisNarrow = True
            LblCloseHelp.Text = "Click to widen Help"
            ChangingColumnStyles.Item(sColumn1).Width += 40
            ChangingColumnStyles.Item(sColumn2).Width += iHelpWidthChange - 40

        Else
            'Make the Help box wider.  Adjust column sizes to compensate.
            DG1.Width -= iHelpWidthChange
            RTB1.Width += iHelpWidthChange
            RTB1.Left = DG1.Width
            bHelpisNarrow = False
            LblCloseHelp.Text = "Click to narrow Help"
            ChangingColumnStyles.Item(sColumn1).Width -= 40
            ChangingColumnStyles.Item(sColumn2).Width -= iHelpWidthChange - 40

        End If
        With LblCloseHelp
            .Left = RTB1.Left + 2
            .Top = RTB1.Top + RTB1.Height - (LblCloseHelp.Height + 2)
        End With
        DG1.Refresh()

    End Sub
    ''' <summary>
    ''' Widens the description column so both columns fill at least the load-time total plus any
    ''' growth of the grid since the last resize. E.g. total 440 and a grid now 716 against a
    ''' recorded 496 give a target of 660; with widths 126 and 300 the description becomes 660 - 126
    ''' = 534. Columns already wider than the target are left alone, and errors are ignored.
    ''' </summary>
    Private Sub psubSetFinalColumn()
        Dim iTotalWidth As Int32 = 0
        Dim iTotalToUse As Int32 = iamTotalColumnsWidth
        Dim i As Int32 = 0

        If DG1.Width > iDGPixelWidth Then
            iTotalToUse += DG1.Width - iDGPixelWidth
        End If
        Try

            For i = 0 To 0
                iTotalWidth += ChangingColumnStyles(i).Width
            Next
            Dim iLast As Int32 = ChangingColumnStyles(1).Width

            If iTotalWidth + iLast < iTotalToUse Then

                ChangingColumnStyles(1).Width = iTotalToUse - iTotalWidth
                DG1.Refresh()
            End If


        Catch

        End Try
        Return

    End Sub

    ''' <summary>
    ''' Runs after a mouse action in the grid, such as dragging a column edge, so a description
    ''' column made too narrow is pulled back out.
    ''' </summary>
    Private Sub DG1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG1.MouseUp
        psubSetFinalColumn()


    End Sub



    ''' <summary>
    ''' Lets the user pick the grid font through the shared list view font editor. The shared list
    ''' of font targets is saved and replaced by a temporary list view copying the grid's headers,
    ''' widths and alignment with four sample rows; qsubEditLVFonts runs on it, the resulting font
    ''' is applied to DG1, and the saved list is put back. Errors are ignored and the cursor returns
    ''' to default.
    ''' </summary>
    Private Sub menuLocalLVFontFamily_Click( _
ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.WaitCursor

        Try

            Dim alTempFormsArray As New ArrayList
            If alModColorChangeFontsForTheseForms.Count > 0 Then
                alTempFormsArray.AddRange(alModColorChangeFontsForTheseForms)
            End If


            Dim LVTemp2 As New ListView
            Dim i As Int32
            For i = 0 To 1

                '================================================

                ModInvokeListViewAddColumn _
                    (LVTemp2, ChangingColumnStyles(i).HeaderText, _
                    ChangingColumnStyles(i).Width, _
                    ChangingColumnStyles(i).Alignment)
            Next

            For i = 0 To 3
                Dim lvi As New ListViewItem("Data " & CStr(i + 1))
                lvi.SubItems.Add("Column 2 data")

                ModInvokeListViewAddItem(LVTemp2, lvi)

            Next
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(LVTemp2)

            ModForm.qsubEditLVFonts()

            DG1.Font = modColorFunResizePrinterFont(FontLVFont, sModReportViewFontSize, 1)

            alModColorChangeFontsForTheseForms = New ArrayList
            If alTempFormsArray.Count > 0 Then
                alModColorChangeFontsForTheseForms.AddRange(alTempFormsArray)
            End If
            alTempFormsArray = New ArrayList

        Catch
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Fits the panel, grid and help box to the new form size. PanelScreens is 798 plus the extra
    ''' width from modColorfunHowWideAmI, and a control named after it with PB appended gets the
    ''' same width. The description column then takes the remaining grid width by the same formula
    ''' as BindToDataGrid, and iDGPixelWidth records the grid width for psubSetFinalColumn.
    ''' </summary>
    Private Sub FormDescriptions_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim i As Int32 = modColorfunHowWideAmI(Me)
        Dim ctrl As Control
        Try

            PanelScreens.Width = 798 + i
            'Make sure PB screen widths and positions are adjusted
            For Each ctrl In Me.Controls

                If UCase(ctrl.Name) = UCase(PanelScreens.Name) & "PB" Then
                    ctrl.Width = PanelScreens.Width
                    Exit For
                End If
            Next

            If ModForm.qfunWin7 Then

                LabelF4.Width = 200
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
                LabelEsc.Width = 200
                LabelEsc.Left = LabelF4.Left
            End If


            ' The grid gets 496 plus the extra width plus whatever the help box has given up from
            ' its starting 302; e.g. extra 200 and a help box of 82 give 496 + 200 + 220 = 916.
            DG1.Width = (496 + i) + (302 - RTB1.Width) ' 302 is starting width of RTB1

            ' Resize can fire before the table is bound, while the column styles are not yet set.
            If Not ChangingColumnStyles Is Nothing Then
                ChangingColumnStyles.Item(sColumn2).Width = DG1.Width - _
                                                (ChangingColumnStyles.Item(sColumn1).Width + _
                                                  SystemInformation.VerticalScrollBarWidth - 16 + 55)
            End If


            RTB1.Left = DG1.Width




            iDGPixelWidth = DG1.Width
            With LblCloseHelp

                .Left = RTB1.Left + 2
                .Top = RTB1.Top + RTB1.Height - (LblCloseHelp.Height + 2)

            End With

            'Resize list view so that its bottom border is at the bottom of the form.
            RTB1.Height = Me.Height - (RTB1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + _
                            SystemInformation.HorizontalScrollBarHeight)

            ' Like the help box above, the grid height leaves room for the caption, the menu and a
            ' horizontal scroll bar.
            DG1.Height = Me.Height - (DG1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + _
                SystemInformation.HorizontalScrollBarHeight)

        Catch
        End Try
    End Sub
End Class
