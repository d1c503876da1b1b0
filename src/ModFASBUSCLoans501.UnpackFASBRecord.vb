Partial Module ModFASBUSCLoans501
    ''' <summary>
    ''' Nothing is returned; the results are left in bUnpackedOkay, bIAmEmptyLine, samRecord and
    ''' alFASBErrors. Every Exit Sub leaves bUnpackedOkay False. The caller tells a rejected row
    ''' from a silently skipped one by whether alFASBErrors grew. bIsAFile gates the column M
    ''' special values and the fee-column handling. Rows that reach the column loop need at least
    ''' eight cells (A through H).
    ''' </summary>
    Friend Sub modsubVALRERELUnpackFASBRecordVALREREL501(ByVal oImportRecord As Object, ByVal sBad As String, ByVal bIsAFile As Boolean)

        ' Both flags are cleared first, so an early exit on this row never shows the previous
        ' row's result to the caller.
        bUnpackedOkay = False
        bIAmEmptyLine = False
        Dim sImportLine As String
        Dim sCell() As String

        Try
            ' Converting the Object to String happens in this assignment, so a value that can't
            ' become a string ends in the "Contains invalid data." error. Split gives zero-based
            ' cells: sCell(0) is column A and sCell(1) is column B.
            sImportLine = oImportRecord
            sCell = Split(sImportLine, cmChar)
        Catch
            alFASBErrors.Add(sBad & "Contains invalid data.")
            Exit Sub
        End Try

        ' A row made only of delimiters and spaces is marked empty rather than reported, so the
        ' caller can skip it without an error. samRecord is left untouched.
        If Trim(sImportLine.Replace(cmChar, "")) = "" Then
            bIAmEmptyLine = True
            Exit Sub

        End If

        ' Rows with a single cell or a blank column B end here with no error message. These exits,
        ' like the ones before them, happen before samRecord is rebuilt, so samRecord still holds
        ' the previous row's values.
        If UBound(sCell) < 1 Then Exit Sub
        If Trim(sCell(1)) = "" Then Exit Sub

        ' Row filtering applies only when bAllowFASBLoanPaydown is set. Under bmVALREREL501Retro,
        ' rows whose trimmed, upper-cased column A matches a listed keyword are skipped. A column
        ' A starting with "#" is skipped once any of the paydown, rate-change or balance number
        ' lists has entries. A "P" row is skipped when paydown numbers exist, and an "R" row when
        ' rate-change numbers exist. The Catch blocks swallow errors, so a failure here never
        ' rejects the row.
        If bAllowFASBLoanPaydown Then
            Try
                If bmVALREREL501Retro Then
                    Select Case UCase(Trim(sCell(0)))
                        Case "PAYMENT", "MONTH", "HELP", "PAYDOWNS", "MY PAYDOWNS", "BALANCES", "MY BALANCES", "MY RATES which we don't do any more"
                            Exit Sub
                    End Select
                End If

                ' The Len test guards Substring, which would throw on an empty column A.
                If Len(sCell(0)) > 0 AndAlso sCell(0).Substring(0, 1) = "#" AndAlso (alFASBLoanPaydownNumbers.Count > 0 Or alFASBLoanRateChangeNumbers.Count > 0 Or alFASBLoanBalanceNumbers.Count > 0) Then Exit Sub


                If Trim(UCase(sCell(0))) = "P" Then
                    If alFASBLoanPaydownNumbers.Count > 0 Then Exit Sub
                End If

            Catch
            End Try
            ' The "R" test sits in its own Try, so it still runs if the block above threw before
            ' reaching its end.
            Try

                ' Version 2.22.05
                If Trim(UCase(sCell(0))) = "R" Then
                    If alFASBLoanRateChangeNumbers.Count > 0 Then Exit Sub
                End If

            Catch
            End Try

        End If

        ' ReDim without Preserve discards the previous row's record. The defaults below are
        ' written after psubModDocUSCzeroSam runs, so they take effect for these slots whatever
        ' that call stored.
        ReDim samRecord(imMaxFields)
        psubModDocUSCzeroSam()
        samRecord(20) = "12"
        samRecord(21) = "360"

        samRecord(14) = "1"

        samRecord(9) = ""
        samRecord(10) = ""

        samRecord(46) = "0.00"
        samRecord(47) = ""
        samRecord(48) = "0.00000"
        samRecord(49) = ""

        samRecord(50) = ""
        samRecord(51) = "360"
        samRecord(52) = "0.00"
        samRecord(53) = ""
        samRecord(55) = "0.00000"
        samRecord(56) = "Y"
        samRecord(57) = ""
        samRecord(58) = ""
        samRecord(59) = ""
        samRecord(60) = "0"

        samRecord(61) = "Y"

        ' Column M may hold four backslash-separated parts that override samRecord(46) through
        ' (49) in order. For example, "1.50\A\0.25000\B" stores "1.50", "A", "0.25000" and "B".
        ' Parts beyond the fourth are ignored, and fewer than four parts keep the defaults.
        If bIsAFile AndAlso bmVALREREL310IsActive Then
            Try
                If UBound(sCell) > 11 Then
                    If Trim(sCell(12)) <> "" Then
                        Dim sSpecial() As String
                        Dim soriginalSpecial As String
                        sSpecial = Split(sCell(12), "\")
                        soriginalSpecial = sCell(12)
                        If UBound(sSpecial) > 2 Then
                            samRecord(46) = sSpecial(0)
                            samRecord(47) = sSpecial(1)
                            samRecord(48) = sSpecial(2)
                            samRecord(49) = sSpecial(3)
                        End If
                        ' Column M is blanked once it is read, so the later bmVALREREL501Retro test for
                        ' "N" in sCell(12) sees an empty cell on these rows. This happens even
                        ' when fewer than four parts were found and the defaults were kept.
                        sCell(12) = ""
                    End If
                End If
            Catch ex As Exception

            End Try
        End If

        ' samRecord(42) starts blank and is filled only from a file marker found in the last cell.
        samRecord(42) = ""

        ' With more than one workbook or sheet listed, the row's last cell may hold
        ' "EFN/index/row". The index picks an entry of alExcelFileNamesAndSheets, and that entry's
        ' second cmChar-separated part goes into samRecord(42). For example, "EFN/1/7" uses entry
        ' 1. A missing part or non-numeric index throws and is swallowed, leaving samRecord(42)
        ' blank.
        If alExcelFileNamesAndSheets.Count > 1 Then
            Dim iFileIndex As Integer

            iFileIndex = UBound(sCell)
            Try
                Dim sEFN() As String
                Dim sCellData As String
                Dim iRow As Integer
                Dim iColumn As Integer

                sCellData = sCell(iFileIndex)

                sEFN = Split(sCellData, "/")
                If sEFN(0) = "EFN" Then
                    iFileIndex = sEFN(1)

                    iRow = sEFN(2)
                    sEFN = Split(alExcelFileNamesAndSheets(iFileIndex), cmChar)
                    samRecord(42) = sEFN(1)
                End If
            Catch ex As Exception

            End Try

        End If

        Dim sExcel() As String
        Dim column As Integer

        ' Columns A through H are walked in order. modfunGetSSColumnNumber is one-based, hence the
        ' -1 to index sCell. If any of these columns is beyond the row, the row is rejected. For
        ' example, a row of six cells fails at index 6, with the column named by
        ' modfunGetSSColumn.
        sExcel = Split("A\B\C\D\E\F\G\H", "\")

        For igo = 0 To UBound(sExcel)
            column = modfunGetSSColumnNumber(sExcel(igo)) - 1
            If column >= 0 And column <= UBound(sCell) Then
                Dim iCol As Integer
                iCol = 0

                ' Column-to-slot map: A to 30, B to 3, C to 7, D to 4, E to 5, F to 19, G to 1, H
                ' to 2. An iCol of 0 means the cell is not copied.
                Select Case igo
                    Case 0
                        iCol = 30
                    Case 1
                        iCol = 3
                    Case 2
                        iCol = 7

                        ' This runs while column C is handled, so column H is already cleaned
                        ' before its own turn copies it. Any "N" or "n" in H sets samRecord(61) to
                        ' "N" and is removed, so "1,250.00N" later becomes "1,250.00" in
                        ' samRecord(2).
                        If UBound(sCell) >= 7 AndAlso InStr(UCase(sCell(7)), "N") > 0 Then

                            samRecord(61) = "N"
                            sCell(7) = sCell(7).Replace("N", "").Replace("n", "")
                        End If

                    Case 3
                        iCol = 4
                    Case 4
                        iCol = 5
                    Case 5
                        iCol = 19
                    Case 6
                        iCol = 1
                    Case 7
                        iCol = 2
                    Case 8
                        iCol = 0
                    Case 9
                        iCol = 0
                    Case 10
                        iCol = 0
                    Case 11
                        iCol = 0
                    Case 12
                        iCol = 0
                End Select

                ' Blank cells keep the default in their slot. Column A is copied trimmed as-is.
                ' Every other column also has "%" removed, so "5.25%" in column F is stored as
                ' "5.25".
                If Trim(sCell(column)) <> "" Then
                    If iCol <> 0 Then
                        If iCol = 30 Then
                            samRecord(iCol) = Trim(sCell(column))
                        Else
                            samRecord(iCol) = Trim(sCell(column)).Replace("%", "").Replace("%", "")
                        End If

                    End If
                End If


            Else

                alFASBErrors.Add(sBad & "Requested column " & modfunGetSSColumn(column + 1) & " does not exist.")
                Exit Sub

            End If

        Next

        ' 03-09-2016


        If Len(samRecord(7)) > 4 Then

            ' A column C longer than four characters is read as a date rather than a month count.
            ' That value and the column B date both go through ModDataTestImportDate, with imError
            ' as the failure signal. modCalcTime's count between them, when positive, replaces
            ' samRecord(7). imError is reset on every path so later code never sees a stale error.
            ' If conversion fails, samRecord(7) keeps the date text.
            Try
                Dim sTestDate As String
                Dim sCloseDate As String
                Dim lDifference As Long

                imError = 0
                sTestDate = ModDataTestImportDate(samRecord(7))

                sCloseDate = samRecord(3)
                sCloseDate = ModDataTestImportDate(sCloseDate)
                If imError = 0 Then
                    sTestDate = ChangeToMDY(sTestDate)
                    If imError = 0 Then
                        lDifference = modCalcTime(modGetDate(sCloseDate, True), modGetDate(sTestDate, True), 1)
                        ' Only a positive difference is used. A maturity on or before the column B
                        ' date leaves samRecord(7) as the original text.
                        If lDifference > 0 Then
                            Try
                                ' The two characters after the first separator of the converted
                                ' date are read. A value above 1 adds one to the count, so 59
                                ' becomes 60. If they aren't numeric, the count is left unchanged.
                                If CInt(sTestDate.Substring(3, 2)) > 1 Then
                                    lDifference = lDifference + 1
                                End If
                            Catch ex As Exception

                            End Try

                            ' sCell(2) is overwritten too, so later code that reads column C
                            ' directly sees the computed count rather than the date.
                            samRecord(7) = Format$(lDifference, "#0")
                            sCell(2) = samRecord(7)
                        End If

                        imError = 0

                    Else
                        imError = 0
                    End If
                Else
                    imError = 0
                End If
            Catch ex As Exception
                imError = 0

            End Try
            imError = 0
        End If

        ' When fees are treated as principal, the column D and E values copied above are
        ' discarded.
        If bmFASBLoanFeesAreInsteadPrincipal = True Then
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
        End If

        ' A blank column A leaves samRecord(30) empty, so sBad is used as the record's label
        ' instead.
        If Trim(samRecord(30)) = "" Then
            samRecord(30) = sBad
        End If

        ' The copy is taken before column J's SL handling can turn a zero samRecord(19) into
        ' 999.99, so samRecord(27) keeps the value read from column F.
        samRecord(27) = samRecord(19)

        ' These resets undo any value columns A to H could not have set. The balloon term starts
        ' at 0 until column J supplies one, and samRecord(31) through (36) and (45) return to
        ' their neutral values.
        samRecord(17) = "0"

        samRecord(20) = "12"

        samRecord(31) = "0"
        samRecord(32) = "0.00000"
        samRecord(33) = "0.00000"

        samRecord(34) = "0.00"
        samRecord(35) = "0.00"

        samRecord(36) = ""
        samRecord(45) = ""

        Dim bAllowMultipleFees As Boolean
        Dim iFeePosition As Integer

        bAllowMultipleFees = False
        ' Header names are used for blank account columns only when the array reaches index 8,
        ' because later code reads indices 1 through 8.
        If bmVALREREL10ImportMultipleFees AndAlso UBound(smVALREREL10GeneralLedgerColumnHeaderNames) >= 8 Then
            bAllowMultipleFees = True
        End If

        Select Case smUSCchoice
            Case "1", "2", "58", "3", "9", "10", "11"

                If UBound(sCell) > 7 Then

                    If Trim(sCell(8)) = "" Then sCell(8) = "12"

                    If bmFASBLoanFeesAreInsteadPrincipal = False Then

                        Try
                            Dim sPeriodPer() As String
                            ' we can handle payment intervals defined like this:
                            ' 012-04-C
                            sPeriodPer = Split(Trim(sCell(8)), "-")
                            If UBound(sPeriodPer) > 0 Then
                                sCell(8) = Trim(sPeriodPer(0))
                                Select Case sPeriodPer(1)
                                    Case "360", "361", "362", "365", "366"
                                        samRecord(51) = sPeriodPer(1)
                                    Case Else
                                        ' Any method other than the five listed rejects the row,
                                        ' including an empty one from "12-".
                                        alFASBErrors.Add(sBad & "Missing ""-"" or Invalid Method of 360, 361, 362, 365, 366 in Payments Per Year: " & sPeriodPer(1))
                                        Exit Sub

                                End Select
                            End If

                            ' A third part is accepted only as "C" in either case; anything else
                            ' rejects the row.
                            If UBound(sPeriodPer) > 1 Then

                                Try
                                    If UCase(sPeriodPer(2)) = "C" Then
                                        ' This is a constant Principal payment of an amount specified in the Payment amount (column C)
                                        Try
                                            Dim dConstant As Double
                                            ' Under "C", the column H payment may be written
                                            ' "amount/PSA". For example, "500.00/1.5" leaves
                                            ' "500.00" in samRecord(2) and "1.50000" in
                                            ' samRecord(55). A non-numeric PSA part records an
                                            ' error but the row continues.
                                            If InStr(samRecord(2), "/") > 0 Then

                                                Try
                                                    Dim sValues() As String
                                                    sValues = Split(samRecord(2), "/")
                                                    samRecord(2) = sValues(0)
                                                    If UBound(sValues) > 0 Then
                                                        Try
                                                            Dim dPSA As Double
                                                            dPSA = sValues(1)
                                                            samRecord(55) = Format(dPSA, "0.00000")
                                                        Catch ex As Exception
                                                            alFASBErrors.Add(sBad & "Invalid column H value for PSA: " & sValues(1))
                                                        End Try
                                                    End If

                                                Catch ex As Exception

                                                End Try

                                            End If

                                            ' Amounts below 1 are kept as a fraction to five
                                            ' decimals, so 0.025 becomes "0.02500". Amounts of 1
                                            ' or more are formatted as money, so 1500 becomes
                                            ' "1,500.00". The constant moves to samRecord(52) and
                                            ' the payment is zeroed. A zero or non-numeric term
                                            ' records an error without ending the row.
                                            dConstant = samRecord(2)
                                            If dConstant > 0 Then
                                                If dConstant < 1 Then
                                                    samRecord(52) = Format(dConstant, "#0.00000")
                                                Else
                                                    samRecord(52) = Format(dConstant, "#,##0.00")
                                                End If
                                                Dim dTerm As Double = 0.0
                                                Try
                                                    dTerm = samRecord(7)
                                                Catch ex As Exception
                                                    dTerm = 0.0
                                                End Try
                                                If dTerm = 0.0 Then alFASBErrors.Add(sBad & "A Constant reduction requires a Term in months: " & samRecord(7))
                                                samRecord(2) = "0.00"
                                            Else
                                                alFASBErrors.Add(sBad & "A Constant Principal reduction requires a Payment Amount greater than zero: " & samRecord(2))
                                                Exit Sub
                                            End If
                                        Catch ex As Exception
                                            ' Reached when samRecord(2) is not numeric, for
                                            ' example when it is still the text "P&I".
                                            alFASBErrors.Add(sBad & "Invalid Payment Amount being requested for a Constant Principal reduction: " & samRecord(2))
                                            Exit Sub

                                        End Try

                                    Else
                                        alFASBErrors.Add(sBad & "Invalid value (should be C) in Payments Per Year indicating Constant Principal reduction amount: " & sPeriodPer(2))
                                        Exit Sub

                                    End If
                                Catch ex As Exception
                                    alFASBErrors.Add(sBad & "Invalid value (should be C) in Payments Per Year indicating Constant Principal reduction amount: " & sPeriodPer(2))
                                    Exit Sub
                                End Try

                            End If


                        Catch ex As Exception

                        End Try

                    End If


                    ' column I adjust the payments per year (normal January 1999)
                    ' Version 2.19
                    If Trim(sCell(8)) <> "" Then
                        Trim(sCell(8))
                        ' column I adjust the payments per year (normal January 1999)
                        Select Case Trim(sCell(8))
                            ' Values are compared as text after trimming, so only these five exact
                            ' strings pass; "012" or "12.0" are rejected.
                            Case "12", "4", "2", "1", "26"
                                samRecord(20) = Trim(sCell(8)) ' payment paying per year
                                samRecord(44) = samRecord(20) ' payments per year
                                ' version 2.50
                                If samRecord(20) = "26" AndAlso bmVALREREL10BiWeeklyIsOkay = False Then
                                    ' Unless bmVALREREL10BiWeeklyIsOkay is set, a bi-weekly row is
                                    ' rewritten as monthly. The payment is doubled, so 250.00
                                    ' becomes 500.00. modfunFASBCalculateRemainingTerm then gets
                                    ' samRecord(19), samRecord(1), the doubled payment, "12" and
                                    ' "360", and its result becomes samRecord(7) with no decimals.
                                    ' A negative result or any exception rejects the row.
                                    Try
                                        ' convert Biweekly Loan to Monthly before documenting
                                        samRecord(20) = "12"
                                        samRecord(44) = samRecord(20)
                                        Dim dPaymentAmount As Double
                                        dPaymentAmount = samRecord(2)
                                        dPaymentAmount = dPaymentAmount * 2
                                        Dim dNewMonthlyTermForThisSetOfPeriodsAndPayments As Double
                                        dNewMonthlyTermForThisSetOfPeriodsAndPayments = modfunFASBCalculateRemainingTerm(samRecord(19), samRecord(1), dPaymentAmount, samRecord(20), "360")
                                        If dNewMonthlyTermForThisSetOfPeriodsAndPayments < 0 Then
                                            alFASBErrors.Add(sBad & "Unable to calculate a bi-weekly to monthly Term")
                                            Exit Sub
                                        End If
                                        samRecord(7) = Format(dNewMonthlyTermForThisSetOfPeriodsAndPayments, "##0")

                                        samRecord(2) = Format(dPaymentAmount, "#,##0.00")

                                    Catch ex As Exception
                                        alFASBErrors.Add(sBad & "Unable to convert bi-weekly to monthly ")
                                        Exit Sub

                                    End Try
                                End If
                            Case Else
                                alFASBErrors.Add(sBad & "Invalid column I, Payments Per Year: " & sCell(8))
                                Exit Sub


                        End Select

                    End If


                ' Column J adjust the balloon
                If UBound(sCell) > 8 Then
                    ' Balloon handling covers a narrower set of choices than the outer branch, so
                    ' choices 1 and 9 ignore column J.
                    Select Case smUSCchoice
                        Case "2", "58", "3", "10", "11"
                            Dim dPrincipalBalloonAmount As Double
                            dPrincipalBalloonAmount = 0.0
                            Try
                                ' Column J set to "SL" replaces the balloon term with 0, clears
                                ' the payment and forces 12 payments per year. samRecord(53) is
                                ' marked SL only when bmVALREREL501plus10 is set. A zero samRecord(19)
                                ' becomes 999.99.
                                If Trim(UCase(sCell(9))) = "SL" Then
                                    If bmVALREREL501plus10 Then
                                        ' Version 2.92 - SL handling - update 
                                        samRecord(53) = "SL"
                                    End If

                                    ' Setting the cell to "0" makes the balloon parse below yield
                                    ' 0, so an SL row never carries a balloon term.
                                    sCell(9) = "0" ' Balloon term
                                    samRecord(2) = "0.00" ' payment
                                    samRecord(20) = "12" ' was 44
                                    samRecord(44) = samRecord(20)
                                    Try
                                        ' The text in samRecord(19) is converted for the
                                        ' comparison. A non-numeric value throws here and is
                                        ' ignored, leaving it unchanged.
                                        If samRecord(19) = 0 Then
                                            ' Version 2.38 - fix for SL loans.
                                            samRecord(19) = "999.99"
                                            samRecord(27) = samRecord(27)
                                        End If
                                    Catch ex As Exception

                                    End Try

                                End If
                            Catch ex As Exception

                            End Try

                            ' A blank column J means a balloon term of 0. Text that won't convert
                            ' rejects the row.
                            If Trim(sCell(9)) <> "" Then
                                Try
                                    dPrincipalBalloonAmount = CDbl(sCell(9))
                                Catch ex As Exception
                                    dPrincipalBalloonAmount = 0.0
                                    alFASBErrors.Add(sBad & "Invalid Balloon Term: " & sCell(9))
                                    Exit Sub

                                End Try
                            End If
                            ' The term must be numeric here. A column C date that failed
                            ' conversion is still text at this point and rejects the row as an
                            ' invalid term.
                            Try
                                Dim dTermAmount As Double = 0.0
                                Try
                                    dTermAmount = CDbl(samRecord(7))
                                Catch ex As Exception
                                    alFASBErrors.Add(sBad & "Invalid Term: " & samRecord(7))
                                    Exit Sub

                                End Try
                                ' "#0" rounds to whole months. With a balloon of 60 and a term of
                                ' 0, the balloon becomes the term and samRecord(29) takes
                                ' samRecord(19). A balloon of 180 against a term of 120 is
                                ' rejected.
                                samRecord(17) = Format(dPrincipalBalloonAmount, "#0") ' Balloon payment term 
                                If dPrincipalBalloonAmount > dTermAmount Then
                                    If dTermAmount = 0.0 Then
                                        samRecord(7) = samRecord(17)
                                        samRecord(29) = samRecord(19)
                                    Else
                                        alFASBErrors.Add(sBad & "Balloon Term of " & sCell(9) & " can not exceed Term of " & samRecord(7) & ".")
                                        Exit Sub
                                    End If
                                Else
                                    Try
                                        ' A column H of "P&I" replaces the payment with
                                        ' modfunFASBCalculatePayment's result. It is passed the
                                        ' column F value, the samRecord(1) amount, the sCell(2)
                                        ' value and samRecord(44). When pfunIsFASBQuarterly is
                                        ' true, the sCell(2) value is first divided by 12 over
                                        ' payments per year, so with 4 it is divided by 3. A
                                        ' negative result or any exception rejects the row.
                                        If UCase(sCell(7)) = "P&I" Then
                                            Try
                                                Dim dNewRate As Double
                                                dNewRate = CDbl(Trim(sCell(2))) ' rate
                                                If pfunIsFASBQuarterly(samRecord(20)) Then
                                                    ' adjust for quarterly compounding
                                                    dNewRate = dNewRate / (12.0 / CDbl(samRecord(20)))
                                                End If
                                                Dim dNewPrincipal As Double
                                                Dim dNewTerm As Double
                                                Dim d365FixedPayment As Double
                                                dNewPrincipal = samRecord(1)   ' balance
                                                d365FixedPayment = pfunIsThis365Loan(samRecord(51))
                                                dNewTerm = modfunFASBCalculatePayment(CDbl(Trim(sCell(5))), dNewPrincipal, dNewRate, samRecord(44))
                                                If dNewTerm < 0 Then
                                                    alFASBErrors.Add(sBad & " Column H = ""P&I"" but unable to calculate a payment based on balance, rate, and term: " & sCell(7))
                                                    Exit Sub
                                                End If
                                                samRecord(2) = Format(dNewTerm, "#,##0.00")
                                            Catch ex As Exception
                                                alFASBErrors.Add(sBad & " Column H = ""P&I"" but unable to calculate a payment based on balance, rate, and term: " & sCell(7))
                                                Exit Sub

                                            End Try

                                        End If

                                        ' The text payment is converted for the comparison; a
                                        ' non-numeric payment throws and rejects the row. A zero
                                        ' payment or any balloon copies samRecord(19) into
                                        ' samRecord(29).
                                        If samRecord(2) = 0.0 Or dPrincipalBalloonAmount > 0.0 Then
                                            samRecord(29) = samRecord(19)
                                        End If

                                    Catch ex As Exception
                                        alFASBErrors.Add(sBad & "Invalid Payment amount:" & samRecord(2))
                                        Exit Sub

                                    End Try

                                End If

                            Catch ex As Exception
                                alFASBErrors.Add(sBad & "Invalid Balloon Term:" & sCell(9))
                                Exit Sub

                            End Try

                    End Select
                End If

                ' Column K goes to samRecord(9) and column L to samRecord(10). When multiple-fee
                ' import is on and the cell is blank, header name 1 or 2 is used, or a fixed label
                ' when headers are not allowed. The fee columns below may overwrite both slots.
                If UBound(sCell) > 9 Then
                    samRecord(9) = Trim(sCell(10))
                    If bmVALREREL10ImportMultipleFees AndAlso Trim(samRecord(9)) = "" Then
                        If bAllowMultipleFees Then
                            samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(1)
                        Else
                            samRecord(9) = "Column K, P&L Account"
                        End If

                    End If
                End If

                If UBound(sCell) > 10 Then
                    samRecord(10) = Trim(sCell(11))
                    If bmVALREREL10ImportMultipleFees AndAlso Trim(samRecord(10)) = "" Then
                        If bAllowMultipleFees Then
                            samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(2)
                        Else
                            samRecord(10) = "Column L, Balance Sheet Account"
                        End If
                    End If
                End If


                ' Fees-as-principal rows append columns P and Q after a backslash, for example
                ' "4000\" and the P text. The UBound test ensures index 16 exists.
                If bmFASBLoanFeesAreInsteadPrincipal AndAlso UBound(sCell) > 15 Then
                    samRecord(9) &= "\" & sCell(15)
                    samRecord(10) &= "\" & sCell(16)
                End If

                ' Version 2.28
                If bmVALREREL10CreateMultipleRecordsForMultipleFees = False AndAlso bmVALREREL10ImportMultipleFees And bIsAFile Then
                    If imVALREREL10ImportMultipleFeesColumnNumber = 4 Then
                        If UBound(sCell) >= 26 Then
                            Dim dValue As Double
                            dValue = 0.0
                            Try
                                ' D and E are made positive before the group fees are added, so
                                ' "-50" becomes "50.00". A non-numeric value rejects the row.
                                dValue = samRecord(4)
                                If dValue < 0.0 Then
                                    samRecord(4) = Format(dValue * -1, "#,##0.00")
                                End If
                            Catch ex As Exception
                                alFASBErrors.Add(sBad & "Invalid Fee Income amount in Column D: " & samRecord(4))
                                Exit Sub

                            End Try

                            Try
                                dValue = samRecord(5)
                                If dValue < 0.0 Then
                                    samRecord(5) = Format(dValue * -1, "#,##0.00")
                                End If
                            Catch ex As Exception
                                alFASBErrors.Add(sBad & "Invalid Fee Expense amount in Column E: " & samRecord(5))
                                Exit Sub

                            End Try

                            Dim iCnt As Integer
                            Dim iCol As Integer
                            Dim sLetter As String
                            iCnt = 0
                            iCol = 0
                            sLetter = ""
                            iCnt = 1
                            ' Passes 1 to 3 add columns P, T and X to samRecord(4), and passes 4
                            ' to 6 add Q, U and Y to samRecord(5). Blanks count as zero and
                            ' negatives are flipped. For example, D=100 with P=-25, T blank and
                            ' X=10 gives "135.00". Setting 4 needs at least 27 cells.
                            Do While iCnt <= 6
                                Select Case iCnt
                                    Case 1
                                        iCol = 15
                                        sLetter = "P"
                                    Case 2
                                        iCol = 19
                                        sLetter = "T"
                                    Case 3
                                        iCol = 23
                                        sLetter = "X"
                                    Case 4
                                        iCol = 16
                                        sLetter = "Q"
                                    Case 5
                                        iCol = 20
                                        sLetter = "U"
                                    Case 6
                                        iCol = 24
                                        sLetter = "Y"
                                End Select

                                Try
                                    dValue = 0.0
                                    If Trim(sCell(iCol)) <> "" Then
                                        dValue = sCell(iCol)
                                    End If

                                    If dValue < 0.0 Then
                                        dValue = dValue * -1
                                    End If

                                    If iCnt > 3 Then
                                        samRecord(5) = Format(CDbl(samRecord(5)) + dValue, "#,##0.00")
                                    Else
                                        samRecord(4) = Format(CDbl(samRecord(4)) + dValue, "#,##0.00")
                                    End If
                                Catch ex As Exception
                                    alFASBErrors.Add(sBad & "Invalid Fee in Column " & sLetter & ": " & sCell(iCol))
                                    Exit Sub
                                End Try
                                iCnt = iCnt + 1
                            Loop
                        Else
                            alFASBErrors.Add(sBad & "Insufficient number of columns for ALL requested Fees")
                            Exit Sub

                        End If

                    Else
                        ' Setting 1 reads P to S from index 15, setting 2 reads T to W from 19,
                        ' and setting 3 reads X to AA from 23. Blank account cells take header
                        ' names at iHeaderIndex and iHeaderIndex+1, or a letter-based label. All
                        ' four columns must exist or the row is rejected.
                        If imVALREREL10ImportMultipleFeesColumnNumber > 0 Then
                            ' 1 is P Q R S, 2 is T U V W or 3 is X Y Z AA
                            Dim iStartColumn As Integer
                            Dim sLetter1 As String
                            Dim sLetter2 As String
                            Dim sLetter3 As String
                            Dim sLetter4 As String
                            Dim iHeaderIndex As Integer
                            iStartColumn = 15
                            sLetter1 = "P"
                            sLetter2 = "Q"
                            sLetter3 = "R"
                            sLetter4 = "S"
                            iHeaderIndex = 3
                            Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                Case 2
                                    sLetter1 = "T"
                                    sLetter2 = "U"
                                    sLetter3 = "V"
                                    sLetter4 = "W"
                                    iStartColumn = 19
                                    iHeaderIndex = 5
                                Case 3
                                    sLetter1 = "X"
                                    sLetter2 = "Y"
                                    sLetter3 = "Z"
                                    sLetter4 = "AA"
                                    iStartColumn = 23
                                    iHeaderIndex = 7
                            End Select

                            If UBound(sCell) >= iStartColumn + 3 Then
                                samRecord(4) = Trim(sCell(iStartColumn))
                                If Trim(samRecord(4)) = "" Then samRecord(4) = "0.00"
                                Try

                                    ' A negative fee is reported but the row is not ended, so it
                                    ' still reaches the final record test. Only a non-numeric
                                    ' value exits here.
                                    If samRecord(4) < 0.0 Then
                                        alFASBErrors.Add(sBad & "Invalid Fee Income amount in Column " & sLetter1 & ": " & sCell(iStartColumn) & " can not be negative")
                                    End If
                                Catch ex As Exception
                                    alFASBErrors.Add(sBad & "Invalid Fee Income amount in Column " & sLetter1 & ": " & sCell(iStartColumn))
                                    Exit Sub

                                End Try

                                samRecord(5) = Trim(sCell(iStartColumn + 1))
                                If Trim(samRecord(5)) = "" Then samRecord(5) = "0.00"

                                Try

                                    If samRecord(5) < 0.0 Then
                                        alFASBErrors.Add(sBad & "Invalid Fee Expense amount in Column " & sLetter2 & ": " & sCell(iStartColumn + 1) & " can not be negative")
                                    End If
                                Catch ex As Exception
                                    alFASBErrors.Add(sBad & "Invalid Fee Expense amount in Column " & sLetter2 & ": " & sCell(iStartColumn + 1))
                                    Exit Sub

                                End Try
                                samRecord(9) = Trim(sCell(iStartColumn + 2))
                                If Trim(samRecord(9)) = "" Then
                                    If bAllowMultipleFees Then
                                        samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(iHeaderIndex)
                                    Else
                                        samRecord(9) = sLetter3 & ", P&L Account"
                                    End If
                                End If
                                samRecord(10) = Trim(sCell(iStartColumn + 3))
                                If Trim(samRecord(10)) = "" Then
                                    If bAllowMultipleFees Then
                                        samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(iHeaderIndex + 1)
                                    Else
                                        samRecord(10) = sLetter4 & ", Balance Sheet Account"
                                    End If
                                End If

                            Else
                                alFASBErrors.Add(sBad & "Insufficient number of columns for requested Fees")
                                Exit Sub

                            End If

                        End If
                    End If

                End If

                ' Version 2.46
                Dim sSave As String
                Dim sSaveWork As String

                Dim sAdditionalFees As String
                Dim sFee1 As String
                Dim sFee2 As String
                Dim sGL3 As String
                Dim sGL4 As String

                '   Version 2.28

                sSaveWork = Join(sCell, cmChar)

                ' Multiple-record mode packs the three fee groups P to S, T to W and X to AA into
                ' samRecord(45). Within a group the fields are separated by smsquare, and groups
                ' are separated by smdiamond. Blank fees become "0.00" and blank accounts take
                ' header names 3 to 8. In practice the row needs at least 27 cells, because the T
                ' and X groups reject shorter rows.
                If bmVALREREL10CreateMultipleRecordsForMultipleFees AndAlso bmVALREREL10ImportMultipleFees And bIsAFile Then
                    samRecord(45) = ""
                    ' we have a variable number of missing columns
                    ' Columns P & Q is a fee of some kind
                    ' Columns R & S is a GL accounts with missing columns R & S detected by column header and code
                    ' Columns T & U is a fee of some kind 
                    ' Columns V & W is a GL accounts with missing columns V & W detected by column header and code
                    ' Columns X & Y is a fee of some kind 
                    ' Columns Z & AA is a GL accounts with missing columns Z & AA detected by column header and code

                    ' Version 2.36
                    Try
                        ' set up default missing amounts when some columns are omitted
                        sFee1 = "0.00"
                        sFee2 = "0.00"
                        ' Header names 3 to 8 are read before any cell. A shorter header array
                        ' throws into the outer Catch and rejects the row with the four-columns
                        ' message.
                        sGL3 = smVALREREL10GeneralLedgerColumnHeaderNames(3)
                        sGL4 = smVALREREL10GeneralLedgerColumnHeaderNames(4)

                        If UBound(sCell) > 14 Then
                            If UBound(sCell) > 17 Then
                                If Trim(sCell(15)) <> "" Then
                                    Try
                                        sFee1 = Format(CDbl(sCell(15)), "#,##0.00")
                                    Catch ex As Exception
                                        alFASBErrors.Add(sBad & "Invalid Column P fee: " & sCell(15))
                                        Exit Sub

                                    End Try

                                End If

                                If Trim(sCell(16)) <> "" Then
                                    Try
                                        sFee2 = Format(CDbl(sCell(16)), "#,##0.00")
                                    Catch ex As Exception
                                        alFASBErrors.Add(sBad & "Invalid Column Q fee: " & sCell(16))
                                        Exit Sub

                                    End Try

                                End If

                                If Trim(sCell(17)) <> "" Then
                                    sGL3 = sCell(17)
                                End If

                                If Trim(sCell(18)) <> "" Then
                                    sGL4 = sCell(18)
                                End If
                            Else
                                alFASBErrors.Add(sBad & "Column P&Q fees require columns P, Q, R and S")
                                Exit Sub
                            End If
                        End If
                        ' Each group always has four fields, so a reader of samRecord(45) can
                        ' split on smdiamond and then smsquare without checking counts.
                        samRecord(45) = sFee1 & smsquare & sFee2 & smsquare & sGL3 & smsquare & sGL4
                        ' Column T&U is a fee GL1, GL2

                        sFee1 = "0.00"
                        ' version 2.18 - force "text" column
                        sFee2 = "0.00"

                        sGL3 = smVALREREL10GeneralLedgerColumnHeaderNames(5)
                        sGL4 = smVALREREL10GeneralLedgerColumnHeaderNames(6)

                        If UBound(sCell) > 21 Then
                            If Trim(sCell(19)) <> "" Then
                                Try
                                    sFee1 = Format(CDbl(sCell(19)), "#,##0.00")
                                Catch ex As Exception
                                    alFASBErrors.Add(sBad & "Invalid Column T fee: " & sCell(19))
                                    Exit Sub

                                End Try

                            End If
                            If Trim(sCell(20)) <> "" Then
                                Try
                                    sFee2 = Format(CDbl(sCell(20)), "#,##0.00")
                                Catch ex As Exception
                                    alFASBErrors.Add(sBad & "Invalid Column U fee: " & sCell(20))
                                    Exit Sub

                                End Try

                            End If
                            If Trim(sCell(21)) <> "" Then
                                sGL3 = sCell(21)
                            End If
                            If Trim(sCell(22)) <> "" Then
                                sGL4 = sCell(22)
                            End If
                        Else
                            alFASBErrors.Add(sBad & "Column T&U fees require columns T, U, V and W")
                            Exit Sub

                        End If
                        samRecord(45) &= smdiamond & sFee1 & smsquare & sFee2 & smsquare & sGL3 & smsquare & sGL4

                        ' Column X&Y is a fee GL1, GL2

                        sFee1 = "0.00"
                        ' version 2.18 - force "text" column
                        sFee2 = "0.00"
                        sGL3 = smVALREREL10GeneralLedgerColumnHeaderNames(7)
                        sGL4 = smVALREREL10GeneralLedgerColumnHeaderNames(8)

                        If UBound(sCell) > 25 Then
                            If Trim(sCell(23)) <> "" Then
                                Try
                                    sFee1 = Format(CDbl(sCell(23)), "#,##0.00")
                                Catch ex As Exception
                                    alFASBErrors.Add(sBad & "Invalid Column X fee: " & sCell(23))
                                    Exit Sub

                                End Try

                            End If

                            If Trim(sCell(24)) <> "" Then
                                Try
                                    sFee2 = Format(CDbl(sCell(24)), "#,##0.00")
                                Catch ex As Exception
                                    alFASBErrors.Add(sBad & "Invalid Column Y fee: " & sCell(24))
                                    Exit Sub

                                End Try

                            End If
                            If Trim(sCell(25)) <> "" Then
                                sGL3 = sCell(25)
                            End If
                            If Trim(sCell(26)) <> "" Then
                                sGL4 = sCell(26)
                            End If
                        Else
                            alFASBErrors.Add(sBad & "Column X&Y fees require columns X, Y, Z and AA")
                            Exit Sub

                        End If
                        samRecord(45) &= smdiamond & sFee1 & smsquare & sFee2 & smsquare & sGL3 & smsquare & sGL4


                    Catch ex As Exception
                        alFASBErrors.Add(sBad & "Insufficient number of columns for additional Fees - must be 4 columns for each fee")
                        Exit Sub

                    End Try

                End If

                ' Rate-adjustment handling needs column M to exist. Retrospective rows then either
                ' clear the SL mark or get checked and prepared for column N.
                If bFASBAllowLoanRateAdjustment Then
                    If UBound(sCell) > 11 Then

                        ' Version 2.22.09.01 - we have 12 columns but one might be empty (j)
                        If bmVALREREL501Retro Then

                            ' A Column M "N" together with bmVALREREL501plus10 clears samRecord(53),
                            ' which undoes an SL mark set from column J. Otherwise a retrospective
                            ' loan marked SL is rejected.
                            If UCase(sCell(12)) = "N" And bmVALREREL501plus10 Then
                                ' not adjusting the rate or terms
                                samRecord(53) = ""
                            Else

                                If samRecord(53) = "SL" Then
                                    alFASBErrors.Add(sBad & "A loan using Retrospective recognition can't have Column J set as SL (straight line).")
                                    Exit Sub
                                Else
                                    ' Retrospective rows always keep samRecord(56) as "Y" and
                                    ' start with samRecord(57) through (59) blank.
                                    samRecord(56) = "Y"

                                    If samRecord(20) = "12" Then  ' Version 2.72
                                    Else

                                    End If
                                    Dim dTerm As Integer
                                    Dim iDifference As Integer

                                    Try
                                        ' The term must convert to an Integer, or the row is
                                        ' rejected as an invalid term.
                                        dTerm = samRecord(7)
                                    Catch ex As Exception
                                        alFASBErrors.Add(sBad & "Invalid Term: " & samRecord(7))
                                        Exit Sub
                                    End Try

                                    ' version 2.90
                                    If samRecord(17) <> 0 Then
                                        iDifference = (samRecord(17))
                                    End If

                                    samRecord(57) = ""
                                    samRecord(58) = ""
                                    samRecord(59) = ""

                                    ' version 2.57
                                    If UBound(sCell) > 12 Then
                                        ' Column N is read only when present and non-blank. Its
                                        ' meaning depends on bmVALREREL502Retro and on whether the
                                        ' column N header contains "ACCR".
                                        If Trim(sCell(13)) <> "" Then
                                            If bmVALREREL502Retro = False Then

                                                Try
                                                    ' When the column N header contains "ACCR", the cell
                                                    ' is read as accrued interest days. CInt rounds, and
                                                    ' a negative value is rejected. When bmVALREREL502Retro
                                                    ' is set and the header lacks "ACCR", column N is
                                                    ' only checked to be a non-negative balance and is
                                                    ' not stored here.
                                                    If InStr(UCase(smVALREREL502ColumnHeader13), "ACCR") > 0 Then

                                                        Dim iSetValue As Integer

                                                        iSetValue = CInt(sCell(13))
                                                        If iSetValue < 0 Then
                                                            iSetValue = 0
                                                            alFASBErrors.Add(sBad & "Invalid Column N Accrued Interest Days must be blank, 0 or a positive number: " & sCell(13))
                                                            Exit Sub
                                                        Else
                                                            samRecord(60) = Format(iSetValue, "#0")
                                                        End If

                                                    End If

                                                Catch ex As Exception
                                                    alFASBErrors.Add(sBad & "Invalid Column N Accrued interest Days must be blank, 0 or a positive number: " & sCell(13))
                                                    Exit Sub

                                                End Try


                                            Else

                                                Try
                                                    If InStr(UCase(smVALREREL502ColumnHeader13), "ACCR") = 0 Then
                                                        If CDbl(sCell(13)) < 0 Then
                                                            alFASBErrors.Add(sBad & "Invalid Column N Current Balance.  Must be blank (will not affect Balance), 0.00 or a positive number: " & sCell(13))
                                                            Exit Sub
                                                        End If
                                                    End If

                                                Catch ex As Exception
                                                    alFASBErrors.Add(sBad & "Invalid Column N Current Balance.  Must be blank (leave balance as calculated), 0.00 or a positive number: " & sCell(13))
                                                    Exit Sub


                                                End Try

                                            End If

                                        End If

                                    End If

                                End If

                            End If
                        End If


                    End If
                End If
                ' Version 2.22.07
                If imFASBLoanPayoffColumn > 0 Then
                    ' imFASBLoanPayoffColumn is a zero-based index into sCell, so 14 reads column
                    ' O. A non-blank cell is copied untrimmed into samRecord(36), and a missing or
                    ' blank one leaves it empty.
                    If UBound(sCell) >= imFASBLoanPayoffColumn Then
                        If Trim(sCell(imFASBLoanPayoffColumn)) <> "" Then
                            samRecord(36) = sCell(imFASBLoanPayoffColumn)
                        End If
                    End If
                End If

                End If
        End Select


        ' Rows that recorded errors without exiting still reach this test: a missing
        ' constant-reduction term, a bad PSA value or a negative fee. bUnpackedOkay then depends
        ' only on MyTestLoanSamRecord's verdict.
        If MyTestLoanSamRecord(sBad) Then
            bUnpackedOkay = True
        End If

    End Sub


End Module
