' Turns the pasted worksheet rows in alPastedArray into the grid in ListView1, the status text
' shown in RTB2, the journal voucher lists alKeepJV1 and alkeepJV2, and the graph rows in alGraph.
' Each row goes through pfunIsSamRecordOkayForPPQ, and the row's fields are then read from the
' shared samRecord array. Data rows add into running totals kept in aSDArray; SC, SD, ST and GT
' marker rows print and clear their own level of those totals, and SD markers also feed
' per-account recaps. After the loop come the totals row, the SD and LD recap sections, the
' cancellation summary and the status text, then graph rows whose account names are resolved
' through the alDebit and alCredit lists built by the marker rows. A second pass
' (bThisIsSecondPass) reads alPass1Interest, which holds one entry per row added to alReDoArray,
' so the two lists must stay in step, and the calculation date and amCF(1) and amCF(2) are changed
' during the run and restored at the end.
Partial Public Class FormVALREREL17
    Inherits MasterForm

    ''' <summary>
    ''' Builds everything in one forward pass over alPastedArray followed by report-building steps,
    ''' with no early exit from the method. It returns nothing: callers pick up its results from
    ''' form-level fields such as almRecords, alGraph, alKeepJV1, alkeepJV2, sRTB2 and
    ''' iEndTrialBalanceCopyHere, and from the items it adds to ListView1. Every list change goes
    ''' through the ModInvokeDelegates helpers between the BeginUpdate call near the top and the
    ''' EndUpdate call near the end.
    ''' </summary>
    Private Sub psubFillListViewForPPQ()
        ' Counts data rows for which bCanceled was set; the count appears only in the heading of
        ' the cancellation summary, which is shown when the SD recaps produce a nonzero
        ' dAllCodeTotal.
        Dim iCancellationsCountTotal As Integer = 0
        ' bDoTotalsOnly is recomputed on every call from bAlwaysDoTotalsOnly. When it is True,
        ' only the first data row gets a list item (as a sample), BLANK rows produce nothing, and
        ' the totals are still accumulated for every row.
        If bAlwaysDoTotalsOnly Then
            bDoTotalsOnly = True
        Else
            bDoTotalsOnly = False
        End If
        ' Counts data rows that got a list item; in totals-only mode the check against zero lets
        ' exactly the first data row through.
        Dim iDefermentCounter As Integer = 0
        ' Incremented once for every row that reaches the data-row branch of the record-kind
        ' Select, whatever else happens to that row.
        iActualImportedRecords = 0
        Dim dTotalDeferment As Double = 0
        Dim iLTHDebitsCount As Integer = 0
        Cursor = Cursors.WaitCursor
        ' Set to True by BLANK rows and by SC, SD, ST and GT marker rows, and back to False by
        ' NOCALC and SKIP rows, so after the loop it reflects the last such row handled.
        bBlankRowsWerePasted = False
        ' Set by ERROR rows and by the demo record cap; drives the red note and the extra
        ' "Error(s)" row added to the list after the loop.
        Dim bThereIsAnError As Boolean = False
        Dim ix As Integer = 0
        ' Slots 1 to 4 hold the names of the four code columns; slot 0 is not used. The defaults
        ' MyCode1 to MyCode4 stay unless a header row supplies a non-blank name, and the names are
        ' written into the graph header row.
        ReDim sCodeColumnNames(4)
        For ix = 1 To 4
            sCodeColumnNames(ix) = "MyCode" & CStr(ix)
        Next
        Dim iSTHDebitsCount As Integer = 0
        Dim iCountToGo As Integer = 0
        ' The matching EndUpdate call sits near the end of the method and is reached on every
        ' path, because nothing here returns early.
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        ' Starts the progress display with alPastedArray.Count as its total; the loop advances it
        ' at intervals and the finishing call after the loop passes Count + 1.
        qsubPBar(-1, alPastedArray.Count, "Calculating " & Format(alPastedArray.Count, "#,##0") &
                   " rows ....")
        ' These module-level lists are only recreated here; they are not filled anywhere in this
        ' method.
        almJVLineAmounts = New ArrayList()
        almJVArray = New ArrayList()
        almMethods = New ArrayList()
        almCostCenters = New ArrayList()
        ' dSubTotalsLT and dSubTotalsSD both add samRecord(24) for each data row. They are drained
        ' into journal lines either per data row (sJVChoice 2, 3 and 4) or when an SC or SD marker
        ' row arrives during an upload, and are zeroed when drained.
        Dim dSubTotalsLT As Double = 0
        Dim dSubTotalsSD As Double = 0
        ' dWashTotalsSD adds the SD cancellation reversal amount per data row and is posted to
        ' sWashAccountNumber at the next SD marker during an upload.
        Dim dWashTotalsSD As Double = 0
        Dim dWashTotalsLT As Double = 0
        ' dTotalLTCancels adds, per data row, the LT reversal amount less dLTTotalSidesThisRecord,
        ' and is posted as a transfer pair at the next SD marker during an upload.
        Dim dTotalLTCancels As Double = 0
        Dim dCancellationsLTHB As Double = 0
        Dim dCancellationsSD As Double = 0
        ' alKeepJV1 and alkeepJV2 grow together: each journal line adds its formatted amount to
        ' alKeepJV1 and the packed line from modfunAllocatePackJVArray to alkeepJV2, so the same
        ' index refers to the same line in both.
        alKeepJV1 = New ArrayList
        alkeepJV2 = New ArrayList
        ' dTotalSDCancels, dTotalLTHB and dTotalLTtoSDTransfers only ever receive amounts from
        ' journal lines that end up as credits; their sum is the "credit totals" figure in the
        ' status text.
        Dim dTotalSDCancels As Double = 0
        Dim dTotalLTHB As Double = 0
        Dim dTotalLTtoSDTransfers As Double = 0
        ' Set when an SC or SD marker posts a subtotal with the sign opposite to its usual side;
        ' it adds a note to the status text that journal totals may include extra postings.
        Dim bHaveButtonLarryHasNegatives As Boolean = False
        ' Two pairs of parallel lists: almSDrecaps holds SD account keys and almOverAllSTs the
        ' recap list item at the same index, while almLDrecaps holds LD keys and almReversals the
        ' matching items. IndexOf on the key list finds the item to add into.
        Dim almReversals As New ArrayList
        Dim almSDrecaps As New ArrayList
        Dim almLDrecaps As New ArrayList
        ' Reassigned after the loop to the index of the last list item, first after the totals row
        ' and again before the recap sections when recaps exist.
        iEndTrialBalanceCopyHere = 0 'starting row in the worksheet to write in to
        ' dLastSDRefamounts adds sPriorAmountSD and dLastLTHTransfers adds dLTCalculated for each
        ' data row; both are posted as roll and transfer pairs at the next SD marker during an
        ' upload.
        Dim dLastSDRefamounts As Double = 0
        Dim dLastLTHTransfers As Double = 0
        Dim sTempString As String = ""
        sRTB2 = ""
        Dim lvi As ListViewItem
        ' Running totals in four levels: row 0 for SC, 1 for SD, 2 for ST and 3 for GT. Each data
        ' row adds the same values into all four rows, and a marker row prints and zeroes only its
        ' own row, so an SD marker shows the rows since the previous SD marker while GT keeps
        ' growing until a GT marker. Columns: 0 count, 1 amount, 2 begin balance, 3 end balance, 4
        ' samRecord(26), 6 to 10 cancellation parts, 11 to 15 cancellation and LT figures, 17 to
        ' 20 cancellation reversal and prior amounts, 21 per-record LT sides.
        Dim aSDArray(3, 21) As Double
        Dim dLTTotalSidesThisRecord As Double = 0
        Dim dGrandTotal As Double = 0
        Dim dAllCodeTotal As Double = 0
        ' Holds one list item per distinct SD account, summed over every SD marker for that
        ' account; these become the SD recap rows after the loop.
        Dim almOverAllSTs As New ArrayList
        sCellTitle = "Pasted rows"
        ' Counts accepted data rows, plus NOCALC, SKIP and BLANK rows shown with dates when
        ' bDisplayDateForFutureSKIPS is set. It drives the demo cap, the "OK Records" count in the
        ' status text and whether the menus are enabled.
        irecordscount = 0  'real records processed that are okay
        iAmImportErrorCount = 0
        ' Keeps the incoming calculation date so sCalcDate, amCF(1) and amCF(2) can be restored at
        ' the end, because the second pass moves them to the end of the calculation period.
        Dim sSaveSmCalcDate As String = sCalcDate
        ' With nothing pasted, the whole import is skipped and the status text only reports that
        ' no records were imported.
        If alPastedArray.Count > 0 Then
            ' The calculation date comes from the date chosen in DP1, converted by ChangeToMDY;
            ' sWasDate and the saved copy both take this value before any second-pass change.
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
            sWasDate = sCalcDate
            sSaveSmCalcDate = sCalcDate
            ' Column 4's header shows the calculation month; later rows, recap headers and journal
            ' descriptions reuse this header text.
            ListView1.Columns(4).Text = modfunGetAlphaMonthTickYear(sCalcDate)

            ' The first pass creates a new alPass1Interest and loads the long-term defaults; the
            ' second pass keeps the first pass's alPass1Interest and resets iLongTermMonths and
            ' the parameter-change text.
            If bThisIsSecondPass = False Then
                alPass1Interest = New ArrayList
                psubGetLongTermDefaultValues()
            Else
                iLongTermMonths = iLongTermMonthsOriginal
                sParametersChanged = ""
                ' Pins the day of the MM/DD/YYYY calculation date to 15 by keeping characters 0 to
                ' 2 and everything from index 5 onward, so "03/31/yyyy" becomes "03/15/yyyy" and
                ' the day is valid in every month. The result goes to modAddTime with
                ' iSecondPeriodMonths - 1, which is zero for a one-month period.
                Dim dEndingDate As Date = modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5),
                                                                                    True), iSecondPeriodMonths - 1, 1)
                sCalcDate = ChangeDateToMDY(dEndingDate)
                ' For the rest of this run both amCF entries hold the period's ending date; they
                ' are set back to the saved date at the end.
                amCF(1) = sCalcDate
                amCF(2) = sCalcDate
                ' Both LT dates are derived with modAddTime from the same ending date with the
                ' same arguments, since amCF(1) and amCF(2) are equal at this point.
                sLTEndDate = ChangeDateToMDY(modAddTime(modGetDate(amCF(1), True), 12, 1))
                sLTBegDate = ChangeDateToMDY(modAddTime(modGetDate(amCF(2), True), 12, 1))

                ' Builds a label from the saved start month and the ending month, followed by the
                ' month count in brackets. It replaces the column 4, 15 and 17 headers only when
                ' the period covers more than one month.
                Dim sTempCD As String = modFunGetAlphaMonth(sSaveSmCalcDate) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
                sTempCD = sTempCD & "(" & CStr(iSecondPeriodMonths) & "Months)"
                If iSecondPeriodMonths > 1 Then
                    ListView1.Columns(4).Text = sTempCD
                    ListView1.Columns(15).Text = "LTtoSD" & " " & sTempCD
                    ListView1.Columns(17).Text = sTempCD & "LTCancel"
                End If
            End If
            ' After the sheet loop this holds the sheet name of the last entry in
            ' alExcelFileNamesAndSheets, or stays empty when there are none.
            sSingleWorksheetName = ""
            ' sRTB2 collects the whole status report as text with the cmRed, cmBold and smFeed
            ' markers; it is sent to RTB2 once, near the end of the method.
            sRTB2 = "Rows imported count: " & Format(alPastedArray.Count, "#,##0") & smFeed
            sRTB2 &= "Cancellation records: " & Format(alCancellationRecords.Count, "#,##0") & smFeed

            ' Each entry holds a file name and a sheet name separated by cmChar. The file line is
            ' printed for the first entry, and for every entry when multiple-file import is
            ' allowed; any entry that fails to split into two parts is skipped by the empty Catch.
            If alExcelFileNamesAndSheets.Count > 0 Then
                ListView1.Columns(27).Text = "Sheet Name"
                ListView1.Columns(28).Text = "Sheet Row"
                Dim iKk As Integer = 0
                Dim saList() As String
                For iKk = 0 To alExcelFileNamesAndSheets.Count - 1
                    Try
                        saList = Split(alExcelFileNamesAndSheets(iKk), cmChar)
                        If iKk = 0 Or bmOkayToImportMultipleFiles Then
                            sRTB2 &= "File:" & smFeed : sRTB2 &= saList(0) & smFeed
                        End If
                        sRTB2 &= "     Sheet: " & saList(1) & smFeed
                        sSingleWorksheetName = saList(1)
                    Catch ex As Exception
                    End Try
                Next
            Else
                ListView1.Columns(27).Text = ""
                ListView1.Columns(28).Text = ""
            End If

            Dim indexNumber As Integer = 0
            ' The row field is set to "1" and then read back; if its text does not parse as an
            ' integer, the first row number falls back to 1.
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxCopyRow, "1")
            Dim iReadingFirstRowInt As Integer = 1
            Try
                iReadingFirstRowInt = CInt(TboxCopyRow.Text)
            Catch ex As Exception : iReadingFirstRowInt = 1
            End Try
            ' Becomes 1 only when the first pasted row is treated as a header, which needs the row
            ' field to read "1" and at least two pasted rows; the main loop then starts at index
            ' 1.
            Dim iSkipFirstRows As Integer = 0
            If Trim(TboxCopyRow.Text) = "1" Then 'header row
                If alPastedArray.Count > 1 Then
                    iSkipFirstRows = 1
                    iReadingFirstRowInt = 1
                    ' The header row goes into alReDoArray with a zero entry in alPass1Interest,
                    ' so positions in the two lists keep matching; the second pass looks up
                    ' alPass1Interest at alReDoArray.Count - 1.
                    alReDoArray.Add(alPastedArray(0))
                    alPass1Interest.Add("0.00\0.00")

                    ' If the header row itself passes as a valid record and is not ERROR or SKIP,
                    ' bFirstRowPastedOkay is set and its cells are not used as column names; the
                    ' row is still skipped by the main loop.
                    If pfunIsSamRecordOkayForPPQ(0, alPastedArray(0)) Then
                        Select Case UCase(samRecord(1))
                            Case "ERROR", "SKIP"
                            Case Else
                                bFirstRowPastedOkay = True
                        End Select
                    End If
                End If
                ' Uses the first row's cells as names: cell 0 for the title column, cells 1 to 3
                ' for begin date, amount and term or maturity, and cells 4 to 7 for up to four
                ' code columns. Any failure leaves the remaining defaults in place.
                If bFirstRowPastedOkay = False Then
                    Try
                        'double check first row
                        Dim laList() As String = Split(alPastedArray(0), cmChar)
                        Dim sTempColumnName As String = ""
                        If laList(0) <> "" Then
                            ' A non-blank first cell replaces sCellTitle and column 0's header; a
                            ' blank one keeps "Pasted rows".
                            sCellTitle = Trim(laList(0))
                            ListView1.Columns(0).Text = sCellTitle
                        End If

                        saFName(9) = "GL Debit"
                        saFName(10) = "GL Credit"
                        'M month is always has a set value.
                        saFName(24) = ListView1.Columns(4).Text 'month set up using the calc Date selected by user
                        saShortFName(24) = saFName(24)
                        saFType(24) = "M"

                        'Creating the begin date is second in worksheet
                        sTempColumnName = "Begin Date"
                        ' The UBound test comes first so a header row with fewer cells keeps the
                        ' default name instead of reading past the end of laList.
                        If UBound(laList) > 0 Then If laList(1) <> "" Then sTempColumnName = laList(1)
                        ListView1.Columns(1).Text = sTempColumnName
                        saFName(3) = sTempColumnName
                        saShortFName(3) = sTempColumnName
                        saFType(3) = "D"

                        'Amount is always third if that column exists
                        sTempColumnName = "Amount"
                        If UBound(laList) > 1 Then If laList(2) <> "" Then sTempColumnName = laList(2)
                        ListView1.Columns(2).Text = sTempColumnName
                        saFName(4) = sTempColumnName
                        saShortFName(4) = sTempColumnName
                        saFType(4) = "M"

                        'Term is always the 4th column if that column exists
                        sTempColumnName = "Term"
                        ' For VALREREL choice "16", the fourth column is a maturity date held in
                        ' saFName(12). Otherwise it is the term held in saFName(7).
                        If smUSCchoice = "16" Then sTempColumnName = "CalcTO"
                        If UBound(laList) > 2 Then If laList(3) <> "" Then sTempColumnName = laList(3)
                        ListView1.Columns(3).Text = sTempColumnName
                        ' Both the maturity (12) and term (7) fields are reset to their defaults
                        ' on each call, and then only the one matching smUSCchoice takes the
                        ' header text.
                        saFName(12) = "Matures" : saFType(12) = "D" : saFName(7) = "Term" : saFType(7) = "N"
                        If smUSCchoice = "16" Then
                            saFName(12) = sTempColumnName
                        Else
                            saFName(7) = sTempColumnName
                        End If
                        saShortFName(12) = saFName(12) : saShortFName(7) = saFName(7)
                        ' Counts the header cells after the fourth, up to four. Each deeper level
                        ' is reached only when the previous cell exists, so a header with six
                        ' cells (UBound 5) gives two code columns named from cells 4 and 5 and
                        ' shown in list columns 9 and 10. A blank cell keeps the MyCodeN default
                        ' name but still blanks the list column header.
                        iCodeColumns = 0
                        If UBound(laList) > 3 Then 'first code column
                            iCodeColumns += 1
                            If Trim(laList(3 + iCodeColumns)) <> "" Then sCodeColumnNames(iCodeColumns) = laList(3 + iCodeColumns)
                            ListView1.Columns(9).Text = laList(3 + iCodeColumns)
                            If UBound(laList) > 4 Then 'second code column
                                iCodeColumns += 1
                                If Trim(laList(3 + iCodeColumns)) <> "" Then sCodeColumnNames(iCodeColumns) = laList(3 + iCodeColumns)
                                ListView1.Columns(10).Text = laList(3 + iCodeColumns)
                                If UBound(laList) > 5 Then 'third code column
                                    iCodeColumns += 1
                                    If Trim(laList(3 + iCodeColumns)) <> "" Then sCodeColumnNames(iCodeColumns) = laList(3 + iCodeColumns)
                                    ListView1.Columns(11).Text = laList(3 + iCodeColumns)
                                    If UBound(laList) > 6 Then 'fourth code column
                                        iCodeColumns += 1
                                        If Trim(laList(3 + iCodeColumns)) <> "" Then sCodeColumnNames(iCodeColumns) = laList(3 + iCodeColumns)
                                        ListView1.Columns(12).Text = laList(3 + iCodeColumns)
                                    End If
                                End If
                            End If
                        End If

                    Catch ex As Exception

                    End Try
                End If
            End If 'header row
            ' From here on iCodeColumns is 4 whatever the header held, so each listed data row
            ' gets four code cells and the graph header names all four entries of
            ' sCodeColumnNames.
            iCodeColumns = 4
            Dim iSdGdowns As Integer = 0
            ' alDebit and alCredit collect "account" & smdot & "description" from SD and SC marker
            ' rows in the order they appear. Numeric positions in samRecord(9) and samRecord(10),
            ' and "SDn" or "SCn" journal accounts, are later resolved against these lists.
            alDebit = New ArrayList
            alCredit = New ArrayList
            For lngIndex As Integer = iSkipFirstRows To alPastedArray.Count - 1
                ' The progress bar moves, and the cancel flag is checked, only on rows whose
                ' 1-based position is a multiple of qfunBumpPbar's result; a cancel stops the loop
                ' at that point.
                If (lngIndex + 1) Mod ModForm.qfunBumpPbar(alPastedArray.Count) = 0 Then
                    qsubPBar(lngIndex + 1, 0, " ")
                    If bmCancelPBar Then Exit For
                End If
                ' The row number passed on is the list index plus the first row number; with a
                ' header row and a first row of 1, index 1 is passed as row 2.
                If pfunIsSamRecordOkayForPPQ(lngIndex + iReadingFirstRowInt, alPastedArray(lngIndex)) Then
                    dLTTotalSidesThisRecord = 0
                    ' Every accepted row, including marker, error and skip rows, gets an entry in
                    ' alReDoArray and a packed entry in almRecords before its kind is checked, so
                    ' the graph step later has to skip the non-data kinds again.
                    alReDoArray.Add(alPastedArray(lngIndex))
                    almRecords.Add(modPack())
                    ' The first pass stores "X\Y" per row, where X is samRecord(25) minus
                    ' samRecord(24) and Y is the fourth part of samRecord(17) minus its third
                    ' part. For example 1,200.00 and 1,000.00 with parts 50.00 and 80.00 store
                    ' "200.00\30.00"; a row without samRecord(17) stores "\0.00" as Y, and any
                    ' conversion failure stores "0.00\0.00" so the lists stay aligned.
                    If bThisIsSecondPass = False Then
                        Try
                            Dim dAmount = Format(CDec(samRecord(25)) - CDec(samRecord(24)), "#,##0.00")
                            If samRecord(17) <> "" Then
                                Dim saTemp() As String = Split(samRecord(17), "\")
                                dAmount = dAmount & "\" & Format(CDbl(saTemp(3)) - CDbl(saTemp(2)), "#,##0.00")
                            Else
                                dAmount = dAmount & "\0.00"
                            End If
                            alPass1Interest.Add(dAmount)
                        Catch ex As Exception
                            alPass1Interest.Add("0.00\0.00")
                        End Try
                    Else
                        ' The second pass takes the first-pass entry at the same position and
                        ' rewrites the begin balance as samRecord(25) minus X: with X stored as
                        ' 200.00 and samRecord(25) now 1,500.00, samRecord(24) becomes 1,300.00.
                        ' The third part of samRecord(17) becomes its fourth part minus Y.
                        Try
                            Dim saTempList() = Split(alPass1Interest(alReDoArray.Count - 1), "\")
                            Dim dEBTotalBEGValue As Decimal = CDec(saTempList(0))
                            dEBTotalBEGValue = CDec(samRecord(25)) - dEBTotalBEGValue
                            samRecord(24) = Format(dEBTotalBEGValue, "#,##0.00")
                            If samRecord(17) <> "" Then
                                Dim saTemp() As String = Split(samRecord(17), "\")
                                saTemp(2) = Format(CDbl(saTemp(3)) - CDbl(saTempList(1)), "#,##0.00")
                                samRecord(17) = Join(saTemp, "\")
                            End If
                            ' The adjusted fields are packed again into the entry just added to
                            ' almRecords, so the stored record matches what the rest of this
                            ' iteration reads. A failure leaves the unadjusted values in place.
                            almRecords(almRecords.Count - 1) = modPack()
                        Catch ex As Exception

                        End Try
                    End If

                    ' Dispatches on the record kind that validation left in samRecord(1); anything
                    ' other than the listed kinds is treated as a data row.
                    Select Case UCase(samRecord(1))
                        ' STOP ends the row loop; the rows after it are ignored, while the totals,
                        ' recaps and status text are still built.
                        Case "STOP"
                            Exit For
                        Case "NOCALC", "SKIP", "BLANK"

                            ' In totals-only mode a BLANK row does nothing at all; NOCALC and SKIP
                            ' rows, and BLANK rows outside that mode, go on to build a list item.
                            If bDoTotalsOnly And UCase(samRecord(1)) = "BLANK" Then
                            Else
                                ' iSdGdowns counts consecutive BLANK rows when a header row was
                                ' used, and every other row kind sets it back to zero. After the
                                ' loop that many trailing items are removed, so blanks at the end
                                ' of the paste do not show.
                                If UCase(samRecord(1)) = "BLANK" Then
                                    bBlankRowsWerePasted = True
                                    If iSkipFirstRows = 1 Then iSdGdowns += 1
                                Else
                                    bBlankRowsWerePasted = False
                                    iSdGdowns = 0
                                End If
                                ' The item is added to the list unless totals-only mode is on
                                ' together with bDisplayDateForFutureSKIPS.
                                Dim bCancelCountEnhancement As Boolean = True
                                lvi = New ListViewItem(samRecord(30))
                                ' Rows whose text starts with "LD" are counted for the "Total
                                ' Deferral" row, which is added after the loop when more than one
                                ' such row appears. Their label is rebuilt from samRecord(2) and
                                ' samRecord(15) and coloured unless taxes are being calculated.
                                If Len(samRecord(30)) > 1 Then
                                    If UCase(samRecord(30).Substring(0, 2)) = "LD" Then
                                        iLTHDebitsCount += 1
                                        lvi.SubItems(0).Text = samRecord(30).Substring(0, 2) & " " & Trim(samRecord(2)) & " " & Trim(samRecord(15))
                                        If Not bCalculateTaxes Then
                                            lvi.UseItemStyleForSubItems = False
                                            lvi.SubItems(0).BackColor = FColors.LabelSubtotalThree.BackColor
                                        End If
                                    End If
                                End If
                                ' Without bDisplayDateForFutureSKIPS the two date cells stay
                                ' blank. With it, the begin date and set-up month (or "Not SetUp
                                ' yet") are shown and the row counts in irecordscount.
                                If Not bDisplayDateForFutureSKIPS Then
                                    lvi.SubItems.Add("")
                                    lvi.SubItems.Add("")
                                Else
                                    irecordscount += 1
                                    lvi.SubItems.Add(ShowAnyDate(samRecord(3))) 'begin date
                                    If samRecord(8) <> "" Then
                                        lvi.SubItems.Add("SetUp:" & modfunGetAlphaMonthTickYear(samRecord(8)))
                                    Else
                                        lvi.SubItems.Add("Not SetUp yet")
                                    End If
                                    If bDoTotalsOnly Then bCancelCountEnhancement = False
                                End If
                                ' Fills the remaining numeric cells with blanks before the
                                ' description and worksheet location cells.
                                lvi.SubItems.Add("") : lvi.SubItems.Add("") : lvi.SubItems.Add("")
                                lvi.SubItems.Add("") : lvi.SubItems.Add("") : lvi.SubItems.Add("")
                                lvi.SubItems.Add("") : lvi.SubItems.Add("") : lvi.SubItems.Add("")
                                lvi.SubItems.Add("") : lvi.SubItems.Add("") : lvi.SubItems.Add("")
                                lvi.SubItems.Add("") : lvi.SubItems.Add("") : lvi.SubItems.Add("")
                                lvi.SubItems.Add("") : lvi.SubItems.Add("") : lvi.SubItems.Add("")
                                lvi.SubItems.Add("") : lvi.SubItems.Add("") : lvi.SubItems.Add("")
                                lvi.SubItems.Add("") : lvi.SubItems.Add("") : lvi.SubItems.Add("")
                                lvi.SubItems.Add(sdesc0)
                                lvi.SubItems.Add(sWorksheetName)
                                lvi.SubItems.Add(sWorksheetRow)
                                If bCancelCountEnhancement Then ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                        Case "ERROR"
                            lvi = modfunLVCreateABlankFiller(ListView1, samRecord(30))
                            lvi.UseItemStyleForSubItems = False
                            lvi.SubItems(0).BackColor = FColors.LblError.BackColor
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            iAmImportErrorCount += 1
                            bThereIsAnError = True
                            iSdGdowns = 0

                        ' Marker rows print and clear one level of aSDArray: SC uses row 0, SD row
                        ' 1, ST row 2 and GT row 3, each with its own background colour.
                        Case "ST", "GT", "SC", "SD"
                            Dim iInx As Integer = 0
                            Dim ColorSet As System.Drawing.Color = Color.White
                            If UCase(samRecord(1)) = "SC" Then
                                iInx = 0
                                ColorSet = ModColorST2
                            ElseIf UCase(samRecord(1)) = "SD" Then
                                iInx = 1
                                ColorSet = ModColorST1
                            ElseIf UCase(samRecord(1)) = "ST" Then
                                iInx = 2
                                ColorSet = ModColorST4
                            ElseIf UCase(samRecord(1)) = "GT" Then
                                iInx = 3
                                ColorSet = ModColorST5
                            End If
                            ' The position of an entry in alDebit or alCredit is its marker's
                            ' order of appearance, and that position is what the numeric account
                            ' references in records and "SD"/"SC" journal accounts point to.
                            If UCase(samRecord(1)) = "SD" Then alDebit.Add(samRecord(2) & smdot & samRecord(15))
                            If UCase(samRecord(1)) = "SC" Then alCredit.Add(samRecord(2) & smdot & samRecord(15))
                            Dim sRecordType As String = UCase(samRecord(1))
                            bBlankRowsWerePasted = True
                            'now to update totals
                            Dim sTempST As String = "Count: " & CStr(aSDArray(iInx, 0))

                            ' The subtotal item puts the aSDArray columns into the same list
                            ' columns as data rows: for example aSDArray(…, 17) goes under the
                            ' reversal cell and aSDArray(…, 4) under the ending balance cell.
                            lvi = New ListViewItem(Trim(samRecord(1)) & " " & Trim(samRecord(2)) & " " & Trim(samRecord(15)))
                            lvi.BackColor = ColorSet
                            With lvi
                                .SubItems.Add(sTempST)
                                .SubItems.Add(Format(aSDArray(iInx, 1), "#,##0.00")) 'amount
                                .SubItems.Add("")
                                .SubItems.Add(Format(aSDArray(iInx, 2), "#,##0.00")) 'begin lt
                                .SubItems.Add(Format(aSDArray(iInx, 3), "#,##0.00")) 'lt calc
                                .SubItems.Add(Format(aSDArray(iInx, 17), "#,##0.00")) 'REVERSE LT CANCEL SD
                                .SubItems.Add(Format(aSDArray(iInx, 18), "#,##0.00")) 'LT To jv
                                .SubItems.Add(Format(aSDArray(iInx, 4), "#,##0.00")) 'end lt
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add(Format(aSDArray(iInx, 6), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add(Format(aSDArray(iInx, 8), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(iInx, 9), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(iInx, 19), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(iInx, 20), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(iInx, 10), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(iInx, 11), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(iInx, 12), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(iInx, 13), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(iInx, 14), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(iInx, 15), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add(sdesc0)
                                .SubItems.Add(sWorksheetName)
                                .SubItems.Add(sWorksheetRow)
                            End With
                            Dim dCancellationCountSD As Double = aSDArray(iInx, 21)
                            If dCancellationCountSD Then dLTTotalSidesThisRecord = dCancellationCountSD
                            '08-24-2015
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            ' For an SD marker, the subtotal item just added (read back as the
                            ' last list item) is folded into two recaps: one keyed by the trimmed,
                            ' upper-cased SD account and one keyed by sLDAccount. Both read
                            ' aSDArray for this level, which is why this step comes before the
                            ' level is zeroed.
                            If UCase(sRecordType) = "SD" Then
                                Try
                                    Dim lvCount As Integer = 0
                                    For lvCount = 1 To 2
                                        Dim lvIndex As Integer = ListView1.Items.Count - 1
                                        Dim lviTemp As ListViewItem = New ListViewItem("")
                                        Dim sTempKey As String = ""
                                        If lvCount = 1 Then
                                            sTempKey = UCase(Trim(samRecord(2)))
                                            lviTemp.SubItems(0).Text = lvi.SubItems(0).Text
                                        Else
                                            sTempKey = sLDAccount
                                            lviTemp.SubItems(0).Text = "LD " & sLDAccount & " " & sLDName
                                        End If
                                        Dim lvListIndex As Integer = -1
                                        Select Case lvCount
                                            Case 1 'SD
                                                If almSDrecaps.Count > 0 Then lvListIndex = almSDrecaps.IndexOf(sTempKey)
                                            Case 2 'LD
                                                If almLDrecaps.Count > 0 Then lvListIndex = almLDrecaps.IndexOf(sTempKey)
                                        End Select
                                        ' A new key copies cells 2 to 24 from the subtotal item,
                                        ' puts the count from aSDArray in cell 1 and aSDArray(…,
                                        ' 21) in cell 25, and adds both key and item to their
                                        ' parallel lists.
                                        If lvListIndex < 0 Then 'not in list yet
                                            For indexNumber = 1 To 25
                                                Select Case indexNumber
                                                    Case 1
                                                        lviTemp.SubItems.Add(CStr(aSDArray(iInx, 0))) 'st
                                                    Case 25
                                                        lviTemp.SubItems.Add(Format(aSDArray(iInx, 21), "#,##0.00")) 'amount
                                                    Case Else
                                                        lviTemp.SubItems.Add(ListView1.Items(lvIndex).SubItems(indexNumber).Text)
                                                End Select
                                            Next indexNumber
                                            Select Case lvCount
                                                Case 1 'SD
                                                    almSDrecaps.Add(sTempKey)
                                                    almOverAllSTs.Add(lviTemp)
                                                Case 2 'LD
                                                    almLDrecaps.Add(sTempKey)
                                                    almReversals.Add(lviTemp)
                                            End Select
                                        Else
                                            Dim lviTemp2 = New ListViewItem("")
                                            Select Case lvCount
                                                Case 1 'SD
                                                    lviTemp2 = almOverAllSTs.Item(lvListIndex)
                                                Case 2 'LD
                                                    lviTemp2 = almReversals.Item(lvListIndex)
                                            End Select


                                            ' A repeated key adds this marker's values into the
                                            ' existing recap cell by cell. Cells 3 and 9 to 12 are
                                            ' not summed, and a cell whose text does not convert
                                            ' is left as it was by the per-cell Catch. For
                                            ' example, an SD account seen twice with amounts
                                            ' 500.00 and 250.00 ends with 750.00 in cell 2.
                                            For indexNumber = 1 To 25
                                                Try
                                                    Select Case indexNumber
                                                        Case 1
                                                            Dim dTemp As Double = aSDArray(iInx, 0) + CDbl(lviTemp2.SubItems(indexNumber).Text)
                                                            lviTemp2.SubItems(indexNumber).Text = Format(dTemp, "#,##0.00") 'st
                                                        Case 25
                                                            Dim dTemp As Double = aSDArray(iInx, 21) + CDbl(lviTemp2.SubItems(indexNumber).Text)
                                                            lviTemp2.SubItems(indexNumber).Text = Format(dTemp, "#,##0.00") 'amount
                                                        Case 3, 9, 10, 11, 12
                                                            'not summed
                                                        Case Else
                                                            Dim dTempxxxx As Double = CDbl(ListView1.Items(lvIndex).SubItems(indexNumber).Text) + CDbl(lviTemp2.SubItems(indexNumber).Text)
                                                            lviTemp2.SubItems(indexNumber).Text = Format(dTempxxxx, "#,##0.00")
                                                    End Select
                                                Catch ex As Exception

                                                End Try
                                            Next indexNumber
                                            Select Case lvCount
                                                Case 1
                                                    almOverAllSTs(lvListIndex) = lviTemp2
                                                Case 2
                                                    almReversals(lvListIndex) = lviTemp2
                                            End Select


                                        End If
                                    Next
                                Catch ex As Exception

                                End Try

                            End If
                            ' Clears this level so the next marker of the same kind shows only the
                            ' rows added after this one; the other three levels keep accumulating.
                            aSDArray(iInx, 0) = 0
                            aSDArray(iInx, 1) = 0 : aSDArray(iInx, 2) = 0 : aSDArray(iInx, 3) = 0 : aSDArray(iInx, 4) = 0
                            aSDArray(iInx, 6) = 0 : aSDArray(iInx, 7) = 0 : aSDArray(iInx, 8) = 0 : aSDArray(iInx, 9) = 0
                            aSDArray(iInx, 10) = 0 : aSDArray(iInx, 11) = 0 : aSDArray(iInx, 12) = 0 : aSDArray(iInx, 13) = 0
                            aSDArray(iInx, 14) = 0 : aSDArray(iInx, 15) = 0 : aSDArray(iInx, 17) = 0 : aSDArray(iInx, 18) = 0
                            aSDArray(iInx, 19) = 0 : aSDArray(iInx, 20) = 0 : aSDArray(iInx, 21) = 0

                            ' During an upload, SC and SD markers write journal lines, each a
                            ' sign-normalised amount with "D" or "C". For every pair written
                            ' below, the amount goes into the credit totals only from the line
                            ' that ends up a credit.
                            If bmUpload Then 'this is all JVs journal vouchers for SD accounts FOR SYSTEM USE ONLY
                                If sRecordType = "SC" OrElse sRecordType = "SD" Then
                                    Dim dDel As Double = 0
                                    Dim sRef As String = ""
                                    Dim sAcct As String = ""
                                    Dim sDescription As String = ""
                                    Dim sOriginalRecord As String = ""
                                    Dim sDR As String = "D"
                                    Select Case sRecordType
                                        ' For SC, the posted amount is the negated LT subtotal. A
                                        ' positive subtotal of 300.00 gives -300.00, adds 300.00
                                        ' to dTotalSDCancels and becomes a 300.00 credit below; a
                                        ' negative subtotal sets the negatives flag instead.
                                        Case "SC" 'No LT portion on SCs
                                            iCountToGo = 0
                                            dDel = dSubTotalsLT * -1
                                            If dDel < 0 Then
                                                dTotalSDCancels += dDel * -1 'This is total cancellations in SD
                                            Else
                                                If Not dDel = 0 Then bHaveButtonLarryHasNegatives = True
                                            End If
                                            dSubTotalsLT = 0
                                            dCancellationsSD += dDel
                                        ' For SD, the SD subtotal is posted as is; a negative
                                        ' subtotal adds its absolute value to dTotalSDCancels,
                                        ' sets the negatives flag and becomes a credit below.
                                        Case "SD"
                                            iSTHDebitsCount = 0
                                            dDel = dSubTotalsSD
                                            If dDel < 0 Then
                                                dTotalSDCancels += dDel * -1
                                                bHaveButtonLarryHasNegatives = True
                                            End If
                                            dSubTotalsSD = 0
                                            dCancellationsSD += dDel
                                        Case "GT"
                                            dDel = dCancellationsSD
                                            dCancellationsSD = 0
                                    End Select
                                    sRef = "" : sAcct = "" : sDescription = ""
                                    sDR = "D"
                                    ' A nonzero amount becomes one line on the marker's own
                                    ' account (samRecord(2)) with reference samRecord(14). A
                                    ' negative amount flips "D" to "C" and is stored as its
                                    ' absolute value. The description uses column 4's header with
                                    ' apostrophes replaced by spaces.
                                    If dDel <> 0 Then
                                        sDR = "D"
                                        If dDel < 0 Then
                                            sDR = "C"
                                            dDel = dDel * -1
                                        End If
                                        sAcct = Trim(samRecord(2))
                                        sRef = samRecord(14)
                                        sDescription = "Amortization for " & _
                                                            ListView1.Columns(4).Text.Replace("'", " ")
                                        sDescription &= smdot & samRecord(15)
                                        sOriginalRecord = samRecord(1)
                                        alKeepJV1.Add(Format(dDel, "#0.00"))
                                        alkeepJV2.Add(modfunAllocatePackJVArray(sAcct, sRef, sDescription, _
                                                                                sDR, dDel, sOriginalRecord))
                                        ' Still inside the nonzero branch, an SD marker posts the
                                        ' roll of accumulated prior SD amounts: with sJVChoice "1"
                                        ' a credit on the SD account and a debit on sLDAccount,
                                        ' otherwise only the sLDAccount line. A negative total
                                        ' swaps both sides.
                                        If sRecordType = "SD" Then
                                            If dLastSDRefamounts <> 0 Then
                                                If (sJVChoice = "1") Then
                                                    sAcct = Trim(samRecord(2))
                                                    sRef = ""
                                                    sDescription = "Roll Long Term Recognition to Short Term" & _
                                                                        smdot & samRecord(15)
                                                    sOriginalRecord = samRecord(1)
                                                    sDR = "C"
                                                    dDel = dLastSDRefamounts
                                                    If dDel < 0 Then
                                                        sDR = "D"
                                                        dDel = dDel * -1
                                                    Else
                                                        dTotalLTHB += dDel
                                                    End If
                                                    alKeepJV1.Add(Format(dDel, "#0.00"))
                                                    alkeepJV2.Add(modfunAllocatePackJVArray(sAcct, sRef, sDescription, _
                                                                                            sDR, dDel, sOriginalRecord))
                                                End If

                                                sAcct = sLDAccount
                                                sRef = ""
                                                sDescription = "Roll Long Term Recognition to Short Term" & _
                                                                                    smdot & sLDName
                                                sOriginalRecord = samRecord(1)
                                                sDR = "D"
                                                dDel = dLastSDRefamounts
                                                If dDel < 0 Then
                                                    sDR = "C"
                                                    dDel = dDel * -1
                                                    dTotalLTHB += dDel
                                                End If
                                                alKeepJV1.Add(Format(dDel, "#0.00"))
                                                alkeepJV2.Add(modfunAllocatePackJVArray(sAcct, sRef, sDescription, _
                                                                                        sDR, dDel, sOriginalRecord))
                                            End If 'roll transfer
                                            ' After the roll step, the transfer of accumulated
                                            ' dLTCalculated is posted the same way: a debit on the
                                            ' SD account (sJVChoice "1" only) and a credit on
                                            ' sLDAccount, with sides swapped for a negative total.
                                            dLastSDRefamounts = 0
                                            If dLastLTHTransfers Then
                                                If (sJVChoice = "1") Then
                                                    sAcct = Trim(samRecord(2))
                                                    sRef = ""
                                                    sDescription = "New Records - Transfer LT Calculation to Long Term" & _
                                                                             smdot & samRecord(15)
                                                    sOriginalRecord = samRecord(1)
                                                    sDR = "D"
                                                    dDel = dLastLTHTransfers
                                                    If dDel < 0 Then
                                                        sDR = "C"
                                                        dDel = dDel * -1
                                                        dTotalLTtoSDTransfers += dDel
                                                    End If
                                                    alKeepJV1.Add(Format(dDel, "#0.00"))
                                                    alkeepJV2.Add(modfunAllocatePackJVArray(sAcct, sRef, sDescription, _
                                                                                            sDR, dDel, sOriginalRecord))
                                                End If

                                                sAcct = sLDAccount
                                                sRef = ""
                                                sDescription = "New Records - Transfer LT Calculation to Long Term" & _
                                                                    smdot & sLDName
                                                sOriginalRecord = samRecord(1)
                                                sDR = "C"
                                                dDel = dLastLTHTransfers
                                                If dDel < 0 Then
                                                    sDR = "D"
                                                    dDel = dDel * -1
                                                Else
                                                    dTotalLTtoSDTransfers += dDel
                                                End If
                                                alKeepJV1.Add(Format(dDel, "#0.00"))
                                                alkeepJV2.Add(modfunAllocatePackJVArray(sAcct, sRef, sDescription, _
                                                                                        sDR, dDel, sOriginalRecord))
                                            End If
                                            dLastLTHTransfers = 0
                                        End If
                                    Else
                                        ' When the marker's own amount is zero, an SD marker still
                                        ' posts the LT transfer pair but no roll pair, and
                                        ' dLastSDRefamounts is not cleared here.
                                        If sRecordType = "SD" Then
                                            If dLastLTHTransfers Then
                                                If (sJVChoice = "1") Then
                                                    sAcct = Trim(samRecord(2))
                                                    sRef = ""
                                                    sDescription = "New Records - Transfer LT Calculation to Long Term" & _
                                                                         smdot & samRecord(15)
                                                    sOriginalRecord = samRecord(1)
                                                    sDR = "D"
                                                    dDel = dLastLTHTransfers
                                                    If dDel < 0 Then
                                                        sDR = "C"
                                                        dDel = dDel * -1
                                                        dTotalLTtoSDTransfers += dDel
                                                    End If
                                                    alKeepJV1.Add(Format(dDel, "#0.00"))
                                                    alkeepJV2.Add(modfunAllocatePackJVArray(sAcct, sRef, sDescription, _
                                                                                            sDR, dDel, sOriginalRecord))
                                                End If
                                                sAcct = sLDAccount
                                                sRef = ""
                                                sDescription = "New Records - Transfer LT Calculation to Long Term" & _
                                                                    smdot & sLDName
                                                sOriginalRecord = samRecord(1)
                                                sDR = "C"
                                                dDel = dLastLTHTransfers
                                                If dDel < 0 Then
                                                    sDR = "D"
                                                    dDel = dDel * -1
                                                Else
                                                    dTotalLTtoSDTransfers += dDel
                                                End If
                                                alKeepJV1.Add(Format(dDel, "#0.00"))
                                                alkeepJV2.Add(modfunAllocatePackJVArray(sAcct, sRef, sDescription, _
                                                                                        sDR, dDel, sOriginalRecord))
                                            End If
                                            dLastLTHTransfers = 0
                                        End If
                                    End If

                                    ' Every SD marker during an upload also posts accumulated LT
                                    ' cancellations as a pair (sLDAccount debit when sJVChoice is
                                    ' "1", SD account credit) and then clears the LT cancellation
                                    ' totals.
                                    If sRecordType = "SD" Then
                                        If dTotalLTCancels Then
                                            If (sJVChoice = "1") Then
                                                sAcct = sLDAccount
                                                sRef = ""
                                                sDescription = "Cancellations - Transfer LT portion to Short term" & _
                                                                     smdot & sLDName
                                                sOriginalRecord = samRecord(1)
                                                sDR = "D"
                                                dDel = dTotalLTCancels
                                                If dDel < 0 Then
                                                    sDR = "C"
                                                    dDel = dDel * -1
                                                    dTotalLTtoSDTransfers += dDel
                                                End If
                                                alKeepJV1.Add(Format(dDel, "#0.00"))
                                                alkeepJV2.Add(modfunAllocatePackJVArray(sAcct, sRef, sDescription, _
                                                                                        sDR, dDel, sOriginalRecord))
                                            End If
                                            sAcct = Trim(samRecord(2))
                                            sRef = ""
                                            sDescription = "Cancellations - Transfer LT portion to Short term" & _
                                                                 smdot & samRecord(15)
                                            sOriginalRecord = samRecord(1)
                                            sDR = "C"
                                            dDel = dTotalLTCancels
                                            If dDel < 0 Then
                                                sDR = "D"
                                                dDel = dDel * -1
                                            Else
                                                dTotalLTtoSDTransfers += dDel
                                            End If
                                            alKeepJV1.Add(Format(dDel, "#0.00"))
                                            alkeepJV2.Add(modfunAllocatePackJVArray(sAcct, sRef, sDescription, _
                                                                                    sDR, dDel, sOriginalRecord))
                                        End If
                                        dTotalLTCancels = 0
                                        dCancellationsLTHB = 0

                                        ' Accumulated SD reversal amounts move to
                                        ' sWashAccountNumber: a debit on the SD account when
                                        ' sJVChoice is "1" and a credit on the wash account, with
                                        ' sides swapped when negative, after which the wash totals
                                        ' are cleared.
                                        If dWashTotalsSD Then
                                            If (sJVChoice = "1") Then
                                                sAcct = Trim(samRecord(2))
                                                sRef = ""
                                                sDescription = "Cancellations - Transferring to a WASH account" & _
                                                                 smdot & samRecord(15)
                                                sOriginalRecord = samRecord(1)
                                                sDR = "D"
                                                dDel = dWashTotalsSD
                                                If dDel < 0 Then
                                                    sDR = "C"
                                                    dDel = dDel * -1
                                                    dTotalLTtoSDTransfers += dDel
                                                End If
                                                alKeepJV1.Add(Format(dDel, "#0.00"))
                                                alkeepJV2.Add(modfunAllocatePackJVArray(sAcct, sRef, sDescription, _
                                                                                        sDR, dDel, sOriginalRecord))
                                            End If
                                            sAcct = sWashAccountNumber
                                            sRef = ""
                                            sDescription = "Cancellations - Transfer to a WASH account"
                                            sOriginalRecord = samRecord(1)
                                            sDR = "C"
                                            dDel = dWashTotalsSD
                                            If dDel < 0 Then
                                                sDR = "D"
                                                dDel = dDel * -1
                                            Else
                                                dTotalLTtoSDTransfers += dDel
                                            End If
                                            alKeepJV1.Add(Format(dDel, "#0.00"))
                                            alkeepJV2.Add(modfunAllocatePackJVArray(sAcct, sRef, sDescription, _
                                                                                    sDR, dDel, sOriginalRecord))
                                        End If
                                        dWashTotalsSD = 0
                                        dWashTotalsLT = 0

                                    End If
                                End If
                            End If
                            iSdGdowns = 0

                        ' Data row: the row is listed (subject to totals-only mode), then its
                        ' values are added to every aSDArray level and to the journal
                        ' accumulators, and per-row journal lines are written for sJVChoice 2 to
                        ' 4.
                        Case Else
                            iActualImportedRecords += 1
                            If bCanceled Then iCancellationsCountTotal += 1
                            Dim sCancellationKey As String = ""
                            Dim sReversalAmountSD As String = ""
                            Dim sPriorAmountSD As String = "0.00"
                            Dim sReversalAmountLT As String = ""
                            Dim sPriorAmountLT As String = ""
                            Dim dCancellationsCount As String = "0.00"

                            ' samRecord(17) holds backslash-separated parts: key, SD reversal, SD
                            ' prior, LT reversal and LT prior. dCancellationsCount is a string
                            ' holding samRecord(26) minus the LT prior, so 900.00 and 100.00 give
                            ' "800.00". A row without cancellation data uses samRecord(26) as is,
                            ' and tax mode leaves "0.00".
                            If samRecord(17) <> "" And Not bCalculateTaxes Then
                                Try
                                    Dim saTempListCancel() As String
                                    saTempListCancel = Split(samRecord(17), "\")
                                    sCancellationKey = saTempListCancel(0)
                                    sReversalAmountSD = saTempListCancel(1) '10-13-14
                                    sPriorAmountSD = saTempListCancel(2)
                                    sReversalAmountLT = saTempListCancel(3)
                                    sPriorAmountLT = saTempListCancel(4)
                                    dCancellationsCount = Format(CDbl(samRecord(26)) - CDbl(sPriorAmountLT), "#,##0.00")
                                Catch ex As Exception
                                End Try
                            Else
                                If Not bCalculateTaxes Then
                                    dCancellationsCount = samRecord(26)
                                End If
                            End If
                            iSdGdowns = 0
                            Dim sItemText = samRecord(30)
                            ' Outside totals-only mode every data row is listed; in that mode only
                            ' the first is, and its text is replaced with the sample notice.
                            If bDoTotalsOnly = False Or iDefermentCounter = 0 Then
                                iDefermentCounter += 1
                                ' When the term may be a column letter and samRecord(11) holds
                                ' one, percentage text is appended to the row label. A multi-month
                                ' period computes it here: a begin balance of 250.00 on an amount
                                ' of 1,000.00 shows a 25 percent Book (or Tax) figure. The LT
                                ' figure uses sPriorAmountSD and is left out in tax mode.
                                If bTermCouldBeExcelColumnLetter Then
                                    If samRecord(11) <> "" Then
                                        Try
                                            If iSecondPeriodMonths > 1 Then
                                                Dim sPercentText As String = "  %Column" & samRecord(11)
                                                Dim dPriorBookBalance As Double = samRecord(24)
                                                Dim dMouth As Double = samRecord(4)
                                                If dPriorBookBalance <> 0 And dMouth <> 0 Then
                                                    If Not bCalculateTaxes Then
                                                        sPercentText &= "  Book:" & Format(dPriorBookBalance / dMouth * 100, "#.#####") & "%"
                                                    Else
                                                        sPercentText &= "  Tax:" & Format(dPriorBookBalance / dMouth * 100, "#.#####") & "%"
                                                    End If
                                                End If
                                                Dim dPriorLTBalance As Double = CDbl(sPriorAmountSD)
                                                If Not bCalculateTaxes Then
                                                    If dPriorLTBalance <> 0 And dMouth <> 0 Then
                                                        sPercentText &= "  LT:" & Format(dPriorLTBalance / dMouth * 100, "#.#####") & "%"
                                                    End If
                                                End If
                                                sItemText &= sPercentText
                                            Else
                                                ' A single-month period gets its percentage text
                                                ' from pfunTackOnPercentage using samRecord(11),
                                                ' samRecord(27) and samRecord(7); a failure leaves
                                                ' the label unchanged.
                                                sItemText &= pfunTackOnPercentage(samRecord(11), samRecord(27), samRecord(7))
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    End If
                                End If
                                Try
                                    If bDoTotalsOnly Then
                                        sItemText = "SubTotals Only:  First record is shown as a sample"
                                    End If
                                    lvi = New ListViewItem(Trim(sItemText))
                                    With lvi
                                        .SubItems.Add(ShowAnyDate(samRecord(3))) 'begin date
                                        .SubItems.Add(samRecord(4)) 'amount
                                        ' Column 3 shows the maturity date from samRecord(12) when
                                        ' smUSCchoice is "16", otherwise the term from
                                        ' samRecord(7), matching the header chosen from the header
                                        ' row.
                                        Select Case smUSCchoice 'term
                                            Case "16"
                                                .SubItems.Add(ShowAnyDate(samRecord(12)))
                                            Case Else
                                                .SubItems.Add(samRecord(7))
                                        End Select


                                        .SubItems.Add(samRecord(24)) 'BEGIN BOOK BALANCE
                                        .SubItems.Add(samRecord(25)) 'END BOOK BALANCE
                                        ' A row canceled this month shows its SD reversal amount
                                        ' in the first cancellation cell; one canceled earlier
                                        ' shows its prior amount in the second cell. Rows not
                                        ' canceled leave both blank.
                                        If bCanceled Then
                                            If bCanceledThisMonth Then
                                                'REVERSALS are the same as cancellations In this
                                                .SubItems.Add(Format(dCancellationReversalAmountSD, "#,##0.00")) 'Orig Cancel = X
                                                .SubItems.Add("") 'prior cancel =
                                            Else
                                                .SubItems.Add("") 'Orig Cancel = X
                                                .SubItems.Add(Format(dCancellationPriorAmountSD, "#,##0.00")) 'prior cancel =
                                            End If
                                        Else
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                        End If
                                        .SubItems.Add(samRecord(26)) 'end book balance
                                        ' When samRecord(18) falls in a later month than amCF(1),
                                        ' as compared by modDateYYMM, the begin-balance cell is
                                        ' replaced with a "Begin:" month label.
                                        If samRecord(18) <> "" Then
                                            If modDateYYMM(samRecord(18)) > modDateYYMM(amCF(1)) Then _
                                            lvi.SubItems(4).Text = "Begin:" & modfunGetAlphaMonthTickYear(samRecord(18))
                                        End If
                                        ' Code values come from samRecord(13) split on
                                        ' backslashes; missing parts become blank cells, so each
                                        ' listed row has four code cells.
                                        If iCodeColumns > 0 Then
                                            Dim saTemp() As String = Split(samRecord(13), "\")
                                            .SubItems.Add(saTemp(0))
                                            If UBound(saTemp) > 0 Then
                                                .SubItems.Add(saTemp(1))
                                            Else
                                                .SubItems.Add("")
                                            End If
                                            If UBound(saTemp) > 1 Then
                                                .SubItems.Add(saTemp(2))
                                            Else
                                                .SubItems.Add("")
                                            End If
                                            If UBound(saTemp) > 2 Then
                                                .SubItems.Add(saTemp(3))
                                            Else
                                                .SubItems.Add("")
                                            End If
                                        End If
                                        .SubItems.Add(sCancellationKey)
                                        .SubItems.Add(sReversalAmountSD)
                                        .SubItems.Add(sPriorAmountSD)
                                        .SubItems.Add(sReversalAmountLT)
                                        ' For a row canceled this month, dLTCalculated is moved
                                        ' into dLTTotalSidesThisRecord and zeroed. The LT cells
                                        ' and totals for this row then show zero, while the amount
                                        ' reduces this row's contribution to dTotalLTCancels.
                                        If bCanceled Then
                                            If bCanceledThisMonth Then
                                                'REVERSALS are the same as cancellations In this
                                                .SubItems.Add(Format(dCancellationReversalAmountLT, "#,##0.00")) 'Orig Cancel = X
                                                dLTTotalSidesThisRecord = dLTCalculated 'cancel X
                                                dLTCalculated = 0
                                                .SubItems.Add("") 'prior cancel =
                                            Else
                                                .SubItems.Add("") 'Orig Cancel = X
                                                .SubItems.Add(Format(dCancellationPriorAmountLT, "#,##0.00")) 'prior cancel =
                                            End If
                                        Else
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                        End If

                                        .SubItems.Add(sPriorAmountLT)
                                        .SubItems.Add(dCancellationsCount)
                                        .SubItems.Add(Format(dLTCalculated, "#,##0.00"))
                                        .SubItems.Add(Format(dLTImported, "#,##0.00"))
                                        .SubItems.Add(Format(dLTCalculated + dLTImported, "#,##0.00"))
                                        .SubItems.Add(Format(dNewDeferrals, "#,##0.00"))
                                        ' Shows the begin-date adjustment only when it is nonzero,
                                        ' so unadjusted rows keep a blank cell.
                                        If iBeginDateAdjustment <> 0 Then
                                            .SubItems.Add(CStr(iBeginDateAdjustment))
                                        Else
                                            .SubItems.Add("")
                                        End If
                                        .SubItems.Add(sdesc0)
                                        .SubItems.Add(sWorksheetName)
                                        .SubItems.Add(sWorksheetRow)
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                Catch ex As Exception
                                    ex.ToString()
                                End Try
                            End If
                            ' Totals are added for every data row, whether or not it was listed,
                            ' using implicit conversion of the record's text fields to numbers.
                            Try
                                irecordscount += 1
                                ' iSTHDebitsCount and iCountToGo are zeroed only by SD and SC
                                ' markers during an upload; whatever remains after the loop
                                ' produces the "imported without SD/SC account" warning.
                                iSTHDebitsCount += 1
                                iCountToGo += 1
                                dGrandTotal += samRecord(4)
                                dTotalDeferment += samRecord(4)
                                Dim iInz As Integer = 0
                                ' The same values go into all four levels, so each marker level
                                ' sums the rows since its own last marker.
                                For iInz = 0 To 3
                                    aSDArray(iInz, 0) += 1
                                    aSDArray(iInz, 1) += samRecord(4) 'amount
                                    aSDArray(iInz, 2) += samRecord(24) 'begin book balance
                                    aSDArray(iInz, 3) += samRecord(25) 'end book balance
                                    aSDArray(iInz, 4) += samRecord(26)
                                    ' The five parts of samRecord(17) are added as numbers only
                                    ' when the key is non-blank. If one part does not convert, the
                                    ' Catch skips it and the parts after it for that level.
                                    If Trim(sCancellationKey) <> "" Then
                                        Try
                                            aSDArray(iInz, 6) += sCancellationKey
                                            aSDArray(iInz, 7) += sReversalAmountSD
                                            aSDArray(iInz, 8) += sPriorAmountSD
                                            aSDArray(iInz, 9) += sReversalAmountLT
                                            aSDArray(iInz, 10) += sPriorAmountLT
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    aSDArray(iInz, 11) += dCancellationsCount
                                    aSDArray(iInz, 12) += dLTCalculated
                                    aSDArray(iInz, 13) += dLTImported
                                    aSDArray(iInz, 14) += dLTCalculated + dLTImported
                                    aSDArray(iInz, 15) += dNewDeferrals
                                    aSDArray(iInz, 17) += dCancellationReversalAmountSD
                                    aSDArray(iInz, 18) += dCancellationPriorAmountSD
                                    aSDArray(iInz, 19) += dCancellationReversalAmountLT
                                    aSDArray(iInz, 20) += dCancellationPriorAmountLT
                                    aSDArray(iInz, 21) += dLTTotalSidesThisRecord
                                Next iInz
                                ' These running sums are held until the next SD marker (during an
                                ' upload), where they are posted and cleared.
                                dLastSDRefamounts += sPriorAmountSD
                                dLastLTHTransfers += dLTCalculated
                                dSubTotalsSD += samRecord(24)
                                dSubTotalsLT += samRecord(24)
                                dWashTotalsSD += dCancellationReversalAmountSD
                                dWashTotalsLT += dCancellationReversalAmountSD
                                ' Adds the LT reversal minus the amount moved out of
                                ' dLTCalculated: a reversal of 120.00 with 20.00 moved adds
                                ' 100.00.
                                dTotalLTCancels += dCancellationReversalAmountLT - dLTTotalSidesThisRecord
                                dCancellationsLTHB += dCancellationReversalAmountLT - dLTTotalSidesThisRecord
                                ' Cleared so the next row does not inherit this row's value.
                                dLTTotalSidesThisRecord = 0 '07-21-2015
                                ' The first space-separated word of the row label is used as the
                                ' journal reference for the per-row lines below.
                                Dim saTemp() = Split(samRecord(30), " ")
                                ' Per-row journal lines depend on sJVChoice. "1" and "5" write
                                ' nothing here. "2" posts the SD subtotal to "SD" & samRecord(9).
                                ' "3" posts the LT subtotal to "SC" & samRecord(10) plus roll and
                                ' transfer lines. "4" posts both subtotals. Each subtotal is
                                ' zeroed once posted, so it covers just this row. The "SDn" and
                                ' "SCn" accounts are resolved through alDebit and alCredit after
                                ' the loop.
                                Select Case sJVChoice
                                    Case "1"

                                    Case "2"
                                        If dSubTotalsSD <> 0 Then
                                            Dim sAcct As String = "SD" & Trim(samRecord(9)) 'sSubtotalAccountNumber
                                            Dim sRef As String = saTemp(0)
                                            Dim sDescription As String = samRecord(2)
                                            Dim sDR As String = "D"
                                            Dim dDel As Double = dSubTotalsSD
                                            If dDel < 0 Then
                                                dDel = dDel * -1
                                                sDR = "C"
                                            End If
                                            alKeepJV1.Add(Format(dDel, "#0.00"))
                                            alkeepJV2.Add(modfunAllocatePackJVArray(sAcct, sRef, sDescription, _
                                                                                    sDR, dDel, sDR))
                                            dSubTotalsSD = 0
                                        End If

                                    Case "3"
                                        If dSubTotalsLT Then
                                            Dim sAcct As String = "SC" & Trim(samRecord(10)) 'sSubtotalAccountNumber
                                            Dim sRef As String = saTemp(0)
                                            Dim sDescription As String = samRecord(2)
                                            Dim sDR As String = "C"
                                            Dim dDel As Double = dSubTotalsLT
                                            If dDel < 0 Then
                                                dDel = dDel * -1
                                                sDR = "D"
                                            Else
                                                dTotalSDCancels += dDel
                                            End If
                                            alKeepJV1.Add(Format(dDel, "#0.00"))
                                            alkeepJV2.Add(modfunAllocatePackJVArray(sAcct, sRef, sDescription, _
                                                                                    sDR, dDel, sDR))
                                            dSubTotalsLT = 0
                                        End If
                                        ' Under choice "3" each row with a nonzero prior SD amount
                                        ' posts its own roll line as a credit, or as a debit when
                                        ' negative; only the credit form adds to dTotalLTHB.
                                        If CDbl(sPriorAmountSD) <> 0 Then
                                            Dim sAcct1 As String = "SD" & Trim(samRecord(9)) 'sSubtotalAccountNumber
                                            Dim sRef1 As String = ""
                                            Dim sDescription1 As String = "Roll Long Term Recognition to Short Term"
                                            Dim sOriginalRecord1 As String = samRecord(1)
                                            Dim sDR1 As String = "C"
                                            Dim dDel1 As Double = CDbl(sPriorAmountSD)
                                            If dDel1 < 0 Then
                                                sDR1 = "D"
                                                dDel1 = dDel1 * -1
                                            Else
                                                dTotalLTHB += dDel1
                                            End If
                                            alKeepJV1.Add(Format(dDel1, "#0.00"))
                                            alkeepJV2.Add(modfunAllocatePackJVArray(sAcct1, sRef1, sDescription1, _
                                                                                    sDR1, dDel1, sOriginalRecord1))
                                        End If
                                        ' Under choice "3" a nonzero dLTCalculated posts a
                                        ' transfer line as a debit; a negative amount becomes a
                                        ' credit and only then adds to dTotalLTtoSDTransfers.
                                        If dLTCalculated <> 0 Then
                                            Dim sAcct1 As String = "SD" & Trim(samRecord(9)) 'sSubtotalAccountNumber
                                            Dim sRef1 As String = ""
                                            Dim sDescription1 As String = "New Records - Transfer LT Calculation to Long Term"
                                            Dim sOriginalRecord1 As String = samRecord(1)
                                            Dim sDR1 As String = "D"
                                            Dim dDel1 As Double = dLTCalculated
                                            If dDel1 < 0 Then
                                                sDR1 = "C"
                                                dDel1 = dDel1 * -1
                                                dTotalLTtoSDTransfers += dDel1
                                            End If
                                            alKeepJV1.Add(Format(dDel1, "#0.00"))
                                            alkeepJV2.Add(modfunAllocatePackJVArray(sAcct1, sRef1, sDescription1, _
                                                                                    sDR1, dDel1, sOriginalRecord1))
                                        End If
                                    Case "4"
                                        If dSubTotalsSD Then
                                            Dim sAcct As String = "SD" & Trim(samRecord(9)) 'sSubtotalAccountNumber
                                            Dim sRef As String = saTemp(0)
                                            Dim sDescription As String = samRecord(2)
                                            Dim sDR As String = "D"
                                            Dim dDel As Double = dSubTotalsSD
                                            If dDel < 0 Then
                                                dDel = dDel * -1
                                                sDR = "C"
                                            End If
                                            alKeepJV1.Add(Format(dDel, "#0.00"))
                                            alkeepJV2.Add(modfunAllocatePackJVArray(sAcct, sRef, sDescription, _
                                                                                    sDR, dDel, sDR))
                                            dSubTotalsSD = 0
                                        End If
                                        If dSubTotalsLT Then
                                            Dim sAcct As String = "SC" & Trim(samRecord(10)) 'sSubtotalAccountNumber
                                            Dim sRef As String = saTemp(0)
                                            Dim sDescription As String = samRecord(2)
                                            Dim sDR As String = "C"
                                            Dim dDel As Double = dSubTotalsLT
                                            If dDel < 0 Then
                                                dDel = dDel * -1
                                                sDR = "D"
                                            End If
                                            alKeepJV1.Add(Format(dDel, "#0.00"))
                                            alkeepJV2.Add(modfunAllocatePackJVArray(sAcct, sRef, sDescription, _
                                                                                    sDR, dDel, sDR))
                                            dSubTotalsLT = 0
                                        End If
                                    Case "5"
                                End Select

                            Catch ex As Exception
                                ex.ToString()
                            End Try
                    End Select
                End If
                ' More than 99 error rows stop the loop with a message, and the recap and summary
                ' steps after the loop are then skipped.
                If iAmImportErrorCount > 99 Then
                    qsubImportErrorCountExceeded(99)
                    sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                    sRTB2 &= "Please fix problem and import again." & smFeed
                    Exit For
                End If
                ' In demo mode the loop stops once irecordscount reaches ibShortCount; the limit
                ' message and error flag are added only when more rows were pasted than the cap
                ' allows.
                If bShortFile Then
                    If irecordscount >= ibShortCount Then
                        If alPastedArray.Count > ibShortCount Then
                            sRTB2 &= cmRed & "Demo maximum count of " & CStr(ibShortCount) & " records has been reached." & smFeed
                            bThereIsAnError = True
                        End If
                        Exit For
                    End If
                End If
            Next
            ' A cancel from the progress bar skips all post-loop reporting and leaves only
            ' "Process was canceled." in the status text.
            If bmCancelPBar = False Then
                If iAmImportErrorCount > 99 Then
                Else
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= smFeed
                        sRTB2 &= cmRed & "Error rows count: " & CStr(iAmImportErrorCount) & smFeed
                        ' The count is cleared once reported, so the later "Please note above
                        ' error(s)" note appears and the closing error count line is not printed a
                        ' second time.
                        iAmImportErrorCount = 0
                        sRTB2 &= smFeed
                    End If
                    sRTB2 &= "Recap:" & smFeed
                    ' Removes the trailing blank items counted in iSdGdowns, from the end of the
                    ' list. The Count check keeps at least one item: with 5 items and 2 trailing
                    ' blanks, the last 2 are removed.
                    If iSkipFirstRows = 1 Then
                        If iSdGdowns > 0 Then
                            If ListView1.Items.Count > iSdGdowns Then
                                Do
                                    ListView1.Items(ListView1.Items.Count - 1).Remove()
                                    iSdGdowns -= 1
                                Loop Until iSdGdowns <= 0
                            End If
                        End If
                    End If
                    ' Only level 1 (SD) is printed, so the totals cover data rows since the last
                    ' SD marker, or all rows when there was none. The row appears only when the
                    ' ending balance total is above zero.
                    For i = 1 To 1
                        Dim sTempST As String = "Totals"
                        If aSDArray(i, 3) > 0 Then
                            lvi = New ListViewItem(sTempST & " " & ListView1.Columns(4).Text)
                            Dim sTempRow As String = "OK Records: " & Format(aSDArray(i, 0), "#,##0")
                            With lvi
                                .SubItems.Add(sTempRow)
                                .SubItems.Add(Format(aSDArray(i, 1), "#,##0.00")) 'amount
                                .SubItems.Add("")
                                .SubItems.Add(Format(aSDArray(i, 2), "#,##0.00")) 'begin book balance
                                .SubItems.Add(Format(aSDArray(i, 3), "#,##0.00")) 'end book balance
                                .SubItems.Add(Format(aSDArray(i, 17), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(i, 18), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(i, 4), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add(Format(aSDArray(i, 6), "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add(Format(aSDArray(i, 8), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(i, 9), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(i, 19), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(i, 20), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(i, 10), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(i, 11), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(i, 12), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(i, 13), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(i, 14), "#,##0.00"))
                                .SubItems.Add(Format(aSDArray(i, 15), "#,##0.00"))
                                .SubItems.Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        End If
                    Next i
                    ' Marks the last item before the recap sections, which is the totals row when
                    ' it was added.
                    iEndTrialBalanceCopyHere = ListView1.Items.Count - 1
                    ' The description and worksheet fields are cleared once the row loop no longer
                    ' needs them.
                    sdesc0 = ""
                    sWorksheetName = "" : sWorksheetRow = ""
                    ' The SD and LD recaps are built only when the run was not canceled and taxes
                    ' are not being calculated.
                    If bmCancelPBar = False And Not bCalculateTaxes Then
                        Dim almRecaps As New ArrayList
                        Dim iMasterCount As Integer = 0
                        Try
                            If almSDrecaps.Count > 0 Then
                                ' The heading and filler rows are added only when there is more
                                ' than one SD account; with a single account the recap items are
                                ' not listed, but their figures still go into almRecaps for the
                                ' balance-change sections.
                                If almSDrecaps.Count = almOverAllSTs.Count Then
                                    lvi = modfunLVCreateABlankFiller(ListView1, "")
                                    If almOverAllSTs.Count > 1 Then ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                    lvi = modfunLVCreateABlankFiller(ListView1, "RECAP: SD,LD Records  " &
                                            " (SD=Short term Debit, LD=Long term Debit)")
                                    lvi.UseItemStyleForSubItems = False
                                    For indexNumber = 0 To 0
                                        lvi.SubItems(indexNumber).BackColor = ModColorST1
                                    Next indexNumber
                                    If almOverAllSTs.Count > 1 Then ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                End If
                                If almOverAllSTs.Count > 0 Then
                                    For iMasterCount = 0 To almOverAllSTs.Count - 1
                                        lvi = New ListViewItem("")
                                        lvi = almOverAllSTs(iMasterCount)
                                        lvi.BackColor = ModColorST1
                                        ' The count cell was stored either as a plain number or as
                                        ' a formatted sum such as "3.00"; it is converted back and
                                        ' shown as "Count: 3".
                                        Dim iRecapCount As Integer = CInt(lvi.SubItems(1).Text)
                                        lvi.SubItems(1).Text = "Count: " & Format(iRecapCount, "#,##0")
                                        Try
                                            lvi.SubItems(26).Text = "" : lvi.SubItems(27).Text = "" : lvi.SubItems(28).Text = ""
                                        Catch ex As Exception

                                        End Try
                                        If almOverAllSTs.Count > 1 Then ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                        ' Packs the recap into a backslash string whose positions
                                        ' the balance-change loops read by index: 0 label, 1 cell
                                        ' 24, 2 cell 4, 3 cell 21, 4 cell 15, 5 cell 19, 6 cell
                                        ' 20, 7 cell 21, 8 cell 22, then 9 to 13 from cells 6, 7,
                                        ' 17, 18 and 25, with blank cells stored as "0.00".
                                        Dim sTemp As String = lvi.SubItems(0).Text
                                        sTemp &= "\" & lvi.SubItems(24).Text
                                        sTemp &= "\" & lvi.SubItems(4).Text
                                        sTemp &= "\" & lvi.SubItems(21).Text
                                        sTemp &= "\" & lvi.SubItems(15).Text
                                        sTemp &= "\" & lvi.SubItems(19).Text
                                        sTemp &= "\" & lvi.SubItems(20).Text
                                        sTemp &= "\" & lvi.SubItems(21).Text
                                        sTemp &= "\" & lvi.SubItems(22).Text
                                        Dim ilListCount As Integer = 0
                                        Dim iListPosition As Integer = 0
                                        For ilListCount = 1 To 5
                                            Select Case ilListCount
                                                Case 1
                                                    iListPosition = 6 'orig amount
                                                Case 2
                                                    iListPosition = 7 'amount
                                                Case 3
                                                    iListPosition = 17 'cancellations
                                                Case 4
                                                    iListPosition = 18 'cancellations
                                                Case 5
                                                    iListPosition = 25
                                                Case Else
                                            End Select
                                            Dim dAmount As String = "0.00"
                                            If Trim(lvi.SubItems(iListPosition).Text) <> "" Then _
                                                dAmount = Trim(lvi.SubItems(iListPosition).Text)
                                            sTemp &= "\" & dAmount
                                        Next ilListCount
                                        almRecaps.Add(sTemp)
                                    Next iMasterCount
                                End If

                                If almReversals.Count > 0 Then
                                    For iMasterCount = 0 To almReversals.Count - 1
                                        lvi = New ListViewItem("")
                                        lvi = almReversals(iMasterCount)
                                        ' LD recap items keep their original label as the first
                                        ' packed field and show a prefixed label in the list. They
                                        ' are added to the list only under the same
                                        ' more-than-one-SD-account condition.
                                        Dim sTemp As String = lvi.SubItems(0).Text
                                        Dim sTemp2 As String = "LD Totals for SD account(s) within " & lvi.SubItems(0).Text
                                        lvi.SubItems(0).Text = sTemp2
                                        lvi.BackColor = FColors.LabelSubtotalThree.BackColor
                                        Dim iRecapCount As Integer = CInt(lvi.SubItems(1).Text)
                                        lvi.SubItems(1).Text = "Count: " & Format(iRecapCount, "#,##0")
                                        Try
                                            lvi.SubItems(26).Text = "" : lvi.SubItems(27).Text = "" : lvi.SubItems(28).Text = ""
                                        Catch ex As Exception

                                        End Try
                                        If almOverAllSTs.Count > 1 Then ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                        sTemp &= "\" & lvi.SubItems(24).Text
                                        sTemp &= "\" & lvi.SubItems(4).Text
                                        sTemp &= "\" & lvi.SubItems(21).Text
                                        sTemp &= "\" & lvi.SubItems(15).Text
                                        sTemp &= "\" & lvi.SubItems(19).Text
                                        sTemp &= "\" & lvi.SubItems(20).Text
                                        sTemp &= "\" & lvi.SubItems(21).Text
                                        sTemp &= "\" & lvi.SubItems(22).Text
                                        Dim ilListCount As Integer = 0
                                        Dim iListPosition As Integer = 0
                                        For ilListCount = 1 To 5
                                            Select Case ilListCount
                                                Case 1
                                                    iListPosition = 6 'orig amount
                                                Case 2
                                                    iListPosition = 7 'amount
                                                Case 3
                                                    iListPosition = 17 'cancellations
                                                Case 4
                                                    iListPosition = 18 'cancellations
                                                Case 5
                                                    iListPosition = 25
                                                Case Else
                                            End Select
                                            Dim dAmount As String = "0.00"
                                            If Trim(lvi.SubItems(iListPosition).Text) <> "" Then _
                                                dAmount = Trim(lvi.SubItems(iListPosition).Text)
                                            sTemp &= "\" & dAmount
                                        Next ilListCount
                                        almRecaps.Add(sTemp)
                                    Next iMasterCount
                                End If
                            End If

                            dLTTotalSidesThisRecord = 0
                            If almRecaps.Count > 0 Then
                                iEndTrialBalanceCopyHere = ListView1.Items.Count - 1
                                Dim bOkayToDoLT_SD_Recaps = True
                                ' For a multi-month period where a cancellation file is expected
                                ' and cancellation records exist, the balance-change rows are
                                ' computed but not added to the list, and the cancellation summary
                                ' shows a note instead.
                                If iSecondPeriodMonths > 1 And bCancellationsFileShouldExist Then
                                    If alCancellationRecords.Count > 0 Then bOkayToDoLT_SD_Recaps = False
                                End If
                                lvi = modfunLVCreateABlankFiller(ListView1, "")
                                If bOkayToDoLT_SD_Recaps Then ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                ' lviSDHeader is kept so its cell 6 can gain an "-LT" suffix once
                                ' any SD recap shows a split cancellation figure.
                                lvi = New ListViewItem("RECAP: SD BALANCE CHANGES")
                                Dim lviSDHeader As ListViewItem = lvi
                                With lvi
                                    .SubItems.Add("Begin SD Bal")
                                    .SubItems.Add("'+" & ListView1.Columns(24).Text)
                                    .SubItems.Add("'-" & ListView1.Columns(23).Text)
                                    .SubItems.Add("'-" & ListView1.Columns(4).Text)
                                    .SubItems.Add("'+" & ListView1.Columns(15).Text)
                                    .SubItems.Add("'-" & ListView1.Columns(6).Text)
                                    .SubItems.Add("'=" & ListView1.Columns(20).Text.Replace("(a-b)", "")) 'ending book bal x
                                    .SubItems.Add(ListView1.Columns(7).Text) 'ending book bal x
                                    .SubItems.Add(ListView1.Columns(6).Text & " + " & ListView1.Columns(7).Text) 'ending book bal x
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
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")

                                End With
                                lvi.UseItemStyleForSubItems = False
                                For indexNumber = 0 To 7
                                    lvi.SubItems(indexNumber).BackColor = ModColorST1
                                Next indexNumber
                                If bOkayToDoLT_SD_Recaps Then _
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                ' Reuses level 0 of aSDArray as scratch space now that the loop is
                                ' done, filling it from each SD recap's packed fields.
                                ' Cancellation column 19 becomes field 11 minus field 13, and the
                                ' amount is 7 + (17 - 19) - 5 + 3 + 4 - 2. With col7 1,000, col17
                                ' 50, col19 20, col5 30, col3 400, col4 100 and col2 200, the
                                ' amount is 1,300.00.
                                For iMasterCount = 0 To almRecaps.Count - 1
                                    Dim saTempRecapArray() = Split(almRecaps(iMasterCount), "\")
                                    If saTempRecapArray(0).Substring(0, 2) = "SD" Then
                                        aSDArray(0, 2) = saTempRecapArray(1) 'beginning LT
                                        aSDArray(0, 3) = saTempRecapArray(2) 'End LT
                                        aSDArray(0, 4) = CDbl(saTempRecapArray(3)) + CDbl(saTempRecapArray(8)) 'end active
                                        aSDArray(0, 5) = saTempRecapArray(4) 'cancellations (not prior)
                                        aSDArray(0, 6) = saTempRecapArray(5) 'beginning SD balance amount
                                        aSDArray(0, 7) = saTempRecapArray(6)
                                        aSDArray(0, 17) = saTempRecapArray(9) 'ending SD cancel lt total
                                        aSDArray(0, 18) = saTempRecapArray(10)
                                        aSDArray(0, 19) = saTempRecapArray(11) 'lt "transfer" subtotals
                                        aSDArray(0, 21) = saTempRecapArray(13) 'lt "transfer" subtotals
                                        aSDArray(0, 19) -= aSDArray(0, 21)
                                        aSDArray(0, 1) = aSDArray(0, 7) + (aSDArray(0, 17) - aSDArray(0, 19)) - aSDArray(0, 5) _
                                            + aSDArray(0, 3) + aSDArray(0, 4) - aSDArray(0, 2)

                                        ' Sums the cancellation totals over all SD recaps; a
                                        ' nonzero result triggers the cancellation summary rows
                                        ' below.
                                        dAllCodeTotal += aSDArray(0, 17) + aSDArray(0, 18) 'lt cancel total
                                        lvi = New ListViewItem(saTempRecapArray(0))
                                        With lvi
                                            .SubItems.Add(Format(aSDArray(0, 1), "#,##0.00")) 'amount
                                            .SubItems.Add(Format(aSDArray(0, 2), "#,##0.00"))
                                            .SubItems.Add(Format(aSDArray(0, 4) * -1, "#,##0.00")) 'end active
                                            .SubItems.Add(Format(aSDArray(0, 3) * -1, "#,##0.00")) 'end lt
                                            .SubItems.Add(Format(aSDArray(0, 5), "#,##0.00"))
                                            ' The cancellation cell shows "0.00" when both parts
                                            ' are zero, the column 17 total when column 19 is
                                            ' zero, and otherwise the negated difference with both
                                            ' parts in brackets: 50 and 20 give "-30.00
                                            ' [50.00-20.00]".
                                            If aSDArray(0, 17) = 0 And aSDArray(0, 19) = 0 Then
                                                .SubItems.Add("0.00")
                                            ElseIf aSDArray(0, 19) = 0 Then
                                                .SubItems.Add(Format(aSDArray(0, 17), "#,##0.00"))
                                            Else
                                                If bOkayToDoLT_SD_Recaps AndAlso Not lviSDHeader.SubItems(6).Text.EndsWith("-LT") Then lviSDHeader.SubItems(6).Text &= "-LT"
                                                .SubItems.Add(Format((aSDArray(0, 17) - aSDArray(0, 19)) * -1, "#,##0.00") & _
                                            " [" & Format(aSDArray(0, 17), "#,##0.00") & _
                                            "-" & Format(aSDArray(0, 19), "#,##0.00") & "]")
                                            End If

                                            .SubItems.Add(Format(aSDArray(0, 7), "#,##0.00"))
                                            .SubItems.Add(Format(aSDArray(0, 18), "#,##0.00"))
                                            .SubItems.Add(Format((aSDArray(0, 18) + aSDArray(0, 17)), "#,##0.00"))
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
                                            .SubItems.Add("")
                                            .SubItems.Add("")

                                        End With
                                        lvi.UseItemStyleForSubItems = False
                                        For indexNumber = 0 To 7
                                            lvi.SubItems(indexNumber).BackColor = ModColorST1
                                        Next indexNumber
                                        If bOkayToDoLT_SD_Recaps Then _
                                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                    End If
                                Next iMasterCount
                                lvi = modfunLVCreateABlankFiller(ListView1, "")
                                If bOkayToDoLT_SD_Recaps Then _
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                lvi = New ListViewItem("RECAP: LD BALANCE CHANGES")
                                With lvi
                                    .SubItems.Add("Begin LT Bal")
                                    .SubItems.Add("")
                                    .SubItems.Add("'+" & ListView1.Columns(22).Text)
                                    .SubItems.Add("'+" & ListView1.Columns(21).Text)
                                    .SubItems.Add("'-" & ListView1.Columns(15).Text)
                                    .SubItems.Add("'-" & ListView1.Columns(17).Text)
                                    .SubItems.Add("'=" & ListView1.Columns(19).Text.Replace("(b)", "")) 'ending book bal x
                                    .SubItems.Add("(memo) " & ListView1.Columns(18).Text)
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
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                lvi.UseItemStyleForSubItems = False
                                For indexNumber = 0 To 7
                                    lvi.SubItems(indexNumber).BackColor = FColors.LabelSubtotalThree.BackColor
                                Next indexNumber
                                If bOkayToDoLT_SD_Recaps Then _
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                ' LD recaps fill the same scratch row: column 3 is field 7 plus
                                ' field 13, and the amount is 7 + 19 + 2 - 3 - 4. With col7 100,
                                ' col19 40, col2 500, col3 300 and col4 200, the amount is 140.00.
                                For iMasterCount = 0 To almRecaps.Count - 1
                                    Dim saTempRecapArray() = Split(almRecaps(iMasterCount), "\")
                                    If saTempRecapArray(0).Substring(0, 2) = "LD" Then
                                        aSDArray(0, 2) = saTempRecapArray(4) 'beginning LT
                                        aSDArray(0, 3) = saTempRecapArray(7) 'End LT
                                        aSDArray(0, 4) = saTempRecapArray(8) 'end act
                                        aSDArray(0, 5) = aSDArray(0, 3) + aSDArray(0, 4)  'cancellations (not prior)
                                        aSDArray(0, 6) = 0 'beginning SD balance amount
                                        aSDArray(0, 7) = saTempRecapArray(5) 'just the (CURRENT (not including amount) - prior)
                                        aSDArray(0, 19) = saTempRecapArray(11) '(a) original for active
                                        aSDArray(0, 20) = saTempRecapArray(12) '(d) orig for (a)
                                        aSDArray(0, 21) = saTempRecapArray(13) '(c) SD lt "cancellations"
                                        aSDArray(0, 3) += aSDArray(0, 21) 'need beg + end to reconcile
                                        aSDArray(0, 1) = aSDArray(0, 7) + aSDArray(0, 19) + aSDArray(0, 2) - aSDArray(0, 3) _
                                            - aSDArray(0, 4)
                                        lvi = New ListViewItem(saTempRecapArray(0))
                                        With lvi
                                            .SubItems.Add(Format(aSDArray(0, 1), "#,##0.00")) 'amount
                                            .SubItems.Add("")
                                            .SubItems.Add(Format(aSDArray(0, 4), "#,##0.00")) 'end active
                                            .SubItems.Add(Format(aSDArray(0, 3), "#,##0.00")) 'end lt
                                            .SubItems.Add(Format(aSDArray(0, 2) * -1, "#,##0.00")) 'begin lt
                                            .SubItems.Add(Format(aSDArray(0, 19) * -1, "#,##0.00")) 'Ending ACCUMULATED
                                            .SubItems.Add(Format(aSDArray(0, 7), "#,##0.00")) 'end Semi-book balance
                                            .SubItems.Add(Format(aSDArray(0, 20), "#,##0.00")) '(d)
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
                                            .SubItems.Add("")
                                            .SubItems.Add("")

                                        End With
                                        With lvi
                                            .UseItemStyleForSubItems = False
                                            For indexNumber = 0 To 7
                                                .SubItems(indexNumber).BackColor = FColors.LabelSubtotalThree.BackColor
                                            Next indexNumber
                                        End With
                                        If bOkayToDoLT_SD_Recaps Then _
                                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                    End If
                                Next iMasterCount
                                ' The summary compares the grand total of amounts with the
                                ' cancellation total collected from the SD recaps.
                                If dAllCodeTotal Then


                                    lvi = modfunLVCreateABlankFiller(ListView1, "")
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                    If bOkayToDoLT_SD_Recaps = False Then
                                        lvi = modfunLVCreateABlankFiller(ListView1, "No SD and LD recaps are available for Cancellations when Calculation period is greater than 1 month")
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                    End If
                                    lvi = New ListViewItem("Total Cancellations Count=" & Format(iCancellationsCountTotal, "#,##0"))
                                    With lvi
                                        .SubItems.Add(ListView1.Columns(2).Text) 'total account amount
                                        .SubItems.Add("'-Total Cancellations") '-cancellation count
                                        .SubItems.Add("'=NonCanceled") '=complete balance
                                        .SubItems.Add("Cancellations %") '=complete balance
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
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With
                                    With lvi
                                        .UseItemStyleForSubItems = False
                                        For indexNumber = 0 To 4
                                            .SubItems(indexNumber).BackColor = FColors.LblActiveCaption.BackColor
                                        Next indexNumber
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                    lvi = New ListViewItem("Total Cancellations are Balance Reversals, not " & ListView1.Columns(2).Text) 'total account amount
                                    With lvi
                                        .SubItems.Add(Format(dGrandTotal, "#,##0.00")) 'total account amount
                                        .SubItems.Add(Format(dAllCodeTotal * -1, "#,##0.00")) '-cancellation count
                                        .SubItems.Add(Format(dGrandTotal - dAllCodeTotal, "#,##0.00")) '=complete balance
                                        Dim dPercentTemp As Double = 0
                                        Try
                                            ' The percentage is the cancellation total over the
                                            ' grand total of amounts: 50.00 over 1,000.00 shows
                                            ' 5.00%.
                                            dPercentTemp = dAllCodeTotal / dGrandTotal * 100
                                        Catch ex As Exception
                                            dPercentTemp = 0
                                        End Try
                                        .SubItems.Add(Format(dPercentTemp, "#,##0.00") & "%") '=complete balance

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
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")

                                    End With
                                    With lvi
                                        .UseItemStyleForSubItems = False
                                        For indexNumber = 0 To 4
                                            .SubItems(indexNumber).BackColor = FColors.LblActiveCaption.BackColor
                                        Next indexNumber
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                End If
                            End If
                        Catch ex As Exception
                            Dim TestEx As New Exception()
                            TestEx.ToString()
                        End Try
                    End If
                    ' The closing rows and most of the status text are added only when at least
                    ' one record counted; otherwise the status only says no records were detected.
                    If irecordscount > 0 Then
                        ' alSTarray entries are split on cmChar into seven cells and listed only
                        ' when there are at least two, and the list is cleared afterwards.
                        If alSTarray.Count > 1 Then
                            For lngIndex = 0 To alSTarray.Count - 1
                                Dim laList() As String = Split(alSTarray(lngIndex), cmChar)
                                lvi = New ListViewItem(laList(0))
                                With lvi
                                    .SubItems.Add(laList(1))
                                    .SubItems.Add(laList(2))
                                    .SubItems.Add(laList(3))
                                    .SubItems.Add(laList(4))
                                    .SubItems.Add(laList(5))
                                    .SubItems.Add(laList(6))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            Next
                        End If
                        ' The overall deferral row is added only when more than one LD row was
                        ' seen and taxes are not being calculated.
                        If iLTHDebitsCount > 1 And Not bCalculateTaxes Then
                            lvi = New ListViewItem("Total Deferral")
                            With lvi
                                .SubItems.Add("")
                                .SubItems.Add(Format(dTotalDeferment, "#,##0.00")) 'amount
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        End If

                        alSTarray = New ArrayList
                        If sParametersChanged <> "" Then sRTB2 &= cmBold & "Original Parameter settings:" & smFeed
                        sRTB2 &= "Fiscal year ending month: " & CStr(iOriginalFiscalYear) & "    " & _
                            "Long Term months definition: " & CStr(iOriginalLTDefinition) & smFeed
                        If sParametersChanged <> "" Then
                            sRTB2 &= cmBold & "Parameter changes in worksheet:" & smFeed
                            sRTB2 &= sParametersChanged
                        End If
                        sRTB2 &= smFeed
                        sRTB2 &= "Total OK Records Count: " & Format(irecordscount, "#,##0") & smFeed
                        sRTB2 &= "Total Deferral: " & Format(dTotalDeferment, "#,##0.00") & smFeed
                        If iSecondPeriodMonths > 1 Then
                            sRTB2 &= "Accumulated and Balances are ""as of"" ending month." & smFeed
                        End If
                        ' The credit total is the sum of the three credit accumulators. The lines
                        ' below split it by source, with the LT lines left out in tax mode.
                        sRTB2 &= "Journal Voucher credit totals for " & Format(dTotalSDCancels + dTotalLTHB + dTotalLTtoSDTransfers, _
                                                                               "#,##0.00") & " consist of:" & smFeed
                        sRTB2 &= "     " & ListView1.Columns(4).Text & "  for " & Format(dTotalSDCancels, "#,##0.00") & smFeed
                        If Not bCalculateTaxes Then
                            sRTB2 &= "    +" & ListView1.Columns(13).Text & "  for " & Format(dTotalLTHB, "#,##0.00") & smFeed
                            sRTB2 &= "    +" & ListView1.Columns(17).Text & "  for " & Format(dTotalLTtoSDTransfers, "#,##0.00") & smFeed
                        End If
                        If bHaveButtonLarryHasNegatives Then
                            sRTB2 &= "    Journal totals may be inflated due to extra postings for Negative amounts." & smFeed
                        End If
                        sRTB2 &= smFeed
                        If bCancellationsFileShouldExist Then
                            If alCancellationRecords.Count = 0 Then
                                sRTB2 &= cmBold & cmRed & "Caution:  " & cmSplit & "Zero Cancellation records were imported." & smFeed
                                sRTB2 &= smFeed
                            End If
                        End If
                        sRTB2 &= "Double click any row record to view its entire schedule." & smFeed
                        ' Shown when an error was flagged but the error count was already reported
                        ' and cleared, or when the demo cap was hit.
                        If bThereIsAnError And iAmImportErrorCount = 0 Then
                            sRTB2 &= cmRed & "Please note above error(s)." & smFeed
                        End If
                        ' A red "Error(s)" row with one blank cell per remaining column marks the
                        ' end of a run that hit errors.
                        If bThereIsAnError Then
                            lvi = New ListViewItem("Error(s)")
                            Dim iInLp As Integer = 0
                            For iInLp = 1 To ListView1.Columns.Count - 1
                                lvi.SubItems.Add(" ")
                            Next
                            lvi.UseItemStyleForSubItems = False
                            lvi.SubItems(0).BackColor = FColors.LblError.BackColor
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        End If
                        ' A remainder in either counter means data rows came after the last SC or
                        ' SD marker, or none were cleared because no upload ran. In tax mode the
                        ' warning is dropped when the two counts are equal.
                        If iSTHDebitsCount > 0 Or iCountToGo > 0 Then
                            Dim bPrintTheProblem As Boolean = True
                            If bCalculateTaxes Then
                                If iCountToGo = iSTHDebitsCount Then bPrintTheProblem = False
                            End If
                            If bPrintTheProblem Then
                                sRTB2 &= cmBold & cmRed & "WARNING: Error with records calculated this period:" & smFeed
                                If iCountToGo > 0 Then sRTB2 &= cmRed & CStr(iCountToGo) & modfunPlural(iCountToGo, " record was", " records were") & " imported without SC account." & smFeed
                                If iSTHDebitsCount > 0 Then sRTB2 &= cmRed & CStr(iSTHDebitsCount) & modfunPlural(iSTHDebitsCount, " record was", " records were") & " imported without SD account." & smFeed
                                sRTB2 &= "     (most likely located at the bottom of the worksheet)" & smFeed
                            End If
                        End If
                        Label1.Visible = True
                        Label1.BringToFront()
                        Label1.Refresh()
                    Else
                        sRTB2 &= cmRed & "No records detected." & smFeed
                    End If
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= cmRed & "Error rows count: " & CStr(iAmImportErrorCount) & smFeed
                    End If
                    ' The follow-up menus are enabled only when at least one record was counted.
                    If irecordscount > 0 Then
                        mMenuF2.Enabled = True
                        mMenuF3.Enabled = True
                    End If
                End If
            Else
                sRTB2 &= "Process was canceled." & smFeed
            End If
        Else
            sRTB2 &= "No records were imported." & smFeed
        End If
        ' Completes the progress display by passing one more than the row count.
        qsubPBar(alPastedArray.Count + 1, 0, " ")
        ' alGraph is rebuilt on each call and left empty unless at least two data rows are written
        ' to it.
        alGraph = New ArrayList


        If bmCancelPBar = False Then
            If almRecords.Count > 0 Then
                ' The graph header row starts with "C" and holds cmChar-separated sections; the
                ' first section lists the per-row field names separated by backslashes, in the
                ' same order as the data rows built below.
                If bDoGraphs Then
                    qsubPBar(-1, almRecords.Count, "Creating Graph values ....")
                    'Transaction, Dates, Matures, Amount, Description, debit, credit, row
                    sTempString = "C" & cmChar
                    If smUSCchoice = "16" Then
                        sTempString &= ListView1.Columns(3).Text & " (mmyy)"
                    Else
                        sTempString &= "Matures (mmyy)"
                    End If

                    ' Fields 27 to 29 are named here so the header and the data rows that read
                    ' samRecord(27) to samRecord(29) line up.
                    saFName(27) = "MonthsTaken"
                    saShortFName(27) = saFName(27)
                    saFType(27) = "N"
                    saFName(28) = "MonthsToGo"
                    saShortFName(28) = saFName(28)
                    saFType(28) = "N"
                    saFName(29) = "MonthsPast"
                    saShortFName(29) = saFName(29)
                    saFType(29) = "N"
                    sTempString &= "\" & saFName(3) & " (mmyy)"
                    sTempString &= "\" & "Description"
                    sTempString &= "\" & "GL Debit"
                    sTempString &= "\" & "GL Credit"
                    sTempString &= "\" & "Row"
                    sTempString &= "\" & saFName(27)
                    sTempString &= "\" & saFName(28)
                    sTempString &= "\" & saFName(29)
                    sTempString &= "\" & saFName(7)
                    Try
                        If iCodeColumns > 0 Then
                            Dim ux As Integer = 0
                            For ux = 1 To iCodeColumns
                                sTempString &= "\" & sCodeColumnNames(ux)
                            Next
                        End If
                    Catch ex As Exception

                    End Try
                    sTempString &= cmChar & "Desc" & cmChar & "Count" & cmChar
                    sTempString &= saFName(4) 'amount
                    sTempString &= cmChar & ListView1.Columns(4).Text
                    sTempString &= cmChar & ListView1.Columns(5).Text
                    sTempString &= cmChar & ListView1.Columns(6).Text
                    alGraph.Add(sTempString)
                    Dim iInp As Integer = 0
                    ' Each stored record is unpacked before samRecord is read. Marker, skip, error
                    ' and no-calc kinds are skipped, and only rows whose kind is exactly "OK"
                    ' become graph rows.
                    For iInp = 0 To almRecords.Count - 1
                        If (iInp + 1) Mod 25 = 0 Then
                            qsubPBar(iInp + 1, 0, " ")
                        End If
                        modUnpack(almRecords(iInp))
                        Select Case UCase(samRecord(1))
                            Case "SG", "SD", "SC", "GT", "SKIP", "ERROR", "NOCALC"
                                Continue For
                        End Select
                        If samRecord(1) = "OK" Then
                            Try
                                'D = (#aka) Debits
                                Dim iListIndex As Integer = 0
                                ' samRecord(9) and samRecord(10) hold list positions that are
                                ' replaced by the matching alDebit or alCredit entry, or by "GL
                                ' Debit"/"GL Credit" when the position is past the end. The record
                                ' is then packed back so almRecords keeps the names. A position
                                ' that does not convert makes the Catch skip the row.
                                iListIndex = CInt(samRecord(9))
                                samRecord(9) = "GL Debit"
                                If alDebit.Count > 0 Then
                                    If iListIndex < alDebit.Count Then
                                        samRecord(9) = alDebit(iListIndex)
                                    End If
                                End If
                                iListIndex = CInt(samRecord(10))
                                samRecord(10) = "GL Credit"
                                If alCredit.Count > 0 Then
                                    If iListIndex < alCredit.Count Then
                                        samRecord(10) = alCredit(iListIndex)
                                    End If
                                End If

                                almRecords(iInp) = modPack()
                                sTempString = "1" & cmChar
                                sTempString &= samRecord(12) 'term
                                sTempString &= "\" & samRecord(3) 'dates
                                ' Backslashes in text fields are replaced with smsquare so they
                                ' cannot split the backslash-separated first section.
                                sTempString &= "\" & samRecord(2).Replace("\", smsquare)
                                sTempString &= "\" & samRecord(9).Replace("\", smsquare) 'debits
                                sTempString &= "\" & samRecord(10).Replace("\", smsquare) 'credits
                                sTempString &= "\" & samRecord(16) 'row
                                sTempString &= "\" & samRecord(27)
                                sTempString &= "\" & samRecord(28)
                                sTempString &= "\" & samRecord(29)
                                If smUSCchoice = "16" Then
                                    sTempString &= "\" & samRecord(7)
                                Else
                                    sTempString &= "\" & samRecord(7)
                                End If
                                'Code columns
                                If iCodeColumns > 0 Then
                                    Dim saTemp() As String = Split(samRecord(13), "\")
                                    Try
                                        Dim iCodeStuffCount As Integer = 0
                                        For iCodeStuffCount = 0 To iCodeColumns - 1
                                            If iCodeStuffCount <= UBound(saTemp) Then
                                                ' Blank code values are written as "<blank value>",
                                                ' and all code values are upper-cased so grouping
                                                ' does not depend on case.
                                                If saTemp(iCodeStuffCount) = "" Then saTemp(iCodeStuffCount) = "<blank value>"
                                                sTempString &= "\" & UCase(saTemp(iCodeStuffCount))
                                            End If
                                        Next
                                    Catch ex As Exception

                                    End Try
                                End If
                                sTempString &= cmChar & "More Desc" & cmChar & "1" & cmChar
                                sTempString &= samRecord(4) 'amount
                                sTempString &= cmChar & samRecord(24)
                                sTempString &= cmChar & samRecord(25)
                                sTempString &= cmChar & samRecord(26)
                                If samRecord(1) = "OK" Then alGraph.Add(sTempString)
                            Catch ex As Exception

                            End Try
                        End If
                    Next iInp
                End If
                ' For choices other than "1", journal accounts of the form "SDn" or "SCn" are
                ' resolved to the account part of alDebit(n) or alCredit(n), as left in
                ' smJVGLNumber by modsubAllocateUnpackJVArray. The description part is appended to
                ' smJournalDescription and the line is repacked in place. "SD1" resolves through
                ' alDebit(1).
                If sJVChoice <> "1" Then
                    If alkeepJV2.Count > 0 Then
                        Try
                            For iInp = 0 To alkeepJV2.Count - 1
                                modsubAllocateUnpackJVArray(alkeepJV2(iInp))
                                If Len(smJVGLNumber) > 2 Then
                                    Dim iLLIST As Integer = 0
                                    Dim sDescript As String = ""
                                    Dim sDescript1 As String = ""
                                    If smJVGLNumber.Substring(0, 2) = "SD" Then
                                        iLLIST = CInt(smJVGLNumber.Substring(2))
                                        If alDebit.Count > 0 Then
                                            If iLLIST < alDebit.Count Then
                                                Try
                                                    Dim saTempSplit = Split(alDebit(iLLIST), smdot)
                                                    sDescript = saTempSplit(0)
                                                    If UBound(saTempSplit) > 0 Then sDescript1 = saTempSplit(1)
                                                Catch ex As Exception

                                                End Try
                                                smJVGLNumber = sDescript
                                            End If
                                        End If
                                    ElseIf smJVGLNumber.Substring(0, 2) = "SC" Then
                                        iLLIST = CInt(smJVGLNumber.Substring(2))
                                        If alCredit.Count > 0 Then
                                            If iLLIST < alCredit.Count Then
                                                Try
                                                    Dim saTempSplit = Split(alCredit(iLLIST), smdot)
                                                    sDescript = saTempSplit(0)
                                                    If UBound(saTempSplit) > 0 Then sDescript1 = saTempSplit(1)
                                                Catch ex As Exception

                                                End Try
                                                smJVGLNumber = sDescript
                                            End If
                                        End If
                                    End If
                                    If Trim(sDescript1) <> "" Then _
                                            smJournalDescription &= smdot & sDescript1
                                    alkeepJV2(iInp) = modfunAllocateReturnNormalPackedStuff()
                                End If
                            Next iInp
                        Catch ex As Exception

                        End Try
                    End If
                End If
                ' The totals row carries the data row count, which excludes the header: a header
                ' plus five rows gives a count of 6, written as "5". With fewer than two data rows
                ' the graph list is emptied.
                If alGraph.Count > 2 Then
                    sTempString = "T" & cmChar & "Totals" & cmChar
                    sTempString &= cmChar & CStr(alGraph.Count - 1) & cmChar
                    alGraph.Add(sTempString)
                Else
                    alGraph = New ArrayList
                End If
                qsubPBar(almRecords.Count + 1, 0, " ")
                ' The account lists are cleared only after both the graph rows and the journal
                ' lines have resolved their positions against them.
                alDebit = New ArrayList
                alCredit = New ArrayList
            End If 'almrecords.count > 0
        End If
        ' Restores iLongTermMonths and the saved calculation date in sCalcDate, amCF(1) and
        ' amCF(2), undoing the second pass's move to the period end. The status text is then sent
        ' to RTB2.
        iLongTermMonths = iLongTermMonthsOriginal
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
        sCalcDate = sSaveSmCalcDate
        amCF(1) = sSaveSmCalcDate
        amCF(2) = sSaveSmCalcDate
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ' With the tax option available, column 3's header names which term was used, depending on
        ' bCalculateTaxes.
        If bTheyHaveTheTaxOption Then
            With ListView1
                If bCalculateTaxes Then
                    .Columns(3).Text = "TAX Term"
                Else
                    .Columns(3).Text = "BOOK Term"
                End If
            End With
        End If

        ListView1.Refresh()
    End Sub


End Class
