' Builds the retro amortization report in ListView1 and the summary text in RTB2 from pasted
' spreadsheet rows, unless history files are in use, in which case psubFillListViewForHistories
' does all the work. The header row alPastedArray(0) sets column titles and field names. The rows
' then go through ModFASBUSCLoans584.modfunFASBLoanPaymentStream584, and each record in
' moddata.almRecords is unpacked into a detail row while fee-type totals are added at group,
' worksheet and file level. After the loop come the file total, imported face value, recognition
' and note rows, and sRTB2 collects file names, errors and counts before RTB2 is written. A second
' pass (bThisIsSecondPass) depends on alPass1Interest from a first pass over the same record
' order, and sCalcDate is moved for that pass and restored at the end.
Partial Public Class FormVALREREL584RetroMCA
    Inherits MasterForm

#Region " FILL METHODS "
    ''' <summary>
    ''' Writes into many form fields and module variables that other code can read, so the order of
    ''' the resets below matters more than the locals.
    ''' </summary>
    Private Sub psubFillListViewForLoans()
        Dim dPrincipalTotal As Double
        ' These form-level totals are zeroed on every call because later code only adds to them or
        ' assigns them. The deferral totals come from the income and expense file total rows, and
        ' the investor totals grow per row for the listed custom codes.
        dTotalDeferralIncome = 0
        dTotalDeferralExpense = 0
        dTotalInvestorDeferralIncome = 0
        dTotalInvestorDeferralExpense = 0
        dInvestorIncome = 0
        dInvestorExpense = 0

        ' Sums of the percent-owned columns, filled only when bPercentOwnedFV is set.
        ' dOwnedFaceValueTotal is repeated on every non-zero fee type file total row.
        Dim dOwnedFaceValueTotal As Double = 0
        Dim dOwnedMonthTotal As Double = 0
        Dim dOwnedYearTotal As Double = 0
        Dim dOwnedLTDTotal As Double = 0

        ' Field 30 of samRecord and saFName holds the record ID. It is used for the displayed ID,
        ' for multi-fee grouping, and as the header of column 0.
        Const iPURPOSE_FIELD = 30

        ' History mode returns before anything below is reset. None of the totals, lists or the
        ' ListView update bracket in this method apply to it.
        If ModDocVALREREL.bmVALREREL584UseHistoryFiles Then
            Call psubFillListViewForHistories()
            Exit Sub
        End If

        Dim al584PaymentsImports As New ArrayList
        Dim iFaceValueMismatchCount As Integer = 0
        Dim iRowNumber As Integer
        Dim sPreviousInvestorLoanID As String
        Dim dImportTotalChecker1 As Double
        Dim dImportTotalChecker2 As Double
        Dim dImportTotalChecker3 As Double
        Dim ii As Integer
        Dim iii As Integer
        Dim lvItem As ListViewItem
        Dim sPreviousCustomerRowColumn13 As String
        Dim bZeroOutFileTotals As Boolean
        Dim sPreviousInvestorGroupID As String
        Dim bZeroOutGroupTotals As Boolean
        Dim I As Integer
        Dim iCounter As Integer
        Dim sFeeDescription As String
        Dim ImportReplacementMarketStartRow As Integer
        Dim sHoldCalcDate As String

        ' With payments allowed, the paydown number and amount lists are recreated and
        ' pfunCreatePaydownList reads alPastedArray. Each entry it returns is copied into
        ' ModFASB.alFASBErrors. A non-empty result sets bmCancelPBar and leaves before ListView
        ' BeginUpdate, so no EndUpdate is owed.
        If moddata.bmMCAallowPayments Then

            ModFASBClients.alFASBLoanPaydownNumbers = New ArrayList
            ModFASBClients.alFASBLoanPaydownAmounts = New ArrayList

            al584PaymentsImports = pfunCreatePaydownList(alPastedArray)

            Dim iPaymentError As Integer
            For iPaymentError = 0 To al584PaymentsImports.Count - 1
                ModFASB.alFASBErrors.Add(al584PaymentsImports(iPaymentError))
            Next
            If al584PaymentsImports.Count > 0 Then
                moddata.bmCancelPBar = True
                Exit Sub
            End If

        End If

        Try
            Dim iWhatever As Integer = ModDocVALREREL.al310MasterFilePriorMonthCHANGES.Count
        Catch

        End Try

        ModFASBUSCLoans501.bRetroTotalAdditionalFees = False

        ' "UNKNOWN" stays as the marker if reading the header row below fails before column 14 is
        ' reached.
        ModFASBUSCLoans501.smVALREREL502ColumnHeader13 = "UNKNOWN" 'USE IT TO KNOW WHICH SPREADSHEET IS IMPORTED

        ' Balance-change lists restart, the retro view returns to a single schedule with no
        ' paydown row limit, and the sign flags are cleared so the reversed-sign state reflects
        ' this run only.
        alBalanceChanges = New ArrayList

        ModFASBClients.alFASBLoanBalanceNumbers = New ArrayList 'balance adjustment record ID numbers
        ModFASBClients.alFASBLoanBalanceAmounts = New ArrayList  'balance adjustment amount
        ModFASBUSCLoans501.iRetroViewWhichSchedule = 0  'view only one schedule
        ModFASBUSCLoans501.iRetroViewScheduleShowMaxPaydownsRow = 9999  'no paydown row limit
        bSignsWereReversed = False  'display message
        iSignsWereReversed = 0

        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() Cursor = Cursors.WaitCursor)

        ' alindex runs alongside the ListView rows. Detail rows store their almRecords index as
        ' text and most total and note rows store "No", so a double-click can map a row back to
        ' its record.
        alindex = New ArrayList ' save row order for doubleclick event
        ' In totals-only mode only the first detail row is listed, as a sample, and
        ' psubMultipleFeeIDTotals is skipped. All totals still accumulate for every record.
        If bAlwaysDoTotalsOnly Then bDoTotalsOnly = True Else bDoTotalsOnly = False 'Don't do line by line totals

        iRowNumber = 0
        ' Paired with EndUpdate at the end of the method. No Exit Sub follows this point, so every
        ' path reaches that call.
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        iAmIndividualLoansCount = 0
        ' dFourFeesBookValue slots: 0 is the signed original deferral and 1 and 3 are the signed
        ' deferral balance. Slot 2 holds the last row's face value, and slot 4 holds face value
        ' counted once per ID in multi-fee mode.
        dFourFeesBookValue(0) = 0
        dFourFeesBookValue(1) = 0
        dFourFeesBookValue(2) = 0
        dFourFeesBookValue(3) = 0
        dFourFeesBookValue(4) = 0

        ' Sentinel text chosen so that the first record's ID differs from it. The first ID's face
        ' value is therefore added to dFourFeesBookValue(4).
        sPreviousInvestorLoanID = "BeginTheReportWithThisValue"
        ' Seeded from whatever record is currently in samRecord. When multiple fees are on, the
        ' loop reseeds it from record 0.
        sFourFeesID = modfunRemoveDiamondsFromID(moddata.samRecord(iPURPOSE_FIELD), True)

        ' In multi-fee mode, for rows with a non-zero monthly amount: slot 1 sums monthly amounts,
        ' slot 2 sums field 16 times face value, and slot 3 sums face value.
        dFourFeesTotal(1) = 0
        dFourFeesTotal(2) = 0
        dFourFeesTotal(3) = 0

        dImportTotalChecker1 = 0
        dImportTotalChecker2 = 0
        dImportTotalChecker3 = 0

        ii = 0
        iii = 0
        ' Both axes use indices 1 to 3. The first is the fee type (1 income, 2 expense, 3
        ' neither). The second is 1 for field 16 times face, 2 for field 1 times face, and 3 for
        ' face value. Zeroing all three levels stops sums carrying over from an earlier call.
        For ii = 1 To 3
            For iii = 1 To 3
                dGroupTotalExtensions(ii, iii) = 0
                dWorksheetTotalExtensions(ii, iii) = 0
                dFileTotalExtensions(ii, iii) = 0
            Next
        Next
        bThereWereErrors = False

        'USE THIS TO LIST ALL GRAPH ITEMS
        ModListView.alGraph = New ArrayList

        ' Local totals indexed by fee type; row 0 is never filled because iFeeType is 1 to 3.
        ' Columns: 0 count, 1 deferral (field 8), 2 monthly amount (field 24), 3 accumulated
        ' (field 25), 4 face value (field 19), 5 deferral balance (field 26), 6 field 27.
        Dim dTotals(3, 6) As Double
        Dim dTotalsPaydowns(3, 6) As Double

        ' Both zeroing calls run before the loop adds any row to dWorksheetTotals and
        ' dGroupTotals, which use the same column layout as dTotals.
        Call psubZeroTheWorksheetTotals()
        sPreviousCustomerRowColumn13 = ""
        bZeroOutFileTotals = False
        Call psubZeroTheGroupTotals()

        sPreviousInvestorGroupID = ""
        bZeroOutGroupTotals = False
        I = 0
        bUseYield = False

        ' sCalcDate is in month/day/year form. Later code reads the year as Substring(6, 4) and
        ' rebuilds the day with Substring(0, 3) and Substring(5), which requires a two-digit month
        ' and day, as in "MM/DD/YYYY".
        sCalcDate = moddata.ChangeToMDY(DP1.Value.ToShortDateString)

        sWasDate = sCalcDate

        sFileCalculationMonth = moddata.modfunGetAlphaMonthTickYear(sCalcDate)
        ' Both lists restart empty. Nothing in this method adds to almRecords before the loop
        ' reads it, and if it is still empty the summary reports that no records were imported.
        moddata.almRecords = New ArrayList
        ModFASB.alFASBErrors = New ArrayList

        ' Captures the pasted row count before alPastedArray is reassigned. It is used for the
        ' last progress bar step.
        iCounter = alPastedArray.Count

        ' Keeps the rows as pasted, because alPastedArray is later replaced by the payment
        ' stream's result.
        alReDoArray = New ArrayList
        alReDoArray.AddRange(alPastedArray)

        Dim Rows() As String
        Dim dtSecondPeriodEnd As Date
        Dim sPeriodDescription As String
        Dim iOkCount As Integer
        Dim sIncomeOrExpense As String
        Dim dMonthAmount As Double
        Dim bSignReversed As Boolean
        Dim dDeferralBalance As Double
        Dim dOriginalDeferral As Double
        Dim bFaceValueDiffers As Boolean
        Dim sImportedFaceValue As String
        Dim sSplitPayment() As String
        Dim dPass1Interest As Decimal
        Dim sCurrentFourFeesID As String
        Dim sLoanID As String
        Dim sDisplayID As String
        Dim iFeeType As Integer
        Dim dIncomeAmount As Double
        Dim dExpenseAmount As Double
        Dim sStatusText As String
        Dim iColumn As Integer
        Dim dInvestorDeferral As Double
        Dim dInvestorPercent As Double
        Dim sRateChange As String
        Dim dPercent As Double
        Dim dOwnedFaceValue As Double
        Dim iFileTotalLines As Integer
        Dim dFileAmortization As Double
        Dim sTotalDescription As String
        Dim sYieldText As String
        Dim sRateText As String
        Dim sFileTotalsTitle As String
        Dim iSubItem As Integer
        Dim sImportedTotalsTitle As String
        Dim sPlural As String
        Dim sAllYieldText As String
        Dim sAllRateText As String
        Dim sAllSuffix As String
        Dim sAllTitle As String
        Dim sNetTitle As String
        Dim iColorColumn As Integer
        Dim dNetAmount As Double
        Dim iBreakdown As Integer
        Dim sBreakdownTitle As String
        Dim dBreakdownAmount As Double
        Dim sDeferralTitle As String
        Dim iNoteLines As Integer
        Dim sNoteLine As String

        ' The count is reduced by one so the header row is not counted as a deal.
        If moddata.alExcelFileNamesAndSheets.Count > 0 Then
            sRTB2 = moddata.cmBold & "Deals File Name:" & moddata.smFeed
            sRTB2 &= sLoanImportFolderAndFile & moddata.smFeed
            sRTB2 &= "Total Deals imported: " & Format(alPastedArray.Count - 1, "#,##0") & moddata.smFeed

            Dim s As Integer

            Dim sSplit() As String

            For s = 0 To moddata.alExcelFileNamesAndSheets.Count - 1
                Try
                    sSplit = Split(CStr(moddata.alExcelFileNamesAndSheets(s)), moddata.cmChar, -1, CompareMethod.Text)

                Catch ex As Exception

                End Try

            Next

        End If

        'Add the Payments file if sPaymentsFileName
        If sPaymentsFileName <> "" Then
            sRTB2 &= moddata.smFeed
            sRTB2 &= moddata.cmBold & "Payments File Name:" & moddata.smFeed
            sRTB2 &= sPaymentsFileName & moddata.smFeed
            If al584PaymentsImports.Count = 0 Then
                sRTB2 &= "Deals with Payments: " & ModFASBClients.alFASBLoanPaydownNumbers.Count & moddata.smFeed
            End If
        End If

        ' The deferral description and the right-click hint are added only when a description
        ' exists.
        sFeeDescription = ModVALREREL584.modfunVALREREL584GetFeeDescription()
        If sFeeDescription <> "" Then
            sRTB2 &= moddata.cmBold & "Deferral:  " & sFeeDescription & moddata.smFeed
            sRTB2 &= "Right click any Deal row to amortize a different Deferral." & moddata.smFeed
        End If

        sRTB2 &= moddata.smFeed

        ImportReplacementMarketStartRow = 1
        Try
            ImportReplacementMarketStartRow = 1
        Catch
            ImportReplacementMarketStartRow = 1
        End Try

        Try
            ' Header row split on cmChar: column 0 becomes the ID column title and the field 30
            ' name, columns 3, 4 and 6 name fields 4, 5 and 19, and column 14 is stored
            ' upper-cased. A header with too few columns throws at the first missing one, so
            ' earlier names stay set and the marker stays "UNKNOWN".
            Rows = Split(CStr(alPastedArray(0)), moddata.cmChar, -1, CompareMethod.Text)

            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(0).Text = Trim(Rows(0))) 'FirstColumn for the ID number
            moddata.saFName(iPURPOSE_FIELD) = Trim(Rows(0))

            ModCustomer.saShortFName(iPURPOSE_FIELD) = moddata.saFName(iPURPOSE_FIELD)

            ' This label is used for the principal line of the summary.
            sParOrPrincipal = "Face Value"

            sPrincipal = sParOrPrincipal

            moddata.saFName(4) = Trim(Rows(3))

            ModCustomer.saShortFName(4) = moddata.saFName(4)

            moddata.saFName(5) = Trim(Rows(4))

            ModCustomer.saShortFName(5) = moddata.saFName(5)

            moddata.saFName(19) = Trim(Rows(6))

            ModCustomer.saShortFName(19) = moddata.saFName(19)

            ModFASBUSCLoans501.smVALREREL502ColumnHeader13 = UCase(Trim(Rows(14))) 'USE IT TO KNOW WHICH SPREADSHEET IS ON WORKSHEET 2023 JUNE 6

        Catch ex As Exception

        End Try

        ' Row 0 is unpacked with the third argument True. bFirstRowPastedOkay is only ever set
        ' here, never cleared, so a True from an earlier call survives a failed unpack.
        If ImportReplacementMarketStartRow = 1 And alPastedArray.Count > 0 Then    'set up the fields for this month

            ModFASBUSCLoans501.modsubVALRERELUnpackFASBRecordVALREREL501(alPastedArray(0), "Row 0", True)

            If ModFASB.bUnpackedOkay Then
                bFirstRowPastedOkay = True
            End If
        End If

        ' sHoldCalcDate keeps the picker date so the second-pass shift can be undone after the
        ' report is built.
        sHoldCalcDate = sCalcDate
        sCalcDateRetain = sCalcDate
        sFileCalculationMonth = moddata.modfunGetAlphaMonthTickYear(sCalcDate)
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(4).Text = "Accumulated")
        ' The first pass starts empty pass-one interest and rate-change lists. The second pass
        ' keeps alPass1Interest, which the loop reads by record index.
        If Not bThisIsSecondPass Then
            alPass1Interest = New ArrayList
            ModFASBClients.alFASBLoanRateChangeNumbers = New ArrayList
            ModFASBClients.alFASBLoanRateChangeRates = New ArrayList
            If ModFASB.bmFASBLoanFeesAreInsteadPrincipal Then
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(6).Text = "Payment")
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(7).Text = "Interest")
            End If
        Else
            ' With "MM/DD/YYYY", Substring(0, 3) gives "MM/" and Substring(5) gives "/YYYY", so
            ' the base is day 15 of the calculation month. modAddTime moves it by
            ' iSecondPeriodMonths - 1 with unit argument 1, and the result becomes sCalcDate for
            ' the rest of the method.
            dtSecondPeriodEnd = moddata.modAddTime(moddata.modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1)
            sCalcDate = moddata.ChangeDateToMDY(dtSecondPeriodEnd)
            sCalcDateRetain = sCalcDate
            ' Joins the start month, a dash, the end month and "(Nmos)". It replaces
            ' sFileCalculationMonth only when the period is longer than one month.
            sPeriodDescription = moddata.modFunGetAlphaMonth(sHoldCalcDate) & "-" & moddata.modfunGetAlphaMonthTickYear(sCalcDate)
            sPeriodDescription = sPeriodDescription & "(" & iSecondPeriodMonths & "mos)"
            If iSecondPeriodMonths > 1 Then
                sFileCalculationMonth = sPeriodDescription
            End If
            ' In fees-are-principal mode, column 7 reads "Interest" only when field 27 will be
            ' filled from field 22 in the loop: on the first pass, or on a single-month second
            ' pass.
            If ModFASB.bmFASBLoanFeesAreInsteadPrincipal Then
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(7).Text = "N/A")
                If iSecondPeriodMonths = 1 Then
                    ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(7).Text = "Interest")
                End If
            End If
        End If

        ' With more than one fee to import, column 0 is retitled with the fee description and
        ' import month. Otherwise the month is appended to the title taken from row 0.
        If moddata.imVALREREL584FeesToImportTotalCount > 1 Then
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(0).Text = ModVALREREL584.modfunVALREREL584GetFeeDescription() & " " & moddata.modfunGetAlphaMonthTickYear(ModFASBUSCLoans501.smVALREREL502FileImportDate))
        Else
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(0).Text &= " for File YYYYMM Date: " & moddata.modfunGetAlphaMonthTickYear(ModFASBUSCLoans501.smVALREREL502FileImportDate))
        End If

        ' Graph arrays are sized to the period months on the second pass, or to 1 on the first,
        ' with accumulation off in both cases.
        If Not moddata.bmCancelPBar Then
            If bThisIsSecondPass Then
                moddata.bmGraphAccumulateData = False
                moddata.imGraphPeriodInMonths = iSecondPeriodMonths
                ReDim moddata.imGraphMonthlyAmounts(moddata.imGraphPeriodInMonths)
                ReDim moddata.smGraphRowDescriptions(moddata.imGraphPeriodInMonths)
                ReDim moddata.imGraphMonthlyAmountsTWO(moddata.imGraphPeriodInMonths)
                ReDim moddata.imGraphMonthlyAmountsTHREE(moddata.imGraphPeriodInMonths)
            Else
                moddata.bmGraphAccumulateData = False
                moddata.imGraphPeriodInMonths = 0
                ReDim moddata.imGraphMonthlyAmounts(1)
                ReDim moddata.smGraphRowDescriptions(1)
                ReDim moddata.imGraphMonthlyAmountsTWO(1)
                ReDim moddata.imGraphMonthlyAmountsTHREE(1)
            End If

            ' With multiple-fee records on, the payment stream runs first with the flag off and
            ' fee column 0. The flag is then restored, the column set to 4, and that run's errors
            ' discarded, so only the next run's errors are reported.
            If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = False
                ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber = 0
                qsubPBar(-1, alPastedArray.Count, "Preparing Multiple Fees for amortization " & Format(alPastedArray.Count, "#,##0") & " rows")
                ModFASBUSCLoans584.modfunFASBLoanPaymentStream584(sCalcDate, True, alPastedArray, ImportReplacementMarketStartRow, ModFASBUSCLoans501.smVALREREL502FileImportDate)
                ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True
                ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber = 4
                ModFASB.alFASBErrors = New ArrayList
            End If

            If Not moddata.bmCancelPBar Then
                ' The payment stream's result replaces alPastedArray. The call is skipped once the
                ' progress bar has been canceled.
                alPastedArray = ModFASBUSCLoans584.modfunFASBLoanPaymentStream584(sCalcDate, True, alPastedArray, ImportReplacementMarketStartRow, ModFASBUSCLoans501.smVALREREL502FileImportDate)
            End If

            ' Payment errors are appended only while fewer than 200 errors exist. The payment list
            ' is then emptied.
            If al584PaymentsImports.Count > 0 AndAlso ModFASB.alFASBErrors.Count < 200 Then
                ModFASB.alFASBErrors.AddRange(al584PaymentsImports)
            End If
            al584PaymentsImports = New ArrayList

            ' Errors are printed from index 1, so entry 0 is never shown and the section appears
            ' only when there are at least two entries.
            If ModFASB.alFASBErrors.Count > 1 Then
                bThereWereErrors = True
                sRTB2 &= moddata.cmRed & moddata.cmBold & "Import Errors:" & moddata.smFeed
                For I = 1 To ModFASB.alFASBErrors.Count - 1
                    sRTB2 &= CStr(ModFASB.alFASBErrors(I)) & moddata.smFeed
                Next
                sRTB2 &= moddata.smFeed
            End If

            ' After printing, the errors are cleared. sScheduleTotalLines collects each total row
            ' as its cells joined by cmChar, with rows separated by smdot, and
            ' iAmScheduleTotalLines counts those rows.
            ModFASB.alFASBErrors = New ArrayList
            sScheduleTotalLines = "" 'use this to add a row below each schedule
            iAmScheduleTotalLines = 0 'count the number of total lines below each schedule
            iOkCount = 0
            iAmImportErrorCount = 0

            If moddata.almRecords.Count > 0 Then
                If Not bAlwaysDoTotalsOnly Then
                    qsubPBar(-1, moddata.almRecords.Count, "Building list with " & Format(moddata.almRecords.Count, "#,##0") & " rows")
                Else
                    qsubPBar(-1, moddata.almRecords.Count, "Generating SubTotals for " & Format(moddata.almRecords.Count, "#,##0") & " records")
                End If

                sIncomeOrExpense = " "
                ModListView.modLVStart()

                For I = 0 To moddata.almRecords.Count - 1
                    ' The progress bar updates every qfunBumpPbar rows; for example, a step of 50
                    ' updates at I = 49, 99 and so on. A cancel calls modLVKill and leaves the
                    ' loop, and the check after the loop then reports the cancel instead of
                    ' building totals.
                    If (I + 1) Mod moddata.ModForm.qfunBumpPbar(moddata.almRecords.Count) = 0 Then
                        qsubPBar(I + 1, 0, " ")
                        If moddata.bmCancelPBar Then
                            ModListView.modLVKill()
                            Exit For
                        End If
                    End If

                    moddata.modUnpack(CStr(moddata.almRecords(I)))

                    ' Record 0 seeds the previous customer (field 42) and group (field 43), so the
                    ' first row causes no break. In multi-fee mode it also seeds sFourFeesID and
                    ' adds the record's face value and field 46 to the checkers, because the
                    ' ID-change test below fires only on a change.
                    If I = 0 Then
                        sPreviousCustomerRowColumn13 = moddata.samRecord(42)
                        sPreviousInvestorGroupID = moddata.samRecord(43)
                        If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                            sFourFeesID = modfunRemoveDiamondsFromID(moddata.samRecord(iPURPOSE_FIELD), True)
                            dImportTotalChecker1 += CDbl(moddata.samRecord(19))
                            Try
                                dImportTotalChecker2 += CDbl(moddata.samRecord(46))
                            Catch ex As Exception
                            End Try
                        End If
                    End If

                    ' In fees-are-principal mode, face value (field 19) is taken from field 2, or
                    ' zero when the month amount (field 24) is zero. Field 27 takes the text after
                    ' the first backslash in field 22, so "100.00\25.00" gives "25.00". It stays
                    ' "0.00" when there is no backslash or on a multi-month second pass.
                    If ModFASB.bmFASBLoanFeesAreInsteadPrincipal Then
                        moddata.samRecord(19) = moddata.samRecord(2)
                        If CDbl(moddata.samRecord(24)) = 0 Then
                            moddata.samRecord(19) = "0.00"
                        End If
                        moddata.samRecord(27) = "0.00"
                        If Not bThisIsSecondPass Or iSecondPeriodMonths = 1 Then
                            sSplitPayment = Split(moddata.samRecord(22), "\", -1, CompareMethod.Text)
                            If UBound(sSplitPayment, 1) > 0 Then
                                moddata.samRecord(27) = sSplitPayment(1)
                            End If
                        Else
                            moddata.samRecord(27) = "0.00"
                        End If
                    End If

                    ' A new fee ID in multi-fee mode adds its face value and field 46 to the
                    ' checkers; a failed field 46 conversion is ignored. The ID totals are shown
                    ' before this record's amounts are added.
                    If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees AndAlso sFourFeesID <> modfunRemoveDiamondsFromID(moddata.samRecord(iPURPOSE_FIELD), True) Then
                        dImportTotalChecker1 += CDbl(moddata.samRecord(19))
                        Try
                            dImportTotalChecker2 += CDbl(moddata.samRecord(46))
                        Catch ex As Exception
                        End Try
                        If Not bDoTotalsOnly Then
                            psubMultipleFeeIDTotals(moddata.samRecord(iPURPOSE_FIELD))
                        End If
                    End If

                    ' When the group ID changes, the totals are displayed before the current row
                    ' adds to dGroupTotals, so they cover the preceding rows. bZeroOutGroupTotals
                    ' records that at least one break happened, which triggers a final group
                    ' display after the loop.
                    If sPreviousInvestorGroupID <> moddata.samRecord(43) Then
                        sPreviousInvestorGroupID = moddata.samRecord(43)
                        psubDisplayGroupTotals(sPreviousInvestorGroupID)
                        bZeroOutGroupTotals = True
                    End If

                    ' On the last record after any break, the name passed to the final display
                    ' becomes smVALREREL10FinalGroupName. If the current group already has that
                    ' name, the fallback text is used instead.
                    If I = moddata.almRecords.Count - 1 Then
                        If bZeroOutGroupTotals Then
                            If sPreviousInvestorGroupID = ModFASBUSCLoans.smVALREREL10FinalGroupName Then
                                sPreviousInvestorGroupID = "Group final but not assigned in worksheet"
                            Else
                                sPreviousInvestorGroupID = ModFASBUSCLoans.smVALREREL10FinalGroupName
                            End If
                        End If
                    End If

                    ' A customer column change only sets bZeroOutFileTotals. That flag appends ":
                    ' File Totals" to the income and expense total titles.
                    If sPreviousCustomerRowColumn13 <> moddata.samRecord(42) Then
                        sPreviousCustomerRowColumn13 = moddata.samRecord(42)
                        bZeroOutFileTotals = True
                    End If

                    ' Counts records that have field 36 set and an ID ending in "*", such as
                    ' "1234*".
                    If moddata.samRecord(36) <> "" AndAlso InStr(moddata.samRecord(iPURPOSE_FIELD), "*") > 0 Then
                        Try
                            If moddata.samRecord(iPURPOSE_FIELD).Substring(Len(moddata.samRecord(iPURPOSE_FIELD)) - 1, 1) = "*" Then
                                iMaturedEarly += 1
                            End If
                        Catch
                        End Try
                    End If

                    ' The first pass stores field 25 minus field 24 for each record index. The
                    ' second pass subtracts the stored value from its own field 25, writes the
                    ' result to field 24 and repacks the record. For example, 1,200.00 and 100.00
                    ' store 1,100.00, and a second-pass 1,500.00 gives 400.00. A failed conversion
                    ' stores "0.00" on pass one and leaves the record unchanged on pass two.
                    If Not bThisIsSecondPass Then
                        Try
                            alPass1Interest.Add(Decimal.Subtract(CDec(moddata.samRecord(25)), CDec(moddata.samRecord(24))))
                        Catch
                            alPass1Interest.Add("0.00")
                        End Try
                    Else
                        Try
                            dPass1Interest = CDec(alPass1Interest(I))
                            dPass1Interest = Decimal.Subtract(CDec(moddata.samRecord(25)), dPass1Interest)
                            moddata.samRecord(24) = Format(dPass1Interest, "#,##0.00")
                            moddata.almRecords(I) = moddata.modPack()
                        Catch
                        End Try
                    End If

                    bDisplayExpenseAsNegative = False
                    dMonthAmount = CDbl(moddata.samRecord(24))
                    If dMonthAmount <> 0 AndAlso moddata.samRecord(6) = "E" AndAlso bDisplayExpenseAsNegative Then
                        dMonthAmount *= -1
                    End If

                    bSignReversed = False
                    ' An expense with a positive month amount, or income with a negative one,
                    ' marks this row and sets the run-level flag.
                    Select Case moddata.samRecord(6)
                        Case "E"
                            If dMonthAmount > 0 Then
                                bSignsWereReversed = True
                                bSignReversed = True
                            End If
                        Case "I"
                            If dMonthAmount < 0 Then
                                bSignsWereReversed = True
                                bSignReversed = True
                            End If
                    End Select

                    ' Expense balances are negated, so the book value slots net income against
                    ' expense. An income balance of 500 and an expense balance of 200 add 300 to
                    ' slots 1 and 3.
                    dDeferralBalance = CDbl(moddata.samRecord(26))
                    dOriginalDeferral = CDbl(moddata.samRecord(8))
                    If moddata.samRecord(6) = "E" Then
                        dDeferralBalance *= -1
                        dOriginalDeferral *= -1
                    End If

                    dFourFeesBookValue(0) += dOriginalDeferral
                    dFourFeesBookValue(1) += dDeferralBalance
                    dFourFeesBookValue(2) = CDbl(moddata.samRecord(19))
                    dFourFeesBookValue(3) += dDeferralBalance

                    ' In multi-fee mode, face value is counted once per ID as long as rows of the
                    ' same ID are adjacent: IDs A, A, B add A's and B's face values once each and
                    ' count 2 loans. Otherwise every row counts.
                    If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                        sCurrentFourFeesID = modfunRemoveDiamondsFromID(moddata.samRecord(iPURPOSE_FIELD), True)
                        If sCurrentFourFeesID <> sPreviousInvestorLoanID Then
                            dFourFeesBookValue(4) += CDbl(moddata.samRecord(19))
                            sPreviousInvestorLoanID = sCurrentFourFeesID
                            iAmIndividualLoansCount += 1
                        End If
                    Else
                        dFourFeesBookValue(4) += CDbl(moddata.samRecord(19))
                        iAmIndividualLoansCount += 1
                    End If

                    ' The imported face value is the fourth smdot-separated part of field 31 times
                    ' field 1 as a percent: 20,000 and 50 give "10,000.00". The text is compared
                    ' with field 19, so field 19 must use the same "#,##0.00" format to match. Any
                    ' failure leaves the value blank and records no mismatch.
                    bFaceValueDiffers = False
                    sImportedFaceValue = ""
                    Try
                        sImportedFaceValue = Format(CDbl(Split(moddata.samRecord(31), moddata.smdot, -1, CompareMethod.Text)(3)) * (CDbl(moddata.samRecord(1)) / 100), "#,##0.00")
                        dImportTotalChecker2 += CDbl(sImportedFaceValue)
                        If moddata.samRecord(19) <> sImportedFaceValue Then
                            bFaceValueDiffers = True
                        End If
                    Catch ex As Exception
                    End Try

                    ' Fee totals count only rows with a non-zero month amount. If the field 16
                    ' weighting fails, only that slot is skipped.
                    If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees AndAlso dMonthAmount <> 0 Then
                        dFourFeesTotal(1) += dMonthAmount
                        dFourFeesTotal(3) += CDbl(moddata.samRecord(19))
                        Try
                            dFourFeesTotal(2) += CDbl(moddata.samRecord(16)) * CDbl(moddata.samRecord(19))
                        Catch ex As Exception
                        End Try
                    End If

                    Try
                        ' Diamonds are removed from the display ID using False as the second
                        ' argument. A face value mismatch appends the imported value when payments
                        ' are allowed, and one custom code appends the written-off date from field
                        ' 71.
                        sLoanID = moddata.samRecord(iPURPOSE_FIELD)
                        sDisplayID = modfunRemoveDiamondsFromID(sLoanID, False)
                        If bFaceValueDiffers AndAlso moddata.bmMCAallowPayments Then
                            sDisplayID = sDisplayID & " (Imported Face Value:= " & sImportedFaceValue & ")"
                        End If

                        Select Case Trim(UCase(ModDocVALREREL.smVALREREL310CustomCode))
                            Case "VELVELOR20230516"
                                If moddata.samRecord(71) <> "" Then
                                    sDisplayID = sDisplayID & " WRITTEN OFF: " & moddata.ShowAnyDate(moddata.samRecord(71))
                                End If
                        End Select

                        ' Detail cells in order: 0 ID, 1 field 16, 2 field 64, 3 deferral (field
                        ' 8), 4 accumulated (field 25), 5 face value (field 19), 6 balance (field
                        ' 26), 7 field 27, 8 date, 9 rate, 10 I/E/N, 11 status, then four owned
                        ' cells. The totals loops read cells 3 to 7 by index, so this order must
                        ' be kept.
                        lvItem = ModListView.pfunLVNewWHITEFiller(sDisplayID)
                        With lvItem
                            .SubItems.Add(moddata.samRecord(16))
                            .SubItems.Add(moddata.samRecord(64))
                            .SubItems.Add(moddata.samRecord(8))

                            ' For the three listed custom codes, this computes the part of the
                            ' balance not owned as balance / percent × 100 − balance, rounded
                            ' through Format. For example, 600 at 60 gives 1,000 − 600 = 400. A
                            ' percent of 0 is treated as 100, giving 0, and exactly 100 is
                            ' skipped. The result goes to investor income or expense by field 6.
                            Select Case Trim(UCase(ModDocVALREREL.smVALREREL310CustomCode))
                                Case "JALNOTROCPA", "VELVELOR20230516", "SPARTAN20231227"
                                    Try
                                        dInvestorDeferral = CDbl(moddata.samRecord(26))
                                        If dInvestorDeferral <> 0 Then
                                            dInvestorPercent = CDbl(moddata.samRecord(64))
                                            If dInvestorPercent <> 100 Then
                                                If dInvestorPercent = 0 Then
                                                    dInvestorPercent = 100
                                                End If
                                                If dInvestorPercent <> 0 Then
                                                    dInvestorDeferral = CDbl(Format(dInvestorDeferral / dInvestorPercent * 100 - dInvestorDeferral, "#,##0.00"))
                                                End If
                                                If moddata.samRecord(6) = "E" Then
                                                    dTotalInvestorDeferralExpense += dInvestorDeferral
                                                End If
                                                If moddata.samRecord(6) = "I" Then
                                                    dTotalInvestorDeferralIncome += dInvestorDeferral
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                        ex.ToString()
                                    End Try
                            End Select

                            .SubItems.Add(moddata.samRecord(25))
                            .SubItems.Add(moddata.samRecord(19))
                            .SubItems.Add(moddata.samRecord(26))
                            .SubItems.Add(moddata.samRecord(27))
                            .SubItems.Add(moddata.ShowAnyDate(moddata.samRecord(3)))
                            ' The rate cell shows field 66 when it is set; such a row is also
                            ' counted in dTotalsPaydowns. Otherwise it shows field 65, with "*"
                            ' appended when field 18 is "T" and payments are allowed.
                            If moddata.samRecord(66) = "" Then
                                sRateChange = moddata.samRecord(65)
                                If moddata.samRecord(18) = "T" AndAlso moddata.bmMCAallowPayments Then
                                    sRateChange &= "*"
                                End If
                                .SubItems.Add(sRateChange)
                            Else
                                .SubItems.Add(moddata.samRecord(66))
                            End If
                        End With

                        ' Fee type from income (field 4) and expense (field 5): greater income
                        ' gives 1 "I", and greater or equal expense gives 2 "E", so 50 and 50
                        ' count as expense. Both zero gives 3 "N", or 1 "I" in fees-are-principal
                        ' mode. iFeeType indexes every totals array below.
                        iFeeType = 3
                        dIncomeAmount = CDbl(moddata.samRecord(4))
                        dExpenseAmount = CDbl(moddata.samRecord(5))
                        If dIncomeAmount = 0 And dExpenseAmount = 0 Then
                            iFeeType = 3
                            sIncomeOrExpense = "N"
                            If ModFASB.bmFASBLoanFeesAreInsteadPrincipal Then
                                iFeeType = 1
                                sIncomeOrExpense = "I"
                            End If
                        ElseIf dIncomeAmount > dExpenseAmount Then
                            iFeeType = 1
                            sIncomeOrExpense = "I"
                        Else
                            iFeeType = 2
                            sIncomeOrExpense = "E"
                        End If
                        lvItem.SubItems.Add(sIncomeOrExpense)

                        ' Status is field 54, then field 53 when not blank, then field 70.
                        sStatusText = moddata.samRecord(54)
                        If Trim(moddata.samRecord(53)) <> "" Then
                            sStatusText &= moddata.samRecord(53)
                        End If
                        sStatusText &= moddata.samRecord(70)
                        lvItem.SubItems.Add(sStatusText)

                        ' Owned face value uses field 64 as a percent: 40 becomes 0.4, so 5,000.00
                        ' shows 2,000.00, and a zero percent gives 0. Month, year-to-date (field
                        ' 62) and accumulated values are copied and summed. If any conversion
                        ' fails, the remaining owned cells are missing for that row.
                        If bPercentOwnedFV Then
                            Try
                                dPercent = CDbl(moddata.samRecord(64))
                                If dPercent > 0 Then
                                    dPercent /= 100
                                End If
                                dOwnedFaceValue = CDbl(moddata.samRecord(19))
                                If dPercent <> 100 Then
                                    dOwnedFaceValue *= dPercent
                                End If
                                lvItem.SubItems.Add(Format(dOwnedFaceValue, "#,##0.00"))
                                dOwnedFaceValueTotal += dOwnedFaceValue
                                lvItem.SubItems.Add(moddata.samRecord(24))
                                dOwnedMonthTotal += CDbl(moddata.samRecord(24))
                                lvItem.SubItems.Add(moddata.samRecord(62))
                                dOwnedYearTotal += CDbl(moddata.samRecord(62))
                                lvItem.SubItems.Add(moddata.samRecord(25))
                                dOwnedLTDTotal += CDbl(moddata.samRecord(25))
                            Catch ex As Exception
                            End Try
                        End If

                        If Not bDoTotalsOnly Or iRowNumber = 0 Then
                            If bDoTotalsOnly Then
                                lvItem.SubItems(0).Text = "SubTotals Only:  First record is shown as a sample"
                            End If
                            If Not bSignReversed Then
                                lvItem = ModListView.pfunLVBlue(lvItem, 6, "3", False)
                            Else
                                lvItem = ModListView.pfunLVBlue(lvItem, 6, "3", False)
                            End If
                            If moddata.bmMCAallowPayments Then
                                If bFaceValueDiffers Then
                                    lvItem.SubItems(5).BackColor = ModColor.ModColorST5
                                    iFaceValueMismatchCount += 1
                                End If
                            End If
                            ModListView.modLVAdd(ListView1, lvItem)
                            alindex.Add(CStr(I))
                        End If
                        ' Counts every record that reaches this point, listed or not. This is what
                        ' limits totals-only mode to one sample row.
                        iRowNumber += 1

                        ' The last record in multi-fee mode shows the totals for the final ID,
                        ' since no later ID change will trigger them.
                        If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees AndAlso Not bDoTotalsOnly AndAlso I = moddata.almRecords.Count - 1 Then
                            psubMultipleFeeIDTotals(moddata.samRecord(iPURPOSE_FIELD))
                        End If

                        If moddata.samRecord(66) <> " then" Then
                            Try
                                ' Extensions are added at group, worksheet and file level: field
                                ' 16 × face, field 1 × face, and face value. A failed conversion
                                ' skips all remaining extension adds for this row.
                                dGroupTotalExtensions(iFeeType, 1) += CDbl(moddata.samRecord(16)) * CDbl(moddata.samRecord(19))
                                dGroupTotalExtensions(iFeeType, 2) += CDbl(moddata.samRecord(1)) * CDbl(moddata.samRecord(19))
                                dGroupTotalExtensions(iFeeType, 3) += CDbl(moddata.samRecord(19))
                                dWorksheetTotalExtensions(iFeeType, 1) += CDbl(moddata.samRecord(16)) * CDbl(moddata.samRecord(19))
                                dWorksheetTotalExtensions(iFeeType, 2) += CDbl(moddata.samRecord(1)) * CDbl(moddata.samRecord(19))
                                dWorksheetTotalExtensions(iFeeType, 3) += CDbl(moddata.samRecord(19))
                                dFileTotalExtensions(iFeeType, 1) += CDbl(moddata.samRecord(16)) * CDbl(moddata.samRecord(19))
                                dFileTotalExtensions(iFeeType, 2) += CDbl(moddata.samRecord(1)) * CDbl(moddata.samRecord(19))
                                dFileTotalExtensions(iFeeType, 3) += CDbl(moddata.samRecord(19))
                            Catch
                            End Try
                        End If

                        ' The same accumulation runs at four levels: the count goes up by one,
                        ' column 2 comes from field 24, column 1 from cell 3, and columns 3 to 6
                        ' from cells 4 to 7. A cell reading "1,250.00" adds 1250 to column 4. CDbl
                        ' on blank cell text throws, which jumps to the Catch after the row may
                        ' already be listed, and iOkCount is left unchanged.
                        dTotals(iFeeType, 0) += 1
                        For iColumn = 1 To 6
                            If iColumn = 2 Then
                                dTotals(iFeeType, iColumn) += CDbl(moddata.samRecord(24))
                            ElseIf iColumn = 1 Then
                                dTotals(iFeeType, iColumn) += CDbl(lvItem.SubItems(iColumn + 2).Text)
                            Else
                                dTotals(iFeeType, iColumn) += CDbl(lvItem.SubItems(iColumn + 1).Text)
                            End If
                        Next

                        If moddata.samRecord(66) <> "" Then
                            dTotalsPaydowns(iFeeType, 0) += 1
                            For iColumn = 1 To 6
                                If iColumn = 2 Then
                                    dTotalsPaydowns(iFeeType, iColumn) += CDbl(moddata.samRecord(24))
                                ElseIf iColumn = 1 Then
                                    dTotalsPaydowns(iFeeType, iColumn) += CDbl(lvItem.SubItems(iColumn + 2).Text)
                                Else
                                    dTotalsPaydowns(iFeeType, iColumn) += CDbl(lvItem.SubItems(iColumn + 1).Text)
                                End If
                            Next
                        End If

                        dWorksheetTotals(iFeeType, 0) += 1
                        For iColumn = 1 To 6
                            If iColumn = 2 Then
                                dWorksheetTotals(iFeeType, iColumn) += CDbl(moddata.samRecord(24))
                            ElseIf iColumn = 1 Then
                                dWorksheetTotals(iFeeType, iColumn) += CDbl(lvItem.SubItems(iColumn + 2).Text)
                            Else
                                dWorksheetTotals(iFeeType, iColumn) += CDbl(lvItem.SubItems(iColumn + 1).Text)
                            End If
                        Next

                        dGroupTotals(iFeeType, 0) += 1
                        For iColumn = 1 To 6
                            If iColumn = 2 Then
                                dGroupTotals(iFeeType, iColumn) += CDbl(moddata.samRecord(24))
                            ElseIf iColumn = 1 Then
                                dGroupTotals(iFeeType, iColumn) += CDbl(lvItem.SubItems(iColumn + 2).Text)
                            Else
                                dGroupTotals(iFeeType, iColumn) += CDbl(lvItem.SubItems(iColumn + 1).Text)
                            End If
                        Next

                        iOkCount += 1
                    Catch ex As Exception
                        ex.ToString()
                    End Try
                Next

                ' Shows the last group's totals when at least one group break occurred.
                If bZeroOutGroupTotals Then
                    psubDisplayGroupTotals(sPreviousInvestorGroupID)
                End If

                ModListView.modLVDone(ListView1)

                ' A cancel during the loop skips all total rows and reports the cancel in the
                ' summary.
                If Not moddata.bmCancelPBar Then
                    If moddata.almRecords.Count > 0 Then
                        iFileTotalLines = 0
                        iAmImportErrorCount = 0

                        ' One file total row per fee type that has a count; type 0 is never
                        ' counted, so it gets no row. Income and expense titles come from sIncome
                        ' and sExpense, and their letters from characters 1 and 0 of sPD. Type 3
                        ' keeps "None" and "N".
                        For I = 0 To 3
                            dFileAmortization = dTotals(I, 2)
                            sTotalDescription = "None"
                            sIncomeOrExpense = "N"
                            Select Case I
                                Case 0
                                    sTotalDescription = "None"
                                Case 1
                                    sTotalDescription = sIncome
                                    sIncomeOrExpense = sPD.Substring(1, 1)
                                    If bZeroOutFileTotals Or bZeroOutGroupTotals Then
                                        sTotalDescription &= ": File Totals"
                                    End If
                                Case 2
                                    If dFileAmortization <> 0 Then
                                        dFileAmortization *= -1
                                    End If
                                    sTotalDescription = sExpense
                                    sIncomeOrExpense = sPD.Substring(0, 1)
                                    If bZeroOutFileTotals Or bZeroOutGroupTotals Then
                                        sTotalDescription &= ": File Totals"
                                    End If
                                Case 3
                            End Select

                            If dTotals(I, 0) > 0 Then
                                iFileTotalLines += 1
                                sYieldText = ""
                                If Not (dFileTotalExtensions(I, 1) = 0) And Not (dFileTotalExtensions(I, 3) = 0) Then
                                    Try
                                        sYieldText = Format(dFileTotalExtensions(I, 1) / dFileTotalExtensions(I, 3), "#0.00000")
                                    Catch
                                        sYieldText = ""
                                    End Try
                                End If
                                sRateText = ""
                                ' Cells 3 to 7 show deferral, accumulated, face value, balance and
                                ' field 27. The monthly amount total (column 2) is not shown. The
                                ' balance totals become dTotalDeferralIncome and
                                ' dTotalDeferralExpense.
                                sFileTotalsTitle = "File totals: " & sTotalDescription & "   Count: " & Format(dTotals(I, 0), "#,##0")

                                lvItem = ModListView.pfunLVNewWHITEFiller(sFileTotalsTitle)
                                lvItem.BackColor = ModColor.ModColorST3
                                With lvItem
                                    .SubItems.Add("")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(Format(dTotals(I, 1), "#,##0.00"))
                                    .SubItems.Add(Format(dTotals(I, 3), "#,##0.00"))
                                    .SubItems.Add(Format(dTotals(I, 4), "#,##0.00"))
                                    .SubItems.Add(Format(dTotals(I, 5), "#,##0.00"))
                                    If I = 1 Then
                                        dTotalDeferralIncome = dTotals(I, 5)
                                    End If
                                    If I = 2 Then
                                        dTotalDeferralExpense = dTotals(I, 5)
                                    End If
                                    .SubItems.Add(Format(dTotals(I, 6), "#,##0.00"))
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(sIncomeOrExpense)
                                    .SubItems.Add("")
                                    ' Every non-zero-type row shows the same owned figures: the
                                    ' overall owned face value, plus the net month, year and
                                    ' since-inception values from ModFASBUSCLoans584 as income
                                    ' minus expense.
                                    If bPercentOwnedFV And I <> 0 Then
                                        .SubItems.Add(Format(dOwnedFaceValueTotal, "#,##0.00"))
                                        .SubItems.Add(Format(ModFASBUSCLoans584.dMerchantMonthlyIncome - ModFASBUSCLoans584.dMerchantMonthlyExpense, "#,##0.00"))
                                        .SubItems.Add(Format(ModFASBUSCLoans584.dMerchantYearlyIncome - ModFASBUSCLoans584.dMerchantYearlyExpense, "#,##0.00"))
                                        .SubItems.Add(Format(ModFASBUSCLoans584.dMerchantLTDIncome - ModFASBUSCLoans584.dMerchantLTDExpense, "#,##0.00"))
                                    End If
                                End With

                                If I = 1 Or I = 2 Or I = 3 Then
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvItem, 6, "3", False))
                                    alindex.Add("No")
                                Else
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                                    alindex.Add("No")
                                End If

                                ' Appends this total row to sScheduleTotalLines in the same cmChar
                                ' and smdot layout used for the other total rows.
                                If sScheduleTotalLines <> "" Then
                                    sScheduleTotalLines &= moddata.smdot
                                End If
                                sScheduleTotalLines &= lvItem.SubItems(0).Text
                                iAmScheduleTotalLines += 1
                                For iSubItem = 1 To lvItem.SubItems.Count - 1
                                    sScheduleTotalLines &= moddata.cmChar & lvItem.SubItems(iSubItem).Text
                                Next
                            End If
                        Next

                        ' The imported face value total goes in the face value cell. With
                        ' mismatches, the title adds the count, for example ": 3 Deals not equal
                        ' to Calculated", and the title and face value cells are highlighted.
                        If moddata.bmMCAallowPayments Then
                            sImportedTotalsTitle = "Total Imported Current Face Values"
                            If iFaceValueMismatchCount > 0 Then
                                sPlural = ""
                                If iFaceValueMismatchCount > 1 Then
                                    sPlural = "s"
                                End If
                                sImportedTotalsTitle = sImportedTotalsTitle & ": " & iFaceValueMismatchCount & " Deal" & sPlural & " not equal to Calculated"
                            End If
                            lvItem = ModListView.pfunLVNewWHITEFiller(sImportedTotalsTitle)
                            With lvItem
                                .SubItems.Add("")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(Format(dImportTotalChecker2, "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add("")
                            End With
                            If iFaceValueMismatchCount > 0 Then
                                lvItem.UseItemStyleForSubItems = False
                                lvItem.SubItems(0).BackColor = ModColor.ModColorST5
                                lvItem.SubItems(5).BackColor = ModColor.ModColorST5
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                            Else
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                            End If
                        End If

                        ' With more than one type row, and not in fees-are-principal mode, the
                        ' type 2 and 3 extensions are folded into type 1. An "All" row adds the
                        ' three types column by column, so 10 income and 4 expense rows show
                        ' "Count: 14".
                        If iFileTotalLines > 1 AndAlso Not ModFASB.bmFASBLoanFeesAreInsteadPrincipal Then
                            dFileTotalExtensions(1, 1) += dFileTotalExtensions(2, 1) + dFileTotalExtensions(3, 1)
                            dFileTotalExtensions(1, 2) += dFileTotalExtensions(2, 2) + dFileTotalExtensions(3, 2)
                            dFileTotalExtensions(1, 3) += dFileTotalExtensions(2, 3) + dFileTotalExtensions(3, 3)

                            sAllYieldText = ""
                            If Not (dFileTotalExtensions(1, 1) = 0) And Not (dFileTotalExtensions(1, 3) = 0) Then
                                Try
                                    sAllYieldText = Format(dFileTotalExtensions(1, 1) / dFileTotalExtensions(1, 3), "#0.00000")
                                Catch
                                    sAllYieldText = ""
                                End Try
                            End If

                            sAllRateText = ""
                            If Not (dFileTotalExtensions(1, 2) = 0) And Not (dFileTotalExtensions(1, 3) = 0) Then
                                Try
                                    sAllRateText = ""
                                Catch
                                    sAllRateText = ""
                                End Try
                            End If

                            dImportTotalChecker3 = dTotals(1, 2) + dTotals(2, 2)
                            sIncomeOrExpense = ""
                            sAllSuffix = ": All"
                            sAllTitle = "File totals" & sAllSuffix & "   Count: " & Format(dTotals(1, 0) + dTotals(2, 0) + dTotals(3, 0), "#,##0")

                            lvItem = ModListView.pfunLVNewWHITEFiller(sAllTitle)
                            lvItem.BackColor = ModColor.ModColorST3
                            With lvItem
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add(Format(dTotals(1, 1) + dTotals(2, 1) + dTotals(3, 1), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(1, 3) + dTotals(2, 3) + dTotals(3, 3), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(1, 4) + dTotals(2, 4) + dTotals(3, 4), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(1, 5) + dTotals(2, 5) + dTotals(3, 5), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(1, 6) + dTotals(2, 6) + dTotals(3, 6), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvItem, 6, "3", False))
                            alindex.Add("No")

                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines &= moddata.smdot
                            End If
                            sScheduleTotalLines &= lvItem.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For iSubItem = 1 To lvItem.SubItems.Count - 1
                                sScheduleTotalLines &= moddata.cmChar & lvItem.SubItems(iSubItem).Text
                            Next
                        End If

                        If iFileTotalLines > 99999999 AndAlso (Not (dFourFeesBookValue(3) = 0) And Not (dFourFeesBookValue(4) = 0)) Then
                            Try
                                sNetTitle = "Income Totals - Expense Totals"
                                If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                                    sNetTitle = sNetTitle & " for " & Format(iAmIndividualLoansCount, "#0") & " individual records"
                                End If
                                lvItem = ModListView.pfunLVNewWHITEFiller(sNetTitle)
                                With lvItem
                                    .SubItems.Add(ListView1.Items(ListView1.Items.Count - 1).SubItems(1).Text)
                                    .SubItems.Add("")
                                    .SubItems.Add(moddata.modbrackets(dTotals(1, 1) - dTotals(2, 1) - dTotals(3, 1)))
                                    dNetAmount = Math.Abs(dTotals(1, 3) - dTotals(2, 3) - dTotals(3, 3))
                                    .SubItems.Add(moddata.modbrackets(dNetAmount))
                                    .SubItems.Add(Format(dFourFeesBookValue(3), "#,##0.00"))
                                    .SubItems.Add(Format(dFourFeesBookValue(4), "#,##0.00"))
                                    .SubItems.Add(Format(dFourFeesBookValue(4) - dFourFeesBookValue(3), "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                lvItem.UseItemStyleForSubItems = False
                                iColorColumn = 0
                                For iColorColumn = 0 To 11
                                    lvItem.SubItems(iColorColumn).BackColor = My.Forms.FormTestColors.LblClassicGrayLighter.BackColor
                                Next
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvItem, 0, "3", True))
                                alindex.Add("No")

                                If sScheduleTotalLines <> "" Then
                                    sScheduleTotalLines &= moddata.smdot
                                End If
                                sScheduleTotalLines &= lvItem.SubItems(0).Text
                                iAmScheduleTotalLines += 1
                                For iSubItem = 1 To lvItem.SubItems.Count - 1
                                    sScheduleTotalLines &= moddata.cmChar & lvItem.SubItems(iSubItem).Text
                                Next
                            Catch ex As Exception
                                ex.ToString()
                            End Try
                        End If

                        ' When any face values were negative, their module total is shown in the
                        ' face value cell.
                        If ModVALREREL584.dmMerchantNegativeCurrentFaceValueAmount <> 0 Then
                            lvItem = ModListView.pfunLVNewWHITEFiller("Negative Face Values changed to zero")
                            With lvItem
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add("")
                                .SubItems.Add(Format(ModVALREREL584.dmMerchantNegativeCurrentFaceValueAmount, "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                        End If

                        ' Month, year-to-date and since-inception recognition rows use the full
                        ' month name and the year from Substring(6, 4). They are listed only for
                        ' the three custom codes, with a blank separator row after the last.
                        lvItem = ModListView.pfunLVNewWHITEFiller("Monthly Portion of Accumulated for " & moddata.modFunGetAlphaFullMonth(sCalcDate) & ", " & sCalcDate.Substring(6, 4))
                        With lvItem
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(Format(ModFASBUSCLoans584.dMerchantMonthlyRecognition, "#,##0.00"))
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add("")
                        End With
                        Select Case Trim(UCase(ModDocVALREREL.smVALREREL310CustomCode))
                            Case "JALNOTROCPA", "VELVELOR20230516", "SPARTAN20231227"
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvItem, 4, "4", False))
                        End Select

                        lvItem = ModListView.pfunLVNewWHITEFiller("Year To Date Portion of Accumulated for " & sCalcDate.Substring(6, 4))
                        With lvItem
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(Format(ModFASBUSCLoans584.dMerchantYearlyRecognition, "#,##0.00"))
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add("")
                        End With
                        Select Case Trim(UCase(ModDocVALREREL.smVALREREL310CustomCode))
                            Case "JALNOTROCPA", "VELVELOR20230516", "SPARTAN20231227"
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvItem, 4, "4", False))
                        End Select

                        lvItem = ModListView.pfunLVNewWHITEFiller("Since Inception Portion of Accumulated for " & sCalcDate.Substring(6, 4))
                        With lvItem
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(Format(ModFASBUSCLoans584.dMerchantLTDRecognition, "#,##0.00"))
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add("")
                        End With
                        Select Case Trim(UCase(ModDocVALREREL.smVALREREL310CustomCode))
                            Case "JALNOTROCPA", "VELVELOR20230516", "SPARTAN20231227"
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvItem, 4, "4", False))
                                lvItem = ModListView.pfunLVNewWHITEFiller("")
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvItem, 4, "", False))
                        End Select

                        ' Breakdown rows are built only when both yearly income and yearly expense
                        ' are positive, and only two of the custom codes list them. The net rows
                        ' are income minus expense.
                        If ModFASBUSCLoans584.dMerchantYearlyIncome > 0 And ModFASBUSCLoans584.dMerchantYearlyExpense > 0 Then
                            iBreakdown = 0
                            For iBreakdown = 1 To 6
                                sBreakdownTitle = ""
                                dBreakdownAmount = 0
                                Select Case iBreakdown
                                    Case 1
                                        sBreakdownTitle = "Monthly Income Portion of Accumulated for " & moddata.modFunGetAlphaFullMonth(sCalcDate) & ", " & sCalcDate.Substring(6, 4)
                                        dBreakdownAmount = ModFASBUSCLoans584.dMerchantMonthlyIncome
                                    Case 2
                                        sBreakdownTitle = "Year To Date Income Portion of Accumulated for " & sCalcDate.Substring(6, 4)
                                        dBreakdownAmount = ModFASBUSCLoans584.dMerchantYearlyIncome
                                    Case 3
                                        sBreakdownTitle = "Monthly Expense Portion of Accumulated for " & moddata.modFunGetAlphaFullMonth(sCalcDate) & ", " & sCalcDate.Substring(6, 4)
                                        dBreakdownAmount = ModFASBUSCLoans584.dMerchantMonthlyExpense
                                    Case 4
                                        sBreakdownTitle = "Year To Date Expense Portion of Accumulated for " & sCalcDate.Substring(6, 4)
                                        dBreakdownAmount = ModFASBUSCLoans584.dMerchantYearlyExpense
                                    Case 5
                                        sBreakdownTitle = "NET Monthly Income Portion of Accumulated for " & moddata.modFunGetAlphaFullMonth(sCalcDate) & ", " & sCalcDate.Substring(6, 4)
                                        dBreakdownAmount = ModFASBUSCLoans584.dMerchantMonthlyIncome - ModFASBUSCLoans584.dMerchantMonthlyExpense
                                    Case 6
                                        sBreakdownTitle = "NET Year to Date Income Portion of Accumulated for " & moddata.modFunGetAlphaFullMonth(sCalcDate) & ", " & sCalcDate.Substring(6, 4)
                                        dBreakdownAmount = ModFASBUSCLoans584.dMerchantYearlyIncome - ModFASBUSCLoans584.dMerchantYearlyExpense
                                End Select
                                lvItem = ModListView.pfunLVNewWHITEFiller(sBreakdownTitle)
                                With lvItem
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(Format(dBreakdownAmount, "#,##0.00"))
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add("")
                                End With
                                Select Case Trim(UCase(ModDocVALREREL.smVALREREL310CustomCode))
                                    Case "JALNOTROCPA", "VELVELOR20230516"
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvItem, 4, "4", False))
                                End Select
                            Next
                        End If

                        ' Added on every run that reaches the totals: the two gross original
                        ' totals summed in the deferral cell.
                        lvItem = ModListView.pfunLVNewWHITEFiller("Gross Deferral from Excel")
                        With lvItem
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add(Format(moddata.dmusc584GrossOriginalIncome + moddata.dmusc584GrossOriginalExpense, "#,##0.00"))
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                        alindex.Add("No")

                        ' Reports how many deals were left out for a percent owned of zero or
                        ' less, with the singular or plural noun.
                        If ModVALREREL584.iDealsWithPercentOwnedZero > 0 Then
                            lvItem = ModListView.pfunLVNewWHITEFiller(ModVALREREL584.iDealsWithPercentOwnedZero & moddata.modfunPlural(ModVALREREL584.iDealsWithPercentOwnedZero, " Deal ", " Deals ") & "excluded due to %Owned <= zero.")
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                            alindex.Add("No")
                        End If

                        iAmImportErrorCount = 0

                        ' The summary needs at least one row that completed. The principal total
                        ' is the face value sum over all types and is omitted in
                        ' fees-are-principal mode.
                        If iOkCount > 0 Then
                            For I = 0 To 3
                                dPrincipalTotal += dTotals(I, 4)
                            Next

                            sRTB2 &= "Total OK Count: " & Format(iOkCount, "#,##0") & moddata.smFeed
                            sRTB2 &= sWhichRecordsWereImported & moddata.smFeed

                            If Not ModFASB.bmFASBLoanFeesAreInsteadPrincipal Then
                                sRTB2 &= sPrincipal & ": " & Format(dPrincipalTotal, "#,##0.00") & moddata.smFeed
                            End If

                            ' Multi-month periods report accumulated and balance figures as of the
                            ' ending month.
                            If iSecondPeriodMonths > 1 Then
                                sRTB2 &= "Accumulated and Balances are ""as of"" ending month." & moddata.smFeed
                            End If

                            If iMaturedEarly > 0 Then
                                sRTB2 &= "* = Set Up Reserves Date.  ""Loan ID*"" count: " & iMaturedEarly & moddata.smFeed
                            End If

                            sRTB2 &= "Double click any row record to view its entire schedule." & moddata.smFeed

                            If moddata.imVALREREL584FeesToImportTotalCount > 1 Then
                                sRTB2 &= "Click File Bar to Amortize a different deferral." & moddata.smFeed
                            End If

                            If ModVALREREL584.dmMerchantNegativeCurrentFaceValueAmount <> 0 Then
                                sRTB2 &= moddata.cmRed & "Note:" & moddata.smFeed
                                sRTB2 &= "One or more Deals had Negative Face Value which the system changed to 0.00.  Total Negative Face Value amount: " & Format(ModVALREREL584.dmMerchantNegativeCurrentFaceValueAmount, "#,##0.00") & "." & moddata.smFeed
                            End If

                            If bThereWereErrors Then
                                sRTB2 &= moddata.cmRed & "Please note above error(s)." & moddata.smFeed
                            End If

                            ' Columns 3 and 6 are renamed. For multi-fee imports, a suffix is
                            ' chosen by fee column number 0 to 4. For 0 to 3, the title is
                            ' replaced by smVALREREL10ColumnHeadersPTX at number + 1, plus a
                            ' letter pair when bmVALREREL310ImportFeesFromExcel is set. A failure
                            ' keeps the earlier title, and the final title is stored in
                            ' smVALREREL10DeferralDescription.
                            sDeferralTitle = "Deferral"
                            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = sDeferralTitle)
                            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(6).Text = sDeferralTitle & " Balance")

                            If ModDocVALREREL.bmVALREREL10ImportMultipleFees Then
                                sRTB2 &= ModDocVALREREL.smVALREREL10ImportMultipleFeesTheirColumnHeaders & moddata.smFeed
                                Select Case ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber
                                    Case 0
                                        sDeferralTitle &= " (D-E)"
                                    Case 1
                                        sDeferralTitle &= " (P-Q)"
                                    Case 2
                                        sDeferralTitle &= " (T-U)"
                                    Case 3
                                        sDeferralTitle &= " (X-Y)"
                                    Case 4
                                        sDeferralTitle &= "ALL"
                                End Select
                                Try
                                    If ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber < 4 Then
                                        sDeferralTitle = ModDocVALREREL.smVALREREL10ColumnHeadersPTX(ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber + 1)
                                        If ModFASB.bmVALREREL310ImportFeesFromExcel Then
                                            Select Case ModDocVALREREL.imVALREREL10ImportMultipleFeesColumnNumber
                                                Case 0
                                                    sDeferralTitle &= " (B-C)"
                                                Case 1
                                                    sDeferralTitle &= " (F-G)"
                                                Case 2
                                                    sDeferralTitle &= " (J-K)"
                                                Case 3
                                                    sDeferralTitle &= " (N-O)"
                                            End Select
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = sDeferralTitle)
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(6).Text = sDeferralTitle & " Balance")
                                ModDocVALREREL.smVALREREL10DeferralDescription = sDeferralTitle
                            End If

                            ' The error marker row gets one blank cell per remaining column so
                            ' that only its first cell carries the error color.
                            If bThereWereErrors Then
                                lvItem = ModListView.pfunLVNewWHITEFiller("Error(s)")
                                For I = 1 To ListView1.Columns.Count - 1
                                    lvItem.SubItems.Add(" ")
                                Next
                                lvItem.UseItemStyleForSubItems = False
                                lvItem.SubItems(0).BackColor = ModColor.FColors.LblError.BackColor
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                            End If

                            If moddata.almRecords.Count > 99999999 Then
                                iNoteLines = 3
                                If bSignsWereReversed Then
                                    iNoteLines = 9
                                End If
                                For I = 1 To iNoteLines
                                    sNoteLine = ""
                                    Select Case I
                                        Case 1
                                            sNoteLine = "About monthly recognition in column " & ListView1.Columns(3).Text
                                        Case 2
                                            sNoteLine = "     Income is normally a positive value."
                                        Case 3
                                            sNoteLine = "     Expense is normally a negative (value)."
                                        Case 4
                                            sNoteLine = iSignsWereReversed & moddata.modfunPlural(iSignsWereReversed, " record has", " records have") & " an OPPOSITE sign this month."
                                        Case 5
                                            sNoteLine = "A Retrospective calculation is recapturing an amount"
                                        Case 6
                                            sNoteLine = "greater than what this month's recognition was to have been."
                                        Case 7
                                            sNoteLine = "In such a case, the Journal Voucher will reverse the sign."
                                        Case 8
                                            sNoteLine = "     A negative credit will be posted as a debit."
                                        Case 9
                                            sNoteLine = "     A positive debit will be posted as a credit."
                                        Case Else
                                            sNoteLine = ""
                                    End Select
                                    lvItem = ModListView.pfunLVNewWHITEFiller(sNoteLine)
                                    With lvItem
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
                                    If I = 4 Then
                                        lvItem.UseItemStyleForSubItems = False
                                        lvItem.SubItems(0).BackColor = ModColor.ModColorST5
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                                    Else
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                                    End If
                                    alindex.Add("No")
                                Next
                            End If

                            ' Label1 is shown only when at least one row completed.
                            ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                                Label1.Visible = True
                                Label1.BringToFront()
                                Label1.Refresh()
                            End Sub)
                        End If

                        ' The menus are enabled whenever records existed and no cancel occurred,
                        ' even if no row completed.
                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                            mMenuF2.Enabled = True
                            mMenuF3.Enabled = True
                            menuFileCopy.Enabled = mMenuF3.Enabled
                        End Sub)
                    Else
                        sRTB2 &= "No records detected." & moddata.smFeed
                    End If
                Else
                    sRTB2 &= "Process was canceled." & moddata.smFeed
                End If

                ' Moves the progress bar past the original pasted count so it shows completion.
                qsubPBar(iCounter + 1, 0, " ")
            Else
                sRTB2 &= "No records were imported." & moddata.smFeed
            End If
        Else
            ' A cancel before the loop replaces sRTB2 entirely, discarding the file names and
            ' errors gathered above.
            sRTB2 = "Canceled" & moddata.smFeed
        End If

        ' RTB2 gets the summary, and sCalcDate is restored so the second-pass shift does not carry
        ' into later calls. EndUpdate closes the bracket opened by BeginUpdate.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
        sCalcDate = sHoldCalcDate
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ModInvokeDelegates.ModInvokeFormStep(Me, AddressOf ListView1.Refresh)

    End Sub 'Fill listview with loans
#End Region

End Class
