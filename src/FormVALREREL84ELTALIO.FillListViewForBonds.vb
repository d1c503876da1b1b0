' Builds the bond listing in ListView1 from the pasted rows in alPastedArray. Each row is checked
' by pfunIsSamRecordOkayForBonds, shown as one list item built from samRecord, and summed by its
' action code: D is shown as income, P as expense, and any other code goes into a third group.
' After the row loop it appends recon lines, per-group recap rows, a file total row and, in
' VALREREL82 mode, a six-line recap; the same total rows are flattened into sScheduleTotalLines,
' and a text report is built up in sRTB2 and shown in RTB2. Most state lives in form fields that
' the method resets first. On a second pass it moves sCalcDate to the period's end month and, for
' inner months, folds each row's interest into alinnermonths so amounts carry across monthly
' calls. Row additions sit between modLVStart and modLVDone, inside ModInvokeListViewBeginUpdate
' and EndUpdate, and form changes go through ModInvokeDelegates helpers.
Imports System.IO
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.Math
Imports System.IO.File

Partial Public Class FormVALREREL84ELTALIO
    Inherits MasterForm

    ''' <summary>
    ''' Takes no arguments and returns nothing. Its inputs are form state such as alPastedArray,
    ''' DP1, TboxCopyRow, RB9, CBReconDisplay and the pass flags. Its results are the ListView1 rows
    ''' plus fields such as sRTB2, sScheduleTotalLines, iAmScheduleTotalLines, alReDoArray,
    ''' alPass1Interest and bErrorWithImport.
    ''' </summary>
    Private Sub psubFillListViewForBonds()

        ' The imported proceeds and face totals are cleared on every call, so the closing report
        ' (gross proceeds for a master sheet) covers only this run.
        dmImportedGrossProceeds = 0
        dmImportedFaceValue = 0
        dmRenewalsgrossProceeds = 0
        dmRenewalsFaceValue = 0

        ' ReDim without Preserve discards the old contents, so the recon table starts at zero. Its
        ' first index is recon row 0 to 6 and its second runs 0 to 7; slots 2, 6 and 7 are the
        ' ones printed on recon lines.
        ReDim dEltaLioParticipantPercentages(5)
        ReDim dVALREREL80ReconAmounts(6, 7)
        ' Local running copy of the recon table. In per-record recon mode, each accepted row's
        ' recon amounts are added here before the shared table is cleared, so the file-level recon
        ' printed after the loop shows sums over all rows.
        Dim dVALREREL80ReconAmountsDuplicate(6, 7) As Double
        ' Per-call running totals. The original-totals figure grows by
        ' dVALREREL80TrackRunningOriginalAndNewDeferralFees for each accepted row and fills the
        ' coupon column of the file total row outside VALREREL82 mode. The other two are reported
        ' at the end only when nonzero.
        dVALREREL80TrackRunningOriginalTotals = 0
        dVALREREL80TrackRunningOriginalAndNewLoanBalances = 0
        dVALREREL80TrackRunningOriginalAndNewProceeds = 0

        ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
            RB1.Checked = True
            GroupBox2.Visible = False
        End Sub)

        ibShortCountOkayToImport = 0

        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() Cursor = Cursors.WaitCursor)

        iExcludedRecordsCount = 0
        iTotalRecordsExcluded = 0
        bColumnFisIssueCosts = False
        ' Group(1) counts both accepted rows and rows excluded by date; Group(2) onward hold
        ' column sums. dGroupTotals is indexed by action column 1 to 3, with index 0 as the row
        ' count. dGroupTotalExtensions holds field-42-weighted products per action column.
        ReDim Group(14)
        ReDim dGroupTotals(3, 14)
        ReDim dGroupTotalExtensions(3, 3)
        bGroupTotalsShowedMultipleIDsTotals = False

        ' Suspends list redraw while rows are added; it is paired with ModInvokeListViewEndUpdate
        ' near the end of the method.
        ModInvokeListViewBeginUpdate(ListView1)
        Dim sdollar As String = ""
        Dim sexport As String = smUSCchoice
        bThereWereErrors = False
        Dim i As Integer = 0
        Dim iError As Integer = 0
        alGraph = New ArrayList

        sRTB2 = ""
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0
        Dim lvites As ListViewItem
        ' Local recap accumulator. The first index is the position code: 1 for action D, 2 for P,
        ' 3 for anything else. On the second index, 0 is the row count, 2 is the unsigned field 24
        ' sum, and 1 and 3 to 6 are sums parsed from list subitems 2 and 4 to 7.
        Dim dmCount(3, 10) As Double
        Dim alIDsForCoupon As New ArrayList

        ' bUseYield is set only when smUSCchoice is exactly "12"; any other value leaves it False.
        bUseYield = False
        If smUSCchoice = "12" Then
            bUseYield = True
        End If

        Dim iRecordsOkayCount As Integer = 0
        iAmImportErrorCount = 0
        ' Captures sCalcDate so it can be restored on exit. When rows exist, the block below
        ' overwrites this copy with the DP1 date, so sCalcDate ends as the picker date rather than
        ' its value on entry.
        Dim sOriginalCalcDate As String = sCalcDate

        Dim dGroupFeesCollected As Double = 0
        Dim dGroupDeferredFees As Double = 0
        Dim dFaceOriginal As Double = 0
        Dim dFaceOriginalIN As Double = 0
        Dim dFaceOriginalOUT As Double = 0
        Dim dOriginalProceedsIN As Double = 0
        Dim dOriginalProceedsOUT As Double = 0

        Dim dGroupTotInterest As Double = 0
        Dim laststrTotInterest As Double = 0
        Dim laststrTotIncomeRecognition As Double = 0
        Dim dMYCoupon As Double = 0
        Dim dGroupTotIncomeRecognition As Double = 0
        Dim dGroupTempFaceOriginal As Double = 0
        Dim dGroupTotFaceOriginal As Double = 0
        Dim dGroupTempOriginalProceeds As Double = 0
        Dim dGroupTotOriginalProceeds As Double = 0
        Dim dGroupTempInterest As Double = 0
        Dim dTempFaceOriginal As Double = 0
        Dim dTempInterest As Double = 0
        Dim dTempOriginalProceeds As Double = 0

        Dim dWeightedOriginalCoupon As Double = 0
        Dim dWeightedOriginalYield As Double = 0
        Dim iWeightedOriginalTotCount As Double = 0
        Dim dERATEEXT As Double = 0
        Dim dYieldEXT As Double = 0
        Dim dFACEEXT As Double = 0
        Dim dOPEXT As Double = 0
        Dim sGroupSymbolForCoupon As String = " "
        Dim dTotFeeRecognition As Double = 0
        Dim dTotIncomeRecognition As Double = 0
        Dim dTotExpenseRecognition As Double = 0

        Dim sWeightedRatesInGroup As String = ""
        sCalculateDisplayMonth = ""

        ' All calculation, listing and recap work happens only when rows were pasted. An empty
        ' list just adds "No records were imported." to the report.
        If alPastedArray.Count > 0 Then

            ' The Substring calls below take the day from offsets 3 and 4 and the year from offset
            ' 6, so this string must use a two-digit month, two-digit day, four-digit year layout.
            ' This date seeds the period start fields and amCF slots 1 and 2.
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
            sWasDate = sCalcDate
            ReDim amCF(14)
            amCF(1) = sCalcDate
            amCF(2) = sCalcDate
            sParAmortizeThruDate = sCalcDate
            sVALREREL80CalendarStartMonth = sCalcDate
            sOriginalCalcDate = sCalcDate
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = modfunGetAlphaMonthTickYear(sCalcDate))
            ' On the first pass the period ends in the start month and alPass1Interest is
            ' recreated; it collects one field 24 value per accepted row, in row order.
            If bThisIsSecondPass = False Then
                sVALREREL80CalendarEndMonth = sCalcDate
                alPass1Interest = New ArrayList
            Else
                If bCalculatingInnerMonths = False Then
                    ' The day is replaced by 15, e.g. MM/DD/YYYY becomes MM/15/YYYY, before
                    ' modAddTime shifts the date by iSecondPeriodMonths - 1, so the shifted day
                    ' number exists in every month. With iSecondPeriodMonths = 1 the date stays in
                    ' the start month.
                    Dim dtDateCalcMonth As Date = modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), (iSecondPeriodMonths - 1), 1)
                    sCalcDate = ChangeDateToMDY(dtDateCalcMonth)
                    sCalculateDisplayMonth = ShowAnyDate(sCalcDate)
                    sVALREREL80CalendarEndMonth = sCalcDate
                    sParAmortizeThruDate = sCalcDate
                    Dim sTitleDate As String

                    ' The title joins the start month and the end month-with-year, then appends
                    ' the month count, e.g. "...(3mos)" for three months. It replaces column 3's
                    ' header only when the period covers more than one month.
                    sTitleDate = modFunGetAlphaMonth(sOriginalCalcDate) + "-" + modfunGetAlphaMonthTickYear(sCalcDate)
                    sTitleDate = sTitleDate + "(" & iSecondPeriodMonths & "mos)"
                    If iSecondPeriodMonths > 1 Then
                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = sTitleDate)
                    End If
                Else
                    ' Inner-month mode moves the date by iCalculatingInnerMonthNumber - 1 instead,
                    ' so each inner call lands on its own month. The header suffix still shows the
                    ' full iSecondPeriodMonths count.
                    Dim dtDateCalcMonth As Date = modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), (iCalculatingInnerMonthNumber - 1), 1)
                    sCalcDate = ChangeDateToMDY(dtDateCalcMonth)
                    sCalculateDisplayMonth = ShowAnyDate(sCalcDate)
                    sParAmortizeThruDate = sCalcDate
                    sVALREREL80CalendarEndMonth = sCalcDate
                    Dim sTitleDate As String
                    sTitleDate = modFunGetAlphaMonth(sOriginalCalcDate) + "-" + modfunGetAlphaMonthTickYear(sCalcDate)
                    sTitleDate = sTitleDate + "(" & iSecondPeriodMonths & "mos)"
                    If iSecondPeriodMonths > 1 Then
                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = sTitleDate)
                    End If
                End If
            End If
            Dim sPbarMsg As String = "Calculating each row "
            If bCalculatingInnerMonths = True Then
                sPbarMsg = sPbarMsg & "for " & sCalculateDisplayMonth
            End If

            ' A first argument of -1 starts the progress bar with the row count as its range. The
            ' loop then reports i + 1, and the closing call passes the count + 1.
            qsubPBar(-1, alPastedArray.Count, sPbarMsg)

            Dim sOldID As String = " "

            Dim bFirstWorksheet As Boolean = False
            Dim bFirstWorksheetTotal As Boolean = False
            Dim bCalledThis As Boolean = False

            Dim sHoldCode As String = ""

            sSingleWorksheetName = ""
            ' The report begins with the pasted row count, e.g. "Imported Rows count: 1,250" for
            ' 1250 rows.
            sRTB2 = "Imported Rows count: " & Format(alPastedArray.Count, "#,##0") & smFeed

            If sFASBClientCode = "ELTALIO" Then
                sRTB2 = sRTB2 & sTheyImportedFrom & smFeed

            End If

            ' Each alExcelFileNamesAndSheets entry is split on cmChar into file name and sheet
            ' name. The file name is printed for the first entry, or for every entry when
            ' bmOkayToImportMultipleFiles is set; the sheet is printed for each entry.
            ' sSingleWorksheetName ends up holding the last sheet read.
            If alExcelFileNamesAndSheets.Count > 0 Then
                Dim k As Integer = 0

                For k = 0 To alExcelFileNamesAndSheets.Count - 1
                    Try

                        ' An entry without a cmChar part makes sHoldData(1) fail; the empty Catch
                        ' skips that entry's sheet line without stopping the report.
                        Dim sHoldData() As String = Split(alExcelFileNamesAndSheets(k), cmChar, -1, CompareMethod.Text)


                        If k = 0 Or bmOkayToImportMultipleFiles Then

                            sRTB2 = sRTB2 & "Records file name:" & smFeed
                            sRTB2 = sRTB2 & sHoldData(0) & smFeed
                        End If
                        sRTB2 = sRTB2 & "     Sheet: " & sHoldData(1) & smFeed
                        sSingleWorksheetName = sHoldData(1)
                    Catch ex As Exception

                    End Try

                Next
            End If
            sRTB2 = sRTB2 & smFeed
            ' The index-rate file name, its update stamp when nonempty, and each sheet in
            ' alLiborNamesActualCase are listed before the row processing output.
            If alLiborNamesActualCase.Count > 0 Then
                sRTB2 = sRTB2 & "Indexed rates file name:  " & sIndexFileName & smFeed

                If sIndexFileUpdated <> "" Then
                    sRTB2 = sRTB2 & "File last updated: " & sIndexFileUpdated & smFeed

                End If
                Dim k As Integer = 0

                For k = 0 To alLiborNamesActualCase.Count - 1
                    sRTB2 = sRTB2 & "     Sheet: " & alLiborNamesActualCase(k) & smFeed
                Next
                sRTB2 = sRTB2 & smFeed

            End If
            ' iSkip is added to the loop index as the first argument of
            ' pfunIsSamRecordOkayForBonds. A non-numeric TboxCopyRow text makes the implicit
            ' conversion throw, and iSkip falls back to 1.
            Dim iSkip As Integer = 1
            Try

                iSkip = TboxCopyRow.Text
            Catch ex As Exception
                iSkip = 1
            End Try

            Dim iFirstRecordScoot As Integer = 0
            ' When TboxCopyRow is "1" and there is more than one row, pasted row 0 is handled here
            ' and the loop starts at index 1. It still gets an alReDoArray entry and a "0.00"
            ' alPass1Interest placeholder, so both lists stay index-aligned with alPastedArray.
            If Trim(TboxCopyRow.Text) = "1" AndAlso alPastedArray.Count > 1 Then
                iFirstRecordScoot = 1
                iSkip = 1
                alReDoArray.Add(alPastedArray.Item(0))
                alPass1Interest.Add("0.00")
                If pfunIsSamRecordOkayForBonds(0, alPastedArray(0), 0) = True Then
                    bFirstRowPastedOkay = True
                End If
            End If

            Try
                ' Both cost-column flags start False for each run; later they decide whether the
                ' income and expense recognition lines of the six-line recap are skipped when
                ' their amount is zero.
                bColumnFisIssueCosts = False


                bColumnFisAcquisitionCosts = False


                Dim sldhold() As String = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                If UBound(sldhold) > 4 AndAlso Len(sldhold(5)) > 3 _
                        AndAlso UCase(sldhold(5).Substring(0, 3)) <> "ISS" Then
                    If UCase(sldhold(5).Substring(0, 3)) = "ACQ" Then
                    End If
                End If
            Catch ex As Exception
            End Try

            Dim iSamRecordsPerPosition As Integer = 0
            ' "???" marks that no fee ID has been captured yet. The first accepted row in
            ' multi-fee mode replaces it, and dFourFeesTotal slots 1 to 3 restart from zero.
            sFourFeesID = "???"
            dFourFeesTotal(1) = 0
            dFourFeesTotal(2) = 0
            dFourFeesTotal(3) = 0
            Dim dEXTRATE As Double = 0
            Dim dEXTRTE As Double = 0
            Dim iGroupRow As Integer = 0
            Dim iBetweenGroup As Integer = 0
            ' Clears extension slots 1 to 3 in both indexes of the group, worksheet and file
            ' tables; slot 0 of each dimension is left as it was.
            For iGroupRow = 1 To 3
                For iBetweenGroup = 1 To 3
                    dGroupTotalExtensions(iGroupRow, iBetweenGroup) = 0
                    dWorksheetTotalExtensions(iGroupRow, iBetweenGroup) = 0
                    dFileTotalExtensions(iGroupRow, iBetweenGroup) = 0
                Next
            Next

            bField36GainOnSaleIsActive = False
            iField36GainOnSaleIsActive = 0


            dFileNetInterestYTD = 0

            bField47CashBasisBondWasSoldinaPriorYear = False
            iField47CashBasisBondWasSoldinaPriorYear = 0
            sColumnHeaderError = ""
            Try
                ' Columns 12 to 15 get blank headers, and the field 45, 46 and 47 flags and column
                ' numbers are reset before any row is read.
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(12).Text = "")
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(13).Text = "")
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(14).Text = "")
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(15).Text = "")
                bField47Active = False
                ifield47Column = 0
                bField45Active = False
                bField46Active = False
                ifield45Column = 0
                ifield46Column = 0


                bExcelColumnHeaderError = False
            Catch ex As Exception

            End Try
            ' Fresh parallel lists: entry n of alEltaLioFiveLoanFeeKeys and entry n of
            ' alEltaLioFiveLoanFeeBalances describe the same accepted row.
            alVALREREL80InvestorSam = New ArrayList
            alEltaLioFiveLoanFeeKeys = New ArrayList
            alEltaLioFiveLoanFeeBalances = New ArrayList
            ' A multi-month period whose start and end years differ (year taken from offset 6 of
            ' sWasDate and sParAmortizeThruDate) turns off fields 45 and 47.
            If iSecondPeriodMonths > 1 Then

                Dim sBeginYear As String
                Dim sEndYear As String
                sBeginYear = sWasDate.Substring(6, 4)
                sEndYear = sParAmortizeThruDate.Substring(6, 4)
                If sBeginYear <> sEndYear Then
                    bField45Active = False
                    ifield45Column = 0
                    bField47Active = False
                    ifield47Column = 0
                End If
            End If
            ' A cancellation raised before this point skips the row loop entirely, and the report
            ' then says "Process was canceled."
            If bmCancelPBar = False Then
                modLVStart()

                Dim bErrorCodeNotCorrect As Boolean = False
                Dim ibreak As Integer = 0
                Dim iStopProcessing As Integer = 0
                ' The progress bar is refreshed every 25 rows, or every 5 rows when fewer than 50
                ' are pasted. For 40 rows the updates fall at rows 5, 10, ..., 40, since (i + 1)
                ' Mod 5 is zero there.
                Dim dincrement As Double = 25
                If alPastedArray.Count < 50 Then
                    dincrement = 5
                End If
                ' i indexes alPastedArray. iFirstRecordScoot is 1 when row 0 was already handled
                ' before the loop.
                For i = iFirstRecordScoot To alPastedArray.Count - 1

                    Dim dfirstmonthsusprb As Double
                    Dim iLoantimesUSPRB As Integer = 0
                    Dim dOldUSPRB As Double

                    ibreak = 0
                    Dim iletter As Integer = 0
                    Dim sTotalsReportingMonth As String = ""
                    Dim itempAmImportErrorCount As Integer
                    Dim dTotalSumPast As Double = 0

                    Dim dTemp As Double = 0
                    ' This one-pass loop lets Exit For abandon the rest of the current row. Where
                    ' the whole import must stop, iStopProcessing = 1 is set first so the outer
                    ' loop exits too.
                    For ibreak = 1 To 1
                        If (i + 1) Mod dincrement = 0 Then
                            qsubPBar(i + 1, 0, " ")
                            ' A cancel seen at a progress update discards the pending list rows
                            ' with modLVKill and stops the import.
                            If bmCancelPBar = True Then
                                modLVKill()
                                iStopProcessing = 1

                                Exit For
                            End If
                        End If
                        ' The error count is saved before validation so that, if the row is
                        ' rejected, the code can tell whether the validator logged a new error or
                        ' dropped the row without one.
                        itempAmImportErrorCount = iAmImportErrorCount
                        ' On success, the row's fields are read from samRecord below, with field
                        ' 30 as the displayed ID, field 6 as the action code and field 24 as the
                        ' period amount.
                        If pfunIsSamRecordOkayForBonds(i + iSkip, alPastedArray.Item(i), i) = True Then
                            Dim sFileSystemDate As String = samRecord(30)
                            ' Demo limit: with ibShortCount = 10, the 11th acceptable row stops
                            ' the import and the report notes that only 10 were imported.
                            If bShortFile = True Then
                                If iRecordsOkayCount + 1 > ibShortCount Then
                                    sRTB2 = sRTB2 & cmRed & "Demo maximum count has been exceeded.  Only " & ibShortCount & " records were imported." & smFeed
                                    iStopProcessing = 1
                                    bThereWereErrors = True
                                    Exit For

                                End If
                            End If

                            ' The first accepted row in multi-fee mode supplies the fee ID, with
                            ' diamonds removed, that later rows are compared against; its field 42
                            ' starts dEXTRATE.
                            If bmVALREREL10CreateMultipleRecordsForMultipleFees = True AndAlso sFourFeesID = "???" Then
                                sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                                dEXTRATE = dEXTRATE + CDbl(samRecord(42))
                                Try
                                    dEXTRTE = dEXTRTE + 0
                                Catch ex As Exception

                                End Try
                            End If
                            ' Every row that passes validation is stored here, including rows that
                            ' the date filter below excludes. alReDoArray.Count - 1 is therefore
                            ' this row's slot in alinnermonths.
                            alReDoArray.Add(alPastedArray.Item(i))

                            Dim iActionCol As Integer = 0


                            ' iActionCol picks the row in dGroupTotals and dGroupTotalExtensions:
                            ' 1 for D, 2 for P, and 3 for any other code, including an empty one.
                            Select Case samRecord(6)

                                Case "D"

                                    iActionCol = 1
                                Case "P"

                                    iActionCol = 2
                                Case Else

                                    iActionCol = 3
                            End Select

                            ' The first pass records field 24 as a Decimal. If it cannot be
                            ' converted, the string "0.00" is stored instead, so the list can hold
                            ' either type.
                            If bThisIsSecondPass = False Then
                                Try

                                    alPass1Interest.Add(CDec(samRecord(24)))

                                Catch ex As Exception
                                    alPass1Interest.Add("0.00")
                                End Try
                            Else
                                Try
                                    If bCalculatingInnerMonths = True Then
                                        ' alinnermonths holds each row's interest accumulated over
                                        ' earlier inner months. This month's field 24 is added,
                                        ' stored back, and written into samRecord(24) so the row
                                        ' shows the running figure; e.g. 100.00 stored plus 25.50
                                        ' this month gives 125.50.
                                        Dim decInterest As Decimal = alinnermonths(alReDoArray.Count - 1)

                                        ' P rows count negatively in the graph totals, so expense
                                        ' reduces the monthly amounts and income raises them.
                                        Dim dMult As Double = 1
                                        If iActionCol = 2 Then
                                            dMult = -1
                                        End If

                                        ' The first row processed in a month labels that month's
                                        ' graph slot as year-month-alpha month, taken from
                                        ' sParAmortizeThruDate.
                                        If i = iFirstRecordScoot Then
                                            smGraphRowDescriptions(iPass1LoopCounter) = sParAmortizeThruDate.Substring(6, 4) & "-" & sParAmortizeThruDate.Substring(0, 2) & "-" & modFunGetAlphaMonth(sParAmortizeThruDate)
                                        End If

                                        ' When iPass1LoopCounter is 2, the interest already
                                        ' carried for this row is also added to slots 1 and 0.
                                        ' Every month then adds its own field 24 to its slot and
                                        ' to slot 0, so slot 0 holds the overall total.
                                        If iPass1LoopCounter = 2 Then
                                            imGraphMonthlyAmounts(1) = imGraphMonthlyAmounts(1) + decInterest * dMult
                                            imGraphMonthlyAmounts(0) = imGraphMonthlyAmounts(0) + decInterest * dMult

                                        End If
                                        imGraphMonthlyAmounts(iPass1LoopCounter) = imGraphMonthlyAmounts(iPass1LoopCounter) + samRecord(24) * dMult

                                        imGraphMonthlyAmounts(0) = imGraphMonthlyAmounts(0) + samRecord(24) * dMult

                                        decInterest = CDec(samRecord(24)) + decInterest


                                        alinnermonths(alReDoArray.Count - 1) = decInterest

                                        samRecord(24) = Format(decInterest, "#,##0.00")


                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                            ' With RB9 checked, a row whose field 3 date falls in a later month
                            ' than sParAmortizeThruDate is excluded. The two modDateYYMM strings
                            ' are compared as text.
                            If RB9.Checked Then
                                Dim sFileSystemDeferredDate As String = modDateYYMM(samRecord(3))
                                Dim sParAmortizeThruDateYYMM As String = modDateYYMM(sParAmortizeThruDate)
                                If sFileSystemDeferredDate > sParAmortizeThruDateYYMM Then

                                    Try
                                        ' An excluded row drops the last alIDindex entry and is
                                        ' counted in Group(1) and both exclusion counters. If it
                                        ' is the final pasted row in multi-fee mode, the pending
                                        ' fee-ID totals are flushed before the row is skipped.
                                        alIDindex.RemoveAt(alIDindex.Count - 1)
                                        Group(1) = Group(1) + 1


                                        iExcludedRecordsCount += 1


                                        iTotalRecordsExcluded += 1
                                    Catch ex As Exception

                                    End Try


                                    If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                                        If i = alPastedArray.Count - 1 Then
                                            psubMultipleFeeIDTotals(sFourFeesID, True, False)
                                        End If
                                    End If


                                    Exit For
                                Else

                                End If
                            End If

                            ' When the fee ID changes, a pending group total has either just been
                            ' shown, in which case the new ID is adopted and the flag cleared, or
                            ' psubMultipleFeeIDTotals is called for the new row's ID.
                            If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                                If sFourFeesID <> modfunRemoveDiamondsFromID(samRecord(30), True) Then
                                    dEXTRATE = dEXTRATE + CDbl(samRecord(42))
                                    Try
                                        dEXTRTE = dEXTRTE + 0

                                    Catch ex As Exception

                                    End Try
                                    If bGroupTotalsShowedMultipleIDsTotals = True Then
                                        sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                                        bGroupTotalsShowedMultipleIDsTotals = False
                                    Else

                                        psubMultipleFeeIDTotals(samRecord(30), False, False)
                                    End If

                                End If
                            End If
                            dVALREREL80TrackRunningOriginalTotals += dVALREREL80TrackRunningOriginalAndNewDeferralFees

                            ' The displayed amount is field 24 negated for P rows, e.g. a P row
                            ' with 40.00 shows -40.00. dmCount and dGroupTotals still add the
                            ' unsigned field 24.
                            dTotalSumPast = CDbl(samRecord(24))
                            If dTotalSumPast <> 0 Then
                                If iActionCol = 2 Then
                                    dTotalSumPast = dTotalSumPast * -1
                                End If
                            End If

                            ' In multi-fee mode, only rows with a nonzero amount feed
                            ' dFourFeesTotal: slot 1 is the signed amount, slot 3 is field 42, and
                            ' slot 2 is field 16 times field 42.
                            If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                                If dTotalSumPast <> 0 Then
                                    dFourFeesTotal(1) = dFourFeesTotal(1) + dTotalSumPast
                                    dFourFeesTotal(3) = dFourFeesTotal(3) + CDbl(samRecord(42))
                                    Try


                                        dFourFeesTotal(2) = dFourFeesTotal(2) + CDbl(samRecord(16)) * CDbl(samRecord(42))

                                    Catch ex As Exception

                                    End Try
                                Else

                                End If
                            End If

                            ' The key is the ID without diamonds plus smdot and
                            ' iIndividualFeeOnSchedule. The matching balance entry holds the
                            ' deferral balance, the signed amount and field 26, joined by smdot.
                            alEltaLioFiveLoanFeeKeys.Add(modfunRemoveDiamondsFromID(samRecord(30), True) & smdot & iIndividualFeeOnSchedule)
                            alEltaLioFiveLoanFeeBalances.Add(Format(dTrackOriginalAndNewDeferralBalance, "#,##0.00") & smdot & Format(dTotalSumPast, "#,##0.00") & smdot & samRecord(26))


                            Try

                                ' Subitem layout for a data row: 1 field 16, 2 deferral balance, 3
                                ' signed amount, 4 field 26, 5 field 29, 6 field 42, 7 proceeds
                                ' (or coupon interest in VALREREL82 mode), 8 and 9 dates from
                                ' fields 3 and 22, 10 running deferral (or field 1), and 11 the
                                ' action label added later.
                                lvites = New ListViewItem(samRecord(30))
                                With lvites
                                    .SubItems.Add(samRecord(16))

                                    .SubItems.Add(Format(dTrackOriginalAndNewDeferralBalance, "#,##0.00"))
                                    .SubItems.Add(Format(dTotalSumPast, "#,##0.00"))


                                    .SubItems.Add(samRecord(26))
                                    .SubItems.Add(samRecord(29))
                                    .SubItems.Add(samRecord(42))
                                    If bmVALREREL80isVALREREL82 = False Then
                                        ' Outside VALREREL82 mode, a row with zero field 26 and
                                        ' zero field 42 shows zero proceeds, and the tracked
                                        ' proceeds value is reset.
                                        If CDbl(samRecord(26)) = 0 AndAlso CDbl(samRecord(42)) = 0 Then

                                            dTrackOriginalAndNewProceeds = 0
                                        End If


                                        .SubItems.Add(Format(dTrackOriginalAndNewProceeds, "#,##0.00"))
                                    Else
                                        .SubItems.Add(Format(dMyCouponInterest, "#,##0.00"))
                                    End If

                                    .SubItems.Add(ShowAnyDate(samRecord(3)))
                                    .SubItems.Add(ShowAnyDate(samRecord(22)))
                                    If bmVALREREL80isVALREREL82 = False Then
                                        .SubItems.Add(Format(dVALREREL80TrackRunningOriginalAndNewDeferralFees, "#,##0.00"))

                                    Else
                                        .SubItems.Add(samRecord(1))
                                    End If
                                End With
                                Dim iPositionCode As Integer = 3
                                ' CDbl throws on a non-numeric field 4 or 5, sending control to
                                ' the Catch below, and the row is then not added to
                                ' iRecordsOkayCount.
                                Dim dMyQuantity As Double = CDbl(samRecord(4))
                                Dim dMyFaceValue As Double = CDbl(samRecord(5))
                                Dim sAction As String

                                sAction = samRecord(6)
                                ' iPositionCode uses the same D, P, other mapping as iActionCol,
                                ' but indexes dmCount for the recap.
                                Select Case samRecord(6)
                                    Case "D"
                                        iPositionCode = 1

                                    Case "P"
                                        iPositionCode = 2
                                    Case Else
                                        iPositionCode = 3
                                End Select

                                Try
                                    ' Extensions per action column: slot 1 adds field 42 times
                                    ' field 16, slot 2 adds field 42 times field 1, and slot 3
                                    ' adds field 42. For field 42 = 1000, field 16 = 5 and field 1
                                    ' = 4, that is 5000, 4000 and 1000.
                                    If samRecord(30) <> "" Then

                                        dGroupTotalExtensions(iActionCol, 1) = dGroupTotalExtensions(iActionCol, 1) + CDbl(samRecord(42)) * CDbl(samRecord(16))
                                        dGroupTotalExtensions(iActionCol, 2) = dGroupTotalExtensions(iActionCol, 2) + CDbl(samRecord(42)) * CDbl(samRecord(1))

                                        dGroupTotalExtensions(iActionCol, 3) = dGroupTotalExtensions(iActionCol, 3) + CDbl(samRecord(42))

                                        ' IDs ending in "*" and rows with field 42 of zero or less
                                        ' are left out of the weighted-rate sums, so they affect
                                        ' neither the group nor the file rates.
                                        If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
                                            If CDbl(samRecord(42)) > 0 Then


                                                dWeightedOriginalCoupon = dWeightedOriginalCoupon + CDbl(samRecord(42)) * CDbl(samRecord(16))
                                                dWeightedOriginalYield = dWeightedOriginalYield + CDbl(samRecord(42))

                                                iWeightedOriginalTotCount += CDbl(samRecord(42))

                                                dERATEEXT = dERATEEXT + CDbl(samRecord(42)) * CDbl(samRecord(1))

                                                dOPEXT = dOPEXT + CDbl(samRecord(42)) * CDbl(samRecord(16))
                                                Group(9) = Group(9) + CDbl(samRecord(42))
                                                Group(10) = Group(10) + CDbl(samRecord(42)) * CDbl(samRecord(1))

                                                ' Weighted sums are kept per action: P rows go into
                                                ' the dGroupTot variables, D rows into dGroupTemp,
                                                ' and all others into dTemp. In each set one
                                                ' variable holds the field 42 weight, one holds
                                                ' weight times field 1 and one holds weight times
                                                ' field 16; dividing by the weight gives the
                                                ' weighted averages shown in the recap.
                                                If sAction = "P" Then
                                                    dGroupTotInterest += CDbl(samRecord(42))
                                                    dGroupTotIncomeRecognition += CDbl(samRecord(42)) * CDbl(samRecord(1))


                                                    dGroupTotFaceOriginal += CDbl(samRecord(42)) * CDbl(samRecord(16))
                                                ElseIf sAction = "D" Then

                                                    dGroupTempFaceOriginal += CDbl(samRecord(42))
                                                    dGroupTempInterest += CDbl(samRecord(42)) * CDbl(samRecord(1))


                                                    dGroupTempOriginalProceeds += CDbl(samRecord(42)) * CDbl(samRecord(16))

                                                Else

                                                    dTempFaceOriginal += CDbl(samRecord(42))
                                                    dTempInterest += CDbl(samRecord(42)) * CDbl(samRecord(1))

                                                    dTempOriginalProceeds += CDbl(samRecord(42)) * CDbl(samRecord(16))

                                                End If

                                            Else

                                            End If

                                        End If

                                    End If

                                Catch ex As Exception

                                End Try

                                sAction = sAction.Replace("D", "I").Replace("P", "E")


                                If samRecord(70) <> "" Then
                                    sAction = sAction & " Row " & samRecord(70)
                                End If

                                lvites.SubItems.Add(sAction)
                                ' A negative field 24 is passed to pfunLVBlue with "9" and other
                                ' rows with "3". Either way the row is listed only when
                                ' binnermonthsOkayToDisplayListView is set, while the totals below
                                ' are updated regardless.
                                If CDbl(samRecord(24)) < 0 Then

                                    If binnermonthsOkayToDisplayListView Then
                                        modLVAdd(ListView1, pfunLVBlue(lvites, 3, "9", False))
                                    End If


                                Else
                                    If binnermonthsOkayToDisplayListView Then
                                        modLVAdd(ListView1, pfunLVBlue(lvites, 3, "3", False))
                                    End If
                                End If
                                ' Column 2 adds the raw field 24. The other columns parse the
                                ' formatted subitem text back to numbers, so column 1 takes
                                ' subitem 2 and columns 3 to 6 take subitems 4 to 7. An "1,234.50"
                                ' subitem adds 1234.5.
                                dmCount(iPositionCode, 0) += 1
                                Group(1) += 1
                                dGroupTotals(iActionCol, 0) += 1
                                Dim iCol As Integer


                                For iCol = 1 To 6
                                    If iCol = 2 Then
                                        dmCount(iPositionCode, iCol) += CDbl(samRecord(24))

                                        Group(iCol + 1) += CDbl(samRecord(24))

                                        dGroupTotals(iActionCol, iCol) += CDbl(samRecord(24))
                                    Else
                                        dmCount(iPositionCode, iCol) += CDbl(lvites.SubItems(iCol + 1).Text)
                                        Group(iCol + 1) += CDbl(lvites.SubItems(iCol + 1).Text)
                                        dGroupTotals(iActionCol, iCol) += CDbl(lvites.SubItems(iCol + 1).Text)

                                    End If
                                Next iCol
                                ' The last pasted row in multi-fee mode flushes the totals for its
                                ' fee ID, since no later row will trigger the ID-change flush.
                                If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then

                                    If i = alPastedArray.Count - 1 Then
                                        psubMultipleFeeIDTotals(samRecord(30), True, False)

                                    End If
                                End If

                                ' Per-record recon lines are built only outside VALREREL82 mode,
                                ' when a fee column is selected and single-record mode
                                ' applies.
                                If bmVALREREL80isVALREREL82 = False And imVALREREL10ImportMultipleFeesColumnNumber >= 0 And bmVALREREL10CreateMultipleRecordsForMultipleFees = False Then
                                    Dim iGroupMonthCounter As Integer = 0
                                    Dim iRecons As Integer = 0
                                    For iGroupMonthCounter = 0 To 7

                                        ' Recon row 6, the end balance, is computed as row 1 plus
                                        ' row 2 minus row 4 for each of the eight slots, e.g. 1000
                                        ' + 300 - 200 = 1100. All seven rows are then added into
                                        ' the local duplicate before the shared rows are cleared.
                                        dVALREREL80ReconAmounts(6, iGroupMonthCounter) = dVALREREL80ReconAmounts(1, iGroupMonthCounter) + dVALREREL80ReconAmounts(2, iGroupMonthCounter) - dVALREREL80ReconAmounts(4, iGroupMonthCounter)
                                    Next
                                    For iGroupMonthCounter = 0 To 7
                                        iRecons = 0
                                        For iRecons = 0 To 6
                                            dVALREREL80ReconAmountsDuplicate(iRecons, iGroupMonthCounter) += dVALREREL80ReconAmounts(iRecons, iGroupMonthCounter)

                                        Next iRecons
                                    Next

                                    ' The lines come out in this order: beginning (row 1),
                                    ' additions (row 2), reductions (row 4), end (row 6), then the
                                    ' memo (row 3). Row 5 has no label, so it is neither printed
                                    ' nor cleared. The memo appears only when row 3 slot 7 is
                                    ' nonzero.
                                    For iRecons = 1 To 6
                                        Dim sRecon As String = ""
                                        Dim i3icol As Integer = iRecons
                                        Select Case iRecons
                                            Case 1
                                                sRecon = "Excel Recon:  Beginning of period balance"
                                                i3icol = 1
                                            Case 2
                                                sRecon = "Plus new loans + renewals + modifications"
                                                i3icol = 2

                                            Case 6
                                                sRecon = "Memo item: Non-amortized deferral added to renewals, modifications"
                                                i3icol = 3
                                                If dVALREREL80ReconAmounts(3, 7) = 0 Then
                                                    sRecon = ""
                                                End If
                                            Case 3
                                                sRecon = "Minus maturities + early payoffs + renew/modify replaced"
                                                i3icol = 4
                                            Case 4
                                                sRecon = ""
                                                i3icol = 5
                                            Case 5
                                                sRecon = "End of period balance"
                                                i3icol = 6


                                        End Select
                                        If sRecon <> "" Then
                                            If CBReconDisplay.Checked Then
                                                ' Each recon line added to the list also gets an
                                                ' alIDindex entry that repeats the previous entry.
                                                alIDindex.Add(alIDindex.Item(alIDindex.Count - 1))
                                                lvites = New ListViewItem(sRecon)
                                                With lvites.SubItems
                                                    .Add("")
                                                    .Add(Format(dVALREREL80ReconAmounts(i3icol, 2), "#,##0.00"))
                                                    .Add("")
                                                    .Add("")
                                                    .Add("")
                                                    .Add(Format(dVALREREL80ReconAmounts(i3icol, 6), "#,##0.00"))
                                                    .Add(Format(dVALREREL80ReconAmounts(i3icol, 7), "#,##0.00"))

                                                    .Add("")
                                                    .Add("")
                                                    .Add("")
                                                    .Add("")
                                                End With
                                                If binnermonthsOkayToDisplayListView Then
                                                    modLVAdd(ListView1, pfunLVBlue(lvites, 3, "3", False))
                                                End If


                                            End If
                                            ' Only rows that produced a line are cleared, so a
                                            ' suppressed memo row or row 5 keeps its amounts into
                                            ' the next record.
                                            For iGroupMonthCounter = 0 To 7
                                                dVALREREL80ReconAmounts(i3icol, iGroupMonthCounter) = 0
                                            Next

                                        End If

                                    Next

                                    ' With recon display on, each record's recon block ends with a
                                    ' blank separator row registered as "Group" in alIDindex.
                                    If CBReconDisplay.Checked Then
                                        alIDindex.Add("Group")

                                        lvites = New ListViewItem("")
                                        With lvites.SubItems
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
                                            modLVAdd(ListView1, pfunLVBlue(lvites, 3, "3", False))
                                        End If


                                    End If
                                End If

                                ' A row counts as okay only if everything in this Try completed.
                                ' If a later step throws, the count is unchanged, but the totals
                                ' already added above stay.
                                iRecordsOkayCount += 1
                            Catch ex As Exception
                                ex.ToString()

                            End Try
                        Else
                            ' A rejected row counts as an error only when the validator raised
                            ' iAmImportErrorCount. Once the count goes past iMaximumErrorsAllowed,
                            ' e.g. the 11th error when 10 are allowed, the import stops.
                            If itempAmImportErrorCount < iAmImportErrorCount Then

                                bThereWereErrors = True

                                If iAmImportErrorCount > iMaximumErrorsAllowed Then
                                    qsubImportErrorCountExceeded(99)
                                    sRTB2 = sRTB2 & cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                                    sRTB2 = sRTB2 & "Please fix problem and import again." & smFeed
                                    iStopProcessing = 1

                                    Exit For


                                End If
                            End If
                        End If
                        ' The imMaxImport cap is checked after every row. The warning is written
                        ' only when more rows were pasted than the cap, so pasting exactly
                        ' imMaxImport rows ends quietly.
                        If iRecordsOkayCount >= imMaxImport Then
                            If alPastedArray.Count > imMaxImport Then

                                sRTB2 = sRTB2 & cmRed & "Maximum import count of " & imMaxImport & " records has been reached." & smFeed
                                bThereWereErrors = True

                            End If
                            iStopProcessing = 1
                            Exit For
                        End If

                    Next ibreak
                    ' Carries a stop requested inside the one-pass loop out to the row loop.
                    If iStopProcessing = 1 Then
                        Exit For
                    End If
                Next i
                modLVDone(ListView1)
            End If

            If bmCancelPBar = False Then
                ' If errors went past the limit, this whole recap and summary section is skipped,
                ' and the report keeps only the error-count message. Otherwise the count is
                ' printed and reset to zero here.
                If iAmImportErrorCount <= iMaximumErrorsAllowed Then

                    If iAmImportErrorCount > 0 Then
                        sRTB2 = sRTB2 & smFeed
                        sRTB2 = sRTB2 & cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                        iAmImportErrorCount = 0
                        sRTB2 = sRTB2 & smFeed
                    End If
                    ' The file-level recon report appears only outside VALREREL82 mode, in
                    ' single-record mode, and when a fee column is selected (column number 0 or
                    ' above).
                    If bmVALREREL80isVALREREL82 = False And bmVALREREL10CreateMultipleRecordsForMultipleFees = False Then
                        If imVALREREL10ImportMultipleFeesColumnNumber >= 0 Then
                            lvites = New ListViewItem("EXCEL RECON REPORT FOR: " & ListView1.Columns(3).Text)
                            lvites.BackColor = ModColorST2

                            With lvites.SubItems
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
                                ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvites, 3, "3", False))
                            End If

                            ' sScheduleTotalLines holds one entry per total row, separated by
                            ' smdot, with the row's text and subitems joined by cmChar. Two rows
                            ' with two subitems each give
                            ' "A{cmChar}x{cmChar}y{smdot}B{cmChar}u{cmChar}v".
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines = sScheduleTotalLines & smdot
                            End If

                            sScheduleTotalLines = sScheduleTotalLines & lvites.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            Dim icolrecap As Integer
                            For icolrecap = 1 To lvites.SubItems.Count - 1
                                sScheduleTotalLines = sScheduleTotalLines & cmChar & lvites.SubItems(icolrecap).Text
                            Next

                            Dim iGroupMonthCounter As Integer = 0
                            Dim iRecons As Integer = 0
                            For iGroupMonthCounter = 0 To 7

                                ' Recomputes the end balance row from the summed beginning,
                                ' additions and reductions, so the file-level end line agrees with
                                ' the other summed lines rather than with the sum of per-record
                                ' end rows.
                                dVALREREL80ReconAmountsDuplicate(6, iGroupMonthCounter) = dVALREREL80ReconAmountsDuplicate(1, iGroupMonthCounter) + dVALREREL80ReconAmountsDuplicate(2, iGroupMonthCounter) - dVALREREL80ReconAmountsDuplicate(4, iGroupMonthCounter)
                            Next


                            For iRecons = 1 To 6
                                Dim sRecon As String = ""
                                Dim i3icol As Integer = iRecons
                                Select Case iRecons
                                    Case 1
                                        sRecon = "Beginning of period balance"
                                        i3icol = 1
                                    Case 2
                                        sRecon = "Plus new loans + renewals + modifications"
                                        i3icol = 2

                                    Case 6
                                        sRecon = "Memo item: Non-amortized deferral added to renewals, modifications"
                                        i3icol = 3
                                        If dVALREREL80ReconAmountsDuplicate(3, 7) = 0 Then
                                            sRecon = ""
                                        End If
                                    Case 3
                                        sRecon = "Minus maturities + early payoffs + renew/modify replaced"
                                        i3icol = 4
                                    Case 4
                                        sRecon = ""
                                        i3icol = 5
                                    Case 5
                                        sRecon = "End of period balance"
                                        i3icol = 6


                                End Select
                                If sRecon <> "" Then


                                    ' Every printed file-level recon line registers "Group" in
                                    ' alIDindex, whether or not CBReconDisplay is checked.
                                    alIDindex.Add("Group")

                                    lvites = New ListViewItem(sRecon)
                                    With lvites.SubItems
                                        .Add("")
                                        .Add(Format(dVALREREL80ReconAmountsDuplicate(i3icol, 2), "#,##0.00"))
                                        .Add("")
                                        .Add("")
                                        .Add("")
                                        .Add(Format(dVALREREL80ReconAmountsDuplicate(i3icol, 6), "#,##0.00"))
                                        .Add(Format(dVALREREL80ReconAmountsDuplicate(i3icol, 7), "#,##0.00"))

                                        .Add("")
                                        .Add("")
                                        .Add("")
                                        .Add("")
                                    End With
                                    If binnermonthsOkayToDisplayListView Then
                                        ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvites, 3, "3", False))
                                    End If


                                    If sScheduleTotalLines <> "" Then
                                        sScheduleTotalLines = sScheduleTotalLines & smdot
                                    End If

                                    sScheduleTotalLines = sScheduleTotalLines & lvites.SubItems(0).Text
                                    iAmScheduleTotalLines += 1


                                    For icolrecap = 1 To lvites.SubItems.Count - 1
                                        sScheduleTotalLines = sScheduleTotalLines & cmChar & lvites.SubItems(icolrecap).Text
                                    Next



                                    For iGroupMonthCounter = 0 To 7
                                        dVALREREL80ReconAmountsDuplicate(i3icol, iGroupMonthCounter) = 0
                                    Next

                                End If

                            Next



                        End If

                    End If

                    sRTB2 = sRTB2 & "Recap:" & smFeed

                    Dim iGroupLoop As Integer = 0
                    Dim totaltot As Integer = 0
                    Dim dYieldOUT As Double = 0
                    Dim dCouponOUT As Double = 0
                    Dim sWeightedCoupon As String
                    Dim sWeightedYield As String
                    Dim iRecapCount As Integer = 0
                    Dim sRecapTitle As String

                    ' Group 1 is D rows ("Total Income"), group 2 is P rows ("Total Expense") and
                    ' group 3 is all other codes ("Total at Face Value"). A group is printed only
                    ' when its row count in dmCount is above zero.
                    For iGroupLoop = 0 To 3
                        sRecapTitle = "None"
                        Dim sActionGroup As String = "N"


                        Dim iOpenPresPaid As Integer
                        Dim dTotInterest As Double

                        Select Case iGroupLoop
                            Case 0
                                iOpenPresPaid = 3

                            Case 1
                                sRecapTitle = "Total Income"
                                sActionGroup = "I"
                                iOpenPresPaid = 1
                                dTotInterest = dmCount(iOpenPresPaid, 2)

                            Case 2
                                sRecapTitle = "Total Expense"
                                sActionGroup = "E"
                                iOpenPresPaid = 2
                                dTotInterest = dmCount(iOpenPresPaid, 2)

                            Case 3
                                sActionGroup = "Z"
                                sRecapTitle = "Total at Face Value"


                                iOpenPresPaid = 3
                                dTotInterest = 0

                        End Select

                        If dmCount(iGroupLoop, 0) > 0 Then
                            sWeightedCoupon = ""
                            sWeightedYield = ""
                            sWeightedRatesInGroup = ""
                            ' Column 2 is the unsigned field 24 total; for the expense group it is
                            ' negated, so P rows totalling 100 appear as -100.00.
                            Dim dCouponWeighted As Double = dmCount(iGroupLoop, 2)


                            Select Case sActionGroup
                                Case "E"


                                    If dCouponWeighted <> 0 Then
                                        dCouponWeighted = dCouponWeighted * -1
                                    End If

                                    If dGroupTotIncomeRecognition <> 0 Then
                                        Try

                                            ' The expense coupon is the field-42-weighted average
                                            ' of field 1. For P rows with field 42 of 1000 and
                                            ' 3000 and field 1 of 4 and 6, that is (4000 + 18000)
                                            ' / 4000 = 5.50000. The yield below applies the same
                                            ' weighting to field 16.
                                            sWeightedCoupon = Format(dGroupTotIncomeRecognition / dGroupTotInterest, "#0.00000")

                                        Catch ex As Exception

                                        End Try

                                    End If
                                    If dGroupTotFaceOriginal = 0 Then

                                    Else
                                        Try

                                            sWeightedYield = Format(dGroupTotFaceOriginal / dGroupTotInterest, "#0.00000")

                                        Catch ex As Exception

                                        End Try
                                    End If


                                Case "I"

                                    If dGroupTempInterest <> 0 Then
                                        Try
                                            ' Income rates come from the D-row sums, in the same
                                            ' way as the expense rates come from the P-row sums.
                                            sWeightedCoupon = Format(dGroupTempInterest / dGroupTempFaceOriginal, "#0.00000")


                                        Catch ex As Exception

                                        End Try
                                    End If
                                    If dGroupTempOriginalProceeds = 0 Then

                                    Else
                                        Try
                                            sWeightedYield = Format(dGroupTempOriginalProceeds / dGroupTempFaceOriginal, "#0.00000")

                                        Catch ex As Exception

                                        End Try
                                    End If
                                Case "Z"

                                    If dTempInterest <> 0 Then
                                        Try

                                            ' The face-value group uses the sums for codes other
                                            ' than D and P.
                                            sWeightedCoupon = Format(dTempInterest / dTempFaceOriginal, "#0.00000")


                                        Catch ex As Exception


                                        End Try
                                    End If
                                    If dTempOriginalProceeds <> 0 Then
                                        Try
                                            sWeightedYield = Format(dTempOriginalProceeds / dTempFaceOriginal, "#0.00000")

                                        Catch ex As Exception

                                        End Try

                                    End If

                            End Select

                            ' The title carries the count, e.g. "Total Income   Count: 3".
                            ' sWeightedRatesInGroup keeps this text for the report, without the
                            ' "Rates are $Weighted" suffix.
                            sRecapTitle = sRecapTitle & "   Count: " & Format(dmCount(iGroupLoop, 0), "#0")
                            sWeightedRatesInGroup = sRecapTitle

                            If sWeightedYield <> "" Or sWeightedCoupon <> "" Then
                                sRecapTitle = sRecapTitle & "   Rates are $Weighted"

                            End If

                            ' Outside VALREREL82 mode the coupon rate column is left blank.
                            If bmVALREREL80isVALREREL82 = False Then
                                sWeightedCoupon = ""
                            End If
                            lvites = New ListViewItem(sRecapTitle)

                            ' Groups 1 to 3 are shaded and pass through pfunLVBlue only when list
                            ' display is on; a group 0 row would be added directly.
                            If iGroupLoop = 1 Or iGroupLoop = 2 Or iGroupLoop = 3 Then
                                lvites.BackColor = ModColorST2

                            End If

                            With lvites
                                ' Recap subitems: 1 weighted yield, 2 column 1 total, 3 signed
                                ' field 24 total, 4 to 7 columns 3 to 6, then two blanks, the
                                ' weighted coupon, the group letter (I, E or Z), and a blank.
                                .SubItems.Add(sWeightedYield)

                                .SubItems.Add(Format(dmCount(iGroupLoop, 1), "#,##0.00"))
                                .SubItems.Add(Format(dCouponWeighted, "#,##0.00"))

                                .SubItems.Add(Format(dmCount(iGroupLoop, 3), "#,##0.00"))
                                .SubItems.Add(Format(dmCount(iGroupLoop, 4), "#,##0.00"))
                                .SubItems.Add(Format(dmCount(iGroupLoop, 5), "#,##0.00"))
                                .SubItems.Add(Format(dmCount(iGroupLoop, 6), "#,##0.00"))


                                .SubItems.Add(" ")

                                .SubItems.Add(" ")
                                .SubItems.Add(sWeightedCoupon)

                                .SubItems.Add(sActionGroup)
                                .SubItems.Add("")


                            End With
                            If iGroupLoop = 1 Or iGroupLoop = 2 Or iGroupLoop = 3 Then
                                If binnermonthsOkayToDisplayListView Then
                                    ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvites, 3, "3", False))
                                End If
                            Else
                                ModInvokeListViewAddItem(ListView1, lvites)
                            End If

                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines = sScheduleTotalLines & smdot
                            End If

                            sScheduleTotalLines = sScheduleTotalLines & lvites.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            Dim icolrecap As Integer
                            For icolrecap = 1 To lvites.SubItems.Count - 1
                                sScheduleTotalLines = sScheduleTotalLines & cmChar & lvites.SubItems(icolrecap).Text


                            Next

                            ' For the income and expense groups, the report repeats the group
                            ' title with the subitem 2 total, the signed recognition total under
                            ' column 3's header, and the field 42 total (subitem 6) under
                            ' sPrincipal.
                            If iGroupLoop = 1 Or iGroupLoop = 2 Then
                                sRTB2 = sRTB2 & sWeightedRatesInGroup & " for " & lvites.SubItems(2).Text & smFeed
                                sRTB2 = sRTB2 & ListView1.Columns(3).Text & " recognition: " & lvites.SubItems(3).Text & smFeed

                                sRTB2 = sRTB2 & sPrincipal & ": " & lvites.SubItems(6).Text & smFeed
                            Else
                                sRTB2 = sRTB2 & sWeightedRatesInGroup & smFeed

                                sRTB2 = sRTB2 & sPrincipal & ": " & lvites.SubItems(6).Text & smFeed
                            End If

                            sRTB2 = sRTB2 & "-------------------" & smFeed

                        End If

                    Next iGroupLoop
                    Dim iKnt As Integer = 0
                    For iGroupLoop = 0 To 3
                        If dmCount(iGroupLoop, 0) > 0 Then
                            iKnt = iKnt + 1
                        End If
                    Next

                    ' The file total row appears only when at least two groups have rows, since
                    ' with one group it would repeat that group's line.
                    If iKnt > 1 Then
                        Try
                            Dim sTotalTotalLine As String
                            sTotalTotalLine = " Total File   Count: " & Format(dmCount(0, 0) + dmCount(1, 0) + dmCount(2, 0) + dmCount(3, 0), "") & "   Rates are $Weighted"
                            sWeightedRatesInGroup = ""
                            Try
                                ' The file coupon is the field42-weighted field1, shown only
                                ' in VALREREL82 mode. Otherwise the running original totals take
                                ' its column.
                                If dERATEEXT <> 0 And iWeightedOriginalTotCount <> 0 And bmVALREREL80isVALREREL82 = True Then

                                    sWeightedCoupon = Format(dERATEEXT / iWeightedOriginalTotCount, "#0.00000")

                                Else

                                    sWeightedRatesInGroup = ""
                                    sWeightedCoupon = ""

                                    If bmVALREREL80isVALREREL82 = False Then
                                        sWeightedCoupon = Format(dVALREREL80TrackRunningOriginalTotals, "#,##0.00")
                                    End If

                                End If
                                sWeightedYield = ""
                                ' The file yield is the field-42-weighted field 16 across all
                                ' non-"*" rows with positive field 42, whatever their action.
                                If dOPEXT <> 0 And iWeightedOriginalTotCount <> 0 Then
                                    sWeightedYield = Format(dOPEXT / iWeightedOriginalTotCount, "#0.00000")
                                Else
                                    sWeightedRatesInGroup = ""
                                    sWeightedYield = ""
                                End If
                            Catch ex As Exception
                                sWeightedRatesInGroup = ""
                                sWeightedCoupon = ""
                                sWeightedYield = ""
                            End Try
                            lvites = New ListViewItem(sTotalTotalLine)
                            lvites.BackColor = ModColorST2

                            With lvites
                                .SubItems.Add(sWeightedYield)

                                .SubItems.Add(Format(dmCount(0, 1) + dmCount(1, 1) + dmCount(2, 1) + dmCount(3, 1), "#,##0.00"))
                                ' dmCount keeps field 24 unsigned, so the file total subtracts the
                                ' expense group here. Income 500, expense 200 and other 50 give
                                ' 350.00.
                                .SubItems.Add(Format(dmCount(0, 2) + dmCount(1, 2) - dmCount(2, 2) + dmCount(3, 2), "#,##0.00"))
                                .SubItems.Add(Format(dmCount(0, 3) + dmCount(1, 3) + dmCount(2, 3) + dmCount(3, 3), "#,##0.00"))
                                .SubItems.Add(Format(dmCount(0, 4) + dmCount(1, 4) + dmCount(2, 4) + dmCount(3, 4), "#,##0.00"))
                                .SubItems.Add(Format(dmCount(0, 5) + dmCount(1, 5) + dmCount(2, 5) + dmCount(3, 5), "#,##0.00"))
                                .SubItems.Add(Format(dmCount(0, 6) + dmCount(1, 6) + dmCount(2, 6) + dmCount(3, 6), "#,##0.00"))


                                .SubItems.Add(" ")


                                .SubItems.Add(sWeightedRatesInGroup)
                                .SubItems.Add(sWeightedCoupon)

                                .SubItems.Add("T")
                                .SubItems.Add("")

                            End With

                            If binnermonthsOkayToDisplayListView Then
                                ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvites, 3, "3", False))
                            End If

                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines = sScheduleTotalLines & smdot
                            End If

                            sScheduleTotalLines = sScheduleTotalLines & lvites.SubItems(0).Text
                            iAmScheduleTotalLines += 1

                            Dim icolrecap As Integer
                            For icolrecap = 1 To lvites.SubItems.Count - 1
                                sScheduleTotalLines = sScheduleTotalLines & cmChar & lvites.SubItems(icolrecap).Text
                            Next

                            ' Income recognition is the D-group field 24 total and fee recognition
                            ' is the P-group total. The calculated-interest figure sums column 6
                            ' (subitem 7, proceeds or coupon interest) over groups 1 to 3.
                            dTotIncomeRecognition = dmCount(1, 2)

                            dTotFeeRecognition = dmCount(2, 2)
                            dTotExpenseRecognition = dmCount(1, 6) + dmCount(2, 6) + dmCount(3, 6)


                            Dim dAdjust As Double = dmCount(1, 8) + dmCount(2, 8) + dmCount(3, 8)
                            Dim iAdjCount As Integer = 0

                            ' The six-line recap appears only in VALREREL82 mode. "skip" marks a
                            ' line that is left out.
                            If bmVALREREL80isVALREREL82 = True Then
                                For iAdjCount = 1 To 6

                                    sRecapTitle = ""
                                    Dim sRecapTitleAmount As String = ""
                                    Select Case iAdjCount
                                        Case 1

                                            sRecapTitle = "Recap"
                                            If bmCostBasisAccounting = True Then
                                            End If

                                            sRecapTitle = sRecapTitle & " for " & ListView1.Columns(3).Text

                                            sRecapTitleAmount = ""
                                        Case 2
                                            ' With field 46 active, the recap lines read as a sum:
                                            ' "Earned (calculated) Interest", "Plus Income
                                            ' recognition", "Minus Expense recognition".
                                            If bField46Active = True Then
                                                sRecapTitle = "Earned (calculated) "
                                            Else
                                                sRecapTitle = "Calculated "
                                            End If
                                            sRecapTitle = sRecapTitle & "Interest"

                                            sRecapTitleAmount = Format(dTotExpenseRecognition, "#,##0.00")

                                        Case 3
                                            If bField46Active = True Then
                                                sRecapTitle = "Plus "
                                            End If
                                            sRecapTitle = sRecapTitle & "Income recognition"


                                            sRecapTitleAmount = Format(dTotIncomeRecognition, "#,##0.00")
                                            If bDoingIssueCosts = True Or bColumnFisIssueCosts = True Then

                                            End If
                                            If bColumnFisAcquisitionCosts = True Then
                                                If dTotIncomeRecognition = 0 Then
                                                    sRecapTitle = "skip"
                                                    sRecapTitleAmount = ""
                                                End If

                                            End If

                                        Case 4
                                            If bField46Active = True Then
                                                sRecapTitle = "Minus "
                                            End If


                                            sRecapTitle = sRecapTitle & "Expense recognition"
                                            If bColumnFisAcquisitionCosts = True Then

                                            End If
                                            ' Expense recognition is shown negated, matching the
                                            ' sign it takes in the NET line.
                                            sRecapTitleAmount = Format(dTotFeeRecognition * -1, "#,##0.00")

                                            If bDoingIssueCosts = True Or bColumnFisIssueCosts = True Then
                                                If dTotFeeRecognition = 0 Then
                                                    sRecapTitle = "skip"
                                                    sRecapTitleAmount = ""

                                                End If

                                            End If
                                        Case 5

                                            sRecapTitle = "skip"

                                        Case 6


                                            sRecapTitle = "NET for Period"

                                            ' NET = calculated interest + income recognition - fee
                                            ' recognition + adjustment. For 300, 500 and 200 with
                                            ' no adjustment, that is 600.00.
                                            sRecapTitleAmount = Format(dTotExpenseRecognition + dTotIncomeRecognition - dTotFeeRecognition + dAdjust, "#,##0.00")

                                            If bDoingIssueCosts = True Or bColumnFisIssueCosts = True Then

                                            End If
                                            If bColumnFisAcquisitionCosts = True Then

                                            End If

                                    End Select
                                    If sRecapTitle <> "skip" Then

                                        lvites = New ListViewItem(sRecapTitle)
                                        ' Per-subitem background colors take effect only when
                                        ' UseItemStyleForSubItems is False, so the first four
                                        ' cells of each titled line can be shaded on their own.
                                        lvites.UseItemStyleForSubItems = False

                                        With lvites
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add(sRecapTitleAmount)

                                            If sRecapTitle <> "" Then
                                                .SubItems(0).BackColor = ModColorST3
                                                .SubItems(1).BackColor = ModColorST3
                                                .SubItems(2).BackColor = ModColorST3
                                                .SubItems(3).BackColor = ModColorST3

                                            End If


                                            If iAdjCount = 4 And dTotFeeRecognition <> 0 And dTotIncomeRecognition <> 0 Then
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
                                            ModInvokeListViewAddItem(ListView1, lvites)
                                        End If

                                        If sScheduleTotalLines <> "" Then
                                            sScheduleTotalLines = sScheduleTotalLines & smdot
                                        End If

                                        sScheduleTotalLines = sScheduleTotalLines & lvites.SubItems(0).Text

                                        iAmScheduleTotalLines += 1

                                        For icolrecap = 1 To lvites.SubItems.Count - 1
                                            sScheduleTotalLines = sScheduleTotalLines & cmChar & lvites.SubItems(icolrecap).Text
                                        Next

                                    End If
                                Next
                            End If

                        Catch ex As Exception

                        End Try
                    End If


                    ' The closing summary needs at least one accepted row. Its principal total
                    ' sums column 5, the field 42 totals, over all groups.
                    If iRecordsOkayCount > 0 Then

                        Dim dTotTot As Double = 0
                        Dim itotaltot As Integer = 0
                        For itotaltot = 0 To 3
                            dTotTot += dmCount(itotaltot, 5)
                        Next

                        sRTB2 = sRTB2 & "Total OK Count: " & iRecordsOkayCount & smFeed
                        sRTB2 = sRTB2 & sPrincipal & ": " & Format(dTotTot, "#,##0.00") & smFeed


                        If iWeightedOriginalTotCount > 0 And bmVALREREL80isVALREREL82 = True Then

                            Try

                                If bmVALREREL80isVALREREL82 = True Then

                                End If

                            Catch ex As Exception


                            End Try
                        End If
                        ' Explains in the report why matured and early-paid records are treated
                        ' separately from the weighted-rate figures.
                        If iMatured > 0 Or iMaturedEarly > 0 Then
                            sRTB2 = sRTB2 & smFeed
                            sRTB2 = sRTB2 & "Matured and paid off records:" & smFeed
                            sRTB2 = sRTB2 & "     These records are not included in any $Weighted rate calculations at the Group and Totals level." & smFeed
                            sRTB2 = sRTB2 & "     These records will show a remaining Face Value in their Maturity month on the basis the funds have not been received yet.  In subsequent months, Face Falue will drop to zero." & smFeed
                            sRTB2 = sRTB2 & smFeed
                        End If

                        If bmVALREREL80isVALREREL82 = False Then
                            sRTB2 = sRTB2 & "Note:  " & ListView1.Columns(3).Text & " recognition can appear inflated due to recognition within a month prior to a Renewal or Modification day." & smFeed
                        End If
                        If iSecondPeriodMonths > 1 Then
                            sRTB2 = sRTB2 & "Balances are " & Chr(34) & "as of" & Chr(34) & " ending month." & smFeed
                        End If
                        sRTB2 = sRTB2 & smFeed & "Double click any record to view an amortization schedule." & smFeed

                        ' The fee column number picks the header suffix: 0 gives "Deferral (B-F)",
                        ' 2 gives "Deferral 3(T-U)", and 5 appends "ALL". The resulting title is
                        ' kept in smVALREREL10DeferralDescription.
                        If bmVALREREL10ImportMultipleFees Then

                            sRTB2 = sRTB2 & smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
                            Dim sColumnTitle As String = "Deferral"
                            Dim sColumnTitleImported As String = "Imported"
                            Dim sFeeScheduleDescription As String = ""

                            Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                Case 0
                                    sColumnTitle = sColumnTitle & " (B-F)"
                                    sColumnTitleImported = sColumnTitleImported & " (B-F)"
                                Case 1
                                    sColumnTitle = sColumnTitle & " 2(P-Q)"
                                    sColumnTitleImported = sColumnTitleImported & " 2(P-Q)"
                                Case 2
                                    sColumnTitle = sColumnTitle & " 3(T-U)"
                                    sColumnTitleImported = sColumnTitleImported & " 3(T-U)"
                                Case 3
                                    sColumnTitle = sColumnTitle & " 4(X-Y)"
                                    sColumnTitleImported = sColumnTitleImported & " 4(X-Y)"
                                Case 4
                                    sColumnTitle = sColumnTitle & " 5(AB-AC)"
                                    sColumnTitleImported = sColumnTitleImported & " 5(AB-AC)"
                                Case 5
                                    sColumnTitle = sColumnTitle & "ALL"

                            End Select

                            If bmVALREREL80isVALREREL82 = True Then
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(2).Text = sColumnTitle)
                                If bmMarketing = True Then
                                    ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(2).Text = "Deferral")

                                End If

                            Else
                                ' Outside VALREREL82 mode, columns 2 and 10 are renamed to
                                ' "Deferral" and "Running Deferral", matching the deferral balance
                                ' and running deferral subitems written for each row.
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(2).Text = "Deferral")

                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(10).Text = "Running Deferral")


                                If bImportFileIsEltaLioMasterSheet = True Then

                                    Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                        Case 0, 1, 2, 3, 4
                                            ' The fee column number is zero-based, while
                                            ' smVALREREL10ColumnHeadersPTX is read one position
                                            ' higher.
                                            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(2).Text = smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1))
                                            ' Reads the header back from column 2, so a
                                            ' master-sheet import stores the header text it took
                                            ' from smVALREREL10ColumnHeadersPTX.
                                            sColumnTitle = ListView1.Columns(2).Text
                                    End Select
                                End If

                            End If
                            smVALREREL10DeferralDescription = sColumnTitle
                        End If
                        ' Because the error count was reset after it was printed, this warning
                        ' appears whenever bThereWereErrors is set, whether from validator errors
                        ' or from the demo or maximum-count limits.
                        If bThereWereErrors = True And iAmImportErrorCount = 0 Then

                            sRTB2 = sRTB2 & cmBold & cmRed & "Errors:" & smFeed
                            sRTB2 = sRTB2 & cmBold & cmRed & "Please scroll up and review error(s)." & smFeed

                            sRTB2 = sRTB2 & cmBold & cmRed & "     Records with an error were excluded from the listing.  The file must be imported again to included these records in any calculations." & smFeed
                        End If

                        ' A shaded error row is added to the list and to sScheduleTotalLines, so
                        ' the totals show that some rows were not included.
                        If bThereWereErrors Then
                            lvites = New ListViewItem("Error(s):  All records not accounted for")

                            With lvites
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
                            lvites.UseItemStyleForSubItems = False
                            lvites.SubItems(0).BackColor = FColors.LblError.BackColor
                            If binnermonthsOkayToDisplayListView Then
                                ModInvokeListViewAddItem(ListView1, lvites)
                            End If
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines = sScheduleTotalLines & smdot
                            End If
                            sScheduleTotalLines = sScheduleTotalLines & lvites.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            Dim icolrecap As Integer
                            For icolrecap = 1 To lvites.SubItems.Count - 1
                                sScheduleTotalLines = sScheduleTotalLines & cmChar & lvites.SubItems(icolrecap).Text
                            Next

                            ' When more than one calendar month is being calculated, bmCancelPBar
                            ' is set instead of showing the dialog; otherwise qsubOK reports the
                            ' errors.
                            If iWasNumberOfCalendarMonthsToCalculate > 1 Then
                                bmCancelPBar = True

                            Else
                                Dim sMess3 As String = "One or more errors." & smFeed
                                sMess3 = sMess3 & "All records not accounted for." & smFeed
                                sMess3 = sMess3 & "    Please review message that will appear in the upper left white box." & smFeed
                                qsubOK(sMess3, "Errors detected")
                            End If

                        End If
                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                            Label1.Visible = True
                            Label1.BringToFront()
                            Label1.Refresh()
                        End Sub)

                    Else
                        sRTB2 = sRTB2 & "No records detected." & smFeed



                    End If
                    ' bErrorWithImport is only ever set here, never cleared, so it stays True once
                    ' any run reports errors.
                    If bThereWereErrors = True Then
                        bErrorWithImport = True
                    End If
                    If iAmImportErrorCount > 0 Then
                        sRTB2 = sRTB2 & cmRed & "Error rows count: " & iAmImportErrorCount & smFeed

                    End If
                    ' Outside VALREREL82 mode, a master sheet reports its imported gross proceeds.
                    ' Other files report the running face value and proceeds totals, each only
                    ' when nonzero.
                    If bmVALREREL80isVALREREL82 = False Then
                        If bImportFileIsEltaLioMasterSheet = True Then
                            If dmImportedGrossProceeds > 0 Then
                                sRTB2 = sRTB2 & smFeed
                                sRTB2 = sRTB2 & "Total Gross Proceeds column G: " & Format(dmImportedGrossProceeds, "#,##0.00") & smFeed
                            End If
                        Else
                            If dVALREREL80TrackRunningOriginalAndNewLoanBalances <> 0 Then
                                sRTB2 = sRTB2 & "Total running Face Values: " & Format(dVALREREL80TrackRunningOriginalAndNewLoanBalances, "#,##0.00") & smFeed
                            End If
                            If dVALREREL80TrackRunningOriginalAndNewProceeds <> 0 Then
                                sRTB2 = sRTB2 & "Total running Proceeds: " & Format(dVALREREL80TrackRunningOriginalAndNewProceeds, "#,##0.00") & smFeed
                            End If


                        End If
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

        ' The report reaches RTB2 only when list display is enabled; sRTB2 is built either way.
        If binnermonthsOkayToDisplayListView Then
            ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
        End If

        ' Restores sCalcDate after the period date was moved for second-pass or inner-month work.
        ' When rows existed, this restores the DP1 date set above.
        sCalcDate = sOriginalCalcDate
        ' Passing the row count + 1 moves the progress bar past its last row update.
        qsubPBar(alPastedArray.Count + 1, 0, " ")
        ModInvokeListViewEndUpdate(ListView1)
        If binnermonthsOkayToDisplayListView Then
            ModInvokeDelegates.ModInvokeFormStep(Me, AddressOf ListView1.Refresh)
        End If


    End Sub


End Class
