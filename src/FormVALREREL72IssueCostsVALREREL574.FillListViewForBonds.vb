' Builds the bonds report in ListView1 from the rows in alPastedArray and writes a running status
' text, sRTB2, that ends up in RTB2. The routine resets the shared counters and total matrices,
' sets the calculation date from DP1 (moved to a period end on a second pass), then checks each
' row with pfunIsSamRecordOkayForBonds and reads the accepted row's fields from samRecord. Code D,
' C and N rows each get a list line and add into three matrices at the same row and column:
' dRecordTotals for the record, dGroupTotals for the group and dtotals for the file. A first pass
' stores each bond's interest in alPass1Interest and a second pass subtracts it back out.
' Afterwards it adds record and file totals, error rows, notes and five padding rows, restores
' sCalcDate and ends the list update begun near the top.
Option Strict Off
Option Explicit On

Partial Public Class FormVALREREL72IssueCostsVALREREL574
	Inherits MasterForm

Private Sub psubFillListViewForBonds()
        ' The demo limit below compares this count plus one with ibShortCount, so it must start at
        ' zero on each run.
        dMasterRecordCountForDemo = 0

        ' Stays empty unless an N record whose field 6 is "D" is shown, which sets it to " -
        ' Premiums".
        smPlusPremium = ""
        bSUBGROUPsubtotalsAFTERaGroupError = False
        bSomeRecordsHadEarlyPayoffDateChanged = False
        sEarlyPayoffMasterMessage = ""
        sEarlyPayoffMasterDate = ""
        iMasterRecordNumber = 0
        bGroupRowsExist = False
        bSUBGROUPRowsExist = False

        ' Zeroed along with the debt, group, subgroup and file counters so nothing from an earlier
        ' run carries into this one.
        dRunningNcount = 0

        dGroupNPVisDebt = 0
        dTotalNPVisDebt = 0
        dSUBGROUPNPVisDebt = 0
        dDebtCount = 0
        dSubGroupCount = 0
        dGroupCount = 0
        dFileCount = 0
        bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = False
        ModListView.bmSetOneCellToAColorInFormReportView = False
        bDoCouponAccruals = False
        bMasterRecordExists = False
        bIssueCostsAreGreaterThanZero = False
        ibShortCountOkayToImport = 0

        ' The wait cursor covers the whole import loop, which can take a while on large pastes.
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        iExcludedRecordsCount = 0
        imTotalRecordsExcluded = 0

        bColumnFisIssueCosts = False
        bImportFileHadPremiumsOrDiscounts = False
        ReDim Group(10)

        ' ReDim without Preserve discards the earlier contents, so Group ends as fifteen zeroed
        ' slots, 0 to 14. Group(1) is raised below for each record dropped by the
        ' future-begin-date filter.
        ReDim Group(14)

        ' Paired with ModInvokeListViewEndUpdate at the end of the routine. No path leaves early,
        ' so the update is always ended.
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        Dim TestFileStringsValue As String
        TestFileStringsValue = smUSCchoice

        ' Any import, demo-limit or row-count problem sets this, and it decides whether the error
        ' row, the error note and the reset of bPRamountsHaveBeenCreated happen later.
        bThereWereErrors = False

        Dim iSamRecordCount As Integer
        Dim iCols As Integer
        Dim iRows As Integer
        Dim iRowCountGreaterThanOneIsPremium As Integer
        Dim lvwAddme As ListViewItem
        Dim sWasCalcdate As String

        iSamRecordCount = 0
        ' Starts the progress bar with -1 and the row count. Later calls pass the 1-based row
        ' position and 0: every 25th row, then once at the end with the count plus one.
        qsubPBar(-1, alPastedArray.Count, "Verifying " & alPastedArray.Count & " rows ....")
        alGraph = New ArrayList
        ' Clears rows 1 to imatrixrows and columns 0 to imatrixcount of the four matrices. Row 0
        ' is not touched. The code below writes rows 1 to 4 and columns up to 19, so both bounds
        ' must be at least that large.
        For iRows = 1 To imatrixrows
            For iCols = 0 To imatrixcount
                dRecordTotals(iRows, iCols) = 0
                dGroupTotals(iRows, iCols) = 0
                dtotals(iRows, iCols) = 0
                dDebtTotals(iRows, iCols) = 0
            Next
        Next

        ' sRTB2 collects rich text using the cmItalic, cmRed, cmBold and smFeed markers and is
        ' only shown once, when ModInvokeCreateRichTextBox runs near the end.
        sRTB2 = cmItalic & "(right cllick this area to view on larger screen)" & smFeed
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0
        Dim aliDateOrder As New ArrayList
        bUseYield = False
        ' Yield mode is turned on only for the choice "12" and is off for every other value of
        ' smUSCchoice.
        If smUSCchoice = "12" Then bUseYield = True
        Dim iAmImportCount As Integer
        iAmImportCount = 0
        iAmImportErrorCount = 0

        ' Holds the incoming calculation date so it can be written back into sCalcDate after the
        ' report is built. The second pass moves sCalcDate in between.
        sWasCalcdate = sCalcDate
        bSomeDebtHasFutureBeginDate = False
        bSomeRecordsHaveMatured = False
        dGroupRecognitionDiscounts = 0
        dGroupRecognitionPremiums = 0

        ' With no pasted rows, the whole body is skipped and only the "No records were imported."
        ' line is written.
        If alPastedArray.Count > 0 Then

            ' The Substring calls below read this value as MM/DD/YYYY: positions 0 to 2 are the
            ' month and slash, position 5 onward is the slash and year, and positions 6 to 9 are
            ' the year.
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
            sWasDate = sCalcDate
            ' amCF is resized to fifteen fresh slots, and slots 1 and 2 both start at the
            ' calculation date.
            ReDim amCF(14)
            amCF(1) = sCalcDate
            amCF(2) = sCalcDate
            sParAmortizeThruDate = sCalcDate
            sWasCalcdate = sCalcDate

            ' The reduction column is titled with the calculation month. A multi-month second pass
            ' replaces this header just below.
            ListView1.Columns(2).Text = modfunGetAlphaMonthTickYear(sCalcDate) & " Reduction"

            ' A first pass starts a new interest list. A second pass keeps the first pass's list,
            ' because it reads the stored interest back by bond number.
            If bThisIsSecondPass = False Then
                alPass1Interest = New ArrayList
            Else
                ' The day is replaced with 15 (month and slash, "15", then slash and year). The
                ' date is then passed to modAddTime with iSecondPeriodMonths - 1, so the start
                ' month counts as the first month of the period. The result becomes both sCalcDate
                ' and the amortize-through date.
                sCalcDate = ChangeDateToMDY(modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1))
                sParAmortizeThruDate = sCalcDate
                Dim sTemp As String
                sTemp = modfunGetAlphaMonthTickYear(sWasCalcdate) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
                sTemp &= "(" & iSecondPeriodMonths & "mos)"

                ' The range header, such as start month, dash, end month and "(3mos)", is used
                ' only when the period spans more than one month. A one-month second pass keeps
                ' the single-month title.
                If iSecondPeriodMonths > 1 Then ListView1.Columns(2).Text = sTemp
            End If

            sSingleWorksheetName = ""

            ' Each entry holds a file path and a sheet name separated by cmChar, so ss(0) is the
            ' path and ss(1) is the sheet.
            If alExcelFileNamesAndSheets.Count > 0 Then
                Dim iPass As Integer
                For iPass = 0 To alExcelFileNamesAndSheets.Count - 1

                    Try
                        Dim ss = Split(alExcelFileNamesAndSheets(iPass), cmChar, -1, CompareMethod.Text)
                        ' The "File:" heading is written for the first entry, or for every entry
                        ' when multiple files may be imported. Otherwise later sheets are listed
                        ' under the first file's name.
                        If iPass = 0 Or bmOkayToImportMultipleFiles Then
                            sRTB2 &= "File:" & smFeed

                            If bmMarketing = False Then
                                sRTB2 &= ss(0) & smFeed

                            Else
                                ' In marketing mode only the part after the last backslash is
                                ' shown, which is the bare file name without its folders.
                                Dim sx = Split(ss(0), "\", -1, CompareMethod.Text)
                                sRTB2 &= sx(UBound(sx)) & smFeed
                            End If

                        End If
                        sRTB2 &= "     Sheet: " & ss(1) & smFeed


                        ' When there are several entries, this ends holding the sheet name of the
                        ' last one that split cleanly. An entry without a cmChar separator fails
                        ' at ss(1) and is passed over by the empty Catch, after any File lines it
                        ' already added.
                        sSingleWorksheetName = ss(1)


                    Catch ex As Exception

                    End Try


                Next
            End If


            sRTB2 &= smFeed

            Dim iCopyRowCountHowMany As Integer
            iCopyRowCountHowMany = 1
            ' A non-numeric copy-row entry falls back to 1 instead of stopping the import.
            Try
                iCopyRowCountHowMany = CDbl(CInt(TboxCopyRow.Text))

            Catch
                iCopyRowCountHowMany = 1

            End Try


            almRecords = New ArrayList


            ' With a copy row of "1" and more than one pasted row, the rows are copied into
            ' alReDoArray and alPass1Interest gets a "0.00" placeholder. On a second pass, that
            ' placeholder is added to the end of the first pass's list.
            If Trim(TboxCopyRow.Text) = "1" Then
                If alPastedArray.Count > 1 Then

                    iCopyRowCountHowMany = 1
                    alReDoArray = New ArrayList
                    alReDoArray.AddRange(alPastedArray)

                    ' The placeholder at index 0 matches ibondNumber, which is already 2 when the
                    ' first valid bond is reached. The second pass then finds that bond's interest
                    ' at index 1, which is ibondNumber - 1.
                    alPass1Interest.Add("0.00")

                    almRecords = New ArrayList

                End If
            End If

            Try

                bColumnFisIssueCosts = False
                bColumnFisAcquisitionCosts = False

                bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = False

                Dim TEMPss = Split(CStr(alPastedArray(0)), cmChar, -1, CompareMethod.Text)

                bDoCouponAccruals = False

                ' bDoCouponAccruals ends True whenever the first pasted row can be split. The
                ' False just above only stays if that split throws.
                bDoCouponAccruals = True

            Catch
            End Try

            bField36GainOnSaleIsActive = False
            iField36GainOnSaleIsActive = 12

            dFileNetInterestYTD = 0
            bField47CashBasisBondWasSoldinaPriorYear = False
            iField47CashBasisBondWasSoldinaPriorYear = 0
            sColumnHeaderError = ""
            bColumnFisIssueCosts = False
            bColumnFisAcquisitionCosts = False


            Dim sCalcString As String
            ' For a multi-month period, the start year (sWasDate) and end year
            ' (sParAmortizeThruDate) are compared as four-character slices. If the period crosses
            ' a year boundary, field 47 handling is switched off and its column is cleared.
            If iSecondPeriodMonths > 1 Then
                sCalcString = sWasDate.Substring(6, 4)
                If sCalcString <> sParAmortizeThruDate.Substring(6, 4) Then
                    bfield47Active = False '2012
                    ifield47Column = 0
                End If
            End If

            ' If the progress bar was already cancelled, the import is skipped and only "Process
            ' was canceled." is reported.
            If bmCancelPBar = False Then

                ' These key and amount lists are rebuilt only while bPRamountsHaveBeenCreated is
                ' False. It is set True after the loop and cleared again when a run ends with
                ' errors, so the next run starts them fresh.
                If bPRamountsHaveBeenCreated = False Then
                    'ALL SHEETS OR FILES GO INTO THIS....
                    alMasterRecordNumber = New ArrayList
                    alVALREREL574AccrualAdjustmentsKeyFile = New ArrayList

                    alVALREREL574AccrualAdjustmentsAmounts = New ArrayList

                    alFASBLoanPaydownNumbers = New ArrayList
                    alFASBLoanPaydownAmounts = New ArrayList

                    alFASBLoanRateChangeNumbers = New ArrayList
                    alFASBLoanRateChangeRates = New ArrayList

                    alFASBLoanIncreaseNumbers = New ArrayList
                    alFASBLoanIncreaseAmounts = New ArrayList

                    alFASBUSCPar2PaydownNumbers = New ArrayList
                    alFASBUSCPar2PaydownAmounts = New ArrayList

                    alFASBUSCPar2RateChangeNumbers = New ArrayList
                    alFASBUSCPar2RateChangeRates = New ArrayList

                    bPRamountsHaveBeenCreated = False
                    bPRamountsHaveBeenCreatedForThisRecord = False
                End If

                ' On a second pass the graph arrays get one slot per month of the period, for
                ' example 0 to 3 for three months. A first pass sizes them to a single month.
                If bThisIsSecondPass Then
                    bmGraphAccumulateData = False
                    imGraphPeriodInMonths = iSecondPeriodMonths
                    ReDim imGraphMonthlyAmounts(imGraphPeriodInMonths)
                    ReDim smGraphRowDescriptions(imGraphPeriodInMonths)
                Else
                    bmGraphAccumulateData = False
                    imGraphPeriodInMonths = 0
                    ReDim imGraphMonthlyAmounts(1)
                    ReDim smGraphRowDescriptions(1)
                End If


                ' Every modLVAdd call below happens between this start and either modLVKill on
                ' cancel or modLVDone after the loop.
                modLVStart()
                Dim bItGotCanceled As Boolean = False
                Dim irowCount As Integer
                Dim ibondNumber As Integer

                irowCount = 0
                ibondNumber = 1

                ' The inner Do loop runs exactly once per row, because irowCount starts at 1 and
                ' the loop stops once it passes 1. Exit Do skips the rest of an excluded row, and
                ' each Exit For leaves the outer record loop.
                For iSamRecordCount = 0 To alPastedArray.Count - 1


                    irowCount = 1
                    Do While irowCount <= 1

                        ' The progress bar moves and the cancel flag is checked only on every 25th
                        ' row, for example indexes 24 and 49, shown as 25 and 50. A cancel can
                        ' therefore take up to 24 more rows to take effect.
                        If (iSamRecordCount + 1) Mod 25 = 0 Then
                            qsubPBar(iSamRecordCount + 1, 0, " ")
                            If bmCancelPBar Then
                                modLVKill()
                                bItGotCanceled = True
                                Exit For
                            End If
                        End If

                        ' The value is always 1 here, so the check receives the 1-based row
                        ' number, the row text and the 0-based index.
                        iRowCountGreaterThanOneIsPremium = 1

                        Dim iWasErrorCount As Integer
                        ' The error count is saved before the check. If the check fails and this
                        ' count has grown, the row was an error; if it fails without growth, the
                        ' row is passed over quietly.
                        iWasErrorCount = iAmImportErrorCount

                        ' Everything below reads samRecord as it stands for the row that just
                        ' passed this check.
                        If pfunIsSamRecordOkayForBonds(iSamRecordCount + iRowCountGreaterThanOneIsPremium, alPastedArray(iSamRecordCount), iSamRecordCount) Then

                            If bShortFile Then
                                ' Demo files stop at ibShortCount records. For example, with a
                                ' limit of 25, reaching the 26th valid record ends the loop and
                                ' flags an error.
                                If dMasterRecordCountForDemo + 1 > ibShortCount Then
                                    sRTB2 &= cmRed & "Demo maximum count has been exceeded.  Only " & ibShortCount & " " & sDebt & " records were imported." & smFeed
                                    bItGotCanceled = True
                                    bThereWereErrors = True
                                    Exit For
                                End If
                            End If

                            Select Case samRecord(6)
                                Case "D"
                                Case "P"
                            End Select


                            ' ibondNumber counts rows that pass the check, before any exclusion.
                            ' The first and second pass therefore index alPass1Interest the same
                            ' way only if the same rows pass both times.
                            ibondNumber = ibondNumber + 1

                            If bThisIsSecondPass = False Then
                                Try

                                    ' Stores "field 25 minus field 24", formatted with thousands
                                    ' separators, then smdot, then the OID difference. For
                                    ' example, 1,500.00 and 200.00 give "1,300.00" before the
                                    ' separator. A conversion failure stores "0.00" so the list
                                    ' positions stay aligned.
                                    alPass1Interest.Add(Format(CDec(samRecord(25)) - CDec(samRecord(24)), "#,##0.00") & smdot & Format(dOIDaccumulated - dOIDthisperiod, "#,##0.00"))

                                Catch
                                    alPass1Interest.Add("0.00")
                                End Try
                            Else
                                Try
                                    Dim dtemp As Double

                                    ' Takes the part before smdot from this bond's first-pass
                                    ' entry. Option Strict Off lets the formatted text, commas
                                    ' included, convert to Double.
                                    dtemp = Split(CStr(alPass1Interest(ibondNumber - 1)), smdot, -1, CompareMethod.Text)(0)

                                    ' Field 24 becomes this pass's field 25 minus the first-pass
                                    ' value. For example, 1,800.00 less 1,300.00 stores 500.00.
                                    ' The rebuilt record then replaces the last entry in
                                    ' almRecords. Any failure is swallowed, and the row continues
                                    ' with whatever field 24 holds at that point.
                                    dtemp = samRecord(25) - dtemp
                                    samRecord(24) = Format(dtemp, "#,##0.00")

                                    almRecords(almRecords.Count - 1) = modPack()
                                Catch ex As Exception
                                    ex.ToString()
                                End Try
                            End If

                            ' With exclusion selected, a row whose field 73 month is after the
                            ' original calculation month is dropped. Its alIDindex entry is
                            ' removed, the exclusion counters go up, and Exit Do skips the list
                            ' row and the max-import check.
                            If RB9.Checked Then
                                If modDateYYMM(samRecord(73)) > modDateYYMM(sWasDate) Then
                                    Try
                                        alIDindex.RemoveAt(alIDindex.Count - 1)
                                        Group(1) += 1
                                        iExcludedRecordsCount += 1
                                        imTotalRecordsExcluded += 1
                                    Catch
                                    End Try
                                    Exit Do
                                End If
                            End If

                            ' Field 64 picks the row layout. Only "D", "C" and "N" rows are added
                            ' to the list; rows with any other code are built but not added.
                            sMCPRCode = samRecord(64)

                            Select Case sMCPRCode
                                Case "D"
                            End Select

                            ' Every conversion for the row is inside this Try. If any field fails
                            ' to convert, the row is dropped partway through, and it is not
                            ' counted because iAmImportCount is incremented at the end of the
                            ' block.
                            Try
                                Dim sNumberText As String
                                sNumberText = samRecord(30)

                                Dim sUpperAndLowerBookText As String

                                sUpperAndLowerBookText = ""
                                If samRecord(59) <> "" Then
                                End If

                                Dim dAmount As Double
                                dAmount = 0

                                ' D rows start at the left edge, while C and N rows are indented
                                ' eight spaces so they read as details of the D row above.
                                Select Case sMCPRCode
                                    Case "D"
                                        lvwAddme = pfunLVNewWHITEFiller(sNumberText)
                                    Case Else
                                        lvwAddme = pfunLVNewWHITEFiller("        " & sNumberText)
                                End Select

                                Select Case sMCPRCode

                                    Case "D"

                                        ' Field 2 goes in the first amount column through
                                        ' modbrackets. The record total is assigned, while the
                                        ' group and file totals add to what they already hold.
                                        ' That pattern of overwrite and add repeats for most D
                                        ' columns below.
                                        dAmount = CDbl(samRecord(2))
                                        lvwAddme.SubItems.Add(modbrackets(dAmount))
                                        dRecordTotals(1, 1) = CDbl(samRecord(2))
                                        dGroupTotals(1, 1) += CDbl(samRecord(2))

                                        dtotals(1, 1) += CDbl(samRecord(2))

                                        ' Column 0 of each matrix row is a count.
                                        ' psubDoRecordTotals runs after the loop only if the
                                        ' record count for row 1 is above zero.
                                        dRecordTotals(1, 0) += 1
                                        dGroupTotals(1, 0) += 1
                                        dtotals(1, 0) += 1

                                        Dim dSamRecordParAmounts As Double
                                        ' Field 29 is kept as the record's par in column 13. It is
                                        ' shown later for a D row whose field 6 is "Z".
                                        dSamRecordParAmounts = CDbl(samRecord(29))
                                        dRecordTotals(1, 13) = dSamRecordParAmounts

                                        Dim dSamRecordTotals As Double
                                        dSamRecordTotals = CDbl(samRecord(45))
                                        dRecordTotals(1, 14) += dSamRecordTotals
                                        dGroupTotals(1, 14) += dSamRecordTotals
                                        dtotals(1, 14) += dSamRecordTotals

                                        'NEW 2013-01-24
                                        dRecordTotals(1, 15) = dRecordTotals(1, 1)
                                        dRecordTotals(1, 16) = dRecordTotals(1, 2)
                                        dRecordTotals(1, 17) = dRecordTotals(1, 3)
                                        dRecordTotals(1, 18) = dRecordTotals(1, 4)

                                    ' N rows split on field 6. "D" goes to matrix row 3 and any
                                    ' other value goes to row 4. Both rows take the same fields
                                    ' into the same columns.
                                    Case "N"

                                        Dim dOriginalBoy As Double
                                        dOriginalBoy = samRecord(50)


                                        If samRecord(6) = "D" Then

                                            smPlusPremium = " - Premiums"


                                            ' Each N row adds a copy of the current D record's
                                            ' columns 15 to 18 into group and file row 3. The same
                                            ' D values are therefore counted once for every N row
                                            ' that follows that D row.
                                            dGroupTotals(3, 15) += dRecordTotals(1, 15)
                                            dGroupTotals(3, 16) += dRecordTotals(1, 16)
                                            dGroupTotals(3, 17) += dRecordTotals(1, 17)
                                            dGroupTotals(3, 18) += dRecordTotals(1, 18)

                                            dtotals(3, 15) += dRecordTotals(1, 15)
                                            dtotals(3, 16) += dRecordTotals(1, 16)
                                            dtotals(3, 17) += dRecordTotals(1, 17)
                                            dtotals(3, 18) += dRecordTotals(1, 18)

                                            dRecordTotals(3, 0) += 1
                                            ' Field 8 is assigned to the record total and shown in
                                            ' the first cell. Fields 24, 25 and 26 are added up
                                            ' and shown after each addition.
                                            dRecordTotals(3, 1) = CDbl(samRecord(8))
                                            dGroupTotals(3, 0) += 1
                                            dGroupTotals(3, 1) += CDbl(samRecord(8))
                                            dtotals(3, 0) += 1
                                            dtotals(3, 1) += CDbl(samRecord(8))


                                            lvwAddme.SubItems.Add(Format(dRecordTotals(3, 1), "#,##0.00"))


                                            dRecordTotals(3, 2) += CDbl(samRecord(24))
                                            dGroupTotals(3, 2) += CDbl(samRecord(24))
                                            dtotals(3, 2) += CDbl(samRecord(24))




                                            lvwAddme.SubItems.Add(Format(dRecordTotals(3, 2), "#,##0.00"))
                                            dRecordTotals(3, 3) += CDbl(samRecord(25))
                                            dGroupTotals(3, 3) += CDbl(samRecord(25))
                                            dtotals(3, 3) += CDbl(samRecord(25))
                                            lvwAddme.SubItems.Add(Format(dRecordTotals(3, 3), "#,##0.00"))

                                            dRecordTotals(3, 4) += CDbl(samRecord(26))
                                            dGroupTotals(3, 4) += CDbl(samRecord(26))
                                            dtotals(3, 4) += CDbl(samRecord(26))

                                            lvwAddme.SubItems.Add(Format(dRecordTotals(3, 4), "#,##0.00"))

                                            ' Column 9 sums balance times rate (field 26 times
                                            ' field 16), which backs the weighted average rate
                                            ' note. For example, a 10,000.00 balance at 5 adds
                                            ' 50,000.
                                            dRecordTotals(3, 9) += CDbl(samRecord(26)) * CDbl(samRecord(16))
                                            dGroupTotals(3, 9) += CDbl(samRecord(26)) * CDbl(samRecord(16))
                                            dtotals(3, 9) += CDbl(samRecord(26)) * CDbl(samRecord(16))

                                            ' The maturity test here uses field 26, as does the
                                            ' row 4 branch below.
                                            If CDbl(samRecord(26)) <= 0 Then
                                                ' UseItemStyleForSubItems must be False for a single
                                                ' cell's BackColor to show in a ListView. iWderecs
                                                ' points at the cell just added, which is the field
                                                ' 26 balance.
                                                bSomeRecordsHaveMatured = True
                                                Dim iWderecs As Integer
                                                iWderecs = lvwAddme.SubItems.Count - 1
                                                lvwAddme.SubItems(iWderecs).BackColor = modfunListViewGetColor("14")

                                                lvwAddme.UseItemStyleForSubItems = False
                                            End If

                                            Dim dSamRecordParAmounts As Double
                                            dSamRecordParAmounts = CDbl(samRecord(29))
                                            dRecordTotals(3, 13) = dSamRecordParAmounts
                                            dGroupTotals(3, 13) += dSamRecordParAmounts
                                            dtotals(3, 13) += dSamRecordParAmounts
                                        Else

                                            ' Same column layout as row 3, used for N rows whose
                                            ' field 6 is not "D".
                                            dGroupTotals(4, 15) += dRecordTotals(1, 15)
                                            dGroupTotals(4, 16) += dRecordTotals(1, 16)
                                            dGroupTotals(4, 17) += dRecordTotals(1, 17)
                                            dGroupTotals(4, 18) += dRecordTotals(1, 18)

                                            dtotals(4, 15) += dRecordTotals(1, 15)
                                            dtotals(4, 16) += dRecordTotals(1, 16)
                                            dtotals(4, 17) += dRecordTotals(1, 17)
                                            dtotals(4, 18) += dRecordTotals(1, 18)

                                            'Do discount recognition here

                                            dRecordTotals(4, 0) += 1
                                            dRecordTotals(4, 1) = CDbl(samRecord(8))
                                            dGroupTotals(4, 0) += 1
                                            dGroupTotals(4, 1) += CDbl(samRecord(8))


                                            lvwAddme.SubItems.Add(Format(dRecordTotals(4, 1), "#,##0.00"))

                                            dtotals(4, 0) += 1
                                            dtotals(4, 1) += CDbl(samRecord(8))

                                            dRecordTotals(4, 2) += CDbl(samRecord(24))
                                            dGroupTotals(4, 2) += CDbl(samRecord(24))
                                            dtotals(4, 2) += CDbl(samRecord(24))


                                            lvwAddme.SubItems.Add(Format(dRecordTotals(4, 2), "#,##0.00"))
                                            dRecordTotals(4, 3) += CDbl(samRecord(25))
                                            dGroupTotals(4, 3) += CDbl(samRecord(25))
                                            dtotals(4, 3) += CDbl(samRecord(25))
                                            lvwAddme.SubItems.Add(Format(dRecordTotals(4, 3), "#,##0.00"))

                                            dRecordTotals(4, 4) += CDbl(samRecord(26))
                                            dGroupTotals(4, 4) += CDbl(samRecord(26))
                                            dtotals(4, 4) += CDbl(samRecord(26))

                                            lvwAddme.SubItems.Add(Format(dRecordTotals(4, 4), "#,##0.00"))

                                            If CDbl(samRecord(26)) <= 0 Then
                                                bSomeRecordsHaveMatured = True
                                                Dim iWderecs As Integer
                                                iWderecs = lvwAddme.SubItems.Count - 1
                                                lvwAddme.SubItems(iWderecs).BackColor = modfunListViewGetColor("14")

                                                lvwAddme.UseItemStyleForSubItems = False
                                            End If

                                            dRecordTotals(4, 9) += CDbl(samRecord(26)) * CDbl(samRecord(16))
                                            dGroupTotals(4, 9) += CDbl(samRecord(26)) * CDbl(samRecord(16))
                                            dtotals(4, 9) += CDbl(samRecord(26)) * CDbl(samRecord(16))

                                            Dim dSamRecordParAmounts As Double
                                            dSamRecordParAmounts = CDbl(samRecord(29))
                                            dRecordTotals(4, 13) = dSamRecordParAmounts
                                            dGroupTotals(4, 13) += dSamRecordParAmounts
                                            dtotals(4, 13) += dSamRecordParAmounts
                                        End If

                                End Select

                                Select Case sMCPRCode

                                    Case "C"
                                        ' Called before any C field is read, so the totals and
                                        ' cells below use the samRecord values this call leaves.
                                        Call psubMakeSamCreditNegative()

                                        ' C rows total into matrix row 2: a count in column 0 and
                                        ' field 8 in column 1.
                                        dRecordTotals(2, 0) += 1
                                        dGroupTotals(2, 0) += 1
                                        dtotals(2, 0) += 1

                                        dRecordTotals(2, 1) += CDbl(samRecord(8))
                                        dGroupTotals(2, 1) += CDbl(samRecord(8))
                                        dtotals(2, 1) += CDbl(samRecord(8))

                                        dAmount = CDbl(samRecord(8))
                                        lvwAddme.SubItems.Add(modbrackets(dAmount))
                                End Select

                                ' Field 24 is sorted into premiums when field 6 is "P" and into
                                ' discounts for any other value. Both sums are set back to zero
                                ' after the loop whenever the error count stays at 99 or below.
                                dAmount = CDbl(samRecord(24))
                                If samRecord(6) = "P" Then
                                    dGroupRecognitionPremiums += samRecord(24)
                                    If RBPremiumIsMinus.Checked Then
                                        If dAmount Then
                                        End If
                                    End If
                                Else
                                    dGroupRecognitionDiscounts += CDbl(samRecord(24))
                                End If

                                Select Case sMCPRCode

                                    Case "D"

                                        dAmount = CDbl(samRecord(24))
                                        Try
                                            Dim iSubItemDex As Integer
                                            ' Field 70 gives this record's slot in almRecords, and
                                            ' the packed record replaces that slot. A bad index is
                                            ' caught, and the row is still shown.
                                            iSubItemDex = CInt(samRecord(70))
                                            almRecords(iSubItemDex) = modPack()
                                        Catch ex As Exception
                                            ex.ToString()
                                        End Try
                                        lvwAddme.SubItems.Add(Format(dAmount, "#,##0.00"))

                                        dRecordTotals(1, 2) = dAmount
                                        dGroupTotals(1, 2) += dAmount
                                        dtotals(1, 2) += dAmount

                                        dAmount = CDbl(samRecord(25))
                                        lvwAddme.SubItems.Add(Format(dAmount, "#,##0.00"))
                                        dRecordTotals(1, 3) = dAmount
                                        dGroupTotals(1, 3) += dAmount
                                        dtotals(1, 3) += dAmount

                                    Case "C"

                                        ' dAmount still holds field 24 from the premium and
                                        ' discount step above, so the C row's second cell shows
                                        ' field 24 in brackets.
                                        lvwAddme.SubItems.Add(modbrackets(dAmount))
                                        dRecordTotals(2, 2) += CDbl(samRecord(24))
                                        dGroupTotals(2, 2) += CDbl(samRecord(24))
                                        dtotals(2, 2) += CDbl(samRecord(24))

                                        dAmount = CDbl(samRecord(25))
                                        lvwAddme.SubItems.Add(modbrackets(dAmount))
                                        dRecordTotals(2, 3) += CDbl(samRecord(25))
                                        dGroupTotals(2, 3) += CDbl(samRecord(25))
                                        dtotals(2, 3) += CDbl(samRecord(25))

                                End Select


                                Select Case sMCPRCode
                                    Case "D"
                                        Dim iWderecs As Integer
                                        ' The D balance cell shows field 42 as text. A value of
                                        ' zero or less marks the record as matured and colors that
                                        ' cell.
                                        lvwAddme.SubItems.Add(samRecord(42))

                                        If CDbl(samRecord(42)) <= 0 Then
                                            bSomeRecordsHaveMatured = True

                                            iWderecs = lvwAddme.SubItems.Count - 1
                                            lvwAddme.SubItems(iWderecs).BackColor = modfunListViewGetColor("14")

                                            lvwAddme.UseItemStyleForSubItems = False
                                        End If


                                        dRecordTotals(1, 4) = CDbl(samRecord(42))
                                        dGroupTotals(1, 4) += CDbl(samRecord(42))
                                        dtotals(1, 4) += CDbl(samRecord(42))

                                        ' Column 9 sums balance times coupon (field 42 times field
                                        ' 1). Column 10 gets the same product, but only at the
                                        ' group and file levels.
                                        dRecordTotals(1, 9) += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                        dGroupTotals(1, 9) += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                        dtotals(1, 9) += CDbl(samRecord(42)) * CDbl(samRecord(1))

                                        dGroupTotals(1, 10) += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                        dtotals(1, 10) += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                    Case "C"

                                        dAmount = CDbl(samRecord(26))
                                        lvwAddme.SubItems.Add(modbrackets(dAmount))

                                        ' A C row is marked matured only when its balance is
                                        ' exactly zero.
                                        If dAmount = 0 Then
                                            bSomeRecordsHaveMatured = True
                                            Dim iWderecs As Integer
                                            iWderecs = lvwAddme.SubItems.Count - 1
                                            lvwAddme.SubItems(iWderecs).BackColor = modfunListViewGetColor("14")

                                            lvwAddme.UseItemStyleForSubItems = False
                                        End If

                                        Dim dTempDouble As Double
                                        dTempDouble = CDbl(samRecord(26))         'Col 4 subtotals
                                        dTempDouble = CDbl(samRecord(16))         'Col 4 subtotals

                                        dRecordTotals(2, 4) += CDbl(samRecord(26))
                                        dGroupTotals(2, 4) += CDbl(samRecord(26))
                                        dtotals(2, 4) += CDbl(samRecord(26))

                                        ' The absolute values keep credit signs from cancelling
                                        ' out the weighting. For example, -2,000.00 at 4 adds
                                        ' 8,000 to column 9 and 2,000 to column 19.
                                        dRecordTotals(2, 9) += Math.Abs(CDbl(samRecord(26))) * Math.Abs(CDbl(samRecord(16)))
                                        dGroupTotals(2, 9) += Math.Abs(CDbl(samRecord(26))) * Math.Abs(CDbl(samRecord(16)))
                                        dtotals(2, 9) += Math.Abs(CDbl(samRecord(26))) * Math.Abs(CDbl(samRecord(16)))

                                        dRecordTotals(2, 19) += Math.Abs(CDbl(samRecord(26)))
                                        dGroupTotals(2, 19) += Math.Abs(CDbl(samRecord(26)))
                                        dtotals(2, 19) += Math.Abs(CDbl(samRecord(26)))
                                End Select

                                ' After the four amount columns, every row shows its field 64 code
                                ' in the same cell. The branches that follow add the same number
                                ' of cells, so D, C and N rows each end with fourteen subitems.
                                lvwAddme.SubItems.Add(samRecord(64))

                                Select Case sMCPRCode
                                    Case "D"

                                        lvwAddme.SubItems.Add("")
                                        lvwAddme.SubItems.Add(samRecord(1) & "%")
                                        dRecordTotals(1, 7) = CDbl(samRecord(1))
                                        ' dMyCouponInterest is not set in this routine. Its
                                        ' current value is shown and added to column 8.
                                        lvwAddme.SubItems.Add(Format(dMyCouponInterest, "#,##0.00"))
                                        dRecordTotals(1, 8) = dMyCouponInterest
                                        dGroupTotals(1, 8) += dMyCouponInterest
                                        dtotals(1, 8) += dMyCouponInterest

                                        lvwAddme.SubItems.Add(ShowAnyDate(samRecord(3)))

                                        lvwAddme.SubItems.Add("")
                                    Case Else
                                        lvwAddme.SubItems.Add(samRecord(16) & "%")
                                        lvwAddme.SubItems.Add("")
                                        lvwAddme.SubItems.Add("")
                                        ' C and N rows show the field 73 and field 51 dates. Each
                                        ' one whose month is after the amortize-through month is
                                        ' colored and sets bSomeDebtHasFutureBeginDate.
                                        lvwAddme.SubItems.Add(ShowAnyDate(samRecord(73)))

                                        If modDateYYMM(samRecord(73)) > modDateYYMM(sParAmortizeThruDate) Then
                                            bSomeDebtHasFutureBeginDate = True
                                            Dim iWderecs As Integer
                                            iWderecs = lvwAddme.SubItems.Count - 1
                                            lvwAddme.SubItems(iWderecs).BackColor = modfunListViewGetColor("13")

                                            lvwAddme.UseItemStyleForSubItems = False
                                        End If

                                        lvwAddme.SubItems.Add(ShowAnyDate(samRecord(51)))
                                        If modDateYYMM(samRecord(51)) > modDateYYMM(sParAmortizeThruDate) Then
                                            bSomeDebtHasFutureBeginDate = True
                                            Dim iWderecs As Integer
                                            iWderecs = lvwAddme.SubItems.Count - 1
                                            lvwAddme.SubItems(iWderecs).BackColor = modfunListViewGetColor("13")

                                            lvwAddme.UseItemStyleForSubItems = False
                                        End If
                                End Select

                                lvwAddme.SubItems.Add(ShowAnyDate(samRecord(22)))
                                lvwAddme.SubItems.Add(samRecord(52))


                                ' The par cell shows column 13 for a D row with field 6 "Z", field
                                ' 29 as text for an N row, and a blank otherwise.
                                If sMCPRCode = "D" And samRecord(6) = "Z" Then
                                    lvwAddme.SubItems.Add(Format(dRecordTotals(1, 13), "#,##0.00"))
                                ElseIf sMCPRCode = "N" Then
                                    lvwAddme.SubItems.Add(samRecord(29))
                                Else
                                    lvwAddme.SubItems.Add("")
                                End If


                                If sMCPRCode = "D" Then
                                    lvwAddme.SubItems.Add(samRecord(45))
                                Else
                                    lvwAddme.SubItems.Add("")
                                End If

                                Dim dCouponTotal As Double
                                Dim dYIELDtotal As Double
                                Dim sPmtCode As String

                                ' Fields 4 and 5 must convert to numbers here, or the catch drops
                                ' the whole row before it is added.
                                dCouponTotal = CDbl(samRecord(4))
                                dYIELDtotal = CDbl(samRecord(5))
                                sPmtCode = samRecord(6)

                                Select Case sMCPRCode

                                    Case "D"
                                        If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                                            ' A D row whose field 3 month is after the
                                            ' amortize-through month goes through pfunLVBlue with
                                            ' 9. That is the SubItems index of the field 3 date
                                            ' cell, counting the item text as index 0.
                                            modLVAdd(ListView1, pfunLVBlue(lvwAddme, 9, "13", False))
                                            bSomeDebtHasFutureBeginDate = True
                                        Else
                                            modLVAdd(ListView1, lvwAddme)
                                        End If

                                    Case "C", "N"
                                        modLVAdd(ListView1, lvwAddme)
                                    ' Rows with any other code are never added to the list, yet
                                    ' they are still counted as imported just below.
                                    Case Else

                                End Select

                                ' Counts only rows that got through the Try without an exception.
                                ' This count decides file totals, the max-import stop and the
                                ' closing notes.
                                iAmImportCount = iAmImportCount + 1
                            Catch ex As Exception
                                ex.ToString()
                            End Try
                        Else
                            If iWasErrorCount < iAmImportErrorCount Then
                                bThereWereErrors = True
                                ' The 100th import error stops the loop, reports through
                                ' qsubImportErrorCountExceeded, and asks for a fix before
                                ' importing again.
                                If iAmImportErrorCount > 99 Then
                                    Call qsubImportErrorCountExceeded(99)
                                    sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                                    sRTB2 &= "Please fix problem and import again." & smFeed
                                    bItGotCanceled = True
                                    Exit For
                                End If
                            End If
                        End If        'VALID RECORD END


                        ' The loop stops once imMaxImport rows are counted. It is reported as an
                        ' error only when more rows were pasted than allowed. With a limit of 500,
                        ' exactly 500 rows stop quietly, while 501 rows add the message and an
                        ' error.
                        If iAmImportCount >= imMaxImport Then
                            If alPastedArray.Count > imMaxImport Then
                                sRTB2 &= cmRed & "Maximum import count of " & imMaxImport & " records has been reached." & smFeed
                                bThereWereErrors = True
                                iAmImportErrorCount += 1
                            End If
                            bItGotCanceled = True
                            Exit For
                        End If

                        irowCount += 1
                    Loop 'irowcount

                    ' Passes a stop from inside the Do loop on to the record loop.
                    If bItGotCanceled Then
                        Exit For
                    End If


                Next        'record count
                'END OF THE LOOP IF SAM RECORD OKAY

                bPRamountsHaveBeenCreated = True      '11/15/2011 added bPRamountsHaveBeenCreatedForThisRecord=True
                ' Both flags are set here even after a cancel or error. They are cleared further
                ' down when the run had errors, which makes the next run rebuild the lists.
                bPRamountsHaveBeenCreatedForThisRecord = True

                If dRecordTotals(1, 0) > 0 Then
                    Call psubDoRecordTotals()
                End If

                ' Called after the loop in every case, including after a cancel that already
                ' called modLVKill.
                modLVDone(ListView1)


            End If

            If iAmImportCount > 0 Then

                ' File totals are added only when at least one row was counted.
                psubdoFileTotals()

            Else
                Dim is2023payorder As Integer
                is2023payorder = almRecords.Count
            End If

            If bThereWereErrors = True Or iAmImportErrorCount > 0 Then
                ' The error row gets fifteen empty subitems and the error label's color. It is
                ' added through ModInvokeListViewAddItem, after modLVDone has already run.
                lvwAddme = pfunLVNewWHITEFiller("Error(s):  Please see message box in upper left corner for details.")
                lvwAddme.SubItems.AddRange({"", "", "", "", "", "", "", "", "", "", "", "", "", "", ""})
                lvwAddme.BackColor = FColors.LblError.BackColor
                lvwAddme.UseItemStyleForSubItems = False
                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvwAddme)
                Dim sMsg As String


                sMsg = "One or more errors." & smFeed
                sMsg = sMsg & "All records may not be included." & smFeed
                sMsg = sMsg & "    Please see message box in upper left corner which will display details." & smFeed

                qsubOK(sMsg, "Errors detected")

            End If

            ' bErrorWithImport is left set by an earlier run that had errors. A clean rerun
            ' therefore still shows this warning row until the flag is cleared.
            If bThereWereErrors = False And bErrorWithImport = True Then
                lvwAddme = pfunLVNewWHITEFiller("Errors during initial import. All records may not be included.")
                lvwAddme.SubItems.AddRange({"", "", "", "", "", "", "", "", "", "", "", "", "", "", ""})
                lvwAddme.BackColor = FColors.LblError.BackColor
                lvwAddme.UseItemStyleForSubItems = False
                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvwAddme)
            End If

            ' The totals notes are skipped after a cancel or once more than 99 errors were
            ' counted.
            If bmCancelPBar = False Then
                If iAmImportErrorCount <= 99 Then
                    dGroupRecognitionDiscounts = 0
                    dGroupRecognitionPremiums = 0
                    If iAmImportCount > 0 Then

                        sRTB2 &= "Total imported codes C,D,N Count: " & iAmImportCount & smFeed
                        If iSecondPeriodMonths > 1 Then sRTB2 &= "Balances are ""as of"" ending month." & smFeed
                        sRTB2 &= smFeed & "Double click any white row D,C,N Code to view lifetime schedule." & smFeed
                        sRTB2 &= smFeed & "$Weighted Average Rates based on current balances and rates." & smFeed
                        sRTB2 &= smFeed

                        If bmMarketing = False Then


                            ' The notes are written only outside marketing mode. They explain the
                            ' exclude setting, early payoff changes and how premiums are
                            ' displayed.
                            If RB9.Checked Then
                                sRTB2 &= cmBold & cmRed & "NOTE:" & smFeed
                                sRTB2 &= Trim(GroupBoxBeginDate.Text) & " button is set to Exclude Future Begin Dates. All Codes may not be included." & smFeed
                                sRTB2 &= smFeed
                            End If
                            If bSomeRecordsHadEarlyPayoffDateChanged Then
                                sRTB2 &= cmBold & "Note" & smFeed
                                sRTB2 &= "One or more " & sDebt & " records have an Early Payoff Date in Excel column N.  As such, the system has placed that same date in ALL C&N records' column N, Early Write Off Date (unless they already had an earlier Write Off or Maturity Date) in order to recognize deferral balances in full." & smFeed
                                sRTB2 &= smFeed
                            End If

                            If bImportFileHadPremiumsOrDiscounts Then
                                If RBPremiumIsPlus.Checked Then
                                    sRTB2 &= cmBold & cmRed & "NOTE: " & smFeed
                                    sRTB2 &= cmBold & Trim(GroupBoxDisplayPremium.Text) & " button" & smFeed
                                    sRTB2 &= "is set to False.  Premium And Discount recaps displayed at File totals level only." & smFeed
                                    sRTB2 &= smFeed
                                End If
                            End If
                        End If
                        ' With errors, the reconciliation hint row is left out and only the
                        ' schedule line count goes up.
                        If bThereWereErrors = True Then
                            iAmScheduleTotalLines += 1
                            If iWasNumberOfCalendarMonthsToCalculate > 1 Then

                            End If
                        Else
                            ' The hint row is padded with fifteen subitems so it reaches the same
                            ' columns as the data rows.
                            lvwAddme = pfunLVNewWHITEFiller("For a complete analysis, run the Reconciliation Report")
                            With lvwAddme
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
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvwAddme)
                            iAmScheduleTotalLines += 1
                        End If


                        ' The label gets 50 pixels wider on every run that imports rows.
                        Label1.Visible = True
                        Label1.Width = Label1.Width + 50
                        If bmMarketing = False Then
                            Label1.BringToFront()

                            Label1.Refresh()
                        End If
                    Else
                        ' This note appears whenever no row was counted, whatever codes were
                        ' pasted.
                        sRTB2 &= "No " & sDebt & " records with code ""D"" detected." & smFeed
                        If RB9.Checked Then
                            sRTB2 &= cmRed & "Note:" & smFeed
                            sRTB2 &= "Button ""Exclude"" records with Future Begin Dates is active so you may have imported records but none have Begin Dates earlier or equal to the Calculation month." & smFeed
                        End If

                    End If


                    ' An error run leaves bErrorWithImport set and clears
                    ' bPRamountsHaveBeenCreated, so the next run rebuilds the key and amount
                    ' lists.
                    If bThereWereErrors Then
                        bErrorWithImport = True
                        bPRamountsHaveBeenCreated = False '2012
                    End If

                    If bThereWereErrors = False And bErrorWithImport = True Then
                        sRTB2 &= cmBold & cmRed & "Errors occurred on initial import." & smFeed
                        sRTB2 &= "     All records may not be included." & smFeed
                        bPRamountsHaveBeenCreated = False '2012
                    End If

                    ' Any counted row error is reported with its count, and the lists are marked
                    ' for rebuilding.
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                        bPRamountsHaveBeenCreated = False '2012
                    End If

                    If bmVALREREL53IsActive Then

                    End If
                End If
            Else
                sRTB2 &= "Process was canceled." & smFeed
            End If
        Else
            sRTB2 &= "No records were imported." & smFeed
        End If


        ' The collected status text is written into RTB2 in one call. After that, sCalcDate
        ' returns to the value it had on entry. sParAmortizeThruDate keeps the date set in this
        ' run.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
        sCalcDate = sWasCalcdate

        Dim ix As Integer
        ' Five blank rows pad the end of the list, each with every cell the list print reads.
        For ix = 1 To 5
            ' Padding rows are added after modLVDone through the invoke helper, the same way as
            ' the error and hint rows.
            lvwAddme = pfunLVNewWHITEFiller("")
            lvwAddme.SubItems.AddRange({"", "", "", "", "", "", "", "", "", "", "", "", "", "", ""})
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvwAddme)
        Next

        ' Moves the progress bar one past the row count before the list update ends and the list
        ' is redrawn.
        qsubPBar(alPastedArray.Count + 1, 0, " ")
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ListView1.Refresh()

    End Sub
End Class
