' Builds a loan schedule worksheet in Excel from one record's fields and the shared
' two-dimensional array ModFASBUSCLoans501.dRetroArray, saves it as a workbook in the user folder
' and then opens it. Control runs in this order: a busy-file check, a reset of the shared Excel
' variables, opening Excel if needed, a header block, five caption rows, a base row from array row
' 0, then one detail row per array row until the row marked 999 in column 0. After that come
' summary lines, footnotes, autofit, delete-and-save, close, release and shell-open. The
' module-level smxlapp, smxlWorkBook and smxlWorkSheet, and the moddata progress bar and
' bmCancelPBar flag, are shared with other routines.
Imports System.Reflection

Imports Microsoft.Office

Imports Microsoft.Office.Core

Imports Microsoft.Office.Interop

Imports Microsoft.Office.Interop.Excel

Partial Module ModExcelFormulas

        ''' <summary>
        ''' Returns an ArrayList of error lines, which is empty on success, on cancel and when the
        ''' target file is busy. samrecord is read by fixed index: 3 is the first pay month, 6 is
        ''' I/E, 7 is term, 17 is balloon term, 30 is record, 34 is P&amp;I, 44 is payments per
        ''' year, 50 is the interest-only flag, 52 is the reduction or constant, 54 is the file row
        ''' and 60 is accrual days. sParOrPrincipal is printed in captions and compared with "PAR"
        ''' without regard to case. An iRetroViewWhichSchedule of 9999 blanks column G on later rows
        ''' and on the totals row.
        ''' </summary>
        Friend Function modExcelVALREREL501(ByVal samrecord() As String, ByVal sParOrPrincipal As String, ByVal iRetroViewWhichSchedule As Integer) As ArrayList

        ' The list starts empty and is returned as is on every path that writes no error text, so
        ' callers must treat an empty list as "no error".
        Dim alErrors As ArrayList = New ArrayList

        Dim sRetroViewWhichScheduleFullYears = ""

        sRetroViewWhichScheduleFullYears = "BELTERA-PopulateExcel.xlsx"

        ' The same full path is used for the busy check, the delete, SaveAs and the final shell
        ' open, so all four act on one file.
        sRetroViewWhichScheduleFullYears = moddata.modfungetVALRERELUserFolderpath & sRetroViewWhichScheduleFullYears

        ' If the workbook is reported busy, the function returns at once with the empty list, so
        ' nothing is written and the caller gets no error message.
        If moddata.moddatafunIsFileBusy(sRetroViewWhichScheduleFullYears) Then

            modExcelVALREREL501 = alErrors
            Exit Function

        End If

        ' This runs before the Nothing test on smxlapp below, so whatever state it leaves in the
        ' shared Excel references decides whether a new Excel instance is opened.
        modExcelCloseVariables()

        Dim ipass = 0

        ' The loop body runs a single time with ipass = 1, and the outer Catch tests that value
        ' before resetting the shared variables.
        For ipass = 1 To 1

            Try

                If smxlapp Is Nothing Then

                    ' If Excel cannot be opened, two error lines are returned and no worksheet
                    ' work is attempted.
                    If Not modfunExcelOpenExcel() Then

                        alErrors = New ArrayList

                        alErrors.Add("Excel interface error" & moddata.smFeed)
                        alErrors.Add("Could not create an Excel worksheet during initial setup")

                        modExcelVALREREL501 = alErrors

                        Exit Function

                    End If

                End If

                ' The progress bar maximum is the last row index of dRetroArray plus 10 for the
                ' header rows; for a last index of 360 the bar runs to 370. Later calls pass iREP
                ' as the position. UBound throws if the array has no rows, and the outer Catch
                ' handles that.
                moddata.ModForm.qsubPBar(-1, UBound(ModFASBUSCLoans501.dRetroArray, 1) + 10, "Formatting " & UBound(ModFASBUSCLoans501.dRetroArray, 1) & " Payment and Total rows prior to opening Excel")

                Dim iAddOrSubtract As Integer = 0

                ' A non-zero accrual-day count shifts the first date back one step and adds an
                ' accrual footnote. CInt throws on non-numeric text, and because this line sits
                ' outside the inner Try, the outer Catch reports it.
                If CInt(samrecord(60)) <> 0 Then iAddOrSubtract = 1


                Try

                    ' Negative column-7 amounts on detail rows are summed into dSumNegG, and the
                    ' totals row's columns 7 and 6 are captured in dTotalG and dTotalH; the
                    ' summary lines below the table are built only from these.
                    Dim bNegG = False

                    Dim dSumNegG As Double = 0
                    Dim dTotalG = 0.0
                    Dim dTotalH = 0.0

                    Dim sStartFrom As String = ""
                    Dim sEndAt As String = ""
                    Dim DCarryingBalance As Double = 0
                    Dim iColor As Integer = 0
                    Dim sColumn As String = ""
                    Dim sIncomeOrExpense As String = "Nothing"
                    Dim sColIorH As String = ""

                    ' Holds the dark band row. Footnotes are stacked one row at a time in the
                    ' column just right of the table, starting on the row below this one.
                    Dim iFinalNumberRowForCorrectingNegGFootnote As Integer = 0

                    Select Case samrecord(6)

                        Case "I"

                            '6/13/07 - Change Income/Discount and Expense/premium below.
                            '   E adds to book value, I subtracts from BV.
                            '   Add back discount using +I, then ADD premium using +H
                            '   This was changed but never updated here.

                            If UCase(sParOrPrincipal) = "PAR" Then

                                sIncomeOrExpense = "Discount"

                            Else

                                sIncomeOrExpense = "Income"

                            End If

                            sColIorH = "H-I"

                        Case "E"

                            '6/13/07 - Change Income/Discount and Expense/premium below.
                            '   E adds to book value, I subtracts from BV.
                            '   Add back discount using +I, then ADD premium using +H
                            '   This was changed but never updated here.

                            If UCase(sParOrPrincipal) = "PAR" Then

                                sIncomeOrExpense = "Premium"

                            Else

                                sIncomeOrExpense = "Expense"

                            End If

                            sColIorH = "H+I"

                    End Select

                    ' https://www.rapidtables.com/web/color/RGB_Color.html 

                    Dim HighlightPaidFill As Color = System.Drawing.Color.FromArgb(183, 222, 232)       ' Light Blue, ms word, formatted as Actual Payments     
                    Dim HighlightToPost As Color = System.Drawing.Color.FromArgb(183, 222, 232)         ' Light Blue, ms word, formatted as Actual Payments     
                    Dim HighlightRow As Color = System.Drawing.Color.FromArgb(230, 230, 230)            ' Light Gray     
                    Dim HighlightColumn As Color = System.Drawing.Color.FromArgb(230, 184, 183)         ' Light Pink   
                    Dim HighlightEarlyPayoffAdjustment As Color = System.Drawing.Color.FromArgb(197, 217, 241)         ' Light Blue   
                    Dim HighlightYellow = System.Drawing.Color.FromArgb(242, 220, 219)                   ' Light Pink, Col N Posted to GL  
                    Dim HighlightDark = System.Drawing.Color.FromArgb(54, 96, 146)                      ' Dark Blue 
                    Dim HighlightNotPredicted = System.Drawing.Color.FromArgb(196, 189, 151)            ' Tan - rate differs from the prior row.

                    Dim sLeftPayOnly As String = ""

                   
                    Dim iREP = 0

                    ' Header rows are numbered by iREP, so the optional Accrual Days and Balloon
                    ' Term rows push later rows down. With both present, "Payments per year" lands
                    ' on row 6; with neither, it lands on row 4.
                    iREP = 1
                    smxlWorkSheet.Cells(iREP, 1) = "Record"
                    smxlWorkSheet.Cells(iREP, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iREP, 2) = samrecord(30)
                    smxlWorkSheet.Cells(iREP, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iREP, 3) = "File Row " & samrecord(54)
                    smxlWorkSheet.Cells(iREP, 3).HorizontalAlignment = XlHAlign.xlHAlignLeft

                    iREP = iREP + 1
                    smxlWorkSheet.Cells(iREP, 1) = "1st Pay Month"
                    smxlWorkSheet.Cells(iREP, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iREP, 2) = moddata.modfunGetAlphaMonthTickYear(samrecord(3))
                    smxlWorkSheet.Cells(iREP, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft

                    ' This row appears for any non-zero accrual value, negative ones included,
                    ' matching the iAddOrSubtract test above.
                    If CInt(samrecord(60)) <> 0 Then

                        iREP = iREP + 1
                        smxlWorkSheet.Cells(iREP, 1) = "Accrual Days"
                        smxlWorkSheet.Cells(iREP, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                        smxlWorkSheet.Cells(iREP, 2) = samrecord(60)
                        smxlWorkSheet.Cells(iREP, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft

                    End If

                    iREP = iREP + 1
                    smxlWorkSheet.Cells(iREP, 1) = "Term"
                    smxlWorkSheet.Cells(iREP, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iREP, 2) = samrecord(7)
                    smxlWorkSheet.Cells(iREP, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft

                    ' The Balloon Term row is written only when samrecord(17) is non-zero.
                    If samrecord(17) <> 0 Then

                        iREP = iREP + 1
                        smxlWorkSheet.Cells(iREP, 1) = "Balloon Term"
                        smxlWorkSheet.Cells(iREP, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                        smxlWorkSheet.Cells(iREP, 2) = samrecord(17)
                        smxlWorkSheet.Cells(iREP, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft

                    End If

                    iREP = iREP + 1
                    smxlWorkSheet.Cells(iREP, 1) = "Payments per year"
                    smxlWorkSheet.Cells(iREP, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iREP, 2) = samrecord(44)
                    smxlWorkSheet.Cells(iREP, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft

                    ' The payment description goes into column C of the "Payments per year" row
                    ' rather than a row of its own. A non-zero samrecord(52) below 1 is shown as a
                    ' percentage, so 0.0125 becomes "Reduction at 1.25000%". A value of 1 or more
                    ' is shown as a constant amount. A "T" in samrecord(50) overrides both with
                    ' "Interest only".
                    Dim sTemp = "P&I: " & samrecord(34)

                    If samrecord(52) <> 0 Then

                        If samrecord(52) < 1 Then
                            sTemp = sParOrPrincipal & " Reduction at " & Format(samrecord(52) * 100, "#0.00000") & "%"
                        Else
                            sTemp = "Constant " & sParOrPrincipal & ": " & samrecord(52)
                        End If

                    End If

                    If samrecord(50) = "T" Then
                        sTemp = "Interest only"

                    End If

                    smxlWorkSheet.Cells(iREP, 3) = sTemp
                    smxlWorkSheet.Cells(iREP, 3).HorizontalAlignment = XlHAlign.xlHAlignLeft

                    ' The progress bar is updated after the header block, before the cancel check
                    ' and before the caption rows are written.
                    moddata.ModForm.qsubPBar(iREP, 0, "")

                    ' A cancel jumps past the save; the workbook is closed unsaved, Excel quits and
                    ' the Excel objects are released. Because bmCancelPBar is set, the file is not opened.
                    If moddata.bmCancelPBar Then GoTo SkipFromExcelError

                    ' This dark band spans column A through the last retro column, with the letter
                    ' taken from modfunGetSSColumn. The cell just past the table on this row gets
                    ' the pink "IRR Calculation tips:" heading that the footnotes sit under.
                    iREP = iREP + 1

                    sStartFrom = "a" & Format(iREP, "0")
                    sEndAt = LCase(moddata.modfunGetSSColumn(ModFASBUSCLoans501.iRetroColumns)) & Format(iREP, "0")
                    smxlWorkSheet.Range(sStartFrom, sEndAt).Interior.Color = HighlightDark

                    smxlWorkSheet.Cells(iREP, (ModFASBUSCLoans501.iRetroColumns) + 1) = " IRR Calculation tips:"
                    smxlWorkSheet.Cells(iREP, (ModFASBUSCLoans501.iRetroColumns) + 1).Interior.Color = HighlightColumn

                    iFinalNumberRowForCorrectingNegGFootnote = iREP

                    iREP = iREP + 1

                    ' The first caption row shows each column's letter so that the formula
                    ' captions below can refer to columns by letter. Letters are mapped for
                    ' columns 1 to 18 only.
                    For icol = 1 To ModFASBUSCLoans501.iRetroColumns

                        Select Case icol

                            Case 1
                                sColumn = "A"
                            Case 2
                                sColumn = "B"
                            Case 3
                                sColumn = "C"
                            Case 4
                                sColumn = "D"
                            Case 5
                                sColumn = "E"
                            Case 6
                                sColumn = "F"
                            Case 7
                                sColumn = "G"
                            Case 8
                                sColumn = "H"
                            Case 9
                                sColumn = "I"
                            Case 10
                                sColumn = "J"
                            Case 11
                                sColumn = "K"
                            Case 12
                                sColumn = "L"
                            Case 13
                                sColumn = "M"
                            Case 14
                                sColumn = "N"
                            Case 15
                                sColumn = "O"
                            Case 16
                                sColumn = "P"
                            Case 17
                                sColumn = "Q"
                            Case 18
                                sColumn = "R"

                        End Select

                        smxlWorkSheet.Cells(iREP, icol) = sColumn
                        smxlWorkSheet.Cells(iREP, icol).Interior.Color = HighlightEarlyPayoffAdjustment
                        smxlWorkSheet.Cells(iREP, icol).HorizontalAlignment = XlHAlign.xlHAlignCenter

                    Next

                    iREP = iREP + 1

                    ' Columns 14 to 18 are written inside the Select, and columns below 14 are
                    ' written by the If block after it, so each cell is set exactly once. Column
                    ' 7's "Adjusted" and column 4's "E-C" are the only texts on this row.
                    For icol = 1 To ModFASBUSCLoans501.iRetroColumns

                        Select Case icol

                            Case 1
                                sColumn = ""
                            Case 2
                                sColumn = ""
                            Case 3
                                sColumn = ""
                            Case 4
                                sColumn = "E-C"
                            Case 5
                                sColumn = ""
                            Case 6
                                sColumn = ""
                            Case 7
                                sColumn = "Adjusted"
                            Case 8
                                sColumn = ""
                            Case 9
                                sColumn = ""
                            Case 10
                                sColumn = ""
                            Case 11
                                sColumn = ""
                            Case 12
                                sColumn = ""
                            Case 13
                                sColumn = ""
                            Case 14

                                smxlWorkSheet.Cells(iREP, icol) = ""
                                smxlWorkSheet.Cells(iREP, icol).Interior.Color = HighlightEarlyPayoffAdjustment

                            Case 15

                                smxlWorkSheet.Cells(iREP, icol) = ""
                                smxlWorkSheet.Cells(iREP, icol).Interior.Color = HighlightEarlyPayoffAdjustment

                            Case 16

                                smxlWorkSheet.Cells(iREP, icol) = ""
                                smxlWorkSheet.Cells(iREP, icol).Interior.Color = HighlightEarlyPayoffAdjustment

                            Case 17

                                smxlWorkSheet.Cells(iREP, icol) = ""
                                smxlWorkSheet.Cells(iREP, icol).Interior.Color = HighlightEarlyPayoffAdjustment

                            Case 18

                                smxlWorkSheet.Cells(iREP, icol) = ""
                                smxlWorkSheet.Cells(iREP, icol).Interior.Color = HighlightEarlyPayoffAdjustment
                                smxlWorkSheet.Cells(iREP, icol).HorizontalAlignment = XlHAlign.xlHAlignCenter

                        End Select

                        If icol < 14 Then

                            smxlWorkSheet.Cells(iREP, icol) = sColumn
                            smxlWorkSheet.Cells(iREP, icol).Interior.Color = HighlightEarlyPayoffAdjustment
                            smxlWorkSheet.Cells(iREP, icol).HorizontalAlignment = XlHAlign.xlHAlignCenter

                        End If


                    Next

                    iREP = iREP + 1

                    For icol = 1 To ModFASBUSCLoans501.iRetroColumns

                        Select Case icol

                            Case 1
                                sColumn = ""
                            Case 2
                                sColumn = "C + F + G"
                            Case 3
                                sColumn = "Prior H * K"
                            Case 4
                                sColumn = "Effective"
                            Case 5
                                sColumn = "Prior J * L"
                            Case 6
                                sColumn = sParOrPrincipal
                            Case 7
                                sColumn = sParOrPrincipal & " due"
                            Case 8
                                sColumn = "Prior H-F-G"
                            Case 9
                                sColumn = "Prior I-D"
                            Case 10
                                sColumn = sColIorH
                            Case 11
                                sColumn = ""
                            Case 12
                                sColumn = ""
                            Case 13
                                sColumn = ""
                            Case 14
                                sColumn = "Posted to GL"
                            Case 15
                                sColumn = ""
                            Case 16
                                sColumn = ""
                            Case 17
                                sColumn = "Column N"
                            Case 18
                                sColumn = ""
                        End Select

                        smxlWorkSheet.Cells(iREP, icol) = sColumn

                        smxlWorkSheet.Cells(iREP, icol).Interior.Color = HighlightEarlyPayoffAdjustment
                        smxlWorkSheet.Cells(iREP, icol).HorizontalAlignment = XlHAlign.xlHAlignCenter

                    Next

                    ' The loop has just painted column N light blue, so it is recolored pink here
                    ' to match the "Posted to GL" column in every detail row.
                    smxlWorkSheet.Cells(iREP, 14).Interior.Color = HighlightYellow

                    iREP = iREP + 1

                    For icol = 1 To ModFASBUSCLoans501.iRetroColumns

                        Select Case icol

                            Case 1
                                sColumn = ""
                            Case 2
                                sColumn = sParOrPrincipal & " In +"
                            Case 3
                                sColumn = sParOrPrincipal & " *"
                            Case 4
                                sColumn = "Interest minus"
                            Case 5
                                sColumn = "Book Value *"
                            Case 6
                                sColumn = "Payment"
                            Case 7
                                sColumn = "to Balance"
                            Case 8
                                sColumn = sParOrPrincipal
                            Case 9
                                sColumn = sIncomeOrExpense
                            Case 10
                                sColumn = "Book"
                            Case 11
                                sColumn = "Stated"
                            Case 12
                                sColumn = "Effective"
                            Case 13
                                sColumn = "This month"
                            Case 14
                                sColumn = "or to be"
                            Case 15
                                sColumn = "M-N"
                            Case 16
                                sColumn = "Running"
                            Case 17
                                sColumn = "Increase"
                            Case 18
                                sColumn = ""

                        End Select

                        smxlWorkSheet.Cells(iREP, icol) = sColumn

                        smxlWorkSheet.Cells(iREP, icol).Interior.Color = HighlightEarlyPayoffAdjustment
                        smxlWorkSheet.Cells(iREP, icol).HorizontalAlignment = XlHAlign.xlHAlignCenter

                    Next

                    iREP = iREP + 1

                    For icol = 1 To ModFASBUSCLoans501.iRetroColumns

                        Select Case icol

                            Case 1
                                sColumn = ""
                            Case 2
                                sColumn = "Interest"
                            Case 3
                                sColumn = "Stated Rate"
                            Case 4
                                sColumn = "Stated Interest"
                            Case 5
                                sColumn = "Effective Rate"
                            Case 6
                                sColumn = "In"
                            Case 7
                                sColumn = "Change"
                            Case 8
                                sColumn = "Balance"
                            Case 9
                                sColumn = "Balance"
                            Case 10
                                sColumn = "Value"
                            Case 11
                                sColumn = "Rate"
                            Case 12
                                sColumn = "Rate"
                            Case 13
                                sColumn = "Column D"
                            Case 14
                                sColumn = "Posted"
                            Case 15
                                sColumn = "Adjustment"
                            Case 16
                                sColumn = "Column O"
                            Case 17
                                sColumn = "(Decrease)"
                            Case 18
                                sColumn = "C + F"
                        End Select

                        smxlWorkSheet.Cells(iREP, icol) = sColumn

                        smxlWorkSheet.Cells(iREP, icol).Interior.Color = HighlightEarlyPayoffAdjustment
                        smxlWorkSheet.Cells(iREP, icol).HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Next

                    iREP = iREP + 1

                    Dim icolRetro = 0

                    ' The base row shows array row 0, the opening values before the first payment.
                    ' Columns 11 and 12 are rates in percent format, column 7 and column 14 hold
                    ' caption text, and the listed columns are left blank. Of the first 18
                    ' columns, only 8, 9 and 10 fall to Case Else and get formatted amounts.
                    For icolRetro = 1 To ModFASBUSCLoans501.iRetroColumns

                        Select Case icolRetro

                            Case 1

                                smxlWorkSheet.Cells(iREP, icolRetro) = "Payment - Month"
                                smxlWorkSheet.Cells(iREP, icolRetro).Interior.Color = HighlightEarlyPayoffAdjustment
                                smxlWorkSheet.Cells(iREP, icolRetro).HorizontalAlignment = XlHAlign.xlHAlignLeft

                            Case 7

                                smxlWorkSheet.Cells(iREP, icolRetro) = "Down (Up)"
                                smxlWorkSheet.Cells(iREP, icolRetro).Interior.Color = HighlightEarlyPayoffAdjustment
                                smxlWorkSheet.Cells(iREP, icolRetro).HorizontalAlignment = XlHAlign.xlHAlignCenter

                            Case 2, 3, 4, 5, 6, 13, 15, 16, 17, 18

                                smxlWorkSheet.Cells(iREP, icolRetro) = ""
                                smxlWorkSheet.Cells(iREP, icolRetro).Interior.Color = HighlightEarlyPayoffAdjustment

                            Case 11, 12

                                smxlWorkSheet.Cells(iREP, icolRetro) = ModFASBUSCLoans501.dRetroArray(0, icolRetro)
                                smxlWorkSheet.Cells(iREP, icolRetro).NumberFormat = "0.00000%"
                                smxlWorkSheet.Cells(iREP, icolRetro).Interior.Color = HighlightEarlyPayoffAdjustment

                            Case 14

                                smxlWorkSheet.Cells(iREP, icolRetro) = "M + Q"
                                smxlWorkSheet.Cells(iREP, icolRetro).Interior.Color = HighlightEarlyPayoffAdjustment
                                smxlWorkSheet.Cells(iREP, icolRetro).HorizontalAlignment = XlHAlign.xlHAlignCenter

                            Case Else

                                smxlWorkSheet.Cells(iREP, icolRetro) = Format(ModFASBUSCLoans501.dRetroArray(0, icolRetro), "#,##0.00")
                                smxlWorkSheet.Cells(iREP, icolRetro).NumberFormat = "#,##0.00_);(#,##0.00)"
                                smxlWorkSheet.Cells(iREP, icolRetro).Interior.Color = HighlightEarlyPayoffAdjustment

                        End Select

                    Next

                    ' The first paid-to date is built from samrecord(3) and samrecord(44). With
                    ' accrual days, it is moved back one modAddTime step, the same step each
                    ' detail row later moves forward. That way the accrual row takes the earlier
                    ' period and payment 001 gets the first paid-to date.
                    Dim dOriginationDate As Date = moddata.modGetDate(ModFASB.modfunFASBCreateFirstPaidToDate(samrecord(3), samrecord(44)), True)

                    If iAddOrSubtract <> 0 Then
                        dOriginationDate = moddata.modAddTime(dOriginationDate, -1, 1)
                    End If

                    Dim iHasAccrualPayment = 0

                    ' This is set only for a positive count, while iAddOrSubtract is set for any
                    ' non-zero count. It decides whether row 1 is labelled "Accrual" and whether
                    ' payment numbers are reduced by one.
                    If CInt(samrecord(60)) > 0 Then iHasAccrualPayment = 1

                    Try

                        ' Freezing panes below the base row keeps the captions in view while
                        ' scrolling. Any failure here is ignored, so the schedule is still
                        ' written.
                        smxlapp.ActiveWindow.SplitRow = iREP
                        smxlapp.ActiveWindow.SplitColumn = 0
                        smxlapp.ActiveWindow.FreezePanes = True

                    Catch ex As Exception

                    End Try

                    ' Each array row from 1 upward becomes one sheet row. On every fifth row the
                    ' progress bar is updated and a cancel jumps to the cleanup label. The loop
                    ' stops early at the row marked 999, so array rows after the totals row are
                    ' never written.
                    For iRetroView = 1 To UBound(ModFASBUSCLoans501.dRetroArray, 1)

                        If iRetroView Mod 5 = 0 Then

                            moddata.ModForm.qsubPBar(iREP, 0, "")

                            If moddata.bmCancelPBar Then
                                GoTo SkipFromExcelError
                            End If

                        End If

                        iREP = iREP + 1

                        ' Even array rows (2, 4, 6, and so on) get the light gray band. The colors
                        ' applied later in this row override it cell by cell.
                        If iRetroView Mod 2 = 0 Then
                            sStartFrom = "a" & Format(iREP, "0")
                            sEndAt = LCase(moddata.modfunGetSSColumn(ModFASBUSCLoans501.iRetroColumns)) & Format(iREP, "0")
                            smxlWorkSheet.Range(sStartFrom, sEndAt).Interior.Color = HighlightRow
                        End If

                        For icolRetro = 1 To ModFASBUSCLoans501.iRetroColumns

                            ' Column N is always pink. On the row equal to
                            ' iRetroViewScheduleShowMaxPaydownsRow, every other column is light
                            ' blue. The tan highlight on rate columns, applied further on,
                            ' replaces either of these.
                            If icolRetro = 14 Then

                                smxlWorkSheet.Cells(iREP, icolRetro).Interior.Color = HighlightYellow

                            ElseIf iRetroView = ModFASBUSCLoans501.iRetroViewScheduleShowMaxPaydownsRow Then

                                smxlWorkSheet.Cells(iREP, icolRetro).Interior.Color = HighlightPaidFill

                            End If

                            Select Case icolRetro

                                Case 1

                                    ' Nov. - yr., month - yearNov
                                    Dim sDate As String
                                    Dim sMonth As String

                                    ' ChangeDateToMDY gives mm/dd/yyyy, so Substring(6, 4) is the
                                    ' four-digit year. With an accrual payment, row 1 is labelled
                                    ' "Accrual", and row 2 shows payment number 2 - 1 = 1 as
                                    ' "001", followed by the year and the month text.
                                    sDate = moddata.ChangeDateToMDY(dOriginationDate) ' Change date to mm/dd/yyyy

                                    sMonth = moddata.modFunGetAlphaMonth(sDate)

                                    If iRetroView = 1 And iHasAccrualPayment > 0 Then
                                        smxlWorkSheet.Cells(iREP, icolRetro) = "Accrual  - " & sDate.Substring(6, 4) & "-" & sMonth ' format year to 6,4
                                    Else
                                        smxlWorkSheet.Cells(iREP, icolRetro) = Format(iRetroView - iHasAccrualPayment, "000") & " - " & sDate.Substring(6, 4) & "-" & sMonth ' format year to 6,4
                                    End If

                                    smxlWorkSheet.Cells(iREP, icolRetro).HorizontalAlignment = XlHAlign.xlHAlignLeft

                                    ' The date advances only after the label is written, so each
                                    ' following row shows the next period.
                                    dOriginationDate = moddata.modAddTime(dOriginationDate, 1, 1)

                                Case 11, 12

                                    ' Rates are written as raw doubles with a percent format. They
                                    ' are compared with the previous array row as five-decimal
                                    ' strings, and row 1 is compared with base row 0. So 0.05250
                                    ' against 0.05250 stays uncolored, while 0.05250 against
                                    ' 0.05500 turns tan.
                                    smxlWorkSheet.Cells(iREP, icolRetro) = ModFASBUSCLoans501.dRetroArray(iRetroView, icolRetro)
                                    smxlWorkSheet.Cells(iREP, icolRetro).NumberFormat = "0.00000%"

                                    If Format(ModFASBUSCLoans501.dRetroArray(iRetroView - 1, icolRetro), "#0.00000") = Format(ModFASBUSCLoans501.dRetroArray(iRetroView, icolRetro), "#0.00000") Then

                                    Else

                                        smxlWorkSheet.Cells(iREP, icolRetro).Interior.Color = HighlightNotPredicted

                                    End If

                                Case Else

                                    ' Zero amounts leave the cell blank instead of showing 0.00.
                                    If ModFASBUSCLoans501.dRetroArray(iRetroView, icolRetro) = 0 Then

                                        smxlWorkSheet.Cells(iREP, icolRetro) = ""

                                    Else

                                        smxlWorkSheet.Cells(iREP, icolRetro) = Format(ModFASBUSCLoans501.dRetroArray(iRetroView, icolRetro), "#,##0.00")

                                        smxlWorkSheet.Cells(iREP, icolRetro).NumberFormat = "#,##0.00_);(#,##0.00)"

                                    End If

                                    ' Column G is overwritten with sLeftPayOnly when the schedule
                                    ' is 9999, or when the row is past the max-paydowns row. The
                                    ' totals row is excluded because it has its own handling
                                    ' below.
                                    If icolRetro = 7 Then

                                        If iRetroViewWhichSchedule = 9999 Or iRetroView > ModFASBUSCLoans501.iRetroViewScheduleShowMaxPaydownsRow Then

                                            If ModFASBUSCLoans501.dRetroArray(iRetroView, 0) <> 999 Then

                                                smxlWorkSheet.Cells(iREP, icolRetro) = sLeftPayOnly
                                                smxlWorkSheet.Cells(iREP, icolRetro).HorizontalAlignment = XlHAlign.xlHAlignCenter

                                            End If

                                        End If

                                    End If

                            End Select

                            ' Negative column-7 amounts on non-total rows are summed. For example,
                            ' -100 and -50 give a dSumNegG of -150, which is later shown as
                            ' 150.00.
                            Select Case icolRetro

                                Case 7

                                    If ModFASBUSCLoans501.dRetroArray(iRetroView, 7) < 0 Then

                                        If ModFASBUSCLoans501.dRetroArray(iRetroView, 0) <> 999 Then

                                            bNegG = True
                                            dSumNegG = dSumNegG + ModFASBUSCLoans501.dRetroArray(iRetroView, 7)

                                        End If

                                    End If

                            End Select

                        Next

                        ' The 999 marker in column 0 identifies the totals row. Its column 7 and 6
                        ' values and its column 2 carrying balance are captured for the summary
                        ' lines. The whole row is repainted light blue, column N is set back to
                        ' pink, and the loop exits.
                        If ModFASBUSCLoans501.dRetroArray(iRetroView, 0) = 999 Then

                            dTotalG = ModFASBUSCLoans501.dRetroArray(iRetroView, 7)
                            dTotalH = ModFASBUSCLoans501.dRetroArray(iRetroView, 6)

                            smxlWorkSheet.Cells(iREP, 1) = "Totals"
                            smxlWorkSheet.Cells(iREP, 1).Interior.Color = HighlightEarlyPayoffAdjustment

                            smxlWorkSheet.Cells(iREP, 11) = ""
                            smxlWorkSheet.Cells(iREP, 12) = ""

                            DCarryingBalance = ModFASBUSCLoans501.dRetroArray(iRetroView, 2)
                            Dim DTotalGPosted As Double = ModFASBUSCLoans501.dRetroArray(iRetroView, 7)

                            Try

                                ' The "Early Payoff" check runs only when the totals row is not
                                ' the array's last row. If column 4 of the totals row equals
                                ' column 9 of base row 0 at two decimals, column H of the
                                ' preceding payment row is labelled "Early Payoff". Errors in this
                                ' check are ignored.
                                If iRetroView < UBound(ModFASBUSCLoans501.dRetroArray, 1) Then

                                    If Format(ModFASBUSCLoans501.dRetroArray(iRetroView, 4), "#,##0.00") = Format(ModFASBUSCLoans501.dRetroArray(0, 9), "#,##0.00") Then

                                        smxlWorkSheet.Cells(iREP - 1, 8) = "Early Payoff"

                                    End If

                                End If

                            Catch ex As Exception

                            End Try

                            sStartFrom = "a" & Format(iREP, "0")
                            sEndAt = LCase(moddata.modfunGetSSColumn(ModFASBUSCLoans501.iRetroColumns)) & Format(iREP, "0")
                            smxlWorkSheet.Range(sStartFrom, sEndAt).Interior.Color = HighlightEarlyPayoffAdjustment

                            If iRetroViewWhichSchedule = 9999 Then

                                smxlWorkSheet.Cells(iREP, 7) = ""

                            End If

                            smxlWorkSheet.Cells(iREP, 14).Interior.Color = HighlightYellow

                            Exit For

                        End If

                    Next

                    ' Up to two extra rows are added below the totals. Columns A and B show the
                    ' reversed negative-G sum and "Actual Total in" (reversed sum plus the
                    ' carrying balance), so -150 and 10,000 give 150.00 and 10,150.00. Columns E
                    ' and F show total G and "Adjusted Total In" (total H plus total G), so 9,800
                    ' and 200 give 10,000.00.
                    If bNegG Or dTotalG <> 0 Then

                        iREP = iREP + 1

                        If bNegG Then

                            smxlWorkSheet.Cells(iREP, 1) = "Plus G (Up)"
                            smxlWorkSheet.Cells(iREP, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iREP, 2) = Format((dSumNegG * -1), "#,##0.00")
                            smxlWorkSheet.Cells(iREP, 2).HorizontalAlignment = XlHAlign.xlHAlignRight
                            smxlWorkSheet.Cells(iREP, 2).NumberFormat = "#,##0.00_);(#,##0.00)"

                        End If

                        If dTotalG <> 0 Then

                            smxlWorkSheet.Cells(iREP, 5) = "Plus G"
                            smxlWorkSheet.Cells(iREP, 5).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iREP, 6) = Format(dTotalG, "#,##0.00")
                            smxlWorkSheet.Cells(iREP, 6).HorizontalAlignment = XlHAlign.xlHAlignRight
                            smxlWorkSheet.Cells(iREP, 6).NumberFormat = "#,##0.00_);(#,##0.00)"

                        End If

                        iREP = iREP + 1

                        If bNegG Then

                            smxlWorkSheet.Cells(iREP, 1) = "Actual Total in"
                            smxlWorkSheet.Cells(iREP, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iREP, 2) = Format(((dSumNegG * -1) + DCarryingBalance), "#,##0.00")
                            smxlWorkSheet.Cells(iREP, 2).HorizontalAlignment = XlHAlign.xlHAlignRight
                            smxlWorkSheet.Cells(iREP, 2).NumberFormat = "#,##0.00_);(#,##0.00)"

                        End If

                        If dTotalG <> 0 Then

                            smxlWorkSheet.Cells(iREP, 5) = "Adjusted Total In"
                            smxlWorkSheet.Cells(iREP, 5).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iREP, 6) = Format(dTotalH + dTotalG, "#,##0.00")
                            smxlWorkSheet.Cells(iREP, 6).HorizontalAlignment = XlHAlign.xlHAlignRight
                            smxlWorkSheet.Cells(iREP, 6).NumberFormat = "#,##0.00_);(#,##0.00)"

                        End If

                    End If

                    ' Footnotes fill the column just past the table, one per row below the "IRR
                    ' Calculation tips:" heading. The accrual note is inserted only when
                    ' iAddOrSubtract is non-zero, which pushes the two column notes down one row.
                    iFinalNumberRowForCorrectingNegGFootnote = iFinalNumberRowForCorrectingNegGFootnote + 1

                    smxlWorkSheet.Cells(iFinalNumberRowForCorrectingNegGFootnote, (ModFASBUSCLoans501.iRetroColumns) + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iFinalNumberRowForCorrectingNegGFootnote, (ModFASBUSCLoans501.iRetroColumns) + 1) = " Set column B beginning row, prior to payments, as column J, but negative, such as Brow =-Jrow.  Select another cell and enter:  =IRR(Brow:Bfinalpaymentrow) * 12"

                    If iAddOrSubtract <> 0 Then
                        iFinalNumberRowForCorrectingNegGFootnote = iFinalNumberRowForCorrectingNegGFootnote + 1
                        smxlWorkSheet.Cells(iFinalNumberRowForCorrectingNegGFootnote, (ModFASBUSCLoans501.iRetroColumns) + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                        smxlWorkSheet.Cells(iFinalNumberRowForCorrectingNegGFootnote, (ModFASBUSCLoans501.iRetroColumns) + 1) = " If schedule includes Accrued Interest as the first payment, exclude that row.  Set Baccruedinterestrow =-Jaccruedinterestrow."
                    End If

                    iFinalNumberRowForCorrectingNegGFootnote = iFinalNumberRowForCorrectingNegGFootnote + 1
                    smxlWorkSheet.Cells(iFinalNumberRowForCorrectingNegGFootnote, (ModFASBUSCLoans501.iRetroColumns) + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iFinalNumberRowForCorrectingNegGFootnote, (ModFASBUSCLoans501.iRetroColumns) + 1) = " Column J:  Book Value, Carrying Balance, Cost Basis all mean the same - Par or Principal plus premium/expense or minus discount/income."

                    iFinalNumberRowForCorrectingNegGFootnote = iFinalNumberRowForCorrectingNegGFootnote + 1
                    smxlWorkSheet.Cells(iFinalNumberRowForCorrectingNegGFootnote, (ModFASBUSCLoans501.iRetroColumns) + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iFinalNumberRowForCorrectingNegGFootnote, (ModFASBUSCLoans501.iRetroColumns) + 1) = " Column L:  Effective Rate:  Effective Interest Method, Constant Yield, Level Yield all mean the same - an interest rate required to bring column I to zero."

                    ' Autofit runs after all cells are written, so the widths fit the final
                    ' contents, including the long footnotes.
                    smxlWorkSheet.Columns.AutoFit()

                    ' Missing.Value fills the optional COM parameters of SaveAs and Close that are
                    ' not given.
                    Dim missing As Object = System.Reflection.Missing.Value

                    ' Any earlier copy at the target path is removed first, so SaveAs writes a new
                    ' file in Open XML format with exclusive access.
                    moddata.modDataFunDeleteAFileNew(sRetroViewWhichScheduleFullYears)
                    smxlWorkBook.SaveAs(sRetroViewWhichScheduleFullYears, XlFileFormat.xlOpenXMLWorkbook, missing, missing, missing, missing, XlSaveAsAccessMode.xlExclusive, missing, missing, missing, missing, missing)

                    Try

                        ' The workbook is closed without saving again, since SaveAs has just
                        ' written it. A failure here sets bmPopulateExcelWithColorError, and the
                        ' code still goes on to release the objects and open the file.
                        smxlWorkBook.Close(False, missing, missing)

                        smxlapp.Quit()

                    Catch ex As Exception

                        ModFormatExcel.bmPopulateExcelWithColorError = True

                        sColumn = ex.ToString

                    End Try

' This label is reached both by normal flow and by the cancel jumps. Only on cancel does it close
' the workbook and quit Excel here.
SkipFromExcelError:

                    If moddata.bmCancelPBar Then
                        Try
                            smxlWorkBook.Close(False)
                            smxlapp.Quit()
                        Catch
                        End Try
                    End If

                    ' The COM references are released before the shared variables are reset. The
                    ' saved file is opened in Excel only when no cancel occurred, and only after
                    ' the populate message is shown.
                    ModFormatExcel.releaseObject(smxlapp)
                    ModFormatExcel.releaseObject(smxlWorkBook)
                    ModFormatExcel.releaseObject(smxlWorkSheet)

                    modExcelCloseVariables()

                    If moddata.bmCancelPBar = False Then

                        moddata.ModForm.psubShowPopulateMessage()
                        moddata.ModForm.qsubShell(sRetroViewWhichScheduleFullYears, "Excel", True)

                    End If

                Catch ex As Exception

                    ' This handles errors raised while the sheet is being written. It closes
                    ' without saving, quits Excel, resets the shared variables and returns the
                    ' "Unable to populate" lines.
                    Try

                        If smxlWorkBook IsNot Nothing Then smxlWorkBook.Close(False)
                        If smxlapp IsNot Nothing Then smxlapp.Quit()

                    Catch

                    End Try

                    modExcelCloseVariables()

                    alErrors = New ArrayList

                    alErrors.Add("Excel interface error" & moddata.smFeed)
                    alErrors.Add("Unable to populate worksheet with data values")

                    modExcelVALREREL501 = alErrors

                    Exit Function

                End Try

            Catch ex As Exception

                ' This handles errors outside the inner Try, such as opening Excel, the CInt on
                ' accrual days or UBound on dRetroArray. The returned lines include the full
                ' exception text.
                If ipass = 1 Then modExcelCloseVariables()

                alErrors = New ArrayList

                alErrors.Add("Excel interface error" & moddata.smFeed)
                alErrors.Add("Could not call Excel worksheet - Catch of big Try Error" & moddata.smFeed & ex.ToString)

                modExcelVALREREL501 = alErrors

                Exit Function

            End Try

        Next ipass

        ' Reached after success or cancel, this returns the list still empty.
        modExcelVALREREL501 = alErrors

    End Function

End Module
