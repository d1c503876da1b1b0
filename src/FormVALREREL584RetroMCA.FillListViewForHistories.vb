' Lists each amortized deal record for the selected deferral in ListView1, adds summary rows after
' them, and builds the status text shown in RTB2. The routine first resets its per-run totals and
' may build the paydown list. It then reads the column titles from pasted row 0 and passes
' alPastedArray to modfunFASBLoanPaymentStream584. After that it walks almRecords: each record is
' unpacked into samRecord, put in the income, expense or neither group, listed, and added into the
' group, worksheet and file total arrays. The loop is followed by file total, conversion, payment,
' adjustment, freeze, missing-deal and gross rows, which are also serialized into
' sScheduleTotalLines. On a second pass, sCalcDate moves to the period end and each record's
' samRecord(24) is rebuilt from alPass1Interest, which only a first pass fills, by record index.
Partial Public Class FormVALREREL584RetroMCA
    Inherits MasterForm

    ''' <summary>
    ''' UI changes such as column titles, summary rows, the cursor, Label1 and the menus go through
    ''' ModInvokeDelegates. The status text is collected in sRTB2 and handed to RTB2 once, near the
    ''' end. An exception that no inner Try catches ends the whole fill in the outer handler with a
    ''' message box, and rows already added stay in the list.
    ''' </summary>
    Private Sub psubFillListViewForHistories()
        ' Sum of the current face value slot of every file total group. It is reported as Current
        ' Face Value in the status text, but only when at least one record was imported and fees
        ' are not treated as principal.
        Dim dFileTotalDebtor As Double
        ' Cleared at the start of every fill and later set from the balance column of the income
        ' (group 1) and expense (group 2) file total rows. A group with no records gets no total
        ' row, so its value stays 0 after the fill.
        dTotalDeferralIncome = 0
        dTotalDeferralExpense = 0
        Try

            ' Stays empty unless the paydown list is built below. If it is empty when the status
            ' text is written, the deals-with-payments count is reported.
            Dim alPaydownErrors As New ArrayList
            Dim iCountDeclineServicing As Integer = 0
            ' The paydown list is rebuilt only when payments are allowed and this run is not
            ' calculating another fee. Any paydown error cancels the whole fill here, before
            ' ListView1.BeginUpdate is called, so this exit leaves no begun update and no RTB2
            ' text behind.
            If bmMCAallowPayments AndAlso bCalculatingAnotherFee = False Then

                ' Both ModFASBClients paydown lists are replaced with new empty lists before
                ' pfunCreatePaydownList reads alPastedArray. The length of the numbers list is
                ' later reported as the count of deals with payments.
                ModFASBClients.alFASBLoanPaydownNumbers = New ArrayList
                ModFASBClients.alFASBLoanPaydownAmounts = New ArrayList
                alPaydownErrors = pfunCreatePaydownList(alPastedArray)
                For iPaydownError As Integer = 0 To alPaydownErrors.Count - 1
                    ' Paydown errors go into alFASBErrors as it stands before this run, because
                    ' the list for this run is only created further down, after the calculation
                    ' date is read.
                    alFASBErrors.Add(alPaydownErrors(iPaydownError))
                Next
                If alPaydownErrors.Count > 0 Then
                    ' Raising bmCancelPBar is the only signal left for the caller. The list, the
                    ' status text and the cursor are not touched on this exit.
                    bmCancelPBar = True
                    Exit Sub
                End If
            End If

            Try
                Dim iPass3CountCHANGES As Integer = ModDocVALREREL.al310MasterFilePriorMonthCHANGES.Count
            Catch
            End Try

            ' Per-run state is reset before any row is read. The column 13 heading falls back to
            ' UNKNOWN unless pasted row 0 supplies field 14. The sign-reversal flag and count
            ' start over, so only this run's negative income or expense records are counted.
            bRetroTotalAdditionalFees = False
            smVALREREL502ColumnHeader13 = "UNKNOWN"
            alBalanceChanges = New ArrayList
            alFASBLoanBalanceNumbers = New ArrayList
            alFASBLoanBalanceAmounts = New ArrayList
            iRetroViewWhichSchedule = 0
            iRetroViewScheduleShowMaxPaydownsRow = 9999
            bSignsWereReversed = False
            iSignsWereReversed = 0

            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() Cursor = Cursors.WaitCursor)

            ' alindex follows the rows this method adds. Listed detail rows store their almRecords
            ' index as text and summary rows that are recorded store No, so a row position can be
            ' traced back to its record or recognized as a summary row.
            alindex = New ArrayList
            ' Totals-only mode is forced when bAlwaysDoTotalsOnly is set. In that mode every
            ' record still feeds all totals, but only the first record that reaches the listing
            ' step is shown, relabeled as a sample.
            If bAlwaysDoTotalsOnly Then
                bDoTotalsOnly = True
            Else
                bDoTotalsOnly = False
            End If


            Dim i, i2 As Integer
            Dim iRowsListed As Integer
            iRowsListed = 0
            ' Paired with ModInvokeListViewEndUpdate at the end of the outer Try block. Every
            ' summary row below is added while the update is open.
            ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

            Dim vRowFiller As ListViewItem
            Dim dTotalAdjustmentsIncome As Double = 0
            Dim dTotalAdjustmentsExpense As Double = 0
            iAmIndividualLoansCount = 0
            ' dFourFeesBookValue slot 0 sums samRecord(8) and slots 1 and 3 sum samRecord(26), all
            ' with expense records negated. Slot 2 keeps only the last record's current face
            ' value. Slot 4 sums current face value once per record, or in multiple-fee mode once
            ' per run of equal IDs.
            dFourFeesBookValue(0) = 0
            dFourFeesBookValue(1) = 0
            dFourFeesBookValue(2) = 0 'BALANCE
            dFourFeesBookValue(3) = 0 'TOTAL INCOME
            dFourFeesBookValue(4) = 0 'TOTAL EXPENSE
            ' Starting value for the last-seen ID in multiple-fee mode. Because the first real
            ' record's cleaned ID differs from this text, that record counts as a new loan and
            ' adds its current face value to slot 4.
            Dim sFreezeLookAhead As String = "BeginTheReportWithThisValue"
            ' Freeze totals for records with a samRecord(66) entry. Slot 0 counts them, and slots
            ' 1 to 5 sum their fields 24, 25, 19, 26 and 27, in that order. They feed the Total
            ' Freeze Records and Total Non-Freeze Records rows.
            Dim dFreeze(5) As Double


            ' Seeds the multiple-fee reference ID from whatever samRecord holds before the loop.
            ' When multiple fees are on, record 0 overwrites it inside the loop, and that value is
            ' then kept for the rest of the loop.
            sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
            dFourFeesTotal(1) = 0 'GROSS DEBTOR
            dFourFeesTotal(2) = 0
            dFourFeesTotal(3) = 0
            Dim dExtensionDebtor As Double = 0
            Dim dExtensionCurrentBalance As Double = 0
            Dim dAdjustedIncome As Double = 0
            Dim j2 As Integer = 0
            Dim j As Integer = 0
            ' Only indexes 1 to 3 are cleared and used: group 1 is income, 2 expense, 3 neither.
            ' In the second index, 1 holds samRecord(16) times current face value, 2 holds
            ' samRecord(1) times current face value, and 3 holds current face value.
            For j = 1 To 3
                For j2 = 1 To 3
                    dGroupTotalExtensions(j, j2) = 0
                    dWorksheetTotalExtensions(j, j2) = 0
                    dFileTotalExtensions(j, j2) = 0
                Next
            Next

            bThereWereErrors = False
            alGraph = New ArrayList
            ' The first index is the group; 0 is never filled, because each record lands in group
            ' 1, 2 or 3. The second index is 0 count, 1 column 3 amount samRecord(8), 2 monthly
            ' recognition samRecord(24), 3 samRecord(25), 4 current face value samRecord(19), 5
            ' balance samRecord(26), 6 samRecord(27) and 7 adjustments samRecord(38).
            ' dFileTotalsCount has the same layout but counts only records with a samRecord(66)
            ' entry.
            Dim dFileTotals(3, 7) As Double
            Dim dFileTotalsCount(3, 7) As Double


            ' Worksheet and group totals are zeroed once per fill, before the loop. Group totals
            ' are then handed to psubDisplayGroupTotals whenever samRecord(43) changes between
            ' records, and once more after the loop if any change happened.
            psubZeroTheWorksheetTotals()
            Dim sIsNewGroup As String = ""
            Dim bGroupIsNew As Boolean = False

            psubZeroTheGroupTotals()

            Dim sNewGroupName As String = ""
            Dim bNewGroupName As Boolean = False

            bUseYield = False

            ' The calculation date comes from the DP1 picker as month/day/year text. Later code
            ' relies on that layout: characters 0 to 2 are the month and slash, characters 5 on
            ' are the slash and year, and Substring(6, 4) is the year.
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString())
            sWasDate = sCalcDate
            sFileCalculationMonth = modfunGetAlphaMonthTickYear(sCalcDate)


            ' almRecords is emptied here and only read after the payment stream calls below. If
            ' nothing has added records by the time the listing starts, the status text says that
            ' no records were imported.
            almRecords = New ArrayList
            ' A new error list for this run. Paydown errors gathered at the start went into the
            ' previous list.
            alFASBErrors = New ArrayList

            ' Row count taken before the stream call replaces alPastedArray. It sets the final
            ' progress bar position after the listing, one step past the pasted row count.
            Dim i583 As Integer = alPastedArray.Count

            ' alReDoArray gets its own list holding the pasted rows. It still holds them after
            ' alPastedArray is reassigned to the stream's return value.
            alReDoArray = New ArrayList
            alReDoArray.AddRange(alPastedArray)

            ' sRTB2 starts over only when Excel sheet names exist; otherwise the lines below are
            ' appended to its current text. The deal count subtracts one for row 0, which holds
            ' the column titles.
            If alExcelFileNamesAndSheets.Count > 0 Then
                sRTB2 = cmBold & "Deals File Name:" & smFeed
                sRTB2 &= sLoanImportFolderAndFile & smFeed
                sRTB2 &= "Total Deals imported: " & Format(alPastedArray.Count - 1, "#,##0") & smFeed
                For iSheet As Integer = 0 To alExcelFileNamesAndSheets.Count - 1
                    Try
                        Dim saSheet() As String = Split(alExcelFileNamesAndSheets(iSheet), cmChar, -1, CompareMethod.Text)
                    Catch ex As Exception

                    End Try
                Next
            End If

            ' The deals-with-payments line is written only when a payments file name is set. It
            ' reports the length of the paydown number list built at the start.
            If sPaymentsFileName <> "" Then
                sRTB2 &= smFeed
                sRTB2 &= cmBold & "Payments File Name:" & smFeed
                sRTB2 &= sPaymentsFileName & smFeed
                If alPaydownErrors.Count = 0 Then
                    sRTB2 &= "Deals with Payments: " & ModFASBClients.alFASBLoanPaydownNumbers.Count & smFeed
                End If
            End If

            ' When a fee description exists, it becomes the column 3 title. Column 3 holds each
            ' record's samRecord(8), the amount being amortized. The title is read back later for
            ' the conversion rows and the final column 3 and 7 titles.
            Dim sFeeDescription As String = modfunVALREREL584GetFeeDescription()
            If sFeeDescription <> "" Then
                sRTB2 &= cmBold & "Deferral:  " & sFeeDescription & smFeed
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = sFeeDescription)
                sRTB2 &= "Right click any Deal row to amortize a different Fee." & smFeed
            End If
            sRTB2 &= smFeed

            Dim iStartWithWhichFASBRecord As Integer = 1
            Try
                iStartWithWhichFASBRecord = 1
            Catch
                iStartWithWhichFASBRecord = 1
            End Try

            Dim vSplit() As String
            Try
                ' Row 0 supplies the column titles. If it has too few fields, the exception is
                ' swallowed and only the titles set before the missing field are updated. A
                ' row with 10 fields sets the titles for fields 30, 4, 5 and 19 but leaves
                ' smVALREREL502ColumnHeader13 as "UNKNOWN".
                vSplit = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(0).Text = Trim(vSplit(0)))
                saFName(30) = Trim(vSplit(0))
                saShortFName(30) = saFName(30)

                ' The principal label is fixed to Face Value, whatever row 0 holds. This
                ' assignment sits inside the Try, so a row 0 with too few fields skips it.
                sParOrPrincipal = "Face Value"
                sPrincipal = sParOrPrincipal

                saFName(4) = Trim(vSplit(3))
                saShortFName(4) = saFName(4)
                saFName(5) = Trim(vSplit(4))
                saShortFName(5) = saFName(5)
                saFName(19) = Trim(vSplit(6))
                saShortFName(19) = saFName(19)
                smVALREREL502ColumnHeader13 = UCase(Trim(vSplit(14)))
            Catch ex As Exception

            End Try


            ' Row 0 is also unpacked as a record, under the label Row 0. bFirstRowPastedOkay is
            ' raised when the unpack reports success and is not cleared anywhere in this method.
            If iStartWithWhichFASBRecord = 1 And alPastedArray.Count > 0 Then

                modsubVALRERELUnpackFASBRecordVALREREL501(alPastedArray(0), "Row 0", True)

                If bUnpackedOkay Then
                    bFirstRowPastedOkay = True
                End If

            End If


            ' Keeps the user's date so that sCalcDate can be restored at the end. A second pass
            ' replaces sCalcDate with the period end, and the column 0 month label is built from
            ' this saved value.
            Dim sCurrentUserDateforColumn0 As String = sCalcDate
            sCalcDateRetain = sCalcDate

            sFileCalculationMonth = modfunGetAlphaMonthTickYear(sCalcDate)

            ' A first pass starts fresh interest and rate change lists. A second pass keeps
            ' alPass1Interest from the first pass and reads it by record index, so both passes
            ' must list the same records in the same order.
            If bThisIsSecondPass = False Then
                alPass1Interest = New ArrayList
                ModFASBClients.alFASBLoanRateChangeNumbers = New ArrayList
                ModFASBClients.alFASBLoanRateChangeRates = New ArrayList

            Else
                ' The day is replaced by 15 before modAddTime moves the date forward by
                ' iSecondPeriodMonths - 1, so the result is valid in every month whatever day the
                ' picker held. sCalcDateRetain follows the moved date.
                Dim dteCalcDate As Date = modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True)
                dteCalcDate = modAddTime(dteCalcDate, iSecondPeriodMonths - 1, 1)

                sCalcDate = ChangeDateToMDY(dteCalcDate)
                sCalcDateRetain = sCalcDate

                ' The label is the start month, a dash, the end month and year, then the period
                ' length; for example, iSecondPeriodMonths 3 ends it with (3mos).
                ' sFileCalculationMonth takes this label only for periods longer than one month,
                ' so a one-month second pass keeps the single-month text.
                Dim sCalcMonth As String = modFunGetAlphaMonth(sCurrentUserDateforColumn0) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
                sCalcMonth &= "(" & iSecondPeriodMonths & "mos)"
                If iSecondPeriodMonths > 1 Then
                    sFileCalculationMonth = sCalcMonth
                End If
            End If

            ' With more than one fee to import, the column 0 title is rebuilt from the fee
            ' description and the file month. With a single fee, the file month is appended to the
            ' title that row 0 supplied.
            If imVALREREL584FeesToImportTotalCount > 1 Then
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(0).Text = modfunVALREREL584GetFeeDescription() & " " & modfunGetAlphaMonthTickYear(smVALREREL502FileImportDate))
            Else
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(0).Text &= " for File YYYYMM Date: " & modfunGetAlphaMonthTickYear(smVALREREL502FileImportDate))
            End If

            ' Column 4 holds each record's monthly recognition, so its title names the month of
            ' the file import date.
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(4).Text = modfunGetAlphaMonthTickYear(smVALREREL502FileImportDate) & " Recognition")

            If moddata.bmCancelPBar = False Then

                ' Graph buffers are redimensioned without Preserve, which clears them. A second
                ' pass gets slots 0 to iSecondPeriodMonths and a first pass gets two slots.
                ' Accumulation is switched off in both cases.
                If bThisIsSecondPass Then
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

                ' In multiple-fee mode the stream is first run once with the flag off and the
                ' column number at 0, and its return value is discarded. The flag and column 4 are
                ' then restored for the real call below. The error list is reset so that only the
                ' real call's errors remain.
                If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                    bmVALREREL10CreateMultipleRecordsForMultipleFees = False
                    imVALREREL10ImportMultipleFeesColumnNumber = 0
                    qsubPBar(-1, alPastedArray.Count, "Preparing Multiple Fees for amortization " & Format(alPastedArray.Count, "#,##0") & " rows")
                    modfunFASBLoanPaymentStream584(sCalcDate, True, alPastedArray, iStartWithWhichFASBRecord, smVALREREL502FileImportDate)

                    bmVALREREL10CreateMultipleRecordsForMultipleFees = True
                    imVALREREL10ImportMultipleFeesColumnNumber = 4

                    alFASBErrors = New ArrayList 'reset and ignore any paydown errors from the dummy call.  Real one will pick up errors if any.
                End If

                ' When the cancel flag is raised, the stream call is skipped and alPastedArray
                ' keeps the pasted rows.
                If moddata.bmCancelPBar Then

                Else

                    ' alPastedArray is replaced by the stream's return value. The original pasted
                    ' rows remain in alReDoArray.
                    alPastedArray = modfunFASBLoanPaymentStream584(sCalcDate, True, alPastedArray, iStartWithWhichFASBRecord, smVALREREL502FileImportDate)
                End If


                If alPaydownErrors.Count > 0 AndAlso alFASBErrors.Count < 200 Then alFASBErrors.AddRange(alPaydownErrors)
                alPaydownErrors = New ArrayList

                ' Entry 0 is never printed: the listing starts at entry 1, so a list needs at
                ' least two entries to count as errors. More than 25 entries also calls
                ' qsubImportErrorCountExceeded with imMaxFASBimporterrors.
                If alFASBErrors.Count > 1 Then
                    bThereWereErrors = True
                    sRTB2 &= cmRed & cmBold & "Import Errors - The following were not imported:" & smFeed
                    For i = 1 To alFASBErrors.Count - 1
                        sRTB2 &= CStr(alFASBErrors(i)) & smFeed
                    Next
                    sRTB2 &= smFeed

                    If alFASBErrors.Count > 25 Then
                        qsubImportErrorCountExceeded(imMaxFASBimporterrors)
                    End If

                End If

                ' Only monthly income runs check for deals added this month whose first due date
                ' is in the prior month. These warnings set bThereWereErrors too, so the Error(s)
                ' and/or Warning(s) row is appended even when nothing failed to import.
                If bDOINGMONTHLYINCOME AndAlso alusc584DealAddedThisMonthWithPriorFirstPaymentDate.Count > 0 Then
                    bThereWereErrors = True
                    sRTB2 &= cmRed & cmBold & "Import Warnings - The following were imported but require attention:" & smFeed
                    sRTB2 &= "The following record(s) have a First Due Date of the prior month but are not in the prior month Payments History file." & smFeed
                    sRTB2 &= "     Please run a schedule and manually book recognition for the prior month(s)" & smFeed
                    sRTB2 &= "     or add the record(s) to the prior month file and import the prior month file again." & smFeed
                    For i = 0 To alusc584DealAddedThisMonthWithPriorFirstPaymentDate.Count - 1
                        sRTB2 &= CStr(alusc584DealAddedThisMonthWithPriorFirstPaymentDate(i)) & smFeed
                    Next
                    sRTB2 &= smFeed
                End If


                ' Errors and warnings are already in sRTB2, so the error list is emptied before
                ' the listing. The schedule total text and its line count also start over here,
                ' since the total rows below append to them.
                alFASBErrors = New ArrayList
                Dim strTemp As String
                sScheduleTotalLines = ""
                iAmScheduleTotalLines = 0
                Dim iCountRecordsImported As Integer = 0

                iAmImportErrorCount = 0
                ' This block runs only when almRecords holds records; otherwise the status text
                ' says that no records were imported. The progress bar message depends on
                ' totals-only mode.
                If almRecords.Count > 0 Then

                    If bAlwaysDoTotalsOnly = False Then
                        qsubPBar(-1, almRecords.Count, "Building list with " & Format(almRecords.Count, "#,##0") & " rows")
                    Else
                        qsubPBar(-1, almRecords.Count, "Generating SubTotals for " & Format(almRecords.Count, "#,##0") & " records")
                    End If

                    Dim sWhichGee As String = " "

                    ' Detail rows are queued through modLVStart, modLVAdd and modLVDone. Summary
                    ' rows added after modLVDone go to ListView1 through ModInvokeListViewAddItem,
                    ' so they always come after every detail row.
                    modLVStart()


                    For i = 0 To almRecords.Count - 1
                        ' The progress bar and cancel flag are checked every qfunBumpPbar(count)
                        ' records. On a cancel the loop stops after modLVKill; the last group
                        ' total, modLVDone and the canceled message still follow.
                        If (i + 1) Mod ModForm.qfunBumpPbar(almRecords.Count) = 0 Then
                            qsubPBar(i + 1, 0, " ")
                            If bmCancelPBar Then
                                modLVKill()


                                Exit For
                            End If
                        End If

                        ' modUnpack loads record i into samRecord, and every following step reads
                        ' that array by field number. On a second pass, modPack writes the changed
                        ' array back into almRecords(i).
                        modUnpack(almRecords(i))

                        ' first time thru only initialize group names
                        If i = 0 Then

                            ' Seeding both group keys from record 0 means the comparisons below
                            ' fire only on a real change between records, never on the first
                            ' record.
                            sIsNewGroup = samRecord(42)
                            sNewGroupName = samRecord(43)

                            ' In multiple-fee mode, record 0 sets the reference ID and starts the
                            ' current face value sums. A missing or non-numeric samRecord(46) is
                            ' skipped without stopping the record.
                            If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                                sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                                dExtensionDebtor += CDbl(samRecord(19)) 'Not including Balance & ADJ
                                Try
                                    dExtensionCurrentBalance += CDbl(samRecord(46))
                                Catch ex As Exception

                                End Try
                            End If

                        End If


                        ' sFourFeesID is not updated after record 0. Every later record whose
                        ' cleaned ID differs from record 0's therefore adds its samRecord(19) and
                        ' samRecord(46). When rows are listed, it also calls
                        ' psubMultipleFeeIDTotals before its own row is added.
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees AndAlso sFourFeesID <> modfunRemoveDiamondsFromID(samRecord(30), True) Then
                            dExtensionDebtor += CDbl(samRecord(19)) 'Not including Balance & ADJ
                            Try
                                dExtensionCurrentBalance += CDbl(samRecord(46))
                            Catch ex As Exception

                            End Try

                            If bDoTotalsOnly = False Then
                                psubMultipleFeeIDTotals(samRecord(30))
                            End If

                        End If

                        ' psubDisplayGroupTotals runs before this record's values reach
                        ' dGroupTotals, so the totals shown at a change cover only the records
                        ' before this one.
                        If sNewGroupName <> samRecord(43) Then

                            sNewGroupName = samRecord(43)

                            psubDisplayGroupTotals(sNewGroupName)

                            bNewGroupName = True

                        End If

                        ' at the last record make the group label be what it was the whole time,
                        ' unless it was the final group.
                        If i = almRecords.Count - 1 Then
                            ' Once any group change has happened, the last record swaps the name
                            ' passed to the closing psubDisplayGroupTotals call. It uses
                            ' smVALREREL10FinalGroupName, or a fixed placeholder when the current
                            ' name already equals that final name.
                            If bNewGroupName = True Then
                                If sNewGroupName = smVALREREL10FinalGroupName Then
                                    sNewGroupName = "Group final but not assigned in worksheet"
                                Else
                                    sNewGroupName = smVALREREL10FinalGroupName
                                End If
                            End If
                        End If

                        ' bGroupIsNew stays true after the first change in samRecord(42) for the
                        ' rest of the fill. Its only effect here is the : File Totals suffix on
                        ' the income and expense file total labels.
                        If sIsNewGroup <> samRecord(42) Then
                            sIsNewGroup = samRecord(42)
                            bGroupIsNew = True
                        End If

                        ' Counts records that have a samRecord(36) entry and whose raw ID ends in
                        ' *. The InStr check comes first, so IDs without * never reach the
                        ' Substring. The count feeds the * note in the status text.
                        If samRecord(36) <> "" Then
                            If InStr(samRecord(30), "*") > 0 Then
                                Try
                                    If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) = "*" Then
                                        iMaturedEarly += 1
                                    End If
                                Catch

                                End Try
                            End If
                        End If

                        If bThisIsSecondPass = False Then

                            ' A first pass stores samRecord(25) minus samRecord(24) for each
                            ' record, or the text 0.00 if either field fails to convert. This
                            ' keeps index i aligned with record i for the second pass.
                            Try
                                alPass1Interest.Add(Decimal.Subtract(CType(samRecord(25), Decimal), CType(samRecord(24), Decimal)))
                            Catch
                                alPass1Interest.Add("0.00")
                            End Try

                        Else

                            ' A second pass sets samRecord(24) to this pass's samRecord(25) minus
                            ' the first-pass value and repacks the record. For example, a first
                            ' pass with 25 = 1,200 and 24 = 100 stores 1,100; a second pass with
                            ' 25 = 1,500 writes 400.00. If index i is missing or a value fails to
                            ' convert, the record keeps its own samRecord(24).
                            Dim deINTEREST As Decimal
                            Try
                                deINTEREST = CDec(alPass1Interest.Item(i))
                                deINTEREST = Decimal.Subtract(CType(samRecord(25), Decimal), deINTEREST)
                                samRecord(24) = Format(deINTEREST, "#,##0.00")
                                almRecords(i) = modPack()

                            Catch
                            End Try

                        End If

                        bDisplayExpenseAsNegative = False
                        ' dMonthlyAmount reads samRecord(24) after any second-pass rewrite. This
                        ' conversion and the ones below it, up to the per-record Try, sit outside
                        ' that handler, so a non-numeric value ends the whole fill through the
                        ' outer catch.
                        Dim dMonthlyAmount As Double = CDbl(samRecord(24))
                        If dMonthlyAmount <> 0 Then
                            If samRecord(6) = "E" Then
                                If bDisplayExpenseAsNegative Then
                                    dMonthlyAmount = dMonthlyAmount * -1
                                End If
                            End If
                        End If
                        ' Income or expense records with a negative monthly amount are counted as
                        ' reversed, and their row gets style argument 5 instead of 3. Records with
                        ' any other code in samRecord(6) are never flagged.
                        Dim bReverseThisIncomeSignForInteresting As Boolean = False
                        Select Case samRecord(6)
                            Case "E"
                                If dMonthlyAmount < 0 Then
                                    bSignsWereReversed = True
                                    bReverseThisIncomeSignForInteresting = True
                                    iSignsWereReversed += 1
                                End If
                            Case "I"
                                If dMonthlyAmount < 0 Then
                                    bSignsWereReversed = True
                                    bReverseThisIncomeSignForInteresting = True
                                    iSignsWereReversed += 1
                                End If
                        End Select

                        ' Expense amounts are negated so that income and expense net against each
                        ' other in the book value sums. For example, an income fee of 500 and an
                        ' expense fee of 200 leave slot 1 at 300.
                        Dim dAdjustedFee As Double = CDbl(samRecord(26))
                        Dim dAdjFacevalue As Double = CDbl(samRecord(8))
                        If samRecord(6) = "E" Then
                            dAdjustedFee = dAdjustedFee * -1
                            dAdjFacevalue = dAdjFacevalue * -1
                        End If

                        dFourFeesBookValue(0) += dAdjFacevalue
                        dFourFeesBookValue(1) += dAdjustedFee
                        dFourFeesBookValue(2) = CDbl(samRecord(19))
                        dFourFeesBookValue(3) += dAdjustedFee
                        ' Only consecutive records that share an ID are counted once, because only
                        ' the previous ID is remembered. IDs A, A, B, A add three current face
                        ' values and count three loans.
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                            Dim sFreezeID As String = modfunRemoveDiamondsFromID(samRecord(30), True)
                            If sFreezeID = sFreezeLookAhead Then
                            Else
                                dFourFeesBookValue(4) += CDbl(samRecord(19))
                                sFreezeLookAhead = sFreezeID
                                iAmIndividualLoansCount += 1
                            End If
                        Else
                            dFourFeesBookValue(4) += CDbl(samRecord(19))
                            iAmIndividualLoansCount += 1
                        End If

                        Dim sFourFees As String
                        Dim bImportFeeWasTouched As Boolean = False
                        sFourFees = ""
                        Try
                            ' The imported face value is the fourth smdot-separated part of
                            ' samRecord(31) times samRecord(1) percent; for example, 2,000 and 50
                            ' give 1,000.00, which is also added to the current face values total.
                            ' The formatted text is compared with samRecord(19) as text, so a
                            ' formatting difference alone marks the fee as touched. A missing part
                            ' or a bad number leaves sFourFees empty and the fee untouched.
                            sFourFees = Format(CDbl((Split(samRecord(31), smdot, -1, CompareMethod.Text))(3)) * (CDbl(samRecord(1)) / 100), "#,##0.00")
                            dExtensionCurrentBalance += CDbl(sFourFees)
                            If samRecord(19) <> sFourFees Then bImportFeeWasTouched = True

                        Catch ex As Exception

                        End Try

                        ' In multiple-fee mode, only records with a nonzero monthly recognition
                        ' feed dFourFeesTotal. Slot 1 takes the monthly amount, slot 3 the current
                        ' face value, and slot 2 samRecord(16) times the current face value; a bad
                        ' samRecord(16) skips only slot 2.
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees AndAlso dMonthlyAmount <> 0 Then
                            dFourFeesTotal(1) += dMonthlyAmount
                            dFourFeesTotal(3) += CDbl(samRecord(19))
                            Try
                                dFourFeesTotal(2) += CDbl(samRecord(16)) * CDbl(samRecord(19))
                            Catch ex As Exception

                            End Try
                        End If

                        ' Per-record handler. A failure anywhere below skips iCountRecordsImported
                        ' for this record, but anything already added to the list or the totals
                        ' stays. The exception text is only kept in strTemp.
                        Try
                            Dim smFirstPart As String = samRecord(30)

                            ' A samRecord(66) entry marks a freeze record. Its fields are summed
                            ' into dFreeze, and the entry replaces the column 10 value in the row.
                            If samRecord(66) <> "" Then
                                dFreeze(0) += 1
                                dFreeze(1) += CDbl(samRecord(24))
                                dFreeze(2) += CDbl(samRecord(25))
                                dFreeze(3) += CDbl(samRecord(19))
                                dFreeze(4) += CDbl(samRecord(26))
                                dFreeze(5) += CDbl(samRecord(27))
                            End If

                            Dim sRowID As String = modfunRemoveDiamondsFromID(smFirstPart, False)
                            ' The imported face value is shown next to the ID only when it differs
                            ' from samRecord(19) and payments are allowed.
                            If bImportFeeWasTouched AndAlso bmMCAallowPayments Then
                                sRowID &= " (Imported Face Value:= " & sFourFees & ")"
                            End If

                            ' Subitem order sets the columns: 1 samRecord(16), 2 samRecord(64), 3
                            ' samRecord(8), 4 monthly recognition, 5 samRecord(25), 6 current face
                            ' value samRecord(19), 7 balance samRecord(26), 8 samRecord(27), 9 the
                            ' samRecord(3) date, 10 samRecord(65) or the freeze entry, 11 the
                            ' group letter, 12 the combined fields, 13 a pad. The total loops
                            ' below read these positions back by index.
                            vRowFiller = ModListView.pfunLVNewWHITEFiller(sRowID)

                            With vRowFiller
                                .SubItems.Add(samRecord(16))
                                .SubItems.Add(samRecord(64))
                                .SubItems.Add(samRecord(8))
                                .SubItems.Add(modbrackets(dMonthlyAmount))
                                .SubItems.Add(samRecord(25))
                                .SubItems.Add(samRecord(19))
                                .SubItems.Add(samRecord(26))
                                .SubItems.Add(samRecord(27))
                                .SubItems.Add(ShowAnyDate(samRecord(3)))

                                If samRecord(66) = "" Then
                                    Dim s584838And25 As String = samRecord(65)
                                    ' A T in samRecord(18) adds * to column 10, but only when
                                    ' payments are allowed.
                                    If samRecord(18) = "T" Then
                                        If bmMCAallowPayments Then s584838And25 &= "*"
                                    End If
                                    .SubItems.Add(s584838And25)

                                Else
                                    .SubItems.Add(samRecord(66))
                                End If

                            End With


                            ' The group comes from comparing samRecord(4) and samRecord(5). A
                            ' larger 4 means income (1, I). An equal or larger nonzero 5 means
                            ' expense (2, E); for example, 100 and 100 go to expense. Both zero
                            ' means neither (3, N), unless fees are treated as principal, which
                            ' makes the record income.
                            Dim iTempGroup As Integer = 3
                            Dim dTemp4 As Double = CDbl(samRecord(4))
                            Dim dTemp5 As Double = CDbl(samRecord(5))
                            If dTemp4 = 0 And dTemp5 = 0 Then
                                iTempGroup = 3
                                sWhichGee = "N"
                                If bmFASBLoanFeesAreInsteadPrincipal Then
                                    iTempGroup = 1
                                    sWhichGee = "I"
                                End If
                            ElseIf dTemp4 > dTemp5 Then
                                iTempGroup = 1
                                sWhichGee = "I"
                            Else
                                iTempGroup = 2
                                sWhichGee = "E"
                            End If

                            vRowFiller.SubItems.Add(sWhichGee)
                            ' Column 12 joins samRecord(54), then samRecord(53) when it is not
                            ' blank, then samRecord(70), with no separator between them.
                            Dim s50444 As String = samRecord(54)
                            If Not Trim(samRecord(53)) = "" Then s50444 &= samRecord(53)
                            s50444 &= (samRecord(70))
                            vRowFiller.SubItems.Add(s50444)

                            vRowFiller.SubItems.Add("") 'PAD ITEM

                            Dim dAccumBalance As Double = CDbl(samRecord(38))
                            If dAccumBalance <> 0 Then
                                If samRecord(6) = "I" Then
                                    dTotalAdjustmentsIncome += dAccumBalance
                                End If

                                If samRecord(6) = "E" Then
                                    dTotalAdjustmentsExpense += dAccumBalance
                                End If
                            End If

                            ' Rows are listed unless totals-only mode is on; in that mode only the
                            ' first record to reach this point is listed. iRowsListed counts every
                            ' record that gets here, so the totals still include all of them.
                            If bDoTotalsOnly = False Or iRowsListed = 0 Then
                                If bDoTotalsOnly Then
                                    vRowFiller.SubItems(0).Text = "SubTotals Only:  First record is shown as a sample"
                                End If

                                If bReverseThisIncomeSignForInteresting = False Then
                                    vRowFiller = ModListView.pfunLVBlue(vRowFiller, 7, "3", False)
                                Else
                                    vRowFiller = ModListView.pfunLVBlue(vRowFiller, 7, "5", False)
                                End If

                                ' The current face value cell is highlighted and counted only for
                                ' listed rows. In totals-only mode, at most one deal can add to
                                ' iCountDeclineServicing.
                                If bmMCAallowPayments Then
                                    If bImportFeeWasTouched Then
                                        vRowFiller.SubItems(6).BackColor = ModColorST5
                                        iCountDeclineServicing += 1
                                    End If
                                End If

                                ModListView.modLVAdd(ListView1, vRowFiller)
                                alindex.Add(CStr(i))
                            End If
                            iRowsListed += 1

                            ' The last record gets one more psubMultipleFeeIDTotals call after its
                            ' own row is added, so the final ID also gets its totals.
                            If bmVALREREL10CreateMultipleRecordsForMultipleFees AndAlso Not bDoTotalsOnly AndAlso i = almRecords.Count - 1 Then
                                psubMultipleFeeIDTotals(samRecord(30))
                            End If

                            If samRecord(66) <> " then" Then

                                Try

                                    ' Summing rate times face value together with face value lets
                                    ' a later division give a face-value-weighted rate. For
                                    ' example, rates 10 and 20 on face values 100 and 300 give
                                    ' (1,000 + 6,000) / 400 = 17.5. A non-numeric field skips the
                                    ' remaining additions for this record only.
                                    dGroupTotalExtensions(iTempGroup, 1) += CDbl(samRecord(16)) * CDbl(samRecord(19))
                                    dGroupTotalExtensions(iTempGroup, 2) += CDbl(samRecord(1)) * CDbl(samRecord(19))
                                    dGroupTotalExtensions(iTempGroup, 3) += CDbl(samRecord(19))

                                    dWorksheetTotalExtensions(iTempGroup, 1) += CDbl(samRecord(16)) * CDbl(samRecord(19))
                                    dWorksheetTotalExtensions(iTempGroup, 2) += CDbl(samRecord(1)) * CDbl(samRecord(19))
                                    dWorksheetTotalExtensions(iTempGroup, 3) += CDbl(samRecord(19))

                                    dFileTotalExtensions(iTempGroup, 1) += CDbl(samRecord(16)) * CDbl(samRecord(19))
                                    dFileTotalExtensions(iTempGroup, 2) += CDbl(samRecord(1)) * CDbl(samRecord(19))
                                    dFileTotalExtensions(iTempGroup, 3) += CDbl(samRecord(19))

                                Catch
                                End Try
                            End If


                            ' Slots 1 and 3 to 6 are read back from the row's subitems i2 + 2,
                            ' which are 3, 5, 6, 7 and 8. Slot 2 uses samRecord(24) itself, not
                            ' subitem 4, which holds the modbrackets text. A subitem that does not
                            ' convert sends the record to the per-record handler.
                            dFileTotals(iTempGroup, 0) += 1
                            For i2 = 1 To 6
                                If i2 = 2 Then
                                    dFileTotals(iTempGroup, i2) += CDbl(samRecord(24))
                                Else
                                    If i2 = 1 Then
                                        dFileTotals(iTempGroup, i2) += CDbl(vRowFiller.SubItems(i2 + 2).Text)
                                    Else
                                        dFileTotals(iTempGroup, i2) += CDbl(vRowFiller.SubItems(i2 + 2).Text)
                                    End If
                                End If
                            Next
                            dFileTotals(iTempGroup, 7) += CDbl(samRecord(38))

                            ' dFileTotalsCount repeats the same additions, but only for freeze
                            ' records, which have a samRecord(66) entry.
                            If samRecord(66) <> "" Then
                                dFileTotalsCount(iTempGroup, 0) += 1
                                For i2 = 1 To 6
                                    If i2 = 2 Then
                                        dFileTotalsCount(iTempGroup, i2) += CDbl(samRecord(24))
                                    Else
                                        If i2 = 1 Then
                                            dFileTotalsCount(iTempGroup, i2) += CDbl(vRowFiller.SubItems(i2 + 2).Text)
                                        Else
                                            dFileTotalsCount(iTempGroup, i2) += CDbl(vRowFiller.SubItems(i2 + 2).Text)
                                        End If
                                    End If
                                Next
                                dFileTotalsCount(iTempGroup, 7) += CDbl(samRecord(38))
                            End If


                            ' dWorksheetTotals and dGroupTotals use the same slot layout as
                            ' dFileTotals and receive the same values, without the adjustments
                            ' slot.
                            dWorksheetTotals(iTempGroup, 0) += 1
                            For i2 = 1 To 6
                                If i2 = 2 Then
                                    dWorksheetTotals(iTempGroup, i2) += CDbl(samRecord(24))
                                Else
                                    If i2 = 1 Then
                                        dWorksheetTotals(iTempGroup, i2) += CDbl(vRowFiller.SubItems(i2 + 2).Text)
                                    Else
                                        dWorksheetTotals(iTempGroup, i2) += CDbl(vRowFiller.SubItems(i2 + 2).Text)
                                    End If
                                End If
                            Next

                            dGroupTotals(iTempGroup, 0) += 1
                            For i2 = 1 To 6
                                If i2 = 2 Then
                                    dGroupTotals(iTempGroup, i2) += CDbl(samRecord(24))
                                Else
                                    If i2 = 1 Then
                                        dGroupTotals(iTempGroup, i2) += CDbl(vRowFiller.SubItems(i2 + 2).Text)
                                    Else
                                        dGroupTotals(iTempGroup, i2) += CDbl(vRowFiller.SubItems(i2 + 2).Text)
                                    End If
                                End If
                            Next

                            ' Reached only when every step of the record succeeded. This count
                            ' decides whether the status summary and the column retitling run.
                            iCountRecordsImported += 1

                        Catch ex As Exception
                            strTemp = ex.ToString
                        End Try

                    Next

                    ' Closes the last group with the name chosen at the last record. When the
                    ' group name never changed, no group total is shown here.
                    If bNewGroupName Then
                        psubDisplayGroupTotals(sNewGroupName)
                    End If
                    modLVDone(ListView1)



                    ' A cancel during the loop skips every summary row and writes Process was
                    ' canceled to the status text.
                    If bmCancelPBar = False Then
                        If almRecords.Count > 0 Then


                            Dim iFileTotal As Integer
                            Dim dFileTotalAmounts As Double
                            iFileTotal = 0

                            iAmImportErrorCount = 0
                            dFileTotalAmounts = 0
                            ' One row per group that has records. Group 0 never has any, so at
                            ' most the income, expense and neither rows appear, in that order.
                            For i2 = 0 To 3

                                Dim vSpecialColumn4 As Double
                                vSpecialColumn4 = dFileTotals(i2, 2)

                                Dim sFileTotalLabel As String = "None"
                                Dim sFileTotalWhichGee As String = "N"

                                Select Case i2
                                    Case 0
                                        sFileTotalLabel = "None"
                                    Case 1
                                        sFileTotalLabel = sIncome
                                        ' The letter column takes the second character of sPD for
                                        ' income and the first for expense. Group 3 keeps N.
                                        sFileTotalWhichGee = sPD.Substring(1, 1)
                                        If bGroupIsNew = True Or bNewGroupName = True Then
                                            sFileTotalLabel &= ": File Totals"
                                        End If

                                    Case 2
                                        sFileTotalLabel = sExpense
                                        sFileTotalWhichGee = sPD.Substring(0, 1)
                                        If bGroupIsNew = True Or bNewGroupName = True Then
                                            sFileTotalLabel &= ": File Totals"
                                        End If
                                    Case 3
                                End Select

                                If dFileTotals(i2, 0) > 0 Then

                                    iFileTotal += 1

                                    Dim sRowColumn8 As String = ""
                                    If dFileTotalExtensions(i2, 1) <> 0 And dFileTotalExtensions(i2, 3) <> 0 Then
                                        Try
                                            sRowColumn8 = Format(dFileTotalExtensions(i2, 1) / dFileTotalExtensions(i2, 3), "#0.00000")
                                        Catch
                                            sRowColumn8 = "" ' the division failed
                                        End Try
                                    End If
                                    Dim sAdditionalCaption As String = ""

                                    ' The label reads File totals: followed by the group label,
                                    ' three spaces and a formatted count, such as Count: 1,234.
                                    ' The group label ends with : File Totals when a group change
                                    ' was seen.
                                    Dim sLabel As String = "File totals: " & sFileTotalLabel & "   " & "Count: " & Format(dFileTotals(i2, 0), "#,##0")
                                    vRowFiller = ModListView.pfunLVNewWHITEFiller(sLabel)

                                    vRowFiller.BackColor = ModColorST3
                                    With vRowFiller
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(Format(dFileTotals(i2, 1), "#,##0.00"))
                                        ' dFileTotalAmounts sums the column 3 totals of the
                                        ' printed groups. It decides whether the conversion rows
                                        ' appear and is shown in them.
                                        dFileTotalAmounts += dFileTotals(i2, 1)

                                        .SubItems.Add(modbrackets(vSpecialColumn4))
                                        .SubItems.Add(Format(dFileTotals(i2, 3), "#,##0.00"))
                                        .SubItems.Add(Format(dFileTotals(i2, 4), "#,##0.00"))

                                        .SubItems.Add(Format(dFileTotals(i2, 5), "#,##0.00"))
                                        If i2 = 1 Then
                                            ' The balance column totals of the income and expense
                                            ' rows become the deferral totals kept after this
                                            ' method.
                                            dTotalDeferralIncome = dFileTotals(i2, 5)
                                        End If

                                        If i2 = 2 Then
                                            dTotalDeferralExpense = dFileTotals(i2, 5)
                                        End If

                                        .SubItems.Add(Format(dFileTotals(i2, 6), "#,##0.00"))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(sFileTotalWhichGee)
                                        .SubItems.Add("")
                                        .SubItems.Add("")

                                    End With

                                    If i2 = 1 Or i2 = 2 Or i2 = 3 Then
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(vRowFiller, 7, "3", False))
                                        alindex.Add("No")
                                    Else
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                                        alindex.Add("No")
                                    End If

                                    ' Each total row is also serialized into sScheduleTotalLines:
                                    ' its label, then every subitem preceded by cmChar, with smdot
                                    ' between rows. iAmScheduleTotalLines counts the serialized
                                    ' rows.
                                    If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                    sScheduleTotalLines &= vRowFiller.SubItems(0).Text
                                    iAmScheduleTotalLines += 1

                                    For i3 As Integer = 1 To vRowFiller.SubItems.Count - 1
                                        sScheduleTotalLines &= cmChar & vRowFiller.SubItems(i3).Text
                                    Next

                                End If
                            Next


                            ' Conversion rows appear only when a conversion file is in use and the
                            ' column 3 total is nonzero. dTemp is the fee's conversion deferral
                            ' minus its conversion balance. For example, 5,000 and 1,200 give
                            ' 3,800, and the row shows 5,000.00 minus 3,800.00 = 1,200.00 as
                            ' recognition before conversion.
                            If bmusc584ConversionFileInUse AndAlso dFileTotalAmounts <> 0 Then
                                Dim dTemp As Double = (dmusc584ConversionDeferrals(imVALREREL584FeeToImport) - dmusc584ConversionBalances(imVALREREL584FeeToImport))

                                vRowFiller = ModListView.pfunLVNewWHITEFiller("Original " & ListView1.Columns(3).Text & " for Conversion records: " & Format(dmusc584ConversionDeferrals(imVALREREL584FeeToImport), "#,##0.00") & " minus Conversion " & ListView1.Columns(3).Text & ": " & Format(dTemp, "#,##0.00") & " = Recognition Prior to Conversion: " & Format(dmusc584ConversionBalances(imVALREREL584FeeToImport), "#,##0.00"))

                                ' Thirteen empty subitems give the row a cell in every remaining
                                ' column, so the text stays in column 0 with blank cells after it.
                                With vRowFiller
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
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)


                                ' Adds the fee's conversion balance back to the imported column 3
                                ' total, then shows it subtracted again. For example, an imported
                                ' total of 10,000 and a balance of 1,200 show 11,200.00 minus
                                ' 1,200.00 = 10,000.00.
                                vRowFiller = ModListView.pfunLVNewWHITEFiller("Imported Original " & ListView1.Columns(3).Text & ": " & Format(dFileTotalAmounts + dmusc584ConversionBalances(imVALREREL584FeeToImport), "#,##0.00") & " minus Conversion Recognition: " & Format(dmusc584ConversionBalances(imVALREREL584FeeToImport), "#,##0.00") & " = " & Format(dFileTotalAmounts, "#,##0.00"))
                                With vRowFiller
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
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)

                                Dim dTemp3 As Double = (dmusc584GrossOriginalFaceValue + dmusc584ConversionBalances(0)) - dmusc584ConversionBalances(0)
                                ' This row and the next use slot 0 of the conversion balance and
                                ' face value arrays, not the slot of the fee being imported.
                                vRowFiller = ModListView.pfunLVNewWHITEFiller("Imported Original Face Value: " & Format(dmusc584GrossOriginalFaceValue + dmusc584ConversionBalances(0), "#,##0.00") & " minus Reduction to Conversion Face Value: " & Format(dmusc584ConversionBalances(0), "#,##0.00") & " = " & Format(dTemp3, "#,##0.00"))
                                With vRowFiller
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
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)

                                vRowFiller = ModListView.pfunLVNewWHITEFiller("Conversion File Face Values: " & Format(ModVALREREL584.dmusc584ConversionFaceValues(0), "#,##0.00"))
                                With vRowFiller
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
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                            End If


                            ' With payments allowed, the net payments total from the payments file
                            ' gets its own row before the current face value row.
                            If bmMCAallowPayments Then

                                vRowFiller = ModListView.pfunLVNewWHITEFiller("Total Imported Net Payments: " & Format(dmusc584PaymentsFileTotal, "#,##0.00"))
                                With vRowFiller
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
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                            End If

                            ' The current face value total, built from samRecord(46) and the
                            ' imported face values, goes in column 6. The label counts listed
                            ' deals whose imported face value differed; for example, 1 gives 1
                            ' Deal and 3 gives 3 Deals. Any such deal highlights cells 0 and 6.
                            If bmMCAallowPayments Then
                                Dim s584830 As String = "Total Imported Current Face Values"
                                If iCountDeclineServicing > 0 Then
                                    Dim s584829 As String = ""
                                    If iCountDeclineServicing > 1 Then s584829 = "s"
                                    s584830 &= ": " & iCountDeclineServicing & " Deal" & s584829 & " not equal to Payment Reductions"
                                End If
                                vRowFiller = ModListView.pfunLVNewWHITEFiller(s584830)
                                With vRowFiller
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add(Format(dExtensionCurrentBalance, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With

                                If iCountDeclineServicing > 0 Then
                                    vRowFiller.UseItemStyleForSubItems = False
                                    vRowFiller.SubItems(0).BackColor = ModColorST5
                                    vRowFiller.SubItems(6).BackColor = ModColorST5
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                                Else
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                                End If
                            End If


                            ' The combined row appears only when more than one group printed and
                            ' fees are not treated as principal. Groups 2 and 3 are added into
                            ' group 1's extensions in place, so after this group 1 holds the
                            ' combined sums.
                            If iFileTotal > 1 AndAlso bmFASBLoanFeesAreInsteadPrincipal = False Then
                                dFileTotalExtensions(1, 1) += dFileTotalExtensions(2, 1) + dFileTotalExtensions(3, 1)
                                dFileTotalExtensions(1, 2) += dFileTotalExtensions(2, 2) + dFileTotalExtensions(3, 2)
                                dFileTotalExtensions(1, 3) += dFileTotalExtensions(2, 3) + dFileTotalExtensions(3, 3)

                                Dim sRowColumn8 As String = ""
                                If dFileTotalExtensions(1, 1) <> 0 And dFileTotalExtensions(1, 3) <> 0 Then
                                    Try
                                        sRowColumn8 = Format(dFileTotalExtensions(1, 1) / dFileTotalExtensions(1, 3), "#0.00000")
                                    Catch
                                        sRowColumn8 = "" ' the division failed
                                    End Try
                                End If
                                Dim sAdditionalCaption As String = ""

                                If dFileTotalExtensions(1, 2) <> 0 And dFileTotalExtensions(1, 3) <> 0 Then
                                    Try
                                        sAdditionalCaption = ""
                                    Catch
                                        sAdditionalCaption = ""
                                    End Try
                                End If
                                dAdjustedIncome = dFileTotals(1, 2) + dFileTotals(2, 2)
                                sWhichGee = ""
                                Dim sFileTotalLabel As String = ": All"
                                ' The count and most columns add groups 1 to 3, but the monthly
                                ' recognition column adds only income and expense. This row is
                                ' styled with argument 6 rather than 7.
                                Dim sLabel As String = "File totals" & sFileTotalLabel & "   " & "Count: " & Format(dFileTotals(1, 0) + dFileTotals(2, 0) + dFileTotals(3, 0), "#,##0")
                                vRowFiller = ModListView.pfunLVNewWHITEFiller(sLabel)
                                vRowFiller.BackColor = ModColorST3
                                With vRowFiller
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add(Format(dFileTotals(1, 1) + dFileTotals(2, 1) + dFileTotals(3, 1), "#,##0.00"))
                                    .SubItems.Add(modbrackets(dFileTotals(1, 2) + dFileTotals(2, 2)))
                                    .SubItems.Add(Format(dFileTotals(1, 3) + dFileTotals(2, 3) + dFileTotals(3, 3), "#,##0.00"))
                                    .SubItems.Add(Format(dFileTotals(1, 4) + dFileTotals(2, 4) + dFileTotals(3, 4), "#,##0.00"))
                                    .SubItems.Add(Format(dFileTotals(1, 5) + dFileTotals(2, 5) + dFileTotals(3, 5), "#,##0.00"))
                                    .SubItems.Add(Format(dFileTotals(1, 6) + dFileTotals(2, 6) + dFileTotals(3, 6), "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With

                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(vRowFiller, 6, "3", False))
                                alindex.Add("No")

                                If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                sScheduleTotalLines &= vRowFiller.SubItems(0).Text
                                iAmScheduleTotalLines += 1

                                For i3 As Integer = 1 To vRowFiller.SubItems.Count - 1
                                    sScheduleTotalLines &= cmChar & vRowFiller.SubItems(i3).Text
                                Next

                            End If

                            Dim dAdjustmentsTotalAddKeeper As Double = 0
                            ' Adjustment rows appear when any group has a nonzero samRecord(38)
                            ' total. dAdjustmentsTotalAddKeeper is their sum over groups 1 to 3.
                            If dFileTotals(1, 7) <> 0 Or dFileTotals(2, 7) <> 0 Or dFileTotals(3, 7) <> 0 Then

                                dAdjustmentsTotalAddKeeper = dFileTotals(1, 7) + dFileTotals(2, 7) + dFileTotals(3, 7)

                                If dTotalAdjustmentsIncome <> 0 Then
                                    vRowFiller = ModListView.pfunLVNewWHITEFiller("Plus column " & Chr(34) & "Adjustments" & Chr(34) & " to prior period Income")
                                    With vRowFiller
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(Format(dTotalAdjustmentsIncome, "#,##0.00"))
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
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)

                                    ' The income journal voucher is the income group's monthly
                                    ' total plus the income-coded adjustments; for example, 2,000
                                    ' and 150 give 2,150.00. The group comes from samRecord(4) and
                                    ' samRecord(5), while the adjustments come from samRecord(6).
                                    vRowFiller = ModListView.pfunLVNewWHITEFiller("Journal Voucher for Income")
                                    With vRowFiller
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(Format(dFileTotals(1, 2) + dTotalAdjustmentsIncome, "#,##0.00"))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(" ")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                                End If
                                If dTotalAdjustmentsExpense <> 0 Then
                                    vRowFiller = ModListView.pfunLVNewWHITEFiller("Plus column " & Chr(34) & "Adjustments" & Chr(34) & " to prior period Expense")
                                    With vRowFiller
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(Format(dTotalAdjustmentsExpense, "#,##0.00"))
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
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)

                                    ' The expense journal voucher is built the same way from the
                                    ' expense group's monthly total and the expense-coded
                                    ' adjustments; for example, 900 and -40 give 860.00.
                                    vRowFiller = ModListView.pfunLVNewWHITEFiller("Journal Voucher for Expense")
                                    With vRowFiller
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(Format(dFileTotals(2, 2) + dTotalAdjustmentsExpense, "#,##0.00"))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(" ")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                                End If

                                If dTotalAdjustmentsExpense <> 0 And dTotalAdjustmentsIncome <> 0 Then
                                    Dim dTotalPriorFailedPeriod As Double = dFileTotals(1, 2) + dFileTotals(2, 2) + dFileTotals(3, 2) + dAdjustmentsTotalAddKeeper
                                    vRowFiller = ModListView.pfunLVNewWHITEFiller("Journal voucher total debits and credits")

                                    With vRowFiller
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(Format(dTotalPriorFailedPeriod, "#,##0.00"))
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

                                End If
                                vRowFiller = ModListView.pfunLVNewWHITEFiller("(click " & Chr(34) & "Reports F8" & Chr(34) & " icon to view Journal Voucher)")
                                With vRowFiller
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
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With

                            End If

                            If iFileTotal > 99999999 Then
                                If dFourFeesBookValue(3) <> 0 And dFourFeesBookValue(4) <> 0 Then
                                    Try

                                        Dim s584841 As String = "Income Totals - Expense Totals"
                                        If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                                            s584841 &= " for " & Format(iAmIndividualLoansCount, "#0") & " individual records"
                                        End If
                                        vRowFiller = ModListView.pfunLVNewWHITEFiller(s584841)

                                        With vRowFiller
                                            .SubItems.Add(ListView1.Items(ListView1.Items.Count - 1).SubItems(1).Text)
                                            .SubItems.Add("")
                                            .SubItems.Add(modbrackets(dFileTotals(1, 1) - dFileTotals(2, 1) - dFileTotals(3, 1)))

                                            Dim dTotal3 As Double = Math.Abs(dFileTotals(1, 3) - dFileTotals(2, 3) - dFileTotals(3, 3))

                                            .SubItems.Add(modbrackets(dTotal3))
                                            .SubItems.Add(Format(dFourFeesBookValue(3), "#,##0.00"))
                                            .SubItems.Add(Format(dFourFeesBookValue(4), "#,##0.00"))
                                            .SubItems.Add(Format(dFourFeesBookValue(4) - dFourFeesBookValue(3), "#,##0.00"))
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                        End With

                                        vRowFiller.UseItemStyleForSubItems = False
                                        For idx As Integer = 0 To 12 - 1
                                            vRowFiller.SubItems(idx).BackColor = FormTestColors.LblClassicGrayLighter.BackColor
                                        Next
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(vRowFiller, 0, "3", True))
                                        alindex.Add("No")

                                        If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                        sScheduleTotalLines &= vRowFiller.SubItems(0).Text
                                        iAmScheduleTotalLines += 1

                                        For i3 As Integer = 1 To vRowFiller.SubItems.Count - 1
                                            sScheduleTotalLines &= cmChar & vRowFiller.SubItems(i3).Text
                                        Next
                                    Catch ex As Exception
                                        strTemp = ex.ToString
                                    End Try
                                End If
                            End If

                            vRowFiller = ModListView.pfunLVNewWHITEFiller("Monthly Recognition for " & modFunGetAlphaFullMonth(sCalcDate) & ", " & sCalcDate.Substring(6, 4))
                            With vRowFiller
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add(Format(dMerchantMonthlyRecognition, "#,##0.00"))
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

                            vRowFiller = ModListView.pfunLVNewWHITEFiller("Year To Date Recognition for " & sCalcDate.Substring(6, 4))
                            With vRowFiller
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add(Format(dMerchantYearlyRecognition, "#,##0.00"))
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

                            ' The year-to-date recognition row is added only when
                            ' smVALREREL310CustomCode, trimmed and upper-cased, matches one of the
                            ' two codes listed.
                            Select Case Trim(UCase(smVALREREL310CustomCode))
                                Case "BELLAFEN", "VELVELOR20230516"
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(vRowFiller, 4, "4", False))
                            End Select

                            Dim iMerchantRow As Integer = 0
                            Dim sT239Label As String = ""
                            ' The merchant rows need both yearly income and yearly expense above
                            ' zero. Rows 1 and 3 fall into empty cases, so only rows 2, 4, 5 and 6
                            ' can be added, and only for the same two custom codes. For example,
                            ' yearly income 8,000 and expense 3,000 give a net year-to-date row of
                            ' 5,000.00.
                            If dMerchantYearlyIncome > 0 And dMerchantYearlyExpense > 0 Then

                                iMerchantRow = 1

                                Do While iMerchantRow <= 6

                                    sT239Label = ""
                                    Dim dT239Value As Double = 0


                                    Select Case iMerchantRow

                                        Case 1
                                            sT239Label = "Monthly Income for " & modFunGetAlphaFullMonth(sCalcDate) & ", " & sCalcDate.Substring(6, 4)
                                            dT239Value = dMerchantMonthlyIncome
                                        Case 2
                                            sT239Label = "Year To Date Income for " & sCalcDate.Substring(6, 4)
                                            dT239Value = dMerchantYearlyIncome
                                        Case 3
                                            sT239Label = "Monthly Expense for " & modFunGetAlphaFullMonth(sCalcDate) & ", " & sCalcDate.Substring(6, 4)
                                            dT239Value = dMerchantMonthlyExpense
                                        Case 4
                                            sT239Label = "Year To Date Expense for " & sCalcDate.Substring(6, 4)
                                            dT239Value = dMerchantYearlyExpense
                                        Case 5
                                            sT239Label = "NET Monthly Income for " & modFunGetAlphaFullMonth(sCalcDate) & ", " & sCalcDate.Substring(6, 4)
                                            dT239Value = dMerchantMonthlyIncome - dMerchantMonthlyExpense
                                        Case 6
                                            sT239Label = "NET Year to Date Income for " & modFunGetAlphaFullMonth(sCalcDate) & ", " & sCalcDate.Substring(6, 4)
                                            dT239Value = dMerchantYearlyIncome - dMerchantYearlyExpense
                                    End Select

                                    vRowFiller = ModListView.pfunLVNewWHITEFiller(sT239Label)
                                    With vRowFiller
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(Format(dT239Value, "#,##0.00"))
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

                                    Select Case iMerchantRow

                                        Case 1
                                        Case 3

                                        Case Else
                                            Select Case Trim(UCase(smVALREREL310CustomCode))
                                                Case "BELLAFEN", "VELVELOR20230516"
                                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(vRowFiller, 4, "4", False))
                                            End Select

                                    End Select

                                    iMerchantRow += 1
                                Loop
                            End If

                            ' The non-freeze count is all records minus freeze records; for
                            ' example, 10 and 3 give 7. Each amount is the all-group file total
                            ' minus the matching freeze sum.
                            If dFreeze(0) > 0 Then
                                vRowFiller = ModListView.pfunLVNewWHITEFiller("Total Freeze Records: " & Format(dFreeze(0), "#,##0"))

                                With vRowFiller
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add(modbrackets(dFreeze(1)))
                                    .SubItems.Add(Format(dFreeze(2), "#,##0.00"))
                                    .SubItems.Add(Format(dFreeze(3), "#,##0.00"))
                                    .SubItems.Add(Format(dFreeze(4), "#,##0.00"))
                                    .SubItems.Add(Format(dFreeze(5), "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                                alindex.Add("No")

                                Dim dNonFreezeIncome As Double = dFileTotals(1, 2) + dFileTotals(2, 2) + dFileTotals(3, 2)
                                vRowFiller = ModListView.pfunLVNewWHITEFiller("Total Non-Freeze Records: " & Format(dFileTotals(1, 0) + dFileTotals(2, 0) + dFileTotals(3, 0) - dFreeze(0), "#,##0"))
                                With vRowFiller
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add(Format(dNonFreezeIncome - dFreeze(1), "#,###.00"))
                                    .SubItems.Add(Format(dFileTotals(1, 3) + dFileTotals(2, 3) + dFileTotals(3, 3) - dFreeze(2), "#,###.00"))
                                    .SubItems.Add(Format(dFileTotals(1, 4) + dFileTotals(2, 4) + dFileTotals(3, 4) - dFreeze(3), "#,###.00"))
                                    .SubItems.Add(Format(dFileTotals(1, 5) + dFileTotals(2, 5) + dFileTotals(3, 5) - dFreeze(4), "#,###.00"))

                                    .SubItems.Add(Format(dFileTotals(1, 6) + dFileTotals(2, 6) + dFileTotals(3, 6) - dFreeze(5), "#,###.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                                alindex.Add("No")
                            End If

                            ' The missing-deal total is zeroed on every run but summed only for
                            ' monthly income runs. Entries that fail to convert are skipped. Once
                            ' listed, both prior-month lists are replaced with empty ones, so
                            ' those deals are listed only once.
                            ModVALREREL584.dmMissingIdTotalDeferral = 0
                            If bDOINGMONTHLYINCOME Then
                                For i2 = 0 To alVALREREL584PriorMonthMissingID.Count - 1
                                    Try
                                        ModVALREREL584.dmMissingIdTotalDeferral += CDbl(alVALREREL584PriorMonthMissingDeferral(i2))
                                    Catch ex As Exception

                                    End Try
                                Next

                                If alVALREREL584PriorMonthMissingID.Count > 0 Then
                                    vRowFiller = ModListView.pfunLVNewWHITEFiller("NOTE: " & Format(alVALREREL584PriorMonthMissingID.Count, "#0") & " Deals with Deferral balances last month")
                                    With vRowFiller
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
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With

                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                                    alindex.Add("No")

                                    vRowFiller = ModListView.pfunLVNewWHITEFiller("of " & Format(ModVALREREL584.dmMissingIdTotalDeferral, "#,##0.00") & " which are missing from current file.")
                                    With vRowFiller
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
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With

                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                                    alindex.Add("No")

                                    For i2 = 0 To alVALREREL584PriorMonthMissingID.Count - 1


                                        vRowFiller = ModListView.pfunLVNewWHITEFiller(alVALREREL584PriorMonthMissingID(i2))
                                        With vRowFiller
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            ' The prior-month deferral goes in column 7, the
                                            ' balance column, as text.
                                            .SubItems.Add(CStr(alVALREREL584PriorMonthMissingDeferral(i2)))
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                        End With

                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                                        alindex.Add("No")

                                    Next
                                    ModFASBUSCLoans584.alVALREREL584PriorMonthMissingID = New ArrayList
                                    ModFASBUSCLoans584.alVALREREL584PriorMonthMissingDeferral = New ArrayList
                                End If

                            End If

                            Dim iSpecialFeesForScheduleCalculation As Integer = 0
                            Dim sGrossHeading As String = ""
                            Dim dGrossAmount As Double = 0
                            ' Only cases 3 and 4 set a heading, and only when their gross amount
                            ' is nonzero, so the face value amounts never produce a row. Both
                            ' gross rows are labeled Gross Deferral and put the amount in column
                            ' 3.
                            For iSpecialFeesForScheduleCalculation = 1 To 4
                                sGrossHeading = ""
                                Select Case iSpecialFeesForScheduleCalculation
                                    Case 1
                                        sGrossHeading = ""
                                        dGrossAmount = dmusc584GrossOriginalFaceValue
                                    Case 2
                                        sGrossHeading = ""
                                        dGrossAmount = dmusc584GrossCurrentFaceValue
                                    Case 3
                                        If dmusc584GrossOriginalIncome <> 0 Then
                                            sGrossHeading = "Gross " & "Deferral"
                                            dGrossAmount = dmusc584GrossOriginalIncome

                                        End If

                                    Case 4
                                        If dmusc584GrossOriginalExpense <> 0 Then
                                            sGrossHeading = "Gross " & "Deferral"
                                            dGrossAmount = dmusc584GrossOriginalExpense
                                        End If
                                End Select

                                If sGrossHeading = "" Then
                                Else

                                    Select Case iSpecialFeesForScheduleCalculation
                                        Case 1, 2, 3, 4

                                            vRowFiller = ModListView.pfunLVNewWHITEFiller(sGrossHeading)
                                            With vRowFiller
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add(Format(dGrossAmount, "#,##0.00"))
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
                                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                                            alindex.Add("No")
                                    End Select

                                End If
                            Next

                            iAmImportErrorCount = 0
                            If 1 = 0 Then
                                For i2 = 0 To 3
                                    Dim vSpecialColumn4 As Double
                                    vSpecialColumn4 = dFileTotalsCount(i2, 2)

                                    Dim sRowLabel As String = "None"
                                    Dim sRowWhichGee As String = "N"

                                    Select Case i2
                                        Case 0
                                            sRowLabel = "None"
                                        Case 1
                                            sRowLabel = sIncome
                                            sRowWhichGee = sPD.Substring(1, 1)
                                            If bGroupIsNew = True Or bNewGroupName = True Then
                                                sRowLabel &= ": Stop Schedule Totals"
                                            End If

                                        Case 2
                                            If vSpecialColumn4 <> 0 Then
                                                vSpecialColumn4 = (vSpecialColumn4 * -1)
                                            End If

                                            sRowLabel = sExpense
                                            sRowWhichGee = sPD.Substring(0, 1)
                                            If bGroupIsNew = True Or bNewGroupName = True Then
                                                sRowLabel &= ": Stop Schedule Totals"
                                            End If
                                        Case 3
                                    End Select


                                    If dFileTotalsCount(i2, 0) > 0 Then

                                        iFileTotal += 1

                                        Dim sRowColumn8 As String = ""
                                        Dim sAdditionalCaption As String = ""

                                        Dim sLabel2 As String = "Stop Schedule records: " & sRowLabel & "   " & "Count: " & Format(dFileTotalsCount(i2, 0), "#,##0")
                                        If sRowColumn8 <> "" Or sAdditionalCaption <> "" Then
                                            sLabel2 &= "   Rates are $Weighted"
                                        End If

                                        vRowFiller = ModListView.pfunLVNewWHITEFiller(sLabel2)

                                        vRowFiller.BackColor = ModColorST3
                                        With vRowFiller
                                            .SubItems.Add(sRowColumn8)
                                            .SubItems.Add("")
                                            .SubItems.Add(Format(dFileTotalsCount(i2, 1), "#,##0.00"))

                                            .SubItems.Add(Format(dFileTotalsCount(i2, 3), "#,##0.00"))
                                            .SubItems.Add(Format(dFileTotalsCount(i2, 4), "#,##0.00"))
                                            .SubItems.Add(Format(dFileTotalsCount(i2, 5), "#,##0.00"))

                                            .SubItems.Add(Format(dFileTotalsCount(i2, 6), "#,##0.00"))
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add(sRowWhichGee)
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                        End With

                                        If i2 = 1 Or i2 = 2 Or i2 = 3 Then
                                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(vRowFiller, 6, "3", False))
                                            alindex.Add("No")
                                        Else
                                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                                            alindex.Add("No")
                                        End If

                                        If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                        sScheduleTotalLines &= vRowFiller.SubItems(0).Text
                                        iAmScheduleTotalLines += 1

                                        For i3 As Integer = 1 To vRowFiller.SubItems.Count - 1
                                            sScheduleTotalLines &= cmChar & vRowFiller.SubItems(i3).Text
                                        Next

                                    End If
                                Next
                            End If

                            ' The status summary and the column retitling run only when at least
                            ' one record got through the per-record handler without error.
                            If iCountRecordsImported > 0 Then
                                For i2 = 0 To 3
                                    ' Sums the current face value slot of dFileTotals over all
                                    ' groups; group 0 adds nothing.
                                    dFileTotalDebtor += dFileTotals(i2, 4)
                                Next
                                sRTB2 &= "Total OK Count: " & Format(iCountRecordsImported, "#,##0") & smFeed
                                sRTB2 &= sWhichRecordsWereImported & smFeed

                                If bmFASBLoanFeesAreInsteadPrincipal = False Then
                                    sRTB2 &= "Current Face Value: " & Format(dFileTotalDebtor, "#,##0.00") & smFeed
                                End If

                                If iSecondPeriodMonths > 1 Then
                                    sRTB2 &= "Accumulated and Balances are " & Chr(34) & "as of" & Chr(34) & " ending month." & smFeed
                                End If
                                ' iMaturedEarly is counted in the loop from IDs ending in *, and
                                ' that count is what this line reports.
                                If iMaturedEarly > 0 Then
                                    sRTB2 &= "* = Set Up Reserves Date.  " & Chr(34) & "Loan ID*" & Chr(34) & " count: " & iMaturedEarly & smFeed
                                End If


                                ' A nonzero amount adds a red note about deals with negative face
                                ' value; the amount shown is
                                ' dmMerchantNegativeCurrentFaceValueAmount.
                                If dmMerchantNegativeCurrentFaceValueAmount <> 0 Then
                                    sRTB2 &= cmRed & "Note:" & smFeed
                                    sRTB2 &= "One or more Deals had Negative Face Value which the system changed to 0.00.  Total Negative Face Value amount = " & Format(dmMerchantNegativeCurrentFaceValueAmount, "#,##0.00") & "." & smFeed
                                End If
                                sRTB2 &= "Double click any row record to view its entire schedule." & smFeed
                                If imVALREREL584FeesToImportTotalCount > 1 Then

                                    sRTB2 &= "Click File Bar to Amortize a different deferral." & smFeed
                                End If
                                If bThereWereErrors Then

                                    sRTB2 &= cmRed & "Please note above error(s)." & smFeed
                                End If

                                ' Column 3's current title is the base for column 3 and for the
                                ' column 7 balance title; for example, a title X makes column 7
                                ' read X Balance.
                                Dim sEndingStat As String = ListView1.Columns(3).Text

                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = sEndingStat)
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(7).Text = sEndingStat & " Balance")
                                If bmVALREREL10ImportMultipleFees Then

                                    sRTB2 &= smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed

                                    ' When the column number is below 4, the suffixed title is
                                    ' replaced by the entry in smVALREREL10ColumnHeadersPTX one
                                    ' slot further on, plus the Excel letters when fees come
                                    ' from Excel. Column number 4 keeps "ALL", appended
                                    ' without a space. A failed lookup is swallowed and the
                                    ' suffixed title stays.
                                    Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                        Case 0
                                            sEndingStat &= " (D-E)"
                                        Case 1
                                            sEndingStat &= " (P-Q)"
                                        Case 2
                                            sEndingStat &= " (T-U)"
                                        Case 3
                                            sEndingStat &= " (X-Y)"
                                        Case 4
                                            sEndingStat &= "ALL"
                                    End Select
                                    Try
                                        If imVALREREL10ImportMultipleFeesColumnNumber < 4 Then
                                            sEndingStat = smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1)
                                            If bmVALREREL310ImportFeesFromExcel Then
                                                Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                                    Case 0
                                                        sEndingStat &= " (B-C)"
                                                    Case 1
                                                        sEndingStat &= " (F-G)"
                                                    Case 2
                                                        sEndingStat &= " (J-K)"
                                                    Case 3
                                                        sEndingStat &= " (N-O)"
                                                End Select
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = sEndingStat)
                                    ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(7).Text = sEndingStat & " Balance")

                                    ' The final title is also stored in
                                    ' smVALREREL10DeferralDescription.
                                    smVALREREL10DeferralDescription = sEndingStat
                                End If


                                ' One blank subitem per column after the first gives the row a
                                ' cell in every column. Only the first cell takes the error color,
                                ' because the item style is switched off.
                                If bThereWereErrors Then
                                    vRowFiller = ModListView.pfunLVNewWHITEFiller("Error(s) and/or Warning(s)")
                                    For i = 1 To ListView1.Columns.Count - 1
                                        vRowFiller.SubItems.Add(" ")
                                    Next
                                    vRowFiller.UseItemStyleForSubItems = False
                                    vRowFiller.SubItems(0).BackColor = FColors.LblError.BackColor

                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)

                                End If

                                If almRecords.Count > 99999999 Then
                                    Dim iAmDisplayErrorWarningMessages As Integer = 3
                                    If bSignsWereReversed Then
                                        iAmDisplayErrorWarningMessages = 9
                                    End If
                                    For i = 1 To iAmDisplayErrorWarningMessages
                                        Dim sWarning584CustomerUpdate As String = ""
                                        Select Case i
                                            Case 1
                                                sWarning584CustomerUpdate = "About monthly recognition in column " & ListView1.Columns(3).Text
                                            Case 2

                                                sWarning584CustomerUpdate = "     Income is normally a positive value."
                                            Case 3
                                                sWarning584CustomerUpdate = "     Expense is normally a negative (value)."
                                            Case 4
                                                sWarning584CustomerUpdate = iSignsWereReversed & modfunPlural(iSignsWereReversed, " record has", " records have") & " an OPPOSITE sign this month."
                                            Case 5
                                                sWarning584CustomerUpdate = "A Retrospective calculation is recapturing an amount"
                                            Case 6
                                                sWarning584CustomerUpdate = "greater than what this month's recognition was to have been."
                                            Case 7
                                                sWarning584CustomerUpdate = "In such a case, the Journal Voucher will reverse the sign."
                                            Case 8
                                                sWarning584CustomerUpdate = "     A negative credit will be posted as a debit."
                                            Case 9
                                                sWarning584CustomerUpdate = "     A positive debit will be posted as a credit."
                                            Case Else
                                                sWarning584CustomerUpdate = ""
                                        End Select
                                        vRowFiller = ModListView.pfunLVNewWHITEFiller(sWarning584CustomerUpdate)
                                        With vRowFiller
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
                                            .SubItems.Add("")
                                        End With
                                        iAmScheduleTotalLines += 1

                                        If i = 4 Then
                                            vRowFiller.UseItemStyleForSubItems = False
                                            vRowFiller.SubItems(0).BackColor = ModColorST5
                                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                                        Else
                                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, vRowFiller)
                                        End If
                                        alindex.Add("No")

                                    Next

                                End If
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                                    Label1.Visible = True
                                    Label1.BringToFront()
                                    Label1.Refresh()
                                End Sub)

                            End If

                            ' The menus are enabled whenever the fill was not canceled and
                            ' almRecords has records, even if every record failed in the
                            ' per-record handler.
                            ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                                mMenuF2.Enabled = True
                                mMenuF3.Enabled = True
                                menuFileCopy.Enabled = mMenuF3.Enabled
                            End Sub)
                        Else
                            sRTB2 &= "No records detected." & smFeed
                        End If
                    Else
                        ' A cancel during the loop still reaches the final progress bar step and
                        ' the RTB2 update below.
                        sRTB2 &= "Process was canceled." & smFeed
                    End If
                    ' Moves the bar one step past the row count captured before the stream call.
                    qsubPBar(i583 + 1, 0, " ")

                Else

                    sRTB2 &= "No records were imported." & smFeed

                End If
            Else
                ' A cancel raised before the listing replaces the whole status text, dropping the
                ' file names and errors gathered above.
                sRTB2 = "Canceled" & smFeed
            End If
            ' The collected status text is handed to RTB2 in one call.
            ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)

            ' Restores the user's date, which a second pass had replaced with the period end.
            sCalcDate = sCurrentUserDateforColumn0
            ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
            ModInvokeDelegates.ModInvokeFormStep(Me, AddressOf ListView1.Refresh)



        Catch ex As Exception

            ' Any exception that no inner handler catches is shown in full in an information box.
            ' The code after the point of failure is skipped.
            MsgBox(ex.ToString, MsgBoxStyle.Information)

        End Try
    End Sub
End Class
