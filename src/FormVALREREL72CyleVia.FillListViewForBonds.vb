' Turns the pasted bond rows in alPastedArray into a ListView1 schedule: one detail row per
' accepted bond, then total, portfolio and recap rows, while building the status text sRTB2 that
' is shown in RTB2 at the end. It resets the shared accumulators (Group, dGroupTotals,
' dGroupTotalExtensions and the coupon totals) and sets the calculation date from DP1. On a second
' pass it moves that date forward. It then sets mode flags from the header text of the first
' pasted row. Each row is checked by pfunIsSamRecordOkayForBonds, whose accepted values are read
' back from samRecord and added into the form-level totals and a local per-type table. That table
' then feeds the summary rows, which are also serialized into sScheduleTotalLines. List updates
' run between ModInvokeListViewBeginUpdate/EndUpdate and modLVStart/modLVDone, and sCalcDate is
' put back before the method returns.
Partial Public Class FormVALREREL72CyleVia
    Inherits MasterForm
    ''' <summary>
    ''' Builds the whole bond schedule in one call. It reads form-level inputs (alPastedArray, DP1,
    ''' TboxCopyRow, RB9, RBPremiumIsMinus, the pass flags) and writes form-level totals that other
    ''' code can read afterwards, so calling it again first resets them below.
    ''' </summary>
    Private Sub psubFillListViewForBonds()
        ' These locals start at zero, empty or Nothing on every call. The running sums further
        ' down (dColumnP, dColumnO, dfield8SumS, the par and Col8 buckets, dGroupColumnLsum) are
        ' only ever added to, so they depend on starting from zero here.
        Dim dpou As Double
        Dim di As Double
        Dim sMe As String
        Dim bNumericErrors As Boolean
        Dim lvi As ListViewItem
        Dim dMe3(,) As Double
        Dim alRW As ArrayList
        Dim dIC As Double
        Dim sRowcount As String
        Dim sCM As String
        Dim iMonthWeighted As Double
        Dim iDaysWeighted As Double
        Dim sDaysWeighted As String
        Dim sGroupTotal As String
        Dim iStale As Int16
        Dim iRowcount As Integer
        Dim iRWBondsBoughtInAPriorYear As Int16
        Dim iRWBondsSoldInAPriorYear As Int16
        Dim idpou As Int16
        Dim sTypeBalance As String
        Dim dGroupCount As Double
        Dim bSkipRecord As Boolean
        Dim sRecordSaleType As String
        Dim dApremiums As Double
        Dim dApremiumsCol8 As Double
        Dim dAdiscounts As Double
        Dim dAdiscountsCol8 As Double
        Dim dAtotal As Double
        Dim dAtotalCol8 As Double
        Dim dAorig As Double
        Dim dAnet As Double
        Dim dAccretion As Double
        Dim dAinst As Double
        Dim dBpremiums As Double
        Dim dBpremiumsCol8 As Double
        Dim dBdiscounts As Double
        Dim dBdiscountsCol8 As Double
        Dim dBtotal As Double
        Dim dBtotalCol8 As Double
        Dim dBorig As Double
        Dim dBnet As Double
        Dim dBaccretion As Double
        Dim dBinst As Double
        Dim dBpar As Double
        Dim dCpar As Double
        Dim dDpar As Double
        Dim dDpremiums As Double
        Dim dDpremiumsCol8 As Double
        Dim dDdiscounts As Double
        Dim dDdiscountsCol8 As Double
        Dim dDtotal As Double
        Dim dDtotalCol8 As Double
        Dim dDorig As Double
        Dim dDnet As Double
        Dim dDaccretion As Double
        Dim dDinst As Double
        Dim dCavgPrem As Double
        Dim dCavgDisc As Double
        Dim dPtgDiscountseries2 As Double
        Dim dPtgPremiumseries2 As Double
        Dim dPtgNetPremiumDiscountseries2 As Double
        Dim dInst As Double
        Dim bField45IDOK As Boolean
        Dim bField46IDOK As Boolean
        Dim sColumnKID As String
        Dim dOID As Double
        Dim sColumn As String
        Dim iColumn As Int16
        Dim dPeriodicAccretion As Double
        Dim dBalanceOID As Double
        Dim dTthisBalance As Double
        Dim sLine As String
        Dim iField As Integer
        Dim sTemp As String
        Dim iTempCount As Int16
        Dim iAlCount1 As Integer
        Dim sPreviousWorksheetName As String
        Dim sLINEfile As String
        Dim iLineCount As Integer
        Dim iFirstColonLocation As Integer
        Dim sStatus As String
        Dim sStampDateYYMM As String
        Dim sStampDateFirstDayLastMonthYYMM As String
        Dim sStampDateLastDayLastMonthYYMM As String
        Dim sStampYear As String
        Dim sYear As String
        Dim iMonth As Int16
        Dim iLeft As Integer
        Dim sRWdate As String
        Dim sRWyear As String
        Dim iCalcYear As Int16
        Dim iField1YearOpened As Int16
        Dim sField36Amount As String
        Dim dWasNetInterestYTD As Double
        Dim bBondDoesNotMatchRecap As Boolean
        Dim sColumnFisCalculated As String
        Dim dRecapPremiumAmortizationcolumnF As Double
        Dim dRecapDiscountAmortizationcolumnG As Double
        Dim dRecapNetCashBasis As Double
        Dim dRecapBeginBalance As Double
        Dim dRecapEndBalance As Double
        Dim iLinesPrinted As Integer
        Dim sOldCalcDate As String
        Dim sTypeFirst As String
        Dim dAiiPremiums As Double
        Dim dAiiDiscounts As Double
        Dim sTypeSecond As String
        Dim dAiiiL As Double
        Dim dAiiiPremiums As Double
        Dim dAiiiDiscounts As Double
        Dim dAivPremiums As Double
        Dim dAivDiscounts As Double
        Dim sColumnO As String
        Dim dColumnP As Double
        Dim dColumnO As Double
        Dim dColumnQ As Double
        Dim sPtgPremiums As String
        Dim sPtgDiscounts As String
        Dim sPtgNetPremiumDiscount As String
        Dim dfield8SumS As Double
        Dim dGroupUnamortDiscounts As Double
        Dim dGroupUnamortPremiums As Double
        Dim sIssueIDcolumn As String
        Dim sDisAccreteLine As String
        Dim sPreAmorLine As String
        Dim sParValue As String
        Dim bAllOkay As Boolean
        Dim iPass As Integer
        Dim sTypeRecord As String
        Dim iBeginBalanceTotalCount As Integer
        Dim sFourName As String
        Dim sAccountNum As String
        Dim dColumnL As Double
        Dim sEarnedColumn As String
        Dim iSaleBalanceCount As Integer
        Dim iLineNumberCount As Integer
        Dim sLineNumberCount As String
        Dim iAlreadySoldCount As Integer
        Dim dFinalAccretion As Double
        Dim dCurrentBegBalanceSingleBond As Double
        Dim iSingleBeginBalanceCount As Integer
        Dim dGroupDiscountPremium As Double
        Dim sSpacedPtgPremiums As String
        Dim sSpacedPtgDiscounts As String
        Dim sSpacedPtgNet As String
        Dim iExcluded1stCount As Integer
        Dim iExcluded2ndCount As Integer
        Dim iExcluded3rdCount As Integer
        Dim iSingleExcluded1stCount As Integer
        Dim iSingleExcluded2ndCount As Integer
        Dim iSingleExcluded3rdCount As Integer
        Dim dPeriodicAccretionForIssueCosts As Double
        Dim dCostBasisAccounting As Double
        Dim sParTotal As String
        Dim dPartotal As Double
        Dim iBeginCount As Integer
        Dim sErrorFile As String
        Dim sYieldPtg As String
        Dim dBalance As Double
        Dim dTempBalance As Double
        Dim dGroupColumnLsum As Double
        Dim dGcumulativeSum As Double
        Dim iEndCount As Integer
        Dim sTotal As String
        Dim sAccount As String
        Dim sTotal1 As String
        Dim sTotal2 As String
        Dim dPurchases As Double
        Dim dPurchasesForYTM As Double
        Dim dSales As Double
        Dim dSalesForYTM As Double
        Dim iCount As Integer
        Dim sColumnXdate As String
        Dim sSingleSortKey As String
        Dim sPrintedCategory As String
        Dim sIDnumber As String
        Dim sSpacedIDnumber As String
        Dim sYTM As String
        Dim bColumnIHeaderIsIssueCosts As Boolean
        Dim iRBdrop As Integer
        Dim sPrevious As String
        Dim iCornercount As Integer
        Dim iValues As Int16
        Dim s As String
        Dim [iF] As Integer
        Dim sSortField As String
        Dim sX As String
        Dim sXU As String
        Dim sXUfirst As String
        Dim iFirstCount As Integer
        Dim iSecondCount As Int16
        Dim iThirdCount As Int16
        Dim iShow As Int16
        Dim dPercent1 As Double
        Dim iPercent1 As Int16
        Dim dPercent2 As Double
        Dim iPercent2 As Int16
        Dim sDate As String
        Dim sMonth As String
        Dim sLastYear As String
        Dim sCalenderYear As String
        Dim iSecondaryPass As Integer
        Dim bFirstTimeThrough As Boolean
        Dim iFirstPass As Integer
        Dim sEC As String
        Dim iLastRow As Integer
        Dim iFirstRow As Integer
        Dim bField47Okay As Boolean
        Dim iFirstYear As Integer
        Dim bWasBondSaleInPriorYear As Boolean
        Dim bNewPass As Boolean
        Dim sHold As String
        Dim sJ As String
        Dim sK As String
        Dim sRecap As String
        Dim iRecapIndex As Integer
        Dim iBcfIndex As Integer
        Dim iAlCount As Integer
        Dim sPrevSortBy As String
        Dim dPercent As Double
        Dim bException As Boolean
        Dim iPrev As Int16
        Dim iWasNumber As Int16
        Dim sFirstLine As String
        Dim idot As Integer
        Dim bErrorStatus As Boolean
        Dim sStale As String
        Dim dRptTotalCost As Double
        Dim bBailOutNow As Boolean

        ' These form-level accumulators carry values between calls, so they are cleared before any
        ' row is added. dDollarWeightedRemainingTermInDays is divided by total par at the end to
        ' print the $WtdDays figure.
        dDollarWeightedRemainingTermInDays = 0
        dCouponInterestGroupTotals = 0
        dCouponInterestReportTotals = 0

        ' Issue-cost mode starts off and is switched on again only when the first row's column F
        ' header starts with ISS.
        bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = False
        bDoCouponAccruals = False

        ' Outside the business version, field-name slots 9 and 10, and their short forms, are
        ' relabelled as the two spreadsheet column U accounts.
        If bmVALREREL72BusinessVersion = False Then
            saFName(9) = "Spreadsheet column U, Account 1"
            saShortFName(9) = saFName(9)
            saFName(10) = "Spreadsheet column U, Account 2"
            saShortFName(10) = saFName(10)
        End If
        bIssueCostsAreGreaterThanZero = False
        ibShortCountOkayToImport = 0
        Me.Cursor = Cursors.WaitCursor

        ' ReDim without Preserve creates zeroed arrays. Group covers indices 0..14, dGroupTotals
        ' is recap index 0..3 by field 0..14, and dGroupTotalExtensions is recap index 0..3 by
        ' weighted sum 0..3.
        iExcludedRecordsCount = 0
        iTotalRecordsExcluded = 0
        bColumnFisIssueCosts = False
        ReDim Group(14)
        ReDim dGroupTotals(3, 14)
        ReDim dGroupTotalExtensions(3, 3)
        ' Pairs with ModInvokeListViewEndUpdate at the very end, so the list is not redrawn while
        ' rows are being added.
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)


        Dim sChoice As String = ModDocVALREREL.smUSCchoice
        sDaysWeighted = ""

        Dim bWasError As Boolean
        Dim sBess As String
        bThereWereErrors = False
        iFirstPass = 0
        ' The progress bar is started with the total row count. It is advanced every 25 rows
        ' inside the loop and given count + 1 when the method finishes.
        qsubPBar(-1, alPastedArray.Count, "Calculating " & CStr(alPastedArray.Count) & " rows ....")
        ModListView.alGraph = New ArrayList

        sRTB2 = ""
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0
        ' Per-type totals table. The first index is the bucket: 1 for type D, 2 for type P, 3 for
        ' anything else. Column 0 is the row count. Columns 1 to 6 are sums of detail subitems 2
        ' to 7, where column 2 is field 24 and column 6 is field 42, the par amount. Column 7 is
        ' column L, column 8 is subitem 13, column 9 is field 55 and column 10 is the cost-basis
        ' amount.
        Dim dBcf(3, 10) As Double
        Dim AccountInfo As New ArrayList
        bUseYield = False
        ' Yield mode is switched on only when the stored US choice is exactly "12".
        If smUSCchoice = "12" Then
            bUseYield = True
        End If
        iAmImportErrorCount = 0
        Dim iImportRowcount As Integer = 0
        ' Holds the calculation date so the second-pass shift below can be undone at the end. With
        ' no pasted rows, the original value is what gets restored.
        Dim holdsSCalcDate As String = sCalcDate
        dGroupRecognitionDiscounts = 0
        dGroupRecognitionPremiums = 0

        If alPastedArray.Count > 0 Then

            ' The period start comes from the DP1 picker in MM/DD/YYYY form. sWasDate keeps that
            ' start even after a second pass moves sCalcDate to the end of the period.
            sCalcDate = moddata.ChangeToMDY(DP1.Value.ToShortDateString)
            sWasDate = sCalcDate
            ReDim amCF(14)
            amCF(1) = sCalcDate
            amCF(2) = sCalcDate
            sParAmortizeThruDate = sCalcDate
            ' The saved copy is refreshed with the DP1 date. The restore at the end therefore
            ' returns sCalcDate to the period start, not to whatever it held on entry.
            holdsSCalcDate = sCalcDate
            ListView1.Columns(3).Text = "D=(G*L)" & modfunGetAlphaMonthTickYear(sCalcDate)

            ' A first pass starts a fresh list of per-row interest amounts. A second pass keeps
            ' that list and moves the calculation date forward instead.
            If bThisIsSecondPass = False Then
                alPass1Interest = New ArrayList
            Else
                Dim dt As DateTime
                ' For an MM/DD/YYYY date, Substring(0, 3) keeps "MM/" and Substring(5) keeps
                ' "/YYYY", so MM/31/YYYY becomes MM/15/YYYY. modAddTime is then applied to that
                ' with iSecondPeriodMonths - 1.
                dt = modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1)
                sCalcDate = moddata.ChangeDateToMDY(dt)
                sParAmortizeThruDate = sCalcDate
                ' The header suffix is the start month name, a hyphen, the end month text and
                ' "(nmos)". It replaces the column 3 header only for periods longer than one
                ' month, so a one-month second pass keeps the single-month header set above.
                sJ = modFunGetAlphaMonth(holdsSCalcDate) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
                sJ = sJ & "(" & CStr(iSecondPeriodMonths) & "mos)"
                If iSecondPeriodMonths > 1 Then
                    ListView1.Columns(3).Text = "D=(G*L)" & sJ
                End If

            End If

            sStatus = " "
            sSingleWorksheetName = ""

            ' The imported-row count line is left out of the status text in marketing mode.
            If bmMarketing = False Then
                sRTB2 = "Imported Rows count: " & Format(alPastedArray.Count, "#,##0") & smFeed
            Else
                sRTB2 = ""
            End If

            'issue; if several files were used then + 100, the multiple file count will be incorrect, as well as if the workbook had several 
            'sheets, only the last one will show.
            If alExcelFileNamesAndSheets.Count > 0 Then
                ' Each entry holds a path and a sheet name joined by cmChar. The File lines are
                ' written for the first entry, or for every entry when multiple files are allowed.
                ' The sheet line is written for every entry, so sSingleWorksheetName ends up
                ' holding the last sheet. An entry without a separator fails at sSplit(1), which
                ' the empty Catch skips.
                For i As Integer = 0 To alExcelFileNamesAndSheets.Count - 1
                    Try
                        Dim sSplit() As String = Split(alExcelFileNamesAndSheets(i), cmChar, -1, CompareMethod.Text)
                        If i = 0 Or bmOkayToImportMultipleFiles = True Then
                            sRTB2 &= "File:" & smFeed
                            If bmMarketing = False Then
                                sRTB2 &= sSplit(0) & smFeed
                            Else
                                ' In marketing mode only the text after the last backslash is
                                ' shown, so the folder path stays out of the status box.
                                Dim splitArray() As String = Split(sSplit(0), "\", -1, CompareMethod.Text)
                                sRTB2 &= splitArray(UBound(splitArray)) & smFeed
                            End If
                        End If
                        sRTB2 &= "     Sheet: " & sSplit(1) & smFeed
                        sSingleWorksheetName = sSplit(1)
                    Catch ex As Exception
                    End Try
                Next
            End If
            sRTB2 &= smFeed
            iFirstPass = 1
            Try
                ' The copy-row box supplies the number added to each row index when rows are
                ' reported for checking. Text that CInt cannot convert falls back to 1.
                iFirstPass = CInt(Me.TboxCopyRow.Text)
            Catch
                iFirstPass = 1
            End Try

            iSecondaryPass = 0
            ' When the box holds exactly "1" and there are at least two rows, row 0 is handled
            ' here on its own. It is queued in alReDoArray with "0.00" interest and checked with
            ' row number 0, and the main loop starts at index 1.
            If Trim(Me.TboxCopyRow.Text) = "1" Then
                If alPastedArray.Count > 1 Then
                    iSecondaryPass = 1
                    iFirstPass = 1
                    alReDoArray.Add(alPastedArray(0))
                    alPass1Interest.Add("0.00")
                    If pfunIsSamRecordOkayForBonds(0, alPastedArray(0), 0) = True Then
                        bFirstRowPastedOkay = True
                        almRecords = New ArrayList
                    End If
                End If
            End If

            Try
                bColumnFisIssueCosts = False
                bColumnFisAcquisitionCosts = False
                ' Mode detection reads the header text of the first pasted row. Field 5 (column F)
                ' must be longer than 3 characters, so a bare "ISS" or "ACQ" does not match.
                ' "ISS..." selects issue-cost mode and "ACQ..." selects acquisition-cost mode.
                Dim ssplitA() As String = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                If UBound(ssplitA) > 4 Then
                    If Len(ssplitA(5)) > 3 Then
                        If UCase(ssplitA(5).Substring(0, 3)) = "ISS" Then
                            bColumnFisIssueCosts = True
                            bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = True
                        ElseIf UCase(ssplitA(5).Substring(0, 3)) = "ACQ" Then
                            bColumnFisAcquisitionCosts = True
                        End If
                    End If
                End If

                '----------------------
                bDoCouponAccruals = False
                'if this is valrerel 53 and column u=coupon accruals
                If bmVALREREL53IsActive = True Then
                    ' The coupon-accrual switch needs VALREREL53 to be active, at least 20 fields,
                    ' and field 17 starting with "COUPON". The Len > 5 test guarantees the
                    ' six-character Substring is in range.
                    If UBound(ssplitA) >= 19 Then
                        If Len(ssplitA(17)) > 5 Then
                            If UCase(ssplitA(17).Substring(0, 6)) = "COUPON" Then
                                bDoCouponAccruals = True
                            End If
                        End If
                    End If
                End If


                '----------------------
            Catch
            End Try
            ' Field 15 decides two things. A header of four or more characters starting with
            ' "COST" marks that column as issue costs. A blank field 15, or a row with 15 or fewer
            ' fields, clears sIssueIDcolumn. A non-blank header of 1 to 3 characters leaves
            ' "InUse".
            sIssueIDcolumn = "InUse"
            bOIDcolumnisIssueCosts = False
            Try
                Dim ss1() As String = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                If UBound(ss1) > 14 Then
                    If Len(ss1(15)) > 3 Then
                        If UCase(ss1(15).Substring(0, 4)) = "COST" Then
                            'this id colum is not an OID...it is issue costs
                            bOIDcolumnisIssueCosts = True
                        End If
                    Else
                        If Trim(ss1(15)) = "" Then
                            sIssueIDcolumn = ""
                        End If
                    End If
                Else
                    sIssueIDcolumn = ""
                End If

            Catch ex As Exception

            End Try
            bField36GainOnSaleIsActive = False
            iField36GainOnSaleIsActive = 12
            dFileNetInterestYTD = 0
            bField47CashBasisBondWasSoldinaPriorYear = False
            iField47CashBasisBondWasSoldinaPriorYear = 0
            sColumnHeaderError = ""
            ' In issue-cost or acquisition-cost mode, fields 45, 46 and 47 are all switched off.
            ' In the other branch bOIDcolumnisIssueCosts is set back to False, so the COST
            ' detection above only carries forward when column F starts with ISS or ACQ. That
            ' branch then turns field 45 on at column 13, with field 46 mapped to column 14 but
            ' left inactive.
            Try
                If bColumnFisIssueCosts = True Or bColumnFisAcquisitionCosts = True Then
                    bField47Active = False
                    ifield47Column = 0
                    bField45Active = False
                    bField46Active = False
                    ifield45Column = 0
                    ifield46Column = 0
                Else
                    bOIDcolumnisIssueCosts = False
                    If bOIDcolumnisIssueCosts = True Then
                        Dim ss2() As String = Split(ListView1.Columns(3).Text, "(", -1, CompareMethod.Text)
                        If sIssueIDcolumn = "" Then
                        End If
                    Else
                        If sIssueIDcolumn = "" Then
                            'this is a short file...
                        End If

                    End If


                    bField47Active = False
                    ifield47Column = 0
                    bField45Active = True
                    bField46Active = False
                    ifield45Column = 13
                    ifield46Column = 14
                End If

                Dim iMaxColumnsChecked As Integer = 50
                Dim ss1() As String = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)

                If UBound(ss1) < iMaxColumnsChecked Then
                    iMaxColumnsChecked = UBound(ss1)
                End If

                bExcelColumnHeaderError = False
                For i As Integer = 0 To UBound(ss1)
                    Try
                    Catch
                    End Try

                Next

            Catch
            End Try
            ' For a multi-month period, characters 6 to 9 of the start and end dates (the
            ' four-digit years) are compared. If the period crosses a year boundary, for example a
            ' start in November with a three-month period, field 47 is switched off.
            If iSecondPeriodMonths > 1 Then
                sField36Amount = sWasDate.Substring(6, 4)
                sDaysWeighted = sParAmortizeThruDate.Substring(6, 4)
                If sField36Amount <> sDaysWeighted Then
                    bField47Active = False
                    ifield47Column = 0
                End If
            End If

            ' The graph arrays are sized by the number of months on a second pass and to a single
            ' slot otherwise. Accumulation stays off in both cases.
            If bmCancelPBar = False Then
                If bThisIsSecondPass = True Then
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
                ' modLVStart is paired with modLVDone after the loop, or with modLVKill when the
                ' user cancels part way through.
                modLVStart()
                bBailOutNow = False
                ' The inner For, which runs exactly once, lets each Exit For below drop just the
                ' current row. An accepted row that falls outside the RB9 date range is the case
                ' that relies on this. When the whole import must stop, bBailOutNow is set as
                ' well, and the outer loop checks it right after.
                For iRowcount = iSecondaryPass To alPastedArray.Count - 1
                    For iCornercount = 1 To 1
                        ' The progress bar and the cancel flag are checked on every 25th row.
                        ' iRowcount 24 reports row 25, iRowcount 49 reports row 50, and so on.
                        If (iRowcount + 1) Mod 25 = 0 Then
                            qsubPBar(iRowcount + 1, 0, " ")
                            If bmCancelPBar = True Then
                                modLVKill()
                                bBailOutNow = True
                                Exit For
                            End If
                        End If
                        ' Snapshot of the error count. Afterwards it shows whether a rejected row
                        ' logged a new error or was simply skipped without one.
                        Dim iErrorStart As Integer
                        iErrorStart = iAmImportErrorCount
                        ' The row number passed for checking is the index plus the copy-row
                        ' offset. Once the check passes, everything below reads this row's values
                        ' from samRecord.
                        If (pfunIsSamRecordOkayForBonds(iRowcount + iFirstPass, alPastedArray(iRowcount), iRowcount) = True) Then
                            ' In the short (demo) build, the row that would go past ibShortCount
                            ' stops the whole import, with a red message and the error flag set.
                            If bShortFile = True Then
                                If iImportRowcount + 1 > ibShortCount Then
                                    sRTB2 &= cmRed & "Demo maximum count has been exceeded.  Only " & CStr(ibShortCount) & " records were imported." & smFeed
                                    bBailOutNow = True
                                    bThereWereErrors = True
                                    Exit For
                                End If
                            End If
                            ' samRecord(6) is set to "D" just before the Select. This row is
                            ' therefore filed under recap index 1 here and, through iBcfIndex,
                            ' under bucket 1 of dBcf further down.
                            iRecapIndex = 0
                            samRecord(6) = "D"
                            Select Case samRecord(6)
                                Case "D"
                                    iRecapIndex = 1
                                Case "P"
                                    iRecapIndex = 2
                                Case Else
                                    'do nothing..valrerel 72 only...
                                    iRecapIndex = 3
                            End Select
                            ' The row is queued in alReDoArray before the RB9 date test, so rows
                            ' excluded by that test are still queued.
                            alReDoArray.Add(alPastedArray(iRowcount))
                            If bThisIsSecondPass = True Then
                            End If
                            ' With RB9 checked, a bond whose samRecord(3) date is later (by YYMM)
                            ' than the amortize-through date is left out. Its alIDindex entry is
                            ' removed, it is still counted in Group(1) and in the excluded
                            ' counters, and only the inner loop is exited.
                            If RB9.Checked Then
                                If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                                    Try
                                        alIDindex.RemoveAt(alIDindex.Count - 1)
                                        Group(1) += 1
                                        iExcludedRecordsCount += 1
                                        iTotalRecordsExcluded += 1
                                    Catch
                                    End Try
                                    Exit For
                                End If
                            End If


                            Try
                                ' The first column shows field 30. When field 59 is filled, field
                                ' 60 and the formatted field 59 date are added after it.
                                sSingleSortKey = samRecord(30)
                                If samRecord(59) <> "" Then
                                    sSingleSortKey &= " " & samRecord(60)
                                    sSingleSortKey &= " " & ShowAnyDate(samRecord(59))
                                End If
                                lvi = pfunLVNewWHITEFiller(sSingleSortKey)
                                'CALC ONE BOND AMT HERE
                                With lvi
                                    ' Balance is field 24 minus this bond's coupon interest. For
                                    ' example, 1,250.00 with 250.00 of coupon gives 1,000.00. When
                                    ' field 24 is zero, the balance is zero and field 24 is
                                    ' replaced by the coupon amount, so the next column shows the
                                    ' coupon figure.
                                    dTempBalance = CDbl(samRecord(24)) - dMyCouponInterest
                                    If CDbl(samRecord(24)) = 0 Then
                                        dTempBalance = 0
                                        samRecord(24) = Format(dMyCouponInterest, "#,##0.00")
                                    End If
                                    ' The coupon amount is added to both coupon totals before any
                                    ' later conversion in this row can fail. If a later CDbl
                                    ' throws, the Catch below skips the rest of the row, but these
                                    ' two additions stay.
                                    dCouponInterestGroupTotals += dMyCouponInterest
                                    dCouponInterestReportTotals += dMyCouponInterest
                                    ' Subitem order matters later. 1 is coupon, 2 is balance, 3 is
                                    ' field 24, 4 is 25, 5 is 26, 6 is 29, 7 is 42 (par), 8 is 66,
                                    ' 9 and 10 are the dates from fields 3 and 22, and 11 is field
                                    ' 1. The totals loop reads subitems 2 to 7 by position.
                                    .SubItems.Add(Format(dMyCouponInterest, "#,##0.00"))
                                    .SubItems.Add(Format(dTempBalance, "#,##0.00"))
                                    .SubItems.Add(samRecord(24))
                                    .SubItems.Add(samRecord(25))
                                    .SubItems.Add(samRecord(26))
                                    .SubItems.Add(samRecord(29))
                                    .SubItems.Add(samRecord(42))
                                    .SubItems.Add(samRecord(66))
                                    .SubItems.Add(ShowAnyDate(samRecord(3)))
                                    .SubItems.Add(ShowAnyDate(samRecord(22)))
                                    .SubItems.Add(samRecord(1))
                                    iBcfIndex = 3
                                    bWasError = False
                                    dGroupUnamortDiscounts = CDbl(samRecord(4))
                                    dGroupUnamortPremiums = CDbl(samRecord(5))
                                    sTypeRecord = samRecord(6)
                                    ' The bucket comes from the record type, with anything other
                                    ' than D or P falling into bucket 3.
                                    Select Case samRecord(6)
                                        Case "D"
                                            iBcfIndex = 1
                                        Case "P"
                                            iBcfIndex = 2
                                    End Select


                                    ' A nonzero field 36 is kept as the second amount. It is
                                    ' cleared again when the field 31 date falls before the period
                                    ' start or after the amortize-through date (compared by YYMM),
                                    ' so only events inside the period are added. A blank field 36
                                    ' makes CDbl throw, and that ends processing of this row.
                                    sTypeSecond = ""
                                    If CDbl(samRecord(36)) <> 0 Then
                                        sTypeSecond = samRecord(36)
                                    End If
                                    If Trim(sTypeSecond) <> "" Then

                                        If Trim(samRecord(31)) <> "" Then
                                            If modDateYYMM(samRecord(31)) < modDateYYMM(sWasDate) Then
                                                sTypeSecond = "" 'just matured or called before this period.
                                            Else
                                                If modDateYYMM(samRecord(31)) > modDateYYMM(sParAmortizeThruDate) Then
                                                    'called after this period
                                                    sTypeSecond = ""
                                                End If
                                            End If
                                        End If

                                    End If

                                    Try
                                        ' Only rows with a sort key add field 45, and the second
                                        ' amount when present, into Group(11)/(12) and
                                        ' dGroupTotals columns 11/12. A failure in either
                                        ' conversion is swallowed without affecting the rest.
                                        If samRecord(30) <> "" Then
                                            Try
                                                Group(11) += CDbl(samRecord(45))
                                                dGroupTotals(iRecapIndex, 11) += CDbl(samRecord(45))
                                                If Trim(sTypeSecond) <> "" Then
                                                    Try
                                                        Group(12) += CDbl(sTypeSecond)
                                                        dGroupTotals(iRecapIndex, 12) += CDbl(sTypeSecond)
                                                    Catch
                                                    End Try
                                                End If
                                            Catch
                                            End Try
                                            sX = samRecord(16)

                                            ' Keys ending in "*" are left out of the
                                            ' dollar-weighted sums. The rest, when par (field 42)
                                            ' is positive, add par × field 67, par × field 1 and
                                            ' par itself. These become averages later: par 100,000
                                            ' at 2.0 and 300,000 at 4.0 give (200,000 + 1,200,000)
                                            ' / 400,000 = 3.50000.
                                            If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
                                                If CDbl(samRecord(42)) > 0 Then
                                                    dGroupTotalExtensions(iRecapIndex, 1) += CDbl(samRecord(42)) * CDbl(samRecord(67))
                                                    dGroupTotalExtensions(iRecapIndex, 2) += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                    dGroupTotalExtensions(iRecapIndex, 3) += CDbl(samRecord(42))

                                                    dColumnP += CDbl(samRecord(42))
                                                    dColumnO += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                    dfield8SumS += CDbl(samRecord(42)) * CDbl(samRecord(67))
                                                    Group(9) += CDbl(samRecord(42))
                                                    Group(10) += CDbl(samRecord(42)) * CDbl(samRecord(1))

                                                    ' The same weighted sums are split by record type. P
                                                    ' goes to dBpar, dAtotalCol8 and dBdiscountsCol8. D
                                                    ' goes to dDpar, dApremiumsCol8 and dApremiums.
                                                    ' Anything else goes to dCpar, dAdiscountsCol8 and
                                                    ' dAdiscounts. The total row below divides each pair
                                                    ' by its own par.
                                                    Select Case sTypeRecord
                                                        Case "P"
                                                            dBpar += CDbl(samRecord(42))
                                                            dAtotalCol8 += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                            dBdiscountsCol8 += CDbl(samRecord(42)) * CDbl(samRecord(67))
                                                        Case "D"
                                                            dDpar += CDbl(samRecord(42))
                                                            dApremiumsCol8 += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                            dApremiums += CDbl(samRecord(42)) * CDbl(samRecord(67))
                                                        Case Else
                                                            dCpar += CDbl(samRecord(42))
                                                            dAdiscountsCol8 += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                            dAdiscounts += CDbl(samRecord(42)) * CDbl(samRecord(67))
                                                    End Select
                                                End If
                                            End If
                                        End If
                                    Catch
                                    End Try
                                    ' With field 15 not marked as issue costs, the periodic
                                    ' accretion takes field 45 when field 45 is active. Otherwise
                                    ' a filled field 53 with a positive field 54 raises the
                                    ' issue-costs-present flag.
                                    If bOIDcolumnisIssueCosts = False Then
                                        If bField45Active = True Then
                                            dPeriodicAccretion = CDbl(samRecord(45))
                                        End If
                                        If bField46Active = True Then
                                        End If
                                    Else
                                        If Trim(samRecord(53)) <> "" Then
                                            If CDbl(samRecord(54)) > 0 Then

                                                bIssueCostsAreGreaterThanZero = True
                                            End If
                                        End If
                                    End If

                                    'here modify the balance for this month with the book balance (or as calculated)
                                    If samRecord(53) <> "" Then
                                        dCostBasisAccounting = CDbl(samRecord(24)) - CDbl(samRecord(55))
                                        If bOIDcolumnisIssueCosts = False Then
                                            If samRecord(6) <> "D" Then
                                                dCostBasisAccounting = 0
                                            End If
                                        Else
                                            dCostBasisAccounting = dIssueCostBalance
                                        End If
                                        Select Case UCase(samRecord(6))
                                            Case "D"
                                                If bOIDcolumnisIssueCosts = True Then
                                                    'this is issue costs of amortized in the O/D column
                                                    dGroupTotals(1, 12) += CDbl(samRecord(54))
                                                End If
                                                dGroupTotals(1, 13) += CDbl(samRecord(55))
                                                dGroupTotals(1, 14) += dCostBasisAccounting
                                                dBcf(1, 9) += CDbl(samRecord(55))
                                                dBcf(1, 10) += dCostBasisAccounting
                                            Case "P"
                                                If bOIDcolumnisIssueCosts = True Then
                                                    'this is issue costs of amortized in the O/D column
                                                    dGroupTotals(2, 12) += CDbl(samRecord(54))
                                                End If
                                                dGroupTotals(2, 13) += CDbl(samRecord(55))
                                                dGroupTotals(2, 14) += dCostBasisAccounting
                                                dBcf(2, 9) += CDbl(samRecord(55))
                                                dBcf(2, 10) += dCostBasisAccounting
                                            Case Else
                                                If bOIDcolumnisIssueCosts = True Then
                                                    'this is issue costs of amortized in the O/D column
                                                    dGroupTotals(3, 12) += CDbl(samRecord(54))
                                                End If
                                                dGroupTotals(3, 13) += CDbl(samRecord(55))
                                                dGroupTotals(3, 14) += dCostBasisAccounting
                                                dBcf(3, 9) += CDbl(samRecord(55))
                                                dBcf(3, 10) += dCostBasisAccounting
                                        End Select


                                    End If


                                    ' A negative field 24 balance adds the row with style argument
                                    ' "9", and any other balance with "3".
                                    If CDbl(samRecord(24)) < 0 Then
                                        modLVAdd(ListView1, pfunLVBlue(lvi, 2, "9", False))
                                    Else
                                        modLVAdd(ListView1, pfunLVBlue(lvi, 2, "3", False))
                                    End If
                                    ' Each accepted row is counted three times: in its dBcf
                                    ' bucket, in Group(1) and in its recap row of dGroupTotals.
                                    dBcf(iBcfIndex, 0) += 1
                                    Group(1) += 1
                                    dGroupTotals(iRecapIndex, 0) += 1


                                    ' Columns 1 to 6 add subitems 2 to 7 into dBcf, Group(2..7)
                                    ' and dGroupTotals. Column 2 takes field 24 directly, which is
                                    ' the same value shown in subitem 3. Column 6 therefore ends
                                    ' up as total par, which the report later uses for Total Par
                                    ' and as the weight for $WtdDays.
                                    For [iF] = 1 To 6
                                        If [iF] = 2 Then
                                            dBcf(iBcfIndex, [iF]) += CDbl(samRecord(24))
                                            Group([iF] + 1) += CDbl(samRecord(24))
                                            dGroupTotals(iRecapIndex, [iF]) += CDbl(samRecord(24))
                                        Else
                                            'cumulate the recap totals
                                            dBcf(iBcfIndex, [iF]) += CDbl(lvi.SubItems([iF] + 1).Text)
                                            Group([iF] + 1) += CDbl(lvi.SubItems([iF] + 1).Text)
                                            dGroupTotals(iRecapIndex, [iF]) += CDbl(lvi.SubItems([iF] + 1).Text)
                                        End If
                                    Next
                                    ' Column L is read from subitem 12 into dBcf column 7. With
                                    ' field 47 active, a negative value counts as zero. A missing
                                    ' or unparsable cell is skipped by the Try.
                                    If bField45Active = True Then

                                        Try
                                            If Trim(lvi.SubItems(12).Text) <> "" Then
                                                dColumnL = CDbl(lvi.SubItems(12).Text)
                                                If bField47Active = True And dColumnL < 0 Then
                                                    dColumnL = 0
                                                End If
                                                dBcf(iBcfIndex, 7) += dColumnL
                                            End If
                                        Catch
                                        End Try
                                    End If
                                    If bField46Active = True Then
                                        Try
                                            If Trim(lvi.SubItems(13).Text) <> "" Then
                                                'added or subtraction may vary
                                                dBcf(iBcfIndex, 8) += CDbl(lvi.SubItems(13).Text)
                                            End If
                                        Catch
                                        End Try
                                    End If
                                    ' Only rows that got through every step above add to the
                                    ' accepted count, which drives the OK count and the
                                    ' maximum-import check.
                                    iImportRowcount += 1
                                End With
                            Catch ex As Exception

                                ex.ToString()
                            End Try
                        Else
                            'record did not pass de-bug checks
                            If iErrorStart < iAmImportErrorCount Then
                                bThereWereErrors = True
                                If iAmImportErrorCount > 99 Then
                                    qsubImportErrorCountExceeded(99)
                                    sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                                    sRTB2 &= "Please fix problem and import again." & smFeed

                                    bBailOutNow = True
                                    Exit For
                                End If
                            End If
                        End If
                        ' The maximum-import test runs after every row, rejected ones included. It
                        ' stops once imMaxImport rows have been accepted, and it adds a message
                        ' only when more rows were pasted than the limit.
                        If iImportRowcount >= imMaxImport Then
                            If alPastedArray.Count > imMaxImport Then
                                sRTB2 &= cmRed & "Maximum import count of " & CStr(ModCustomer.imMaxImport) & " records has been reached." & smFeed
                                bThereWereErrors = True
                            End If
                            bBailOutNow = True
                            Exit For
                        End If
                    Next 'one time through through icornercounts
                    If bBailOutNow = True Then Exit For
                Next
                modLVDone(ListView1)
            End If
            ' The summary is skipped on cancel. It is also skipped once more than 99 errors
            ' stopped the run, because the error count is still above 99 here.
            If bmCancelPBar = False Then
                If iAmImportErrorCount <= 99 Then
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= smFeed
                        sRTB2 &= cmRed & "Error rows count: " & CStr(iAmImportErrorCount) & smFeed
                        ' The error count is reported and then reset to zero. The "Errors:" block
                        ' further down relies on that reset, because it needs the error flag set
                        ' together with a zero count.
                        iAmImportErrorCount = 0
                        sRTB2 &= smFeed
                    End If
                    sRTB2 &= "Recap:" & smFeed
                    dGroupRecognitionDiscounts = 0
                    dGroupRecognitionPremiums = 0
                    ' Only bucket 3 is evaluated here. It produces a "Total at Par" line only when
                    ' that bucket has at least one counted row.
                    For [iF] = 3 To 3

                        sTypeBalance = "None"
                        sTypeRecord = "N"
                        Select Case [iF]
                            Case 1
                                sTypeBalance = "Total Discounts"
                                sTypeRecord = sPD.Substring(1, 1)
                                dGroupRecognitionDiscounts = dBcf(1, 2)
                            Case 2
                                sTypeBalance = "Total Premiums"
                                sTypeRecord = sPD.Substring(0, 1)
                                dGroupRecognitionPremiums = dBcf(2, 2)
                            Case 3

                                sTypeRecord = "Z"
                                sTypeBalance = "Total at Par"
                            Case 0
                        End Select

                        'count the records types of discounts or premiums
                        If dBcf([iF], 0) > 0 Then
                            sEC = ""
                            iValues = 0

                            dPtgDiscountseries2 = dBcf([iF], 2)

                            sYieldPtg = ""
                            sX = ""
                            sXU = ""

                            Dim dCumulative As Double
                            Select Case sTypeRecord
                                Case "P"
                                    If RBPremiumIsMinus.Checked Then
                                    End If
                                    If dAtotalCol8 <> 0 Then
                                        Try
                                            sYieldPtg = Format(dAtotalCol8 / dBpar, "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                    If dBdiscountsCol8 <> 0 Then
                                        Try
                                            sXU = Format(dBdiscountsCol8 / dBpar, "#0.00000")
                                        Catch
                                        End Try
                                    End If

                                Case "D"
                                    If dApremiumsCol8 <> 0 Then
                                        Try
                                            sYieldPtg = Format(dApremiumsCol8 / dDpar, "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                    If dApremiums <> 0 Then
                                        Try
                                            sXU = Format(dApremiums / dDpar, "#0.00000")
                                        Catch
                                        End Try
                                    End If

                                Case "Z"
                                    If dAdiscountsCol8 <> 0 Then
                                        Try
                                            sYieldPtg = Format(dAdiscountsCol8 / dCpar, "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                    If dAdiscounts <> 0 Then
                                        Try
                                            sXU = Format(dAdiscounts / dCpar, "#0.00000")
                                        Catch

                                        End Try
                                    End If
                            End Select
                            ' The label gets the bucket count and, when either rate was produced,
                            ' a note that the rates are dollar-weighted.
                            sTypeBalance &= "   Count: " & Format(dBcf([iF], 0), "#0")


                            If sXU <> "" Or sYieldPtg <> "" Then
                                sTypeBalance &= "   Rates are $Weighted"
                            End If

                            lvi = pfunLVNewWHITEFiller(sTypeBalance)

                            If [iF] = 1 Or [iF] = 2 Or [iF] = 3 Then
                                lvi.BackColor = ModColorST2
                            End If


                            ' The total row follows the detail column layout: rate, balance,
                            ' bracketed field-24 total, subitem sums 4 to 7, two blanks, then the
                            ' second rate.
                            With lvi
                                'col 4

                                .SubItems.Add(sXU)
                                .SubItems.Add(Format(dBcf([iF], 1), "#,##0.00"))
                                .SubItems.Add(modbrackets(dBcf([iF], 2)))
                                .SubItems.Add(Format(dBcf([iF], 3), "#,##0.00"))   'amortized
                                .SubItems.Add(Format(dBcf([iF], 4), "#,##0.00"))  'amortized
                                .SubItems.Add(Format(dBcf([iF], 5), "#,##0.00"))  'coupon income
                                .SubItems.Add(Format(dBcf([iF], 6), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(sYieldPtg)

                                If bField45Active = True Then


                                End If
                                If bField46Active = True Then

                                End If
                            End With

                            If [iF] = 1 Or [iF] = 2 Or [iF] = 3 Then
                                dRptTotalCost = dBcf([iF], 2)


                            End If

                            ' Schedule lines are joined with smdot. Within a line, subitem 0 is
                            ' followed by subitems 1 to 11, each preceded by cmChar.
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines &= smdot
                            End If
                            sScheduleTotalLines &= lvi.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For iFirstCount = 1 To 11
                                sScheduleTotalLines &= cmChar & lvi.SubItems(iFirstCount).Text
                            Next
                        End If

                    Next


                    '===============
                    iBeginCount = 0
                    ' Buckets with rows are counted, but the count is then set to 2. The portfolio
                    ' block below and its list insert at the iBeginCount > 1 test therefore both
                    ' run.
                    For [iF] = 0 To 3
                        If dBcf([iF], 0) > 0 Then
                            iBeginCount += 1
                        End If
                    Next
                    iBeginCount = 2


                    If iBeginCount >= 1 Then
                        Dim iActuall As Int16 = 1
                        Try
                            ' The portfolio count adds the row counts of all four buckets.
                            sAccount = "Portfolio   Count: " & Format(dBcf(0, 0) + dBcf(1, 0) + dBcf(2, 0) + dBcf(3, 0), "#0")
                            If RBPremiumIsMinus.Checked Then

                            End If
                            sX = ""
                            Try
                                ' Portfolio rates are weighted over every non-asterisk row with
                                ' positive par: field 1 is weighted by par, and field 67 weighted
                                ' by par is shown in the label as the compound rate. Either one is
                                ' blank when its sum or the par total is zero.
                                If dColumnO <> 0 And dColumnP <> 0 Then
                                    sYieldPtg = Format(dColumnO / dColumnP, "#0.00000")
                                Else
                                    sX = ""
                                    sYieldPtg = ""
                                End If

                                sXU = ""
                                If dfield8SumS <> 0 And dColumnP <> 0 Then
                                    sXU = Format(dfield8SumS / dColumnP, "#0.00000")
                                Else
                                    sX = ""
                                    sXU = ""
                                End If
                                sAccount &= "   $Weighted Compound Rate: " & sXU
                            Catch
                                sX = ""
                                sYieldPtg = ""
                                sXU = ""
                            End Try

                            lvi = pfunLVNewWHITEFiller(sAccount)
                            lvi.BackColor = ModColorST2

                            With lvi

                                ' The portfolio row uses the coupon report total, then adds each
                                ' column across buckets 0 to 3.
                                .SubItems.Add(Format(dCouponInterestReportTotals, "#,##0.00"))
                                .SubItems.Add(Format(dBcf(0, 1) + dBcf(1, 1) + dBcf(2, 1) + dBcf(3, 1), "#,##0.00"))
                                dRptTotalCost = dBcf(0, 2) + dBcf(1, 2) + dBcf(2, 2) + dBcf(3, 2)
                                If RBPremiumIsMinus.Checked Then

                                End If
                                .SubItems.Add(modbrackets(dRptTotalCost))
                                .SubItems.Add(Format(dBcf(0, 3) + dBcf(1, 3) + dBcf(2, 3) + dBcf(3, 3), "#,##0.00"))
                                .SubItems.Add(Format(dBcf(0, 4) + dBcf(1, 4) + dBcf(2, 4) + dBcf(3, 4), "#,##0.00"))
                                .SubItems.Add(Format(dBcf(0, 5) + dBcf(1, 5) + dBcf(2, 5) + dBcf(3, 5), "#,##0.00"))

                                .SubItems.Add(Format(dBcf(0, 6) + dBcf(1, 6) + dBcf(2, 6) + dBcf(3, 6), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")

                                Try
                                    'Col X for BM compare summary
                                    sStale = ""
                                    Dim dRptWeightedYield As Double = 0
                                    ' $WtdDays is the dollar-weighted term sum divided by total
                                    ' par: 36,500,000 / 100,000 gives 365. The "#,000" format pads
                                    ' to three digits, so 45 shows as "045". A negative term sum
                                    ' leaves the cell empty.
                                    dRptWeightedYield = dBcf(0, 6) + dBcf(1, 6) + dBcf(2, 6) + dBcf(3, 6)

                                    If dDollarWeightedRemainingTermInDays >= 0 Then
                                        If dDollarWeightedRemainingTermInDays > 0 And dRptWeightedYield > 0 Then
                                            sStale = "$WtdDays: " & Format(dDollarWeightedRemainingTermInDays / dRptWeightedYield, "#,000")
                                        Else
                                            sStale = "$WtdDays: 0"
                                        End If
                                    End If

                                Catch ex As Exception
                                End Try
                                .SubItems.Add(sStale)
                                .SubItems.Add(sYieldPtg)

                                If bField45Active = True Then
                                End If
                                If bField46Active = True Then
                                End If
                                If bField47Active = False Then

                                End If
                                If bmCostBasisAccounting = False Then

                                End If
                            End With

                            ' The portfolio row is added through the invoke helper and then
                            ' appended to the schedule string in the same cmChar/smdot layout.
                            If iBeginCount > 1 Then
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvi, 2, "3", False))

                                If sScheduleTotalLines <> "" Then
                                    sScheduleTotalLines &= smdot
                                End If
                                sScheduleTotalLines &= lvi.SubItems(0).Text
                                iAmScheduleTotalLines += 1
                                For [iF] = 1 To 11
                                    sScheduleTotalLines &= cmChar & lvi.SubItems([iF]).Text
                                Next
                            End If


                            ' Recap inputs come from the per-type table: discount from bucket 1
                            ' column 2, premium from bucket 2 column 2, and Q from column 6 of
                            ' buckets 1 to 3. The additional amount is column 8, or column 9
                            ' (field 55) when field 15 holds issue costs.
                            dRecapDiscountAmortizationcolumnG = dBcf(1, 2)
                            dRecapPremiumAmortizationcolumnF = dBcf(2, 2)

                            dColumnQ = dBcf(1, 6) + dBcf(2, 6) + dBcf(3, 6)
                            dInst = dBcf(1, 8) + dBcf(2, 8) + dBcf(3, 8)

                            If bOIDcolumnisIssueCosts = True Then
                                dInst = dBcf(1, 9) + dBcf(2, 9) + dBcf(3, 9)
                            End If

                            Dim iMe As Integer
                            iMe = 0

                            If bmCostBasisAccounting = True Then
                            End If
                            If bDoingIssueCosts = True Or bColumnFisIssueCosts = True Then
                            End If
                            If bColumnFisAcquisitionCosts = True Then

                            End If
                            ' Up to six recap rows are built: a title, Q, discount, premium, the
                            ' additional amount, and NET = Q + discount - premium + additional.
                            ' With Q 1,000, discount 200, premium 50 and additional 0, NET is
                            ' 1,150.00. A label of "skip" keeps a row out.
                            For iMe = 1 To 6
                                sSortField = ""
                                sTotal1 = ""
                                sTotal2 = ""
                                sJ = ""
                                Select Case iMe
                                    Case 1
                                        sSortField = "Recap"
                                        If bmCostBasisAccounting = True Then
                                            sSortField = "NET recap"
                                        End If
                                        sSortField &= " for " & ListView1.Columns(3).Text
                                        sTotal1 = ""
                                    Case 2
                                        If bField46Active = True And bOIDcolumnisIssueCosts = False Then
                                            sSortField = "Earned (calculated) "
                                        Else
                                            sSortField = "Calculated "
                                        End If
                                        sSortField &= "coupon Interest"
                                        sTotal1 = Format(dColumnQ, "#,##0.00")
                                    Case 3
                                        If bField46Active = True Then
                                            sSortField = "Plus "
                                        End If
                                        sSortField &= "Discount recognition"
                                        sTotal1 = Format(dRecapDiscountAmortizationcolumnG, "#,##0.00")
                                        If bDoingIssueCosts = True Or bColumnFisIssueCosts = True Then
                                            sSortField = "Discount [Issue Cost] amortization"
                                        End If

                                        If bColumnFisAcquisitionCosts = True Then
                                            If dRecapDiscountAmortizationcolumnG = 0 Then
                                                sSortField = "skip"
                                                sTotal1 = ""
                                            End If
                                        End If
                                    Case 4
                                        If bField46Active = True Then
                                            sSortField = "Minus "
                                        End If
                                        sSortField &= "Premium recognition"
                                        If bColumnFisAcquisitionCosts = True Then
                                            sSortField = "Premium [Acquisition Cost] amortization"
                                        End If
                                        ' The premium is negated before bracketing. Unless
                                        ' premiums are entered as minus or field 15 is issue
                                        ' costs, a "Disc-Prem" net is also shown in the next two
                                        ' cells.
                                        sTotal1 = modbrackets(dRecapPremiumAmortizationcolumnF * -1)

                                        If RBPremiumIsMinus.Checked = False AndAlso bOIDcolumnisIssueCosts = False Then
                                            sTotal2 = "Net:  Disc-Prem="


                                            sJ = modbrackets(dRecapDiscountAmortizationcolumnG - dRecapPremiumAmortizationcolumnF)
                                        End If

                                        If bDoingIssueCosts = True Or bColumnFisIssueCosts = True Then
                                            If dRecapPremiumAmortizationcolumnF = 0 Then
                                                sSortField = "skip"
                                                sTotal1 = ""
                                            End If
                                        End If
                                    Case 5
                                        If bField46Active = True Then
                                            If bOIDcolumnisIssueCosts = False Then
                                                sSortField = "Plus Net Sales"
                                                sTotal1 = Format(dInst, "#,##0.00")
                                            Else
                                                sSortField = "Plus Issue Costs"
                                                sTotal1 = Format(dInst, "#,##0.00")
                                            End If
                                        Else
                                            ' The additional-amount row appears only when field 46
                                            ' is active. Its label changes to issue costs when
                                            ' field 15 holds them.
                                            sSortField = "skip"
                                        End If
                                    Case 6
                                        sSortField = "NET for Period"
                                        sTotal1 = Format(dColumnQ + dRecapDiscountAmortizationcolumnG - dRecapPremiumAmortizationcolumnF + dInst, "#,##0.00")
                                        If bDoingIssueCosts = True Or bColumnFisIssueCosts = True Then
                                            If dRecapPremiumAmortizationcolumnF = 0 Then
                                                sSortField = "Total for Period"
                                            End If
                                        End If

                                        If bColumnFisAcquisitionCosts = True Then
                                            If dRecapDiscountAmortizationcolumnG = 0 Then
                                                sSortField = "Total for Period"
                                            End If
                                        End If
                                End Select

                                ' Each recap row puts its amount in subitem 3 and highlights
                                ' subitems 0 to 3. Every subitem it has is then serialized into
                                ' the schedule string.
                                If sSortField <> "skip" Then
                                    lvi = pfunLVNewWHITEFiller(sSortField)
                                    lvi.UseItemStyleForSubItems = False
                                    With lvi
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(sTotal1)
                                        If sSortField <> "" Then
                                            .SubItems(0).BackColor = ModColorST3
                                            .SubItems(1).BackColor = ModColorST3
                                            .SubItems(2).BackColor = ModColorST3
                                            .SubItems(3).BackColor = ModColorST3
                                        End If
                                        .SubItems.Add(sTotal2)
                                        .SubItems.Add(sJ)
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                    If sScheduleTotalLines <> "" Then
                                        sScheduleTotalLines &= smdot
                                    End If
                                    sScheduleTotalLines &= lvi.SubItems(0).Text
                                    iAmScheduleTotalLines += 1

                                    For iFirstCount = 1 To lvi.SubItems.Count - 1
                                        sScheduleTotalLines &= cmChar & lvi.SubItems(iFirstCount).Text
                                    Next

                                End If
                            Next 'this is for the total $$$ at end
                        Catch
                        End Try
                    End If

                    ' Total Par adds column 6 (field 42) of all buckets. A run with no accepted
                    ' rows prints a no-records line instead.
                    If iImportRowcount > 0 Then
                        'here check for balance #'s...
                        For [iF] = 0 To 3
                            dGroupColumnLsum += dBcf([iF], 6)
                        Next
                        sRTB2 &= "Total OK Count: " & CStr(iImportRowcount) & smFeed

                        sRTB2 &= "Total Par (Face Value): " & Format(dGroupColumnLsum, "#,##0.00") & smFeed

                        If dColumnP > 0 Then
                            Try
                            Catch
                            End Try
                        End If

                        If iMatured > 0 Or iMaturedEarly > 0 Then

                        End If
                        If iSecondPeriodMonths > 1 Then
                            sRTB2 &= "Balances are ""as of"" ending month." & smFeed
                        End If
                        If bField47CashBasisBondWasSoldinaPriorYear = True Then

                        End If

                        ' The scroll-up error notice is shown when errors occurred and the error
                        ' count was reset or never rose, meaning errors such as the demo or import
                        ' limit.
                        If bThereWereErrors = True And iAmImportErrorCount = 0 Then
                            sRTB2 &= cmBold & cmRed & "Errors:" & smFeed
                            sRTB2 &= cmBold & cmRed & "Please scroll up and review error(s)." & smFeed
                            sRTB2 &= cmBold & cmRed & "     Bonds with an error were excluded from the listing.  The file must be imported again to included these bonds in any calculations." & smFeed
                        End If

                        ' An error row closes the listing and is serialized too. For a run of more
                        ' than one calendar month, the cancel flag is raised instead of showing a
                        ' dialog.
                        If bThereWereErrors = True Then
                            lvi = pfunLVNewWHITEFiller("Error(s):  All bonds not accounted for")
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


                            End With

                            lvi.UseItemStyleForSubItems = False
                            lvi.SubItems(0).BackColor = ModColor.FColors.LblError.BackColor
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                            sScheduleTotalLines &= lvi.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For iFirstCount = 1 To lvi.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & lvi.SubItems(iFirstCount).Text
                            Next
                            If iWasNumberOfCalendarMonthsToCalculate > 1 Then
                                bmCancelPBar = True
                            Else
                                sStale = "One or more errors." & smFeed
                                sStale &= "All bonds not accounted for." & smFeed
                                sStale &= "    Please review message that will appear in the upper left white box." & smFeed
                                qsubOK(sStale, "Errors detected")

                            End If
                        Else
                            ' When there were no errors, a reconciliation hint row is added and
                            ' counted in iAmScheduleTotalLines, but its text is not appended to
                            ' sScheduleTotalLines.
                            lvi = pfunLVNewWHITEFiller("For a complete analysis, run the Reconciliation Report")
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


                            End With

                            lvi.UseItemStyleForSubItems = False
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            iAmScheduleTotalLines += 1
                        End If


                        Label1.Visible = True

                        ' Label1 is made visible in every mode, but it is brought to the front and
                        ' refreshed only outside marketing mode.
                        If bmMarketing = False Then
                            Label1.BringToFront()
                            Label1.Refresh()
                        End If

                    Else
                        sRTB2 &= "No bond records detected." & smFeed
                    End If


                    ' The import-error flag keeps the error state for code that runs after this
                    ' method.
                    If bThereWereErrors = True Then
                        bErrorWithImport = True

                    End If
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= cmRed & "Error rows count: " & CStr(iAmImportErrorCount) & smFeed

                    End If
                    If bmVALREREL53IsActive = True Then

                    End If
                End If

            Else
                sRTB2 &= "Process was canceled." & smFeed
            End If
        Else
            sRTB2 &= "No records were imported." & smFeed
        End If
        If bmMarketing = False Then

        End If

        ' The accumulated status text, including any cmRed/cmBold markers, is rendered into RTB2
        ' through the invoke helper.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)

        ' Putting the saved date back undoes the second-pass shift, so code after this method sees
        ' the period start again.
        sCalcDate = holdsSCalcDate


        ' The final progress call passes count + 1, and EndUpdate closes the update started near
        ' the top so the list redraws once.
        qsubPBar(alPastedArray.Count + 1, 0, " ")
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ListView1.Refresh()

    End Sub

End Class
