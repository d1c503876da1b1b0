' Writes a loan-style monthly schedule from a list of delimited rows into the shared Excel
' worksheet, then adds payment, balance and NPV formulas to it. The payment amounts come from the
' shared record array. With bDisplay set, it formats and colours the sheet, saves it as an .xlsx
' in the user folder, releases the COM objects and opens the file in Excel. Otherwise it reads
' chosen month rows back into delimited strings for the caller. The returned list starts with "OK"
' followed by any result rows; on any failure it is replaced by error text, so callers can test
' element 0.
Partial Module ModExcelFormulas

    'VALREREL500IFP
    'VALREREL500IFP

    Friend Function modExcelVALREREL500(ByVal alIn As ArrayList, bDisplay As Boolean, ByVal sBeginDate As String, ByVal sEndDate As String) As ArrayList
        'alIn , 0 status  1 to 12 Activity  13 posting  14 description 
        'alIn , 15 Activity Date Begining balance for every month 16 Principle Inflow
        'alIn , 17 Interest 18 Capital gain , 19 TransFee 20 NerRote 21 RetFee
        'alIn , 22 wirehouse fee  23 LatePaymentFee   24 FailureTocomply
        'alIn , 25 IAO cost 26 ISC cost 27 Manual FeeRepayment 28 Adjustment 29
        'alIn , 29 Principle Outflow 30 Ending Balance for month
        Dim smHol As String = "OK"
        ' av(0) stays "OK" on success; each error path builds a new list whose first entry is an
        ' error heading instead.
        Dim av As New ArrayList
        av.Add(smHol)
        Dim sFile As String = ""

        ' Only the display path writes a file, so only it checks whether the target workbook is
        ' locked by another process before any Excel work starts.
        If bDisplay Then 'prepor xls
            sFile = "BELTERA-PopulateExcel.xlsx"
            sFile = modfungetVALRERELUserFolderpath() & sFile
            If moddatafunIsFileBusy(sFile) Then
                av = New ArrayList
                av.Add("Excel interface error" & smFeed)
                av.Add("Populate Excel file is busy")
                Return (av)

            End If
        End If


        ' Twenty worksheet columns, A to T, are filled per row; the later formulas and formatting
        ' refer to columns up to T (20).
        Dim iMaxColumn As Integer = 20
        Dim iStep As Integer


        iStep = 1
        Try

            ' The Excel application, workbook and sheet are shared module state; a new instance is
            ' opened only when none exists yet.
            If (smxlapp Is Nothing) Then
                If (Not modfunExcelOpenExcel()) Then
                    av = New ArrayList
                    av.Add("Excel interface error" & smFeed)
                    av.Add("Could not create an Excel worksheet")
                    Return (av)
                End If
            End If
            Dim ic As Integer = 0
            Dim jc As Integer = 0
            ' Row 0 of alIn (the status entry) is skipped, so list index ic lands on worksheet row
            ' ic.
            For ic = 1 To alIn.Count - 1
                Dim sArr() As String
                sArr = Split(alIn(ic), smdot, -1, CompareMethod.Text)  ' delimeter of| make EXCEL put first character in cell A1

                ' Split element 0 is never written, so field jc goes to column jc; a row with
                ' fewer than 21 fields throws here and returns the "Could not add data" error.
                For jc = 1 To iMaxColumn
                    Try
                        If Trim(sArr(jc)) = "" Then
                            ' Blank fields in rows 9 to 12 become a single space rather than an
                            ' empty cell.
                            If ic >= 1 + 8 And ic <= 4 + 8 Then sArr(jc) = " "
                        End If
                        smxlWorkSheet.Cells(ic, jc) = sArr(jc)
                    Catch ex As Exception
                        Dim sError As String = ex.ToString
                        Dim sCell As String = sArr(jc)
                        av = New ArrayList
                        av.Add("Excel interface error" & smFeed)
                        av.Add("Could not add data to the Excel worksheet" & smFeed)
                        av.Add(sError & smFeed)
                        Return (av)
                    End Try
                Next
            Next
            'schedule
            Dim sPostScheduleArr() As String
            ' Element k of the payment list belongs to worksheet row k + 13, so element 1 pairs
            ' with the first month row, 14.
            sPostScheduleArr = Split(samRecord(74), smdot, -1, CompareMethod.Text)
            ' A list shorter than the worksheet's months is read as no payment in the months past it.
            If UBound(sPostScheduleArr) < alIn.Count - 14 Then ReDim Preserve sPostScheduleArr(alIn.Count - 14)
            Dim sStr As String = ""
            Try
                ' For every month row, columns M and N get copies of B7 and B8 and column O gets a
                ' copy of that row's column G, read through UsedRange.
                For ic = 14 To alIn.Count - 2 ' - 2 starting after first header and 2 rows used for header
                    sStr = smxlWorkSheet.UsedRange.Cells(7, 2).value.ToString
                    smxlWorkSheet.Cells(ic, 13) = sStr ' transaction type if any
                    sStr = smxlWorkSheet.UsedRange.Cells(8, 2).value.ToString
                    smxlWorkSheet.Cells(ic, 14) = sStr ' detail 
                    sStr = smxlWorkSheet.UsedRange.Cells(ic, 7).value.ToString
                    smxlWorkSheet.Cells(ic, 15) = sStr '  date  commam date for sorting
                Next

                ' dbTotalBalance holds the value read back from the Q formula; iTotalCount counts
                ' month rows without a payment since the last payment row.
                Dim dbTotalBalance As Double = 0
                Dim iTotalCount As Integer = 0
                ' Stops one row earlier than the copy loop, so the last month row gets none of
                ' these formulas.
                For ic = 14 To alIn.Count - 3 ' - 3 starting after first header and 3 rows used for header
                    Dim iCurrentRow As String = Format(ic, "0") 'get the Beginning balance header ' Example:or The Beginning Balance on 01/2007
                    Dim iLastRow As String = Format(ic - 1, "0") 'get the Beginning balance
                    Dim dbCurrentRow As Double = 0
                    ' Starts the row's running figure from column O, which holds the copied column
                    ' G value; a non-numeric cell throws and ends in the SCHEDULE error.
                    dbCurrentRow = smxlWorkSheet.Cells(ic, 15).value.ToString
                    ' A nonzero list entry marks a payment month; padded entries count as zero.
                    If sPostScheduleArr(ic - 13) <> 0 Then

                        smxlWorkSheet.Cells(ic, 4) = sPostScheduleArr(ic - 13)
                        ' H becomes the change in J from the previous row plus this row's payment,
                        ' rounded to cents; e.g. J15 = 900, J14 = 1000, D15 = 120 gives H15 = 20.
                        smxlWorkSheet.Cells(ic, 8) = "=ROUND(J" & Format(ic, "#") & "-J" & Format(ic - 1, "#") & "+D" & Format(ic, "#") & ",2)"
                        ' J becomes the NPV at rate B8 of the D amounts from the next row down to
                        ' row Count - 2.
                        smxlWorkSheet.Cells(ic, 10) = "=NPV($B$8,D" & Format(ic + 1, "#") & ":D" & Format(alIn.Count - 2, "#") & ")" ' row total  baancing numbers

                        dbTotalBalance = 0

                        ' Q adds the previous row's T to the sum of P over the unpaid rows since
                        ' the last payment plus this row; e.g. payment at row 16, none at 17 to
                        ' 19, payment at 20 gives iTotalCount 3 and SUM(P17:P20).
                        smxlWorkSheet.Cells(ic, 17) = "=T" & iLastRow & "+SUM(P" & Format(ic - iTotalCount, "#") & ":P" & iCurrentRow & ")"
                        ' The formula's computed value is read back at once and added to the row's
                        ' running figure.
                        dbTotalBalance = smxlWorkSheet.Cells(ic, 17).value.ToString
                        dbCurrentRow += dbTotalBalance
                        smxlWorkSheet.Cells(ic, 18) = Format(dbTotalBalance, "#,##0.00")
                        dbTotalBalance = 0
                        ' Resetting the counter starts the next SUM range on the row after this
                        ' payment.
                        iTotalCount = 0
                        smxlWorkSheet.Cells(ic, 20) = "=Q" & iCurrentRow & "-R" & iCurrentRow
                    Else
                        ' Counted so the next payment row's SUM reaches back over this row.
                        iTotalCount += 1
                        dbCurrentRow += smxlWorkSheet.Cells(ic, 16).value.ToString
                        Dim dbBalance As Double = smxlWorkSheet.Cells(ic, 16).value.ToString
                        smxlWorkSheet.Cells(ic, 18) = Format(dbBalance, "#,##0.00")
                        ' On non-payment rows T carries the previous row's T forward less this
                        ' row's R; payment rows use Q - R instead.
                        smxlWorkSheet.Cells(ic, 20) = "=T" & iLastRow & "-R" & iCurrentRow
                    End If

                    ' S shows the running figure: column O plus either the Q result (payment row)
                    ' or P (other rows).
                    smxlWorkSheet.Cells(ic, 19) = Format(dbCurrentRow, "#,##0.00") ' total debit for the row
                    ' Columns M and N are rewritten from B7 and B8 after the formulas are placed.
                    smxlWorkSheet.Cells(ic, 13) = smxlWorkSheet.Cells(7, 2).value.ToString
                    smxlWorkSheet.Cells(ic, 14) = smxlWorkSheet.Cells(8, 2).value.ToString
                Next
            Catch ex As Exception
                Dim sError As String = ex.ToString
                av = New ArrayList
                av.Add("Excel interface error" & smFeed)
                av.Add("Could not add SCHEDULE data to the Excel worksheet" & smFeed)
                av.Add(sError & smFeed)
                Return (av)
            End Try

            Dim smCellA As String = ""
            Dim smCellB As String = ""
            'formating


            If bDisplay Then ' try keeping these changes out of web pages for percision 
                Dim sPostDetailArr() As String
                Dim iStartCol As Integer = CInt(samRecord(72))
                sPostDetailArr = Split(samRecord(73), smdot, -1, CompareMethod.Text)
                ' Walks every cell of the 20 columns and applies formatting by row band and
                ' column; most branches format a whole range, so they repeat for each column of
                ' the row.
                For ic = 1 To alIn.Count - 1
                    For jc = 1 To iMaxColumn
                        Dim btest As Boolean = (ic = alIn.Count And jc = 13)
                        ' In row Count - 2, column S is set to "0.00" and then replaced by that
                        ' row's column G cell.
                        If ic = alIn.Count - 2 Then ' force the dbnull values to 0.00
                            If jc = 19 Then smxlWorkSheet.UsedRange.Cells(ic, jc) = "0.00"
                            If jc = 19 Then smxlWorkSheet.UsedRange.Cells(ic, jc) = smxlWorkSheet.UsedRange.Cells(ic, 7)
                        End If
                        Try
                            If bDisplay Then
                                smxlWorkSheet.Columns.AutoFit()
                                Dim xlColOrange As Color = Color.Orange
                                Dim xlColBlue As Color = Color.FromArgb(CInt(183), CInt(222), CInt(232))

                                ' Rows 5 to 8 and 9 to 12 are header bands and are only styled
                                ' while jc is below 14.
                                If jc < 14 Then  ' numbers
                                    If ic >= 5 And ic <= 8 Then  'json data
                                        If jc = 2 Or jc = 4 Then
                                            smxlWorkSheet.UsedRange.Cells(ic, jc).NumberFormat = "0.00000%"
                                        End If
                                        ' Row 8 columns O to T are cleared, left-aligned and
                                        ' shaded blue, and R8 gets the "Posting Detail" label.
                                        If ic = 8 Then
                                            Dim i16 As Integer = 0
                                            For i16 = 15 To iMaxColumn
                                                smxlWorkSheet.UsedRange.Cells(ic, i16) = "" ' blank out line 8's that is reuied
                                                smxlWorkSheet.UsedRange.Cells(ic, i16).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                                                smxlWorkSheet.UsedRange.Cells(ic, i16).Interior.Color = xlColBlue
                                            Next
                                            smxlWorkSheet.UsedRange.Cells(ic, 18) = "Posting Detail"
                                        End If
                                    ElseIf ic >= 9 And ic <= 12 Then    'posted data
                                        ' Rows 9 to 12 are shaded and right-aligned from column A
                                        ' to the last column in one range call.
                                        If jc = 1 Then  'posting 
                                            smCellA = "a" & Format(ic, "0")
                                            smCellB = LCase(modfunGetSSColumn(iMaxColumn)) ' get last collumn
                                            smCellB = smCellB & Format(ic, "0")
                                            With smxlWorkSheet.Range(smCellA, smCellB)
                                                .Interior.Color = Color.LightSteelBlue
                                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                                            End With
                                        End If
                                        ' D11 is highlighted orange.
                                        If ic = 11 And jc = 4 Then smxlWorkSheet.UsedRange.Cells(ic, 4).Interior.Color = xlColOrange ' principle inflow
                                    End If
                                End If
                                If jc = 1 Then
                                    smxlWorkSheet.UsedRange.Cells(ic, jc).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                                End If
                                ' Month rows start at 14; their formatting is keyed to specific
                                ' columns so each range is set once per row.
                                If ic > 13 And jc > 1 Then ' bad for ship ment and warehouse
                                    Select Case jc
                                        ' Column 2 applies the number format to B:L and O:T of the
                                        ' row and shades even rows grey, giving alternating bands.
                                        Case 2
                                            smCellA = "b" & Format(ic, "0")
                                            smCellB = "l" & Format(ic, "0")
                                            With smxlWorkSheet.Range(smCellA, smCellB)
                                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                                                .NumberFormat = "#,##0.00_);($#,##0.00)"
                                            End With
                                            smCellA = "o" & Format(ic, "0")
                                            smCellB = LCase(modfunGetSSColumn(iMaxColumn)) ' get last collumn
                                            smCellB = smCellB & Format(ic, "0")
                                            With smxlWorkSheet.Range(smCellA, smCellB)
                                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                                                .NumberFormat = "#,##0.00_);($#,##0.00)"
                                            End With
                                            If ic Mod 2 = 0 Then ' odd even row colorer
                                                smCellA = "a" & Format(ic, "0")
                                                smCellB = LCase(modfunGetSSColumn(iMaxColumn)) ' get last collumn
                                                smCellB = smCellB & Format(ic, "0")
                                                smxlWorkSheet.Range(smCellA, smCellB).Interior.Color = RGB(230, 230, 230)
                                            End If
                                        Case 11
                                            ' Payment months get D and S shaded orange; the row
                                            ' limit keeps ic - 13 inside the padded payment list.
                                            If ic < alIn.Count - 2 Then
                                                If sPostScheduleArr(ic - 13) <> 0 Then
                                                    smxlWorkSheet.UsedRange.Cells(ic, 4).Interior.Color = xlColOrange
                                                    smxlWorkSheet.UsedRange.Cells(ic, 19).Interior.Color = xlColOrange
                                                End If
                                            End If
                                        ' M and N get a percentage format and, in payment months,
                                        ' orange shading.
                                        Case 13, 14 'maybe may  collumns must rotate
                                            If ic < alIn.Count - 1 Then
                                                smxlWorkSheet.UsedRange.Cells(ic, jc).NumberFormat = "0.00000%"

                                                If ic < alIn.Count - 2 AndAlso sPostScheduleArr(ic - 13) <> 0 Then
                                                    smxlWorkSheet.UsedRange.Cells(ic, jc).Interior.Color = xlColOrange
                                                End If
                                            End If
                                        ' Column S, the running figure, is always shaded blue on
                                        ' month rows.
                                        Case 19  'total
                                            smxlWorkSheet.UsedRange.Cells(ic, jc).Interior.Color = xlColBlue
                                    End Select
                                End If
                            End If
                        Catch ex As Exception
                            Dim sError As String = ex.ToString
                            av = New ArrayList
                            av.Add("Excel interface error" & smFeed)
                            av.Add("Could not read data from the Excel worksheet" & smFeed)
                            av.Add(sError & smFeed)
                            Return (av)
                        End Try
                    Next
                Next
                Dim ev = Reflection.Missing.Value
                ' Any existing file is deleted first so SaveAs writes the .xlsx without an
                ' overwrite prompt.
                modDataFunDeleteAFileNew(sFile) 'delete the file if it exists
                smxlWorkBook.SaveAs(sFile, Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook, ev, ev, ev, ev, Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlExclusive, ev, ev, ev, ev, ev)
                ' The workbook is closed without saving again and Excel is quit; a failure here
                ' only sets bmPopulateExcelWithColorError and the save and release still go ahead.
                Try
                    smxlWorkBook.Close(False, ev, ev)
                    smxlapp.Quit()
                Catch ex As Exception
                    'happens for ?  Exception releasing COM componentno user is logged in or no document is open
                    bmPopulateExcelWithColorError = True
                    sStr = ex.ToString
                End Try
                ' Releasing the application, workbook and sheet and clearing the module variables
                ' means the next call opens a fresh Excel instance.
                releaseObject(smxlapp) 'needed to release the active x com component
                releaseObject(smxlWorkBook)
                releaseObject(smxlWorkSheet)
                modExcelCloseVariables()

                ' Opens the saved workbook for the user in Excel.
                ModForm.qsubShell(sFile, "Excel", True)


            Else ' is not display files   if just got data values for tickler and values added screen
                Try
                    ' B7 starts every result string.
                    Dim sStartDate As String = smxlWorkSheet.UsedRange.Cells(7, 2).value.ToString
                    If modDateYYMM(samRecord(3)) > modDateYYMM(sEndDate) Then
                        Dim sResult As String = sStartDate & cmChar
                        sResult = sResult & "Not started yet" & cmChar
                        sResult = sResult & "0.00" ' total  
                        sResult = sResult & "0.00" & cmChar
                        sResult = sResult & "0.00" & cmChar
                        sResult = sResult & "0.00" & cmChar
                        sResult = sResult & "0.00" & cmChar
                        sResult = sResult & "0.00" & cmChar
                        sResult = sResult & "0.00" & cmChar
                        sResult = sResult & "0.00" & cmChar
                        sResult = sResult & smxlWorkSheet.UsedRange.Cells(13, 9).value.ToString & cmChar
                        sResult = sResult & smxlWorkSheet.UsedRange.Cells(13, 10).value.ToString & cmChar
                        sResult = sResult & smxlWorkSheet.UsedRange.Cells(13, 11).value.ToString & cmChar
                        sResult = sResult & smxlWorkSheet.UsedRange.Cells(13, 12).value.ToString & cmChar
                        av.Add(sResult)
                        Return (av)
                    End If
                    If modDateYYMM(samRecord(22)) <= modDateYYMM(sBeginDate) Then
                        Dim sResult As String = sStartDate & cmChar
                        sResult = sResult & "Matured" & cmChar
                        sResult = sResult & "0.00" ' total  
                        sResult = sResult & "0.00" & cmChar
                        sResult = sResult & "0.00" & cmChar
                        sResult = sResult & "0.00" & cmChar
                        sResult = sResult & "0.00" & cmChar
                        sResult = sResult & "0.00" & cmChar
                        sResult = sResult & "0.00" & cmChar
                        sResult = sResult & "0.00" & cmChar
                        sResult = sResult & smxlWorkSheet.UsedRange.Cells(alIn.Count - 2, 9).value.ToString & cmChar
                        sResult = sResult & smxlWorkSheet.UsedRange.Cells(alIn.Count - 2, 10).value.ToString & cmChar
                        sResult = sResult & smxlWorkSheet.UsedRange.Cells(alIn.Count - 2, 11).value.ToString & cmChar
                        sResult = sResult & smxlWorkSheet.UsedRange.Cells(alIn.Count - 2, 12).value.ToString & cmChar
                        av.Add(sResult)
                        Return (av)
                    End If
                    ' Both bounds are turned into YYMM values once, so each row's date is compared
                    ' the same way.
                    sBeginDate = modDateYYMM(sBeginDate)
                    sEndDate = modDateYYMM(sEndDate)
                    For ic = 14 To alIn.Count - 2
                        ' Column A is split on "-"; part 1 must hold a m/d/yyyy date, otherwise
                        ' the index or CInt throws and the whole read returns the error list.
                        Dim dbBegBalDate() As String = Split(smxlWorkSheet.UsedRange.Cells(ic, 1).value.ToString, "-", -1, CompareMethod.Text) '  get like 1/1/2018 from Beginning Balance 1/1/2018 position 1 gives the date
                        Dim dateDateStr() As String = Split(Trim(dbBegBalDate(1)), "/", -1, CompareMethod.Text)
                        ' Pads the date to mm/dd/yyyy; e.g. " 1/5/2018" becomes "01/05/2018".
                        dbBegBalDate(1) = Format(CInt(dateDateStr(0)), "00") & "/" & Format(CInt(dateDateStr(1)), "00") & "/" & Format(CInt(dateDateStr(2)), "0000")
                        ' Rows are in date order, so the first month past the end month ends the
                        ' scan.
                        If modDateYYMM(Trim(dbBegBalDate(1))) > sEndDate Then Exit For
                        If modDateYYMM(Trim(dbBegBalDate(1))) >= sBeginDate AndAlso modDateYYMM(Trim(dbBegBalDate(1))) <= sEndDate Then
                            Dim sResult As String = sStartDate & cmChar
                            sResult = sResult & dbBegBalDate(1) & cmChar
                            ' Adds B to L and then S, each followed by cmChar; an unreadable cell
                            ' gives an empty field, so every line keeps the same field count.
                            For jc = 2 To 12
                                Try
                                    sResult = sResult & smxlWorkSheet.UsedRange.Cells(ic, jc).value.ToString & cmChar
                                Catch
                                    sResult = sResult & cmChar
                                End Try

                            Next
                            Try
                                sResult = sResult & smxlWorkSheet.UsedRange.Cells(ic, 19).value.ToString & cmChar
                            Catch
                                sResult = sResult & cmChar

                            End Try

                            av.Add(sResult)
                        End If
                    Next
                Catch ex As Exception
                    Dim sError As String = ex.ToString
                    av = New ArrayList
                    av.Add("Excel interface error" & smFeed)
                    av.Add("Could not add data to the Excel worksheet" & smFeed)
                    av.Add(sError & smFeed)
                    Return (av)
                End Try
            End If

        Catch ex As Exception
            ' iStep is still 1, so an unexpected error clears the shared Excel variables before
            ' the error list is returned.
            If iStep = 1 Then modExcelCloseVariables()
            av = New ArrayList
            av.Add("Excel interface error" & smFeed)
            av.Add("Could not call Excel worksheet - Catch of big Try Error" & smFeed & ex.ToString)
            Return (av)
        End Try
        ' Reached with "OK" followed by any result rows; the display path returns just "OK" after
        ' opening the file.
        Return (av)
    End Function

End Module
