' Builds the retrospective loan listing in ListView1 and the recap text shown in RTB2. It resets
' shared totals and flags, takes column headings from the first pasted row, and runs the pasted
' rows through modfunFASBLoanPaymentStream501. It then walks almRecords, adding one row per record
' and accumulating group, worksheet and file totals; group and worksheet totals are flushed
' whenever the IDs in record fields 43 and 42 change. After the loop it appends file-total,
' net-income, income-minus-expense, fee-header, error and sign-explanation rows, and it builds
' sScheduleTotalLines from the totals rows. A second pass (bThisIsSecondPass) reads the per-record
' values that the first pass stored in alPass1Interest, so the first pass must run first over the
' same records in the same order.
Partial Public Class FormVALREREL502Retro
    Inherits MasterForm

    'psubFillListViewForLoans
    '----------------------
    Private Sub psubFillListViewForLoans()
        Dim iHold As Integer
        Dim dAmTotalPrincipal As Double
        '---------------------------------------------------------------------
        'psubFillListViewForLoans - begin
        Try
            iHold = ModDocVALREREL.al310MasterFilePriorMonthCHANGES.Count
        Catch
        End Try
        ' Module-level flags and lists are reset at the start of every build so values from an
        ' earlier build are not carried in. The "UNKNOWN" heading stays in place only when the
        ' first pasted row has fewer than fourteen fields, because the header step below stops at
        ' the first missing field.
        ModFASBUSCLoans501.bRetroTotalAdditionalFees = False ' 12-4
        ModFASBUSCLoans501.smVALREREL502ColumnHeader13 = "UNKNOWN"
        alBalanceChanges = New ArrayList()
        ModFASBClients.alFASBLoanBalanceNumbers = New ArrayList()
        ModFASBClients.alFASBLoanBalanceAmounts = New ArrayList()
        ModFASBUSCLoans501.iRetroViewWhichSchedule = 0
        ModFASBUSCLoans501.iRetroViewScheduleShowMaxPaydownsRow = 9999
        bSignsWereReversed = False
        iSignsWereReversed = 0
        ' UI changes are passed as lambdas to the ModInvokeDelegates helpers instead of touching
        ' the controls directly; the rest of the method keeps to this pattern for column headings,
        ' labels and menus.
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() Cursor = Cursors.WaitCursor)
        alindex = New ArrayList()
        ' When bDoTotalsOnly is set, the record loop lists only the first record, relabelled as a
        ' sample, but it still adds every record into the totals.
        If bAlwaysDoTotalsOnly = True Then
            bDoTotalsOnly = True
        Else
            bDoTotalsOnly = False
        End If
        Dim iAmImportedRowRecordCount As Integer
        Dim iEnd As Integer

        iAmImportedRowRecordCount = 0
        ' BeginUpdate is paired with the EndUpdate at the end of the method, which runs on every
        ' path, including a cancel and an empty import.
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        iAmIndividualLoansCount = 0
        ' The dFourFeesBookValue slots are used as follows. Slots 0, 1 and 3 accumulate the signed
        ' principal and interest change amounts. Slot 2 holds field 19 of the latest record. Slot
        ' 4 sums field 19 once per loan. Slots 3 and 4 feed the income-minus-expense row.
        dFourFeesBookValue(0) = 0
        dFourFeesBookValue(1) = 0
        dFourFeesBookValue(2) = 0
        dFourFeesBookValue(3) = 0
        dFourFeesBookValue(4) = 0
        ' This sentinel can't match a real loan ID, so the first record always counts as a new
        ' loan when individual loans are counted.
        Dim sFourFeesUniqueIDTotaled As String = "BeginTheReportWithThisValue"
        ' samRecord here still holds whatever record was last unpacked; the value is set again
        ' from the first record of almRecords inside the loop.
        sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
        dFourFeesTotal(1) = 0
        dFourFeesTotal(2) = 0
        dFourFeesTotal(3) = 0
        Dim dFourFeesTotalOriginalBal As Double
        Dim dFourFeesTotalCurrentBal As Double
        Dim dSort As Double
        Dim II As Integer
        Dim jj As Integer

        ' The extension arrays are indexed by worksheet index 1 to 3 and by column 1 to 3. Column
        ' 1 holds rate times balance, column 2 holds field 1 times balance, and column 3 holds the
        ' balance. Dividing column 1 or 2 by column 3 later gives balance-weighted averages.
        For II = 1 To 3
            For jj = 1 To 3
                dGroupTotalExtensions(II, jj) = 0
                dWorksheetTotalExtensions(II, jj) = 0
                dFileTotalExtensions(II, jj) = 0
            Next
        Next

        bThereWereErrors = False
        ModListView.alGraph = New ArrayList()
        Dim item As ListViewItem
        ' Rows of dFileTotals are worksheet indexes 0 to 3, and the loop fills only 1 to 3. Column
        ' 0 is the record count. Column 2 is the sum of field 24. Columns 1 and 3 to 6 are read
        ' back from list sub-items 2 and 4 to 7.
        Dim dFileTotals(3, 6) As Double
        psubZeroTheWorksheetTotals()
        Dim sOldWorksheetTotalID As String = ""
        Dim bDoWorksheetTotals As Boolean = False
        psubZeroTheGroupTotals()
        Dim sOldGroupTotalID As String = ""
        Dim bDoGroupTotals As Boolean = False
        Dim iPointer As Integer = 0
        bUseYield = False
        ' sCalcDate drives the period heading and the payment-stream run. The second pass moves it
        ' forward, and it is put back to the picker date at the very end.
        sCalcDate = moddata.ChangeToMDY(DP1.Value.ToShortDateString)
        sWasDate = sCalcDate
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(3).text = moddata.modfunGetAlphaMonthTickYear(sCalcDate))
        almRecords = New ArrayList()
        alFASBErrors = New ArrayList()
        ' The count is captured before alPastedArray is replaced by the payment-stream result, so
        ' the final progress update uses the number of rows that were actually pasted.
        Dim iAmFirstPassImportCount As Integer = alPastedArray.Count
        ' alReDoArray is a new list holding the entries pasted before the reassignment below, so
        ' it keeps the original rows after alPastedArray points at the processed list.
        alReDoArray = New ArrayList()
        alReDoArray.AddRange(alPastedArray)
        ' In marketing mode the recap starts empty instead of with the imported row count.
        If bmMarketing = False Then sRTB2 = "Rows imported count: " & Format(alPastedArray.Count, "#,##0") & smFeed Else sRTB2 = ""
        If alExcelFileNamesAndSheets.Count > 0 Then
            sRTB2 &= "Imported From:" & smFeed
            Dim iFileIndex As Integer
            Dim xExcelInfo As String()
            For iFileIndex = 0 To alExcelFileNamesAndSheets.Count - 1
                Try
                    ' Each entry is a file name and a sheet name separated by cmChar. The file
                    ' name is written only for the first entry unless multiple-file import is
                    ' allowed, and every sheet name is indented under it. An entry without a
                    ' separator writes its whole text as the file name, then fails on the missing
                    ' sheet part, and the rest of that entry is skipped.
                    xExcelInfo = Split(CStr(alExcelFileNamesAndSheets(iFileIndex)), cmChar, -1, CompareMethod.Text)
                    If iFileIndex = 0 Or bmOkayToImportMultipleFiles = True Then sRTB2 &= xExcelInfo(0) & smFeed
                    sRTB2 &= "        " & xExcelInfo(1) & smFeed
                Catch ex As Exception
                End Try
            Next
        End If
        ' The value is 1 on every path, so the first-row unpack below runs whenever any row was
        ' pasted; the same value is passed on to each payment-stream run.
        Dim bUnpackedFromQuickRecord As Integer = 1
        Try
            bUnpackedFromQuickRecord = 1
        Catch
            bUnpackedFromQuickRecord = 1
        End Try
        Dim xList As String()
        Try
            ' Column headings and field names come from the first pasted row: field 0 for the ID
            ' column, fields 3, 4 and 5 for names, field 5 for the principal label, and field 13
            ' for the stored header. A short row stops at the first missing index, and the
            ' assignments made before it remain.
            xList = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(0).text = Trim(xList(0)))
            saFName(30) = Trim(xList(0))
            saShortFName(30) = saFName(30)
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(6).text = Trim(xList(5)))
            sParOrPrincipal = Trim(xList(5))
            sPrincipal = sParOrPrincipal
            saFName(4) = Trim(xList(3))
            saShortFName(4) = saFName(4)
            saFName(5) = Trim(xList(4))
            saShortFName(5) = saFName(5)
            saFName(19) = Trim(xList(5))
            saShortFName(19) = saFName(19)
            ModFASBUSCLoans501.smVALREREL502ColumnHeader13 = UCase(Trim(xList(13)))
        Catch ex As Exception
        End Try
        If bUnpackedFromQuickRecord = 1 And alPastedArray.Count > 0 Then
            ' The first pasted row is unpacked on its own, labelled "Row 0", only so that
            ' bFirstRowPastedOkay can be raised when it unpacks; this method never lowers that
            ' flag.
            modsubVALRERELUnpackFASBRecordVALREREL501(alPastedArray(0), "Row 0", True)
            If bUnpackedOkay = True Then bFirstRowPastedOkay = True
        End If

        Dim almPayments As New ArrayList()
        ' sAsOfDateName keeps the picker date. The second-pass period label is built from it, and
        ' it restores sCalcDate on exit.
        Dim sAsOfDateName As String = sCalcDate
        sCalcDateRetain = sCalcDate
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(3).text = moddata.modfunGetAlphaMonthTickYear(sCalcDate))
        ' The first pass clears the interest, paydown and rate-change lists that later passes
        ' read, and it builds the paydown messages only when paydowns are allowed. The second pass
        ' keeps those lists and only moves the calculation date.
        If bThisIsSecondPass = False Then
            alPass1Interest = New ArrayList()
            ModFASBClients.alFASBLoanPaydownNumbers = New ArrayList()
            ModFASBClients.alFASBLoanPaydownAmounts = New ArrayList()
            ModFASBClients.alFASBLoanRateChangeNumbers = New ArrayList()
            ModFASBClients.alFASBLoanRateChangeRates = New ArrayList()

            If ModFASBClients.bAllowFASBLoanPaydown = True Then almPayments = pfunCreatePaydownList(alPastedArray)
            If ModFASB.bmFASBLoanFeesAreInsteadPrincipal Then
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(6).text = "Payment")
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(7).text = "Interest")
            End If
        Else
            ' The day part of the date text is replaced with 15 by keeping the first three
            ' characters and everything from the sixth onward. For text in MM/DD/YYYY form, this
            ' keeps the month and year. iSecondPeriodMonths minus 1 is then passed to modAddTime,
            ' so a one-month period passes 0.
            Dim tDate As Date = modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1)
            sCalcDate = ChangeDateToMDY(tDate)
            sCalcDateRetain = sCalcDate
            ' The heading reads start month, a dash, the end month with its tick year, and the
            ' month count in parentheses; it replaces the column 3 heading only when the period is
            ' longer than one month.
            Dim sPeriodType As String = modFunGetAlphaMonth(sAsOfDateName) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
            sPeriodType &= "(" & iSecondPeriodMonths & "mos)"
            If iSecondPeriodMonths > 1 Then ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(3).text = sPeriodType)
            ' With fees treated as principal, the interest column is labelled "N/A" for
            ' multi-month periods and keeps "Interest" for a one-month period.
            If ModFASB.bmFASBLoanFeesAreInsteadPrincipal Then
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(7).text = "N/A")
                If iSecondPeriodMonths = 1 Then ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(7).text = "Interest")
            End If
        End If
        ' If the progress bar was already canceled, nothing below runs, and the recap text is
        ' replaced, not appended, with "Canceled".
        If bmCancelPBar = False Then
            If bThisIsSecondPass = True Then
                ' The graph arrays get one slot per month of the second period, or a single slot
                ' otherwise; accumulation is switched off in both cases.
                bmGraphAccumulateData = False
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

            ' In multiple-fee mode, a preliminary payment-stream run is made with the mode
            ' switched off and column 0 selected. Its return value is discarded. The mode is then
            ' switched back on with column 4, whatever column was set before, and the error list
            ' from that run is cleared so its messages never reach the report.
            If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = False
                ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber = 0
                qsubPBar(-1, alPastedArray.Count, "Preparing Multiple Fees for amortization " & Format(alPastedArray.Count, "#,##0") & " rows")
                modfunFASBLoanPaymentStream501(sCalcDate, True, alPastedArray, bUnpackedFromQuickRecord)
                ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True
                ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber = 4
                ModFASB.alFASBErrors = New ArrayList()
            End If ' ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
            ' The main run replaces alPastedArray with its result; it is skipped if the
            ' preliminary run was canceled.
            If bmCancelPBar = False Then alPastedArray = modfunFASBLoanPaymentStream501(sCalcDate, True, alPastedArray, bUnpackedFromQuickRecord)
            If almPayments.Count > 0 Then
                ' Paydown messages are appended only while the error list holds fewer than 200
                ' entries, but then all of them are appended, so the list can go past 200.
                If ModFASB.alFASBErrors.Count < 200 Then ModFASB.alFASBErrors.AddRange(almPayments)
            End If '.count > 0 then
            almPayments = New ArrayList()
            ' Entry 0 of the error list is never reported; errors are flagged only when there are
            ' at least two entries. For example, a list of three entries prints entries 1 and 2.
            ' qsubImportErrorCountExceeded is called only when the count passes
            ' imMaxFASBimporterrors.
            If ModFASB.alFASBErrors.Count > 1 Then
                bThereWereErrors = True
                sRTB2 &= cmRed & cmBold & "Import Errors:" & smFeed
                For iPointer = 1 To ModFASB.alFASBErrors.Count - 1
                    sRTB2 &= CStr(ModFASB.alFASBErrors(iPointer)) & smFeed
                Next
                sRTB2 &= smFeed
                If ModFASB.alFASBErrors.Count > imMaxFASBimporterrors Then qsubImportErrorCountExceeded(imMaxFASBimporterrors)
            End If
            ' The shared error list is emptied after it has been reported, so the next build
            ' starts with none.
            ModFASB.alFASBErrors = New ArrayList()
            sScheduleTotalLines = ""
            iAmScheduleTotalLines = 0
            iEnd = 0
            iAmImportErrorCount = 0
            If almRecords.Count > 0 Then
                If bAlwaysDoTotalsOnly = False Then
                    qsubPBar(-1, almRecords.Count, "Building list with " & Format(almRecords.Count, "#,##0") & " rows")
                Else
                    qsubPBar(-1, almRecords.Count, "Generating SubTotals for " & Format(almRecords.Count, "#,##0") & " records")
                End If
                ' sCaseChar is declared outside the loop but is assigned for every record before
                ' it is added to that record's row.
                Dim sCaseChar As String = " "
                ModListView.modLVStart()
                For iPointer = 0 To almRecords.Count - 1
                    ' The progress bar updates and the cancel check run only once every
                    ' qfunBumpPbar(count) records. On cancel the list build is killed and the loop
                    ' exits. Pending group and worksheet totals are still flushed after the loop,
                    ' and the recap then reports the cancel.
                    If (iPointer + 1) Mod (ModForm.qfunBumpPbar(almRecords.Count)) = 0 Then
                        qsubPBar(iPointer + 1, 0, " ")
                        If bmCancelPBar = True Then
                            ModListView.modLVKill()
                            Exit For 'loop
                        End If
                    End If
                    ' modUnpack loads the packed record into the shared samRecord array, which
                    ' every step below reads and some steps overwrite.
                    modUnpack(CStr(almRecords(iPointer)))
                    Dim sPassNaString As String = samRecord(24)
                    ' The first record seeds both break IDs so no total is flushed on it. In
                    ' multiple-fee mode it also sets sFourFeesID and adds its balances, because
                    ' the per-record ID comparison below would otherwise treat it as already
                    ' counted.
                    If iPointer = 0 Then
                        sOldWorksheetTotalID = samRecord(42)
                        sOldGroupTotalID = samRecord(43)
                        If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                            sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                            dFourFeesTotalOriginalBal += CDbl(samRecord(19))
                            Try
                                dFourFeesTotalCurrentBal += CDbl(samRecord(46))
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                    If ModFASB.bmFASBLoanFeesAreInsteadPrincipal = True Then
                        ' With fees treated as principal, field 19 is taken from field 2 and is
                        ' zeroed when field 24 is zero. Field 27 defaults to zero.
                        samRecord(19) = samRecord(2) 'all values hold for principal in upm worksheet
                        If CDbl(samRecord(24)) = 0 Then samRecord(19) = "0.00" ' 2-12-09
                        samRecord(27) = "0.00"
                        If bThisIsSecondPass = False Or iSecondPeriodMonths = 1 Then
                            ' Field 27 takes the text after the first backslash in field 22, on
                            ' the first pass or on a one-month second pass. For example, "x\12.50"
                            ' gives "12.50", and text with no backslash leaves "0.00".
                            Dim samTotal As String() = Split(samRecord(22), "\", -1, CompareMethod.Text)
                            If UBound(samTotal) > 0 Then samRecord(27) = samTotal(1)
                        Else
                            samRecord(27) = "0.00"
                        End If
                    End If
                    If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                        ' A record's balances are added only when its ID, with the diamonds
                        ' removed, differs from sFourFeesID. Unless only totals are shown,
                        ' psubMultipleFeeIDTotals is then called with the raw ID.
                        If sFourFeesID <> modfunRemoveDiamondsFromID(samRecord(30), True) Then
                            dFourFeesTotalOriginalBal += CDbl(samRecord(19))
                            Try
                                dFourFeesTotalCurrentBal += CDbl(samRecord(46))
                            Catch ex As Exception
                            End Try
                            If bDoTotalsOnly = False Then psubMultipleFeeIDTotals(samRecord(30))
                        End If '<>
                    Else '<>ImportMultipleFees) if no multiple fees then on false flag just use first row total
                        ' Without multiple fees, every record's field 46 is added to the
                        ' current-balance total, and non-numeric values are skipped.
                        Try
                            dFourFeesTotalCurrentBal += CDbl(samRecord(46))
                        Catch ex As Exception
                        End Try
                    End If '=ImportMultipleFees)
                    Dim sGroupRowID As String = samRecord(43)
                    ' The stored group ID is updated before the call, so psubDisplayGroupTotals
                    ' receives the ID of the record that starts the new group. The call also comes
                    ' before this record's amounts are added to the group totals.
                    If sOldGroupTotalID <> samRecord(43) Then '  3-19-09
                        sOldGroupTotalID = samRecord(43)
                        psubDisplayGroupTotals(sOldGroupTotalID)
                        bDoGroupTotals = True
                    End If
                    ' On the last record, the name used by the final group-totals call after the
                    ' loop is swapped for smVALREREL10FinalGroupName. If the current ID already equals
                    ' that name, a fixed label is used instead.
                    If iPointer = almRecords.Count - 1 Then
                        If bDoGroupTotals = True Then
                            If sOldGroupTotalID = smVALREREL10FinalGroupName Then
                                sOldGroupTotalID = "Group final but not assigned in worksheet"
                            Else
                                sOldGroupTotalID = smVALREREL10FinalGroupName
                            End If
                        End If
                    End If
                    ' Worksheet totals are shown under the ID that just ended and only then take
                    ' the new one; the flag makes sure the last worksheet is flushed after the
                    ' loop.
                    If sOldWorksheetTotalID <> samRecord(42) Then
                        psubDisplayWorksheetTotals(sOldWorksheetTotalID)

                        sOldWorksheetTotalID = samRecord(42)
                        bDoWorksheetTotals = True
                    End If
                    ' A record counts as an early payoff when it has an end date in field 36 and
                    ' its ID in field 30 ends with an asterisk; an asterisk elsewhere in the ID
                    ' does not count.
                    If CStr(samRecord(36)) <> "" Then ' end date: matured early has an end date for that month
                        If InStr(samRecord(30), "*") > 0 Then
                            Try
                                If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) = "*" Then
                                    iMaturedEarly += 1
                                End If
                            Catch
                            End Try
                        End If
                    End If
                    ' The first pass stores field 25 minus field 24 for each record, or "0.00"
                    ' when either field is not numeric, so the list index matches the record
                    ' index.
                    If bThisIsSecondPass = False Then
                        Try
                            alPass1Interest.Add(CDec(samRecord(25)) - CDec(samRecord(24)))
                        Catch
                            alPass1Interest.Add("0.00")
                        End Try
                    Else
                        Try
                            ' The second pass rebuilds field 24 as field 25 minus the first-pass
                            ' value, then repacks the record into almRecords. For example, a
                            ' stored 900.00 and a field 25 of 1,300.00 give 400.00. A missing
                            ' index leaves field 24 as it was.
                            Dim dDec As Decimal = alPass1Interest(iPointer)
                            dDec = CDec(samRecord(25)) - dDec
                            samRecord(24) = Format(dDec, "#,##0.00")
                            almRecords(iPointer) = modPack()
                        Catch
                        End Try
                    End If
                    ' dCheck is this month's recognition from field 24, or zero when the field
                    ' isn't numeric.
                    Dim dCheck As Double = 0
                    Try
                        dCheck = CDbl(samRecord(24))
                    Catch
                    End Try
                    ' Expense amounts are negated when the expense display flag is set. A record
                    ' is flagged as sign-reversed when an expense ends up positive or an income
                    ' ends up negative. For example, with the flag set, an expense of -50 becomes
                    ' 50 and is counted.
                    If dCheck <> 0 AndAlso samRecord(6) = "E" AndAlso bDisplayExpenseAsNegative = True Then dCheck *= -1
                    Dim bWasLessThanZero As Boolean = False
                    Select Case samRecord(6)
                        Case "E"
                            If dCheck > 0 Then
                                bSignsWereReversed = True
                                bWasLessThanZero = True
                                iSignsWereReversed += 1
                            End If
                        Case "I"
                            If dCheck < 0 Then
                                bSignsWereReversed = True
                                bWasLessThanZero = True
                                iSignsWereReversed += 1
                            End If
                    End Select
                    ' End-of-period interest and principal changes are negated for expense records
                    ' before they are summed into the book values.
                    Dim dInterestChangedEnd As Double = CDbl(samRecord(26))
                    Dim dPrincipalChangedEnd As Double = CDbl(samRecord(8))
                    If samRecord(6) = "E" Then ' ending balances as expenses should be negative
                        dInterestChangedEnd *= -1
                        dPrincipalChangedEnd *= -1
                    End If
                    dFourFeesBookValue(0) += dPrincipalChangedEnd
                    dFourFeesBookValue(1) += dInterestChangedEnd
                    dFourFeesBookValue(2) = CDbl(samRecord(19))
                    dFourFeesBookValue(3) += dInterestChangedEnd
                    Dim sLoanIDBreakGen As String
                    ' In multiple-fee mode, a loan is counted and its field 19 added only when its
                    ' ID differs from the previous record's ID. For example, IDs A, A, B, A count
                    ' three loans. Without multiple fees, every record counts once.
                    If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                        sLoanIDBreakGen = modfunRemoveDiamondsFromID(samRecord(30), True)
                        If sLoanIDBreakGen <> sFourFeesUniqueIDTotaled Then
                            dFourFeesBookValue(4) += CDbl(samRecord(19))
                            sFourFeesUniqueIDTotaled = sLoanIDBreakGen
                            iAmIndividualLoansCount += 1
                        End If
                    Else
                        dFourFeesBookValue(4) += CDbl(samRecord(19))
                        iAmIndividualLoansCount += 1
                    End If
                    ' Multiple-fee totals take in only records with non-zero recognition. They sum
                    ' the amount, the balance, and rate times balance.
                    If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True AndAlso dCheck <> 0 Then ' 3-19-09 added the dcheck
                        dFourFeesTotal(1) += dCheck
                        dFourFeesTotal(3) += CDbl(samRecord(19))
                        Try
                            dFourFeesTotal(2) += (CDbl(samRecord(16)) * CDbl(samRecord(19)))
                        Catch ex As Exception
                        End Try
                    End If

                    Try
                        ' An early payoff date is appended to the ID shown in the first column,
                        ' and the diamonds are then removed with the False option.
                        Dim sScheduleID As String = samRecord(30)
                        If samRecord(36) <> "" Then
                            Try
                                sScheduleID &= "EarlyPayoff:" & ShowAnyDate(samRecord(36))
                            Catch ex As Exception
                            End Try
                        End If
                        ' Sub-items 1 to 10 hold fields 16, 8, the bracketed dCheck, 25, 26, 19,
                        ' 27, the date from field 3, 7 and 1, followed by the case letter and the
                        ' status. The totals loops below read numbers back from these positions,
                        ' so the order must not change.
                        item = pfunLVNewWHITEFiller(modfunRemoveDiamondsFromID(sScheduleID, False))
                        item.SubItems.Add(samRecord(16))
                        item.SubItems.Add(samRecord(8))

                        item.SubItems.Add(modbrackets(dCheck))
                        item.SubItems.Add(samRecord(25))

                        item.SubItems.Add(samRecord(26)) 'PrincipalAndInterestChanged

                        item.SubItems.Add(samRecord(19))
                        item.SubItems.Add(samRecord(27))
                        item.SubItems.Add(ShowAnyDate(samRecord(3)))
                        item.SubItems.Add(samRecord(7))
                        item.SubItems.Add(samRecord(1))

                        ' Records are classified by original versus current balance. Both zero
                        ' gives index 3 and "N", or index 1 and "I" with fees as principal.
                        ' Original greater than current gives 1 and "I". Anything else gives 2 and
                        ' "E". For example, 1,000 against 800 gives "I", and equal non-zero
                        ' balances give "E".
                        Dim iWorkSheetIndex As Integer = 3 ' up/expense/diff = 0/1/2/3
                        Dim dOrigBal As Double = CDbl(samRecord(4))

                        Dim dLoanCurrentBalance As Double = CDbl(samRecord(5))
                        If dOrigBal = 0 And ' changed3-18 to 0 from 0.00
                            dLoanCurrentBalance = 0 Then
                            iWorkSheetIndex = 3
                            sCaseChar = "N"
                            If ModFASB.bmFASBLoanFeesAreInsteadPrincipal = True Then
                                iWorkSheetIndex = 1
                                sCaseChar = "I"
                            End If
                        ElseIf dOrigBal > dLoanCurrentBalance Then
                            iWorkSheetIndex = 1
                            sCaseChar = "I"
                        Else
                            iWorkSheetIndex = 2
                            sCaseChar = "E"
                        End If
                        item.SubItems.Add(sCaseChar)
                        Dim sLoanStatus As String
                        ' The status shown is field 54, followed by field 53 when that field is
                        ' not blank.
                        sLoanStatus = (samRecord(54))
                        If Trim(samRecord(53)) <> "" Then sLoanStatus &= samRecord(53)
                        item.SubItems.Add(sLoanStatus)
                        ' A row is listed unless only totals are shown, in which case only the
                        ' first record is listed. The colour code passed to pfunLVBlue depends on
                        ' whether the sign was reversed.
                        If bDoTotalsOnly = False Or iAmImportedRowRecordCount = 0 Then
                            If bDoTotalsOnly = True Then item.SubItems.Item(0).Text = "SubTotals Only:  First record is shown as a sample"
                            If bWasLessThanZero = False Then
                                ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(item, 3, "3", False))
                            Else
                                ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(item, 3, "5", False))
                            End If
                            ' alindex gets the record index for each listed record row and "No"
                            ' for every other row added here, so a listed row can be traced back
                            ' to its position in almRecords.
                            alindex.Add(CStr(iPointer))
                        End If
                        iAmImportedRowRecordCount += 1
                        ' In multiple-fee mode, the last record triggers one more fee-ID total so
                        ' the final loan is shown.
                        If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True AndAlso bDoTotalsOnly = False AndAlso iPointer = almRecords.Count - 1 Then
                            psubMultipleFeeIDTotals(samRecord(30))
                        End If
                        Try
                            ' Field 16 and field 1 are each weighted by balance. For example,
                            ' balances of 100 and 300 at rates 5 and 7 sum to 2,600 over 400,
                            ' which later shows as 6.50000. A non-numeric field stops the
                            ' remaining additions for this record.
                            dGroupTotalExtensions(iWorkSheetIndex, 1) += CDbl(samRecord(16)) * CDbl(samRecord(19))
                            dGroupTotalExtensions(iWorkSheetIndex, 2) += CDbl(samRecord(1)) * CDbl(samRecord(19))
                            dGroupTotalExtensions(iWorkSheetIndex, 3) += CDbl(samRecord(19))

                            dWorksheetTotalExtensions(iWorkSheetIndex, 1) += CDbl(samRecord(16)) * CDbl(samRecord(19))
                            dWorksheetTotalExtensions(iWorkSheetIndex, 2) += CDbl(samRecord(1)) * CDbl(samRecord(19))
                            dWorksheetTotalExtensions(iWorkSheetIndex, 3) += CDbl(samRecord(19))

                            dFileTotalExtensions(iWorkSheetIndex, 1) += CDbl(samRecord(16)) * CDbl(samRecord(19))
                            dFileTotalExtensions(iWorkSheetIndex, 2) += CDbl(samRecord(1)) * CDbl(samRecord(19))
                            dFileTotalExtensions(iWorkSheetIndex, 3) += CDbl(samRecord(19))
                        Catch
                        End Try
                        ' The file, worksheet and group totals get the same count and column sums.
                        ' A value that can't be converted jumps to the Catch, leaves the sums
                        ' already added in place, and skips the count in iEnd.
                        dFileTotals(iWorkSheetIndex, 0) += 1
                        For iCount As Integer = 1 To 6
                            If iCount = 2 Then
                                dFileTotals(iWorkSheetIndex, iCount) += CDbl(samRecord(24))
                            Else
                                dFileTotals(iWorkSheetIndex, iCount) += CDbl(item.SubItems.Item(iCount + 1).Text)
                            End If
                        Next
                        dWorksheetTotals(iWorkSheetIndex, 0) += 1
                        For iCount As Integer = 1 To 6
                            If iCount = 2 Then
                                dWorksheetTotals(iWorkSheetIndex, iCount) += CDbl(samRecord(24))
                            Else
                                dWorksheetTotals(iWorkSheetIndex, iCount) += CDbl(item.SubItems.Item(iCount + 1).Text)
                            End If
                        Next
                        dGroupTotals(iWorkSheetIndex, 0) += 1
                        For iCount As Integer = 1 To 6
                            If iCount = 2 Then
                                dGroupTotals(iWorkSheetIndex, iCount) += CDbl(samRecord(24))
                            Else
                                dGroupTotals(iWorkSheetIndex, iCount) += CDbl(item.SubItems.Item(iCount + 1).Text)
                            End If
                        Next
                        ' iEnd counts only the records that got through every step, and it decides
                        ' whether the summary lines are written.
                        iEnd += 1
                    Catch ex As Exception
                        ex.ToString()
                    End Try
                Next
                ' The final flush uses the group name chosen on the last record and the last
                ' worksheet ID, and it runs even when the loop was canceled.
                If bDoGroupTotals = True Then psubDisplayGroupTotals(sOldGroupTotalID)
                If bDoWorksheetTotals = True Then psubDisplayWorksheetTotals(sOldWorksheetTotalID)
                modLVDone(ListView1)
                If bmCancelPBar = False Then
                    If almRecords.Count > 0 Then
                        Dim ichart As Integer = 0
                        iAmImportErrorCount = 0 ' as of 1-13-10 only display the error count once
                        sRTB2 &= "Recap:" & smFeed
                        ' One file-total row is written per worksheet index that has records.
                        ' Income takes its debit or credit letter from the second character of
                        ' sPD, and expense takes it from the first. The expense amount is negated,
                        ' so -250 shows as 250.
                        For iPointer = 0 To 3
                            Dim dEnd As Double = dFileTotals(iPointer, 2)
                            Dim sSubTitle As String = "None"
                            Dim sTransposeP_D As String = "N"
                            Select Case iPointer
                                Case 0
                                    sSubTitle = "None"
                                Case 1
                                    sSubTitle = sIncome
                                    sTransposeP_D = sPD.Substring(1, 1)
                                    If bDoWorksheetTotals = True Or bDoGroupTotals = True Then sSubTitle &= ": File Totals"
                                Case 2
                                    If dEnd <> 0 Then dEnd *= -1 'we always want a debit for change due to time
                                    sSubTitle = sExpense
                                    sTransposeP_D = sPD.Substring(0, 1)
                                    If bDoWorksheetTotals = True Or bDoGroupTotals = True Then sSubTitle &= ": File Totals"
                                Case 3
                            End Select

                            ' The weighted rates are field 16 and field 1 averaged by balance, to
                            ' five places. Each is left blank when its sum or the balance sum is
                            ' zero, which also keeps the division from running on zero.
                            If dFileTotals(iPointer, 0) > 0 Then
                                ichart += 1
                                Dim sName0 As String = ""
                                If dFileTotalExtensions(iPointer, 1) <> 0 And dFileTotalExtensions(iPointer, 3) <> 0 Then
                                    Try
                                        sName0 = Format(dFileTotalExtensions(iPointer, 1) / dFileTotalExtensions(iPointer, 3), "#0.00000")
                                    Catch
                                        sName0 = ""
                                    End Try
                                End If
                                Dim sName2 As String = ""
                                If dFileTotalExtensions(iPointer, 2) <> 0 And dFileTotalExtensions(iPointer, 3) <> 0 Then
                                    Try
                                        sName2 = Format(dFileTotalExtensions(iPointer, 2) / dFileTotalExtensions(iPointer, 3), "#0.00000")
                                    Catch
                                        sName2 = ""
                                    End Try
                                End If
                                Dim sFoot As String = "File totals: " & sSubTitle & "   Count: " & Format(dFileTotals(iPointer, 0), "#,##0")
                                If sName0 <> "" Or sName2 <> "" Then sFoot &= "   Rates are $Weighted"
                                item = pfunLVNewWHITEFiller(sFoot)
                                item.BackColor = ModColorST3
                                With item
                                    .SubItems.Add(sName0)
                                    .SubItems.Add(Format(dFileTotals(iPointer, 1), "#,##0.00"))

                                    'item should be negative for a reversal of an income
                                    .SubItems.Add(modbrackets(dEnd))
                                    .SubItems.Add(Format(dFileTotals(iPointer, 3), "#,##0.00"))
                                    .SubItems.Add(Format(dFileTotals(iPointer, 4), "#,##0.00"))

                                    .SubItems.Add(Format(dFileTotals(iPointer, 5), "#,##0.00"))

                                    .SubItems.Add(Format(dFileTotals(iPointer, 6), "#,##0.00"))

                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(sName2)
                                    .SubItems.Add(sTransposeP_D)
                                    .SubItems.Add("")
                                    ' Indexes 1 to 3 are added through pfunLVBlue and index 0 is
                                    ' added plain; every one of these rows gets "No" in alindex.
                                    If iPointer = 1 Or iPointer = 2 Or iPointer = 3 Then ' blue colored line
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(item, 3, "3", False))
                                        alindex.Add("No")
                                    Else
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, item)
                                        alindex.Add("No")
                                    End If

                                End With
                                ' sScheduleTotalLines holds one entry per totals row. Entries are
                                ' separated by smdot, and within an entry the sub-item texts are
                                ' joined by cmChar. iAmScheduleTotalLines counts the entries.
                                If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                sScheduleTotalLines &= item.SubItems.Item(0).Text 'need to build for sheet total lines
                                iAmScheduleTotalLines += 1

                                For iiAdd As Integer = 1 To item.SubItems.Count - 1
                                    sScheduleTotalLines &= cmChar & item.SubItems.Item(iiAdd).Text
                                Next

                                ' Income and expense rows write their column 3 recognition to the
                                ' recap, headed by the current column 3 heading, followed by the
                                ' weighted rate and, unless fees are treated as principal, the
                                ' principal total.
                                If iPointer = 1 Or iPointer = 2 Then
                                    sRTB2 &= sSubTitle & " Total recognition for " & ListView1.Columns(3).Text & ": " & item.SubItems.Item(3).Text & smFeed
                                Else
                                    sRTB2 &= sSubTitle & smFeed
                                End If

                                sRTB2 &= item.SubItems.Item(1).Text & smFeed
                                If ModFASB.bmFASBLoanFeesAreInsteadPrincipal = False Then sRTB2 &= sPrincipal & ": " & item.SubItems.Item(6).Text & smFeed
                                sRTB2 &= "-------------------" & smFeed

                            End If
                        Next
                        Dim sFeedback As String
                        ' A net row is written when more than one category has records and fees
                        ' are not treated as principal. The expense and other extensions are
                        ' folded into row 1, so the rates are weighted over all records. The net
                        ' amount is income minus expense in field 24, and dSort keeps their sum.
                        If ichart > 1 AndAlso ModFASB.bmFASBLoanFeesAreInsteadPrincipal = False Then
                            dFileTotalExtensions(1, 1) += dFileTotalExtensions(2, 1) + dFileTotalExtensions(3, 1)
                            dFileTotalExtensions(1, 2) += dFileTotalExtensions(2, 2) + dFileTotalExtensions(3, 2)
                            dFileTotalExtensions(1, 3) += dFileTotalExtensions(2, 3) + dFileTotalExtensions(3, 3)
                            Dim sName0 As String = ""
                            If dFileTotalExtensions(1, 1) <> 0 And dFileTotalExtensions(1, 3) <> 0 Then
                                Try
                                    sName0 = Format(dFileTotalExtensions(1, 1) / dFileTotalExtensions(1, 3), "#0.00000")
                                Catch
                                    sName0 = ""
                                End Try
                            End If
                            Dim sName2 As String = ""
                            If dFileTotalExtensions(1, 2) <> 0 And dFileTotalExtensions(1, 3) <> 0 Then
                                Try
                                    sName2 = Format(dFileTotalExtensions(1, 2) / dFileTotalExtensions(1, 3), "#0.00000")
                                Catch
                                    sName2 = ""
                                End Try
                            End If
                            dSort = dFileTotals(1, 2) + dFileTotals(2, 2)
                            Dim sP_D As String = ""
                            sFeedback = ": Net Income recap"
                            Dim sFoot As String = "File totals" & sFeedback & "   Count: " & Format(dFileTotals(1, 0) + dFileTotals(2, 0) + dFileTotals(3, 0), "#,##0")
                            If sName0 <> "" Or sName2 <> "" Then sFoot &= "   Rates are $Weighted"
                            item = pfunLVNewWHITEFiller(sFoot)
                            item.BackColor = ModColorST3

                            With item
                                .SubItems.Add(sName0)
                                .SubItems.Add(Format(dFileTotals(1, 1) + dFileTotals(2, 1) + dFileTotals(3, 1), "#,##0.00"))
                                .SubItems.Add(modbrackets(CDbl(dFileTotals(1, 2) - dFileTotals(2, 2))))
                                .SubItems.Add(Format(dFileTotals(1, 3) + dFileTotals(2, 3) + dFileTotals(3, 3), "#,##0.00"))
                                .SubItems.Add(Format(dFileTotals(1, 4) + dFileTotals(2, 4) + dFileTotals(3, 4), "#,##0.00"))
                                .SubItems.Add(Format(dFileTotals(1, 5) + dFileTotals(2, 5) + dFileTotals(3, 5), "#,##0.00"))
                                .SubItems.Add(Format(dFileTotals(1, 6) + dFileTotals(2, 6) + dFileTotals(3, 6), "#,##0.00"))

                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add(sName2) 'subitem 12 is equivalent to self interest rate
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(item, 3, "3", False))
                            alindex.Add("No")

                            If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                            sScheduleTotalLines &= item.SubItems.Item(0).Text 'need to build for sheet total lines
                            iAmScheduleTotalLines += 1

                            For iiAdd As Integer = 1 To item.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & item.SubItems.Item(iiAdd).Text
                            Next
                        End If
                        ' This row uses the last row already in ListView1, which is the net row
                        ' when one was written. From that row it copies the rate, the net amount
                        ' and the letter from sub-item 10. It adds the absolute balance difference
                        ' and book values 3 and 4 with their difference.
                        If (ichart > 1 Or ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True) AndAlso (dFourFeesBookValue(3) <> 0 And dFourFeesBookValue(4) <> 0) Then
                            Try
                                sFeedback = "Income Totals - Expense Totals"
                                If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                                    sFeedback &= " for " & Format(iAmIndividualLoansCount, "#0") & " individual records"
                                End If
                                item = pfunLVNewWHITEFiller(sFeedback)

                                With item
                                    .SubItems.Add(ListView1.Items.Item(ListView1.Items.Count - 1).SubItems.Item(1).Text)
                                    .SubItems.Add(modbrackets(CDbl(dFileTotals(1, 1) - dFileTotals(2, 1) - dFileTotals(3, 1))))
                                    .SubItems.Add(ListView1.Items.Item(ListView1.Items.Count - 1).SubItems.Item(3).Text)
                                    Dim dPositiveNumber As Double = Math.Abs(dFileTotals(1, 3) - dFileTotals(2, 3) - dFileTotals(3, 3))
                                    .SubItems.Add(modbrackets(dPositiveNumber))
                                    .SubItems.Add(Format(dFourFeesBookValue(3), "#,##0.00"))
                                    .SubItems.Add(Format(dFourFeesBookValue(4), "#,##0.00"))
                                    .SubItems.Add(Format(dFourFeesBookValue(4) - dFourFeesBookValue(3), "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add(ListView1.Items.Item(ListView1.Items.Count - 1).SubItems.Item(10).Text) 'a D or C
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                item.UseItemStyleForSubItems = False

                                ' The row has thirteen cells, the text plus twelve sub-items, and
                                ' each one is shaded separately because item style is turned off
                                ' for sub-items.
                                For iColumn As Integer = 0 To 12 ' all columns
                                    item.SubItems.Item(iColumn).BackColor = FormTestColors.LblClassicGrayLighter.BackColor
                                Next

                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(item, 0, "3", True))
                                alindex.Add("No")

                                If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                sScheduleTotalLines &= item.SubItems.Item(0).Text 'need to build for sheet total lines
                                iAmScheduleTotalLines += 1

                                For iiAdd As Integer = 1 To item.SubItems.Count - 1
                                    sScheduleTotalLines &= cmChar & item.SubItems.Item(iiAdd).Text
                                Next
                            Catch ex As Exception
                                ex.ToString()
                            End Try
                        End If

                        ' Principal is summed from column 5 of every worksheet index. Balance
                        ' lines appear only when fees are not treated as principal, and the
                        ' journal line appears only when a net row set dSort.
                        If iEnd > 0 Then
                            For iPointer = 0 To 3
                                dAmTotalPrincipal += dFileTotals(iPointer, 5)
                            Next

                            sRTB2 &= "Total OK Count: " & Format(iEnd, "#,##0") & smFeed
                            If ModFASB.bmFASBLoanFeesAreInsteadPrincipal = False Then
                                sRTB2 &= sPrincipal & ": " & Format(dAmTotalPrincipal, "#,##0.00") & smFeed

                                If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True AndAlso dFourFeesTotalOriginalBal <> 0 Then
                                    sRTB2 &= "NonDuplicated " & sPrincipal & ": " & Format(dFourFeesTotalOriginalBal, "#,##0.00") & smFeed
                                End If
                                If dFourFeesTotalCurrentBal <> 0 Then
                                    ' The same current-balance total is labelled as current or
                                    ' original balances, depending on bmVALREREL310IsActive.
                                    If ModDocVALREREL.bmVALREREL310IsActive Then
                                        sRTB2 &= "Imported Current Balances: " & Format(dFourFeesTotalCurrentBal, "#,##0.00") & smFeed
                                    Else
                                        sRTB2 &= "Imported Original Balances: " & Format(dFourFeesTotalCurrentBal, "#,##0.00") & smFeed
                                    End If
                                End If
                                If dSort <> 0 Then sRTB2 &= "Journal total debits and credits: " & Format(dSort, "#,##0.00") & smFeed

                            End If
                            If iSecondPeriodMonths > 1 Then sRTB2 &= "Accumulated and Balances are ""as of"" ending month." & smFeed
                            If iMaturedEarly > 0 Then sRTB2 &= "* = Early payoff.  ""Loan ID*"" count: " & iMaturedEarly & smFeed
                            sRTB2 &= "Double click any row record to view its entire schedule." & smFeed
                            If bThereWereErrors = True Then sRTB2 &= cmRed & "Please note above error(s)." & smFeed
                            ' The deferral heading starts as "Deferral" plus a fixed suffix for
                            ' the fee column number. For columns below 4 it is replaced by the
                            ' matching imported header, with a second suffix set when fees come
                            ' from Excel.
                            If bmVALREREL10ImportMultipleFees = True Then
                                sRTB2 &= smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
                                Dim sColumnLabel As String = "Deferral"
                                Select Case ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber

                                    Case 0 : sColumnLabel &= " (D-E)"
                                    Case 1 : sColumnLabel &= " (P-Q)"
                                    Case 2 : sColumnLabel &= " (T-U)"
                                    Case 3 : sColumnLabel &= " (X-Y)"
                                    Case 4 : sColumnLabel &= "ALL"
                                End Select
                                Try
                                    If ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber < 4 Then ' was <=  changed 4-5-13
                                        sColumnLabel = ModDocVALREREL.smVALREREL10ColumnHeadersPTX(ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber + 1)
                                        If ModFASB.bmVALREREL310ImportFeesFromExcel = True Then
                                            Select Case ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber

                                                Case 0 : sColumnLabel &= " (B-C)"
                                                Case 1 : sColumnLabel &= " (F-G)"
                                                Case 2 : sColumnLabel &= " (J-K)"
                                                Case 3 : sColumnLabel &= " (N-O)"
                                            End Select
                                        End If
                                    End If

                                Catch ex As Exception
                                End Try

                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(2).text = sColumnLabel)
                                ' Marketing mode shows "Deferral" in the heading, but the stored
                                ' description still receives the computed label.
                                If bmMarketing = True Then ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(2).text = "Deferral")
                                ModDocVALREREL.smVALREREL10DeferralDescription = sColumnLabel

                                ' A row carrying the imported column headers is added with twelve
                                ' blank cells so it spans the list.
                                item = ModListView.pfunLVNewWHITEFiller(ModDocVALREREL.smVALREREL10ImportMultipleFeesTheirColumnHeaders)
                                With item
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

                                    .SubItems.Add("")  '1-18-10
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, item)
                                alindex.Add("No")
                            End If
                            ' The error marker row gets one blank cell per remaining column, and
                            ' only its first cell takes the error colour.
                            If bThereWereErrors = True Then
                                item = pfunLVNewWHITEFiller("Error(s)")

                                For iPointer = 1 To ListView1.Columns.Count - 1
                                    item.SubItems.Add(" ")
                                Next
                                item.UseItemStyleForSubItems = False

                                item.SubItems.Item(0).BackColor = ModColor.FColors.LblError.BackColor
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, item)
                                alindex.Add("No")
                            End If
                            ' Three explanation lines are always added, and six more when any sign
                            ' was reversed. The fourth line gives the count and is highlighted.
                            ' These lines raise iAmScheduleTotalLines but are not added to
                            ' sScheduleTotalLines.
                            If almRecords.Count > 0 Then
                                Dim iLoopEnd As Integer = 3
                                If bSignsWereReversed = True Then iLoopEnd = 9
                                For iPointer = 1 To iLoopEnd
                                    Dim sLine As String = ""
                                    Select Case iPointer
                                        Case 1 : sLine = "About monthly recognition in column " & ListView1.Columns.Item(3).text
                                        Case 2 : sLine = "     Income is normally a positive value."
                                        Case 3 : sLine = "     Expense is normally a negative (value)."
                                        Case 4 : sLine = iSignsWereReversed & modfunPlural(iSignsWereReversed, " record has", " records have") & " an OPPOSITE sign this month."
                                        Case 5 : sLine = "A Retrospective calculation is recapturing an amount"
                                        Case 6 : sLine = "greater than what this month's recognition was to have been."
                                        Case 7 : sLine = "In such a case, the Journal Voucher will reverse the sign."
                                        Case 8 : sLine = "     A negative credit will be posted as a debit."
                                        Case 9 : sLine = "     A positive debit will be posted as a credit."
                                        Case Else : sLine = ""
                                    End Select
                                    item = pfunLVNewWHITEFiller(sLine)
                                    With item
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
                                    iAmScheduleTotalLines += 1
                                    If iPointer = 4 Then ' sign reversed line needs colored background because it is important
                                        item.UseItemStyleForSubItems = False ' for color fill sub items
                                        item.SubItems.Item(0).BackColor = ModColor.ModColorST5
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, item)
                                    Else
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, item)
                                    End If
                                    alindex.Add("No")
                                Next iPointer
                            End If
                            ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                                Label1.Visible = True
                                Label1.BringToFront()
                                Label1.Refresh()
                            End Sub)
                        End If
                        ' The F2 and F3 menus are enabled only after a build that was not canceled
                        ' and that had records.
                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                            mMenuF2.Enabled = True
                            mMenuF3.Enabled = True
                        End Sub)
                    Else
                        sRTB2 &= "No records detected." & smFeed
                    End If
                Else
                    sRTB2 &= "Process was canceled." & smFeed
                End If

                ' After the loop the progress bar is set past the original pasted-row count.
                qsubPBar(iAmFirstPassImportCount + 1, 0, " ")
            Else ' means almRecords.Count <= 0
                sRTB2 &= "No records were imported." & smFeed
            End If
        Else 'pbar was canceled
            sRTB2 = "Canceled" & smFeed
        End If
        ' RTB2 is filled from sRTB2 on every path, including a cancel and an empty import.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
        ' The calculation date is put back to the picker date, undoing the second-pass shift for
        ' later callers.
        sCalcDate = sAsOfDateName
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ModInvokeDelegates.ModInvokeFormStep(Me, AddressOf ListView1.Refresh)
    End Sub

End Class
