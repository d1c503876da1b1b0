' Converts one delimited import line into the module-level samRecord array for a loan. Problems
' are reported as messages prefixed with sbad and added to alFASBErrors; bUnpackedOkay signals
' success and bIAmEmptyLine signals a blank line. The line is split on cmChar and screened for
' blank, short, paydown and rate-change rows, and it may be reshaped for one custom code.
' samRecord is then reset to defaults, columns A to H are copied into fixed slots, and a maturity
' date is turned into a term. For the listed smUSCchoice values, later columns supply frequency,
' day count, balloon, fees, accounts, rate reset and payoff. The record counts as unpacked only
' after MyTestLoanSamRecord accepts it.
Partial Module ModFASBUSCLoans
    ''' <summary>
    ''' sbad has two uses: it prefixes every message added to alFASBErrors, and it becomes the
    ''' account number when column A is blank. BIsAFile gates the sections that apply only to file
    ''' imports: the custom-code reshaping, the split of column M and the fee handling. Every early
    ''' Return leaves bUnpackedOkay False. Some of them, such as the short-row, blank-column-B,
    ''' paydown and rate-change exits, also log no error.
    ''' </summary>
    Friend Sub modsubVALRERELUnpackFASBRecord(ByVal oImportRecord As Object, ByVal sbad As String,
                                                 ByVal BIsAFile As Boolean)
        ' unpack a record into SAM record
        bUnpackedOkay = False
        bIAmEmptyLine = False
        Dim sSourceRecord As String
        Dim saImportRecord() As String
        Try
            ' CStr throws for a value it cannot convert, for example DBNull; the row is then
            ' reported as invalid and nothing else is set.
            sSourceRecord = CStr(oImportRecord)
            saImportRecord = Split(sSourceRecord, cmChar)
        Catch
            alFASBErrors.Add(sbad & "Contains invalid data.")
            Return
        End Try
        ' A line holding only separators and whitespace counts as empty; for example, three cmChar
        ' characters and a space trim to an empty string. Setting bIAmEmptyLine lets the caller
        ' tell this apart from a rejected row, while bUnpackedOkay stays False.
        If Trim(sSourceRecord.Replace(cmChar, "")) = "" Then
            bIAmEmptyLine = True
            Return
        End If
        ' Rows with a single field or a blank column B are dropped without logging an error and
        ' without raising either flag.
        If UBound(saImportRecord) < 1 Then Return
        If Trim(saImportRecord(1)) = "" Then Return

        ' When paydowns are allowed, column A marks special rows. A leading # is skipped whenever
        ' either the paydown list or the rate-change list has entries, P rows are skipped when the
        ' paydown list has entries, and R rows when the rate-change list has entries. Skipped rows
        ' return with no error. Exceptions in these checks are swallowed, so a malformed column A
        ' falls through to normal unpacking.
        If bAllowFASBLoanPaydown Then
            Try
                If Len(saImportRecord(0)) > 0 Then
                    If saImportRecord(0).Substring(0, 1) = "#" Then
                        If alFASBLoanPaydownNumbers.Count > 0 Or alFASBLoanRateChangeNumbers.Count > 0 Then
                            Return
                        End If
                    End If
                End If
                If Trim(UCase(saImportRecord(0))) = "P" Then
                    If alFASBLoanPaydownNumbers.Count > 0 Then
                        Return
                    End If
                End If
            Catch
            End Try
            Try
                If Trim(UCase(saImportRecord(0))) = "R" Then
                    If alFASBLoanRateChangeNumbers.Count > 0 Then
                        Return
                    End If
                End If
            Catch
            End Try
        End If
        ' read the fields in the record
        ' if its a galbelio bank file - check for income, and move to the exp col
        If smVALREREL310CustomCode = ("GALBELIOBANK20230322") And BIsAFile = True Then
            If BIsAFile = True Then
                Try
                    Dim rAmount As Double
                    rAmount = 0
                    Try
                        ' A row too short to have column D returns here without logging anything;
                        ' a blank column D becomes 0.
                        If saImportRecord(3) = "" Then saImportRecord(3) = "0"
                    Catch ex As Exception
                        Return
                    End Try

                    Dim I As Integer
                    I = 0
                    ' Only indexes 3, 15, 19 and 23 are changed. A negative amount keeps its
                    ' absolute value in place and zeroes the neighbour, so -250 gives 250.00 and
                    ' 0. A positive amount moves to the neighbour and zeroes itself, so 1200 gives
                    ' 0 and 1,200.00. Zero leaves 0 in both. Index 23 writes index 24, so the row
                    ' needs at least 25 fields. A shorter row or a non-numeric amount throws and
                    ' is reported by the catch below.
                    For I = 3 To 23
                        Select Case I
                            Case 3, 15, 19, 23
                                ' these are income cols, negative = exp
                                If Trim(saImportRecord(I)) = "" Then saImportRecord(I) = "0"
                                rAmount = CDbl(saImportRecord(I))
                                If rAmount <= 0 Then
                                    If rAmount = 0 Then
                                        saImportRecord(I) = "0"
                                    Else
                                        saImportRecord(I) = Format(rAmount * -1, "#,##0.00")
                                    End If
                                    saImportRecord(I + 1) = "0"
                                Else
                                    saImportRecord(I + 1) = Format(rAmount, "#,##0.00")
                                    saImportRecord(I) = "0"
                                End If
                        End Select
                    Next
                Catch
                    alFASBErrors.Add(sbad & "Error modifying Galbelio Bank Income and Expense Amount cell values.")
                    Return
                End Try
            End If
        End If
        ' samRecord is rebuilt for every row, so nothing from a previous row survives. After
        ' psubModDocUSCzeroSam runs, the assignments below overwrite selected slots with defaults,
        ' such as 12 payments per year in slot 20 and a 360 day count in slot 51.
        ReDim samRecord(imMaxFields)
        Call psubModDocUSCzeroSam()
        samRecord(20) = "12"
        samRecord(21) = "360"
        samRecord(14) = "1"

        samRecord(9) = ""
        samRecord(10) = ""
        ' new fields
        samRecord(46) = "0.00"
        samRecord(47) = ""
        samRecord(48) = "0.00000"
        samRecord(49) = ""
        samRecord(50) = ""
        samRecord(51) = "360"
        samRecord(52) = "0.00"
        samRecord(53) = ""
        samRecord(55) = "0.00000"
        samRecord(62) = "0.00"
        samRecord(63) = ""
        samRecord(64) = ""

        ' With the option checked here, column M (index 12) may carry backslash-separated values.
        ' The first four go to slots 46 to 49, and when there are at least six parts, parts five
        ' and six go to slots 62 and 63. For example, 1.5\A\0.25\B gives 1.5, A, 0.25 and B in
        ' slots 46 to 49. Fewer than four parts throw and are ignored, keeping whatever was
        ' assigned before the failure.
        If BIsAFile Then
            If bmVALREREL310IsActive Then
                Try
                    If UBound(saImportRecord) > 11 Then
                        If Trim(saImportRecord(12)) <> "" Then
                            Dim saParts() As String
                            saParts = Split(saImportRecord(12), "\")
                            Dim ssparts As String = saImportRecord(12)
                            samRecord(46) = saParts(0)
                            samRecord(47) = saParts(1)
                            samRecord(48) = saParts(2)
                            samRecord(49) = saParts(3)
                            If UBound(saParts) > 4 Then
                                samRecord(62) = saParts(4)
                                samRecord(63) = saParts(5)
                            End If
                            ' Column M is cleared after use so that the rate-adjustment step
                            ' further down does not read it again as a reset period.
                            saImportRecord(12) = ""
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
        samRecord(42) = ""
        ' When more than one file or sheet is loaded, the last field of the row may read
        ' EFN/index/row. The index selects an entry of alExcelFileNamesAndSheets, and the second
        ' cmChar-separated part of that entry is stored in slot 42; EFN/2/17, for example, takes
        ' entry 2. Any other last field, or a parse failure, leaves slot 42 blank with no error.
        If alExcelFileNamesAndSheets.Count > 1 Then
            ' it's a commercial file with multiple sheets - first extended field should contain the file number
            Dim iSheet As Integer
            iSheet = UBound(saImportRecord)
            Try
                Dim parts() As String
                parts = Split(saImportRecord(iSheet), "/")
                If parts(0) = "EFN" Then
                    iSheet = CInt(parts(1))
                    Dim xrow As Integer = CInt(parts(2))
                    parts = Split(alExcelFileNamesAndSheets(iSheet), cmChar)
                    samRecord(42) = parts(1)
                End If
            Catch ex As Exception
            End Try
        End If
        ' Columns A to H are visited in the order of l1, and the Select below maps each position
        ' to the samRecord slot named in its comment. Each letter goes through
        ' modfunGetSSColumnNumber, and one is subtracted to index saImportRecord. If that index
        ' falls outside the row, the row is rejected with a message naming the column.
        Dim l1 As String() = Split("A\B\C\D\E\F\G\H", "\")
        Dim ll1 As Integer
        ll1 = UBound(l1)
        igo = 0
        While igo <= ll1
            Dim iImportColumnNumber As Integer = modfunGetSSColumnNumber(l1(igo)) - 1
            If iImportColumnNumber >= 0 And iImportColumnNumber <= UBound(saImportRecord) Then
                ' get the new (sam) column number 
                Dim iNewColumnNumber As Integer = 0
                Select Case igo
                    Case 0
                        ' account number
                        iNewColumnNumber = 30
                    Case 1
                        ' start date
                        iNewColumnNumber = 3
                    Case 2
                        ' maturity date or term
                        iNewColumnNumber = 7
                    Case 3
                        ' fee income
                        iNewColumnNumber = 4
                    Case 4
                        ' fee expense
                        iNewColumnNumber = 5
                    Case 5
                        ' loan amount
                        iNewColumnNumber = 19
                    Case 6
                        ' rate
                        iNewColumnNumber = 1
                    Case 7
                        ' payment
                        iNewColumnNumber = 2
                    Case 8
                        iNewColumnNumber = 0
                    Case 9
                        iNewColumnNumber = 0
                    Case 10
                        iNewColumnNumber = 0
                    Case 11
                        iNewColumnNumber = 0
                    Case 12
                        iNewColumnNumber = 0
                End Select
                ' Blank cells leave the defaults set above in place. The account number is copied
                ' trimmed as written; every other column also loses any percent sign, so a rate of
                ' 6.5% is stored as 6.5.
                If Trim(saImportRecord(iImportColumnNumber)) <> "" Then
                    If iNewColumnNumber <> 0 Then
                        If iNewColumnNumber = 30 Then
                            samRecord(iNewColumnNumber) = Trim(saImportRecord(iImportColumnNumber))
                        Else
                            samRecord(iNewColumnNumber) = Trim(saImportRecord(iImportColumnNumber)).Replace("%", "").Replace("%", "")
                        End If
                    End If
                End If
            Else
                alFASBErrors.Add(sbad & "Requested column " & l1(igo) & " does not exist.")
                Return
            End If
            igo += 1
        End While

        ' A column C value longer than four characters is read as a maturity date and replaced by
        ' a term in months; shorter text such as 360 is kept as a term. Both dates pass through
        ' ModDataTestImportDate and the maturity date through ChangeToMDY, with imError signalling
        ' a failure. modCalcTime supplies the month count.
        If Len(samRecord(7)) > 4 Then
            Try
                imError = 0
                Dim sMaturityDate As String = ModDataTestImportDate(samRecord(7))
                Dim sStartDate As String = samRecord(3)
                sStartDate = ModDataTestImportDate(sStartDate)
                If imError = 0 Then
                    sMaturityDate = ChangeToMDY(sMaturityDate)
                    If imError = 0 Then
                        Dim x As Long = modCalcTime(modGetDate(sStartDate, True), modGetDate(sMaturityDate, True), 1)
                        ' A count of zero or less leaves slot 7 as it was typed.
                        If x > 0 Then
                            Try
                                ' The maturity day is taken from characters four and five of the
                                ' MDY text, and any day past the 1st adds a month. So 06/15/2030
                                ' adds one month, while 07/01/2030 does not; an unparseable day
                                ' adds nothing.
                                Dim iDD As Integer = CInt(sMaturityDate.Substring(3, 2))
                                If iDD > 1 Then x = x + 1
                            Catch ex As Exception
                            End Try
                            samRecord(7) = Format(x, "#0")
                        End If
                        imError = 0
                    Else
                        ' ignore the error
                        imError = 0
                    End If
                Else
                    ' ignore error
                    imError = 0
                End If
            Catch ex As Exception
                imError = 0
            End Try
            ' imError is shared state, and every path here clears it. A failed date therefore
            ' never blocks later steps; it only leaves slot 7 unchanged.
            imError = 0
        End If
        If bmFASBLoanFeesAreInsteadPrincipal Then
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
        End If
        ' A blank account number falls back to sbad, so every record still carries an identifier.
        If Trim(samRecord(30)) = "" Then
            samRecord(30) = sbad
        End If
        ' Slot 27 keeps the loan amount as mapped from column F. Later steps may change slot 19,
        ' for example to 999.99 for SL rows, without touching slot 27.
        samRecord(27) = samRecord(19)
        samRecord(17) = "0"
        samRecord(20) = "12"
        samRecord(44) = samRecord(20)
        samRecord(31) = "0"
        samRecord(32) = "0.00000"
        samRecord(33) = "0.00000"
        samRecord(34) = "0.00"
        samRecord(35) = "0.00"
        samRecord(36) = ""

        samRecord(45) = ""

        ' Header names are used as the single-record fee account defaults only when the array
        ' reaches index 8, because those defaults read names 1 to 8.
        Dim bImportMultipleFees As Boolean = False
        If bmVALREREL10ImportMultipleFees Then
            If UBound(smVALREREL10GeneralLedgerColumnHeaderNames) >= 8 Then bImportMultipleFees = True
        End If

        Select Case smUSCchoice
            Case "1"
                GoTo continue1
            Case "2"
                GoTo continue1
            Case "58"
                GoTo continue1
            Case "3"
                GoTo continue1
            Case "9"
                GoTo continue1
            Case "10"
                GoTo continue1
            Case "11"
continue1:
                If UBound(saImportRecord) > 7 Then
                    If Trim(saImportRecord(8)) = "" Then saImportRecord(8) = "12"  ' monthly
                    If bmFASBLoanFeesAreInsteadPrincipal = False Then
                        Try
                            Dim parts() As String = Split(Trim(saImportRecord(8)), "-")
                            If UBound(parts) > 0 Then
                                saImportRecord(8) = parts(0)
                                Dim sDayCount As String = parts(1)
                                ' The day count must be exactly 360, 361, 362, 365 or 366 and is
                                ' stored in slot 51; anything else, such as 12-30, rejects the
                                ' row.
                                If sDayCount = "360" Then GoTo girl
                                If sDayCount = "361" Then GoTo girl
                                If sDayCount = "362" Then GoTo girl
                                If sDayCount = "365" Then GoTo girl
                                If sDayCount = "366" Then GoTo girl
                                alFASBErrors.Add(sbad & "Missing ""-"" or Invalid Method of 360, 361, 362, 365, 366 in Payments Per Year: " & parts(1))
                                Return
girl:
                                samRecord(51) = parts(1)
                            End If
                            ' A third part must be C, in either case, and marks a constant
                            ' principal reduction; any other third part rejects the row. After a
                            ' successful C, the jump to girlfromgermany skips the rejection that
                            ' follows.
                            If UBound(parts) > 1 Then
                                Try
                                    If UCase(parts(2)) = "C" Then
                                        Try
                                            ' Column H may read amount/value, for example
                                            ' 1500/2.5. The amount stays in slot 2, and the value
                                            ' after the slash goes to slot 55 as 2.50000. A
                                            ' non-numeric value there is logged but does not stop
                                            ' the row.
                                            If InStr(samRecord(2), "/") > 0 Then
                                                Try
                                                    Dim sParts() As String = Split(samRecord(2), "/")
                                                    samRecord(2) = sParts(0)
                                                    If UBound(sParts) > 0 Then
                                                        Try
                                                            Dim iKey As Double = CDbl(sParts(1))
                                                            samRecord(55) = Format(iKey, "0.00000")
                                                        Catch ex As Exception
                                                            alFASBErrors.Add(sbad & "Invalid column H value for PSA: " & sParts(1))
                                                        End Try
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            End If
                                            ' A positive payment becomes the reduction amount in
                                            ' slot 52, and slot 2 becomes 0.00. Slot 52 still
                                            ' holds its 0.00 default at this point, so the
                                            ' five-decimal format is used and 1500 becomes
                                            ' 1500.00000. A zero term is logged, but the row
                                            ' continues; a zero or negative payment rejects it.
                                            Dim r As Double = CDbl(samRecord(2))
                                            If r > 0 Then
                                                If CDbl(samRecord(52)) < 1 Then
                                                    samRecord(52) = Format(r, "#0.00000")
                                                Else
                                                    samRecord(52) = Format(r, "#,##0.00")
                                                End If
                                                Dim rMonths As Double = 0
                                                Try
                                                    rMonths = CDbl(samRecord(7))
                                                Catch ex As Exception
                                                    rMonths = 0
                                                End Try
                                                If rMonths = 0 Then
                                                    alFASBErrors.Add(sbad & "A Constant reduction requires a Term in months: " & samRecord(7))
                                                End If
                                                samRecord(2) = "0.00"
                                            Else
                                                alFASBErrors.Add(sbad & "A Constant Principal reduction requires a Payment Amount greater than zero: " & samRecord(2))
                                                Return
                                            End If
                                        Catch ex As Exception
                                            alFASBErrors.Add(sbad & "Invalid Payment Amount being requested for a Constant Principal reduction: " & samRecord(2))
                                            Return
                                        End Try
                                        GoTo girlfromgermany
                                    End If
                                Catch ex As Exception
                                    alFASBErrors.Add(sbad & "Invalid value (should be C) in Payments Per Year indicating Constant Principal reduction amount: " & parts(2))
                                    Return
                                End Try
                                alFASBErrors.Add(sbad & "Invalid value (should be C) in Payments Per Year indicating Constant Principal reduction amount: " & parts(2))
                                Return
                            End If
girlfromgermany:
                        Catch ex As Exception
                        End Try
                    End If
                    ' The frequency is compared exactly as stored in column I, then trimmed into
                    ' slots 20 and 44. Unlisted values reject the row; this includes a value like
                    ' 12-365 that was left unsplit because fees are principal.
                    If Trim(saImportRecord(8)) <> "" Then
                        Select Case saImportRecord(8)
                            Case "12", "4", "2", "1", "26", "52"
                                samRecord(20) = Trim(saImportRecord(8))
                                samRecord(44) = samRecord(20)
                                ' Weekly rows become monthly: the frequency becomes 12 and the
                                ' payment is multiplied by 4.33, so a weekly 100.00 becomes
                                ' 433.00. modfunFASBCalculateRemainingTerm then recomputes the
                                ' term from the loan amount, the rate, the new payment, frequency
                                ' 12 and a 360 basis. A negative term or any conversion failure
                                ' rejects the row.
                                If samRecord(20) = "52" Then
                                    Try
                                        ' 52 should equal Monthizaed .


                                        samRecord(20) = "12"
                                        samRecord(44) = samRecord(20)
                                        Dim g_FASBPayment As Double
                                        Dim g_FASBWeeklyPayment As Double
                                        g_FASBWeeklyPayment = CDbl(samRecord(2))
                                        g_FASBPayment = g_FASBWeeklyPayment * 4.33
                                        Dim g_FASBTerm As Double = modfunFASBCalculateRemainingTerm(CDbl(samRecord(19)),
                                                                                    CDbl(samRecord(1)),
                                                                                    g_FASBPayment,
                                                                                    samRecord(20),
                                                                                    "360")
                                        If g_FASBTerm < 0 Then
                                            alFASBErrors.Add(sbad & "Unable to calculate a Weekly 52 pay to monthly Term")
                                            Return
                                        End If
                                        samRecord(7) = Format(g_FASBTerm, "##0")
                                        samRecord(2) = Format(g_FASBPayment, "#,##0.00")
                                    Catch ex As Exception
                                        alFASBErrors.Add(sbad & "Unable to calculate a Weekly 52 pay to monthly Term")
                                        Return
                                    End Try
                                End If
                                ' Bi-weekly rows are converted to monthly unless
                                ' bmVALREREL10BiWeeklyIsOkay is set, in which case 26 is kept. The
                                ' payment is multiplied by 2.17, so 200.00 becomes 434.00.
                                If samRecord(20) = "26" Then
                                    If bmVALREREL10BiWeeklyIsOkay = False Then
                                        Try
                                            ' 26 should equal Monthizaed .
                                            Dim iTerm As Integer = CInt(samRecord(7))

                                            samRecord(20) = "12"
                                            samRecord(44) = samRecord(20)
                                            Dim rFASBPayment As Double
                                            Dim rFASBBiWeeklyPayment As Double
                                            rFASBBiWeeklyPayment = CDbl(samRecord(2))
                                            rFASBPayment = rFASBBiWeeklyPayment * 2.17
                                            Dim rFASBTerm As Double = 0
                                            ' When the loan amount is C, the term cannot be
                                            ' derived from a balance, so the bi-weekly term is
                                            ' halved instead; 52 becomes 26.
                                            If UCase(samRecord(19)) = "C" Then
                                                Try
                                                    rFASBTerm = CDbl(samRecord(7)) / 2
                                                Catch ex As Exception
                                                    alFASBErrors.Add(sbad & "Loan Amount = ""C"" indicating it should be calculated, but unable to calculate a bi-weekly term to monthly Term by dividing Term of " & samRecord(7) & " by 2")
                                                    Return
                                                End Try
                                            Else
                                                rFASBTerm = modfunFASBCalculateRemainingTerm(CDbl(samRecord(19)),
                                                                                    CDbl(samRecord(1)),
                                                                                    rFASBPayment,
                                                                                    samRecord(20),
                                                                                    "360")
                                            End If
                                            If rFASBTerm < 0 Then
                                                alFASBErrors.Add(sbad & "Unable to calculate a bi-weekly to monthly Term")
                                                Return
                                            End If
                                            samRecord(7) = Format(rFASBTerm, "##0")
                                            samRecord(2) = Format(rFASBPayment, "#,##0.00")
                                        Catch ex As Exception
                                            alFASBErrors.Add(sbad & "Unable to convert bi-weekly to monthly ")
                                            Return
                                        End Try
                                    End If
                                End If


                            Case Else
                                alFASBErrors.Add(sbad & "Invalid Payments Per Year: " & saImportRecord(8))
                                Return
                        End Select
                    End If
                    ' Column J (index 9) is read only for choices 2, 3, 10, 11 and 58, and only
                    ' when the row reaches it; choices 1 and 9 skip balloon handling.
                    If UBound(saImportRecord) > 8 Then
                        Select Case smUSCchoice
                            Case "2"
                                GoTo continue2
                            Case "58"
                                GoTo continue2
                            Case "3"
                                GoTo continue2
                            Case "10"
                                GoTo continue2
                            Case "11"
continue2:
                                Dim rBalloonTerm As Double = 0

                                Try
                                    ' SL in column J marks a loan without a payment. Slot 53 gets
                                    ' SL, the payment becomes 0.00 and the frequency 12, and
                                    ' column J is reset to 0 so the balloon parse below sees zero.
                                    ' A zero loan amount becomes 999.99. A zero term is rejected
                                    ' only when the rate or the loan amount is also zero.
                                    If Trim(UCase(saImportRecord(9))) = "SL" Then
                                        Try
                                            If CDbl(samRecord(7)) = 0 AndAlso (CDbl(samRecord(1)) = 0 Or CDbl(samRecord(19)) = 0) Then
                                                alFASBErrors.Add(sbad & "Invalid Term of 0: " & samRecord(7))
                                                Return
                                            End If
                                        Catch
                                        End Try
                                        samRecord(53) = "SL"
                                        saImportRecord(9) = "0"
                                        samRecord(2) = "0.00"
                                        samRecord(20) = "12"
                                        samRecord(44) = samRecord(20)
                                        Try
                                            If CDbl(samRecord(19)) = 0 Then
                                                samRecord(19) = "999.99"
                                                samRecord(27) = samRecord(27)
                                            End If
                                        Catch
                                        End Try
                                    End If
                                Catch
                                End Try
                                ' A non-blank column J must be numeric; a blank means there is no
                                ' balloon.
                                If Trim(saImportRecord(9)) <> "" Then
                                    Try
                                        rBalloonTerm = CDbl(saImportRecord(9))
                                    Catch
                                        rBalloonTerm = 0
                                        alFASBErrors.Add(sbad & "Invalid Balloon Term: " & saImportRecord(9))
                                        Return
                                    End Try
                                End If
                                Try
                                    Dim rMonths As Double = 0
                                    Try
                                        rMonths = CDbl(samRecord(7))
                                    Catch
                                        alFASBErrors.Add(sbad & "Invalid Term: " & samRecord(7))
                                        Return
                                    End Try
                                    ' Slot 17 holds the balloon term rounded by the format. If it
                                    ' exceeds a term of 0, the balloon becomes the term and the
                                    ' full loan amount goes to slot 29; a balloon of 60 with a
                                    ' term of 0 gives a term of 60. A balloon longer than a
                                    ' non-zero term rejects the row.
                                    samRecord(17) = Format(rBalloonTerm, "#0")
                                    If rBalloonTerm > rMonths Then
                                        If rMonths = 0 Then
                                            samRecord(7) = samRecord(17)
                                            samRecord(29) = samRecord(19)
                                        Else
                                            alFASBErrors.Add(sbad & "Balloon Term of " & saImportRecord(9) & " can not exceed Term of " & samRecord(7) & ".")
                                            Return
                                        End If
                                    Else
                                        ' When the balloon fits and column H says P&I, the payment
                                        ' is computed. The value in slot 7 is divided by
                                        ' 12/frequency when pfunIsFASBQuarterly accepts the
                                        ' frequency, so 60 at frequency 4 gives 20.
                                        ' modfunFASBCalculatePayment then receives column F as
                                        ' typed, the rate, that value and slot 44. A negative
                                        ' result or any failure rejects the row.
                                        If UCase(saImportRecord(7)) = "P&I" Then
                                            Dim rPaymentAmount As Double
                                            Try
                                                rPaymentAmount = CDbl(Trim(samRecord(7)))
                                                If pfunIsFASBQuarterly(samRecord(20)) = True Then
                                                    rPaymentAmount = rPaymentAmount / (12 / CDbl(samRecord(20)))
                                                End If
                                                Dim rInterestRate As Double = CDbl(samRecord(1))
                                                Dim bis365Days As Boolean = pfunIsThis365Loan(samRecord(51))
                                                Dim rInvestment As Double = modfunFASBCalculatePayment(CDbl(Trim(saImportRecord(5))),
                                                                        rInterestRate,
                                                                        rPaymentAmount,
                                                                        samRecord(44)
                                                                                   )
                                                If rInvestment < 0 Then
                                                    alFASBErrors.Add(sbad & " Column H = ""P&I"" but unable to calculate a payment based on balance, rate, and term: " & saImportRecord(7))
                                                    Return
                                                Else
                                                    samRecord(2) = Format(rInvestment, "#,##0.00")
                                                End If
                                            Catch
                                                alFASBErrors.Add(sbad & " Column H = ""P&I"" but unable to calculate a payment based on balance, rate, and term: " & saImportRecord(7))
                                                Return
                                            End Try

                                        End If
                                        Try
                                            ' A zero payment or any balloon puts the whole loan
                                            ' amount in slot 29. This step also checks that slot 2
                                            ' is numeric; a non-numeric payment rejects the row.
                                            If CDbl(samRecord(2)) = 0 Or rBalloonTerm > 0 Then
                                                samRecord(29) = samRecord(19)
                                            End If
                                        Catch
                                            alFASBErrors.Add(sbad & "Invalid Payment amount:" & samRecord(2))
                                            Return
                                        End Try

                                    End If
                                Catch
                                    alFASBErrors.Add(sbad & "Invalid Balloon Term:" & saImportRecord(9))
                                    Return
                                End Try
                        End Select
                    End If
                    ' Columns K and L supply the P&L account and the balance sheet account in
                    ' slots 9 and 10. With multiple fees enabled, blanks default to header names 1
                    ' and 2 when bImportMultipleFees holds, and otherwise to fixed labels.
                    If UBound(saImportRecord) > 9 Then
                        samRecord(9) = Trim(saImportRecord(10))
                        If bmVALREREL10ImportMultipleFees Then
                            If Trim(samRecord(9)) = "" Then
                                If bImportMultipleFees Then
                                    samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(1)
                                Else
                                    samRecord(9) = "Column K, P&L Account"
                                End If
                            End If
                        End If
                    End If
                    If UBound(saImportRecord) > 10 Then
                        samRecord(10) = Trim(saImportRecord(11))
                        If bmVALREREL10ImportMultipleFees Then
                            If Trim(samRecord(10)) = "" Then
                                If bImportMultipleFees Then
                                    samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(2)
                                Else
                                    samRecord(10) = "Column L, Balance Sheet Account"
                                End If
                            End If
                        End If
                    End If

                    ' When fees are principal, columns P and Q are appended to the two accounts
                    ' after a backslash, so 4000 and P1 give 4000\P1. Rows of 16 fields or fewer
                    ' are left unchanged.
                    If bmFASBLoanFeesAreInsteadPrincipal Then
                        If UBound(saImportRecord) > 15 Then
                            samRecord(9) &= "\" & saImportRecord(15)
                            samRecord(10) &= "\" & saImportRecord(16)
                        End If
                    End If
                    ' In single-record mode the fee columns fold into slots 4 and 5. Column number
                    ' 4 sums every fee pair, and 1 to 3 pick one group of four columns. A value of
                    ' 0 or less leaves columns D and E as mapped.
                    If bmVALREREL10CreateMultipleRecordsForMultipleFees = False Then
                        If bmVALREREL10ImportMultipleFees Then
                            If BIsAFile Then
                                ' Summing needs index 26 (column AA). D and E are made positive;
                                ' then P, T and X are added to fee income and Q, U and Y to fee
                                ' expense, each as an absolute value with blanks counted as zero.
                                ' For example, D 100, P -50 and T 25 give an income of 175.00.
                                If imVALREREL10ImportMultipleFeesColumnNumber = 4 Then
                                    If UBound(saImportRecord) >= 26 Then
                                        Dim g_JVCurrencyAmount As Double = 0
                                        Try
                                            g_JVCurrencyAmount = CDbl(samRecord(4))
                                            If g_JVCurrencyAmount < 0 Then
                                                samRecord(4) = Format(g_JVCurrencyAmount * -1, "#,##0.00")
                                            End If
                                        Catch ex As Exception
                                            alFASBErrors.Add(sbad & "Invalid Fee Income amount in Column D: " & samRecord(4))
                                            Return
                                        End Try
                                        Try
                                            g_JVCurrencyAmount = CDbl(samRecord(5))
                                            If g_JVCurrencyAmount < 0 Then
                                                samRecord(5) = Format(g_JVCurrencyAmount * -1, "#,##0.00")
                                            End If
                                        Catch ex As Exception
                                            alFASBErrors.Add(sbad & "Invalid Fee Expense amount in Column E: " & samRecord(5))
                                            Return
                                        End Try
                                        Dim ii As Integer = 0
                                        Dim jj As Integer = 0
                                        Dim ssColumnLetter As String = ""
                                        For ii = 1 To 6
                                            Select Case ii
                                                Case 1
                                                    jj = 15
                                                    ssColumnLetter = "P"
                                                Case 2
                                                    jj = 19
                                                    ssColumnLetter = "T"
                                                Case 3
                                                    jj = 23
                                                    ssColumnLetter = "X"
                                                Case 4
                                                    jj = 16
                                                    ssColumnLetter = "Q"
                                                Case 5
                                                    jj = 20
                                                    ssColumnLetter = "U"
                                                Case 6
                                                    jj = 24
                                                    ssColumnLetter = "Y"
                                            End Select
                                            Try
                                                g_JVCurrencyAmount = 0
                                                If Trim(saImportRecord(jj)) <> "" Then _
                                                g_JVCurrencyAmount = CDbl(saImportRecord(jj))
                                                If g_JVCurrencyAmount < 0 Then g_JVCurrencyAmount = g_JVCurrencyAmount * -1
                                                If ii > 3 Then
                                                    samRecord(5) = Format(CDbl(samRecord(5)) + g_JVCurrencyAmount, "#,##0.00")
                                                Else
                                                    samRecord(4) = Format(CDbl(samRecord(4)) + g_JVCurrencyAmount, "#,##0.00")
                                                End If
                                            Catch ex As Exception
                                                alFASBErrors.Add(sbad & "Invalid Fee in Column " & ssColumnLetter & ": " & saImportRecord(jj))
                                                Return
                                            End Try
                                        Next
                                    Else
                                        alFASBErrors.Add(sbad & "Insufficient number of columns for ALL requested Fees")
                                        Return
                                    End If
                                Else
                                    ' Value 2 uses columns T to W and value 3 uses X to AA; 1 and
                                    ' any other positive value not handled above use P to S. The
                                    ' header index for default accounts follows the group: 3, 5 or
                                    ' 7. The four columns replace slots 4, 5, 9 and 10.
                                    If imVALREREL10ImportMultipleFeesColumnNumber > 0 Then
                                        Dim iColumn1 As Integer = 15     ' for Column P
                                        Dim sColumnLetter1 As String = "P"
                                        Dim sColumnLetter2 As String = "Q"
                                        Dim sColumnLetter3 As String = "R"
                                        Dim sColumnLetter4 As String = "S"
                                        Dim iColumnHeaderNumber As Integer = 3
                                        Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                            Case 2
                                                sColumnLetter1 = "T"
                                                sColumnLetter2 = "U"
                                                sColumnLetter3 = "V"
                                                sColumnLetter4 = "W"
                                                iColumn1 = 19
                                                iColumnHeaderNumber = 5
                                            Case 3
                                                sColumnLetter1 = "X"
                                                sColumnLetter2 = "Y"
                                                sColumnLetter3 = "Z"
                                                sColumnLetter4 = "AA"
                                                iColumn1 = 23
                                                iColumnHeaderNumber = 7
                                        End Select

                                        ' The whole group of four columns must exist. Blank
                                        ' amounts become 0.00. A negative amount is logged but the
                                        ' row carries on, while a non-numeric amount rejects it.
                                        ' Blank account columns default to the header names at the
                                        ' group's index and the next one, or else to labels built
                                        ' from the column letters.
                                        If UBound(saImportRecord) >= iColumn1 + 3 Then
                                            samRecord(4) = Trim(saImportRecord(iColumn1))
                                            If Trim(samRecord(4)) = "" Then samRecord(4) = "0.00"
                                            Try
                                                If CDbl(samRecord(4)) < 0 Then
                                                    alFASBErrors.Add(sbad & "Invalid Fee Income amount in Column " & sColumnLetter1 & ": " & saImportRecord(iColumn1) & " can not be negative")
                                                End If
                                            Catch ex As Exception
                                                alFASBErrors.Add(sbad & "Invalid Fee Income amount in Column " & sColumnLetter1 & ": " & saImportRecord(iColumn1))
                                                Return
                                            End Try
                                            samRecord(5) = Trim(saImportRecord(iColumn1 + 1))
                                            If Trim(samRecord(5)) = "" Then samRecord(5) = "0.00"
                                            Try
                                                If CDbl(samRecord(5)) < 0 Then
                                                    alFASBErrors.Add(sbad & "Invalid Fee Expense amount in Column " & sColumnLetter2 & ": " & saImportRecord(iColumn1 + 1) & " can not be negative")
                                                End If
                                            Catch ex As Exception
                                                alFASBErrors.Add(sbad & "Invalid Fee Expense amount in Column " & sColumnLetter2 & ": " & saImportRecord(iColumn1 + 1))
                                                Return
                                            End Try
                                            samRecord(9) = Trim(saImportRecord(iColumn1 + 2))
                                            If Trim(samRecord(9)) = "" Then
                                                If bImportMultipleFees Then
                                                    samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(iColumnHeaderNumber)
                                                Else
                                                    samRecord(9) = sColumnLetter3 & ", P&L Account"
                                                End If
                                            End If
                                            samRecord(10) = Trim(saImportRecord(iColumn1 + 3))
                                            If Trim(samRecord(10)) = "" Then
                                                If bImportMultipleFees Then
                                                    samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(iColumnHeaderNumber + 1)
                                                Else
                                                    samRecord(10) = sColumnLetter4 & ", Balance Sheet Account"
                                                End If
                                            End If

                                        Else
                                            alFASBErrors.Add(sbad & "Insufficient number of columns for requested Fees")
                                            Return
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    Dim f As String = Join(saImportRecord, cmChar)
                    ' In multiple-record mode, slot 45 packs three fee groups, P to S, T to W and
                    ' X to AA, joined by smdiamond. Each group holds income, expense, category and
                    ' sub-category joined by smsquare. The defaults are 0.00 amounts and header
                    ' names 3 to 8; a header array shorter than that throws and lands in the final
                    ' catch.
                    If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                        If bmVALREREL10ImportMultipleFees Then
                            If BIsAFile Then
                                samRecord(45) = ""
                                Try
                                    Dim ssFeeIncome1 As String = "0.00"
                                    Dim ssFeeExpense1 As String = "0.00"
                                    Dim ssFeeCategory As String = smVALREREL10GeneralLedgerColumnHeaderNames(3)
                                    Dim ssFeeSubCategory As String = smVALREREL10GeneralLedgerColumnHeaderNames(4)
                                    ' A row ending before column P keeps the defaults for the P
                                    ' group, but a row that reaches P must also reach S. The T and
                                    ' X groups have no such allowance: the row must reach W and
                                    ' AA, or it is rejected.
                                    If UBound(saImportRecord) > 14 Then
                                        If UBound(saImportRecord) > 17 Then
                                            If Trim(saImportRecord(15)) <> "" Then
                                                Try
                                                    ssFeeIncome1 = Format(CDbl(saImportRecord(15)), "#,##0.00")
                                                Catch ex As Exception
                                                    alFASBErrors.Add(sbad & "Invalid Column P fee: " & saImportRecord(15))
                                                    Return
                                                End Try
                                            End If
                                            If Trim(saImportRecord(16)) <> "" Then
                                                Try
                                                    ssFeeExpense1 = Format(CDbl(saImportRecord(16)), "#,##0.00")
                                                Catch ex As Exception
                                                    alFASBErrors.Add(sbad & "Invalid Column Q fee: " & saImportRecord(16))
                                                    Return
                                                End Try
                                            End If
                                            If Trim(saImportRecord(17)) <> "" Then ssFeeCategory = saImportRecord(17)
                                            If Trim(saImportRecord(18)) <> "" Then ssFeeSubCategory = saImportRecord(18)
                                        Else
                                            alFASBErrors.Add(sbad & "Column P&Q fees require columns P, Q, R and S")
                                            Return
                                        End If
                                    End If
                                    samRecord(45) = ssFeeIncome1 & smsquare & ssFeeExpense1 & smsquare & ssFeeCategory & smsquare & ssFeeSubCategory

                                    ssFeeIncome1 = "0.00"
                                    ssFeeExpense1 = "0.00"
                                    ssFeeCategory = smVALREREL10GeneralLedgerColumnHeaderNames(5)
                                    ssFeeSubCategory = smVALREREL10GeneralLedgerColumnHeaderNames(6)
                                    If UBound(saImportRecord) > 21 Then
                                        If Trim(saImportRecord(19)) <> "" Then
                                            Try
                                                ssFeeIncome1 = Format(CDbl(saImportRecord(19)), "#,##0.00")
                                            Catch ex As Exception
                                                alFASBErrors.Add(sbad & "Invalid Column T fee: " & saImportRecord(19))
                                                Return
                                            End Try
                                        End If
                                        If Trim(saImportRecord(20)) <> "" Then
                                            Try
                                                ssFeeExpense1 = Format(CDbl(saImportRecord(20)), "#,##0.00")
                                            Catch ex As Exception
                                                alFASBErrors.Add(sbad & "Invalid Column U fee: " & saImportRecord(20))
                                                Return
                                            End Try
                                        End If
                                        If Trim(saImportRecord(21)) <> "" Then ssFeeCategory = saImportRecord(21)
                                        If Trim(saImportRecord(22)) <> "" Then ssFeeSubCategory = saImportRecord(22)
                                    Else
                                        alFASBErrors.Add(sbad & "Column T&U fees require columns T, U, V and W")
                                        Return
                                    End If
                                    samRecord(45) &= smdiamond & ssFeeIncome1 & smsquare & ssFeeExpense1 & smsquare & ssFeeCategory & smsquare & ssFeeSubCategory

                                    ssFeeIncome1 = "0.00"
                                    ssFeeExpense1 = "0.00"
                                    ssFeeCategory = smVALREREL10GeneralLedgerColumnHeaderNames(7)
                                    ssFeeSubCategory = smVALREREL10GeneralLedgerColumnHeaderNames(8)
                                    If UBound(saImportRecord) > 25 Then
                                        If Trim(saImportRecord(23)) <> "" Then
                                            Try
                                                ssFeeIncome1 = Format(CDbl(saImportRecord(23)), "#,##0.00")
                                            Catch ex As Exception
                                                alFASBErrors.Add(sbad & "Invalid Column X fee: " & saImportRecord(23))
                                                Return
                                            End Try
                                        End If
                                        If Trim(saImportRecord(24)) <> "" Then
                                            Try
                                                ssFeeExpense1 = Format(CDbl(saImportRecord(24)), "#,##0.00")
                                            Catch ex As Exception
                                                alFASBErrors.Add(sbad & "Invalid Column Y fee: " & saImportRecord(24))
                                                Return
                                            End Try
                                        End If
                                        If Trim(saImportRecord(25)) <> "" Then ssFeeCategory = saImportRecord(25)
                                        If Trim(saImportRecord(26)) <> "" Then ssFeeSubCategory = saImportRecord(26)
                                    Else
                                        alFASBErrors.Add(sbad & "Column X&Y fees require columns X, Y, Z and AA")
                                        Return
                                    End If
                                    samRecord(45) &= smdiamond & ssFeeIncome1 & smsquare & ssFeeExpense1 & smsquare & ssFeeCategory & smsquare & ssFeeSubCategory

                                Catch ex As Exception
                                    alFASBErrors.Add(sbad & "Insufficient number of columns for additional Fees - must be 4 columns for each fee")
                                    Return
                                End Try
                            End If
                        End If
                    End If
                    ' With rate adjustment on, column M gives the number of months until the rate
                    ' resets, stored as a whole number in slot 31; non-numeric text counts as 0.
                    ' Only a positive reset reads column N into slot 32. Column M is already blank
                    ' if the option near the top split it.
                    If bFASBAllowLoanRateAdjustment Then
                        If UBound(saImportRecord) > 11 Then
                            If Trim(saImportRecord(12)) <> "" Then
                                Dim rRateReset As Double = 0
                                Try
                                    rRateReset = CDbl(Trim(saImportRecord(12)))
                                Catch ex As Exception
                                    rRateReset = 0
                                End Try
                                samRecord(31) = Format(rRateReset, "#0")
                                If rRateReset > 0 Then
                                    If UBound(saImportRecord) > 12 Then
                                        If Trim(saImportRecord(13)) <> "" Then
                                            samRecord(32) = Trim(saImportRecord(13))

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' imFASBLoanPayoffColumn is used directly as an index into the row, and 0
                    ' turns the lookup off. A non-blank cell is copied untrimmed into slot 36.
                    If imFASBLoanPayoffColumn > 0 Then
                        If UBound(saImportRecord) >= imFASBLoanPayoffColumn Then
                            If Trim(saImportRecord(imFASBLoanPayoffColumn)) <> "" Then
                                samRecord(36) = saImportRecord(imFASBLoanPayoffColumn)
                            End If
                        End If
                    End If

                End If
        End Select
        ' MyTestLoanSamRecord makes the final decision; when it fails, bUnpackedOkay stays False.
        ' For one client code, an extra check receives column J, or a blank for short rows, and
        ' can still reject the record.
        If MyTestLoanSamRecord(sbad) = True Then
            Select Case sFASBClientCode
                Case "DORNETEC"
                    If modfunFASBClientsDORNETEC(sbad, If(UBound(saImportRecord) > 8, saImportRecord(9), "")) = False Then
                        Return
                    End If
            End Select
            ' For the custom code compared here and file imports, this applies the same SL values
            ' that the column J handling sets above.
            If smVALREREL310CustomCode = ("xxxxxGALBELIOBANK20230322") And BIsAFile Then
                samRecord(53) = "SL"
                samRecord(20) = "12"
                samRecord(44) = samRecord(20)
                Try
                    If CDbl(samRecord(19)) = 0 Then
                        samRecord(19) = "999.99"
                        samRecord(27) = samRecord(27)
                    End If
                Catch

                End Try
            End If
            ' This is the only place the success flag is raised, and it is reached only after
            ' every check above has passed.
            bUnpackedOkay = True

        End If


    End Sub

End Module
