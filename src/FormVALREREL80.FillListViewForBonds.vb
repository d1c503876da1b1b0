' Turns the pasted bond rows in alPastedArray into ListView1 rows, per-type totals, optional Excel
' recon blocks and a plain-text summary held in sRTB2, for either a single calculation period or
' one inner month of a multi-month run. Each row is parsed by pfunIsSamRecordOkayForBonds, which
' leaves its fields in samRecord. The loop then signs the interest, adds the list row, and folds
' its values into totalTotals, Group, dGroupTotals and a set of weighted-rate sums, which the
' recap and Total File rows read after the loop. Every recap and total row is also serialized into
' sScheduleTotalLines, and all control changes go through the ModInvokeDelegates helpers. The
' ListView begin/end update and modLVStart/modLVDone calls are paired around the work, and
' sCalcDate is shifted for second-pass months but put back before the method returns.
Partial Public Class FormVALREREL80
    Inherits MasterForm
    ''' <summary>
    ''' Works in three phases: a per-row loop that validates, lists and totals each record; a block
    ''' that writes the Excel recon report, the recap rows per rate type and the Total File row; and
    ''' a text summary for RTB2. It returns nothing. Its results are the ListView contents and form
    ''' fields such as sRTB2, sScheduleTotalLines, iAmScheduleTotalLines, Group, dGroupTotals,
    ''' bErrorWithImport and the multiple-fee totals.
    ''' </summary>
    Private Sub psubFillListViewForBonds()
        ' Grand face value for the summary text. It is only filled when at least one record was
        ' accepted, by adding column 5 of every totalTotals bucket.
        Dim dTempTotalFaceValue As Double
        ' ReDim without Preserve gives a zeroed matrix on every call. Rows 1 to 6 are recon lines
        ' and columns 0 to 7 are amounts. Row 6 is rebuilt as row 1 + row 2 - row 4 before each
        ' recon display, and only columns 2, 6 and 7 are shown.
        ReDim dVALREREL80ReconAmounts(6, 7)
        ' Sums every record's recon matrix over the whole run, so the file-level Excel recon
        ' report after the loop shows totals rather than the last record's figures.
        Dim dGroupReconBeginningBalances(6, 7) As Double
        ' These running figures start from zero on each call. Within this method only the first
        ' one is increased, once per accepted record. The other two are printed in the summary
        ' only when they are nonzero.
        dVALREREL80TrackRunningOriginalTotals = 0
        dVALREREL80TrackRunningOriginalAndNewLoanBalances = 0
        dVALREREL80TrackRunningOriginalAndNewProceeds = 0 ' #########################################################################################

        ' Control property changes in this method are made inside delegates handed to
        ' ModInvokeDelegates helpers, not by setting the controls directly.
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
            RB1.Checked = True

            GroupBox2.Visible = False
        End Sub)

        ' #########################################################################################
        ibShortCountOkayToImport = 0
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() Cursor = Cursors.WaitCursor)
        iExcludedRecordsCount = 0
        iTotalRecordsExcluded = 0

        ' #########################################################################################

        bColumnFisIssueCosts = False

        ' Group(1) counts records, including those hidden by the RB9 date filter. Group(2) to
        ' Group(7) add up list columns 2 to 7, and Group(9) and Group(10) add up face and face
        ' times samRecord(1). All start at zero here.
        ReDim Group(14)
        ' dGroupTotals is indexed by rate type (1 = D, 2 = P, 3 = anything else) and by column: 0
        ' holds the count and 1 to 6 hold the same column sums as totalTotals.
        ' dGroupTotalExtensions holds face-weighted extensions per rate type.
        ReDim dGroupTotals(3, 14)
        ReDim dGroupTotalExtensions(3, 3)
        bGroupTotalsShowedMultipleIDsTotals = False

        ' Paired with ModInvokeListViewEndUpdate at the end of the method, which runs on every
        ' path, including cancel and no records.
        Call modInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        Dim i As Integer
        Select Case smUSCchoice
            Case "21" ' amortize bonds
            Case Else
        End Select
        bThereWereErrors = False
        i = 0
        alGraph = New System.Collections.ArrayList
        ' The summary text is rebuilt from scratch on each call and is pushed into RTB2 only at
        ' the end, and only when inner-month display is allowed.
        sRTB2 = "" ' #########################################################################################
        ' Each recap or total row is stored as its cell texts joined by cmChar, with smdot between
        ' rows. iAmScheduleTotalLines counts the stored rows.
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0


        Dim j As Integer
        Dim lvi As System.Windows.Forms.ListViewItem
        ' totalTotals is indexed by bucket and column: 1 = D (income), 2 = P (expense), 3 = any
        ' other rate type. Column 0 is the count and columns 1 to 6 are column sums. The loop only
        ' ever uses buckets 1 to 3, so bucket 0 stays at zero.
        Dim totalTotals(3, 10) As Double
        Dim iInteger As Integer

        Dim slp As New System.Collections.ArrayList

        bUseYield = False
        ' Yield mode is on only for the USC choice "12". Every other choice leaves it off.
        If smUSCchoice = "12" Then bUseYield = True

        Dim iNumberOfRecords As Integer = 0
        iAmImportErrorCount = 0

        Dim sTempCalculationDate As String = sCalcDate
        Dim dTempAccumulatedAcquisitionCosts As Double
        Dim dTempAccumulatedPremiumOrDiscount As Double
        Dim dTempAccumulatedIssueCosts As Double
        Dim dTempGroupBeginningFaceValue As Double
        Dim dTempIncomeFaceValue As Double
        Dim dTempExpenseFaceValue As Double
        Dim dTotalStandardAmortizeAmounts As Double
        Dim dTempAccumulatedDeferralFee As Double
        Dim dTempAccumulatedBeginningDeferralFee As Double
        Dim dTempAccumulatedEndingDeferralFee As Double
        Dim dTempAccumulatedOriginalDeferralFee As Double
        Dim dTempGroupEndingFaceValue As Double


        ' #########################################################################################
        Dim sMethodRateA As String = ""
        Dim sNetRateA As String = ""
        Dim sMethodRateB As String = ""

        Dim dTempRateExtensionTotal As Double
        Dim dTempFaceValueTotal As Double
        Dim dTempElse As Double
        Dim dTempFairValue As Double
        Dim dTempTotalProrated As Double
        sCalculateDisplayMonth = ""

        ' Everything down to the summary runs only when rows were pasted. With an empty list the
        ' only result is the "No records were imported." message.
        If alPastedArray.Count > 0 Then
            ' The date picked in DP1, converted to MDY form, becomes the start, end and
            ' amortize-through date for a single-period run.
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
            sWasDate = sCalcDate
            ReDim amCF(14)
            amCF(1) = sCalcDate 'start
            amCF(2) = sCalcDate 'end
            sParAmortizeThruDate = sCalcDate
            sVALREREL80CalendarStartMonth = sCalcDate
            sTempCalculationDate = sCalcDate
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = modfunGetAlphaMonthTickYear(sCalcDate))
            ' A first pass uses a one-month span, so the end month equals the start month.
            If Not bThisIsSecondPass Then
                sVALREREL80CalendarEndMonth = sCalcDate ' #########################################################################################
                alPass1Interest = New System.Collections.ArrayList ' we need this list to cache interest figures in case user cancels out of second pass
            Else
                ' 2 months or more
                If bCalculatingInnerMonths = False Then ' this will be executed only once, not once for each inner month
                    ' Builds a mid-month date by keeping the first three characters of the MDY
                    ' string (month and separator), putting in "15" as the day and keeping
                    ' everything from index 5 on, so "MM/DD/YYYY" becomes "MM/15/YYYY". That date
                    ' is then moved on iSecondPeriodMonths - 1 steps with modAddTime. Because day
                    ' 15 exists in every month, the shift never lands on a day the target month
                    ' lacks.
                    Dim d As System.DateTime = modAddTime(moddata.modGetDate(sCalcDate.Substring(0, 3) + "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1)
                    sCalcDate = ChangeDateToMDY(d)
                    sCalculateDisplayMonth = ShowAnyDate(sCalcDate)
                    sVALREREL80CalendarEndMonth = sCalcDate ' #########################################################################################
                    sParAmortizeThruDate = sCalcDate
                    Dim a As String
                    ' Header text for a multi-month span: the alpha start month, a dash, the end
                    ' month with tick year, and the month count in brackets. It is shown only when
                    ' the span is longer than one month.
                    a = modFunGetAlphaMonth(sTempCalculationDate) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
                    a &= "(" & iSecondPeriodMonths & "mos)"
                    If iSecondPeriodMonths > 1 Then
                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = a)
                    End If
                Else
                    ' For an inner month, the same mid-month date is moved by
                    ' iCalculatingInnerMonthNumber - 1 instead, so each inner month calculates
                    ' through its own month. The header still shows the full iSecondPeriodMonths
                    ' span.
                    Dim d As System.DateTime = modAddTime(moddata.modGetDate(sCalcDate.Substring(0, 3) + "15" & sCalcDate.Substring(5), True), iCalculatingInnerMonthNumber - 1, 1)
                    sCalcDate = ChangeDateToMDY(d)
                    sCalculateDisplayMonth = ShowAnyDate(sCalcDate)
                    sParAmortizeThruDate = sCalcDate
                    sVALREREL80CalendarEndMonth = sCalcDate ' #########################################################################################
                    Dim a As String
                    a = modFunGetAlphaMonth(sTempCalculationDate) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
                    a &= "(" & iSecondPeriodMonths & "mos)"
                    If iSecondPeriodMonths > 1 Then
                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = a)
                    End If
                End If
            End If
            '
            Dim sProgressBarText As String
            sProgressBarText = "Calculating each row "
            If bCalculatingInnerMonths Then
                sProgressBarText &= "for " & sCalculateDisplayMonth
            End If

            ' Starts the progress bar, with -1 as the position and the pasted row count as its
            ' maximum. The loop below advances it every few rows, and the final call at the end of
            ' the method moves it past the last row.
            qsubPBar(-1, alPastedArray.Count, sProgressBarText)
            Dim sChar As String
            sChar = " "

            sSingleWorksheetName = "" ' #########################################################################################

            sRTB2 = "Imported Rows count: " & Format(alPastedArray.Count, "#,##0") & smFeed ' #########################################################################################
            ' Start new RTB2 method, read from Excel FileNames and Sheets global ArrayList:
            If alExcelFileNamesAndSheets.Count > 0 Then
                Dim k As Integer
                ' Each entry is split on cmChar into a file name (part 0) and a sheet name (part
                ' 1). The file name is written for the first entry, or for every entry when
                ' multiple-file import is allowed. An entry with no second part writes its file
                ' name, then throws on the sheet, and the error is swallowed. sSingleWorksheetName
                ' ends up holding the last sheet listed.
                For k = 0 To alExcelFileNamesAndSheets.Count - 1
                    Try
                        Dim sTempArray() As String = Split(alExcelFileNamesAndSheets(k), cmChar, -1, CompareMethod.Text)
                        If k = 0 Or bmOkayToImportMultipleFiles Then
                            sRTB2 &= "Records file name:" & smFeed
                            sRTB2 &= sTempArray(0) & smFeed
                        End If
                        sRTB2 &= "     Sheet: " & sTempArray(1) & smFeed
                        sSingleWorksheetName = sTempArray(1)
                    Catch ex As Exception

                    End Try
                Next
            End If
            ' End new RTB2 method, read from Excel FileNames and Sheets global ArrayList:
            ' #########################################################################################
            sRTB2 &= smFeed
            ' The indexed-rates section is written only when index sheet names were loaded, with
            ' one "Sheet:" line per name.
            If alLiborNamesActualCase.Count > 0 Then
                sRTB2 &= "Indexed rates file name:  " & sIndexFileName & smFeed
                If sIndexFileUpdated <> "" Then
                    sRTB2 &= "File last updated: " & sIndexFileUpdated & smFeed
                End If

                Dim k As Integer
                For k = 0 To alLiborNamesActualCase.Count - 1
                    sRTB2 &= "     Sheet: " & alLiborNamesActualCase(k) & smFeed
                Next
                sRTB2 &= smFeed
            End If
            Dim iSkip As Integer
            iSkip = 1
            Try
                ' The copy-row box sets the row number handed to the validator as i + iSkip. Text
                ' that does not parse falls back to 1. For example, "3" with the first data row at
                ' i = 0 passes row 3.
                iSkip = CInt(CDbl(CInt(TboxCopyRow.Text)))
            Catch ex As Exception
                iSkip = 1
            End Try
            Dim iPastedHeaderRows As Integer = 0
            ' A copy row of "1" with more than one pasted row marks row 0 as a header, so the loop
            ' starts at index 1. Row 0 still gets an alReDoArray entry and a "0.00" interest
            ' entry, as accepted rows do, and if it parses as a record bFirstRowPastedOkay is set.
            If Trim(TboxCopyRow.Text) = "1" Then
                If alPastedArray.Count > 1 Then
                    iPastedHeaderRows = 1
                    iSkip = 1
                    alReDoArray.Add(alPastedArray(0))
                    alPass1Interest.Add("0.00")
                    If pfunIsSamRecordOkayForBonds(0, CStr(alPastedArray(0)), 0) Then
                        bFirstRowPastedOkay = True
                    End If
                End If
            End If
            Try
                ' Both column-type flags start false on every call. The recap uses them to decide
                ' whether a zero income line or a zero expense line is dropped.
                bColumnFisIssueCosts = False
                bColumnFisAcquisitionCosts = False
                ' first check the first column header ()
                Dim tempSamArray() As String = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                If UBound(tempSamArray) > 4 Then
                    If Len(tempSamArray(5)) > 3 Then
                        Select Case UCase(tempSamArray(5).Substring(0, 3))
                            Case "ISS"
                            Case "ACQ"
                        End Select
                    End If
                End If
            Catch ex As Exception

            End Try

            ' "???" means no multiple-fee ID has been seen yet, and the first accepted record
            ' replaces it. dFourFeesTotal(1) sums signed interest, (2) sums rate times face, and
            ' (3) sums face for the current fee ID.
            sFourFeesID = "???"
            dFourFeesTotal(1) = 0
            dFourFeesTotal(2) = 0
            dFourFeesTotal(3) = 0
            Dim dTempFourFeesTotalFace As Double = 0
            Dim dTempFourFeesNewInterestRate As Double = 0

            Dim ii As Integer
            Dim jj As Integer
            ' Only indices 1 to 3 are cleared because rate types are numbered 1 to 3 and extension
            ' kinds 1 to 3. Index 0 of these arrays is not used here.
            For ii = 1 To 3
                For jj = 1 To 3
                    dGroupTotalExtensions(ii, jj) = 0
                    dWorksheetTotalExtensions(ii, jj) = 0
                    dFileTotalExtensions(ii, jj) = 0
                Next
            Next

            ' #########################################################################################
            bField36GainOnSaleIsActive = False
            iField36GainOnSaleIsActive = 0
            dFileNetInterestYTD = 0

            bField47CashBasisBondWasSoldinaPriorYear = False
            iField47CashBasisBondWasSoldinaPriorYear = 0
            '
            sColumnHeaderError = ""
            Try
                ' The headers of columns 12 to 15 are blanked at the start of each run.
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(12).Text = "")
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(13).Text = "")
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(14).Text = "")
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(15).Text = "")
                '
                bField47Active = False '   TRUE IF COLUMN NAME EXISTS
                ifield47Column = 0 '           LISTVIEW COLUMN NUMBER THAT HOLDS VALUE
                '
                bField45Active = False '   TRUE IF COLUMN NAME EXISTS
                bField46Active = False ' TRUE IF COLUMN NAME EXISTS
                ifield45Column = 0 '           LISTVIEW COLUMN NUMBER THAT HOLDS VALUE
                ifield46Column = 0 '           LISTVIEW COLUMN NUMBER THAT HOLDS VALUE
                bExcelColumnHeaderError = False '   TRUE IF A COLUMN HEADER (IF WE EXPECT ONE) WAS NOT DETECTED
            Catch ex As Exception

            End Try

            ' A new list on each call, so investor entries never carry over from an earlier run.
            alVALREREL80InvestorSam = New System.Collections.ArrayList
            ' When a multi-month span crosses a year boundary, fields 45 and 47 are switched off.
            ' Both dates are MDY strings, so characters 6 to 9 are the four-digit year, and a
            ' start year that differs from the end year turns both fields off.
            If iSecondPeriodMonths > 1 Then
                Dim sTempWas As String = sWasDate.Substring(6, 4)
                Dim sTempParThru As String = sParAmortizeThruDate.Substring(6, 4)
                If sTempWas <> sTempParThru Then
                    bField45Active = False
                    ifield45Column = 0
                    bField47Active = False
                    ifield47Column = 0
                End If
            End If
            ' #########################################################################################

            If bmCancelPBar = False Then
                ' modLVStart is paired with modLVDone after the loop. A cancel calls modLVKill and
                ' leaves the loop, but modLVDone still runs afterwards.
                modListView.modLVStart()
                '
                Dim bStop3 As Boolean = False
                Dim iAgain As Integer
                Dim iPBarSkip As Double
                ' The progress bar is updated every 25 rows, or every 5 rows when fewer than 50
                ' rows were pasted. With 30 rows, updates fall on rows 5, 10, 15, 20, 25 and 30,
                ' and cancellation is only noticed at those points.
                iPBarSkip = 25
                If alPastedArray.Count < 50 Then iPBarSkip = 5
                For i = iPastedHeaderRows To alPastedArray.Count - 1
                    ' This loop runs exactly once, so that Exit For can work as "skip to the next
                    ' row", as the RB9 exclusion does. Stopping conditions also set bStop3, which
                    ' is checked after this loop to leave the outer row loop as well.
                    For iAgain = 1 To 1
                        If (i + 1) Mod iPBarSkip = 0 Then
                            qsubPBar(i + 1, 0, " ")
                            If bmCancelPBar Then
                                modListView.modLVKill()
                                bStop3 = True
                                Exit For
                            End If
                        End If

                        ' A snapshot of the error count. After a rejection it tells whether the
                        ' validator logged a new error or passed over the row without one.
                        iInteger = iAmImportErrorCount
                        ' The validator fills samRecord for this row. Fields used below include 30
                        ' (ID), 16 and 1 (rates), 24 (interest), 26 (accumulated amortization), 42
                        ' (the face amount in the weighted sums), 6 (rate type) and 3 and 22
                        ' (dates).
                        If pfunIsSamRecordOkayForBonds(i + iSkip, CStr(alPastedArray(i)), i) Then
                            Dim samID As String = samRecord(30)
                            ' Demo limit: the row that would push the accepted count past
                            ' ibShortCount stops the run with a red message. With a limit of 10,
                            ' the eleventh valid row stops it, so 10 rows are imported.
                            If bShortFile Then
                                If iNumberOfRecords + 1 > ibShortCount Then
                                    sRTB2 &= cmRed & "Demo maximum count has been exceeded.  Only " & ibShortCount & " records were imported." & smFeed
                                    bStop3 = True
                                    bThereWereErrors = True
                                    Exit For
                                End If
                            End If
                            '
                            If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                                ' In multiple-fee mode, the first accepted record sets the current
                                ' fee ID, with diamonds removed, and starts its face total.
                                If sFourFeesID = "???" Then
                                    sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                                    dTempFourFeesTotalFace += samRecord(42)
                                    Try
                                        dTempFourFeesNewInterestRate += 0
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If
                            '
                            alReDoArray.Add(alPastedArray(i))
                            Dim iTempTypeOfRate As Integer = 0
                            Select Case samRecord(6)
                                Case "D"
                                    iTempTypeOfRate = 1
                                Case "P"
                                    iTempTypeOfRate = 2
                                Case Else
                                    iTempTypeOfRate = 3
                            End Select
                            '
                            If Not bThisIsSecondPass Then
                                ' A first pass stores each row's interest as a Decimal for later
                                ' passes. Interest that does not convert is stored as the string
                                ' "0.00", so the list can hold both types.
                                Try
                                    alPass1Interest.Add(CDec(samRecord(24)))
                                Catch ex As Exception
                                    alPass1Interest.Add("0.00")
                                End Try
                            Else ' this is second pass
                                Try
                                    ' For inner months, alinnermonths keeps each row's interest
                                    ' carried over from earlier months. This month's amount is
                                    ' added to it and written back, and samRecord(24) is replaced
                                    ' with the total, so the row shows cumulative interest. For
                                    ' example, 100.00 carried plus 25.50 shows 125.50. Any failure
                                    ' in this block leaves samRecord(24) unchanged.
                                    If bCalculatingInnerMonths Then
                                        Dim decTemp As Decimal = alinnermonths(alReDoArray.Count - 1)
                                        Dim dTemp2 As Double = 1.0#
                                        ' P rows go into the graph amounts with a negative sign.
                                        ' The cumulative interest on the row itself is not negated
                                        ' here.
                                        If iTempTypeOfRate = 2 Then
                                            dTemp2 = -1.0#
                                        End If
                                        ' Only the first data row of the run sets the graph label
                                        ' for this pass. It is built from the MDY through-date as
                                        ' year, month number and alpha month.
                                        If i = iPastedHeaderRows Then
                                            smGraphRowDescriptions(iPass1LoopCounter) = sParAmortizeThruDate.Substring(6, 4) & "-" & sParAmortizeThruDate.Substring(0, 2) & "-" & modFunGetAlphaMonth(sParAmortizeThruDate)
                                        End If
                                        ' At loop counter 2, the amount already carried for the
                                        ' row is also added to slot 1 and to the overall slot 0.
                                        ' The current month's amount then goes to its own slot and
                                        ' to slot 0, so slot 0 holds the total across months.
                                        If iPass1LoopCounter = 2 Then
                                            imGraphMonthlyAmounts(1) += CDbl(decTemp) * dTemp2
                                            imGraphMonthlyAmounts(0) += CDbl(decTemp) * dTemp2
                                        End If
                                        imGraphMonthlyAmounts(iPass1LoopCounter) += CDbl(CDbl(samRecord(24)) * dTemp2)
                                        imGraphMonthlyAmounts(0) += CDbl(CDbl(samRecord(24)) * dTemp2)
                                        decTemp = CDec(samRecord(24)) + decTemp
                                        alinnermonths(alReDoArray.Count - 1) = decTemp
                                        samRecord(24) = Format(decTemp, "#,##0.00")
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                            '
                            If RB9.Checked Then
                                ' With RB9 checked, a row whose month (compared as YYMM) falls
                                ' after the through month is hidden; a row in the same month is
                                ' kept. The most recent alIDindex entry is removed and the record
                                ' is counted as excluded, but it stays in alReDoArray and in the
                                ' interest caches filled above.
                                If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                                    ' don't display (IDs choice)
                                    Try
                                        alIDindex.RemoveAt(alIDindex.Count - 1)
                                        Group(1) += 1
                                        iExcludedRecordsCount += 1
                                        iTotalRecordsExcluded += 1
                                    Catch ex As Exception

                                    End Try
                                    ' A hidden last row still has to close the final fee ID's
                                    ' totals in multiple-fee mode, because the closing call
                                    ' further down is never reached for it.
                                    If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                                        If i = alPastedArray.Count - 1 Then
                                            psubMultipleFeeIDTotals(sFourFeesID, True, False)
                                        End If
                                    End If
                                    Exit For
                                End If
                            End If
                            If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                                ' When a row's ID, with diamonds removed, differs from the current
                                ' fee ID, its face is added. If totals were already shown, the new
                                ' ID is adopted and the flag cleared; otherwise
                                ' psubMultipleFeeIDTotals is called with the row's raw ID.
                                If Not (sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)) Then
                                    dTempFourFeesTotalFace += samRecord(42)
                                    Try
                                        dTempFourFeesNewInterestRate += 0
                                    Catch ex As Exception

                                    End Try
                                    If bGroupTotalsShowedMultipleIDsTotals Then
                                        sFourFeesID = modfunRemoveDiamondsFromID(samRecord(30), True)
                                        bGroupTotalsShowedMultipleIDsTotals = False
                                    Else
                                        Call psubMultipleFeeIDTotals(samRecord(30), False, False)
                                    End If
                                End If
                            End If
                            '
                            dVALREREL80TrackRunningOriginalTotals += dVALREREL80TrackRunningOriginalAndNewDeferralFees

                            Dim dTemp As Double
                            dTemp = samRecord(24)
                            ' The displayed interest is negated for P rows, so an expense of 40.00
                            ' shows as -40.00. The bucket totals below use the unsigned
                            ' samRecord(24) instead.
                            If dTemp <> 0 AndAlso iTempTypeOfRate = 2 Then dTemp *= -1 ' might need to have proper signs for some decision makers
                            If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                                ' A Double used as a condition is True when nonzero, so only rows
                                ' with interest add to the fee totals. dFourFeesTotal(2) collects
                                ' rate times face, so dividing it by dFourFeesTotal(3) gives a
                                ' face-weighted rate.
                                If dTemp Then
                                    dFourFeesTotal(1) += dTemp
                                    dFourFeesTotal(3) += samRecord(42)
                                    Try
                                        dFourFeesTotal(2) += CType(samRecord(16), Double) * CType(samRecord(42), Double) ' regular rate
                                    Catch ex As Exception

                                    End Try
                                End If
                            End If
                            '
                            Try

                                ' Column order matters. The totals loop reads subitems 2, 4, 5, 6
                                ' and 7 by position, so adding or moving a subitem before index 8
                                ' changes what is summed. Subitem 6 holds samRecord(42), which
                                ' later makes up the grand face value.
                                lvi = New System.Windows.Forms.ListViewItem(samRecord(30))
                                '
                                With lvi
                                    .SubItems.Add(samRecord(16))
                                    .SubItems.Add(Format(dTrackOriginalAndNewDeferralBalance, "#,##0.00"))
                                    .SubItems.Add(Format(dTemp, "#,##0.00"))
                                    .SubItems.Add(samRecord(26)) ' accumulated amortization
                                    .SubItems.Add(samRecord(29))
                                    .SubItems.Add(samRecord(42))
                                    '
                                    ' proceeds
                                    If Not bmVALREREL80isVALREREL82 Then
                                        ' When both accumulated amortization and face are zero,
                                        ' the shared proceeds field is set to zero before display,
                                        ' so the row shows 0.00 and the field stays at zero
                                        ' afterwards.
                                        If samRecord(26) = 0 AndAlso CDbl(samRecord(42)) = 0 Then dTrackOriginalAndNewProceeds = 0
                                        .SubItems.Add(Format(dTrackOriginalAndNewProceeds, "#,##0.00"))
                                    Else
                                        .SubItems.Add(Format(dMyCouponInterest, "#,##0.00"))
                                    End If
                                    '
                                    .SubItems.Add(ShowAnyDate(samRecord(3)))
                                    .SubItems.Add(ShowAnyDate(samRecord(22)))
                                    ' running OR deferral so far = dVALREREL80TrackRunningOriginalAndNewDeferralFees
                                    If Not bmVALREREL80isVALREREL82 Then
                                        .SubItems.Add(Format(dVALREREL80TrackRunningOriginalAndNewDeferralFees, "#,##0.00"))
                                    Else
                                        .SubItems.Add(samRecord(1))
                                    End If
                                End With

                                ' intTemp starts at 3 and becomes 1 for D or 2 for P, which
                                ' matches iTempTypeOfRate. sChar keeps the raw letter for the
                                ' weighted-rate split and the display letter.
                                Dim intTemp As Integer = 3 ' rate type for totaling buckets
                                Dim dTempOrigDefFee As Double = samRecord(4)
                                Dim dTempNewLoanBal As Double = samRecord(5)
                                sChar = samRecord(6)

                                Select Case samRecord(6)
                                    Case "D"
                                        intTemp = 1
                                    Case "P"
                                        intTemp = 2
                                End Select

                                '
                                Try
                                    ' An empty ID is skipped, which also keeps Substring from
                                    ' being called with a negative start. Extensions per rate type
                                    ' are face times samRecord(16), face times samRecord(1), and
                                    ' face. A conversion error ends this block for the row, so
                                    ' sums already made for it are kept.
                                    If samRecord(30) <> "" Then
                                        dGroupTotalExtensions(iTempTypeOfRate, 1) += (CType(samRecord(42), Double) * CType(samRecord(16), Double))
                                        dGroupTotalExtensions(iTempTypeOfRate, 2) += (CType(samRecord(42), Double) * CType(samRecord(1), Double))
                                        dGroupTotalExtensions(iTempTypeOfRate, 3) += CType(samRecord(42), Double)
                                        ' IDs ending in "*" and rows without positive face are
                                        ' left out of the weighted-rate sums. For example, rows
                                        ' with face 1000 at 0.04 and 3000 at 0.06 give (40 + 180)
                                        ' / 4000 = 0.055.
                                        If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
                                            If CType(samRecord(42), Double) > 0 Then
                                                dTempRateExtensionTotal += (CType(samRecord(42), Double) * CType(samRecord(16), Double))
                                                dTempFaceValueTotal += CType(samRecord(42), Double)

                                                dTempAccumulatedDeferralFee += CType(samRecord(42), Double)

                                                dTempGroupBeginningFaceValue += (CType(samRecord(42), Double) * (CType(samRecord(1), Double)))
                                                '
                                                dTempGroupEndingFaceValue += ((CType(samRecord(42), Double)) * CType(samRecord(16), Double))

                                                Group(9) += CType(samRecord(42), Double)
                                                Group(10) += (CType(samRecord(42), Double)) * CType(samRecord(1), Double)
                                                ' Each rate type gets its own face denominator and
                                                ' two numerators, face times samRecord(1) and face
                                                ' times samRecord(16). P rows go into the expense
                                                ' sums, D rows into the income sums, and all other
                                                ' rows into the standard sums. The recap divides
                                                ' each numerator by its own denominator.
                                                If sChar = "P" Then
                                                    dTempExpenseFaceValue += CType(samRecord(42), Double)
                                                    dTempAccumulatedPremiumOrDiscount += CType(samRecord(42), Double) * CType(samRecord(1), Double)
                                                    dTempAccumulatedEndingDeferralFee += (CType(samRecord(42), Double)) * CType(samRecord(16), Double)
                                                ElseIf sChar = "D" Then
                                                    dTempIncomeFaceValue += CType(samRecord(42), Double)
                                                    dTempAccumulatedAcquisitionCosts += CType(samRecord(42), Double) * CType(samRecord(1), Double)
                                                    dTempAccumulatedBeginningDeferralFee += (CType(samRecord(42), Double)) * CType(samRecord(16), Double)
                                                Else
                                                    dTotalStandardAmortizeAmounts += CType(samRecord(42), Double)
                                                    dTempAccumulatedIssueCosts += CType(samRecord(42), Double) * CType(samRecord(1), Double)
                                                    dTempAccumulatedOriginalDeferralFee += (CType(samRecord(42), Double)) * CType(samRecord(16), Double)
                                                End If
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try

                                '
                                Dim sTempTypeOfRate As String = sChar.Replace("D", "I").Replace("P", "E")
                                lvi.SubItems.Add(sTempTypeOfRate)

                                ' Negative interest rows get the "9" style and all others the "3"
                                ' style. Rows are only added when inner-month display is allowed,
                                ' but totals are collected either way.
                                If CDbl(samRecord(24)) < 0 Then
                                    If binnermonthsOkayToDisplayListView Then
                                        ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(lvi, 3, "9", False))
                                    End If
                                Else
                                    If binnermonthsOkayToDisplayListView Then
                                        ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(lvi, 3, "3", False))
                                    End If
                                End If

                                ' The count goes into the row's bucket, into Group(1) and into
                                ' dGroupTotals.
                                totalTotals(intTemp, 0) += 1
                                Group(1) += 1
                                dGroupTotals(iTempTypeOfRate, 0) += 1

                                ' Column 2 adds the unsigned interest, so the expense bucket holds
                                ' a positive amount. The recap negates it, and the Total File row
                                ' subtracts it: with income 100 and expense 40, the file shows 60.
                                ' Other columns are read back from the formatted subitem text. If
                                ' that text fails to convert, the catch skips the rest of the row,
                                ' including the accepted count, even though the row may already be
                                ' listed.
                                For jj = 1 To 6
                                    If jj = 2 Then
                                        totalTotals(intTemp, jj) += CDbl(samRecord(24))
                                        Group(jj + 1) += CDbl(samRecord(24))
                                        dGroupTotals(iTempTypeOfRate, jj) += CDbl(samRecord(24))
                                    Else
                                        totalTotals(intTemp, jj) += CDbl(lvi.SubItems(jj + 1).Text)
                                        Group(jj + 1) += CDbl(lvi.SubItems(jj + 1).Text)
                                        dGroupTotals(iTempTypeOfRate, jj) += CDbl(lvi.SubItems(jj + 1).Text)
                                    End If
                                Next

                                ' In multiple-fee mode, the last pasted row closes the totals for
                                ' the final fee ID.
                                If bmVALREREL10CreateMultipleRecordsForMultipleFees AndAlso i = alPastedArray.Count - 1 Then psubMultipleFeeIDTotals(samRecord(30), True, False)

                                ' EXCEL RECON
                                If Not bmVALREREL80isVALREREL82 Then
                                    ' The Excel recon runs per record only outside the VALREREL82
                                    ' variant, when a fees column was chosen and records are not
                                    ' being split per fee.
                                    If imVALREREL10ImportMultipleFeesColumnNumber >= 0 And Not bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                                        Dim ix As Integer
                                        Dim jx As Integer
                                        For ix = 0 To 7
                                            ' Row 6 is beginning + new - reductions. For example,
                                            ' 1000 + 200 - 300 = 900 in each of columns 0 to 7.
                                            dVALREREL80ReconAmounts(6, ix) = dVALREREL80ReconAmounts(1, ix) + dVALREREL80ReconAmounts(2, ix) - dVALREREL80ReconAmounts(4, ix)
                                        Next

                                        For ix = 0 To 7
                                            For jx = 0 To 6
                                                ' Each record's full matrix, rows 0 to 6, is added
                                                ' into the run totals before the shown lines are
                                                ' cleared.
                                                dGroupReconBeginningBalances(jx, ix) += dVALREREL80ReconAmounts(jx, ix)
                                            Next
                                        Next

                                        For jx = 1 To 6
                                            Dim sTempHeader As String = ""
                                            Dim iTempLine As Integer = jx
                                            Select Case jx
                                                Case 1
                                                    sTempHeader = "Excel Recon:  Beginning of period balance"
                                                    iTempLine = 1
                                                Case 2
                                                    sTempHeader = "Plus new loans + renewals + modifications"
                                                    iTempLine = 2
                                                Case 6
                                                    sTempHeader = "Memo item: Non-amortized deferral added to renewals, modifications"
                                                    iTempLine = 3
                                                    If dVALREREL80ReconAmounts(3, 7) = 0 Then
                                                        sTempHeader = ""
                                                    End If
                                                Case 3
                                                    sTempHeader = "Minus maturities + early payoffs + lump sum payments + renew/modify replaced"
                                                    iTempLine = 4
                                                Case 4
                                                    sTempHeader = ""
                                                    iTempLine = 5
                                                Case 5
                                                    sTempHeader = "End of period balance"
                                                    iTempLine = 6
                                            End Select
                                            If sTempHeader <> "" Then
                                                If CBReconDisplay.Checked Then
                                                    ' Each shown recon line repeats the last alIDindex
                                                    ' entry, so the line maps to the same record ID as
                                                    ' the row above it.
                                                    alIDindex.Add(alIDindex(alIDindex.Count - 1))
                                                    lvi = New System.Windows.Forms.ListViewItem(sTempHeader)
                                                    With lvi.SubItems
                                                        .Add("")
                                                        ' Recon amounts sit under list columns 2, 6 and 7,
                                                        ' which are the deferral balance, face and proceeds
                                                        ' columns of a record row.
                                                        .Add(Format(dVALREREL80ReconAmounts(iTempLine, 2), "#,##0.00"))
                                                        .Add("")
                                                        .Add("")
                                                        .Add("")
                                                        .Add(Format(dVALREREL80ReconAmounts(iTempLine, 6), "#,##0.00"))
                                                        .Add(Format(dVALREREL80ReconAmounts(iTempLine, 7), "#,##0.00"))
                                                        '
                                                        .Add("")
                                                        .Add("")
                                                        .Add("")
                                                        .Add("")
                                                        '
                                                    End With
                                                    If binnermonthsOkayToDisplayListView Then
                                                        ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(lvi, 3, "3", False))
                                                    End If
                                                End If
                                                ' The recon line is cleared once it has been
                                                ' handled, whether or not it was displayed.
                                                For ix = 0 To 7
                                                    dVALREREL80ReconAmounts(iTempLine, ix) = 0
                                                Next
                                            End If
                                        Next
                                        ' A blank spacer row follows each record's recon block,
                                        ' mapped to "Group" in alIDindex.
                                        If CBReconDisplay.Checked Then
                                            alIDindex.Add("Group")
                                            lvi = New System.Windows.Forms.ListViewItem("")
                                            With lvi.SubItems
                                                .Add("")
                                                .Add("")
                                                .Add("")
                                                .Add("")
                                                .Add("")
                                                .Add("")
                                                .Add("")
                                                .Add("")
                                                '
                                                .Add("")
                                                .Add("")
                                                .Add("")
                                                '
                                            End With
                                            If binnermonthsOkayToDisplayListView Then
                                                ModListView.modLVAdd(ListView1, ModListView.pfunLVBlue(lvi, 3, "3", False))
                                            End If
                                        End If
                                    End If
                                End If
                                '
                                iNumberOfRecords += 1
                            Catch ex As Exception
                                ex.ToString()
                            End Try
                        Else
                            ' Only a rejection that logged a new error marks the run as having
                            ' errors. Once more than 99 errors have been logged, the run stops
                            ' with an instruction to fix the problem and import again.
                            If iInteger < iAmImportErrorCount Then
                                bThereWereErrors = True
                                If iAmImportErrorCount > 99 Then
                                    Call qsubImportErrorCountExceeded(99)
                                    sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                                    sRTB2 &= "Please fix problem and import again." & smFeed
                                    bStop3 = True
                                    Exit For
                                End If
                            End If
                        End If
                        '
                        If iNumberOfRecords >= imMaxImport Then
                            If alPastedArray.Count > imMaxImport Then
                                sRTB2 &= cmRed & "Maximum import count of " & imMaxImport & " records has been reached." & smFeed
                                bThereWereErrors = True
                            End If
                            bStop3 = True
                            Exit For
                        End If
                        '
                    Next
                    If bStop3 Then
                        Exit For
                    End If
                Next
                modListView.modLVDone(ListView1)
            End If
            '
            '
            If Not bmCancelPBar Then
                ' More than 99 errors skips the whole recap and summary. The count is reported and
                ' reset to zero here, which the later error-text check depends on.
                If iAmImportErrorCount <= 99 Then
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= smFeed
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                        iAmImportErrorCount = 0
                        sRTB2 &= smFeed
                    End If
                    If Not bmVALREREL80isVALREREL82 Then
                        If Not bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                            If imVALREREL10ImportMultipleFeesColumnNumber >= 0 Then
                                ' The file-level recon report is headed with the period label from
                                ' column 3. It uses the same line mapping as the per-record blocks
                                ' but reads the summed balances, and it is written without
                                ' checking CBReconDisplay.
                                lvi = New System.Windows.Forms.ListViewItem("EXCEL RECON REPORT FOR: " & ListView1.Columns(3).Text)
                                lvi.BackColor = ModColorST2
                                With lvi.SubItems
                                    .Add("")
                                    .Add("")
                                    .Add("")
                                    .Add("")
                                    .Add("")
                                    .Add("")
                                    .Add("")
                                    .Add("")
                                    '
                                    .Add("")
                                    .Add("")
                                    .Add("")
                                    '
                                End With

                                If binnermonthsOkayToDisplayListView Then
                                    modInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvi, 3, "3", False))
                                End If

                                ' Serializes a row by joining cell texts with cmChar and putting
                                ' smdot before every row except the first. Cells "A", "" and
                                ' "1.00" become A, cmChar, (empty), cmChar, 1.00.
                                If sScheduleTotalLines <> "" Then           ' #########################################################################################
                                    sScheduleTotalLines &= smdot
                                End If
                                sScheduleTotalLines &= lvi.SubItems(0).Text
                                iAmScheduleTotalLines += 1
                                For jj = 1 To lvi.SubItems.Count - 1
                                    sScheduleTotalLines &= cmChar & lvi.SubItems.Item(jj).Text
                                Next
                                Dim inDefX As Integer
                                Dim ix As Integer
                                For inDefX = 0 To 7
                                    dGroupReconBeginningBalances(6, inDefX) = dGroupReconBeginningBalances(1, inDefX) + dGroupReconBeginningBalances(2, inDefX) - dGroupReconBeginningBalances(4, inDefX)
                                Next
                                '
                                For inDefX = 1 To 6
                                    Dim sTempHeader As String = ""
                                    Dim iTempLine As Integer = inDefX
                                    Select Case inDefX
                                        Case 1
                                            sTempHeader = "Beginning of period balance"
                                            iTempLine = 1
                                        Case 2
                                            sTempHeader = "Plus new loans + renewals + modifications"
                                            iTempLine = 2
                                        Case 6
                                            sTempHeader = "Memo item: Non-amortized deferral added to renewals, modifications"
                                            iTempLine = 3
                                            If dGroupReconBeginningBalances(3, 7) = 0 Then
                                                sTempHeader = ""
                                            End If
                                        Case 3
                                            sTempHeader = "Minus maturities + early payoffs + lump sum payments + renew/modify replaced"
                                            iTempLine = 4
                                        Case 4
                                            sTempHeader = ""
                                            iTempLine = 5
                                        Case 5
                                            sTempHeader = "End of period balance"
                                            iTempLine = 6
                                    End Select
                                    If sTempHeader <> "" Then
                                        alIDindex.Add("Group")
                                        lvi = New System.Windows.Forms.ListViewItem(sTempHeader)
                                        With lvi.SubItems
                                            .Add("")
                                            .Add(Format(dGroupReconBeginningBalances(iTempLine, 2), "#,##0.00"))
                                            .Add("")
                                            .Add("")
                                            .Add("")
                                            .Add(Format(dGroupReconBeginningBalances(iTempLine, 6), "#,##0.00"))
                                            .Add(Format(dGroupReconBeginningBalances(iTempLine, 7), "#,##0.00"))
                                            '
                                            .Add("")
                                            .Add("")
                                            .Add("")
                                            .Add("")
                                            '
                                        End With
                                        If binnermonthsOkayToDisplayListView Then
                                            modInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvi, 3, "3", False))
                                        End If
                                        If sScheduleTotalLines <> "" Then      ' #########################################################################################
                                            sScheduleTotalLines &= smdot
                                        End If
                                        sScheduleTotalLines &= lvi.SubItems(0).Text
                                        iAmScheduleTotalLines += 1
                                        For jj = 1 To lvi.SubItems.Count - 1
                                            sScheduleTotalLines &= cmChar & lvi.SubItems.Item(jj).Text
                                        Next
                                        For ix = 0 To 7
                                            dGroupReconBeginningBalances(iTempLine, ix) = 0
                                        Next
                                    End If
                                Next
                            End If
                        End If
                    End If
                    sRTB2 &= "Recap:" & smFeed

                    ' One recap row per bucket that has records. Bucket 0 is never counted, so
                    ' only income, expense and other rows can appear.
                    For i = 0 To 3
                        Dim sTypeOfRate As String = "None"
                        sChar = "N"
                        Select Case i
                            Case 1
                                sTypeOfRate = "Total Income"
                                sChar = "I"
                                Dim test As Double = totalTotals(1, 2)
                            Case 2
                                sTypeOfRate = "Total Expense"
                                sChar = "E"
                                Dim test As Double = totalTotals(2, 2)
                            Case 3
                                sChar = "Z"
                                sTypeOfRate = "Total at Face Value"
                            Case 0
                        End Select
                        '
                        If totalTotals(i, 0) > 0 Then
                            sNetRateA = ""
                            sMethodRateA = ""
                            sMethodRateB = ""
                            '
                            Dim dTempAmount As Double = totalTotals(i, 2)
                            Select Case sChar
                                Case "E"
                                    ' Expense interest is stored positive, so it is negated here
                                    ' to show as a negative amount, for example 40.00 as -40.00.
                                    If dTempAmount Then
                                        dTempAmount *= -1
                                    End If
                                    ' The weighted rate is numerator over face of the same type,
                                    ' formatted to five decimals. A numerator only grows together
                                    ' with a positive face, so a nonzero numerator always has a
                                    ' positive denominator.
                                    If dTempAccumulatedPremiumOrDiscount Then
                                        Try
                                            sNetRateA = Format(dTempAccumulatedPremiumOrDiscount / dTempExpenseFaceValue, "#0.00000")
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    If dTempAccumulatedEndingDeferralFee Then
                                        Try
                                            sMethodRateB = Format(dTempAccumulatedEndingDeferralFee / dTempExpenseFaceValue, "#0.00000")
                                        Catch ex As Exception

                                        End Try
                                    End If
                                Case "I"
                                    If dTempAccumulatedAcquisitionCosts Then
                                        Try
                                            sNetRateA = Format(dTempAccumulatedAcquisitionCosts / dTempIncomeFaceValue, "#0.00000")
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    If dTempAccumulatedBeginningDeferralFee Then
                                        Try
                                            sMethodRateB = Format(dTempAccumulatedBeginningDeferralFee / dTempIncomeFaceValue, "#0.00000")
                                        Catch ex As Exception

                                        End Try
                                    End If
                                Case "Z"
                                    If dTempAccumulatedIssueCosts Then
                                        Try
                                            sNetRateA = Format(dTempAccumulatedIssueCosts / dTotalStandardAmortizeAmounts, "#0.00000")
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    If dTempAccumulatedOriginalDeferralFee Then
                                        Try
                                            sMethodRateB = Format(dTempAccumulatedOriginalDeferralFee / dTotalStandardAmortizeAmounts, "#0.00000")
                                        Catch ex As Exception

                                        End Try
                                    End If
                            End Select
                            ' The saved label leaves out the weighted note and is reused as the
                            ' summary text line.
                            sTypeOfRate &= "   Count: " & Format(totalTotals(i, 0), "#0")
                            Dim sTempSaveCellText As String = sTypeOfRate
                            '
                            '
                            If sMethodRateB <> "" Or sNetRateA <> "" Then sTypeOfRate &= "   Rates are $Weighted"


                            ' The net rate column is filled only in the VALREREL82 variant.
                            If Not bmVALREREL80isVALREREL82 Then sNetRateA = ""
                            lvi = New System.Windows.Forms.ListViewItem(sTypeOfRate)
                            If i = 1 Or i = 2 Or i = 3 Then
                                lvi.BackColor = ModColorST2
                            End If
                            '
                            With lvi
                                ' The rate column holds the samRecord(16)-weighted rate. Columns 2
                                ' to 7 hold totalTotals columns 1 to 6, with column 3 showing the
                                ' signed interest.
                                .SubItems.Add(sMethodRateB)
                                .SubItems.Add(Format(totalTotals(i, 1), "#,##0.00"))
                                .SubItems.Add(Format(dTempAmount, "#,##0.00"))
                                .SubItems.Add(Format(totalTotals(i, 3), "#,##0.00"))
                                .SubItems.Add(Format(totalTotals(i, 4), "#,##0.00"))
                                .SubItems.Add(Format(totalTotals(i, 5), "#,##0.00"))
                                .SubItems.Add(Format(totalTotals(i, 6), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                '
                                .SubItems.Add(sNetRateA)
                                ' Subitem 11 carries the bucket letter: I, E or Z for recap rows,
                                ' and T for the Total File row.
                                .SubItems.Add(sChar) '   DO NOT HIDE
                                .SubItems.Add("")
                            End With
                            '
                            If i = 1 Or i = 2 Or i = 3 Then 'total of total income and total expense
                                If binnermonthsOkayToDisplayListView Then
                                    modInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvi, 3, "3", False))
                                End If
                            Else
                                modInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                            If sScheduleTotalLines <> "" Then      ' #########################################################################################
                                sScheduleTotalLines &= smdot
                            End If
                            sScheduleTotalLines &= lvi.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For jj = 1 To lvi.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & lvi.SubItems.Item(jj).Text
                            Next
                            ' The income and expense summaries give the column-2 total after
                            ' "for", the signed interest as "recognition", and the face total as
                            ' principal. Other buckets give only the label and principal.
                            If i = 1 Or i = 2 Then
                                sRTB2 &= sTempSaveCellText & " for " & lvi.SubItems(2).Text & smFeed
                                sRTB2 &= ListView1.Columns(3).Text & " recognition: " & lvi.SubItems(3).Text & smFeed
                                sRTB2 &= sPrincipal & ": " & lvi.SubItems(6).Text & smFeed
                            Else
                                sRTB2 &= sTempSaveCellText & smFeed
                                sRTB2 &= sPrincipal & ": " & lvi.SubItems(6).Text & smFeed
                            End If
                            sRTB2 &= "-------------------" & smFeed

                        End If
                    Next
                    Dim iSelectedScheduleTotals As Integer = 0
                    ' Counts the buckets with records. The Total File row appears only when more
                    ' than one bucket has records.
                    For i = 0 To 3
                        If totalTotals(i, 0) > 0 Then
                            iSelectedScheduleTotals += 1
                        End If
                    Next

                    If iSelectedScheduleTotals > 1 Then
                        Dim sTotalTotal As String                ' the total of the total lines (IF IT APPEARS)
                        Try
                            ' An empty format string writes the count in general number form. Any
                            ' exception in this block silently drops the Total File row and the
                            ' top recap section.
                            sTotalTotal = " Total File   Count: " & Format(totalTotals(0, 0) + totalTotals(1, 0) + totalTotals(2, 0) + totalTotals(3, 0), "") & "   Rates are $Weighted"
                            sMethodRateA = ""

                            Try
                                ' In the VALREREL82 variant, the net rate is the
                                ' samRecord(1)-weighted rate over all types: the sum of face times
                                ' samRecord(1) divided by the positive, non-"*" face sum.
                                ' Otherwise the column shows the running original totals.
                                If dTempGroupBeginningFaceValue <> 0 And dTempAccumulatedDeferralFee <> 0 And bmVALREREL80isVALREREL82 Then
                                    sNetRateA = Format(dTempGroupBeginningFaceValue / dTempAccumulatedDeferralFee, "#0.00000")
                                Else
                                    sMethodRateA = ""
                                    sNetRateA = ""
                                    ' Outside the VALREREL82 variant, this column shows the running
                                    ' original totals instead of a rate.
                                    If Not bmVALREREL80isVALREREL82 Then sNetRateA = Format(dVALREREL80TrackRunningOriginalTotals, "#,##0.00")
                                End If
                                sMethodRateB = ""
                                ' The file-level method rate is the sum of face times
                                ' samRecord(16) over the same face sum. For example, 220 / 4000
                                ' shows 0.05500.
                                If dTempGroupEndingFaceValue <> 0 And dTempAccumulatedDeferralFee <> 0 Then
                                    sMethodRateB = Format(dTempGroupEndingFaceValue / dTempAccumulatedDeferralFee, "#0.00000")
                                Else
                                    sMethodRateA = ""
                                    sMethodRateB = ""
                                End If
                            Catch ex As Exception
                                sMethodRateA = ""
                                sNetRateA = ""
                                sMethodRateB = ""
                            End Try

                            lvi = New System.Windows.Forms.ListViewItem(sTotalTotal)
                            lvi.BackColor = ModColorST2
                            '
                            With lvi
                                .SubItems.Add(sMethodRateB)
                                .SubItems.Add(Format(totalTotals(0, 1) + totalTotals(1, 1) + totalTotals(2, 1) + totalTotals(3, 1), "#,##0.00"))
                                ' Expense interest (bucket 2) is subtracted because it was summed
                                ' unsigned.
                                .SubItems.Add(Format(totalTotals(0, 2) + totalTotals(1, 2) - totalTotals(2, 2) + totalTotals(3, 2), "#,##0.00"))
                                .SubItems.Add(Format(totalTotals(0, 3) + totalTotals(1, 3) + totalTotals(2, 3) + totalTotals(3, 3), "#,##0.00"))
                                .SubItems.Add(Format(totalTotals(0, 4) + totalTotals(1, 4) + totalTotals(2, 4) + totalTotals(3, 4), "#,##0.00"))
                                .SubItems.Add(Format(totalTotals(0, 5) + totalTotals(1, 5) + totalTotals(2, 5) + totalTotals(3, 5), "#,##0.00"))
                                .SubItems.Add(Format(totalTotals(0, 6) + totalTotals(1, 6) + totalTotals(2, 6) + totalTotals(3, 6), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(sMethodRateA)
                                .SubItems.Add(sNetRateA)
                                '
                                .SubItems.Add("T")
                                .SubItems.Add("")
                            End With
                            '
                            If binnermonthsOkayToDisplayListView Then
                                modInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvi, 3, "3", False))
                            End If
                            If sScheduleTotalLines <> "" Then         ' #########################################################################################
                                sScheduleTotalLines &= smdot
                            End If
                            sScheduleTotalLines &= lvi.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For j = 1 To lvi.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & lvi.SubItems.Item(j).Text
                            Next
                            ' Income interest and expense interest, both positive, feed the
                            ' VALREREL82 recap lines. Column 6 is the proceeds column outside that
                            ' variant.
                            dTempFairValue = totalTotals(1, 2)
                            dTempElse = totalTotals(2, 2)
                            ' Column 6 is subitem 7, which is coupon interest in the VALREREL82
                            ' variant. Its sum is reported as calculated interest.
                            dTempTotalProrated = totalTotals(1, 6) + totalTotals(2, 6) + totalTotals(3, 6)
                            Dim dTempTotalComposite As Double = totalTotals(1, 8) + totalTotals(2, 8) + totalTotals(3, 8)
                            ' write the VERY TOP SECTION of the Recognize Interest table
                            Dim iRecapLine As Integer = 0
                            If bmVALREREL80isVALREREL82 Then
                                For iRecapLine = 1 To 6
                                    Dim sTempColumn1 As String = ""
                                    Dim sTempColumn2 As String = ""
                                    Select Case iRecapLine
                                        Case 1
                                            sTempColumn1 = "Recap"
                                            sTempColumn1 &= " for " & ListView1.Columns(3).Text
                                            sTempColumn2 = ""
                                        Case 2
                                            If bField46Active Then
                                                sTempColumn1 = "Earned (calculated) "
                                            Else
                                                sTempColumn1 = "Calculated "
                                            End If
                                            sTempColumn1 &= "Interest"
                                            sTempColumn2 = Format(dTempTotalProrated, "#,##0.00")
                                        Case 3
                                            If bField46Active Then
                                                sTempColumn1 = "Plus "
                                            End If
                                            sTempColumn1 &= "Income recognition"
                                            sTempColumn2 = Format(dTempFairValue, "#,##0.00")
                                            ' The income line is dropped when the file is flagged
                                            ' for acquisition costs and has no income. The expense
                                            ' line is dropped under the issue-cost flags when
                                            ' there is no expense.
                                            If bColumnFisAcquisitionCosts AndAlso dTempFairValue = 0 Then
                                                sTempColumn1 = "skip"
                                                sTempColumn2 = ""
                                            End If
                                        Case 4
                                            If bField46Active Then
                                                sTempColumn1 = "Minus "
                                            End If
                                            sTempColumn1 &= "Expense recognition"
                                            sTempColumn2 = Format(dTempElse * -1, "#,##0.00")
                                            If (bDoingIssueCosts Or bColumnFisIssueCosts) AndAlso dTempElse = 0 Then
                                                sTempColumn1 = "skip"
                                                sTempColumn2 = ""
                                            End If
                                        Case 5
                                            sTempColumn1 = "skip"
                                        Case 6
                                            sTempColumn1 = "NET for Period"
                                            ' NET = calculated interest + income - expense +
                                            ' composite. For example, 500 + 100 - 40 gives 560,
                                            ' because the totalTotals column 8 sums added here
                                            ' stay at zero.
                                            sTempColumn2 = Format(dTempTotalProrated + dTempFairValue - dTempElse + dTempTotalComposite, "#,##0.00")
                                    End Select
                                    If sTempColumn1 <> "skip" Then
                                        lvi = New System.Windows.Forms.ListViewItem(sTempColumn1)
                                        ' Per-subitem BackColor only takes effect when
                                        ' UseItemStyleForSubItems is False.
                                        lvi.UseItemStyleForSubItems = False
                                        With lvi
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add(sTempColumn2)
                                            If sTempColumn1 <> "" Then
                                                .SubItems(0).BackColor = ModColorST3
                                                .SubItems(1).BackColor = ModColorST3
                                                .SubItems(2).BackColor = ModColorST3
                                                .SubItems(3).BackColor = ModColorST3
                                            End If
                                            If iRecapLine = 4 And dTempElse <> 0 And dTempFairValue <> 0 Then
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
                                            modInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                        End If
                                        If sScheduleTotalLines <> "" Then
                                            sScheduleTotalLines &= smdot
                                        End If
                                        sScheduleTotalLines &= lvi.SubItems(0).Text
                                        iAmScheduleTotalLines += 1
                                        For j = 1 To lvi.SubItems.Count - 1
                                            sScheduleTotalLines &= cmChar & lvi.SubItems.Item(j).Text
                                        Next
                                    End If
                                Next
                            End If
                        Catch ex As Exception
                        End Try
                    End If


                    '
                    ' write the two most important lines on the ENTIRE schedule
                    If iNumberOfRecords > 0 Then
                        ' calculate the Grand total Face Value
                        For i = 0 To 3
                            ' The grand face value adds totalTotals column 5 (list column 6) over
                            ' all four buckets.
                            dTempTotalFaceValue += totalTotals(i, 5)
                        Next

                        sRTB2 &= "Total OK Count: " & iNumberOfRecords & smFeed
                        sRTB2 &= sPrincipal & ": " & Format(dTempTotalFaceValue, "#,##0.00") & smFeed
                        '
                        '
                        If dTempAccumulatedDeferralFee > 0 And bmVALREREL80isVALREREL82 Then
                            Try
                                If bmVALREREL80isVALREREL82 Then
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                        '
                        If iMatured > 0 Or iMaturedEarly > 0 Then
                            sRTB2 &= smFeed
                            sRTB2 &= "Matured and paid off records:" & smFeed
                            sRTB2 &= "     These records are not included in any $Weighted rate calculations at the Group and Totals level." & smFeed
                            sRTB2 &= "     These records will show a remaining Face Value in their Maturity month on the basis the funds have not been received yet.  In subsequent months, Face Falue will drop to zero." & smFeed
                            sRTB2 &= smFeed
                        End If
                        ' print notes in the richtextbox
                        If Not bmVALREREL80isVALREREL82 Then sRTB2 &= "Note:  " & ListView1.Columns(3).Text & " recognition can appear inflated due to recognition within a month prior to a Renewal or Modification day." & smFeed

                        If iSecondPeriodMonths > 1 Then
                            sRTB2 &= "Balances are ""as of"" ending month." & smFeed
                        End If


                        ' #########################################################################################
                        sRTB2 &= smFeed & "Double click any record to view an amortization schedule." & smFeed

                        If bmVALREREL10ImportMultipleFees Then
                            ' #########################################################################################
                            sRTB2 &= smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
                            ' Labels the imported fee range by its column number: 0 to 4 append a
                            ' letter span, and 5 appends "ALL". The label becomes the column-2
                            ' header in the VALREREL82 variant and is stored in
                            ' smVALREREL10DeferralDescription in both variants.
                            Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                Case 0

                            End Select

                            ' 7/29/2019
                            Dim sColList As String = "Deferral"
                            Dim sColList2 As String = "Imported"
                            Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                Case 0
                                    sColList &= " (B-F)"
                                    sColList2 &= " (B-F)"
                                Case 1
                                    sColList &= " 2(P-Q)"
                                    sColList2 &= " 2(P-Q)"
                                Case 2
                                    sColList &= " 3(T-U)"
                                    sColList2 &= " 3(T-U)"
                                Case 3
                                    sColList &= " 4(X-Y)"
                                    sColList2 &= " 4(X-Y)"
                                Case 4
                                    sColList &= " 5(AB-AC)"
                                    sColList2 &= " 5(AB-AC)"
                                Case 5
                                    sColList &= "ALL"
                            End Select

                            If bmVALREREL80isVALREREL82 Then
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(2).Text = sColList)
                                ' In marketing mode, the plain "Deferral" header replaces the
                                ' range label that was just set.
                                If bmMarketing Then
                                    ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(2).Text = "Deferral")
                                End If
                            Else
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(2).Text = "Deferral")
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(10).Text = "Running Deferral")
                            End If
                            ' #########################################################################################
                            smVALREREL10DeferralDescription = sColList
                        End If
                        '
                        If bThereWereErrors And iAmImportErrorCount = 0 Then
                            sRTB2 &= cmBold & cmRed & "Errors:" & smFeed
                            sRTB2 &= cmBold & cmRed & "Please scroll up and review error(s)." & smFeed
                            sRTB2 &= cmBold & cmRed & "     Records with an error were excluded from the listing.  The file must be imported again to included these records in any calculations." & smFeed

                        End If
                        '
                        If bThereWereErrors Then
                            ' Shown as a list row whose first cell takes the back colour of the
                            ' error label. It is also recorded in the schedule total lines.
                            lvi = New System.Windows.Forms.ListViewItem("Error(s):  All records not accounted for")
                            With lvi
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                '
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                '
                            End With
                            With lvi
                                .UseItemStyleForSubItems = False
                                .SubItems.Item(0).BackColor = FColors.LblError.BackColor
                            End With
                            If binnermonthsOkayToDisplayListView Then
                                modInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines &= smdot
                            End If
                            sScheduleTotalLines &= lvi.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For jj = 1 To lvi.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & lvi.SubItems.Item(jj).Text
                            Next

                            ' ****************************************************************************************************************
                            '           THERE WERE IMPORT ERRORS
                            '
                            '           WE MAY HAVE bCalculateMultipleCalendarMonths
                            '
                            ' ****************************************************************************************************************
                            '
                            ' are we in the middle of a multimonth situation?
                            If iWasNumberOfCalendarMonthsToCalculate > 1 Then
                                bmCancelPBar = True

                            Else
                                Dim sResponse As String

                                sResponse = "One or more errors." & smFeed
                                sResponse &= "All records not accounted for." & smFeed
                                sResponse &= "    Please review message that will appear in the upper left white box." & smFeed

                                qsubOK(sResponse, "Errors detected")
                                '
                            End If
                        End If
                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                            Label1.Visible = True
                            Label1.BringToFront()
                            Label1.Refresh()
                        End Sub)

                        ' #########################################################################################

                    Else
                        sRTB2 &= "No records detected." & smFeed
                    End If
                    '
                    '
                    If bThereWereErrors Then bErrorWithImport = True
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= smFeed
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                    End If

                    ' Outside the VALREREL82 variant, the running face and proceeds totals are
                    ' printed only when they are nonzero.
                    If Not bmVALREREL80isVALREREL82 Then
                        If dVALREREL80TrackRunningOriginalAndNewLoanBalances <> 0 Then
                            sRTB2 &= "Total running Face Values: " & Format(dVALREREL80TrackRunningOriginalAndNewLoanBalances, "#,##0.00") & smFeed
                        End If
                        If dVALREREL80TrackRunningOriginalAndNewProceeds <> 0 Then
                            sRTB2 &= "Total running Proceeds: " & Format(dVALREREL80TrackRunningOriginalAndNewProceeds, "#,##0.00") & smFeed
                        End If
                    End If

                    '
                    If bmVALREREL53IsActive Then
                    End If
                End If
            Else
                sRTB2 &= "Process was canceled." & smFeed
            End If
        Else
            sRTB2 &= "No records were imported." & smFeed
        End If
        '
        ' *********************************
        If binnermonthsOkayToDisplayListView Then
            ' The summary reaches RTB2 only when inner-month display is allowed. Otherwise sRTB2
            ' is left for the caller.
            ModInvokeDelegates.ModInvokeCreateRichTextBox(Me.RTB2, True, sRTB2)
        End If
        '
        sCalcDate = sTempCalculationDate
        ' A position one past the row count finishes the progress bar on every path.
        qsubPBar(alPastedArray.Count + 1, 0, " ")
        Call ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        '
        If binnermonthsOkayToDisplayListView Then
            ModInvokeDelegates.ModInvokeFormStep(Me, AddressOf ListView1.Refresh)
        End If

    End Sub

End Class
