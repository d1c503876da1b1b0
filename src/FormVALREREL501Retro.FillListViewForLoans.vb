' Builds the retrospective schedule list view from imported rows and writes a running text recap
' into RTB2. It resets counters and break totals, reads column headers from the first pasted row,
' and then either builds paydown, balance and rate-change lists (first pass) or moves the
' calculation date to the end of a multi-month period (second pass). It runs
' modfunFASBLoanPaymentStream501, then adds a list row for each record in almRecords, with group,
' worksheet and multiple-fee subtotal breaks, followed by file total rows, a net row, a difference
' row and note lines. A second pass needs the alPass1Interest list left by a first pass over
' records in the same order. alindex gets one entry for each row this method adds: the record
' index for a detail row and "No" for any other row.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Partial Public Class FormVALREREL501Retro
    Inherits MasterForm
    ''' <summary>
    ''' Resets the form-level state that the loop later sets, such as the sign-reversal flags and
    ''' the four-fee accumulators, so that totals from an earlier call do not carry into this one.
    ''' </summary>
    Private Sub psubFillListViewForLoans()
        bRetroTotalAdditionalFees = False
        iRetroViewWhichSchedule = 0
        iRetroViewScheduleShowMaxPaydownsRow = 9999

        ' The loop sets these when an expense row's displayed recognition is positive or an income
        ' row's is negative; the note block at the end then grows from three lines to nine.
        bSignsWereReversed = False 'Changed later if needed
        iSignsWereReversed = 0

        ' Cleared before the header parse, so a header row with fewer than 14 parts leaves it
        ' empty rather than holding a value from an earlier import.
        smVALREREL502ColumnHeader13 = ""

        ' Form, cursor and list view changes in this method go through the ModInvokeDelegates
        ' helpers rather than being set directly.
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() Cursor = Cursors.WaitCursor)
        alindex = New ArrayList
        ' In totals-only mode, only the first record processed gets a detail row, shown as a
        ' sample, while every record still feeds all totals.
        If bAlwaysDoTotalsOnly Then
            bDoTotalsOnly = True
        Else
            bDoTotalsOnly = False
        End If
        ' Counts records that reach the row-building step; only its zero value matters, because it
        ' lets the first such record through in totals-only mode.
        Dim iFirstTime As Integer = 0
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        iAmIndividualLoansCount = 0
        ' Slot 0 sums signed field 8, slots 1 and 3 sum signed field 26, slot 2 keeps the last
        ' row's field 19, and slot 4 sums field 19 once per new ID (multiple-fee mode) or once per
        ' row.
        dFourFeesBookValue(0) = 0.0#
        dFourFeesBookValue(1) = 0.0#
        dFourFeesBookValue(2) = 0.0#
        dFourFeesBookValue(3) = 0.0#
        dFourFeesBookValue(4) = 0.0#
        ' Sentinel previous ID, so the first record in multiple-fee mode normally counts as a new
        ' ID in the slot 4 and individual-loan count.
        Dim nFourFeesLastSubId As String = "BeginTheReportWithThisValue"
        ' Seeded from whatever record samRecord holds at this moment; in multiple-fee mode the
        ' loop reseeds it from the first record.
        sFourFeesID = modfunRemoveDiamondsFromID((samRecord(30)), True)
        dFourFeesTotal(1) = 0.0#
        dFourFeesTotal(2) = 0.0#
        dFourFeesTotal(3) = 0.0#
        Dim dTotalOfBookValues As Double = 0.0#
        Dim dTotalOfBalances As Double = 0.0#
        Dim dTotalCountOfLines As Double = 0.0#
        Dim iWksForSubTotalArraySizing, iGrpForSubTotalArraySizing As Integer
        ' First index is the row class (1 income, 2 expense, 3 neither), second index is the
        ' measure (1 field16×field19, 2 field1×field19, 3 field19). Index 0 is not used by the
        ' loop.
        For iWksForSubTotalArraySizing = 1 To 3
            For iGrpForSubTotalArraySizing = 1 To 3
                dGroupTotalExtensions(iWksForSubTotalArraySizing, iGrpForSubTotalArraySizing) = 0.0#
                dWorksheetTotalExtensions(iWksForSubTotalArraySizing, iGrpForSubTotalArraySizing) = 0.0#
                dFileTotalExtensions(iWksForSubTotalArraySizing, iGrpForSubTotalArraySizing) = 0.0#
            Next iGrpForSubTotalArraySizing
        Next iWksForSubTotalArraySizing
        bThereWereErrors = False
        alGraph = New ArrayList
        Dim lvi As ListViewItem
        ' Local per-class totals: row index 0..3 is the class, column 0 is the row count, and
        ' columns 1..6 sum list subitems 2..7 (field 8, recognition, field 25, field 26, field 19,
        ' field 27).
        Dim dTotals(3, 6) As Double
        Dim iLVColumn As Integer


        Dim sLastWorksheetName As String = ""
        Dim sLastGroupName As String = ""
        Dim bAGroupChangeOccurred As Boolean = False
        Dim bAWorksheetChangeOccurred As Boolean = False

        '*** Intialize Worksheet Breaks************************************************
        psubZeroTheWorksheetTotals()
        sLastWorksheetName = ""
        bAWorksheetChangeOccurred = False

        '*** Intialize Group Breaks****************************************************
        psubZeroTheGroupTotals()
        sLastGroupName = ""
        bAGroupChangeOccurred = False
        Dim iCount As Integer = 0
        bUseYield = False 'assume that variablerate does not amortize
        ' The calculation date comes from the DP1 picker in month/day/year form; later date
        ' slicing relies on that fixed layout.
        sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)

        sWasDate = sCalcDate
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = modfunGetAlphaMonthTickYear(sCalcDate))
        almRecords = New ArrayList
        alFASBErrors = New ArrayList
        Dim iOriginalCountOfLines As Integer
        ' Captured before alPastedArray is replaced by the payment stream result, so the final
        ' progress update uses the imported row count.
        iOriginalCountOfLines = alPastedArray.Count
        ' Keeps a copy of the pasted rows as they stood before the payment stream replaces
        ' alPastedArray.
        alReDoArray = New ArrayList
        alReDoArray.AddRange(alPastedArray)

        ' sRTB2 collects every recap line in this method and is written to RTB2 only once, near
        ' the end.
        If bmMarketing = False Then
            sRTB2 = "Rows imported count: " & Format(alPastedArray.Count, "#,##0") & smFeed
        Else
            sRTB2 = ""
        End If

        If alExcelFileNamesAndSheets.Count > 0 Then
            sRTB2 &= "Imported From:" & smFeed

            Dim sTemp As String
            Dim iFiles As Integer
            ' Each entry is split on cmChar into a file part and a sheet part. The file part is
            ' shown only for the first entry unless multiple-file import is allowed, while the
            ' sheet part is always shown indented. An entry without a second part throws at
            ' sFile(1) and is skipped, though its file name may already have been added.
            For iFiles = 0 To alExcelFileNamesAndSheets.Count - 1
                Try
                    sTemp = alExcelFileNamesAndSheets.Item(iFiles)
                    Dim sFile() As String = Split(sTemp, cmChar, , vbTextCompare)
                    If iFiles = 0 Or bmOkayToImportMultipleFiles Then
                        sRTB2 &= sFile(0) & smFeed
                    End If
                    sRTB2 &= "        " & sFile(1) & smFeed
                Catch ex As Exception
                    'DO nothing
                End Try
            Next iFiles
        End If
        ' hhJeLines is always 1 here; it enables the first-row unpack below and is passed to the
        ' payment stream.
        Dim hhJeLines As Integer
        hhJeLines = 1
        Try
            hhJeLines = 1
        Catch ex As Exception
            hhJeLines = 1
        End Try

        ' Headers come from the first pasted row split on cmChar: part 0 becomes the ID column
        ' header, parts 3 and 4 become saFName(4) and saFName(5), and part 5 becomes the principal
        ' header. An exception stops the block at that point but keeps the earlier assignments.
        ' For example, a row with six parts sets everything except the header 13 value, and an
        ' empty alPastedArray sets nothing.
        Try 'column header
            Dim sCol13() As String
            sCol13 = Split(alPastedArray.Item(0), cmChar, , vbTextCompare)
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(0).Text = Trim(sCol13(0)))
            saFName(30) = Trim(sCol13(0))
            saShortFName(30) = saFName(30)
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(6).Text = Trim(sCol13(5)))
            sParOrPrincipal = Trim(sCol13(5))
            sPrincipal = sParOrPrincipal
            saFName(4) = Trim(sCol13(3))
            saShortFName(4) = saFName(4)

            saFName(5) = Trim(sCol13(4))
            saShortFName(5) = saFName(5)

            saFName(19) = Trim(sCol13(5))  'should be from form or tab #19 name
            saShortFName(19) = saFName(19)
            smVALREREL502ColumnHeader13 = UCase(Trim(sCol13(13)))
        Catch ex As Exception

        End Try
        ' Unpacks the first data row as a check; bFirstRowPastedOkay is only ever set to True here
        ' and is never cleared in this method.
        If hhJeLines = 1 And alPastedArray.Count > 0 Then 'then go get the first row of data to get principal/par amount
            modsubVALRERELUnpackFASBRecordVALREREL501(alPastedArray.Item(0), "Row 0", True)
            If bUnpackedOkay = True Then
                bFirstRowPastedOkay = True
            End If
        End If
        alPaydownErrorList = New ArrayList
        'Get cumulative paydowns grouped by month after the accounting start date
        Dim sSaveCalcDate As String
        sSaveCalcDate = sCalcDate
        sCalcDateRetain = sSaveCalcDate
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = modfunGetAlphaMonthTickYear(sCalcDate))
        ' The first pass rebuilds the paydown, balance and rate-change lists and alPass1Interest.
        ' The second pass keeps them and only moves the date.
        If bThisIsSecondPass = False Then
            alPass1Interest = New ArrayList
            alFASBLoanPaydownNumbers = New ArrayList
            alFASBLoanPaydownAmounts = New ArrayList
            alFASBLoanBalanceNumbers = New ArrayList
            alFASBLoanBalanceAmounts = New ArrayList
            alFASBLoanRateChangeNumbers = New ArrayList
            alFASBLoanRateChangeRates = New ArrayList
            If bAllowFASBLoanPaydown Then
                ' The paydown list is built only when paydowns are allowed; otherwise
                ' alPaydownErrorList stays empty.
                alPaydownErrorList = pfunCreatePaydownList(alPastedArray)
            End If
            If bmFASBLoanFeesAreInsteadPrincipal Then
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(6).Text = "Payment")
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(7).Text = "Interest")
            End If
            psubAddBalanceChangesAndPaydownsToRecords()
        Else
            ' Keeps the month/ characters and the /year characters of the MDY date and puts day 15
            ' in between, so "03/31/2024" becomes "03/15/2024". This is a day that exists in every
            ' month before the date is moved forward by iSecondPeriodMonths - 1.
            Dim dTempCalcDate As Date = modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True)
            dTempCalcDate = modAddTime(dTempCalcDate, iSecondPeriodMonths - 1, 1)

            sCalcDate = ChangeDateToMDY(dTempCalcDate)
            sCalcDateRetain = sCalcDate

            Dim sColumnHeader3 As String
            ' Builds a range header from the saved start month to the moved end month, with a
            ' "(Nmos)" suffix. It is applied only when the period is longer than one month.
            sColumnHeader3 = modFunGetAlphaMonth(sSaveCalcDate) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
            sColumnHeader3 = sColumnHeader3 & "(" & iSecondPeriodMonths & "mos)"
            If iSecondPeriodMonths > 1 Then
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = sColumnHeader3)
            End If
            ' When fees are treated as principal, column 7 reads "N/A" for a multi-month period
            ' and "Interest" for a single month, which matches field 27 being zeroed for
            ' multi-month second passes in the loop.
            If bmFASBLoanFeesAreInsteadPrincipal Then
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(7).Text = "N/A")
                If iSecondPeriodMonths = 1 Then
                    ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(7).Text = "Interest")
                End If
            End If
        End If
        ' A cancel set before this point skips all processing, and the recap becomes just
        ' "Canceled".
        If bmCancelPBar = False Then
            If bThisIsSecondPass Then
                ' The graph arrays are resized without Preserve, so their old values are
                ' discarded: they are sized to the period length on a second pass and to 1 on a
                ' first pass.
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

            ' alPastedArray is replaced by the stream's result. The loop below reads almRecords,
            ' which was emptied earlier in this method and is read after this call.
            alPastedArray = modfunFASBLoanPaymentStream501(sCalcDate, True, alPastedArray, hhJeLines)
            ' Paydown errors are merged into the FASB error list and then cleared, so they are not
            ' shown again on the next call.
            If alPaydownErrorList.Count > 0 Then
                alFASBErrors.AddRange(alPaydownErrorList)
            End If
            alPaydownErrorList = New ArrayList 'zero it out

            'reset after 2nd time, keep 1st error list from redisplaying
            If alFASBErrors.Count > 1 Then
                ' Errors are listed from index 1, so item 0 is never printed. A list holding only
                ' one entry shows no error section.
                bThereWereErrors = True
                sRTB2 &= cmRed & cmBold & "Import Errors:" & smFeed
                For iCount = 1 To alFASBErrors.Count - 1
                    sRTB2 &= alFASBErrors.Item(iCount) & smFeed
                Next
                sRTB2 &= smFeed
                If alFASBErrors.Count > imMaxFASBimporterrors Then
                    Call qsubImportErrorCountExceeded(imMaxFASBimporterrors)
                End If
            End If
            ' Cleared after display so the next pass does not repeat this pass's errors.
            alFASBErrors = New ArrayList
            ' Each total row added below is appended as its subitem texts joined by cmChar, with
            ' rows separated by smdot. iAmScheduleTotalLines is also incremented for each note
            ' line, which does not add text here.
            sScheduleTotalLines = "" 'This is PMT STrings used in printing Load Schedule totals
            iAmScheduleTotalLines = 0
            Dim iRows As Integer = 0
            iAmImportErrorCount = 0
            ' With no records from the payment stream, the recap says "No records were imported."
            ' and no rows are added.
            If almRecords.Count > 0 Then

                If Not bAlwaysDoTotalsOnly Then
                    Call qsubPBar(-1, almRecords.Count, "Building list with " & Format(almRecords.Count, "#,##0") & " rows")
                Else
                    Call qsubPBar(-1, almRecords.Count, "Generating SubTotals for " & Format(almRecords.Count, "#,##0") & " records")
                End If
                Dim sRowPD As String = " "
                ' modLVStart pairs with modLVDone after the loop, or with modLVKill when the user
                ' cancels during the loop.
                ModListView.modLVStart()
                For iCount = 0 To almRecords.Count - 1

                    ' Progress is reported, and cancel is checked, only every qfunBumpPbar(count)
                    ' records. After a cancel the loop exits, but the final group and worksheet
                    ' totals and modLVDone still run, and the recap becomes "Process was
                    ' canceled."
                    If (iCount + 1) Mod ModForm.qfunBumpPbar(almRecords.Count) = 0 Then
                        Call qsubPBar(iCount + 1, 0, " ")
                        If bmCancelPBar Then
                            ModListView.modLVKill()
                            Exit For
                        End If
                    End If

                    Call modUnpack(almRecords.Item(iCount))

                    ' The first record seeds the last worksheet name (field 42) and the last group
                    ' name (field 43), so no break fires before it. In multiple-fee mode it also
                    ' seeds the fee ID and adds its field 19 and field 46, because the ID-change
                    ' test below does not fire for it.
                    If iCount = 0 Then
                        sLastWorksheetName = samRecord(42)
                        sLastGroupName = samRecord(43)
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                            sFourFeesID = modfunRemoveDiamondsFromID((samRecord(30)), True)
                            dTotalOfBookValues = dTotalOfBookValues + CDbl(samRecord(19))
                            Try
                                ' A field 46 value that does not convert is skipped silently, so
                                ' blank balances add nothing.
                                dTotalOfBalances = dTotalOfBalances + CDbl(samRecord(46))
                            Catch ex As Exception
                            End Try
                        End If
                    End If

                    ' When fees are treated as principal, field 19 takes field 2's value, or
                    ' "0.00" when field 24 is zero. Field 27 takes the part after a backslash in
                    ' field 22, but only on a first pass or a one-month second pass. For example,
                    ' field 22 "A\B" gives field 27 "B", and field 22 with no backslash leaves
                    ' "0.00".
                    If bmFASBLoanFeesAreInsteadPrincipal Then
                        samRecord(19) = samRecord(2) 'if fees are lumped then do that
                        If CDbl(samRecord(24)) = 0.0# Then
                            samRecord(19) = "0.00"
                        End If
                        samRecord(27) = "0.00"
                        If bThisIsSecondPass = False Or iSecondPeriodMonths = 1 Then
                            Dim sTemp() As String 'remember excel is delimited by a backslash
                            sTemp = Split(samRecord(22), "\", , vbTextCompare)
                            If UBound(sTemp) > 0 Then
                                samRecord(27) = sTemp(1)
                            End If
                        Else
                            samRecord(27) = "0.00"
                        End If
                    End If

                    If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                        ' The test runs before this record's row is added, so the subtotal for the
                        ' previous ID is placed above the first row of the new ID. Field 19 and
                        ' field 46 are added once per ID change, not once per row.
                        If sFourFeesID <> modfunRemoveDiamondsFromID((samRecord(30)), True) Then 'if different create totals and continue
                            dTotalOfBookValues = dTotalOfBookValues + CDbl(samRecord(19))
                            Try
                                dTotalOfBalances = dTotalOfBalances + CDbl(samRecord(46))
                            Catch ex As Exception
                            End Try
                            If bDoTotalsOnly = False Then
                                'Inserts a "sub"11 total line in listview for group of multiple fee totals
                                Call psubMultipleFeeIDTotals(samRecord(30))
                            Else
                                sFourFeesID = modfunRemoveDiamondsFromID((samRecord(30)), True)
                            End If
                        End If
                    Else
                        ' Without multiple fees every row is a separate record, so each row's
                        ' field 46 counts toward the balance total.
                        Try
                            dTotalOfBalances = dTotalOfBalances + CDbl(samRecord(46))
                        Catch ex As Exception
                        End Try
                    End If

                    ' The group name is updated before psubDisplayGroupTotals is called, so the
                    ' call gets the new name. The worksheet break below passes the old name first
                    ' and updates it afterwards.
                    If sLastGroupName <> samRecord(43) Then 'then group break needed
                        sLastGroupName = samRecord(43) 'new group name for next iteration
                        psubDisplayGroupTotals(sLastGroupName)
                        bAGroupChangeOccurred = True
                    End If
                    ' On the last record, after any group change, the closing group is named
                    ' smVALREREL10FinalGroupName. If that name is already in use, a fallback label is
                    ' used so the final break still has a distinct name.
                    If iCount = almRecords.Count - 1 Then
                        If bAGroupChangeOccurred Then
                            If sLastGroupName = smVALREREL10FinalGroupName Then
                                sLastGroupName = "Group final but not assigned in worksheet"
                            Else
                                sLastGroupName = smVALREREL10FinalGroupName
                            End If

                        End If

                    End If

                    ' A worksheet break passes the name of the worksheet that just ended, then
                    ' switches to the new one.
                    If sLastWorksheetName <> samRecord(42) Then 'then worksheet break needed
                        psubDisplayWorksheetTotals(sLastWorksheetName)
                        sLastWorksheetName = samRecord(42) 'new worksheetname break for next iteration
                        bAWorksheetChangeOccurred = True

                    End If

                    ' Needs a date in field 36 and a '*' in the ID, but iMaturedEarly counts only
                    ' when '*' is the ID's last character. For example, "L100*" counts and "L*100"
                    ' does not.
                    If samRecord(36) <> "" AndAlso InStr(samRecord(30), "*") > 0 Then 'we have a loan that matured early or set to now + 1 per
                        Dim sChar As String
                        Try
                            sChar = samRecord(30).Substring(Len(samRecord(30)) - 1, 1)
                            If sChar = "*" Then
                                iMaturedEarly += 1
                            End If
                        Catch ex As Exception
                            'should never happen
                        End Try
                    End If
                    ' On the first pass, each record's field 25 minus field 24 is stored at its
                    ' record index, or "0.00" if either fails to convert. On the second pass,
                    ' field 24 becomes field 25 minus that stored value and the record is repacked
                    ' into almRecords. For example, a first pass with 1,000 and 100 stores 900,
                    ' and a second-pass field 25 of 1,300 gives 400.
                    If bThisIsSecondPass = False Then
                        Try
                            alPass1Interest.Add(CDec(samRecord(25)) - CDec(samRecord(24)))
                        Catch ex As Exception
                            alPass1Interest.Add("0.00")
                        End Try
                    Else
                        Try
                            ' If the first-pass list has fewer items than there are records, or a
                            ' value fails to convert, the exception leaves field 24 unchanged for
                            ' this record.
                            Dim cpx As Decimal = CDec(alPass1Interest.Item(iCount))
                            cpx = CDec(samRecord(25)) - cpx
                            samRecord(24) = Format(cpx, "#,##0.00")
                            almRecords.Item(iCount) = modPack()
                        Catch ex As Exception

                        End Try
                    End If

                    ' Field 6 decides the sign: an "E" row's recognition is negated when
                    ' bDisplayExpenseAsNegative is set. The reversal check then uses that
                    ' displayed value. For example, with the flag set, an expense of 50 shows as
                    ' -50 and is not reversed, while an expense of -50 shows as 50 and is counted
                    ' as reversed.
                    Dim dTemp As Double = CDbl(samRecord(24))
                    If dTemp <> 0 Then
                        If samRecord(6) = "E" Then
                            If bDisplayExpenseAsNegative Then
                                dTemp *= -1
                            End If
                        End If
                    End If
                    Dim bSignWasReversed As Boolean = False 'Assume not reversed
                    Select Case samRecord(6)
                        Case "E"
                            If dTemp > 0.0# Then
                                bSignsWereReversed = True
                                bSignWasReversed = True
                                iSignsWereReversed += 1
                            End If
                        Case "I"
                            If dTemp < 0.0# Then
                                bSignsWereReversed = True
                                bSignWasReversed = True
                                iSignsWereReversed += 1
                            End If
                    End Select

                    ' For expense rows, principal amortization and book value are negated before
                    ' they are added to the four-fee accumulators, so slots 0, 1 and 3 are net
                    ' figures.
                    Dim dPrinAmort As Double = CDbl(samRecord(26))
                    Dim dBookVal As Double = CDbl(samRecord(8))
                    If samRecord(6) = "E" Then
                        dPrinAmort = dPrinAmort * -1
                        dBookVal = dBookVal * -1
                    End If
                    dFourFeesBookValue(0) += dBookVal
                    dFourFeesBookValue(1) += dPrinAmort
                    dFourFeesBookValue(2) = CDbl(samRecord(19))
                    dFourFeesBookValue(3) += dPrinAmort
                    ' Slot 4 and the individual-loan count grow only when the diamond-stripped ID
                    ' differs from the previous row's ID, so only consecutive repeats are merged.
                    ' For example, IDs A, A, B, A count as three.
                    If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                        'Eliminates duplicate "first" rows in case of 1st 3 row fee pound out
                        Dim nFourFeeSubId As String = modfunRemoveDiamondsFromID((samRecord(30)), True)
                        If nFourFeeSubId <> nFourFeesLastSubId Then 'If "SAME"
                            dFourFeesBookValue(4) = (dFourFeesBookValue(4) + CDbl(samRecord(19)))
                            nFourFeesLastSubId = nFourFeeSubId
                            iAmIndividualLoansCount = (iAmIndividualLoansCount + 1)
                        End If
                    Else
                        dFourFeesBookValue(4) += CDbl(samRecord(19))
                        iAmIndividualLoansCount = (iAmIndividualLoansCount + 1)
                    End If
                    ' Only rows with nonzero recognition feed dFourFeesTotal: slot 1 gets
                    ' recognition, slot 3 gets field 19, and slot 2 gets field16×field19.
                    If bmVALREREL10CreateMultipleRecordsForMultipleFees AndAlso dTemp <> 0 Then
                        dFourFeesTotal(1) += dTemp
                        dFourFeesTotal(3) += CDbl(samRecord(19))
                        Try
                            dFourFeesTotal(2) += CDbl(samRecord(16)) * CDbl(samRecord(19))

                        Catch ex As Exception
                        End Try
                    End If
                    ' Any exception in this block skips the rest of it for the current record,
                    ' including iRows. Such a record is left out of the OK count and possibly out
                    ' of the totals.
                    Try
                        'note: ID line must be security ID
                        Dim dID As String = samRecord(30)
                        ' An early payoff date is appended to the ID text that is shown, not to
                        ' field 30 itself.
                        If samRecord(36) <> "" Then
                            Try
                                dID = dID & "EarlyPayoff:" & ShowAnyDate(samRecord(36))
                            Catch
                            End Try

                        End If

                        ' The detail row's columns, in order: ID, field 16, field 8, bracketed
                        ' recognition, field 25, field 26, field 19, field 27, month of field 3,
                        ' field 7, field 1, class letter, and field 54 with any field 53 appended.
                        lvi = ModListView.pfunLVNewWHITEFiller(modfunRemoveDiamondsFromID((dID), False))
                        With lvi
                            .SubItems.Add(samRecord(16))
                            .SubItems.Add(samRecord(8))
                            .SubItems.Add(modbrackets(dTemp))
                            .SubItems.Add(samRecord(25))
                            .SubItems.Add(samRecord(26))
                            .SubItems.Add(samRecord(19))
                            .SubItems.Add(samRecord(27))
                            .SubItems.Add(modfunGetAlphaMonthTickYear(samRecord(3)))
                            .SubItems.Add(samRecord(7)) 'accrualtype
                        End With

                        lvi.SubItems.Add(samRecord(1))
                        ' The class picks the totals row. It is 1 ("I") when field 4 exceeds field
                        ' 5 and 2 ("E") otherwise, so equal nonzero values go to expense. When
                        ' both are zero it is 3 ("N"), or 1 when fees are treated as principal.
                        ' For example, 5.0 against 4.5 gives 1, and 4.0 against 4.0 gives 2. This
                        ' class can differ from field 6, which drives the sign handling.
                        Dim index As Integer = 3
                        Dim dGrossCouponRate As Double = CDbl(samRecord(4))
                        Dim dGrossPremium As Double = CDbl(samRecord(5))
                        If dGrossCouponRate = 0.0# And dGrossPremium = 0.0# Then
                            index = 3
                            sRowPD = "N"
                            If bmFASBLoanFeesAreInsteadPrincipal Then
                                index = 1
                                sRowPD = "I"
                            End If
                        Else
                            If dGrossCouponRate > dGrossPremium Then
                                index = 1
                                sRowPD = "I"
                            Else
                                index = 2
                                sRowPD = "E"
                            End If
                        End If
                        lvi.SubItems.Add(sRowPD)
                        Dim sData54 As String = samRecord(54)

                        If Trim(samRecord(53)) <> "" Then 'used to be 34
                            sData54 &= samRecord(53)
                        End If
                        lvi.SubItems.Add(sData54)
                        ' A detail row is added when not in totals-only mode, or for the first
                        ' record. alindex gets the record's index in almRecords so that a list row
                        ' can be traced back to its record. Reversed rows are passed to pfunLVBlue
                        ' with "5" instead of "3".
                        If bDoTotalsOnly = False Or iFirstTime = 0 Then
                            If bDoTotalsOnly = True Then
                                lvi.SubItems(0).Text = "SubTotals Only:  First record is shown as a sample"
                            End If
                            If bSignWasReversed = False Then

                                Call modLVAdd(ListView1, pfunLVBlue(lvi, 3, "3", False))
                            Else
                                Call modLVAdd(ListView1, pfunLVBlue(lvi, 3, "5", False))

                            End If
                            alindex.Add(CStr(iCount))
                        End If
                        iFirstTime += 1
                        ' On the last record, the closing multiple-fee subtotal is added after
                        ' that record's own row, because the ID-change test above only ever closes
                        ' the previous ID.
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees AndAlso bDoTotalsOnly = False AndAlso iCount = almRecords.Count - 1 Then
                            'Inserts a "sub"11 total line in listview for group of multiple fee totals
                            Call psubMultipleFeeIDTotals(samRecord(30))
                        End If
                        Try
                            ' IDs containing '*' anywhere are left out of the rate-weighting sums
                            ' at the group, worksheet and file levels; the recap note about
                            ' $Weighted rates refers to this.
                            If InStr(samRecord(30), "*") = 0 Then 'means excludes what belongs in here
                                dGroupTotalExtensions(index, 1) = dGroupTotalExtensions(index, 1) + (CDbl(samRecord(16)) * CDbl(samRecord(19)))
                                dGroupTotalExtensions(index, 2) = dGroupTotalExtensions(index, 2) + (CDbl(samRecord(1)) * CDbl(samRecord(19)))
                                dGroupTotalExtensions(index, 3) = dGroupTotalExtensions(index, 3) + (CDbl(samRecord(19)))

                                dWorksheetTotalExtensions(index, 1) = dWorksheetTotalExtensions(index, 1) + (CDbl(samRecord(16)) * CDbl(samRecord(19)))
                                dWorksheetTotalExtensions(index, 2) = dWorksheetTotalExtensions(index, 2) + (CDbl(samRecord(1)) * CDbl(samRecord(19)))
                                dWorksheetTotalExtensions(index, 3) = dWorksheetTotalExtensions(index, 3) + (CDbl(samRecord(19)))

                                dFileTotalExtensions(index, 1) = dFileTotalExtensions(index, 1) + (CDbl(samRecord(16)) * CDbl(samRecord(19)))
                                dFileTotalExtensions(index, 2) = dFileTotalExtensions(index, 2) + (CDbl(samRecord(1)) * CDbl(samRecord(19)))
                                dFileTotalExtensions(index, 3) = dFileTotalExtensions(index, 3) + (CDbl(samRecord(19)))
                            End If
                        Catch
                        End Try

                        ' Column sums are read back from the row's own subitem texts, so they
                        ' total what is displayed; column 2 is the signed recognition and column 5
                        ' is field 19.
                        dTotals(index, 0) = dTotals(index, 0) + 1 'increment number of lines from one to n

                        For iLVColumn = 1 To 6 'assumes that the column # of the third tickmonthtext 3+3=6
                            If iLVColumn = 2 Then
                                dTotals(index, iLVColumn) = dTotals(index, iLVColumn) + CDbl(lvi.SubItems(iLVColumn + 1).Text)
                            Else
                                dTotals(index, iLVColumn) = dTotals(index, iLVColumn) + CDbl(lvi.SubItems(iLVColumn + 1).Text)
                            End If

                        Next iLVColumn
                        ' Form-level dWorksheetTotals and dGroupTotals get the same count and
                        ' column sums as dTotals, for use by the break totals.
                        dWorksheetTotals(index, 0) = dWorksheetTotals(index, 0) + 1 'increment number of lines from one to n
                        For iLVColumn = 1 To 6 'assumes that the column # of the third tickmonthtext 3+3=6

                            dWorksheetTotals(index, iLVColumn) = dWorksheetTotals(index, iLVColumn) + CDbl(lvi.SubItems(iLVColumn + 1).Text)

                        Next iLVColumn

                        dGroupTotals(index, 0) = dGroupTotals(index, 0) + 1 'increment number of lines from one to n
                        For iLVColumn = 1 To 6 'assumes that the column # of the third tickmonthtext 3+3=6

                            dGroupTotals(index, iLVColumn) = dGroupTotals(index, iLVColumn) + CDbl(lvi.SubItems(iLVColumn + 1).Text)

                        Next iLVColumn
                        iRows += 1
                    Catch ex As Exception
                        ex.ToString()
                    End Try


                Next

                ' The closing group and worksheet totals are added only if at least one break
                ' happened during the loop, so a file with a single group gets no group total row
                ' from this step.
                If bAGroupChangeOccurred Then

                    psubDisplayGroupTotals(sLastGroupName)
                End If
                If bAWorksheetChangeOccurred Then
                    psubDisplayWorksheetTotals(sLastWorksheetName) 'get the very last one
                End If

                modLVDone(ListView1)
                If bmCancelPBar = False Then
                    If almRecords.Count > 0 Then
                        sRTB2 &= "Recap:" & smFeed
                        Dim currentTotal As Double
                        Dim iDisplayCount As Integer = 0
                        iAmImportErrorCount = 0
                        ' One file-total row per class that has rows; class 0 is never filled by
                        ' the loop, so its row never appears. The weighted rates divide the
                        ' extension sums by the field 19 sum. For example, 5,000 over 100,000
                        ' gives "0.05000". The class letter comes from sPD: its second character
                        ' for income and its first for expense.
                        For iCount = 0 To 3
                            currentTotal = dTotals(iCount, 2)
                            Dim sAnnotation As String = "None"
                            sRowPD = "N"
                            Select Case iCount

                                Case 0
                                    sAnnotation = "None"
                                Case 1 'INteretst
                                    sAnnotation = sIncome
                                    sRowPD = sPD.Substring(1, 1)
                                    If bAWorksheetChangeOccurred = True Or bAGroupChangeOccurred = True Then

                                    End If
                                Case 2 'EXPENSE
                                    sAnnotation = sExpense
                                    sRowPD = sPD.Substring(0, 1)

                                Case 3
                            End Select
                            If dTotals(iCount, 0) > 0.0# Then
                                iDisplayCount = (iDisplayCount + 1)
                                Dim ti1 As String = ""
                                Dim ti2 As String = ""
                                If dFileTotalExtensions(iCount, 1) <> 0.0# And dFileTotalExtensions(iCount, 3) <> 0.0# Then
                                    Try
                                        ti1 = Format(dFileTotalExtensions(iCount, 1) / dFileTotalExtensions(iCount, 3), "#0.00000")
                                    Catch
                                        ti1 = ""

                                    End Try

                                End If

                                If dFileTotalExtensions(iCount, 2) <> 0.0# And dFileTotalExtensions(iCount, 3) <> 0.0# Then
                                    Try

                                        ti2 = Format(dFileTotalExtensions(iCount, 2) / dFileTotalExtensions(iCount, 3), "#0.00000")
                                    Catch
                                        ti2 = ""

                                    End Try

                                End If

                                Dim sLine As String = "File totals: " & sAnnotation & "   " & "Count: " & Format(dTotals(iCount, 0), "#,##0")
                                If ti1 <> "" Or ti2 <> "" Then
                                    sLine = sLine & "   Rates are $Weighted"
                                End If
                                lvi = ModListView.pfunLVNewWHITEFiller(sLine)
                                lvi.BackColor = ModColorST3
                                With lvi
                                    .SubItems.Add(ti1) 'shows as rate changes
                                    .SubItems.Add(Format((dTotals(iCount, 1)), "#,##0.00"))
                                    .SubItems.Add(modbrackets(currentTotal))
                                    .SubItems.Add(Format((dTotals(iCount, 3)), "#,##0.00"))
                                    .SubItems.Add(Format((dTotals(iCount, 4)), "#,##0.00"))
                                    .SubItems.Add(Format((dTotals(iCount, 5)), "#,##0.00")) 'arrayIndex'
                                    .SubItems.Add(Format((dTotals(iCount, 6)), "#,##0.00")) 'arrayIndex'
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(ti2)
                                    .SubItems.Add(sRowPD)
                                    .SubItems.Add("")
                                End With

                                ' Income and expense totals are styled through pfunLVBlue, while
                                ' class 3 is added as it is. Every total row gets "No" in alindex
                                ' because it has no record behind it.
                                If iCount = 1 Or iCount = 2 Then
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvi, 3, "3", False))
                                    alindex.Add("No")
                                Else
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                    alindex.Add("No")
                                End If
                                If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                sScheduleTotalLines &= (lvi.SubItems(0).Text)

                                iAmScheduleTotalLines += 1
                                Dim ti As Integer
                                For ti = 1 To lvi.SubItems.Count - 1
                                    sScheduleTotalLines &= cmChar & lvi.SubItems(ti).Text
                                Next


                                ' The income and expense recap lines quote the column 3 header,
                                ' which is the month or period range set earlier.
                                If iCount = 1 Or iCount = 2 Then
                                    sRTB2 &= sAnnotation & " Total recognition for " & ListView1.Columns(3).Text & ": " & lvi.SubItems(3).Text & smFeed
                                Else
                                    sRTB2 &= sAnnotation & smFeed
                                End If
                                sRTB2 &= lvi.SubItems(1).Text & smFeed
                                If Not (bmFASBLoanFeesAreInsteadPrincipal) Then
                                    sRTB2 &= sParOrPrincipal & ": " & lvi.SubItems(6).Text & smFeed
                                End If
                                sRTB2 &= "-------------------" & smFeed

                            End If
                        Next iCount

                        ' Adds a combined row when more than one class has rows. Class 2 and class
                        ' 3 extensions are folded into class 1 of dFileTotalExtensions after class
                        ' 1's own row has been shown, so the rates here cover all weighted rows.
                        If iDisplayCount > 1 AndAlso (bmFASBLoanFeesAreInsteadPrincipal = False) Then

                            dFileTotalExtensions(1, 1) = dFileTotalExtensions(1, 1) + (dFileTotalExtensions(2, 1) + dFileTotalExtensions(3, 1))
                            dFileTotalExtensions(1, 2) = dFileTotalExtensions(1, 2) + (dFileTotalExtensions(2, 2) + dFileTotalExtensions(3, 2))
                            dFileTotalExtensions(1, 3) = dFileTotalExtensions(1, 3) + (dFileTotalExtensions(2, 3) + dFileTotalExtensions(3, 3))


                            Dim ti1 As String = ""
                            Dim ti2 As String = ""
                            If dFileTotalExtensions(1, 1) <> 0.0# And dFileTotalExtensions(1, 3) <> 0.0# Then
                                Try
                                    ti1 = Format(dFileTotalExtensions(1, 1) / dFileTotalExtensions(1, 3), "#0.00000")
                                Catch
                                    ti1 = ""

                                End Try

                            End If
                            If dFileTotalExtensions(1, 2) <> 0.0# And dFileTotalExtensions(1, 3) <> 0.0# Then
                                Try
                                    ti2 = Format(dFileTotalExtensions(1, 2) / dFileTotalExtensions(1, 3), "#0.00000")
                                Catch
                                    ti2 = ""

                                End Try

                            End If

                            ' Adds income and expense recognition as absolute values. For example,
                            ' 1,200 and -300 give 1,500. It is set only in this branch, so
                            ' otherwise the journal line is left out of the recap.
                            dTotalCountOfLines = Math.Abs(dTotals(1, 2)) + Math.Abs(dTotals(2, 2))
                            sRowPD = ""
                            Dim sTotalLineXtra As String = ": Net Income recap"
                            ' The count covers classes 1 to 3, and the recognition column sums
                            ' classes 1 and 2 only.
                            Dim sLine As String = "File totals" & sTotalLineXtra & "   " & "Count: " & Format(dTotals(1, 0) + dTotals(2, 0) + dTotals(3, 0), "#,##0")
                            If ti1 <> "" Or ti2 <> "" Then
                                sLine = sLine & "   Rates are $Weighted"
                            End If
                            lvi = pfunLVNewWHITEFiller(sLine)
                            lvi.BackColor = ModColorST3
                            With lvi
                                .SubItems.Add(ti1) 'shows as rate changes
                                .SubItems.Add(Format(((dTotals(1, 1)) + dTotals(2, 1) + dTotals(3, 1)), "#,##0.00"))
                                .SubItems.Add(modbrackets((dTotals(1, 2)) + dTotals(2, 2)))  'totalline
                                .SubItems.Add(Format((dTotals(1, 3) + dTotals(2, 3)) + dTotals(3, 3), "#,##0.00"))
                                .SubItems.Add(Format((dTotals(1, 4) + dTotals(2, 4)) + dTotals(3, 4), "#,##0.00"))
                                .SubItems.Add(Format((dTotals(1, 5) + dTotals(2, 5)) + dTotals(3, 5), "#,##0.00"))
                                .SubItems.Add(Format((dTotals(1, 6) + dTotals(2, 6)) + dTotals(3, 6), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add(ti2)
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvi, 3, "3", False))
                            alindex.Add("No")
                            If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                            sScheduleTotalLines &= (lvi.SubItems(0).Text)

                            iAmScheduleTotalLines += 1
                            Dim ti As Integer
                            For ti = 1 To lvi.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & lvi.SubItems(ti).Text
                            Next
                        End If
                        ' Needs nonzero principal amortization (slot 3) and field 19 (slot 4).
                        ' Subitems 1, 3 and 10 are copied from the last list row, which is
                        ' whichever total row was added just before. Columns 5 to 7 show slot 3,
                        ' slot 4 and their difference. For example, 10,000 minus 2,500 gives
                        ' 7,500.
                        If (iDisplayCount > 1 Or bmVALREREL10CreateMultipleRecordsForMultipleFees) AndAlso (dFourFeesBookValue(3) <> 0.0# And dFourFeesBookValue(4) <> 0.0#) Then

                            Try 'differences are in columns 1 through 4 (0 to 3) and 5 & 6 are duplicate numbers
                                Dim sLine As String = "Income Totals - Expense Totals"
                                If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                                    sLine = sLine & " for " & Format(iAmIndividualLoansCount, "#0") & " individual records"
                                End If
                                lvi = ModListView.pfunLVNewWHITEFiller(sLine)
                                With lvi
                                    .SubItems.Add(ListView1.Items(ListView1.Items.Count - 1).SubItems(1).Text)
                                    .SubItems.Add(modbrackets((dTotals(1, 1) - dTotals(2, 1)) - dTotals(3, 1)))  'arrayIndex'
                                    .SubItems.Add(ListView1.Items(ListView1.Items.Count - 1).SubItems(3).Text)
                                    Dim dNetBookValues As Double = Math.Abs(dTotals(1, 3) - dTotals(2, 3) - dTotals(3, 3))
                                    .SubItems.Add(modbrackets(dNetBookValues))  'arrayIndex'
                                    .SubItems.Add(Format(dFourFeesBookValue(3), "#,##0.00"))
                                    .SubItems.Add(Format(dFourFeesBookValue(4), "#,##0.00"))
                                    .SubItems.Add(Format(dFourFeesBookValue(4) - dFourFeesBookValue(3), "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add(ListView1.Items(ListView1.Items.Count - 1).SubItems(10).Text)
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With

                                ' Each cell's own color applies only once item style is turned
                                ' off; the loop covers the 13 cells this row holds (the ID and 12
                                ' subitems).
                                lvi.UseItemStyleForSubItems = False
                                Dim itemCount As Integer = 0
                                For itemCount = 0 To 12


                                    lvi.SubItems(itemCount).BackColor = FormTestColors.LblClassicGrayLighter.BackColor


                                Next


                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvi, 0, "3", True))
                                alindex.Add("No")
                                If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                sScheduleTotalLines &= (lvi.SubItems(0).Text)

                                iAmScheduleTotalLines += 1
                                Dim ti As Integer
                                For ti = 1 To lvi.SubItems.Count - 1
                                    sScheduleTotalLines &= cmChar & lvi.SubItems(ti).Text
                                Next
                            Catch ex As Exception
                                ex.ToString()

                            End Try
                        End If


                        ' The recap is written only when at least one record got through the
                        ' row-building step. The principal total sums column 5 (field 19) across
                        ' all classes.
                        If iRows > 0 Then
                            Dim dPrincipalTotal As Double
                            For iCount = 0 To 3
                                dPrincipalTotal += (dTotals(iCount, 5))
                            Next iCount
                            sRTB2 &= "Total OK Count: " & Format(iRows, "#,##0") & smFeed
                            If Not (bmFASBLoanFeesAreInsteadPrincipal) Then
                                sRTB2 &= sPrincipal & ": " & Format(dPrincipalTotal, "#,##0.00") & smFeed
                                If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                                    If dTotalOfBookValues <> 0.0# Then
                                        sRTB2 &= "NonDuplicated " & sPrincipal & ": " & Format(dTotalOfBookValues, "#,##0.00") & smFeed
                                    End If
                                End If
                                If dTotalOfBalances <> 0.0# Then
                                    If bmVALREREL310IsActive Then
                                        sRTB2 &= "Imported Current Balances: " & Format(dTotalOfBalances, "#,##0.00") & smFeed
                                    Else
                                        sRTB2 &= "Imported Original Balances: " & Format(dTotalOfBalances, "#,##0.00") & smFeed
                                    End If
                                End If
                                If dTotalCountOfLines <> 0.0# Then
                                    sRTB2 &= "Journal total debits and credits: " & Format(dTotalCountOfLines, "#,##0.00") & smFeed
                                End If
                            End If
                            If iSecondPeriodMonths > 1 Then
                                sRTB2 &= "Accumulated and Balances are ""as of"" ending month." & smFeed
                            End If
                            If iMaturedEarly > 0 Then
                                sRTB2 &= "ID* = Early Payoff Column O count: " & CStr(iMaturedEarly) & smFeed
                                sRTB2 &= "     Excluded from $Weighted rate calculations" & smFeed
                            End If
                            sRTB2 &= "Double click any row record to view its entire schedule." & smFeed

                            If bThereWereErrors Then
                                sRTB2 &= cmRed & "Please note above error(s) or warning(s)." & smFeed
                            End If

                            ' The column 2 header starts as saFName(4), becomes saFName(5) when
                            ' only expense has field 8 totals, and both names when both do. A
                            ' positive column number then overrides it: 1 to 3 select a header
                            ' from smVALREREL10ColumnHeadersPTX, with a letter-range suffix when
                            ' fees come from Excel, and 4 or more give "ALL".
                            If bmVALREREL10ImportMultipleFees Then
                                sRTB2 &= smFeed & smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
                                Dim sTempHeader As String = "Deferral"
                                sTempHeader = saFName(4)
                                If dTotals(1, 1) > 0.0# And dTotals(2, 1) = 0.0# Then
                                    sTempHeader = saFName(4)
                                End If
                                If dTotals(1, 1) = 0.0# And dTotals(2, 1) > 0.0# Then
                                    sTempHeader = saFName(5)
                                End If
                                If dTotals(1, 1) > 0.0# And dTotals(2, 1) > 0.0# Then
                                    sTempHeader = saFName(4) & " & " & saFName(5)
                                End If
                                Try
                                    If imVALREREL10ImportMultipleFeesColumnNumber > 0 Then
                                        If imVALREREL10ImportMultipleFeesColumnNumber < 4 Then
                                            sTempHeader = smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1)
                                            If bmVALREREL310ImportFeesFromExcel Then
                                                Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                                    Case 0
                                                    Case 1
                                                        sTempHeader &= " (P-Q)"
                                                    Case 2
                                                        sTempHeader &= " (T-U)"
                                                    Case 3
                                                        sTempHeader &= " (X-Y)"
                                                End Select
                                            End If
                                        Else
                                            sTempHeader = "ALL"
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(2).Text = sTempHeader)
                                smVALREREL10DeferralDescription = sTempHeader
                                lvi = ModListView.pfunLVNewWHITEFiller(smVALREREL10ImportMultipleFeesTheirColumnHeaders)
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

                            ' The error marker row gets one blank subitem for each column after
                            ' the first, so its width follows the list's current column count.
                            If bThereWereErrors Then
                                lvi = ModListView.pfunLVNewWHITEFiller("Error(s)")
                                For iCount = 1 To ListView1.Columns.Count - 1
                                    lvi.SubItems.Add(" ")
                                Next
                                lvi.UseItemStyleForSubItems = False
                                lvi.SubItems(0).BackColor = FColors.LblError.BackColor
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                alindex.Add("No")
                            End If

                            ' Note lines follow the totals: three always, and six more explaining
                            ' reversed signs when any record was reversed, with the count line
                            ' highlighted.
                            If almRecords.Count > 0 Then
                                Dim iReverseSignWarningCount As Integer
                                Dim sLVLine As String
                                iReverseSignWarningCount = 3
                                If bSignsWereReversed Then
                                    iReverseSignWarningCount = 9
                                End If
                                For iCount = 1 To iReverseSignWarningCount
                                    sLVLine = ""
                                    Select Case iCount
                                        Case 1
                                            sLVLine = "About monthly recognition in column " & ListView1.Columns(3).Text
                                        Case 2
                                            sLVLine = "     Income is normally a positive value."
                                        Case 3
                                            sLVLine = "     Expense is normally a negative (value)."
                                        Case 4

                                            sLVLine = CStr(iSignsWereReversed) & modfunPlural(iSignsWereReversed, " record has", " records have") & " an OPPOSITE sign this month."
                                        Case 5
                                            sLVLine = "A Retrospective calculation is recapturing an amount"
                                        Case 6
                                            sLVLine = "greater than what this month's recognition was to have been."

                                        Case 7
                                            sLVLine = "In such a case, the Journal Voucher will reverse the sign."
                                        Case 8
                                            sLVLine = "     A negative credit will be posted as a debit."
                                        Case 9
                                            sLVLine = "     A positive debit will be posted as a credit."
                                        Case Else
                                            sLVLine = ""
                                    End Select
                                    lvi = ModListView.pfunLVNewWHITEFiller(sLVLine)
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
                                    iAmScheduleTotalLines += 1
                                    If iCount = 4 Then
                                        lvi.UseItemStyleForSubItems = False
                                        lvi.SubItems(0).BackColor = ModColorST5
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                    Else
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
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
                        ' The menus are enabled whenever the run was not canceled and records
                        ' exist, even if no record reached the OK count.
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

                ' Moves the progress bar past the imported row count so it shows completion.
                Call qsubPBar(iOriginalCountOfLines + 1, 0, " ")
            Else
                sRTB2 &= "No records were imported." & smFeed

            End If
        Else
            sRTB2 = "Canceled" & smFeed
        End If

        ' RTB2 gets the whole recap in one call, including the canceled and no-record messages.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)

        ' Restores the picker date that the second pass moved forward, so later code sees the date
        ' the user chose.
        sCalcDate = sSaveCalcDate
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ModInvokeDelegates.ModInvokeFormStep(Me, AddressOf ListView1.Refresh)
    End Sub 'Fills Listview

End Class
