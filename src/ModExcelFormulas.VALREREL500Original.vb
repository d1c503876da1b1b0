' Writes a list of dot-separated lines into the shared Excel worksheet, lays a payment schedule
' with Excel formulas over it, and then either formats, saves and opens the workbook or reads
' selected rows back as text records. Each item of alIn after the first becomes the worksheet row
' of the same index, and each token after the first becomes the column of the same index. The
' schedule comes from moddata.samRecord(74) and covers rows 14 through alIn.Count - 3, with row
' alIn.Count - 2 acting as the total row. The shared smxlapp, smxlWorkBook and smxlWorkSheet
' objects are used throughout; modfunExcelOpenExcel is called first only when smxlapp is Nothing.
' The result starts with OK on success, or is replaced by an error list whose first entry begins
' with Excel interface error.
Option Strict Off
Option Explicit On

Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports system.io.path
Partial Module ModExcelFormulas

    ''' <summary>
    ''' On success the list holds OK and, in non-display mode, one record per reported row with its
    ''' fields joined by moddata.cmChar; on failure it is rebuilt with two or three message lines
    ''' and no OK. sBeginDate and sEndDate are read only in non-display mode, and bDisplay chooses
    ''' between saving and opening the workbook and returning data.
    ''' </summary>
    Friend Function modExcelVALREREL500Original(ByVal alIn As ArrayList, ByVal bDisplay As Boolean, ByVal sBeginDate As String, ByVal sEndDate As String) As ArrayList
        modExcelVALREREL500Original = New ArrayList
        ' Callers can test item 0, because each error return below replaces the whole list, so OK
        ' never sits beside an error message.
        modExcelVALREREL500Original.Add("OK")   ' set message to OK

        Dim asSubLine() As String

        ' Used as the upper column bound of the display loop and, through modfunGetSSColumn, as
        ' the right edge of the shaded and formatted row ranges.
        Dim iNumberOfEmployeeColumns As Integer
        Dim sFile As String
        ' Stays empty when bDisplay is False, since the file is only deleted, saved and opened in
        ' display mode.
        sFile = ""

        ' enter number of employees columns here
        ' this is in addition to name column 1 and employee number column 2 number and beneficiary column 3
        iNumberOfEmployeeColumns = 22

        If bDisplay Then
            sFile = "BELTERA-PopulateExcel.xlsx"    ' constant for now

            ' The folder path and file name are joined by plain concatenation, with no separator
            ' added here.
            sFile = modfungetVALRERELUserFolderpath() & sFile

            ' Checked before Excel is touched, so a file still open elsewhere stops the run before
            ' the old copy is deleted and replaced near the end.
            If moddata.moddatafunIsFileBusy(sFile) Then
                modExcelVALREREL500Original = New ArrayList
                modExcelVALREREL500Original.Add("Excel interface error" & moddata.smFeed)
                modExcelVALREREL500Original.Add("Populate Excel file is busy")   ' error
                Exit Function
            End If
        End If

        Dim iAlInItem As Integer
        Dim iEye As Integer

        Dim iNestLevel As Integer
        iNestLevel = 0    ' for error checking
        ' iNestLevel is 1 on every path into the Try, so the outer Catch always calls
        ' modExcelCloseVariables.
        iNestLevel = 1

        Try
            ' An Excel session already held in smxlapp is reused; only when none exists is a new
            ' one opened, and a failed open ends the function with an error list.
            If smxlapp Is Nothing Then
                If Not modfunExcelOpenExcel() Then
                    modExcelVALREREL500Original = New ArrayList
                    modExcelVALREREL500Original.Add("Excel interface error" & moddata.smFeed)
                    modExcelVALREREL500Original.Add("Could not create an Excel worksheet")   ' error
                    Exit Function
                End If
            End If

            iAlInItem = 0    ' starts with the first of the 113 line items
            iEye = 0    ' index of the number of subgroups

            Dim iColumns As Integer

            ' Item 0 of alIn is skipped and item i lands on worksheet row i, so the row numbers
            ' used below refer to positions in alIn. With 30 items, rows 1 to 29 are filled, the
            ' schedule covers rows 14 to 27 and row 28 is the total row.
            For iAlInItem = 1 To alIn.Count - 1    '10
                ' Token 0 is skipped by the inner loop, so token j goes to column j.
                asSubLine = Split(alIn.Item(iAlInItem), moddata.smDot, -1, CompareMethod.Text)   ' gets tokens into array of strings

                For iColumns = 1 To UBound(asSubLine)
                    Try
                        ' On rows 9 to 12 a blank token is written as a single space; on other
                        ' rows a blank token is written as it is.
                        If Trim(asSubLine(iColumns)) = "" Then
                            Select Case iAlInItem
                                Case 9 To 12
                                    asSubLine(iColumns) = " "
                            End Select
                        End If
                        ' A failure on any one cell ends the whole function with the exception
                        ' text as the third message line; cells already written stay in the
                        ' worksheet.
                        smxlWorkSheet.Cells(iAlInItem, iColumns) = asSubLine(iColumns)

                    Catch ex As Exception
                        Dim ss As String
                        ss = ex.ToString

                        modExcelVALREREL500Original = New ArrayList
                        modExcelVALREREL500Original.Add("Excel interface error" & moddata.smFeed)
                        modExcelVALREREL500Original.Add("Could not add data to the Excel worksheet" & moddata.smFeed)
                        modExcelVALREREL500Original.Add(ss & moddata.smFeed)

                        Exit Function
                    End Try
                Next

            Next

            ' add schedule
            Dim asSchedule() As String
            ' The token for row n is asSchedule(n - 13), so row 14 reads token 1, and token 0 is
            ' read only when row 13 is formatted in display mode. Each token must convert with
            ' CDbl, or the schedule Catch ends the run.
            asSchedule = Split(moddata.samRecord(74), moddata.smDot, -1, CompareMethod.Text)   ' gets tokens into array of strings

            Dim r As String
            r = ""

            Try
                Dim dAmount As Double
                Dim dTotalAmount As Double
                Dim iTotalRow As Integer

                ' For every row from 14 through the total row, columns M and N get the values at
                ' positions (7, 2) and (8, 2) of the used range, counted from its top-left corner,
                ' and column O gets the row's column G. ToString on an empty cell's value raises,
                ' which sends control to the schedule Catch.
                For iAlInItem = 14 To alIn.Count - 2
                    r = smxlWorkSheet.UsedRange.Cells(7, 2).value.ToString
                    smxlWorkSheet.Cells(iAlInItem, 13) = r

                    r = smxlWorkSheet.UsedRange.Cells(8, 2).value.ToString
                    smxlWorkSheet.Cells(iAlInItem, 14) = r

                    r = smxlWorkSheet.UsedRange.Cells(iAlInItem, 7).value.ToString
                    smxlWorkSheet.Cells(iAlInItem, 15) = r
                Next

                dAmount = 0.0
                dTotalAmount = 0.0
                iTotalRow = 14

                ' Stops one row short of the total row, so schedule amounts go to rows 14 through
                ' alIn.Count - 3 and each NPV range below ends at the total row.
                For iAlInItem = 14 To alIn.Count - 3
                    ' Rows whose token is zero keep their imported column D and get no H, J, S, T,
                    ' U or V entries; only columns W, M and N are refreshed for them.
                    If CDbl(asSchedule(iAlInItem - 13)) <> 0.0 Then
                        ' display schedule if bDisplay = True
                        If bDisplay Then
                            For iEye = iTotalRow To iAlInItem
                                For iColumns = 6 To 12  ' color cells to show which are the outer border cells
                                Next
                            Next
                        End If

                        ' The schedule amount replaces column D, which the H and J formulas below
                        ' read.
                        smxlWorkSheet.Cells(iAlInItem, 4) = asSchedule(iAlInItem - 13)

                        ' Column H is the rounded change in column J from the previous row plus
                        ' this row's D; on row 14 it is =ROUND(J14-J13+D14,2), so row 13's J acts
                        ' as the starting value.
                        smxlWorkSheet.Cells(iAlInItem, 8) = "=ROUND(J" & Format(iAlInItem, "#") & "-J" & Format(iAlInItem - 1, "#") & "+D" & Format(iAlInItem, "#") & ",2)"
                        ' Column J is the net present value, at the rate in B8, of every later
                        ' amount down to the total row; with 30 items row 14 gets
                        ' =NPV($B$8,D15:D28), and row 27 covers only D28.
                        smxlWorkSheet.Cells(iAlInItem, 10) = "=NPV($B$8,D" & Format(iAlInItem + 1, "#") & ":D" & Format(alIn.Count - 2, "#") & ")"

                        ' CDbl raises on a non-numeric column R, which ends the run through the
                        ' schedule Catch.
                        dAmount = CDbl(smxlWorkSheet.Cells(iAlInItem, 18).value.ToString)

                        smxlWorkSheet.Cells(iAlInItem, 19) = "=R" & Format(iAlInItem, "#")
                        ' V keeps a running sum of column U from row 14, and it is read back
                        ' before this row's U formula is written, so dTotalAmount reflects the
                        ' sheet as it stands at that moment.
                        smxlWorkSheet.Cells(iAlInItem, 22) = "=SUM(U14:U" & Format(iAlInItem, "#") & ")"
                        dTotalAmount = CDbl(smxlWorkSheet.Cells(iAlInItem, 22).value.ToString)
                        ' Column T is written as a fixed value, not a formula, so it does not
                        ' follow later changes in R or V; with R at 100 and V at 25 it becomes
                        ' 125.00. Column U then takes S minus T.
                        smxlWorkSheet.Cells(iAlInItem, 20) = Format(dAmount + dTotalAmount, "#,##0.00")    ' set value to risk level
                        smxlWorkSheet.Cells(iAlInItem, 21) = "=S" & Format(iAlInItem, "#") & "-T" & Format(iAlInItem, "#")

                        For iEye = iTotalRow To iAlInItem
                            For iColumns = 16 To 19  ' RHS of display
                            Next

                            If bDisplay Then
                                For iColumns = 6 To 12  ' LHS of display
                                Next
                            End If
                        Next
                    End If

                    ' Column W gets column G of the row, for zero and non-zero schedule rows
                    ' alike.
                    smxlWorkSheet.Cells(iAlInItem, 23) = smxlWorkSheet.Cells(iAlInItem, 7)
                    '! save age and date before file is closed because they are needed before file is re-opened
                    smxlWorkSheet.Cells(iAlInItem, 13) = smxlWorkSheet.Cells(7, 2).value.ToString
                    ' These read B7 and B8 of the sheet itself, not positions within the used
                    ' range as the first copy loop does; the two agree when the used range starts
                    ' at A1.
                    smxlWorkSheet.Cells(iAlInItem, 14) = smxlWorkSheet.Cells(8, 2).value.ToString
                Next

                ' format total blank cell
                dAmount = CDbl(smxlWorkSheet.Cells(alIn.Count - 2, 18).value.ToString)
                ' The total row gets only its column R amount formatted into column S; with 30
                ' items that is row 28.
                smxlWorkSheet.Cells(alIn.Count - 2, 19) = Format(dAmount, "#,##0.00")    ' set total value

            Catch ex As Exception
                Dim ss As String
                ss = ex.ToString
                modExcelVALREREL500Original = New ArrayList
                modExcelVALREREL500Original.Add("Excel interface error" & moddata.smFeed)
                modExcelVALREREL500Original.Add("Could not add SCHEDULE data to the Excel worksheet" & moddata.smFeed)
                modExcelVALREREL500Original.Add(ss & moddata.smFeed)

                Exit Function
            End Try

            ' read worksheet and return array
            Dim s1 As String
            Dim s2 As String
            s1 = ""
            s2 = ""

            If bDisplay Then
                Dim asBorder() As String
                asBorder = Split(moddata.samRecord(73), moddata.smDot, -1, CompareMethod.Text)   ' gets tokens into array of strings
                Dim iStPeIdx As Integer
                iStPeIdx = moddata.samRecord(72)

                ' Widths are fitted to the values as written, before the number formats and
                ' shading below are applied.
                smxlWorkSheet.Columns.AutoFit()

                ' Visits every written row and the first 22 columns; most formatting is applied to
                ' a whole range when the row reaches a trigger column.
                For iAlInItem = 1 To alIn.Count - 1    '10
                    For iColumns = 1 To iNumberOfEmployeeColumns
                        ' In display mode the total row's column S becomes 0.00, replacing the
                        ' formatted total written by the schedule step.
                        If iAlInItem = alIn.Count - 2 And iColumns = 19 Then    ' format the last column value since it has to be calculated
                            smxlWorkSheet.UsedRange.Cells(iAlInItem, iColumns) = "0.00"
                        End If

                        Try
                            If bDisplay Then
                                Dim ec As Color
                                ec = Color.Orange

                                ' Only columns A to M are handled here. In rows 5 to 8 columns B
                                ' and D get a five-decimal percentage format, so a stored 0.045
                                ' shows as 4.50000%.
                                If iColumns < 14 Then    ' only calc border around development columns
                                    Select Case iAlInItem
                                        Case 5 To 8
                                            If iColumns = 2 Or iColumns = 4 Then
                                                smxlWorkSheet.UsedRange.Cells(iAlInItem, iColumns).NumberFormat = "0.00000%"
                                            End If
                                        ' Rows 9 to 13 are shaded and right-aligned across the
                                        ' full width once, on the column 1 visit, and on row 11
                                        ' cell D is also marked orange.
                                        Case 9 To 13    ' show where border bottom LHS is
                                            If iColumns = 1 Then
                                                s1 = "a" & Format(iAlInItem, "0")
                                                s2 = moddata.modfunGetSSColumn(iNumberOfEmployeeColumns)
                                                ' Lowercased to match the lowercase start address of
                                                ' the range.
                                                s2 = LCase(s2)

                                                s2 = s2 & Format(iAlInItem, "0")

                                                With smxlWorkSheet.Range(s1, s2)
                                                    .Interior.Color = Color.LightSteelBlue
                                                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                                                End With
                                            End If

                                            If iAlInItem = 11 And iColumns = 4 Then
                                                smxlWorkSheet.UsedRange.Cells(iAlInItem, 4).Interior.Color = ec
                                            End If

                                    End Select
                                End If

                                If iColumns = 1 Then    ' change format of labels
                                    smxlWorkSheet.UsedRange.Cells(iAlInItem, iColumns).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                                End If

                                ' From row 13 down, the column 2 visit formats the whole row: B to
                                ' L and O to the last column get a two-decimal money format, and
                                ' even rows such as 14 and 16 are shaded light grey across the
                                ' full width.
                                If iAlInItem > 12 And iColumns > 1 Then
                                    Select Case iColumns
                                        Case 2    ' store date for View Reports file
                                            s1 = "b" & Format(iAlInItem, "0")
                                            s2 = "l" & Format(iAlInItem, "0")
                                            With smxlWorkSheet.Range(s1, s2)
                                                .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                                                .NumberFormat = "#,##0.00_);($#,##0.00)"
                                            End With

                                            s1 = "o" & Format(iAlInItem, "0")
                                            s2 = moddata.modfunGetSSColumn(iNumberOfEmployeeColumns)
                                            s2 = LCase(s2)
                                            s2 = s2 & Format(iAlInItem, "0")
                                            With smxlWorkSheet.Range(s1, s2)
                                                .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                                                .NumberFormat = "#,##0.00_);($#,##0.00)"
                                            End With

                                            If iAlInItem Mod 2 = 0 Then    ' use modulo to test for even or odd
                                                s1 = "a" & Format(iAlInItem, "0")
                                                s2 = moddata.modfunGetSSColumn(iNumberOfEmployeeColumns)
                                                s2 = LCase(s2)
                                                s2 = s2 & Format(iAlInItem, "0")
                                                smxlWorkSheet.Range(s1, s2).Interior.Color = RGB(230, 230, 230)
                                            End If

                                        ' Marks D, H, J and S orange on rows with a non-zero
                                        ' schedule token; the total row and the last row are left
                                        ' out, and row 13 reads token 0.
                                        Case 11    ' show where the borders are for the Schedule column
                                            If iAlInItem < alIn.Count - 2 Then
                                                If CDbl(asSchedule(iAlInItem - 13)) <> 0.0 Then
                                                    smxlWorkSheet.UsedRange.Cells(iAlInItem, 4).Interior.Color = ec
                                                    smxlWorkSheet.UsedRange.Cells(iAlInItem, 8).Interior.Color = ec
                                                    smxlWorkSheet.UsedRange.Cells(iAlInItem, 10).Interior.Color = ec
                                                    smxlWorkSheet.UsedRange.Cells(iAlInItem, 19).Interior.Color = ec
                                                End If
                                            End If

                                        ' Columns M and N, which hold the copies of B7 and B8, get
                                        ' the five-decimal percentage format on each row from 13
                                        ' through the total row, and are marked orange where the
                                        ' schedule is non-zero.
                                        Case 13 To 14    ' show where the percentages are and set them to percentage format
                                            If iAlInItem < alIn.Count - 1 Then
                                                smxlWorkSheet.UsedRange.Cells(iAlInItem, iColumns).NumberFormat = "0.00000%"
                                                ' AndAlso skips asSchedule on the total row, so the
                                                ' schedule needs no token at alIn.Count - 15.
                                                If iAlInItem < alIn.Count - 2 AndAlso CDbl(asSchedule(iAlInItem - 13)) <> 0.0 Then
                                                    smxlWorkSheet.UsedRange.Cells(iAlInItem, iColumns).Interior.Color = ec
                                                End If
                                            End If
                                    End Select
                                End If
                            End If

                        Catch ex As Exception
                            Dim ss As String
                            ss = ex.ToString

                            modExcelVALREREL500Original = New ArrayList
                            modExcelVALREREL500Original.Add("Excel interface error" & moddata.smFeed)
                            modExcelVALREREL500Original.Add("Could not read data from the Excel worksheet" & moddata.smFeed)
                            modExcelVALREREL500Original.Add(ss & moddata.smFeed)

                            Exit Function
                        End Try
                    Next
                Next

                ' Missing.Value is passed for each optional SaveAs and Close argument so Excel
                ' applies its own defaults.
                Dim dummy As Object = System.Reflection.Missing.Value

                ' The earlier file is removed first so SaveAs does not meet an existing file of
                ' the same name.
                moddata.modDataFunDeleteAFileNew(sFile)

                smxlWorkBook.SaveAs(sFile, FileFormat:=Excel.XlFileFormat.xlOpenXMLWorkbook, Password:=dummy, WriteResPassword:=dummy, _
                        ReadOnlyRecommended:=dummy, CreateBackup:=dummy, AccessMode:=Excel.XlSaveAsAccessMode.xlExclusive, _
                        ConflictResolution:=dummy, AddToMru:=dummy, TextCodepage:=dummy, TextVisualLayout:=dummy, Local:=dummy)

                Try
                    ' The workbook was just saved, so it closes without saving again before Excel
                    ' quits; a failure here only sets ModFormatExcel.bmPopulateExcelWithColorError
                    ' and the run goes on to release the objects and open the file.
                    smxlWorkBook.Close(SaveChanges:=False, Filename:=dummy, RouteWorkbook:=dummy)
                    smxlapp.Quit()
                Catch ex As Exception
                    ModFormatExcel.bmPopulateExcelWithColorError = True
                    r = ex.ToString
                    Exit Try
                End Try

                ' Display mode ends by releasing the shared Excel objects; the non-display branch
                ' leaves the workbook open.
                ModFormatExcel.releaseObject(smxlapp)
                ModFormatExcel.releaseObject(smxlWorkBook)
                ModFormatExcel.releaseObject(smxlWorkSheet)

                ' The saved file is opened for the user through qsubShell, and the function still
                ' returns a list holding only OK.
                moddata.ModForm.qsubShell(sFile, "Excel", True)

            Else
                ' do not Display so delete all but non-zero values
                Try
                    Dim asSchedule1 As String
                    ' Each returned record starts with the value at used-range position (7, 2),
                    ' the same cell copied into column M above.
                    asSchedule1 = smxlWorkSheet.UsedRange.Cells(7, 2).value.ToString    ' policy

                    Dim sXXX As String
                    If moddata.modDateYYMM(samRecord(3)) > moddata.modDateYYMM(sEndDate) Then
                        ' policy not effective
                        ' age 00 has already been added above when age 01 was calculated
                        sXXX = asSchedule1 & moddata.cmChar
                        ' issuedate
                        sXXX = sXXX & "Not started yet" & moddata.cmChar
                        sXXX = sXXX & "0.00"

                        sXXX = sXXX & "0.00" & moddata.cmChar    ' begin reserve
                        sXXX = sXXX & "0.00" & moddata.cmChar    ' direct premium
                        sXXX = sXXX & "0.00" & moddata.cmChar    ' direct commission
                        sXXX = sXXX & "0.00" & moddata.cmChar    ' end reserve

                        sXXX = sXXX & "0.00" & moddata.cmChar    ' l13a
                        sXXX = sXXX & "0.00" & moddata.cmChar    ' l13b
                        sXXX = sXXX & "0.00" & moddata.cmChar    ' total premium
                        sXXX = sXXX & smxlWorkSheet.UsedRange.Cells(13, 9).value.ToString & moddata.cmChar    ' risk level
                        sXXX = sXXX & smxlWorkSheet.UsedRange.Cells(13, 10).value.ToString & moddata.cmChar    ' rate per 1000
                        sXXX = sXXX & smxlWorkSheet.UsedRange.Cells(13, 11).value.ToString & moddata.cmChar    ' A16
                        sXXX = sXXX & smxlWorkSheet.UsedRange.Cells(13, 12).value.ToString & moddata.cmChar    ' total coi
                        modExcelVALREREL500Original.Add(sXXX)
                        ' Returning here leaves OK plus this one record, so the maturity test
                        ' below is never reached for such a row.
                        Return modExcelVALREREL500Original
                    End If

                    ' The one Matured row takes its figures from the total row alIn.Count - 2.
                    If moddata.modDateYYMM(samRecord(22)) <= moddata.modDateYYMM(sBeginDate) Then    ' has policy matured on or before beginning of report month
                        ' policy matured
                        sXXX = asSchedule1 & moddata.cmChar
                        ' issuedate
                        sXXX = sXXX & "Matured" & moddata.cmChar
                        ' age
                        sXXX = sXXX & "0.00"
                        sXXX = sXXX & "0.00" & moddata.cmChar    ' begin reserve
                        sXXX = sXXX & "0.00" & moddata.cmChar    ' direct premium
                        sXXX = sXXX & "0.00" & moddata.cmChar    ' direct commission
                        sXXX = sXXX & "0.00" & moddata.cmChar    ' end reserve

                        sXXX = sXXX & "0.00" & moddata.cmChar    ' l13a
                        sXXX = sXXX & "0.00" & moddata.cmChar    ' l13b
                        sXXX = sXXX & "0.00" & moddata.cmChar    ' total premium
                        sXXX = sXXX & smxlWorkSheet.UsedRange.Cells(alIn.Count - 2, 9).value.ToString & moddata.cmChar    ' risk level
                        sXXX = sXXX & smxlWorkSheet.UsedRange.Cells(alIn.Count - 2, 10).value.ToString & moddata.cmChar    ' rate per 1000
                        sXXX = sXXX & smxlWorkSheet.UsedRange.Cells(alIn.Count - 2, 11).value.ToString & moddata.cmChar    ' A16
                        sXXX = sXXX & smxlWorkSheet.UsedRange.Cells(alIn.Count - 2, 12).value.ToString & moddata.cmChar    ' total coi
                        modExcelVALREREL500Original.Add(sXXX)    ' add the matured row of the last line
                        Return modExcelVALREREL500Original

                    End If
                    ' normalize begin and end date to YYMM before testing
                    sBeginDate = moddata.modDateYYMM(sBeginDate)
                    ' Both bounds are converted once so that each row's converted date is compared
                    ' with them in the loop.
                    sEndDate = moddata.modDateYYMM(sEndDate)

                    ' Column A must hold text, a hyphen, then a date of three slash-separated
                    ' numbers; each number is zero-padded to two, two and four digits. A label
                    ' without a hyphen or with fewer than three numeric parts raises and ends the
                    ' run through the Catch below.
                    For iAlInItem = 14 To alIn.Count - 2
                        ' find first line of sorted data that is greater than or equal to the begin date
                        asSubLine = Split(smxlWorkSheet.UsedRange.Cells(iAlInItem, 1).value.ToString, "-", -1, CompareMethod.Text)
                        Dim vA() As String
                        vA = Split(Trim(asSubLine(1)), "/", -1, CompareMethod.Text)
                        asSubLine(1) = Format(CInt(vA(0)), "00") & "/" & Format(CInt(vA(1)), "00") & "/" & Format(CInt(vA(2)), "0000")
                        ' Rows are taken to be in ascending date order, so the first row past the
                        ' end month stops the scan.
                        If moddata.modDateYYMM(Trim(asSubLine(1))) > sEndDate Then
                            Exit For
                        End If

                        If moddata.modDateYYMM(Trim(CStr(asSubLine(1)))) >= sBeginDate Then
                            ' add only those that are on or after the borrowing account beginning date
                            If moddata.modDateYYMM(Trim(asSubLine(1))) <= sEndDate Then

                                ' A record holds the first field, the padded date, columns B to L
                                ' and column S, each followed by cmChar, so it carries 14
                                ' separators including a trailing one.
                                sXXX = asSchedule1 & moddata.cmChar
                                sXXX = sXXX & asSubLine(1) & moddata.cmChar
                                For iColumns = 2 To 12    ' past the prior record number space
                                    Try
                                        ' A cell whose value cannot be read as text, such as an
                                        ' empty one, leaves an empty field so later fields keep
                                        ' their positions.
                                        sXXX = sXXX & smxlWorkSheet.UsedRange.Cells(iAlInItem, iColumns).value.ToString & moddata.cmChar
                                    Catch
                                        sXXX = sXXX & moddata.cmChar
                                    End Try
                                Next
                                Try
                                    sXXX = sXXX & smxlWorkSheet.UsedRange.Cells(iAlInItem, 19).value.ToString & moddata.cmChar
                                Catch
                                    sXXX = sXXX & moddata.cmChar
                                End Try
                                modExcelVALREREL500Original.Add(sXXX)
                            End If
                        End If
                    Next
                Catch ex As Exception
                    Dim ss As String
                    ss = ex.ToString
                    modExcelVALREREL500Original = New ArrayList
                    modExcelVALREREL500Original.Add("Excel interface error" & moddata.smFeed)
                    modExcelVALREREL500Original.Add("Could not add data to the Excel worksheet" & moddata.smFeed)
                    modExcelVALREREL500Original.Add(ss & moddata.smFeed)

                    Exit Function
                End Try

            End If

        Catch ex As Exception
            If iNestLevel = 1 Then
                modExcelCloseVariables()
            End If

            ' Reached by any failure outside the inner Trys, such as the Excel open call, AutoFit
            ' or SaveAs.
            modExcelVALREREL500Original = New ArrayList
            modExcelVALREREL500Original.Add("Excel interface error" & moddata.smFeed)
            modExcelVALREREL500Original.Add("Could not call Excel worksheet - Catch of big Try Error" & moddata.smFeed & ex.ToString)
            Exit Function
        End Try

        ' Success falls through here with the list built above.
        Exit Function    ' return modExcelVALREREL500Original    arraylist defined above
    End Function
End Module
