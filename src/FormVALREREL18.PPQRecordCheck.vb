Imports System.Math
Imports System.IO
Imports System.Drawing.Printing
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Public Class FormVALREREL18
    Inherits MasterForm

    ''' <summary>
    ''' idorow is the row number shown in messages and stored as the record key; sRow holds columns
    ''' A onward separated by cmChar. Every path that reaches the end returns True, and error text
    ''' is written only when idorow is above zero.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForPPQ(ByVal idorow As Integer, ByVal sRow As String) As Boolean

        Dim sAns As String = ""
        Dim sTest As String
        ' Starts at 1 and becomes -1 when column C is negative. Each later multiplication by it
        ' flips the sign, so the same statement makes amounts positive for the calculation and
        ' negative again afterward.
        Dim lMultiplyNegativesToMakePositive As Double
        Dim sSplit() As String
        Dim n As Integer
        Dim iYear As Integer
        Dim dAns As Double
        ' Set when column I, J or K holds a usable value; only then does the cross-field test run.
        Dim bGotKNumber As Boolean

        ' Starts as the formatted row number, e.g. 1234 gives "1,234", and later gains the column
        ' A text for the error heading.
        samRecord(30) = Format(idorow, "#,##0")
        sdesc0 = samRecord(30) 'save for error message
        sdesc1 = "" 'ready for First Name possibility
        sWorksheetName = ""  'not yet known
        sWorksheetRow = "" 'not yet known
        ' SKIP remains the result for blank rows, header rows, rows with fewer than four columns
        ' and rows with an empty column D.
        samRecord(1) = "SKIP" 'tentative result
        lMultiplyNegativesToMakePositive = 1.0
        ReDim sSplit(2)
        ' Reset for every row so a units code from an earlier row cannot carry over.
        dmMethod6ZeroUnitsCode = 0.0

        Try
            sTest = Trim(sRow.Replace(cmChar, ""))
            ' A row made only of separators is skipped with no message, because sAns is still
            ' empty at exit.
            If sTest = "" Then GoTo exit_function
            sSplit = Split(sRow, cmChar, -1, CompareMethod.Text)

            Try
                samRecord(30) += " " & sSplit(0)
                sdesc1 = Trim(sSplit(0))
            Catch
            End Try

            ' With several files or sheets, the last column carries a tag such as "EFN/2/57".
            ' Index 2 selects alExcelFileNamesAndSheets(2), the second cmChar-separated part of
            ' that entry gives the sheet name, and 57 becomes the sheet row. Any failure is
            ' swallowed and leaves both empty.
            If bmOkayToImportMultipleWorksheets Then
                If alExcelFileNamesAndSheets.Count > 1 Then
                    Try
                        n = UBound(sSplit)
                        If n > 1 Then
                            Dim s() As String
                            s = Split(sSplit(n), "/", -1, CompareMethod.Text)
                            If s(0) = "EFN" Then
                                n = CInt(s(1))
                                iYear = CInt(s(2))
                                sWorksheetRow = s(2)
                                s = Split(alExcelFileNamesAndSheets(n), cmChar, -1, CompareMethod.Text)
                                sWorksheetName = s(1)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    sWorksheetName = sSingleWorksheetName
                    sWorksheetRow = Format(idorow, "#,##0")
                End If
            End If

            ' The first row seen for each new sheet name is treated as that sheet's header row. It
            ' builds the search string and returns without validation or error output.
            ' soldWorksheetName keeps its value between calls. Pasted rows carry no sheet name.
            If sWorksheetName = "Pasted" Then sWorksheetName = ""
            ' Because this path returns before samRecord(1) changes, a header row stays SKIP while
            ' the function still returns True.
            If sWorksheetName <> soldWorksheetName Then

                soldWorksheetName = sWorksheetName
                Call psubBuildSearchString(sRow, sWorksheetName)
                bThisWasAHeaderRow = True
                pfunIsSamRecordOkayForPPQ = True
                Exit Function
            End If

            ' A column A of exactly two characters is taken whole. A longer one takes its first
            ' three characters, trimmed, so "SC 12/34" gives "SC" while "SCX" gives "SCX" and
            ' matches no code.
            Dim sFromBud As String = ""
            If Len(sSplit(0)) = 2 Then
                sFromBud = UCase(sSplit(0))
            ElseIf Len(sSplit(0)) > 2 Then
                sFromBud = Trim(UCase(sSplit(0).Substring(0, 3)))
            End If

            Dim sPPQA() As String
            If Len(sFromBud) = 2 Then
                Select Case sFromBud
                    Case "GT", "SC", "SD", "ST" 'can be entered but we will not create template due to changes in Proclamation
                        samRecord(2) = "" 'reset
                        samRecord(15) = ""
                        samRecord(1) = sFromBud 'e.g. "SC"
                        If Len(sSplit(0)) > 2 Then
                            ' The text after the two-letter code is kept. A slash splits it, so
                            ' "SC 12/34" stores "12" in samRecord(2) and "34" in samRecord(15).
                            ' Without a slash the text is kept untrimmed.
                            samRecord(2) = sSplit(0).Substring(2)
                            Try
                                sPPQA = Split(samRecord(2), "/", -1, CompareMethod.Text)
                                If UBound(sPPQA) > 0 Then
                                    samRecord(2) = Trim(sPPQA(0))
                                    samRecord(15) = Trim(sPPQA(1))
                                End If
                            Catch
                            End Try
                            If Trim(samRecord(15)) <> "" Then
                            End If
                        End If
                        ' Code rows keep the code in samRecord(1) and the row in samRecord(14),
                        ' and they leave with no error text.
                        samRecord(30) = Format(idorow, "#,##0") & " " & UCase(sFromBud) & " " & sSplit(0)
                        samRecord(14) = idorow
                        GoTo exit_function
                End Select
            End If
            If UBound(sSplit) < 3 Then GoTo exit_function
            If Trim(sSplit(3)) = "" Then GoTo exit_function
            ' From here the row is an error unless the end of the checks finds no messages at all.
            samRecord(1) = "ERROR"
            samRecord(2) = ""
            samRecord(3) = ""
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
            samRecord(6) = "1"

            Select Case smUSCchoice
                Case "14" 'Facilities: none for 14 month
                Case "16" 'Residences: none for 16 month
            End Select
            samRecord(7) = "0"
            samRecord(8) = ""
            ' The current sizes of alDebit and alCredit are stored as text.
            samRecord(9) = CStr(alDebit.Count)
            samRecord(10) = CStr(alCredit.Count)
            ' Four backslash-separated fields. The method 6 step later writes total units, units
            ' taken, units remaining and the zero units code in this same layout.
            samRecord(11) = "0.00\0.00\0.00\0"
            samRecord(12) = ""
            samRecord(13) = ""

            samRecord(15) = ""
            samRecord(18) = ""           'replaces AlternateBeginDate
            samRecord(19) = "0.00"
            samRecord(20) = "0"
            samRecord(21) = ""
            samRecord(22) = "0.00"
            samRecord(23) = ""
            samRecord(24) = "0.00"
            samRecord(25) = "0.00"
            samRecord(26) = "0.00"
            samRecord(27) = "0"
            samRecord(28) = "0"
            samRecord(29) = "0"


            'date1 begin date
            samRecord(3) = ModDataTestImportDate(sSplit(1))
            ' n keeps the error code before imError is cleared. imError is shared, so it must be
            ' reset before the next date test, while the message still uses modErrorMessage(n).
            n = imError
            If imError <> 0 Then
                imError = 0
                sAns = sAns & "Invalid column B, Begin Date: " & sSplit(1) & smFeed & "   " & modErrorMessage(n) & smFeed
            Else
                samRecord(3) = ChangeToMDY(samRecord(3))
            End If

            ' An amount of "-1200" leaves dAns at 1200, the multiplier at -1 and samRecord(4) at
            ' "1,200.00". Text that does not parse adds a message, but checking goes on so that
            ' later column errors are still collected.
            dAns = 0.0
            Try
                dAns = CDbl(sSplit(2))
                If dAns < 0.0 Then
                    lMultiplyNegativesToMakePositive *= -1.0
                    dAns *= lMultiplyNegativesToMakePositive
                End If
                samRecord(4) = Format(dAns, "#,##0.00")
            Catch
                dAns = 0.0
                sAns = sAns & "Invalid column C, Amount: " & sSplit(2) & smFeed
            End Try

            If Len(sSplit(3)) > 3 Then
                'end date calculateto
                If samRecord(6) = "1" Then
                    'column d entry specifies an end date rather than a term. 
                End If
            ElseIf Len(sSplit(3)) < 4 Then
                'term in days i.e when repayment starts.
                If samRecord(6) = "3" Then
                    'we used to require that if the amortized schedule calculated the loan/lease as paid off then the column D entry must match the calculated final payment.
                    'but a loan/lease may be paid off by a new loan/lease closing, so the future borrowings are not known when the worksheet is prepared
                    'and such an amount can not be entered reliably.
                End If
            End If

            Select Case samRecord(6)
                Case "3" ' amortized
                    samRecord(12) = ModDataTestImportDate(sSplit(3))
                    n = imError
                    If imError <> 0 Then
                        imError = 0
                        sAns = sAns & "Invalid column D, CalculateTo date: " & sSplit(3) & smFeed & "   " & modErrorMessage(n) & smFeed
                    Else
                        samRecord(12) = ChangeToMDY(samRecord(12))
                        samRecord(2) = samRecord(12)
                        ' The calculate-to date must give a larger modDateYYYY value than the
                        ' begin date. Otherwise a message is added and no month count is stored.
                        If modDateYYYY(samRecord(12)) <= modDateYYYY(samRecord(3)) Then
                            sAns = sAns & "Column D, CalculateTo: " & sSplit(3) & " must be later than " & sSplit(1) & "." & smFeed
                        Else
                            dAns = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(12), True), 1)
                            ' Substring(3, 2) reads the day from a month/day/year string. When the
                            ' begin date is not on the first, one more period is added to the
                            ' count from modCalcTime.
                            If samRecord(3).Substring(3, 2) <> "01" Then dAns += 1 'start over next month when this is not the first
                            samRecord(7) = Format(dAns, "#0")
                        End If
                    End If
                Case Else 'term entered as a number
                    Try
                        ' The term is made positive and rounded by the "#0" format, so 12.6
                        ' becomes "13". It is stored both as samRecord(7) and as samRecord(2).
                        dAns = CDbl(sSplit(3))
                        If dAns < 0.0 Then dAns *= -1.0 'we cannot be sure it is negative or positive in case of amortized schedule
                        samRecord(7) = Format(dAns, "#0")
                        samRecord(2) = samRecord(7)
                        If dAns > 999.0 Then sAns = sAns & "Column D, Term " & sSplit(3) & " can not exceed 999." & smFeed
                        ' The end date is computed only when no earlier column failed. If the date
                        ' arithmetic fails, samRecord(12) is left empty and no message is added.
                        If sAns = "" Then
                            Dim dTime As Date
                            Try
                                dTime = modGetDate(samRecord(3), True)
                                dTime = modAddTime(dTime, CInt(samRecord(7)), 1)
                                samRecord(12) = ChangeDateToMDY(dTime)
                            Catch
                            End Try
                        End If
                    Catch 'term was not a valid number
                        dAns = 0.0
                        sAns = sAns & "Invalid column D, Term: " & sSplit(3) & smFeed
                    End Try
            End Select

            ' Columns I, J and K are each checked only while sAns is empty, so an error in an
            ' earlier column hides problems in the later ones.
            bGotKNumber = False
            If sAns = "" AndAlso UBound(sSplit) > 7 AndAlso Trim(sSplit(8)) <> "" Then
                samRecord(18) = ModDataTestImportDate(sSplit(8))
                n = imError
                If imError <> 0 Then
                    imError = 0
                    sAns = sAns & "Invalid column I, AlternateBeginDate: " & sSplit(8) & smFeed & "   " & modErrorMessage(n) & smFeed
                Else
                    samRecord(18) = ChangeToMDY(samRecord(18))
                    bGotKNumber = True
                End If
            End If
            If sAns = "" AndAlso UBound(sSplit) > 8 AndAlso Trim(sSplit(9)) <> "" Then
                samRecord(8) = ModDataTestImportDate(sSplit(9))
                n = imError
                If imError <> 0 Then
                    imError = 0
                    sAns = sAns & "Invalid column J, TakePriorThruDate: " & sSplit(9) & smFeed & "   " & modErrorMessage(n) & smFeed
                Else
                    samRecord(8) = ChangeToMDY(samRecord(8))
                    bGotKNumber = True
                End If
            End If
            ' Column K, ConversionBalance, must be a number. A zero value is ignored, and a
            ' nonzero one sets bGotKNumber.
            If sAns = "" AndAlso UBound(sSplit) > 9 AndAlso Trim(sSplit(10)) <> "" Then
                Dim cb As Double = 0.0
                Try
                    cb = CDbl(sSplit(10))
                    If cb <> 0.0 Then
                        bGotKNumber = True
                        ' Example: amount -1000 with K -400 is stored as 400. Amount 1000 with K
                        ' -400, or amount -1000 with K 400, is rejected.
                        If cb < 0.0 Then 'must be same sign as amount in column C
                            If lMultiplyNegativesToMakePositive < 0.0 Then
                                cb *= -1.0
                            Else
                                sAns = sAns & "Column K, ConversionBalance: " & sSplit(10) & " must be the same sign as column C, Amount." & smFeed
                            End If
                        Else
                            If lMultiplyNegativesToMakePositive < 0.0 Then 'must be same sign as amount in column C
                                sAns = sAns & "Column K, ConversionBalance: " & sSplit(10) & " must be the same sign as column C, Amount." & smFeed
                            End If
                        End If
                        If sAns = "" Then
                            ' The balance is compared with the already positive amount. With
                            ' amount 1000, a K of 1500 is rejected.
                            Dim dcb As Double = CDbl(samRecord(4)) 'converted to positive if negative (in column C, Amount)
                            If cb > dcb Then sAns = sAns & "Column K, ConversionBalance: " & sSplit(10) & " can not exceed column C, Amount." & smFeed
                        End If
                        If sAns = "" Then
                            samRecord(19) = Format(cb, "#,##0.00")
                            ' With an alternate begin date, the remaining term is the term minus
                            ' the periods between the two dates. A term of 36 with 12 periods
                            ' elapsed stores 24 in samRecord(20).
                            If samRecord(6) <> "3" AndAlso Trim(samRecord(18)) <> "" Then
                                Try 'below stores positive result to ConvTerm
                                    Dim imTerm As Integer = CInt(samRecord(7))
                                    If imTerm > 0 Then
                                        Dim lmonthscompleted As Long = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(18), True), 1)
                                        imTerm -= lmonthscompleted
                                        ' Floored at 1, so an alternate begin date at or past the
                                        ' end of the term still leaves one period.
                                        If imTerm <= 0 Then imTerm = 1
                                        samRecord(20) = imTerm
                                    End If
                                Catch ex As Exception
                                    sAns = sAns & "Unable to calculate a remaining Term for column K, ConversionBalance: " & sSplit(10) & smFeed
                                End Try
                            End If
                        End If
                    End If
                Catch ex As Exception
                    sAns = sAns & "Invalid column K, ConversionBalance: " & sSplit(10) & smFeed
                End Try
            End If

            If sAns = "" Then
                If bGotKNumber Then
                    ' The test returns message text. imError is cleared afterward so that nothing
                    ' left by the test is read as a calculation error below.
                    Dim sGotError As String = pfunTestFieldToField()
                    imError = 0
                    If sGotError <> "" Then
                        sAns = sAns & sGotError
                    End If
                End If
            End If

            If sAns = "" Then
                ' The counter advances once per valid row; the method 6 recalculation further down
                ' reuses the same number.
                iCalcCounter += 1
                Call qsubCalcOneRecord(iCalcCounter) 'original calculation for the calculate method of this record
                If imError <> 0 Then
                    imError = 0
                    sAns = sAns & "Error detected in calculation routine." & smFeed
                Else
                    Call qsubUpdateSamRecord() 'update the sam record with data the ss.xml has calculated for the original UI calculation
                    Select Case smAPPU
                        Case "16" '...it never goes to here. Week 18 line items are changed to a flow consumption
                    End Select
                    ' This restores the sign after the calculation, e.g. "1,200.00" becomes
                    ' "-1,200.00". The balance in samRecord(19) is flipped only when it is
                    ' nonzero.
                    If lMultiplyNegativesToMakePositive < 0.0 Then
                        samRecord(4) = Format((CDbl(samRecord(4)) * lMultiplyNegativesToMakePositive), "#,##0.00")
                        samRecord(24) = Format((CDbl(samRecord(24)) * lMultiplyNegativesToMakePositive), "#,##0.00")
                        samRecord(25) = Format((CDbl(samRecord(25)) * lMultiplyNegativesToMakePositive), "#,##0.00")
                        samRecord(26) = Format((CDbl(samRecord(26)) * lMultiplyNegativesToMakePositive), "#,##0.00")
                        If CDbl(samRecord(19)) <> 0.0 Then
                            samRecord(19) = Format((CDbl(samRecord(19)) * lMultiplyNegativesToMakePositive), "#,##0.00")
                        End If
                    End If
                    ' Columns E to H are joined with backslashes, taking as many as exist. Only E
                    ' and F give "E\F".
                    If UBound(sSplit) > 3 Then
                        samRecord(13) = sSplit(4)
                        If UBound(sSplit) > 4 Then
                            samRecord(13) += "\" & sSplit(5)
                            If UBound(sSplit) > 5 Then
                                samRecord(13) += "\" & sSplit(6)
                                If UBound(sSplit) > 6 Then samRecord(13) += "\" & sSplit(7)
                            End If
                        End If
                    End If
                End If
            End If

            If sAns = "" Then
                ' Column indexes 11 and 12 are columns L and M; index 13 onward starts at column
                ' N.
                If UBound(sSplit) > 10 Then 'columns beyond K hold the consumption data for a method 6 amount
                    'sSplit(11) is the number of units to distribute into the consumption months
                    'sSplit(12) is blank or 0 (zero units code 0) or 1 (zero units code 1)
                    'the remaining columns are the units taken for each month of the term
                    Dim dTotalUnits As Double = 0.0
                    If Trim(sSplit(11)) <> "" Then
                        Try
                            dTotalUnits = CDbl(sSplit(11))
                            If dTotalUnits < 0.0 Then sAns = sAns & "Invalid column L, TotalUnits can not be less than zero: " & sSplit(11) & smFeed
                        Catch ex As Exception
                            sAns = sAns & "Invalid column L, TotalUnits is not a number: " & sSplit(11) & smFeed
                        End Try
                    End If
                    If sAns = "" AndAlso UBound(sSplit) > 12 Then

                        ' Uses the remaining term from the column K step when one was stored,
                        ' otherwise the full term. This decides how many monthly columns are read.
                        Dim dTermother As Double = CDbl(samRecord(20))
                        If dTermother = 0.0 Then
                            dTermother = CDbl(samRecord(7))
                        End If
                        Dim std As String = cmItalic & cmFont08 & "(column value is verified even if column L, TotalUnits is blank or zero just to alert you a value exists when a value should not be present)"
                        Dim fUrt As String = Trim(sSplit(12))
                        ' Trimmed blank and "0" mean code 0, and "1" means code 1. Any other value
                        ' sets code 0 and zeroes dTermother, which skips the monthly columns, and
                        ' it is reported only when TotalUnits is nonzero.
                        Select Case fUrt
                            Case "", " ", "0" 'blank cells are allowed
                                dmMethod6ZeroUnitsCode = 0
                            Case "1"
                                dmMethod6ZeroUnitsCode = 1
                            Case Else
                                dmMethod6ZeroUnitsCode = 0
                                dTermother = 0.0
                                If dTotalUnits <> 0.0 Then
                                    sAns = sAns & "Invalid column M UnitsCode: " & sSplit(12) & smFeed
                                End If
                        End Select
                        ' With zero or blank TotalUnits, any nonblank column M, including "0",
                        ' raises this message.
                        If dTotalUnits = 0.0 And sAns = "" And Trim(sSplit(12)) <> "" Then
                            sAns = sAns & "Column M UnitsCode: " & sSplit(12) & " must be blank when column M TotalUnits is blank or zero." & smFeed
                        End If

                        If dTermother > 0.0 Then
                            Dim dMonthAmount As Double = 0.0
                            Dim dsum As Double = 0.0 'so we can sum monthly units taken entries
                            ' samRecord(6) becomes "6|" plus the total only when the total is
                            ' positive. Each month's units are then appended after a backslash.
                            If dTotalUnits > 0.0 Then samRecord(6) = "6|" & dTotalUnits ' if total units is zero then we might have the user jump into editing the zero units code (column M)
                            Dim istart As Integer = 0
                            Dim iCount As Integer = 0
                            Dim i As Integer
                            ' The loop reads one column per period. A term of 3 reads indexes 13
                            ' to 15, which are columns N, O and P.
                            Dim ifinish As Integer = 13 + (CInt(dTermother) - 1)
                            istart = 13
                            For i = istart To ifinish
                                dMonthAmount = 0.0
                                ' A missing column counts as zero but is still appended and
                                ' counted. Total 100, term 3, N=40, O=30 and no P gives
                                ' "6|100\40\30\0" and a sum of 70.
                                If UBound(sSplit) > i - 1 Then
                                    If Trim(sSplit(i)) <> "" Then 'blank is allowed and evaluates as zero
                                        Try
                                            dMonthAmount = CDbl(sSplit(i))
                                            dsum += dMonthAmount
                                            ' With code 0 the running sum may never drop below
                                            ' zero, so N=5 followed by O=-8 fails at O.
                                            ' modfunGetSSColumn receives i + 1 because the index
                                            ' is zero-based.
                                            If dsum < 0.0 And dmMethod6ZeroUnitsCode = 0 Then
                                                sAns = sAns & "Invalid column " & modfunGetSSColumn(i + 1) & " Negative UnitsTaken " & sSplit(i) & " brings total consumption to less than zero." & smFeed
                                                If dTotalUnits = 0.0 Then sAns = sAns & std & smFeed
                                                Exit For
                                            End If
                                        Catch ex As Exception
                                            sAns = sAns & "Invalid column " & modfunGetSSColumn(i + 1) & " MonthlyUnits is not a number: " & sSplit(i) & smFeed
                                            If dTotalUnits = 0.0 Then sAns = sAns & std & smFeed
                                            Exit For
                                        End Try
                                    End If
                                End If
                                If dTotalUnits > 0.0 Then samRecord(6) &= "\" & dMonthAmount
                                iCount += 1
                            Next
                            If sAns = "" And dmMethod6ZeroUnitsCode = 1.0 Then
                                ' With code 1 the sum may go negative on the way, but the total
                                ' plus the sum must not. Total 10 with a sum of -15 is rejected.
                                If dsum < 0.0 AndAlso dsum + dTotalUnits < 0.0 Then
                                    sAns = sAns & "The sum of Negative UnitsTaken of " & Format(dsum, "#,##0.00") & " brings total consumption to less than zero." & smFeed
                                End If
                            End If
                            If sAns = "" Then
                                ' Total 100 with monthly entries of 60 and 50, a sum of 110, is
                                ' rejected.
                                If dsum > dTotalUnits Then
                                    sAns = sAns & "Total MonthlyUnits of " & dsum & " exceeds column L TotalUnits of " & dTotalUnits & smFeed
                                    If dTotalUnits = 0.0 Then sAns = sAns & std & smFeed
                                End If
                            End If
                            If sAns = "" And dTotalUnits > 0.0 Then
                                'now we are ready to insert into the data file
                                If iCount < dTermother AndAlso dmMethod6ZeroUnitsCode = 1 Then
                                    'consumption entries that are fewer than the term get zero units taken
                                    'so the number of entries matches the size of the schedule
                                    For i = iCount + 1 To CInt(dTermother)
                                        samRecord(6) &= "\0"
                                    Next
                                End If

                                ' The amounts are negative again after the first restore, so this
                                ' flip makes them positive for the recalculation. The block after
                                ' the recalculation flips them back.
                                If lMultiplyNegativesToMakePositive < 0.0 Then
                                    samRecord(4) = Format((CDbl(samRecord(4)) * lMultiplyNegativesToMakePositive), "#,##0.00")
                                    samRecord(24) = Format((CDbl(samRecord(24)) * lMultiplyNegativesToMakePositive), "#,##0.00")
                                    samRecord(25) = Format((CDbl(samRecord(25)) * lMultiplyNegativesToMakePositive), "#,##0.00")
                                    samRecord(26) = Format((CDbl(samRecord(26)) * lMultiplyNegativesToMakePositive), "#,##0.00")
                                    If CDbl(samRecord(19)) <> 0.0 Then
                                        samRecord(19) = Format((CDbl(samRecord(19)) * lMultiplyNegativesToMakePositive), "#,##0.00")
                                    End If
                                End If
                                ' samRecord(11) is filled in before recalculating, e.g.
                                ' "100.00\0.00\100.00\1", using the same layout as its default.
                                samRecord(11) = Format(dTotalUnits, "#,##0.00") & "\0.00\" & Format(dTotalUnits, "#,##0.00") & "\" & dmMethod6ZeroUnitsCode

                                Call qsubCalcOneRecord(iCalcCounter)
                                If imError = 0 Then
                                    Call qsubUpdateSamRecord()

                                    If lMultiplyNegativesToMakePositive < 0.0 Then
                                        samRecord(4) = Format((CDbl(samRecord(4)) * lMultiplyNegativesToMakePositive), "#,##0.00")
                                        samRecord(24) = Format((CDbl(samRecord(24)) * lMultiplyNegativesToMakePositive), "#,##0.00")
                                        samRecord(25) = Format((CDbl(samRecord(25)) * lMultiplyNegativesToMakePositive), "#,##0.00")
                                        samRecord(26) = Format((CDbl(samRecord(26)) * lMultiplyNegativesToMakePositive), "#,##0.00")
                                        If CDbl(samRecord(19)) <> 0.0 Then
                                            samRecord(19) = Format((CDbl(samRecord(19)) * lMultiplyNegativesToMakePositive), "#,##0.00")
                                        End If
                                    End If
                                    ' After recalculating, the module-level units taken this month
                                    ' and units remaining replace the placeholder values.
                                    samRecord(11) = Format(dTotalUnits, "#,##0.00") & "\" & Format(dmMethod6UnitsTakenThisMonth, "#,##0.00") & "\" _
                                        & Format(dmMethod6UnitsRemaining, "#,##0.00") & "\" & dmMethod6ZeroUnitsCode 'a "method 6" in the data file can control behavior we want in a VALREREL 14 month line item.
                                    If bmMethod6AllUnitsTakenDidNotEqualTotalUnits Then
                                        iCountOfMethod6RecordsFinalizedBySystem += 1
                                    End If
                                Else
                                    ' imError is cleared so the next row starts without an error.
                                    imError = 0
                                    sAns = sAns & "Error detected in Consumption Recognition calculation routine." & smFeed
                                    If dTotalUnits = 0.0 Then sAns = sAns & std & smFeed
                                End If
                            End If
                        End If

                    End If
                End If

                ' Only a row with no messages becomes OK. samRecord(2) is then replaced by column
                ' A, and samRecord(16) holds the row as the key.
                If Trim(sAns) = "" Then 'no errors
                    samRecord(1) = "OK"
                    samRecord(2) = sSplit(0)
                    samRecord(16) = idorow 'our key for the program
                End If
            End If
        Catch ex As Exception
            ' Any unexpected exception adds a general message. samRecord(1) keeps ERROR, or SKIP
            ' if the failure came before it was set.
            sAns = sAns & "Unable to calculate this record" & smFeed
        End Try
exit_function:


        ' A single source heads the messages with the row text from samRecord(30). Several sources
        ' show column A, the sheet name and the sheet row instead.
        If sAns <> "" And idorow > 0 Then
            If alExcelFileNamesAndSheets.Count < 2 Then
                sRTB2 = sRTB2 & cmRed & cmBold & "ERROR " & cmSplit & "on Row " & samRecord(30) & smFeed
            Else  'alExcelFileNamesAndSheets.Count > 1 
                sRTB2 = sRTB2 & cmRed & cmBold & "ERROR for: " & sSplit(0) & smFeed
                If sRTB2 <> "" Then
                    sRTB2 &= "   Sheet: " & sWorksheetName & smFeed
                    sRTB2 &= "     Row: " & sWorksheetRow & smFeed
                End If
            End If
            sRTB2 = sRTB2 & sAns
            sRTB2 = sRTB2 & smFeed
        End If

        ' The function returns True even for errors, so the outcome must be read from
        ' samRecord(1).
        pfunIsSamRecordOkayForPPQ = True

    End Function

End Class
