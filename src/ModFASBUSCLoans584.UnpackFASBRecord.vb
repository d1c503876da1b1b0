' Turns one imported deal row, either a delimited line from a .dat file or a row built from Excel,
' into the module-level samRecord field array, checking it and reporting problems by adding
' row-prefixed messages to alFASBErrors. The single procedure splits the row on cmChar and seeds
' samRecord with defaults. It then maps fixed input columns to record slots, optionally replaces
' income and expense with a configured fee, checks dates, face values and the ownership share, and
' finally reads the optional fee columns. The result is reported through bUnpackedOkay and
' bIAmEmptyLine, and gross original income and expense totals build up in module fields across
' calls. bUnpackedOkay is set True only on the last step, so every early exit leaves it False.
Partial Module ModFASBUSCLoans584
    ''' <summary>
    ''' sbad is the prefix for every error message and is replaced when column A carries a row
    ''' suffix. oImportRecord must convert to String, or the row is rejected at once.
    ''' </summary>
    Friend Sub modsubVALRERELUnpackFASBRecordVALREREL584(ByVal oImportRecord As Object, ByVal sbad As String, ByVal BIsAFile As Boolean,
                                               ByVal sFileImportDate As String)
        'BIsAFile defines whether you are importing a file in .dat format from BSA, or whether you are importing a file from Excel:
        bUnpackedOkay = False
        ' Both result flags are reset on every call, so a value left by the previous row can't
        ' carry over.
        bIAmEmptyLine = False
        Dim sLineWrk As String
        Dim sLine As String
        Dim strarr() As String
        ' If the record can't be converted or split, a "Contains invalid data" message is added
        ' and the sub returns with bUnpackedOkay False. A limit of -1 keeps every field, including
        ' empty trailing ones.
        Try
            sLine = CType(oImportRecord, String)
            strarr = Split(sLine, cmChar, -1, CompareMethod.Text)
        Catch ex As Exception
            alFASBErrors.Add(sbad & "Contains invalid data.")
            Exit Sub
        End Try

        ' Removing every separator and trimming finds rows made only of separators and spaces.
        ' Such rows are flagged as empty instead of being reported as errors.
        sLineWrk = Trim(sLine.Replace(cmChar, ""))
        If sLineWrk = "" Then
            bIAmEmptyLine = True
            Exit Sub
        End If

        Dim li As Integer

        ' A row needs at least two columns. When the second column (First Pay Date, mapped below)
        ' is blank, the row is skipped with no error and bUnpackedOkay stays False.
        If UBound(strarr) >= 1 Then

            If Trim(strarr(1)) = "" Then
                'skip it
            Else
                ' A fresh array is allocated per row with imMaxFields + 1 slots, since VB array
                ' bounds are inclusive.
                samRecord = New String(imMaxFields) {}
                Call psubModDocUSCzeroSam()
                ' These defaults are written after psubModDocUSCzeroSam, so they win over whatever
                ' that call put in these slots. Several are replaced later by input columns, and
                ' fields 20 and 31 to 36 are set again after mapping.
                samRecord(20) = "12"
                samRecord(21) = "366"
                samRecord(14) = "1"
                samRecord(9) = ""
                samRecord(10) = ""
                samRecord(18) = ""
                samRecord(40) = ""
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
                samRecord(61) = ""
                samRecord(62) = "0.00"
                samRecord(63) = ""
                samRecord(64) = ""
                samRecord(65) = ""
                samRecord(69) = "0.00"
                samRecord(70) = ""
                samRecord(71) = ""
                ' Column A may carry a suffix after smdot. The second part becomes field 54 and
                ' the error prefix becomes "Deals File-Row <suffix>: ", so every later message
                ' cites that row. Column A itself is cut down to the part before the separator
                ' only when bmReadPaymentsList is set. Any parts after the second are ignored.
                If InStr(strarr(0), smdot) > 0 Then
                    Dim sDotParts() As String = Split(strarr(0), smdot, -1, CompareMethod.Text)
                    If bmReadPaymentsList Then
                        strarr(0) = sDotParts(0)
                    End If
                    samRecord(54) = sDotParts(1)
                    sbad = "Deals File-Row " & samRecord(54) & ": "
                End If

                ' For .dat files with bmVALREREL310IsActive, the cell at index 12 is always cleared.
                ' When it splits into four or more backslash parts, fields 48 and 49 are reset as
                ' well. Any failure here leaves the row unchanged.
                If BIsAFile AndAlso bmVALREREL310IsActive Then
                    Try
                        If UBound(strarr) > 11 Then
                            If Trim(strarr(12)) <> "" Then
                                If UBound(Split(strarr(12), "\", -1, CompareMethod.Text)) > 2 Then
                                    samRecord(48) = "0"
                                    samRecord(49) = ""
                                End If
                                strarr(12) = ""
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                End If
                ' Field 42 starts empty and is filled only from a tagged last column when more
                ' than one Excel file or sheet is loaded.
                samRecord(42) = ""
                ' The last column may hold a tag such as "EFN/2/15". The middle number indexes
                ' alExcelFileNamesAndSheets, and the second cmChar-separated part of that entry
                ' goes to field 42. Any parse or index failure is swallowed and leaves field 42
                ' empty.
                If alExcelFileNamesAndSheets.Count > 1 Then
                    Dim igo As Integer
                    igo = UBound(strarr)
                    Try
                        Dim saStringArray() As String = Split(strarr(igo), "/", -1, CompareMethod.Text)
                        If saStringArray(0) = "EFN" Then
                            igo = CType(saStringArray(1), Integer)
                            Dim imRowNbr As Integer = CType(saStringArray(2), Integer)
                            saStringArray = Split(alExcelFileNamesAndSheets(igo), cmChar, -1, CompareMethod.Text)
                            samRecord(42) = saStringArray(1)
                        End If
                    Catch ex As Exception

                    End Try
                End If

                ' Maps input columns 0 to 7 onto record fields: 0 to 30 (identifier), 1 to 3, 2 to
                ' 65, 3 to 4, 4 to 5, 5 to 19, 6 to 1 and 7 to 46. Blank or missing columns keep
                ' the defaults set above.
                For igo = 0 To 7
                    li = 0
                    Select Case igo
                        Case 0
                            li = 30

                        Case 1 'First Pay Date
                            li = 3

                        Case 2 'Final Pay Date
                            li = 65

                        Case 3 'Income
                            li = 4

                        Case 4 'Expense
                            li = 5

                        Case 5 'Original Face Value
                            li = 19

                        Case 6 '% Owned
                            li = 1

                        Case 7 'Current Face Value
                            li = 46

                    End Select

                    ' The bounds test comes first so short rows don't raise an index error.
                    If igo <= UBound(strarr) AndAlso Trim(strarr(igo)) <> "" Then
                        If li <> 0 Then

                            ' Only the identifier keeps its text unchanged. Other values lose any
                            ' "%", so "12.5%" becomes "12.5".
                            If li = 30 Then
                                samRecord(li) = Trim(strarr(igo))
                            Else
                                samRecord(li) = Trim(strarr(igo)).Replace("%", "").Replace("%", "")
                            End If
                        End If
                    End If
                Next

                Dim sWhichFee As String
                Dim igofee As Integer
                Dim igfee As String
                Dim dfee As Double
                Dim dratio As Double
                Dim dFeeActual As Double
                Dim sFeeAmount As String
                Dim sFeeType As String

                Try
                    ' The fee override applies only when more than one fee is configured and this
                    ' pass imports fee 2 or later. Any exception in this block is swallowed, and
                    ' the row continues with whatever fields were already set.
                    If imVALREREL584FeesToImportTotalCount > 1 Then
                        If imVALREREL584FeeToImport > 1 Then

                            'string must begin with 'E' for Expense
                            'string must begin with 'I' for Interest (Income)
                            'the rest of the string must be the amount of the fee
                            sWhichFee = Trim(strarr(0))
                            ' Only the text before the first "-" is used as the fee ID, so "ABC -
                            ' note" looks up "ABC".
                            If InStr(sWhichFee, "-") > 0 Then
                                sWhichFee = Trim(Split(sWhichFee, "-", -1, CompareMethod.Text)(0))
                            End If
                            igofee = -1
                            ' A column A value not found in alusc584FeesID returns -1 and leaves
                            ' income and expense as mapped from the row.
                            igofee = alusc584FeesID.IndexOf(sWhichFee)
                            If igofee >= 0 Then
                                sWhichFee = CType(alusc584FeeAmounts(igofee), String)
                                ' The fee amount entry is split on smdot, and element
                                ' imVALREREL584FeeToImport - 1 is taken, so fee 2 reads element 1.
                                ' Each element has the form "<E|I><amount>\<percent>".
                                igfee = Split(sWhichFee, smdot, -1, CompareMethod.Text)(imVALREREL584FeeToImport - 1)
                                Dim saarr() As String = Split(igfee, "\", -1, CompareMethod.Text)
                                sFeeType = Trim(saarr(0))
                                ' Income and expense are both zeroed so that only the side named
                                ' by the fee type carries an amount.
                                samRecord(4) = "0.00"
                                samRecord(5) = "0.00"

                                sFeeAmount = Trim(saarr(1))
                                dratio = CType(sFeeAmount, Double) / 100
                                ' A zero percent is treated as 100%, so the full fee amount is
                                ' used.
                                If dratio = 0 Then
                                    dratio = 1
                                End If

                                ' The fee percent becomes % Owned (field 1) and is also kept in
                                ' field 64.
                                samRecord(1) = sFeeAmount.Replace("%", "")
                                samRecord(64) = samRecord(1)

                                ' Worked example: an element "E250\50" gives sFeeType "E250" and
                                ' ratio 0.5. Field 5 becomes "125.00", while the gross expense
                                ' total grows by the unscaled 250.
                                dfee = CType(sFeeType.Substring(1), Double)
                                dFeeActual = dfee
                                dfee = dfee * dratio
                                Select Case UCase(sFeeType.Substring(0, 1))
                                    Case "E" ' Expense
                                        If Len(sFeeType) > 1 Then
                                            dmusc584GrossOriginalExpense += dFeeActual
                                            samRecord(5) = Format(dfee, "#,##0.00")
                                        End If
                                    Case "I" 'Income
                                        If Len(sFeeType) > 1 Then
                                            dmusc584GrossOriginalIncome += dFeeActual
                                            samRecord(4) = Format(dfee, "#,##0.00")
                                        End If
                                End Select

                            End If
                        End If
                    End If

                Catch ex As Exception
                    ex.ToString()
                End Try

                ' A non-blank column 7 (Current Face Value) stamps field 47 with the file import
                ' date, which turns on the current-face checks further down. Otherwise the current
                ' face is forced to 0.00.
                If UBound(strarr) >= 7 AndAlso Trim(strarr(7)) <> "" Then
                    samRecord(47) = smVALREREL502FileImportDate
                Else
                    samRecord(46) = "0.00"
                End If

                ' A row with a blank identifier takes the error prefix as its identifier.
                If Trim(samRecord(30)) = "" Then samRecord(30) = sbad

                ' These fixed values overwrite any input. Field 31 is rebuilt from the amounts
                ' further down.
                samRecord(17) = "0"
                samRecord(20) = "12"
                samRecord(31) = "0"
                samRecord(32) = "0.00000"
                samRecord(33) = "0.00000"
                samRecord(34) = "0.00"
                samRecord(35) = "0.00"
                samRecord(36) = ""
                samRecord(45) = ""
                samRecord(66) = ""

                ' First Pay Date is required. ModDataTestImportDate reports failure through
                ' imError, which is why imError is cleared first. The field is replaced by the
                ' returned value even on failure, and that value is shown in the message.
                If Trim(samRecord(3)) = "" Then
                    alFASBErrors.Add(sbad & "First Pay Date can not be blank")
                    Exit Sub
                End If
                imError = 0
                samRecord(3) = ModDataTestImportDate(samRecord(3))
                If imError <> 0 Then
                    alFASBErrors.Add(sbad & "Invalid First Pay Date: " & samRecord(3))
                    Exit Sub
                End If


                If Trim(samRecord(65)) = "" Then
                    alFASBErrors.Add(sbad & "Final Pay Date can not be blank")
                    Exit Sub
                End If
                ' Per the inline comments, a value shorter than five characters is a month count
                ' measured from the First Pay Date. If it doesn't convert, the exception is
                ' swallowed and the short text goes on to the date test below.
                If Len(samRecord(65)) < 5 Then
                    Dim lcount As Long
                    Try
                        lcount = CType(samRecord(65), Long) ' this is the number of months in the time period for the investment
                        lcount -= 1 ' subtract 1 because the original maturity date starts from the first pay date, not the month they bought it. So if they buy a 2 month investment in January, it matures in February, not March.
                        samRecord(65) = ChangeDateToMDY(modAddTime(modGetDate(samRecord(3), True), CType(lcount, Integer), 3))
                    Catch ex As Exception

                    End Try
                End If
                ' imError was left at 0 by the First Pay Date check, so it is not cleared again
                ' here. Field 41 keeps the final pay date as it stands before any freeze-date
                ' extension further down.
                samRecord(65) = ModDataTestImportDate(samRecord(65))
                samRecord(41) = samRecord(65) 'FinalPayDate

                If imError <> 0 Then
                    alFASBErrors.Add(sbad & "Invalid Final Pay Date: " & samRecord(65))
                    Exit Sub
                End If
                ' Dates are compared through modDateYYYY. A final date equal to or before the
                ' first pay date is rejected.
                If modDateYYYY(samRecord(3)) >= modDateYYYY(samRecord(65)) Then
                    alFASBErrors.Add(sbad & "Final Pay Date: " & samRecord(65) & " must be later than First Pay Date: " & samRecord(3))
                    Exit Sub
                End If

                Dim lCalc As Long
                ' The span from modCalcTime with unit 1 is increased by one so that both end dates
                ' count. A result of 23 is stored in field 7 as "24".
                lCalc = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(65), True), 1)
                lCalc += 1
                samRecord(7) = Format(lCalc, "#0")

                samRecord(29) = "0.00"
                ' Field 27 keeps the original face text as entered, before it is reformatted
                ' further down.
                samRecord(27) = samRecord(19)

                Dim dProceeds As Double = 0.0
                Dim dDealAmount As Double = 0.0
                Dim dOwnership As Double = 100

                ' Text that isn't numeric is reported and the row stops. A zero or negative value
                ' is reported but processing continues. A valid value such as 1250.5 is stored as
                ' "1,250.50".
                Try
                    dDealAmount = CType(samRecord(19), Double)
                    If dDealAmount <= 0 Then
                        alFASBErrors.Add(sbad & "Invalid Original Face Value: " & samRecord(19))
                    End If
                Catch ex As Exception
                    alFASBErrors.Add(sbad & "Invalid Original Face Value: " & samRecord(19))
                    Exit Sub
                End Try
                samRecord(19) = Format(dDealAmount, "#,##0.00")

                ' The share defaults to 100 when blank. Text that isn't numeric, a value above 100
                ' and any negative value are all rejected. Zero passes.
                Dim dEffYield As Double = 100
                If Trim(samRecord(1)) <> "" Then
                    Try
                        dEffYield = CType(samRecord(1), Double)
                        If dEffYield > 100 Then dEffYield = -1
                    Catch ex As Exception
                        dEffYield = -1
                    End Try
                    If dEffYield < 0 Then
                        alFASBErrors.Add(sbad & "Invalid % Owned: " & samRecord(1))
                        Exit Sub
                    End If
                End If
                ' On the first or only fee pass for .dat files, the gross totals take the unscaled
                ' amounts and the record keeps the share. For example, income 1000 at 25% adds
                ' 1000 to gross income and stores "250.00". Income is left unscaled for a 0%
                ' share, while expense is not.
                If imVALREREL584FeeToImport < 2 Then
                    If BIsAFile Then
                        Try
                            dmusc584GrossOriginalIncome += CType(samRecord(4), Double)
                            If CType(samRecord(4), Double) <> 0 Then
                                If dEffYield <> 100 Then
                                    If dEffYield <> 0 Then
                                        samRecord(4) = Format(CType(samRecord(4), Double) * (dEffYield / 100), "#,##0.00")
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            alFASBErrors.Add(sbad & "Invalid Income Deferral: " & samRecord(4))
                        End Try
                        Try
                            dmusc584GrossOriginalExpense += CType(samRecord(5), Double)
                            If CType(samRecord(5), Double) <> 0 Then
                                If dEffYield <> 100 Then
                                    samRecord(5) = Format(CType(samRecord(5), Double) * (dEffYield / 100), "#,##0.00")
                                End If
                            End If
                        Catch ex As Exception
                            alFASBErrors.Add(sbad & "Invalid Expense Deferral: " & samRecord(5))
                        End Try
                    End If
                End If

                ' The entered share is kept in field 64 with five decimals, for example
                ' "25.00000". Field 1 always leaves this point as "100.00000".
                samRecord(64) = Format(dEffYield, "#0.00000")
                dEffYield = 100
                samRecord(1) = Format(dEffYield, "#0.00000")

                Dim dCur As Double
                ' Current-face checks run only when column 7 stamped field 47. A negative value is
                ' reported but kept, text that isn't numeric stops the row, and a value above the
                ' original face stops the row. For example, 1,200 against an original face of
                ' 1,000 is rejected.
                If samRecord(47) <> "" Then
                    dCur = 0.0
                    Try
                        dCur = CType(samRecord(46), Double)
                        If dCur < 0 Then
                            alFASBErrors.Add(sbad & "Invalid Current Face Value: " & samRecord(46))
                        End If
                    Catch ex As Exception
                        alFASBErrors.Add(sbad & "Invalid Current Face Value: " & samRecord(46))
                        Exit Sub
                    End Try

                    If dCur > dDealAmount Then
                        alFASBErrors.Add(sbad & "Current Face Value: " & samRecord(46) & " can not exceed Original Face Value:" & samRecord(19))
                        Exit Sub
                    End If

                    ' When the first pay month is after the import month, the current face must
                    ' equal the original face unless bmMCAallowPayments allows payments.
                    If modDateYYMM(samRecord(3)) > modDateYYMM(samRecord(47)) Then
                        If dCur <> dDealAmount Then
                            If bmMCAallowPayments = False Then
                                alFASBErrors.Add(sbad & "Current Face Value: " & samRecord(46) & " can not be different than Original Face Value:" & samRecord(19) & " when First Pay date:" & strarr(1) & " is in the future.")
                                Exit Sub
                            End If
                        End If
                    End If
                    samRecord(46) = Format(dCur, "#,##0.00")
                End If

                ' For one specific renewal code, column 13 (O) holds a write-off date. It must be
                ' a valid date that falls strictly after the first pay date and before the final
                ' pay date, judged by modDateYYYY. Every failed check stops the row.
                Select Case UCase(smRenewalCode)
                    Case "SPECIALTYCAPITAL20230516"
                        samRecord(71) = Trim(strarr(13))
                        If samRecord(71) <> "" Then
                            samRecord(71) = ModDataTestImportDate(samRecord(71))
                            If imError <> 0 Then
                                alFASBErrors.Add(sbad & "Invalid Column O, Written Off date: " & samRecord(71))
                                Exit Sub
                            End If
                            If modDateYYYY(samRecord(71)) <= modDateYYYY(samRecord(3)) Then
                                alFASBErrors.Add(sbad & "Column O Write Off Date: " & samRecord(71) & " must be later than First Pay Date: " & samRecord(3))
                                Exit Sub
                            End If
                            If modDateYYYY(samRecord(71)) >= modDateYYYY(samRecord(65)) Then
                                alFASBErrors.Add(sbad & "Column O Write Off Date: " & samRecord(71) & " must be earlier later than Final Pay Date: " & samRecord(65))
                                Exit Sub
                            End If
                        End If


                    Case Else

                End Select

                ' Column 14 holds an optional freeze schedule date. Field 66 was cleared earlier,
                ' so a short row leaves it empty and skips this block.
                If UBound(strarr) > 13 Then samRecord(66) = Trim(strarr(14))
                If samRecord(66) <> "" Then
                    samRecord(66) = ModDataTestImportDate(samRecord(66))
                    If imError <> 0 Then
                        alFASBErrors.Add(sbad & "Invalid Freeze Schedule Date: " & samRecord(66))
                        Exit Sub
                    End If

                    ' A freeze date later than the final pay date extends the final pay date to
                    ' it. This happens before the import-month test, so the extension stands even
                    ' if the freeze date is then discarded.
                    If modDateYYYY(samRecord(65)) < modDateYYYY(samRecord(66)) Then
                        samRecord(65) = samRecord(66)
                    End If
                    ' A freeze date is kept only if it falls in or before the import month. It
                    ' must not come before the first pay date, and a later freeze date is dropped
                    ' by clearing field 66.
                    If modDateYYMM(samRecord(66)) <= modDateYYMM(smVALREREL502FileImportDate) Then
                        If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(66)) Then
                            alFASBErrors.Add(sbad & "Freeze Schedule Date: " & samRecord(66) & " must be later than First Pay Date: " & samRecord(3))
                            Exit Sub
                        End If
                        If modDateYYYY(samRecord(66)) >= modDateYYYY(samRecord(65)) Then
                            samRecord(65) = samRecord(66)
                        End If
                    Else
                        samRecord(66) = ""
                    End If
                End If

                ' bMoreThanOneShare is set when multi-fee import is on and at least nine ledger
                ' header names exist. It makes blank account columns default to those header names
                ' instead of fixed column labels.
                Dim bMoreThanOneShare As Boolean
                bMoreThanOneShare = False
                If bmVALREREL10ImportMultipleFees Then
                    If UBound(smVALREREL10GeneralLedgerColumnHeaderNames) >= 8 Then
                        bMoreThanOneShare = True
                    End If
                End If
                ' For choice "584", column 8 holds a payment amount and column 9 a code. An
                ' invalid payment is reported without stopping the row. The code defaults to "D"
                ' and is upper-cased when present.
                If smUSCchoice = "584" Then
                    If UBound(strarr) > 8 Then
                        Try
                            dfee = CType(strarr(8), Double)
                            samRecord(69) = Format((dfee), "#,##0.00")
                        Catch ex As Exception

                            alFASBErrors.Add(sbad & " Invalid Payment: " & strarr(8))
                        End Try
                        samRecord(70) = "D"
                        If (strarr(9) <> "") Then
                            samRecord(70) = UCase(strarr(9))
                        End If
                    End If
                End If

                ' Field 31 packs original face, income, expense, current face and payment,
                ' separated by smdot. It is built before the multi-fee blocks below change fields
                ' 4 and 5.
                samRecord(31) = samRecord(19) & smdot & samRecord(4) & smdot & samRecord(5) & smdot & samRecord(46) & smdot & samRecord(69)
                Select Case smUSCchoice
                    ' For these choices, columns 10 and 11 (K and L) supply the P&L and balance
                    ' sheet accounts in fields 9 and 10. Blank values get defaults only when
                    ' multi-fee import is on.
                    Case "1", "2", "58", "3", "9", "10", "11", "584"
                        If UBound(strarr) > 9 Then
                            samRecord(9) = Trim(strarr(10))

                            If bmVALREREL10ImportMultipleFees Then
                                If Trim(samRecord(9)) = "" Then
                                    If bMoreThanOneShare Then
                                        samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(1)
                                    Else
                                        samRecord(9) = "Column K, P&L Account"
                                    End If
                                End If
                            End If

                        End If

                        If UBound(strarr) > 10 Then
                            samRecord(10) = Trim(strarr(11))
                            If bmVALREREL10ImportMultipleFees Then
                                If Trim(samRecord(10)) = "" Then
                                    If bMoreThanOneShare Then
                                        samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(2)
                                    Else
                                        samRecord(10) = "Column L, Balance Sheet Account"
                                    End If
                                End If
                            End If

                        End If

                        ' In single-record mode with value 4, all three fee groups are added into
                        ' one income and one expense figure. This needs at least 27 columns,
                        ' through index 26.
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees = False Then
                            If (bmVALREREL10ImportMultipleFees And BIsAFile) Then
                                If imVALREREL10ImportMultipleFeesColumnNumber = 4 Then
                                    If UBound(strarr) >= 26 Then
                                        Dim dFeeSum, dFee2 As Double
                                        dFeeSum = 0.0
                                        dFee2 = 0.0
                                        Dim istartarrpoint As Integer
                                        istartarrpoint = 0
                                        Dim iStartarrPix As Integer
                                        Dim sAmountNames As String
                                        Dim igo As Integer
                                        Dim avarr() As String
                                        Dim svarr() As String
                                        Try
                                            ' Income and expense are first made non-negative. Then
                                            ' the absolute values of columns P, T and X are added
                                            ' to income, and those of Q, U and Y to expense. For
                                            ' example, income 100 with P = -20, T = 5 and X blank
                                            ' gives "125.00".
                                            dFeeSum = CType(samRecord(4), Double)
                                            If dFeeSum < 0 Then
                                                samRecord(4) = Format((dFeeSum * -1), "#,##0.00")
                                            End If
                                        Catch ex As Exception
                                            alFASBErrors.Add(sbad & "Invalid Income in Column D: " & samRecord(4))
                                            Exit Sub
                                        End Try

                                        Try
                                            dFeeSum = CType(samRecord(5), Double)
                                            If dFeeSum < 0 Then
                                                samRecord(5) = Format((dFeeSum * -1), "#,##0.00")
                                            End If
                                        Catch ex As Exception
                                            alFASBErrors.Add(sbad & "Invalid Fee Expense amount in Column E: " & samRecord(5))
                                            Exit Sub
                                        End Try

                                        For igo = 1 To 6
                                            Select Case igo
                                                Case 1
                                                    iStartarrPix = 15
                                                    sAmountNames = "P"
                                                Case 2
                                                    iStartarrPix = 19
                                                    sAmountNames = "T"
                                                Case 3
                                                    iStartarrPix = 23
                                                    sAmountNames = "X"
                                                Case 4
                                                    iStartarrPix = 16
                                                    sAmountNames = "Q"
                                                Case 5
                                                    iStartarrPix = 20
                                                    sAmountNames = "U"
                                                Case 6
                                                    iStartarrPix = 24
                                                    sAmountNames = "Y"
                                            End Select
                                            Try
                                                dFeeSum = 0.0
                                                If Trim(strarr(iStartarrPix)) <> "" Then
                                                    dFeeSum = CType(strarr(iStartarrPix), Double)
                                                End If
                                                If dFeeSum < 0 Then
                                                    dFeeSum *= -1
                                                End If
                                                If igo > 3 Then
                                                    samRecord(5) = Format(CType(samRecord(5), Double) + dFeeSum, "#,##0.00")
                                                Else
                                                    samRecord(4) = Format(CType(samRecord(4), Double) + dFeeSum, "#,##0.00")

                                                End If
                                            Catch ex As Exception
                                                alFASBErrors.Add(sbad & "Invalid Fee in Column " & sAmountNames & ": " & strarr(iStartarrPix))
                                                Exit Sub
                                            End Try
                                        Next


                                    Else
                                        alFASBErrors.Add(sbad & "Insufficient number of columns for ALL requested Fees")
                                        Exit Sub
                                    End If

                                ElseIf imVALREREL10ImportMultipleFeesColumnNumber > 0 Then
                                    Dim sFeeColumn As String
                                    Dim sFeeColumn2 As String
                                    Dim sFeeColumnName As String
                                    Dim sFeeColumnName2 As String
                                    Dim istartarrPix As Integer
                                    Dim iRow As Integer

                                    istartarrPix = 15
                                    sFeeColumn = "P"
                                    sFeeColumn2 = "Q"
                                    sFeeColumnName = "R"
                                    sFeeColumnName2 = "S"
                                    iRow = 3
                                    Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                        Case 2
                                            sFeeColumn = "T"
                                            sFeeColumn2 = "U"
                                            sFeeColumnName = "V"
                                            sFeeColumnName2 = "W"
                                            istartarrPix = 19
                                            iRow = 5
                                        Case 3
                                            sFeeColumn = "X"
                                            sFeeColumn2 = "Y"
                                            sFeeColumnName = "Z"
                                            sFeeColumnName2 = "AA"
                                            istartarrPix = 23
                                            iRow = 7
                                    End Select

                                    ' The whole group, through istartarrPix + 3, must exist. Blank
                                    ' amounts become 0.00, a negative amount is reported but kept,
                                    ' and text that isn't numeric stops the row.
                                    If UBound(strarr) >= istartarrPix + 3 Then
                                        samRecord(4) = Trim(strarr(istartarrPix))
                                        If Trim(samRecord(4)) = "" Then
                                            samRecord(4) = "0.00"
                                        End If
                                        Try
                                            dfee = CType(samRecord(4), Double)
                                            If dfee < 0 Then
                                                alFASBErrors.Add(sbad & "Invalid Fee Income amount in Column " & sFeeColumn & ": " & strarr(istartarrPix) & " can not be negative")
                                            End If
                                        Catch ex As Exception
                                            alFASBErrors.Add(sbad & "Invalid Fee Income amount in Column " & sFeeColumn & ": " & strarr(istartarrPix))
                                            Exit Sub
                                        End Try

                                        samRecord(5) = Trim(strarr(istartarrPix + 1))
                                        If Trim(samRecord(5)) = "" Then
                                            samRecord(5) = "0.00"
                                        End If
                                        Try
                                            dfee = CType(samRecord(5), Double)
                                            If dfee < 0 Then
                                                alFASBErrors.Add(sbad & "Invalid Fee Expense amount in Column " & sFeeColumn2 & ": " & strarr(istartarrPix + 1) & " can not be negative")
                                            End If
                                        Catch ex As Exception
                                            alFASBErrors.Add(sbad & "Invalid Fee Expense amount in Column " & sFeeColumn2 & ": " & strarr(istartarrPix + 1))
                                            Exit Sub
                                        End Try

                                        ' A blank account falls back to a header name when
                                        ' bMoreThanOneShare is set, and otherwise to a label
                                        ' naming the source column.
                                        samRecord(9) = Trim(strarr(istartarrPix + 2))
                                        If Trim(samRecord(9)) = "" Then
                                            If bMoreThanOneShare Then
                                                samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(iRow)
                                            Else
                                                samRecord(9) = sFeeColumnName & ", P&L Account"
                                            End If
                                        End If
                                        samRecord(10) = Trim(strarr(istartarrPix + 3))
                                        If Trim(samRecord(10)) = "" Then
                                            If bMoreThanOneShare Then
                                                samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(iRow + 1)
                                            Else
                                                samRecord(10) = sFeeColumnName2 & ", Balance Sheet Account"
                                            End If
                                        End If
                                    Else
                                        alFASBErrors.Add(sbad & "Insufficient number of columns for requested Fees")
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                        ' Rebuilds the line from the columns, reflecting the shortened column A
                        ' and the cleared index 12.
                        sLine = Join(strarr, cmChar)

                        ' In multiple-record mode, field 45 encodes three fee groups separated by
                        ' smdiamond. Each group has the form "income smsquare expense smsquare P&L
                        ' smsquare balance sheet". Missing amounts default to 0.00 and missing
                        ' accounts to header names 3 to 8.
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                            If (bmVALREREL10ImportMultipleFees And BIsAFile) Then
                                samRecord(45) = ""
                                Try
                                    Dim s1 As String = "0.00"
                                    Dim s2 As String = "0.00"
                                    Dim s3 As String = smVALREREL10GeneralLedgerColumnHeaderNames(3)
                                    Dim s4 As String = smVALREREL10GeneralLedgerColumnHeaderNames(4)
                                    ' Group P is optional. If column P exists, columns through S
                                    ' (index 18) must exist too. The T and X groups are always
                                    ' required, through indices 22 and 26.
                                    If UBound(strarr) > 14 Then 'P et al.
                                        If UBound(strarr) > 17 Then 'R/S
                                            If Trim(strarr(15)) <> "" Then
                                                Try
                                                    s1 = Format(CType(strarr(15), Double), "#,##0.00")
                                                Catch ex As Exception
                                                    alFASBErrors.Add(sbad & "Invalid Column P fee: " & strarr(15))
                                                    Exit Sub
                                                End Try
                                            End If

                                            If Trim(strarr(16)) <> "" Then
                                                Try
                                                    s2 = Format(CType(strarr(16), Double), "#,##0.00")
                                                Catch ex As Exception
                                                    alFASBErrors.Add(sbad & "Invalid Column Q fee: " & strarr(16))
                                                    Exit Sub
                                                End Try
                                            End If

                                            If Trim(strarr(17)) <> "" Then
                                                s3 = strarr(17)
                                            End If
                                            If Trim(strarr(18)) <> "" Then
                                                s4 = strarr(18)
                                            End If
                                        Else
                                            alFASBErrors.Add(sbad & "Column P&Q fees require columns P, Q, R and S")
                                            Exit Sub
                                        End If
                                    End If
                                    samRecord(45) = s1 & smsquare & s2 & smsquare & s3 & smsquare & s4

                                    s1 = "0.00"
                                    s2 = "0.00"
                                    s3 = smVALREREL10GeneralLedgerColumnHeaderNames(5)
                                    s4 = smVALREREL10GeneralLedgerColumnHeaderNames(6)
                                    If UBound(strarr) > 21 Then 'T/U
                                        If Trim(strarr(19)) <> "" Then
                                            Try
                                                s1 = Format(CType(strarr(19), Double), "#,##0.00")
                                            Catch ex As Exception
                                                alFASBErrors.Add(sbad & "Invalid Column T fee: " & strarr(19))
                                                Exit Sub
                                            End Try
                                        End If

                                        If Trim(strarr(20)) <> "" Then
                                            Try
                                                s2 = Format(CType(strarr(20), Double), "#,##0.00")
                                            Catch ex As Exception
                                                alFASBErrors.Add(sbad & "Invalid Column U fee: " & strarr(20))
                                                Exit Sub
                                            End Try
                                        End If

                                        If Trim(strarr(21)) <> "" Then
                                            s3 = strarr(21)
                                        End If
                                        If Trim(strarr(22)) <> "" Then
                                            s4 = strarr(22)
                                        End If
                                    Else
                                        alFASBErrors.Add(sbad & "Column T&U fees require columns T, U, V and W")
                                        Exit Sub
                                    End If
                                    samRecord(45) &= smdiamond & s1 & smsquare & s2 & smsquare & s3 & smsquare & s4

                                    s1 = "0.00"
                                    s2 = "0.00"
                                    s3 = smVALREREL10GeneralLedgerColumnHeaderNames(7)
                                    s4 = smVALREREL10GeneralLedgerColumnHeaderNames(8)
                                    If UBound(strarr) > 25 Then 'X/Y
                                        If Trim(strarr(23)) <> "" Then
                                            Try
                                                s1 = Format(CType(strarr(23), Double), "#,##0.00")
                                            Catch ex As Exception
                                                alFASBErrors.Add(sbad & "Invalid Column X fee: " & strarr(23))
                                                Exit Sub
                                            End Try
                                        End If

                                        If Trim(strarr(24)) <> "" Then
                                            Try
                                                s2 = Format(CType(strarr(24), Double), "#,##0.00")
                                            Catch ex As Exception
                                                alFASBErrors.Add(sbad & "Invalid Column Y fee: " & strarr(24))
                                                Exit Sub
                                            End Try
                                        End If

                                        If Trim(strarr(25)) <> "" Then
                                            s3 = strarr(25)
                                        End If
                                        If Trim(strarr(26)) <> "" Then
                                            s4 = strarr(26)
                                        End If
                                    Else
                                        alFASBErrors.Add(sbad & "Column X&Y fees require columns X, Y, Z and AA")
                                        Exit Sub
                                    End If
                                    samRecord(45) &= smdiamond & s1 & smsquare & s2 & smsquare & s3 & smsquare & s4

                                Catch ex As Exception
                                    alFASBErrors.Add(sbad & "Insufficient number of columns for additional Fees - must be 4 columns for each fee")
                                    Exit Sub
                                End Try
                            End If 'Last Fee Fields
                        End If

                End Select

                ' Reached only when no check stopped the row. Messages logged without stopping may
                ' still be in alFASBErrors for this row.
                bUnpackedOkay = True

            End If

        End If

    End Sub

End Module
