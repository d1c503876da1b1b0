' Fills the bond list view from pasted worksheet rows, builds per-group and portfolio totals, and
' assembles the recap text shown in RTB2. Each row in alPastedArray goes through
' pfunIsSamRecordOkayForBonds, which leaves its fields in samRecord. Accepted rows become list
' items and feed the iColumns, Group and dGroupTotals accumulators, grouped as discount, premium
' or other by field 6. Subtotal, portfolio and recap lines are then appended and serialized into
' sScheduleTotalLines. A second pass extends the period by iSecondPeriodMonths and rebuilds field
' 24 from interest saved in alPass1Interest by the first pass, so the first pass must run before
' it.
Imports RENLAVO.ModListView


Partial Public Class FormVALREREL74
    Inherits MasterForm

    ''' <summary>
    ''' Takes no arguments and works only through form and module state. It reads the pasted rows,
    ''' the date picker DP1, TboxCopyRow and several option buttons, and writes ListView1, the sRTB2
    ''' text pushed to RTB2, sScheduleTotalLines and the shared totals arrays. Callers must fill
    ''' alPastedArray with one cmChar-delimited string per row, with row 0 read as the column header
    ''' row. For a second pass they must leave alPass1Interest as the first pass left it.
    ''' </summary>
    Private Sub psubFillListViewForBonds()

        Dim dTotalPrincipal As Double
        Dim s As String
        Dim i As Integer
        Dim ls, lss, strA As String

        Dim AlGraf As ArrayList

        ' Per-run counters start from zero so that exclusions and demo-limit state from an earlier
        ' import do not carry into this one. iExcludedRecordsCount and iTotalRecordsExcluded rise
        ' only in the RB9 maturity filter below.
        ibShortCountOkayToImport = 0
        Me.Cursor = Cursors.WaitCursor
        iExcludedRecordsCount = 0
        iTotalRecordsExcluded = 0

        bColumnFisIssueCosts = False

        ' ReDim discards earlier contents, so every call starts its totals at zero. In Group,
        ' index 1 is the row count, 2 to 7 the six summed list columns, 9 par, 10 par times coupon
        ' rate, and 11 to 14 purchased interest, sale proceeds, cash interest and net sale.
        ' dGroupTotals keeps the same figures per group (1 discount, 2 premium, 3 other), but with
        ' the count at 0 and the six list columns at 1 to 6.
        ReDim Group(14)
        ReDim dGroupTotals(3, 14)
        ' Per group (1 to 3), extension 1 sums par times face amount, 2 sums par times coupon rate
        ' and 3 sums par, for rows that enter the weighted-rate sums.
        ReDim dGroupTotalExtensions(3, 3)

        ' Suspends list-view repainting for the whole fill. The matching
        ' ModInvokeListViewEndUpdate at the bottom is reached on every path that does not throw,
        ' including the empty-input and cancel paths.
        modInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        bThereWereErrors = False

        i = 0
        ' Starts the progress display sized to the pasted row count. Inside the loop it is
        ' advanced every 25 rows, and the final call after all processing passes Count + 1.
        qsubPBar(-1, alPastedArray.Count, "Calculating " & alPastedArray.Count & " rows ....")

        ' A fresh empty list is shared with ModListView through alGraph, replacing whatever that
        ' module held from an earlier run. The recap text and schedule-total text are also cleared
        ' before this run appends to them.
        AlGraf = New ArrayList
        ModListView.alGraph = AlGraf
        sRTB2 = ""
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0

        Dim Lvi As ListViewItem

        ' Per-group accumulator for the subtotal and portfolio lines. The first index is 1
        ' discount, 2 premium, 3 other; the row loop never adds to index 0, so its count stays 0
        ' and its subtotal line is skipped. The second index is 0 for the row count, 1 to 6 for
        ' the summed list columns (2 the raw field 24 amount, 5 par, 6 coupon interest), 7
        ' purchased-interest reversal, 8 sale proceeds, 9 cash interest and 10 net sale.
        Dim iColumns(3, 10) As Double
        Dim AlSecurity As New ArrayList

        bUseYield = False
        ' bUseYield is reset on every call and set only when smUSCchoice equals "12", so a value
        ' from a previous run never carries over.
        If smUSCchoice = "12" Then
            bUseYield = True
        End If

        ' ********************************************************

        Dim m As Integer = 0        ' count of records imported

        ' Reset so that comparing the count before and after pfunIsSamRecordOkayForBonds shows
        ' whether that call logged a new error. The same count drives the stop once more than 99
        ' errors are logged.
        iAmImportErrorCount = 0

        ' Holds the calculation date so it can be written back into sCalcDate at the very end,
        ' because the second-pass branch moves sCalcDate to the end of the extended period.
        Dim sWasCalculationDate As String = sCalcDate
        ' Par extensions used for the $weighted rates:  coupon rate x par, face amount x par and par.
        Dim dDiscountCouponExt As Double = 0
        Dim dPremiumCouponExt As Double = 0
        Dim dOtherCouponExt As Double = 0
        Dim dDiscountFaceExt As Double = 0
        Dim dPremiumFaceExt As Double = 0
        Dim dOtherFaceExt As Double = 0
        Dim dAllCouponExt As Double = 0
        Dim dAllFaceExt As Double = 0
        Dim dDiscountPar As Double = 0
        Dim dPremiumPar As Double = 0
        Dim dOtherPar As Double = 0
        Dim dAllPar As Double = 0
        Dim RatePLeft As String = ""
        Dim RatePRight As String = ""
        Dim RateFace As String = ""
        ' Recognition amount for the subtotal line being built. It is a copy of iColumns(i, 2), so
        ' the premium line can be sign-flipped for display without changing the stored total.
        Dim dPctIOCalc As Double

        dGroupRecognitionDiscounts = 0
        dGroupRecognitionPremiums = 0

        ' With nothing pasted, all processing down to the final RTB2 update is skipped and only
        ' the no-records message is added.
        If alPastedArray.Count > 0 Then

            ' The picker value is converted to the month/day/year text form used throughout, and
            ' the later Substring(6, 4) calls read the year from this form. amCF is reset to
            ' fifteen slots with slots 1 and 2 holding this date. The amortize-through date starts
            ' equal to it for a single-month run.
            sCalcDate = moddata.ChangeToMDY(DP1.Value.ToShortDateString)
            sWasDate = sCalcDate           ' use to determine what coupon interest is entered for.

            ReDim moddata.amCF(14)
            amCF(1) = sCalcDate
            amCF(2) = sCalcDate
            sParAmortizeThruDate = sCalcDate
            sWasCalculationDate = sCalcDate     ' just a reminder of what calculation date was entered.

            ' Add this calc date as the column 3 header.
            ListView1.Columns(3).Text = modfunGetAlphaMonthTickYear(sCalcDate)

            ' *********************************************************
            ' *********************************************************


            Dim sColumnHeaderError As String = ""
            ' The first pass starts a new list that records, for every stored row, the interest
            ' figure needed to rebuild field 24 later. The second pass reads that list and does
            ' not recreate it.
            If Not bThisIsSecondPass Then
                alPass1Interest = New ArrayList
            Else
                Dim dateSecond As Date
                '  Calc a new end of period date for calculating the premium or discount. CalculationMonth
                dateSecond = ModAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1)
                sCalcDate = moddata.ChangeDateToMDY(dateSecond)
                sParAmortizeThruDate = sCalcDate


                ' The header joins the month of the originally entered date with the month and
                ' year of the new end date and the month count. It replaces the column 3 header
                ' only for a period longer than one month.
                Dim stMTh As String = modFunGetAlphaMonth(sWasCalculationDate) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
                stMTh = stMTh & "(" & iSecondPeriodMonths & "mos)"
                If iSecondPeriodMonths > 1 Then
                    ListView1.Columns(3).Text = stMTh
                End If
            End If

            ls = " "

            sSingleWorksheetName = ""
            ' sRTB2 accumulates the recap text, with smFeed ending each line and markers such as
            ' cmRed and cmBold written inline. It is handed to RTB2 once, at the end of the
            ' method.
            sRTB2 = "Imported Rows count: " & Format(alPastedArray.Count, "#,##0") & smFeed

            ' list the imported file and sheet names.
            Dim sArray As String()
            ' Each entry is a file path and a sheet name separated by cmChar. The file is listed
            ' for the first entry, or for every entry when several files may be imported; in
            ' marketing mode only the part after the last backslash is shown. A malformed entry is
            ' silently skipped, possibly after its File line was already written.
            ' sSingleWorksheetName ends up holding the last sheet name read.
            If alExcelFileNamesAndSheets.Count > 0 Then
                Dim iCtr2 As Integer
                For iCtr2 = 0 To alExcelFileNamesAndSheets.Count - 1
                    Try
                        sArray = Split(alExcelFileNamesAndSheets(iCtr2), cmChar, -1, CompareMethod.Text)     ' file and sheet name(s)
                        If iCtr2 = 0 Or bmOkayToImportMultipleFiles Then
                            sRTB2 &= "File:" & smFeed
                            If Not bmMarketing Then
                                sRTB2 &= sArray(0) & smFeed
                            Else
                                Dim sArrayString As String() = Split(sArray(0), "\", -1, CompareMethod.Text)
                                sRTB2 &= sArrayString(UBound(sArrayString)) & smFeed
                            End If

                        End If
                        sRTB2 &= "     Sheet: " & sArray(1) & smFeed
                        sSingleWorksheetName = sArray(1)

                    Catch ex As Exception
                    End Try
                Next
            End If
            sRTB2 &= smFeed

            '**************
            ' TopRow is 1 and greater
            Dim iTopRow As Integer = 1
            Dim iCopyStartingAtRow As Integer = 0
            Try
                ' Any non-numeric entry falls back to row 1. iCopyStartingAtRow stays 0, so every
                ' pasted row is treated as data, unless the trimmed box text is exactly "1".
                iTopRow = CInt(TboxCopyRow.Text)            ' CopyRow comes from the user entry on the imp/exp tab.
            Catch
                iTopRow = 1
            End Try
            ' With a top row of 1 and at least two pasted rows, row 0 is taken as headers and the
            ' loop starts at index 1. The header goes into alReDoArray with a "0.00" entry in
            ' alPass1Interest, so both lists keep the same index for each later row. The header is
            ' also run through the record check to set bFirstRowPastedOkay.
            If Trim(TboxCopyRow.Text) = "1" Then
                If alPastedArray.Count > 1 Then
                    iCopyStartingAtRow = 1
                    iTopRow = 1
                    alReDoArray.Add(alPastedArray(0))      ' the column headers.
                    alPass1Interest.Add("0.00")
                    If pfunIsSamRecordOkayForBonds(0, alPastedArray(0), 0) Then bFirstRowPastedOkay = True
                End If
            End If

            ' find out if issue costs are used

            Try
                bColumnFisIssueCosts = False
                bColumnFisAcquisitionCosts = False
                ' The sixth header cell (index 5) decides the cost type. When it is longer than
                ' three characters and starts with ISS or ACQ in any letter case, the issue-cost
                ' or acquisition-cost flag is set; this later changes the column 2 header and the
                ' recap labels. A shorter header row leaves both flags False.
                Dim sHeaderArray As String() = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                If UBound(sHeaderArray) > 4 Then
                    If Len(sHeaderArray(5)) > 3 Then
                        If UCase(sHeaderArray(5).Substring(0, 3)) = "ISS" Then
                            bColumnFisIssueCosts = True
                        ElseIf UCase(sHeaderArray(5).Substring(0, 3)) = "ACQ" Then
                            bColumnFisAcquisitionCosts = True
                        End If
                    End If
                End If
            Catch
            End Try

            ' find out if file has a gain on sale column active
            bField36GainOnSaleIsActive = False
            iField36GainOnSaleIsActive = 0

            Dim sAccumulatedInterestReversal As Double = 0      ' if a bond is sold during the month then the projected interest reports of purchase and sale month will have to be reversed
            Dim sAccumulatedProjectedInterest As Double = 0
            Dim sAccumulatedSalesProceedsAmounts As Double = 0
            dFileNetInterestYTD = 0
            bField47CashBasisBondWasSoldinaPriorYear = False
            iField47CashBasisBondWasSoldinaPriorYear = 0

            sColumnHeaderError = ""


            Dim bHasPurchasedInterestColumn As Boolean = False
            Dim bHasCashInterestColumn As Boolean = False
            ' Columns 12 to 15 are cleared and then renamed only for the optional columns found.
            ' The field 45, 46 and 47 flags and column positions are reset so that a previous
            ' file's layout cannot leak into this one.
            Try
                ListView1.Columns(12).Text = ""
                ListView1.Columns(13).Text = ""
                ListView1.Columns(14).Text = ""
                ListView1.Columns(15).Text = ""
                bField47Active = False
                ifield47Column = 0
                bField45Active = False
                bField46Active = False
                ifield45Column = 0
                ifield46Column = 0
                Dim ctr As Integer = 0
                Dim istartCol As Integer = 7   ' 7th column
                Dim iendCol As Integer = 50
                Dim sColumnHeaderArray As String() = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                ' Only header cells 7 through 50 are examined, capped at the last cell present. A
                ' header row with fewer than eight cells leaves the loop empty and every optional
                ' column inactive. The first match of each name wins, because every test is
                ' guarded by its Active flag.
                If UBound(sColumnHeaderArray) < iendCol Then iendCol = UBound(sColumnHeaderArray)
                bExcelColumnHeaderError = False
                If UBound(sColumnHeaderArray) >= iCopyStartingAtRow Then

                    For ctr = istartCol To iendCol
                        If Trim(sColumnHeaderArray(ctr)) <> "" Then
                            If Not bField45Active Then
                                ' Outside cost-basis accounting, a plain PurchasedInterest header
                                ' enables field 45; SaleProceeds and GainOnSale are matched in
                                ' either mode. Matching compares the whole upper-cased header
                                ' text.
                                If Not bmCostBasisAccounting Then
                                    If UCase(sColumnHeaderArray(ctr)) = "PURCHASEDINTEREST" Then
                                        bField45Active = True
                                        ListView1.Columns(12).Text = sColumnHeaderArray(ctr)
                                        ifield45Column = ctr
                                    End If
                                End If
                            End If
                            If Not bField46Active Then
                                If UCase(sColumnHeaderArray(ctr)) = "SALEPROCEEDS" Then
                                    bField46Active = True
                                    ListView1.Columns(13).Text = "NetSale"
                                    ifield46Column = ctr
                                End If
                            End If
                            If Not bField36GainOnSaleIsActive Then
                                Dim sField36GainOnSaleName As String = "GAINONSALE"
                                If UCase(sColumnHeaderArray(ctr)) = UCase(sField36GainOnSaleName) Then
                                    bField36GainOnSaleIsActive = True
                                    iField36GainOnSaleIsActive = ctr
                                End If
                            End If


                            ' Under cost-basis accounting, the purchased-interest and
                            ' cash-interest headers must carry the calculation date's year, as in
                            ' PurchasedInterestYYYY and CashInterestYYYY, compared without regard
                            ' to case. A worksheet for another year leaves them inactive and
                            ' produces the missing-column messages below.
                            If bmCostBasisAccounting Then
                                ListView1.Columns(15).Text = "NetCashBasis"
                                If Not bField45Active Then
                                    Dim sField45PurchasedInterestName As String = "PurchasedInterest" & sWasDate.Substring(6, 4)
                                    If UCase(sColumnHeaderArray(ctr)) = UCase(sField45PurchasedInterestName) Then
                                        bField45Active = True
                                        ListView1.Columns(12).Text = "PurchInterest" & sWasDate.Substring(6, 4)
                                        ifield45Column = ctr
                                        bHasPurchasedInterestColumn = True
                                    End If
                                End If

                                If Not bField47Active Then
                                    Dim sField47PurchasedInterestName As String = "CashInterest" & sWasDate.Substring(6, 4)
                                    If UCase(sColumnHeaderArray(ctr)) = UCase(sField47PurchasedInterestName) Then
                                        bField47Active = True
                                        ListView1.Columns(14).Text = sField47PurchasedInterestName
                                        ifield47Column = ctr
                                        bHasCashInterestColumn = True
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If

                ListView1.Columns(5).Text = smBookValueOrCostBasis
            Catch
            End Try
            ' When a multi-month second period crosses into the next year, purchased and cash
            ' interest are switched off even if their headers were found, since those headers were
            ' matched to the starting year. The summary later warns that they were set to zero.
            Select Case iSecondPeriodMonths
                Case Is > 1

                    If sWasDate.Substring(6, 4) <> sParAmortizeThruDate.Substring(6, 4) Then
                        bField45Active = False
                        ifield45Column = 0
                        bHasPurchasedInterestColumn = False
                        bField47Active = False
                        ifield47Column = 0
                        bHasCashInterestColumn = False
                    End If
            End Select
            If bmCostBasisAccounting Then
                ' Missing year-specific headers are reported only when modDateYYMM of the
                ' calculation date is not greater than that of smDate. The text is kept in
                ' sColumnHeaderError and printed in the warning block after the recap.
                If modDateYYMM(sWasDate) <= modDateYYMM(smDate) Then
                    If Not bHasPurchasedInterestColumn Then
                        sColumnHeaderError &= cmRed & "     Unable to find column: PurchasedInterest" & sWasDate.Substring(6, 4) & smFeed
                    End If
                    If Not bHasCashInterestColumn Then
                        sColumnHeaderError &= cmRed & "     Unable to find column: CashInterest" & sWasDate.Substring(6, 4) & smFeed
                    End If
                End If
            End If
            If sColumnHeaderError <> "" Then

            End If
            ' If a cancel is already pending, the row loop is skipped, and the check after the
            ' loop writes the canceled message instead of the recap.
            If Not bmCancelPBar Then

                ' Graph accumulation is on only for the second pass, with arrays sized by the
                ' period's month count (ReDim n gives n + 1 slots). The first pass keeps two-slot
                ' arrays.
                If bThisIsSecondPass Then
                    bmGraphAccumulateData = True
                    imGraphPeriodInMonths = iSecondPeriodMonths            ' Includes original month.
                    ReDim imGraphMonthlyAmounts(imGraphPeriodInMonths)
                    ReDim smGraphRowDescriptions(imGraphPeriodInMonths)
                Else
                    bmGraphAccumulateData = False
                    imGraphPeriodInMonths = 0
                    ReDim imGraphMonthlyAmounts(1)
                    ReDim smGraphRowDescriptions(1)
                End If
                ' Detail rows are queued through modLVStart and modLVAdd and completed by
                ' modLVDone after the loop. A cancel inside the loop calls modLVKill before
                ' leaving.
                modLVStart()
                Dim bBreakOut As Boolean = False
                Dim Ctr2 As Integer = 0
                ' Index i maps to worksheet row i + iTopRow, which is passed to the record check
                ' as the source row.
                For i = iCopyStartingAtRow To alPastedArray.Count - 1
                    ' This loop runs exactly once, so Exit For inside it ends work on the current
                    ' row and continues with the next one. bBreakOut is set first wherever the
                    ' whole file loop must stop, and it is tested right after this loop.
                    For Ctr2 = 1 To 1
                        ' Progress is refreshed and cancellation polled only every 25 rows (i =
                        ' 24, 49, 74 and so on), so a cancel can take effect up to 24 rows late.
                        If (i + 1) Mod 25 = 0 Then
                            qsubPBar(i + 1, 0, " ")
                            If bmCancelPBar Then
                                modLVKill()
                                bBreakOut = True
                                Exit For
                            End If
                        End If

                        ' call the record check routine for the bond file.  Err file is smErrorFileNamePath
                        s = iAmImportErrorCount
                        ' s keeps the error count from before the check, so the Else branch can
                        ' tell a rejection that logged a new error from one that did not. An
                        ' accepted row leaves its parsed fields in samRecord, which every step
                        ' below reads by field number.
                        If pfunIsSamRecordOkayForBonds(i + iTopRow, alPastedArray(i), i) Then       ' sourcerow, moddata.amRecord, rownumber
                            ' In a demo-limited file the loop stops once accepted rows reach
                            ' ibShortCount. With a limit of 50, the 51st accepted row triggers the
                            ' message and is not added.
                            If bShortFile Then
                                If m + 1 > moddata.ibShortCount Then
                                    ' record count has exceeded the demo limit
                                    sRTB2 &= cmRed & "Demo maximum count has been exceeded.  Only " & moddata.ibShortCount & " records were imported." & smFeed
                                    bBreakOut = True
                                    bThereWereErrors = True
                                    Exit For
                                End If
                            End If
                            ' Field 6 is the row's mark: D puts the row in group 1, P in group 2,
                            ' and anything else, including a blank, in group 3. The same mapping
                            ' is computed again below as iGroupPDZ.
                            Dim iGroup As Integer = 0
                            Select Case samRecord(6)
                                Case "D"
                                    iGroup = 1
                                Case "P"
                                    iGroup = 2
                                Case Else
                                    iGroup = 3
                            End Select

                            ' Every accepted row is stored for re-calculation, including rows the
                            ' RB9 filter drops below. This keeps alReDoArray and alPass1Interest
                            ' growing together with shared indexes.
                            alReDoArray.Add(alPastedArray(i))    ' save this array for re-calculation,
                            ' First pass: saves field 25 minus field 24 for this row, or "0.00"
                            ' when either field is not numeric, so each stored row has one entry.
                            If Not bThisIsSecondPass Then
                                Try
                                    alPass1Interest.Add(CDec(samRecord(25)) - CDec(samRecord(24)))
                                Catch
                                    alPass1Interest.Add("0.00")
                                End Try
                            Else
                                ' Second pass: the saved value at the same index is subtracted
                                ' from this pass's field 25 to give the new field 24, and the last
                                ' entry of almRecords is overwritten with the result of modPack().
                                ' Example: pass 1 with field 25 = 1,200 and field 24 = 200 saves
                                ' 1,000; pass 2 with field 25 = 1,500 then writes 500.00. Any
                                ' conversion failure leaves the record unchanged.
                                Try
                                    Dim dec As Decimal = CDec(alPass1Interest(alReDoArray.Count - 1))
                                    dec = CDec(samRecord(25)) - dec
                                    samRecord(24) = Format(dec, "#,##0.00")
                                    almRecords(almRecords.Count - 1) = modPack()
                                Catch
                                End Try
                            End If
                            ' When RB9 is checked, a row whose maturity (field 3) falls after the
                            ' amortize-through date, as compared by modDateYYMM, is dropped. Its
                            ' last alIDindex entry is removed and it is counted as excluded and in
                            ' Group(1). Exit For then moves to the next row without adding a list
                            ' item or counting the row in m.
                            If RB9.Checked Then    ' skip if record has matured.
                                If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                                    ' remove this record, the calculation date is prior to maturity date, so skip
                                    Try
                                        alIDindex.RemoveAt(alIDindex.Count - 1)
                                        Group(1) += 1
                                        iExcludedRecordsCount += 1
                                        iTotalRecordsExcluded += 1
                                    Catch ex As Exception

                                    End Try
                                    Exit For
                                End If
                            End If

                            Try
                                ' The item text is field 30, and its subitems follow a fixed order
                                ' that later code reads by position: 1 face, 2 field 8, 3
                                ' recognition, 4 field 26, 5 field 29, 6 par, 7 coupon interest, 8
                                ' maturity, 9 field 22 and 10 coupon rate. These are followed by
                                ' 11 the mark, 12 purchased interest, 13 sale proceeds, 14 cash
                                ' interest and 15 net sale.
                                Lvi = New ListViewItem(samRecord(30))
                                With Lvi
                                    .SubItems.Add(samRecord(16))      ' Face Amount
                                    .SubItems.Add(samRecord(8))      ' CostBasis for sorting purposes, not 'cost basis' as column header displays

                                    ' Now add BV, sampleID 24
                                    Dim dBVforListView As Double = CDbl(samRecord(24))
                                    ' Field 24 is summed unchanged into the premium or discount
                                    ' recognition total. For premium rows, the displayed copy is
                                    ' negated when RBPremiumIsMinus is checked, so 200 shows as
                                    ' -200.00, while a zero is left as it is.
                                    If samRecord(6) = "P" Then
                                        dGroupRecognitionPremiums += CDbl(samRecord(24))
                                        If RBPremiumIsMinus.Checked Then
                                            If dBVforListView <> 0 Then dBVforListView = dBVforListView * -1     ' display as -($ Amount)
                                        End If
                                    Else
                                        dGroupRecognitionDiscounts += CDbl(samRecord(24))
                                    End If
                                    .SubItems.Add(Format(dBVforListView, "#,##0.00"))
                                    .SubItems.Add(samRecord(26))      ' MTM
                                    .SubItems.Add(samRecord(29)) ' CallPriceAmt
                                    .SubItems.Add(samRecord(42))      ' Par
                                    .SubItems.Add(Format(dMyCouponInterest, "#,##0.00")) ' myCpnInt, calculated coupon interest
                                    .SubItems.Add(moddata.ShowAnyDate(samRecord(3)))       ' MaturityDate
                                    .SubItems.Add(moddata.ShowAnyDate(samRecord(22)))      ' Ask2ndCallDate to display
                                    .SubItems.Add(samRecord(1))      ' CouponRate
                                End With
                                Dim iCtr2 As Integer

                                Dim dRecord4 As Double = CDbl(samRecord(4))
                                Dim dRecord5 As Double = CDbl(samRecord(5))
                                ' iGroupPDZ indexes iColumns with the same D/P/other mapping as
                                ' iGroup. ls keeps the raw mark for column 11 and for the
                                ' par-extension split below.
                                Dim iGroupPDZ As Integer = 3
                                ls = samRecord(6)
                                Select Case samRecord(6)
                                    Case "D"
                                        iGroupPDZ = 1
                                    Case "P"
                                        iGroupPDZ = 2
                                End Select

                                ' Field 36 holds the sale proceeds. A zero leaves
                                ' sBondSaleProceeds blank, and the later tests for an empty string
                                ' rely on that.
                                Dim sNetSale As Double = 0
                                Dim sBondSaleProceeds As String = ""
                                If samRecord(36) <> 0 Then
                                    sBondSaleProceeds = samRecord(36)
                                End If
                                ' If there are sales proceeds then calculate a NetSale amount to reverse what was projected for the month.
                                ' Proceeds dated outside the calculation period are ignored.
                                If Trim(sBondSaleProceeds) <> "" Then
                                    ' A blank sale date in field 31 keeps the proceeds. Otherwise
                                    ' they are kept only when the sale month lies between the
                                    ' calculation month and the amortize-through month inclusive,
                                    ' as compared by modDateYYMM.
                                    If Trim(samRecord(31)) <> "" Then
                                        If modDateYYMM(samRecord(31)) < modDateYYMM(sWasDate) Then
                                            sBondSaleProceeds = ""
                                        ElseIf modDateYYMM(samRecord(31)) > modDateYYMM(sParAmortizeThruDate) Then
                                            sBondSaleProceeds = ""
                                        End If

                                    End If
                                End If

                                Try

                                    ' Rows with an empty field 30 skip all of these totals.
                                    ' Testing it first also keeps the Substring call below from
                                    ' running on an empty string.
                                    If samRecord(30) <> "" Then
                                        Try
                                            ' Purchased interest (field 45) and in-period sale
                                            ' proceeds go into the portfolio and group totals for
                                            ' every row with a non-blank field 30, whether or not
                                            ' those columns were found in the header.
                                            Group(11) += CDbl(samRecord(45))

                                            dGroupTotals(iGroup, 11) += CDbl(samRecord(45))     ' PurchInterestReversalTotals
                                            If Trim(sBondSaleProceeds) <> "" Then
                                                Try
                                                    Group(12) += CDbl(sBondSaleProceeds)
                                                    dGroupTotals(iGroup, 12) += CDbl(sBondSaleProceeds)     ' SaleProcedsReversalTotals
                                                Catch
                                                End Try
                                            End If

                                        Catch
                                        End Try
                                        ' records with an * within the CUSIP field are just a bond holding, no FIS data

                                        If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
                                            ' Only rows with positive par enter the weighted-rate
                                            ' sums. Each such row adds par times face to extension
                                            ' 1, par times coupon rate to extension 2 and par to
                                            ' extension 3 of its group. It also adds to the
                                            ' matching whole-portfolio sums and the premium,
                                            ' discount or other running sums used for the subtotal
                                            ' rates.
                                            If CDbl(samRecord(42)) > 0 Then
                                                dGroupTotalExtensions(iGroup, 1) += CDbl(samRecord(42)) * CDbl(samRecord(16))
                                                dGroupTotalExtensions(iGroup, 2) += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                dGroupTotalExtensions(iGroup, 3) += CDbl(samRecord(42))
                                                dAllPar += CDbl(samRecord(42))
                                                dAllCouponExt += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                dAllFaceExt += CDbl(samRecord(42)) * CDbl(samRecord(16))
                                                Group(9) += CDbl(samRecord(42))
                                                Group(10) += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                Select Case ls
                                                    Case "P"
                                                        dPremiumPar += CDbl(samRecord(42))
                                                        dPremiumCouponExt += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                        dPremiumFaceExt += CDbl(samRecord(42)) * CDbl(samRecord(16))
                                                    Case "D"
                                                        dDiscountPar += CDbl(samRecord(42))
                                                        dDiscountCouponExt += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                        dDiscountFaceExt += CDbl(samRecord(42)) * CDbl(samRecord(16))
                                                    Case Else
                                                        dOtherPar += CDbl(samRecord(42))
                                                        dOtherCouponExt += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                        dOtherFaceExt += CDbl(samRecord(42)) * CDbl(samRecord(16))
                                                End Select
                                            End If
                                        End If
                                    End If
                                Catch
                                End Try
                                ' Columns 11 to 15 are always added, left blank when not in use.
                                ' Every row therefore has the same subitem count, and positional
                                ' reads such as SubItems(12) and SubItems(13) stay valid.
                                Lvi.SubItems.Add(ls)       ' Now the Premium or Discount       'columnAmortOrAccrete
                                If bField45Active Then
                                    ' A zero purchased interest is shown blank rather than as
                                    ' 0.00.
                                    If CDbl(samRecord(45)) = 0 Then
                                        Lvi.SubItems.Add("")
                                    Else
                                        Lvi.SubItems.Add(samRecord(45))      ' Add for PurchInterest
                                    End If
                                Else
                                    Lvi.SubItems.Add("")
                                End If
                                If bField46Active Then
                                    Lvi.SubItems.Add(sBondSaleProceeds)      ' Add bond sales proceeds
                                Else
                                    Lvi.SubItems.Add("")
                                End If
                                ' Cost-basis rows get cash interest in column 14 and a computed
                                ' net sale in column 15; otherwise both stay blank. A conversion
                                ' failure in the calculation sets net sale to 0 and skips the
                                ' accumulators not yet reached for that row.
                                If bmCostBasisAccounting Then


                                    If CDbl(samRecord(47)) <> 0 Then
                                        Lvi.SubItems.Add(samRecord(47))      ' Add for CashInterest
                                    Else
                                        Lvi.SubItems.Add("")
                                    End If

                                    Try
                                        Dim dPurchasedInterestForCalculations As Double = CDbl(samRecord(45))
                                        Dim dSaleProceedsForCalculations As Double = 0
                                        If Trim(sBondSaleProceeds) <> "" Then
                                            Try
                                                dSaleProceedsForCalculations = CDbl(sBondSaleProceeds)
                                            Catch
                                            End Try
                                        End If
                                        Dim dCashInterestNPIDZnets As Double = CDbl(samRecord(47))

                                        ' Field 47 is summed into dFileNetInterestYTD for every
                                        ' cost-basis row, and that total is quoted in the
                                        ' period-mismatch warning at the end.
                                        dFileNetInterestYTD += dCashInterestNPIDZnets
                                        ' With no cash interest, the purchased interest is
                                        ' ignored, so it is neither reversed nor netted.
                                        If dCashInterestNPIDZnets = 0 Then dPurchasedInterestForCalculations = 0     ' sold the first time during prior year


                                        ' Positive purchased interest is taken back out of
                                        ' Group(11) and the group total it was added to above. It
                                        ' is then negated, added to the reversal accumulator and
                                        ' shown in column 12 as a negative amount, so 150 appears
                                        ' as -150.00.
                                        If dPurchasedInterestForCalculations > 0 Then
                                            Group(11) -= dPurchasedInterestForCalculations      ' reverse purch interest for current month recognized purchased interest for a month the bond was sold.
                                            dGroupTotals(iGroup, 11) -= dPurchasedInterestForCalculations     ' PurchInterestReversalTotals
                                            dPurchasedInterestForCalculations *= -1
                                            sAccumulatedInterestReversal += dPurchasedInterestForCalculations
                                            Lvi.SubItems(12).Text = Format(dPurchasedInterestForCalculations, "#,##0.00")
                                        End If

                                        ' Net sale combines cash interest, negated purchased
                                        ' interest, sale proceeds and the displayed column 3
                                        ' amount, subtracting column 3 for premiums and adding it
                                        ' otherwise. Example: cash 1,000, purchased interest 200,
                                        ' no sale and column 3 = 300 give 1,100 for a discount and
                                        ' 500 for a premium. Column 3 is the display value, so a
                                        ' premium's amount is already negative when
                                        ' RBPremiumIsMinus is checked.
                                        If iGroupPDZ = 2 Then
                                            sNetSale = dCashInterestNPIDZnets + dPurchasedInterestForCalculations + dSaleProceedsForCalculations - CDbl(Lvi.SubItems(3).Text)
                                            sAccumulatedSalesProceedsAmounts += CDbl(Lvi.SubItems(3).Text)
                                        Else
                                            sNetSale = dCashInterestNPIDZnets + dPurchasedInterestForCalculations + dSaleProceedsForCalculations + CDbl(Lvi.SubItems(3).Text)
                                            sAccumulatedProjectedInterest += CDbl(Lvi.SubItems(3).Text)
                                        End If

                                        ' Cash interest and net sale go to iColumns positions 9
                                        ' and 10 for the subtotal lines, and to Group and
                                        ' dGroupTotals positions 13 and 14.
                                        iColumns(iGroupPDZ, 9) += dCashInterestNPIDZnets      ' Cash interest
                                        iColumns(iGroupPDZ, 10) += sNetSale        '  accumulate in grand totals
                                        Group(13) += dCashInterestNPIDZnets      ' Cash interest
                                        Group(14) += sNetSale        '  accumulate in grand totals
                                        dGroupTotals(iGroup, 13) += dCashInterestNPIDZnets      ' Cash interest
                                        dGroupTotals(iGroup, 14) += sNetSale        '  accumulate in grand totals
                                    Catch
                                        sNetSale = 0
                                    End Try

                                    Lvi.SubItems.Add(Format(sNetSale, "#,##0.00"))


                                Else
                                    Lvi.SubItems.Add("")
                                    Lvi.SubItems.Add("")
                                End If

                                ' ADD to listview
                                If CDbl(samRecord(24)) < 0 Then
                                    ' pfunLVBlue receives "9" when field 24 is negative and "3"
                                    ' otherwise, together with column index 3, before the item is
                                    ' queued through modLVAdd.
                                    modLVAdd(ListView1, pfunLVBlue(Lvi, 3, "9", False))
                                Else
                                    modLVAdd(ListView1, pfunLVBlue(Lvi, 3, "3", False))
                                End If

                                ' From here the row is counted: in iColumns position 0 for its
                                ' group, in Group(1) overall and in dGroupTotals position 0 for
                                ' its group.
                                iColumns(iGroupPDZ, 0) += 1

                                '  group(1) = total count
                                Group(1) += 1
                                dGroupTotals(iGroup, 0) += 1
                                ' the numbers in the subcolumns within the .SubItems.Add

                                For iCtr2 = 1 To 6
                                    ' Positions 1 and 3 to 6 sum the displayed subitems 2 and 4 to
                                    ' 7. Position 2 sums the raw field 24 instead, because subitem
                                    ' 3 may carry a premium sign flip. A blank or non-numeric
                                    ' subitem throws here and abandons the rest of the row's
                                    ' totals.
                                    If iCtr2 = 2 Then
                                        iColumns(iGroupPDZ, iCtr2) += CDbl(samRecord(24))
                                        Group(iCtr2 + 1) += CDbl(samRecord(24))
                                        dGroupTotals(iGroup, iCtr2) += CDbl(samRecord(24))
                                    Else
                                        iColumns(iGroupPDZ, iCtr2) += CDbl(Lvi.SubItems(iCtr2 + 1).Text)
                                        Group(iCtr2 + 1) += CDbl(Lvi.SubItems(iCtr2 + 1).Text)
                                        dGroupTotals(iGroup, iCtr2) += CDbl(Lvi.SubItems(iCtr2 + 1).Text)
                                    End If
                                Next
                                If bField45Active Then    ' PurchInterestReversalTotals
                                    Try
                                        If Trim(Lvi.SubItems(12).Text) <> "" Then
                                            Dim dPurchInterestReversal As Double = CDbl(Lvi.SubItems(12).Text)
                                            ' When cash interest is active, negative reversals
                                            ' (those written by the cost-basis branch) count as
                                            ' zero in position 7, while a positive
                                            ' purchased-interest amount is summed as shown.
                                            If bField47Active And dPurchInterestReversal < 0 Then dPurchInterestReversal = 0
                                            iColumns(iGroupPDZ, 7) += dPurchInterestReversal
                                        End If
                                    Catch
                                    End Try
                                End If
                                ' Position 8 sums the in-period sale proceeds shown in column 13.
                                If bField46Active Then    ' Sales Proceeds
                                    Try
                                        If Trim(Lvi.SubItems(13).Text) <> "" Then
                                            iColumns(iGroupPDZ, 8) += CDbl(Lvi.SubItems(13).Text)       'SaleProcedsReversalTotals
                                        End If
                                    Catch
                                    End Try
                                End If
                                ' m counts only rows that reach this point. It drives the
                                ' maximum-import and demo limits and the final OK count.
                                m += 1      ' count of records imported

                                ' ends try
                            Catch exc As Exception
                                ' Any exception while building or totalling a row lands here. The
                                ' row is then not counted in m, though if modLVAdd already ran,
                                ' the item remains queued for the list.
                                Dim s13 As String = exc.ToString
                            End Try

                        Else
                            ' A rejected row that raised the error count marks the import as
                            ' having errors. Once more than 99 errors are logged,
                            ' qsubImportErrorCountExceeded(99) is called, the message is written
                            ' and the whole loop stops.
                            If s < iAmImportErrorCount Then
                                bThereWereErrors = True
                                If iAmImportErrorCount > 99 Then
                                    qsubImportErrorCountExceeded(99)
                                    sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                                    sRTB2 &= "Please fix problem and import again." & smFeed
                                    bBreakOut = True
                                    Exit For
                                End If
                            End If
                        End If
                        ' record passed security check routine and added to listview, whether an error was found or not.


                        If m >= ModCustomer.imMaxImport Then
                            ' This check runs after every row, accepted or not. Once m reaches
                            ' imMaxImport the loop stops, and the message is written only when
                            ' more rows were pasted than the maximum allows.
                            If alPastedArray.Count > ModCustomer.imMaxImport Then
                                sRTB2 &= cmRed & "Maximum import count of " & ModCustomer.imMaxImport & " records has been reached." & smFeed
                                bThereWereErrors = True
                            End If
                            bBreakOut = True
                            Exit For
                        End If

                    Next
                    ' Leaves the file loop after a cancel, the demo limit, the error limit or the
                    ' import maximum.
                    If bBreakOut Then Exit For      ' out of the file row loop



                Next        ' file row loop
                ' Completes the queued detail rows for ListView1, even after a cancel that called
                ' modLVKill.
                modLVDone(ListView1)

            End If

            '************************************************************
            ' record import completed 
            '
            If Not bmCancelPBar Then
                ' The recap is built only when the import was not canceled and stayed within 99
                ' errors. The error count is printed and then zeroed here, so later tests of
                ' iAmImportErrorCount in this branch see zero.
                If iAmImportErrorCount <= 99 Then
                    If Not iAmImportErrorCount <= 0 Then
                        sRTB2 &= smFeed
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                        iAmImportErrorCount = 0
                        sRTB2 &= smFeed
                    End If

                    sRTB2 &= "Recap:" & smFeed

                    ' The recognition totals summed per row during the loop are discarded and
                    ' replaced by the iColumns group totals in the subtotal loop.
                    dGroupRecognitionDiscounts = 0
                    dGroupRecognitionPremiums = 0

                    Dim sSC2amortizeMark As String
                    Dim sScheduleTitle As String
                    ' One subtotal line is written per group that has at least one row. Group 0
                    ' never has rows, so only Discounts, Premiums and At Par lines can appear, in
                    ' that order.
                    For i = 0 To 3
                        sScheduleTitle = "None"
                        sSC2amortizeMark = "N"
                        Select Case i
                            Case 1
                                sScheduleTitle = "Total Discounts"
                                ' The mark comes from sPD: its second character for the discount
                                ' line and its first for the premium line, while the par line is
                                ' fixed to Z. Weighted rates are computed only when the mark is P,
                                ' D or Z, so any other character leaves the rate columns blank.
                                sSC2amortizeMark = sPD.Substring(1, 1)       '  discount
                                dGroupRecognitionDiscounts = iColumns(1, 2)     '    discounts
                            Case 2
                                sScheduleTitle = "Total Premiums"
                                sSC2amortizeMark = sPD.Substring(0, 1)       '  premium
                                dGroupRecognitionPremiums = iColumns(2, 2)     '    premiums
                            Case 3
                                sSC2amortizeMark = "Z"
                                sScheduleTitle = "Total at Par"
                            Case 0
                        End Select
                        If iColumns(i, 0) > 0 Then      '  # of bonds.

                            RatePRight = ""
                            RatePLeft = ""
                            RateFace = ""
                            ' dPctIOCalc starts as the group's raw recognition total. For the
                            ' premium line it is negated when RBPremiumIsMinus is checked,
                            ' matching the sign used on the detail rows.
                            dPctIOCalc = iColumns(i, 2)
                            Select Case sSC2amortizeMark
                                Case "P"
                                    '  these calculations are for the Premium section output.
                                    If RBPremiumIsMinus.Checked Then
                                        If dPctIOCalc <> 0 Then
                                            dPctIOCalc *= -1
                                        End If
                                    End If

                                    ' Each weighted rate is computed only when its numerator is
                                    ' non-zero. Numerators and par sums are added together only
                                    ' for positive-par rows, so a non-zero numerator implies a
                                    ' positive divisor.
                                    If dPremiumCouponExt <> 0 Then
                                        Try
                                            RatePRight = Format(dPremiumCouponExt / dPremiumPar, "#0.00000")     '  $weighted coupon rate
                                        Catch
                                        End Try
                                    End If
                                    If dPremiumFaceExt <> 0 Then
                                        Try
                                            RateFace = Format(dPremiumFaceExt / dPremiumPar, "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                Case "D"
                                    If dDiscountCouponExt <> 0 Then
                                        Try
                                            RatePRight = Format(dDiscountCouponExt / dDiscountPar, "#0.00000")     '  $weighted coupon rate
                                        Catch
                                        End Try
                                    End If
                                    If dDiscountFaceExt <> 0 Then
                                        Try
                                            RateFace = Format(dDiscountFaceExt / dDiscountPar, "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                Case "Z"
                                    If dOtherCouponExt <> 0 Then
                                        Try
                                            RatePRight = Format(dOtherCouponExt / dOtherPar, "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                    If dOtherFaceExt <> 0 Then
                                        Try
                                            RateFace = Format(dOtherFaceExt / dOtherPar, "#0.00000")
                                        Catch
                                        End Try
                                    End If
                            End Select


                            ' lss keeps the title with its count but without the rate note, for
                            ' use in the text recap lines.
                            sScheduleTitle &= "   Count: " & Format(iColumns(i, 0), "#0")
                            lss = sScheduleTitle
                            If RateFace <> "" Or RatePRight <> "" Then
                                sScheduleTitle &= "   Rates are $Weighted"
                            End If
                            Lvi = New ListViewItem(sScheduleTitle)
                            ' Group lines get the ModColorST2 background and pass through
                            ' pfunLVBlue with "9" when their raw recognition total is negative and
                            ' "3" otherwise. Unlike detail rows, they are added directly through
                            ' ModInvokeListViewAddItem.
                            If i = 1 Or i = 2 Or i = 3 Then
                                Lvi.BackColor = ModColor.ModColorST2
                            End If
                            With Lvi
                                ' The subtotal line mirrors the detail columns. The face column
                                ' holds the weighted face rate, the coupon-rate column the
                                ' weighted coupon rate and column 11 the mark. Columns 12 to 15
                                ' hold the optional totals, each blank when its column is
                                ' inactive.
                                .SubItems.Add(RateFace)
                                .SubItems.Add(Format(iColumns(i, 1), "#,##0.00"))
                                .SubItems.Add(Format(dPctIOCalc, "#,##0.00"))       '   recognition
                                .SubItems.Add(Format(iColumns(i, 3), "#,##0.00"))
                                .SubItems.Add(Format(iColumns(i, 4), "#,##0.00"))
                                .SubItems.Add(Format(iColumns(i, 5), "#,##0.00"))        '  Par
                                .SubItems.Add(Format(iColumns(i, 6), "#,##0.00"))          '  coupon interest
                                .SubItems.Add(" ")    '   make 2 columns blank, maturity and 1st call
                                .SubItems.Add(" ")
                                .SubItems.Add(RatePRight)
                                .SubItems.Add(sSC2amortizeMark)
                                If bField45Active Then
                                    .SubItems.Add(Format(iColumns(i, 7), "#,##0.00"))      '  PurchInterestReversal
                                Else
                                    .SubItems.Add("")      '  PurchInterestReversal
                                End If
                                If bField46Active Then
                                    .SubItems.Add(Format(iColumns(i, 8), "#,##0.00"))      ' Sales Proceeds
                                Else
                                    .SubItems.Add("")
                                End If
                                If bField47Active Then
                                    .SubItems.Add(Format(iColumns(i, 9), "#,##0.00"))      '  CashInterest
                                Else
                                    .SubItems.Add("")
                                End If
                                If bmCostBasisAccounting Then
                                    .SubItems.Add(Format(iColumns(i, 10), "#,##0.00"))      '  NetCashBasis
                                Else
                                    .SubItems.Add("")      '  NetCashBasis
                                End If
                            End With

                            If i = 1 Or i = 2 Or i = 3 Then
                                If iColumns(i, 2) < 0 Then
                                    modInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(Lvi, 3, "9", False))
                                Else
                                    modInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(Lvi, 3, "3", False))
                                End If
                            Else
                                modInvokeDelegates.ModInvokeListViewAddItem(ListView1, Lvi)
                            End If
                            ' SCHEDULE2PRINTOUT_smdot_string_delim
                            ' SCHEDULE2PRINTOUT_smdot_objects_delim
                            If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                            ' Each summary line is flattened into sScheduleTotalLines as its text
                            ' and subitems joined by cmChar, with smdot between lines, and counted
                            ' in iAmScheduleTotalLines. The same pattern repeats for the portfolio
                            ' and recap lines below.
                            sScheduleTotalLines &= Lvi.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For Ctr2 = 1 To Lvi.SubItems.Count - 1      '   this part is only for listview formatting
                                sScheduleTotalLines &= cmChar & Lvi.SubItems(Ctr2).Text
                            Next
                            If i = 1 Or i = 2 Then
                                ' textbox for smallcaps Discounts.
                                sRTB2 &= lss & " for " & Lvi.SubItems(2).Text & smFeed
                                '  textbox for boldcaps BOND Summary
                                sRTB2 &= ListView1.Columns(3).Text & " recognition: " & Lvi.SubItems(3).Text & smFeed
                                ' textbox for principal
                                sRTB2 &= sPrincipal & ": " & Lvi.SubItems(6).Text & smFeed      ' Par column
                            Else
                                ' textbox for smallcaps Discounts.
                                sRTB2 &= lss & smFeed
                                ' textbox for principal
                                sRTB2 &= sPrincipal & ": " & Lvi.SubItems(6).Text & smFeed      ' Par column
                            End If
                            ' For discount and premium lines, the text block lists the title with
                            ' the column 2 total, the recognition under the column 3 header and
                            ' the par. The par line lists only its title and par, and a dashed
                            ' line closes each group's block.
                            sRTB2 &= "-------------------" & smFeed

                        End If
                    Next
                    ' iCount is the number of groups with rows. With none, the portfolio line and
                    ' both recaps are skipped; with one, the portfolio line is built but not
                    ' added.
                    Dim iCount As Integer = 0
                    For i = 0 To 3      ' for the accumulation of totals and portfolio total.
                        If iColumns(i, 0) > 0 Then      '  # of bonds.
                            iCount += 1
                        End If
                    Next

                    If iCount < 1 Then
                    Else
                        Try

                            '  Make a Portfolio total line.
                            ls = "Portfolio   Count: " & Format(iColumns(0, 0) + iColumns(1, 0) + iColumns(2, 0) + iColumns(3, 0), "#0") & "    Rates are $Weighted"

                            If RBPremiumIsMinus.Checked Then
                            End If
                            ' Portfolio rates use the whole-file sums and are blank when either
                            ' the extension or the total par is zero. RatePLeft stays blank on
                            ' every path.
                            RatePLeft = ""

                            Try
                                If dAllCouponExt <> 0 And dAllPar <> 0 Then
                                    RatePRight = Format(dAllCouponExt / dAllPar, "#0.00000")
                                Else
                                    RatePLeft = ""
                                    RatePRight = ""
                                End If
                                RateFace = ""
                                If dAllFaceExt <> 0 And dAllPar <> 0 Then
                                    RateFace = Format(dAllFaceExt / dAllPar, "#0.00000")
                                Else
                                    RatePLeft = ""
                                    RateFace = ""
                                End If
                            Catch
                                RatePLeft = ""
                                RatePRight = ""
                                RateFace = ""
                            End Try

                            Lvi = New ListViewItem(ls)
                            Lvi.BackColor = ModColor.ModColorST2
                            With Lvi
                                .SubItems.Add(RateFace)
                                .SubItems.Add(Format(iColumns(0, 1) + iColumns(1, 1) + iColumns(2, 1) + iColumns(3, 1), "#,##0.00"))
                                ' Portfolio recognition adds the discount and other totals and
                                ' subtracts the premium total. Example: discount 1,500, premium
                                ' 600 and other 0 give 900.00.
                                Dim dRecognitionForTotal As Double = iColumns(0, 2) + iColumns(1, 2) - iColumns(2, 2) + iColumns(3, 2)
                                If RBPremiumIsMinus.Checked Then

                                End If
                                .SubItems.Add(Format(dRecognitionForTotal, "#,##0.00"))
                                .SubItems.Add(Format(iColumns(0, 3) + iColumns(1, 3) + iColumns(2, 3) + iColumns(3, 3), "#,##0.00"))
                                .SubItems.Add(Format(iColumns(0, 4) + iColumns(1, 4) + iColumns(2, 4) + iColumns(3, 4), "#,##0.00"))
                                .SubItems.Add(Format(iColumns(0, 5) + iColumns(1, 5) + iColumns(2, 5) + iColumns(3, 5), "#,##0.00"))         '  Par
                                .SubItems.Add(Format(iColumns(0, 6) + iColumns(1, 6) + iColumns(2, 6) + iColumns(3, 6), "#,##0.00"))          '  coupon interest
                                .SubItems.Add(" ")
                                .SubItems.Add(RatePLeft)
                                .SubItems.Add(RatePRight)
                                .SubItems.Add("T")
                                If bField45Active Then
                                    .SubItems.Add(Format(iColumns(0, 7) + iColumns(1, 7) + iColumns(2, 7) + iColumns(3, 7), "#,##0.00"))     ' PurchInterestReversal totals column
                                Else
                                    .SubItems.Add("")      '  PurchInterestReversal
                                End If
                                If bField46Active Then
                                    .SubItems.Add(Format(iColumns(0, 8) + iColumns(1, 8) + iColumns(2, 8) + iColumns(3, 8), "#,##0.00"))      '  Sales Proceeds
                                Else
                                    .SubItems.Add("")
                                End If
                                If bField47Active Then
                                    .SubItems.Add(Format(iColumns(0, 9) + iColumns(1, 9) + iColumns(2, 9) + iColumns(3, 9), "#,##0.00"))      ' CashInterest
                                Else
                                    .SubItems.Add("")
                                End If
                                If bmCostBasisAccounting Then
                                    .SubItems.Add(Format(iColumns(0, 10) + iColumns(1, 10) + iColumns(2, 10) + iColumns(3, 10), "#,##0.00"))      '  NetCashBasis
                                Else
                                    .SubItems.Add("")      '  NetCashBasis
                                End If
                            End With

                            ' The portfolio line is shown and serialized only when two or more
                            ' groups have rows; with a single group it would repeat that group's
                            ' subtotal.
                            If iCount > 1 Then      ' only had one title or entry.
                                modInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(Lvi, 3, "3", False))
                                If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                sScheduleTotalLines &= Lvi.SubItems(0).Text
                                iAmScheduleTotalLines += 1
                                For Ctr2 = 1 To Lvi.SubItems.Count - 1      '   this part is only for listview formatting
                                    sScheduleTotalLines &= cmChar & Lvi.SubItems(Ctr2).Text
                                Next
                            End If

                            ' Recap inputs: recognition totals per group from position 2, and
                            ' coupon interest and sale proceeds summed over groups 1 to 3.
                            Dim dTotalPremiumAmort As Double = iColumns(2, 2)
                            Dim dTotalDiscountAmort As Double = iColumns(1, 2)
                            Dim dTotalCoupon As Double = iColumns(1, 6) + iColumns(2, 6) + iColumns(3, 6)
                            Dim dTotalSales As Double = iColumns(1, 8) + iColumns(2, 8) + iColumns(3, 8)
                            Dim iCtr As Integer = 0

                            '*************************************************************************

                            Dim sValue As String, sLabel As String, sBlank As String, sBlankCatch As String
                            ' Do total cash basis lines if files has purchased interest column and cash interest column.
                            If bmCostBasisAccounting Then
                                ' dTotalPurchInt is summed from position 9, the cash interest
                                ' totals, and is shown on the Cash Interest line.
                                Dim dTotalPurchInt As Double = iColumns(1, 9) + iColumns(2, 9) + iColumns(3, 9)
                                ' Nine cash-basis lines are built the same way as the accrual
                                ' recap. Each case sets a label and a value, "skip" suppresses a
                                ' line, and an empty label (case 9) gives an uncoloured spacer.
                                For iCtr = 1 To 9

                                    '**************************************************
                                    sLabel = ""
                                    sValue = ""
                                    Dim z9stCatch As String = ""
                                    sBlank = ""
                                    sBlankCatch = ""
                                    Select Case iCtr
                                        Case 1
                                            sLabel = "Cash Basis Recap for " & ListView1.Columns(3).Text
                                            sValue = ""
                                            ' The heading notes the receivable status in column
                                            ' 12. With reversals present it reads "Receivable
                                            ' Amount only", or "Receivable = 0" when the position
                                            ' 7 totals are zero. Without reversals it reads
                                            ' "Receivable" only when those totals are positive.
                                            If sAccumulatedInterestReversal < 0 Then
                                                z9stCatch = "Receivable Amount only"
                                                If iColumns(1, 7) + iColumns(2, 7) + iColumns(3, 7) = 0 Then
                                                    z9stCatch = "Receivable = 0"
                                                End If
                                            ElseIf iColumns(1, 7) + iColumns(2, 7) + iColumns(3, 7) > 0 Then
                                                z9stCatch = "Receivable"
                                            End If
                                        Case 2
                                            If Not bmMarketing Then
                                                sLabel = "  Calculation period must tie to " & sWasDate.Substring(6, 4) & " CashInterest entered"
                                            Else
                                                sLabel = "skip"
                                            End If
                                            sValue = ""
                                        Case 3
                                            sLabel = "Cash Interest " & sWasDate.Substring(6, 4)
                                            sValue = Format(dTotalPurchInt, "#,##0.00")
                                        Case 4
                                            sLabel = "Plus Discount recognition"
                                            sValue = Format(sAccumulatedProjectedInterest, "#,##0.00")
                                        Case 5
                                            sLabel = "Minus Premium recognition"
                                            ' The premium line shows the accumulated premium
                                            ' column 3 amounts negated. When premiums are not
                                            ' displayed as negatives, columns 4 and 5 also carry a
                                            ' net discount-minus-premium figure from the raw
                                            ' totals.
                                            sValue = Format(sAccumulatedSalesProceedsAmounts * -1, "#,##0.00")
                                            If Not RBPremiumIsMinus.Checked Then
                                                sBlank = "Net:  Disc-Prem="
                                                sBlankCatch = Format(dTotalDiscountAmort - dTotalPremiumAmort, "#,##0.00")
                                            End If
                                        Case 6
                                            If bField46Active Then
                                                sLabel = "Plus Net Sales"
                                                sValue = Format(dTotalSales, "#,##0.00")
                                            Else
                                                sLabel = "skip"
                                            End If
                                        Case 7
                                            sLabel = "Minus Purchased Interest Reversal"
                                            sValue = Format(sAccumulatedInterestReversal, "#,##0.00")
                                        Case 8
                                            sLabel = "Net Cash Basis for Period"
                                            ' Net cash basis = cash interest + non-premium column
                                            ' 3 amounts - premium column 3 amounts + sales +
                                            ' reversal, where the reversal is already negative.
                                            ' Example: 10,000 + 1,500 - 600 + 0 - 150 = 10,750.00.
                                            sValue = Format(dTotalPurchInt + sAccumulatedProjectedInterest - sAccumulatedSalesProceedsAmounts + dTotalSales + sAccumulatedInterestReversal, "#,##0.00")
                                        Case 9
                                            sValue = ""
                                            sValue = ""
                                        Case Else
                                    End Select
                                    If sLabel <> "skip" Then
                                        Lvi = New ListViewItem(sLabel)
                                        ' Only the first four cells of labelled lines are
                                        ' coloured, which needs per-subitem styling switched on.
                                        Lvi.UseItemStyleForSubItems = False
                                        With Lvi
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add(sValue)
                                            If sLabel <> "" Then
                                                .SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
                                                .SubItems(1).BackColor = ModColor.FColors.LblControl.BackColor
                                                .SubItems(2).BackColor = ModColor.FColors.LblControl.BackColor
                                                .SubItems(3).BackColor = ModColor.FColors.LblControl.BackColor
                                            End If
                                            .SubItems.Add(sBlank)
                                            .SubItems.Add(sBlankCatch)
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add(z9stCatch)
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                        End With
                                        modInvokeDelegates.ModInvokeListViewAddItem(ListView1, Lvi)
                                        If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                        sScheduleTotalLines &= Lvi.SubItems(0).Text
                                        iAmScheduleTotalLines += 1
                                        For Ctr2 = 1 To Lvi.SubItems.Count - 1      '   this part is only for listview formatting
                                            sScheduleTotalLines &= cmChar & Lvi.SubItems(Ctr2).Text
                                        Next
                                    End If
                                Next
                            End If


                            '*************************************************************************
                            '  issue and acquisition costs column headers
                            If bDoingIssueCosts Or bColumnFisIssueCosts Then
                                ' The column 2 header is relabeled when issue or acquisition costs
                                ' apply. The acquisition label is set last, so it wins if both
                                ' flags are on.
                                ListView1.Columns(2).Text = "Cost/Discount"
                            End If
                            If bColumnFisAcquisitionCosts Then
                                ListView1.Columns(2).Text = "Cost/Premium"
                            End If
                            ' Six accrual recap lines: a heading, coupon interest, discount,
                            ' premium, net sales and the period net.
                            For iCtr = 1 To 6

                                '**************************************************
                                sLabel = ""
                                sValue = ""
                                sBlank = ""
                                sBlankCatch = ""
                                Select Case iCtr
                                    Case 1
                                        sLabel = "Recap"
                                        If bmCostBasisAccounting Then sLabel = "Accrual basis Recap"
                                        sLabel &= " for " & ListView1.Columns(3).Text
                                        sValue = ""
                                    Case 2
                                        If bField46Active Then
                                            sLabel = "Earned (calculated) "
                                        Else
                                            sLabel = "Calculated "
                                        End If
                                        sLabel &= "coupon Interest"
                                        sValue = Format(dTotalCoupon, "#,##0.00")
                                    Case 3
                                        If bField46Active Then
                                            sLabel = "Plus "
                                        End If
                                        sLabel &= "Discount recognition"
                                        sValue = Format(dTotalDiscountAmort, "#,##0.00")
                                        ' With issue costs, the discount line is relabeled as
                                        ' issue-cost amortization. With acquisition costs and no
                                        ' discount recognition, the line is dropped.
                                        If bDoingIssueCosts Or bColumnFisIssueCosts Then
                                            sLabel = "Discount (Issue Cost) amortization"
                                        End If
                                        If bColumnFisAcquisitionCosts Then
                                            If dTotalDiscountAmort = 0 Then
                                                sLabel = "skip"
                                                sValue = ""
                                            End If
                                        End If
                                    Case 4
                                        If bField46Active Then
                                            sLabel = "Minus "
                                        End If
                                        sLabel &= "Premium recognition"
                                        If bColumnFisAcquisitionCosts Then
                                            sLabel = "Premium (Acquisition Cost) amortization"
                                        End If
                                        ' Premium recognition is shown negated. The line is
                                        ' dropped entirely when doing issue costs, or when the
                                        ' issue-cost column is present and premium recognition is
                                        ' zero.
                                        sValue = Format(dTotalPremiumAmort * -1, "#,##0.00")
                                        If Not RBPremiumIsMinus.Checked Then
                                            sBlank = "Net:  Disc-Prem="
                                            sBlankCatch = Format(dTotalDiscountAmort - dTotalPremiumAmort, "#,##0.00")
                                        End If
                                        If bDoingIssueCosts Or (bColumnFisIssueCosts AndAlso dTotalPremiumAmort = 0) Then
                                            sLabel = "skip"
                                            sValue = ""
                                        End If
                                    Case 5
                                        If bField46Active Then
                                            sLabel = "Plus Net Sales"
                                            sValue = Format(dTotalSales, "#,##0.00")
                                        Else
                                            sLabel = "skip"
                                        End If
                                    Case 6
                                        sLabel = "NET for Period"
                                        ' NET = coupon + discount - premium + sales. Example:
                                        ' coupon 10,000, discount 1,500, premium 600 and no sales
                                        ' give 10,900.00. The line is titled Total for Period in
                                        ' the issue-cost and acquisition-cost cases where one
                                        ' recognition line was dropped.
                                        sValue = Format(dTotalCoupon + dTotalDiscountAmort - dTotalPremiumAmort + dTotalSales, "#,##0.00")
                                        If bDoingIssueCosts Or (bColumnFisIssueCosts AndAlso dTotalPremiumAmort = 0) Then
                                            sLabel = "Total for Period"
                                        End If
                                        If bColumnFisAcquisitionCosts Then
                                            If dTotalDiscountAmort = 0 Then
                                                sLabel = "Total for Period"
                                            End If
                                        End If
                                    Case Else
                                End Select
                                If sLabel <> "skip" Then
                                    Lvi = New ListViewItem(sLabel)
                                    ' Same per-subitem styling as the cash recap, but with the
                                    ' ModColorST3 background on the first four cells.
                                    Lvi.UseItemStyleForSubItems = False
                                    With Lvi
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(sValue)
                                        If sLabel <> "" Then
                                            .SubItems(0).BackColor = ModColor.ModColorST3
                                            .SubItems(1).BackColor = ModColor.ModColorST3
                                            .SubItems(2).BackColor = ModColor.ModColorST3
                                            .SubItems(3).BackColor = ModColor.ModColorST3
                                        End If
                                        .SubItems.Add(sBlank)
                                        .SubItems.Add(sBlankCatch)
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
                                    modInvokeDelegates.ModInvokeListViewAddItem(ListView1, Lvi)
                                    If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                    sScheduleTotalLines &= Lvi.SubItems(0).Text
                                    iAmScheduleTotalLines += 1
                                    For Ctr2 = 1 To Lvi.SubItems.Count - 1      '   this part is only for listview formatting
                                        sScheduleTotalLines &= cmChar & Lvi.SubItems(Ctr2).Text
                                    Next
                                End If
                            Next


                            '******************  if group

                        Catch
                        End Try
                    End If



                    '**********************************************************************************

                    ' record import completed 
                    '
                    If m > 0 Then

                        ' Total principal sums position 5 (par) of every group, and so covers only
                        ' rows counted in m.
                        For i = 0 To 3
                            dTotalPrincipal += iColumns(i, 5)      '  par column
                        Next

                        sRTB2 &= "Total OK Count: " & m & smFeed
                        sRTB2 &= sPrincipal & ": " & Format(dTotalPrincipal, "#,##0.00") & smFeed
                        If dAllPar > 0 Then
                            Try
                            Catch
                            End Try
                        End If
                        ' iMatured and iMaturedEarly are not set in this method; when either is
                        ' positive, the note about weighted rates is added.
                        If iMatured > 0 Or iMaturedEarly > 0 Then
                            sRTB2 &= "Matured and paid off records are not included in any $Weighted rate calculations." & smFeed
                        End If
                        If iSecondPeriodMonths > 1 Then
                            sRTB2 &= "Balances are " & ChrW(34) & "as of" & ChrW(34) & " ending month." & smFeed
                        End If
                        sRTB2 &= smFeed & "Double click any bond to view a premium, discount schedule." & smFeed
                        If bField47CashBasisBondWasSoldinaPriorYear Then
                            sRTB2 &= smFeed & "Note: " & iField47CashBasisBondWasSoldinaPriorYear & modfunPlural(iField47CashBasisBondWasSoldinaPriorYear, " bond was sold", " bonds were sold") & " prior to January 1st of the Calendar date year.  Any calculated NetSale has been set to zero (any worksheet CashInterest and PurchasedInterest has been included)." & smFeed
                        End If
                        If bmCostBasisAccounting Then
                            If iSecondPeriodMonths < 2 Then
                                ' The first two characters of smDate are read as its month.
                                ' Outside second-period mode, any month other than 1 adds the
                                ' single-month warning.
                                If CInt(smDate.Substring(0, 2)) <> 1 Then
                                    ' if the calculation month is not January and this is not in secondperiod mode, a PurchasedInterest column is not available.
                                    sRTB2 &= smFeed & cmBold & cmRed & "Calculations and display cover a single month only." & smFeed
                                End If

                            End If
                            Dim sThisMonth As String = smDate.Substring(0, 2)
                            ' Unless this is a January single-month run, a month count that
                            ' differs from smDate's month adds the mismatch warning. This applies
                            ' only when no header error was found and marketing mode is off.
                            ' Example: month 06 with 6 months passes, while month 06 with 3 months
                            ' warns.
                            If Not (CInt(sThisMonth.Substring(0, 2)) = 1 And iSecondPeriodMonths < 2) Then
                                If sColumnHeaderError = "" Then
                                    If Not bmMarketing Then
                                        If CInt(sThisMonth.Substring(0, 2)) <> iSecondPeriodMonths Then
                                            sRTB2 &= cmRed & "In order for worksheet CashInterest" & sWasDate.Substring(6, 4) & " of " & Format(dFileNetInterestYTD, "#,##0.00") & " to coincide with premium and discount recognition, the Calendar date and Months to Calculate must match the same period through which CashInterest has been entered (such as selecting from the QuickDates dropdown)." & smFeed
                                        End If
                                    End If
                                End If
                            End If

                            ' Same year-crossing test as the one that cleared the purchased and
                            ' cash interest flags before the row loop.
                            If iSecondPeriodMonths > 1 Then
                                If sWasDate.Substring(6, 4) <> sParAmortizeThruDate.Substring(6, 4) Then
                                    sRTB2 &= smFeed & cmBold & cmRed & "Warning:  Calculation period spans into next year." & smFeed & "Any PurchasedInterest and CashInterest have been set to zero." & smFeed
                                End If
                            End If
                            ' The general warning text is built in s and written only when header
                            ' errors were recorded. It is followed by the collected missing-column
                            ' lines and two lines of guidance.
                            s = cmBold & cmRed & "Warning:  NetCashBasis column may not accurately reflect the selected period.  Bond premium and discount schedules may be misleading"
                            If sColumnHeaderError <> "" Then
                                sRTB2 &= smFeed & s & " due to:" & smFeed & sColumnHeaderError
                                sRTB2 &= cmRed & "If this is your only worksheet, please select a Calendar date year corresponding with worksheet column YYYY row 1 headers." & smFeed
                                sRTB2 &= cmRed & "If you have multiple worksheets, please import a worksheet corresponding with the selected Calendar date year." & smFeed
                                sRTB2 &= smFeed
                            End If


                        End If
                        ' The error count was zeroed after it was printed, so within this branch
                        ' the block depends only on bThereWereErrors. That flag is set by rejected
                        ' rows and by the demo, error and import limits.
                        If bThereWereErrors And iAmImportErrorCount = 0 Then        ' there may have been a short file, so the smErrorFileNamePath may not exist.
                            sRTB2 &= cmBold & cmRed & "Errors:" & smFeed
                            sRTB2 &= cmBold & cmRed & "Please scroll up and review error(s)." & smFeed
                            sRTB2 &= cmBold & cmRed & "     Bonds with an error were excluded from the listing.  The file must be imported again to included these bonds in any calculations." & smFeed
                        End If

                        ' A closing error line is added with only its first cell coloured, and it
                        ' is counted in iAmScheduleTotalLines.
                        If bThereWereErrors Then
                            Lvi = New ListViewItem("Error(s):  All bonds not accounted for")
                            With Lvi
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
                            Lvi.UseItemStyleForSubItems = False
                            Lvi.SubItems(0).BackColor = ModColor.FColors.LblError.BackColor
                            modInvokeDelegates.ModInvokeListViewAddItem(ListView1, Lvi)
                            iAmScheduleTotalLines += 1

                            ' For a run over several calendar months, errors set bmCancelPBar
                            ' instead of showing a dialog; otherwise the user gets an OK dialog.
                            If iWasNumberOfCalendarMonthsToCalculate > 1 Then
                                bmCancelPBar = True
                            Else
                                strA = "One or more errors." & smFeed
                                strA &= "All bonds not accounted for." & smFeed
                                strA &= "    Please review message that will appear in the upper left white box." & smFeed
                                qsubOK(strA, "Errors detected")
                            End If
                        End If
                        ' Label1 is shown and brought to the front whenever at least one row was
                        ' counted.
                        Label1.Visible = True
                        Label1.BringToFront()
                        Label1.Refresh()

                    Else
                        ' Reached when rows were pasted but none was counted, for example when
                        ' every row failed the check or the RB9 filter dropped all of them.
                        sRTB2 &= "No bond records detected." & smFeed
                    End If


                    ' bErrorWithImport is set here but not cleared by this method.
                    If bThereWereErrors Then
                        bErrorWithImport = True
                    End If
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                    End If
                    If bmVALREREL53IsActive Then
                    End If

                End If

            Else
                ' Written when a cancel was pending before the row loop or was requested during
                ' it.
                sRTB2 &= "Process was canceled." & smFeed
            End If

        Else        ' alPastedArray.Count = 0
            ' With an empty paste, the calculation dates and column headers are left as they were.
            sRTB2 &= "No records were imported." & smFeed
        End If

        If Not bmMarketing Then
        End If
        ' The accumulated recap text is written to RTB2 in one call, after every path above.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
        ' Restores the date captured at the start, undoing the second pass's move to the period
        ' end so that later code sees the entered calculation date.
        sCalcDate = sWasCalculationDate
        ' Final progress update, one past the row count.
        qsubPBar(alPastedArray.Count + 1, 0, " ")
        ' Matches the BeginUpdate at the top of the method; ListView1 repaints after this and the
        ' explicit Refresh.
        modInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)

        ListView1.Refresh()

    End Sub         ' fill listview box with bonds

End Class           ' form VALREREL74
