' Fills the module's shared Excel worksheet with the rows passed in and builds a payment schedule
' from row 14 down, using a per-row rate list taken from moddata.samRecord(74). If bDisplay is
' set, it then formats and colours the sheet, saves it over the user-folder copy of
' BELTERA-PopulateExcel.xlsx, closes and releases Excel, and opens the saved file. If bDisplay is
' not set, it reads schedule rows back from the sheet and returns those dated between sBeginDate
' and sEndDate as text lines joined with moddata.cmChar. Excel must already be open in smxlapp,
' smxlWorkBook and smxlWorkSheet, or modfunExcelOpenExcel must be able to open it, before any cell
' is written.
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Reflection

Partial Module ModExcelFormulas

    ''' <summary>
    ''' Returns an ArrayList whose first item is "OK" followed by any extracted schedule lines; on
    ''' any failure it returns a new list whose first item is "Excel interface error" plus smFeed,
    ''' followed by a message and usually the exception text, so callers can tell the two apart by
    ''' the first item.
    ''' </summary>
    Friend Function modExcelVALREREL500Old2018July31(ByVal alIn As ArrayList,
                                                ByVal bDisplay As Boolean,
                                                ByVal sBeginDate As String,
                                                ByVal sEndDate As String) As ArrayList
        'SR021  add new column and put in title of NPV next to IRR (delete sr021-5 and move the colors)
        'SR008  use base amounts to calc
        'SR006  fix calculations by using a different order of operations
        'SR100  Add color to a grouping of columns
        Dim y As Integer
        Dim AL As Integer
        ' Holds the success result as well as errors: "OK" is always item 0 and the non-display
        ' branch appends result lines after it.
        Dim alError As New ArrayList
        alError.Add("OK")
        Dim sfNameTest As String = ""
        ' Only the display path writes a file, so only that path checks whether the target
        ' workbook is locked before touching Excel.
        If bDisplay = True Then
            sfNameTest = "BELTERA-PopulateExcel.xlsx"    'sr037 
            sfNameTest = moddata.modfungetVALRERELUserFolderpath() & sfNameTest        'sr037
            If moddata.moddatafunIsFileBusy(sfNameTest) Then
                alError = New ArrayList()
                alError.Add("Excel interface error" & moddata.smFeed)
                alError.Add("Populate Excel file is busy")
                Return alError
            End If
        End If
        ' m is the last column (22) that the display loop walks and the right edge of the full-row
        ' ranges built with modfunGetSSColumn(m).
        Dim m As Integer = 22
        Dim iStep As Integer = 0
        Dim d As Integer
        Dim sTextright As String
        Dim cr As Color
        ' iStep is set to 1 before the Try and never changed, so the outer Catch always runs
        ' modExcelCloseVariables.
        iStep = 1
        Try
            If smxlapp Is Nothing Then    ' excel has not been instantiated
                If Not modfunExcelOpenExcel() Then
                    alError = New ArrayList
                    alError.Add("Excel interface error" & moddata.smFeed)
                    alError.Add("Could not create an Excel worksheet")
                    Return alError
                End If
            End If
            Dim i As Integer = 0
            Dim j As Integer = 0
            Dim sRate() As String
            ' Item 0 of alIn and field 0 of each split row are skipped, so field j of item i lands
            ' in cell (row i, column j) and sheet rows line up with list positions.
            For i = 1 To alIn.Count - 1
                Dim dt() As String = Split(alIn(i), moddata.smdot, -1, CompareMethod.Text)
                For j = 1 To UBound(dt)
                    Try
                        If VB.Trim(dt(j)) = "" Then
                            ' Empty fields in rows 9 to 12 are written as a single space rather
                            ' than left empty.
                            If i >= 9 AndAlso i <= 12 Then
                                dt(j) = " "
                            End If
                        End If
                        smxlWorkSheet.Cells(i, j) = dt(j)
                    Catch ex As Exception
                        Dim sEx As String = ex.ToString
                        Dim st As String = dt(j)
                        alError = New ArrayList
                        alError.Add("Excel interface error" & moddata.smFeed)
                        alError.Add("Could not add data to the Excel worksheet" & moddata.smFeed)
                        alError.Add(sEx & moddata.smFeed)
                        Return alError
                    End Try
                Next
            Next
            ' sRate is indexed from 1 for the first schedule row, so sheet row i uses sRate(i -
            ' 13); row 14 reads sRate(1).
            sRate = Split(moddata.samRecord(74), moddata.smdot, -1, CompareMethod.Text)
            Dim sOtherAmount As String = ""
            Try
                ' For every schedule row through alIn.Count - 2, column M gets the value read from
                ' B7, column N the value from B8, and column O a copy of that row's column G
                ' value.
                For i = 14 To alIn.Count - 2
                    sOtherAmount = smxlWorkSheet.UsedRange.Cells(7, 2).value.ToString
                    smxlWorkSheet.Cells(i, 13) = sOtherAmount
                    sOtherAmount = smxlWorkSheet.UsedRange.Cells(8, 2).value.ToString
                    smxlWorkSheet.Cells(i, 14) = sOtherAmount
                    sOtherAmount = smxlWorkSheet.UsedRange.Cells(i, 7).value.ToString
                    smxlWorkSheet.Cells(i, 15) = sOtherAmount
                Next
                Dim s As Integer
                ' Stops one row short of the loop above; row alIn.Count - 2 gets no D, H, J, P, Q
                ' or S entries here, and the display loop later sets its S to "0.00" and its R
                ' from G.
                For i = 14 To alIn.Count - 3
                    Dim dInterest As Double = 0
                    Dim ss As String = VB.Format(i, "0")
                    Dim sBeginning As String = VB.Format(i - 1, "0") 'sr016 
                    ' dInterest starts from column O (the copied G value) and has the row's Q
                    ' amount added to it; the sum goes into column R.
                    dInterest = smxlWorkSheet.Cells(i, 15).value.ToString
                    ' The string from sRate is compared with the number 0 through VB's implicit
                    ' conversion, so a rate field that cannot be read as a number makes this raise
                    ' and return the SCHEDULE error.
                    If sRate(i - 13) <> 0 Then
                        smxlWorkSheet.Cells(i, 4) = sRate(i - 13)  'sr008
                        ' For row 20 this writes =ROUND(J20-J19+D20,2): the change in column J
                        ' from the row above plus this row's rate amount, rounded to cents.
                        smxlWorkSheet.Cells(i, 8) = "=ROUND(J" & VB.Format(i, "#") & "-J" & VB.Format(i - 1, "#") & "+D" & VB.Format(i, "#") & ",2)"   'sr008
                        s = i + 1
                        ' With alIn.Count = 40, row 20 gets =NPV($B$8,D21:D38), the present value
                        ' of the column D amounts of all later schedule rows at the rate held in
                        ' B8.
                        smxlWorkSheet.Cells(i, 10) = "=NPV($B$8,D" & VB.Format(s, "#") & ":D" & VB.Format(alIn.Count - 2, "#") & ")" 'sr021
                        smxlWorkSheet.Cells(i, 16) = "=G" & ss & "-O" & ss    'sr008
                        ' Q is a running total: the previous row's S plus this row's P (G minus
                        ' O).
                        smxlWorkSheet.Cells(i, 17) = "=s" & sBeginning & "+p" & ss  'sr008  'sr016 

                        ' Excel calculates the formula just written; its value is read back and
                        ' the cell is overwritten with that value formatted as text, so Q no
                        ' longer holds a formula.
                        Dim Total As Double = smxlWorkSheet.Cells(i, 17).value.ToString
                        smxlWorkSheet.Cells(i, 17) = VB.Format(Total, "#,##0.00")
                        dInterest = dInterest + Total

                        ' S carries the previous row's S forward, adds P and subtracts Q; row 14
                        ' therefore refers to S13.
                        smxlWorkSheet.Cells(i, 19) = "=S" & sBeginning & "+P" & ss & "-Q" & ss
                    Else  'sr008
                        ' With a zero rate, D, H and J are left untouched and Q gets the row's own
                        ' P value (G minus O) rather than a running total.
                        smxlWorkSheet.Cells(i, 19) = "=S" & sBeginning & "+P" & ss & "-Q" & ss
                        smxlWorkSheet.Cells(i, 16) = "=G" & ss & "-O" & ss
                        dInterest = dInterest + smxlWorkSheet.Cells(i, 16).value.ToString
                        Dim Total As Double = smxlWorkSheet.Cells(i, 16).value.ToString      'SR006
                        smxlWorkSheet.Cells(i, 17) = VB.Format(Total, "#,##0.00")
                    End If
                    ' P is rewritten with the same G minus O formula whichever branch ran.
                    smxlWorkSheet.Cells(i, 16) = "=G" & ss & "-O" & ss
                    smxlWorkSheet.Cells(i, 18) = VB.Format(dInterest, "#,##0.00")
                    ' M and N are refreshed from B7 and B8 through direct sheet coordinates,
                    ' overwriting the values copied in the first loop.
                    smxlWorkSheet.Cells(i, 13) = smxlWorkSheet.Cells(7, 2).value.ToString        'sr008
                    smxlWorkSheet.Cells(i, 14) = smxlWorkSheet.Cells(8, 2).value.ToString   'sr008
                Next
            Catch ex As Exception
                Dim sEx As String = ex.ToString
                alError = New ArrayList
                alError.Add("Excel interface error" & moddata.smFeed)
                alError.Add("Could not add SCHEDULE data to the Excel worksheet" & moddata.smFeed)  'srNEXBK
                alError.Add(sEx & moddata.smFeed)
                Return alError
            End Try
            Dim si As String = ""
            Dim sLeft As String = ""
            If bDisplay Then
                Dim sMod As String() = Split(moddata.samRecord(73), moddata.smdot, -1, CompareMethod.Text)
                Dim iNDec As Integer = CInt(moddata.samRecord(72))
                smxlWorkSheet.Columns.AutoFit()
                For AL = 1 To alIn.Count - 1
                    For d = 1 To m
                        ' On the final schedule row (alIn.Count - 2), S is forced to "0.00" and R
                        ' takes the row's column G, before any formatting is applied.
                        If AL = alIn.Count - 2 Then
                            If d = 19 Then
                                smxlWorkSheet.UsedRange.Cells(AL, d) = "0.00"
                            End If
                            If d = 18 Then
                                smxlWorkSheet.UsedRange.Cells(AL, d) = smxlWorkSheet.UsedRange.Cells(AL, 7)
                            End If
                        End If
                        Try
                            If bDisplay = True Then
                                cr = Color.Orange 'sr20120515

                                'sr100
                                If d < 14 Then
                                    Select Case AL
                                        Case 5, 6, 7, 8
                                            If d = 2 Or d = 4 Then
                                                smxlWorkSheet.UsedRange.Cells(AL, d).NumberFormat = "0.00000%"
                                            End If
                                        Case 9, 10, 11, 12, 13
                                            ' The column A pass over rows 9 to 13 shades and
                                            ' right-aligns the whole row from A to column m at
                                            ' once; only D11 is coloured orange on top of that.
                                            If d = 1 Then
                                                si = "a" & VB.Format(AL, "0")
                                                sLeft = VB.LCase(moddata.modfunGetSSColumn(m))
                                                sLeft = sLeft & VB.Format(AL, "0")
                                                With smxlWorkSheet.Range(si, sLeft)
                                                    .Interior.Color = Color.LightSteelBlue
                                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                                                End With
                                            End If
                                            If AL = 11 And d = 4 Then
                                                smxlWorkSheet.UsedRange.Cells(AL, 4).Interior.Color = cr
                                            End If

                                    End Select
                                End If

                                If d = 1 Then
                                    smxlWorkSheet.UsedRange.Cells(AL, d).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft 'alignment_pb 'sr001
                                End If

                                ' From row 13 down, particular column values serve as once-per-row
                                ' triggers: d = 2 formats ranges B:L and O through column m, d =
                                ' 11 colours the rate cells, and d = 13 and 14 format M and N.
                                If AL > 12 And d > 1 Then
                                    Select Case d
                                        Case 2
                                            si = "b" & VB.Format(AL, "0")
                                            sLeft = "l" & VB.Format(AL, "0")
                                            With smxlWorkSheet.Range(si, sLeft)   'sr20120515  fix
                                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight 'align_pr
                                                .NumberFormat = "#,##0.00_);($#,##0.00)"
                                            End With
                                            si = "o" & VB.Format(AL, "0")
                                            sLeft = VB.LCase(moddata.modfunGetSSColumn(m))
                                            sLeft = sLeft & VB.Format(AL, "0")
                                            With smxlWorkSheet.Range(si, sLeft)   'sr20120515  fix
                                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight 'align_pr
                                                .NumberFormat = "#,##0.00_);($#,##0.00)"
                                            End With

                                            'sr20111209 add background for alternating row
                                            If AL Mod 2 = 0 Then
                                                si = "a" & VB.Format(AL, "0")
                                                sLeft = VB.LCase(moddata.modfunGetSSColumn(m))
                                                sLeft = sLeft & VB.Format(AL, "0")
                                                smxlWorkSheet.Range(si, sLeft).Interior.Color = RGB(230, 230, 230)
                                            End If

                                        ' When a row has a nonzero rate, its D, H, J and S cells
                                        ' are coloured orange; the final row alIn.Count - 2 is
                                        ' excluded because it has no sRate entry used above.
                                        Case 11
                                            If AL < alIn.Count - 2 Then
                                                If sRate(AL - 13) <> 0 Then
                                                    smxlWorkSheet.UsedRange.Cells(AL, 4).Interior.Color = cr
                                                    smxlWorkSheet.UsedRange.Cells(AL, 8).Interior.Color = cr
                                                    smxlWorkSheet.UsedRange.Cells(AL, 10).Interior.Color = cr 'sr021
                                                    smxlWorkSheet.UsedRange.Cells(AL, 19).Interior.Color = cr
                                                End If
                                            End If
                                        ' M and N show as five-decimal percentages on every row
                                        ' before alIn.Count - 1, and are coloured orange only
                                        ' where the row's rate is nonzero.
                                        Case 13, 14
                                            If AL < alIn.Count - 1 Then
                                                smxlWorkSheet.UsedRange.Cells(AL, d).NumberFormat = "0.00000%"
                                                If AL < alIn.Count - 2 AndAlso sRate(AL - 13) <> 0 Then  'sr015 add second criterion
                                                    smxlWorkSheet.UsedRange.Cells(AL, d).Interior.Color = cr
                                                End If
                                            End If
                                    End Select
                                End If
                            End If
                        Catch ex As Exception
                            Dim sEx As String = ex.ToString
                            alError = New ArrayList
                            alError.Add("Excel interface error" & moddata.smFeed)
                            alError.Add("Could not read data from the Excel worksheet" & moddata.smFeed)
                            alError.Add(sEx & moddata.smFeed)
                            Return alError
                        End Try
                    Next
                Next
                Dim missing As Object = System.Reflection.Missing.Value
                ' Any existing file at the target path is deleted first so SaveAs writes a fresh
                ' .xlsx in exclusive mode.
                moddata.modDataFunDeleteAFileNew(sfNameTest)
                smxlWorkBook.SaveAs(sfNameTest, Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook, missing, missing, missing, missing, Microsoft.Office.Interop.Excel.XlSaveAsAccessMode.xlExclusive, missing, missing, missing, missing, missing)
                Try
                    ' Closes without saving again, since SaveAs has already written the workbook;
                    ' a failure here or in Quit only sets bmPopulateExcelWithColorError and does
                    ' not stop the function.
                    smxlWorkBook.Close(False, missing, missing)
                    smxlapp.Quit()
                Catch ex As Exception
                    ModFormatExcel.bmPopulateExcelWithColorError = True
                    sTextright = ex.ToString
                End Try
                ' The application, workbook and sheet COM objects are released once the file is
                ' saved, so the saved file is then opened in a separate Excel instance.
                ModFormatExcel.releaseObject(smxlapp)        'SR15
                ModFormatExcel.releaseObject(smxlWorkBook)   'SR15
                ModFormatExcel.releaseObject(smxlWorkSheet)  'SR15
                moddata.ModForm.qsubShell(sfNameTest, "Excel", True)

            Else
                Try
                    ' The B7 value is put at the start of every returned line.
                    Dim sblank As String = smxlWorkSheet.UsedRange.Cells(7, 2).value.ToString  'sr023 date row 7
                    Dim sptr As String
                    If moddata.modDateYYMM(moddata.samRecord(3)) > moddata.modDateYYMM(sEndDate) Then
                        sptr = sblank & moddata.cmChar
                        sptr &= "Not started yet" & moddata.cmChar
                        sptr &= "0.00"
                        sptr &= "0.00" & moddata.cmChar
                        sptr &= "0.00" & moddata.cmChar
                        sptr &= "0.00" & moddata.cmChar
                        sptr &= "0.00" & moddata.cmChar
                        sptr &= "0.00" & moddata.cmChar
                        sptr &= "0.00" & moddata.cmChar
                        sptr &= "0.00" & moddata.cmChar
                        sptr &= smxlWorkSheet.UsedRange.Cells(13, 9).value.ToString & moddata.cmChar
                        sptr &= smxlWorkSheet.UsedRange.Cells(13, 10).value.ToString & moddata.cmChar
                        sptr &= smxlWorkSheet.UsedRange.Cells(13, 11).value.ToString & moddata.cmChar
                        sptr &= smxlWorkSheet.UsedRange.Cells(13, 12).value.ToString & moddata.cmChar
                        alError.Add(sptr)
                        Return alError

                    ElseIf moddata.modDateYYMM(moddata.samRecord(22)) <= moddata.modDateYYMM(sBeginDate) Then
                        sptr = sblank & moddata.cmChar
                        sptr &= "Matured" & moddata.cmChar
                        sptr &= "0.00"
                        sptr &= "0.00" & moddata.cmChar
                        sptr &= "0.00" & moddata.cmChar
                        sptr &= "0.00" & moddata.cmChar
                        sptr &= "0.00" & moddata.cmChar
                        sptr &= "0.00" & moddata.cmChar
                        sptr &= "0.00" & moddata.cmChar
                        sptr &= "0.00" & moddata.cmChar
                        sptr &= smxlWorkSheet.UsedRange.Cells(alIn.Count - 2, 9).value.ToString & moddata.cmChar
                        sptr &= smxlWorkSheet.UsedRange.Cells(alIn.Count - 2, 10).value.ToString & moddata.cmChar
                        sptr &= smxlWorkSheet.UsedRange.Cells(alIn.Count - 2, 11).value.ToString & moddata.cmChar
                        sptr &= smxlWorkSheet.UsedRange.Cells(alIn.Count - 2, 12).value.ToString & moddata.cmChar
                        alError.Add(sptr)
                        Return alError
                    End If

                    ' Both range limits are converted once to the modDateYYMM form so each row's
                    ' date can be compared against them directly.
                    sBeginDate = moddata.modDateYYMM(sBeginDate)    '20080809
                    sEndDate = moddata.modDateYYMM(sEndDate)
                    For AL = 14 To alIn.Count - 2
                        ' Column A is expected to hold text like "14 - 1/5/2019": the part after
                        ' the hyphen is split on "/" and rebuilt as "01/05/2019"; a cell without a
                        ' hyphen or three numeric parts raises and returns the error list.
                        Dim dta() As String = Split(smxlWorkSheet.UsedRange.Cells(AL, 1).value.ToString, "-", -1, CompareMethod.Text)
                        Dim dtb() As String = Split(VB.Trim(dta(1)), "/", -1, CompareMethod.Text)
                        dta(1) = VB.Format(CInt(dtb(0)), "00") & "/" & VB.Format(CInt(dtb(1)), "00") & "/" & VB.Format(CInt(dtb(2)), "0000")
                        ' Rows are treated as ascending by date, so the first row past sEndDate
                        ' ends the scan.
                        If moddata.modDateYYMM(VB.Trim(dta(1))) > sEndDate Then
                            Exit For
                        End If
                        If moddata.modDateYYMM(VB.Trim(dta(1))) >= sBeginDate Then
                            If moddata.modDateYYMM(VB.Trim(dta(1))) <= sEndDate Then
                                sLeft = sblank & moddata.cmChar
                                sLeft = sLeft & dta(1) & moddata.cmChar
                                ' Each kept line holds the B7 value, the rebuilt date, columns B
                                ' to L and then column S; a cell that cannot be read adds an empty
                                ' field so later fields keep their positions.
                                For y = 2 To 12
                                    Try
                                        sLeft = sLeft & smxlWorkSheet.UsedRange.Cells(AL, y).value.ToString & moddata.cmChar
                                    Catch
                                        sLeft = sLeft & moddata.cmChar
                                    End Try
                                Next
                                Try
                                    sLeft = sLeft & smxlWorkSheet.UsedRange.Cells(AL, 19).value.ToString & moddata.cmChar
                                Catch
                                    sLeft = sLeft & moddata.cmChar
                                End Try
                                ' Lines are appended after "OK" in the order the rows appear, and
                                ' this branch leaves Excel open and the COM objects unreleased.
                                alError.Add(sLeft)
                            End If
                        End If
                    Next
                Catch ex As Exception
                    Dim sEx As String = ex.ToString
                    alError = New ArrayList
                    alError.Add("Excel interface error" & moddata.smFeed)
                    alError.Add("Could not add data to the Excel worksheet" & moddata.smFeed)
                    alError.Add(sEx & moddata.smFeed)
                    Return alError
                End Try
            End If

        Catch ex As Exception
            ' Because iStep is always 1 by now, any failure not caught by an inner handler also
            ' closes the shared Excel variables before the error list is returned.
            If iStep = 1 Then
                modExcelCloseVariables()
            End If
            alError = New ArrayList
            alError.Add("Excel interface error" & moddata.smFeed)
            alError.Add("Could not call Excel worksheet - Catch of big Try Error" & moddata.smFeed & ex.ToString)
            Return alError
        End Try
        ' Reached on the display path and after the date-range scan; the list holds "OK" plus any
        ' lines added.
        Return alError
    End Function

End Module
