' Builds a formatted Excel schedule for one record from the shared dRetroArray grid, saves it as a
' workbook in the user folder and opens it for the user. After checking that the target file is
' not busy, it works through the shared smxlapp, smxlWorkBook and smxlWorkSheet objects. It writes
' a header block from samrecord, five column-heading rows, the row-0 opening values, then one row
' per dRetroArray row up to the totals row marked 999 in column 0, and finally summary totals and
' notes. The progress bar is polled as rows are written, and its cancel flag jumps to a shared
' cleanup label that releases the Excel objects. An empty list comes back on success, on a busy
' file or on cancel; each failure path returns a two-entry message list instead.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop.Excel
Imports FA = RENLAVO.ModFASB
Imports FL = RENLAVO.ModFASBUSCLoans501
Partial Module ModExcelFormulas

    ''' <summary>
    ''' sParOrPrincipal supplies the heading wording for several columns, and
    ''' iRetroViewWhichSchedule equal to 9999 blanks column 7 in the data and totals rows. The
    ''' result is empty unless an Excel error occurred, in which case it holds a title entry and a
    ''' detail entry.
    ''' </summary>
    Friend Function modExcelVALREREL502(ByVal samrecord() As String, ByVal sParOrPrincipal As String, ByVal iRetroViewWhichSchedule As Integer) As System.Collections.ArrayList
        Dim arExcelData As New System.Collections.ArrayList
        Dim i As Integer
        Dim j As Integer
        Dim iColumn As Integer
        Dim iExcelTry As Integer = 0

        ' The workbook always goes to the same file name under the folder returned by
        ' modfungetVALRERELUserFolderpath, so each run replaces the previous output file.
        Dim sPath As String = ""
        sPath = "BELTERA-PopulateExcel.xlsx"
        sPath = modfungetVALRERELUserFolderpath() & sPath

        ' A busy file returns the same empty list as a successful run, so a caller cannot tell
        ' these two outcomes apart by the result alone.
        If moddatafunIsFileBusy(sPath) Then
            Return arExcelData
        End If

        ' Runs before the Nothing test on smxlapp below, and again near the end after the three
        ' Excel references are released, so each run starts and ends through the same reset
        ' routine.
        modExcelCloseVariables()

        '17-JUL-05; This procedure, when operating a second time, was processing such that
        '           Excel could not find a cell (such as x15 when x16 had previously been found.
        'This error path will provide another chance for the procedure to "do it right this time".
        For iExcelTry = 1 To 1

            ' The outer Try covers opening Excel, the progress-bar setup and the accrual check;
            ' errors there reach the eRetry handler, while errors in the sheet-building block
            ' reach the inner eFinale handler.
            Try

                'Must retain real Excel API objects.
                If smxlapp Is Nothing Then
                    ' Everything after this point uses smxlWorkSheet and smxlWorkBook without
                    ' testing them again, so they must be usable once smxlapp exists.
                    If modfunExcelOpenExcel() = False Then
                        arExcelData = New System.Collections.ArrayList
                        arExcelData.Add("Excel interface error" & smFeed)
                        arExcelData.Add("Could not create an Excel worksheet during initial setup")
                        Return arExcelData
                    End If
                End If

                '22-AUG-05; However, relationships to smxlapp, etc. are lost if user clicks Excel X.  Test for this, and
                '           loop back and start over in case user clicked X on an Excel Spreadsheet needing to be cleared.
                ModForm.qsubPBar(-1, CInt(UBound(dRetroArray, 1) + 10), "Formatting " & CStr(UBound(dRetroArray, 1)) & " Payment and Total rows prior to opening Excel")

                '   Flag to add a single month to constant payment_to dates when accrual exists.
                Dim iAddAccrualMonth As Integer = 0
                ' samrecord(60) is the value shown on the "Accrual Days" row; any nonzero value,
                ' negative included, moves the first paid-to date back one step. A non-numeric
                ' value makes CInt throw, which the outer eRetry handler reports.
                If CInt(samrecord(60)) <> 0 Then iAddAccrualMonth = 1

                Try

                    ' These accumulators are filled while the data rows are written and are read
                    ' only by the summary rows after the loop.
                    Dim bmPaydownFound As Boolean = False
                    Dim dPaydownTotal As Double = 0        '   Accumulate total pay downs
                    Dim dDueTotal As Double = 0            '   Monthly Payment Due G
                    Dim dGTot1 As Double = 0               '   Accumulate total column G
                    Dim sDollarColumn As String = ""
                    Dim sSSColumn As String = ""           ' Spreadsheet cell address for formatting
                    Dim dAcqDue As Double = 0              ' Acquisition cost on Daily formulas, lastly the Monthly Retro Schedule
                    Dim sCellLo As String = ""             ' In Whole formatting
                    ' The "Nothing" default and the empty sVertical remain when samrecord(6) is
                    ' neither "I" nor "E", and those values then appear as the column 9 and column
                    ' 10 headings.
                    Dim ssItemtoDo As String = "Nothing"   ' Which wording to pick for column 7.
                    Dim sVertical As String = ""           ' Cell addresses are counted vertically for some formula I-D J-I and others.
                    Dim iWidthCounter As Integer = 0       '17-JUL-06
                    ' Worked case: samrecord(6) = "I" with sParOrPrincipal "par" gives "Discount"
                    ' (UCase makes the test case-insensitive) and "H-I"; with "Principal" it gives
                    ' "Income".
                    Select Case samrecord(6)
                        Case "I" '   Principal or Par is always Income
                            If UCase(sParOrPrincipal) = "PAR" Then ssItemtoDo = "Discount" Else ssItemtoDo = "Income"
                            sVertical = "H-I"
                        Case "E"
                            If UCase(sParOrPrincipal) = "PAR" Then ssItemtoDo = "Premium" Else ssItemtoDo = "Expense"
                            sVertical = "H+I"
                    End Select

                    ' Fill colours used later: ltGray bands the even data rows, PinkColor marks
                    ' column 14, LtBlue marks the max-paydowns row, ChangedTo marks rate changes,
                    ' LightGreen fills headings and totals, and BlueColor fills the banner row.
                    Dim objColor_LtBlue As Color = System.Drawing.Color.FromArgb(183, 222, 232)
                    Dim objColor_ltGray As Color = System.Drawing.Color.FromArgb(230, 230, 230)
                    Dim objColor_Rose As Color = System.Drawing.Color.FromArgb(230, 184, 183)
                    Dim objColor_LightGreen As Color = System.Drawing.Color.FromArgb(197, 217, 241)
                    Dim objColor_PinkColor As Color = System.Drawing.Color.FromArgb(242, 220, 219)
                    Dim objColor_BlueColor As Color = System.Drawing.Color.FromArgb(54, 96, 146)
                    Dim objColorChangedToColor As Color = System.Drawing.Color.FromArgb(196, 189, 151)

                    Dim sScheduleMessage As String = ""   ' Accrual title

                    'Label Header information for user.  User requested Effective Rate Input on 08-AUG-02.
                    j = 1
                    ' The header block starts on row 1 and grows j one row per item. The optional
                    ' Accrual Days and Balloon Term rows shift every later row down, which is why
                    ' all later positions come from j rather than fixed row numbers.
                    smxlWorkSheet.Cells(j, 1) = "Record"
                    smxlWorkSheet.Cells(j, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(j, 2) = samrecord(30)
                    smxlWorkSheet.Cells(j, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(j, 3) = "File Row " & samrecord(54)
                    smxlWorkSheet.Cells(j, 3).HorizontalAlignment = XlHAlign.xlHAlignLeft

                    j = j + 1
                    smxlWorkSheet.Cells(j, 1) = "1st Pay Month"
                    smxlWorkSheet.Cells(j, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(j, 2) = modfunGetAlphaMonthTickYear(samrecord(3))
                    smxlWorkSheet.Cells(j, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    If CInt(samrecord(60)) <> 0 Then
                        j = j + 1
                        smxlWorkSheet.Cells(j, 1) = "Accrual Days"
                        smxlWorkSheet.Cells(j, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                        smxlWorkSheet.Cells(j, 2) = samrecord(60)
                        smxlWorkSheet.Cells(j, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    End If

                    j = j + 1
                    smxlWorkSheet.Cells(j, 1) = "Term"
                    smxlWorkSheet.Cells(j, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(j, 2) = samrecord(7)
                    smxlWorkSheet.Cells(j, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' With Option Strict Off, the string samrecord(17) is converted for the
                    ' comparison with 0. A non-numeric value throws into the eFinale handler.
                    If samrecord(17) <> 0 Then
                        j = j + 1
                        smxlWorkSheet.Cells(j, 1) = "Balloon Term"
                        smxlWorkSheet.Cells(j, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                        smxlWorkSheet.Cells(j, 2) = samrecord(17)
                        smxlWorkSheet.Cells(j, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    End If
                    j = j + 1
                    smxlWorkSheet.Cells(j, 1) = "Payments per year"
                    smxlWorkSheet.Cells(j, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(j, 2) = samrecord(44)
                    smxlWorkSheet.Cells(j, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Dim sMessage As String = "P&I: " & samrecord(34)
                    If samrecord(52) <> 0 Then           '  D of Master of Record is not empty.
                        ' Any nonzero value below 1, including a negative one, is shown as a
                        ' percentage. For example, 0.015 is multiplied by 100 and formatted to
                        ' "1.50000", then shown as "Reduction at 1.50000%".
                        If samrecord(52) < 1 Then       '  Pay downs by a certain rate
                            sMessage = sParOrPrincipal & " Reduction at " & Format$(samrecord(52) * 100, "#0.00000") & "%"    '04-DEC-02  Added -
                        Else             '  Constant D Principal from the Input File.
                            sMessage = "Constant " & sParOrPrincipal & ": " & samrecord(52)
                        End If
                    End If
                    If samrecord(50) = "T" Then
                        sMessage = "Interest only"
                    End If

                    smxlWorkSheet.Cells(j, 3) = sMessage
                    smxlWorkSheet.Cells(j, 3).HorizontalAlignment = XlHAlign.xlHAlignLeft

                    'Changed 07-MAR-06 from "j +1" to "j" to recapture last loop when pbar was decremented to 10%.
                    ModForm.qsubPBar(j, 0, "")
                    ' Cancelling skips straight to the shared cleanup at Exit_Finally, which
                    ' closes Excel without saving.
                    If bmCancelPBar Then GoTo Exit_Finally

                    'Changed 15-MAY-06 from "j + 1" to "j" to recapture last loop when pbar was decremented to 10%.
                    j = j + 1

                    ' Set up pointers in i for where all the other rows are going to go in i and j.
                    sSSColumn = "a" & Format(j, "0")
                    ' The range runs from column A to the column letter that modfunGetSSColumn
                    ' returns for FL.iRetroColumns, all on row j, and fills that banner row.
                    sCellLo = LCase(modfunGetSSColumn(FL.iRetroColumns)) & Format(j, "0")
                    smxlWorkSheet.Range(sSSColumn, sCellLo).Interior.Color = objColor_BlueColor

                    ' The cell just right of the table holds the " Rate Columns:" label. The notes
                    ' written at the end go beneath it in the same column, so they sit outside the
                    ' data columns.
                    smxlWorkSheet.Cells(j, iRetroColumns + 1) = " Rate Columns:"
                    smxlWorkSheet.Cells(j, iRetroColumns + 1).Interior.Color = objColor_Rose

                    ' Remembers the banner row so the notes at the end can be stacked one per row
                    ' directly under the " Rate Columns:" label.
                    iWidthCounter = j

                    j = j + 1
                    ' Writes the column-letter row. The Select covers columns 1 to 18 only, so
                    ' each heading row assumes iRetroColumns is at most 18.
                    For i = 1 To iRetroColumns
                        Select Case i
                            Case 1
                                sDollarColumn = "A"
                            Case 2
                                sDollarColumn = "B"
                            Case 3
                                sDollarColumn = "C"
                            Case 4
                                sDollarColumn = "D"
                            Case 5
                                sDollarColumn = "E"
                            Case 6
                                sDollarColumn = "F"
                            Case 7
                                sDollarColumn = "G"
                            Case 8
                                sDollarColumn = "H"
                            Case 9
                                sDollarColumn = "I"
                            Case 10
                                sDollarColumn = "J"
                            Case 11
                                sDollarColumn = "K"
                            Case 12
                                sDollarColumn = "L"
                            Case 13
                                sDollarColumn = "M"
                            Case 14
                                sDollarColumn = "N"
                            Case 15
                                sDollarColumn = "O"
                            Case 16
                                sDollarColumn = "P"
                            Case 17
                                sDollarColumn = "Q"
                            Case 18
                                sDollarColumn = "R"
                        End Select
                        smxlWorkSheet.Cells(j, i) = sDollarColumn
                        smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                        smxlWorkSheet.Cells(j, i).HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Next i

                    j = j + 1
                    ' In this second heading row, columns 14 to 18 are written inside the Select.
                    ' The trailing If is limited to i < 14 so that a stale sDollarColumn value
                    ' from an earlier column does not overwrite those five cells.
                    For i = 1 To iRetroColumns
                        Select Case i
                            Case 1
                                sDollarColumn = ""
                            Case 2
                                sDollarColumn = ""
                            Case 3
                                sDollarColumn = "Prior H *"
                            Case 4
                                sDollarColumn = "E-M"
                            Case 5
                                sDollarColumn = "Prior J *"
                            Case 6
                                sDollarColumn = ""
                            Case 7
                                sDollarColumn = "Adjusted"
                            Case 8
                                sDollarColumn = ""
                            Case 9
                                sDollarColumn = ""
                            Case 10
                                sDollarColumn = ""
                            Case 11
                                sDollarColumn = ""
                            Case 12
                                sDollarColumn = ""
                            Case 13
                                sDollarColumn = "Blended"
                            Case 14
                                smxlWorkSheet.Cells(j, i) = ""
                                smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                            Case 15
                                smxlWorkSheet.Cells(j, i) = ""
                                smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                            Case 16
                                smxlWorkSheet.Cells(j, i) = ""
                                smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                            Case 17
                                smxlWorkSheet.Cells(j, i) = ""
                                smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                            Case 18
                                smxlWorkSheet.Cells(j, i) = ""
                                smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                                smxlWorkSheet.Cells(j, i).HorizontalAlignment = XlHAlign.xlHAlignCenter
                        End Select
                        If i < 14 Then
                            smxlWorkSheet.Cells(j, i) = sDollarColumn
                            smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                            smxlWorkSheet.Cells(j, i).HorizontalAlignment = XlHAlign.xlHAlignCenter
                        End If
                    Next i

                    j = j + 1
                    For i = 1 To iRetroColumns
                        Select Case i
                            Case 1
                                sDollarColumn = ""
                            Case 2
                                sDollarColumn = "C + F + G"
                            Case 3
                                sDollarColumn = "Prior K"
                            Case 4
                                sDollarColumn = "Effective"
                            Case 5
                                sDollarColumn = "Prior L"
                            Case 6
                                sDollarColumn = sParOrPrincipal
                            Case 7
                                sDollarColumn = sParOrPrincipal & " due"
                            Case 8
                                sDollarColumn = "Prior H-F-G"
                            Case 9
                                sDollarColumn = "Prior I-D"
                            Case 10
                                ' sVertical, set from samrecord(6) above, heads column 10 with the
                                ' formula wording for Income or Expense.
                                sDollarColumn = sVertical 'H+I is an expense, H-I is Income
                            Case 11
                                sDollarColumn = ""
                            Case 12
                                sDollarColumn = ""
                            Case 13
                                sDollarColumn = "Rate, then"
                            Case 14
                                sDollarColumn = "Posted to GL"
                            Case 15 ' O
                                sDollarColumn = ""
                            Case 16 ' P
                                sDollarColumn = ""
                            Case 17
                                sDollarColumn = "Column N"
                            Case 18
                                sDollarColumn = ""
                        End Select
                        smxlWorkSheet.Cells(j, i) = sDollarColumn
                        smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                        smxlWorkSheet.Cells(j, i).HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Next i
                    ' Column 14 is repainted pink after the loop filled the whole row light green.
                    ' The data loop and the totals row keep the same pink for that column.
                    smxlWorkSheet.Cells(j, 14).Interior.Color = objColor_PinkColor ' Fixed a typo 4-NOV-02 "j, 1" used to be fixed.

                    j = j + 1
                    For i = 1 To iRetroColumns
                        Select Case i
                            Case 1
                                sDollarColumn = ""
                            Case 2
                                sDollarColumn = sParOrPrincipal & " In +"
                            Case 3
                                sDollarColumn = sParOrPrincipal & " *"
                            Case 4
                                sDollarColumn = "Interest minus"
                            Case 5
                                sDollarColumn = "Book Value *"
                            Case 6
                                sDollarColumn = "Payment"
                            Case 7
                                sDollarColumn = "to Balance"
                            Case 8
                                sDollarColumn = sParOrPrincipal
                            Case 9
                                ' ssItemtoDo heads column 9 with Discount, Income, Premium or
                                ' Expense, as chosen from samrecord(6) and sParOrPrincipal.
                                sDollarColumn = ssItemtoDo
                            Case 10
                                sDollarColumn = "Book"
                            Case 11
                                sDollarColumn = "Stated"
                            Case 12
                                sDollarColumn = "Effective"
                            Case 13
                                sDollarColumn = "Monthly"
                            Case 14
                                sDollarColumn = "or to be"
                            Case 15
                                sDollarColumn = "D-N"
                            Case 16
                                sDollarColumn = "Running"
                            Case 17
                                sDollarColumn = "Increase"
                            Case 18
                                sDollarColumn = ""
                        End Select
                        smxlWorkSheet.Cells(j, i) = sDollarColumn
                        smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                        smxlWorkSheet.Cells(j, i).HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Next i

                    j = j + 1
                    For i = 1 To iRetroColumns
                        Select Case i
                            Case 1
                                sDollarColumn = ""
                            Case 2
                                sDollarColumn = "Interest"
                            Case 3
                                sDollarColumn = "Stated Rate"
                            Case 4
                                sDollarColumn = "Blended Interest"
                            Case 5
                                sDollarColumn = "Effective Rate"
                            Case 6
                                sDollarColumn = "In"
                            Case 7
                                sDollarColumn = "Change"
                            Case 8
                                sDollarColumn = "Balance"
                            Case 9
                                sDollarColumn = "Balance"
                            Case 10
                                sDollarColumn = "Value"
                            Case 11
                                sDollarColumn = "Rate"
                            Case 12
                                sDollarColumn = "Rate"
                            Case 13
                                sDollarColumn = "Interest"
                            Case 14
                                sDollarColumn = "Posted"
                            Case 15
                                sDollarColumn = "Adjustment"
                            Case 16
                                sDollarColumn = "Column O"
                            Case 17
                                sDollarColumn = "(Decrease)"
                            Case 18
                                sDollarColumn = "C + F"
                        End Select
                        smxlWorkSheet.Cells(j, i) = sDollarColumn
                        smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                        smxlWorkSheet.Cells(j, i).HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Next i

                    j = j + 1
                    i = 0

                    ' Row 0 of dRetroArray holds the opening values. Columns 11 to 13 are shown as
                    ' percentages with five decimals, column 14 gets the "D + Q" label, and the
                    ' remaining numeric columns get a two-decimal string with an accounting-style
                    ' number format.
                    For i = 1 To iRetroColumns
                        Select Case i
                            Case 1
                                smxlWorkSheet.Cells(j, i) = "Payment - Month"
                                smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                                smxlWorkSheet.Cells(j, i).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            Case 7
                                smxlWorkSheet.Cells(j, i) = "Down (Up)"
                                smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                                smxlWorkSheet.Cells(j, i).HorizontalAlignment = XlHAlign.xlHAlignCenter
                            Case 2, 3, 4, 5, 6, 15, 16, 17, 18
                                smxlWorkSheet.Cells(j, i) = ""
                                smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                            Case 11, 12, 13
                                smxlWorkSheet.Cells(j, i) = dRetroArray(0, i)
                                smxlWorkSheet.Cells(j, i).NumberFormat = "0.00000%"
                                smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                            Case 14
                                smxlWorkSheet.Cells(j, i) = "D + Q"
                                smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                                smxlWorkSheet.Cells(j, i).HorizontalAlignment = XlHAlign.xlHAlignCenter
                            Case Else
                                smxlWorkSheet.Cells(j, i) = Format(dRetroArray(0, i), "#,##0.00")
                                smxlWorkSheet.Cells(j, i).NumberFormat = "#,##0.00_);(#,##0.00)"
                                smxlWorkSheet.Cells(j, i).Interior.Color = objColor_LightGreen
                        End Select
                    Next i

                    Dim dtMasterFirstPaidToDate As Date
                    ' From the first pay month, get the PaidTo Date.
                    dtMasterFirstPaidToDate = modGetDate(modfunFASBCreateFirstPaidToDate(samrecord(3), samrecord(44)), True)
                    ' Under Option Strict Off the Integer flag is treated as True when nonzero.
                    ' Stepping back here lets the accrual row carry the period before the first
                    ' regular payment, since the loop steps forward again by 1 per row.
                    If iAddAccrualMonth Then dtMasterFirstPaidToDate = modAddTime(dtMasterFirstPaidToDate, -1, 1)

                    Dim iAccrualCountDays As Integer = 0
                    ' Only a positive accrual value sets this counter. It both labels row 1 as
                    ' "Accrual" and shifts the payment numbering, while a negative value moves the
                    ' date without changing the numbering.
                    If CInt(samrecord(60)) > 0 Then iAccrualCountDays = 1

                    Try
                        ' Freezing at row j keeps all heading rows, down to the row-0 values,
                        ' visible while scrolling. Any exception is ignored so a failed freeze
                        ' does not stop the output.
                        smxlapp.ActiveWindow.SplitRow = (j)
                        smxlapp.ActiveWindow.SplitColumn = 0
                        smxlapp.ActiveWindow.FreezePanes = True
                    Catch eRowColumnFreeze As Exception
                    End Try

                    ' Data rows start at 1 because row 0 was already written as the opening-values
                    ' row. It also serves as the "previous row" for the rate-change test at i = 1.
                    For i = 1 To UBound(dRetroArray, 1)

                        ' The progress bar and cancel flag are checked only every fifth row, so a
                        ' cancel takes effect within at most five rows.
                        If i Mod 5 = 0 Then
                            ModForm.qsubPBar(j, 0, "")
                            If bmCancelPBar Then GoTo Exit_Finally
                        End If

                        j = j + 1

                        For iColumn = 1 To iRetroColumns

                            ' Even rows are banded gray in every column except 14. The colour
                            ' branches that follow run afterwards, so pink in column 14 and the
                            ' light-blue max-paydowns row overwrite the banding.
                            If i Mod 2 = 0 And (Not iColumn = 14) Then
                                smxlWorkSheet.Cells(j, iColumn).Interior.Color = objColor_ltGray
                            End If
                            If iColumn = 14 Then
                                smxlWorkSheet.Cells(j, iColumn).Interior.Color = objColor_PinkColor
                            ElseIf i = iRetroViewScheduleShowMaxPaydownsRow Then
                                smxlWorkSheet.Cells(j, iColumn).Interior.Color = objColor_LtBlue

                            End If
                            Select Case iColumn
                                Case 1
                                    ' The year is read from characters 7 to 10 of the
                                    ' ChangeDateToMDY string, so this relies on that string
                                    ' putting the four-digit year at that position.
                                    Dim sDate As String = ChangeDateToMDY(dtMasterFirstPaidToDate)
                                    Dim sMonth As String = modFunGetAlphaMonth(sDate)

                                    If i = 1 And iAccrualCountDays > 0 Then
                                        smxlWorkSheet.Cells(j, iColumn) = "Accrual  - " & sDate.Substring(6, 4) & "-" & sMonth
                                    Else
                                        ' Worked numbering: with an accrual, row 1 is labelled
                                        ' "Accrual" and row 2 gives 2 - 1 = 1, shown as "001".
                                        ' Without one, row 1 is already "001".
                                        smxlWorkSheet.Cells(j, iColumn) = Format(i - iAccrualCountDays, "000") & " - " & sDate.Substring(6, 4) & "-" & sMonth
                                    End If

                                    smxlWorkSheet.Cells(j, iColumn).HorizontalAlignment = XlHAlign.xlHAlignLeft

                                    ' The date advances once per row here, because column 1 is
                                    ' handled exactly once per row. The totals row also advances
                                    ' it, but its label is replaced by "Totals" and the loop then
                                    ' exits.
                                    dtMasterFirstPaidToDate = modAddTime(dtMasterFirstPaidToDate, 1, 1)
                                Case 11, 12
                                    smxlWorkSheet.Cells(j, iColumn) = dRetroArray(i, iColumn)
                                    smxlWorkSheet.Cells(j, iColumn).NumberFormat = "0.00000%"

                                    ' Rates are compared at five decimals, so 0.0450000 and
                                    ' 0.0450004 both format as "0.04500" and are not highlighted.
                                    ' Any visible change in column 11 or 12 gets the ChangedTo
                                    ' fill.
                                    If Not Format(dRetroArray(i - 1, iColumn), "#0.00000") = Format(dRetroArray(i, iColumn), "#0.00000") Then
                                        smxlWorkSheet.Cells(j, iColumn).Interior.Color = objColorChangedToColor
                                    End If

                                Case Else
                                    ' Zero amounts are left blank rather than shown as 0.00.
                                    If dRetroArray(i, iColumn) = 0 Then
                                        smxlWorkSheet.Cells(j, iColumn) = ""
                                    Else
                                        smxlWorkSheet.Cells(j, iColumn) = Format(dRetroArray(i, iColumn), "#,##0.00")
                                        smxlWorkSheet.Cells(j, iColumn).NumberFormat = "#,##0.00_);(#,##0.00)"
                                    End If

                                    ' sScheduleMessage still holds the empty string it was given
                                    ' above, so this clears column 7 for schedule 9999 and for
                                    ' rows past the max-paydowns row. The totals row is excluded
                                    ' by the 999 marker.
                                    If iColumn = 7 AndAlso (iRetroViewWhichSchedule = 9999 Or i > iRetroViewScheduleShowMaxPaydownsRow) AndAlso dRetroArray(i, 0) <> 999 Then
                                        smxlWorkSheet.Cells(j, iColumn) = sScheduleMessage
                                        smxlWorkSheet.Cells(j, iColumn).HorizontalAlignment = XlHAlign.xlHAlignCenter
                                    End If
                            End Select

                            ' The test reads the array value, not the cell, so a payment-down that
                            ' was blanked on screen above is still counted. dPaydownTotal stays
                            ' negative; for example, -100 and -250 give -350, which is shown later
                            ' as 350.00.
                            If iColumn = 7 AndAlso dRetroArray(i, 7) < 0 AndAlso dRetroArray(i, 0) <> 999 Then  'Find pay downs 29-JAN-03 
                                bmPaydownFound = True
                                dPaydownTotal = dPaydownTotal + dRetroArray(i, 7)
                            End If

                        Next iColumn

                        ' A 999 in column 0 marks the totals row. Its column 7, 6 and 2 values
                        ' feed the summary rows, and Exit For leaves any array rows after it
                        ' unwritten.
                        If dRetroArray(i, 0) = 999 Then

                            ' This section formats the last Totals Row for the Column G Pay downs total.
                            dDueTotal = dRetroArray(i, 7)
                            dAcqDue = dRetroArray(i, 6)

                            smxlWorkSheet.Cells(j, 1) = "Totals"
                            smxlWorkSheet.Cells(j, 1).Interior.Color = objColor_LightGreen

                            ' Stated and effective rate totals have no meaning as sums, so those
                            ' two cells are blanked on the totals row.
                            smxlWorkSheet.Cells(j, 11) = ""
                            smxlWorkSheet.Cells(j, 12) = ""

                            dGTot1 = dRetroArray(i, 2)

                            '06-NOV-02  Adding Early Payoff
                            Try
                                ' Early payoff is flagged only when the totals row is not the last
                                ' array row, and its column 4 total matches row 0 column 9 at two
                                ' decimals. The label goes in column 8 of the last data row above.
                                ' Any error here is ignored so the totals still get formatted.
                                If i < UBound(dRetroArray) Then
                                    If Format(dRetroArray(i, 4), "#,##0.00") = Format(dRetroArray(0, 9), "#,##0.00") Then
                                        smxlWorkSheet.Cells(j - 1, 8) = "Early Payoff"
                                    End If
                                End If
                            Catch eEarlyPayoff As Exception
                            End Try

                            ' The totals row is refilled light green across the whole table width,
                            ' and column 14 is then set back to pink.
                            sSSColumn = "a" & Format(j, "0")
                            sCellLo = LCase(modfunGetSSColumn(FL.iRetroColumns)) & Format(j, "0")
                            smxlWorkSheet.Range(sSSColumn, sCellLo).Interior.Color = objColor_LightGreen

                            If iRetroViewWhichSchedule = 9999 Then smxlWorkSheet.Cells(j, 7) = ""

                            smxlWorkSheet.Cells(j, 14).Interior.Color = objColor_PinkColor
                            Exit For
                        End If
                    Next i


                    'New Total In and Total Out tests and actions after looking at the which?.xls modCompoundSWCCoder.modFunSWCAccrete changes.
                    If bmPaydownFound Or dDueTotal <> 0 Then '31-JAN-05
                        'This one breaks all the others out.  The first past through to just get the total is not used for screen or printing.

                        j = j + 1
                        If bmPaydownFound Then
                            smxlWorkSheet.Cells(j, 1) = "Plus G (Up)"
                            smxlWorkSheet.Cells(j, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(j, 2) = Format$(dPaydownTotal * -1, "#,##0.00")
                            smxlWorkSheet.Cells(j, 2).HorizontalAlignment = XlHAlign.xlHAlignRight
                            smxlWorkSheet.Cells(j, 2).NumberFormat = "#,##0.00_);(#,##0.00)"

                        End If
                        If dDueTotal <> 0 Then
                            smxlWorkSheet.Cells(j, 5) = "Plus G"
                            smxlWorkSheet.Cells(j, 5).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(j, 6) = Format$(dDueTotal, "#,##0.00")
                            smxlWorkSheet.Cells(j, 6).HorizontalAlignment = XlHAlign.xlHAlignRight
                            smxlWorkSheet.Cells(j, 6).NumberFormat = "#,##0.00_);(#,##0.00)"
                        End If

                        'Print Actual Total
                        j = j + 1
                        If bmPaydownFound Then ' Total-In
                            smxlWorkSheet.Cells(j, 1) = "Actual Total in"
                            smxlWorkSheet.Cells(j, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            ' Worked case: dPaydownTotal -350 and a column 2 total of 10,000 give
                            ' 350 + 10,000 = 10,350.00 as "Actual Total in".
                            smxlWorkSheet.Cells(j, 2) = Format$(dPaydownTotal * -1 + dGTot1, "#,##0.00")
                            smxlWorkSheet.Cells(j, 2).HorizontalAlignment = XlHAlign.xlHAlignRight
                            smxlWorkSheet.Cells(j, 2).NumberFormat = "#,##0.00_);(#,##0.00)"
                        End If

                        If dDueTotal <> 0 Then
                            smxlWorkSheet.Cells(j, 5) = "Adjusted Total In"
                            smxlWorkSheet.Cells(j, 5).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            ' Adds the column 6 total to the column 7 total from the totals row.
                            ' For example, 95,000 + 350 shows as 95,350.00.
                            smxlWorkSheet.Cells(j, 6) = Format$(dAcqDue + dDueTotal, "#,##0.00")
                            smxlWorkSheet.Cells(j, 6).HorizontalAlignment = XlHAlign.xlHAlignRight
                            smxlWorkSheet.Cells(j, 6).NumberFormat = "#,##0.00_);(#,##0.00)"
                        End If

                    End If

                    ' The notes start on the row after the banner and go one per row in the column
                    ' right of the table, beside the heading rows and the first data rows.
                    iWidthCounter = iWidthCounter + 1
                    smxlWorkSheet.Cells(iWidthCounter, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iWidthCounter, iRetroColumns + 1) = " M) Blended Rate = SUM of (Prior Par * Stated Rate for a year) for all rows / SUM (Prior Par) for all rows."

                    iWidthCounter = iWidthCounter + 1
                    smxlWorkSheet.Cells(iWidthCounter, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iWidthCounter, iRetroColumns + 1) = "   Blended Rate can be considered a Dollar Weighted Average Rate as if each row was an individual record."

                    iWidthCounter = iWidthCounter + 1
                    smxlWorkSheet.Cells(iWidthCounter, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iWidthCounter, iRetroColumns + 1) = " L) Effective Rate = result of an iterative process wherein Effective Rate is adjusted until column I Deferral is"

                    iWidthCounter = iWidthCounter + 1
                    smxlWorkSheet.Cells(iWidthCounter, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iWidthCounter, iRetroColumns + 1) = "    reduced to zero by the end of the term.  If no rate changes, Effective Rate should near or equal Excel IRR result using column J original Book Value and column B."

                    iWidthCounter = iWidthCounter + 1
                    smxlWorkSheet.Cells(iWidthCounter, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iWidthCounter, iRetroColumns + 1) = "    Iterations amortize Deferral as the difference between Blended Rate and Effective Rate being sought (which is increased and decreased with each iteration)."

                    iWidthCounter = iWidthCounter + 1
                    smxlWorkSheet.Cells(iWidthCounter, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iWidthCounter, iRetroColumns + 1) = " K) Stated Rate is the earnings rate in each monthly import file."

                    iWidthCounter = iWidthCounter + 1
                    smxlWorkSheet.Cells(iWidthCounter, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iWidthCounter, iRetroColumns + 1) = "    Totals Row for column M Blended Rate should be virtually identical to column K Stated Rate."

                    '06-NOV-02  Adding format to open by column size
                    smxlWorkSheet.Columns.AutoFit()

                    ' Missing.Value fills every optional SaveAs and Close argument this call does
                    ' not set, so Excel uses its defaults for them.
                    Dim oMissing As Object = System.Reflection.Missing.Value

                    '22-AUG-2B Delete the file by using standard delete method
                    modDataFunDeleteAFileNew(sPath)

                    ' xlOpenXMLWorkbook matches the .xlsx extension in sPath. The file is saved
                    ' before Close is called with False, so no changes are lost.
                    smxlWorkBook.SaveAs(sPath, XlFileFormat.xlOpenXMLWorkbook, oMissing, oMissing, oMissing, oMissing, XlSaveAsAccessMode.xlExclusive, oMissing, oMissing, oMissing, oMissing, oMissing)

                    Try
                        ' A failure while closing or quitting only raises
                        ' bmPopulateExcelWithColorError. The saved file is already on disk, so the
                        ' run continues to the cleanup.
                        smxlWorkBook.Close(False, oMissing, oMissing)
                        smxlapp.Quit()
                    Catch eHere As Exception
                        bmPopulateExcelWithColorError = True 'Flag up for after Excel quits. See finally.
                        sDollarColumn = eHere.ToString
                    End Try

' Reached both by falling through after a normal save and by the cancel jumps, so the release
' steps below run on both paths.
Exit_Finally:

                    ' On cancel nothing was saved, so the workbook is closed without saving and
                    ' Excel quits. Errors are swallowed because the objects may already be closed.
                    If bmCancelPBar Then
                        Try
                            smxlWorkBook.Close(False)
                            smxlapp.Quit()
                        Catch
                        End Try
                    End If

                    '30-SEP-2C  Moved all this duplicated stuff up from two places above and where it occurs when exiting successfully below

                    ' The last process in building the spreadsheet was to save and close these three objects.
                    '21-JUL-04 Finally to the rescure Unkanu problem.
                    releaseObject(smxlapp)
                    releaseObject(smxlWorkBook)
                    releaseObject(smxlWorkSheet)

                    '04-OCT-02 Oops, needed to close the SW visible and workbook.
                    modExcelCloseVariables()

                    ' The finished file is opened through qsubShell only when the run was not
                    ' cancelled, after Excel has been released and the file has been saved and
                    ' closed.
                    If Not bmCancelPBar Then
                        ModForm.psubShowPopulateMessage()
                        ModForm.qsubShell(sPath, "Excel", True)
                    End If

                Catch eFinale As Exception
                    ' Best-effort shutdown: the workbook is closed unsaved and Excel quits,
                    ' ignoring any errors, before the shared variables are reset and the two error
                    ' messages are returned.
                    Try
                        smxlWorkBook.Close(False)
                        smxlapp.Quit()
                    Catch
                    End Try
                    modExcelCloseVariables()
                    arExcelData = New System.Collections.ArrayList
                    arExcelData.Add("Excel interface error" & smFeed)
                    arExcelData.Add("Unable to populate worksheet with data values")
                    Return arExcelData
                End Try

            Catch eRetry As Exception

                ' Rest the retry variable and would error trap handle this.  Must retain os
                ' The three variables used to call the Excel worksheet after the first time.
                If iExcelTry = 1 Then
                    modExcelCloseVariables()

                End If
                arExcelData = New System.Collections.ArrayList
                arExcelData.Add("Excel interface error" & smFeed)
                arExcelData.Add("Could not call Excel worksheet - Catch of big Try Error" & smFeed & eRetry.ToString)
                Return arExcelData
            End Try
        Next iExcelTry
        ' Reached after a completed or cancelled run, so the list is empty on both of those paths.
        Return arExcelData
    End Function

End Module
