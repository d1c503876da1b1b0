' Turns the pasted spreadsheet rows in alPastedArray into the bond listing in ListView1, and
' builds a text report in sRTB2 that is shown in RTB2. pfunIsSamRecordOkayForBonds checks each row
' and leaves its parsed fields in samRecord. An accepted row becomes a list item and is added into
' the local dTotals, the shared Group and dGroupTotals arrays and the sale-type running sums; in
' some modes it also gets its own reconciliation lines. After the loop come the summary rows: an
' Excel recon report, one row per balance type, a file total and a period recap, each also written
' as text into sScheduleTotalLines. Many form and module fields are reset on entry, so every call
' is a full rebuild; on a second pass sCalcDate is moved to the period end and restored before
' returning.
Partial Public Class FormVALREREL84
    Inherits MasterForm


    ''' <summary>
    ''' Runs once per listing. It rebuilds every total from zero, walks alPastedArray in order, and
    ''' reads the results of earlier steps only through shared fields such as alPass1Interest,
    ''' alinnermonths and the bThisIsSecondPass and bCalculatingInnerMonths flags. The caller
    ''' decides which of those apply before calling.
    ''' </summary>
    Private Sub psubFillListViewForBonds()
        'fills the listview with information
        'input: pastedarray which is a global arraylist
        ModFASBClients.dmImportedGrossProceeds = 0
        ModFASBClients.dmImportedFaceValue = 0
        ModFASBClients.dmRenewalsgrossProceeds = 0
        ModFASBClients.dmRenewalsFaceValue = 0
        ' New Double(5) gives six zeroed slots, indices 0 to 5.
        ModFASBClients.dEltaLioParticipantPercentages = New Double(5) {}
        '------------UC80----track recon amounts
        ModFASBClients.dVALREREL80ReconAmounts = New Double(6, 7) {}
        ' Worksheet-level copy of the recon grid, same shape. Each bond row's recon amounts are
        ' added into it before the per-row grid is zeroed, so it ends up holding the sum used by
        ' the final Excel recon report.
        Dim dVALREREL80TrackBasicWorksheetReconAmounts(,) As Double = New Double(6, 7) {}
        ' Adds up the running deferral-fee value once per listed row. The file total row shows it
        ' when the VALREREL82 mode is off.
        dVALREREL80TrackRunningOriginalTotals = 0
        ModFASBClients.dVALREREL80TrackRunningOriginalAndNewLoanBalances = 0
        ModFASBClients.dVALREREL80TrackRunningOriginalAndNewProceeds = 0
        ' Puts the RB1/GroupBox2 controls into their starting state before the list is filled.
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
            RB1.Checked = True
            GroupBox2.Visible = False
        End Sub)
        '------------UC80----track recon amounts

        'counter for no. of records okay to import this is maximum
        ibShortCountOkayToImport = 0
        ' The wait cursor stays on while the rows are processed.
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() Cursor = Cursors.WaitCursor)
        ' Both counters go up only when the RB9 date filter drops a row that has already passed
        ' validation.
        iExcludedRecordsCount = 0
        iTotalRecordsExcluded = 0
        bColumnFisIssueCosts = False
        '-----------------group totals
        Group = New Double(14) {}
        ' Rows are indexed by balance type: 1 for D, 2 for P, 3 for anything else. Column 0 is a
        ' count and columns 1 to 6 mirror the dTotals columns.
        dGroupTotals = New Double(3, 14) {}
        'extensions()
        dGroupTotalExtensions = New Double(3, 3) {}
        ' Checked when the fee ID changes. If it is set, the next ID simply starts a new group
        ' instead of calling psubMultipleFeeIDTotals.
        bGroupTotalsShowedMultipleIDsTotals = False
        '-----------------group totals

        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        bThereWereErrors = False
        Dim iKounter = 0
        ModListView.alGraph = New ArrayList
        ' sRTB2 gathers the whole status report. It is pushed into RTB2 only at the end, and only
        ' when binnermonthsOkayToDisplayListView is set.
        sRTB2 = ""
        ' Each summary row is also stored here as text: rows are joined by smdot and sub-items by
        ' cmChar. iAmScheduleTotalLines counts the rows.
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0
        Dim oLvi As ListViewItem
        ' Local totals indexed by ibFIG. Row 1 is D, row 2 is P and row 3 is everything else. Row
        ' 0 is never added to, because ibFIG can only be 1, 2 or 3. Column 0 is a count; columns 1
        ' to 6 add up list values (column 2 is raw field 24).
        Dim dTotals(3, 10) As Double
        Dim al As New ArrayList
        bUseYield = False
        ' Yield mode is switched on only for the USC choice "12" and is off for every other
        ' choice.
        If ModDocVALREREL.smUSCchoice = "12" Then
            bUseYield = True
        End If
        ' Counts rows fully listed. It drives the demo and maximum-import limits and the "Total OK
        ' Count" line.
        Dim ikountImportedOkayRows = 0
        iAmImportErrorCount = 0
        ' Keeps the as-of date so sCalcDate can be put back on exit. The second-pass branches
        ' below move sCalcDate forward to the end of the period.
        Dim SSaveCalcDate As String = sCalcDate 'save asofdate price month-end price

        ' The nine sale-type accumulators come in threes per type (P, D, other): a sum of field
        ' 42, a sum of field 42 times field 1, and a sum of field 42 times field 16. The recap
        ' divides each product sum by its field-42 sum to get a weighted rate.
        Dim dSaleTypeRunningSaleExtendedValues As Double = 0
        Dim dSaleTypeRunningPayoffExtendedValues As Double = 0
        Dim dSaleTypeRunningMaturityExtendedValues As Double = 0
        Dim dWorksheetTotalProceeds As Double = 0
        Dim dSaleTypeRunningSaleTotals As Double = 0
        Dim dSaleTypeRunningPayoffTotals As Double = 0
        Dim dSaleTypeRunningMaturityTotals As Double = 0
        Dim dWorksheetTotalDeferralFees As Double = 0
        Dim dSaleTypeRunningSaleExtendedBalances As Double = 0
        Dim dSaleTypeRunningPayoffExtendedBalances As Double = 0
        Dim dSaleTypeRunningMaturityExtendedBalances As Double = 0
        Dim dWorksheetTotalProceeds3 As Double = 0

        '----------------add 11-25-2008
        Dim sFromDate As String = ""
        Dim sToDate As String = ""
        Dim sDateRange As String = ""
        '-----------------add 11-25-2008

        '---------------------add 11-26-2008
        Dim dWorksheetTotalFaces As Double = 0
        Dim dWorksheetTotalFaces3 As Double = 0
        Dim dRecapExpense As Double = 0
        Dim dRecapIncome As Double = 0
        Dim dRecapInterest As Double = 0
        '---------------------add 11-26-2008
        sCalculateDisplayMonth = ""
        ' With no pasted rows, everything below is skipped and the report says only that nothing
        ' was imported.
        If alPastedArray.Count > 0 Then

            ' DP1 sets the starting calculation date, which is copied into all the date fields
            ' that follow. Column 3's header becomes the month label for that date.
            sCalcDate = moddata.ChangeToMDY(DP1.Value.ToShortDateString)
            sWasDate = sCalcDate
            moddata.amCF = New String(14) {}
            moddata.amCF(1) = sCalcDate
            moddata.amCF(2) = sCalcDate
            sParAmortizeThruDate = sCalcDate
            ModFASBClients.sVALREREL80CalendarStartMonth = sCalcDate
            SSaveCalcDate = sCalcDate
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(3).Text = moddata.modfunGetAlphaMonthTickYear(sCalcDate))
            ' On the first pass the calendar end month equals the start month. alPass1Interest is
            ' recreated so it can collect one field-24 value per row for later passes.
            If Not bThisIsSecondPass Then
                ModFASBClients.sVALREREL80CalendarEndMonth = sCalcDate
                '---------save pass1 interest values
                alPass1Interest = New ArrayList
            Else
                If Not bCalculatingInnerMonths Then
                    ' Keeps the "MM/" prefix and the "/YYYY" suffix of an MM/DD/YYYY string, sets
                    ' the day to 15, and then steps forward iSecondPeriodMonths - 1 months. For a
                    ' three-month period the date moves two months, to the last month of the
                    ' period.
                    Dim dWasDate As Date = moddata.modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True)
                    Dim dNewDate As Date = moddata.modAddTime(dWasDate, iSecondPeriodMonths - 1, 1)
                    sCalcDate = moddata.ChangeDateToMDY(dNewDate)

                    ' Every date that follows the period end is moved to the new sCalcDate, so
                    ' amortization runs through the last month of the period.
                    sCalculateDisplayMonth = moddata.ShowAnyDate(sCalcDate)
                    ModFASBClients.sVALREREL80CalendarEndMonth = sCalcDate
                    sParAmortizeThruDate = sCalcDate
                    ' The header joins the start month from the saved date, a dash, the end month
                    ' label and "(N mos)". It is applied only when the period covers more than one
                    ' month.
                    Dim sColBegin As String = moddata.modFunGetAlphaMonth(SSaveCalcDate) & "-" &
                                      moddata.modfunGetAlphaMonthTickYear(sCalcDate)
                    sColBegin = sColBegin & "(" & iSecondPeriodMonths & "mos)"
                    If iSecondPeriodMonths > 1 Then
                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(3).Text = sColBegin)
                    End If
                Else
                    ' For inner months the step is iCalculatingInnerMonthNumber - 1 months, so
                    ' each inner run lands on its own month. The header's month count still comes
                    ' from iSecondPeriodMonths.
                    Dim dWasDate As Date = moddata.modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True)
                    Dim dNewDate As Date = moddata.modAddTime(dWasDate, iCalculatingInnerMonthNumber - 1, 1)
                    sCalcDate = moddata.ChangeDateToMDY(dNewDate)

                    sCalculateDisplayMonth = moddata.ShowAnyDate(sCalcDate)
                    sParAmortizeThruDate = sCalcDate
                    ModFASBClients.sVALREREL80CalendarEndMonth = sCalcDate
                    Dim sColBegin As String = moddata.modFunGetAlphaMonth(SSaveCalcDate) & "-" &
                                              moddata.modfunGetAlphaMonthTickYear(sCalcDate)
                    sColBegin = sColBegin & "(" & iSecondPeriodMonths & "mos)"
                    If iSecondPeriodMonths > 1 Then
                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(3).Text = sColBegin)
                    End If
                End If
            End If
            Dim sProgressText As String = "Calculating each row "
            If bCalculatingInnerMonths Then
                sProgressText = sProgressText & "for " & sCalculateDisplayMonth
            End If

            ' A first argument of -1 sets up the progress bar with the row count as its maximum.
            ' The calls inside the loop pass the current row, and the final call passes the count
            ' plus one.
            qsubPBar(-1, alPastedArray.Count, sProgressText)
            Dim sExcel53DateRange As String = " "
            'add 3-21-2008 for UC10(12)
            sSingleWorksheetName = "" 'clear value at start
            ' This line replaces whatever sRTB2 held, so the report always starts with the
            ' imported row count.
            sRTB2 = "Imported Rows count: " & Format(alPastedArray.Count, "#,##0") & smFeed

            'display sheet

            If alExcelFileNamesAndSheets.Count > 0 Then

                ' Each entry is "file name" and "sheet name" joined by cmChar. The file name is
                ' printed for the first entry, or for every entry when several files are allowed.
                ' An entry without a sheet part throws on sa(1), and the Try skips it.
                For k = 0 To alExcelFileNamesAndSheets.Count - 1
                    Try

                        Dim sa As String() = Split(alExcelFileNamesAndSheets(k), cmChar, -1, CompareMethod.Text)
                        If k = 0 Or bmOkayToImportMultipleFiles Then
                            sRTB2 &= "Records file name:" & smFeed
                            sRTB2 &= sa(0) & smFeed
                        End If
                        sRTB2 &= "     Sheet: " & sa(1) & smFeed
                        ' After the loop this holds the sheet name of the last entry.
                        sSingleWorksheetName = sa(1)
                    Catch ex As Exception

                    End Try


                Next
            End If

            sRTB2 &= smFeed

            'display index rate sheets
            If alLiborNamesActualCase.Count > 0 Then
                sRTB2 &= "Indexed rates file name:  " & sIndexFileName & smFeed
                If Not sIndexFileUpdated = "" Then

                    sRTB2 &= "File last updated: " & sIndexFileUpdated & smFeed
                End If
                For k = 0 To alLiborNamesActualCase.Count - 1
                    sRTB2 &= "     Sheet: " & alLiborNamesActualCase(k) & smFeed
                Next
                sRTB2 &= smFeed
            End If
            Dim iFirstRowToImport As Integer = 1

            Try
                ' The first spreadsheet row number comes from TboxCopyRow. It is added to the loop
                ' index to give the row number passed to validation. Non-numeric text makes CInt
                ' throw, and the value falls back to 1.
                iFirstRowToImport = CInt(TboxCopyRow.Text)
            Catch
                iFirstRowToImport = 1
            End Try

            '--------------add history
            Dim irowGetsHereIsOne = 0
            ' When copying starts at row 1 and more than one row was pasted, row 0 is treated as a
            ' history row. It is stored in alReDoArray with a "0.00" interest placeholder and
            ' checked only to set bFirstRowPastedOkay, and the main loop then starts at index 1.
            If Trim(TboxCopyRow.Text) = "1" AndAlso alPastedArray.Count > 1 Then
                irowGetsHereIsOne = 1
                iFirstRowToImport = 1
                alReDoArray.Add(alPastedArray(0))
                alPass1Interest.Add("0.00")
                If pfunIsSamRecordOkayForBonds(0, alPastedArray(0), 0) Then
                    bFirstRowPastedOkay = True
                End If
            End If
            Try
                bColumnFisIssueCosts = False
                bColumnFisAcquisitionCosts = False
                Dim aTestArray() As String = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
            Catch
            End Try


            ' "???" means no fee group has started yet. dFourFeesTotal(1) adds up the signed face,
            ' (2) adds up field 16 times field 42, and (3) adds up field 42.
            sFourFeesID = "???"
            dFourFeesTotal(1) = 0
            dFourFeesTotal(2) = 0
            dFourFeesTotal(3) = 0
            Dim dxCountFourFees As Double = 0
            Dim dxLoanBalanceFourFees As Double = 0

            '------------------add 4-18-2008
            For z As Int32 = 1 To 3
                For y As Int32 = 1 To 3
                    dGroupTotalExtensions(z, y) = 0
                    dWorksheetTotalExtensions(z, y) = 0
                    dFileTotalExtensions(z, y) = 0
                Next
            Next
            '---------add history
            bField36GainOnSaleIsActive = False
            iField36GainOnSaleIsActive = 0
            dFileNetInterestYTD = 0
            '---------add history

            '---------add history
            bField47CashBasisBondWasSoldinaPriorYear = False
            iField47CashBasisBondWasSoldinaPriorYear = 0
            '---------add history

            '-------------add 4-21-2008
            sColumnHeaderError = ""
            '-------------add 4-21-2008
            'clear old headers
            Try
                ' The optional headers for columns 12 to 15 are blanked and the field 45, 46 and
                ' 47 flags are switched off. Any failure here is swallowed so that listing still
                ' goes ahead.
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(12).Text = "")
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(13).Text = "")
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(14).Text = "")
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(15).Text = "")

                bField47Active = False
                ifield47Column = 0

                bField45Active = False
                bField46Active = False
                ifield45Column = 0
                ifield46Column = 0

                bExcelColumnHeaderError = False
            Catch
            End Try
            ' New lists on each call. The fee key list and the fee balance list get one entry per
            ' listed row, so entries at the same index belong together.
            ModFASBClients.alVALREREL80InvestorSam = New ArrayList
            ModFASBClients.alEltaLioFiveLoanFeeKeys = New ArrayList
            ModFASBClients.alEltaLioFiveLoanFeeBalances = New ArrayList
            '----------------begin include in older version
            If iSecondPeriodMonths > 1 Then
                Dim sIsYear As String = sWasDate.Substring(6, 4)
                Dim sIsParAmortizeThruYear As String = sParAmortizeThruDate.Substring(6, 4)
                If Not sIsYear = sIsParAmortizeThruYear Then
                    bField45Active = False
                    ifield45Column = 0

                    bField47Active = False
                    ifield47Column = 0
                End If

            End If

            If Not bmCancelPBar Then
                ' modLVStart and modLVDone bracket the row loop. After modLVDone, summary rows go
                ' in through ModInvokeListViewAddItem instead of modLVAdd.
                ModListView.modLVStart()
                Dim bBreakMainLoop = False
                Dim iLoopDirection As Integer = 0
                ' The progress bar is updated every 25 rows, or every 5 rows when fewer than 50
                ' were pasted. For example, 120 rows update at rows 25, 50, 75 and 100. Cancel is
                ' checked only on those rows.
                Dim idisplayCounter As Double = 25

                If alPastedArray.Count < 50 Then
                    idisplayCounter = 5
                End If
                For k = irowGetsHereIsOne To alPastedArray.Count - 1
                    ' This loop runs exactly once. Its Exit For works as "done with this row".
                    ' bBreakMainLoop then decides whether the outer row loop stops as well.
                    For iLoopDirection = 1 To 1
                        If ((k + 1) Mod idisplayCounter = 0) = True Then
                            qsubPBar(k + 1, 0, " ")
                            If bmCancelPBar Then
                                ' On cancel the pending list additions are dropped and both loops
                                ' end. The summary block further down is skipped because
                                ' bmCancelPBar is set.
                                ModListView.modLVKill()
                                bBreakMainLoop = True
                                Exit For
                            End If
                        End If
                        ' Takes a snapshot of the error count. A rejected row counts as an error
                        ' only if validation raised iAmImportErrorCount; a row rejected without
                        ' raising it is skipped quietly.
                        Dim iErrorCounter As Integer = iAmImportErrorCount
                        If pfunIsSamRecordOkayForBonds(k + iFirstRowToImport, alPastedArray(k), k) Then
                            'continue and write out
                            Dim sId As String = samRecord(30)

                            ' Demo limit: with ibShortCount at 10, the 11th accepted row stops the
                            ' import before it is listed, and the report flags an error.
                            If bShortFile AndAlso (ikountImportedOkayRows + 1) > ibShortCount Then
                                sRTB2 &= cmRed & "Demo maximum count has been exceeded.  Only " & ibShortCount & " records were imported." & smFeed
                                bBreakMainLoop = True
                                bThereWereErrors = True
                                Exit For
                            End If
                            ' The first row in multiple-fee mode opens the first fee group. Its ID
                            ' has the diamonds stripped, and its field 42 is counted.
                            If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                                If sFourFeesID = "???" Then
                                    sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                                    dxCountFourFees += samRecord(42)
                                    Try
                                        dxLoanBalanceFourFees += 0
                                    Catch ex As Exception

                                    End Try

                                End If
                            End If

                            '-----------add history
                            alReDoArray.Add(alPastedArray(k))
                            '-----------add history
                            Dim iBalanceTypeValue = 0
                            ' Maps the row type to the balance-type index used by dGroupTotals and
                            ' dGroupTotalExtensions: D gives 1, P gives 2, anything else gives 3.
                            Select Case samRecord(6)
                                Case "D"
                                    iBalanceTypeValue = 1
                                Case "P"
                                    iBalanceTypeValue = 2
                                Case Else
                                    iBalanceTypeValue = 3
                            End Select

                            '------------------add 12-27-2008
                            If Not bThisIsSecondPass Then
                                Try
                                    ' The first pass stores field 24 as a Decimal for use by later
                                    ' passes. A non-numeric value stores the string "0.00"
                                    ' instead, so the list can hold both kinds.
                                    alPass1Interest.Add(CDec(samRecord(24)))
                                Catch
                                    alPass1Interest.Add("0.00")
                                End Try
                            Else
                                '-----------------compare to pass 1 interest and balance
                                Try
                                    If bCalculatingInnerMonths = True Then

                                        ' alinnermonths holds this row's running total from
                                        ' earlier months, at the same index as the row just added
                                        ' to alReDoArray. P rows count as negative in the graph
                                        ' amounts.
                                        Dim dWas As Decimal = alinnermonths(alReDoArray.Count - 1)
                                        Dim iMultiplier As Double = 1
                                        If iBalanceTypeValue = 2 Then
                                            iMultiplier = -1
                                        End If
                                        If k = irowGetsHereIsOne Then
                                            ' Only the first row of the pass writes this month's
                                            ' graph label, built as year, dash, month number, dash
                                            ' and month name from the thru date.
                                            moddata.smGraphRowDescriptions(iPass1LoopCounter) = sParAmortizeThruDate.Substring(6, 4) & "-" & sParAmortizeThruDate.Substring(0, 2) & "-" & moddata.modFunGetAlphaMonth(sParAmortizeThruDate)
                                        End If
                                        '-------------cumulate correctly for graphing of dollar amounts
                                        If iPass1LoopCounter = 2 Then
                                            moddata.imGraphMonthlyAmounts(1) += CDbl(dWas) * iMultiplier
                                            moddata.imGraphMonthlyAmounts(0) += CDbl(dWas) * iMultiplier
                                        End If
                                        moddata.imGraphMonthlyAmounts(iPass1LoopCounter) += CDbl(samRecord(24)) * iMultiplier
                                        'ready ytd
                                        moddata.imGraphMonthlyAmounts(0) += CDbl(samRecord(24)) * iMultiplier

                                        ' The row now shows the running total instead of this
                                        ' month's amount. If earlier months came to 100.00 and
                                        ' this month adds 25.00, field 24 becomes "125.00" and
                                        ' alinnermonths keeps 125. Any error leaves field 24
                                        ' unchanged.
                                        dWas += CDec(samRecord(24))
                                        alinnermonths(alReDoArray.Count - 1) = dWas
                                        samRecord(24) = Format(dWas, "#,##0.00")

                                    End If
                                Catch
                                End Try
                            End If
                            '------------------add 12-27-2008
                            'removed record
                            If RB9.Checked AndAlso moddata.modDateYYMM(samRecord(3)) > moddata.modDateYYMM(sParAmortizeThruDate) Then

                                Try
                                    alIDindex.RemoveAt(alIDindex.Count - 1)
                                    Group(1) += 1
                                    iExcludedRecordsCount += 1
                                    iTotalRecordsExcluded += 1
                                Catch
                                End Try

                                ' On the last pasted row the final fee-group total line is still
                                ' written.
                                If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                                    If k = alPastedArray.Count - 1 Then
                                        'display last total line
                                        psubMultipleFeeIDTotals(sFourFeesID, True, False)
                                    End If
                                End If
                                ' Skips the rest of this row, including list output, totals and
                                ' the accepted count.
                                Exit For
                            End If
                            '---------add 12-22-2008
                            If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                                'compare
                                'display
                                If sFourFeesID <> modfunRemoveDiamondsFromID(samRecord(30), True) Then
                                    dxCountFourFees += samRecord(42)
                                    Try
                                        dxLoanBalanceFourFees += 0
                                    Catch ex As Exception

                                    End Try
                                    If bGroupTotalsShowedMultipleIDsTotals Then
                                        sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                                        bGroupTotalsShowedMultipleIDsTotals = False
                                    Else
                                        psubMultipleFeeIDTotals(samRecord(30), False, False)
                                    End If

                                End If
                            End If
                            ' Adds whatever running deferral-fee value the module holds after this
                            ' row's validation. The file total row shows the result outside
                            ' VALREREL82 mode.
                            dVALREREL80TrackRunningOriginalTotals += ModFASBClients.dVALREREL80TrackRunningOriginalAndNewDeferralFees


                            ' Field 24 is converted to a Double. It is negated for P rows, so
                            ' 1,250.00 on a P row becomes -1,250.00. The signed value is used for
                            ' display and fee totals; the dTotals balance column uses the unsigned
                            ' field.
                            Dim dFace As Double = samRecord(24)
                            If dFace <> 0 AndAlso iBalanceTypeValue = 2 Then
                                dFace *= -1
                            End If
                            ' Fee-group totals include only rows with a nonzero face. A
                            ' non-numeric field 16 skips just the weighted part.
                            If bmVALREREL10CreateMultipleRecordsForMultipleFees AndAlso dFace <> 0 Then
                                dFourFeesTotal(1) += dFace

                                dFourFeesTotal(3) += samRecord(42)

                                Try
                                    dFourFeesTotal(2) += samRecord(16) * samRecord(42)
                                Catch
                                End Try

                            End If

                            ' The key is the stripped ID and the fee number joined by smdot. The
                            ' matching balance entry joins the deferral balance, the signed face
                            ' and field 26 the same way.
                            ModFASBClients.alEltaLioFiveLoanFeeKeys.Add(modfunRemoveDiamondsFromID(samRecord(30), True) & smdot & iIndividualFeeOnSchedule)
                            ModFASBClients.alEltaLioFiveLoanFeeBalances.Add(Format(dTrackOriginalAndNewDeferralBalance, "#,##0.00") & smdot & Format(dFace, "#,##0.00") & smdot & samRecord(26))

                            Try
                                ' Sub-item order: 0 ID, 1 field 16, 2 deferral balance, 3 signed
                                ' face, 4 field 26, 5 field 29, 6 field 42, 7 proceeds or coupon
                                ' interest, 8 and 9 dates, 10 running deferral or field 1, 11
                                ' type. The totals loop below reads these positions.
                                oLvi = New ListViewItem(samRecord(30))
                                With oLvi
                                    .SubItems.Add(samRecord(16))
                                    .SubItems.Add(Format(dTrackOriginalAndNewDeferralBalance, "#,##0.00")) 'add balance
                                    .SubItems.Add(Format(dFace, "#,##0.00"))
                                    .SubItems.Add(samRecord(26)) 'add proceeds
                                    .SubItems.Add(samRecord(29))
                                    .SubItems.Add(samRecord(42))

                                    If Not ModFASBClients.bmVALREREL80isVALREREL82 Then

                                        ' When both field 26 and field 42 are zero, the shared
                                        ' proceeds tracker is reset before it is shown, so this
                                        ' row shows 0.00.
                                        If samRecord(26) = 0 AndAlso samRecord(42) = 0 Then
                                            ModFASBClients.dTrackOriginalAndNewProceeds = 0
                                        End If
                                        .SubItems.Add(Format(dTrackOriginalAndNewProceeds, "#,##0.00")) 'add proceeds
                                    Else
                                        .SubItems.Add(Format(dMyCouponInterest, "#,##0.00"))
                                    End If


                                    .SubItems.Add(moddata.ShowAnyDate(samRecord(3)))
                                    .SubItems.Add(moddata.ShowAnyDate(samRecord(22)))
                                    '8-18-2008
                                    If Not ModFASBClients.bmVALREREL80isVALREREL82 Then
                                        .SubItems.Add(Format(ModFASBClients.dVALREREL80TrackRunningOriginalAndNewDeferralFees, "#,##0.00"))  '11-25-2008
                                    Else
                                        .SubItems.Add(samRecord(1))  '11-25-2008
                                    End If
                                    '---------------------add 11-25-2008
                                End With
                                ' Same mapping as iBalanceTypeValue, and used as the dTotals row:
                                ' D gives 1, P gives 2, and the default 3 covers every other type.
                                Dim ibFIG As Integer = 3

                                Dim dPrice As Double = samRecord(4)
                                Dim dGAA As Double = samRecord(5)

                                Dim sType As String = samRecord(6) 'd, p or m

                                Select Case samRecord(6)
                                    Case "D"
                                        ibFIG = 1
                                    Case "P"
                                        ibFIG = 2
                                End Select

                                '---------------------add 10-8-2008
                                'issue or aquisiton
                                Try
                                    ' An empty ID skips all extension sums, which also keeps the
                                    ' last-character check from running on an empty string. Group
                                    ' extensions take every row with an ID. Worksheet and
                                    ' sale-type sums leave out IDs ending in "*" and rows whose
                                    ' field 42 is not above zero.
                                    If Not samRecord(30) = "" Then

                                        dGroupTotalExtensions(iBalanceTypeValue, 1) += samRecord(42) * samRecord(16)
                                        dGroupTotalExtensions(iBalanceTypeValue, 2) += samRecord(42) * samRecord(1)
                                        dGroupTotalExtensions(iBalanceTypeValue, 3) += samRecord(42)
                                        If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
                                            If samRecord(42) > 0 Then
                                                'faces
                                                dWorksheetTotalFaces += (samRecord(42) * samRecord(16))
                                                dWorksheetTotalFaces3 += samRecord(42)
                                                'totaldeferrals
                                                dWorksheetTotalDeferralFees += samRecord(42)
                                                'totalextensions
                                                dWorksheetTotalProceeds += (samRecord(42) * samRecord(1))
                                                'totalbookvalues
                                                dWorksheetTotalProceeds3 += (samRecord(42) * samRecord(16))
                                                Group(9) += samRecord(42)
                                                Group(10) += (samRecord(42) * samRecord(1))
                                                ' The sale-type split decides which weighted rate
                                                ' the recap row shows. Only rows that passed the "*"
                                                ' and field-42 checks reach it, so a type can have
                                                ' listed rows yet no weighted rate.
                                                Select Case sType
                                                    Case "P"
                                                        dSaleTypeRunningPayoffTotals += samRecord(42)
                                                        dSaleTypeRunningPayoffExtendedValues += samRecord(42) * samRecord(1)
                                                        dSaleTypeRunningPayoffExtendedBalances += samRecord(42) * samRecord(16)
                                                    Case "D"
                                                        dSaleTypeRunningSaleTotals += samRecord(42)
                                                        dSaleTypeRunningSaleExtendedValues += samRecord(42) * samRecord(1)
                                                        dSaleTypeRunningSaleExtendedBalances += samRecord(42) * samRecord(16)
                                                    Case Else
                                                        dSaleTypeRunningMaturityTotals += samRecord(42)
                                                        dSaleTypeRunningMaturityExtendedValues += samRecord(42) * samRecord(1)
                                                        dSaleTypeRunningMaturityExtendedBalances += samRecord(42) * samRecord(16)
                                                End Select
                                            End If
                                        End If

                                    End If
                                Catch
                                End Try
                                '---------------------add 10-8-2008
                                Dim sType2 = sType.Replace("D", "I").Replace("P", "E")
                                '---------------add 5-10-2017
                                If Not samRecord(70) = "" Then
                                    sType2 = sType2 & " Row " & samRecord(70)
                                End If
                                '---------------add 5-10-2017
                                oLvi.SubItems.Add(sType2)

                                'bottom of the listview display
                                If samRecord(24) < 0 Then
                                    If binnermonthsOkayToDisplayListView Then
                                        ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(oLvi, 3, "9", False))
                                    End If
                                Else
                                    If binnermonthsOkayToDisplayListView Then
                                        ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(oLvi, 3, "3", False))
                                    End If
                                End If
                                dTotals(ibFIG, 0) += 1
                                Group(1) += 1
                                dGroupTotals(iBalanceTypeValue, 0) += 1
                                Dim iFor1 As Integer
                                ' Column 2 adds the unsigned field 24. Columns 1 and 3 to 6 add
                                ' the sub-items one position to the right: deferral balance, field
                                ' 26, field 29, field 42 and sub-item 7. The P row's sign is
                                ' applied later, when the totals are shown.
                                For iFor1 = 1 To 6
                                    If iFor1 = 2 Then
                                        dTotals(ibFIG, iFor1) += CDbl(samRecord(24)) 'balance
                                        Group(iFor1 + 1) += CDbl(samRecord(24))
                                        dGroupTotals(iBalanceTypeValue, iFor1) += CDbl(samRecord(24))
                                    Else
                                        dTotals(ibFIG, iFor1) += CDbl(oLvi.SubItems(iFor1 + 1).Text)
                                        Group(iFor1 + 1) += CDbl(oLvi.SubItems(iFor1 + 1).Text)
                                        dGroupTotals(iBalanceTypeValue, iFor1) += CDbl(oLvi.SubItems(iFor1 + 1).Text)
                                    End If
                                Next

                                ' The last pasted row closes the final fee group with its total
                                ' line.
                                If bmVALREREL10CreateMultipleRecordsForMultipleFees AndAlso k = alPastedArray.Count - 1 Then
                                    psubMultipleFeeIDTotals(samRecord(30), True, False)
                                End If

                                '------------UC80----track recon amounts
                                If Not ModFASBClients.bmVALREREL80isVALREREL82 AndAlso (imVALREREL10ImportMultipleFeesColumnNumber >= 0 And Not bmVALREREL10CreateMultipleRecordsForMultipleFees) Then
                                    Dim iReconColumn, iReconRow As Integer
                                    For iReconColumn = 0 To 7
                                        ' For example, a row 1 of 1,000.00, a row 2 of 200.00 and
                                        ' a row 4 of 150.00 give a row 6 of 1,050.00.
                                        ModFASBClients.dVALREREL80ReconAmounts(6, iReconColumn) = ModFASBClients.dVALREREL80ReconAmounts(1, iReconColumn) + ModFASBClients.dVALREREL80ReconAmounts(2, iReconColumn) - ModFASBClients.dVALREREL80ReconAmounts(4, iReconColumn)
                                    Next
                                    ' All seven grid rows are added into the worksheet grid before
                                    ' any display or reset, so the worksheet totals include every
                                    ' row's recon amounts.
                                    For iReconColumn = 0 To 7
                                        For iReconRow = 0 To 6
                                            dVALREREL80TrackBasicWorksheetReconAmounts(iReconRow, iReconColumn) += ModFASBClients.dVALREREL80ReconAmounts(iReconRow, iReconColumn)
                                        Next
                                    Next
                                    For iReconRow = 1 To 6
                                        Dim sReconLabel As String = ""
                                        Dim iReconLine = iReconRow
                                        Select Case iReconRow
                                            Case 1
                                                sReconLabel = "Excel Recon:  Beginning of period balance"
                                                iReconLine = 1
                                            Case 2
                                                sReconLabel = "Plus new + renewals + modifications"
                                                iReconLine = 2
                                            Case 6
                                                sReconLabel = "Memo item: Non-amortized deferral added to renewals, modifications"
                                                iReconLine = 3
                                                If ModFASBClients.dVALREREL80ReconAmounts(3, 7) = 0 Then
                                                    sReconLabel = ""
                                                End If
                                            Case 3
                                                sReconLabel = "Minus maturities + early payoffs + renew/modify replaced"
                                                iReconLine = 4
                                            Case 4
                                                sReconLabel = ""
                                                iReconLine = 5
                                            Case 5
                                                sReconLabel = "End of period balance"
                                                iReconLine = 6
                                        End Select
                                        If sReconLabel <> "" Then
                                            If CBReconDisplay.Checked Then
                                                ' Each added recon line repeats the last alIDindex
                                                ' entry, so the index grows one entry per added list
                                                ' line.
                                                alIDindex.Add(alIDindex(alIDindex.Count - 1))
                                                oLvi = New ListViewItem(sReconLabel)
                                                With oLvi.SubItems
                                                    .Add("") 'issue
                                                    .Add(Format(ModFASBClients.dVALREREL80ReconAmounts(iReconLine, 2), "#,##0.00")) 'face value
                                                    .Add("") 'price
                                                    .Add("") 'current proceeds
                                                    .Add("") 'income
                                                    .Add(Format(ModFASBClients.dVALREREL80ReconAmounts(iReconLine, 6), "#,##0.00")) 'running face value
                                                    .Add(Format(ModFASBClients.dVALREREL80ReconAmounts(iReconLine, 7), "#,##0.00")) 'running deferral fee
                                                    .Add("")
                                                    .Add("")
                                                    .Add("")
                                                    .Add("")
                                                End With
                                                If binnermonthsOkayToDisplayListView Then
                                                    ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(oLvi, 3, "3", False))
                                                End If
                                            End If
                                            For iReconColumn = 0 To 7
                                                ModFASBClients.dVALREREL80ReconAmounts(iReconLine, iReconColumn) = 0
                                            Next
                                        End If
                                    Next
                                    ' A blank separator line, indexed as "Group", closes each
                                    ' row's recon block.
                                    If CBReconDisplay.Checked Then
                                        alIDindex.Add("Group")
                                        oLvi = New ListViewItem("")
                                        With oLvi.SubItems
                                            .Add("")
                                            .Add("")
                                            .Add("")
                                            .Add("")
                                            .Add("")
                                            .Add("")
                                            .Add("")
                                            .Add("")
                                            .Add("")
                                            .Add("")
                                            .Add("")
                                        End With
                                        If binnermonthsOkayToDisplayListView Then
                                            ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(oLvi, 3, "3", False))
                                        End If
                                    End If
                                End If
                                '------------UC80----track recon amounts

                                ikountImportedOkayRows += 1
                            Catch ex As Exception
                                ex.ToString()
                            End Try

                        Else
                            ' Once the error count passes iMaximumErrorsAllowed,
                            ' qsubImportErrorCountExceeded is called and the import stops. The
                            ' summary below is then skipped completely.
                            If iErrorCounter < iAmImportErrorCount Then
                                bThereWereErrors = True
                                If iAmImportErrorCount > iMaximumErrorsAllowed Then
                                    qsubImportErrorCountExceeded(99)
                                    sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                                    sRTB2 &= "Please fix problem and import again." & smFeed
                                    bBreakMainLoop = True
                                    Exit For
                                End If
                            End If
                        End If

                        ' Checked on every row, accepted or rejected. The "maximum reached"
                        ' message and error flag appear only when more rows were pasted than the
                        ' limit allows.
                        If ikountImportedOkayRows >= ModCustomer.imMaxImport Then

                            If alPastedArray.Count > ModCustomer.imMaxImport Then
                                sRTB2 &= cmRed & "Maximum import count of " & ModCustomer.imMaxImport & " records has been reached." & smFeed
                                bThereWereErrors = True
                            End If
                            bBreakMainLoop = True

                            Exit For
                        End If

                    Next iLoopDirection
                    ' Carries a stop decided inside the single-pass inner loop out to the row
                    ' loop.
                    If bBreakMainLoop Then Exit For

                Next k
                ModListView.modLVDone(ListView1)
            End If

            If Not bmCancelPBar Then
                ' When the error limit was exceeded, the whole summary is left out. Otherwise the
                ' error count is reported once and then reset to zero.
                If iAmImportErrorCount > iMaximumErrorsAllowed Then
                Else
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= smFeed
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                        iAmImportErrorCount = 0
                        sRTB2 &= smFeed
                    End If

                    '-------------UC80 reconciliation display for Excel reconciliation
                    If Not ModFASBClients.bmVALREREL80isVALREREL82 Then
                        ' The worksheet-level Excel recon report comes under the same mode test as
                        ' the per-row recon lines. It opens with a colored heading row that names
                        ' the column 3 period.
                        If Not bmVALREREL10CreateMultipleRecordsForMultipleFees AndAlso imVALREREL10ImportMultipleFeesColumnNumber >= 0 Then
                            'add a line instead of blank line, color it and start anew
                            oLvi = New ListViewItem("EXCEL RECON REPORT FOR: " & ListView1.Columns.Item(3).Text)
                            oLvi.BackColor = ModColorST2

                            With oLvi.SubItems
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                                .Add("")
                            End With


                            If binnermonthsOkayToDisplayListView Then
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(oLvi, 3, "3", False))
                            End If
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines &= smdot
                            End If
                            sScheduleTotalLines &= oLvi.SubItems.Item(0).Text
                            iAmScheduleTotalLines += 1
                            ' Each summary row is written to sScheduleTotalLines as its text cells
                            ' joined by cmChar, so the rows can be rebuilt outside the list.
                            For k = 1 To oLvi.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & oLvi.SubItems(k).Text
                            Next

                            Dim iTotalBeginning, iTotalFinal As Integer
                            ' Rebuilds row 6 from the worksheet sums. The display that follows
                            ' uses the same line-to-row mapping and memo rule as the per-row
                            ' block.
                            For iTotalBeginning = 0 To 7
                                dVALREREL80TrackBasicWorksheetReconAmounts(6, iTotalBeginning) = dVALREREL80TrackBasicWorksheetReconAmounts(1, iTotalBeginning) + dVALREREL80TrackBasicWorksheetReconAmounts(2, iTotalBeginning) - dVALREREL80TrackBasicWorksheetReconAmounts(4, iTotalBeginning)
                            Next
                            For iTotalFinal = 1 To 6
                                Dim sLabel As String = ""
                                Dim iReconRow = iTotalFinal
                                Select Case iTotalFinal
                                    Case 1
                                        sLabel = "Beginning of period balance"
                                        iReconRow = 1
                                    Case 2
                                        sLabel = "Plus new + renewals + modifications"
                                        iReconRow = 2
                                    Case 6
                                        sLabel = "Memo item: Non-amortized deferral added to renewals, modifications"
                                        iReconRow = 3
                                        If dVALREREL80TrackBasicWorksheetReconAmounts(3, 7) = 0 Then
                                            sLabel = ""
                                        End If
                                    Case 3
                                        sLabel = "Minus maturities + early payoffs + renew/modify replaced"
                                        iReconRow = 4
                                    Case 4
                                        sLabel = ""
                                        iReconRow = 5
                                    Case 5
                                        sLabel = "End of period balance"
                                        iReconRow = 6
                                End Select
                                If Not sLabel = "" Then
                                    alIDindex.Add("Group")
                                    oLvi = New ListViewItem(sLabel)
                                    With oLvi.SubItems
                                        .Add("") 'issue
                                        .Add(Format(dVALREREL80TrackBasicWorksheetReconAmounts(iReconRow, 2), "#,##0.00")) 'face value
                                        .Add("") 'price
                                        .Add("") 'current proceeds
                                        .Add("") 'income
                                        .Add(Format(dVALREREL80TrackBasicWorksheetReconAmounts(iReconRow, 6), "#,##0.00")) 'running face value
                                        .Add(Format(dVALREREL80TrackBasicWorksheetReconAmounts(iReconRow, 7), "#,##0.00")) 'running deferral fee
                                        .Add("")
                                        .Add("")
                                        .Add("")
                                        .Add("")
                                    End With
                                    If binnermonthsOkayToDisplayListView Then
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(oLvi, 3, "3", False))
                                    End If
                                    If sScheduleTotalLines <> "" Then
                                        sScheduleTotalLines &= smdot
                                    End If
                                    sScheduleTotalLines &= oLvi.SubItems.Item(0).Text
                                    iAmScheduleTotalLines += 1
                                    For k = 1 To oLvi.SubItems.Count - 1
                                        sScheduleTotalLines &= cmChar & oLvi.SubItems(k).Text
                                    Next
                                    For iTotalBeginning = 0 To 7
                                        dVALREREL80TrackBasicWorksheetReconAmounts(iReconRow, iTotalBeginning) = 0
                                    Next
                                End If

                            Next
                        End If
                    End If  't 11-26-2008
                    '----------------VALREREL80

                    sRTB2 &= "Recap:" & smFeed


                    ' One recap row per balance type: 1 is "I" (D rows), 2 is "E" (P rows), 3 is
                    ' "Z" (others). Row 0 has no count, so it never produces output.
                    For iKounter = 0 To 3
                        Dim sType As String = "None"
                        Dim sCode As String = "N"
                        Dim dyni As Double
                        Select Case iKounter
                            Case 1
                                sType = "Total Income"
                                sCode = "I"
                                dyni = dTotals(1, 2)
                            Case 2
                                sType = "Total Expense"
                                sCode = "E"
                                dyni = dTotals(2, 2)
                            Case 3
                                sCode = "Z"
                                sType = "Total at Face Value"
                            Case 0

                        End Select

                        If dTotals(iKounter, 0) > 0 Then

                            Dim YTotal As String = ""
                            Dim sMysterious As String = ""
                            Dim sExtendedDeferrals As String = ""
                            ' Column 2 holds the unsigned field-24 sum, so the E row flips its
                            ' sign. P rows of 300 and 200 add up to 500, which is shown as
                            ' -500.00.
                            Dim dExtensions As Double = dTotals(iKounter, 2)
                            Select Case sCode
                                Case "E"
                                    If dExtensions <> 0 Then dExtensions *= -1
                                    ' Weighted rates divide the product sum by the field-42 sum.
                                    ' With weights 100 and 300 and field 16 values 2.0 and 4.0,
                                    ' you get (200 + 1200) / 400 = 3.50000. A rate is worked out
                                    ' only when its product sum is nonzero.
                                    If dSaleTypeRunningPayoffExtendedValues <> 0 Then
                                        Try
                                            YTotal = Format(dSaleTypeRunningPayoffExtendedValues / dSaleTypeRunningPayoffTotals, "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                    If dSaleTypeRunningPayoffExtendedBalances <> 0 Then
                                        Try
                                            sExtendedDeferrals = Format(dSaleTypeRunningPayoffExtendedBalances / dSaleTypeRunningPayoffTotals, "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                Case "I"
                                    If dSaleTypeRunningSaleExtendedValues <> 0 Then
                                        Try
                                            YTotal = Format(dSaleTypeRunningSaleExtendedValues / dSaleTypeRunningSaleTotals, "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                    If dSaleTypeRunningSaleExtendedBalances <> 0 Then
                                        Try
                                            sExtendedDeferrals = Format(dSaleTypeRunningSaleExtendedBalances / dSaleTypeRunningSaleTotals, "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                Case "Z"
                                    If dSaleTypeRunningMaturityExtendedValues <> 0 Then
                                        Try
                                            YTotal = Format(dSaleTypeRunningMaturityExtendedValues / dSaleTypeRunningMaturityTotals, "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                    If dSaleTypeRunningMaturityExtendedBalances <> 0 Then
                                        Try
                                            sExtendedDeferrals = Format(dSaleTypeRunningMaturityExtendedBalances / dSaleTypeRunningMaturityTotals, "#0.00000")
                                        Catch
                                        End Try
                                    End If
                            End Select


                            ' sWasType keeps the label without the "Rates are $Weighted" suffix,
                            ' for use in the text report.
                            sType &= "   Count: " & Format(dTotals(iKounter, 0), "#0")
                            Dim sWasType = sType
                            If sExtendedDeferrals <> "" Or YTotal <> "" Then
                                sType &= "   Rates are $Weighted"
                            End If

                            ' The field 1 weighted rate is shown only when bmVALREREL80isVALREREL82 is set.
                            If Not ModFASBClients.bmVALREREL80isVALREREL82 Then YTotal = ""
                            oLvi = New ListViewItem(sType)
                            ' Rows 1 to 3 are colored and passed through pfunLVBlue. Row 0, which
                            ' never occurs here, would be added plain.
                            If iKounter = 1 Or iKounter = 2 Or iKounter = 3 Then
                                oLvi.BackColor = ModColorST2
                            End If
                            With oLvi
                                ' Sub-item layout: weighted field 16 average, deferral balance
                                ' total, signed field 24 total, sums of field 26, field 29, field
                                ' 42 and sub-item 7, two blanks, the field 1 rate, then the type
                                ' letter.
                                .SubItems.Add(sExtendedDeferrals)
                                .SubItems.Add(Format(dTotals(iKounter, 1), "#,##0.00"))
                                .SubItems.Add(Format(dExtensions, "#,##0.00"))
                                .SubItems.Add(Format(dTotals(iKounter, 3), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(iKounter, 4), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(iKounter, 5), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(iKounter, 6), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(YTotal)

                                .SubItems.Add(sCode)
                                .SubItems.Add("")
                            End With
                            If iKounter = 1 Or iKounter = 2 Or iKounter = 3 Then
                                If binnermonthsOkayToDisplayListView Then
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(oLvi, 3, "3", False))
                                End If
                            Else
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, oLvi)
                            End If
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines &= smdot
                            End If
                            sScheduleTotalLines &= oLvi.SubItems.Item(0).Text
                            iAmScheduleTotalLines += 1
                            For k = 1 To oLvi.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & oLvi.SubItems(k).Text
                            Next
                            If iKounter = 1 Or iKounter = 2 Then
                                sRTB2 &= sWasType & " for " & oLvi.SubItems.Item(2).Text & smFeed
                                sRTB2 &= ListView1.Columns.Item(3).Text & " recognition: " & oLvi.SubItems.Item(3).Text & smFeed
                                sRTB2 &= sPrincipal & ": " & oLvi.SubItems.Item(6).Text & smFeed
                            Else
                                sRTB2 &= sWasType & smFeed
                                sRTB2 &= sPrincipal & ": " & oLvi.SubItems.Item(6).Text & smFeed
                            End If
                            sRTB2 &= "-------------------" & smFeed
                        End If

                    Next

                    ' The file total row appears only when at least two balance types have rows.
                    Dim dTotalCount As Integer = 0

                    '5-9-2016
                    For iKounter = 0 To 3
                        If dTotals(iKounter, 0) > 0 Then
                            dTotalCount += 1
                        End If
                    Next
                    If dTotalCount > 1 Then
                        Try
                            ' The count format string is empty, so the count appears in general
                            ' format.
                            Dim sTaitle As String = " Total File   Count: " & Format(dTotals(0, 0) + dTotals(1, 0) + dTotals(2, 0) + dTotals(3, 0), "") & "   Rates are $Weighted"
                            Dim sTYtle1 As String = ""
                            Dim sTytle2 As String
                            Dim sTzitle2 As String

                            Try
                                ' With bmVALREREL80isVALREREL82 set, this column is the field 1 weighted
                                ' average over all worksheet rows. Otherwise it shows the running
                                ' original deferral total.
                                If Not dWorksheetTotalProceeds = 0 And Not dWorksheetTotalDeferralFees = 0 And ModFASBClients.bmVALREREL80isVALREREL82 Then
                                    sTytle2 = Format(dWorksheetTotalProceeds / dWorksheetTotalDeferralFees, "#0.00000")
                                Else
                                    sTYtle1 = ""
                                    sTytle2 = ""
                                    If Not ModFASBClients.bmVALREREL80isVALREREL82 Then
                                        sTytle2 = Format(dVALREREL80TrackRunningOriginalTotals, "#,##0.00")
                                    End If
                                End If
                                sTzitle2 = ""
                                ' sTzitle2 is the worksheet-wide weighted field 16 average: the
                                ' sum of field 42 times field 16, divided by the sum of field 42,
                                ' over rows without a trailing "*" and with field 42 above zero.
                                If Not dWorksheetTotalProceeds3 = 0 And Not dWorksheetTotalDeferralFees = 0 Then
                                    sTzitle2 = Format(dWorksheetTotalProceeds3 / dWorksheetTotalDeferralFees, "#0.00000")
                                Else
                                    sTYtle1 = ""
                                    sTzitle2 = ""
                                End If
                            Catch
                                sTYtle1 = ""
                                sTytle2 = ""
                                sTzitle2 = ""
                            End Try

                            oLvi = New ListViewItem(sTaitle)
                            oLvi.BackColor = ModColorST2
                            With oLvi
                                .SubItems.Add(sTzitle2)
                                .SubItems.Add(Format(dTotals(0, 1) + dTotals(1, 1) + dTotals(2, 1) + dTotals(3, 1), "#,##0.00"))
                                ' Type 2 is subtracted because P rows were summed unsigned. Totals
                                ' of I 1,000, E 400 and Z 50 show as 650.00.
                                .SubItems.Add(Format(dTotals(0, 2) + dTotals(1, 2) - dTotals(2, 2) + dTotals(3, 2), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(0, 3) + dTotals(1, 3) + dTotals(2, 3) + dTotals(3, 3), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(0, 4) + dTotals(1, 4) + dTotals(2, 4) + dTotals(3, 4), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(0, 5) + dTotals(1, 5) + dTotals(2, 5) + dTotals(3, 5), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(0, 6) + dTotals(1, 6) + dTotals(2, 6) + dTotals(3, 6), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(sTYtle1) 'not used
                                .SubItems.Add(sTytle2)
                                .SubItems.Add("T")
                                .SubItems.Add("")
                            End With
                            If binnermonthsOkayToDisplayListView Then
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(oLvi, 3, "3", False))
                            End If
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines &= smdot
                            End If
                            sScheduleTotalLines &= oLvi.SubItems.Item(0).Text
                            iAmScheduleTotalLines += 1
                            For k = 1 To oLvi.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & oLvi.SubItems(k).Text
                            Next

                            ' Income and expense are the unsigned field-24 totals of the D and P
                            ' rows. Interest adds up column 6 across the three types.
                            dRecapIncome = dTotals(1, 2)
                            dRecapExpense = dTotals(2, 2)
                            ' Column 6 sums list sub-item 7, which under bmVALREREL80isVALREREL82 is the
                            ' coupon interest.
                            dRecapInterest = dTotals(1, 6) + dTotals(2, 6) + dTotals(3, 6)
                            ' This method never adds to column 8 of dTotals. Because the array is
                            ' local, dRecapOther stays zero in the NET line.
                            Dim dRecapOther As Double = dTotals(1, 8) + dTotals(2, 8) + dTotals(3, 8)
                            Dim iRecapLine As Integer = 0
                            ' The recap block is built only under bmVALREREL80isVALREREL82. "skip" marks a
                            ' line that is left out.
                            If ModFASBClients.bmVALREREL80isVALREREL82 Then
                                For iRecapLine = 1 To 6
                                    Dim sRecapLabel As String = ""
                                    Dim sRecapAmount As String = ""
                                    Select Case iRecapLine
                                        Case 1
                                            sRecapLabel = "Recap"
                                            sRecapLabel = sRecapLabel & " for " & ListView1.Columns.Item(3).Text
                                            sRecapAmount = ""
                                        Case 2
                                            If bField46Active Then
                                                sRecapLabel = "Earned (calculated) "
                                            Else
                                                sRecapLabel = "Calculated "
                                            End If
                                            sRecapLabel &= "Interest"
                                            sRecapAmount = Format(dRecapInterest, "#,##0.00")
                                        Case 3
                                            If bField46Active Then
                                                sRecapLabel = "Plus "
                                            End If
                                            sRecapLabel &= "Income recognition"
                                            sRecapAmount = Format(dRecapIncome, "#,##0.00")
                                            If bColumnFisAcquisitionCosts AndAlso dRecapIncome = 0 Then
                                                sRecapLabel = "skip"
                                                sRecapAmount = ""
                                            End If
                                        Case 4
                                            If bField46Active Then
                                                sRecapLabel = "Minus "
                                            End If
                                            sRecapLabel &= "Expense recognition"
                                            sRecapAmount = Format(dRecapExpense * -1, "#,##0.00")
                                            If (bDoingIssueCosts Or bColumnFisIssueCosts) AndAlso dRecapExpense = 0 Then
                                                sRecapLabel = "skip"
                                                sRecapAmount = ""
                                            End If
                                        Case 5
                                            sRecapLabel = "skip"
                                        Case 6
                                            sRecapLabel = "NET for Period"
                                            ' NET is interest + income - expense + other. Interest
                                            ' 500.00, income 120.00 and expense 80.00 give 540.00.
                                            sRecapAmount = Format(dRecapInterest + dRecapIncome - dRecapExpense + dRecapOther, "#,##0.00")
                                    End Select
                                    If sRecapLabel <> "skip" Then
                                        oLvi = New ListViewItem(sRecapLabel)
                                        ' With UseItemStyleForSubItems set to False, the BackColor
                                        ' set on each sub-item below actually shows; otherwise the
                                        ' item's own style would apply to every cell.
                                        oLvi.UseItemStyleForSubItems = False
                                        With oLvi
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add(sRecapAmount)
                                            If sRecapLabel <> "" Then
                                                .SubItems(0).BackColor = ModColorST3
                                                .SubItems(1).BackColor = ModColorST3
                                                .SubItems(2).BackColor = ModColorST3
                                                .SubItems(3).BackColor = ModColorST3
                                            End If
                                            If iRecapLine = 4 And Not dRecapExpense = 0 And Not dRecapIncome = 0 Then
                                                .SubItems.Add("")
                                            Else
                                                .SubItems.Add("")
                                            End If
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                        End With
                                        If binnermonthsOkayToDisplayListView Then
                                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, oLvi)
                                        End If
                                        If sScheduleTotalLines <> "" Then
                                            sScheduleTotalLines &= smdot
                                        End If
                                        sScheduleTotalLines &= oLvi.SubItems.Item(0).Text
                                        iAmScheduleTotalLines += 1
                                        For k = 1 To oLvi.SubItems.Count - 1
                                            sScheduleTotalLines &= cmChar & oLvi.SubItems(k).Text
                                        Next
                                    End If
                                Next
                            End If

                        Catch
                        End Try

                    End If
                    ' The closing report lines and header changes run only when at least one row
                    ' was listed. Otherwise the report says no records were detected.
                    If ikountImportedOkayRows > 0 Then

                        sRTB2 &= "Total OK Count: " & ikountImportedOkayRows & smFeed
                        Dim dCounterTotal As Double
                        ' The sPrincipal total adds dTotals column 5, which holds field 42, over
                        ' all types.
                        For iKounter = 0 To 3
                            dCounterTotal += dTotals(iKounter, 5)
                        Next
                        sRTB2 &= sPrincipal & ": " & Format(dCounterTotal, "#,##0.00") & smFeed

                        ' The note on matured and paid-off records appears only when iMatured or
                        ' iMaturedEarly is above zero.
                        If iMatured > 0 Or iMaturedEarly > 0 Then
                            sRTB2 &= smFeed
                            sRTB2 &= "Matured and paid off records:" & smFeed
                            sRTB2 &= "     These records are not included in any $Weighted rate calculations at the Group and Totals level." & smFeed
                            sRTB2 &= "     These records will show a remaining Face Value in their Maturity month on the basis the funds have not been received yet.  In subsequent months, Face Falue will drop to zero." & smFeed
                            sRTB2 &= smFeed
                        End If

                        If Not ModFASBClients.bmVALREREL80isVALREREL82 Then
                            sRTB2 &= "Note:  " & ListView1.Columns(3).Text & " recognition can appear inflated due to recognition within a month prior to a Renewal or Modification day." & smFeed
                        End If
                        If iSecondPeriodMonths > 1 Then
                            sRTB2 &= "Balances are ""as of"" ending month." & smFeed
                        End If

                        sRTB2 &= smFeed
                        sRTB2 &= "Double click any record to view an amortization schedule." & smFeed
                        If bmVALREREL10ImportMultipleFees Then
                            sRTB2 &= smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
                            Dim sVALREREL10ColHeader As String = "Deferral"
                            Dim sVALREREL10ImportColumnHeader As String = "Imported"
                            ' Fee column numbers 0 to 4 add a labelled suffix. Number 5 adds "ALL"
                            ' with no space, which gives "DeferralALL". Any other number keeps
                            ' plain "Deferral".
                            Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                Case 0
                                    sVALREREL10ColHeader &= " (B-F)"
                                    sVALREREL10ImportColumnHeader &= " (B-F)"

                                Case 1
                                    sVALREREL10ColHeader &= " 2(P-Q)"
                                    sVALREREL10ImportColumnHeader &= " 2(P-Q)"

                                Case 2
                                    sVALREREL10ColHeader &= " 3(T-U)"
                                    sVALREREL10ImportColumnHeader &= " 3(T-U)"

                                Case 3
                                    sVALREREL10ColHeader &= " 4(X-Y)"
                                    sVALREREL10ImportColumnHeader &= " 4(X-Y)"

                                Case 4
                                    sVALREREL10ColHeader &= " 5(AB-AC)"
                                    sVALREREL10ImportColumnHeader &= " 5(AB-AC)"

                                Case 5
                                    sVALREREL10ColHeader &= "ALL"

                            End Select
                            ' In VALREREL82 mode, column 2 shows the suffixed heading, or plain
                            ' "Deferral" when bmMarketing is set. Otherwise it starts as
                            ' "Deferral", column 10 becomes "Running Deferral", and the imported
                            ' header replaces column 2's text for fee numbers 0 to 4.
                            If ModFASBClients.bmVALREREL80isVALREREL82 Then
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(2).Text = sVALREREL10ColHeader)
                                If ModCustomer.bmMarketing Then
                                    ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(2).Text = "Deferral")
                                End If
                            Else
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(2).Text = "Deferral")
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(10).Text = "Running Deferral")
                                ' A file of fewer columns than a multiple-fee file has no fee headings: the column stays "Deferral".
                                If smVALREREL10ColumnHeadersPTX IsNot Nothing Then
                                Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                    Case 0
                                        ' smVALREREL10ColumnHeadersPTX is indexed from 1, hence the +
                                        ' 1.
                                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(2).Text = smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1))
                                        sVALREREL10ColHeader = ListView1.Columns.Item(2).Text
                                    Case 1
                                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(2).Text = smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1))
                                        sVALREREL10ColHeader = ListView1.Columns.Item(2).Text
                                    Case 2
                                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(2).Text = smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1))
                                        sVALREREL10ColHeader = ListView1.Columns.Item(2).Text
                                    Case 3
                                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(2).Text = smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1))
                                        sVALREREL10ColHeader = ListView1.Columns.Item(2).Text
                                    Case 4
                                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns.Item(2).Text = smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1))
                                        sVALREREL10ColHeader = ListView1.Columns.Item(2).Text
                                End Select
                                End If
                            End If

                            ' Stores whichever heading was settled on above, whether the suffixed
                            ' default or the one read back from column 2.
                            smVALREREL10DeferralDescription = sVALREREL10ColHeader
                        End If
                        ' The error-row count was reset to zero once it was reported, so this
                        ' notice follows bThereWereErrors. That flag is also set by the demo limit
                        ' and the maximum-import limit.
                        If bThereWereErrors And iAmImportErrorCount = 0 Then
                            sRTB2 &= cmBold & cmRed & "Errors:" & smFeed
                            sRTB2 &= cmBold & cmRed & "Please scroll up and review error(s)." & smFeed
                            sRTB2 &= cmBold & cmRed & "     Records with an error were excluded from the listing.  The file must be imported again to included these records in any calculations." & smFeed
                        End If
                        If bThereWereErrors Then
                            ' The error line is stored in sScheduleTotalLines like the other
                            ' summary rows. Only its first cell takes the error color, which works
                            ' because item styling is turned off for its sub-items.
                            oLvi = New ListViewItem("Error(s):  All records not accounted for")
                            With oLvi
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
                            End With
                            '---------------------add 11-15-2008
                            oLvi.UseItemStyleForSubItems = False
                            oLvi.SubItems(0).BackColor = ModColor.FColors.LblError.BackColor
                            If binnermonthsOkayToDisplayListView Then
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, oLvi)
                            End If
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines &= smdot
                            End If
                            sScheduleTotalLines &= oLvi.SubItems.Item(0).Text
                            iAmScheduleTotalLines += 1
                            For k = 1 To oLvi.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & oLvi.SubItems(k).Text
                            Next
                            ' The dialog appears only when at most one calendar month is being
                            ' calculated, so multi-month runs show no message box.
                            If iWasNumberOfCalendarMonthsToCalculate <= 1 Then
                                Dim sMessage = "One or more errors." & smFeed
                                sMessage &= "All records not accounted for." & smFeed
                                sMessage &= "    Please review message that will appear in the upper left white box." & smFeed
                                qsubOK(sMessage, "Errors detected")
                            End If
                        End If
                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                            Label1.Visible = True
                            Label1.BringToFront()
                            Label1.Refresh()
                        End Sub)
                    Else

                        sRTB2 &= "No records detected." & smFeed
                    End If
                    If bThereWereErrors Then
                        ' bErrorWithImport is only ever set here, never cleared.
                        bErrorWithImport = True
                    End If

                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                    End If
                    ' Outside VALREREL82 mode, an EltaLio master sheet reports imported gross
                    ' proceeds. Other files report the running face and proceeds totals, each only
                    ' when nonzero.
                    If Not ModFASBClients.bmVALREREL80isVALREREL82 Then
                        If bImportFileIsEltaLioMasterSheet Then
                            If dmImportedGrossProceeds > 0 Then
                                sRTB2 &= smFeed
                                sRTB2 &= "Total Gross Proceeds column G: " & Format(dmImportedGrossProceeds, "#,##0.00") & smFeed
                            End If
                        Else

                            If dVALREREL80TrackRunningOriginalAndNewLoanBalances <> 0 Then
                                sRTB2 &= "Total running Face Values: " & Format(dVALREREL80TrackRunningOriginalAndNewLoanBalances, "#,##0.00") & smFeed
                            End If
                            If dVALREREL80TrackRunningOriginalAndNewProceeds <> 0 Then
                                sRTB2 &= "Total running Proceeds: " & Format(dVALREREL80TrackRunningOriginalAndNewProceeds, "#,##0.00") & smFeed
                            End If
                        End If
                    End If

                End If

            Else
                sRTB2 &= "Process was canceled." & smFeed
            End If
        Else
            sRTB2 &= "No records were imported." & smFeed
        End If

        ' The report text reaches RTB2 only when list display is enabled, but sRTB2 keeps it
        ' either way.
        If binnermonthsOkayToDisplayListView Then
            ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
        End If
        ' Only sCalcDate is restored. sParAmortizeThruDate and the calendar end month keep the
        ' end-of-period values set on a second pass.
        sCalcDate = SSaveCalcDate

        ' Passing the row count plus one finishes the progress bar, whether the run completed, was
        ' canceled or had nothing to import.
        qsubPBar(alPastedArray.Count + 1, 0, " ")
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        If binnermonthsOkayToDisplayListView Then ModInvokeDelegates.ModInvokeFormStep(Me, AddressOf ListView1.Refresh)
    End Sub

End Class
