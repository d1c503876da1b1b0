' Builds the bond results grid and the status text from the worksheet rows in alPastedArray. It
' first reads the first row to choose the issue-cost, acquisition-cost or coupon layout, then
' checks each row with pfunIsSamRecordOkayForBonds and turns the fields it leaves in samRecord
' into one ListView line per bond. Each row's amounts are summed into dRecaps by discount, premium
' and par category, into the form-level Group and dGroupTotals arrays, and into dollar-weighted
' sums. Those sums become category lines, a portfolio line and a recap block. On a second pass,
' interest saved in alPass1Interest by the first pass is subtracted, so the first pass must have
' run over the same rows. Every total line is also written into sScheduleTotalLines, and the text
' built in sRTB2 goes to RTB2 at the end.
Partial Public Class FormVALREREL72IssueCosts
    Inherits MasterForm

    ''' <summary>
    ''' Expects alPastedArray to hold one cmChar-delimited string per worksheet row. On a second
    ''' pass it also expects alPass1Interest to still hold the first pass's entries for the same
    ''' rows, in the same order. Several form-level values this procedure sets (the field 45/46/47
    ''' flags, bOIDcolumnisIssueCosts, Group, dGroupTotals, sScheduleTotalLines) stay set after it
    ''' returns for use elsewhere in the form.
    ''' </summary>
    Private Sub psubFillListViewForBonds()
        bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = False '8/15/2024
        bDoCouponAccruals = False
        ' Outside the business version, field names 9 and 10 are relabelled with column U account
        ' text, and the short names are kept equal to the long ones.
        If bmVALREREL72BusinessVersion = False Then
            saFName(9) = "Spreadsheet column U, Account 1"
            saShortFName(9) = saFName(9)
            saFName(10) = "Spreadsheet column U, Account 2"
            saShortFName(10) = saFName(10)
        End If
        bIssueCostsAreGreaterThanZero = False
        ibShortCountOkayToImport = 0
        Me.Cursor = Cursors.WaitCursor
        iExcludedRecordsCount = 0
        iTotalRecordsExcluded = 0

        bColumnFisIssueCosts = False
        ' ReDim without Preserve discards the previous contents, which is what zeroes these
        ' arrays. dGroupTotals and dGroupTotalExtensions use row 1 for discount, row 2 for premium
        ' and row 3 for par, matching iTotalUseThisRow below, and column 0 of dGroupTotals counts
        ' rows.
        ReDim Group(14), dGroupTotals(3, 14), dGroupTotalExtensions(3, 3)

        ' Begins a batch update of the grid. The matching EndUpdate runs at the very end on every
        ' path, including cancel and the no-rows case.
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        Dim smRecapSingleOrBondChoice As String = smUSCchoice

        bThereWereErrors = False

        Dim i As Integer

        ' Sets the progress bar's range to the row count. The later calls pass only the current
        ' row number, and the final call passes Count + 1.
        qsubPBar(-1, alPastedArray.Count, "Calculating " & alPastedArray.Count & " rows ....")

        alGraph = New ArrayList
        sRTB2 = ""
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0


        Dim dTotal As Double = 0
        Dim lvwResults As ListViewItem
        ' Columns in each category row: 0 row count, 1 field 8, 2 field 24, 3 field 26, 4 field
        ' 29, 5 field 42, 6 coupon interest, 7 grid subitem 12, 8 grid subitem 13, 9 field 55, 10
        ' new cost balance. Rows are filled only through indexes 1 to 3, so row 0 stays zero and
        ' produces no line in the recap.
        Dim dRecaps(3, 10) As Double 'Group row, Regular or Aftermarket or PayOff or net, count & column totals

        Dim alGroupDescriptions As New ArrayList

        Dim dDebugValue As Double


        bUseYield = False
        ' The yield flag depends only on the user choice string being exactly "12".
        If smUSCchoice = "12" Then bUseYield = True

        Dim iImportedRowsCount As Integer = 0

        iAmImportErrorCount = 0


        ' Saved here because a second pass overwrites sCalcDate with the period end date; it is
        ' restored at the end whatever path is taken.
        Dim sSaveCalcDate As String = sCalcDate

        Dim dDiscountAftermarketTotal As Double = 0
        Dim dPremiumAftermarketTotal As Double = 0
        Dim dParAftermarketTotal As Double = 0
        Dim dDiscountPayoffTotal As Double = 0
        Dim dPremiumPayoffTotal As Double = 0
        Dim dParPayoffTotal As Double = 0


        Dim slAftermarketTotal As Double = 0 '5/26/2024
        Dim slPartialPayoffTotal As Double = 0 '5/26/2024
        Dim dDiscountRegularTotal As Double = 0
        Dim dPremiumRegularTotal As Double = 0
        Dim dParRegularTotal As Double = 0
        Dim slRegular_TOTAL_Total As Double = 0 '5/26/2024
        Dim sAftermarketWeight As String = "" '5/26/2024
        Dim sWeighted1 As String = "" '5/26/2024
        Dim sPayoffWeight As String = "" '5/26/2024

        Dim dPremiumRecognition As Double = 0 '5/26/2024
        Dim dDiscountRecognition As Double = 0 '5/26/2024
        Dim dCouponInterestTotal As Double = 0 '5/26/2024

        dGroupRecognitionDiscounts = 0
        dGroupRecognitionPremiums = 0


        ' With no pasted rows, the rest is skipped and only "No records were imported." is
        ' reported.
        If alPastedArray.Count > 0 Then
            ' sWasDate marks the start of the period and sParAmortizeThruDate marks its end. On a
            ' first pass both equal the picker date; a second pass moves only the end date.
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)

            sWasDate = sCalcDate
            ReDim amCF(14)
            amCF(1) = sCalcDate
            amCF(2) = sCalcDate


            sParAmortizeThruDate = sCalcDate
            sSaveCalcDate = sCalcDate

            ListView1.Columns(3).Text = modfunGetAlphaMonthTickYear(sCalcDate)

            ' A first pass starts a new alPass1Interest list. A second pass leaves the list intact
            ' because it reads the first pass's entries back by position.
            If bThisIsSecondPass = False Then
                alPass1Interest = New ArrayList
            Else
                Dim sAlphaMonthOfPass1 As String

                ' The date is rebuilt with day 15 from its MM/ and /YYYY parts, and then moved by
                ' iSecondPeriodMonths - 1. Day 15 exists in every month, so the move cannot land
                ' on an invalid day. For example, 01/31 with a 3-month period becomes 01/15 and is
                ' moved by 2.
                Dim ddatetime As System.DateTime = modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), CInt(iSecondPeriodMonths) - 1, 1)
                sCalcDate = ChangeDateToMDY(ddatetime)
                sParAmortizeThruDate = sCalcDate

                sAlphaMonthOfPass1 = modFunGetAlphaMonth(sSaveCalcDate) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)

                sAlphaMonthOfPass1 = sAlphaMonthOfPass1 & "(" & iSecondPeriodMonths & "mos)"

                ' The column 3 header gets the multi-month span text only when the period is
                ' longer than one month; otherwise it keeps the single-month text set above.
                If iSecondPeriodMonths > 1 Then ListView1.Columns(3).Text = sAlphaMonthOfPass1
            End If

            Dim sPDPur As String = " "

            sSingleWorksheetName = ""
            ' In marketing mode the imported row count is left out, and below, file paths are cut
            ' down to the bare file name.
            If bmMarketing = False Then
                sRTB2 = "Imported Rows count: " & Format(alPastedArray.Count, "#,##0") & smFeed
            Else
                sRTB2 = ""
            End If
            If alExcelFileNamesAndSheets.Count > 0 Then
                Dim k As Integer

                For k = 0 To alExcelFileNamesAndSheets.Count - 1
                    Try


                        ' Each entry is split on cmChar into a file part and a sheet part. An
                        ' entry with no sheet part throws at the sheet lookup, and the empty Catch
                        ' skips it after its file line may already have been written.
                        Dim sFileImportLine As String() = Split(alExcelFileNamesAndSheets(k), cmChar, -1, CompareMethod.Text)

                        ' The file name is written for the first entry, or for every entry when
                        ' multiple files are allowed. The sheet line is written for every entry,
                        ' and the last sheet seen is kept in sSingleWorksheetName.
                        If k = 0 Or bmOkayToImportMultipleFiles = True Then
                            sRTB2 &= "File:" & smFeed
                            If bmMarketing = False Then
                                sRTB2 &= sFileImportLine(0) & smFeed
                            Else
                                'Leave out the entire path which will show the folder and user name
                                Dim asFileName As String()

                                ' Keeps only the text after the last backslash, so a full path
                                ' ending in \Bonds.xlsx shows as Bonds.xlsx.
                                asFileName = Split(sFileImportLine(0), "\", -1, CompareMethod.Text)
                                sRTB2 &= asFileName(UBound(asFileName)) & smFeed
                            End If
                        End If


                        sRTB2 &= "     Sheet: " & sFileImportLine(1) & smFeed
                        sSingleWorksheetName = sFileImportLine(1)
                    Catch ex As Exception

                    End Try
                Next
            End If
            sRTB2 &= smFeed

            ' iCopyRow is added to the array index to give the row number passed to the validator.
            ' A non-numeric text box value falls back to 1.
            Dim iCopyRow As Integer = 1
            Try
                iCopyRow = CInt(TboxCopyRow.Text)
            Catch ex As Exception
                iCopyRow = 1
            End Try

            Dim iStartAt As Integer = 0
            ' When the copy row is "1" and there is more than one row, row 0 is treated as a
            ' header. It is checked with row number 0 and added to alReDoArray, and the loop
            ' starts at index 1. A single pasted row is never treated as a header.
            If Trim(TboxCopyRow.Text) = "1" Then
                If alPastedArray.Count > 1 Then
                    iStartAt = 1
                    iCopyRow = 1
                    alReDoArray.Add(alPastedArray(0))

                    ' The placeholder keeps alPass1Interest in step with alReDoArray. A second
                    ' pass looks up its first-pass entry at alReDoArray.Count - 1, so both lists
                    ' must grow together from the header row onward.
                    alPass1Interest.Add("0.00")
                    Dim bDebug1 As Boolean

                    bDebug1 = pfunIsSamRecordOkayForBonds(0, alPastedArray(0), 0)

                    If bDebug1 = True Then
                        bFirstRowPastedOkay = True
                        almRecords = New ArrayList
                    End If
                End If

            End If

            'Check if imported file contains Issue Cost or ACQ Cost or none of this data
            Try
                bColumnFisIssueCosts = False
                bColumnFisAcquisitionCosts = False
                ' Field 5 (column F) needs more than 3 characters, so a bare "ISS" or "ACQ" is not
                ' detected. Only its first three letters are compared, ignoring case. An
                ' issue-cost match also sets the flag that marks an issue-cost-only import.
                Dim sCol5 As String() = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)


                If UBound(sCol5) > 4 Then
                    If Len(sCol5(5)) > 3 Then
                        If UCase(sCol5(5).Substring(0, 3)) = "ISS" Then
                            bColumnFisIssueCosts = True
                            bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = True
                        ElseIf UCase(sCol5(5).Substring(0, 3)) = "ACQ" Then
                            bColumnFisAcquisitionCosts = True
                        End If
                    End If
                End If

                bDoCouponAccruals = False
                ' Coupon accruals need VALREREL53 to be active, a row with at least 20 fields, and
                ' field 17 starting with "COUPON".
                If bmVALREREL53IsActive = True Then
                    'ensure coupon is flagged in column T
                    If UBound(sCol5) >= 19 Then
                        If Len(sCol5(17)) > 5 Then
                            If UCase(sCol5(17).Substring(0, 6)) = "COUPON" Then bDoCouponAccruals = True
                        End If
                    End If
                End If

            Catch ex As Exception

            End Try


            'Check if imported file contains COST in column OID
            Dim column0 As String = "InUse"
            ' The COST check needs at least 16 fields and a field 15 longer than 3 characters.
            ' column0 becomes empty when field 15 is missing or blank, and that later blanks the
            ' headers of grid columns 14 and 15.
            bOIDcolumnisIssueCosts = False
            Try
                Dim sCol As String() = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                If UBound(sCol) > 14 Then
                    If Len(sCol(15)) > 3 Then
                        If UCase(sCol(15).Substring(0, 4)) = "COST" Then
                            bOIDcolumnisIssueCosts = True
                        End If
                    Else
                        If Trim(sCol(15)) = "" Then column0 = ""
                    End If
                Else
                    column0 = ""
                End If
            Catch ex As Exception

            End Try


            bField36GainOnSaleIsActive = False '6/2/2024
            iField36GainOnSaleIsActive = 12

            dFileNetInterestYTD = 0

            bField47CashBasisBondWasSoldinaPriorYear = False
            iField47CashBasisBondWasSoldinaPriorYear = 0
            sColumnHeaderError = ""

            'Check Column headers to display
            Try
                ' Issue-cost and acquisition-cost imports hide columns 12 to 15 and turn off
                ' fields 45, 46 and 47. As a result, the per-row grid cells 12 and 13 come from
                ' the field 45/46 branch below and are left blank.
                If bColumnFisIssueCosts = True Or bColumnFisAcquisitionCosts = True Then
                    ListView1.Columns(5).Text = "Book Value"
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
                Else
                    ' Every import that is not ISS or ACQ is forced into the issue-cost layout
                    ' here, whatever the COST check above found. This setting then decides the
                    ' headers, the per-row cells, and which net figure the recap uses.
                    bOIDcolumnisIssueCosts = True
                    If bOIDcolumnisIssueCosts = False Then
                        ListView1.Columns(5).Text = "Cost Basis/BV"
                        ListView1.Columns(12).Text = scol12
                        ListView1.Columns(13).Text = scol13
                        ListView1.Columns(14).Text = "OID " & ListView1.Columns(3).Text
                        ListView1.Columns(15).Text = scol15
                        If column0 = "" Then
                            ListView1.Columns(14).Text = ""
                            ListView1.Columns(15).Text = ""
                        End If
                    Else
                        ListView1.Columns(5).Text = "Book Value"
                        ListView1.Columns(12).Text = "Begin Cost"
                        ListView1.Columns(13).Text = "Issue Cost"
                        ' Only the text before the first "(" is kept, so a multi-month header
                        ' loses its "(3mos)" suffix in the Cost column title.
                        Dim sSplit As String() = Split(ListView1.Columns(3).Text, "(", -1, CompareMethod.Text)
                        ListView1.Columns(14).Text = "Cost " & Trim(sSplit(0))
                        ListView1.Columns(15).Text = "Cost Balance"
                        If column0 = "" Then
                            ListView1.Columns(14).Text = ""
                            ListView1.Columns(15).Text = ""
                        End If

                    End If
                    bField47Active = False
                    ifield47Column = 0
                    bField45Active = True
                    bField46Active = True
                    ' Field 45 and 46 data go to grid columns 13 and 14. The field 47 flag is
                    ' always turned off in this block.
                    ifield45Column = 13
                    ifield46Column = 14
                End If

                'Column errors
                Dim iHeaderRowsCount As Integer = 50
                Dim sCol As String() = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                If UBound(sCol) < iHeaderRowsCount Then iHeaderRowsCount = UBound(sCol)
                bExcelColumnHeaderError = False




                Dim iLastColumn As Integer = UBound(sCol)
            Catch ex As Exception

            End Try


            ' When a multi-month period crosses a calendar year, field 47 is turned off. The years
            ' are read from positions 6 to 9, so both dates must be MM/DD/YYYY strings.
            If iSecondPeriodMonths > 1 Then
                Dim sWasYear As String = sWasDate.Substring(6, 4)
                Dim sIsYear As String = sParAmortizeThruDate.Substring(6, 4)
                If sWasYear <> sIsYear Then
                    bField47Active = False
                    ifield47Column = 0
                End If

            End If


            If bmCancelPBar = False Then

                ' A second pass sizes the graph arrays to its month count. A first pass gives them
                ' one element so they exist but hold nothing.
                If bThisIsSecondPass Then
                    bmGraphAccumulateData = False '8/26/2024
                    imGraphPeriodInMonths = iSecondPeriodMonths '8/26/2024
                    ReDim imGraphMonthlyAmounts(imGraphPeriodInMonths)
                    ReDim smGraphRowDescriptions(imGraphPeriodInMonths)
                Else
                    bmGraphAccumulateData = False
                    imGraphPeriodInMonths = 0
                    ReDim imGraphMonthlyAmounts(1) 'initialize the array
                    ReDim smGraphRowDescriptions(1) 'initialize the array
                End If

                modLVStart()

                Dim bKillLoop As Boolean = False
                Dim r As Integer = 0

                ' Rows that pass validation become grid lines. Rows that fail are counted only if
                ' the validator raised iAmImportErrorCount, and the loop stops on cancel, on the
                ' demo limit, after more than 99 errors, or at imMaxImport.
                For i = iStartAt To alPastedArray.Count - 1
                    ' This loop runs only once. It lets Exit For act as "skip the rest of this
                    ' row" while bKillLoop, checked after Next r, decides whether the outer row
                    ' loop also stops.
                    For r = 1 To 1
                        ' The bar is updated, and cancel is checked, every 25 rows; index 24 is
                        ' the first to trigger as row 25. A cancel between checks is only noticed
                        ' at the next multiple of 25.
                        If (i + 1) Mod 25 = 0 Then
                            qsubPBar(i + 1, 0, " ")
                            If bmCancelPBar Then
                                modLVKill()
                                bKillLoop = True
                                Exit For
                            End If
                        End If


                        ' The error count is saved before validation, so a failed row that did not
                        ' add an error is passed over silently instead of marking the run as
                        ' having errors.
                        Dim iOriginalImportErrorCount As Integer = iAmImportErrorCount
                        If pfunIsSamRecordOkayForBonds(i + iCopyRow, alPastedArray(i), i) = True Then

                            ' In a short (demo) file, the row that would exceed ibShortCount stops
                            ' the import. With ibShortCount = 10, the 11th valid row ends the
                            ' loop, and that row itself is not added.
                            If bShortFile AndAlso (iImportedRowsCount + 1) > ibShortCount Then
                                sRTB2 &= cmRed & "Demo maximum count has been exceeded.  Only " & ibShortCount & " records were imported." & smFeed
                                bKillLoop = True
                                bThereWereErrors = True
                                Exit For
                            End If

                            Dim iTotalUseThisRow As Integer = 0 'Regular total / allother does regular and aftermarket
                            ' Category index: 1 for D (discount), 2 for P (premium), 3 for
                            ' anything else (par). It selects the dGroupTotals and
                            ' dGroupTotalExtensions row.
                            Select Case samRecord(6)
                                Case "D"
                                    iTotalUseThisRow = 1
                                Case "P"
                                    iTotalUseThisRow = 2
                                Case Else
                                    iTotalUseThisRow = 3 '2/24/2024
                            End Select


                            ' Every valid row is recorded in alReDoArray before the RB9 date
                            ' filter below, so excluded rows also take a position in the list used
                            ' for second-pass alignment.
                            alReDoArray.Add(alPastedArray(i))
                            If bThisIsSecondPass = False Then
                                Try
                                    ' The first pass stores field 25 minus field 24, then smdot,
                                    ' then dOIDaccumulated minus dOIDthisperiod. If either
                                    ' conversion fails, a bare "0.00" is stored and the second
                                    ' pass then cannot read its second part.
                                    alPass1Interest.Add(Format(CDec(samRecord(25)) - CDec(samRecord(24)), "#,##0.00") & smdot & Format(dOIDaccumulated - dOIDthisperiod, "#,##0.00"))
                                Catch
                                    alPass1Interest.Add("0.00")
                                End Try
                            Else

                                Try
                                    ' The second pass turns cumulative values into period values
                                    ' by subtracting the first-pass amounts. For example, a stored
                                    ' 300.00 with field 25 now at 1,800.00 gives 1,500.00 in field
                                    ' 24. A missing second part throws, and field 24 has then
                                    ' already been changed.
                                    Dim sSingleLine As String() = Split(alPass1Interest(alReDoArray.Count - 1), smdot, -1, CompareMethod.Text)
                                    dDebugValue = CDbl(sSingleLine(0))
                                    dDebugValue = CDbl(samRecord(25)) - dDebugValue
                                    samRecord(24) = Format(dDebugValue, "#,##0.00")



                                    dDebugValue = CDbl(sSingleLine(1))
                                    dDebugValue = CDbl(dOIDaccumulated) - dDebugValue
                                    samRecord(55) = Format(dDebugValue, "#,##0.00")

                                    ' The newest almRecords entry is replaced with modPack() after
                                    ' fields 24 and 55 are rewritten, so that entry carries the
                                    ' period amounts instead of the cumulative ones.
                                    almRecords(almRecords.Count - 1) = modPack() '1/13/2024

                                Catch ex As Exception
                                    Dim test1 As String = ex.ToString
                                End Try

                            End If

                            ' With RB9 checked, a bond whose field 3 month is later than the
                            ' period end month is dropped: its alIDindex entry is removed and it
                            ' is counted as excluded. Exit For then skips the rest of the row, so
                            ' no grid line is made. Group(1) is still increased for it.
                            If RB9.Checked = True Then
                                If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                                    Try
                                        alIDindex.RemoveAt(alIDindex.Count - 1)
                                        Group(1) += 1
                                        iExcludedRecordsCount += 1
                                        iTotalRecordsExcluded += 1 '3/1/2024
                                    Catch ex As Exception

                                    End Try

                                    Exit For 'Exit this analysis
                                End If
                            End If

                            Try


                                Dim sBondNumber As String
                                sBondNumber = samRecord(30)
                                ' When field 59 is filled, field 60 and field 59 shown as a date
                                ' are appended to the bond number used as the line label.
                                If samRecord(59) <> "" Then
                                    sBondNumber &= " " & samRecord(60)
                                    sBondNumber &= " " & ShowAnyDate(samRecord(59))
                                End If

                                lvwResults = pfunLVNewWHITEFiller(sBondNumber)
                                With lvwResults
                                    .SubItems.Add(samRecord(16)) 'quantity
                                    .SubItems.Add(samRecord(8))

                                    ' Field 24 is converted to a Double here for display only. The
                                    ' recognition totals just below add the unflipped value.
                                    dDebugValue = samRecord(24)

                                    ' Premium rows add to the premium recognition total and
                                    ' discount or par rows add to the discount total. When
                                    ' RBPremiumIsMinus is checked, only the displayed premium
                                    ' amount is negated. Both totals are replaced from dRecaps
                                    ' after the loop.
                                    If samRecord(6) = "P" Then
                                        dGroupRecognitionPremiums += CDbl(samRecord(24))
                                        If RBPremiumIsMinus.Checked = True Then
                                            If dDebugValue <> 0 Then dDebugValue *= -1
                                        End If
                                    Else
                                        dGroupRecognitionDiscounts += CDbl(samRecord(24))
                                    End If

                                    .SubItems.Add(modbrackets(dDebugValue)) '"Costbasis/BalanceDate" interest

                                    .SubItems.Add(samRecord(26)) 'gainloss actual
                                    .SubItems.Add(samRecord(29))
                                    .SubItems.Add(samRecord(42)) 'import column 17
                                    .SubItems.Add(Format(dMyCouponInterest, "#,##0.00"))


                                    .SubItems.Add(ShowAnyDate(samRecord(3))) 'count days
                                    .SubItems.Add(ShowAnyDate(samRecord(22))) 'purchased date
                                    .SubItems.Add(samRecord(1)) 'action

                                    ' Same 1/2/3 mapping as iTotalUseThisRow but used for dRecaps;
                                    ' par rows get 3 from the default because the Select below has
                                    ' no Else.
                                    Dim iTotalSubscriptProceeds As Integer = 3 'Regular total / allother does regular and aftermarket
                                    Dim dQuantity, dActual As Double
                                    dQuantity = CDbl(samRecord(4))
                                    dActual = CDbl(samRecord(5))

                                    'R2 subscript not needed because i'm totaling regular and aftermarket together
                                    sPDPur = samRecord(6)


                                    Select Case samRecord(6)
                                        Case "D"
                                            iTotalSubscriptProceeds = 1
                                        Case "P"
                                            iTotalSubscriptProceeds = 2
                                    End Select
                                    Dim s45ColumnText As String = ""
                                    ' Field 36 is used only when non-zero. It is then cleared if
                                    ' field 31's month falls outside the period from sWasDate to
                                    ' sParAmortizeThruDate; for example, with a Jan–Mar period, a
                                    ' field 31 date in April clears it.
                                    If samRecord(36) <> 0 Then s45ColumnText = samRecord(36)
                                    If Trim(s45ColumnText) <> "" AndAlso
                                        Trim(samRecord(31)) <> "" Then
                                        If modDateYYMM(samRecord(31)) < modDateYYMM(sWasDate) Then
                                            s45ColumnText = ""
                                        ElseIf modDateYYMM(samRecord(31)) > modDateYYMM(sParAmortizeThruDate) Then
                                            s45ColumnText = ""
                                        End If
                                    End If

                                    Try
                                        If samRecord(30) <> "" Then

                                            Try
                                                ' Group(11) and Group(12) add up fields 45 and 36
                                                ' for rows with a bond number. A non-numeric field
                                                ' 45 ends this inner Try before field 36 is added.
                                                Group(11) += CDbl(samRecord(45))
                                                dGroupTotals(iTotalUseThisRow, 11) += CDbl(samRecord(45))

                                                If Trim(s45ColumnText) <> "" Then
                                                    Try
                                                        Group(12) += CDbl(s45ColumnText)
                                                        dGroupTotals(iTotalUseThisRow, 12) += CDbl(s45ColumnText)
                                                    Catch ex As Exception

                                                    End Try
                                                End If
                                            Catch ex As Exception

                                            End Try

                                            'Don't include * bonds
                                            If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
                                                'group totals
                                                If CDbl(samRecord(42)) > 0 Then
                                                    dGroupTotalExtensions(iTotalUseThisRow, 1) += CDbl(samRecord(42)) * CDbl(samRecord(16))
                                                    dGroupTotalExtensions(iTotalUseThisRow, 2) += CDbl(samRecord(42)) * CDbl(samRecord(1))
                                                    dGroupTotalExtensions(iTotalUseThisRow, 3) += CDbl(samRecord(42))

                                                    ' Portfolio-wide weighted sums, kept in parallel
                                                    ' with the per-category premium, discount and par
                                                    ' sums below. These feed the portfolio line's rate
                                                    ' cells.
                                                    slRegular_TOTAL_Total += CDbl(samRecord(42)) '5/26/2024 Regular
                                                    slAftermarketTotal += (CDbl(samRecord(42)) * CDbl(samRecord(1))) '5/26/2024 Aftermark
                                                    slPartialPayoffTotal += (CDbl(samRecord(42)) * CDbl(samRecord(16))) '5/26/2024PayOff

                                                    Group(9) += CDbl(samRecord(42))
                                                    Group(10) += (CDbl(samRecord(42)) * CDbl(samRecord(1)))
                                                    Select Case sPDPur
                                                        Case "P"
                                                            dPremiumRegularTotal += CDbl(samRecord(42))
                                                            dPremiumAftermarketTotal += (CDbl(samRecord(42)) * CDbl(samRecord(1)))
                                                            dPremiumPayoffTotal += (CDbl(samRecord(42)) * CDbl(samRecord(16)))
                                                        Case "D"
                                                            dDiscountRegularTotal += CDbl(samRecord(42))
                                                            dDiscountAftermarketTotal += (CDbl(samRecord(42)) * CDbl(samRecord(1)))
                                                            dDiscountPayoffTotal += (CDbl(samRecord(42)) * CDbl(samRecord(16)))
                                                        Case Else
                                                            dParRegularTotal += CDbl(samRecord(42))
                                                            dParAftermarketTotal += (CDbl(samRecord(42)) * CDbl(samRecord(1)))
                                                            dParPayoffTotal += (CDbl(samRecord(42)) * CDbl(samRecord(16)))
                                                    End Select


                                                End If
                                            End If

                                        End If
                                    Catch ex As Exception

                                    End Try

                                    .SubItems.Add(sPDPur)


                                    ' Grid subitems 12 and 13 have two layouts. Outside issue-cost
                                    ' mode they show field 45 and the filtered field 36; in
                                    ' issue-cost mode they show the field 53 date and field 54,
                                    ' and a positive field 54 sets bIssueCostsAreGreaterThanZero.
                                    If bOIDcolumnisIssueCosts = False Then
                                        If bField45Active = True Then
                                            If CDbl(samRecord(45)) = 0 Then
                                                .SubItems.Add("")
                                            Else
                                                .SubItems.Add(samRecord(45)) 'market discount/(Cost) 2/13/24
                                            End If
                                        Else
                                            .SubItems.Add("")
                                        End If

                                        If bField46Active = True Then
                                            .SubItems.Add(s45ColumnText) '1/12/2024 'purchase interest
                                        Else
                                            .SubItems.Add("")  '1/12/2024
                                        End If
                                    Else
                                        If Trim(samRecord(53)) <> "" Then
                                            .SubItems.Add(ShowAnyDate(samRecord(53))) 'Referred to as fromperiod - Account on references pdf
                                            .SubItems.Add(samRecord(54)) 'OIDaccrued this period
                                            If CDbl(samRecord(54)) > 0 Then bIssueCostsAreGreaterThanZero = True
                                        Else
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                        End If

                                    End If  '1/12/2024

                                    'Next account reference column 59 toperiod
                                    If samRecord(53) <> "" Then
                                        .SubItems.Add(samRecord(55)) 'runningbalance Referred to as toperiod - Account on references pdf

                                        Dim dNewCostBalance As Double
                                        ' The balance is field 24 minus field 55; for example,
                                        ' 1,000.00 minus 400.00 gives 600.00. Outside issue-cost
                                        ' mode only discount rows keep it. In issue-cost mode it
                                        ' is replaced by whatever dIssueCostBalance holds at this
                                        ' point.
                                        dNewCostBalance = CDbl(samRecord(24)) - CDbl(samRecord(55))

                                        If bOIDcolumnisIssueCosts = False Then
                                            If samRecord(6) = "D" Then
                                                .SubItems.Add(Format(dNewCostBalance, "#,##0.00"))
                                            Else
                                                dNewCostBalance = 0
                                                .SubItems.Add("")  'market discount/cost  1/12/2024
                                            End If
                                        Else
                                            dNewCostBalance = dIssueCostBalance
                                            .SubItems.Add(Format(dNewCostBalance, "#,##0.00"))
                                        End If
                                        ' Adds field 55 and the balance into the row's category in
                                        ' dGroupTotals and dRecaps columns 9 and 10. Field 54 goes
                                        ' into dGroupTotals column 12 only in issue-cost mode.
                                        Select Case UCase(samRecord(6))
                                            Case "D" 'discount
                                                If bOIDcolumnisIssueCosts Then
                                                    dGroupTotals(1, 12) += CDbl(samRecord(54)) '4/19/2024
                                                End If
                                                dGroupTotals(1, 13) += CDbl(samRecord(55)) '4/19/2024
                                                dGroupTotals(1, 14) += dNewCostBalance '1/12/2024
                                                dRecaps(1, 9) += CDbl(samRecord(55))
                                                dRecaps(1, 10) += dNewCostBalance

                                            Case "P" 'premium
                                                If bOIDcolumnisIssueCosts Then
                                                    dGroupTotals(2, 12) += CDbl(samRecord(54)) '4/19/2024
                                                End If
                                                dGroupTotals(2, 13) += CDbl(samRecord(55)) '4/19/2024
                                                dGroupTotals(2, 14) += dNewCostBalance '1/12/2024
                                                dRecaps(2, 9) += CDbl(samRecord(55))
                                                dRecaps(2, 10) += dNewCostBalance
                                            Case Else
                                                If bOIDcolumnisIssueCosts Then
                                                    dGroupTotals(3, 12) += CDbl(samRecord(54)) '4/19/2024
                                                End If
                                                dGroupTotals(3, 13) += CDbl(samRecord(55)) '4/19/2024
                                                dGroupTotals(3, 14) += dNewCostBalance '1/12/2024
                                                dRecaps(3, 9) += CDbl(samRecord(55))
                                                dRecaps(3, 10) += dNewCostBalance
                                        End Select

                                    Else
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End If


                                    ' The line is colored by the sign of field 24, passing "9" for
                                    ' negative and "3" otherwise.
                                    If CDbl(samRecord(24)) < 0 Then
                                        modLVAdd(ListView1, pfunLVBlue(lvwResults, 3, "9", False))
                                    Else
                                        modLVAdd(ListView1, pfunLVBlue(lvwResults, 3, "3", False))
                                    End If


                                    ' Counts the row under its category. Group(1) and dGroupTotals
                                    ' column 0 count it again for the group totals.
                                    dRecaps(iTotalSubscriptProceeds, 0) += 1 'Count number of records

                                    'Portfolio total 6/18/2021
                                    Group(1) += 1 'how many bonds are there with this date range
                                    dGroupTotals(iTotalUseThisRow, 0) += 1 '1/12/2024


                                    'DT1 has CostBasis subtotal
                                    For c = 1 To 6
                                        If c = 2 Then
                                            'TOTAL BOOK VALUE for group only is skipped since this is a bond subtotal
                                            dRecaps(iTotalSubscriptProceeds, c) += CDbl(samRecord(24))
                                            Group(c + 1) += CDbl(samRecord(24))
                                            dGroupTotals(iTotalUseThisRow, c) += CDbl(samRecord(24)) '1/12/2024 'amount
                                        Else
                                            dRecaps(iTotalSubscriptProceeds, c) += CDbl(.SubItems(c + 1).Text)
                                            Group(c + 1) += CDbl(.SubItems(c + 1).Text)
                                            dGroupTotals(iTotalUseThisRow, c) += CDbl(.SubItems(c + 1).Text) '1/12/2024 'amount
                                        End If
                                    Next

                                    ' Grid subitem 12 goes into recap column 7. Negative values
                                    ' are counted as zero only while field 47 is active, and a
                                    ' blank cell is skipped.
                                    If bField45Active = True Then
                                        Try
                                            If Trim(.SubItems(12).Text) <> "" Then
                                                Dim dBondSale As Double = CDbl(.SubItems(12).Text)
                                                If bField47Active And dBondSale < 0 Then dBondSale = 0
                                                dRecaps(iTotalSubscriptProceeds, 7) += dBondSale 'market discount
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    End If

                                    'make sure this column is formatted right 7/31/23
                                    If bField46Active = True Then
                                        Try
                                            If Trim(.SubItems(13).Text) <> "" Then
                                                dRecaps(iTotalSubscriptProceeds, 8) += CDbl(.SubItems(13).Text) 'purchased interest
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    End If

                                    'Remember, this record is written to the array BEFORE its count is used - do imCount + 1
                                    iImportedRowsCount += 1
                                End With

                            Catch ex As Exception
                                Dim ey As String = ex.ToString

                            End Try
                        Else
                            ' A failed row that raised the error count marks the run as having
                            ' errors. Once the count passes 99, the import stops and the
                            ' over-limit message is shown.
                            If iOriginalImportErrorCount < iAmImportErrorCount Then

                                bThereWereErrors = True
                                If iAmImportErrorCount > 99 Then
                                    qsubImportErrorCountExceeded(99)
                                    sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                                    sRTB2 &= "Please fix problem and import again." & smFeed
                                    bKillLoop = True
                                    Exit For
                                End If
                            End If
                        End If
                        ' Checked after every row, valid or not. The limit message is added only
                        ' when the file really had more rows than imMaxImport.
                        If iImportedRowsCount >= imMaxImport Then
                            If alPastedArray.Count > imMaxImport Then
                                sRTB2 &= cmRed & "Maximum import count of " & imMaxImport & " records has been reached." & smFeed
                                bThereWereErrors = True
                            End If
                            bKillLoop = True
                            Exit For

                        End If


                    Next r
                    If bKillLoop = True Then Exit For
                Next i


                modLVDone(ListView1)
            End If


            ' The recap is built only when the run was not cancelled and no more than 99 errors
            ' were counted.
            If bmCancelPBar = False Then

                If iAmImportErrorCount <= 99 Then
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= smFeed
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                        ' The error count is reset after it is reported. The later "Errors:" block
                        ' tests for zero, so it shows its general message only after this line has
                        ' run or when no row error was counted.
                        iAmImportErrorCount = 0
                        sRTB2 &= smFeed
                    End If
                    sRTB2 &= "Recap:" & smFeed

                    ' The per-row recognition sums are discarded and replaced by the field 24
                    ' totals of the discount and premium rows, so par rows no longer count toward
                    ' the discount figure.
                    dGroupRecognitionDiscounts = 0
                    dGroupRecognitionPremiums = 0

                    For i = 0 To 3
                        Dim sLineTotal As String = "None"
                        sPDPur = "N"
                        Select Case i
                            Case 1
                                sLineTotal = "Total Discounts"
                                ' The weight branch below matches only when these characters of
                                ' sPD are "P" or "D"; par rows always use "Z".
                                sPDPur = sPD.Substring(1, 1)
                                dGroupRecognitionDiscounts = dRecaps(1, 2)
                            Case 2
                                sLineTotal = "Total Premiums"
                                sPDPur = sPD.Substring(0, 1)
                                dGroupRecognitionPremiums = dRecaps(2, 2)

                            Case 3
                                sPDPur = "Z"
                                sLineTotal = "Total at Par"
                            Case 0

                        End Select

                        ' A category line is made only for a category that had rows, so a file
                        ' with only discounts produces a single category line.
                        If dRecaps(i, 0) > 0 Then


                            sWeighted1 = ""
                            sAftermarketWeight = ""
                            sPayoffWeight = ""
                            ' The category's field 24 total, negated for premiums when
                            ' RBPremiumIsMinus is checked. Only the displayed value changes; the
                            ' recap uses dRecaps directly.
                            Dim sTempDiscountAmount As Double = dRecaps(i, 2)

                            Select Case sPDPur
                                Case "P"
                                    If RBPremiumIsMinus.Checked AndAlso sTempDiscountAmount <> 0 Then sTempDiscountAmount *= -1


                                    ' The rate is the weighted sum divided by the category's field
                                    ' 42 total, with 5 decimals. It is left blank when the
                                    ' weighted sum is zero.
                                    If dPremiumAftermarketTotal <> 0 Then
                                        Try
                                            sWeighted1 = Format(dPremiumAftermarketTotal / dPremiumRegularTotal, "#0.00000")
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    If dPremiumPayoffTotal <> 0 Then
                                        Try
                                            sPayoffWeight = Format(dPremiumPayoffTotal / dPremiumRegularTotal, "#0.00000")
                                        Catch ex As Exception

                                        End Try
                                    End If
                                Case "D"

                                    If dDiscountAftermarketTotal <> 0 Then
                                        Try
                                            sWeighted1 = Format(dDiscountAftermarketTotal / dDiscountRegularTotal, "#0.00000")
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    If dDiscountPayoffTotal <> 0 Then
                                        Try
                                            sPayoffWeight = Format(dDiscountPayoffTotal / dDiscountRegularTotal, "#0.00000")
                                        Catch ex As Exception

                                        End Try
                                    End If
                                Case "Z"
                                    If dParAftermarketTotal <> 0 Then
                                        Try
                                            sWeighted1 = Format(dParAftermarketTotal / dParRegularTotal, "#0.00000")
                                        Catch ex As Exception

                                        End Try
                                    End If
                                    If dParPayoffTotal <> 0 Then
                                        Try
                                            sPayoffWeight = Format(dParPayoffTotal / dParRegularTotal, "#0.00000")
                                        Catch ex As Exception

                                        End Try
                                    End If
                            End Select


                            sLineTotal &= "   Count: " & Format(dRecaps(i, 0), "#0")

                            Dim sSubTotalLineText As String = sLineTotal
                            ' sSubTotalLineText keeps the plain label for the text box, while the
                            ' grid label gets the weighted-rate note only when at least one rate
                            ' was computed.
                            If sPayoffWeight <> "" Or sWeighted1 <> "" Then sLineTotal &= "   Rates are $Weighted"

                            lvwResults = pfunLVNewWHITEFiller(sLineTotal)
                            If i = 1 Or i = 2 Or i = 3 Then
                                lvwResults.BackColor = ModColorST2
                            End If

                            ' The cells match the per-bond columns: 1 payoff weight, 2 to 7 recap
                            ' columns 1 to 6, 10 aftermarket weight, 11 category letter, and 12 to
                            ' 15 recap columns 7 to 10. Columns 9 and 10 show blank when zero.
                            With lvwResults
                                .SubItems.Add(sPayoffWeight)     'coupon interest blank blank
                                .SubItems.Add(Format(dRecaps(i, 1), "#,##0.00"))  'coupon change
                                .SubItems.Add(modbrackets(sTempDiscountAmount))  'CashInterest
                                .SubItems.Add(Format(dRecaps(i, 3), "#,##0.00"))  'bondsale change for PurchaseInterest
                                .SubItems.Add(Format(dRecaps(i, 4), "#,##0.00"))  'written off amort  PurchasedInterest
                                .SubItems.Add(Format(dRecaps(i, 5), "#,##0.00"))  'IssueCost/Acq Interest
                                .SubItems.Add(Format(dRecaps(i, 6), "#,##0.00"))  'december fraction

                                .SubItems.Add(" ")
                                .SubItems.Add(" ") '6/4/2024

                                .SubItems.Add(sWeighted1)

                                .SubItems.Add(sPDPur) 'NetCashBasis

                                If bField45Active = True Then
                                    .SubItems.Add(Format(dRecaps(i, 7), "#,##0.00"))  'Bond Sale Proceeds
                                Else
                                    .SubItems.Add("")  'Bond Sale Proceeds
                                End If

                                If bField46Active = True Then
                                    .SubItems.Add(Format(dRecaps(i, 8), "#,##0.00"))  'Book Value
                                Else
                                    .SubItems.Add("")  'Book Value
                                End If

                                If dRecaps(i, 9) <> 0 Then
                                    .SubItems.Add(Format(dRecaps(i, 9), "#,##0.00"))  'Book Value
                                Else
                                    .SubItems.Add("")  'Book Value
                                End If
                                If dRecaps(i, 10) <> 0 Then
                                    .SubItems.Add(Format(dRecaps(i, 10), "#,##0.00"))  'Book Value
                                Else
                                    .SubItems.Add("")  'Book Value
                                End If
                            End With

                            ' Category lines are colored by the sign of their field 24 total, in
                            ' the same way as bond lines.
                            If i = 1 Or i = 2 Or i = 3 Then

                                If dRecaps(i, 2) < 0 Then
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvwResults, 3, "9", False))
                                Else
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvwResults, 3, "3", False))
                                End If

                            Else
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvwResults)
                            End If

                            ' Each total line is added to sScheduleTotalLines as its label
                            ' followed by cmChar-separated cells, with smdot between lines.
                            ' iAmScheduleTotalLines counts the lines.
                            If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                            sScheduleTotalLines &= lvwResults.SubItems(0).Text
                            iAmScheduleTotalLines += 1


                            For k = 1 To lvwResults.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & lvwResults.SubItems(k).Text

                            Next

                            ' For discounts and premiums the text box shows the field 8 total
                            ' (cell 2) and the recognition (cell 3). Every category shows the
                            ' field 42 total (cell 6) under sPrincipal.
                            If i = 1 Or i = 2 Then
                                sRTB2 &= sSubTotalLineText & " for " & lvwResults.SubItems(2).Text & smFeed
                                sRTB2 &= ListView1.Columns(3).Text & " recognition: " & lvwResults.SubItems(3).Text & smFeed
                                sRTB2 &= sPrincipal & ": " & lvwResults.SubItems(6).Text & smFeed
                            Else
                                sRTB2 &= sSubTotalLineText & smFeed
                                sRTB2 &= sPrincipal & ": " & lvwResults.SubItems(6).Text & smFeed
                            End If
                            sRTB2 &= "-------------------" & smFeed

                        End If
                    Next i

                    Dim iNumberOfPortfolios As Integer = 0
                    For i = 0 To 3
                        If dRecaps(i, 0) > 0 Then iNumberOfPortfolios += 1

                    Next i


                    ' With no category counted there is no portfolio line and no recap block.
                    If iNumberOfPortfolios < 1 Then
                        'nothing to do
                    Else

                        Try
                            Dim sLineTotal As String = "Portfolio   Count: " & Format(dRecaps(0, 0) + dRecaps(1, 0) + dRecaps(2, 0) + dRecaps(3, 0), "#0") & "    Rates are $Weighted"
                            Dim sWeighted As Boolean = RBPremiumIsMinus.Checked
                            sAftermarketWeight = ""

                            Try
                                ' Portfolio rates use the portfolio-wide sums; for example, an
                                ' aftermarket sum of 140 over a field 42 total of 4,000 gives
                                ' 0.03500. Both rates are blank if either sum is zero.
                                If slAftermarketTotal <> 0 And slRegular_TOTAL_Total <> 0 Then
                                    sWeighted1 = Format(slAftermarketTotal / slRegular_TOTAL_Total, "#0.00000") '5/26/2024
                                Else
                                    sAftermarketWeight = ""
                                    sWeighted1 = ""
                                End If
                                sPayoffWeight = ""

                                If slPartialPayoffTotal <> 0 And slRegular_TOTAL_Total <> 0 Then
                                    sPayoffWeight = Format(slPartialPayoffTotal / slRegular_TOTAL_Total, "#0.00000") '5/26/2024
                                Else
                                    sAftermarketWeight = ""
                                    sPayoffWeight = ""
                                End If

                            Catch ex As Exception
                                sAftermarketWeight = ""
                                sWeighted1 = ""
                                sPayoffWeight = ""
                            End Try

                            lvwResults = pfunLVNewWHITEFiller(sLineTotal)
                            lvwResults.BackColor = ModColorST2


                            With lvwResults
                                .SubItems.Add(sPayoffWeight)     'coupon interest blank blank
                                .SubItems.Add(Format(dRecaps(0, 1) + dRecaps(1, 1) + dRecaps(2, 1) + dRecaps(3, 1), "#,##0.00")) '5/31/2024 'coupon change

                                ' Net recognition adds discount and par totals and subtracts the
                                ' premium total. For example, 500 + 100 − 200 gives 400.
                                Dim dDebugTotalDisc As Double = dRecaps(0, 2) + dRecaps(1, 2) - dRecaps(2, 2) + dRecaps(3, 2)

                                .SubItems.Add(modbrackets(dDebugTotalDisc)) 'CashInterest

                                .SubItems.Add(Format(dRecaps(0, 3) + dRecaps(1, 3) + dRecaps(2, 3) + dRecaps(3, 3), "#,##0.00")) 'bondsale/aftermarket change
                                .SubItems.Add(Format(dRecaps(0, 4) + dRecaps(1, 4) + dRecaps(2, 4) + dRecaps(3, 4), "#,##0.00")) 'accumulated amort
                                .SubItems.Add(Format(dRecaps(0, 5) + dRecaps(1, 5) + dRecaps(2, 5) + dRecaps(3, 5), "#,##0.00")) 'writeoff
                                .SubItems.Add(Format(dRecaps(0, 6) + dRecaps(1, 6) + dRecaps(2, 6) + dRecaps(3, 6), "#,##0.00")) 'december formula

                                .SubItems.Add(" ")
                                .SubItems.Add(sAftermarketWeight)
                                .SubItems.Add(sWeighted1)

                                .SubItems.Add("T") 'totals

                                If bField45Active = True Then
                                    .SubItems.Add(Format(dRecaps(0, 7) + dRecaps(1, 7) + dRecaps(2, 7) + dRecaps(3, 7), "#,##0.00"))  'Bond Sale Proceeds
                                Else
                                    .SubItems.Add("")  'Bond Sale Proceeds
                                End If

                                If bField46Active = True Then
                                    .SubItems.Add(Format(dRecaps(0, 8) + dRecaps(1, 8) + dRecaps(2, 8) + dRecaps(3, 8), "#,##0.00"))  'Book Value
                                Else
                                    .SubItems.Add("")  'Book Value
                                End If

                                ' The portfolio NetCost cell is filled when field 47 is active or
                                ' when the sum is non-zero. Under cost-basis accounting the last
                                ' cell is always filled, even when it is zero.
                                If bField47Active = True Then
                                    .SubItems.Add(Format(dRecaps(0, 9) + dRecaps(1, 9) + dRecaps(2, 9) + dRecaps(3, 9), "#,##0.00"))   'NetCost
                                Else
                                    If (dRecaps(0, 9) + dRecaps(1, 9) + dRecaps(2, 9) + dRecaps(3, 9)) <> 0 Then
                                        .SubItems.Add(Format(dRecaps(0, 9) + dRecaps(1, 9) + dRecaps(2, 9) + dRecaps(3, 9), "#,##0.00"))   'NetCost
                                    Else
                                        .SubItems.Add("")
                                    End If
                                End If
                                If moddata.bmCostBasisAccounting Then
                                    .SubItems.Add(Format(dRecaps(0, 10) + dRecaps(1, 10) + dRecaps(2, 10) + dRecaps(3, 10), "#,##0.00")) '"NetGainOnSale" 11/15/2022
                                Else
                                    If dRecaps(0, 10) + dRecaps(1, 10) + dRecaps(2, 10) + dRecaps(3, 10) <> 0 Then
                                        .SubItems.Add(Format(dRecaps(0, 10) + dRecaps(1, 10) + dRecaps(2, 10) + dRecaps(3, 10), "#,##0.00")) '"NetGainOnSale" 11/15/2022
                                    Else
                                        .SubItems.Add("")
                                    End If
                                End If

                            End With

                            Dim ik As Integer = 0
                            ' The portfolio line is added to the grid and the schedule text only
                            ' when more than one category had rows. The recap block below still
                            ' runs for a single category.
                            If iNumberOfPortfolios > 1 Then
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvwResults, 3, "3", False))


                                If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                sScheduleTotalLines &= lvwResults.SubItems(0).Text
                                iAmScheduleTotalLines += 1

                                For ik = 1 To lvwResults.SubItems.Count - 1
                                    sScheduleTotalLines &= cmChar & lvwResults.SubItems(ik).Text

                                Next
                            End If

                            dDiscountRecognition = dRecaps(1, 2)
                            dPremiumRecognition = dRecaps(2, 2)
                            dCouponInterestTotal = dRecaps(1, 6) + dRecaps(2, 6) + dRecaps(3, 6)
                            ' Net sales normally comes from recap column 8. In issue-cost mode it
                            ' is taken from column 9, the field 55 totals.
                            Dim dNetSales As Double = dRecaps(1, 8) + dRecaps(2, 8) + dRecaps(3, 8)
                            If bOIDcolumnisIssueCosts Then
                                dNetSales = dRecaps(1, 9) + dRecaps(2, 9) + dRecaps(3, 9)
                            End If

                            Dim iRecapLine As Integer = 0
                            ' Column 2's header is set after the loop: "Cost Discount" for issue
                            ' costs, "Cost Premium" for acquisition costs (this one wins if both
                            ' apply), and "Premium Discount" otherwise.
                            If bDoingIssueCosts Or bColumnFisIssueCosts Then
                                ListView1.Columns(2).Text = "Cost Discount"
                            Else
                                ListView1.Columns(2).Text = "Premium Discount"
                            End If
                            If bColumnFisAcquisitionCosts Then
                                ListView1.Columns(2).Text = "Cost Premium"
                            End If

                            For iRecapLine = 1 To 6
                                Dim sRecapText As String = ""
                                Dim sRecapValue As String = ""
                                Dim sNetText As String = ""
                                Dim sNetValue As String = ""
                                Select Case iRecapLine
                                    Case 1
                                        sRecapText = "Recap"
                                        If moddata.bmCostBasisAccounting Then sRecapText = "NET recap"
                                        sRecapText = sRecapText & " for " & ListView1.Columns(3).Text
                                        sRecapValue = ""
                                    Case 2
                                        If bField46Active And Not bOIDcolumnisIssueCosts Then
                                            sRecapText = "Earned (calculated) "
                                        Else
                                            sRecapText = "Calculated "
                                        End If
                                        sRecapText &= "coupon Interest"
                                        sRecapValue = Format(dCouponInterestTotal, "#,##0.00")
                                    Case 3
                                        If bField46Active Then sRecapText = "Plus "
                                        sRecapText &= "Discount recognition"
                                        sRecapValue = Format(dDiscountRecognition, "#,##0.00")
                                        If bDoingIssueCosts Or bColumnFisIssueCosts Then
                                            sRecapText = "Discount [Issue Cost] amortization"
                                        End If
                                        If bColumnFisAcquisitionCosts AndAlso dDiscountRecognition = 0 Then
                                            sRecapText = "skip"
                                            sRecapValue = ""
                                        End If
                                    Case 4
                                        If bField46Active Then sRecapText = "Minus "
                                        sRecapText &= "Premium recognition"
                                        If bColumnFisAcquisitionCosts Then
                                            sRecapText = "Premium [Acquisition Cost] amortization"
                                        End If
                                        sRecapValue = modbrackets(dPremiumRecognition * -1)
                                        ' The "Net: Disc-Prem" pair is added only when premiums
                                        ' are not already shown as negative and the run is not in
                                        ' issue-cost mode.
                                        If Not RBPremiumIsMinus.Checked AndAlso Not bOIDcolumnisIssueCosts Then
                                            sNetText = "Net:  Disc-Prem="
                                            sNetValue = modbrackets(dDiscountRecognition - dPremiumRecognition)
                                        End If
                                        If (bDoingIssueCosts Or bColumnFisIssueCosts) AndAlso dPremiumRecognition = 0 Then
                                            sRecapText = "skip"
                                            sRecapValue = ""
                                        End If
                                    Case 5
                                        If bField46Active Then
                                            If Not bOIDcolumnisIssueCosts Then
                                                sRecapText = "Plus Net Sales"
                                                sRecapValue = Format(dNetSales, "#,##0.00")
                                            Else
                                                sRecapText = "Plus Issue Costs"
                                                sRecapValue = Format(dNetSales, "#,##0.00")
                                            End If
                                        Else
                                            sRecapText = "skip"
                                        End If
                                    Case 6
                                        sRecapText = "NET for Period"
                                        ' Coupon interest plus discount recognition minus premium
                                        ' recognition plus net sales. For example, 500 + 200 − 50
                                        ' + 0 gives 650.00. The label becomes "Total for Period"
                                        ' when one side of the recognition is zero in cost mode.
                                        sRecapValue = Format(dCouponInterestTotal + dDiscountRecognition - dPremiumRecognition + dNetSales, "#,##0.00")
                                        If (bDoingIssueCosts Or bColumnFisIssueCosts) AndAlso dPremiumRecognition = 0 Then
                                            sRecapText = "Total for Period"
                                        End If
                                        If bColumnFisAcquisitionCosts AndAlso dDiscountRecognition = 0 Then
                                            sRecapText = "Total for Period"
                                        End If
                                End Select

                                If sRecapText <> "skip" Then
                                    lvwResults = pfunLVNewWHITEFiller(sRecapText)
                                    lvwResults.UseItemStyleForSubItems = False
                                    With lvwResults
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(sRecapValue)
                                        ' Only the label and the first three cells are shaded.
                                        ' UseItemStyleForSubItems is turned off above so that
                                        ' per-cell colors apply.
                                        If sRecapText <> "" Then
                                            .SubItems(0).BackColor = ModColorST3
                                            .SubItems(1).BackColor = ModColorST3
                                            .SubItems(2).BackColor = ModColorST3
                                            .SubItems(3).BackColor = ModColorST3
                                        End If
                                        .SubItems.Add(sNetText)
                                        .SubItems.Add(sNetValue)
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
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvwResults)

                                    If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                    sScheduleTotalLines &= lvwResults.SubItems(0).Text
                                    iAmScheduleTotalLines += 1

                                    For ik = 1 To lvwResults.SubItems.Count - 1
                                        sScheduleTotalLines &= cmChar & lvwResults.SubItems(ik).Text
                                    Next
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                    End If
                    ' The closing summary appears only when at least one row was imported. dTotal
                    ' sums recap column 5 (field 42) across all categories.
                    If iImportedRowsCount > 0 Then

                        For i = 0 To 3
                            dTotal += dRecaps(i, 5)
                        Next

                        sRTB2 &= "Total OK Count: " & iImportedRowsCount & smFeed
                        sRTB2 &= sPrincipal & ": " & Format(dTotal, "#,##0.00") & smFeed

                        ' Rows counted as matured or matured early are named as left out of the
                        ' weighted rates; the counters themselves are kept outside this procedure.
                        If iMatured > 0 Or iMaturedEarly > 0 Then sRTB2 &= "Matured and paid off records are not included in any $Weighted rate calculations." & smFeed
                        If iSecondPeriodMonths > 1 Then sRTB2 &= "Balances are ""as of"" ending month." & smFeed

                        sRTB2 &= smFeed & "Double click any bond to view a premium, discount schedule." & smFeed

                        If bField47CashBasisBondWasSoldinaPriorYear = True Then sRTB2 &= smFeed & "Note: " & iField47CashBasisBondWasSoldinaPriorYear & modfunPlural(iField47CashBasisBondWasSoldinaPriorYear, " bond was sold", " bonds were sold") & " prior to January 1st of the Calendar date year.  Any calculated NetSale has been set to zero (any worksheet CashInterest and PurchasedInterest has been included)." & smFeed

                        If moddata.bmCostBasisAccounting Then
                            ' Under cost-basis accounting, a single-month run that does not start
                            ' in the first month of smDate's year gets a single-month warning.
                            If iSecondPeriodMonths < 2 AndAlso CInt(smDate.Substring(0, 2)) <> 1 Then
                                sRTB2 &= smFeed & cmBold & cmRed & "Calculations and display cover a single month only." & smFeed
                            End If
                            Dim sMonth As String = smDate.Substring(0, 2)
                            ' The CashInterest warning appears when the month from smDate does not
                            ' equal the month count. A January single-month run, a header error or
                            ' marketing mode suppresses it.
                            If Not (CInt(sMonth.Substring(0, 2)) = 1 And iSecondPeriodMonths < 2) AndAlso sColumnHeaderError = "" AndAlso bmMarketing = False AndAlso CInt(sMonth.Substring(0, 2)) <> iSecondPeriodMonths Then
                                sRTB2 &= cmRed & "In order for worksheet CashInterest" & sWasDate.Substring(6, 4) & " of " & Format(dFileNetInterestYTD, "#,##0.00") & " to coincide with premium and discount recognition, the Calendar date and Months to Calculate must match the same period through which CashInterest has been entered (such as selecting from the QuickDates dropdown)." & smFeed
                            End If
                            If iSecondPeriodMonths > 1 Then
                                Dim sWasYear As String = sWasDate.Substring(6, 4)
                                Dim sIsYear As String = sParAmortizeThruDate.Substring(6, 4)
                                If sWasYear <> sIsYear Then
                                    sRTB2 &= smFeed & cmBold & cmRed & "Warning:  Calculation period spans into next year." & smFeed & "Any PurchasedInterest and CashInterest have been set to zero." & smFeed
                                End If
                            End If
                            Dim sWarning As String = cmBold & cmRed & "Warning:  NetCashBasis column may not accurately reflect the selected period.  Bond premium and discount schedules may be misleading"
                            If sColumnHeaderError <> "" Then
                                sRTB2 &= smFeed & sWarning & " due to:" & smFeed & sColumnHeaderError
                                sRTB2 &= cmRed & "If this is your only worksheet, please select a Calendar date year corresponding with worksheet column YYYY row 1 headers." & smFeed
                                sRTB2 &= cmRed & "If you have multiple worksheets, please import a worksheet corresponding with the selected Calendar date year." & smFeed
                                sRTB2 &= smFeed
                            End If
                        End If

                        ' The general "Errors:" text is added only when errors occurred and the
                        ' row error count is zero at this point, either after its reset above or
                        ' because no row error was counted.
                        If bThereWereErrors = True And iAmImportErrorCount = 0 Then
                            sRTB2 &= cmBold & cmRed & "Errors:" & smFeed
                            sRTB2 &= cmBold & cmRed & "Please scroll up and review error(s)." & smFeed
                            sRTB2 &= cmBold & cmRed & "     Bonds with an error were excluded from the listing.  The file must be imported again to included these bonds in any calculations." & smFeed

                        End If

                        ' An error run ends the grid with a highlighted error line, which is also
                        ' added to the schedule text. A clean run instead gets the Reconciliation
                        ' Report note, which is counted but not added to the schedule text.
                        If bThereWereErrors Then
                            lvwResults = pfunLVNewWHITEFiller("Error(s):  All bonds not accounted for")
                            With lvwResults
                                .SubItems.Add(" ")  '12
                                .SubItems.Add(" ")  '13
                                .SubItems.Add(" ")  '4
                                .SubItems.Add(" ") '6/2/2024   '5
                                .SubItems.Add(" ")  '6
                                .SubItems.Add(" ")  '7
                                .SubItems.Add(" ")  '8
                                .SubItems.Add(" ")  '9
                                .SubItems.Add(" ")  '8/1/2023
                                .SubItems.Add(" ")  '6/7/2024
                                .SubItems.Add(" ")  '10
                                .SubItems.Add("") 'nc
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            lvwResults.UseItemStyleForSubItems = False

                            lvwResults.SubItems(0).BackColor = FColors.LblError.BackColor
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvwResults)

                            If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                            sScheduleTotalLines &= lvwResults.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For ik As Integer = 1 To lvwResults.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & lvwResults.SubItems(ik).Text
                            Next

                            ' In a run over several calendar months, errors set the cancel flag
                            ' instead of showing a dialog.
                            If iWasNumberOfCalendarMonthsToCalculate > 1 Then
                                bmCancelPBar = True
                            Else
                                Dim ms As String = "One or more errors." & smFeed
                                ms &= "All bonds not accounted for." & smFeed
                                ms &= "    Please review message that will appear in the upper left white box." & smFeed

                                qsubOK(ms, "Errors detected")
                            End If

                        Else
                            lvwResults = pfunLVNewWHITEFiller("For a complete analysis, run the Reconciliation Report")
                            With lvwResults
                                .SubItems.Add(" ")  '9
                                .SubItems.Add(" ")  '10
                                .SubItems.Add(" ")
                                .SubItems.Add(" ") '6/2/2024
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")  '8/1/2023
                                .SubItems.Add(" ")  '6/7/2024
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            lvwResults.UseItemStyleForSubItems = False

                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvwResults)
                            iAmScheduleTotalLines += 1
                        End If


                        Label1.Visible = True
                        If bmMarketing = False Then
                            Label1.BringToFront()
                            Label1.Refresh()
                        End If


                    Else
                        sRTB2 &= "No bond records detected." & smFeed

                    End If

                    ' bErrorWithImport is only ever set here, never cleared, so it stays true
                    ' until cleared elsewhere.
                    If bThereWereErrors = True Then bErrorWithImport = True


                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                    End If
                End If

            Else
                sRTB2 &= "Process was canceled." & smFeed
            End If

        Else
            sRTB2 &= "No records were imported." & smFeed
        End If

        ' The whole status text is written to RTB2 in one call, including the cancel and
        ' no-records messages.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)

        ' Restores the date saved at the start, so a second pass's period end date does not leak
        ' into later calculations.
        sCalcDate = sSaveCalcDate


        ' Row number Count + 1 is passed as the final progress call, before the grid's batch
        ' update is ended and the grid redrawn.
        qsubPBar(alPastedArray.Count + 1, 0, " ")
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)

        ListView1.Refresh()


    End Sub

End Class
