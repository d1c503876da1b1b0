' Writes a fixed-layout retro schedule worksheet to Excel, saves it and then opens the saved file
' for the user. modExcelVALREREL141 labels five header rows from comma-separated strings and from
' the record fields samrecord(6) and samrecord(30). It then copies one row per period from the
' shared dRetroArray, taking first-column labels from alExcelColumn1 and using column 0 of each
' period as a row-type flag. The workbook lives in the shared smxlapp, smxlWorkBook and
' smxlWorkSheet variables, which are released on the normal, cancel and error paths. Errors come
' back as a two-line ArrayList, and an empty list is returned on success, on cancel and when the
' target file is busy.
Imports Microsoft.Office.Interop

Partial Module ModExcelFormulas


    ''' <summary>
    ''' Needs dRetroArray filled before the call: row 0 holds the opening rate and book values, rows
    ''' 1 onward hold one period each, and the last period row has 9999 in column 0. alExcelColumn1
    ''' needs one label per period. sParOrPrincipal, iRetroViewWhichSchedule and sImportMonth are
    ''' not read here, and sCalendarMonth only labels cell M3.
    ''' </summary>
    Friend Function modExcelVALREREL141(ByVal samrecord() As String, ByVal sParOrPrincipal As String,
                             ByVal iRetroViewWhichSchedule As Integer, ByVal sImportMonth As String,
                             ByVal sCalendarMonth As String) As ArrayList

        ' Stays empty unless an error path replaces it.
        Dim alErrorReport As New ArrayList
        Dim salPathfilePartial As String = ""
        salPathfilePartial = "BELTERA-PopulateExcel.xlsx"
        ' Output always goes to the same file name in the user folder, so each run replaces the
        ' previous workbook.
        Dim smRetPathFile As String = moddata.modfungetVALRERELUserFolderpath() & salPathfilePartial

        ' A busy target file returns the still-empty list, so the caller sees the same result as a
        ' success and nothing is written.
        If moddata.moddatafunIsFileBusy(smRetPathFile) = True Then
            Return alErrorReport
        End If

        modExcelCloseVariables()
        Dim imLoopNUm As Integer = 0
        ' Single pass, so the counter is still 1 when the outer Catch tests it.
        For imLoopNUm = 1 To 1


            Try

                ' Excel is started only when no application object is held, and a failed start
                ' returns at once with a two-line error.
                If smxlapp Is Nothing Then
                    If modfunExcelOpenExcel() = False Then
                        alErrorReport = New ArrayList
                        alErrorReport.Add("Excel interface error" & moddata.smFeed)
                        alErrorReport.Add("Could not create an Excel worksheet during initial setup")
                        Return alErrorReport
                    End If
                End If

                'Format the Schedule and Total rows
                moddata.ModForm.qsubPBar(-1, UBound(dRetroArray, 1) + 10,
                                 "Formatting " & UBound(dRetroArray, 1) & " Schedule and Total rows prior to opening Excel")

                ' Header and total rows share this form label's back color, so changing that label
                ' restyles the sheet.
                Dim LabelPopulateExcelColumnColor As Color =
                    ModColor.FColors.LabelPopulateExcelColumnColor.BackColor

                ' Light gray fill for rows flagged 1; the rose fill below marks column M on those
                ' same rows.
                Dim testColor As Color = System.Drawing.Color.FromArgb(230, 230, 230)

                Dim testColor2 As Color = System.Drawing.Color.FromArgb(230, 184, 183)

                Try
                    Dim sCol As Excel.Range
                    Dim Col As Integer
                    Dim row As Integer
                    Dim iTotalCols As Integer

                    Dim i As Integer

                    Col = 1
                    row = 1
                    iTotalCols = 16

                    With smxlWorkSheet
                        '-------ROW 1
                        row = 1
                        Dim sArrFormat() As String

                        ' Each header string must split into at least 16 entries, one per column A
                        ' to P. An entry of "|" writes an empty cell, and a short string would
                        ' raise an index error caught by the inner Catch.
                        sArrFormat = Split("Pool: ABC Servicer #2345,B=Payment,C=PriorF*Prior I,D=E-C,E=PriorH*B4,F,G=Prior G-D,H=F-G,Earnings,CPR,Prior F - F,Column D,Actual Amount Posted,L - M,Running,Remaining", ",", -1, CompareMethod.Text)
                        For i = 1 To iTotalCols
                            If Trim(sArrFormat(i - 1)) <> "|" Then
                                .Cells(row, i) = Trim(sArrFormat(i - 1))
                            Else
                                .Cells(row, i) = ""
                            End If
                        Next

                        ' Column A of row 1 is overwritten with the record identifier, so the pool
                        ' text from the split never stays there.
                        .Cells(row, 1) = "Record: " & samrecord(30)
                        ' Flag "E" in samrecord(6) switches the D and H labels here, and the D and
                        ' G labels in row 3, to their expense form.
                        If samrecord(6) = "E" Then
                            .Cells(row, 4) = "D=C-E"
                            .Cells(row, 8) = "H=F+G"
                        End If

                        '-------ROW 2
                        row = row + 1
                        sArrFormat = Split("Payments,C + K,|,|,|,CPR SMM,|,|,Rate,Rate,Principal,Monthly,Each Month or,Adjustment,Column N,Months", ",", -1, CompareMethod.Text)

                        For i = 1 To iTotalCols
                            If Trim(sArrFormat(i - 1)) <> "|" Then
                                .Cells(row, i) = Trim(sArrFormat(i - 1))
                            Else
                                .Cells(row, i) = ""
                            End If
                        Next

                        '-------ROW 3
                        row = row + 1
                        sArrFormat = Split("|,IRR Rate in B4,Interest at,Income,Interest at,Principal,Income,Book Value,|,|,Reduction,Recognition,For Apr 2022,|,Adjustments,|", ",", -1, CompareMethod.Text)

                        For i = 1 To iTotalCols
                            If Trim(sArrFormat(i - 1)) <> "|" Then
                                .Cells(row, i) = Trim(sArrFormat(i - 1))
                            Else
                                .Cells(row, i) = ""
                            End If
                        Next

                        If samrecord(6) = "E" Then
                            .Cells(row, 4) = "Expense"
                            .Cells(row, 7) = "Expense"
                        End If

                        ' M3 replaces the fixed month text from the split with the month taken
                        ' from sCalendarMonth.
                        .Cells(row, 13) = "For " & modfunMonthYearDateShort(sCalendarMonth)

                        '-------ROW 4
                        row = row + 1
                        sArrFormat = Split("|,, Prior I,Amortization,Effective rate,Balance,Balance,NPV,|,|,|,|,M = L + Prior O,|,|,|", ",", -1, CompareMethod.Text)

                        For i = 1 To iTotalCols
                            If Trim(sArrFormat(i - 1)) <> "|" Then
                                .Cells(row, i) = Trim(sArrFormat(i - 1))
                            Else
                                .Cells(row, i) = ""
                            End If
                        Next

                        ' B4 holds a rate stored as a percentage figure: 7.25 becomes 0.0725,
                        ' shown as 7.25000% by the format set after the header loop.
                        .Cells(row, 2) = dRetroArray(0, 0) / 100

                        'NPV 0 Initial Book Values

                        '-------ROW 5
                        row = row + 1

                        ' Row 5 is the period-0 opening line, and dRetroArray index n lands in
                        ' column n+1. So indexes 5, 6 and 7 fill F, G and H, and index 15 fills P,
                        ' matching the layout of the period rows.
                        .Cells(row, 6) = dRetroArray(0, 5)
                        .Cells(row, 7) = dRetroArray(0, 6)
                        .Cells(row, 8) = dRetroArray(0, 7)
                        .Cells(row, 9) = ""
                        .Cells(row, 10) = ""
                        .Cells(row, 16) = dRetroArray(0, 15)

                        'Row format for the header rows
                        Dim LR1 As Integer = 1
                        Dim LR2 As Integer = row
                        ' Header rows 1 to 5 share fill, centring, thin borders and bold. Only row
                        ' 5 holds numbers, so only row 5 gets the accounting format.
                        For LR1 = 1 To LR2
                            sCol = smxlWorkSheet.Range("A" & LR1, "P" & LR1)
                            If LR1 = 5 Then
                                sCol.NumberFormat = "#,##0.00_);(#,##0.00)"
                            End If


                            sCol.Interior.Color = LabelPopulateExcelColumnColor
                            sCol.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            sCol.Borders.LineStyle = Excel.XlLineStyle.xlContinuous
                            sCol.Borders.Color = System.Drawing.Color.Black
                            sCol.Borders.Weight = Excel.XlBorderWeight.xlThin
                            sCol.Font.Bold = True
                        Next
                        ' Percent and month formats are set after the header loop so they override
                        ' the row-wide format already applied to row 5.
                        .Cells(4, 2).NumberFormat = "0.00000%"


                        .Cells(5, 9) = dRetroArray(0, 8) / 100
                        .Cells(5, 9).NumberFormat = "0.00000%"
                        .Cells(5, 10) = dRetroArray(0, 9) / 100
                        .Cells(5, 10).NumberFormat = "0.00000%"
                        .Cells(5, 16).NumberFormat = "#0"


                        Col = 1
                        ' One pass per period, with Col as the period index into dRetroArray and
                        ' alExcelColumn1. The loop ends at the 9999 total row or after 999
                        ' periods, whichever comes first.
                        Do Until Col > 999
                            ' Polls for cancel every 5 periods. Cancelling skips notes and save,
                            ' closes without saving and goes straight to the release code.
                            If Col Mod 5 = 0 Then
                                moddata.ModForm.qsubPBar(Col, 0, "") 'use to cancel
                                If bmCancelPBar = True Then
                                    Try
                                        smxlWorkBook.Close(False)
                                        smxlapp.Quit()
                                    Catch
                                    End Try
                                    GoTo CancelPopulate
                                End If
                            End If

                            ' Period n goes to worksheet row n+5, just under the headers.
                            ' alExcelColumn1 is zero-based, so period 1 reads its entry 0.
                            row = 5 + Col
                            .Cells(Col + 5, 1) = CStr(alExcelColumn1(Col - 1))

                            For i = 1 To 15

                                ' Zero values are left blank. Indexes 8 and 9 are rates divided by
                                ' 100 for percent display, and index 15 is a month count with no
                                ' decimals. The rest are amounts with two decimals; for example,
                                ' index 3 holding 1234.5 writes 1,234.50 in column D.
                                If dRetroArray(Col, i) <> 0 Then
                                    If i = 8 Or i = 9 Then
                                        .Cells(row, i + 1) = dRetroArray(Col, i) / 100 'dec to perc
                                    ElseIf i = 15 Then 'months
                                        .Cells(row, i + 1) = Format(dRetroArray(Col, i), "#0")
                                    Else
                                        .Cells(row, i + 1) = Format(dRetroArray(Col, i), "#,##0.00")
                                    End If
                                Else
                                    .Cells(row, i + 1) = ""
                                End If
                            Next

                            sCol = smxlWorkSheet.Range("A" & row, "P" & row)
                            sCol.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            sCol.NumberFormat = "#,##0.00_);(#,##0.00)"

                            ' I, J and P override the row-wide amount format set just above.
                            .Cells(row, 9).NumberFormat = "0.00000%"
                            .Cells(row, 10).NumberFormat = "0.00000%"
                            .Cells(row, 16).NumberFormat = "#0"

                            ' Column 0 of each period is a row-type flag. A value of 1 shades the
                            ' row gray and highlights column M, and 2 adds a history note in
                            ' column Q. A value of 9999 marks the total row, which gets header
                            ' styling and ends the loop.
                            If dRetroArray(Col, 0) = 1 Then

                                sCol.Interior.Color = testColor

                                .Cells(row, 13).interior.color = testColor2


                                .Cells(row, 13).Borders.LineStyle = Excel.XlLineStyle.xlContinuous
                                .Cells(row, 13).Borders.Color = System.Drawing.Color.Black
                                .Cells(row, 13).Borders.Weight = Excel.XlBorderWeight.xlThin
                                .Cells(row, 13).Font.Bold = True


                            End If
                            If dRetroArray(Col, 0) = 2 Then
                                .Cells(row, iTotalCols + 1).value = "I, J & M are from History"
                            End If
                            If dRetroArray(Col, 0) = 9999 Then
                                sCol = smxlWorkSheet.Range("A" & row, "P" & row)

                                sCol.Interior.Color = LabelPopulateExcelColumnColor
                                sCol.Borders.LineStyle = Excel.XlLineStyle.xlContinuous
                                sCol.Borders.Color = System.Drawing.Color.Black
                                sCol.Borders.Weight = Excel.XlBorderWeight.xlThin
                                sCol.Font.Bold = True

                                Exit Do
                            End If
                            Col = Col + 1
                        Loop


                        ' Notes go in column Q, beside the header rows and outside the A to P
                        ' formatted range.
                        .Cells(3, iTotalCols + 1).value = "IRR = (-H5 and column B Payments) * 12"
                        .Cells(4, iTotalCols + 1).value = "Column F reductions = Prior Principal + ((PMT + Column C)) - Prior Principal at CPR SMM rate)"


                        'release the excelcolumn1 text variable and recreate it
                        alExcelColumn1 = New ArrayList

                        'freeze the header rows of the workbook
                        Try
                            ' Freezes panes below row 5 so the headers stay visible while
                            ' scrolling. A failure here is ignored and the sheet is still saved.
                            smxlapp.ActiveWindow.SplitRow = 5
                            smxlapp.ActiveWindow.SplitColumn = 0
                            smxlapp.ActiveWindow.FreezePanes = True
                        Catch ex As Exception
                        End Try

                        ' AutoFit runs last so column widths take in the Q notes and every period
                        ' row.
                        .Columns.AutoFit()
                    End With

                    Dim misValue As Object = Reflection.Missing.Value
                    ' Any earlier copy is deleted first so SaveAs does not meet an existing file
                    ' at that path.
                    moddata.modDataFunDeleteAFileNew(smRetPathFile)
                    ' Saved as .xlsx with exclusive access; the remaining optional arguments are
                    ' passed as Missing.Value so Excel uses its defaults.
                    smxlWorkBook.SaveAs(smRetPathFile, Excel.XlFileFormat.xlOpenXMLWorkbook,
                           misValue, misValue, misValue, misValue, Excel.XlSaveAsAccessMode.xlExclusive,
                           misValue, misValue, misValue, misValue, misValue)

                    ' The workbook is already saved, so closing with SaveChanges False loses
                    ' nothing. A failure here only sets bmPopulateExcelWithColorError, and the run
                    ' still goes on to release and open the file.
                    Try
                        smxlWorkBook.Close(False, misValue, misValue)
                        smxlapp.Quit()
                    Catch ex As Exception
                        bmPopulateExcelWithColorError = True
                        Dim ss As String = ex.ToString
                    End Try

' The cancel poll jumps here, so the COM release runs on both normal and cancelled runs.
CancelPopulate:
                    releaseObject(smxlapp)
                    releaseObject(smxlWorkBook)
                    releaseObject(smxlWorkSheet)
                    modExcelCloseVariables()
                    ' Only an uncancelled run shows the completion message and opens the saved
                    ' file in Excel; a cancelled run skips both.
                    If bmCancelPBar = False Then
                        moddata.ModForm.psubShowPopulateMessage()
                        moddata.ModForm.qsubShell(smRetPathFile, "Excel", True)

                    End If




                Catch ex As Exception
                    ' Close and quit errors are swallowed here so the error list is still
                    ' returned.
                    Try
                        If smxlWorkBook IsNot Nothing Then smxlWorkBook.Close(False)
                        If smxlapp IsNot Nothing Then smxlapp.Quit()
                    Catch
                    End Try
                    modExcelCloseVariables()
                    alErrorReport = New ArrayList
                    alErrorReport.Add("Excel interface error" & moddata.smFeed)
                    alErrorReport.Add("Unable to populate worksheet with data values")
                    Return alErrorReport

                End Try
            Catch ex2 As Exception
                ' Errors raised outside the inner Try, such as during Excel start-up or progress
                ' bar setup, land here, and the message carries the full exception text.
                If imLoopNUm = 1 Then
                    modExcelCloseVariables()
                End If
                alErrorReport = New ArrayList
                alErrorReport.Add("Excel interface error" & moddata.smFeed)
                alErrorReport.Add("Could not call Excel worksheet - Catch of big Try Error" & moddata.smFeed & ex2.ToString)
                Return alErrorReport
            End Try

        Next imLoopNUm
        ' Reached after a normal or cancelled run, with the list still empty.
        Return alErrorReport

    End Function


End Module
