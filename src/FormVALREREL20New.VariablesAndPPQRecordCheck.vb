' Validates one delimited import row, fills the shared samRecord array from it and, when it
' passes, runs the per-record calculation and derives the count fields stored in samRecord(7) and
' (27) through (29). Outcomes land in samRecord(1), which ends as "SKIP", a two-letter type code,
' "ERROR" or "OK". Validation messages build up in sError and are written to sRTB2 with the
' worksheet name and row. Date parsing reports failure through the shared imError, so each check
' reads it and resets it to 0 right after. bmActualDaysHasTakePriorThruDate is raised only around
' the qsubCalcOneRecord call.
Partial Public Class FormVALREREL20New
    Inherits MasterForm

#Region "FormVALREREL20New variables"

    Private iRecordsWereSwitched As Integer

    ''' <summary>
    ''' Sheet name and row used in the error report when several Excel files or sheets are imported;
    ''' both are reset at the start of every row.
    ''' </summary>
    Private sWorksheetName As String
    Private sWorksheetRow As String
    ''' <summary>
    ''' Used as the sheet name for every row when alExcelFileNamesAndSheets holds only one entry.
    ''' </summary>
    Private sSingleWorksheetName As String

#Disable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' sdesc0 holds the formatted row number plus the first column, and sdesc1 holds the trimmed
    ''' first column, for the current row.
    ''' </summary>
    Private sdesc0 As String
    Private sdesc1 As String
    ''' <summary>
    ''' Accumulates the error report across rows, using the cmRed, cmBold and cmSplit markers and
    ''' smFeed line breaks.
    ''' </summary>
    Private sRTB2 As String
#Enable Warning IDE1006 ' Naming Styles

    ''' <summary>
    ''' Only their counts are used here, copied into samRecord(9) and samRecord(10) for each data
    ''' row.
    ''' </summary>
    Private alDebit As ArrayList
    Private alCredit As ArrayList
    ''' <summary>
    ''' Running count of rows that reach the calculation step, passed to qsubCalcOneRecord so each
    ''' calculated row gets the next number.
    ''' </summary>
    Private iCalcCounter As Integer

#End Region 'FormVALREREL20New variables

    ''' <summary>
    ''' Always returns True; callers must read samRecord(1) to learn whether the row was skipped,
    ''' was a type-code row, failed, or is "OK".
    ''' </summary>
    Private Function pfunIsSamRecordOkayForPPQ(ByVal idorow As Integer, ByVal sRow As String) As Boolean
        Dim sError As String = ""

        ' The row number is formatted with thousands separators, so row 1234 gives "1,234"; the
        ' first column is appended to this below.
        samRecord(30) = Format(idorow, "#,##0")
        sdesc0 = samRecord(30)
        sdesc1 = ""
        sWorksheetName = ""
        sWorksheetRow = ""

        ' Default outcome, kept by blank rows and by rows with fewer than four columns or an empty
        ' column D.
        samRecord(1) = "SKIP"

        Dim dSign As Double = 1

        Dim stemp(2) As String
        Try
            ' A row made only of separators and spaces counts as blank and is skipped before any
            ' split.
            If Trim(sRow.Replace(cmChar, "")) = "" Then Return True

            ' A limit of -1 keeps every column, so stemp(n) lines up with spreadsheet column n+1
            ' (0 = A, 3 = D, 10 = K).
            stemp = Split(sRow, cmChar, -1, CompareMethod.Text)

            Try
                samRecord(30) &= " " & stemp(0)
                sdesc1 = Trim(stemp(0))
            Catch
            End Try


            ' With several files, the last column may carry a tag of the form EFN/index/row; the
            ' index selects an alExcelFileNamesAndSheets entry, whose second cmChar-separated part
            ' is the sheet name.
            If bmOkayToImportMultipleWorksheets Then
                If alExcelFileNamesAndSheets.Count > 1 Then
                    Try
                        Dim i As Integer = UBound(stemp)
                        If i > 1 Then
                            Dim stemp2() = Split(stemp(i), "/", -1, CompareMethod.Text)
                            If stemp2(0) = "EFN" Then
                                i = CInt(stemp2(1)) ' the excel File name number
                                Dim ix As Integer = CInt(stemp2(2))
                                sWorksheetRow = stemp2(2)
                                stemp2 = Split(alExcelFileNamesAndSheets(i), cmChar, -1, CompareMethod.Text)
                                sWorksheetName = stemp2(1)
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    sWorksheetName = sSingleWorksheetName
                    sWorksheetRow = Format(idorow, "#,##0")
                End If
            End If

            Dim stypecode As String = ""
            ' A first column of exactly two characters is the code itself; a longer one yields a
            ' code only if its third character is whitespace, so "GT A/B" gives "GT" while "GT1"
            ' gives "GT1" and falls through.
            If Len(stemp(0)) = 2 Then
                stypecode = UCase(stemp(0))
            ElseIf Len(stemp(0)) > 2 Then
                stypecode = Trim(UCase(stemp(0).Substring(0, 3)))
            End If

            If Len(stypecode) = 2 Then
                Select Case stypecode
                    ' Type-code rows return at once after storing the text after the code; a "/"
                    ' splits it into samRecord(2) and samRecord(15), so " A/B" stores "A" and "B".
                    Case "GT", "SC", "SD", "ST"
                        samRecord(2) = ""
                        samRecord(15) = ""
                        samRecord(1) = stypecode
                        If Len(stemp(0)) > 2 Then
                            samRecord(2) = "" & stemp(0).Substring(2)
                            Dim sTempSplit() As String
                            Try
                                sTempSplit = Split(samRecord(2), "/", -1, CompareMethod.Text)
                                If UBound(sTempSplit) > 0 Then
                                    samRecord(2) = Trim(sTempSplit(0))
                                    samRecord(15) = Trim(sTempSplit(1))
                                End If
                            Catch
                            End Try

                            If Trim(samRecord(15)) = "" Then
                            End If

                        End If
                        samRecord(30) = Format(idorow, "#,##0") & " " & UCase(stypecode) & " " & stemp(0)
                        samRecord(14) = "" & idorow
                        Return True

                End Select
            End If

            ' Rows without a usable column D are skipped rather than reported as errors.
            If UBound(stemp) < 3 Then Return True
            If Trim(stemp(3)) = "" Then Return True

            ' Every output field is reset before validation so nothing carries over from the
            ' previous row; the status stays "ERROR" unless every check and the calculation
            ' succeed.
            samRecord(1) = "ERROR"
            samRecord(2) = ""
            samRecord(3) = ""
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
            samRecord(6) = "3"
            samRecord(7) = "0"
            samRecord(8) = ""
            samRecord(9) = alDebit.Count
            samRecord(10) = alCredit.Count
            samRecord(12) = ""
            samRecord(13) = ""
            samRecord(15) = ""
            samRecord(18) = ""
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

            ' ModDataTestImportDate signals a bad date through imError; the number is saved before
            ' imError is cleared so modErrorMessage can still describe it.
            samRecord(3) = ModDataTestImportDate(stemp(1))
            Dim lErrorNumber As Integer = imError
            If imError <> 0 Then
                imError = 0
                sError &= "Invalid column B, Begin Date: " & stemp(1) & smFeed & "   " & modErrorMessage(lErrorNumber) & smFeed
            Else
                samRecord(3) = ChangeToMDY(samRecord(3))
            End If

            ' Negative amounts are stored as positive with dSign set to -1: "-1,200.50" stores
            ' "1,200.50", and the sign is put back after the calculation.
            Dim dAmount As Double = 0
            Try
                dAmount = CDbl(stemp(2))
                If dAmount < 0 Then
                    dSign = dSign * -1
                    dAmount = dAmount * dSign
                End If
                samRecord(4) = Format(dAmount, "#,##0.00")
            Catch
                dAmount = 0
                sError &= "Invalid column C, Amount: " & stemp(2) & smFeed
            End Try

            If Len(stemp(3)) > 3 Then
                If samRecord(6) = "1" Then samRecord(6) = "3"
            ElseIf Len(stemp(3)) < 4 Then
                If samRecord(6) = "3" Then samRecord(6) = "1"
            End If
            samRecord(6) = "3"

            Select Case samRecord(6)
                Case "3"
                    ' Column D is read as the end date; it becomes samRecord(12) and also
                    ' samRecord(2).
                    samRecord(12) = ModDataTestImportDate(stemp(3))
                    lErrorNumber = imError
                    If imError <> 0 Then
                        imError = 0
                        sError &= "Invalid column D, CalculateTo date: " & stemp(3) & smFeed & "   " & modErrorMessage(lErrorNumber) & smFeed
                    Else
                        samRecord(12) = ChangeToMDY(samRecord(12))
                        samRecord(2) = samRecord(12)
                        ' The end date must be strictly later than the begin date, compared
                        ' through modDateYYYY.
                        If modDateYYYY(samRecord(12)) <= modDateYYYY(samRecord(3)) Then
                            sError &= "Column D, CalculateTo: " & stemp(3) & " must be later than " & stemp(1) & "." & smFeed
                        Else
                            ' dAmount is reused as a count from modCalcTime in mode 1, stored in
                            ' samRecord(7); when the two characters at offset 3 of the formatted
                            ' begin date are not "01", one more is added.
                            dAmount = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(12), True), 1)
                            If samRecord(3).Substring(3, 2) <> "01" Then
                                dAmount = dAmount + 1
                            End If
                            samRecord(7) = Format(dAmount, "#0")
                        End If
                    End If
                Case Else
                    Try
                        dAmount = CDbl(stemp(3))
                        If dAmount < 0 Then
                            dAmount = dAmount * -1
                        End If
                        samRecord(7) = Format(dAmount, "#0")
                        samRecord(2) = samRecord(7)
                        If dAmount > 999 Then
                            sError &= "Column D, Term " & stemp(3) & " can not exceed 999." & smFeed
                        End If
                        If sError = "" Then
                            Try
                                Dim dmax As Date = modGetDate(samRecord(3), True)
                                dmax = modAddTime(dmax, CInt(samRecord(7)), 1)
                                samRecord(12) = ChangeDateToMDY(dmax)
                            Catch
                            End Try
                        End If
                    Catch
                        dAmount = 0
                        sError &= "Invalid column D, Term: " & stemp(3) & smFeed
                    End Try
            End Select

            ' Set when any optional column I, J or K holds a valid non-empty or non-zero value;
            ' only then is pfunTestFieldToField run.
            Dim bEverythingElseIsOkay As Boolean = False

            ' Columns I, J and K are read only while no error has been found, so the first failure
            ' stops the later checks.
            If sError = "" Then
                If UBound(stemp) > 7 Then
                    If Trim(stemp(8)) <> "" Then
                        samRecord(18) = ModDataTestImportDate(stemp(8))
                        lErrorNumber = imError
                        If imError <> 0 Then
                            imError = 0
                            sError &= "Invalid column I, AlternateBeginDate: " & stemp(8) & smFeed & "   " & modErrorMessage(lErrorNumber) & smFeed
                        Else
                            samRecord(18) = ChangeToMDY(samRecord(18))
                            bEverythingElseIsOkay = True
                        End If
                    End If
                End If
            End If

            If sError = "" Then
                If UBound(stemp) > 8 Then
                    If Trim(stemp(9)) <> "" Then
                        samRecord(8) = ModDataTestImportDate(stemp(9))
                        lErrorNumber = imError
                        If imError <> 0 Then
                            imError = 0
                            sError &= "Invalid column J, TakePriorThruDate: " & stemp(9) & smFeed & "   " & modErrorMessage(lErrorNumber) & smFeed
                        Else
                            samRecord(8) = ChangeToMDY(samRecord(8))
                            bEverythingElseIsOkay = True
                        End If
                    End If
                End If
            End If

            ' Column K must share column C's sign and not exceed its size: C = -500 with K = -200
            ' stores 200, while C = 500 with K = -200 is an error.
            If sError = "" Then
                If UBound(stemp) > 9 Then
                    If Trim(stemp(10)) <> "" Then
                        Dim dConversionBalance As Double = 0
                        Try
                            dConversionBalance = CDbl(stemp(10))
                            If dConversionBalance <> 0 Then
                                bEverythingElseIsOkay = True
                                If dConversionBalance < 0 Then
                                    If dSign < 0 Then
                                        dConversionBalance = dConversionBalance * -1
                                    Else
                                        sError &= "Column K, ConversionBalance: " & stemp(10) & " must be the same sign as column C, Amount." & smFeed
                                    End If
                                ElseIf dSign < 0 Then
                                    sError &= "Column K, ConversionBalance: " & stemp(10) & " must be the same sign as column C, Amount." & smFeed
                                End If

                                If sError = "" Then
                                    ' samRecord(4) is already positive here, so the comparison is
                                    ' between absolute values.
                                    Dim dAmt As Double = CDbl(samRecord(4))
                                    If dConversionBalance > dAmt Then
                                        sError &= "Column K, ConversionBalance: " & stemp(10) & " can not exceed column C, Amount." & smFeed
                                    End If
                                End If

                                If sError = "" Then
                                    samRecord(19) = Format(dConversionBalance, "#,##0.00")
                                    If samRecord(6) <> "3" Then
                                        If Trim(samRecord(18)) <> "" Then
                                            Try
                                                Dim lterm As Integer = CInt(samRecord(7))
                                                If lterm > 0 Then
                                                    Dim l11 As Long = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(18), True), 1)
                                                    lterm = lterm - CInt(l11)
                                                    If lterm <= 0 Then lterm = 1
                                                    samRecord(20) = CStr(lterm)
                                                End If
                                            Catch
                                                sError &= "Unable to calculate a remaining Term for column K, ConversionBalance: " & stemp(10) & smFeed
                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            sError &= "Invalid column K, ConversionBalance: " & stemp(10) & smFeed
                        End Try
                    End If
                End If
            End If

            If sError = "" Then
                If bEverythingElseIsOkay Then
                    ' Returns error text, or an empty string when the fields agree; imError is
                    ' cleared because that routine may leave it set.
                    Dim s As String = pfunTestFieldToField()
                    imError = 0
                    If s <> "" Then
                        sError &= s
                    End If
                End If
            End If

            If sError = "" Then
                ' can we add this record?
                Dim stest As String = amCF(1) & "  " & amCF(2) & "   " & samRecord(6)
                Dim bDoActual As Boolean = bmodU04CalculateActualDays

                iCalcCounter += 1

                Try
                    ' The flag is set only while this record is calculated and is cleared in
                    ' Finally and in the outer Catch, so it never leaks to the next row.
                    If Trim(samRecord(8)) <> "" Then
                        bmActualDaysHasTakePriorThruDate = True
                    End If
                    ' Exceptions from the calculation are swallowed; success is judged only by
                    ' imError afterwards.
                    qsubCalcOneRecord(iCalcCounter)
                    bmActualDaysHasTakePriorThruDate = False
                Catch ex As Exception
                Finally
                    bmActualDaysHasTakePriorThruDate = False
                End Try

                If imError = 0 Then
                    qsubUpdateSamRecord()

                    If samRecord(6) <> "3" Then
                        iRecordsWereSwitched += 1
                    End If

                    ' The calculation worked on positive values, so the amount and samRecord(24)
                    ' to (26) are negated back here; samRecord(19) is negated only when non-zero
                    ' to avoid storing "-0.00".
                    If dSign < 0 Then
                        samRecord(4) = Format(CDbl(samRecord(4)) * dSign, "#,##0.00")
                        samRecord(24) = Format(CDbl(samRecord(24)) * dSign, "#,##0.00")
                        samRecord(25) = Format(CDbl(samRecord(25)) * dSign, "#,##0.00")
                        samRecord(26) = Format(CDbl(samRecord(26)) * dSign, "#,##0.00")
                        If CDbl(samRecord(19)) <> 0 Then
                            samRecord(19) = Format(CDbl(samRecord(19)) * dSign, "#,##0.00")
                        End If
                    End If

                    ' Columns E to H, where present, are joined with backslashes, so E = "A" and F
                    ' = "B" give "A\B".
                    If UBound(stemp) > 3 Then
                        samRecord(13) = stemp(4)
                        If UBound(stemp) > 4 Then
                            samRecord(13) &= "\" & stemp(5)
                            If UBound(stemp) > 5 Then
                                samRecord(13) &= "\" & stemp(6)
                                If UBound(stemp) > 6 Then
                                    samRecord(13) &= "\" & stemp(7)
                                End If
                            End If
                        End If
                    End If

                    samRecord(7) = "0"
                    samRecord(27) = "0"
                    samRecord(28) = "0"
                    samRecord(29) = "0"

                    Dim ldays As Long = 0
                    ' A count between begin and end date from modCalcTime in mode 3 sets
                    ' samRecord(7): up to 7 gives 1, otherwise count/7 rounded, so 25 gives 3.57,
                    ' which becomes 4.
                    Dim lMonths As Long = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(12), True), 3)

                    Try
                        Dim d As Decimal = 1

                        If lMonths > 7 Then
                            d = Format(CDec(lMonths) / 7, "#0")
                        End If

                        samRecord(7) = d

                        ' With a zero samRecord(25) the whole count from samRecord(7) goes to
                        ' samRecord(28).
                        If CDec(samRecord(25)) = 0 Then
                            samRecord(27) = "0"
                            samRecord(28) = samRecord(7)
                            samRecord(29) = "0"
                        Else
                            Dim dmonthseligible As Decimal = CDec(samRecord(25))

                            If dmonthseligible < 0 Then
                                dmonthseligible = dmonthseligible * -1
                            End If
                            Dim dpayment As Decimal = CDec(samRecord(4))


                            If dpayment < 0 Then
                                dpayment = dpayment * -1
                            End If


                            ' When samRecord(25) is at least the amount in absolute terms, all of
                            ' samRecord(7) goes to samRecord(27) and samRecord(29) is the count
                            ' from the end date to amCF(2) divided by 7, rounded down, and 0 if 6
                            ' or less: 20 gives 2.
                            If dmonthseligible >= dpayment Then

                                samRecord(27) = samRecord(7)
                                samRecord(28) = "0"

                                ldays = modCalcTime(modGetDate(samRecord(12), True), modGetDate(amCF(2), True), 3)

                                d = 0
                                If ldays > 6 Then
                                    d = CDec(ldays)
                                    d = Math.Floor(d / 7)
                                End If
                                samRecord(29) = Format(d, "#0")

                            Else
                                samRecord(29) = "0"
                                ldays = modCalcTime(modGetDate(samRecord(3), True), modGetDate(amCF(1), True), 3)
                                If Trim(samRecord(18)) <> "" Then
                                    ldays = modCalcTime(modGetDate(samRecord(18), True), modGetDate(amCF(1), True), 3)
                                End If
                                If Trim(samRecord(8)) <> "" Then
                                    ldays = modCalcTime(modGetDate(samRecord(8), True), modGetDate(amCF(1), True), 3)
                                End If
                                ' The count is divided by 7 and rounded down, at least 1, and
                                ' capped at samRecord(7); with samRecord(7) = 4 and a count of 40,
                                ' 5 is capped to 4, giving samRecord(27) = "4" and samRecord(28) =
                                ' "0".
                                d = 1
                                If ldays > 7 Then
                                    d = CDec(ldays)
                                    d = Math.Floor(d / 7)
                                End If
                                If d > CDec(samRecord(7)) Then
                                    d = CDec(samRecord(7))
                                End If
                                samRecord(27) = Format(d, "#0")
                                samRecord(28) = Format(CDec(samRecord(7)) - d, "#0")

                            End If

                        End If

                    Catch
                    End Try

                Else
                    ' A non-zero imError after the calculation fails the row with a generic
                    ' message and is cleared for the next row.
                    imError = 0
                    sError &= "Error detected in calculation routine." & smFeed
                End If
            End If

            ' On success the status becomes "OK", samRecord(2) gets the untrimmed first column and
            ' samRecord(16) the source row number.
            If Trim(sError) = "" Then
                samRecord(1) = "OK"
                samRecord(2) = stemp(0)
                samRecord(16) = idorow
            End If

        Catch
            ' Any unexpected exception fails the row but still clears the flag and falls through
            ' to the error report.
            bmActualDaysHasTakePriorThruDate = False
            sError &= "Unable to calculate this record" & smFeed
        End Try

        ' Errors are reported only for rows above 0; a single file reports by row number and first
        ' column, several files by sheet name and worksheet row.
        If sError <> "" And idorow > 0 Then
            If alExcelFileNamesAndSheets.Count < 2 Then
                sRTB2 &= cmRed & cmBold & "ERROR " & cmSplit & "on Row " & samRecord(30) & smFeed
            Else
                sRTB2 &= cmRed & cmBold & "ERROR for: " & stemp(0) & smFeed
                If sRTB2 <> "" Then
                    sRTB2 &= "   Sheet: " & sWorksheetName & smFeed
                    sRTB2 &= "     Row: " & sWorksheetRow & smFeed
                End If
            End If
            sRTB2 &= sError
            sRTB2 &= smFeed

        End If
        ' Returns True on every path, including rows that end in an error.
        Return True
    End Function

End Class
