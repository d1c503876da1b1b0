' Builds the loan schedule list in ListView1 from the pasted import rows, along with the recap
' text shown in RTB2. The method resets the form-level accumulators and then converts
' alPastedArray through modfunFASBLoanPaymentStream. It unpacks each entry of almRecords into
' samRecord, adds a display row and adds its amounts into the per-type, group, worksheet and file
' totals. When the group or worksheet value changes between records, it emits a subtotal. After
' the loop it appends file recap rows, a net income row, an income-minus-expense row, an optional
' fee header row and an error row. Two passes are supported: the first stores each row's
' samRecord(25) minus samRecord(24) in alPass1Interest, and the second moves sCalcDate forward and
' uses those stored values to recompute samRecord(24) for the same row index.
Partial Public Class FormVALREREL310
    Inherits MasterForm
#Region "Chop"

    ''' <summary>
    ''' Works almost entirely through form-level fields (samRecord, almRecords, the totals arrays,
    ''' sRTB2), so callers must set bThisIsSecondPass, iSecondPeriodMonths and the import lists
    ''' before calling it. It reads alPass1Interest by row index on a second pass, so both passes
    ''' must see the records in the same order.
    ''' </summary>
    Private Sub psubFillListViewForLoans()

        ' These two sums receive samRecord(24) only for records whose ID contains "*", split by
        ' the "E" type flag in samRecord(6). Each is reported in the recap only when it is
        ' nonzero.
        Dim dExpenseIfNegative As Double = 0
        Dim dIncomeIfNegative As Double = 0
        ' The cursor, column headers, labels and menus are changed through ModInvokeDelegates
        ' helpers, like the other control updates in this method.
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() Cursor = Cursors.WaitCursor)
        ' alindex runs parallel to the rows added to ListView1: a data row stores its almRecords
        ' index as text, and the recap and header rows store "No".
        alindex = New ArrayList

        ' In totals-only mode the records are still accumulated, but only the first one that
        ' reaches the display step is added to the list (see the iWasRow check).
        If bAlwaysDoTotalsOnly = True Then
            bDoTotalsOnly = True
        Else
            bDoTotalsOnly = False
        End If

        'row begins with "None" = 0, "Income" or Expenses row count in 1 and 2
        Dim iWasRow As Integer = 0

        ' Matched by the EndUpdate call at the very end of the method, which runs on the canceled
        ' and empty paths as well.
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        ' Slot use: 0 sums the signed samRecord(8), 1 and 3 sum the signed samRecord(26), 2 holds
        ' the latest samRecord(19), and 4 sums samRecord(19) once per fee ID. Slots 3 and 4 feed
        ' the income-minus-expense row.
        iAmIndividualLoansCount = 0
        dFourFeesBookValue(0) = 0
        dFourFeesBookValue(1) = 0
        dFourFeesBookValue(2) = 0
        dFourFeesBookValue(3) = 0
        dFourFeesBookValue(4) = 0

        ' Sentinel chosen so that the first record's ID differs from it and is counted as a new
        ' fee ID in the book value step.
        Dim sFourFeesIDWas As String = "BeginTheReportWithThisValue"
        ' At this point samRecord still holds whatever was last unpacked. In multiple-fee mode the
        ' value is set again from record 0 inside the loop.
        sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)

        dFourFeesTotal(1) = 0 'Cash flow
        dFourFeesTotal(2) = 0 'Book value
        dFourFeesTotal(3) = 0 'Expense actual amounts
        ' Principal and imported balance are summed once per fee ID run in multiple-fee mode, so
        ' the recap can show principal without the duplicated fee rows. A balance that fails to
        ' convert is skipped.
        Dim dNonDuplicatedPrincipal As Double = 0
        Dim dImportedBalances As Double = 0
        Dim dTotalYield As Double = 0
        Dim z As Integer = 0
        Dim j As Integer = 0
        ' The extension arrays are indexed by type code 1 = income, 2 = expense, 3 = neither.
        ' Column 1 holds samRecord(16) times principal, column 2 holds samRecord(1) times
        ' principal, and column 3 holds principal alone. Dividing column 1 or 2 by column 3 later
        ' gives the principal-weighted rates.
        For z = 1 To 3
            For j = 1 To 3
                dGroupTotalExtensions(z, j) = 0
                dWorksheetTotalExtensions(z, j) = 0
                dFileTotalExtensions(z, j) = 0
            Next
        Next
        bThereWereErrors = False

        alGraph = New ArrayList
        Dim lvi As ListViewItem
        ' Rows are type codes. The loop only ever assigns 1, 2 or 3, so row 0 keeps a zero count
        ' and its recap line is skipped. Column 0 counts records, column 2 sums samRecord(24), and
        ' the other columns sum the list cells for samRecord(8), (25), (26), (19) and (27).
        Dim taf(3, 6) As Double
        psubZeroTheWorksheetTotals()
        Dim sLastWorksheetNumber As String = ""
        ' Becomes True once any record changes worksheet. After the loop it decides whether the
        ' last worksheet subtotal is shown and whether recap titles get ": File Totals".
        Dim bUpdatedWorksheetTotals As Boolean = False 'flag
        psubZeroTheGroupTotals()
        Dim sLastGroupName As String = ""
        ' Same role for group changes. It also decides whether the closing group name is swapped
        ' on the last record.
        Dim bUpdatedGroupTotals As Boolean = False 'flag

        Dim i As Integer = 0
        bUseYield = False

        ' sCalcDate is restored from sCalcDateWas at the end, because the second pass moves it
        ' forward by the period length.
        sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
        'Assumes that all records being imported will be in the sheet (if more than one sheet)
        sWasDate = sCalcDate
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(3).Text = modfunGetAlphaMonthTickYear(sCalcDate))
        almRecords = New ArrayList
        alFASBErrors = New ArrayList
        ' Captured before alPastedArray is replaced by the payment stream result. The +1 form of
        ' it is used at the end to close the progress bar.
        Dim iProgressBarCount As Integer = alPastedArray.Count 'set up progress bar 1
        alReDoArray = New ArrayList
        ' Keeps the pasted rows as they were before alPastedArray is reassigned below.
        alReDoArray.AddRange(alPastedArray)

        ' Marketing mode starts the recap text empty instead of with the imported row count.
        If bmMarketing = False Then
            sRTB2 = "Rows imported count: " + Format(alPastedArray.Count, "#,##0") + smFeed
        Else
            sRTB2 = ""
        End If
        If alExcelFileNamesAndSheets.Count > 0 Then
            sRTB2 += "Imported From:" + smFeed
            For i = 0 To alExcelFileNamesAndSheets.Count - 1
                Try
                    Dim splits() As String
                    ' Each entry is file name and sheet name joined by cmChar. For example, "Book"
                    ' + cmChar + "Sheet1" prints "Book" and then an indented "Sheet1". An entry
                    ' without the separator throws on splits(1) and is skipped after its file
                    ' line, if any, was added.
                    splits = Split(CStr(alExcelFileNamesAndSheets.Item(i)), cmChar, -1, CompareMethod.Text)
                    ' The file name is printed for the first entry only, unless multiple files are
                    ' allowed, in which case every entry prints its file name.
                    If i = 0 Or bmOkayToImportMultipleFiles = True Then
                        sRTB2 += splits(0) + smFeed
                    End If
                    sRTB2 += "        " + splits(1) + smFeed
                Catch ex As Exception
                End Try
            Next
        End If

        Dim folrow As Integer = 1
        Try
            ' Implicit string-to-Integer conversion: "3" gives 3, while blank or non-numeric text
            ' throws and falls back to 1.
            folrow = TboxCopyRow.Text
        Catch ex As Exception
            folrow = 1
        End Try

        ' Only when copying starts at row 1: the first pasted row is unpacked with the label "Row
        ' 0". bFirstRowPastedOkay is only ever set to True here, never cleared.
        If folrow = 1 And alPastedArray.Count > 0 Then
            'update latest row data with proper date format for FASBLoanPaymentStream
            Call modsubVALRERELUnpackFASBRecord(alPastedArray.Item(0), "Row 0", True)
            If bUnpackedOkay = True Then
                bFirstRowPastedOkay = True
            End If
        End If

        ' Stays empty unless this is a first pass with paydowns allowed. Its entries are then
        ' appended to the import error list after the payment stream call.
        Dim alPaydownRecords As ArrayList = New ArrayList
        Dim sCalcDateWas As String = sCalcDate
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(3).Text = modfunGetAlphaMonthTickYear(sCalcDate))
        ' The per-pass lists are recreated only on the first pass. The second pass needs
        ' alPass1Interest and the change lists built by the first.
        If bThisIsSecondPass = False Then
            alPass1Interest = New ArrayList
            alFASBPaymentChangeNumbers = New ArrayList
            alFASBPaymentChangeAmounts = New ArrayList
            alFASBLoanPaydownNumbers = New ArrayList
            alFASBLoanPaydownAmounts = New ArrayList
            alFASBLoanRateChangeNumbers = New ArrayList
            alFASBLoanRateChangeRates = New ArrayList
            If bAllowFASBLoanPaydown = True Then
                alPaydownRecords = pfunCreatePaydownList(alPastedArray)
            End If
            ' When fees are treated as principal, columns 6 and 7 carry payment and interest
            ' amounts, so their headers are renamed.
            If bmFASBLoanFeesAreInsteadPrincipal = True Then
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(6).Text = "Payment")
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(7).Text = "Interest")
            End If
        Else 'next month ...
            ' Takes the MM/DD/YYYY text and forces the day to 15, a day that exists in every
            ' month: "MM/" + "15" + "/YYYY". That date is then passed to modAddTime with
            ' iSecondPeriodMonths - 1 before it becomes the new sCalcDate.
            Dim da As Date = modAddTime(modGetDate(sCalcDate.Substring(0, 3) + "15" + sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1)
            sCalcDate = ChangeDateToMDY(da)
            ' The header takes the form start month, "-", end month and year, then "(N mos)". It
            ' is applied only when the period is longer than one month.
            Dim sprior As String = modFunGetAlphaMonth(sCalcDateWas) + "-" + modfunGetAlphaMonthTickYear(sCalcDate)
            sprior += "(" & iSecondPeriodMonths & "mos)"
            If iSecondPeriodMonths > 1 Then ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(3).Text = sprior)
            ' On a multi-month second pass, column 7 shows "N/A"; a single-month period keeps
            ' "Interest".
            If bmFASBLoanFeesAreInsteadPrincipal = True Then
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(7).Text = "N/A")
                If iSecondPeriodMonths = 1 Then
                    ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(7).Text = "Interest")
                End If
            End If
        End If

        ' When the progress bar was already canceled, nothing is built and the recap text is
        ' replaced with "Canceled".
        If bmCancelPBar = False Then

            ' ReDim without Preserve clears the graph arrays. They are sized to the period length
            ' on the second pass and to a single slot otherwise.
            If bThisIsSecondPass = True Then
                bmGraphAccumulateData = True
                imGraphPeriodInMonths = iSecondPeriodMonths
                ReDim imGraphMonthlyAmounts(imGraphPeriodInMonths)
                ReDim smGraphRowDescriptions(imGraphPeriodInMonths)
                ReDim imGraphMonthlyAmountsTWO(imGraphPeriodInMonths)
                ReDim imGraphMonthlyAmountsTHREE(imGraphPeriodInMonths)
            Else
                bmGraphAccumulateData = False
                imGraphPeriodInMonths = 0
                ReDim imGraphMonthlyAmounts(1)
                ReDim smGraphRowDescriptions(1)
                ReDim imGraphMonthlyAmountsTWO(1)
                ReDim imGraphMonthlyAmountsTHREE(1)
            End If

            ' Row count taken before the stream call replaces the list. It is used to report how
            ' many pasted rows did not become records.
            Dim rowcount0 As Integer = alPastedArray.Count
            ' After this call, almRecords is what the loop reads and alFASBErrors is what the
            ' error section lists.
            alPastedArray = modfunFASBLoanPaymentStream(sCalcDate, True, alPastedArray, folrow)
            If alPaydownRecords.Count > 0 Then
                ' Paydown entries are merged only while the error list has fewer than 200 entries.
                If alFASBErrors.Count < 200 Then alFASBErrors.AddRange(alPaydownRecords)
            End If
            alPaydownRecords = New ArrayList
            ' The listing starts at index 1, so a list holding only its first entry produces no
            ' error section.
            If alFASBErrors.Count > 1 Then
                bThereWereErrors = True
                sRTB2 += cmRed + cmBold + "Import Errors:" + smFeed
                For i = 1 To alFASBErrors.Count - 1
                    sRTB2 += CStr(alFASBErrors.Item(i)) + smFeed
                Next
                If rowcount0 > 0 And almRecords.Count > 0 Then
                    Try
                        ' One row is left out of the comparison. For example, 101 pasted rows and
                        ' 95 records report 5 rows not imported; a zero or negative result prints
                        ' nothing.
                        Dim rowsnotconverted As Integer = rowcount0 - 1 - almRecords.Count
                        If rowsnotconverted > 0 Then
                            sRTB2 += "Rows not imported " & rowsnotconverted & smFeed
                        End If
                    Catch
                    End Try
                End If
                sRTB2 += smFeed
                If alFASBErrors.Count > imMaxFASBimporterrors Then
                    qsubImportErrorCountExceeded(imMaxFASBimporterrors)
                End If
            End If

            ' The error list is emptied once its text has been written into sRTB2.
            alFASBErrors = New ArrayList 'clear the array so far
            sScheduleTotalLines = ""
            iAmScheduleTotalLines = 0
            Dim iOKCount As Integer = 0
            iAmImportErrorCount = 0

            If almRecords.Count > 0 Then
                If bAlwaysDoTotalsOnly = False Then
                    qsubPBar(-1, almRecords.Count, "Building list with " + Format(almRecords.Count, "#,##0") + " rows")
                Else
                    qsubPBar(-1, almRecords.Count, "Generating SubTotals for " + Format(almRecords.Count, "#,##0") + " records")
                End If

                Dim sTypeCode As String = " "
                ' Paired with modLVDone after the loop, or with modLVKill on cancel.
                modLVStart() 'start faster loading ... modListview

                For i = 0 To almRecords.Count - 1 'display num records
                    ' The progress bar and the cancel flag are only checked every
                    ' qfunBumpPbar(count) rows. After a cancel the code below the loop still runs,
                    ' including the closing subtotals and modLVDone, before the canceled message
                    ' is chosen.
                    If (i + 1) Mod ModForm.qfunBumpPbar(almRecords.Count) = 0 Then
                        qsubPBar(i + 1, 0, " ")
                        If bmCancelPBar = True Then
                            modLVKill()
                            Exit For
                        End If
                    End If

                    ' Fills samRecord from this record. Every samRecord index below refers to it
                    ' until modPack writes it back on the second pass.
                    Call modUnpack(CStr(almRecords.Item(i))) 'sets samrecord array unpacks the array

                    ' Seeding from record 0 means no subtotal fires for the first record. In
                    ' multiple-fee mode it also pre-counts the first fee ID, so the change test
                    ' below is False for i = 0 and nothing is counted twice.
                    If i = 0 Then 'store direct upper left group and worksheet
                        sLastWorksheetNumber = samRecord(42)
                        sLastGroupName = samRecord(43)
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                            sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                            dNonDuplicatedPrincipal += samRecord(19)  'add in the first value - debit or credit
                            Try
                                dImportedBalances += samRecord(46)
                            Catch ex As Exception
                            End Try
                        End If
                    End If

                    If bmFASBLoanFeesAreInsteadPrincipal = True Then 'The exported date for Credit/Debit is changed
                        ' The principal column takes samRecord(2), or "0.00" when samRecord(24) is
                        ' zero. samRecord(27) is reset before it is filled from samRecord(22).
                        samRecord(19) = samRecord(2)
                        If samRecord(24) = 0 Then samRecord(19) = "0.00"
                        samRecord(27) = "0.00"
                        If bThisIsSecondPass = False Or iSecondPeriodMonths = 1 Then
                            ' Keeps the text after the first backslash, so "A\B" gives "B"; text
                            ' without a backslash leaves "0.00".
                            Dim apart() As String = Split(samRecord(22), "\", -1, CompareMethod.Text)
                            If UBound(apart) > 0 Then
                                samRecord(27) = apart(1)
                            End If
                        Else
                            samRecord(27) = "0.00"
                        End If
                    End If
                    If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                        ' Detects a new fee ID run, so principal and balance are added once per
                        ' run. Records sharing an ID must be adjacent to count once; the subtotal
                        ' for the run is drawn before sFourFeesID moves to the new ID.
                        If sFourFeesID <> modfunRemoveDiamondsFromID(samRecord(30), True) Then
                            dNonDuplicatedPrincipal += samRecord(19)  'add in the first value - debit or credit
                            Try
                                dImportedBalances += samRecord(46)
                            Catch ex As Exception
                            End Try
                            If bDoTotalsOnly = False Then psubMultipleFeeIDTotals(samRecord(30))
                            sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                        End If
                    Else
                        ' Outside multiple-fee mode every record's balance is added; a value that
                        ' fails to convert is skipped.
                        Try
                            dImportedBalances += samRecord(46)
                        Catch ex As Exception
                        End Try
                    End If

                    ' The name is updated before the subtotal call, so the group routine receives
                    ' the new group's name. The worksheet check below passes the old number
                    ' instead.
                    If sLastGroupName <> samRecord(43) Then 'group totals ... display group totals for prior group
                        sLastGroupName = samRecord(43)
                        psubDisplayGroupTotals(sLastGroupName) 'display the totals
                        bUpdatedGroupTotals = True 'taking the prior totals so RESET
                    End If

                    ' On the last record, once a group change has occurred, the name for the
                    ' closing group total becomes smVALREREL10FinalGroupName. If the group already has
                    ' that name, a fixed fallback text is used instead.
                    If i = almRecords.Count - 1 Then
                        ' The swap only changes the label passed to the closing group subtotal
                        ' after the loop. This record's group comparison has already run.
                        If bUpdatedGroupTotals = True Then
                            If sLastGroupName = smVALREREL10FinalGroupName Then
                                sLastGroupName = "Group final but not assigned in worksheet"
                            Else
                                sLastGroupName = smVALREREL10FinalGroupName
                            End If
                        End If
                    End If

                    ' The finished worksheet's number is passed to the subtotal routine, and then
                    ' the tracker moves to the new worksheet.
                    If sLastWorksheetNumber <> samRecord(42) Then 'worksheet totals
                        psubDisplayWorksheetTotals(sLastWorksheetNumber) 'last total
                        sLastWorksheetNumber = samRecord(42)
                        bUpdatedWorksheetTotals = True 'count the TOTALS record
                    End If
                    ' An ID containing "*" anywhere sends samRecord(24) into the expense or income
                    ' figure for paid-off and missing loans.
                    If InStr(samRecord(30), "*") > 0 Then
                        If samRecord(6) = "E" Then
                            dExpenseIfNegative += samRecord(24)
                        Else
                            dIncomeIfNegative += samRecord(24)
                        End If
                    End If
                    ' iMaturedEarly counts only IDs that end with "*" and have a nonblank
                    ' samRecord(36). It is not reset in this method, so any earlier count carries
                    ' over.
                    If samRecord(36) <> "" Then
                        If InStr(samRecord(30), "*") > 0 Then 'a loan that was not present in the next worksheet, so maybe disposed of, but we don't know, so we will assume it matured.
                            Try
                                If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) = "*" Then iMaturedEarly += 1 '9-30
                            Catch
                            End Try
                        End If
                    End If

                    If bThisIsSecondPass = False Then
                        Try
                            ' First pass: the row's samRecord(25) minus samRecord(24) is stored at
                            ' the same index. For example, 1,250.00 and 1,000.00 store 250. A
                            ' failed conversion stores "0.00" so later indexes stay aligned.
                            alPass1Interest.Add(Decimal.Subtract(samRecord(25), samRecord(24)))
                        Catch
                            alPass1Interest.Add("0.00")
                        End Try
                    Else
                        Try
                            'save the start cost and end cost for each row for after the accumulate ...
                            Dim da As Decimal
                            ' Second pass: the stored first-pass amount is taken off this pass's
                            ' samRecord(25). For example, 1,400.00 minus the stored 250 makes
                            ' samRecord(24) 1,150.00, which is repacked into almRecords. On any
                            ' failure the record is left unchanged.
                            da = alPass1Interest(i)
                            da = Decimal.Subtract(samRecord(25), da)
                            samRecord(24) = Format(da, "#,##0.00")
                            almRecords.Item(i) = modPack()
                        Catch ex As Exception
                        End Try
                    End If

                    Dim dtsamrecord24 As Double = samRecord(24)
                    Dim dtsamrecord26 As Double = samRecord(26)
                    Dim dtsamrecord08 As Double = samRecord(8)
                    ' Expense rows negate samRecord(26) and samRecord(8) for the book value sums.
                    ' samRecord(24) is negated only later, in the multiple-fee total, when
                    ' bDisplayExpenseAsNegative is set.
                    If samRecord(6) = "E" Then
                        dtsamrecord26 *= -1
                        dtsamrecord08 *= -1
                    End If

                    dFourFeesBookValue(0) += dtsamrecord08
                    dFourFeesBookValue(1) += dtsamrecord26
                    dFourFeesBookValue(2) = samRecord(19)
                    dFourFeesBookValue(3) += dtsamrecord26
                    ' In multiple-fee mode the loan count and the principal in slot 4 grow once
                    ' per run of the same ID; otherwise they grow on every record.
                    If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                        Dim sNext As String = modfunRemoveDiamondsFromID(samRecord(30), True)
                        If sNext <> sFourFeesIDWas Then
                            dFourFeesBookValue(4) += samRecord(19)  'add in the first value - debit or credit
                            sFourFeesIDWas = sNext
                            iAmIndividualLoansCount += 1
                        End If
                    Else
                        dFourFeesBookValue(4) += samRecord(19)  'add in the first value - debit or credit
                        iAmIndividualLoansCount += 1
                    End If

                    If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                        ' Multiple-fee totals take only rows with a nonzero samRecord(24). A rate
                        ' times principal that fails to convert is left out of slot 2.
                        If dtsamrecord24 <> 0 Then
                            If samRecord(6) = "E" Then 'expense
                                If bDisplayExpenseAsNegative = True Then
                                    dtsamrecord24 *= -1
                                End If
                            End If
                            dFourFeesTotal(1) += dtsamrecord24 '9-20-2019 only record when nonzero with one exception
                            dFourFeesTotal(3) += samRecord(19)
                            Try
                                dFourFeesTotal(2) += samRecord(16) * samRecord(19)
                            Catch ex As Exception 'NAN
                            End Try
                        End If
                    End If

                    ' Any failure while building or totalling this row skips the rest of it
                    ' silently. iOKCount is reached only when every step succeeded.
                    Try
                        ' samRecord(1) and samRecord(16) are overwritten from 67 and 68 before
                        ' they are displayed and used in the rate extensions below.
                        samRecord(1) = samRecord(67)
                        samRecord(16) = samRecord(68)
                        ' The cell order here, ID then 16, 08, 24, 25, 26, 19 and 27, is what the
                        ' total loops below rely on when they read SubItems(j + 1).
                        lvi = pfunLVNewWHITEFiller(modfunRemoveDiamondsFromID(samRecord(30), False))
                        With lvi
                            .SubItems.Add(samRecord(16))
                            .SubItems.Add(samRecord(08))
                            .SubItems.Add(modbrackets(dtsamrecord24))
                            .SubItems.Add(samRecord(25))
                            .SubItems.Add(samRecord(26))
                            .SubItems.Add(samRecord(19))
                            .SubItems.Add(samRecord(27))
                            .SubItems.Add(ShowAnyDate(samRecord(3)))
                            .SubItems.Add(samRecord(07))
                            .SubItems.Add(samRecord(01))
                            Dim iIncomeTypeCode As Integer = 3
                            Dim dsamRecord04 As Double = samRecord(4)
                            Dim dsamRecord05 As Double = samRecord(5)
                            ' The type comes from comparing samRecord(4) and samRecord(5). For
                            ' example, 5 and 0 give Income (1); 0 and 5, or equal nonzero values
                            ' such as 3 and 3, give Expense (2). Both zero give None (3), or
                            ' Income when fees count as principal.
                            If dsamRecord04 = 0 And dsamRecord05 = 0 Then
                                iIncomeTypeCode = 3
                                sTypeCode = "N"
                                If bmFASBLoanFeesAreInsteadPrincipal Then
                                    iIncomeTypeCode = 1
                                    sTypeCode = "I"
                                End If
                            ElseIf dsamRecord04 > dsamRecord05 Then
                                iIncomeTypeCode = 1
                                sTypeCode = "I"
                            Else
                                iIncomeTypeCode = 2
                                sTypeCode = "E"
                            End If
                            .SubItems.Add(sTypeCode)
                            ' Coverage text is samRecord(54) followed directly by samRecord(53),
                            ' with no separator, when 53 is not blank.
                            Dim sSchedCoverageDates As String = samRecord(54)
                            If Trim(samRecord(53)) <> "" Then
                                sSchedCoverageDates += samRecord(53)

                            End If
                            If smVALREREL310CustomCode = "RALRATIA" Then 'Custom code for one customer
                                sSchedCoverageDates += " " + samRecord(09)
                            End If
                            .SubItems.Add(sSchedCoverageDates)

                            ' iWasRow is incremented after this test, so in totals-only mode only
                            ' the first record to reach it is shown, and its ID cell is replaced
                            ' by the sample notice.
                            If (bDoTotalsOnly = False) Or iWasRow = 0 Then

                                If bDoTotalsOnly = True Then
                                    .SubItems(0).Text = "SubTotals Only:  First record is shown as a sample"
                                End If

                                modLVAdd(ListView1, pfunLVBlue(lvi, 3, "3", False))
                                ' Stores the almRecords index for the row just added, linking the
                                ' list row to its record.
                                alindex.Add(CStr(i))
                            End If

                            iWasRow += 1
                            If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                                If bDoTotalsOnly = False Then
                                    ' The loop closes the last fee ID run itself, because no later
                                    ' ID change will trigger it.
                                    If i = almRecords.Count - 1 Then psubMultipleFeeIDTotals(samRecord(30))
                                End If
                            End If

                            Try
                                ' Both rate fields are weighted by principal. For example, rates 5
                                ' and 7 on principals 100 and 300 give (500 + 2100) / 400 = 6.5
                                ' when the recap divides column 1 by column 3.
                                dGroupTotalExtensions(iIncomeTypeCode, 1) += samRecord(16) * samRecord(19)
                                dGroupTotalExtensions(iIncomeTypeCode, 2) += samRecord(1) * samRecord(19)
                                dGroupTotalExtensions(iIncomeTypeCode, 3) += samRecord(19)
                                dWorksheetTotalExtensions(iIncomeTypeCode, 1) += samRecord(16) * samRecord(19)
                                dWorksheetTotalExtensions(iIncomeTypeCode, 2) += samRecord(1) * samRecord(19)
                                dWorksheetTotalExtensions(iIncomeTypeCode, 3) += samRecord(19)
                                dFileTotalExtensions(iIncomeTypeCode, 1) += samRecord(16) * samRecord(19)
                                dFileTotalExtensions(iIncomeTypeCode, 2) += samRecord(1) * samRecord(19)
                                dFileTotalExtensions(iIncomeTypeCode, 3) += samRecord(19)
                            Catch
                            End Try

                            ' Column 0 counts records of each type. Column 2 adds samRecord(24)
                            ' directly, because its list cell holds the modbrackets text rather
                            ' than the plain number.
                            taf(iIncomeTypeCode, 0) += 1 'count days by type
                            For j = 1 To 6
                                If j = 2 Then
                                    taf(iIncomeTypeCode, j) += samRecord(24) 'start cost
                                Else
                                    taf(iIncomeTypeCode, j) += lvi.SubItems(j + 1).Text
                                End If
                            Next
                            ' The worksheet and group tables get the same sums as taf, so their
                            ' subtotals match the file recap's layout.
                            dWorksheetTotals(iIncomeTypeCode, 0) += 1 'count days by type worksheet
                            For j = 1 To 6
                                If j = 2 Then
                                    dWorksheetTotals(iIncomeTypeCode, j) += samRecord(24) 'start cost
                                Else
                                    dWorksheetTotals(iIncomeTypeCode, j) += lvi.SubItems(j + 1).Text
                                End If
                            Next
                            dGroupTotals(iIncomeTypeCode, 0) += 1 'count days by type worksheet
                            For j = 1 To 6
                                If j = 2 Then
                                    dGroupTotals(iIncomeTypeCode, j) += samRecord(24) 'start cost
                                Else
                                    dGroupTotals(iIncomeTypeCode, j) += lvi.SubItems(j + 1).Text
                                End If
                            Next

                            iOKCount += 1

                        End With
                    Catch ex As Exception
                        ex.ToString()
                    End Try

                Next

                ' Closing subtotals are drawn only if the group or worksheet changed at least
                ' once; with a single group or sheet, the file totals stand alone.
                If bUpdatedGroupTotals = True Then
                    psubDisplayGroupTotals(sLastGroupName) 'display the file true totals
                End If
                If bUpdatedWorksheetTotals = True Then
                    psubDisplayWorksheetTotals(sLastWorksheetNumber) 'display the file true totals
                End If
                'sets listview loadtimer to false ... modListview
                modLVDone(ListView1)
                If bmCancelPBar = False Then
                    If almRecords.Count > 0 Then
                        Dim iRowCount As Integer = 0
                        iAmImportErrorCount = 0 'added 09/10/2018
                        sRTB2 += "Recap:" + smFeed
                        ' One recap row for each type with records. Row 0 never has a count, so at
                        ' most income, expense and none rows appear.
                        For i = 0 To 3
                            Dim dsamRecord08 As Double = taf(i, 2)
                            Dim sLine4Left As String = "None"
                            sTypeCode = "N"
                            Select Case i
                                Case 0
                                    sLine4Left = "None"
                                Case 1
                                    sLine4Left = sIncome
                                    ' The type letter comes from sPD: its second character for
                                    ' income and its first for expense.
                                    sTypeCode = sPD.Substring(1, 1)
                                    If bUpdatedWorksheetTotals Or bUpdatedGroupTotals Then
                                        sLine4Left += ": File Totals"
                                    End If
                                Case 2
                                    ' The expense start-cost sum is sign-flipped for display in
                                    ' the recap row.
                                    If dsamRecord08 <> 0 Then dsamRecord08 *= -1
                                    sLine4Left = sExpense
                                    sTypeCode = sPD.Substring(0, 1)
                                    If bUpdatedWorksheetTotals Or bUpdatedGroupTotals Then
                                        sLine4Left += ": File Totals"
                                    End If
                                Case 3
                            End Select
                            If taf(i, 0) > 0 Then
                                iRowCount += 1
                                Dim sWeightedLowerYield As String = ""
                                ' Weighted rates are shown only when both the extension and the
                                ' principal are nonzero, formatted to five decimals; a failed
                                ' division leaves the cell blank.
                                If dFileTotalExtensions(i, 1) <> 0 And dFileTotalExtensions(i, 3) <> 0 Then 'comment on 4/25/2018
                                    Try
                                        sWeightedLowerYield = Format(dFileTotalExtensions(i, 1) / dFileTotalExtensions(i, 3), "#0.00000")
                                    Catch ex As Exception
                                        sWeightedLowerYield = ""
                                    End Try
                                End If
                                Dim sWeightedHigherYield As String = ""
                                If dFileTotalExtensions(i, 2) <> 0 And dFileTotalExtensions(i, 3) <> 0 Then '4/25/2018
                                    Try
                                        sWeightedHigherYield = Format(dFileTotalExtensions(i, 2) / dFileTotalExtensions(i, 3), "#0.00000")
                                    Catch ex As Exception
                                        sWeightedHigherYield = ""
                                    End Try
                                End If

                                Dim sTotalCountRow As String = "File totals: " + sLine4Left + "   Count: " + Format(taf(i, 0), "#,##0")
                                If sWeightedLowerYield <> "" Or sWeightedHigherYield <> "" Then
                                    sTotalCountRow += "   Rates are $Weighted"
                                End If
                                lvi = pfunLVNewWHITEFiller(sTotalCountRow)
                                lvi.BackColor = ModColorST3
                                With lvi
                                    .SubItems.Add(sWeightedLowerYield)
                                    .SubItems.Add(Format(taf(i, 1), "#,##0.00")) 'amount
                                    .SubItems.Add(modbrackets(dsamRecord08)) 'book value at the beginning
                                    .SubItems.Add(Format(taf(i, 3), "#,##0.00"))
                                    .SubItems.Add(Format(taf(i, 4), "#,##0.00"))
                                    .SubItems.Add(Format(taf(i, 5), "#,##0.00"))
                                    .SubItems.Add(Format(taf(i, 6), "#,##0.00"))
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(sWeightedHigherYield)
                                    .SubItems.Add(sTypeCode)
                                    .SubItems.Add("")
                                    If i = 1 Or i = 2 Or i = 3 Then
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvi, 3, "3", False))
                                        alindex.Add("No")
                                    Else
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                        alindex.Add("No")
                                    End If
                                    ' Each total row is added to sScheduleTotalLines: rows are
                                    ' separated by smdot and cells by cmChar, and
                                    ' iAmScheduleTotalLines counts the rows.
                                    If sScheduleTotalLines <> "" Then
                                        sScheduleTotalLines += smdot
                                    End If
                                    sScheduleTotalLines += lvi.SubItems(0).Text
                                    iAmScheduleTotalLines += 1
                                    For j = 1 To lvi.SubItems.Count - 1
                                        sScheduleTotalLines += cmChar + lvi.SubItems(j).Text 'delimeter should not be a comma.
                                    Next

                                    If i = 1 Or i = 2 Then
                                        ' The recognition figure is the row's bracketed
                                        ' samRecord(24) sum, labelled with the current column 3
                                        ' header text.
                                        sRTB2 += sLine4Left + " Total recognition for " + ListView1.Columns.Item(3).Text + ": " + lvi.SubItems(3).Text + smFeed
                                    Else
                                        sRTB2 += sLine4Left + smFeed
                                    End If
                                    sRTB2 += lvi.SubItems(1).Text + smFeed
                                    If bmFASBLoanFeesAreInsteadPrincipal = False Then sRTB2 += sPrincipal + ": " + lvi.SubItems(6).Text + smFeed
                                    sRTB2 += "-------------------" + smFeed
                                End With
                            End If
                        Next
                        ' iRowCount counts the types that had records, so the net row needs at
                        ' least two types.
                        If iRowCount > 1 Then 'don't display NetIncome if only Expense or only Income.
                            If bmFASBLoanFeesAreInsteadPrincipal = False Then '9/29/2018
                                ' Expense and none extensions are folded into the income slot, so
                                ' after this point dFileTotalExtensions(1, *) holds the combined
                                ' values.
                                dFileTotalExtensions(1, 1) += (dFileTotalExtensions(2, 1) + dFileTotalExtensions(3, 1))
                                dFileTotalExtensions(1, 2) += (dFileTotalExtensions(2, 2) + dFileTotalExtensions(3, 2))
                                dFileTotalExtensions(1, 3) += (dFileTotalExtensions(2, 3) + dFileTotalExtensions(3, 3))
                                Dim sWeightedLowerYield As String = ""
                                If dFileTotalExtensions(1, 1) <> 0 And dFileTotalExtensions(1, 3) <> 0 Then 'comment on 4/25/2018
                                    Try
                                        sWeightedLowerYield = Format(dFileTotalExtensions(1, 1) / dFileTotalExtensions(1, 3), "#0.00000")
                                    Catch ex As Exception
                                        sWeightedLowerYield = ""
                                    End Try
                                End If
                                Dim sWeightedHigherYield As String = ""
                                If dFileTotalExtensions(1, 2) <> 0 And dFileTotalExtensions(1, 3) <> 0 Then 'comment on 4/25/2018
                                    Try
                                        sWeightedHigherYield = Format(dFileTotalExtensions(1, 2) / dFileTotalExtensions(1, 3), "#0.00000")
                                    Catch ex As Exception
                                        sWeightedHigherYield = ""
                                    End Try
                                End If
                                ' The sum of the income and expense samRecord(24) totals, reported
                                ' later as the journal total.
                                dTotalYield = taf(1, 2) + taf(2, 2)
                                sTypeCode = ""
                                Dim sNetIncomeRecap As String = ": Net Income recap"
                                Dim sTotalCountRow As String = "File totals" + sNetIncomeRecap + "   Count: " + Format(taf(1, 0) + taf(2, 0) + taf(3, 0), "#,##0")
                                If sWeightedLowerYield <> "" Or sWeightedHigherYield <> "" Then
                                    sTotalCountRow += "   Rates are $Weighted"
                                End If
                                lvi = pfunLVNewWHITEFiller(sTotalCountRow)
                                lvi.BackColor = ModColorST3
                                With lvi
                                    .SubItems.Add(sWeightedLowerYield)
                                    .SubItems.Add(Format(taf(1, 1) + taf(2, 1) + taf(3, 1), "#,##0.00")) 'amount
                                    ' Unlike the other cells, which add all three types, this cell
                                    ' shows income minus expense.
                                    .SubItems.Add(modbrackets(taf(1, 2) - taf(2, 2))) 'slightly different
                                    .SubItems.Add(Format(taf(1, 3) + taf(2, 3) + taf(3, 3), "#,##0.00"))
                                    .SubItems.Add(Format(taf(1, 4) + taf(2, 4) + taf(3, 4), "#,##0.00"))
                                    .SubItems.Add(Format(taf(1, 5) + taf(2, 5) + taf(3, 5), "#,##0.00"))
                                    .SubItems.Add(Format(taf(1, 6) + taf(2, 6) + taf(3, 6), "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add(sWeightedHigherYield)
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvi, 3, "3", False))
                                    alindex.Add("No")
                                    If sScheduleTotalLines <> "" Then
                                        sScheduleTotalLines += smdot
                                    End If
                                    sScheduleTotalLines += lvi.SubItems(0).Text
                                    iAmScheduleTotalLines += 1
                                    For j = 1 To lvi.SubItems.Count - 1
                                        sScheduleTotalLines += cmChar + lvi.SubItems(j).Text 'delimeter should never be a comma.
                                    Next
                                End With
                            End If
                        End If

                        ' Needs at least two types or multiple-fee mode, plus nonzero book value
                        ' slots 3 and 4.
                        If (iRowCount > 1 Or bmVALREREL10CreateMultipleRecordsForMultipleFees = True) AndAlso (dFourFeesBookValue(3) <> 0 And dFourFeesBookValue(4) <> 0) Then
                            Try
                                Dim sTotalsTitle As String = "Income Totals - Expense Totals"
                                If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                                    sTotalsTitle += " for " + Format(iAmIndividualLoansCount, "#0") + " individual records"
                                End If
                                lvi = pfunLVNewWHITEFiller(sTotalsTitle)
                                With lvi
                                    ' These cells copy from whichever row is last in ListView1 at
                                    ' this point: the net income row when it was added, otherwise
                                    ' the last recap row.
                                    .SubItems.Add(ListView1.Items.Item(ListView1.Items.Count - 1).SubItems(1).Text)
                                    .SubItems.Add(modbrackets(taf(1, 1) - taf(2, 1) - taf(3, 1))) 'slightly different
                                    .SubItems.Add(ListView1.Items.Item(ListView1.Items.Count - 1).SubItems(3).Text)
                                    ' The principal difference is shown as an absolute value.
                                    Dim sbal As Double = Math.Abs(taf(1, 3) - taf(2, 3) - taf(3, 3))
                                    .SubItems.Add(modbrackets(sbal))
                                    .SubItems.Add(Format(dFourFeesBookValue(3), "#,##0.00"))
                                    .SubItems.Add(Format(dFourFeesBookValue(4), "#,##0.00"))
                                    ' Shows slot 4 (principal once per fee ID) minus slot 3
                                    ' (signed samRecord(26) sum).
                                    .SubItems.Add(Format(dFourFeesBookValue(4) - dFourFeesBookValue(3), "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add(ListView1.Items.Item(ListView1.Items.Count - 1).SubItems(10).Text)
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .UseItemStyleForSubItems = False

                                    ' The row has 13 cells (text plus 12 subitems), so indexes 0
                                    ' to 12 cover all of them.
                                    For j = 0 To 12
                                        .SubItems(j).BackColor = FormTestColors.LblClassicGrayLighter.BackColor
                                    Next
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvi, 0, "3", True))
                                    alindex.Add("No")
                                    If sScheduleTotalLines <> "" Then
                                        sScheduleTotalLines += smdot
                                    End If
                                    sScheduleTotalLines += lvi.SubItems(0).Text
                                    iAmScheduleTotalLines += 1
                                    For j = 1 To lvi.SubItems.Count - 1
                                        sScheduleTotalLines += cmChar + lvi.SubItems(j).Text 'delimeter should never be a comma or semicolon.
                                    Next
                                End With
                            Catch ex As Exception
                                ex.ToString()
                            End Try
                        End If

                        ' The recap lines below are written only when at least one row was fully
                        ' processed.
                        If iOKCount > 0 Then
                            Dim dsubtotalprincipal As Double
                            For i = 0 To 3
                                ' Column 5 of taf sums the principal cells, samRecord(19), across
                                ' all types.
                                dsubtotalprincipal += taf(i, 5)
                            Next
                            sRTB2 += "Total OK Count: " + Format(iOKCount, "#,##0") + smFeed
                            If bmFASBLoanFeesAreInsteadPrincipal = False Then
                                sRTB2 += sPrincipal + ": " + Format(dsubtotalprincipal, "#,##0.00") + smFeed
                                If bmVALREREL10CreateMultipleRecordsForMultipleFees = True And dNonDuplicatedPrincipal <> 0 Then
                                    sRTB2 += "NonDuplicated " + sPrincipal + ": " + Format(dNonDuplicatedPrincipal, "#,##0.00") + smFeed
                                End If
                                If dImportedBalances <> 0 Then
                                    ' The balance label depends only on whether
                                    ' bmVALREREL310IsActive is set.
                                    If bmVALREREL310IsActive = True Then
                                        sRTB2 += "Imported Current Balances: " + Format(dImportedBalances, "#,##0.00") + smFeed
                                    Else
                                        sRTB2 += "Imported Original Balances: " + Format(dImportedBalances, "#,##0.00") + smFeed
                                    End If
                                End If
                                If dTotalYield <> 0 Then
                                    sRTB2 += "Journal total debits and credits: " + Format(dTotalYield, "#,##0.00") + smFeed
                                End If
                            End If
                            If iSecondPeriodMonths > 1 Then
                                sRTB2 += "Accumulated and Balances are ""as of"" ending month." + smFeed
                            End If
                            If iMaturedEarly > 0 Then
                                sRTB2 += "* = Early payoff.  ""Loan ID*"" count: " & iMaturedEarly & smFeed
                            End If
                            If dExpenseIfNegative <> 0 Then
                                sRTB2 += "Total Expense this month for Paid Off and Missing Loans with * " + Format(dExpenseIfNegative, "#,##0.00") + smFeed
                            End If
                            If dIncomeIfNegative <> 0 Then
                                sRTB2 += "Total Income this month for Paid Off and Missing Loans with * " + Format(dIncomeIfNegative, "#,##0.00") + smFeed
                            End If

                            sRTB2 += "Double click any row record to view its entire schedule." + smFeed
                            If bThereWereErrors = True Then
                                sRTB2 += cmRed + "Please note above error(s)." + smFeed 'security - user knows if allowed to review import files.
                            End If
                            ' The multiple-fee header text becomes the column 2 caption and is
                            ' also added to the list as its own row.
                            If bmVALREREL10ImportMultipleFees = True Then
                                sRTB2 += smVALREREL10ImportMultipleFeesTheirColumnHeaders + smFeed
                                Dim smustadd As String = "Deferral"
                                Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                    Case 0
                                        smustadd += " (D-E)"
                                    Case 1
                                        smustadd += " (P-Q)"
                                    Case 2
                                        smustadd += " (T-U)"
                                    Case 3
                                        smustadd += " (X-Y)"
                                    Case 4
                                        smustadd += "ALL"
                                End Select
                                Try
                                    ' Indexes 0 to 3 take their header from
                                    ' smVALREREL10ColumnHeadersPTX at the next index up. Index 4 keeps
                                    ' "Deferral" + "ALL". If anything fails here, the text built
                                    ' so far is kept.
                                    If imVALREREL10ImportMultipleFeesColumnNumber < 4 Then
                                        ' For indexes 0 to 3, the Select text above is replaced
                                        ' entirely. For example, index 1 takes the header at index
                                        ' 2, plus " (F-G)" when fees come from Excel.
                                        smustadd = smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1)

                                        If bmVALREREL310ImportFeesFromExcel = True Then
                                            Select Case imVALREREL10ImportMultipleFeesColumnNumber '4/16/2018
                                                Case 0
                                                    smustadd += " (B-C)"
                                                Case 1
                                                    smustadd += " (F-G)"
                                                Case 2
                                                    smustadd += " (J-K)"
                                                Case 3
                                                    smustadd += " (N-O)"
                                            End Select
                                        End If
                                        ' This custom code then overrides the text. Indexes 0 and
                                        ' 1 become plain "Income" and "Expense", and indexes 2 and
                                        ' 3 keep the header with a range suffix appended.
                                        If smVALREREL310CustomCode = "RALRATIA" Then 'Custom code for one customer
                                            Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                                Case 0
                                                    smustadd = "Income"
                                                Case 1
                                                    smustadd = "Expense"
                                                Case 2
                                                    smustadd += " (J-K)"
                                                Case 3
                                                    smustadd += " (N-O)"
                                            End Select 'modified from "+" to "(j-k)" 7/12/2019
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(2).Text = smustadd)
                                ' Marketing mode changes only the header;
                                ' smVALREREL10DeferralDescription still receives the built text.
                                If bmMarketing = True Then ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(2).Text = "Deferral") '11/17/18
                                smVALREREL10DeferralDescription = smustadd
                                ' The header row has 13 cells to match the other rows.
                                lvi = pfunLVNewWHITEFiller(smVALREREL10ImportMultipleFeesTheirColumnHeaders)
                                With lvi
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                alindex.Add("No")
                            End If
                            ' The error row is padded to the current column count, and only its
                            ' first cell is colored.
                            If bThereWereErrors = True Then
                                lvi = pfunLVNewWHITEFiller("Error(s)")
                                For i = 1 To ListView1.Columns.Count - 1
                                    lvi.SubItems.Add(" ")
                                Next
                                lvi.UseItemStyleForSubItems = False
                                lvi.SubItems(0).BackColor = FColors.LblError.BackColor
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                            ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                                Label1.Visible = True
                                Label1.BringToFront()
                                Label1.Refresh()
                            End Sub)
                        End If
                        ' The menus are enabled whenever records existed and the run was not
                        ' canceled, even if no row was processed without error.
                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                            mMenuF2.Enabled = True
                            mMenuF3.Enabled = True
                        End Sub)
                    Else
                        sRTB2 += "No records detected." + smFeed
                    End If
                Else
                    sRTB2 += "Process was canceled." + smFeed
                End If
                ' Uses the row count from before the conversion, plus one.
                qsubPBar(iProgressBarCount + 1, 0, " ") 'remove progress bar 1
            Else
                sRTB2 += "No records were imported." + smFeed
            End If
        Else
            sRTB2 = "Canceled" + smFeed
        End If
        ' The recap text built above is written to RTB2 once, on every path.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
        ' Restores the date that a second pass had moved forward.
        sCalcDate = sCalcDateWas 'restore original value
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
    End Sub

#End Region

End Class
