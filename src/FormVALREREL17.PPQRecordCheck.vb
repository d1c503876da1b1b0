Partial Public Class FormVALREREL17
    Inherits MasterForm
    ''' <summary>
    ''' idorow is used for labels and error headings, and only rows above zero publish errors; sRow
    ''' is the raw row text joined with cmChar. Every per-row reset below runs before the first GoTo
    ''' PostPPQStage, so early exits never leave values from the previous row behind.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForPPQ(idorow As Integer, sRow As String) As Boolean

        ' These module-level counters and cancellation amounts are read by other methods after
        ' this call, so each row starts them from zero.
        iCalcCounter = 1
        dCancellationReversalAmountSD = 0.0#
        dCancellationReversalAmountLT = 0.0#
        dCancellationPriorAmountSD = 0.0#
        dCancellationPriorAmountLT = 0.0#
        dCancellationPriorAmountSubroutine = 0.0#
        ' VROutput gathers every message for this row; a non-empty value at any of the later
        ' checkpoints stops the remaining calculation stages.
        Dim VROutput$ = ""

        ' Copies taken before the cancellation lookup moves amCF(1) and the long-term stage
        ' collapses both bounds to a single period.
        Dim sCurrentFinDatStart As String = amCF(1)
        Dim sCurrentFinDatEnd As String = amCF(2)

        ' Only grouped records with a long-term split set this denominator again, so it is cleared
        ' here for every row.
        dmVALREREL17LTPercentRecognitionDenominator = 0

        'handle worksheet name & row variables
        samRecord(11) = ""
        ' Slot 30 starts as the formatted row number, e.g. row 1234 becomes "1,234"; sdesc0 keeps
        ' that bare form before the row code is appended.
        samRecord(30) = Format(idorow, "#,##0")
        sdesc0 = samRecord(30)
        sWorksheetName = ""
        sWorksheetRow = ""

        Dim sArray(2) As String
        ' Default status: a row that leaves through the short-row check (fewer than four columns)
        ' keeps SKIP.
        samRecord(1) = "SKIP"

        Dim cScimus As Double

        ' Sign multiplier for the amount: it becomes -1 for a negative amount so all calculation
        ' runs on a positive value, and the sign is multiplied back in afterwards.
        cScimus = 1.0#

        dLTCalculated = 0.0
        dLTImported = 0.0
        dNewDeferrals = 0.0
        Dim bISTheSPCodeInRange As Boolean = False

        bDisplayDateForFutureSKIPS = False
        iBeginDateAdjustment = 0

        Try
            ' A row made only of delimiters and spaces, such as a row of empty cells, is BLANK.
            If Trim(sRow.Replace(cmChar, "")) = "" Then
                samRecord(1) = "BLANK"
                GoTo PostPPQStage
            End If

            sArray = Split(sRow, cmChar)

            ' A first cell of STOP, in any case, gives the STOP status.
            If UCase(sArray(0)) = "STOP" Then
                samRecord(1) = "STOP"
                GoTo PostPPQStage
            End If

            Try
                ' Kept in its own Try so a failure cannot abort screening; the label becomes e.g.
                ' "1,234 ABC".
                samRecord(30) &= " " & sArray(0)
            Catch
            End Try

            'handle worksheet name & row variables
            If bmOkayToImportMultipleWorksheets Then
                ' With several sources, the last column may hold a marker EFN/fileIndex/sheetRow,
                ' checked only when the row has more than two columns; e.g. "EFN/2/15" sets the
                ' row to "15" and takes the sheet name from the second cmChar part of entry 2 of
                ' alExcelFileNamesAndSheets. A malformed marker is ignored by the empty Catch,
                ' leaving name and row blank.
                If alExcelFileNamesAndSheets.Count > 1 Then
                    Try

                        Dim iFileIndex As Integer = UBound(sArray)
                        Dim sArrayBits() As String
                        If iFileIndex > 1 Then
                            sArrayBits = Split(sArray(iFileIndex), "/")
                            If sArrayBits(0) = "EFN" Then
                                iFileIndex = CInt(sArrayBits(1))
                                Dim iSheetRow As Integer = CInt(sArrayBits(2))
                                sWorksheetRow = sArrayBits(2)
                                sArrayBits = Split(alExcelFileNamesAndSheets(iFileIndex), cmChar)
                                sWorksheetName = sArrayBits(1)
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Else
                    ' With one source the sheet name is fixed and the row shown is the caller's
                    ' row number.
                    If alExcelFileNamesAndSheets.Count = 1 Then
                        sWorksheetName = sSingleWorksheetName
                        sWorksheetRow = Format(idorow, "#,##0")
                    End If
                End If
            End If

            Dim asCharsForTerms As String = ""
            ' The code is the whole first cell when it is exactly two characters long, otherwise
            ' its first three characters trimmed. So "SD" and "SD 5/7" give "SD", while "SDX"
            ' gives a three-letter value that falls through to normal record handling.
            If Len(sArray(0)) = 2 Then
                asCharsForTerms = UCase(sArray(0))
            ElseIf Len(sArray(0)) > 2 Then
                asCharsForTerms = Trim(UCase(sArray(0).Substring(0, 3)))
            End If

            If Len(asCharsForTerms) = 2 Then
                Select Case asCharsForTerms
                    ' These two-letter codes are control rows, not data rows; each of them leaves
                    ' through PostPPQStage with slot 2 and slot 15 reset first.
                    Case "ST", "SC", "SD", "TD", "LD", "TC", "GT"
                        samRecord(2) = ""
                        samRecord(15) = ""
                        samRecord(1) = asCharsForTerms
                        ' In tax mode SC and SD rows are skipped, and TD and TC are treated as SD
                        ' and SC, so afterwards they take the Case Else path below rather than the
                        ' default-value path.
                        If bCalculateTaxes Then
                            Select Case asCharsForTerms
                                Case "SC", "SD"
                                    asCharsForTerms = "Null"
                                    samRecord(1) = "SKIP"
                                Case "TD"
                                    asCharsForTerms = "SD"
                                    samRecord(1) = asCharsForTerms
                                Case "TC"
                                    asCharsForTerms = "SC"
                                    samRecord(1) = asCharsForTerms
                            End Select
                        End If

                        ' Text after the code goes to slot 2; for the listed codes a "/" splits it
                        ' into slots 2 and 15, e.g. "SD 5/7" gives "5" and "7".
                        If Len(sArray(0)) > 2 Then
                            samRecord(2) = sArray(0).Substring(2)

                            Try
                                Dim asLocalSplit() As String
                                Select Case UCase(asCharsForTerms)
                                    Case "SC", "SD", "LD", "TC", "TD"
                                        asLocalSplit = Split(samRecord(2), "/")
                                        If UBound(asLocalSplit) > 0 Then
                                            samRecord(2) = Trim(asLocalSplit(0))
                                            samRecord(15) = Trim(asLocalSplit(1))
                                        End If
                                End Select
                            Catch

                            End Try
                        End If

                        ' LD rows, and TC or TD rows outside tax mode, are passed whole to
                        ' pfunGetOneDefaultValue and skipped, with a label made of the code plus
                        ' the rest of the cell. Other codes keep their status and get a label of
                        ' row number, code and cell, e.g. "7 ST ST".
                        Select Case UCase(asCharsForTerms)
                            Case "LD", "TC", "TD"
                                samRecord(1) = "SKIP"
                                pfunGetOneDefaultValue(sArray(0))
                                samRecord(30) = UCase(asCharsForTerms)
                                If Len(sArray(0)) > 2 Then
                                    samRecord(30) &= sArray(0).Substring(2)
                                End If
                            Case "NOTDOINGTHISANYMORE-3/21/2015"
                                If irecordscount > 0 Then 'not first record
                                    samRecord(1) = "ERROR"
                                    VROutput &= "This code must appear BEFORE any records." & smFeed
                                Else
                                    'import default values and then skip this row.
                                    samRecord(1) = "SKIP"
                                    pfunGetOneDefaultValue(UCase(sArray(0)))
                                End If
                            Case Else
                                samRecord(30) = idorow & " " & UCase(asCharsForTerms) & " " & sArray(0)
                        End Select
                        ' Slot 14 records the row of the control code.
                        samRecord(14) = idorow
                        GoTo PostPPQStage

                    Case Else

                End Select
            End If

            ' A data row needs at least code, begin date, amount and term (indexes 0–3).
            If UBound(sArray) < 3 Then GoTo PostPPQStage

            ' A row with an empty code and an empty begin date is BLANK even when later columns
            ' hold values.
            If Trim(sArray(0)) = "" And Trim(sArray(1)) = "" Then
                samRecord(1) = "BLANK"
                GoTo PostPPQStage
            End If

            ' From here the status stays ERROR unless the row reaches the OK assignment near the
            ' end. Numeric slots get zero text because later steps convert them with CDbl and
            ' implicit conversions, which an empty string would fail.
            samRecord(1) = "ERROR" : samRecord(2) = "" : samRecord(3) = "" : samRecord(4) = "0.00" : samRecord(5) = "0.00"
            ' Slot 6 is the term mode: "3" for choice "16", where column D is a calc-to date, "2"
            ' for "14", and "1" otherwise.
            Select Case ModDocVALREREL.smUSCchoice
                Case "14"
                    samRecord(6) = "2"
                Case "16"
                    samRecord(6) = "3"
                Case Else
                    samRecord(6) = "1"
            End Select
            samRecord(7) = "0"

            samRecord(8) = ""
            ' Slots 9 and 10 hold the debit and credit list sizes at the time this row is
            ' screened.
            samRecord(9) = alDebit.Count
            samRecord(10) = alCredit.Count

            'fields relating to grouping
            samRecord(12) = ""
            samRecord(13) = ""
            samRecord(15) = ""

            Dim iErrorCode As Integer

            samRecord(17) = ""
            samRecord(18) = ""
            samRecord(19) = "0.00"
            samRecord(20) = "0"
            samRecord(21) = ""
            samRecord(22) = "0.00" 'Cumm.Rental
            samRecord(23) = "" 'dFPFMethod
            samRecord(24) = "0.00" 'dSDBalance
            samRecord(25) = "0.00" 'dLTBalance
            samRecord(26) = "0.00" 'dEndBalance
            samRecord(27) = "0"    'dAIDLife
            samRecord(28) = "0"
            samRecord(29) = "0"
            ' The date is accepted only while imError stays 0 after modTestDate. imError is
            ' cleared after reading so the next check starts clean, and a valid date is rewritten
            ' by ChangeToMDY.
            samRecord(3) = modTestDate(sArray(1))
            iErrorCode = imError
            If imError <> 0 Then
                imError = 0
                VROutput &= "Invalid Begin Date: " & sArray(1) & smFeed & "   " & modErrorMessage(iErrorCode) & smFeed
            Else
                samRecord(3) = ChangeToMDY(samRecord(3))
            End If

            Dim dImported As Double = 0.0
            Try
                ' Implicit string-to-Double conversion: text that is not numeric throws and is
                ' reported as Invalid Amount. A negative amount flips cScimus, so "-1200" is
                ' stored as 1,200.00 with cScimus at -1.
                dImported = sArray(2)

                If dImported < 0 Then
                    cScimus *= -1
                    dImported *= cScimus
                End If
                samRecord(4) = Format(dImported, "#,##0.00")
            Catch
                dImported = 0.0
                VROutput &= "Invalid Amount: " & sArray(2) & smFeed
            End Try

            Dim bDidRowBreak As Boolean

            Select Case samRecord(6) 'term
                Case "3" 'calc to date not term
                    ' Column D is validated like the begin date, and a valid TO date becomes the
                    ' record ID in slot 2.
                    samRecord(12) = modTestDate(sArray(3))
                    iErrorCode = imError
                    If imError <> 0 Then
                        imError = 0
                        VROutput &= "Invalid Calc TO date: " & sArray(3) & smFeed & "   " & modErrorMessage(iErrorCode) & smFeed
                    Else
                        samRecord(12) = ChangeToMDY(samRecord(12))

                        'let's use the TO DATE as the unique ID
                        samRecord(2) = samRecord(12)
                        ' The TO date's year-based value must exceed the begin date's. The term is
                        ' the modCalcTime span between the two dates, plus one when the begin day
                        ' (characters 3–4 of the MDY text) is not "01".
                        If modDateYYYY(samRecord(12)) <= modDateYYYY(samRecord(3)) Then
                            VROutput &= "Calc TO date: " & sArray(3) & " must be greater than " & sArray(1) & "." & smFeed
                        Else
                            dImported = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(12), True), 1)
                            If samRecord(3).Substring(3, 2) <> "01" Then dImported += 1
                            samRecord(7) = Format(dImported, "#0")
                        End If
                    End If

                Case Else
                    ' True sends the row down the numeric-term path below; only a successful
                    ' column-letter lookup clears it.
                    bDidRowBreak = True
                    ' When terms may be spreadsheet column letters, a non-blank column D that
                    ' sorts at or after "A" (digits sort before it) is looked up as a column of
                    ' alVALREREL17Percentages.
                    If bTermCouldBeExcelColumnLetter AndAlso Trim(sArray(3)) <> "" AndAlso UCase(sArray(3)) >= "A" Then
                        'screened for an EXCEL COLUMN LETTER
                        Dim sQuickLetter As String

                        sQuickLetter = UCase(sArray(3))

                        Dim iSSColumnNumber As Integer = modfunGetSSColumnNumber(sQuickLetter)

                        ' Column numbers of zero or less, out-of-range numbers and lookup
                        ' exceptions all give the same message.
                        If iSSColumnNumber > 0 Then
                            Try
                                ' Index 0 is already excluded above. The letter must map to an
                                ' existing entry of alVALREREL17Percentages.
                                If iSSColumnNumber <= alVALREREL17Percentages.Count - 1 Then
                                    'valid percentage: the term is the number of elements in the percentage column
                                    dImported = UBound(Split(alVALREREL17Percentages(iSSColumnNumber), cmChar))
                                    ' The term is UBound of the split, one less than the number of
                                    ' pieces, e.g. a column text of four cmChar pieces gives a
                                    ' term of 3.
                                    samRecord(7) = dImported

                                    ' A letter in slot 11 marks the record as grouped, which later
                                    ' switches slot 6 to "8" or "9" around the calc calls.
                                    samRecord(11) = sQuickLetter
                                    bDidRowBreak = False

                                    Try
                                        Dim dtTestDate As Date

                                        ' The end date is the begin date plus the term in
                                        ' modAddTime unit 1; it goes to slot 12 and becomes the ID
                                        ' in slot 2. A failure leaves slot 12 blank without a
                                        ' message.
                                        dtTestDate = modGetDate(samRecord(3), True)
                                        dtTestDate = modAddTime(dtTestDate, CInt(samRecord(7)), 1)
                                        samRecord(12) = ChangeDateToMDY(dtTestDate)
                                        samRecord(2) = samRecord(12)

                                    Catch

                                    End Try


                                Else

                                    VROutput &= "Term " & sArray(3) & " is an invalid Percentage file column letter." & smFeed
                                End If
                            Catch
                                VROutput &= "Term " & sArray(3) & " is an invalid Percentage file column letter." & smFeed
                            End Try
                        Else
                            VROutput &= "Term " & sArray(3) & " is an invalid Percentage file column letter." & smFeed
                        End If

                    End If

                    If bDidRowBreak Then
                        Try
                            ' Numeric term: a negative value is made positive and the term text
                            ' becomes the ID in slot 2; a term above 999 is reported but still
                            ' stored.
                            dImported = sArray(3)
                            If dImported < 0 Then
                                dImported *= -1
                            End If
                            samRecord(7) = Format(dImported, "#0")
                            samRecord(2) = samRecord(7)
                            If dImported > 999 Then
                                VROutput &= "Term " & sArray(3) & " can not exceed 999." & smFeed
                            End If

                            ' The end date is computed only while no message has been raised, so
                            ' an error from the 999 check above or an earlier date error skips it.
                            If VROutput = "" Then
                                Try
                                    Dim dtBeginDate As Date
                                    dtBeginDate = modGetDate(samRecord(3), True)
                                    dtBeginDate = modAddTime(dtBeginDate, CInt(samRecord(7)), 1)
                                    samRecord(12) = ChangeDateToMDY(dtBeginDate)
                                Catch

                                End Try
                            End If

                        Catch
                            dImported = 0.0
                            VROutput &= "Invalid Term: " & sArray(3) & smFeed
                        End Try

                    End If
            End Select


            'handle beginning date adjustment
            If VROutput = "" Then

                ' Column I (index 8) shifts the begin date; both signs add the absolute value in
                ' the term's unit. A negative value goes to slot 8 and must be smaller than the
                ' term: -3 on a 12 term passes, -12 is rejected. A positive value goes to slot 18
                ' with no term limit. Text that cannot convert to Integer gives the Invalid
                ' message.
                If UBound(sArray) > 7 Then
                    If Trim(sArray(8)) <> "" Then
                        Try
                            Dim dBeginDateAdjustment As Integer
                            Dim dtBeginDate As Date
                            Dim dtAdjustedBeginDate As Date

                            dBeginDateAdjustment = sArray(8)
                            'a negative value means delayed start
                            If dBeginDateAdjustment <> 0 Then

                                If dBeginDateAdjustment < 0 Then
                                    If dBeginDateAdjustment * -1 >= CInt(samRecord(7)) Then
                                        VROutput &= "Invalid Begin Date Adjustment I value: " & sArray(8) & " can not equal or exceed column D term." & smFeed

                                    Else
                                        dtBeginDate = modGetDate(samRecord(3), True)
                                        dtAdjustedBeginDate = modAddTime(dtBeginDate, dBeginDateAdjustment * -1, 1)
                                        samRecord(8) = ChangeDateToMDY(dtAdjustedBeginDate)

                                    End If

                                Else
                                    dtBeginDate = modGetDate(samRecord(3), True)
                                    dtAdjustedBeginDate = modAddTime(dtBeginDate, dBeginDateAdjustment, 1)
                                    samRecord(18) = ChangeDateToMDY(dtAdjustedBeginDate)

                                End If

                                ' The signed adjustment is kept in iBeginDateAdjustment for other
                                ' methods.
                                iBeginDateAdjustment = dBeginDateAdjustment

                            End If

                        Catch
                            VROutput &= "Invalid Begin Date Adjustment I value: " & sArray(8) & smFeed
                        End Try
                    End If
                End If

                'determine if record has not yet reached the accrual phase
                If VROutput = "" Then

                    Dim sTestDate As String

                    sTestDate = samRecord(3)

                    If samRecord(8) <> "" Then
                        sTestDate = samRecord(8)
                    End If

                    ' With this option on, a record whose start month is after the period end
                    ' month gets NOCALC and leaves with only its code as the label.
                    If bShowFutureRecordsAsBlankIfCalculatingAPriorDate Then
                        If modDateYYMM(sTestDate) > modDateYYMM(amCF(2)) Then
                            'skip it
                            samRecord(1) = "NOCALC"
                            bDisplayDateForFutureSKIPS = True
                            samRecord(30) = sArray(0)
                            GoTo PostPPQStage
                        End If
                    End If

                    ' A start month from sWasDate through the period end month counts as a new
                    ' deferral and is added with its sign restored, so a stored 1,200.00 with
                    ' cScimus -1 adds -1200.
                    If modDateYYMM(sTestDate) >= modDateYYMM(sWasDate) AndAlso modDateYYMM(sTestDate) <= modDateYYMM(amCF(2)) Then
                        bISTheSPCodeInRange = True
                        dNewDeferrals += CDbl(samRecord(4)) * cScimus
                    End If
                End If

            End If

            Dim dSDTransfer As Double = 0.0
            Dim bTheTransferAmountShouldDiminishLTAsset As Boolean = True

            ' Column J (index 9) may only be blank or N/A. N/A keeps the whole amount short-term
            ' by skipping the long-term split below; any other text is an error.
            If UBound(sArray) > 8 Then
                Try
                    If Trim(sArray(9)) <> "" Then
                        Try
                            If UCase(Trim(sArray(9))) = "N/A" Then
                                bTheTransferAmountShouldDiminishLTAsset = False
                            Else
                                VROutput &= "Column J value: " & sArray(9) & " is invalid." & smFeed
                            End If
                        Catch
                            VROutput &= "Column J value: " & sArray(9) & " is invalid." & smFeed
                        End Try
                    End If
                Catch
                End Try

            End If

            Dim iDeferralTermLT_To_BeOverridden As Integer = 0
            Dim asVarination As Boolean = False

            Const StopLTVar As Boolean = True

            If Not StopLTVar AndAlso UBound(sArray) > 9 Then
                Try
                    If Trim(sArray(10)) <> "" Then
                        Try
                            iDeferralTermLT_To_BeOverridden = sArray(10)
                            If iDeferralTermLT_To_BeOverridden < 0 Then
                                iDeferralTermLT_To_BeOverridden *= -1
                            End If

                            If iDeferralTermLT_To_BeOverridden > 0 Then
                                If iDeferralTermLT_To_BeOverridden > CInt(samRecord(7)) - iLongTermMonths Then
                                    VROutput &= "Override LT Deferral Term Column K value: " & sArray(10) & " exceeds Long Term amortization period." & smFeed
                                End If
                                If Not bTheTransferAmountShouldDiminishLTAsset Then
                                    VROutput &= "Override LT Deferral Term Column K value: " & sArray(10) & " exists, but column J contains N/A, indicating LT deferral is inapplicable." & smFeed
                                End If
                            End If

                        Catch
                            VROutput &= "Invalid Override LT Deferral Term Column K value: " & sArray(10) & smFeed
                        End Try

                    End If
                Catch
                End Try
            End If


            bCanceled = False
            bCanceledThisMonth = False
            Dim tempCancDate As String = ""

            If VROutput = "" Then

                'this code looks at possible cancellation of this record and thus should be before
                '   document generation code - as a part of screening.

                If bDoTheCancellationsLookup AndAlso alCancellationRecords.Count > 0 Then
                    Dim sMatchingRecord As String
                    Dim ilocation As Integer

                    Try
                        'look up the cancellation date & setup amCF if necessary.
                        sMatchingRecord = UCase(sArray(0))
                        ilocation = alCancellationRecords.IndexOf(sMatchingRecord)
                        If ilocation >= 0 Then
                            'a cancellation date was found:
                            '   - it can not be earlier than the begin date.
                            '   - if it is within the current period, set amCF(1) to the cancellation month.
                            '     in any event, set bCanceled to True.

                            tempCancDate = alCancellationDates(ilocation)
                            If modDateYYMM(tempCancDate) < modDateYYMM(samRecord(3)) Then
                                VROutput &= "Cancellation Date of " & ShowAnyDate(tempCancDate) & " is earlier than Begin Date " & ShowAnyDate(samRecord(3)) & smFeed
                            Else
                                sMatchingRecord = ""

                                If modDateYYMM(tempCancDate) <= modDateYYMM(amCF(2)) Then
                                    bCanceled = True
                                    If modDateYYMM(tempCancDate) = modDateYYMM(amCF(2)) Then
                                        bCanceledThisMonth = True
                                    End If
                                    ' Keeps the month prefix and the year and forces day 28, so
                                    ' MM/15/YYYY becomes MM/28/YYYY; the Substring positions
                                    ' require tempCancDate in MM/DD/YYYY form.
                                    amCF(1) = tempCancDate.Substring(0, 3) & "28/" & tempCancDate.Substring(6, 4)
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ' Any failure in the lookup is swallowed and screening goes on with
                        ' whatever flags were already set.
                        ex.ToString()
                        'meaning: cancellation date does not exist.
                    End Try

                End If

                If VROutput = "" Then

                    If iDeferralTermLT_To_BeOverridden > 0 Then
                        asVarination = True
                    End If

                    iCalcCounter = 1

                    ' For a grouped record the calc runs with slot 6 set to "8", and slot 6 is
                    ' reset to "1" afterwards; an ungrouped record keeps the mode chosen during
                    ' screening.
                    If samRecord(11) = "" Then
                        qsubCalcOneRecord(1)
                    Else
                        'grouped record
                        samRecord(6) = "8"
                        qsubCalcOneRecord(1)
                        samRecord(6) = "1"

                    End If

                    ' The later stages run only if the calc left imError at 0.
                    ' dCancellationPriorAmountSubroutine is read straight after
                    ' pfunReverseCancellationAmount, before the long-term stage calls it again.
                    If imError = 0 Then
                        dCancellationReversalAmountSD = pfunReverseCancellationAmount(cScimus, tempCancDate)
                        dCancellationPriorAmountSD = dCancellationPriorAmountSubroutine

                        'does any part of the posting amount apply to the LT account.
                        Dim dImportedAmount As Double

                        ' Slot 4 still holds the unsigned formatted amount, so these implicit
                        ' conversions give positive numbers.
                        dImportedAmount = samRecord(4)
                        Dim ptaOriginalTerm As Integer = samRecord(7)

                        ' Only a term longer than iLongTermMonths, with column J not N/A, gets a
                        ' long-term split; the balances in slots 24–27 are saved first for
                        ' recomputation against the transfer amount.
                        If ptaOriginalTerm > iLongTermMonths And bTheTransferAmountShouldDiminishLTAsset Then
                            'get vars for backing up changes after section.
                            Dim ptaOrigLTAmt As Double = samRecord(24) 'dSDBalance
                            Dim ptaOrigLTToSDAmt As Double = samRecord(25)
                            Dim ptaOrigEndBal As Double = samRecord(26)
                            Dim ptaOrigAIDLife As Integer = samRecord(27) 'dAIDLife

                            'save the packed record so the calc routine can run here.
                            Dim sPackedSamRecord As String = modPack()
                            Dim sCurFinDatEnd As String = amCF(1)
                            Dim sCurFinDatStart As String = amCF(2)
                            Dim sCalcMDY As String

                            ' The long-term deferral term is the part of the term beyond
                            ' iLongTermMonths, e.g. 36 with iLongTermMonths 12 gives 24.
                            If iDeferralTermLT_To_BeOverridden = 0 Then
                                iDeferralTermLT_To_BeOverridden = ptaOriginalTerm - iLongTermMonths
                            End If

                            If dSDTransfer = 0.0 Then
                                ' Amounts of 0.12 or less get no split: dSDTransfer stays zero and
                                ' slot 17 keeps its earlier value.
                                If dImportedAmount > 0.12 Then
                                    dmVALREREL17LTPercentRecognitionDenominator = 0

                                    ' For a grouped record, the calc first runs with amCF(1) and
                                    ' amCF(2) both set to the begin date plus (long-term deferral
                                    ' term - 1), and amCR(2) from that run becomes the
                                    ' percentage-recognition denominator.
                                    If samRecord(11) <> "" Then
                                        'grouped record: grab the total accrual for the % recognition method
                                        sCalcMDY = ChangeDateToMDY(modAddTime(modGetDate(samRecord(3), True), iDeferralTermLT_To_BeOverridden - 1, 1))
                                        amCF(1) = sCalcMDY
                                        'this is a crucial line forcing the last period amortization to be calculated:
                                        amCF(2) = amCF(1)
                                        samRecord(6) = "8"

                                        qsubCalcOneRecord(1)
                                        samRecord(6) = "1"
                                        dmVALREREL17LTPercentRecognitionDenominator = amCR(2)
                                    End If

                                    ' The calc then runs for the single period at the begin date
                                    ' plus (iLongTermMonths - 1), the 12th period for 12. After
                                    ' qsubUpdateSamRecord, slot 26 from that run becomes
                                    ' dSDTransfer, the amount treated as long-term.
                                    sCalcMDY = ChangeDateToMDY(modAddTime(modGetDate(samRecord(3), True), iLongTermMonths - 1, 1))
                                    amCF(1) = sCalcMDY
                                    'this is a crucial line forcing the last period amortization to be calculated:
                                    amCF(2) = amCF(1)
                                    If samRecord(11) = "" Then
                                        qsubCalcOneRecord(1)
                                    Else
                                        samRecord(6) = "8"
                                        qsubCalcOneRecord(1)
                                        samRecord(6) = "1"
                                    End If
                                    qsubUpdateSamRecord()
                                    iCalcCounter = 0
                                    dSDTransfer = samRecord(26)

                                    ' dLTCalculated is set only when the start falls in the
                                    ' new-deferral range found earlier.
                                    If bISTheSPCodeInRange Then
                                        dLTCalculated = dSDTransfer
                                    End If

                                End If

                            Else

                                If bISTheSPCodeInRange Then
                                    dLTImported = dSDTransfer
                                End If

                            End If

                            Dim sLTSummary As String = samRecord(17)

                            ' With a positive transfer, the term becomes the long-term deferral
                            ' term; ungrouped records then rebalance the saved values, and grouped
                            ' records take the Else path, which reruns the calc.
                            If dSDTransfer > 0.0 Then
                                samRecord(7) = iDeferralTermLT_To_BeOverridden
                                Dim bUseSDTransfer As Boolean = True
                                If bLTDeferralRecognitionEqualsThisMonths And Not asVarination Then
                                    bUseSDTransfer = True
                                End If
                                If samRecord(11) <> "" Then
                                    bUseSDTransfer = False
                                End If

                                If bUseSDTransfer Then
                                    samRecord(4) = Format(dSDTransfer, "#,##0.00")

                                    ' A one-pass loop used only so Exit For ends at the first
                                    ' matching case, each case splitting dSDTransfer across the
                                    ' three saved values. Example: saved LT 100, LT-to-SD 500, end
                                    ' 50 and transfer 450 fail the third test (400 < 450) and
                                    ' match the fourth, giving LT 50, LT-to-SD 450 and end 0.
                                    For bptaCtr As Integer = 1 To 1

                                        If ptaOrigLTToSDAmt = 0.0 Then
                                            ptaOrigLTAmt = 0.0
                                            ptaOrigLTToSDAmt = 0.0
                                            ptaOrigEndBal = dSDTransfer
                                            Exit For
                                        End If

                                        If ptaOrigLTAmt = 0.0 And ptaOrigEndBal = 0.0 Then
                                            If dSDTransfer > ptaOrigLTToSDAmt Then
                                                ptaOrigEndBal = dSDTransfer - ptaOrigLTToSDAmt
                                                ptaOrigLTAmt = 0.0
                                                Exit For
                                            End If
                                            ptaOrigLTAmt = 0.0
                                            ptaOrigLTToSDAmt = dSDTransfer
                                            ptaOrigEndBal = 0.0
                                            Exit For
                                        End If

                                        If ptaOrigLTToSDAmt - ptaOrigLTAmt >= dSDTransfer Then
                                            ptaOrigLTAmt = 0.0
                                            ptaOrigLTToSDAmt = dSDTransfer
                                            ptaOrigEndBal = 0.0
                                            Exit For
                                        End If

                                        If dSDTransfer <= ptaOrigLTToSDAmt Then
                                            ptaOrigLTAmt = dSDTransfer - (ptaOrigLTToSDAmt - ptaOrigLTAmt)
                                            ptaOrigLTToSDAmt = dSDTransfer
                                            ptaOrigEndBal = 0.0
                                            Exit For
                                        End If

                                        ptaOrigEndBal = dSDTransfer - ptaOrigLTToSDAmt
                                    Next

                                    Dim bClearLTOnCancel As Boolean = True
                                    ' On cancellation this month, the reversal is LT plus end
                                    ' balance with the row's sign; for an earlier cancellation the
                                    ' prior amount is the transfer minus LT-to-SD. In both cases
                                    ' the LT and end balances are then zeroed.
                                    If bCanceled And bClearLTOnCancel Then
                                        If bCanceledThisMonth Then
                                            dCancellationReversalAmountLT = ptaOrigLTAmt + ptaOrigEndBal
                                            dCancellationReversalAmountLT *= cScimus
                                        Else
                                            dCancellationReversalAmountLT = 0.0
                                            dCancellationPriorAmountLT = dSDTransfer - ptaOrigLTToSDAmt
                                        End If
                                        ptaOrigLTAmt = 0.0
                                        ptaOrigEndBal = 0.0
                                    End If

                                    ' These slots are read into the summary below before modUnpack
                                    ' restores the record.
                                    samRecord(24) = Format(ptaOrigLTAmt, "#,##0.00")
                                    samRecord(25) = Format(ptaOrigLTToSDAmt, "#,##0.00")
                                    samRecord(26) = Format(ptaOrigEndBal, "#,##0.00")
                                Else
                                    ' Grouped path: the calc reruns over the saved period with the
                                    ' transfer as the amount. For the run slot 6 is "9" and slot 2
                                    ' holds iLongTermMonths, cmChar and the original amount, e.g.
                                    ' "12", cmChar, "5,000.00"; both slots are put back
                                    ' afterwards.
                                    samRecord(4) = Format(dSDTransfer, "#,##0.00")
                                    amCF(1) = sCurFinDatEnd
                                    amCF(2) = sCurFinDatStart
                                    If samRecord(11) = "" Then
                                        qsubCalcOneRecord(1)
                                    Else
                                        Dim sSavedID As String = samRecord(2)
                                        samRecord(2) = CStr(iLongTermMonths) & CStr(cmChar) & Format(dImportedAmount, "#,##0.00")
                                        samRecord(6) = "9"
                                        If Not bRecognizeLTPercentageAsPercentage Then
                                            qsubCalcOneRecord(1)
                                        Else
                                            qsubCalcOneRecord(1)
                                        End If
                                        samRecord(6) = "1"
                                        samRecord(2) = sSavedID
                                    End If
                                    ' The long-term reversal and prior amounts are read in the
                                    ' same order as the short-term pair.
                                    dCancellationReversalAmountLT = pfunReverseCancellationAmount(cScimus, tempCancDate)
                                    dCancellationPriorAmountLT = dCancellationPriorAmountSubroutine
                                    iCalcCounter = 0
                                End If

                                Dim d1 As Double = cScimus
                                ' Slot 17 summary: amount, term and slots 24–26, joined with
                                ' backslashes and signed by cScimus, e.g. "-1,000.00\24\..." for a
                                ' negative row.
                                sLTSummary = Format(CDbl(samRecord(4)) * d1, "#,##0.00")
                                sLTSummary &= "\" & samRecord(7)
                                sLTSummary &= "\" & Format(CDbl(samRecord(24)) * d1, "#,##0.00")
                                sLTSummary &= "\" & Format(CDbl(samRecord(25)) * d1, "#,##0.00")
                                sLTSummary &= "\" & Format(CDbl(samRecord(26)) * d1, "#,##0.00")
                            End If

                            'now restore the record and the period
                            modUnpack(sPackedSamRecord)
                            ' Written after modUnpack so the summary is kept while the rest of the
                            ' record returns to its packed state.
                            samRecord(17) = sLTSummary
                            ' Puts back the period that was in force before the long-term runs,
                            ' which may already be the cancellation-adjusted amCF(1).
                            amCF(1) = sCurFinDatEnd
                            amCF(2) = sCurFinDatStart
                        End If

                        'make sure we have the original negative sign on the amounts
                        If cScimus < 0.0 AndAlso bCalculateTaxes = False Then
                            samRecord(4) = Format(CDbl(samRecord(4)) * cScimus, "#,##0.00")
                            samRecord(24) = Format(CDbl(samRecord(24)) * cScimus, "#,##0.00")
                            samRecord(25) = Format(CDbl(samRecord(25)) * cScimus, "#,##0.00")
                            samRecord(26) = Format(CDbl(samRecord(26)) * cScimus, "#,##0.00")
                        End If

                        ' Tax mode sets the term to the months left to the fiscal year end, plus
                        ' twelve, capped at the record term; a TAXTERM= value in the code cell
                        ' replaces that term.
                        If bCalculateTaxes Then
                            'determine taxterm
                            Dim tempSDAmount As Double = samRecord(4)
                            Dim tempLTTerm As Double = samRecord(7)
                            Dim postponed As Boolean = False
                            Dim postponedTerm As Double = 0.0

                            Try
                                Dim SplitL() As String
                                ' TAXTERM= is searched in the uppercased code cell, and its value
                                ' runs to the next space, e.g. "ABC TAXTERM=18 X" gives 18; a
                                ' parse failure leaves postponed False.
                                SplitL = Split(UCase(sArray(0)), "TAXTERM=")
                                If UBound(SplitL) > 0 AndAlso Trim(SplitL(1)) <> "" Then
                                    postponedTerm = CDbl(Split(SplitL(1), " ")(0))
                                    postponed = True
                                End If
                            Catch

                            End Try

                            Dim iDifference As Double

                            ' The start month is the first two characters of the MDY text; slot 18
                            ' replaces the begin date, and slot 8 in turn replaces either.
                            iDifference = CDbl(samRecord(3).Substring(0, 2))
                            If Trim(samRecord(18)) <> "" Then
                                iDifference = CDbl(samRecord(18).Substring(0, 2))
                            End If

                            If Trim(samRecord(8)) <> "" Then
                                iDifference = CDbl(samRecord(8).Substring(0, 2))
                            End If

                            ' Example: fiscal month 12 and start month 3 give 12+1-3 = 10, then
                            ' 22; fiscal month 6 and start month 12 give -5, then 7, then 19.
                            iDifference = iFiscalYearMonth + 1 - iDifference
                            If iDifference <= 0 Then
                                iDifference += 12
                            End If

                            iDifference += 12

                            If postponed Then
                                iDifference = postponedTerm
                                samRecord(7) = Format(iDifference, "#0")
                            End If

                            If iDifference > CDbl(samRecord(7)) Then iDifference = CDbl(samRecord(7))

                            samRecord(7) = Format(iDifference, "#0")
                            Dim iBackUpTerm As Integer = samRecord(27)
                            ' Once the life in slot 27 reaches the tax term, the record is fully
                            ' recognized. At equality slot 26 is added into slot 24; above it slot
                            ' 24 is cleared and slot 29 gets the positive span from the last
                            ' tax-term period to amCF(1). In both cases slot 25 takes the whole
                            ' amount, slots 26 and 28 are zeroed and slot 27 becomes the tax term.
                            If CDbl(samRecord(27)) >= iDifference Then
                                If CDbl(samRecord(27)) = iDifference Then
                                    samRecord(24) = Format(CDbl(samRecord(24)) + CDbl(samRecord(26)), "#,##0.00")
                                    samRecord(29) = "0"
                                Else
                                    samRecord(24) = "0.00"
                                    samRecord(29) = "0"
                                    Dim dCurrentPeriodDaysLeft As Long = 0

                                    Try
                                        Dim sMDY As String = samRecord(3)

                                        If Trim(samRecord(18)) <> "" Then
                                            sMDY = samRecord(18)
                                        End If

                                        If Trim(samRecord(8)) <> "" Then
                                            sMDY = samRecord(8)
                                        End If

                                        dCurrentPeriodDaysLeft = modCalcTime(modAddTime(modGetDate(sMDY, True), CInt(iDifference - 1), 1), modGetDate(amCF(1), True), 1)
                                        If dCurrentPeriodDaysLeft > 0 Then
                                            samRecord(29) = Format(dCurrentPeriodDaysLeft, "#0")
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If

                                samRecord(25) = samRecord(4)
                                samRecord(26) = "0"
                                samRecord(27) = Format(iDifference, "#0")
                                samRecord(28) = "0"
                            End If

                            If cScimus < 0.0 Then
                                samRecord(4) = Format(CDbl(samRecord(4)) * cScimus, "#,##0.00")
                                samRecord(24) = Format(CDbl(samRecord(24)) * cScimus, "#,##0.00")
                                samRecord(25) = Format(CDbl(samRecord(25)) * cScimus, "#,##0.00")
                                samRecord(26) = Format(CDbl(samRecord(26)) * cScimus, "#,##0.00")
                            End If

                        End If
                    End If

                    ' These were derived from unsigned amounts, so outside tax mode they take the
                    ' row's sign here.
                    If Not bCalculateTaxes AndAlso cScimus < 0.0 Then
                        If dLTCalculated <> 0.0 Then
                            dLTCalculated *= cScimus
                        End If
                        If dLTImported <> 0.0 Then
                            dLTImported *= cScimus
                        End If
                    End If

                    ' Columns E–H (indexes 4–7) that are present are joined with backslashes into
                    ' slot 13, e.g. "A\B\C" when column H is absent.
                    If UBound(sArray) > 3 Then
                        samRecord(13) = sArray(4)
                        If UBound(sArray) > 4 Then
                            samRecord(13) &= "\" & sArray(5)
                            If UBound(sArray) > 5 Then
                                samRecord(13) &= "\" & sArray(6)
                                If UBound(sArray) > 6 Then
                                    samRecord(13) &= "\" & sArray(7)
                                End If
                            End If
                        End If
                    End If

                End If
            End If

            ' Only a row with no messages becomes OK. Slot 2 switches from the term or date ID to
            ' the row code, and the label gains cancellation details, with reversal amounts shown
            ' only outside tax mode.
            If Trim(VROutput) = "" Then
                samRecord(16) = idorow
                samRecord(1) = "OK" : samRecord(2) = sArray(0)
                samRecord(30) = sArray(0)
                If bCanceled Then
                    samRecord(30) &= " Canceled: " & ShowAnyDate(tempCancDate) & " " & smdot
                    If bCanceledThisMonth Then
                        samRecord(30) &= " this month " & smdot
                        If bCalculateTaxes = False Then
                            samRecord(30) &= " SD Reversal: " & Format(dCancellationReversalAmountSD, "#,##0.00")
                            If dCancellationReversalAmountLT <> 0.0 Then
                                samRecord(30) &= " [Includes LT to SD transfer of " & Format(dCancellationReversalAmountLT, "#,##0.00") & "]"
                            End If
                        End If
                    End If
                End If
            End If

        Catch
            ' An unexpected exception gives one generic message; slot 1 keeps whatever status it
            ' had when the exception was thrown.
            VROutput &= "Unable to import/calculate this record" & smFeed
        End Try

PostPPQStage:

        amCF(1) = sCurrentFinDatStart
        amCF(2) = sCurrentFinDatEnd

        ' With fewer than two sources the heading uses the slot 30 label; otherwise it names the
        ' code, sheet and row taken from the EFN marker.
        If VROutput <> "" And idorow > 0 Then

            If alExcelFileNamesAndSheets.Count < 2 Then
                sRTB2 &= cmRed & cmBold & "ERROR " & cmSplit & "on Row " & samRecord(30) & smFeed
            Else
                sRTB2 &= cmRed & cmBold & "ERROR for: " & sArray(0) & smFeed
                If sRTB2 <> "" Then
                    sRTB2 &= "   Sheet: " & sWorksheetName & smFeed
                    sRTB2 &= "     Row: " & sWorksheetRow & smFeed
                End If
            End If

            ' If the failing row is the one named in the Copy from row box, and the box is not
            ' "1", a hint about header rows is added; a non-numeric box is ignored by the empty
            ' Catch.
            If Trim(TboxCopyRow.Text) <> "1" Then
                Try
                    Dim tempRowNumber As Integer
                    tempRowNumber = TboxCopyRow.Text
                    If idorow = tempRowNumber Then

                        sRTB2 &= "     NOTE: If the first copied row is a column header row, ""Copy from row"" (above) must be set to ""1"" in order for the system to treat as text." & smFeed
                    End If
                Catch

                End Try
            End If

            sRTB2 &= VROutput
        End If

        Return True
    End Function
End Class
