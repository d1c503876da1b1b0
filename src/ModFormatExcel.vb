' Exports a ListView to Excel in one of two ways: through COM automation, which builds a formatted
' .xlsx workbook, or as delimited text written to a file that is then opened with Excel. Each
' Friend entry routine first copies the caller's ListView into the shared MyListView field and
' stores its settings in module fields. It then runs the worker (psubFormatAndPopulate or
' PsubPopulateOnly) on a new oThread, on a new pThread, or inline when both threads are busy. The
' workers read only that shared copy and the module-level settings, so callers must set the Friend
' sm/bm/im fields before calling an entry routine. bmPopulateExcelWithColorError reports failure
' back to callers.
Imports System.IO
Imports Microsoft.Office.Interop

Module ModFormatExcel

    ''' <summary>
    ''' Working copy of the caller's ListView. The entry routines fill it and the worker routines
    ''' read it, so the caller's control is never modified.
    ''' </summary>
    Private MyListView As ListView
    ''' <summary>
    ''' Form passed to the progress-bar helpers. psubFormatAndPopulate also compares its Name with
    ''' FormViewClipboard to decide whether to style the header rows.
    ''' </summary>
    Private MyThreadForm As System.Windows.Forms.Form
    ''' <summary>
    ''' Held at module level so that modFormatExcelFormatAndPopulate can release these COM objects
    ''' after a failed populate.
    ''' </summary>
    Private xlapp As Excel.Application
    Private xlWorkBook As Excel.Workbook
    Private xlWorkSheet As Excel.Worksheet

    ''' <summary>
    ''' One-shot file-name override: it is used for the next populate and then cleared, so later
    ''' calls fall back to the default name.
    ''' </summary>
    Friend smAlternateExcelPopulateName As String = ""
    Friend smPopulateExcelWithColumnColors As String = ""
    ''' <summary>
    ''' Comma-separated colour codes for header cells. Entry j colours Excel column j, so entry 0 is
    ''' never read.
    ''' </summary>
    Friend smPopulateExcelWithHeaderColors As String = ""
    Friend bmPopulateExcelWithMLVtext As Boolean = False
    ''' <summary>
    ''' Number of header rows that get borders, bold and frozen panes. Any value below 2 is treated
    ''' as 1.
    ''' </summary>
    Friend imPopulateExcelWithThisManyHeaderRows As Integer = 1
    Friend bmTheyHaveExcel As Boolean = True
    ''' <summary>
    ''' Set True by any failed step and cleared at the start of each entry routine. Callers read it
    ''' after the call returns.
    ''' </summary>
    Friend bmPopulateExcelWithColorError As Boolean = False
    ''' <summary>
    ''' Comma-separated codes, indexed from 0 by ListView column, that choose number formats and
    ''' per-cell text handling.
    ''' </summary>
    Friend smPopulateExcelWithColorColumnFormats As String = ""

    ''' <summary>
    ''' True when this call creates the oThread worker rather than a pThread worker or an inline
    ''' run.
    ''' </summary>
    Private bIstartedoThread As Boolean = False
    ''' <summary>
    ''' After the entry routine runs, sExcelSaveFile holds the full workbook path with the user
    ''' folder prefixed.
    ''' </summary>
    Private sExcelSaveFile As String = "", sExcelTextFileName As String = ""

    ''' <summary>
    ''' Parameters captured by ModFormatExcelPopulateOnly for PsubPopulateOnly to read.
    ''' </summary>
    Private bincludeheader As Boolean = True
    Private iStartColumn As Integer = 0, iStartrow As Integer = 0
    ''' <summary>
    ''' Count of copied columns whose header text is not blank. It bounds the header, alignment and
    ''' cell loops.
    ''' </summary>
    Private iMaxColumns As Integer = 0

    ''' <summary>
    ''' Number of leading columns and leading rows of the source ListView that are dropped before
    ''' export.
    ''' </summary>
    Friend imExcelPopulateFormatStartColumn As Integer = 0
    Friend imExcelPopulateFormatStartRow As Integer = 0
    Friend bmExcelPopulateIncludeColumnHeaders As Boolean = True

    ''' <summary>
    ''' Create Excel via automation by formatting and populating
    ''' </summary>
    ''' <param name="MyForm"></param>
    ''' <param name="lv"></param>
    ''' <remarks></remarks>
    Friend Sub modFormatExcelFormatAndPopulate(ByVal MyForm As System.Windows.Forms.Form, ByVal lv As ListView)

        ' Cleared first so that the flag reflects only this call.
        bmPopulateExcelWithColorError = False
        sExcelSaveFile = "BELTERA-PopulateExcel.xlsx"
        If smAlternateExcelPopulateName <> "" Then
            sExcelSaveFile = smAlternateExcelPopulateName
            smAlternateExcelPopulateName = ""
        End If
        ' The path is the user folder plus the chosen file name. The populate is abandoned without
        ' any message when moddatafunIsFileBusy reports that file as busy.
        sExcelSaveFile = modfungetVALRERELUserFolderpath() & sExcelSaveFile
        If moddatafunIsFileBusy(sExcelSaveFile) Then
            Exit Sub
        End If
        Try

            'BEGIN THREAD ***********************************************************
            bIstartedoThread = False
            ' A new oThread is created only when the oThread worker is idle. Otherwise the code
            ' tries pThread, and if that is busy too it runs the work inline.
            If ModForm.qfunIsoThreadAlive() = False Then
                bIstartedoThread = True
            End If
            MyListView = New ListView()
            ' Reset on every call because the loop below counts the kept columns.
            iMaxColumns = 0

            Dim icols As Integer = 0, irows As Integer = 0
            ' Example: with start column 2 and headers "A","B","","D","E", only D and E are kept,
            ' giving iMaxColumns 2. Columns with blank headers are not copied.
            For icols = imExcelPopulateFormatStartColumn To lv.Columns.Count - 1
                If Trim(lv.Columns(icols).Text) <> "" Then
                    MyListView.Columns.Add(lv.Columns(icols).Clone)
                    iMaxColumns = iMaxColumns + 1
                End If
            Next icols
            ' If no column survived, indexing column 0 throws and the Catch below sets the error
            ' flag.
            Dim s As String = MyListView.Columns(0).Text
            MyListView.Columns(0).Text = s.Replace("(double click row to edit record)", "")

            For irows = 0 To lv.Items.Count - 1
                ' Each cloned item loses its first imExcelPopulateFormatStartColumn subitems so
                ' that its cells line up with the columns dropped above.
                MyListView.Items.Add(lv.Items(irows).Clone)
                If imExcelPopulateFormatStartColumn > 0 Then
                    For iremovecolumns As Integer = 0 To imExcelPopulateFormatStartColumn - 1
                        MyListView.Items(irows).SubItems.RemoveAt(0)
                    Next iremovecolumns
                End If
            Next irows
            ' Removes the first N rows by deleting index 0 repeatedly. If N exceeds the row count,
            ' Items(0) throws and the error flag is set.
            If imExcelPopulateFormatStartRow > 0 Then
                For iremove As Integer = 0 To imExcelPopulateFormatStartRow - 1
                    MyListView.Items(0).Remove()
                Next iremove
            End If

            ' The thread object is stored in the shared oThread or pThread field before ModForm's
            ' start helper receives the form and caption. The worker then reads MyListView and the
            ' other module fields.
            If bIstartedoThread = True Then
                MyThreadForm = MyForm
                oThread = New Threading.Thread(AddressOf ModFormatExceloThreadStart)
                'start thread 
                ModForm.qsubPBarStartoThread(MyThreadForm, "Populate Excel")
            Else
                MyThreadForm = MyForm
                If ModForm.qfunIspThreadAlive() = False Then
                    pThread = New Threading.Thread(AddressOf ModFormatExcelpThreadStart)
                    'start thread 
                    ModForm.qsubPBarStartpThread(MyThreadForm, "Populate Excel")
                Else
                    'call the normal excel populate
                    psubFormatAndPopulate()
                End If
            End If

        Catch ex As Exception
            bmPopulateExcelWithColorError = True
        Finally
            'clear listview
            MyListView = New ListView()
        End Try
        ' On failure, releases whichever COM objects were created. References that are still
        ' Nothing make ReleaseComObject throw, which releaseObject swallows.
        If bmPopulateExcelWithColorError = True Then
            'destroy spreadsheet and release
            releaseObject(xlapp)
            releaseObject(xlWorkBook)
            releaseObject(xlWorkSheet)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Thread Formats Excel
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ModFormatExceloThreadStart()
        Try
            ' The progress bar is opened on MyThreadForm before the work and ended after it.
            ' imError and bmCancelPBar are reset so that an earlier run's state cannot stop this
            ' one.
            ModForm.qsubPBarBeginoThread(MyThreadForm)
            imError = 0
            bmCancelPBar = False
            psubFormatAndPopulate()
            ModForm.qsubPBarEndoThread()
        Catch ex As Exception
            ' Any exception is reported through ModForm and flagged. qsubPBarEndoThread is not
            ' reached on this path.
            ModForm.qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmPopulateExcelWithColorError = True
            Exit Sub
        End Try
        imError = 0
    End Sub

    ''' <summary>
    ''' Thread Formats Excel
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ModFormatExcelpThreadStart()
        Try
            ' Same sequence as the oThread worker, but using the pThread progress helpers.
            ModForm.qsubPBarBeginpThread(MyThreadForm)
            imError = 0
            bmCancelPBar = False
            psubFormatAndPopulate()
            ModForm.qsubPBarEndpThread()
        Catch ex As Exception
            ModForm.qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmPopulateExcelWithColorError = True
            Exit Sub
        End Try
        imError = 0
    End Sub

    ''' <summary>
    ''' Format and send rows to Excel
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub psubFormatAndPopulate()
        Try
            Dim yy As Integer = 0

            ' e is the cell count shown in the progress caption. For example, 4 columns and 99
            ' rows give 4 × 100 = 400.
            Dim e As Double = MyListView.Columns.Count * (MyListView.Items.Count + 1)
            bmAllowPBarToCancel = True

            Dim sFileName As String = sExcelSaveFile
            Dim misValue As Object = System.Reflection.Missing.Value
            ' A new Excel instance is started for each populate. Any existing file at the target
            ' path is deleted before the workbook is built and saved.
            xlapp = New Excel.Application
            If xlapp Is Nothing Then
                MessageBox.Show("Excel is not installed or properly installed.")
                Exit Sub
            End If
            If IO.File.Exists(sFileName) Then
                IO.File.Delete(sFileName)
            End If

            xlWorkBook = xlapp.Workbooks.Add(misValue)
            ' All writes go to the sheet named sheet1 in the new workbook.
            xlWorkSheet = CType(xlWorkBook.Sheets("sheet1"), Excel.Worksheet)
            Dim orng As Microsoft.Office.Interop.Excel.Range
            Try
                Dim sCellRange As String = "", indexColumn As String = ""
                Dim lvi As ListViewItem = New ListViewItem
                lvi = MyListView.Items(0)
                Dim iColumn As Integer = 0, iRow As Integer = 0
                ModForm.qsubPBar(-1, MyListView.Items.Count, "Reading " & Format(MyListView.Items.Count + 1, "#,##0") & " rows, formatting " & Format(e, "#,##0") & " cells ....")
                'header range and column widths first
                Dim adder As Double = 2 'number of header rows

                Dim sHeaderFormatArray() As String = Split(smPopulateExcelWithHeaderColors, ",", , vbTextCompare)

                ' adder maps a ListView row index to an Excel row. With headers, row 1 holds the
                ' column titles and item 0 lands on row 2. Without headers, adder is 1 and item 0
                ' lands on row 1.
                If bmExcelPopulateIncludeColumnHeaders = True Then
                    'change ids so they format as text
                    'so ex. 03434 will show leading 0 vs losing it
                    Dim s As String = MyListView.Columns(0).Text
                    ' The length check guards Substring(0, 2). A title such as "Id Number" becomes
                    ' "'Id Number", which Excel stores as text.
                    If Len(s) > 1 Then
                        If UCase(s).Substring(0, 2) = "ID" Then
                            MyListView.Columns(0).Text = "'" & s
                        End If
                    End If
                    For iColumn = 0 To iMaxColumns - 1
                        xlWorkSheet.Cells(1, iColumn + 1) = MyListView.Columns(iColumn).Text
                    Next iColumn
                Else
                    adder = 1
                End If

                lvi = New ListViewItem
                Dim ColorArray() As String = Split(smPopulateExcelWithColorColumnFormats, ",", , vbTextCompare)
                Dim ln As ListViewItem
                ' With more than one company, a filler row built from the current company's
                ' samCompanies entry is appended, so it is exported as the last row. Failures
                ' while building it are ignored.
                If imCompanyCount > 1 Then
                    Try
                        ln = pfunLVNewWHITEFiller(samCompanies(imCompanyNumber, 4))
                        MyListView.Items.Add(ln)
                    Catch ex As Exception

                    End Try
                End If

                For iRow = 0 To MyListView.Items.Count - 1
                    Try
                        ' Progress and the cancel flag are checked every 15th row (row indexes 14,
                        ' 29, …). Cancelling skips the remaining rows and all later formatting and
                        ' saving.
                        If (iRow + 1) Mod 15 = 0 Then
                            ModForm.qsubPBar(iRow + 1, 0, " ")
                            If bmCancelPBar = True Then
                                Exit For
                            End If
                        End If

                        lvi = MyListView.Items(iRow)
                        Dim b As Boolean = True
                        Try
                            ' Fast path: the whole row is written as one array into a single
                            ' range. The range runs from column A to the column that
                            ' modfunGetSSColumn returns for the subitem count, and smdiamond is
                            ' stripped from each value. For example, with headers, item 0 goes to
                            ' row 2.
                            Dim myitems(lvi.SubItems.Count - 1) As Object

                            For yy = 0 To lvi.SubItems.Count - 1
                                myitems(yy) = lvi.SubItems(yy).Text.Replace(smdiamond, "")
                            Next yy

                            sCellRange = "A"
                            sCellRange = sCellRange & (iRow + adder)
                            indexColumn = modfunGetSSColumn(lvi.SubItems.Count)
                            indexColumn = indexColumn & (iRow + adder)
                            orng = xlWorkSheet.Range(sCellRange, indexColumn)
                            orng.Value = myitems
                        Catch ex As Exception
                            b = False
                        End Try

                        ' If the array write failed (b is False), the cells are written one at a
                        ' time. The colour and custom handling below runs in either case, limited
                        ' to the first iMaxColumns subitems.
                        For yy = 0 To lvi.SubItems.Count - 1
                            If yy < iMaxColumns Then
                                If b = False Then
                                    xlWorkSheet.Cells(iRow + adder, yy + 1) = lvi.SubItems(yy).Text.Replace(smdiamond, "")
                                End If
                                ' Per-cell overrides chosen by the custom upload setting. Each one
                                ' rewrites the cell with a leading apostrophe so that Excel keeps
                                ' the text instead of converting it to a number.
                                Select Case UCase(smSSJournalCustomUploadCreate)
                                    Case "QUANTA"
                                        Try
                                            ' Under this setting, text in a column whose format
                                            ' code is GL is kept as text when it contains a dot.
                                            If yy <= UBound(ColorArray, 1) Then
                                                If ColorArray(yy) = "GL" Then '#####-000-000
                                                    Dim stemp As String = lvi.SubItems(yy).Text.Replace(smdiamond, "")
                                                    If stemp <> "" AndAlso InStr(stemp, ".") > 0 Then
                                                        xlWorkSheet.Cells(iRow + adder, yy + 1) = "'" & stemp
                                                    End If
                                                End If
                                            End If
                                        Catch

                                        End Try
                                    Case "SANJOSEW20210218"
                                        Try
                                            ' Under this setting, text is kept as text when it has
                                            ' a dot after its first character, more than two
                                            ' characters after the first dot, and a numeric part
                                            ' before the dot. For example, "12.3456" splits into
                                            ' "12" and "3456", so it is written as "'12.3456".
                                            ' Empty text throws in Substring, and the Catch leaves
                                            ' the cell as already written.
                                            If yy <= UBound(ColorArray, 1) Then
                                                Dim stemp As String = lvi.SubItems(yy).Text.Replace(smdiamond, "")
                                                If stemp.Substring(0, 1) <> "'" Then
                                                    If InStr(stemp, ".") > 1 Then
                                                        Dim sparts() As String = Split(stemp, ".", , vbTextCompare)
                                                        If Len(sparts(1)) > 2 Then
                                                            Try
                                                                Dim di As Double = CDbl(sparts(0))
                                                                xlWorkSheet.Cells(iRow + adder, yy + 1) = "'" & stemp
                                                            Catch ex As Exception

                                                            End Try
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Case Else
                                End Select
                                sCellRange = LCase(modfunGetSSColumn(yy + 1))
                                sCellRange = sCellRange & (iRow + adder)
                                ' Colours are compared by Color.Name, so only subitems whose back
                                ' colour is not White are painted. The cell address uses the
                                ' lowercase column letter from modfunGetSSColumn.
                                If lvi.SubItems(yy).BackColor.Name <> System.Drawing.Color.White.Name Then
                                    orng = xlWorkSheet.Range(sCellRange, sCellRange)
                                    orng.Interior.Color = lvi.SubItems(yy).BackColor
                                End If
                            End If
                        Next yy
                    Catch exloop As Exception
                        ' A row that throws is skipped, and the loop continues with the next row.
                        Dim s As String = exloop.ToString
                    End Try
                Next iRow

                ' Everything below is skipped after a cancel, so the workbook is then closed
                ' without being saved.
                If bmCancelPBar = False Then
                    Dim uarrayfilenames As Integer = 1
                    ' uarrayfilenames is the header-row count, with a minimum of 1. It also
                    ' becomes the row at which the panes are frozen.
                    If imPopulateExcelWithThisManyHeaderRows > 1 Then
                        uarrayfilenames = imPopulateExcelWithThisManyHeaderRows
                    End If
                    For imaxheaderrows As Integer = 1 To uarrayfilenames
                        ' The range spans column A to the last kept column of header row
                        ' imaxheaderrows; for row 1 that is a1 to the iMaxColumns column letter
                        ' plus 1.
                        sCellRange = "a" & Format(imaxheaderrows, "#")
                        indexColumn = LCase(modfunGetSSColumn(iMaxColumns))
                        indexColumn = indexColumn & Format(imaxheaderrows, "#")
                        xlWorkSheet.Columns.AutoFit()

                        Select Case UCase(ModCustomer.smSSJournalCustomUploadCreate)
                            ' Header styling is skipped entirely for this custom upload setting.
                            Case "NORRATRA" 'bypass this due to new template

                            Case Else

                                orng = xlWorkSheet.Range(sCellRange, indexColumn)
                                ' Header styling is skipped when the form is FormViewClipboard.
                                ' Otherwise the whole header row first gets the configured label
                                ' colour, and then individual cells are overridden.
                                If MyThreadForm.Name <> FormViewClipboard.Name Then
                                    orng.Interior.Color = ModColor.FColors.LabelPopulateExcelColumnColor.BackColor

                                    Try
                                        ' This needs at least two entries. Codes are trimmed and
                                        ' upper-cased, and Y/YELLOW, G/GRAY, GREEN and DG are
                                        ' recognised; unknown codes keep the base colour. For
                                        ' example, " , ,Y" leaves column 1 alone and makes column
                                        ' 2 yellow.
                                        If UBound(sHeaderFormatArray, 1) > 0 Then
                                            For j As Integer = 1 To iMaxColumns

                                                If UBound(sHeaderFormatArray, 1) >= j Then

                                                    If Trim(sHeaderFormatArray(j)) <> "" Then
                                                        Select Case UCase(Trim(sHeaderFormatArray(j)))
                                                            Case "YELLOW", "Y"
                                                                'yellow
                                                                xlWorkSheet.Cells(imaxheaderrows, j).interior.color = System.Drawing.Color.Yellow
                                                            Case "GRAY", "G"
                                                                'gray
                                                                xlWorkSheet.Cells(imaxheaderrows, j).interior.color = System.Drawing.Color.LightGray
                                                            Case "GREEN"
                                                                'green shade
                                                                xlWorkSheet.Cells(imaxheaderrows, j).interior.color = System.Drawing.Color.LightGreen
                                                            Case "DG"
                                                                'dark gray
                                                                xlWorkSheet.Cells(imaxheaderrows, j).interior.color = System.Drawing.Color.DarkGray
                                                            Case Else

                                                        End Select
                                                    End If
                                                End If
                                            Next

                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If

                                If MyThreadForm.Name <> FormViewClipboard.Name Then

                                    ' orng still holds the header-row range set above, so the
                                    ' borders and bold apply to the header cells only.
                                    With orng
                                        .Borders.LineStyle = Excel.XlLineStyle.xlContinuous
                                        .Borders.Color = Color.Black
                                        .Borders.Weight = Excel.XlBorderWeight.xlThin
                                        .Font.Bold = True
                                    End With
                                End If
                        End Select
                    Next imaxheaderrows
                    '******************
                    'set alignment by column
                    '******************
                    For iColumn = 0 To iMaxColumns - 1
                        ' Each column's range runs from row 1 to Items.Count + 1, which covers the
                        ' header and every data row when headers are included.
                        Dim irowbottom As Integer = MyListView.Items.Count + 1
                        sCellRange = LCase(modfunGetSSColumn(iColumn + 1))
                        indexColumn = sCellRange
                        sCellRange = sCellRange & "1"
                        indexColumn = indexColumn & (irowbottom)
                        orng = xlWorkSheet.Range(sCellRange, indexColumn)
                        ' Right-aligned ListView columns stay right-aligned and all other columns
                        ' start left-aligned. Centred columns are then switched to centre.
                        If MyListView.Columns(iColumn).TextAlign = HorizontalAlignment.Right Then
                            orng.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Else
                            orng.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        End If
                        Try
                            If MyListView.Columns(iColumn).TextAlign = HorizontalAlignment.Center Then
                                orng.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            End If
                        Catch ex As Exception

                        End Try
                        'formatting
                        If Trim(smPopulateExcelWithColorColumnFormats) <> "" Then
                            Try
                                ' Unlike the header colours, these codes are indexed from 0 by
                                ' ListView column. M6 gives six decimals; M and MR give two
                                ' decimals with negatives in parentheses, MR also in red. N gives
                                ' whole numbers, R five decimals and % a percentage with five
                                ' decimals. A, GL, D and $ leave the format unchanged.
                                Dim sArray() As String = Split(smPopulateExcelWithColorColumnFormats, ",", , vbTextCompare)
                                If UBound(sArray, 1) >= iColumn Then
                                    Select Case UCase(sArray(iColumn))
                                        Case "A" ' - ampersand - left align 
                                        Case "M6" 'm6
                                            orng.NumberFormat = "#0.000000"

                                        Case "M" 'm
                                            If bmVALREREL501Retro = True Then
                                                orng.NumberFormat = "#,##0.00_);(#,##0.00)"
                                            Else
                                                orng.NumberFormat = "#,##0.00_);(#,##0.00)"

                                            End If
                                        Case "MR" 'm send negative to red
                                            orng.NumberFormat = "#,##0.00_);[RED](#,##0.00)"
                                        Case "GL" 'gl account
                                        Case "N" 'nzero
                                            'the N is no decimals
                                            orng.NumberFormat = "0"
                                        Case "R" 'rate factor
                                            orng.NumberFormat = "#,##0.00000"
                                        Case "%" 'percent
                                            orng.NumberFormat = "0.00000%"
                                        Case "D" 'date
                                        Case "$" 'dollar sign
                                        Case "(" 'red font
                                            ' The "(" code turns the font red from row 2 down to
                                            ' the bottom of the column, leaving the header row
                                            ' untouched.
                                            orng = xlWorkSheet.Range(LCase(modfunGetSSColumn(iColumn + 1)) & "2", indexColumn)

                                            orng.Font.Color = Color.Red
                                        Case Else
                                    End Select
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    Next iColumn

                    Try
                        ' Freezes the rows above row uarrayfilenames + 1 so the header rows stay
                        ' visible while scrolling. Failures here are ignored.
                        xlapp.ActiveWindow.SplitRow = uarrayfilenames
                        xlapp.ActiveWindow.SplitColumn = 0
                        xlapp.ActiveWindow.FreezePanes = True
                    Catch

                    End Try
                    If bmPopulateExcelWithMLVtext = True Then
                        If MLVText <> "" Then
                            Try

                                Dim sarr() As String = Split(MLVText, smFeed, , vbTextCompare)
                                ' Extra text from MLVText is split on smFeed and written into
                                ' column A, starting two rows below the last item. For example,
                                ' with headers, 10 items end on row 11, row 12 stays blank and the
                                ' text starts on row 13.
                                Dim irowplus3 As Integer = MyListView.Items.Count + 3
                                Dim jndex As Integer = 0
                                For iRow = irowplus3 To irowplus3 + UBound(sarr, 1)
                                    sCellRange = "a"
                                    indexColumn = sCellRange
                                    sCellRange = sCellRange & iRow
                                    indexColumn = indexColumn & iRow
                                    orng = xlWorkSheet.Range(sCellRange, indexColumn)
                                    orng.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                                    xlWorkSheet.Cells(iRow, 1) = sarr(jndex)
                                    jndex = jndex + 1
                                Next iRow
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                    Try
                        ' Saved as an .xlsx workbook in exclusive access mode. If saving fails,
                        ' the Excel error is shown with the path and the routine returns.
                        xlWorkBook.SaveAs(sFileName,
                                          Excel.XlFileFormat.xlOpenXMLWorkbook, misValue, misValue,
                                          misValue, misValue, Excel.XlSaveAsAccessMode.xlExclusive,
                                          misValue, misValue, misValue, misValue, misValue)
                    Catch ex As Exception
                        bmPopulateExcelWithColorError = True
                        Dim s As String = sFileName & smFeed & ex.ToString
                        MessageBox.Show("Catch portion of Try when writing Excel file to disk showing MS Error." & smFeed & s)
                        Exit Sub
                    End Try

                End If

            Catch ex As Exception
                ' Any other failure while building the sheet sets the flag and returns. The entry
                ' routine then releases the COM objects.
                bmPopulateExcelWithColorError = True
                Dim s As String = ex.ToString
                Exit Sub
            End Try

            Try
                ' Close(False) discards unsaved changes, so a cancelled run leaves no file at the
                ' path. Quit then ends the instance before the COM references are released.
                xlWorkBook.Close(False, misValue, misValue)
                xlapp.Quit()
            Catch ex As Exception
                bmPopulateExcelWithColorError = True
                Dim s As String = ex.ToString
                Exit Sub
            End Try
            releaseObject(xlapp)
            releaseObject(xlWorkBook)
            releaseObject(xlWorkSheet)
            ' Completes the progress bar. After a cancel, the completion message and the opening
            ' of the file are skipped.
            ModForm.qsubPBar(MyListView.Items.Count + 1, 0, " ")
            If bmCancelPBar = True Then
                Exit Sub
            End If
            ' Shows the completion message and then opens the saved file through
            ' ModForm.qsubShell.
            ModForm.psubShowPopulateMessage()
            'pass populate to shell
            ModForm.qsubShell(sFileName, "Excel", True)
        Catch ex As Exception
            Dim s As String = ex.ToString
            bmPopulateExcelWithColorError = True
        End Try
    End Sub

    ''' <summary>
    ''' Generic release of Excel objects
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <remarks></remarks>
    Friend Sub releaseObject(ByVal obj As Object)
        Try
            ' ReleaseComObject drops the runtime wrapper's reference to the COM object. A Nothing
            ' argument throws and is swallowed, and GC.Collect in Finally runs on every path.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether an Excel instance can be created: the result is True when the constructor
    ''' does not throw. It reuses the module-level xlapp field and releases it in Finally whatever
    ''' the outcome.
    ''' </summary>
    Friend Function TestIfTheyHaveExcel() As Boolean
        Dim bOK As Boolean = False
        Try
            xlapp = New Excel.Application
            bOK = True
        Catch ex As Exception
        Finally
            releaseObject(xlapp)
        End Try
        Return bOK
    End Function


    ''' <summary>
    ''' 2/25/2020 - this function instantiates and formats a listview prior to sending it to modFormatExcelFormatAndPopulate
    ''' </summary>
    ''' <param name="alin"></param>
    ''' <remarks></remarks>
    Friend Function modFormatExcelCreateListviewFromArray(ByVal myform As System.Windows.Forms.Form, alin As ArrayList) As String
        ' Turns delimited lines into a ListView and populates Excel from it. alin(0) supplies the
        ' column titles and each later line becomes one row, with fields split on cmChar. An empty
        ' list throws on alin(0), and the error text is returned instead of "".
        modFormatExcelCreateListviewFromArray = ""
        Dim spopulatemessage As String = ""
        Try
            ModForm.qsubPBar(-1, alin.Count, "Reading Distribution File")

            Dim lv As New ListView
            lv.BackColor = Color.White
            ' Every column is right-aligned, and psubFormatAndPopulate carries that alignment over
            ' to the Excel columns.
            Dim sarr() As String = Split(alin(0), cmChar, , vbTextCompare)
            'columns
            For imwh As Integer = 0 To UBound(sarr, 1)
                lv.Columns.Add(sarr(imwh))
                lv.Columns(imwh).TextAlign = HorizontalAlignment.Right
            Next
            Dim lvi As New ListViewItem
            'rows
            For imwi As Integer = 1 To alin.Count - 1
                ' Progress and cancel are checked every qfunBumpPbar(alin.Count) lines. A cancel
                ' returns "" without populating.
                If (imwi + 1) Mod ModForm.qfunBumpPbar(alin.Count) = 0 Then
                    ModForm.qsubPBar(imwi + 1, 0, " ")
                    If bmCancelPBar = True Then
                        Return ""
                    End If
                End If

                sarr = Split(alin.Item(imwi), cmChar, , vbTextCompare)
                lvi = New ListViewItem
                ' The first field becomes the item text through pfunLVNewWHITEFiller, and the
                ' remaining fields become subitems in order.
                lvi = pfunLVNewWHITEFiller(sarr(0))
                If UBound(sarr, 1) > 0 Then
                    With lvi
                        For ijj As Integer = 1 To UBound(sarr, 1)
                            .SubItems.Add(sarr(ijj))
                        Next
                    End With
                End If
                ' A row whose first field is exactly "TOTALS:" gets its own row colour and
                ' pfunLVBlue styling.
                If lvi.Text = "TOTALS:" Then
                    lvi.UseItemStyleForSubItems = False
                    lvi.BackColor = ModColorST2
                    lvi = pfunLVBlue(lvi, 0, "2", True)
                End If
                lv.Items.Add(lvi)
            Next
            'EXCELCOLORS************************************************************************************************
            smPopulateExcelWithColorColumnFormats = "A,M,M,R,M,M,R,M,M,R,M,M,R,M,M,R,M,M,R,M,M,R,M,M,R"
            smPopulateExcelWithHeaderColors = " , ,Y,Y,Y,Y,Y,Y,G,G,G,G,G,G,Green,Green,Green,Green,Green,Green,DG,DG,DG,DG,DG,DG"
            bmPopulateExcelWithColorError = True
            bmExcelPopulateIncludeColumnHeaders = True
            imPopulateExcelWithThisManyHeaderRows = 2
            imExcelPopulateFormatStartColumn = 0
            ' The populate runs with these settings and two header rows. Afterwards the shared
            ' settings are returned to their defaults so that later populates are unaffected.
            modFormatExcelFormatAndPopulate(myform, lv)
            smPopulateExcelWithColorColumnFormats = ""
            smPopulateExcelWithHeaderColors = ""
            bmPopulateExcelWithColorError = False
            bmExcelPopulateIncludeColumnHeaders = False
            imPopulateExcelWithThisManyHeaderRows = 1

        Catch ex As Exception
            spopulatemessage = "Error occurred." & smFeed
            spopulatemessage = spopulatemessage & ex.ToString
        End Try

        ' Empty on success or cancel; otherwise "Error occurred." followed by the exception text.
        modFormatExcelCreateListviewFromArray = spopulatemessage
    End Function

    ''' <summary>
    ''' Exports to a delimited text file instead of building a workbook. The arguments are stored in
    ''' module fields and the whole ListView is copied without column filtering. PsubPopulateOnly
    ''' then runs on oThread, on pThread or inline, chosen the same way as in
    ''' modFormatExcelFormatAndPopulate.
    ''' </summary>
    Friend Sub ModFormatExcelPopulateOnly(ByVal MyForm As System.Windows.Forms.Form, ByVal lv As ListView,
                                          ByVal sFileName As String, ByVal bheader As Boolean,
                                          ByVal istartc As Integer, istartr As Integer)
        'get the passed parameters
        bmPopulateExcelWithColorError = False
        sExcelTextFileName = sFileName
        bincludeheader = bheader
        iStartColumn = istartc
        iStartrow = istartr
        Try

            'BEGIN THREAD ***********************************************************
            bIstartedoThread = False
            If ModForm.qfunIsoThreadAlive() = False Then
                bIstartedoThread = True
            End If
            MyListView = New ListView()
            For i As Integer = 0 To lv.Columns.Count - 1
                MyListView.Columns.Add(lv.Columns(i).Clone)
            Next i
            For i As Integer = 0 To lv.Items.Count - 1
                MyListView.Items.Add(lv.Items(i).Clone)
            Next i

            If bIstartedoThread = True Then
                MyThreadForm = MyForm
                oThread = New Threading.Thread(AddressOf ModPopulateOnlyExceloThreadStart)
                'start thread 
                ModForm.qsubPBarStartoThread(MyThreadForm, "Populate Excel")
            Else
                MyThreadForm = MyForm
                If ModForm.qfunIspThreadAlive() = False Then
                    pThread = New Threading.Thread(AddressOf ModPopulateOnlyExcelpThreadStart)
                    'start thread 
                    ModForm.qsubPBarStartpThread(MyThreadForm, "Populate Excel")
                Else
                    'call the normal excel populate
                    PsubPopulateOnly()
                End If
            End If

        Catch ex As Exception
            bmPopulateExcelWithColorError = True
        Finally
            'clear listview
            MyListView = New ListView()
        End Try
    End Sub
    ''' <summary>
    ''' Thread entry for the text export on oThread, with the same progress and error handling as
    ''' ModFormatExceloThreadStart.
    ''' </summary>
    Private Sub ModPopulateOnlyExceloThreadStart()
        Try
            ModForm.qsubPBarBeginoThread(MyThreadForm)
            imError = 0
            bmCancelPBar = False
            PsubPopulateOnly()
            ModForm.qsubPBarEndoThread()
        Catch ex As Exception
            ModForm.qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmPopulateExcelWithColorError = True
            Exit Sub
        End Try
        imError = 0
    End Sub
    ''' <summary>
    ''' Same as ModPopulateOnlyExceloThreadStart, but on pThread with the pThread progress helpers.
    ''' </summary>
    Private Sub ModPopulateOnlyExcelpThreadStart()
        Try
            ModForm.qsubPBarBeginpThread(MyThreadForm)
            imError = 0
            bmCancelPBar = False
            PsubPopulateOnly()
            ModForm.qsubPBarEndpThread()
        Catch ex As Exception
            ModForm.qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmPopulateExcelWithColorError = True
            Exit Sub
        End Try
        imError = 0
    End Sub
    ''' <summary>
    ''' Builds one cmChar-delimited line per row into arlist, starting at iStartColumn and
    ''' iStartrow. It then saves the list to sExcelTextFileName and opens the file with Excel.
    ''' </summary>
    Private Sub PsubPopulateOnly()
        'export the id's as text since they may contain leading 0s
        'so don't let excel strip 'em

        Dim e As Double = MyListView.Columns.Count * (MyListView.Items.Count + 1)
        bmAllowPBarToCancel = True

        ModForm.qsubPBar(-1, MyListView.Items.Count, "Reading " & Format(MyListView.Items.Count + 1, "#,##0") & " rows, exporting " & Format(e, "#,##0") & " cells ....")
        Dim s As String = ""

        Dim slineout As String = "", arlist As New ArrayList, icolumn As Integer = 0
        If bincludeheader = True Then
            Dim sheader As String = ""
            ' The last column is left out when its title is blank. A separator follows every
            ' column except the last index, so titles "ID","Name","" with start column 0 give
            ' "'ID", a separator, "Name" and another separator.
            If MyListView.Columns.Count > 0 Then
                For icolumn = iStartColumn To MyListView.Columns.Count - 1
                    If icolumn = MyListView.Columns.Count - 1 And MyListView.Columns(MyListView.Columns.Count - 1).Text = "" Then

                    Else
                        Dim sstr As String = MyListView.Columns(icolumn).Text
                        If icolumn = iStartColumn Then
                            Try
                                If Len(sstr) > 1 Then
                                    If UCase(sstr).Substring(0, 2) = "ID" Then
                                        sstr = "'" & sstr
                                    End If
                                End If
                            Catch
                            End Try
                        End If
                        sheader = sheader & sstr
                        If icolumn <> MyListView.Columns.Count - 1 Then sheader = sheader & cmChar
                    End If
                Next
                arlist.Add(sheader)
            End If
        End If
        Dim irow As Integer = 0, istrcol As Integer = 0
        For irow = iStartrow To MyListView.Items.Count - 1
            ' Progress and cancel are checked every 25th row. A cancel stops the loop and skips
            ' saving.
            If (irow + 1) Mod 25 = 0 Then
                ModForm.qsubPBar(irow + 1, 0, " ")
                If bmCancelPBar = True Then
                    Exit For
                End If
            End If
            Try
                ' Without a header line, the first exported row's ID-like start cell gets the
                ' apostrophe instead. This changes only the working copy.
                If bincludeheader = False And irow = iStartrow Then
                    Dim sid As String = MyListView.Items(irow).SubItems(iStartColumn).Text.Replace(smdiamond, "")
                    If Len(sid) > 1 Then
                        If UCase(sid.Substring(0, 2)) = "ID" Then
                            MyListView.Items(irow).SubItems(iStartColumn).Text = "'" & sid
                        End If
                    End If

                End If
            Catch ex As Exception

            End Try
            ' A row with no subitem at iStartColumn still adds an empty line, keeping one line per
            ' row. In other rows, each later field has smdiamond replaced with ">", while the
            ' first field is used as is.
            If MyListView.Items(irow).SubItems.Count > iStartColumn Then
                Dim srow As String = MyListView.Items(irow).SubItems(iStartColumn).Text
                For istrcol = iStartColumn + 1 To MyListView.Items(irow).SubItems.Count - 1
                    Try
                        srow = srow & cmChar & MyListView.Items(irow).SubItems(istrcol).Text.Replace(smdiamond, ">")
                    Catch ex As Exception
                        Dim exs As String = ex.ToString
                    End Try
                Next
                arlist.Add(srow)
            Else
                arlist.Add("")
            End If
        Next
        ' With more than one company, the company's samCompanies entry is appended as the final
        ' line. Errors there are ignored.
        If imCompanyCount > 1 Then
            Try
                arlist.Add(samCompanies(imCompanyNumber, 4))
            Catch ex As Exception

            End Try

        End If
        If bmCancelPBar = False AndAlso s = "" Then
            ' An empty export still writes a file, containing the line "Nothing was copied".
            If arlist.Count = 0 Then
                arlist.Add("Nothing was copied")
            End If
            Try
                ' A failure to save or open the file shows a message through ModForm.qsubOK rather
                ' than setting the error flag.
                modDatasubSaveAnyFileNew(sExcelTextFileName, "Excel populate", arlist, True)
                ModForm.qsubShell(sExcelTextFileName, "Excel", True)
            Catch
                ModForm.qsubOK("Unable to open Excel", "Error during export process")

            End Try

        End If
        ModForm.qsubPBar(MyListView.Items.Count + 1, 0, " ")

    End Sub

    ''' <summary>
    ''' Returns fixed help text telling the user how to chart populated data, with the button name
    ''' in double quotes.
    ''' </summary>
    Friend Function ModFunHowToGraphInExcel() As String
        Return "Graphs: Click icon " & Chr(34) & "Populate Excel" _
            & Chr(34) & ", highlight 2 sets of cells, " _
            & "click Insert, Graph"
    End Function

    ''' <summary>
    ''' Same check as TestIfTheyHaveExcel, except that the instance is released only when creation
    ''' succeeds. If the constructor throws, the result stays False.
    ''' </summary>
    Friend Function modfunDoesExcelExist() As Boolean
        Dim bOK As Boolean = False
        Try
            xlapp = New Excel.Application
            If xlapp Is Nothing Then
                modfunDoesExcelExist = False
                Exit Function
            Else
                bOK = True
                releaseObject(xlapp)
            End If
        Catch
        End Try
        modfunDoesExcelExist = bOK
    End Function

End Module
