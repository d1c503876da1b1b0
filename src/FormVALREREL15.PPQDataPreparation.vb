' Checks one delimited row of imported PPQ loan data and, when it passes, fills the shared
' samRecord array and runs the per-record calculation on it. The row is split on cmChar. Blank
' rows and rows with too few columns stay "SKIP". Rows whose first column holds a two-letter
' loan-type code are stored as markers and go no further. Any other row is parsed column by column
' (B dates, C amount, D term or end date, E–H reference text, I–L optional dates and balances),
' with every problem appended to a local error string. Only an error-free row reaches
' qsubCalcOneRecord and qsubUpdateSamRecord and is marked "OK". Problems go to sRTB2 with the
' sheet and row filled in by the multi-worksheet lookup, and imError is reset after each read so
' the next test starts clean.
Partial Public Class FormVALREREL15
    Inherits MasterForm

#Region "   Variables for PPQ import"
    ''' <summary>
    ''' Sheet name for the current row, shown in multi-sheet error headers; it is reset for each row
    ''' and stays empty if the marker lookup fails.
    ''' </summary>
    Private sWorksheetName As String
    ''' <summary>
    ''' Row number within the source sheet, either from the row's location marker or the formatted
    ''' idorow when only one sheet entry exists.
    ''' </summary>
    Private sWorksheetRow As String
    ''' <summary>
    ''' Copied into sWorksheetName when alExcelFileNamesAndSheets holds at most one entry.
    ''' </summary>
    Private sSingleWorksheetName As String
    ''' <summary>
    ''' Holds only the formatted row number, because it is copied before the first column's text is
    ''' appended to samRecord(30).
    ''' </summary>
    Private sdesc0 As String
    Private sdesc1 As String
    ''' <summary>
    ''' Accumulates the formatted error report across all rows; this function only appends to it and
    ''' never clears it.
    ''' </summary>
    Private sRTB2 As String
    ''' <summary>
    ''' Only the Count values of these lists are used here, stored in samRecord(9) and
    ''' samRecord(10).
    ''' </summary>
    Private alDebit As ArrayList
    Private alCredit As ArrayList
#End Region

#Region "   PPQ data preparation"
    ''' <summary>
    ''' Validates row idorow (text sRow) into samRecord; the Boolean result is the same for every
    ''' row, so callers read the outcome from samRecord(1) and sRTB2.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForPPQ(ByVal idorow As Integer, _
                                         ByVal sRow As String) As Boolean
        Dim sError As String
        Dim sLoanType As String
        Dim sEntryType As String
        Dim dSign As Double
        Dim dConversionBalance As Double
        Dim dAmount As Double
        Dim idx As Integer
        Dim sData(2) As String

        sError = ""
        ' samRecord(30) becomes the row label, e.g. row 1234 gives "1,234", later extended with
        ' the first column's text.
        samRecord(30) = Format(idorow, "#,##0")
        sdesc0 = samRecord(30)
        sdesc1 = ""
        sWorksheetName = ""
        sWorksheetRow = ""
        ' dSign remembers whether column C was negative; the calculation runs on positive values
        ' and the sign is reapplied after it.
        dSign = 1 ' not negative
        ' Default status, so any early Exit Try leaves the row skipped with no error reported.
        samRecord(1) = "SKIP"

        Try
            ' A row of only delimiters and spaces counts as blank.
            If Trim(sRow.Replace(cmChar, "")) = "" Then Exit Try
            sData = Split(sRow, cmChar, -1, CompareMethod.Text)

            ' Guarded because an unexpected split result must not stop the row from being
            ' labelled.
            Try
                samRecord(30) &= " " & sData(0)
                sdesc1 = Trim(sData(0))
            Catch
            End Try

            If bmOkayToImportMultipleWorksheets Then
                If alExcelFileNamesAndSheets.Count > 1 Then
                    Try
                        ' The last column may carry a location marker "EFN/index/row"; e.g.
                        ' "EFN/2/15" reads entry 2 of alExcelFileNamesAndSheets, takes its second
                        ' cmChar field as the sheet name, and sets row "15". Any failure leaves
                        ' both values empty.
                        idx = UBound(sData)
                        If idx > 1 Then
                            Dim stmp() As String
                            stmp = Split(sData(idx), "/", -1, CompareMethod.Text)
                            If stmp(0) = "EFN" Then

                                idx = stmp(1)
                                Dim iRow As Integer
                                iRow = stmp(2)
                                sWorksheetRow = stmp(2)

                                stmp = Split(alExcelFileNamesAndSheets(idx), cmChar, -1, CompareMethod.Text)

                                sWorksheetName = stmp(1)
                            End If
                        End If
                    Catch ex As Exception
                        'Just eat the error.
                    End Try
                Else
                    sWorksheetName = sSingleWorksheetName
                    sWorksheetRow = Format(idorow, "#,##0")
                End If
            End If

            sLoanType = ""
            ' Only the first three characters are trimmed, so a code is found only as exactly two
            ' characters or two followed by a space: "GT 12/4" gives "GT", while "GT5" gives "GT5"
            ' and is not a code.
            If Len(sData(0)) = 2 Then
                sLoanType = UCase(sData(0))
            ElseIf Len(sData(0)) > 2 Then
                sLoanType = Trim(UCase(sData(0).Substring(0, 3)))
            End If

            ' This must be 2 bytes. Hard to Test first record
            If Len(sLoanType) = 2 Then
                Select Case sLoanType
                    Case "GT", "SC", "SD", "ST"
                        '    gt    Graphically Track
                        '    sd    same table straight line Direct
                        '    st    same table Compacting loan t-bills
                        '    sc    same table Compacting loan dsc
                        ' look for a change in ppq or dsc data
                        samRecord(2) = ""
                        samRecord(15) = ""
                        samRecord(1) = sLoanType
                        ' Text after the code is split on "/": " 12/4" puts "12" in samRecord(2)
                        ' and "4" in samRecord(15); without a slash the whole remainder stays in
                        ' samRecord(2).
                        If Len(sData(0)) > 2 Then
                            samRecord(2) = sData(0).Substring(2)
                            Try
                                Dim astr() As String
                                astr = Split(samRecord(2), "/", -1, CompareMethod.Text)
                                If UBound(astr) > 0 Then
                                    samRecord(2) = Trim(astr(0))
                                    samRecord(15) = Trim(astr(1))
                                End If
                            Catch
                            End Try

                            If Trim(samRecord(15)) <> "" Then
                            End If
                        End If
                        samRecord(30) = Format(idorow, "#,##0") & " " & UCase(sLoanType) & " " & sData(0)
                        ' Marker rows keep their row index in samRecord(14) and leave before any
                        ' numeric checks.
                        samRecord(14) = idorow
                        Exit Try
                    Case Else
                        ' will add new  record to samRecord
                End Select
            End If

            ' A row needs column D (index 3) with content to be treated as a loan; otherwise it
            ' stays "SKIP" and produces no error.
            If UBound(sData) < 3 Then Exit Try
            If Trim(sData(3)) = "" Then Exit Try

            ' From here the row counts as an error until it passes every check; the defaults below
            ' are what a failing row keeps.
            samRecord(1) = "ERROR"
            samRecord(2) = ""
            samRecord(3) = ""
            samRecord(4) = "0.00"

            samRecord(5) = "0.00"

            ' smUSCchoice "14" gives entry type 2, "16" gives 3 (or 7 when bmVALREREL16isMethod7
            ' is set), and any other value gives 1.
            Select Case smUSCchoice
                Case "14"
                    samRecord(6) = "2"
                Case "16"
                    samRecord(6) = "3"
                    If bmVALREREL16isMethod7 Then
                        samRecord(6) = "7"
                    End If
                Case Else
                    samRecord(6) = "1"
            End Select
            sEntryType = samRecord(6)
            samRecord(7) = "0"
            samRecord(8) = "" ' changed from zero
            samRecord(9) = alDebit.Count
            samRecord(10) = alCredit.Count
            samRecord(12) = ""
            samRecord(13) = ""
            samRecord(15) = "" ' For ppq value and chars for future
            samRecord(18) = "" ' changed from zero
            samRecord(19) = "0.00" ' changed "" for reporting number
            samRecord(20) = "0"
            samRecord(21) = "" ' changed from zero
            samRecord(22) = "0.00" ' changed "" for reporting numbers
            samRecord(23) = ""  ' different than all other models
            samRecord(24) = "0.00" '  changed "" for reporting numbers
            samRecord(25) = "0.00" ' changed  "" for reporting numbers
            samRecord(26) = "0.00" ' changed "" for reporting numbers
            samRecord(27) = "0"    ' record interestThruDate for Trial and loi Authorizations
            samRecord(28) = "0"  ' record if sam is in a ppq file
            samRecord(29) = "0"  ' record if there are odd transactions

            ' Each date read follows the same pattern: a nonzero imError means failure, its value
            ' is saved for modErrorMessage, and it is reset to 0 before the next read.
            samRecord(3) = ModDataTestImportDate(sData(1)) ' this is OrigLoanDate
            Dim ierror As Integer = imError
            If imError Then
                imError = 0
                sError &= "Invalid column B, Begin Date: " & sData(1) & smFeed & "   " & _
                    modErrorMessage(ierror) & smFeed
            Else
                samRecord(3) = ChangeToMDY(samRecord(3))
            End If

            ' LBAmount with a space in rbReportScrub.txt is { AMOUNT}
            dAmount = 0
            ' Example: "-1500" sets dSign to -1 and dAmount to 1500, so samRecord(4) is
            ' "1,500.00". A non-numeric amount adds an error and the remaining columns are still
            ' checked.
            Try
                dAmount = CDbl(sData(2))
                If dAmount < 0 Then ' calculations need Amount as positive number
                    dSign *= -1
                    dAmount *= dSign
                End If
                samRecord(4) = Format(dAmount, "#,##0.00")
            Catch
                dAmount = 0
                sError &= "Invalid column C, Amount: " & sData(2) & smFeed
            End Try

            If Len(sData(3)) > 3 OrElse Len(sData(3)) > 0 Then
            End If

            ' Column D means a CalculateTo date for entry types 3 and 7 and a term in months for
            ' all other types.
            Select Case samRecord(6)
                Case "3", "7"
                    ' this if logic is the same as VALREREL14
                    If Len(sData(3)) > 3 Then
                        samRecord(12) = ModDataTestImportDate(sData(3))
                        Dim i As Integer = imError
                        If imError Then
                            imError = 0
                            sError &= "Invalid column D, CalculateTo date: " & sData(3) & smFeed & "   " & _
                                modErrorMessage(i) & smFeed
                        Else
                            samRecord(12) = ChangeToMDY(samRecord(12))
                            samRecord(2) = samRecord(12)
                            ' The end date must fall after the begin date, compared through
                            ' modDateYYYY; an equal date is an error.
                            If modDateYYYY(samRecord(12)) <= modDateYYYY(samRecord(3)) Then
                                sError &= "Column D, " & "CalculateTo: " & sData(3) & _
                                    " must be later than " & sData(1) & "." & smFeed
                            Else
                                ' The month count from modCalcTime becomes the term in
                                ' samRecord(7); Substring(3, 2) takes the day part of the MDY
                                ' date, so a begin date past the 1st adds one month.
                                dAmount = modCalcTime(modGetDate(samRecord(3), True), _
                                            modGetDate(samRecord(12), True), 1)
                                If samRecord(3).Substring(3, 2) <> "01" Then dAmount += 1 ' if the first is not a 1st of a month do an extra month
                                samRecord(7) = Format(dAmount, "#0")
                            End If
                        End If
                    Else
                        sError &= "Invalid column D, CalculateTo date: " & sData(3) & smFeed
                    End If
                Case Else
                    ' A negative term is made positive, so "-36" stores "36" in samRecord(7) and
                    ' samRecord(2). A term over 999 adds an error but the value is still stored.
                    Try ' here if a number in months
                        dAmount = CDbl(sData(3))
                        If dAmount < 0 Then dAmount *= -1
                        samRecord(7) = Format(dAmount, "#0")
                        samRecord(2) = samRecord(7) ' this is sam2.loanterm
                        If dAmount > 999 Then
                            sError &= "Column D, Term " & sData(3) & _
                                " can not exceed 999." & smFeed
                        End If
                        ' The end date in samRecord(12) is filled only when no error has been
                        ' found so far; a date failure here is ignored and leaves it empty.
                        If sError = "" Then
                            Try
                                Dim tmp As Date = modGetDate(samRecord(3), True)
                                tmp = modAddTime(tmp, samRecord(7), 1)
                                samRecord(12) = ChangeDateToMDY(tmp)
                            Catch
                                'nothing T BE DONE HERE
                            End Try
                        End If
                    Catch
                        dAmount = 0
                        sError &= "Invalid column D, Term: " & sData(3) & smFeed
                    End Try
            End Select

            ' Set when any of columns I, J or a nonzero K is supplied, which later triggers the
            ' field-to-field check.
            Dim bDoSamDates As Boolean ' an ok date in sam1

            bDoSamDates = False

            If sError = "" Then ' if above test error skip try
                ' ImportData record has one extra empty column than Bank.xls 
                ' ATL [Trim(sData(4))]]  is not ImportData to have ATL
                If UBound(sData) > 7 Then ' date in sam1

                    If Trim(sData(8)) <> "" Then
                        samRecord(18) = ModDataTestImportDate(sData(8))
                        ierror = imError
                        If imError Then
                            imError = 0
                            sError &= "Invalid column I, AlternateBeginDate: " & sData(8) & smFeed & "   " & _
                                modErrorMessage(ierror) & smFeed
                        Else
                            samRecord(18) = ChangeToMDY(samRecord(18))
                            bDoSamDates = True

                        End If
                    End If
                End If
            End If

            If sError = "" Then ' if above test error skip try
                ' ImportData record has one extra empty column than Bank.xls 
                ' ATL [Trim(sData(4))]]  is not ImportData to have ATL
                If UBound(sData) > 8 Then ' date in sam1

                    If Trim(sData(9)) <> "" Then
                        samRecord(8) = ModDataTestImportDate(sData(9))
                        ierror = imError
                        If imError Then
                            imError = 0
                            sError &= "Invalid column J, TakePriorThruDate: " & sData(9) & smFeed & "   " & _
                                modErrorMessage(ierror) & smFeed
                        Else
                            samRecord(8) = ChangeToMDY(samRecord(8))
                            bDoSamDates = True
                        End If
                    End If
                End If
            End If

            If sError = "" Then
                ' Column K must have the same sign as column C and, once made positive, must not
                ' exceed it: C "-1000" with K "-400" stores "400.00", while K "-400" with a
                ' positive C is an error.
                If UBound(sData) > 9 Then ' CBAmount
                    If Trim(sData(10)) <> "" Then
                        dConversionBalance = 0
                        Try
                            dConversionBalance = CDbl(sData(10))
                            If dConversionBalance <> 0 Then
                                bDoSamDates = True
                                If dConversionBalance < 0 Then
                                    If dSign < 0 Then
                                        dConversionBalance *= -1
                                    Else
                                        sError &= "Column K, ConversionBalance: " & sData(10) & _
                                        " must be the same sign as column C, Amount." & smFeed
                                    End If
                                ElseIf dSign < 0 Then
                                    sError &= "Column K, ConversionBalance: " & sData(10) & _
                                    " must be the same sign as column C, Amount." & smFeed
                                End If
                                If sError = "" Then
                                    Dim amt As Double = samRecord(4)
                                    If dConversionBalance > amt Then
                                        sError &= "Column K, ConversionBalance: " & sData(10) & _
                                        " can not exceed column C, Amount." & smFeed
                                    End If
                                End If
                                If sError = "" Then
                                    samRecord(19) = Format(dConversionBalance, "#,##0.00")
                                    ' For entry types other than 3 with an alternate begin date,
                                    ' the remaining term is the term minus the months elapsed;
                                    ' e.g. 60 minus 24 gives 36, and any result of 0 or less is
                                    ' raised to 1.
                                    If samRecord(6) <> "3" Then
                                        If Trim(samRecord(18)) <> "" Then
                                            Try
                                                Dim lterm As Integer
                                                lterm = CInt(samRecord(7))
                                                If lterm > 0 Then
                                                    Dim lRemainingTerm As Long
                                                    lRemainingTerm = modCalcTime(modGetDate(samRecord(3), True), _
                                                        modGetDate(samRecord(18), True), 1)
                                                    lterm = lterm - CInt(lRemainingTerm)
                                                    If lterm <= 0 Then lterm = 1
                                                    samRecord(20) = CStr(lterm)
                                                End If
                                            Catch
                                                sError &= "Unable to calculate a remaining Term for column K, ConversionBalance: " & _
                                                    sData(10) & smFeed
                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            sError &= "Invalid column K, ConversionBalance: " & _
                            sData(10) & smFeed
                        End Try
                    End If
                End If
            End If


            ' Column L is read only when bmVALREREL15EarlyWriteOffTerm is set, and its month may
            ' equal but not precede the begin month.
            If sError = "" AndAlso bmVALREREL15EarlyWriteOffTerm AndAlso UBound(sData) > 10 Then
                If Trim(sData(11)) <> "" Then
                    samRecord(21) = ModDataTestImportDate(sData(11))  ' this is EarlyWriteOffDate - calculate date
                    ierror = imError
                    If imError Then
                        imError = 0
                        sError &= "Invalid column L, Early Write Off date: " & sData(11) & smFeed & "   " & _
                            modErrorMessage(ierror) & smFeed
                    Else
                        samRecord(21) = ChangeToMDY(samRecord(21))
                        If modDateYYMM(samRecord(21)) < modDateYYMM(samRecord(3)) Then
                            sError &= "Invalid column L, Early Write Off date: " & sData(11) & _
                                    " can not be earlier than Begin Date: " & sData(1) & smFeed
                        End If
                    End If
                End If
            End If


            If sError = "" Then
                If bDoSamDates Then
                    ' pfunTestFieldToField runs only when an optional date or balance was
                    ' supplied; imError is cleared afterwards whatever it returned.
                    Dim serror1 As String = pfunTestFieldToField()
                    imError = 0
                    If serror1 <> "" Then
                        sError &= serror1
                    End If
                End If
            End If


            If sError = "" Then
                ' do this calculation pivot
                iCalcCounter += 1
                qsubCalcOneRecord(iCalcCounter)

                ' A nonzero imError after the calculation is treated as a failed row and is reset
                ' so it does not carry into the next row.
                If imError = 0 Then
                    qsubUpdateSamRecord()
                    If sEntryType <> samRecord(6) Then
                    End If
                    Select Case smUSCchoice
                        Case "16" ' VALREREL16 method should adjust only for T/VALREREL16_VALREREL22 term loans
                            If samRecord(6) <> "3" Then
                            End If
                        Case Else
                            If samRecord(6) = "3" Or samRecord(6) = "7" Then
                            End If
                    End Select

                    ' Restores the sign of column C on the amount and on the calculated results:
                    ' "1,500.00" becomes "-1,500.00". A zero conversion balance is left unsigned.
                    If dSign < 0 Then
                        samRecord(4) = Format(CDbl(samRecord(4)) * dSign, "#,##0.00")
                        ' calc result
                        samRecord(24) = Format(CDbl(samRecord(24)) * dSign, "#,##0.00")
                        samRecord(25) = Format(CDbl(samRecord(25)) * dSign, "#,##0.00")
                        samRecord(26) = Format(CDbl(samRecord(26)) * dSign, "#,##0.00")
                        If CDbl(samRecord(19)) <> 0 Then
                            samRecord(19) = Format(CDbl(samRecord(19)) * dSign, "#,##0.00")
                        End If
                    End If

                    ' Columns E through H, as many as exist, are joined with backslashes into
                    ' samRecord(13), e.g. "A\B\C".
                    If UBound(sData) > 3 Then
                        samRecord(13) = sData(4)
                        If UBound(sData) > 4 Then
                            samRecord(13) &= "\" & sData(5)
                            If UBound(sData) > 5 Then
                                samRecord(13) &= "\" & sData(6)
                                If UBound(sData) > 6 Then
                                    samRecord(13) &= "\" & sData(7)
                                End If
                            End If
                        End If
                    End If
                Else
                    imError = 0
                    sError &= "Error detected in calculation routine." & smFeed
                End If
            End If


            ' A passing row overwrites samRecord(2), which held the term or end date, with the raw
            ' first column, and records its row index in samRecord(16).
            If Trim(sError) = "" Then ' if made it to the end then save record.
                samRecord(1) = "OK"  ' used in calculation
                samRecord(2) = sData(0)
                samRecord(16) = idorow
            End If

        Catch
            ' An unexpected exception anywhere above adds this generic message; samRecord(1) keeps
            ' whichever status it had reached ("SKIP" or "ERROR").
            sError &= "Unable to calculate this record" & smFeed
        End Try

        ' Row 0 is the heading row, so its problems are never reported.
        If sError <> "" And idorow > 0 Then ' that is the heading row
            ' now create errors 
            If alExcelFileNamesAndSheets.Count < 2 Then
                sRTB2 &= cmRed & cmBold & "ERROR " & cmSplit & _
                    "on Row " & samRecord(30) & smFeed
            Else
                sRTB2 &= cmRed & cmBold & "ERROR for: " & _
                    sData(0) & smFeed
                If sRTB2 <> "" Then
                    sRTB2 &= "   Sheet: " & sWorksheetName & smFeed
                    sRTB2 &= "     Row: " & sWorksheetRow & smFeed
                End If
            End If
            sRTB2 &= sError
            sRTB2 &= smFeed
        End If

        ' The result is the same for every row; success or failure is carried by samRecord(1) and
        ' sRTB2.
        Return True
    End Function
#End Region ' get data into samRecord for ppq


End Class
