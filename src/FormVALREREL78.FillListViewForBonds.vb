' Builds a bond listing and its recap from worksheet rows pasted into alPastedArray. Each row is
' validated, its values are added to ListView1, and the values are folded into running totals.
' Those totals then become group rows, a portfolio row, accrual and optional cash-basis recap
' rows, and a text report shown in RTB2. A first pass stores each bond's net interest in
' alPass1Interest, and a pass with bThisIsSecondPass set subtracts that stored amount to get the
' interest for the later segment. Shared state such as Group, sScheduleTotalLines, alReDoArray and
' the error counters is reset or extended here and left holding this run's results.
Partial Public Class FormVALREREL78
    Inherits MasterForm

    ''' <summary>
    ''' Walks alPastedArray row by row and calls pfunIsSamRecordOkayForBonds on each row, then reads
    ''' the accepted values from samRecord by fixed index. It expects ListView1 to have columns 0
    ''' through 14, because header text and subitems up to index 14 are written. Bond rows come
    ''' first in the list, then group totals, then the recap rows.
    ''' </summary>
    Private Sub psubFillListViewForBonds()
        Dim i As Integer
        Dim dFirstPassNetInterestSegment As Decimal
        Dim ItmX As ListViewItem
        ' Rows are indexed by lIndex: 1 for discount, 2 for premium, 3 for any other letter.
        ' Column 0 counts bonds, columns 1 to 6 sum the six displayed numeric subitems, 7 holds
        ' purchased interest, 8 net sale, 9 cash interest and 10 net cash basis.
        Dim dTotals(3, 10) As Double

        ' These three are only filled in cost-basis mode. dPurchaseTotal collects purchased
        ' interest after it is negated, so it is zero or negative.
        Dim dTotalDiscountAmortization As Double
        Dim dTotalPremiumAmortization As Double
        Dim dPurchaseTotal As Double

        ' During the row loop this holds the current record's samRecord(6) letter. In the recap
        ' loop it holds the letter chosen for each group row.
        Dim sPriorDpm As String
        ' iOkayRecordCount counts only rows that were fully listed. iWasAmErrors is a snapshot
        ' taken before each check, so a later rise in iAmImportErrorCount shows that the rejected
        ' row logged an error.
        Dim iOkayRecordCount As Integer
        Dim iWasAmErrors As Integer
        ' Holds the date that sCalcDate is put back to when the method ends.
        Dim sDateCopy As String
        ' These hold figures taken from dTotals after all rows are processed, and they feed the
        ' recap rows.
        Dim dDiscountPremiumNet As Double
        Dim dNetByExcludingPremiums As Double
        Dim dWeightedDiscount As Double

        ' The portfolio weighted rate is dWeightedRateFactor / l2Weighted, that is the sum of
        ' principal times rate over the sum of principal. Example: 1,000 at 3.0 and 3,000 at 5.0
        ' give 18,000 / 4,000 = 4.50000.
        Dim dWeightedRateFactor As Double

        Dim sWeightedRateRowHeader As String
        Dim sWeightedRateRowText As String

        Dim sRowHeader As String

        Dim dNetCb As Double
        Dim dCbSumAmount45 As Double

        Dim l2Weighted As Double
        ' l3Weighted pairs with SumPremium to give the weighted rate for premium ("P") records.
        Dim l3Weighted As Double
        Dim dSumPremiums As Double

        ' dDifference pairs with SumDiscount ("D" records), and dWeightedDiscount pairs with
        ' dDifferenceGain ("N" records). Each pair is a rate-weighted sum and a principal sum.
        Dim dDifference As Double
        Dim dDifferenceGain As Double
        Dim dCbSaleProceeds As Double
        Dim dEndingBookValue As Double

        Dim SumDiscount As Double
        Dim SumPremium As Double
        Dim sTempVal As String
        ' These record whether the year-specific cost-basis headers were found. They are used only
        ' to build the missing-column messages.
        Dim bPC47ColumnWhereAreYou As Boolean
        Dim bPC45ColumnWhereAreYou As Boolean

        Dim sTempDR As String
        Dim dPurInterestAmountRecord As Double
        ' Per-record working values for the cost-basis net calculation. They are reassigned for
        ' each bond.
        Dim dCBSumAmount45forbasis As Double
        Dim dCbSumAmount47forbasis As Double
        ' Declared without a value, so it starts at zero. It is summed only in the final report.
        Dim cPCount As Double

        ' Clears shared run flags and counters so the results of a previous run do not carry over.
        ibShortCountOkayToImport = 0
        Me.Cursor = Cursors.WaitCursor

        iExcludedRecordsCount = 0
        iTotalRecordsExcluded = 0

        'Determining fis vs straight-line amortization will be left to the user.
        bColumnFisIssueCosts = False

        ' ReDim clears every slot of Group, which is needed because the loop only adds to it.
        ' Indexes 1 to 14 are used.
        ReDim Group(14)
        'No performance differences using beginupdate

        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        bThereWereErrors = False

        ' A first argument of -1 together with the row count sets up the progress bar. Later calls
        ' pass the current row number.
        qsubPBar(-1, alPastedArray.Count, "Calculating " & alPastedArray.Count & " rows ....")

        ' Clears the report text, the serialized total lines and their count, because each is only
        ' appended to below.
        alGraph = New ArrayList
        sRTB2 = ""
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0

        Dim alFileInterestArray As New ArrayList

        bUseYield = False
        If smUSCchoice = "12" Then
        End If

        ' Resets the counters and the weighted-rate accumulators. Each of them is only added to
        ' inside the row loop.
        iOkayRecordCount = 0
        iAmImportErrorCount = 0
        sDateCopy = sCalcDate
        dDifference = 0
        l3Weighted = 0
        dWeightedDiscount = 0
        dWeightedRateFactor = 0
        SumDiscount = 0
        SumPremium = 0
        dDifferenceGain = 0
        l2Weighted = 0
        sWeightedRateRowHeader = ""
        sWeightedRateRowText = ""
        dGroupRecognitionDiscounts = 0
        dGroupRecognitionPremiums = 0

        dSumPremiums = 0
        dDiscountPremiumNet = 0
        dNetByExcludingPremiums = 0

        ' With nothing pasted, the whole calculation is skipped and the report says that no
        ' records were imported.
        If alPastedArray.Count > 0 Then

            ' sWasDate keeps the period start from the picker. sCalcDate and sParAmortizeThruDate
            ' may be moved to the end of the period in the second pass.
            sCalcDate = ChangeToMDY(Me.DP1.Value.ToShortDateString)
            sWasDate = sCalcDate
            ' ReDim clears amCF, and then slots 1 and 2 both get the calculation date.
            ReDim amCF(14)
            amCF(1) = sCalcDate
            amCF(2) = sCalcDate
            sParAmortizeThruDate = sCalcDate
            sDateCopy = sCalcDate
            ' The column 2 header, which holds recognition amounts, is labelled with the month and
            ' year of the calculation date.
            ListView1.Columns(2).Text = modfunGetAlphaMonthTickYear(sCalcDate)
            ' Only the first pass starts a new alPass1Interest. The second pass keeps it so that
            ' it can look up each bond's first-pass value.
            If Not bThisIsSecondPass Then
                alPass1Interest = New ArrayList
            Else
                Dim dt1 As Date

                ' The substrings assume an MM/DD/YYYY layout: "03/31/2024" becomes "03/15/2024".
                ' The 15th is a valid day in every month, and modAddTime then moves it by
                ' iSecondPeriodMonths - 1.
                dt1 = modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1)
                sCalcDate = ChangeDateToMDY(dt1)
                'These next steps setup the calculations for the selected full fiscal year calculation
                sParAmortizeThruDate = sCalcDate
                ' The header covers the start month to the end month and year plus a month count,
                ' for example "(3mos)". It replaces the single-month header only when more than
                ' one month is chosen.
                Dim sTemp As String = modFunGetAlphaMonth(sDateCopy) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
                sTemp = sTemp & "(" & iSecondPeriodMonths & "mos)"
                If iSecondPeriodMonths > 1 Then
                    ListView1.Columns(2).Text = sTemp
                End If
            End If
            ' A single space is not any of the record letters tested later.
            sPriorDpm = " "

            sSingleWorksheetName = ""

            sRTB2 = "Imported Rows count: " & Format(alPastedArray.Count, "#,##0") & smFeed

            ' Each entry is split on cmChar into a file part and a sheet part. The file name is
            ' printed only for the first entry unless bmOkayToImportMultipleFiles is set. An entry
            ' without a sheet part throws, and the Catch moves on to the next entry.
            If alExcelFileNamesAndSheets.Count > 0 Then
                For i = 0 To alExcelFileNamesAndSheets.Count - 1
                    Try
                        Dim a() As String = Split(alExcelFileNamesAndSheets(i), cmChar, -1, CompareMethod.Text)
                        If i = 0 Or bmOkayToImportMultipleFiles Then
                            sRTB2 = sRTB2 & "File:" & smFeed
                            sRTB2 = sRTB2 & a(0) & smFeed
                        End If
                        sRTB2 = sRTB2 & "     Sheet: " & a(1) & smFeed
                        sSingleWorksheetName = a(1)
                    Catch ex As Exception
                    End Try
                Next
            End If
            sRTB2 = sRTB2 & smFeed

            'Get OffsetRow
            Dim iOffsetRow As Integer = 1
            ' Text that is not a valid integer falls back to row 1.
            Try
                iOffsetRow = CInt(Me.TboxCopyRow.Text)
            Catch
                iOffsetRow = 1
            End Try

            'Determine if the first copy row is actually first row
            Dim iRowStart As Integer = 0  'first row

            ' A copy row of "1" means the paste began on the worksheet header row, so index 0 is
            ' skipped. Row numbers passed to the check are i + iOffsetRow. With a copy row of "5",
            ' index 0 is reported as row 5 and index 1 as row 6.
            If Trim(TboxCopyRow.Text) = "1" Then
                If alPastedArray.Count > 1 Then
                    iRowStart = 1
                    iOffsetRow = 1
                    ' The header row still gets a place in alReDoArray, with "0.00" in
                    ' alPass1Interest. This keeps both lists the same length, because the second
                    ' pass looks up alPass1Interest by alReDoArray's last position.
                    alReDoArray.Add(alPastedArray(0))
                    'if yes, skip the first row
                    alPass1Interest.Add("0.00")
                    ' The header row is still passed through the record check, with row number 0.
                    ' The result is kept in bFirstRowPastedOkay.
                    If pfunIsSamRecordOkayForBonds(0, alPastedArray(0), 0) Then
                        bFirstRowPastedOkay = True
                    Else
                        'first row excluded due to coding error
                    End If

                End If
            End If

            ' If column 5 of the first row starts with "ISS" or "ACQ" in any letter case, the file
            ' is treated as holding issue costs or acquisition costs. This changes the headers and
            ' recap titles later on. A value of three characters or fewer, or a missing column,
            ' leaves both flags False.
            Try
                bColumnFisIssueCosts = False
                bColumnFisAcquisitionCosts = False
                Dim aRowZero() As String = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                If UBound(aRowZero) > 4 AndAlso Len(aRowZero(5)) > 3 Then
                    If UCase(aRowZero(5).Substring(0, 3)) = "ISS" Then
                        bColumnFisIssueCosts = True
                    ElseIf UCase(aRowZero(5).Substring(0, 3)) = "ACQ" Then
                        bColumnFisAcquisitionCosts = True
                    End If
                End If
            Catch
            End Try

            ' Resets the column flags and cost-basis accumulators that the header scan and the row
            ' loop set.
            bField36GainOnSaleIsActive = False
            iField36GainOnSaleIsActive = 0
            dPurchaseTotal = 0
            dTotalDiscountAmortization = 0
            dTotalPremiumAmortization = 0
            dFileNetInterestYTD = 0
            bField47CashBasisBondWasSoldinaPriorYear = False
            iField47CashBasisBondWasSoldinaPriorYear = 0
            sColumnHeaderError = ""
            bPC45ColumnWhereAreYou = False
            bPC47ColumnWhereAreYou = False
            ' The header scan runs inside one Try. An exception leaves whatever flags were already
            ' set in place and skips the column 4 header update.
            Try
                ListView1.Columns(11).Text = ""
                ListView1.Columns(12).Text = ""
                ListView1.Columns(13).Text = ""
                ListView1.Columns(14).Text = ""
                bField47Active = False
                ifield47Column = 0
                bField45Active = False
                bField46Active = False
                ifield45Column = 0
                ifield46Column = 0

                ' Only columns 7 to 50 of the first row are searched, and the range is cut down to
                ' the last column present.
                Dim iStartColInt As Integer = 0
                Dim iStartColNbr As Integer = 7
                Dim iEndColNbr As Integer = 50
                'loop through row zero of the worksheet
                Dim asplit() As String = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                If UBound(asplit) < iEndColNbr Then iEndColNbr = UBound(asplit)
                bExcelColumnHeaderError = False
                If UBound(asplit) >= iRowStart Then
                    For iStartColInt = iStartColNbr To iEndColNbr
                        If Trim(asplit(iStartColInt)) = "" Then
                            'Skip
                        Else
                            ' Each Active flag makes only the first matching column count. The
                            ' plain PurchasedInterest header is used only outside cost-basis mode,
                            ' which has its own year-specific header.
                            If bField45Active = False AndAlso Not bmCostBasisAccounting AndAlso UCase(asplit(iStartColInt)) = "PURCHASEDINTEREST" Then
                                'Do not compare names
                                bField45Active = True
                                ListView1.Columns(11).Text = asplit(iStartColInt)
                                ifield45Column = iStartColInt
                            End If
                            ' A SaleProceeds column fills column 12, which is titled "NetSale"
                            ' whatever the worksheet header says.
                            If bField46Active = False AndAlso UCase(asplit(iStartColInt)) = "SALEPROCEEDS" Then
                                'Do not compare names
                                bField46Active = True
                                ListView1.Columns(12).Text = "NetSale"
                                ifield46Column = iStartColInt
                            End If
                            ' Only the position of a GainOnSale column is recorded here. It does
                            ' not affect any list column.
                            If bField36GainOnSaleIsActive = False Then
                                sTempDR = "GAINONSALE"
                                If UCase(asplit(iStartColInt)) = UCase(sTempDR) Then
                                    bField36GainOnSaleIsActive = True
                                    iField36GainOnSaleIsActive = iStartColInt
                                End If
                            End If
                            ' In cost-basis mode the headers must carry the year of sWasDate. For
                            ' "12/31/2024" the scan looks for PurchasedInterest2024 and
                            ' CashInterest2024, compared in upper case.
                            If bmCostBasisAccounting Then
                                '"Purchased Interest" and "Cash Interest" columns of the calculation year
                                ListView1.Columns(14).Text = "NetCashBasis"
                                If bField45Active = False Then
                                    sTempDR = "PurchasedInterest" & sWasDate.Substring(6, 4)
                                    If UCase(asplit(iStartColInt)) = UCase(sTempDR) Then
                                        bField45Active = True
                                        ListView1.Columns(11).Text = "PurchInterest" & sWasDate.Substring(6, 4)
                                        ifield45Column = iStartColInt
                                        bPC45ColumnWhereAreYou = True
                                    End If
                                End If
                                If bField47Active = False Then

                                    sTempDR = "CashInterest" & sWasDate.Substring(6, 4)
                                    If UCase(asplit(iStartColInt)) = UCase(sTempDR) Then
                                        bField47Active = True
                                        ListView1.Columns(13).Text = sTempDR
                                        ifield47Column = iStartColInt
                                        bPC47ColumnWhereAreYou = True
                                    End If
                                End If
                            End If
                        End If

                    Next iStartColInt
                End If
                ' Column 4 is retitled even when no special column was found.
                ListView1.Columns(4).Text = smBookValueOrCostBasis
            Catch
            End Try

            ' When a multi-month period ends in a different year than it starts, the year-specific
            ' purchased and cash interest columns are turned off. The report adds a matching
            ' warning later.
            If iSecondPeriodMonths > 1 Then
                If Not sWasDate.Substring(6, 4) = sParAmortizeThruDate.Substring(6, 4) Then

                    bField45Active = False
                    ifield45Column = 0
                    bPC45ColumnWhereAreYou = False

                    bField47Active = False
                    ifield47Column = 0
                    bPC47ColumnWhereAreYou = False
                End If
            End If

            ' Missing cost-basis headers are reported only when the calculation month is not after
            ' the smDate month. The messages are collected in sColumnHeaderError and printed in
            ' the closing report.
            If bmCostBasisAccounting AndAlso modDateYYMM(sWasDate) <= modDateYYMM(smDate) Then
                If bPC45ColumnWhereAreYou = False Then
                    sColumnHeaderError = sColumnHeaderError & cmRed & "     Unable to find column: PurchasedInterest" & sWasDate.Substring(6, 4) & smFeed
                End If
                If bPC47ColumnWhereAreYou = False Then
                    sColumnHeaderError = sColumnHeaderError & cmRed & "     Unable to find column: CashInterest" & sWasDate.Substring(6, 4) & smFeed
                End If
            End If
            If Not sColumnHeaderError = "" Then

            End If

            If Not bmCancelPBar Then

                ' In the second pass the graph arrays are sized to the number of months. Otherwise
                ' they are reset to a minimal size and accumulation is turned off.
                If bThisIsSecondPass Then
                    bmGraphAccumulateData = True
                    imGraphPeriodInMonths = iSecondPeriodMonths
                    ReDim imGraphMonthlyAmounts(imGraphPeriodInMonths)
                    ReDim smGraphRowDescriptions(imGraphPeriodInMonths)
                Else
                    bmGraphAccumulateData = False
                    imGraphPeriodInMonths = 0
                    ReDim imGraphMonthlyAmounts(1)
                    ReDim smGraphRowDescriptions(1)
                End If

                ' modLVStart is called before rows are added with modLVAdd. The rows are finished
                ' with modLVDone, or dropped with modLVKill when the run is canceled.
                Call modLVStart()

                ' The inner loop from 1 to 1 runs once per row. Any Exit For inside it leaves only
                ' the current row, and bStopProcessingSub tells the outer loop to stop as well.
                Dim bStopProcessingSub As Boolean = False
                Dim iOkayCount As Integer = 0
                For i = iRowStart To alPastedArray.Count - 1
                    For iOkayCount = 1 To 1
                        ' The progress bar updates on every 25th row, for example at i = 24, and a
                        ' cancel is only noticed at those points.
                        If (CInt(i) + 1) Mod 25 = 0 Then
                            Call qsubPBar(CInt(i) + 1, 0, " ")
                            If bmCancelPBar = True Then
                                Call modLVKill()
                                bStopProcessingSub = True
                                Exit For
                            End If
                        End If

                        iWasAmErrors = iAmImportErrorCount

                        ' A rejected row skips to the error branch. An accepted row is read from
                        ' samRecord for the rest of this block.
                        If pfunIsSamRecordOkayForBonds(CInt(i) + iOffsetRow, alPastedArray(i), CInt(i)) Then
                            ' Demo limit: with ibShortCount at 10, the eleventh accepted row stops
                            ' the import, so only 10 rows are listed.
                            If bShortFile AndAlso iOkayRecordCount + 1 > ibShortCount Then
                                sRTB2 = sRTB2 & cmRed & "Demo maximum count has been exceeded.  Only " & ibShortCount & " records were imported." & smFeed
                                bStopProcessingSub = True
                                bThereWereErrors = True
                                Exit For
                            End If

                            ' The row goes into alReDoArray before the RB9 exclusion check, so
                            ' alReDoArray and alPass1Interest stay aligned even for excluded rows.
                            alReDoArray.Add(alPastedArray(i))
                            ' The first pass stores samRecord(25) minus samRecord(24), or "0.00"
                            ' when either value does not convert.
                            If Not bThisIsSecondPass Then
                                Try
                                    alPass1Interest.Add(CDec(samRecord(25)) - CDec(samRecord(24)))
                                Catch
                                    alPass1Interest.Add("0.00")
                                End Try
                            Else
                                ' Example: if the first pass stored 300 and samRecord(25) is now
                                ' 1,000, samRecord(24) becomes "700.00". The last almRecords entry
                                ' is then rewritten from samRecord with modPack so that it holds
                                ' the new value.
                                Try
                                    dFirstPassNetInterestSegment = alPass1Interest(alReDoArray.Count - 1)
                                    'Cash Basis Interest = (Total) Interest - first pass difference
                                    dFirstPassNetInterestSegment = CDec(samRecord(25)) - dFirstPassNetInterestSegment
                                    samRecord(24) = Format(dFirstPassNetInterestSegment, "#,##0.00")
                                    almRecords(almRecords.Count - 1) = modPack()
                                Catch
                                    'this is there just for bad data issues.
                                End Try
                            End If

                            ' With RB9 checked, a bond whose samRecord(3) month is after the
                            ' amortize-thru month is excluded. Its alIDindex entry is removed and
                            ' it is counted in Group(1) and the exclusion counters. Exit For then
                            ' skips the listing and the maximum-count check for this row.
                            If RB9.Checked AndAlso modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                                Try
                                    alIDindex.RemoveAt(alIDindex.Count - 1)
                                    Group(1) += 1
                                    iExcludedRecordsCount += 1
                                    iTotalRecordsExcluded += 1
                                Catch
                                End Try
                                Exit For
                            End If

                            Try
                                ' Subitem layout: 0 label, 1 to 6 numeric columns, 7 and 8 dates,
                                ' 9 rate, 10 letter, 11 purchased interest, 12 net sale, 13 cash
                                ' interest, 14 net cash basis.
                                ItmX = New ListViewItem(samRecord(30))
                                Dim itmtoo = ItmX
                                itmtoo.SubItems.Add(samRecord(8))
                                ' Recognition is split by letter, with "P" as premium and every
                                ' other letter as discount. The recap later replaces both values
                                ' with the group totals.
                                If samRecord(6) = "P" Then
                                    dGroupRecognitionPremiums += samRecord(24)
                                Else
                                    dGroupRecognitionDiscounts += samRecord(24)
                                End If
                                itmtoo.SubItems.Add(samRecord(24))
                                itmtoo.SubItems.Add(samRecord(26))

                                itmtoo.SubItems.Add(samRecord(29))
                                itmtoo.SubItems.Add(samRecord(42))
                                ' The coupon interest column comes from dMyCouponInterest, not
                                ' from a samRecord field.
                                itmtoo.SubItems.Add(Format(dMyCouponInterest, "#,##0.00"))
                                itmtoo.SubItems.Add(ShowAnyDate(samRecord(3)))
                                itmtoo.SubItems.Add(ShowAnyDate(samRecord(22)))

                                itmtoo.SubItems.Add(samRecord(1))

                                ' lIndex stays 3 unless the letter is "D" (1) or "P" (2). It picks
                                ' the dTotals row for this bond.
                                Dim lIndex As Integer = 3
                                'full payout
                                Dim dFullNetInterestSegment As Double = samRecord(4)

                                'book value to amortize thru date
                                Dim dPreBookVal As Double = samRecord(5)

                                sPriorDpm = samRecord(6)
                                sTempDR = samRecord(6)
                                Select Case sTempDR
                                    Case "D"
                                        lIndex = 1
                                    Case "P"
                                        lIndex = 2
                                End Select

                                ' dNetCb is reset for each bond, so a row outside cost-basis mode
                                ' adds nothing from a previous bond.
                                dNetCb = 0

                                ' A nonzero samRecord(36) is kept as this bond's sale amount only
                                ' if the samRecord(31) date is blank or falls from the sWasDate
                                ' month through the sParAmortizeThruDate month. For a period of
                                ' Jan–Dec 2024, a sale dated Mar 2023 is blanked.
                                sTempVal = ""
                                If CDbl(samRecord(36)) <> 0 Then sTempVal = samRecord(36)
                                If Trim(sTempVal) <> "" AndAlso Trim(samRecord(31)) <> "" Then
                                    'in the bond account recognized thru date?
                                    If modDateYYMM(samRecord(31)) < modDateYYMM(sWasDate) Then
                                        sTempVal = ""
                                    ElseIf modDateYYMM(samRecord(31)) > modDateYYMM(sParAmortizeThruDate) Then
                                        sTempVal = ""
                                    End If
                                End If

                                Try
                                    ' Purchased interest and any kept sale amount are added to
                                    ' Group(11) and Group(12) for every bond that has a label. A
                                    ' value that does not convert skips both additions.
                                    If samRecord(30) <> "" Then
                                        Try
                                            Group(11) += CDbl(samRecord(45))

                                            If Trim(sTempVal) <> "" Then
                                                Try

                                                    Group(12) += CDbl(sTempVal)
                                                Catch
                                                End Try
                                            End If
                                        Catch
                                        End Try

                                        ' Labels ending in "*" and principal of zero or less stay
                                        ' out of every weighted rate. Because only positive
                                        ' principal is added, a positive rate-weighted sum always
                                        ' comes with a positive principal sum.
                                        If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" AndAlso CDbl(samRecord(42)) > 0 Then
                                            l2Weighted += CDbl(samRecord(42))
                                            dWeightedRateFactor += CDbl(samRecord(42)) * CDbl(samRecord(1))

                                            Group(9) += CDbl(samRecord(42))
                                            Group(10) += (CDbl(samRecord(42)) * CDbl(samRecord(1)))

                                            ' The per-letter pairs are filled according to the
                                            ' bond's own samRecord(6) letter, which may be "P",
                                            ' "D" or "N".
                                            Select Case sPriorDpm
                                                Case "P"
                                                    SumPremium += CDbl(samRecord(42))
                                                    l3Weighted += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                Case "D"
                                                    SumDiscount += CDbl(samRecord(42))
                                                    dDifference += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                Case "N"
                                                    dDifferenceGain += CDbl(samRecord(42))
                                                    dWeightedDiscount += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                            End Select
                                        End If
                                    End If
                                Catch
                                End Try


                                itmtoo.SubItems.Add(sPriorDpm) 'p or d 

                                ' When the purchased interest column is active, a zero value shows
                                ' as blank rather than 0.
                                If bField45Active Then
                                    If CDbl(samRecord(45)) = 0 Then itmtoo.SubItems.Add("") Else itmtoo.SubItems.Add(samRecord(45))
                                Else
                                    itmtoo.SubItems.Add("")
                                End If

                                If bField46Active Then
                                    itmtoo.SubItems.Add(sTempVal)
                                Else
                                    itmtoo.SubItems.Add("")
                                End If

                                ' Cost-basis mode fills columns 13 and 14. Otherwise both are
                                ' blank, so every bond row has the same number of subitems.
                                If bmCostBasisAccounting Then
                                    If CDbl(samRecord(47)) <> 0 Then
                                        itmtoo.SubItems.Add(samRecord(47))
                                    Else
                                        itmtoo.SubItems.Add("")
                                    End If

                                    Try

                                        ' Purchased interest counts as a reversal only when the
                                        ' bond also has cash interest in samRecord(47). Without
                                        ' cash interest it is zeroed.
                                        dCBSumAmount45forbasis = CDbl(samRecord(45))
                                        dPurInterestAmountRecord = 0
                                        If Trim(sTempVal) <> "" Then
                                            Try
                                                dPurInterestAmountRecord = CDbl(sTempVal)
                                            Catch
                                            End Try

                                        End If

                                        dCbSumAmount47forbasis = CDbl(samRecord(47))
                                        dFileNetInterestYTD += dCbSumAmount47forbasis
                                        If dCbSumAmount47forbasis = 0 Then dCBSumAmount45forbasis = 0

                                        ' Example: purchased interest 120 is taken out of
                                        ' Group(11), becomes -120 in dPurchaseTotal, and shows as
                                        ' "-120.00" in column 11.
                                        If dCBSumAmount45forbasis > 0 Then
                                            Group(11) -= dCBSumAmount45forbasis
                                            dCBSumAmount45forbasis = dCBSumAmount45forbasis * -1
                                            dPurchaseTotal += dCBSumAmount45forbasis
                                            itmtoo.SubItems(11).Text = Format(dCBSumAmount45forbasis, "#,##0.00")
                                        End If
                                        ' Example: cash 500, reversal -120, sale 0. A premium
                                        ' recognition of 30 gives 500 - 120 - 30 = 350. The same
                                        ' recognition as a discount gives 410.
                                        If lIndex = 2 Then
                                            'premium recognition is subtracted
                                            dNetCb = dCbSumAmount47forbasis + dCBSumAmount45forbasis + dPurInterestAmountRecord
                                            dNetCb = dNetCb - CDbl(itmtoo.SubItems(2).Text)
                                            dTotalPremiumAmortization += CDbl(itmtoo.SubItems(2).Text)
                                        Else
                                            'discount recognition is added
                                            dNetCb = dCbSumAmount47forbasis + dCBSumAmount45forbasis + dPurInterestAmountRecord
                                            dNetCb = dNetCb + CDbl(itmtoo.SubItems(2).Text)
                                            dTotalDiscountAmortization += CDbl(itmtoo.SubItems(2).Text)
                                        End If

                                        ' Cash interest and net cash basis are added to both the
                                        ' group row for this bond's letter and the shared Group
                                        ' totals.
                                        dTotals(lIndex, 9) += dCbSumAmount47forbasis
                                        dTotals(lIndex, 10) += dNetCb

                                        Group(13) += dCbSumAmount47forbasis
                                        Group(14) += dNetCb


                                    Catch
                                        ' If any cost-basis value fails to convert, column 14
                                        ' shows 0.00 and nothing is added to the totals.
                                        dNetCb = 0
                                    End Try
                                    itmtoo.SubItems.Add(Format(dNetCb, "#,##0.00"))
                                Else
                                    itmtoo.SubItems.Add("")
                                    itmtoo.SubItems.Add("")
                                End If


                                ' A negative recognition amount uses the "9" variant of
                                ' pfunLVBlue, and any other amount uses the "3" variant.
                                If CDbl(samRecord(24)) < 0 Then
                                    ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(itmtoo, 2, "9", False))
                                Else 'no pde
                                    ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(itmtoo, 2, "3", False))
                                End If


                                ' Group(1) counts listed bonds as well as the excluded ones
                                ' counted earlier.
                                dTotals(lIndex, 0) += 1
                                Group(1) += 1

                                ' Group is offset by one from the subitems: subitem 1 goes to
                                ' Group(2) and so on up to subitem 6 into Group(7). The subitem
                                ' text is converted to a number on each addition.
                                For iGroupingTotals As Integer = 1 To 6
                                    dTotals(lIndex, iGroupingTotals) += itmtoo.SubItems(iGroupingTotals + 0).Text
                                    Group(iGroupingTotals + 1) += itmtoo.SubItems(iGroupingTotals + 0).Text
                                Next

                                ' When the cash interest column is also active, a negative value
                                ' in column 11 counts as zero in column 7. A negative value there
                                ' is the reversal, which is already counted in dPurchaseTotal.
                                If bField45Active Then
                                    Try
                                        If Trim(itmtoo.SubItems(11).Text) <> "" Then
                                            dCbSumAmount45 = CDbl(itmtoo.SubItems(11).Text)
                                            If bField47Active = True And dCbSumAmount45 < 0 Then
                                                dCbSumAmount45 = 0
                                            End If
                                            dTotals(lIndex, 7) += dCbSumAmount45
                                        End If
                                    Catch
                                    End Try
                                End If
                                If bField46Active Then
                                    Try
                                        If Trim(itmtoo.SubItems(12).Text) <> "" Then
                                            dTotals(lIndex, 8) += itmtoo.SubItems(12).Text
                                        End If
                                    Catch
                                    End Try
                                End If
                                ' Reached only when the whole row was built without an exception.
                                iOkayRecordCount = iOkayRecordCount + 1

                            Catch exStop As Exception
                                exStop.ToString()
                            End Try
                        Else
                            ' A rejected row sets bThereWereErrors only if it raised
                            ' iAmImportErrorCount. A hundredth error stops the import.
                            If iWasAmErrors < iAmImportErrorCount Then
                                bThereWereErrors = True
                                If iAmImportErrorCount > 99 Then
                                    qsubImportErrorCountExceeded(99)
                                    sRTB2 = sRTB2 & cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                                    sRTB2 = sRTB2 & "Please fix problem and import again." & smFeed
                                    bStopProcessingSub = True
                                    Exit For
                                End If
                            End If
                        End If

                        ' The loop always stops at imMaxImport listed rows. The limit message
                        ' appears only when more rows than the limit were pasted.
                        If iOkayRecordCount >= imMaxImport Then
                            If alPastedArray.Count > imMaxImport Then
                                sRTB2 = sRTB2 & cmRed & "Maximum import count of " & imMaxImport & " records has been reached." & smFeed
                                bThereWereErrors = True
                            End If
                            bStopProcessingSub = True
                            Exit For
                        End If

                    Next

                    If bStopProcessingSub Then
                        Exit For
                    End If
                Next
                ' Called whether the loop finished or stopped early, unless the run was canceled,
                ' in which case modLVKill was already called.
                Call modLVDone(ListView1)

            End If
            If Not bmCancelPBar Then
                If iAmImportErrorCount <= 99 Then
                    ' Setting iAmImportErrorCount to zero after printing it means later checks of
                    ' this count inside this branch see zero.
                    If iAmImportErrorCount > 0 Then
                        sRTB2 = sRTB2 & smFeed
                        sRTB2 = sRTB2 & cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                        iAmImportErrorCount = 0
                        sRTB2 = sRTB2 & smFeed
                    End If

                    'Show recap
                    sRTB2 = sRTB2 & "Recap:" & smFeed

                    ' The per-bond recognition sums are dropped and replaced with the discount and
                    ' premium group totals, which the portfolio row uses.
                    dGroupRecognitionDiscounts = 0
                    dGroupRecognitionPremiums = 0

                    ' One pass per dTotals row. Group 1 takes its letter from the second character
                    ' of sPD, group 2 from the first, and group 3 is "N".
                    For i = 0 To 3
                        sRowHeader = "None"
                        sPriorDpm = "N"
                        Select Case i
                            Case 1
                                sRowHeader = "Total Discounts"
                                sPriorDpm = sPD.Substring(1, 1)
                                dGroupRecognitionDiscounts = dTotals(1, 2)
                            Case 2
                                sRowHeader = "Total Premiums"
                                sPriorDpm = sPD.Substring(0, 1)
                                dGroupRecognitionPremiums = dTotals(2, 2)
                            Case 3
                                sPriorDpm = "N"
                            Case 0
                                'acquired at par yearend recap
                        End Select

                        ' A group row is added only for a group that has at least one counted
                        ' bond.
                        If dTotals(i, 0) > 0 Then
                            Dim sCount As String = "Count: " & CStr(dTotals(i, 0))

                            ItmX = New ListViewItem(sRowHeader)

                            If i = 1 Or i = 2 Then
                                ItmX.BackColor = ModColor.ModColorST2
                            End If

                            sWeightedRateRowText = ""
                            sWeightedRateRowHeader = ""
                            ' The weighted rate for the row is chosen by the letter assigned
                            ' above. Each branch checks that its weighted sum is positive, which
                            ' also means its principal sum is positive.
                            Select Case sPriorDpm
                                Case "P"
                                    If SumPremium > 0 Then
                                        Try
                                            sWeightedRateRowText = Format(l3Weighted / SumPremium, "#0.00000")
                                            sWeightedRateRowHeader = "$Weighted:"
                                        Catch

                                        End Try
                                    End If
                                Case "D"
                                    If dDifference > 0 Then
                                        Try
                                            sWeightedRateRowText = Format(dDifference / SumDiscount, "#0.00000")
                                            sWeightedRateRowHeader = "$Weighted:"
                                        Catch

                                        End Try
                                    End If
                                Case "N"
                                    If dWeightedDiscount > 0 Then
                                        Try
                                            sWeightedRateRowText = Format(dWeightedDiscount / dDifferenceGain, "#0.00000")
                                            sWeightedRateRowHeader = "$Weighted:"
                                        Catch
                                        End Try
                                    End If
                            End Select

                            ' The group row follows the bond-row layout, except that column 7
                            ' holds the count text and columns 8 and 9 hold the weighted label and
                            ' rate.
                            With ItmX
                                .SubItems.Add(Format(dTotals(i, 1), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(i, 2), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(i, 3), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(i, 4), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(i, 5), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(i, 6), "#,##0.00"))
                                .SubItems.Add(sCount)
                                '===============================================================
                                .SubItems.Add(sWeightedRateRowHeader)
                                .SubItems.Add(sWeightedRateRowText)

                                .SubItems.Add(sPriorDpm)

                                If bField45Active Then
                                    .SubItems.Add(Format(dTotals(i, 7), "#,##0.00"))
                                Else
                                    .SubItems.Add("")
                                End If
                                If bField46Active Then
                                    .SubItems.Add(Format(dTotals(i, 8), "#,##0.00"))
                                Else
                                    .SubItems.Add("")
                                End If

                                If bField47Active Then
                                    .SubItems.Add(Format(dTotals(i, 9), "#,##0.00"))
                                Else
                                    .SubItems.Add("")
                                End If

                                If bmCostBasisAccounting Then
                                    .SubItems.Add(Format(dTotals(i, 10), "#,##0.00"))
                                Else
                                    .SubItems.Add("")
                                End If

                            End With
                            ' The discount and premium rows are coloured by the sign of their
                            ' recognition total, in the same way as bond rows.
                            If i = 1 Or i = 2 Then
                                If dTotals(i, 2) < 0 Then
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(ItmX, 2, "9", False))
                                Else 'no pde
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(ItmX, 2, "3", False))
                                End If
                            Else
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ItmX)
                            End If

                            ' Each total row is stored as its label followed by each subitem,
                            ' joined with cmChar, and rows are separated by smdot.
                            ' iAmScheduleTotalLines counts the rows.
                            If sScheduleTotalLines <> "" Then sScheduleTotalLines = sScheduleTotalLines & smdot
                            sScheduleTotalLines = sScheduleTotalLines & ItmX.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For iWhatSubItem As Integer = 1 To ItmX.SubItems.Count - 1
                                sScheduleTotalLines = sScheduleTotalLines & cmChar & ItmX.SubItems(iWhatSubItem).Text
                            Next

                            ' The text report lists the amount, recognition and principal for the
                            ' discount and premium groups, and only principal for other groups.
                            ' SubItems(7) is the count text.
                            If i = 1 Or i = 2 Then
                                sRTB2 = sRTB2 & sRowHeader & ": " & ItmX.SubItems(1).Text & smFeed
                                sRTB2 = sRTB2 & ListView1.Columns(2).Text & " recognition: " & ItmX.SubItems(2).Text & smFeed
                                sRTB2 = sRTB2 & sPrincipal & ": " & ItmX.SubItems(5).Text & smFeed
                                sRTB2 = sRTB2 & ItmX.SubItems(7).Text & smFeed
                            Else
                                sRTB2 = sRTB2 & sRowHeader & smFeed
                                sRTB2 = sRTB2 & sPrincipal & ": " & ItmX.SubItems(5).Text & smFeed
                                sRTB2 = sRTB2 & ItmX.SubItems(7).Text & smFeed
                            End If
                            sRTB2 = sRTB2 & "-------------------" & smFeed

                        End If
                    Next

                    ' The portfolio line and all recap rows below appear only when at least one
                    ' row was counted.
                    If dTotals(0, 0) + dTotals(1, 0) + dTotals(2, 0) + dTotals(3, 0) > 0 Then
                        ' Any failure while building the portfolio or recap rows ends the rest of
                        ' this block silently.
                        Try
                            sRowHeader = "Portfolio"
                            ' With RBPremiumIsMinus checked, the portfolio recognition becomes
                            ' discounts minus premiums, for example 1,200 - 300 = 900. Otherwise
                            ' it is the plain sum of all groups.
                            If RBPremiumIsMinus.Checked Then
                                sRowHeader = sRowHeader & ": Recognition is Net: Discounts minus Premiums"
                            End If
                            ' The same portfolio weighted rate as in the final report, blank
                            ' unless both sums are positive.
                            If dWeightedRateFactor > 0 And l2Weighted > 0 Then
                                sWeightedRateRowText = Format(dWeightedRateFactor / l2Weighted, "#0.00000")
                                sWeightedRateRowHeader = "$Weighted:"
                            Else
                                sWeightedRateRowHeader = ""
                                sWeightedRateRowText = ""
                            End If
                            'Total line    
                            Dim sCount As String = "Count: " & CStr(dTotals(0, 0) + dTotals(1, 0) + dTotals(2, 0) + dTotals(3, 0))
                            ItmX = New ListViewItem(sRowHeader)
                            With ItmX
                                .SubItems.Add(Format(dTotals(0, 1) + dTotals(1, 1) + dTotals(2, 1) + dTotals(3, 1), "#,##0.00"))

                                If RBPremiumIsMinus.Checked Then
                                    .SubItems.Add(Format(dGroupRecognitionDiscounts - dGroupRecognitionPremiums, "#,##0.00"))
                                Else
                                    .SubItems.Add(Format(dTotals(0, 2) + dTotals(1, 2) + dTotals(2, 2) + dTotals(3, 2), "#,##0.00"))
                                End If

                                .SubItems.Add(Format(dTotals(0, 3) + dTotals(1, 3) + dTotals(2, 3) + dTotals(3, 3), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(0, 4) + dTotals(1, 4) + dTotals(2, 4) + dTotals(3, 4), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(0, 5) + dTotals(1, 5) + dTotals(2, 5) + dTotals(3, 5), "#,##0.00"))
                                .SubItems.Add(Format(dTotals(0, 6) + dTotals(1, 6) + dTotals(2, 6) + dTotals(3, 6), "#,##0.00"))
                                .SubItems.Add(sCount)
                                .SubItems.Add(sWeightedRateRowHeader)
                                .SubItems.Add(sWeightedRateRowText)
                                ' "T" marks the portfolio row in the letter column.
                                .SubItems.Add("T")
                                If bField45Active Then
                                    .SubItems.Add(Format(dTotals(0, 7) + dTotals(1, 7) + dTotals(2, 7) + dTotals(3, 7), "#,##0.00"))
                                Else
                                    .SubItems.Add("")
                                End If
                                If bField46Active Then
                                    .SubItems.Add(Format(dTotals(0, 8) + dTotals(1, 8) + dTotals(2, 8) + dTotals(3, 8), "#,##0.00"))
                                Else
                                    .SubItems.Add("")
                                End If
                                If bField47Active Then

                                    .SubItems.Add(Format(dTotals(0, 9) + dTotals(1, 9) + dTotals(2, 9) + dTotals(3, 9), "#,##0.00"))
                                Else
                                    .SubItems.Add("")
                                End If
                                If bmCostBasisAccounting Then
                                    .SubItems.Add(Format(dTotals(0, 10) + dTotals(1, 10) + dTotals(2, 10) + dTotals(3, 10), "#,##0.00"))
                                Else
                                    .SubItems.Add("")
                                End If
                            End With

                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ItmX)

                            If sScheduleTotalLines <> "" Then sScheduleTotalLines = sScheduleTotalLines & smdot
                            sScheduleTotalLines = sScheduleTotalLines & ItmX.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For iWhatSubItem As Integer = 1 To ItmX.SubItems.Count - 1
                                sScheduleTotalLines = sScheduleTotalLines & cmChar & ItmX.SubItems(iWhatSubItem).Text
                            Next
                            ' These three figures feed the accrual recap: the discount group's
                            ' recognition, the premium group's recognition and the coupon interest
                            ' total.
                            dDiscountPremiumNet = dTotals(1, 2)
                            dSumPremiums = dTotals(2, 2)
                            dNetByExcludingPremiums = dTotals(1, 6) + dTotals(2, 6) + dTotals(3, 6)

                            ' The sale total that goes into both recaps.
                            dCbSaleProceeds = dTotals(1, 8) + dTotals(2, 8) + dTotals(3, 8)


                            '### Cash basis recap
                            If bmCostBasisAccounting Then
                                ' In the cash-basis recap, dEndingBookValue holds the total cash
                                ' interest from column 9.
                                dEndingBookValue = dTotals(1, 9) + dTotals(2, 9) + dTotals(3, 9)

                                ' The title "skip" leaves a row out. Row 9 has an empty title, so
                                ' it is added as a blank spacer row without background colour.
                                For iCBcheck As Integer = 1 To 9
                                    Dim sCBtitle As String = ""
                                    Dim sCBamt As String = ""
                                    Dim sCbForPeriod As String = ""
                                    Dim sCbCalc As String = ""
                                    Dim sCbCalcAmt As String = ""
                                    Select Case iCBcheck
                                        Case 1      'accrual and cash basis recap
                                            sCBtitle = "Cash Basis Recap for " & ListView1.Columns(2).Text
                                            sCBamt = ""
                                            ' A negative dPurchaseTotal means at least one
                                            ' reversal was taken. The period label then depends on
                                            ' whether the column 7 totals add up to zero.
                                            If dPurchaseTotal < 0 Then
                                                sCbForPeriod = "Receivable Amount only"
                                                If dTotals(1, 7) + dTotals(2, 7) + dTotals(3, 7) = 0 Then
                                                    sCbForPeriod = "Receivable = 0"
                                                End If
                                            ElseIf dTotals(1, 7) + dTotals(2, 7) + dTotals(3, 7) > 0 Then
                                                sCbForPeriod = "Receivable"
                                            End If
                                        Case 2
                                            If bmMarketing = False Then
                                                sCBtitle = "  Calculation period must tie to " & sWasDate.Substring(6, 4) & " CashInterest entered"
                                            Else
                                                sCBtitle = "skip"
                                            End If
                                            sCBamt = ""
                                        Case 3
                                            sCBtitle = "Cash Interest " & sWasDate.Substring(6, 4)
                                            sCBamt = Format(dEndingBookValue, "#,##0.00")
                                        Case 4
                                            sCBtitle = "Plus Discount recognition"
                                            sCBamt = Format(dTotalDiscountAmortization, "#,##0.00")

                                        Case 5
                                            sCBtitle = "Minus Premium recognition"
                                            sCBamt = Format(dTotalPremiumAmortization * -1, "#,##0.00")
                                            sCbCalc = "Net:  Disc-Prem="
                                            sCbCalcAmt = Format(dDiscountPremiumNet - dSumPremiums, "#,##0.00")
                                        Case 6
                                            If bField46Active Then
                                                sCBtitle = "Plus Net Sales"
                                                sCBamt = Format(dCbSaleProceeds, "#,##0.00")
                                            Else
                                                sCBtitle = "skip"
                                            End If
                                        Case 7
                                            sCBtitle = "Minus Purchased Interest Reversal"
                                            sCBamt = Format(dPurchaseTotal, "#,##0.00")
                                        Case 8
                                            sCBtitle = "Net Cash Basis for Period"
                                            ' Example: cash 500 + discount 40 - premium 30 + sales
                                            ' 0 + reversal -120 = 390.00.
                                            sCBamt = Format(dEndingBookValue + dTotalDiscountAmortization - dTotalPremiumAmortization + dCbSaleProceeds + dPurchaseTotal, "#,##0.00")

                                        Case 9
                                            sCBamt = ""
                                            sCbForPeriod = ""

                                    End Select


                                    If sCBtitle <> "skip" Then
                                        ItmX = New ListViewItem(sCBtitle)

                                        'these group total rows are different from any actual yearend totals
                                        ItmX.UseItemStyleForSubItems = False
                                        With ItmX
                                            .SubItems.Add("")
                                            .SubItems.Add(sCBamt)
                                            If Not sCBtitle = "" Then
                                                .SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
                                                .SubItems(1).BackColor = ModColor.FColors.LblControl.BackColor
                                                .SubItems(2).BackColor = ModColor.FColors.LblControl.BackColor
                                            End If
                                            .SubItems.Add(sCbCalc)
                                            .SubItems.Add(sCbCalcAmt)
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            ' sCbForPeriod ends up in subitem 11, which is the
                                            ' purchased interest column.
                                            .SubItems.Add(sCbForPeriod)
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                        End With
                                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ItmX)

                                        If sScheduleTotalLines <> "" Then sScheduleTotalLines = sScheduleTotalLines & smdot
                                        sScheduleTotalLines = sScheduleTotalLines & ItmX.SubItems(0).Text
                                        iAmScheduleTotalLines += 1
                                        For iWhatSubItem As Integer = 1 To ItmX.SubItems.Count - 1
                                            sScheduleTotalLines = sScheduleTotalLines & cmChar & ItmX.SubItems(iWhatSubItem).Text
                                        Next
                                    End If
                                Next

                            End If

                            ' Issue-cost and acquisition-cost files retitle the discount and
                            ' recognition columns once the recap rows are built.
                            If bDoingIssueCosts Or bColumnFisIssueCosts Then
                                ListView1.Columns(1).Text = "Cost/Discount"
                            End If
                            If bColumnFisAcquisitionCosts Then
                                ListView1.Columns(2).Text = "Cost/Premium"
                            End If


                            ' The accrual recap has six rows: a title, coupon interest, discount,
                            ' premium, sales and the net.
                            For iCBcheck As Integer = 1 To 6
                                Dim sCBtitle As String = ""
                                Dim sCBamt As String = ""
                                Dim sCbCalc As String = ""
                                Dim sCbCalcAmt As String = ""
                                Select Case iCBcheck
                                    Case 1
                                        sCBtitle = "Recap"
                                        If bmCostBasisAccounting Then
                                            sCBtitle = "Accrual basis Recap"
                                        End If
                                        sCBtitle = sCBtitle & " for " & ListView1.Columns(2).Text
                                        sCBamt = ""
                                    Case 2
                                        If bField46Active Then
                                            sCBtitle = "Earned (calculated) "
                                        Else
                                            sCBtitle = "Calculated "
                                        End If
                                        sCBtitle = sCBtitle & "coupon Interest"
                                        sCBamt = Format(dNetByExcludingPremiums, "#,##0.00")
                                    Case 3
                                        If bField46Active Then
                                            sCBtitle = "Plus "
                                        End If
                                        sCBtitle = sCBtitle & "Discount recognition"
                                        sCBamt = Format(dDiscountPremiumNet, "#,##0.00")

                                        If bDoingIssueCosts Or bColumnFisIssueCosts Then
                                            sCBtitle = "Discount (Issue Cost) amortization"
                                        End If
                                        ' For acquisition-cost files with no discount recognition,
                                        ' the discount row is left out.
                                        If bColumnFisAcquisitionCosts AndAlso dDiscountPremiumNet = 0 Then
                                            sCBtitle = "skip"
                                            sCBamt = ""
                                        End If

                                    Case 4
                                        If bField46Active Then
                                            sCBtitle = "Minus "
                                        End If
                                        sCBtitle = sCBtitle & "Premium recognition"
                                        If bColumnFisAcquisitionCosts Then
                                            sCBtitle = "Premium (Acquisition Cost) amortization"
                                        End If
                                        sCBamt = Format(dSumPremiums * -1, "#,##0.00")
                                        sCbCalc = "Net:  Disc-Prem="
                                        sCbCalcAmt = Format(dDiscountPremiumNet - dSumPremiums, "#,##0.00")
                                        ' AndAlso binds tighter than Or, so bDoingIssueCosts alone
                                        ' hides the premium row. bColumnFisIssueCosts hides it
                                        ' only when dSumPremiums is zero.
                                        If bDoingIssueCosts Or bColumnFisIssueCosts AndAlso dSumPremiums = 0 Then
                                            sCBtitle = "skip"
                                            sCBamt = ""
                                        End If
                                    Case 5
                                        If bField46Active Then
                                            sCBtitle = "Plus Net Sales"
                                            sCBamt = Format(dCbSaleProceeds, "#,##0.00")
                                        Else
                                            sCBtitle = "skip"
                                        End If
                                    Case 6

                                        sCBtitle = "NET for Period"

                                        ' Example: coupon interest 5,000 + discount 1,200 -
                                        ' premium 300 + sales 0 = 5,900.00. The same precedence
                                        ' rule decides when the title becomes "Total for Period".
                                        sCBamt = Format(dNetByExcludingPremiums + dDiscountPremiumNet - dSumPremiums + dCbSaleProceeds, "#,##0.00")
                                        If bDoingIssueCosts Or bColumnFisIssueCosts AndAlso dSumPremiums = 0 Then
                                            sCBtitle = "Total for Period"
                                        End If
                                        If bColumnFisAcquisitionCosts AndAlso dDiscountPremiumNet = 0 Then
                                            sCBtitle = "Total for Period"
                                        End If
                                End Select

                                If sCBtitle <> "skip" Then
                                    ItmX = New ListViewItem(sCBtitle)

                                    'these group total rows are different from any actual yearend totals
                                    ItmX.UseItemStyleForSubItems = False
                                    With ItmX
                                        ' Only the first three cells are shaded, which marks these
                                        ' rows apart from the group total rows.
                                        .SubItems(0).BackColor = ModColor.ModColorST3
                                        .SubItems.Add("")
                                        .SubItems(1).BackColor = ModColor.ModColorST3

                                        .SubItems.Add(sCBamt)
                                        .SubItems(2).BackColor = ModColor.ModColorST3

                                        .SubItems.Add(sCbCalc)
                                        .SubItems.Add(sCbCalcAmt)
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
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ItmX)

                                    If sScheduleTotalLines <> "" Then sScheduleTotalLines = sScheduleTotalLines & smdot
                                    sScheduleTotalLines = sScheduleTotalLines & ItmX.SubItems(0).Text
                                    iAmScheduleTotalLines += 1
                                    For iWhatSubItem As Integer = 1 To ItmX.SubItems.Count - 1
                                        sScheduleTotalLines = sScheduleTotalLines & cmChar & ItmX.SubItems(iWhatSubItem).Text
                                    Next

                                End If
                            Next
                        Catch
                        End Try
                    End If

                    ' The summary is written only when at least one bond was listed. Otherwise the
                    ' report says that no bond records were found.
                    If iOkayRecordCount > 0 Then
                        For i = 0 To 3
                            ' Principal is column 5 of dTotals, summed over all four rows.
                            cPCount = cPCount + dTotals(i, 5)
                        Next
                        sRTB2 = sRTB2 & "Total OK Count: " & iOkayRecordCount & smFeed

                        sRTB2 = sRTB2 & sPrincipal & ": " & Format(cPCount, "#,##0.00") & smFeed
                        If dWeightedRateFactor > 0 And l2Weighted > 0 Then
                            Try

                                sRTB2 = sRTB2 & "$Weighted Rate: " & Format(dWeightedRateFactor / l2Weighted, "#0.00000") & smFeed
                                sRTB2 = sRTB2 & "Matured records are not included in any $Weighted rate calculations." & smFeed
                            Catch
                            End Try
                        End If

                        If iSecondPeriodMonths > 1 Then
                            sRTB2 = sRTB2 & "Balances are ""as of"" ending month." & smFeed
                        End If

                        sRTB2 = sRTB2 & smFeed & "Double click any bond to view a premium, discount schedule." & smFeed
                        ' Uses modfunPlural to choose between singular and plural wording for the
                        ' count.
                        If bField47CashBasisBondWasSoldinaPriorYear Then
                            sRTB2 = sRTB2 & smFeed & "Note: " & iField47CashBasisBondWasSoldinaPriorYear & modfunPlural(iField47CashBasisBondWasSoldinaPriorYear, " bond was sold", " bonds were sold") & " prior to January 1st of the Calendar date year." & "  Any calculated NetSale has been set to zero (any worksheet CashInterest and PurchasedInterest has been included)." & smFeed
                        End If
                        If bmCostBasisAccounting Then
                            ' A single-month cost-basis run gets a warning unless smDate is in
                            ' month 1.
                            If iSecondPeriodMonths < 2 AndAlso CInt(smDate.Substring(0, 2)) <> 1 Then
                                sRTB2 = sRTB2 & smFeed & cmBold & cmRed & "Calculations and display cover a single month only." & smFeed
                            End If
                            ' The empty branches are the accepted cases. The tie-out warning
                            ' appears only when the smDate month differs from the month count, for
                            ' example smDate "06/30/2024" with 3 months chosen.
                            sTempVal = smDate.Substring(0, 2)   'the calendar thru date month
                            If CInt(sTempVal.Substring(0, 2)) = 1 And iSecondPeriodMonths < 2 Then
                            ElseIf sColumnHeaderError <> "" Then
                            ElseIf bmMarketing Then
                            ElseIf CInt(sTempVal.Substring(0, 2)) = iSecondPeriodMonths Then
                            Else
                                sRTB2 = sRTB2 & cmRed & "In order for worksheet CashInterest" & sWasDate.Substring(6, 4) & " of " &
                                Format(dFileNetInterestYTD, "#,##0.00") & " to coincide with premium and discount recognition, the Calendar date and Months to Calculate must match the same period through which CashInterest " &
                                "has been entered (such as selecting from the QuickDates dropdown)." & smFeed
                            End If
                            ' This matches the earlier step that turned off the purchased and cash
                            ' interest columns for a period that crosses into the next year.
                            If iSecondPeriodMonths > 1 Then
                                If Not sWasDate.Substring(6, 4) = sParAmortizeThruDate.Substring(6, 4) Then
                                    sRTB2 = sRTB2 & smFeed & cmBold & cmRed & "Warning:  Calculation period spans into next year." & smFeed
                                    sRTB2 = sRTB2 & "Any PurchasedInterest and CashInterest have been set to zero." & smFeed
                                End If
                            End If
                            ' The warning and the list of missing headers appear only when
                            ' sColumnHeaderError has text.
                            sTempDR = cmBold & cmRed & "Warning:  " & "NetCashBasis column may not accurately reflect the selected period.  Bond premium and discount schedules may be misleading"
                            If sColumnHeaderError <> "" Then
                                sRTB2 = sRTB2 & smFeed & sTempDR & " due to:" & smFeed
                                sRTB2 = sRTB2 & sColumnHeaderError
                                sRTB2 = sRTB2 & cmRed & "If this is your only worksheet, please select a Calendar date year corresponding with worksheet column YYYY row 1 headers." & smFeed
                                sRTB2 = sRTB2 & cmRed & "If you have multiple worksheets, please import a worksheet corresponding with the selected Calendar date year." & smFeed
                                sRTB2 = sRTB2 & smFeed
                            End If
                        End If
                        If bThereWereErrors And iAmImportErrorCount = 0 Then
                            sRTB2 = sRTB2 & cmBold & cmRed & "Errors:" & smFeed
                            sRTB2 = sRTB2 & cmBold & cmRed & "Please scroll up and review error(s)." & smFeed
                            sRTB2 = sRTB2 & cmBold & cmRed & "     Bonds with an error were excluded from the listing.  The file must be imported again to included these bonds in any calculations." & smFeed
                        End If

                        ' Any error adds a flagged row to the list and counts it in
                        ' iAmScheduleTotalLines, but the row is not serialized into
                        ' sScheduleTotalLines.
                        If bThereWereErrors Then
                            ItmX = New ListViewItem("Error(s):  All bonds not accounted for")
                            With ItmX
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
                                ItmX.UseItemStyleForSubItems = False
                                ItmX.SubItems(0).BackColor = ModColor.FColors.LblError.BackColor
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ItmX)
                            iAmScheduleTotalLines += 1

                            ' In a multi-month calendar run the cancel flag is set instead of
                            ' showing a dialog.
                            If iWasNumberOfCalendarMonthsToCalculate > 1 Then
                                bmCancelPBar = True
                            Else
                                Dim s As String = "One or more errors." & smFeed
                                s = s & "All bonds not accounted for." & smFeed
                                s = s & "    Please review message that will appear in the upper left white box." & smFeed
                                qsubOK(s, "Errors detected")
                            End If
                        End If
                        Label1.Visible = True
                        Me.Label1.BringToFront()
                        Me.Label1.Refresh()
                    Else
                        sRTB2 = sRTB2 & "No bond records detected in worksheet." & smFeed

                    End If
                    ' The shared import error flag is set whenever this run met an error.
                    If bThereWereErrors Then
                        bErrorWithImport = True
                    End If
                    If iAmImportErrorCount > 0 Then
                        sRTB2 = sRTB2 & cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                    End If

                    If bmVALREREL53IsActive Then
                    End If
                End If

            Else
                sRTB2 = sRTB2 & "Process was canceled." & smFeed
            End If
        Else
            sRTB2 = sRTB2 & "No records were imported." & smFeed
        End If

        ' The report text built in sRTB2 is written to RTB2 on every path, including canceled and
        ' empty runs.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
        ' sDateCopy was reassigned to the picker date, so this undoes the second-pass move of
        ' sCalcDate to the end of the period.
        sCalcDate = sDateCopy

        ' A position past the row count completes the progress bar.
        Call qsubPBar(1 + alPastedArray.Count, 0, " ")

        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ListView1.Refresh()

    End Sub
End Class
