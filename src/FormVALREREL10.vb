' Builds the schedule list for the picked date. It resets the run's totals, passes the pasted rows
' through modfunFASBLoanPaymentStream, then walks almRecords once, unpacking each record into
' samRecord, adding a ListView1 row and feeding group, worksheet and file totals that are kept per
' sign class. Group and worksheet subtotals are emitted when samRecord(43) or samRecord(42)
' changes, and file recap rows follow the loop, each also serialized into sScheduleTotalLines. A
' second pass subtracts first-pass values by record index, so both passes need the same record
' order. The recap text gathers in sRTB2 and is written to RTB2 on every path.
Partial Public Class FormVALREREL10
    Inherits MasterForm

    Private Sub psubFillListViewForLoans()
        ' Running sums of samRecord(24) for rows whose ID contains "*", split between "E" rows
        ' (this one) and all others (the next); they are reported in the recap only when nonzero.
        Dim dOldSupermanGoldEExpense As Double = 0
        Dim dOldSupermanGoldIIncome As Double = 0
        qsubTestSystemDate()
        Me.Cursor = Cursors.WaitCursor
        alindex = New ArrayList
        ' Totals-only mode is set again on each run from bAlwaysDoTotalsOnly, so it can't carry
        ' over from an earlier run.
        If bAlwaysDoTotalsOnly = True Then
            bDoTotalsOnly = True
        Else
            bDoTotalsOnly = False
        End If
        Dim lRecordCount As Integer = 0 'bDoTotalsOnly makes use of this. It is set to 0 at the beginning so it will properly catch the first record then always stay positive from then on.
        ' Paired with ModInvokeListViewEndUpdate at the end of the method; every exit path reaches
        ' that call, because the method has no early Return.
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        ' Per-run counters and accumulators are zeroed here, before anything adds to them, so a
        ' rerun does not stack on the last run's figures.
        iAmIndividualLoansCount = 0
        dFourFeesBookValue(0) = 0
        dFourFeesBookValue(1) = 0
        dFourFeesBookValue(2) = 0
        dFourFeesBookValue(3) = 0
        dFourFeesBookValue(4) = 0
        ' Sentinel that no real ID equals, so the first row always counts as a new individual
        ' record in the dFourFeesBookValue(4) block below.
        Dim sTempLoanNumberHolder As String = "BeginTheReportWithThisValue"
        ' Seeded from whatever samRecord holds now; when multiple fees are on, the lCount = 0
        ' branch in the loop seeds it again from the first real row.
        sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
        dFourFeesTotal(1) = 0
        dFourFeesTotal(2) = 0
        dFourFeesTotal(3) = 0
        Dim dNonDuplicatedTotal As Double = 0
        Dim dImportedBalancesTotal As Double = 0
        Dim dNetSumOfFeeAndInterest As Double = 0
        Dim lX As Integer
        Dim lY As Integer
        ' Indexes 1 to 3 match the sign classes set in the loop (1 income, 2 expense, 3 neither);
        ' inner index 1 holds rate times samRecord(19), 2 holds the second rate times
        ' samRecord(19), 3 holds samRecord(19) alone.
        For lX = 1 To 3
            For lY = 1 To 3
                dGroupTotalExtensions(lX, lY) = 0
                dWorksheetTotalExtensions(lX, lY) = 0
                dFileTotalExtensions(lX, lY) = 0
            Next
        Next

        bThereWereErrors = False
        alGraph = New ArrayList
        Dim lvi As ListViewItem

        ' Row index is the sign class (0 to 3); column 0 counts rows and columns 1 to 6 hold sums
        ' of six display columns, filled by the lPhase1 loops in the record loop.
        Dim adLVTotals(3, 6) As Double 'create the array to hold the totals
        psubZeroTheWorksheetTotals()
        Dim lvsWorksheetName As String = ""
        Dim bHasWorksheetNameChanged As Boolean = False
        psubZeroTheGroupTotals()
        Dim lvsGroupName As String = ""
        Dim bHasGroupNameChanged As Boolean = False

        Dim lCount As Integer = 0
        bUseYield = False
        ' The picker date in MDY form drives the whole run; sWasDate keeps it, and sSaveCalcDate
        ' below lets the second pass move sCalcDate and restore it at the end.
        sCalcDate = moddata.ChangeToMDY(DP1.Value.ToShortDateString)
        sWasDate = sCalcDate
        ListView1.Columns.Item(3).Text = modfunGetAlphaMonthTickYear(sCalcDate)
        almRecords = New ArrayList
        alFASBErrors = New ArrayList
        ' Taken before alPastedArray is replaced by modfunFASBLoanPaymentStream, so the final
        ' progress bar step uses the original pasted row count.
        Dim lFASBSingleColumnCount As Integer = alPastedArray.Count
        alReDoArray = New ArrayList
        ' alReDoArray is a separate list, so it still holds the rows as pasted after alPastedArray
        ' is reassigned further down.
        alReDoArray.AddRange(alPastedArray)
        If bmMarketing = False Then
            ' Marketing mode leaves the row count out of the recap.
            sRTB2 = "Rows imported count: " & Format(alPastedArray.Count, "#,##0") & smFeed
        Else
            sRTB2 = ""
        End If
        If alExcelFileNamesAndSheets.Count > 0 Then
            sRTB2 &= "Imported From:" & smFeed
            For lX = 0 To alExcelFileNamesAndSheets.Count - 1
                Try
                    ' Each entry is split on cmChar: part 0 is written only for the first entry,
                    ' or for every entry when multiple files are allowed; part 1 is always
                    ' written, indented. An entry with no part 1 throws and the empty Catch skips
                    ' the rest of that entry.
                    Dim sTemp() As String = Split(alExcelFileNamesAndSheets(lX), cmChar, -1, CompareMethod.Text)
                    If lX = 0 Or bmOkayToImportMultipleFiles = True Then
                        sRTB2 &= sTemp(0) & smFeed
                    End If
                    sRTB2 &= "        " & sTemp(1) & smFeed
                Catch ex As Exception

                End Try
            Next
        End If
        Dim lCopyRow As Integer = 1
        Try
            ' A box that does not hold a valid whole number throws on conversion, and the Catch
            ' falls back to row 1.
            lCopyRow = TboxCopyRow.Text
        Catch ex As Exception
            lCopyRow = 1
        End Try
        ' When copy row is 1, the first pasted row is unpacked as a test and only a successful
        ' unpack sets bFirstRowPastedOkay.
        If lCopyRow = 1 And alPastedArray.Count > 0 Then
            modsubVALRERELUnpackFASBRecord(alPastedArray(0), "Row 0", True)
            If bUnpackedOkay = True Then
                bFirstRowPastedOkay = True
            End If
        End If

        Dim alWarningMessages As New ArrayList
        Dim sSaveCalcDate As String = sCalcDate
        ListView1.Columns.Item(3).Text = modfunGetAlphaMonthTickYear(sCalcDate)

        ' A first pass starts fresh lists, including alPass1Interest, which the second pass reads
        ' by index and so must not be reset there.
        If bThisIsSecondPass = False Then
            alPass1Interest = New ArrayList
            alFASBLoanPaydownNumbers = New ArrayList
            alFASBLoanPaydownAmounts = New ArrayList
            alFASBLoanRateChangeNumbers = New ArrayList
            alFASBLoanRateChangeRates = New ArrayList
            If bAllowFASBLoanPaydown = True Then
                ' The paydown warnings are held back and merged into alFASBErrors after the
                ' payment stream is built.
                alWarningMessages = pfunCreatePaydownList(alPastedArray)
            End If
            If bmFASBLoanFeesAreInsteadPrincipal = True Then
                ListView1.Columns.Item(6).Text = "Payment"
                ListView1.Columns.Item(7).Text = "Interest"
            End If
        Else
            ' Keeps the first three characters and everything from the sixth character on, and
            ' puts "15" between them, so an MM/DD/YYYY value becomes MM/15/YYYY; day 15 exists in
            ' every month.
            Dim dtSecond As Date = modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True)
            ' Moves ahead by iSecondPeriodMonths - 1, so a one-month second pass stays in the
            ' starting month and a three-month pass ends two months later.
            dtSecond = modAddTime(dtSecond, iSecondPeriodMonths - 1, 1)
            sCalcDate = ChangeDateToMDY(dtSecond)
            ' The label pairs the starting month with the ending month and year, e.g. a
            ' three-month pass reads start-end then "(3mos)". It goes into header 3 only when the
            ' period is longer than one month.
            Dim sPeriodLabel As String = modFunGetAlphaMonth(sSaveCalcDate) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
            sPeriodLabel &= "(" & CStr(iSecondPeriodMonths) & "mos)"
            If iSecondPeriodMonths > 1 Then
                ListView1.Columns.Item(3).Text = sPeriodLabel
            End If
            If bmFASBLoanFeesAreInsteadPrincipal = True Then
                ' In fees-as-principal mode the interest column shows "N/A" for multi-month second
                ' passes, matching the interest being zeroed for those rows in the loop.
                ListView1.Columns.Item(7).Text = "N/A"
                If iSecondPeriodMonths = 1 Then
                    ListView1.Columns.Item(7).Text = "Interest"
                End If
            End If
        End If

        If bmCancelPBar = False Then

            If bThisIsSecondPass = True Then
                bmGraphAccumulateData = True
                imGraphPeriodInMonths = iSecondPeriodMonths
                ' ReDim (n) gives n + 1 slots, indexes 0 to n, so a 6-month period gets 7 slots
                ' for the month-by-month graph amounts.
                ReDim imGraphMonthlyAmounts(imGraphPeriodInMonths) 'this is used to accumulate the loan balances as the loans are flowing each month ahead.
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

            ' alPastedArray is replaced with the returned list; copy row lCopyRow and the possibly
            ' moved sCalcDate are passed in.
            alPastedArray = modfunFASBLoanPaymentStream(sCalcDate, True, alPastedArray, lCopyRow)

            ' Paydown warnings are added only while fewer than 200 errors are already listed,
            ' which keeps the list from growing without bound.
            If alWarningMessages.Count > 0 AndAlso alFASBErrors.Count < 200 Then alFASBErrors.AddRange(alWarningMessages)
            alWarningMessages = New ArrayList
            ' Entry 0 is never printed. The error heading appears only with at least two entries,
            ' and printing starts at index 1.
            If alFASBErrors.Count > 1 Then
                bThereWereErrors = True
                sRTB2 = sRTB2 & cmRed & cmBold & "Import Errors:" & smFeed
                For lY = 1 To alFASBErrors.Count - 1
                    sRTB2 = sRTB2 & alFASBErrors.Item(lY) & smFeed
                Next
                sRTB2 = sRTB2 & smFeed
                ' Past imMaxFASBimporterrors entries, qsubImportErrorCountExceeded is called with
                ' that limit, after the errors have already been added to the recap.
                If alFASBErrors.Count > imMaxFASBimporterrors Then
                    qsubImportErrorCountExceeded(imMaxFASBimporterrors)
                End If
            End If
            ' The error list is cleared once its text is in sRTB2, so later code starts with an
            ' empty list.
            alFASBErrors = New ArrayList
            sScheduleTotalLines = ""
            iAmScheduleTotalLines = 0

            Dim lItemCount As Integer = 0
            iAmImportErrorCount = 0
            ' Only records present in almRecords at this point are listed; with none, the recap
            ' just says no records were imported.
            If almRecords.Count > 0 Then 'go through the item collection

                If bAlwaysDoTotalsOnly = False Then
                    qsubPBar(-1, almRecords.Count, "Building list with " & Format(almRecords.Count, "#,##0") & " rows")
                Else
                    qsubPBar(-1, almRecords.Count, "Generating SubTotals for " & Format(almRecords.Count, "#,##0") & " records")

                End If
                Dim sActiveSheet As String = " "
                ModListView.modLVStart()
                For lCount = 0 To almRecords.Count - 1 'now go through the items and add to listview
                    ' The progress bar moves, and cancel is checked, only every
                    ' qfunBumpPbar(count) rows rather than on each row, so a cancel takes effect
                    ' at the next such step.
                    If (lCount + 1) Mod ModForm.qfunBumpPbar(almRecords.Count) = 0 Then 'now you plug in the PBar location here
                        qsubPBar(lCount + 1, 0, " ") 'now you plug in the PBar location here
                        If bmCancelPBar = True Then 'if user has hit the cancel button, it takes that button click to notice and handle it here
                            ModListView.modLVKill()
                            Exit For
                        End If
                    End If
                    ' modUnpack fills samRecord from this record; every samRecord index read below
                    ' refers to the current row.
                    modUnpack(almRecords(lCount))
                    ' The first row sets the starting worksheet and group names, so no subtotal is
                    ' emitted before it. In multiple-fee mode it also adds its own amounts here,
                    ' because the ID-change test below sees no change on row 0.
                    If lCount = 0 Then
                        lvsWorksheetName = samRecord(42)
                        lvsGroupName = samRecord(43)
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                            sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                            dNonDuplicatedTotal = dNonDuplicatedTotal + CDbl(samRecord(19))
                            Try
                                dImportedBalancesTotal = dImportedBalancesTotal + CDbl(samRecord(46))
                            Catch ex As Exception
                            End Try
                        End If
                    End If

                    If bmFASBLoanFeesAreInsteadPrincipal = True Then

                        ' In fees-as-principal mode the display fee samRecord(19) takes
                        ' samRecord(2), but becomes "0.00" when samRecord(24) is zero.
                        samRecord(19) = samRecord(2) 'displayfees = sourcefees
                        If CDbl(samRecord(24)) = 0 Then
                            samRecord(19) = "0.00"
                        End If
                        samRecord(27) = "0.00"
                        If bThisIsSecondPass = False Or iSecondPeriodMonths = 1 Then 'make displayinterest = sourceinterest
                            ' samRecord(22) holds values split by "\"; the second part becomes the
                            ' display interest, e.g. "a\b" gives "b". With no "\" the interest
                            ' stays "0.00".
                            Dim sTemp() As String = Split(samRecord(22), "\", -1, CompareMethod.Text)
                            If UBound(sTemp) > 0 Then samRecord(27) = sTemp(1)
                        Else
                            samRecord(27) = "0.00" 'if second pass and iSecondPeriodMonths <> 1, the interest should be zero
                        End If
                    End If

                    If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                        ' Rows sharing an ID after diamond removal are counted once in
                        ' dNonDuplicatedTotal and dImportedBalancesTotal. This works only when
                        ' those rows sit next to each other, since each row is compared only with
                        ' the previous ID.
                        If sFourFeesID <> modfunRemoveDiamondsFromID(samRecord(30), True) Then
                            dNonDuplicatedTotal = dNonDuplicatedTotal + CDbl(samRecord(19))
                            Try
                                dImportedBalancesTotal = dImportedBalancesTotal + CDbl(samRecord(46))
                            Catch ex As Exception
                            End Try
                            If bDoTotalsOnly = False Then
                                ' Called when the ID changes, before sFourFeesID moves to the new
                                ' ID; the last ID gets its call after the final row is added
                                ' further down.
                                psubMultipleFeeIDTotals(samRecord(30)) 'alTotals returned outside routine after all id totals are looked at. 
                            End If
                            sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                        End If
                    Else
                        Try
                            ' Without multiple fees, every row's samRecord(46) adds to the
                            ' imported balance; a value that is not a number is skipped by the
                            ' empty Catch.
                            dImportedBalancesTotal = dImportedBalancesTotal + CDbl(samRecord(46))
                        Catch ex As Exception
                        End Try
                    End If

                    ' The subtotal is emitted before this row reaches dGroupTotals further down,
                    ' so the row counts toward the block that follows.
                    If lvsGroupName <> samRecord(43) Then 'here we are starting a new total phase
                        lvsGroupName = samRecord(43) 'so save that TOTName
                        psubDisplayGroupTotals(lvsGroupName)
                        bHasGroupNameChanged = True
                    End If
                    ' On the last row after any group change, the name used for the closing
                    ' group total becomes smVALREREL10FinalGroupName. If the last group already has
                    ' that name, the fixed text is used instead.
                    If lCount = almRecords.Count - 1 Then
                        If bHasGroupNameChanged = True Then
                            If lvsGroupName = smVALREREL10FinalGroupName Then
                                lvsGroupName = "Group final but not assigned in worksheet"
                            Else
                                lvsGroupName = smVALREREL10FinalGroupName
                            End If
                        End If
                    End If
                    ' The worksheet subtotal is emitted under the previous name, and only then
                    ' does the name move to this row's worksheet.
                    If lvsWorksheetName <> samRecord(42) Then 'here we are starting a new total phase
                        psubDisplayWorksheetTotals(lvsWorksheetName)
                        lvsWorksheetName = samRecord(42) 'so save that TOTName
                        bHasWorksheetNameChanged = True
                    End If

                    ' Any "*" in the ID puts samRecord(24) into the paid-off sums; "E" rows go to
                    ' the expense sum, all other rows to the income sum.
                    If InStr(samRecord(30), "*") > 0 Then 'means it has paid off early
                        If samRecord(6) = "E" Then 'you must add to existing value because it may already be a multiple fee paid off early
                            dOldSupermanGoldEExpense += CDbl(samRecord(24))
                        Else
                            dOldSupermanGoldIIncome += CDbl(samRecord(24))
                        End If
                    End If
                    ' iMaturedEarly counts only rows with a nonblank samRecord(36) whose ID ends
                    ' in "*". An ID with "*" elsewhere adds to the sums above but not to this
                    ' count.
                    If samRecord(36) <> "" Then ' we only get the early payoff number for groups with original dates in them (which is the only way they can get paid off early.)
                        If InStr(samRecord(30), "*") > 0 Then
                            Try
                                If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) = "*" Then
                                    iMaturedEarly += 1
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                    ' First pass saves samRecord(25) minus samRecord(24) per record index. Second
                    ' pass rewrites samRecord(24) as its own samRecord(25) minus that saved value,
                    ' e.g. 900 saved and 1,300 now gives "400.00", and repacks the record.
                    If bThisIsSecondPass = False Then
                        Try
                            alPass1Interest.Add(Decimal.Subtract(samRecord(25), samRecord(24)))
                        Catch ex As Exception
                            ' A failed subtraction stores "0.00" so the list stays one entry per
                            ' record and the second pass's index lookup still lines up.
                            alPass1Interest.Add("0.00")
                        End Try
                    Else 'if bthisissecondpass=true

                        Try
                            Dim docPass1Interest As Decimal = alPass1Interest.Item(lCount)
                            docPass1Interest = Decimal.Subtract(samRecord(25), docPass1Interest)
                            samRecord(24) = Format(docPass1Interest, "#,##0.00")
                            almRecords(lCount) = modPack()
                        Catch ex As Exception

                        End Try
                    End If
                    ' Read after the second-pass rewrite, so on that pass the fee is the
                    ' difference computed above.
                    Dim dFeeValue As Double = samRecord(24) 'what is there
                    ' Expense fees show as negative only when bDisplayExpenseAsNegative is set;
                    ' the totals further down read the raw samRecord(24), not this value.
                    If dFeeValue <> 0 Then
                        If samRecord(6) = "E" Then
                            If bDisplayExpenseAsNegative = True Then
                                dFeeValue = dFeeValue * -1
                            End If
                        End If
                    End If

                    Dim dHolder As Double = samRecord(26)
                    Dim dBalance As Double = samRecord(8)
                    ' Balance and samRecord(26) are always negated for "E" rows, so the sums in
                    ' dFourFeesBookValue net expenses against income.
                    If samRecord(6) = "E" Then
                        dHolder = dHolder * -1
                        dBalance = dBalance * -1
                    End If
                    dFourFeesBookValue(0) += dBalance
                    dFourFeesBookValue(1) += dHolder
                    dFourFeesBookValue(2) = CDbl(samRecord(19))
                    dFourFeesBookValue(3) += dHolder

                    ' dFourFeesBookValue(4) and iAmIndividualLoansCount count each run of the same
                    ' ID once in multiple-fee mode, and every row otherwise.
                    If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                        Dim sTempLoanNumber As String = modfunRemoveDiamondsFromID(samRecord(30), True)
                        If sTempLoanNumber <> sTempLoanNumberHolder Then
                            dFourFeesBookValue(4) += CDbl(samRecord(19))
                            sTempLoanNumberHolder = sTempLoanNumber
                            iAmIndividualLoansCount += 1
                        End If
                    Else
                        dFourFeesBookValue(4) += CDbl(samRecord(19))
                        iAmIndividualLoansCount += 1
                    End If

                    If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                        ' Only rows with a nonzero fee add to dFourFeesTotal. Index 2 uses
                        ' samRecord(16) before it is replaced by samRecord(68) a few lines below.
                        If dFeeValue <> 0 Then
                            dFourFeesTotal(1) = dFourFeesTotal(1) + dFeeValue
                            dFourFeesTotal(3) = dFourFeesTotal(3) + CDbl(samRecord(19))
                            Try
                                dFourFeesTotal(2) = dFourFeesTotal(2) + (CDbl(samRecord(16)) * CDbl(samRecord(19)))
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                    ' Columns 1 and 16 are swapped for the values in 67 and 68 before they are
                    ' displayed and before the weighted-rate extensions use them.
                    samRecord(1) = samRecord(67)
                    samRecord(16) = samRecord(68)


                    Try
                        ' Subitem layout is fixed, and the totals loops below read it by position:
                        ' 1 rate, 2 balance, 3 fee, 4 samRecord(25), 5 samRecord(26), 6
                        ' samRecord(19), 7 samRecord(27), then date, samRecord(7), samRecord(1),
                        ' sign letter and name.
                        lvi = pfunLVNewWHITEFiller(modfunRemoveDiamondsFromID(samRecord(30), False))
                        With lvi
                            .SubItems.Add(CStr(samRecord(16)))
                            .SubItems.Add(CStr(samRecord(8)))
                            .SubItems.Add(modbrackets(dFeeValue))
                            .SubItems.Add(CStr(samRecord(25)))
                            .SubItems.Add(CStr(samRecord(26)))
                            .SubItems.Add(samRecord(19))
                            .SubItems.Add(samRecord(27)) 'for multiple interest rates
                            .SubItems.Add(ShowAnyDate(samRecord(3)))
                            .SubItems.Add(samRecord(7))
                            .SubItems.Add(samRecord(1))
                        End With
                        Dim lSignIndex As Integer = 3
                        ' The class comes from comparing samRecord(4) with samRecord(5). For
                        ' example, 2 and 1 gives 1 "I", while 1 and 2 gives 2 "E". Equal nonzero
                        ' values also fall to 2 "E", and both zero gives 3 "N", or 1 "I" in
                        ' fees-as-principal mode.
                        Dim dProductCode As Double = CDbl(samRecord(4))
                        Dim dResidualCode As Double = CDbl(samRecord(5))
                        If dProductCode = 0 And dResidualCode = 0 Then
                            lSignIndex = 3
                            sActiveSheet = "N"
                            If bmFASBLoanFeesAreInsteadPrincipal = True Then
                                lSignIndex = 1
                                sActiveSheet = "I"
                            End If
                        ElseIf dProductCode > dResidualCode Then
                            'Asset principal balance
                            lSignIndex = 1
                            sActiveSheet = "I"
                        Else

                            'Liability principal balance
                            lSignIndex = 2
                            sActiveSheet = "E"
                        End If
                        lvi.SubItems.Add(sActiveSheet)
                        Dim sTempString As String
                        sTempString = samRecord(54)
                        ' The group number from samRecord(53) is appended only when it is not
                        ' blank.
                        If Trim(samRecord(53)) <> "" Then 'adds group number to end of name string
                            sTempString &= samRecord(53)
                        End If
                        lvi.SubItems.Add(sTempString)
                        ' In totals-only mode only the first record reaches the list, relabeled as
                        ' a sample; all rows still feed the totals. alindex maps each list row
                        ' back to its record index.
                        If bDoTotalsOnly = False Or lRecordCount = 0 Then
                            If bDoTotalsOnly = True Then
                                lvi.SubItems.Item(0).Text = "SubTotals Only:  First record is shown as a sample"
                            End If
                            ModListView.modLVAdd(ListView1, pfunLVBlue(lvi, 3, "3", False))
                            alindex.Add(CStr(lCount))
                        End If
                        lRecordCount += 1
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees = True And bDoTotalsOnly = False Then
                            If lCount = almRecords.Count - 1 Then
                                'this is the last time, we have reached the last record in the db.
                                psubMultipleFeeIDTotals(samRecord(30)) 'alTotals returned outside routine after all id totals are looked at. 
                            End If
                        End If
                        Try 'this try catch prevents TOT lines from picking this up
                            ' Rows whose ID holds "*" are left out of every weighted-rate
                            ' extension, which the recap states. A rate then comes out as the sum
                            ' of rate times samRecord(19) over the sum of samRecord(19): 5 on 100
                            ' and 7 on 300 gives 2,600 / 400 = 6.50000.
                            If InStr(samRecord(30), "*") = 0 Then
                                dGroupTotalExtensions(lSignIndex, 1) = dGroupTotalExtensions(lSignIndex, 1) + (CDbl(samRecord(16)) * CDbl(samRecord(19)))
                                dGroupTotalExtensions(lSignIndex, 2) = dGroupTotalExtensions(lSignIndex, 2) + (CDbl(samRecord(1)) * CDbl(samRecord(19)))
                                dGroupTotalExtensions(lSignIndex, 3) = dGroupTotalExtensions(lSignIndex, 3) + CDbl(samRecord(19))

                                dWorksheetTotalExtensions(lSignIndex, 1) = dWorksheetTotalExtensions(lSignIndex, 1) + (CDbl(samRecord(16)) * CDbl(samRecord(19)))
                                dWorksheetTotalExtensions(lSignIndex, 2) = dWorksheetTotalExtensions(lSignIndex, 2) + (CDbl(samRecord(1)) * CDbl(samRecord(19)))
                                dWorksheetTotalExtensions(lSignIndex, 3) = dWorksheetTotalExtensions(lSignIndex, 3) + CDbl(samRecord(19))

                                dFileTotalExtensions(lSignIndex, 1) = dFileTotalExtensions(lSignIndex, 1) + (CDbl(samRecord(16)) * CDbl(samRecord(19)))
                                dFileTotalExtensions(lSignIndex, 2) = dFileTotalExtensions(lSignIndex, 2) + (CDbl(samRecord(1)) * CDbl(samRecord(19)))
                                dFileTotalExtensions(lSignIndex, 3) = dFileTotalExtensions(lSignIndex, 3) + CDbl(samRecord(19))
                            End If
                        Catch ex As Exception

                        End Try
                        ' Columns 1 and 3 to 6 sum subitems 2 and 4 to 7 of the row just built.
                        ' Column 2 adds the raw samRecord(24) instead of subitem 3, because that
                        ' cell holds the sign-adjusted text from modbrackets.
                        adLVTotals(lSignIndex, 0) += 1 'increments count phase
                        For lPhase1 As Integer = 1 To 6
                            If lPhase1 = 2 Then
                                adLVTotals(lSignIndex, lPhase1) += CDbl(samRecord(24))
                            Else
                                adLVTotals(lSignIndex, lPhase1) += CDbl(lvi.SubItems(lPhase1 + 1).Text)
                            End If
                        Next

                        dWorksheetTotals(lSignIndex, 0) += 1 'increments count phase
                        For lPhase1 As Integer = 1 To 6
                            If lPhase1 = 2 Then
                                dWorksheetTotals(lSignIndex, lPhase1) += CDbl(samRecord(24))
                            Else
                                dWorksheetTotals(lSignIndex, lPhase1) += CDbl(lvi.SubItems(lPhase1 + 1).Text)
                            End If
                        Next

                        dGroupTotals(lSignIndex, 0) += 1 'increments count phase
                        For lPhase1 As Integer = 1 To 6
                            If lPhase1 = 2 Then
                                dGroupTotals(lSignIndex, lPhase1) += CDbl(samRecord(24))
                            Else
                                dGroupTotals(lSignIndex, lPhase1) += CDbl(lvi.SubItems(lPhase1 + 1).Text)
                            End If
                        Next

                        ' A conversion failure anywhere in the row jumps to the Catch before this
                        ' line, so "Total OK Count" counts only rows that got through.
                        lItemCount += 1
                    Catch ex As Exception
                        ex.ToString()
                    End Try

                Next lCount

                ' Closing subtotals are emitted only if the name changed at least once, so a file
                ' with a single group or a single worksheet gets no subtotal row for it.
                If bHasGroupNameChanged = True Then 'this is to handle the last group total
                    psubDisplayGroupTotals(lvsGroupName)
                End If
                If bHasWorksheetNameChanged = True Then 'this is to handle the last worksheet total
                    psubDisplayWorksheetTotals(lvsWorksheetName)
                End If


                modLVDone(ListView1)
                If bmCancelPBar = False Then
                    If almRecords.Count > 0 Then

                        Dim lTotalItemCount As Integer = 0
                        iAmImportErrorCount = 0
                        sRTB2 &= "Recap:" & smFeed

                        ' Class 0 is never assigned in the record loop, so its count stays zero
                        ' and it never yields a line; class 3 is listed with the "None" label and
                        ' "N" sign.
                        For lCountPhases As Integer = 0 To 3
                            Dim sGoldPhaseOneLine As String = "None" '  before we concatenate the phases together
                            Dim dPhaseFeeValue As Double = adLVTotals(lCountPhases, 2)
                            sActiveSheet = "N"
                            Select Case lCountPhases
                                Case 0
                                    sGoldPhaseOneLine = "None"
                                Case 1
                                    sGoldPhaseOneLine = sIncome
                                    ' The sign letter is the second character of sPD for income
                                    ' and the first for expense.
                                    sActiveSheet = sPD.Substring(1, 1)
                                Case 2
                                    If dPhaseFeeValue <> 0 Then
                                        ' Expense fee sums hold raw samRecord(24) values, so they
                                        ' are negated here for display.
                                        dPhaseFeeValue = dPhaseFeeValue * -1
                                    End If
                                    sGoldPhaseOneLine = sExpense
                                    sActiveSheet = sPD.Substring(0, 1)
                                Case 3
                            End Select

                            If adLVTotals(lCountPhases, 0) > 0 Then
                                lTotalItemCount += 1
                                Dim sCurrencyString2 As String = ""
                                ' A weighted rate is shown only when both the extension sum and
                                ' the samRecord(19) sum are nonzero; otherwise the cell stays
                                ' blank and "Rates are $Weighted" is not added to the label.
                                If dFileTotalExtensions(lCountPhases, 1) <> 0 And dFileTotalExtensions(lCountPhases, 3) <> 0 Then
                                    Try
                                        sCurrencyString2 = Format(dFileTotalExtensions(lCountPhases, 1) / dFileTotalExtensions(lCountPhases, 3), "#0.00000")
                                    Catch ex As Exception
                                        sCurrencyString2 = ""
                                    End Try
                                End If
                                Dim sCurrencyString3 As String = ""
                                If dFileTotalExtensions(lCountPhases, 2) <> 0 And dFileTotalExtensions(lCountPhases, 3) <> 0 Then
                                    Try
                                        sCurrencyString3 = Format(dFileTotalExtensions(lCountPhases, 2) / dFileTotalExtensions(lCountPhases, 3), "#0.00000")
                                    Catch ex As Exception
                                        sCurrencyString3 = ""
                                    End Try
                                End If
                                Dim sLVName As String = "File totals: " & sGoldPhaseOneLine & "   Count: " & Format(adLVTotals(lCountPhases, 0), "#,##0")
                                If sCurrencyString2 <> "" Or sCurrencyString3 <> "" Then
                                    sLVName &= "   Rates are $Weighted"
                                End If
                                lvi = pfunLVNewWHITEFiller(sLVName)
                                lvi.BackColor = ModColor.ModColorST3
                                With lvi
                                    .SubItems.Add(sCurrencyString2) 'yield
                                    .SubItems.Add(Format(adLVTotals(lCountPhases, 1), "#,##0.00"))
                                    .SubItems.Add(modbrackets(dPhaseFeeValue))
                                    .SubItems.Add(Format(adLVTotals(lCountPhases, 3), "#,##0.00"))
                                    .SubItems.Add(Format(adLVTotals(lCountPhases, 4), "#,##0.00"))
                                    .SubItems.Add(Format(adLVTotals(lCountPhases, 5), "#,##0.00"))
                                    .SubItems.Add(Format(adLVTotals(lCountPhases, 6), "#,##0.00"))
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(sCurrencyString3) 'yield
                                    .SubItems.Add(sActiveSheet)
                                    .SubItems.Add("")
                                End With
                                If lCountPhases = 1 Or lCountPhases = 2 Then
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvi, 3, "3", False))
                                    ' Total rows are tagged "No" in alindex so they stay aligned
                                    ' with the list rows but map to no record.
                                    alindex.Add("No")
                                Else
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                    alindex.Add("No")
                                End If
                                ' Each total row is stored as its subitems joined by cmChar, and
                                ' rows are separated by smdot, e.g. two rows give "A" cmChar "x"
                                ' smdot "B" cmChar "y". iAmScheduleTotalLines counts the rows.
                                If sScheduleTotalLines <> "" Then
                                    sScheduleTotalLines &= smdot
                                End If
                                sScheduleTotalLines = sScheduleTotalLines & lvi.SubItems(0).Text
                                iAmScheduleTotalLines += 1
                                For lCountSub As Integer = 1 To lvi.SubItems.Count - 1
                                    sScheduleTotalLines = sScheduleTotalLines & cmChar & lvi.SubItems(lCountSub).Text
                                Next
                                If lCountPhases = 1 Or lCountPhases = 2 Then
                                    ' Income and expense lines quote the column 3 header, which
                                    ' holds the month or the period label, together with the fee
                                    ' cell.
                                    sRTB2 = sRTB2 & sGoldPhaseOneLine & " Total recognition for " & ListView1.Columns.Item(3).Text & ": " & lvi.SubItems.Item(3).Text & smFeed
                                Else
                                    sRTB2 = sRTB2 & sGoldPhaseOneLine & smFeed
                                End If
                                sRTB2 = sRTB2 & lvi.SubItems.Item(1).Text & smFeed
                                If bmFASBLoanFeesAreInsteadPrincipal = False Then
                                    ' Subitem 6 here is the class's column 5 sum, the total of
                                    ' samRecord(19).
                                    sRTB2 = sRTB2 & sPrincipal & ": " & lvi.SubItems.Item(6).Text & smFeed 'Sum of paid down principal
                                End If
                                sRTB2 = sRTB2 & "-------------------" & smFeed
                            End If

                        Next lCountPhases
                        ' The net line appears only when at least two classes had rows and fees
                        ' are not treated as principal.
                        If lTotalItemCount > 1 And bmFASBLoanFeesAreInsteadPrincipal = False Then

                            ' Classes 2 and 3 are folded into class 1's extensions, so the rates
                            ' below are weighted across the whole file. After this, row 1 no
                            ' longer holds income alone.
                            dFileTotalExtensions(1, 1) = dFileTotalExtensions(1, 1) + (dFileTotalExtensions(2, 1) + dFileTotalExtensions(3, 1))
                            dFileTotalExtensions(1, 2) = dFileTotalExtensions(1, 2) + (dFileTotalExtensions(2, 2) + dFileTotalExtensions(3, 2))
                            dFileTotalExtensions(1, 3) = dFileTotalExtensions(1, 3) + (dFileTotalExtensions(2, 3) + dFileTotalExtensions(3, 3))
                            Dim sCurrencyString2 As String = ""
                            If dFileTotalExtensions(1, 1) <> 0 And dFileTotalExtensions(1, 3) <> 0 Then
                                Try
                                    sCurrencyString2 = Format(dFileTotalExtensions(1, 1) / dFileTotalExtensions(1, 3), "#0.00000")
                                Catch ex As Exception
                                    sCurrencyString2 = ""

                                End Try
                            End If
                            Dim sCurrencyString3 As String = ""
                            If dFileTotalExtensions(1, 2) <> 0 And dFileTotalExtensions(1, 3) <> 0 Then
                                Try
                                    sCurrencyString3 = Format(dFileTotalExtensions(1, 2) / dFileTotalExtensions(1, 3), "#0.00000")
                                Catch ex As Exception
                                    sCurrencyString3 = ""

                                End Try

                            End If

                            ' The journal figure adds the raw income and expense fee sums, while
                            ' the fee cell below shows income minus expense. It stays zero when
                            ' this block is skipped, so the recap then omits it.
                            dNetSumOfFeeAndInterest = adLVTotals(1, 2) + adLVTotals(2, 2)
                            sActiveSheet = ""
                            Dim sLVName2 As String = ": Net Income recap"
                            Dim sLVName As String = "File totals" & sLVName2 & "   Count: " & Format(adLVTotals(1, 0) + adLVTotals(2, 0) + adLVTotals(3, 0), "#,##0")
                            If sCurrencyString2 <> "" Or sCurrencyString3 <> "" Then
                                sLVName &= "   Rates are $Weighted"
                            End If
                            lvi = pfunLVNewWHITEFiller(sLVName)

                            lvi.BackColor = ModColor.ModColorST3
                            With lvi
                                .SubItems.Add(sCurrencyString2) 'yield
                                .SubItems.Add(Format(adLVTotals(1, 1) + adLVTotals(2, 1) + adLVTotals(3, 1), "#,##0.00"))
                                .SubItems.Add(modbrackets(adLVTotals(1, 2) - adLVTotals(2, 2)))
                                .SubItems.Add(Format(adLVTotals(1, 3) + adLVTotals(2, 3) + adLVTotals(3, 3), "#,##0.00"))
                                .SubItems.Add(Format(adLVTotals(1, 4) + adLVTotals(2, 4) + adLVTotals(3, 4), "#,##0.00"))
                                .SubItems.Add(Format(adLVTotals(1, 5) + adLVTotals(2, 5) + adLVTotals(3, 5), "#,##0.00"))
                                .SubItems.Add(Format(adLVTotals(1, 6) + adLVTotals(2, 6) + adLVTotals(3, 6), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add("") 'this makes it white
                                .SubItems.Add(sCurrencyString3) 'yield
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvi, 3, "3", False))
                            alindex.Add("No")
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines &= smdot
                            End If
                            sScheduleTotalLines = sScheduleTotalLines & lvi.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For lCountSub As Integer = 1 To lvi.SubItems.Count - 1
                                sScheduleTotalLines = sScheduleTotalLines & cmChar & lvi.SubItems(lCountSub).Text
                            Next
                        End If
                        ' The income-minus-expense row needs either two or more classes or
                        ' multiple-fee mode, and nonzero sums in dFourFeesBookValue(3) and (4).
                        If (lTotalItemCount > 1 Or bmVALREREL10CreateMultipleRecordsForMultipleFees = True) AndAlso (dFourFeesBookValue(3) <> 0 And dFourFeesBookValue(4) <> 0) Then
                            Try
                                Dim sTotaling As String = "Income Totals - Expense Totals"
                                If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                                    sTotaling &= " for " & Format(iAmIndividualLoansCount, "#0") & " individual records"
                                End If
                                lvi = pfunLVNewWHITEFiller(sTotaling)
                                With lvi
                                    ' Subitems 1, 3 and 10 are copied from the row last added to
                                    ' ListView1, which is the net line when one was built and
                                    ' otherwise the last class line.
                                    .SubItems.Add(ListView1.Items.Item(ListView1.Items.Count - 1).SubItems.Item(1).Text)
                                    .SubItems.Add(modbrackets(adLVTotals(1, 1) - adLVTotals(2, 1) - adLVTotals(3, 1)))
                                    .SubItems.Add(ListView1.Items.Item(ListView1.Items.Count - 1).SubItems.Item(3).Text)

                                    Dim dTempTotalBook As Double = Math.Abs(adLVTotals(1, 3) - adLVTotals(2, 3) - adLVTotals(3, 3))
                                    .SubItems.Add(modbrackets(dTempTotalBook))
                                    .SubItems.Add(Format(dFourFeesBookValue(3), "#,##0.00"))
                                    .SubItems.Add(Format(dFourFeesBookValue(4), "#,##0.00"))
                                    ' Shows the sum of samRecord(19) minus the signed sum of
                                    ' samRecord(26) from the record loop.
                                    .SubItems.Add(Format(dFourFeesBookValue(4) - dFourFeesBookValue(3), "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add(ListView1.Items.Item(ListView1.Items.Count - 1).SubItems.Item(10).Text)

                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With

                                ' Per-cell colors take effect only with UseItemStyleForSubItems
                                ' off. The loop covers cells 0 to 12, the thirteen cells this row
                                ' was given.
                                lvi.UseItemStyleForSubItems = False
                                For lFinalTot As Integer = 0 To 12
                                    lvi.SubItems(lFinalTot).BackColor = FormTestColors.LblClassicGrayLighter.BackColor
                                Next
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvi, 0, "3", True))
                                alindex.Add("No")
                                If sScheduleTotalLines <> "" Then
                                    sScheduleTotalLines &= smdot
                                End If
                                sScheduleTotalLines = sScheduleTotalLines & lvi.SubItems(0).Text
                                iAmScheduleTotalLines += 1
                                For lCountSub As Integer = 1 To lvi.SubItems.Count - 1
                                    sScheduleTotalLines = sScheduleTotalLines & cmChar & lvi.SubItems(lCountSub).Text
                                Next

                            Catch ex As Exception
                                ex.ToString()

                            End Try
                        End If

                        If lItemCount > 0 Then
                            ' Sums column 5 of every class, the total of samRecord(19), which is
                            ' printed as the principal line.
                            Dim lTempErrorCount As Double = 0
                            For lCounthowmany As Integer = 0 To 3
                                lTempErrorCount += adLVTotals(lCounthowmany, 5)
                            Next
                            sRTB2 = sRTB2 & "Total OK Count: " & Format(lItemCount, "#,##0") & smFeed
                            If bmFASBLoanFeesAreInsteadPrincipal = False Then
                                sRTB2 = sRTB2 & sPrincipal & ": " & Format(lTempErrorCount, "#,##0.00") & smFeed
                                If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                                    If dNonDuplicatedTotal <> 0 Then
                                        sRTB2 = sRTB2 & "NonDuplicated " & sPrincipal & ": " & Format(dNonDuplicatedTotal, "#,##0.00") & smFeed
                                    End If
                                End If
                                If dImportedBalancesTotal <> 0 Then
                                    ' The same imported balance total is labeled current or
                                    ' original depending on bmVALREREL310IsActive.
                                    If bmVALREREL310IsActive = True Then
                                        sRTB2 = sRTB2 & "Imported Current Balances: " & Format(dImportedBalancesTotal, "#,##0.00") & smFeed
                                    Else
                                        sRTB2 = sRTB2 & "Imported Original Balances: " & Format(dImportedBalancesTotal, "#,##0.00") & smFeed
                                    End If
                                End If
                                If dNetSumOfFeeAndInterest <> 0 Then

                                    sRTB2 = sRTB2 & "Journal total debits and credits: " & Format(dNetSumOfFeeAndInterest, "#,##0.00") & smFeed
                                End If
                            End If
                            If iSecondPeriodMonths > 1 Then
                                sRTB2 = sRTB2 & "Accumulated and Balances are ""as of"" ending month." & smFeed

                            End If
                            If iMaturedEarly > 0 Then
                                sRTB2 = sRTB2 & "ID* = Early Payoff Column O count: " & CStr(iMaturedEarly) & smFeed
                                sRTB2 = sRTB2 & "     Excluded from $Weighted rate calculations" & smFeed
                            End If
                            If dOldSupermanGoldEExpense <> 0 Then
                                sRTB2 = sRTB2 & "Total Expense this month for Paid Off Loans with * " & Format(dOldSupermanGoldEExpense, "#,##0.00") & smFeed
                            End If
                            If dOldSupermanGoldIIncome <> 0 Then
                                sRTB2 = sRTB2 & "Total Income this month for Paid Off Loans with * " & Format(dOldSupermanGoldIIncome, "#,##0.00") & smFeed
                            End If
                            sRTB2 = sRTB2 & "Double click any row record to view its entire schedule." & smFeed

                            If bThereWereErrors = True Then
                                sRTB2 = sRTB2 & cmRed & "Please note above error(s)." & smFeed
                            End If
                            If bmVALREREL10ImportMultipleFees = True Then
                                sRTB2 = sRTB2 & smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
                                Dim sDeferral As String = "Deferral"
                                ' Picks the column-letter suffix for the deferral header; choice 4
                                ' gives "DeferralALL", with no space.
                                Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                    Case 0
                                        sDeferral &= " (D-E)"
                                    Case 1
                                        sDeferral &= " (P-Q)"
                                    Case 2
                                        sDeferral &= " (T-U)"
                                    Case 3
                                        sDeferral &= " (X-Y)"
                                    Case 4
                                        sDeferral &= "ALL"
                                End Select

                                Try
                                    ' For choices 0 to 3, the header from
                                    ' smVALREREL10ColumnHeadersPTX replaces the column-letter text;
                                    ' the letters remain only if that lookup throws.
                                    If imVALREREL10ImportMultipleFeesColumnNumber < 4 Then
                                        sDeferral = smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1)
                                    End If
                                Catch ex As Exception
                                    'do nothing
                                End Try
                                ' Marketing mode resets the visible header to "Deferral", but
                                ' smVALREREL10DeferralDescription still keeps the computed text.
                                ListView1.Columns.Item(2).Text = sDeferral
                                If bmMarketing = True Then
                                    ListView1.Columns.Item(2).Text = "Deferral"
                                End If
                                smVALREREL10DeferralDescription = sDeferral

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
                            ' The error row gets one blank cell for each column after the first,
                            ' and only its first cell is colored, which needs
                            ' UseItemStyleForSubItems off.
                            If bThereWereErrors = True Then
                                lvi = pfunLVNewWHITEFiller("Error(s)")
                                For lY = 1 To ListView1.Columns.Count - 1
                                    lvi.SubItems.Add(" ")
                                Next
                                lvi.UseItemStyleForSubItems = False
                                lvi.SubItems(0).BackColor = ModColor.FColors.LblError.BackColor
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                            Label1.Visible = True
                            Label1.BringToFront()
                            Label1.Refresh()

                        End If
                        ' The menus are enabled whenever records were listed and the run was not
                        ' canceled, even if no row passed.
                        mMenuF2.Enabled = True
                        mMenuF3.Enabled = True
                    Else
                        sRTB2 = sRTB2 & "No records detected." & smFeed
                    End If
                Else
                    sRTB2 = sRTB2 & "Process was canceled." & smFeed
                End If

                ' The progress bar is set to the original pasted count plus one.
                qsubPBar(lFASBSingleColumnCount + 1, 0, " ")
            Else
                sRTB2 = sRTB2 & "No records were imported." & smFeed
            End If
        Else
            sRTB2 = "Canceled" & smFeed
        End If

        ' The recap is written on every path, including cancel and no records, on the screen's
        ' thread when the import runs on the progress bar's worker.
        If RTB2.InvokeRequired Then
            RTB2.Invoke(New MethodInvoker(Sub() ModDocumentation.psubModDocCreateRichTextBox(RTB2, True, sRTB2)))
        Else
            ModDocumentation.psubModDocCreateRichTextBox(RTB2, True, sRTB2)
        End If
        ' Restores the date saved before the second pass moved sCalcDate ahead, so later calls see
        ' the picker date again.
        sCalcDate = sSaveCalcDate

        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ' Refresh runs through Invoke when called off the thread that owns ListView1.
        If ListView1.InvokeRequired Then ListView1.Invoke(New MethodInvoker(AddressOf ListView1.Refresh)) Else ListView1.Refresh()

    End Sub

End Class
