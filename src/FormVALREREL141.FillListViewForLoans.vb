' Builds the loan results list and its recap text from the rows pasted or imported into the form.
' The pasted rows go to the payment-stream function, and almRecords is then walked one packed
' record at a time. Each record is unpacked into samRecord, classed as income, expense or neither,
' listed, and added to running totals at three levels: file, worksheet and group. Worksheet and
' group subtotal rows come from helper routines whenever the key fields change. File totals, a net
' row, an income-minus-expense row and warnings follow. A second pass needs the per-record
' interest that the first pass stored in alPass1Interest, in the same record order.
Imports RENLAVO.ModDocVALREREL
Imports RENLAVO.ModFASBUSCLoans141
Imports RENLAVO.ModFASBUSCLoans

Partial Public Class FormVALREREL141
    Inherits MasterForm

    ''' <summary>
    ''' Reads its inputs from form and module state: alPastedArray, DP1, TboxCopyRow,
    ''' bThisIsSecondPass and iSecondPeriodMonths. It writes ListView1, alindex, sRTB2,
    ''' sScheduleTotalLines and the shared total arrays. The list is bracketed by
    ''' ModInvokeListViewBeginUpdate and ModInvokeListViewEndUpdate, so rows added in between are
    ''' shown together once the update ends.
    ''' </summary>
    Private Sub psubFillListViewForLoans()

        ' Sums field 24 over records whose ID contains "*". The sum goes to dExpense when field 6
        ' is "E" and to dIncome otherwise, and both are reported in the recap.
        Dim dExpense As Double = 0
        Dim dIncome As Double = 0
        Dim l As Integer

        ' Control changes go through the form-step helper, which takes a lambda and applies it to
        ' this form.
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() Cursor = Cursors.WaitCursor)

        ' Each detail row this method lists appends its record index as text, and each file-total
        ' row appends "No". A selected row can then be traced back to almRecords.
        alindex = New ArrayList

        ' In totals-only mode, only the first record (l = 0) is listed, as a labelled sample. All
        ' records still feed the totals.
        If bAlwaysDoTotalsOnly Then
            bDoTotalsOnly = True
        Else
            bDoTotalsOnly = False
        End If

        ' l counts every record that reaches the listing step, whether or not it is shown. It is
        ' what limits totals-only mode to a single sample row.
        l = 0

        ModInvokeListViewBeginUpdate(ListView1)

        ' Slots 0 to 4 of dFourFeesBookValue hold: the signed sum of field 8, the signed sum of
        ' field 26 (kept twice, in slots 1 and 3), the last record's field 19, and field 19 added
        ' once per distinct fee ID.
        iAmIndividualLoansCount = 0
        dFourFeesBookValue(0) = 0
        dFourFeesBookValue(1) = 0
        dFourFeesBookValue(2) = 0
        dFourFeesBookValue(3) = 0
        dFourFeesBookValue(4) = 0
        Dim sFourFeesIDprevious As String
        ' This sentinel value can never match a real ID, so the first record always counts as a
        ' new fee ID in the book-value count.
        sFourFeesIDprevious = "BeginTheReportWithThisValue"
        ' Seeds the current fee ID from whatever samRecord holds now. When multiple fees are on,
        ' it is overwritten from the first unpacked record.
        sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
        ' Slot 1 sums the amount to extend, slot 2 sums field 16 × field 19, and slot 3 sums field
        ' 19. They are only fed in multiple-fees mode for records with a non-zero amount.
        dFourFeesTotal(1) = 0
        dFourFeesTotal(2) = 0
        dFourFeesTotal(3) = 0
        Dim dFeeIDTotalIncome As Double
        ' Adds field 19 once per fee ID, counting the first record and each later change of ID.
        dFeeIDTotalIncome = 0
        Dim dTotalAmountImported As Double
        ' Sums field 46 for every record when multiple fees are off. When they are on, it sums
        ' field 46 once per fee ID. A non-numeric field 46 is skipped.
        dTotalAmountImported = 0
        Dim dFeeIDNetTotal As Double
        dFeeIDNetTotal = 0
        Dim imc As Integer
        Dim itgt As Integer

        ' Clears rows and columns 1 to 3 of the three extension arrays. Row 0 is never fed,
        ' because a record's class is always 1, 2 or 3.
        For imc = 1 To 3
            For itgt = 1 To 3
                dGroupTotalExtensions(imc, itgt) = 0
                dWorksheetTotalExtensions(imc, itgt) = 0
                dFileTotalExtensions(imc, itgt) = 0
            Next
        Next

        bThereWereErrors = False
        ' Starts an empty graph list for this fill.
        ModListView.alGraph = New ArrayList

        Dim lsp As ListViewItem
        ' Rows are classes: 1 income, 2 expense, 3 neither. Column 0 counts records. Columns 1 to
        ' 6 sum field 8, field 24, field 25, field 26, field 19 and field 27, read from the listed
        ' cells or the record as traced below.
        Dim dTotals(3, 6) As Double

        ' wstt tracks the worksheet key (field 42). wsttbreak records that at least one worksheet
        ' change was seen.
        psubZeroTheWorksheetTotals()
        Dim wstt As String
        wstt = ""
        Dim wsttbreak As Boolean
        wsttbreak = False

        ' sGroupTotalTotal tracks the group key (field 43). bGroupJustCalculated records that at
        ' least one group change was seen, which decides whether a closing group total is shown.
        psubZeroTheGroupTotals()
        Dim sGroupTotalTotal As String
        sGroupTotalTotal = ""
        Dim bGroupJustCalculated As Boolean
        bGroupJustCalculated = False

        Dim iAmOK As Integer
        iAmOK = 0
        bUseYield = False

        ' DP1 gives the calculation date in month/day/year text. The Substring calls in the second
        ' pass rely on that two-digit month and day layout.
        sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
        sWasDate = sCalcDate

        ' Sets the recognition column heading to the calculation month. The second pass may
        ' replace it with a period range.
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(3).Text = modfunGetAlphaMonthTickYear(sCalcDate) + " Recognition")
        almRecords = New ArrayList

        alFASBErrors = New ArrayList
        Dim imax As Integer
        ' imax keeps the pasted count, which is used for the final progress bar step.
        imax = alPastedArray.Count
        alReDoArray = New ArrayList
        ' Keeps a copy of the rows as pasted, because alPastedArray is replaced by the
        ' payment-stream result further down.
        alReDoArray.AddRange(alPastedArray)


        ' In marketing mode the recap starts without the imported row count.
        If Not bmMarketing Then
            sRTB2 = "Rows imported count: " + Format(alPastedArray.Count, "#,##0") + smFeed
        Else
            sRTB2 = ""
        End If
        ' Each entry is a file name and a sheet name joined by cmChar. The file name is printed
        ' only for the first entry unless multiple files are allowed. An entry without the
        ' separator fails at the second part, possibly after its name was added, and the catch
        ' moves on to the next entry.
        If alExcelFileNamesAndSheets.Count > 0 Then
            sRTB2 += "Imported From:" + smFeed
            Dim itemp As Integer

            For itemp = 0 To alExcelFileNamesAndSheets.Count - 1
                Try

                    Dim stsp() As String
                    stsp = Split(alExcelFileNamesAndSheets.Item(itemp), cmChar, -1, CompareMethod.Text)
                    If itemp = 0 Or bmOkayToImportMultipleFiles Then
                        sRTB2 += stsp(0) + smFeed
                    End If
                    sRTB2 += "        " + stsp(1) + smFeed

                Catch ex As Exception

                End Try

            Next

        End If

        Dim jj As Integer
        ' The copy row defaults to 1 when TboxCopyRow does not hold an integer, so text such as
        ' "abc" behaves like 1.
        jj = 1

        Try
            jj = CInt(TboxCopyRow.Text)

        Catch
            jj = 1
        End Try

        ' With copy row 1, the first pasted row is unpacked on its own as "Row 0".
        ' bFirstRowPastedOkay is only ever set to True here, never cleared.
        If jj = 1 And alPastedArray.Count > 0 Then

            modsubVALRERELUnpackFASBRecord(alPastedArray.Item(0), "Row 0", True)
            If bUnpackedOkay Then bFirstRowPastedOkay = True
        End If


        Dim alErr As ArrayList
        alErr = New ArrayList
        Dim sPresentCalcDate As String
        ' Keeps the picked date because the second pass moves sCalcDate to the period end. It is
        ' restored at the end so later routines see the picked date again.
        sPresentCalcDate = sCalcDate

        'Make the column heading a safe one IN CASE the row 0 column heading has a mistake.

        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(3).Text = modfunGetAlphaMonthTickYear(sCalcDate) + " Recognition")

        ' The first pass starts fresh lists for interest, payment changes, paydowns and rate
        ' changes. The second pass keeps alPass1Interest so it can net each record against the
        ' first pass by index.
        If Not bThisIsSecondPass Then
            alPass1Interest = New ArrayList
            alFASBPaymentChangeNumbers = New ArrayList
            alFASBPaymentChangeAmounts = New ArrayList
            alFASBLoanPaydownNumbers = New ArrayList
            alFASBLoanPaydownAmounts = New ArrayList
            alFASBLoanRateChangeNumbers = New ArrayList
            alFASBLoanRateChangeRates = New ArrayList

            If bAllowFASBLoanPaydown Then
            End If

        Else

            ' Rebuilds the date as the 15th of the same month by keeping the "MM/" prefix and the
            ' "/YYYY" suffix. This avoids month-end day numbers when months are added.
            Dim dateEndOfPeriod As Date = modGetDate(sCalcDate.Substring(0, 3) + "15" + sCalcDate.Substring(5), True)

            ' Moves forward by iSecondPeriodMonths − 1, so the period ends on the last of its
            ' months. A one-month period adds zero.
            dateEndOfPeriod = modAddTime(dateEndOfPeriod, iSecondPeriodMonths - 1, 1)
            sCalcDate = ChangeDateToMDY(dateEndOfPeriod)

            Dim siSecondPeriodText As String

            ' Builds a heading such as start month, a dash, end month with tick year, then
            ' "(3mos)". It is only used when the period is longer than one month.
            siSecondPeriodText = modFunGetAlphaMonth(sPresentCalcDate) + "-" + modfunGetAlphaMonthTickYear(sCalcDate)
            siSecondPeriodText = siSecondPeriodText + "(" + CStr(iSecondPeriodMonths) + "mos)"

            If iSecondPeriodMonths > 1 Then

                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(3).Text = siSecondPeriodText + " Recognition")

            End If

        End If

        ' A cancel already pending skips all processing, and the recap becomes just "Canceled".
        If Not bmCancelPBar Then

            ' Graph arrays get one slot per period month on the second pass and accumulate data.
            ' The first pass keeps minimal arrays with accumulation off.
            If bThisIsSecondPass Then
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

            Dim imPromptAmountUs As Integer
            ' Keeps the row count from before alPastedArray is replaced. It is used for the "Rows
            ' not imported" figure.
            imPromptAmountUs = alPastedArray.Count

            'Let's try handing off each record in turn

            alPastedArray = ModFASBUSCLoans141.modfunFASBLoanPaymentStream141(sCalcDate, True, alPastedArray, jj, sFileImportDate)


            If alErr.Count > 0 Then
                If alFASBErrors.Count < 200 Then
                    alFASBErrors.AddRange(alErr)
                End If
            End If

            alErr = New ArrayList

            Dim itrow As Integer
            ' Printing starts at item 1 and needs more than one entry, so item 0 is never shown
            ' and a single-entry list reports nothing.
            If alFASBErrors.Count > 1 Then
                bThereWereErrors = True
                sRTB2 += cmRed + cmBold + "Import Errors:" + smFeed
                For itrow = 1 To alFASBErrors.Count - 1
                    sRTB2 += CStr(alFASBErrors.Item(itrow)) + smFeed
                Next
                If imPromptAmountUs > 0 And almRecords.Count > 0 Then
                    Try
                        Dim iNotImported As Integer
                        ' For example, 101 prompted rows and 95 records give 101 − 1 − 95 = 5 rows
                        ' not imported. Zero or negative results print nothing.
                        iNotImported = imPromptAmountUs - 1 - almRecords.Count
                        If iNotImported > 0 Then
                            sRTB2 += "Rows not imported " + CStr(iNotImported) + smFeed
                        End If
                    Catch

                    End Try

                End If

                sRTB2 += smFeed

                ' Above imMaxFASBimporterrors entries, qsubImportErrorCountExceeded is called
                ' after the error lines have been added to the recap.
                If alFASBErrors.Count > imMaxFASBimporterrors Then
                    qsubImportErrorCountExceeded(imMaxFASBimporterrors)
                End If
            End If

            ' Cleared after reporting so the next fill starts without these errors.
            alFASBErrors = New ArrayList

            ' Collects every total row as text: rows are joined by smdot and cells within a row by
            ' cmChar. iAmScheduleTotalLines counts the rows.
            sScheduleTotalLines = ""
            iAmScheduleTotalLines = 0

            iAmOK = 0
            iAmImportErrorCount = 0

            ' almRecords is only reset in this method before the payment-stream call. Any records
            ' walked here were added by the calls made after that reset.
            If almRecords.Count > 0 Then

                If Not bAlwaysDoTotalsOnly Then
                    qsubPBar(-1, almRecords.Count, "Building list with " + Format(almRecords.Count, "#,##0") + " rows")
                Else
                    qsubPBar(-1, almRecords.Count, "Generating SubTotals for " + Format(almRecords.Count, "#,##0") + " records")

                End If
                ' Holds the class letter of the current record: "I", "E" or "N". The file-total
                ' loop reuses it for the flag taken from sPD.
                Dim gsBreakFlag As String
                gsBreakFlag = " "
                ' Pairs with modLVAdd for each detail row, modLVDone after the loop, and modLVKill
                ' when the user cancels.
                modLVStart()

                Dim i As Integer

                For i = 0 To almRecords.Count - 1

                    ' The progress bar and the cancel check only run every qfunBumpPbar(count)
                    ' records, so a cancel takes effect at the next step boundary.
                    If (i + 1) Mod ModForm.qfunBumpPbar(almRecords.Count) = 0 Then

                        qsubPBar(i + 1, 0, " ")
                        If bmCancelPBar Then
                            modLVKill()
                            Exit For
                        End If
                    End If

                    ' Every later read of the record goes through samRecord, which modUnpack fills
                    ' from the packed entry.
                    modUnpack(almRecords.Item(i))
                    ' The first record seeds the worksheet and group keys so that no break fires
                    ' on it. It also seeds the fee-ID totals, because the change test below would
                    ' not see the first ID as new.
                    If i = 0 Then
                        wstt = samRecord(42)  'GET THE FIRST REC FOR FILE TOTAL BREAKS!
                        sGroupTotalTotal = samRecord(43)
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                            sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                            dFeeIDTotalIncome = dFeeIDTotalIncome + CDbl(samRecord(19))
                            Try
                                dTotalAmountImported = dTotalAmountImported + CDbl(samRecord(46))
                            Catch ex As Exception

                            End Try

                        End If
                    End If


                    ' When fees are taken as principal, field 19 takes field 2, or "0.00" if field
                    ' 24 is zero. Field 27 takes the part after the first backslash of field 22 on
                    ' the first pass or a one-month second pass, so "100\25" gives "25". Otherwise
                    ' field 27 is "0.00".
                    If bmFASBLoanFeesAreInsteadPrincipal Then
                        samRecord(19) = samRecord(2)
                        If CDbl(samRecord(24)) = 0 Then samRecord(19) = "0.00"
                        samRecord(27) = "0.00"
                        If Not bThisIsSecondPass Or iSecondPeriodMonths = 1 Then
                            Dim sTemp() As String
                            sTemp = Split(samRecord(22), "\", -1, CompareMethod.Text)
                            If UBound(sTemp) > 0 Then
                                samRecord(27) = sTemp(1)
                            End If


                        Else
                            samRecord(27) = "0.00"
                        End If
                    End If

                    ' On a change of fee ID, the new ID's field 19 and field 46 are added once.
                    ' The finished ID's subtotal row is then shown before this record is listed,
                    ' and the tracked ID moves on. Without multiple fees, field 46 is added for
                    ' every record.
                    If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                        If sFourFeesID <> modfunRemoveDiamondsFromID(samRecord(30), True) Then
                            dFeeIDTotalIncome = dFeeIDTotalIncome + CDbl(samRecord(19))   'this is fees
                            Try
                                dTotalAmountImported = dTotalAmountImported + CDbl(samRecord(46))
                            Catch ex As Exception

                            End Try
                            If Not bDoTotalsOnly Then
                                psubMultipleFeeIDTotals(samRecord(30))
                            End If
                            sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                        End If
                    Else
                        Try
                            dTotalAmountImported = dTotalAmountImported + CDbl(samRecord(46))
                        Catch ex As Exception

                        End Try
                    End If
                    Dim sFeeIDGroup As String
                    sFeeIDGroup = samRecord(43)


                    ' On a group change, the group total routine is called with the new record's
                    ' group name. This happens before this record is added to dGroupTotals.
                    If sGroupTotalTotal <> samRecord(43) Then
                        sGroupTotalTotal = samRecord(43)
                        psubDisplayGroupTotals(sGroupTotalTotal)
                        bGroupJustCalculated = True
                    End If

                    ' On the last record, if any group change occurred, the closing group total
                    ' uses the final group name. If the current group already has that name, a
                    ' fixed explanatory label is used instead; for example, a last group named the
                    ' same as smVALREREL10FinalGroupName becomes "Group final but not assigned in
                    ' worksheet".
                    If i = almRecords.Count - 1 Then
                        If bGroupJustCalculated Then
                            If sGroupTotalTotal = smVALREREL10FinalGroupName Then
                                sGroupTotalTotal = "Group final but not assigned in worksheet"
                            Else
                                sGroupTotalTotal = smVALREREL10FinalGroupName
                            End If

                        End If

                    End If


                    ' On a worksheet change, the finished worksheet's totals are shown under its
                    ' old key before this record is counted in dWorksheetTotals.
                    If wstt <> samRecord(42) Then
                        psubDisplayWorksheetTotals(wstt)

                        wstt = samRecord(42)  'refresh the wstt on the next record

                        wsttbreak = True    'make this true so that the last wstt total will print.

                    End If


                    ' Only IDs with "*" feed dExpense and dIncome, split on field 6.
                    If InStr(samRecord(30), "*") > 0 Then
                        If samRecord(6) = "E" Then
                            'Expense
                            dExpense = dExpense + CDbl(samRecord(24))
                        Else
                            'Income
                            dIncome = dIncome + CDbl(samRecord(24))
                        End If

                    End If

                    ' A record counts as matured early when field 36 is not empty and its ID ends
                    ' with "*". iMaturedEarly is not reset in this method.
                    If samRecord(36) <> "" Then
                        If InStr(samRecord(30), "*") > 0 Then
                            Try
                                If (samRecord(30).Substring(Len(samRecord(30)) - 1, 1)) = "*" Then iMaturedEarly = iMaturedEarly + 1


                            Catch

                            End Try

                        End If
                    End If

                    ' The first pass stores field 25 − field 24 per record index. The second pass
                    ' subtracts that stored value from the new field 25, writes the result into
                    ' field 24 and repacks the record. For example, 1000 − 900 stores 100; a later
                    ' 1300 then gives field 24 = "1,200.00". A missing index leaves the record
                    ' unchanged.
                    If Not bThisIsSecondPass Then
                        Try
                            alPass1Interest.Add(Decimal.Subtract(CDec(samRecord(25)), CDec(samRecord(24))))
                        Catch
                            alPass1Interest.Add("0.00")
                        End Try

                    Else

                        Dim sInterest As Decimal
                        Try
                            sInterest = CDec(alPass1Interest.Item(i))
                            sInterest = Decimal.Subtract(CDec(samRecord(25)), sInterest)
                            samRecord(24) = Format(sInterest, "#,##0.00")
                            almRecords.Item(i) = modPack()
                        Catch
                        End Try
                    End If

                    Dim dAmountToExtend As Double
                    Dim dAmountOt2 As Double
                    Dim dOriginalBalance As Double


                    ' For expense records, fields 26 and 8 are negated for the book-value sums.
                    ' Field 24 keeps its sign here.
                    dAmountToExtend = CDbl(samRecord(24))
                    dAmountOt2 = CDbl(samRecord(26))
                    dOriginalBalance = CDbl(samRecord(8))
                    If samRecord(6) = "E" Then
                        dAmountOt2 = dAmountOt2 * -1
                        dOriginalBalance = dOriginalBalance * -1
                    End If

                    dFourFeesBookValue(0) = dFourFeesBookValue(0) + dOriginalBalance
                    dFourFeesBookValue(1) = dFourFeesBookValue(1) + dAmountOt2
                    ' Slot 2 is overwritten by each record, so it ends holding only the last
                    ' record's field 19.
                    dFourFeesBookValue(2) = CDbl(samRecord(19))
                    dFourFeesBookValue(3) = dFourFeesBookValue(3) + dAmountOt2

                    ' With multiple fees, field 19 is added to slot 4 and the individual loan
                    ' count grows only when the fee ID differs from the previous record's. Without
                    ' multiple fees, both happen for every record.
                    If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                        Dim sThisFourFeesID As String
                        sThisFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                        If sThisFourFeesID <> sFourFeesIDprevious Then 'Here is the new combination for ID. Now add the entire 2 fees of the first record.
                            dFourFeesBookValue(4) = dFourFeesBookValue(4) + CDbl(samRecord(19))
                            sFourFeesIDprevious = sThisFourFeesID
                            iAmIndividualLoansCount = iAmIndividualLoansCount + 1
                        End If
                    Else
                        dFourFeesBookValue(4) = dFourFeesBookValue(4) + CDbl(samRecord(19))
                        iAmIndividualLoansCount = iAmIndividualLoansCount + 1
                    End If

                    ' Fee totals only take records with a non-zero amount to extend. An expense
                    ' amount is negated when bDisplayExpenseAsNegative is set, and that negated
                    ' amount is also what the listed row shows in column 3.
                    If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                        If dAmountToExtend <> 0 Then
                            'Only do these calcs if $ to contribute.
                            If samRecord(6) = "E" Then
                                If bDisplayExpenseAsNegative Then dAmountToExtend = dAmountToExtend * -1
                            End If
                            dFourFeesTotal(1) = dFourFeesTotal(1) + dAmountToExtend
                            dFourFeesTotal(3) = dFourFeesTotal(3) + CDbl(samRecord(19))
                            Try
                                dFourFeesTotal(2) = dFourFeesTotal(2) + CDbl(samRecord(16)) * CDbl(samRecord(19))
                            Catch ex As Exception

                            End Try
                        End If

                    End If

                    Dim jjj As Integer
                    Try


                        ShowMeSam()

                        ' Cell layout: 0 ID without its marker, 1 field 16, 2 field 8, 3 amount, 4
                        ' field 25, 5 field 26, 6 field 19, 7 field 27, 8 month and year of field
                        ' 3, 9 field 7, 10 field 48, 11 class flag, 12 group text. The totals
                        ' loops below read cells 2 and 4 to 7 by position.
                        lsp = pfunLVNewWHITEFiller(modfunRemoveDiamondsFromID(samRecord(30), False)) 'ID without the MD.

                        With lsp
                            .SubItems.Add(samRecord(16))
                            .SubItems.Add(samRecord(8))
                            .SubItems.Add(modbrackets(dAmountToExtend))
                            .SubItems.Add(samRecord(25))
                            .SubItems.Add(samRecord(26))
                            .SubItems.Add(samRecord(19)) 'Book Value
                            .SubItems.Add(samRecord(27))
                            .SubItems.Add(modfunMonthYearDateShort(samRecord(3)))
                            .SubItems.Add(samRecord(7))



                            .SubItems.Add(samRecord(48))


                        End With
                        Dim i1ei2 As Integer

                        ' Both fields 4 and 5 at zero give class 3 ("N"), or income when fees are
                        ' taken as principal. Field 4 larger gives income. Anything else gives
                        ' expense, including equal non-zero values such as 50 and 50.
                        i1ei2 = 3  'assume both fees are zero!

                        'Consider if fees will switch income to expense when base is zero.

                        Dim dIncomeAmount As Double
                        Dim dExpenseAmount As Double

                        dIncomeAmount = CDbl(samRecord(4))
                        dExpenseAmount = CDbl(samRecord(5))

                        If (dIncomeAmount = 0 And dExpenseAmount = 0) Then
                            'Zero!
                            i1ei2 = 3
                            gsBreakFlag = "N"
                            If bmFASBLoanFeesAreInsteadPrincipal Then
                                i1ei2 = 1
                                gsBreakFlag = "I"
                            End If

                        ElseIf dIncomeAmount > dExpenseAmount Then
                            'income item
                            i1ei2 = 1
                            gsBreakFlag = "I"

                        Else
                            'expense item

                            i1ei2 = 2
                            gsBreakFlag = "E"

                        End If

                        lsp.SubItems.Add(gsBreakFlag)

                        Dim sgrptext As String
                        ' Group text is field 54, followed by field 53 when field 53 is not blank.
                        sgrptext = samRecord(54)
                        If Trim(samRecord(53)) <> "" Then
                            sgrptext = sgrptext + samRecord(53)
                        End If

                        lsp.SubItems.Add(sgrptext)

                        ' In totals-only mode, the single listed row has its cell 0 replaced with
                        ' a sample label. The index added to alindex is the record position in
                        ' almRecords.
                        If Not bDoTotalsOnly Or l = 0 Then

                            If bDoTotalsOnly Then
                                lsp.SubItems.Item(0).Text = "SubTotals Only:  First record is shown as a sample"

                            End If

                            modLVAdd(ListView1, pfunLVBlue(lsp, 3, "3", False))

                            alindex.Add(CStr(i))
                        End If

                        l = l + 1

                        ' The last record closes the final fee ID's subtotal, because no later
                        ' change of ID would trigger it.
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                            If Not bDoTotalsOnly Then
                                'but add extra totals for the fees id.
                                If i = almRecords.Count - 1 Then
                                    psubMultipleFeeIDTotals(samRecord(30))
                                End If

                            End If
                        End If


                        ' For each class: column 1 sums field 16 × field 19, column 2 sums field
                        ' 48 × field 19, and column 3 sums field 19, at group, worksheet and file
                        ' level. A conversion failure stops the additions that remain, without
                        ' undoing those already made.
                        Try

                            'col 0 has the count only. The opposite dims are so that the 4 things can be extended by SVV and Market
                            dGroupTotalExtensions(i1ei2, 1) = dGroupTotalExtensions(i1ei2, 1) + (CDbl(samRecord(16)) * CDbl(samRecord(19)))
                            dGroupTotalExtensions(i1ei2, 2) = dGroupTotalExtensions(i1ei2, 2) + (CDbl(samRecord(48)) * CDbl(samRecord(19)))
                            dGroupTotalExtensions(i1ei2, 3) = dGroupTotalExtensions(i1ei2, 3) + (CDbl(samRecord(19)))  'need disc to extend!

                            dWorksheetTotalExtensions(i1ei2, 1) = dWorksheetTotalExtensions(i1ei2, 1) + (CDbl(samRecord(16)) * CDbl(samRecord(19)))
                            dWorksheetTotalExtensions(i1ei2, 2) = dWorksheetTotalExtensions(i1ei2, 2) + (CDbl(samRecord(48)) * CDbl(samRecord(19)))
                            dWorksheetTotalExtensions(i1ei2, 3) = dWorksheetTotalExtensions(i1ei2, 3) + (CDbl(samRecord(19)))  'need disc to extend!


                            dFileTotalExtensions(i1ei2, 1) = dFileTotalExtensions(i1ei2, 1) + (CDbl(samRecord(16)) * CDbl(samRecord(19)))
                            dFileTotalExtensions(i1ei2, 2) = dFileTotalExtensions(i1ei2, 2) + (CDbl(samRecord(48)) * CDbl(samRecord(19)))
                            dFileTotalExtensions(i1ei2, 3) = dFileTotalExtensions(i1ei2, 3) + (CDbl(samRecord(19)))  'need disc to extend!


                        Catch
                        End Try


                        ' Column 2 takes field 24 from the record. Every other column takes cell
                        ' j+1 of the listed row, so the totals follow field 8, 25, 26, 19 and 27.
                        ' Non-numeric cell text throws to the outer catch, which leaves the record
                        ' out of the rest of the totals and of iAmOK.
                        dTotals(i1ei2, 0) = dTotals(i1ei2, 0) + 1    'add one to the count

                        For jjj = 1 To 6
                            If jjj = 2 Then
                                dTotals(i1ei2, jjj) = dTotals(i1ei2, jjj) + CDbl(samRecord(24))
                            Else
                                dTotals(i1ei2, jjj) = dTotals(i1ei2, jjj) + CDbl(lsp.SubItems(jjj + 1).Text)
                            End If

                        Next

                        ' The worksheet totals repeat the same sums and are read by
                        ' psubDisplayWorksheetTotals. The same applies to the group totals with
                        ' psubDisplayGroupTotals.
                        dWorksheetTotals(i1ei2, 0) = dWorksheetTotals(i1ei2, 0) + 1    'add one to the count

                        For jjj = 1 To 6
                            If jjj = 2 Then
                                dWorksheetTotals(i1ei2, jjj) = dWorksheetTotals(i1ei2, jjj) + CDbl(samRecord(24))
                            Else
                                dWorksheetTotals(i1ei2, jjj) = dWorksheetTotals(i1ei2, jjj) + CDbl(lsp.SubItems(jjj + 1).Text)
                            End If
                        Next


                        dGroupTotals(i1ei2, 0) = dGroupTotals(i1ei2, 0) + 1    'add one to the count

                        For jjj = 1 To 6
                            If jjj = 2 Then
                                dGroupTotals(i1ei2, jjj) = dGroupTotals(i1ei2, jjj) + CDbl(samRecord(24))
                            Else
                                dGroupTotals(i1ei2, jjj) = dGroupTotals(i1ei2, jjj) + CDbl(lsp.SubItems(jjj + 1).Text)
                            End If

                        Next

                        ' Counts records that passed every conversion. Only these reach all the
                        ' totals.
                        iAmOK = iAmOK + 1

                    Catch ex As Exception  '(We get here if the sam record is no good.

                        ex.ToString()

                    End Try


                Next

                ' Closes the last group, using the name settled on the last record.
                If bGroupJustCalculated Then
                    psubDisplayGroupTotals(sGroupTotalTotal)
                End If

                'we need to display a total for the final worksheet not otherwise displayed.
                If wsttbreak Then
                    psubDisplayWorksheetTotals(wstt)
                End If

                ' Ends the row batch before any total rows are added through the invoke helper.
                ModListView.modLVDone(ListView1)

                If Not bmCancelPBar Then

                    'Add extra columns with total (from total, net income and net expense )

                    If almRecords.Count > 0 Then
                        Dim iAmInterestRows As Integer  'statistic noting how many interest rows were imported
                        iAmInterestRows = 0
                        iAmImportErrorCount = 0

                        sRTB2 += "Recap:" + smFeed

                        ' Class 0 never has a count, so only classes 1 to 3 can produce a
                        ' file-total row.
                        For i = 0 To 3 ' We do not display  "0 All"  But this variable is used in functions here.

                            Dim dAmountToExtend As Double
                            ' The displayed amount is the raw sum of field 24. The expense sign is
                            ' flipped here rather than in dTotals.
                            dAmountToExtend = dTotals(i, 2)  'shown

                            Dim sTotalDesc As String
                            sTotalDesc = "None"
                            gsBreakFlag = "N"

                            Select Case i
                                Case 0
                                    sTotalDesc = "None"
                                Case 1
                                    sTotalDesc = sIncome
                                    ' The flag letter comes from sPD: its second character for
                                    ' income and its first for expense. Class 3 keeps "N".
                                    gsBreakFlag = sPD.Substring(1, 1)
                                    ' The ": File Totals" suffix is only added when group or
                                    ' worksheet subtotals were also shown.
                                    If bGroupJustCalculated Or wsttbreak Then
                                        sTotalDesc += ": File Totals"
                                    End If

                                Case 2
                                    If dAmountToExtend <> 0 Then  'for the total display flip the sign of the subtotal display
                                        dAmountToExtend = dAmountToExtend * -1
                                    End If
                                    sTotalDesc = sExpense
                                    gsBreakFlag = sPD.Substring(0, 1)
                                    If bGroupJustCalculated Or wsttbreak Then
                                        sTotalDesc += ": File Totals"
                                    End If

                                Case 3

                            End Select


                            If dTotals(i, 0) > 0 Then
                                iAmInterestRows = iAmInterestRows + 1
                                Dim TOTALPRINTTEXT As String
                                TOTALPRINTTEXT = ""


                                Dim sAvEffRate, sAvWghtRate As String
                                sAvEffRate = ""
                                sAvWghtRate = ""

                                '0,autocount  1 Incom,2 Expen, 3 (exp or inc = 0),
                                '4,amt to extend, 5 book value net, 6 fees net


                                If dFileTotalExtensions(i, 1) <> 0 And dFileTotalExtensions(i, 3) <> 0 Then
                                    Try

                                        sAvEffRate = Format(dFileTotalExtensions(i, 1) / dFileTotalExtensions(i, 3), "#0.00000")
                                    Catch
                                        sAvEffRate = ""
                                    End Try

                                End If

                                ' The same weighting is applied to field 48 and fills cell 10 of
                                ' the total row.
                                If dFileTotalExtensions(i, 2) <> 0 And dFileTotalExtensions(i, 3) <> 0 Then
                                    Try
                                        sAvWghtRate = Format(dFileTotalExtensions(i, 2) / dFileTotalExtensions(i, 3), "#0.00000")
                                    Catch
                                        sAvWghtRate = ""
                                    End Try

                                End If

                                TOTALPRINTTEXT = "File totals: " + sTotalDesc + "   Count: " + Format(dTotals(i, 0), "#,##0")
                                If sAvEffRate <> "" Or sAvWghtRate <> "" Then
                                    TOTALPRINTTEXT += "   $Weighted rates use CPR Balance"
                                End If


                                ' Total rows follow the detail cell layout: cell 1 effective rate,
                                ' cells 2 to 7 totals, cell 10 weighted rate, cell 11 flag, cell
                                ' 12 empty.
                                lsp = pfunLVNewWHITEFiller(TOTALPRINTTEXT)

                                lsp.BackColor = ModColorST3

                                With lsp
                                    .SubItems.Add(sAvEffRate)
                                    .SubItems.Add(Format(dTotals(i, 1), "#,##0.00"))
                                    .SubItems.Add(modbrackets(dAmountToExtend))
                                    .SubItems.Add(Format(dTotals(i, 3), "#,##0.00"))
                                    .SubItems.Add(Format(dTotals(i, 4), "#,##0.00"))
                                    .SubItems.Add(Format(dTotals(i, 5), "#,##0.00"))
                                    .SubItems.Add(Format(dTotals(i, 6), "#,##0.00"))
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")

                                    .SubItems.Add(sAvWghtRate)

                                    .SubItems.Add(gsBreakFlag)


                                    .SubItems.Add("")  'no group.

                                End With

                                If i = 1 Or i = 2 Or i = 3 Then
                                    ModInvokeListViewAddItem(ListView1, pfunLVBlue(lsp, 3, "3", False))
                                    alindex.Add("No")
                                Else
                                    ModInvokeListViewAddItem(ListView1, lsp)
                                    alindex.Add("No")
                                End If


                                ' Appends the row just built to the schedule text, all 13 cells
                                ' joined by cmChar.
                                If sScheduleTotalLines <> "" Then
                                    sScheduleTotalLines += smdot
                                End If
                                sScheduleTotalLines += lsp.SubItems(0).Text
                                iAmScheduleTotalLines += 1
                                Dim jcol As Integer
                                For jcol = 1 To lsp.SubItems.Count - 1
                                    sScheduleTotalLines += cmChar + lsp.SubItems(jcol).Text
                                Next

                                ' The recap line pairs the current recognition heading with cell
                                ' 3, the displayed amount. For classes other than income and
                                ' expense, only the label is written.
                                If i = 1 Or i = 2 Then
                                    sRTB2 += sTotalDesc + " Total for " + ListView1.Columns.Item(3).Text + ": " + lsp.SubItems(3).Text + smFeed
                                Else
                                    sRTB2 += sTotalDesc + smFeed
                                End If

                                ' Cell 6 is the field-19 total, which the recap reports under
                                ' sPrincipal.
                                If Not bmFASBLoanFeesAreInsteadPrincipal Then
                                    sRTB2 += sPrincipal + ": " + lsp.SubItems(6).Text + smFeed
                                End If

                                sRTB2 += "-------------------" + smFeed


                            End If


                        Next

                        ' The net row needs more than one class with records. Its extension row 1
                        ' is rebuilt by folding classes 2 and 3 into row 1, so row 1 no longer
                        ' holds income alone after this point.
                        If iAmInterestRows > 1 And (Not bmFASBLoanFeesAreInsteadPrincipal) Then

                            'Make Row 4 with the Net Income.
                            dFileTotalExtensions(1, 1) = dFileTotalExtensions(1, 1) + (dFileTotalExtensions(2, 1) + dFileTotalExtensions(3, 1))  'Inc + Exp Book Value
                            dFileTotalExtensions(1, 2) = dFileTotalExtensions(1, 2) + (dFileTotalExtensions(2, 2) + dFileTotalExtensions(3, 2))  'Inc + Exp DAmt to Extend
                            dFileTotalExtensions(1, 3) = dFileTotalExtensions(1, 3) + (dFileTotalExtensions(2, 3) + dFileTotalExtensions(3, 3))  'Inc + Exp Fees to Extend


                            Dim sAvEffRate, sAvWghtRate As String
                            sAvEffRate = ""
                            sAvWghtRate = ""

                            If dFileTotalExtensions(1, 1) <> 0 And dFileTotalExtensions(1, 3) <> 0 Then
                                Try

                                    sAvEffRate = Format(dFileTotalExtensions(1, 1) / dFileTotalExtensions(1, 3), "#0.00000")
                                Catch
                                    sAvEffRate = ""
                                End Try

                            End If

                            If dFileTotalExtensions(1, 2) <> 0 And dFileTotalExtensions(1, 3) <> 0 Then
                                Try
                                    sAvWghtRate = Format(dFileTotalExtensions(1, 2) / dFileTotalExtensions(1, 3), "#0.00000")
                                Catch
                                    sAvWghtRate = ""
                                End Try
                            End If

                            ' The journal figure adds the raw income and expense sums of field 24,
                            ' while the net row shows their difference. For example, income 1000
                            ' and expense 400 give a journal total of 1400 and a net of 600.
                            dFeeIDNetTotal = dTotals(1, 2) + dTotals(2, 2)  'Inc + Exp for actual extended net rev.

                            gsBreakFlag = ""
                            Dim sTotalDesc As String
                            sTotalDesc = ": Net Income recap"

                            Dim TOTALPRINTTEXT As String

                            ' The count covers all three classes.
                            TOTALPRINTTEXT = "File totals" + sTotalDesc + "   Count: " + Format(dTotals(1, 0) + dTotals(2, 0) + dTotals(3, 0), "#,##0")
                            If sAvEffRate <> "" Or sAvWghtRate <> "" Then
                                TOTALPRINTTEXT += "   $Weighted rates use CPR Balance"
                            End If

                            lsp = pfunLVNewWHITEFiller(TOTALPRINTTEXT)

                            lsp.BackColor = ModColorST3

                            With lsp
                                .SubItems.Add(sAvEffRate)
                                .SubItems.Add(Format(dTotals(1, 1) + dTotals(2, 1) + dTotals(3, 1), "#,##0.00"))
                                .SubItems.Add(modbrackets(dTotals(1, 2) - dTotals(2, 2)))
                                .SubItems.Add(Format(dTotals(1, 3) + dTotals(2, 3) + dTotals(3, 3), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(1, 4) + dTotals(2, 4) + dTotals(3, 4), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(1, 5) + dTotals(2, 5) + dTotals(3, 5), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(1, 6) + dTotals(2, 6) + dTotals(3, 6), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add(sAvWghtRate)
                                .SubItems.Add("")
                                .SubItems.Add("")

                            End With
                            ModInvokeListViewAddItem(ListView1, pfunLVBlue(lsp, 3, "3", False))
                            alindex.Add("No")
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines += smdot
                            End If
                            sScheduleTotalLines += lsp.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            Dim jcol As Integer
                            For jcol = 1 To lsp.SubItems.Count - 1
                                sScheduleTotalLines += cmChar + lsp.SubItems(jcol).Text
                            Next
                        End If

                        ' Cells 1, 3 and 10 are copied from the last row in the list. That is the
                        ' net row when it was added, otherwise the last file-total row, so the
                        ' order of the rows above decides what is copied.
                        If (iAmInterestRows > 1 Or bmVALREREL10CreateMultipleRecordsForMultipleFees) AndAlso (dFourFeesBookValue(3) <> 0 And dFourFeesBookValue(4) <> 0) Then



                            Try
                                Dim sTotalDesc As String
                                sTotalDesc = "Income - Expense Totals"
                                If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                                    sTotalDesc += " for " + Format(iAmIndividualLoansCount, "#0") + " individual records"
                                End If

                                lsp = pfunLVNewWHITEFiller(sTotalDesc)

                                With lsp

                                    .SubItems.Add(ListView1.Items(ListView1.Items.Count - 1).SubItems.Item(1).Text)
                                    .SubItems.Add(modbrackets(dTotals(1, 1) - dTotals(2, 1) - dTotals(3, 1)))
                                    .SubItems.Add(ListView1.Items(ListView1.Items.Count - 1).SubItems.Item(3).Text)
                                    Dim dDiscountAmount As Double
                                    ' The discount cell shows the absolute value of class 1 field
                                    ' 25 minus classes 2 and 3.
                                    dDiscountAmount = Math.Abs(dTotals(1, 3) - dTotals(2, 3) - dTotals(3, 3))
                                    .SubItems.Add(modbrackets(dDiscountAmount))
                                    ' Cells 5 to 7 show the signed field-26 sum, the per-fee-ID
                                    ' field-19 sum, and the second minus the first.
                                    .SubItems.Add(Format(dFourFeesBookValue(3), "#,##0.00"))
                                    .SubItems.Add(Format(dFourFeesBookValue(4), "#,##0.00"))
                                    .SubItems.Add(Format(dFourFeesBookValue(4) - dFourFeesBookValue(3), "#,##0.00"))


                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                    .SubItems.Add(ListView1.Items(ListView1.Items.Count - 1).SubItems.Item(10).Text)
                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                End With
                                ' Coloring each cell needs UseItemStyleForSubItems off. The loop
                                ' covers cells 0 to 12, which matches the 13 cells built above.
                                lsp.UseItemStyleForSubItems = False
                                Dim ims As Integer
                                For ims = 0 To 12
                                    lsp.SubItems(ims).BackColor = FormTestColors.LblClassicGrayLighter.BackColor
                                Next

                                ModInvokeListViewAddItem(ListView1, pfunLVBlue(lsp, 0, "3", True))
                                alindex.Add("No")
                                If sScheduleTotalLines <> "" Then
                                    sScheduleTotalLines += smdot
                                End If
                                sScheduleTotalLines += lsp.SubItems(0).Text
                                iAmScheduleTotalLines += 1
                                Dim jcol As Integer
                                For jcol = 1 To lsp.SubItems.Count - 1
                                    sScheduleTotalLines += cmChar + lsp.SubItems(jcol).Text
                                Next


                            Catch ex As Exception
                                ex.ToString()
                            End Try

                        End If

                        ' The recap details only appear when at least one record passed all
                        ' conversions.
                        If iAmOK > 0 Then

                            Dim dTotalDeferred As Double

                            ' Sums column 5, the field-19 totals, over all classes. Row 0 adds
                            ' nothing.
                            For i = 0 To 3

                                dTotalDeferred = dTotalDeferred + dTotals(i, 5)
                            Next

                            sRTB2 += "Total OK Count: " + Format(iAmOK, "#,##0") + smFeed


                            If Not bmFASBLoanFeesAreInsteadPrincipal Then

                                sRTB2 += sPrincipal + ": " + Format(dTotalDeferred, "#,##0.00") + smFeed
                                If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                                    If dFeeIDTotalIncome <> 0 Then
                                        sRTB2 += "NonDuplicated " + sPrincipal + ": " + Format(dFeeIDTotalIncome, "#,##0.00") + smFeed
                                    End If
                                End If

                                ' The balance label depends on bmVALREREL310IsActive. The figure
                                ' is the field-46 sum collected in the loop.
                                If dTotalAmountImported <> 0 Then

                                    If ModDocVALREREL.bmVALREREL310IsActive Then
                                        sRTB2 += "Imported Current Balances: " + Format(dTotalAmountImported, "#,##0.00") + smFeed
                                    Else
                                        sRTB2 += "Imported Original Balances: " + Format(dTotalAmountImported, "#,##0.00") + smFeed
                                    End If

                                End If

                                If dFeeIDNetTotal <> 0 Then
                                    sRTB2 += "Journal total debits and credits: " + Format(dFeeIDNetTotal, "#,##0.00") + smFeed
                                End If

                            End If

                            ' Periods longer than one month get a note that amounts are as of the
                            ' ending month.
                            If iSecondPeriodMonths > 1 Then
                                sRTB2 += "Accumulated and Balances are " + Chr(34) + "as of" + Chr(34) + " ending month." + smFeed
                            End If

                            If iMaturedEarly > 0 Then
                                sRTB2 += "* = Early payoff.  " + Chr(34) + "Loan ID*" + Chr(34) + " count: " + CStr(iMaturedEarly) + smFeed
                            End If

                            If dExpense <> 0 Then
                                sRTB2 += "Total Expense this month for Paid Off and Missing Loans with * " + Format(dExpense, "#,##0.00") + smFeed

                            End If

                            If dIncome <> 0 Then
                                sRTB2 += "Total Income this month for Paid Off and Missing Loans with * " + Format(dIncome, "#,##0.00") + smFeed

                            End If

                            If iPaidOffThisMonth > 0 Then
                                sRTB2 += CStr(iPaidOffThisMonth) + " record(s) had early payoff dates this month." + smFeed
                            End If
                            sRTB2 += "Double click any row record to view its entire schedule." + smFeed
                            If bThereWereErrors Then
                                sRTB2 += cmRed + "Please note above error(s)." + smFeed
                            End If


                            ' Each ID missing since last month is looked up in the prior-month
                            ' history. The last cmChar-separated part of its amount entry is
                            ' parsed. A non-zero value adds a five-line header once, then a row
                            ' with the ID and that amount in cell 5. A non-numeric value skips the
                            ' ID.
                            Try
                                If alVALREREL584PriorMonthMissingID.Count > 0 Then
                                    If alHistoryIDPriorMonth.Count > 0 Then
                                        Dim iitem As Integer
                                        Dim iDeclineCount As Integer
                                        Dim sMissingID As String
                                        Dim iWas As Integer
                                        iDeclineCount = 0
                                        For iitem = 0 To alVALREREL584PriorMonthMissingID.Count - 1
                                            sMissingID = alVALREREL584PriorMonthMissingID.Item(iitem)
                                            If alHistoryIDPriorMonth.Count > 0 Then
                                                iWas = alHistoryIDPriorMonth.IndexOf(sMissingID)
                                                If iWas >= 0 Then
                                                    Dim sAmount() As String
                                                    sAmount = Split(alHistoryAmountPriorMonth.Item(iWas), cmChar, -1, CompareMethod.Text)
                                                    Try
                                                        Dim dTotal As Double
                                                        dTotal = sAmount(UBound(sAmount))
                                                        If dTotal <> 0 Then
                                                            iDeclineCount = iDeclineCount + 1
                                                            If iDeclineCount = 1 Then
                                                                lsp = pfunLVNewWHITEFiller("Action may be required on your part:")
                                                                lsp.UseItemStyleForSubItems = False
                                                                lsp.SubItems(0).BackColor = FColors.LblError.BackColor
                                                                ModInvokeListViewAddItem(ListView1, lsp)
                                                                lsp = pfunLVNewWHITEFiller("The following record(s) are missing.")
                                                                ModInvokeListViewAddItem(ListView1, lsp)
                                                                lsp = pfunLVNewWHITEFiller("Each had Deferral Balance last month")
                                                                ModInvokeListViewAddItem(ListView1, lsp)
                                                                lsp = pfunLVNewWHITEFiller("which may need to be manually posted")
                                                                ModInvokeListViewAddItem(ListView1, lsp)
                                                                lsp = pfunLVNewWHITEFiller("because it will not be included in the posting file.")
                                                                ModInvokeListViewAddItem(ListView1, lsp)
                                                            End If
                                                            lsp = pfunLVNewWHITEFiller(sMissingID)
                                                            lsp.SubItems.Add("")
                                                            lsp.SubItems.Add("")
                                                            lsp.SubItems.Add("")
                                                            lsp.SubItems.Add("")
                                                            lsp.SubItems.Add(Format(dTotal, "#,##0.00"))

                                                            ModInvokeListViewAddItem(ListView1, lsp)

                                                        End If
                                                    Catch ex As Exception

                                                    End Try

                                                End If

                                            End If

                                        Next
                                    End If
                                End If
                            Catch ex As Exception

                            End Try


                            ' Cleared so the same missing IDs are not reported again on the next
                            ' fill.
                            alVALREREL584PriorMonthMissingID = New ArrayList

                            ' In multiple-fees mode the recap gets the source column headers, and
                            ' list column 2 is renamed to match the chosen fee column.
                            If ModDocVALREREL.bmVALREREL10ImportMultipleFees Then

                                sRTB2 += smVALREREL10ImportMultipleFeesTheirColumnHeaders + smFeed

                                'Make the deferral column show its identity.
                                Dim smVALREREL10ImportMultipleFeesTitleForColumnZ As String = "Deferral"
                                ' Column numbers 0 to 3 select one fee pair. For those, the
                                ' title is then replaced by the matching header from
                                ' smVALREREL10ColumnHeadersPTX, offset by one, so the letters set
                                ' here remain only for 4 or when that lookup throws.
                                Select Case ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber
                                    Case 0
                                        smVALREREL10ImportMultipleFeesTitleForColumnZ += " (D-E)"
                                    Case 1
                                        smVALREREL10ImportMultipleFeesTitleForColumnZ += " (P-Q)"
                                    Case 2
                                        smVALREREL10ImportMultipleFeesTitleForColumnZ += " (T-U)"
                                    Case 3
                                        smVALREREL10ImportMultipleFeesTitleForColumnZ += " (X-Y)"
                                    Case 4
                                        smVALREREL10ImportMultipleFeesTitleForColumnZ += "ALL"
                                End Select

                                Try
                                    If ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber < 4 Then
                                        smVALREREL10ImportMultipleFeesTitleForColumnZ = ModDocVALREREL.smVALREREL10ColumnHeadersPTX(ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber + 1)
                                        ' When fees come from Excel, a second set of column
                                        ' letters is added after the header taken from the lookup.
                                        If ModFASB.bmVALREREL310ImportFeesFromExcel Then
                                            'ADD THE COLUMN LETTERS FOR THE FEES.
                                            Select Case ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber
                                                Case 0
                                                    smVALREREL10ImportMultipleFeesTitleForColumnZ += " (B-C)"
                                                Case 1
                                                    smVALREREL10ImportMultipleFeesTitleForColumnZ += " (F-G)"
                                                Case 2
                                                    smVALREREL10ImportMultipleFeesTitleForColumnZ += " (J-K)"
                                                Case 3
                                                    smVALREREL10ImportMultipleFeesTitleForColumnZ += " (N-O)"
                                            End Select
                                        End If
                                        ' For this custom code, columns 0 and 1 are renamed
                                        ' outright and columns 2 and 3 get further letters.
                                        If ModDocVALREREL.smVALREREL310CustomCode = "RALRATIA" Then
                                            'rename that colum to Income or Expense 
                                            Select Case ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber
                                                Case 0
                                                    smVALREREL10ImportMultipleFeesTitleForColumnZ = "Income"
                                                Case 1
                                                    smVALREREL10ImportMultipleFeesTitleForColumnZ = "Expense"
                                                Case 2
                                                    smVALREREL10ImportMultipleFeesTitleForColumnZ += " (J-K)"
                                                Case 3
                                                    smVALREREL10ImportMultipleFeesTitleForColumnZ += " (N-O)"

                                            End Select

                                        End If

                                    End If
                                Catch

                                End Try

                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(2).Text = smVALREREL10ImportMultipleFeesTitleForColumnZ)
                                ' Marketing changes only the heading;
                                ' smVALREREL10DeferralDescription still gets the computed title.
                                If ModCustomer.bmMarketing Then
                                    ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(2).Text = "Deferral")
                                End If

                                ' The computed title is stored for other routines even when the
                                ' heading was reset to "Deferral" for marketing.
                                ModDocVALREREL.smVALREREL10DeferralDescription = smVALREREL10ImportMultipleFeesTitleForColumnZ

                                ' Lists the source column headers as a row with blank cells up to
                                ' cell 12.
                                lsp = pfunLVNewWHITEFiller(smVALREREL10ImportMultipleFeesTheirColumnHeaders)

                                With lsp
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
                                ModInvokeListViewAddItem(ListView1, lsp)
                            End If

                            ' Adds an error marker row with one blank cell per list column after
                            ' the first, with only cell 0 colored.
                            If bThereWereErrors Then

                                lsp = pfunLVNewWHITEFiller("Error(s)")
                                Dim ims As Integer
                                For ims = 1 To ListView1.Columns.Count - 1
                                    lsp.SubItems.Add(" ")
                                Next
                                lsp.UseItemStyleForSubItems = False
                                lsp.SubItems(0).BackColor = FColors.LblError.BackColor
                                ModInvokeListViewAddItem(ListView1, lsp)

                            End If

                            ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                                Label1.Visible = True
                                Label1.BringToFront()
                                Label1.Refresh()
                            End Sub)

                        End If
                        ' The menus are enabled whenever records exist, even when no record passed
                        ' all conversions.
                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                            mMenuF2.Enabled = True
                            mMenuF3.Enabled = True
                        End Sub)

                    Else
                        ' This case is only reached when almRecords had records when the loop
                        ' began.
                        sRTB2 += "No records detected." + smFeed

                    End If

                Else
                    sRTB2 += "Process was canceled." + smFeed
                End If

                'quick break for animation
                qsubPBar(imax + 1, 0, " ")

            Else
                sRTB2 += "No records were imported." + smFeed
            End If
        Else
            sRTB2 = "Canceled" + smFeed
        End If

        ' The recap text is written to RTB2 once, after all branches have added to it.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)

        Dim lbar As Integer
        lbar = CInt(Val(LBar2.Text))

        sCalcDate = sPresentCalcDate  'This needs to hav the same date on it as the other loan type,

        'because the manual button press calls another routine, which currently gets the cal date text for the routine.
        ModInvokeListViewEndUpdate(ListView1)

    End Sub


End Class
