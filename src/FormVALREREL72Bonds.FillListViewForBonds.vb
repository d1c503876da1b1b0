' Turns the spreadsheet rows held in alPastedArray into the bond listing in ListView1, then adds
' group recap rows and builds a text report in sRTB2 that is shown in RTB2. Each row is split by
' cmChar and handed to pfunIsSamRecordOkayForBonds, which fills samRecord; accepted rows become
' list items and feed several parallel accumulators, while rejected rows raise the import error
' count. A first pass stores per-row interest and OID figures in alPass1Interest, and a second
' pass (bThisIsSecondPass) subtracts them so the figures cover a longer period ending at
' sParAmortizeThruDate. Every total row is also serialized into sScheduleTotalLines, and sCalcDate
' is put back to its entry value before the method returns.
Partial Public Class FormVALREREL72Bonds
    Inherits MasterForm

    ''' <summary>
    ''' Runs in three stages: first it inspects the first pasted row to choose the column layout and
    ''' headers, then it loops over the rows to list each accepted bond and accumulate totals, and
    ''' finally it appends recap rows and report text. Form-level flags set here (bField45Active,
    ''' bField46Active, bField47Active, bOIDcolumnisIssueCosts, bColumnFisIssueCosts,
    ''' bColumnFisAcquisitionCosts) decide both what each row shows and what the recap adds up, so
    ''' they must be settled before the row loop starts.
    ''' </summary>
    Private Sub psubFillListViewForBonds()
        Dim dTotalPrincipal As Double
        ' Reset on every call; it only becomes True again further down, when bmVALREREL53IsActive
        ' is set and field 17 of the first row starts with "COUPON".
        bDoCouponAccruals = False
        ' Outside the business version, entries 9 and 10 of the field-name tables get
        ' spreadsheet-column labels, and the short name copies the long one.
        If bmVALREREL72BusinessVersion = False Then
            saFName(9) = "Spreadsheet column U, Account 1"
            saShortFName(9) = saFName(9)
            saFName(10) = "Spreadsheet column U, Account 2"
            saShortFName(10) = saFName(10)
        End If

        bIssueCostsAreGreaterThanZero = False

        ' Per-run counters and flags are cleared here, because the row loop and the recap only
        ' ever add to them.
        ibShortCountOkayToImport = 0
        Cursor = Cursors.WaitCursor
        iExcludedRecordsCount = 0
        iTotalRecordsExcluded = 0
        bColumnFisIssueCosts = False

        ' ReDim without Preserve zeroes these arrays. Group holds single running totals by column.
        ' dGroupTotals is indexed (group, column), where group 1 is D, 2 is P and 3 is anything
        ' else. dGroupTotalExtensions holds the weighted products for the same groups.
        ReDim Group(14)
        ReDim dGroupTotals(3, 14)
        ReDim dGroupTotalExtensions(3, 3)
        ' Paired with ModInvokeListViewEndUpdate at the bottom of the method, so the list repaints
        ' once after all rows and recap lines have been added.
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        Dim sChoice As String = smUSCchoice
        bThereWereErrors = False
        Dim Row As Integer = 0
        ' Taken before any rows are skipped. The progress bar and the final qsubPBar call both use
        ' the full pasted count, including a header row.
        Dim RowsPastedCount As Integer = alPastedArray.Count
        Dim sSaveCalcMonths As String

        ' A first argument of -1 together with the row count starts the progress display; inside
        ' the loop the current row number is passed with 0 instead.
        qsubPBar(-1, RowsPastedCount, "Calculating " & CStr(RowsPastedCount) & " rows ....")
        '
        '.....ok, do it, go for it, make it happen.......
        alGraph = New ArrayList
        sRTB2 = ""
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0

        ' Accumulator indexed (group, column). The group index follows i1 below (1 = D, 2 = P, 3 =
        ' other), so group 0 stays zero. Column 0 counts rows; columns 1 to 6 sum list sub-items 2
        ' to 7, except column 2, which sums field 24 directly; column 7 sums field-45 values;
        ' column 8 sums field-46 values; column 9 sums field 55; column 10 sums the amortized
        ' cost.
        Dim aint(3, 10) As Double

        Dim aalDetectError As New ArrayList

        bUseYield = False
        ' Yield mode is chosen only by the exact choice code "12".
        If smUSCchoice = "12" Then bUseYield = True

        Dim Count As Integer = 0
        Dim Item As ListViewItem
        iAmImportErrorCount = 0

        ' The entry value of sCalcDate is kept so it can be restored at the end, after a second
        ' pass has moved sCalcDate forward.
        Dim sKeepValuationDate As String = sCalcDate

        ' Weighted-rate accumulators. Each "Ext" sums field 42 multiplied by a value (field 1 for
        ' units, field 16 for para), and each "Weight" sums field 42 alone. A weighted rate is Ext
        ' divided by Weight for the same group.
        Dim dDiscountUnitsExt As Double = 0
        Dim dPremiumUnitsExt As Double = 0
        Dim dParUnitsExt As Double = 0
        Dim dDiscountParaExt As Double = 0
        Dim dPremiumParaExt As Double = 0
        Dim dParParaExt As Double = 0
        Dim dPortfolioUnitsExt As Double = 0
        Dim dPortfolioParaExt As Double = 0
        Dim dDiscountWeight As Double = 0
        Dim dPremiumWeight As Double = 0
        Dim dParWeight As Double = 0
        Dim dPortfolioWeight As Double = 0

        Dim dSumOfFortyEight As Double = 0
        ' Zeroed here and added to per row, but the recap later overwrites both with aint(1, 2)
        ' and aint(2, 2).
        dGroupRecognitionDiscounts = 0
        dGroupRecognitionPremiums = 0

        ' With no pasted rows, everything down to the matching Else is skipped and the report only
        ' says no records were imported.
        If alPastedArray.Count > 0 Then
            '
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
            sWasDate = sCalcDate
            amCF = New String(14) {}
            amCF(1) = sCalcDate
            amCF(2) = sCalcDate
            sParAmortizeThruDate = sCalcDate
            sKeepValuationDate = sCalcDate
            ListView1.Columns(3).Text = modfunGetAlphaMonthTickYear(sCalcDate)
            ' Pass one starts a fresh alPass1Interest list. Pass two keeps it, because each row's
            ' stored pass-one values are read back by position.
            If bThisIsSecondPass = False Then
                alPass1Interest = New ArrayList
            Else

                ' For the second pass, the day is forced to 15 (month prefix, "15", then the rest
                ' of the text from index 5 onward), and the date is moved forward by
                ' iSecondPeriodMonths - 1. The first month counts as part of the period, so a
                ' one-month period leaves the month unchanged.
                Dim sDate As DateTime = modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1)
                sCalcDate = ChangeDateToMDY(sDate)
                sParAmortizeThruDate = sCalcDate

                ' Joins the start month with the end month-year and adds the month count in
                ' parentheses. It replaces the column 3 header only when the period covers more
                ' than one month.
                sSaveCalcMonths = modFunGetAlphaMonth(sKeepValuationDate) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
                sSaveCalcMonths = sSaveCalcMonths & "(" & CStr(iSecondPeriodMonths) & "mos)"
                If iSecondPeriodMonths > 1 Then
                    ListView1.Columns(3).Text = sSaveCalcMonths
                End If
            End If

            Dim sSecCod As String = " "
            sSingleWorksheetName = ""

            ' In marketing mode the report omits the row count, and further down it shows only the
            ' file name after the last backslash instead of the full path.
            If bmMarketing = False Then sRTB2 = "Imported Rows count: " & Format(alPastedArray.Count, "#,##0") & smFeed

            ' Each entry holds a path and a sheet name separated by cmChar. The "File:" heading is
            ' written for the first entry, or for every entry when multiple files are allowed.
            ' Each entry gets its own Sheet line, and sSingleWorksheetName ends up holding the
            ' last sheet.
            If alExcelFileNamesAndSheets.Count > 0 Then
                For i As Integer = 0 To alExcelFileNamesAndSheets.Count - 1
                    ' An entry without a sheet part makes Pieces(1) throw. The Catch skips the
                    ' rest of that entry and moves on to the next.
                    Try
                        Dim Pieces() As String
                        Pieces = Split(alExcelFileNamesAndSheets(i), cmChar)
                        If i = 0 Or bmOkayToImportMultipleFiles = True Then
                            sRTB2 &= "File:" & smFeed
                            If bmMarketing = False Then
                                sRTB2 &= Pieces(0) & smFeed
                            Else
                                Dim Pieces1() As String
                                Pieces1 = Split(Pieces(0), "\")
                                sRTB2 &= Pieces1(UBound(Pieces1)) & smFeed
                            End If

                        End If
                        sRTB2 &= "     " & "Sheet: " & Pieces(1) & smFeed
                        sSingleWorksheetName = Pieces(1)
                    Catch ex As Exception

                    End Try
                Next
            End If
            sRTB2 &= smFeed


            Dim iStartAtSheetRow As Integer

            ' The copy-row box gives the sheet row of the first pasted row. Non-numeric text falls
            ' back to 1, and the value is added to the loop index so validation messages can cite
            ' sheet rows.
            iStartAtSheetRow = 1
            Try
                iStartAtSheetRow = CInt(TboxCopyRow.Text)
            Catch ex As Exception
                iStartAtSheetRow = 1
            End Try

            Dim ibReDoCountAddItem As Integer = 0
            ' When copying started at sheet row 1, the first pasted row is the header. It is put
            ' into alReDoArray with a "0.00" placeholder in alPass1Interest, so both lists stay
            ' aligned, and the loop below starts at index 1. The header is still passed to the
            ' validator with row number 0; if it passes, almRecords is restarted.
            If Trim(TboxCopyRow.Text) = "1" Then
                If alPastedArray.Count > 1 Then
                    ibReDoCountAddItem = 1
                    iStartAtSheetRow = 1
                    alReDoArray.Add(alPastedArray(0))
                    alPass1Interest.Add("0.00")
                    If pfunIsSamRecordOkayForBonds(0, alPastedArray(0), 0) = True Then
                        bFirstRowPastedOkay = True
                        almRecords = New ArrayList
                    End If
                End If
            End If

            Dim amTest() As String
            Try

                bColumnFisIssueCosts = False
                bColumnFisAcquisitionCosts = False

                ' The header row picks the layout. Field 5 longer than three characters and
                ' starting with "ISS" or "ACQ" (any case) marks issue-cost or acquisition-cost
                ' sheets; for example "Issue Costs" sets bColumnFisIssueCosts. A bare "ISS" has
                ' length 3 and does not match.
                amTest = Split(alPastedArray(0), cmChar)
                If UBound(amTest) > 4 Then
                    If Len(amTest(5)) > 3 Then
                        If UCase(amTest(5).Substring(0, 3)) = "ISS" Then
                            bColumnFisIssueCosts = True
                        ElseIf UCase(amTest(5).Substring(0, 3)) = "ACQ" Then
                            bColumnFisAcquisitionCosts = True
                        End If
                    End If
                End If
                bDoCouponAccruals = False
                ' Coupon accruals need at least 20 fields (UBound 19 or more) and a field 17 whose
                ' first six characters are "COUPON" in any case. Any failure here, such as an
                ' empty paste, leaves the flags False.
                If bmVALREREL53IsActive Then
                    If UBound(amTest) >= 19 Then
                        If Len(amTest(17)) > 5 Then
                            Dim ff18 As String = amTest(17)
                            If UCase(amTest(17).Substring(0, 6)) = "COUPON" Then
                                bDoCouponAccruals = True
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception

            End Try

            ' Starts as a non-empty marker. It is cleared when the header has fewer than 16 fields
            ' or a blank field 15, and that clearing hides the headers of columns 14 and 15 below.
            Dim sWasOIDSheet As String = "InUse"

            bOIDcolumnisIssueCosts = False
            Try
                amTest = Split(alPastedArray(0), cmChar)
                If UBound(amTest) > 14 Then
                    If Len(amTest(15)) > 3 Then
                        ' Field 15 with more than three characters and starting with "COST"
                        ' switches to the layout where the OID columns carry issue costs. Other
                        ' non-blank text keeps the OID layout.
                        If UCase(amTest(15).Substring(0, 4)) = "COST" Then
                            bOIDcolumnisIssueCosts = True
                        End If
                    ElseIf Trim(amTest(15)) = "" Then
                        sWasOIDSheet = ""
                    End If
                Else
                    sWasOIDSheet = ""

                End If
            Catch ex As Exception
            End Try

            bField36GainOnSaleIsActive = True
            iField36GainOnSaleIsActive = 12

            dFileNetInterestYTD = 0
            bField47CashBasisBondWasSoldinaPriorYear = False
            iField47CashBasisBondWasSoldinaPriorYear = 0
            sColumnHeaderError = ""

            ' Sets the headers and field flags for the detected layout. Cost-column sheets blank
            ' columns 12 to 15 and turn off fields 45, 46 and 47. Otherwise fields 45 and 46 are
            ' on, and columns 12 to 15 show either OID headings or issue-cost headings, depending
            ' on bOIDcolumnisIssueCosts.
            Try
                If bColumnFisIssueCosts = True Or bColumnFisAcquisitionCosts = True Then
                    ListView1.Columns(5).Text = "Book Value"
                    ListView1.Columns(12).Text = ""
                    ListView1.Columns(13).Text = ""
                    ListView1.Columns(14).Text = ""
                    ListView1.Columns(15).Text = ""
                    bField47Active = False
                    iField47Column = 0
                    bField45Active = False
                    bField46Active = False
                    iField45Column = 0
                    iField46Column = 0
                Else
                    If bOIDcolumnisIssueCosts = False Then
                        If bmVALREREL72BusinessVersion Then
                            ListView1.Columns(5).Text = "Book Value"
                        Else
                            ListView1.Columns(5).Text = "Cost Basis/BV"
                        End If
                        ListView1.Columns(12).Text = scol12     'Discount or Premium on Sale of Investments
                        ListView1.Columns(13).Text = scol13     'Realized or Check area, 47
                        ' Drops any "(n mos)" suffix from the column 3 header, so the OID heading
                        ' shows only the month part.
                        Dim asPieces As String() = Split(ListView1.Columns(3).Text, "(")
                        ListView1.Columns(14).Text = "OID " & Trim(asPieces(0))     'OID of Coupon Interest Paid or Accrued 
                        ListView1.Columns(15).Text = scol15     'Cost Basis/BV
                        If sWasOIDSheet = "" Then
                            ListView1.Columns(14).Text = ""     'OID of Coupon Interest Paid or Accrued 
                            ListView1.Columns(15).Text = ""     'Cost Basis/BV
                        End If
                    Else
                        ListView1.Columns(5).Text = "Book Value"
                        ListView1.Columns(12).Text = "Begin Cost"      'first purchase cost or after last expired
                        ListView1.Columns(13).Text = "Issue Cost"    'issue cost, only last one if multiple purchases.
                        ListView1.Columns(14).Text = "Cost " & ListView1.Columns(3).Text      'Cost (month-current year ending period)
                        ListView1.Columns(15).Text = "Cost Balance"
                        If sWasOIDSheet = "" Then
                            ListView1.Columns(14).Text = ""     'OID of Coupon Interest Paid or Accrued 
                            ListView1.Columns(15).Text = ""     'Cost Basis/BV
                        End If
                    End If

                    bField47Active = False      'Gain on Sale of Investments   
                    iField47Column = 0
                    bField45Active = True       'Discount or Premium on Sale of Investments
                    bField46Active = True       'Realized
                    iField45Column = 13         'Discount or Premium on Sale of Investments
                    iField46Column = 14         'Realized
                End If

                Dim iBottom As Integer = 50
                Dim sSheetRowOne() As String = Split(alPastedArray(0), cmChar)
                If UBound(sSheetRowOne) < iBottom Then iBottom = UBound(sSheetRowOne)
                bExcelColumnHeaderError = False
                Dim iBottomWas As Integer = UBound(sSheetRowOne)
            Catch ex As Exception
            End Try

            ' When the second-pass period crosses into a new calendar year, field 47 is turned
            ' off. The year is read from characters 6 to 9 of each MDY date.
            If iSecondPeriodMonths > 1 Then
                'now adjust header info about loop back years
                Dim sWasYear As String = sWasDate.Substring(6, 4)
                Dim sNewYear As String = sParAmortizeThruDate.Substring(6, 4)
                If sWasYear <> sNewYear Then
                    bField47Active = False
                    iField47Column = 0
                End If
            End If

            ' A cancel raised before this point skips both the row loop and the recap; the report
            ' then says the process was canceled.
            If bmCancelPbar = False Then

                'OK, go for it.

                If bThisIsSecondPass = True Then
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

                ' Listed rows go through modLVAdd between modLVStart and modLVDone. modLVKill is
                ' called only on cancel. The recap rows later use ModInvokeListViewAddItem.
                modLVStart()
                Dim iReDoCount As Integer
                Dim bKillReDo As Boolean
                bKillReDo = False
                iReDoCount = 0
                ' The Do ... Loop Until iReDoCount > 1 runs exactly once per row. Exit Do works as
                ' "skip to the next row", and bKillReDo turns that into leaving the whole For
                ' loop.
                For Row = ibReDoCountAddItem To alPastedArray.Count - 1
                    iReDoCount = 1
                    Do     ' for ReDo
                        ' Progress and the cancel check run only on every tenth row (rows 9, 19,
                        ' ...), so a cancel takes effect at the next multiple of ten.
                        If (Row + 1) Mod 10 = 0 Then
                            qsubPBar(Row + 1, 0, " ")
                            If bmCancelPbar Then
                                modLVKill()
                                bKillReDo = True
                                Exit Do
                            End If
                        End If
                        ' The error count is saved before validation. The Else branch can then
                        ' tell a row that logged a new error apart from one that was dropped
                        ' quietly.
                        Dim iBaseLineErrorCount As Integer = iAmImportErrorCount
                        Dim bKeepOnGoing As Boolean = pfunIsSamRecordOkayForBonds(Row + iStartAtSheetRow, alPastedArray(Row), Row)
                        If bKeepOnGoing Then                    ' record is good, process
                            ' In demo mode, the first accepted row past ibShortCount stops the
                            ' import and marks the run as having errors.
                            If bShortFile Then
                                If Count + 1 > ibShortCount Then
                                    sRTB2 &= cmRed & "Demo maximum count has been exceeded.  Only " & CStr(ibShortCount) & " records were imported." & smFeed
                                    bKillReDo = True
                                    bThereWereErrors = True
                                    Exit Do
                                End If
                            End If

                            ' Field 6 picks the dGroupTotals row: "D" gives 1, "P" gives 2, and
                            ' anything else, including lowercase codes, gives 3.
                            Dim iGroupRow As Integer = 0
                            Select Case samRecord(6)
                                Case "D"
                                    iGroupRow = 1
                                Case "P"
                                    iGroupRow = 2
                                Case Else
                                    iGroupRow = 3
                            End Select

                            alReDoArray.Add(alPastedArray(Row))
                            ' Pass one records two figures per row joined by smdot: field 25 minus
                            ' field 24, and the OID accumulated before this period. For example,
                            ' field 25 = 1,200.00 and field 24 = 200.00 store "1,000.00" as the
                            ' first part. If that conversion fails, only "0.00" is stored, so pass
                            ' two's Split gives no second part.
                            If bThisIsSecondPass = False Then
                                Try

                                    alPass1Interest.Add(Format(CDec(samRecord(25)) - CDec(samRecord(24)), "#,##0.00") & smdot & Format(dOIDaccumulated - dOIDthisperiod, "#,##0.00"))

                                Catch ex As Exception
                                    alPass1Interest.Add("0.00")
                                End Try

                            Else
                                Dim sWhat As String
                                Dim stToGet() As String
                                Try
                                    ' Pass two reads the entry at the position of the row just
                                    ' appended to alReDoArray, so both lists must be filled in the
                                    ' same order on both passes. Field 24 becomes field 25 minus
                                    ' the stored value; for example, 1,450.00 minus a stored
                                    ' 1,000.00 gives 450.00. Field 55 becomes the OID accumulated
                                    ' since pass one. The last almRecords entry is then repacked
                                    ' so it holds the adjusted values.
                                    sWhat = alPass1Interest(alReDoArray.Count - 1)
                                    stToGet = Split(sWhat, smdot)
                                    Dim d242244 As Double = stToGet(0)
                                    d242244 = samRecord(25) - d242244
                                    samRecord(24) = Format(d242244, "#,##0.00")
                                    d242244 = stToGet(1)
                                    d242244 = dOIDaccumulated - d242244
                                    samRecord(55) = Format(d242244, "#,##0.00")
                                    almRecords(almRecords.Count - 1) = modPack()

                                Catch ex As Exception
                                    Dim s9 As String = ex.ToString

                                End Try
                            End If

                            ' With RB9 checked, rows whose field-3 month is later than the
                            ' through-date are left out. The last alIDindex entry is removed, and
                            ' the excluded counters go up. Group(1) is still incremented, so it
                            ' counts excluded rows as well as listed ones.
                            If RB9.Checked Then
                                If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                                    Try
                                        alIDindex.RemoveAt(alIDindex.Count - 1)
                                        Group(1) += 1
                                        iExcludedRecordsCount += 1
                                        iTotalRecordsExcluded += 1
                                        Exit Do
                                    Catch ex As Exception
                                        Exit Do
                                    End Try

                                End If
                            End If

                            ' this processes good rows .........
                            Try

                                ' The first cell is field 30; when field 59 is non-blank, field 60
                                ' and the formatted field-59 date are appended.
                                Dim sBond_and_A_Or_Acc As String = samRecord(30)
                                If samRecord(59) <> "" Then
                                    sBond_and_A_Or_Acc = sBond_and_A_Or_Acc & " " & samRecord(60)
                                    sBond_and_A_Or_Acc = sBond_and_A_Or_Acc & " " & ShowAnyDate(samRecord(59))
                                End If
                                Item = pfunLVNewWHITEFiller(sBond_and_A_Or_Acc)
                                With Item
                                    .SubItems.Add(samRecord(16))      'para
                                    .SubItems.Add(samRecord(8))       'description

                                    ' Field 24 is shown sign-flipped for premiums when
                                    ' RBPremiumIsMinus is checked. The totals below still add the
                                    ' unflipped field 24.
                                    Dim d241 As Double = samRecord(24)

                                    If samRecord(6) = "P" Then
                                        dGroupRecognitionPremiums += CDbl(samRecord(24))
                                        If RBPremiumIsMinus.Checked Then
                                            If d241 <> 0 Then
                                                d241 = d241 * -1
                                            End If
                                        End If
                                    Else
                                        dGroupRecognitionDiscounts += CDbl(samRecord(24))
                                    End If

                                    .SubItems.Add(modbrackets(d241))      'purchase 
                                    .SubItems.Add(samRecord(26))      'rate
                                    .SubItems.Add(samRecord(29))      'maturity date 

                                    .SubItems.Add(samRecord(42))      '11early maturity date
                                    .SubItems.Add(Format(dMyCouponInterest, "#,##0.00"))       '13Coupon Interest  added by revision 2012.5.18
                                    .SubItems.Add(ShowAnyDate(samRecord(3)))       '12Value As of Date
                                    .SubItems.Add(ShowAnyDate(samRecord(22)))      '13custodian

                                    .SubItems.Add(samRecord(1))       'shares/units
                                    Dim d44totalRealized As Double = samRecord(4)
                                    Dim d45discount As Double = samRecord(5)
                                    sSecCod = samRecord(6)
                                    ' Group index for aint. Unlike iGroupRow it defaults to 3, so
                                    ' group 0 of aint never receives row data.
                                    Dim i1 As Integer = 3       '1=D 2=P 3=Z

                                    Select Case samRecord(6)
                                        Case "D"
                                            i1 = 1
                                        Case "P"
                                            i1 = 2
                                    End Select

                                    ' Field 36 is shown as the disposal amount only when it is
                                    ' non-zero and field 31 is blank or falls in a month from
                                    ' sWasDate through sParAmortizeThruDate. For example, with a
                                    ' three-month period, a field-31 month before the start or
                                    ' after the end clears it.
                                    Dim sDisposal As String = ""
                                    If CDbl(samRecord(36)) <> 0 Then
                                        sDisposal = samRecord(36)
                                        If Trim(sDisposal) <> "" Then
                                            If Trim(samRecord(31)) <> "" Then
                                                If modDateYYMM(samRecord(31)) < modDateYYMM(sWasDate) Then
                                                    sDisposal = ""
                                                ElseIf modDateYYMM(samRecord(31)) > modDateYYMM(sParAmortizeThruDate) Then
                                                    sDisposal = ""
                                                End If
                                            End If

                                        End If
                                    End If

                                    Try

                                        ' Rows with a blank field 30 add nothing to the yield,
                                        ' disposal or weighting totals, but they are still listed
                                        ' and counted below.
                                        If samRecord(30) <> "" Then
                                            Try
                                                Group(11) += CDbl(samRecord(45))                'yield,  changed from 10/3 7/18/2019
                                                dGroupTotals(iGroupRow, 11) += CDbl(samRecord(45))     'yield
                                                If Trim(sDisposal) <> "" Then
                                                    Try
                                                        Group(12) += CDbl(sDisposal)
                                                        dGroupTotals(iGroupRow, 12) += CDbl(sDisposal)
                                                    Catch ex As Exception
                                                    End Try
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            ' The weighting totals take only rows whose field 30
                                            ' does not end in "*" and whose field 42 is positive.
                                            ' That rule means every non-zero extension comes with
                                            ' a positive weight in the same group.
                                            If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
                                                If CDbl(samRecord(42)) > 0 Then
                                                    dGroupTotalExtensions(iGroupRow, 1) += (CDbl(samRecord(42)) * CDbl(samRecord(16)))
                                                    dGroupTotalExtensions(iGroupRow, 2) += (CDbl(samRecord(42)) * CDbl(samRecord(1)))
                                                    dGroupTotalExtensions(iGroupRow, 3) += CDbl(samRecord(42))

                                                    dPortfolioWeight += CDbl(samRecord(42))
                                                    dPortfolioUnitsExt += (CDbl(samRecord(42)) * CDbl(samRecord(1)))
                                                    dPortfolioParaExt += (CDbl(samRecord(42)) * CDbl(samRecord(16)))
                                                    Group(9) += CDbl(samRecord(42))
                                                    Group(10) += (CDbl(samRecord(42)) * CDbl(samRecord(1)))

                                                    Select Case sSecCod         'autofills accumulated totals

                                                        Case "P"
                                                            dPremiumWeight += CDbl(samRecord(42))
                                                            dPremiumUnitsExt += (CDbl(samRecord(42)) * CDbl(samRecord(1)))
                                                            dPremiumParaExt += (CDbl(samRecord(42)) * CDbl(samRecord(16)))
                                                        Case "D"
                                                            dDiscountWeight += CDbl(samRecord(42))
                                                            dDiscountUnitsExt += (CDbl(samRecord(42)) * CDbl(samRecord(1)))
                                                            dDiscountParaExt += (CDbl(samRecord(42)) * CDbl(samRecord(16)))
                                                        Case Else
                                                            dParWeight += CDbl(samRecord(42))
                                                            dParUnitsExt += (CDbl(samRecord(42)) * CDbl(samRecord(1)))
                                                            dParParaExt += (CDbl(samRecord(42)) * CDbl(samRecord(16)))

                                                    End Select

                                                End If
                                            End If

                                        End If
                                    Catch ex As Exception

                                    End Try

                                    .SubItems.Add(sSecCod)

                                    ' In the OID layout, sub-items 12 and 13 carry field 45 (blank
                                    ' when zero) and the disposal amount. In the issue-cost layout
                                    ' they carry the field-53 date and field 54, and a positive
                                    ' field 54 sets bIssueCostsAreGreaterThanZero.
                                    If bOIDcolumnisIssueCosts = False Then
                                        If bField45Active Then
                                            If CDbl(samRecord(45)) = 0 Then
                                                .SubItems.Add("")
                                            Else
                                                .SubItems.Add(samRecord(45))      'premium/discount recognition, not realized cash
                                            End If
                                        Else
                                            .SubItems.Add("")
                                        End If

                                        If bField46Active Then
                                            .SubItems.Add(sDisposal)
                                        Else
                                            .SubItems.Add("")
                                        End If


                                    Else
                                        If Trim(samRecord(53)) <> "" Then
                                            .SubItems.Add(ShowAnyDate(samRecord(53)))      ''52 ''start dt for worksheet fill
                                            .SubItems.Add(samRecord(54))      ''53
                                            If CDbl(samRecord(54)) > 0 Then bIssueCostsAreGreaterThanZero = True

                                        Else
                                            .SubItems.Add("")     ''52
                                            .SubItems.Add("")      ''53
                                        End If

                                    End If

                                    ' The two cost columns are filled only when field 53 is set
                                    ' and the through-month is not before the field-3 month. The
                                    ' amortized amount is field 24 minus field 55 for D rows (for
                                    ' example 500.00 - 320.00 = 180.00), zero and blank for other
                                    ' codes, and dIssueCostBalance in the issue-cost layout.
                                    If samRecord(53) <> "" And modDateYYMM(sParAmortizeThruDate) >= modDateYYMM(samRecord(3)) Then
                                        .SubItems.Add(samRecord(55))      ''54 cost balance
                                        Dim dCostAmortized As Double = samRecord(24) - samRecord(55)

                                        If Not bOIDcolumnisIssueCosts Then
                                            If samRecord(6) = "D" Then
                                                .SubItems.Add(Format(dCostAmortized, "#,##0.00"))      ''53 AmountOfIssueCosts
                                            Else
                                                dCostAmortized = 0
                                                .SubItems.Add("")      ''53 AmountOfIssueCosts
                                            End If
                                        Else
                                            dCostAmortized = dIssueCostBalance
                                            .SubItems.Add(Format(dCostAmortized, "#,##0.00"))      ''53 AmountOfIssueCosts
                                        End If


                                        ' Unlike the other group selects, this one upper-cases
                                        ' field 6, so a lowercase "d" or "p" goes to group 1 or 2
                                        ' here. Field 54 is added to column 12 only in the
                                        ' issue-cost layout.
                                        Select Case UCase(samRecord(6))
                                            Case "D"
                                                If bOIDcolumnisIssueCosts Then dGroupTotals(1, 12) += CDbl(samRecord(54))
                                                dGroupTotals(1, 13) += CDbl(samRecord(55))
                                                dGroupTotals(1, 14) += CDbl(dCostAmortized)
                                                aint(1, 9) += CDbl(samRecord(55))
                                                aint(1, 10) += CDbl(dCostAmortized)
                                            Case "P"
                                                If bOIDcolumnisIssueCosts Then dGroupTotals(2, 12) += CDbl(samRecord(54))
                                                dGroupTotals(2, 13) += CDbl(samRecord(55))
                                                dGroupTotals(2, 14) += CDbl(dCostAmortized)
                                                aint(2, 9) += CDbl(samRecord(55))
                                                aint(2, 10) += CDbl(dCostAmortized)
                                            Case Else
                                                If bOIDcolumnisIssueCosts Then dGroupTotals(3, 12) += CDbl(samRecord(54))
                                                dGroupTotals(3, 13) += CDbl(samRecord(55))
                                                dGroupTotals(3, 14) += CDbl(dCostAmortized)
                                                aint(3, 9) += CDbl(samRecord(55))
                                                aint(3, 10) += CDbl(dCostAmortized)
                                        End Select
                                    Else
                                        .SubItems.Add("")      ''54 cost basis and cost
                                        .SubItems.Add("")      ''53 AmountOfIssueCosts
                                    End If

                                    ' The row is colour-coded by the sign of field 24: code "9"
                                    ' for negative, "3" otherwise.
                                    If CDbl(samRecord(24)) < 0 Then
                                        modLVAdd(ListView1, pfunLVBlue(Item, 3, "9", False))
                                    Else
                                        modLVAdd(ListView1, pfunLVBlue(Item, 3, "3", False))
                                    End If
                                    aint(i1, 0) += 1
                                    Group(1) += 1
                                    dGroupTotals(iGroupRow, 0) += 1

                                    ' Columns 1 to 6 of each accumulator take sub-items 2 to 7
                                    ' converted with CDbl. Column 2 takes raw field 24 instead of
                                    ' sub-item 3, because that cell may be sign-flipped and
                                    ' bracket-formatted. A cell that CDbl cannot read throws to
                                    ' the outer Catch, after the row has already been added and
                                    ' counted.
                                    For iCol As Integer = 1 To 6
                                        If iCol = 2 Then
                                            aint(i1, iCol) += samRecord(24)        'aint(group, column)
                                            Group(iCol + 1) += samRecord(24)       'group(column)
                                            dGroupTotals(iGroupRow, iCol) += samRecord(24)     'dGroupTotals(group, column)
                                        Else : aint(i1, iCol) += CDbl(Item.SubItems(iCol + 1).Text)        'aint(group, column)
                                            Group(iCol + 1) += CDbl(Item.SubItems(iCol + 1).Text)       'group(column)
                                            dGroupTotals(iGroupRow, iCol) += CDbl(Item.SubItems(iCol + 1).Text)     'dGroupTotals(group, column)
                                        End If
                                    Next

                                    ' A field-47 negative is floored to zero before summing. A
                                    ' blank or non-numeric cell is skipped, and its error is
                                    ' swallowed.
                                    If bField45Active = True Then
                                        Try
                                            If Trim(Item.SubItems(12).Text) <> "" Then
                                                Dim d16 As Double = CDbl(Item.SubItems(12).Text)
                                                If bField47Active = True And d16 < 0 Then d16 = 0
                                                aint(i1, 7) += d16
                                            End If

                                        Catch ex As Exception

                                        End Try

                                    End If
                                    If bField46Active = True Then
                                        Try
                                            If Trim(Item.SubItems(13).Text) <> "" Then aint(i1, 8) += CDbl(Item.SubItems(13).Text)
                                        Catch ex As Exception

                                        End Try
                                    End If

                                    ' Count rises only when the row reaches this point, so it
                                    ' counts listed rows and drives both the import cap and the
                                    ' final "Total OK Count".
                                    Count += 1
                                End With

                            Catch ex As Exception
                                Dim SeeError As String = ex.ToString
                            End Try

                        Else
                            ' Only rejections that logged a new error count as errors. Once the
                            ' count passes 99, the import stops and the recap is skipped.
                            If iBaseLineErrorCount < iAmImportErrorCount Then
                                bThereWereErrors = True
                                If iAmImportErrorCount > 99 Then
                                    qsubImportErrorCountExceeded(99)
                                    sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                                    sRTB2 &= "Please fix problem and import again." & smFeed

                                    bKillReDo = True : Exit Do
                                End If
                            End If
                        End If
                        ' Stops the loop once imMaxImport rows are listed. The reaching-the-limit
                        ' message and the error flag appear only when more rows were pasted than
                        ' the cap.
                        If Count >= imMaxImport Then
                            If alPastedArray.Count > imMaxImport Then
                                sRTB2 &= cmRed & "Maximum import count of " & CStr(imMaxImport) & " records has been reached." & smFeed

                                bThereWereErrors = True
                            End If
                            bKillReDo = True : Exit Do
                        End If
                        iReDoCount += 1
                    Loop Until iReDoCount > 1       'do once

                    If bKillReDo = True Then Exit For      ' for reDo
                Next            'for Row = ibReDoCountAddItem to alPastedArray

                modLVDone(ListView1)
            End If       ' to see if string comparison cancelled this process
            '
            '.....report on the Group totals....
            '
            If bmCancelPbar = False Then
                ' The recap runs only when the error count did not pass 99. The count is reported
                ' and reset to zero here, which lets the error block near the end print its
                ' guidance.
                If iAmImportErrorCount <= 99 Then
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= smFeed
                        sRTB2 &= cmRed & "Error rows count: " & CStr(iAmImportErrorCount) & smFeed
                        iAmImportErrorCount = 0
                        sRTB2 &= smFeed
                    End If

                    sRTB2 &= "Recap:" & smFeed
                    Dim i As Integer
                    Dim Member As String

                    dGroupRecognitionDiscounts = 0
                    dGroupRecognitionPremiums = 0

                    ' One total row per group that has listed rows. Group 0 ("None") is never
                    ' shown, because the row loop only fills groups 1 to 3.
                    For i = 0 To 3

                        Member = "None"
                        sSecCod = "N"
                        Select Case i
                            Case 1
                                Member = "Total Discounts"
                                ' The codes for discount and premium come from sPD, so the
                                ' weighted-rate Select below takes the "D" or "P" branch only when
                                ' sPD supplies those letters at these positions.
                                sSecCod = sPD.Substring(1, 1)       'calculated code
                                dGroupRecognitionDiscounts = aint(1, 2)
                            Case 2
                                Member = "Total Premiums"
                                sSecCod = sPD.Substring(0, 1)       'calculated code
                                dGroupRecognitionPremiums = aint(2, 2)
                            Case 3
                                sSecCod = "Z"
                                Member = "Total at Par"
                        End Select

                        If aint(i, 0) > 0 Then
                            Dim sWeighted As String = ""
                            Dim sWeighted1 As String = ""
                            Dim sWeighted2 As String = ""
                            ' The group's field-24 total, negated for premiums when
                            ' RBPremiumIsMinus is checked.
                            Dim s91 As Double = aint(i, 2)

                            Select Case sSecCod
                                Case "P"
                                    If RBPremiumIsMinus.Checked Then
                                        If s91 <> 0 Then s91 = s91 * -1
                                    End If
                                    ' Each weighted rate is Ext divided by Weight, shown to five
                                    ' decimals. For example, weights of 1,000 and 3,000 with
                                    ' field-16 values of 4 and 2 give (4,000 + 6,000) / 4,000 =
                                    ' 2.50000. The divisor is positive whenever this runs, because
                                    ' only rows with a positive weight add to an extension.
                                    If dPremiumUnitsExt <> 0 Then
                                        Try
                                            sWeighted = Format((dPremiumUnitsExt / dPremiumWeight), "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                    If dPremiumParaExt <> 0 Then
                                        Try
                                            sWeighted2 = Format((dPremiumParaExt / dPremiumWeight), "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                Case "D"
                                    If dDiscountUnitsExt <> 0 Then
                                        Try
                                            sWeighted = Format((dDiscountUnitsExt / dDiscountWeight), "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                    If dDiscountParaExt <> 0 Then
                                        Try
                                            sWeighted2 = Format((dDiscountParaExt / dDiscountWeight), "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                Case "Z"
                                    If dParUnitsExt <> 0 Then
                                        Try
                                            sWeighted = Format((dParUnitsExt / dParWeight), "#0.00000")
                                        Catch
                                        End Try
                                    End If
                                    If dParParaExt <> 0 Then
                                        Try
                                            sWeighted2 = Format((dParParaExt / dParWeight), "#0.00000")
                                        Catch
                                        End Try
                                    End If
                            End Select

                            ' Member
                            Member &= "   Count: " & Format(aint(i, 0), "#0")
                            Dim sMemberOnly As String = Member
                            ' sMemberOnly keeps the label without the weighted note for the text
                            ' report.
                            If sWeighted2 <> "" Or sWeighted <> "" Then Member &= "   Rates are $Weighted"
                            Item = pfunLVNewWHITEFiller(Member)
                            ' Coloured styling applies to groups 1 to 3. The plain add path would
                            ' serve only group 0, which never gets here.
                            If i = 1 Or i = 2 Or i = 3 Then Item.BackColor = ModColorST2
                            With Item
                                .SubItems.Add(sWeighted2)       'sWeighted
                                .SubItems.Add(Format(aint(i, 1), "#,##0.00"))

                                .SubItems.Add(modbrackets(s91))
                                .SubItems.Add(Format(aint(i, 3), "#,##0.00"))
                                .SubItems.Add(Format(aint(i, 4), "#,##0.00"))
                                .SubItems.Add(Format(aint(i, 5), "#,##0.00"))       '^^Total Balance

                                .SubItems.Add(Format(aint(i, 6), "#,##0.00"))
                                .SubItems.Add(" ")     ' 11 sweighted 2  added by revision 2012.5.18
                                .SubItems.Add(" ")     ' 12 sweighted 1 (on intereim insert nothing)      ' 13 Coupon Interest      ' 12 Value As Of Date'13-custodian
                                .SubItems.Add(sWeighted)      ''11sweighted3


                                .SubItems.Add(sSecCod)
                                If bField45Active Then
                                    .SubItems.Add(Format(aint(i, 7), "#,##0.00"))
                                Else
                                    .SubItems.Add("")
                                End If

                                If bField46Active Then
                                    .SubItems.Add(Format(aint(i, 8), "#,##0.00"))
                                Else
                                    .SubItems.Add("")
                                End If

                                If aint(i, 9) <> 0 Then
                                    .SubItems.Add(Format(aint(i, 9), "#,##0.00"))
                                Else : .SubItems.Add("")
                                End If
                                If aint(i, 10) <> 0 Then
                                    .SubItems.Add(Format(aint(i, 10), "#,##0.00"))
                                Else : .SubItems.Add("")
                                End If

                            End With
                            If i = 1 Or i = 2 Or i = 3 Then
                                If aint(i, 2) < 0 Then
                                    ModInvokeListViewAddItem(ListView1, pfunLVBlue(Item, 3, "9", False))
                                Else
                                    ModInvokeListViewAddItem(ListView1, pfunLVBlue(Item, 3, "3", False))
                                End If
                            Else
                                ModInvokeListViewAddItem(ListView1, Item)
                            End If
                            ' Each total line is appended to sScheduleTotalLines: lines are
                            ' separated by smdot, cells by cmChar, and iAmScheduleTotalLines
                            ' counts the lines.
                            If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                            sScheduleTotalLines &= Item.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            Dim iq As Integer
                            Dim iTo As Integer = Item.SubItems.Count - 1
                            For iq = 1 To iTo
                                sScheduleTotalLines &= cmChar & Item.SubItems(iq).Text
                            Next
                            ' Discount and premium groups report their count, the column 3 period
                            ' recognition and the principal. The par group reports only its count
                            ' and principal.
                            If i = 1 Or i = 2 Then        'discount 
                                sRTB2 &= sMemberOnly & " for " & Item.SubItems(2).Text & smFeed
                                sRTB2 &= ListView1.Columns(3).Text & " recognition: " & Item.SubItems(3).Text & smFeed
                                sRTB2 &= sPrincipal & ": " & Item.SubItems(6).Text & smFeed
                            Else
                                sRTB2 &= sMemberOnly & smFeed     'total at par
                                sRTB2 &= sPrincipal & ": " & Item.SubItems(6).Text & smFeed
                            End If

                            sRTB2 &= "-------------------" & smFeed
                        End If
                    Next

                    ' uu counts groups with rows. The portfolio row is built when at least one
                    ' group has rows, but it is added to the list only when more than one does,
                    ' since a single group's row already equals the portfolio.
                    Dim uu As Integer = 0
                    For i = 0 To 3
                        If aint(i, 0) > 0 Then uu += 1
                    Next
                    If uu >= 1 Then
                        Try

                            Member = "Portfolio   Count: " & Format(aint(0, 0) + aint(1, 0) + aint(2, 0) + aint(3, 0), "#0") & "    Rates are $Weighted"
                            Dim s77 As Boolean = RBPremiumIsMinus.Checked
                            Dim sWeighted As String = ""
                            Dim sWeighted1 As String = ""
                            Dim sWeighted2 As String = ""
                            Try
                                ' Portfolio rates use all weighted rows across groups; both the
                                ' extension and the weight must be non-zero.
                                If dPortfolioUnitsExt <> 0 And dPortfolioWeight <> 0 Then
                                    sWeighted = Format((dPortfolioUnitsExt / dPortfolioWeight), "#0.00000")
                                Else
                                    sWeighted = ""
                                    sWeighted1 = ""
                                End If
                                sWeighted2 = ""
                                If dPortfolioParaExt <> 0 And dPortfolioWeight <> 0 Then
                                    sWeighted2 = Format((dPortfolioParaExt / dPortfolioWeight), "#0.00000")
                                Else
                                    sWeighted2 = ""
                                    sWeighted1 = ""
                                End If
                            Catch ex As Exception
                                sWeighted = ""
                                sWeighted1 = ""
                                sWeighted2 = ""
                            End Try

                            Item = pfunLVNewWHITEFiller(Member)
                            Item.BackColor = ModColorST2
                            ' Member
                            With Item
                                .SubItems.Add(sWeighted2)       'sWeighted
                                .SubItems.Add(Format(aint(0, 1) + aint(1, 1) + aint(2, 1) + aint(3, 1), "#,##0.00"))

                                Dim dPrincipalTotal As Double
                                ' Premiums are subtracted from the sum of the other groups'
                                ' field-24 totals. For example, discounts of 300.00 and premiums
                                ' of 120.00 with no par total give 180.00.
                                dPrincipalTotal = ((aint(0, 2) + aint(1, 2)) - aint(2, 2)) + aint(3, 2)
                                Dim sAltForNonMarket As Boolean = RBPremiumIsMinus.Checked

                                .SubItems.Add(modbrackets(dPrincipalTotal))
                                .SubItems.Add(Format(aint(0, 3) + aint(1, 3) + aint(2, 3) + aint(3, 3), "#,##0.00"))        '5disc/prem 
                                .SubItems.Add(Format(aint(0, 4) + aint(1, 4) + aint(2, 4) + aint(3, 4), "#,##0.00"))        '^^discount accumulated
                                .SubItems.Add(Format(aint(0, 5) + aint(1, 5) + aint(2, 5) + aint(3, 5), "#,##0.00"))       '^^Total Balance

                                .SubItems.Add(Format(aint(0, 6) + aint(1, 6) + aint(2, 6) + aint(3, 6), "#,##0.00"))        '6
                                .SubItems.Add(" ")
                                .SubItems.Add(sWeighted1)
                                .SubItems.Add(sWeighted)      'T
                                '^^'run only on final value(T by itself, dollar amounts sum fine on pass one or two)
                                .SubItems.Add("T")
                                If bField45Active Then
                                    .SubItems.Add(Format(aint(0, 7) + aint(1, 7) + aint(2, 7) + aint(3, 7), "#,##0.00"))
                                Else
                                    .SubItems.Add("")
                                End If
                                If bField46Active Then
                                    .SubItems.Add(Format(aint(0, 8) + aint(1, 8) + aint(2, 8) + aint(3, 8), "#,##0.00"))
                                Else
                                    .SubItems.Add("")
                                End If
                                ' Column 9 (field-55 totals) is shown when field 47 is active, or
                                ' otherwise only when its sum is non-zero. Column 10 follows the
                                ' same rule with bmCostBasisAccounting.
                                If bField47Active Then
                                    .SubItems.Add(Format(aint(0, 9) + aint(1, 9) + aint(2, 9) + aint(3, 9), "#,##0.00"))
                                Else
                                    If (aint(0, 9) + aint(1, 9) + aint(2, 9) + aint(3, 9)) <> 0 Then
                                        .SubItems.Add(Format(aint(0, 9) + aint(1, 9) + aint(2, 9) + aint(3, 9), "#,##0.00"))
                                    Else
                                        .SubItems.Add("")
                                    End If
                                End If
                                If bmCostBasisAccounting Then
                                    .SubItems.Add(Format(aint(0, 10) + aint(1, 10) + aint(2, 10) + aint(3, 10), "#,##0.00"))
                                Else
                                    If (aint(0, 10) + aint(1, 10) + aint(2, 10) + aint(3, 10)) <> 0 Then
                                        .SubItems.Add(Format(aint(0, 10) + aint(1, 10) + aint(2, 10) + aint(3, 10), "#,##0.00"))
                                    Else
                                        .SubItems.Add("")
                                    End If
                                End If
                            End With
                            Dim j As Integer = 0
                            If uu > 1 Then
                                ModInvokeListViewAddItem(ListView1, pfunLVBlue(Item, 3, "3", False))
                                If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                sScheduleTotalLines &= Item.SubItems(0).Text
                                iAmScheduleTotalLines += 1

                                Dim iTo As Integer = Item.SubItems.Count - 1
                                For j = 1 To iTo
                                    sScheduleTotalLines &= cmChar & Item.SubItems(j).Text
                                Next
                            End If

                            Dim dSum As Double
                            Dim dDiscounts As Double
                            Dim dPremiums As Double
                            Dim dRecognizedSum As Double
                            Dim iCount As Integer

                            ' Inputs for the six-line recap: discounts and premiums are the
                            ' field-24 group totals, dSumOfFortyEight sums column 6 (coupon
                            ' interest), and the recognized sum uses column 8, or column 9 in the
                            ' issue-cost layout.
                            dDiscounts = aint(1, 2)
                            dPremiums = aint(2, 2)
                            dSumOfFortyEight = aint(1, 6) + aint(2, 6) + aint(3, 6)
                            dRecognizedSum = aint(1, 8) + aint(2, 8) + aint(3, 8)
                            If bOIDcolumnisIssueCosts Then
                                dRecognizedSum = aint(1, 9) + aint(2, 9) + aint(3, 9)
                            End If

                            iCount = 0
                            Dim iLine As Integer
                            Dim bCostBasisAccounting As Boolean
                            bCostBasisAccounting = bmCostBasisAccounting

                            ' The column 2 header is renamed for issue-cost or acquisition-cost
                            ' sheets; the acquisition check runs last and wins if both apply.
                            If bDoingIssueCosts Then
                                ListView1.Columns(2).Text = "Cost/Discount"
                            ElseIf bColumnFisIssueCosts Then
                                ListView1.Columns(2).Text = "Cost/Discount"
                            End If
                            If bColumnFisAcquisitionCosts Then
                                ListView1.Columns(2).Text = "Cost/Premium"
                            End If


                            For iLine = 1 To 6
                                Dim s51 As String = ""
                                Dim s2nd As String = ""
                                Dim sRedLabel As String = ""
                                Dim sDetail As String = ""

                                Select Case iLine
                                    Case 1
                                        s51 = "Recap"
                                        If bmCostBasisAccounting Then
                                            s51 = "NET recap"
                                        End If
                                        s51 &= " for " & ListView1.Columns(3).Text
                                        s2nd = ""

                                    Case 2
                                        If bField46Active And Not bOIDcolumnisIssueCosts Then
                                            s51 = "Earned (calculated) "
                                        Else
                                            s51 = "Calculated "
                                        End If
                                        s51 &= "coupon Interest"
                                        s2nd = Format(dSumOfFortyEight, "#,##0.00")
                                    Case 3
                                        If bField46Active Then
                                            s51 = "Plus "
                                        End If
                                        s51 &= "Discount recognition"
                                        s2nd = Format(dDiscounts, "#,##0.00")
                                        If bDoingIssueCosts Then
                                            s51 = "Discount (Issue Cost) amortization"
                                        ElseIf bColumnFisIssueCosts Then
                                            s51 = "Discount (Issue Cost) amortization"
                                        End If
                                        If bColumnFisAcquisitionCosts Then
                                            If dDiscounts = 0 Then s51 = "skip" : s2nd = ""
                                        End If

                                    Case 4
                                        If bField46Active Then
                                            s51 = "Minus "
                                        End If
                                        s51 &= "Premium recognition"
                                        If bColumnFisAcquisitionCosts Then s51 = "Premium (Acquisition Cost) amortization"

                                        ' The premium line shows the premium total negated and
                                        ' bracket-formatted. The sRedLabel and sDetail assignments
                                        ' leave both empty.
                                        s2nd = modbrackets(dPremiums * -1)
                                        If RBPremiumIsMinus.Checked = False Then
                                            If bOIDcolumnisIssueCosts = False Then
                                                If bmMarketing = False Then
                                                    sRedLabel = ""
                                                    sDetail = ""
                                                End If
                                            End If
                                        End If
                                        If bDoingIssueCosts Then
                                            If dPremiums = 0 Then s51 = "skip" : s2nd = ""
                                        ElseIf bColumnFisIssueCosts Then
                                            If dPremiums = 0 Then s51 = "skip" : s2nd = ""
                                        End If


                                    Case 5
                                        If bField46Active Then
                                            If Not bOIDcolumnisIssueCosts Then
                                                s51 = "Plus Net Sales"
                                                s2nd = Format(dRecognizedSum, "#,##0.00")
                                            Else
                                                s51 = "Plus Issue Costs"
                                                s2nd = Format(dRecognizedSum, "#,##0.00")
                                            End If
                                        Else : s51 = "skip"
                                        End If
                                    Case 6
                                        s51 = "NET for Period"
                                        ' The net equals coupon interest plus discounts minus
                                        ' premiums plus the recognized sum. For example, 1,000.00
                                        ' + 200.00 - 50.00 + 30.00 = 1,180.00. For cost-column
                                        ' sheets with no offsetting premiums or discounts, the
                                        ' line is relabelled "Total for Period".
                                        dSum = dSumOfFortyEight + (dDiscounts) - dPremiums + dRecognizedSum      'add discount and premium to sum
                                        s2nd = modbrackets(dSum)
                                        If bDoingIssueCosts Then
                                            If dPremiums = 0 Then
                                                s51 = "Total for Period"
                                            End If
                                        ElseIf bColumnFisIssueCosts Then
                                            If dPremiums = 0 Then
                                                s51 = "Total for Period"
                                            End If
                                        End If

                                        If bColumnFisAcquisitionCosts Then
                                            If dDiscounts = 0 Then
                                                s51 = "Total for Period"
                                            End If
                                        End If
                                End Select
                                ' Recap lines set per-cell colours, which needs
                                ' UseItemStyleForSubItems = False. The first four cells are
                                ' shaded, and the rest are padded with blanks to keep the column
                                ' count.
                                If s51 <> "skip" Then
                                    Item = pfunLVNewWHITEFiller(s51)
                                    Item.UseItemStyleForSubItems = False
                                    With Item
                                        .SubItems.Add("")       'sWeighted

                                        .SubItems.Add("")

                                        .SubItems.Add(s2nd)       '^^Total Balance

                                        If s51 <> "" Then
                                            .SubItems(0).BackColor = ModColorST3
                                            .SubItems(1).BackColor = ModColorST3
                                            .SubItems(2).BackColor = ModColorST3
                                            .SubItems(3).BackColor = ModColorST3
                                        End If
                                        .SubItems.Add(sRedLabel)
                                        .SubItems.Add(sDetail)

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
                                    ModInvokeListViewAddItem(ListView1, Item)
                                    If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                    sScheduleTotalLines &= Item.SubItems(0).Text
                                    iAmScheduleTotalLines += 1
                                    Dim iTo As Integer = Item.SubItems.Count - 1
                                    For j = 1 To iTo
                                        sScheduleTotalLines &= cmChar & Item.SubItems(j).Text
                                    Next
                                End If
                            Next

                            If bmMarketing = False Then
                                ' Shows the group-2 column 3 total minus the group-1 column 3
                                ' total, then that difference plus the portfolio column 5 sum. For
                                ' example, 80.00 - 50.00 = 30.00, and with a column 5 sum of
                                ' 10,000.00 the second figure is 10,030.00.
                                Item = pfunLVNewWHITEFiller("Premium Balance - Discount Balance")
                                Item.UseItemStyleForSubItems = False
                                With Item
                                    .SubItems.Add("")       'sWeighted

                                    .SubItems.Add("")

                                    .SubItems.Add("")       '^^Total Balance

                                    Dim sr4 As Double = aint(2, 3) - aint(1, 3)

                                    .SubItems.Add(modbrackets(sr4))       '^^Total Balance
                                    .SubItems.Add("plus Par =")       '^^Total Balance
                                    .SubItems.Add(Format(sr4 + (aint(0, 5) + aint(1, 5) + aint(2, 5) + aint(3, 5)), "#,##0.00"))       '^^Total Balance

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
                                ModInvokeListViewAddItem(ListView1, Item)
                                If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                sScheduleTotalLines &= Item.SubItems(0).Text
                                iAmScheduleTotalLines += 1
                                Dim iTo As Integer = Item.SubItems.Count - 1
                                For j = 1 To iTo
                                    sScheduleTotalLines &= cmChar & Item.SubItems(j).Text
                                Next
                            End If


                        Catch
                        End Try
                    End If


                    ' The principal in the report is the column 5 sum over all four groups.
                    If Count > 0 Then
                        For i = 0 To 3
                            dTotalPrincipal += aint(i, 5)
                        Next

                        sRTB2 &= "Total OK Count: " & CStr(Count) & smFeed
                        sRTB2 &= sPrincipal & ": " & Format(dTotalPrincipal, "#,##0.00") & smFeed

                        If dPortfolioWeight > 0 Then
                            Try
                            Catch ex As Exception

                            End Try
                        End If

                        ' The note is added whenever matured or early-matured counts are positive.
                        If iMatured > 0 Or iMaturedEarly > 0 Then sRTB2 &= "Matured and paid off records are not included in any $Weighted rate calculations." & smFeed
                        If iSecondPeriodMonths > 1 Then sRTB2 &= "Balances are " & Chr(34) & "as of" & Chr(34) & " ending month." & smFeed

                        sRTB2 &= smFeed & "Double click any bond to view a premium, discount schedule." & smFeed
                        If bField47CashBasisBondWasSoldinaPriorYear Then
                            sRTB2 &= smFeed & "Note: " & CStr(iField47CashBasisBondWasSoldinaPriorYear) & modfunPlural(iField47CashBasisBondWasSoldinaPriorYear, " bond was sold", " bonds were sold") & " prior to January 1st of the Calendar date year.  Any calculated NetSale has been set to zero (any worksheet CashInterest and PurchasedInterest has been included)." & smFeed
                        End If

                        ' Cost-basis checks read the month number from the first two characters of
                        ' smDate. A non-January month with a period under two months gets a
                        ' single-month warning. Otherwise, when no header error was found, the
                        ' month number must equal iSecondPeriodMonths, or the report warns about
                        ' the CashInterest period.
                        If bmCostBasisAccounting Then
                            If iSecondPeriodMonths < 2 Then
                                If CInt(smDate.Substring(0, 2)) <> 1 Then
                                    sRTB2 &= smFeed & cmBold & cmRed & "Calculations and display cover a single month only." & smFeed
                                End If
                            End If

                            Dim sCellWas As String
                            sCellWas = smDate.Substring(0, 2)
                            If CInt(sCellWas.Substring(0, 2)) = 1 And iSecondPeriodMonths < 2 Then

                            Else
                                If sColumnHeaderError = "" Then
                                    If Not bmMarketing Then
                                        If CInt(sCellWas.Substring(0, 2)) <> iSecondPeriodMonths Then
                                            sRTB2 &= cmRed & "In order for worksheet CashInterest" & sWasDate.Substring(6, 4) & " of " & Format(dFileNetInterestYTD, "#,##0.00") & " to coincide with premium and discount recognition, the Calendar date and Months to Calculate must match the same period through which CashInterest has been entered (such as selecting from the QuickDates dropdown)." & smFeed
                                        End If

                                    End If
                                End If
                            End If

                            ' Repeats the year-crossing test from the header setup, now as a
                            ' report warning.
                            If iSecondPeriodMonths > 1 Then
                                Dim sWasYear As String = sWasDate.Substring(6, 4)
                                Dim sNewYear As String = sParAmortizeThruDate.Substring(6, 4)
                                If sWasYear <> sNewYear Then
                                    sRTB2 &= smFeed & cmBold & cmRed & "Warning:  Calculation period spans into next year." & smFeed
                                    sRTB2 &= "Any PurchasedInterest and CashInterest have been set to zero." & smFeed

                                End If
                            End If

                            Dim Warning As String = cmBold & cmRed & "Warning:  NetCashBasis column may not accurately reflect the selected period.  Bond premium and discount schedules may be misleading"

                            ' Header errors collected during validation are listed with guidance
                            ' on matching the Calendar date year to the worksheet.
                            If sColumnHeaderError <> "" Then
                                sRTB2 &= smFeed & Warning & " due to:" & smFeed & sColumnHeaderError
                                sRTB2 &= cmRed & "If this is your only worksheet, please select a Calendar date year corresponding with worksheet column YYYY row 1 headers." & smFeed
                                sRTB2 &= cmRed & "If you have multiple worksheets, please import a worksheet corresponding with the selected Calendar date year." & smFeed
                                sRTB2 &= smFeed

                            End If

                        End If
                        ' Because the error count was reset earlier, this block prints whenever
                        ' any error occurred during the run.
                        If bThereWereErrors And iAmImportErrorCount = 0 Then
                            sRTB2 &= cmBold & cmRed & "Errors:" & smFeed
                            sRTB2 &= cmBold & cmRed & "Please scroll up and review error(s)." & smFeed
                            sRTB2 &= cmBold & cmRed & "     Bonds with an error were excluded from the listing.  The file must be imported again to included these bonds in any calculations." & smFeed
                        End If

                        ' An error row is appended to the list and to sScheduleTotalLines. In
                        ' multi-month runs it sets bmCancelPbar instead of showing a message box.
                        If bThereWereErrors Then
                            Item = pfunLVNewWHITEFiller("Error(s):  All bonds not accounted for")
                            With Item
                                .SubItems.Add(" ")      'shares/units 0
                                .SubItems.Add(" ")      'para '^^"discount accumulated" 1
                                .SubItems.Add(" ")      'param '^^"discount change" 2
                                .SubItems.Add(" ")      'purchase '^^"loss" 3
                                .SubItems.Add(" ")      'purchase '^^ change" 4
                                .SubItems.Add(" ")      'rate '^^book value 5
                                .SubItems.Add(" ")      'maturity date '^^Total Balance 6
                                .SubItems.Add(" ")      '10yield
                                .SubItems.Add(" ")      '11early maturity date
                                .SubItems.Add(" ")      '12 coupon interest/income
                                .SubItems.Add(" ")      ''13blank
                                .SubItems.Add("")      'discounts 14
                                .SubItems.Add("")      'discounts 14
                                .SubItems.Add("")      'discounts 14
                                .SubItems.Add("")      'discounts 14
                                Item.UseItemStyleForSubItems = False
                                Item.SubItems(0).BackColor = FColors.LblError.BackColor
                                ModInvokeListViewAddItem(ListView1, Item)
                                If sScheduleTotalLines <> "" Then sScheduleTotalLines &= smdot
                                sScheduleTotalLines &= Item.SubItems(0).Text
                                iAmScheduleTotalLines += 1
                                For iq As Integer = 1 To Item.SubItems.Count - 1
                                    sScheduleTotalLines &= cmChar & Item.SubItems(iq).Text
                                Next
                                If iWasNumberOfCalendarMonthsToCalculate > 1 Then
                                    bmCancelPbar = True
                                Else
                                    Dim sMessage As String
                                    sMessage = "One or more errors." & smFeed
                                    sMessage &= "All bonds not accounted for." & smFeed
                                    sMessage &= "    Please review message that will appear in the upper left white box." & smFeed
                                    qsubOK(sMessage, "Errors detected")

                                End If

                            End With
                        Else
                            ' The hint row counts toward iAmScheduleTotalLines, but its text is
                            ' not added to sScheduleTotalLines.
                            If bmMarketing = False And Not bmNoBondReports Then
                                Item = pfunLVNewWHITEFiller("For a complete analysis, run the Reconciliation Report")
                                With Item
                                    .SubItems.Add(" ")      'shares/units 0
                                    .SubItems.Add(" ")      'para '^^"discount accumulated" 1
                                    .SubItems.Add(" ")      'param '^^"discount change" 2
                                    .SubItems.Add(" ")      'purchase '^^"loss" 3
                                    .SubItems.Add(" ")      'purchase '^^ change" 4
                                    .SubItems.Add(" ")      'rate '^^book value 5
                                    .SubItems.Add(" ")      'maturity date '^^Total Balance 6
                                    .SubItems.Add(" ")      '10yield
                                    .SubItems.Add(" ")      '11early maturity date
                                    .SubItems.Add(" ")      '12 coupon interest/income
                                    .SubItems.Add(" ")      ''13blank
                                    .SubItems.Add("")      'discounts 14
                                    .SubItems.Add("")      'discounts 14
                                    .SubItems.Add("")      'discounts 14
                                    .SubItems.Add("")      'discounts 14
                                    Item.UseItemStyleForSubItems = False
                                    ModInvokeListViewAddItem(ListView1, Item)
                                    iAmScheduleTotalLines += 1
                                End With
                            End If
                        End If
                        Label1.Visible = True
                        If bmMarketing = False Then
                            Label1.BringToFront()
                            Label1.Refresh()
                        End If


                    Else : sRTB2 &= "No bond records detected." & smFeed
                    End If

                    ' bErrorWithImport is only ever set here, never cleared.
                    If bThereWereErrors Then bErrorWithImport = True

                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= cmRed & "Error rows count: " & CStr(iAmImportErrorCount) & smFeed
                    End If


                    If bmVALREREL53IsActive Then
                    End If

                End If

            Else
                sRTB2 &= "Process was canceled." & smFeed
            End If              'bCancel check type 2

        Else : sRTB2 &= "No records were imported." & smFeed      'rows.count =0
        End If          'end of imported rows check
        If bmMarketing = False Then
        End If



        ' The report text goes to RTB2. sCalcDate is then restored, so a second pass's moved date
        ' does not outlive this call. The progress bar gets a value past the row count, and the
        ' list update started at the top ends.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
        sCalcDate = sKeepValuationDate
        qsubPBar(alPastedArray.Count + 1, 0, " ")
        ModInvokeListViewEndUpdate(ListView1)
    End Sub
End Class
