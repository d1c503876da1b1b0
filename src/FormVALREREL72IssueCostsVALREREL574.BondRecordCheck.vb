' Reads one pasted import row, already split into columns on cmChar, and turns it into a packed
' record appended to almRecords, or into error text appended to sRTB2. GROUP and SUBGROUP rows
' stamp their name onto the most recent records. A D row opens a master debt record, and C and N
' rows are built on top of that master's packed copy, kept in sSamRecordIsDebtRecord. P and R rows
' add no record here; the D row's forward scan feeds them to ModVALRERELPar2. Because the master's
' dates, number and N count persist between calls in shared fields, rows must be passed in pasted
' order.
Partial Public Class FormVALREREL72IssueCostsVALREREL574
    Inherits MasterForm
    ''' <summary>
    ''' idorow indexes alPastedArray, is used for the forward P/R scan and appears in row labels,
    ''' and sRow is the raw row text. Returns True only when a record was appended to almRecords
    ''' with no validation error. Every early Exit Try returns False without writing an error, so
    ''' skipped rows leave no trace in sRTB2.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(ByVal idorow As Integer, ByVal sRow As String, iActualRow As Integer) As Boolean
        Dim bgood As Boolean = False
        Dim bNeedToDoData As Boolean = False
        Dim sError As String = ""
        Dim sGroupName As String = ""
        Dim sSubGroupName As String = ""
        ' These shared per-record values are zeroed on every call, so interest, OID, issue cost
        ' and worksheet details from the previous row cannot carry into this one.
        dMyCouponInterest = 0
        bmIncludeCalendarGraphInterest = False
        dOIDaccumulated = 0
        dOIDthisperiod = 0
        dIssueCostBalance = 0
        smRecalculatingCostBasisEIRerrormessage = ""
        sWorksheetName = ""
        sWorksheetRow = ""
        Dim sPart(2) As String
        Try
            ' With a limit of -1, Split returns every field. The array declared above is replaced
            ' by the result, so its size of 2 does not cap the column count.
            sPart = Split(sRow, cmChar, -1, CompareMethod.Text)
            ' The group and subgroup slots are blanked first so that a label applied to earlier
            ' records is not copied into this one.
            samRecord(41) = ""
            samRecord(75) = ""
            ' scode is only used to detect the GROUP and SUBGROUP prefixes below, so Excel
            ' characters are stripped and case is ignored for that test.
            Dim scode As String = UCase(modfunRemoveExcelCharacters(sPart(0)))
            ' A new D row closes the previous master. Its accumulated record totals
            ' (dRecordTotals(1, 0) > 0) are written out before the new master's fields are loaded.
            If almRecords.Count > 0 Then
                If UCase(Trim(sPart(0))) = "D" Then
                    If dRecordTotals(1, 0) > 0 Then
                        psubDoRecordTotals()
                    End If
                End If
            End If
            ' The length test protects Substring(0, 8), which would throw on a code shorter than
            ' eight characters.
            If Len(scode) > 7 Then
                If scode.Substring(0, 8) = "SUBGROUP" Then
                    If dRecordTotals(1, 0) > 0 Then
                        psubDoRecordTotals()
                    End If
                    ' The subgroup's record count is the sum of the four counters in column 0 of
                    ' dDebtTotals. That many of the most recent records receive the subgroup name,
                    ' so the label row follows the rows it names.
                    Dim iSubGroupCount As Integer = CInt(dDebtTotals(1, 0)) + CInt(dDebtTotals(2, 0)) + CInt(dDebtTotals(3, 0)) + CInt(dDebtTotals(4, 0))
                    If dGroupTotals(1, 0) > 0 Then
                        Try
                            ' Any failure while displaying subtotals is caught and dropped, so the
                            ' labelling below still runs.
                            PsubDisplaySUBGROUPTotals(sPart(0), sRow)
                        Catch ex As Exception
                            Dim sTrace As String = ex.ToString
                        End Try
                    End If
                    sSubGroupName = Trim(sPart(0))
                    bSUBGROUPRowsExist = True
                    If almRecords.Count > 0 Then
                        If iSubGroupCount > 0 Then
                            Try
                                Dim iLenRecordsNow As Integer = almRecords.Count - 1
                                ' Walks backwards from the last record, unpacking, setting
                                ' samRecord(75) and repacking each one. Example: with 5 records
                                ' and a count of 2, indexes 4 and 3 are labelled. If the count
                                ' exceeds the records, the negative index throws and is caught,
                                ' leaving the labels already written.
                                For i As Integer = 1 To iSubGroupCount
                                    modUnpack(almRecords(iLenRecordsNow))
                                    samRecord(75) = sSubGroupName
                                    almRecords(iLenRecordsNow) = modPack()
                                    iLenRecordsNow = iLenRecordsNow - 1
                                Next
                            Catch ex As Exception
                                Dim sTrace As String = ex.ToString
                            End Try
                        End If
                    End If
                End If
            End If
            ' A SUBGROUP code never matches here, because its first five characters are SUBGR, so
            ' the two label branches exclude each other.
            If Len(scode) > 4 Then
                If scode.Substring(0, 5) = "GROUP" Then
                    Dim iGroupCount As Integer = dGroupCount
                    ' When debts exist and subgroup rows have been seen, a nonzero dSubGroupCount
                    ' at a GROUP row raises bSUBGROUPsubtotalsAFTERaGroupError.
                    If dDebtCount > 0 Then
                        If bSUBGROUPRowsExist = True Then
                            If dSubGroupCount <> 0 Then
                                bSUBGROUPsubtotalsAFTERaGroupError = True
                            End If
                        End If
                    End If
                    If dRecordTotals(1, 0) > 0 Then
                        psubDoRecordTotals()
                    End If
                    ' Works like the subgroup count above, but sums the four counters of
                    ' dGroupTotals, and the name goes into samRecord(41) instead of samRecord(75).
                    Dim iDebtCount As Integer = CInt(dGroupTotals(1, 0)) + CInt(dGroupTotals(2, 0)) + CInt(dGroupTotals(3, 0)) + CInt(dGroupTotals(4, 0))
                    If dGroupTotals(1, 0) > 0 Then
                        Try
                            PsubDisplayGroupTotals(sPart(0), sRow)
                        Catch ex As Exception
                            Dim sTrace As String = ex.ToString
                        End Try
                    End If
                    sGroupName = Trim(sPart(0))
                    bGroupRowsExist = True
                    If almRecords.Count > 0 Then
                        If iDebtCount > 0 Then
                            Try
                                Dim iLenRecordsNow As Integer = almRecords.Count - 1
                                For i As Integer = 1 To iDebtCount
                                    modUnpack(almRecords(iLenRecordsNow))
                                    samRecord(41) = sGroupName
                                    almRecords(iLenRecordsNow) = modPack()
                                    iLenRecordsNow = iLenRecordsNow - 1
                                Next
                            Catch ex As Exception
                                Dim sTrace As String = ex.ToString
                            End Try
                        End If
                    End If
                End If
            End If
            ' Later steps read sPart up to index 13 without checks, so any row with fewer than 14
            ' fields stops here. GROUP and SUBGROUP rows normally end here after their labelling.
            If UBound(sPart) < 13 Then
                Exit Try
            End If
            ' A row made only of separators adds nothing and reports no error.
            If Trim(sRow.Replace(cmChar, "")) = "" Then
                Exit Try
            End If

            Dim bUseStraightLine As Boolean = False
            sMCPRCode = UCase(Trim(sPart(0)))
            moddata.samRecord(55) = ""
            moddata.saFName(55) = "SL or blank if not straight line"
            moddata.samRecord(53) = ""
            moddata.saFName(53) = "Original SL date for Sam(55) or blank"
            ' The global straight-line switch applies to every row. The S-suffixed codes below
            ' turn it on per row.
            If ModVALRERELPar2.bmUseStraightLineForAll = True Then
                bUseStraightLine = True
            End If
            ' Normalises the code. CS, NS and DS set straight line and drop the S, and DS also
            ' marks samRecord(55) directly. P and R pass only under an existing master, and any
            ' other code ends the row silently.
            Select Case sMCPRCode
                Case "D", "C", "N"
                Case "CS"
                    bUseStraightLine = True
                    sMCPRCode = "C"
                Case "NS"
                    bUseStraightLine = True
                    sMCPRCode = "N"
                Case "DS"
                    bUseStraightLine = True
                    sMCPRCode = "D"
                    samRecord(55) = "SL"
                Case "P", "R"
                    If bMasterRecordExists = True Then
                    Else
                        Exit Try
                    End If
                Case Else
                    Exit Try
            End Select
            ' A D row clears the previous master's state. Every other code that reaches this point
            ' needs bMasterRecordExists, which is set only when a D row is fully accepted.
            Select Case sMCPRCode
                Case "D"
                    bMasterRecordExists = False
                    sEarlyPayoffMasterMessage = ""
                    sEarlyPayoffMasterDate = ""
                    sMasterSamEarlyPayoffDate = ""
                    sMasterSamMaturityDate = ""
                Case Else
                    If bMasterRecordExists = True Then
                    Else
                        Exit Try
                    End If
            End Select
            ' Called for every row that reaches this point, before worksheet labels and fields are
            ' filled in.
            ModDocVALREREL.psubModDocUSCzeroSam()
            Dim sExcelWorksheetRow As String = ""
            ' In a multi-sheet import, the row's last field may hold a tag of the form EFN/sheet
            ' index/row. The sheet index selects an entry of alExcelFileNamesAndSheets, and the
            ' entry's second cmChar field is the sheet name. Example: a tag EFN/2/17 gives row
            ' "17" and the sheet name from entry 2. Any parse failure is swallowed, leaving the
            ' name blank.
            If moddata.bmOkayToImportMultipleWorksheets = True Then
                'wait to set these values until a valid call is made
                If moddata.alExcelFileNamesAndSheets.Count > 1 Then
                    Try
                        Dim iExcelSheetIndex As Integer = UBound(sPart)
                        If iExcelSheetIndex > 1 Then
                            Dim sExcelSheetArray() As String = Split(sPart(iExcelSheetIndex), "/", -1, CompareMethod.Text)
                            If sExcelSheetArray(0) = "EFN" Then
                                iExcelSheetIndex = sExcelSheetArray(1)
                                Dim iWorkSheetRowIndex As Integer = sExcelSheetArray(2)
                                sWorksheetRow = sExcelSheetArray(2)
                                sExcelSheetArray = Split(moddata.alExcelFileNamesAndSheets(iExcelSheetIndex), cmChar, -1, CompareMethod.Text)
                                sWorksheetName = sExcelSheetArray(1)
                            End If
                        End If
                    Catch ex As Exception
                        Dim sTrace As String = ex.ToString
                    End Try
                Else
                    ' With a single file entry, the row label is idorow with thousands separators,
                    ' for example 1234 becomes "1,234".
                    sWorksheetName = ""
                    sWorksheetRow = Format(idorow, "#,##0")
                End If
            End If
            ' sExcelWorksheetRow becomes, for example, "Sheet1 17" when a sheet is known,
            ' otherwise just the row number. It is stored in samRecord(52) for D, C and N rows.
            If sWorksheetName <> "" Then
                sExcelWorksheetRow = sWorksheetName & " " & sWorksheetRow
            Else
                sExcelWorksheetRow = idorow
            End If
            ' A blank column B description becomes "[Row 12]" for idorow 12, so every record has a
            ' non-empty description.
            If Trim(sPart(1)) = "" Then
                samRecord(30) = "[Row " & Format(idorow, "#0") & "]"
            Else
                samRecord(30) = moddata.modfunRemoveExcelCharacters(sPart(1))
            End If

            'reset variables each record
            samRecord(1) = "0.00000"
            samRecord(2) = "0.00"
            samRecord(16) = "0.00000"
            samRecord(15) = "0.00000"
            samRecord(18) = ""
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
            samRecord(9) = "None"
            samRecord(10) = "None"
            samRecord(13) = ""
            samRecord(24) = "0.00"
            samRecord(25) = "0.00"
            samRecord(26) = "0.00"
            samRecord(27) = "0.00"
            samRecord(28) = "0.00"
            samRecord(29) = "0.00"
            samRecord(31) = ""
            samRecord(32) = ""
            samRecord(33) = "0.00"
            samRecord(34) = "0.00000"
            samRecord(36) = "0.00"
            samRecord(37) = ""
            samRecord(38) = "0.00000"
            samRecord(39) = "0.00000"
            samRecord(40) = "0.00000"
            samRecord(41) = sImportHeader
            samRecord(42) = ""
            samRecord(43) = ""
            samRecord(44) = "100.00"
            samRecord(45) = "0.00"
            samRecord(46) = "0.00"
            samRecord(47) = "0.00"
            'Important: reset this each call.  Could mess up computing interest...
            samRecord(48) = "" 'GL Description
            samRecord(49) = "0.00"
            samRecord(50) = "0.00"
            samRecord(51) = ""
            samRecord(54) = "0.00"
            samRecord(51) = ""
            samRecord(56) = "" 'Accrue from date
            samRecord(57) = "" 'number
            samRecord(58) = "0.00"
            samRecord(59) = ""
            samRecord(60) = ""
            samRecord(61) = ""
            samRecord(62) = "0.00"
            samRecord(63) = "" 'any value = sale
            samRecord(66) = ""
            samRecord(67) = "0.00"
            samRecord(75) = ""
            ' Once the fields are reset, they are filled from the row according to its code.
            Select Case sMCPRCode
                Case "D"
                    bPRamountsHaveBeenCreatedForThisRecord = False
                    samRecord(51) = ""
                    ' A D record's type starts as Z. On a later pass, when P/R amounts were built
                    ' earlier, it reuses the value stored at iMasterRecordNumber in
                    ' alMasterRecordNumber, which D rows fill in order on the first pass.
                    samRecord(6) = "Z"
                    If bPRamountsHaveBeenCreated = True Then
                        If alMasterRecordNumber.Count > 0 Then
                            Try
                                samRecord(6) = alMasterRecordNumber(iMasterRecordNumber)
                            Catch ex As Exception
                                Dim sTrace As String = ex.ToString
                            End Try
                        End If
                    End If
                    samRecord(64) = sMCPRCode
                    samRecord(65) = samRecord(30)
                    samRecord(21) = "360"
                    samRecord(20) = "2"
                    ' samRecord(70) is set to almRecords.Count, the index this D record will take
                    ' when appended. C and N rows inherit it by unpacking the master, which lets
                    ' an N row find its master again.
                    samRecord(70) = almRecords.Count
                    samRecord(52) = sExcelWorksheetRow
                    saFName(52) = "Excel Row Number"
                Case "C", "N"
                    ' An N row has no begin date of its own; it always takes the master's begin
                    ' date.
                    If sMCPRCode = "N" Then
                        sPart(3) = sMasterSamBeginDate
                    End If
                    Dim sCleanDescription As String = samRecord(30)
                    ' modUnpack loads the master's packed fields (balance, rate, maturity,
                    ' samRecord(70) and others) as the base for a C or N row. The row's own
                    ' description is saved before and restored after, because unpacking overwrites
                    ' it.
                    modUnpack(sSamRecordIsDebtRecord)
                    samRecord(30) = sCleanDescription
                    samRecord(6) = "Z"
                    samRecord(64) = sMCPRCode
                    If Trim(sPart(7)) <> "" Then
                        samRecord(9) = Trim(sPart(7))
                    Else
                        samRecord(9) = "Code C GL Debit Account"
                    End If
                    If Trim(sPart(8)) <> "" Then
                        samRecord(10) = Trim(sPart(8))
                    Else
                        samRecord(10) = "Code C GL Debit Account"
                    End If
                    samRecord(52) = sExcelWorksheetRow
                Case "P", "R"
                    ' P and R rows stop here without adding a record. Their summary amounts are
                    ' set during the D row's forward scan further down.
                    Exit Try
                Case Else
                    Exit Try
            End Select
            Dim iUBound As Integer = UBound(sPart)
            Dim dDays As Double = 0
            ' Column G is the day basis. A blank, non-numeric or zero entry becomes 360, and only
            ' 360, 365 or 366 are accepted. For example, "365" stores "365", while "364" adds an
            ' error.
            Try
                dDays = CDbl(sPart(6))
                If dDays = 0 Then
                    dDays = 360
                End If
            Catch ex As Exception
                dDays = 360
            End Try
            Select Case dDays
                Case 360, 365, 366
                    samRecord(21) = Format(dDays, "#0")
                Case Else
                    sError = sError & "Invalid Days/Basis:" & sPart(6) & moddata.smFeed
            End Select
            Dim dIR As Double = 0
            Dim mymsg As String = "Invalid "
            Dim mymsg2 As String = ""
            ' ModDataTestImportDate reports failure through moddata.imError rather than by
            ' throwing. The code is copied for the message and reset to 0, so the next date test
            ' does not inherit it.
            If Trim(sPart(3)) <> "" Then
                samRecord(3) = ModDataTestImportDate(Trim(sPart(3)))

                If moddata.imError <> 0 Then
                    Dim w As Integer = moddata.imError
                    moddata.imError = 0

                    sError = sError & mymsg & " Column D Date: " & modErrorMessage(w) & moddata.smFeed
                    moddata.imError = 0
                End If
            Else
                sError = sError & mymsg & " Column D Begin Date must contain a date." & moddata.smFeed
            End If
            ' samRecord(73) keeps the begin date as read, before any action date or payoff shift.
            ' For D rows samRecord(74) gets the same value, so C and N rows see the master's begin
            ' date in samRecord(74) after unpacking.
            samRecord(73) = samRecord(3)
            If samRecord(64) = "D" Then
                samRecord(74) = samRecord(73)
            End If
            Dim dOriginalBalance As Double = 0
            Try
                ' A non-numeric column C throws and is caught at the end of this block as "Invalid
                ' column C".
                dOriginalBalance = CDbl(Trim(sPart(2)))
                If sMCPRCode = "C" Then
                    If dOriginalBalance > 0 Then
                        ' A positive C amount dated in a later month than the master's begin
                        ' rebuilds the master's balance and rate as of the C row's date. Column E,
                        ' if it holds a valid date, replaces that date, so the write-off is
                        ' measured against the balance then outstanding.
                        If modDateYYMM(samRecord(3)) > modDateYYMM(samRecord(74)) Then
                            'any write off date that changes the amortization comes through here
                            'to calculate the balance and rate on the new write off date
                            Try
                                Dim sNewBalanceDate As String = samRecord(3)
                                Dim bAlternativeDateIsInvalid As Boolean = False
                                'Action Date (if valid will replace sNewBalanceDate)
                                If Trim(sPart(4)) <> "" Then
                                    sNewBalanceDate = ModDataTestImportDate(Trim(sPart(4)))
                                    If moddata.imError <> 0 Then
                                        bAlternativeDateIsInvalid = True
                                        Dim w As Integer = moddata.imError
                                        moddata.imError = 0
                                        moddata.imError = 0
                                    End If
                                End If
                                If bAlternativeDateIsInvalid = False Then
                                    ' The value modCalcTime returns between the master's begin
                                    ' date and the new date, less one, is the last row of
                                    ' dMasterArrayChanges applied. If it is not above zero, the
                                    ' master's figures are left as unpacked.
                                    Dim iActionDateToUse As Long = modCalcTime(modGetDate(sMasterSamBeginDate, True), modGetDate(sNewBalanceDate, True), 1)
                                    iActionDateToUse = iActionDateToUse - 1
                                    If iActionDateToUse > 0 Then
                                        Dim dOriginalBalance2 As Double = samRecord(2)
                                        Dim dNewRate As Double = samRecord(40)
                                        Dim iCounter As Integer = 0
                                        UBound(dMasterArrayChanges)
                                        ' Applies each flagged change in order. When column 1 is
                                        ' 1, column 2 becomes the rate; when column 3 is 1, column
                                        ' 4 is subtracted from the balance. Example: a
                                        ' 1,000,000.00 balance with one flagged 100,000.00 paydown
                                        ' becomes 900,000.00.
                                        For iCounter = 0 To iActionDateToUse
                                            If dMasterArrayChanges(iCounter, 1) = 1 Then
                                                dNewRate = dMasterArrayChanges(iCounter, 2)
                                            End If
                                            If dMasterArrayChanges(iCounter, 3) = 1 Then
                                                dOriginalBalance2 = dOriginalBalance2 - dMasterArrayChanges(iCounter, 4)
                                            End If
                                        Next
                                        'apply rate changes and paydowns for writing off on early payoff date
                                        iCounter = iActionDateToUse + 2
                                        Dim iMonth As Integer = CInt(sNewBalanceDate.Substring(3, 2))
                                        ' The lookup key is the master's samRecord(70) without a
                                        ' trailing "*", then smdot, then characters 6–9 and 0–1 of
                                        ' the new date. This matches the keys in the paydown and
                                        ' rate-change lists searched below.
                                        Dim smK As String = samRecord(70)
                                        If smK.Substring(Len(smK) - 1, 1) = "*" Then
                                            smK = smK.Replace(smK.Substring(Len(smK) - 1, 1), "")
                                        End If
                                        smK = smK & smdot & sNewBalanceDate.Substring(6, 4) & sNewBalanceDate.Substring(0, 2)
                                        'first paydowns
                                        If alFASBLoanPaydownNumbers.Count > 0 Then
                                            Dim iFound As Integer = alFASBLoanPaydownNumbers.IndexOf(smK)
                                            If iFound >= 0 Then
                                                Dim sPayDownPart() As String = Split(alFASBLoanPaydownAmounts(iFound), smdot, -1, CompareMethod.Text)
                                                If InStr(sPayDownPart(0), "@EOM") <= 0 Then
                                                    Dim iPaydownMonth As Integer = CInt(sPayDownPart(1).Substring(3, 2))
                                                    If iPaydownMonth <= iMonth Then
                                                        If iPaydownMonth < iMonth Then
                                                            dOriginalBalance2 = dOriginalBalance2 - sPayDownPart(2)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' The second paydown list is checked the same way. A match
                                        ' in both lists reduces the balance twice.
                                        If alFASBUSCPar2PaydownNumbers.Count > 0 Then
                                            Dim iFound As Integer = alFASBUSCPar2PaydownNumbers.IndexOf(smK)
                                            If iFound >= 0 Then
                                                Dim sPayDownPart() As String = Split(alFASBUSCPar2PaydownAmounts(iFound), smdot, -1, CompareMethod.Text)
                                                If InStr(sPayDownPart(0), "@EOM") <= 0 Then
                                                    Dim iPaydownMonth As Integer = CInt(sPayDownPart(1).Substring(3, 2))
                                                    If iPaydownMonth <= iMonth Then
                                                        If iPaydownMonth < iMonth Then
                                                            dOriginalBalance2 = dOriginalBalance2 - sPayDownPart(2)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        Dim iFoundThisMonth As Integer = 0
                                        'now rate changes
                                        If alFASBLoanRateChangeNumbers.Count > 0 Then
                                            Dim iFound As Integer = alFASBLoanRateChangeNumbers.IndexOf(smK)
                                            If iFound >= 0 Then
                                                Dim sPayDownPart() As String = Split(alFASBLoanRateChangeRates(iFound), smdot, -1, CompareMethod.Text)
                                                If InStr(sPayDownPart(0), "@EOM") <= 0 Then
                                                    Dim iPaydownMonth As Integer = CInt(sPayDownPart(1).Substring(3, 2))
                                                    If iPaydownMonth <= iMonth Then
                                                        If iPaydownMonth < iMonth Then
                                                            iFoundThisMonth = iPaydownMonth
                                                            dNewRate = sPayDownPart(2)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' A USCPar2 rate change overrides the loan one only if no
                                        ' loan change was taken or its month is later, so the
                                        ' latest qualifying change wins.
                                        If alFASBUSCPar2RateChangeNumbers.Count > 0 Then
                                            Dim iFound As Integer = alFASBUSCPar2RateChangeNumbers.IndexOf(smK)
                                            If iFound >= 0 Then
                                                Dim sPayDownPart() As String = Split(alFASBUSCPar2RateChangeRates(iFound), smdot, -1, CompareMethod.Text)
                                                If InStr(sPayDownPart(0), "@EOM") <= 0 Then
                                                    Dim iPaydownMonth As Integer = CInt(sPayDownPart(1).Substring(3, 2))
                                                    If iPaydownMonth <= iMonth Then
                                                        If iPaydownMonth < iMonth Then
                                                            If iFoundThisMonth = 0 Then
                                                                dNewRate = sPayDownPart(2)
                                                            Else
                                                                If iPaydownMonth > iFoundThisMonth Then
                                                                    dNewRate = sPayDownPart(2)
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ' The rebuilt figures go into the same balance slots (2,
                                        ' 29, 33, 27) and rate slots (1, 16, 40) that a D row
                                        ' fills from columns C and F. The price is reset to 100.
                                        samRecord(2) = Format(dOriginalBalance2, "#,##0.00")
                                        samRecord(29) = samRecord(2)
                                        samRecord(33) = samRecord(29)
                                        samRecord(27) = samRecord(29)
                                        samRecord(28) = "100.00000"
                                        samRecord(1) = Format(dNewRate, "#0.00000")
                                        samRecord(16) = samRecord(1)
                                        samRecord(40) = samRecord(1)
                                    End If
                                End If
                            Catch ex As Exception
                                Dim sTrace As String = ex.ToString
                            End Try
                        End If
                    End If
                End If
            Catch ex As Exception
                sError = sError & "Invalid column C " & sPart(2) & moddata.smFeed
            End Try
            ' The amount is checked only when no earlier error exists, and a zero amount in column
            ' C is always an error.
            If sError = "" Then
                If dOriginalBalance <> 0 Then
                    Select Case sMCPRCode
                        Case "D"
                            If dOriginalBalance > 0 Then
                                ' When bShortFile is set, a D amount outside 10,000,000.00 to
                                ' 15,000,000.00 is rejected. Exit Select then skips the rate and
                                ' maturity checks for this row.
                                If bShortFile AndAlso (dOriginalBalance < 10000000 Or dOriginalBalance > 15000000) Then
                                    sError = sError & "For the Demo, " & sDebt & " amount must fall within range of 10,000,000.00 and 15,000,000.00" & moddata.smFeed
                                    Exit Select
                                End If
                                samRecord(2) = Format(dOriginalBalance, "#,##0.00")
                                samRecord(29) = samRecord(2)
                                samRecord(33) = samRecord(29)
                                samRecord(27) = samRecord(29)
                                samRecord(28) = "100.00000"
                            Else
                                sError = sError & mymsg & sDebt & " amount must be greater than zero" & sPart(2) & moddata.smFeed
                            End If
                            Try
                                ' A "%" sign is allowed, so "5.25%" gives 5.25 and is stored as
                                ' "5.25000". When parsing fails, dIR stays 0, so "0.00000" is
                                ' still written alongside the error.
                                dIR = CDbl(Trim(sPart(5)).Replace("%", ""))
                            Catch ex As Exception
                                sError = sError & mymsg & " Invalid Interest rate " & sPart(5) & moddata.smFeed
                            End Try
                            If dIR >= 0 Then
                                samRecord(1) = Format(dIR, "#0.00000")
                                samRecord(16) = samRecord(1)
                                samRecord(40) = samRecord(1)
                            Else
                                sError = sError & " Interest rate must be greater than or equal to zero" & sPart(5) & moddata.smFeed
                            End If
                            If Trim(sPart(4)) <> "" Then
                                samRecord(22) = ModDataTestImportDate(Trim(sPart(4)))
                                If moddata.imError <> 0 Then
                                    Dim w As Integer = moddata.imError
                                    moddata.imError = 0
                                    sError = sError & mymsg & " Maturity Date: " & modErrorMessage(w) & moddata.smFeed
                                    moddata.imError = 0
                                End If
                                ' Maturity must fall in a strictly later month than the begin
                                ' date; the same month is rejected.
                                If modDateYYMM(samRecord(22)) > modDateYYMM(samRecord(3)) Then
                                Else
                                    sError = sError & " Maturity Date " & ShowAnyDate(samRecord(22)) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & moddata.smFeed
                                End If
                            Else
                                sError = sError & mymsg & " Column E Maturity Date must contain a date." & moddata.smFeed
                            End If
                        Case "C", "N"
                            ' Compares a C or N row's begin date with the master's through
                            ' modDateYYYY. The action-date checks further down compare through
                            ' modDateYYMM.
                            If modDateYYYY(samRecord(3)) < modDateYYYY(sMasterSamBeginDate) Then
                                sError = sError & " Column D Begin Date can not be earlier than " & sDebt & " Record Begin Date." & moddata.smFeed
                            End If
                            ' A C row that starts in or after the master's early payoff month is
                            ' moved to that payoff date. This happens only when the payoff is no
                            ' later than sParAmortizeThruDate, and the move is flagged in
                            ' bSomeRecordsHadEarlyPayoffDateChanged.
                            If samRecord(64) = "C" AndAlso sError = "" AndAlso sMasterSamEarlyPayoffDate <> "" AndAlso (modDateYYMM(samRecord(3)) >= modDateYYMM(sMasterSamEarlyPayoffDate) And modDateYYMM(sMasterSamEarlyPayoffDate) <= modDateYYMM(sParAmortizeThruDate)) Then
                                samRecord(3) = sMasterSamEarlyPayoffDate
                                bSomeRecordsHadEarlyPayoffDateChanged = True
                            End If
                            If samRecord(64) = "N" Then
                                ' Column N is cleared for N rows so they never read an early
                                ' payoff of their own. dRunningNcount is reset to 0 by each
                                ' accepted D row, so a second N under one master is an error.
                                sPart(13) = ""
                                dRunningNcount += 1
                                If dRunningNcount > 1 Then
                                    sError = sError & " A " & sDebt & " record can have only one ""N"" record for a Premium or Discount""" & moddata.smFeed
                                End If
                                If dOriginalBalance <> 0 Then
                                    dOriginalBalance *= -1
                                End If
                                ' An N row with anything in column E is an error. Otherwise the
                                ' import is flagged as containing a premium or discount.
                                If Trim(sPart(4)) <> "" Then
                                    sError = sError & " An ""N"" record can not have an Action Date or other value in that column: " & Trim(sPart(4)) & moddata.smFeed
                                Else
                                    bImportFileHadPremiumsOrDiscounts = True
                                End If
                            End If
                            ' Example with a master balance of 1,000,000.00. C amount 50,000.00
                            ' gives samRecord(5) 50,000.00, samRecord(29) 1,050,000.00 and a price
                            ' of 105.00000 (percent of par, as the rate calculation reads it). C
                            ' amount -50,000.00 gives samRecord(4) 50,000.00, samRecord(29)
                            ' 950,000.00 and a price of 95.00000. An N amount has its sign flipped
                            ' first, so its samRecord(6) type is swapped back.
                            If dOriginalBalance > 0 Then
                                samRecord(14) = "1"
                                samRecord(4) = "0.00"
                                samRecord(5) = Format(dOriginalBalance, "#,##0.00")
                                samRecord(29) = Format(CDbl(samRecord(2)) + dOriginalBalance, "#,##0.00")
                                samRecord(33) = samRecord(29)
                                samRecord(8) = samRecord(5)
                                samRecord(6) = "P"
                                If samRecord(64) = "N" Then
                                    samRecord(6) = "D"
                                End If
                                samRecord(27) = samRecord(29)
                            Else
                                If dOriginalBalance < 0 Then
                                    dOriginalBalance *= -1
                                End If
                                samRecord(14) = "1"
                                samRecord(4) = Format(dOriginalBalance, "#,##0.00")
                                samRecord(5) = "0.00"
                                samRecord(29) = Format(CDbl(samRecord(2)) - dOriginalBalance, "#,##0.00")
                                samRecord(33) = samRecord(29)
                                samRecord(8) = samRecord(4)
                                samRecord(6) = "D"
                                If samRecord(64) = "N" Then
                                    samRecord(6) = "P"
                                End If
                                samRecord(27) = samRecord(29)
                            End If
                            ' The price is the adjusted balance as a percent of the master balance
                            ' in samRecord(2). samRecord(2) is either the unpacked master balance
                            ' or the balance rebuilt above.
                            samRecord(28) = Format(CDbl(samRecord(29)) / CDbl(samRecord(2)) * 100, "#0.00000")
                            ' C and N rows take the master's rate, as unpacked or rebuilt above.
                            dIR = CDbl(samRecord(1))
                    End Select
                Else
                    sError = sError & "Invalid column C amount.  Can not be zero " & sPart(2) & moddata.smFeed
                End If
            End If
            ' "*" is refused in descriptions because closed-out records get "* " and a reason
            ' appended to samRecord(30) further down.
            If InStr(Trim(sPart(1)), "*") > 0 Then
                sError = sError & "An * is reserved for the system and not allowed in Column B description: " & Trim(sPart(1)) & moddata.smFeed
            End If
            If sError = "" Then
                Dim sActionDate As String = ""
                If sMCPRCode = "C" Then
                    If Trim(sPart(9)) = "JUNNK%^&F!" Then
                        sActionDate = ModDataTestImportDate(Trim(sPart(9)))
                        If moddata.imError <> 0 Then
                            Dim w As Integer = moddata.imError
                            moddata.imError = 0
                            sError = sError & mymsg & " Column J Earlier Maturity date: " & modErrorMessage(w) & moddata.smFeed
                            moddata.imError = 0
                            sActionDate = ""
                        End If
                        If sActionDate <> "" AndAlso modDateYYMM(sActionDate) < modDateYYMM(samRecord(3)) Then
                            sError = sError & mymsg & " Column J Earlier Maturity date must be equal or greater than Begin Date month." & moddata.smFeed
                            sActionDate = ""
                        End If
                    End If
                    sActionDate = ""
                    samRecord(51) = ""
                    ' Column E is an action date for C rows. If valid, it replaces the begin date
                    ' and is also kept in samRecord(51).
                    If Trim(sPart(4)) <> "" Then
                        sActionDate = ModDataTestImportDate(Trim(sPart(4)))
                        If moddata.imError <> 0 Then
                            Dim w As Integer = moddata.imError
                            moddata.imError = 0
                            sError = sError & mymsg & " Column E Action Date: " & modErrorMessage(w) & moddata.smFeed
                            moddata.imError = 0
                            sActionDate = ""
                        End If
                    End If
                    If sActionDate <> "" Then
                        ' An action date in or after the master's early payoff month is pulled
                        ' back to that payoff date, when the payoff is no later than
                        ' sParAmortizeThruDate.
                        If sMasterSamEarlyPayoffDate <> "" AndAlso (modDateYYMM(sActionDate) >= modDateYYMM(sMasterSamEarlyPayoffDate) And modDateYYMM(sMasterSamEarlyPayoffDate) <= modDateYYMM(sParAmortizeThruDate)) Then
                            samRecord(51) = sMasterSamEarlyPayoffDate
                            sActionDate = sMasterSamEarlyPayoffDate
                            bSomeRecordsHadEarlyPayoffDateChanged = True
                        End If
                        ' The action date must fall in a month on or after the begin month.
                        ' samRecord(3) here may already have been moved to the master's payoff
                        ' date.
                        If modDateYYMM(sActionDate) < modDateYYMM(samRecord(3)) Then
                            sError = sError & mymsg & " Column E Action Date must be equal or greater than Begin Date month." & moddata.smFeed
                            sActionDate = ""
                        End If
                    End If
                    ' samRecord(22) holds the master's maturity, from the unpacked master, so a C
                    ' row's action cannot fall in a later month than the master matures.
                    If sActionDate <> "" AndAlso modDateYYMM(sActionDate) > modDateYYMM(samRecord(22)) Then
                        sError = sError & mymsg & " Column E Action Date must be less than Maturity Date month or Early Maturity Date (if used)." & moddata.smFeed
                        sActionDate = ""
                    End If
                    ' An action month after the master's early payoff is refused, because the item
                    ' would start amortising after the master has closed.
                    If sActionDate <> "" AndAlso sMasterSamEarlyPayoffDate <> "" AndAlso modDateYYMM(sActionDate) > modDateYYMM(sMasterSamEarlyPayoffDate) Then
                        sError = sError & mymsg & " Column E Action Date must be less than " & sDebt & " Early Payoff Date or item will never amortize." & moddata.smFeed
                        sActionDate = ""
                    End If
                    If sActionDate <> "" Then
                        samRecord(3) = sActionDate
                        samRecord(51) = sActionDate
                    End If
                End If
            End If
            ' Column N is an early payoff for D rows and a write-off date for C rows. Only the
            ' label changes, so messages name the right meaning.
            Dim sEarlyPayoffDate As String = ""
            If samRecord(64) = "D" Or samRecord(64) = "C" Then
                sEarlyPayoffDate = Trim(sPart(13))
                Dim sColumnNLabel As String = " Column N Early Payoff Date: "
                If samRecord(64) = "C" Then
                    sColumnNLabel = " Column N Write Off Date: "
                End If
                Try
                    If Trim(sPart(13)) <> "" Then
                        sEarlyPayoffDate = ModDataTestImportDate(Trim(sPart(13)))
                        If moddata.imError <> 0 Then
                            Dim w As Integer = moddata.imError
                            moddata.imError = 0
                            sError = sError & mymsg & sColumnNLabel & modErrorMessage(w) & moddata.smFeed
                            moddata.imError = 0
                            sEarlyPayoffDate = ""
                        ElseIf modDateYYYY(sEarlyPayoffDate) < modDateYYYY(samRecord(3)) Then
                            sError = sError & mymsg & sColumnNLabel & ShowAnyDate(sEarlyPayoffDate) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & moddata.smFeed
                            moddata.imError = 0
                            sEarlyPayoffDate = ""
                        ElseIf modDateYYYY(sEarlyPayoffDate) >= modDateYYYY(samRecord(22)) Then
                            sError = sError & mymsg & sColumnNLabel & ShowAnyDate(sEarlyPayoffDate) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(22)) & moddata.smFeed
                            moddata.imError = 0
                            sEarlyPayoffDate = ""
                        End If
                    End If
                    If sEarlyPayoffDate <> "" Then
                        ' A payoff in a later month than sCalcDate has not happened as of the
                        ' calculation, so it is dropped and the record stays open.
                        If modDateYYMM(sEarlyPayoffDate) > modDateYYMM(sCalcDate) Then
                            sEarlyPayoffDate = ""
                        End If
                        If samRecord(64) = "D" Then
                            ' For a D row the payoff becomes the master's. Its date and the
                            ' message built from sDebt are later used to label C and N close-outs.
                            samRecord(31) = sEarlyPayoffDate
                            If sEarlyPayoffDate <> "" Then
                                sEarlyPayoffMasterMessage = sDebt & " paid off"
                                sEarlyPayoffMasterDate = sEarlyPayoffDate
                            End If
                        End If
                        If samRecord(64) = "C" Then
                            ' After unpacking, a C row's samRecord(31) holds the master's payoff.
                            ' A blank column N inherits it, and a later write-off is replaced by
                            ' it, so the earlier date always wins.
                            If samRecord(31) <> "" Then
                                If sEarlyPayoffDate = "" Then
                                    sEarlyPayoffDate = samRecord(31)
                                ElseIf modDateYYYY(sEarlyPayoffDate) > modDateYYYY(samRecord(31)) Then
                                    sEarlyPayoffDate = samRecord(31)
                                End If
                            End If
                            samRecord(31) = sEarlyPayoffDate
                        End If
                    End If
                Catch ex As Exception
                    sError = sError & mymsg & sColumnNLabel & sPart(13) & moddata.smFeed
                    sEarlyPayoffDate = ""
                End Try
            End If
            ' C and N rows that reach or pass the master's early payoff month are snapped to it,
            ' so they close together with the master. This applies only when that payoff is no
            ' later than sParAmortizeThruDate.
            If sMasterSamEarlyPayoffDate <> "" AndAlso sMCPRCode <> "D" Then
                If modDateYYMM(samRecord(31)) >= modDateYYMM(sMasterSamEarlyPayoffDate) And modDateYYMM(sMasterSamEarlyPayoffDate) <= modDateYYMM(sParAmortizeThruDate) Then
                    samRecord(31) = sMasterSamEarlyPayoffDate
                    sEarlyPayoffDate = sMasterSamEarlyPayoffDate
                End If
                If sMCPRCode = "C" AndAlso (modDateYYMM(samRecord(3)) >= modDateYYMM(sMasterSamEarlyPayoffDate) And modDateYYMM(sMasterSamEarlyPayoffDate) <= modDateYYMM(sParAmortizeThruDate)) Then
                    samRecord(3) = sMasterSamEarlyPayoffDate
                    bSomeRecordsHadEarlyPayoffDateChanged = True
                    sEarlyPayoffDate = sMasterSamEarlyPayoffDate
                End If
            End If
            If samRecord(64) = "C" Or samRecord(64) = "N" Then
                ' Column J is an earlier maturity for C and N rows. A valid date replaces
                ' samRecord(22); that replaced maturity is what the close-out check further down
                ' compares with sCalcDate.
                sEarlyPayoffDate = samRecord(31)
                If samRecord(64) = "C" Or samRecord(64) = "N" Then
                    Try
                        Dim sEarlierMaturityDate As String = ""
                        If Trim(sPart(9)) <> "" Then
                            sEarlierMaturityDate = ModDataTestImportDate(Trim(sPart(9)))
                            If moddata.imError <> 0 Then
                                Dim w As Integer = moddata.imError
                                moddata.imError = 0
                                sError = sError & mymsg & " Column J Earlier Maturity date: " & modErrorMessage(w) & moddata.smFeed
                                moddata.imError = 0
                                sEarlierMaturityDate = ""
                            ElseIf modDateYYYY(sEarlierMaturityDate) < modDateYYYY(samRecord(3)) Then
                                sError = sError & " Column J Earlier Maturity date: " & ShowAnyDate(sEarlierMaturityDate) & " must be later than Begin or Action Date." & moddata.smFeed
                                moddata.imError = 0
                                sEarlierMaturityDate = ""
                            ElseIf modDateYYYY(sEarlierMaturityDate) >= modDateYYYY(samRecord(22)) Then
                                sError = sError & mymsg & " Column J Earlier Maturity date: " & ShowAnyDate(sEarlierMaturityDate) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(22)) & moddata.smFeed
                                moddata.imError = 0
                                sEarlierMaturityDate = ""
                            End If
                            If sEarlierMaturityDate <> "" Then
                                samRecord(22) = sEarlierMaturityDate
                                ' If the new maturity falls on or before the payoff date, or has
                                ' already been reached as of sCalcDate, the payoff is cleared.
                                ' mymsg2 then forces a close-out labelled "Earlier Maturity Date".
                                If sEarlyPayoffDate <> "" Then
                                    If modDateYYYY(samRecord(22)) <= modDateYYYY(sEarlyPayoffDate) Then
                                        sEarlyPayoffDate = ""
                                        mymsg2 = "Earlier Maturity Date"
                                    End If
                                ElseIf samRecord(22).Substring(3, 2) = "01" Then
                                    If modCalcTime(modGetDate(sCalcDate, True), modGetDate(samRecord(22), True), 1) = 1 Then
                                        sEarlyPayoffDate = ""
                                        mymsg2 = "Earlier Maturity Date"
                                    End If
                                ElseIf modDateYYMM(samRecord(22)) <= modDateYYMM(sCalcDate) Then
                                    sEarlyPayoffDate = ""
                                    mymsg2 = "Earlier Maturity Date"
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        sError = sError & mymsg & " Invalid Early Maturity date: " & sPart(9) & moddata.smFeed
                    End Try
                End If
            End If
            ' These fixed labels are the last two of the five smdot-separated fields written to
            ' samRecord(13).
            Dim sParDebit As String = "ParDebit"
            Dim sParCredit As String = "ParCredit"
            Dim sCouponDate As String = samRecord(3)
            If sError = "" Then
                Dim sCouponFrequency As String = ""
                sCouponDate = samRecord(3)
                sParDebit = "ParDebit"
                sParCredit = "ParCredit"
                If sMCPRCode = "D" Then
                    ' For D rows, column J is the first coupon date and column K a frequency code.
                    ' The stored value is 12 divided by the code: 1→12, 2→6, 3→4, 4→3, 6→2, 12→1.
                    ' A blank date or a code of 0 means no coupons.
                    sCouponDate = Trim(sPart(9))
                    If sCouponDate = "" Then
                        sCouponFrequency = "0"
                    End If
                    If sCouponDate <> "" Then
                        sCouponFrequency = ""
                        Select Case Trim(sPart(10))
                            Case "0"
                                sCouponFrequency = "0"
                            Case "1"
                                sCouponFrequency = "12"
                            Case "2"
                                sCouponFrequency = "6"
                            Case "3"
                                sCouponFrequency = "4"
                            Case "4"
                                sCouponFrequency = "3"
                            Case "6"
                                sCouponFrequency = "2"
                            Case "12"
                                sCouponFrequency = "1"
                            Case Else
                                sError = sError & "InvalidCoupon Payment Frequency of 0,1,2,3,4,6,12.  Value= " & sPart(10) & moddata.smFeed
                        End Select
                        If sCouponFrequency = "0" Then
                            sCouponDate = ""
                        End If
                    End If
                End If
                If sMCPRCode = "D" Then
                    If sError = "" Then
                        If sCouponDate <> "" Then
                            ' A trailing "S" on the coupon date sets samRecord(63) before the date
                            ' is parsed without it.
                            If Len(sCouponDate) > 2 AndAlso sCouponDate.Substring(Len(sCouponDate) - 1, 1) = "S" Then
                                samRecord(63) = "S"
                                sCouponDate = Trim(sCouponDate.Replace("S", ""))
                            End If
                            sCouponDate = ModDataTestImportDate(sCouponDate)
                            If moddata.imError <> 0 Then
                                Dim w As Integer = moddata.imError
                                moddata.imError = 0
                                sError = sError & "Invalid Coupon Payment Date: " & sPart(9) & moddata.smFeed & "   " & modErrorMessage(w) & moddata.smFeed
                                moddata.imError = 0
                            Else
                                If sCouponFrequency = "0" Then
                                    If modDateYYYY(sCouponDate) < modDateYYYY(samRecord(3)) Then
                                        sError = sError & "Coupon Frequency = 0.  Coupon Payment Date: " & sPart(9) & " is an Accrue from date and must be equal to or later than Begin Date of " & sPart(3) & "." & moddata.smFeed
                                    End If
                                Else
                                    ' With coupons, the first coupon must fall after the begin
                                    ' date, compared through modDateYYYY.
                                    If modDateYYYY(sCouponDate) <= modDateYYYY(samRecord(3)) Then
                                        sError = sError & "Column J Coupon Payment Date: " & sPart(9) & " must be later than Begin Date of " & sPart(3) & moddata.smFeed
                                    End If
                                    ' pfunCheckFutureCouponDueDates runs only when the coupon
                                    ' date's characters at positions 3–4 compare above "28" as
                                    ' text. Any message it returns becomes an error.
                                    If sError = "" AndAlso sCouponDate.Substring(3, 2) > "28" Then
                                        Dim sCouponCheck As String = ModFASBConvertibleCostBasis.pfunCheckFutureCouponDueDates(sCouponDate, sCouponFrequency)
                                        If sCouponCheck <> "" Then
                                            sError = sError & "Column J Coupon Payment Date: " & sPart(9) & ".  " & sCouponCheck
                                        End If
                                    End If
                                End If
                                If sError = "" Then
                                    If sCouponFrequency <> "" Then
                                        ' For a valid coupon the payoff, frequency and first
                                        ' coupon date are stored. The coupon date passed on to
                                        ' samRecord(13) is then replaced with the value returned
                                        ' by the reporting function for sParAmortizeThruDate.
                                        samRecord(31) = sEarlyPayoffDate
                                        samRecord(57) = sCouponFrequency
                                        samRecord(56) = sCouponDate
                                        sCouponDate = ModReporting.pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(sParAmortizeThruDate)
                                    Else
                                        samRecord(61) = samRecord(22)
                                    End If
                                End If
                            End If
                        Else
                            sCouponFrequency = "0"
                        End If
                    End If
                    samRecord(57) = sCouponFrequency
                End If
                If sError = "" Then
                    ' Straight line marks samRecord(55) with "SL" and samRecord(53) with the begin
                    ' date. The begin date is taken after any action-date or payoff shift.
                    If bUseStraightLine Then
                        samRecord(55) = "SL"
                        samRecord(53) = samRecord(3)
                    End If
                    ' A result below -9999 from the rate calculation means it failed. Any message
                    ' the calculation left in smRecalculatingCostBasisEIRerrormessage is moved
                    ' into sError and cleared, so it does not attach to the next row.
                    dEIR = ModFASBbondAmortize.modfunFASBBondCalculateRate()
                    If dEIR < -9999 Then
                        sError = sError & "Effective interest rate could not be calculated" & moddata.smFeed
                    Else
                        samRecord(16) = Format(dEIR, "#0.00000")
                        samRecord(34) = samRecord(16)
                    End If
                    If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                        sError &= smRecalculatingCostBasisEIRerrormessage
                        smRecalculatingCostBasisEIRerrormessage = ""
                    End If
                End If
                If sError = "" Then
                    Dim sInterestExpenseGL As String = "Interest Expense GL Debit"
                    Dim sInterestPayableGL As String = "Interest Payable GL Credit"
                    If sMCPRCode = "D" Then
                        ' For D rows, column H fills samRecord(10) and samRecord(48), and columns
                        ' L and M override the interest expense and payable account labels.
                        samRecord(9) = ""
                        samRecord(10) = "Code D column H account is blank"
                        If Trim(sPart(7)) <> "" Then
                            samRecord(10) = Trim(sPart(7))
                            samRecord(48) = samRecord(10)
                        End If
                        If Trim(sPart(11)) <> "" Then
                            sInterestExpenseGL = Trim(sPart(11))
                        End If
                        If Trim(sPart(12)) <> "" Then
                            sInterestPayableGL = Trim(sPart(12))
                        End If
                    End If
                    ' samRecord(13) holds, in order: coupon date, interest expense GL, interest
                    ' payable GL, par debit, par credit.
                    samRecord(13) = sCouponDate & smdot & sInterestExpenseGL & smdot & sInterestPayableGL & smdot & sParDebit & smdot & sParCredit
                    If samRecord(64) = "N" Then
                        ' An N row always takes the master's early payoff date, so the premium or
                        ' discount closes with the master.
                        sEarlyPayoffDate = sMasterSamEarlyPayoffDate
                        If sMasterSamEarlyPayoffDate <> "" Then
                            bSomeRecordsHadEarlyPayoffDateChanged = True
                        End If
                    End If
                    samRecord(31) = sEarlyPayoffDate
                    Dim alPar2Results As New ArrayList
                    If sMCPRCode = "D" Then
                        samRecord(16) = Format(dEIR, "#0.00000")
                        samRecord(34) = samRecord(16)
                        bmPremiumOrDiscountExists = False
                        Dim bPDexists As Boolean = False
                        ' The forward scan runs only while more pasted rows follow this one. The
                        ' master is packed into sSamRecordIsDebtRecord before the scan and packed
                        ' again with final values once the record is accepted.
                        If idorow < alPastedArray.Count - 1 Then
                            Dim sRecord As String = samRecord(3)
                            sSamRecordIsDebtRecord = modPack()
                            'this routine only creates the summary P and R amounts
                            If bPRamountsHaveBeenCreated = False AndAlso bPRamountsHaveBeenCreatedForThisRecord = False Then
                                bPRamountsHaveBeenCreatedForThisRecord = True
                                Try
                                    dTotalPaydownsWhenTestingForPar = 0
                                    Dim idorowForPRs As Integer = 0
                                    Dim sEdDate As String = ""
                                    ' When RB9.Checked, the P/R summary is limited by the month of
                                    ' sParAmortizeThruDate. Otherwise an empty end date is passed.
                                    If RB9.Checked Then
                                        sEdDate = modDateYYMM(sParAmortizeThruDate)
                                    End If
                                    ' Scans from index idorow up to the next row whose trimmed
                                    ' code is exactly D. P, R and A rows go to pfunSetPandRValues
                                    ' with a one-based row number, and N rows mark that a premium
                                    ' or discount exists.
                                    For idorowForPRs = idorow To alPastedArray.Count - 1
                                        Dim i4 As Integer = 0
                                        ' This single-pass inner loop lets Exit For in the D case
                                        ' leave only the inner loop. bPDexists then ends the outer
                                        ' scan.
                                        For i4 = 1 To 1
                                            Dim sRow3 As String = alPastedArray(idorowForPRs)
                                            Dim sPart2() As String = Split(sRow3, cmChar, -1, CompareMethod.Text)

                                            Dim stest As String = UCase(Trim(sPart2(0)))
                                            Select Case stest
                                                Case "P", "R", "A"
                                                    'remember this is now not writing the records here but just the summary P and R amounts
                                                    Dim msg1 As String = ModVALRERELPar2.pfunSetPandRValues(sRow3, CStr(idorowForPRs + 1), sEdDate)
                                                    If msg1 <> "" Then
                                                        If alExcelFileNamesAndSheets.Count < 2 Then
                                                            sRTB2 = sRTB2 & cmRed & cmBold & "ERROR for record on Row " & idorowForPRs + 1 & moddata.smFeed
                                                            bThereWereErrors = True
                                                        Else
                                                            sRTB2 = sRTB2 & cmRed & cmBold & "ERROR for: " & sPart2(1) & moddata.smFeed
                                                            If sRTB2 <> "" Then
                                                                sRTB2 = sRTB2 & "   Sheet: " & sWorksheetName & moddata.smFeed
                                                                ' In multi-sheet imports the reported row is the
                                                                ' master's worksheet row plus the offset from its pasted row.
                                                                sRTB2 = sRTB2 & "     Row: " & CInt(sWorksheetRow) + (idorowForPRs - idorow) & moddata.smFeed
                                                                bThereWereErrors = True
                                                            End If
                                                        End If
                                                        sRTB2 = sRTB2 & msg1
                                                    End If
                                                Case "D"
                                                    bPDexists = True
                                                    Exit For
                                                Case "N"
                                                    bmPremiumOrDiscountExists = True
                                            End Select
                                        Next
                                        If bPDexists Then
                                            Exit For
                                        End If
                                    Next
                                    ' dTotalPaydownsWhenTestingForPar is reset before the scan and
                                    ' compared after it. Total P reductions above the master's
                                    ' original balance reject the D row.
                                    If dTotalPaydownsWhenTestingForPar > samRecord(2) Then
                                        sError = sError & "Total ""P"" reductions of " & Format(dTotalPaydownsWhenTestingForPar, "#,##0.00") & " exceed original " & sDebt & " of " & samRecord(2) & moddata.smFeed
                                    End If
                                Catch ex As Exception
                                    Dim sTrace As String = ex.ToString
                                End Try
                            End If
                        End If
                    End If
                    If sError = "" Then
                        samRecord(46) = ""
                        Dim sMaturityDate As String = samRecord(22)
                        Dim sPayoffForPar2 As String = sEarlyPayoffDate
                        ' bmCalculatingBondInterestAccrual is True only while modfunVALRERELPar2
                        ' runs. The payoff passed in is the one settled above, after all snapping
                        ' and clearing.
                        bmCalculatingBondInterestAccrual = True
                        alPar2Results = ModVALRERELPar2.modfunVALRERELPar2(bUseYield, sCalcDate, sPayoffForPar2)
                        bmCalculatingBondInterestAccrual = False
                        ' A C or N row keeps the calculation month's recognition (24, none once the
                        ' schedule has ended) and the recognition to date (25), as the list, totals
                        ' and reports read them.
                        If sMCPRCode <> "D" AndAlso alPar2Results.Count > 0 Then
                            Dim sLastRow() As String = Split(alPar2Results(alPar2Results.Count - 1), cmChar, -1, CompareMethod.Text)
                            If modDateYYMM(sLastRow(0)) = modDateYYMM(sCalcDate) Then samRecord(24) = sLastRow(3)
                            samRecord(25) = sLastRow(17)
                        End If
                        If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                            sError &= smRecalculatingCostBasisEIRerrormessage
                            smRecalculatingCostBasisEIRerrormessage = ""
                        End If
                    End If
                    If sError = "" Then
                        If sMCPRCode = "D" Then
                            Try
                                dMyCouponInterest = 0
                                ' On a first pass, the D record's coupon interest is the third
                                ' field of the last result row. On a second pass it is the sum of
                                ' that field over rows from the sWasDate month through the
                                ' sCalcDate month. Example: with rows for five months, sWasDate at
                                ' month two and sCalcDate at month four, months two to four are
                                ' summed.
                                If alPar2Results.Count > 0 Then
                                    Dim sResultPart() As String = Split(alPar2Results(alPar2Results.Count - 1), cmChar, -1, CompareMethod.Text)
                                    If Not bThisIsSecondPass Then
                                        dMyCouponInterest = CDbl(sResultPart(2))
                                    Else
                                        For iResult As Integer = 0 To alPar2Results.Count - 1
                                            sResultPart = Split(alPar2Results(iResult), cmChar, -1, CompareMethod.Text)
                                            If modDateYYMM(sResultPart(0)) >= modDateYYMM(sWasDate) Then
                                                ' Stopping at the first row after sCalcDate relies
                                                ' on the result rows being in ascending date order.
                                                If modDateYYMM(sResultPart(0)) > modDateYYMM(sCalcDate) Then
                                                    Exit For
                                                End If
                                                dMyCouponInterest += CDec(sResultPart(2))
                                            End If
                                        Next
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                        Dim bClosedOut As Boolean = False
                        ' Close-out order: an early payoff reached by sCalcDate comes first. Next
                        ' is a call date in samRecord(43) reached by sCalcDate, unless
                        ' bmACalledCallableBondRequiresASaleDate. Maturity or an earlier maturity
                        ' is checked last.
                        If sEarlyPayoffDate <> "" Then
                            If modDateYYMM(sEarlyPayoffDate) <= modDateYYMM(sCalcDate) Then
                                bClosedOut = True
                                samRecord(59) = sEarlyPayoffDate
                                samRecord(60) = "Early Payoff"
                                If samRecord(64) <> "D" Then
                                    ' For a C or N row, the close is labelled as its own write-off
                                    ' when the master has no payoff or this date is earlier.
                                    ' Otherwise the master's payoff message is used.
                                    If sEarlyPayoffMasterDate = "" Or modDateYYMM(sEarlyPayoffDate) < modDateYYMM(sEarlyPayoffMasterDate) Then
                                        samRecord(60) = "Early Write Off date in Column N"
                                    Else
                                        samRecord(60) = sEarlyPayoffMasterMessage
                                    End If
                                End If
                            End If
                            If Not bClosedOut Then
                                If samRecord(43) <> "" AndAlso modDateYYMM(samRecord(43)) <= modDateYYMM(sCalcDate) AndAlso Not bmACalledCallableBondRequiresASaleDate Then
                                    bClosedOut = True
                                    samRecord(59) = samRecord(43)
                                    samRecord(60) = "Called"
                                End If
                            ElseIf (samRecord(59) <> "" And samRecord(43) <> "") AndAlso samRecord(59) = samRecord(43) Then
                                samRecord(60) = "Called"
                            End If
                        End If
                        ' Maturity closes the record only when no smVALREREL72BondWasPaidOffDate
                        ' is set; that case is handled next.
                        If Not bClosedOut AndAlso (modDateYYMM(samRecord(22)) <= modDateYYMM(sCalcDate) Or mymsg2 <> "") AndAlso smVALREREL72BondWasPaidOffDate = "" Then
                            bClosedOut = True
                            samRecord(59) = samRecord(22)
                            samRecord(60) = "Matured"
                            If samRecord(64) = "C" AndAlso mymsg2 <> "" Then
                                samRecord(60) = mymsg2
                            End If
                        End If
                        If CDbl(samRecord(42)) = 0 Then
                            ' A zero samRecord(42) together with a paid-off date closes a
                            ' still-open record with the label "<sDebt> = zero". For a D row this
                            ' date becomes the master payoff that labels its C and N rows.
                            If smVALREREL72BondWasPaidOffDate <> "" Then
                                If samRecord(59) = "" Then
                                    bClosedOut = True
                                    samRecord(59) = smVALREREL72BondWasPaidOffDate
                                    samRecord(60) = sDebt & " = zero"
                                    If sMCPRCode = "D" Then
                                        sEarlyPayoffMasterDate = smVALREREL72BondWasPaidOffDate
                                        sEarlyPayoffMasterMessage = samRecord(60)
                                        samRecord(31) = sEarlyPayoffMasterDate
                                    End If
                                End If
                            ElseIf Not bClosedOut Then
                                Dim bPaidOff As Boolean = False
                                If samRecord(59) <> "" Then
                                    If modDateYYMM(smVALREREL72BondWasPaidOffDate) < modDateYYMM(samRecord(59)) Then
                                        bPaidOff = True
                                    End If
                                ElseIf smVALREREL72BondWasPaidOffDate <> "" AndAlso modDateYYMM(smVALREREL72BondWasPaidOffDate) <= modDateYYMM(sCalcDate) Then
                                    bPaidOff = True
                                End If
                                If bPaidOff Then
                                    bClosedOut = True
                                    samRecord(59) = smVALREREL72BondWasPaidOffDate
                                    samRecord(60) = "Paid Off"
                                End If
                            End If
                        End If
                        ' Each closed record adds one to iMatured, appends "* " plus the reason
                        ' and date to its description, and zeroes samRecord(42). samRecord(29) is
                        ' zeroed too unless bmBondTakeFinalBalanceIfSold.
                        If bClosedOut Then
                            iMatured += 1
                            samRecord(60) &= " " & ShowAnyDate(samRecord(59))
                            samRecord(30) &= "* " & samRecord(60)
                            samRecord(42) = "0.00"
                            If Not bmBondTakeFinalBalanceIfSold Then
                                samRecord(29) = "0.00"
                            End If
                        End If
                        If sMCPRCode = "D" Then
                            dMasterRecordCountForDemo = dMasterRecordCountForDemo + 1
                            ' samRecord(65) is set back to the raw column B text, without the
                            ' close-out suffix just added to samRecord(30).
                            samRecord(65) = Trim(sPart(1))
                            ' A master followed by an N row becomes type PD. Otherwise
                            ' samRecord(26) is zeroed and samRecord(50) copies samRecord(42).
                            If bmPremiumOrDiscountExists Then
                                samRecord(6) = "PD"
                            Else
                                samRecord(26) = "0.00"
                                samRecord(50) = samRecord(42)
                            End If
                            ' alMasterRecordNumber grows only on the first pass, so a later pass
                            ' can read back each master's type by position through
                            ' iMasterRecordNumber.
                            If Not bPRamountsHaveBeenCreated Then
                                Try
                                    alMasterRecordNumber.Add(samRecord(6))
                                Catch ex As Exception
                                    Dim sTrace As String = ex.ToString
                                End Try
                            End If
                            iMasterRecordNumber += 1
                            ' This final pack is the template each following C and N row unpacks.
                            ' The master dates below drive those rows' validation, and clearing
                            ' dRunningNcount allows one new N row.
                            sSamRecordIsDebtRecord = modPack()
                            bMasterRecordExists = True
                            sMasterSamBeginDate = samRecord(3)
                            sMasterSamMaturityDate = samRecord(22)
                            sMasterSamEarlyPayoffDate = samRecord(31)
                            dRunningNcount = 0
                        Else
                            ' samRecord(50) is samRecord(42) plus samRecord(26) for type P and
                            ' minus it for type D. Example: 40,000.00 and 10,000.00 give 50,000
                            ' for P and 30,000 for D.
                            samRecord(50) = Format(CDbl(samRecord(42)) + CDbl(samRecord(26)), "")
                            If samRecord(6) = "D" Then
                                samRecord(50) = Format(CDbl(samRecord(42)) - CDbl(samRecord(26)), "")
                            End If
                            ' C and N records carry no coupons: frequency 0, no accrue-from date,
                            ' and samRecord(61) set to the maturity.
                            samRecord(57) = "0"
                            samRecord(56) = ""
                            samRecord(61) = samRecord(22)
                            ' An N row writes back into its master at index samRecord(70). The N
                            ' row's slots 26, 6, 29 and 10 go into the master's 26, 6, 50 and 66,
                            ' and the master's samRecord(18) gets the index the N record takes
                            ' next. The N row's own fields are then restored by unpacking sRecord.
                            If sMCPRCode = "N" Then
                                Dim sRecord As String = modPack()
                                Dim dPaydnows As String = samRecord(26)
                                Dim dBegnBal As String = samRecord(29)
                                Dim dEIRx As String = samRecord(6)
                                Dim sTypex As String = samRecord(10)
                                Try
                                    Dim nthth As Integer = samRecord(70)
                                    modUnpack(almRecords(nthth))
                                    samRecord(26) = dPaydnows
                                    samRecord(6) = dEIRx
                                    samRecord(50) = dBegnBal
                                    samRecord(66) = sTypex
                                    samRecord(18) = almRecords.Count
                                    almRecords(nthth) = modPack()
                                Catch ex As Exception
                                    Dim sTrace As String = ex.ToString
                                End Try
                                modUnpack(sRecord)
                            End If
                        End If
                        ' alIDindex receives the new record's index as text, in the same order as
                        ' almRecords.
                        almRecords.Add(modPack())
                        alIDindex.Add(CStr(almRecords.Count - 1))
                        bgood = True
                    End If
                End If
            End If
        Catch ex As Exception
            ' An unexpected exception adds its full text to the row's errors and rejects the row.
            sError = sError & ex.ToString & moddata.smFeed
            bgood = False
        End Try
        If bNeedToDoData = True Then
            qsubDoing(False, "")
        End If
        ' Errors are reported only when idorow > 0. A single-source import names the row; a
        ' multi-sheet import names the description, sheet and worksheet row. iAmImportErrorCount
        ' counts the rejected rows.
        If sError <> "" And idorow > 0 Then
            If moddata.alExcelFileNamesAndSheets.Count < 2 Then
                sRTB2 = sRTB2 & cmRed & cmBold & "ERROR for record on Row " & idorow & moddata.smFeed
            Else
                sRTB2 = sRTB2 & cmRed & cmBold & "ERROR for: " & sPart(1) & moddata.smFeed
                If sRTB2 <> "" Then
                    sRTB2 = sRTB2 & "   Sheet: " & sWorksheetName & moddata.smFeed
                    sRTB2 = sRTB2 & "     Row: " & sWorksheetRow & moddata.smFeed
                End If
            End If
            sRTB2 = sRTB2 & sError
            bgood = False
            iAmImportErrorCount = iAmImportErrorCount + 1
        End If
        ' Cleared on every exit, including early ones, so a rate message never carries into the
        ' next row.
        smRecalculatingCostBasisEIRerrormessage = ""
        Return bgood
    End Function

End Class
