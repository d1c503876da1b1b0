' Builds the bond listing in ListView1 from pasted worksheet rows and writes a text report for
' RTB2. Each row in alPastedArray is passed to pfunIsSamRecordOkayForBonds; accepted rows are read
' back from samRecord, shown as one line item and added into running totals. Those totals are kept
' per group: discount ("D"), premium ("P") and everything else (par). After the row loop it adds
' one total line per group and a portfolio line with par-weighted averages. It also records those
' total lines in sScheduleTotalLines and composes the report in sRTB2. Form state such as
' bThisIsSecondPass, iSecondPeriodMonths and the flags reset at the start decides the period and
' the column layout. The ListView update bracket opened at the start is closed on every path at
' the end.
Imports System.Math
Partial Public Class FormVALREREL500RetroLoans
    Inherits MasterForm

    ''' <summary>
    ''' Runs one full import pass over alPastedArray and works only through form-level state. It
    ''' reads samRecord after each accepted row and writes its results into ListView1, the
    ''' Group/dGroupTotals/dGroupTotalExtensions arrays, sScheduleTotalLines, iAmScheduleTotalLines
    ''' and sRTB2. It changes sCalcDate while it runs and restores it before returning. On a second
    ''' pass it first moves the calculation date to the end of a multi-month period.
    ''' </summary>
    Private Sub psubFillListViewForBonds()
        ' Filled only near the end by adding up the par column (dTemp column 5) of every group,
        ' for the principal line shown after "Total OK Count".
        Dim dPayOffAndTotalParCCC1487 As Double
        bDoCouponAccruals = False
        ' Outside the bmVALREREL72BusinessVersion build, field-name slots 9 and 10 are relabelled
        ' to column U account names, and each short name is simply a copy of the long one.
        If Not bmVALREREL72BusinessVersion Then
            saFName(9) = "Spreadsheet column U, Account 1"
            saShortFName(9) = saFName(9)
            saFName(10) = "Spreadsheet column U, Account 2"
            saShortFName(10) = saFName(10)
        End If
        bIssueCostsAreGreaterThanZero = False
        ibShortCountOkayToImport = 0
        ' Every control change in this method goes through the ModInvokeDelegates helpers rather
        ' than setting the control directly, and this one turns on the wait cursor for the whole
        ' pass.
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() Me.Cursor = Cursors.WaitCursor)
        iExcludedRecordsCount = 0
        iTotalRecordsExcluded = 0
        bColumnFisIssueCosts = False
        ' Group is sized 0..14 and dGroupTotals 0..3 by 0..14. The first index of dGroupTotals and
        ' dGroupTotalExtensions is the group number 1..3 chosen per row below, so index 0 of that
        ' dimension is never written here.
        ReDim Group(14)
        ReDim dGroupTotals(3, 14)
        ReDim dGroupTotalExtensions(3, 3)
        ' Paired with ModInvokeListViewEndUpdate on the last line, which every path reaches, so
        ' the list does not repaint while hundreds of rows are added.
        ModInvokeListViewBeginUpdate(ListView1)
        Dim sUSCdoc As String = smUSCchoice
        bThereWereErrors = False
        Dim x As Integer = 0
        ' Starts the progress bar with -1 and the pasted row count as the range; the row loop
        ' advances it, and the last line pushes it one past the count.
        qsubPBar(-1, alPastedArray.Count, "Processing " & alPastedArray.Count & " rows ....")

        ' Graph data from any earlier pass is discarded, and the report text, total-line string
        ' and total-line counter start empty, because everything below appends to them.
        alGraph = New ArrayList() 'clearing
        sRTB2 = ""
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0
        Dim lvi As ListViewItem
        Dim str As String
        Dim timer1 As Double
        ' Per-group accumulator, first index 1 discount, 2 premium, 3 par; index 0 is never
        ' written, so its count stays zero. Column 0 holds the row count, and columns 1-6 hold
        ' ListView columns 2-7 (units, recognition, samRecord 26, samRecord 29, par, coupon
        ' interest). Column 7 holds field-45 amounts, column 8 the strG7 amounts, column 9
        ' samRecord(55) and column 10 the dAmor8tmp values.
        Dim dTemp(3, 10) As Double
        Dim alTemp As New ArrayList
        bUseYield = False
        ' Yield mode is switched on only for the "12" choice of smUSCchoice; every other value
        ' leaves bUseYield False.
        If ModDocVALREREL.smUSCchoice = "12" Then bUseYield = True
        Dim i4susc As Integer = 0
        ' Snapshot of the error counter taken before each row is checked, so a rejected row can be
        ' told apart from one that raised a new error.
        Dim iAmImportGood As Integer = 0
        iAmImportErrorCount = 0
        ' First holds the incoming sCalcDate. When rows exist it is overwritten with the picker
        ' date below, so the restore at the end returns sCalcDate to the period start rather than
        ' to a second-pass end date.
        Dim sBivStartDate = sCalcDate
        ' Par totals and par-weighted sums for the whole portfolio and for each group; only rows
        ' with positive par and a description not ending in "*" add to them, and they produce the
        ' weighted averages in the total lines.
        Dim dTotPayOff As Double = 0
        Dim dTotDiscountC1 As Double = 0
        Dim dTotPremiumC1 As Double = 0
        Dim dPayOffAndAllAtParC1 As Double = 0
        Dim dTotDiscountCost As Double = 0
        Dim dTotPremiumCost As Double = 0
        Dim dPayOffAndAllAtParCosts As Double = 0
        Dim dPayOffTimesC1 As Double = 0
        Dim dPayOffTimesCost As Double = 0
        Dim dTotDiscountPayOff As Double = 0
        Dim dTotPremiumPayoff As Double = 0
        Dim dPayOffAndAllAtPar As Double = 0
        Dim sDesc As String = ""
        Dim sJulian As String = ""
        Dim sInterest As String = ""
        dGroupRecognitionDiscounts = 0
        dGroupRecognitionPremiums = 0
        ' With no pasted rows everything is skipped and the report says "No records were
        ' imported."
        If (alPastedArray.Count) > 0 Then
            ' The code later reads Substring(0, 2) as the month and Substring(6, 4) as the year,
            ' so ChangeToMDY is relied on to give MM/DD/YYYY text.
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
            sWasDate = sCalcDate
            ' amCF is resized to 0..14 for this pass, and slots 1 and 2 both start at the
            ' calculation date.
            ReDim amCF(14)
            amCF(1) = sCalcDate
            amCF(2) = sCalcDate
            sParAmortizeThruDate = sCalcDate
            sBivStartDate = sCalcDate
            ' Column 3's header becomes the month label of the calculation date. The header text
            ' is reused later in the recap and the report, so a second pass that relabels it
            ' changes those lines too.
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = modfunGetAlphaMonthTickYear(sCalcDate))
            sSingleWorksheetName = ""
            ' On the first pass alPass1Interest starts empty and gets a "0.00" placeholder per
            ' accepted row; a second pass keeps the list built earlier.
            If bThisIsSecondPass = False Then
                alPass1Interest = New ArrayList
            Else
                ' The day of the MM/DD/YYYY date is replaced with 15 (the first three characters
                ' plus "15" plus everything from the year's slash). The result goes through
                ' modAddTime with iSecondPeriodMonths - 1 and 1 and becomes the new sCalcDate and
                ' amortize-through date.
                Dim dEndDate As DateTime = modAddTime(modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1)
                sCalcDate = ChangeDateToMDY(dEndDate)
                sParAmortizeThruDate = sCalcDate
                ' The header shows start month, end label and the month count, for example
                ' "(3mos)" when iSecondPeriodMonths is 3; for a single month the header set above
                ' is kept.
                Dim timer0 As String = modFunGetAlphaMonth(sBivStartDate) & "-" & modfunGetAlphaMonthTickYear(sCalcDate)
                timer0 &= "(" & iSecondPeriodMonths & "mos)"
                If iSecondPeriodMonths > 1 Then ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(3).Text = timer0)
            End If ' If bSecondPass = False Then

            str = " "
            ' In marketing mode the report starts without the imported row count.
            If bmMarketing = True Then
                sRTB2 = ""
            Else
                sRTB2 = "Imported Rows count: " & Format(alPastedArray.Count, "#,##0") & smFeed
            End If 'marketing
            Dim ii As Integer = 0
            ' Each entry of alExcelFileNamesAndSheets is file and sheet joined by cmChar. The file
            ' line is written for the first entry, or for every entry when several files may be
            ' imported, and the sheet line for every entry.
            For ii = 0 To alExcelFileNamesAndSheets.Count - 1
                Try
                    Dim aFileSheet() As String
                    aFileSheet = Split(alExcelFileNamesAndSheets(ii), cmChar, -1, CompareMethod.Text)
                    If ii = 0 Or bmOkayToImportMultipleFiles = True Then
                        sRTB2 &= "File:" & smFeed
                        If bmMarketing = False Then
                            ' Outside marketing mode the full path is shown; marketing mode shows
                            ' only the part after the last backslash.
                            sRTB2 &= aFileSheet(0) & smFeed
                        Else
                            Dim aPath() As String
                            aPath = Split(aFileSheet(0), "\", -1, CompareMethod.Text)

                            sRTB2 &= aPath(UBound(aPath)) & smFeed
                        End If 'marketing
                    End If 'ii = 0  to alExcelFileNames.Count - 1
                    sRTB2 &= "     Sheet: " & aFileSheet(1) & smFeed

                    ' Overwritten on each entry, so after the loop it holds the sheet of the last
                    ' entry; an entry without a sheet part throws here and is skipped by the empty
                    ' Catch.
                    sSingleWorksheetName = aFileSheet(1)

                Catch ex As Exception
                End Try
            Next
            sRTB2 &= smFeed
            Dim iTempCopy As Integer = 1

            Try
                ' Offset added to the row index passed to pfunIsSamRecordOkayForBonds; text that
                ' is not a whole number falls back to 1.
                iTempCopy = CInt(TboxCopyRow.Text)
            Catch ex As Exception
                iTempCopy = 1
            End Try


            Dim iTemp As Integer = 0
            ' When the copy-row box is exactly "1" and there is more than one row, row 0 is
            ' handled here on its own. It is checked with index 0 and its result stored in
            ' bFirstRowPastedOkay. iTemp becomes 1, so the main loop starts at row 1.
            If Trim(TboxCopyRow.Text) = "1" Then
                If alPastedArray.Count > 1 Then
                    iTemp = 1
                    iTempCopy = 1
                    alReDoArray.Add(alPastedArray(0))
                    ' On a first pass row 0 also gets a "0.00" interest placeholder.
                    If bThisIsSecondPass = False Then alPass1Interest.Add("0.00")
                    If pfunIsSamRecordOkayForBonds(0, alPastedArray(0), 0) = True Then
                        bFirstRowPastedOkay = True
                    End If
                End If
            End If

            ' Column-mode flags are reset for this pass after row 0 was checked, so anything that
            ' check set for these flags is replaced here.
            bColumnFisIssueCosts = False
            bDoCouponAccruals = False
            bColumnFisAcquisitionCosts = False
            bOIDcolumnisIssueCosts = False
            ' Field 36 is always active on this path, with column 12.
            bField36GainOnSaleIsActive = True
            iField36GainOnSaleIsActive = 12
            dFileNetInterestYTD = 0
            bField47CashBasisBondWasSoldinaPriorYear = False
            iField47CashBasisBondWasSoldinaPriorYear = 0
            sColumnHeaderError = ""
            Try
                ' All three column-mode flags were set False just above, so this branch always
                ' runs here: fields 45, 46 and 47 are turned off and fields 45 and 46 are given
                ' columns 13 and 14. Later row checks are the only place they can be switched on
                ' again.
                If Not (bColumnFisIssueCosts = True Or bColumnFisAcquisitionCosts = True) Then
                    If bOIDcolumnisIssueCosts = True Then
                    Else
                        bField47Active = False
                        '2011 asked to add recognition in amVALREREL53 for completeness
                        ifield47Column = 0
                    End If
                    bField45Active = False
                    bField46Active = False
                    ifield45Column = 13
                    ifield46Column = 14
                End If
                Dim jjj As Integer
                jjj = 50
                Dim iMax As Integer = 0
                ' The first pasted row is split on cmChar to see how many columns it has; jjj is
                ' capped at that upper bound.
                Dim sa() As String = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text) ' 1 = header line
                If UBound(sa, 1) < jjj Then jjj = UBound(sa, 1)

                ' Header error state starts clear for this pass; any text gathered in
                ' sColumnHeaderError later drives the NetCashBasis warning.
                bExcelColumnHeaderError = False
                iMax = UBound(sa, 1)
            Catch ex As Exception
            End Try
            ' A multi-month period whose start year (sWasDate) differs from its end year
            ' (sParAmortizeThruDate) turns field 47 off. For example, three months starting in
            ' month 11 end in the next year, and the matching warning is added to the report
            ' later.
            If iSecondPeriodMonths > 1 Then
                Dim yy1 As String = sWasDate.Substring(6, 4)
                Dim yy2 As String = sParAmortizeThruDate.Substring(6, 4)
                If yy1 <> yy2 Then
                    bField47Active = False
                    ifield47Column = 0
                End If
            End If
            ' A cancel raised before the loop skips all row work and leads to "Process was
            ' canceled." in the report.
            If bmCancelPBar = False Then
                ' A second pass collects graph data with one slot per month of the period; a first
                ' pass turns collection off and keeps the arrays at size 1.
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
                ' modLVStart opens a batch that is closed by modLVDone after the loop, or by
                ' modLVKill when the user cancels from the progress bar.
                modLVStart()
                Dim bCheck As Boolean = False
                Dim i2pm As Integer = 0
                ' alReDoArray is rebuilt as a full copy of the pasted rows on every pass,
                ' replacing any earlier contents.
                alReDoArray = New ArrayList
                alReDoArray.AddRange(alPastedArray)

                ' Starts at row 1 when row 0 was handled above, otherwise at row 0. The inner loop
                ' runs exactly once: its Exit For abandons just the current row, while setting
                ' bCheck before Exit For also ends this outer loop.
                For x = iTemp To alPastedArray.Count - 1
                    For i2pm = 1 To 1
                        ' The progress bar advances and cancel is checked only on every second row
                        ' (x + 1 even), so after x = 1 the bar shows 2 and a cancel can wait one
                        ' row.
                        If (x + 1) Mod 2 = 0 Then
                            qsubPBar(x + 1, Nothing, " ")
                            If bmCancelPBar = True Then
                                modLVKill()
                                bCheck = True
                                Exit For
                            End If
                        End If

                        ' If the check below rejects the row and iAmImportErrorCount has grown
                        ' past this snapshot, the rejection is treated as an error rather than a
                        ' silent skip.
                        iAmImportGood = iAmImportErrorCount
                        ' The first argument is the row index plus the copy-row offset; on True,
                        ' the fields of the current row are read from samRecord.
                        If pfunIsSamRecordOkayForBonds(x + (iTempCopy), alPastedArray(x), x) = True Then
                            If bShortFile Then
                                ' Demo cap: i4susc counts rows already listed. With ibShortCount
                                ' 25, the 26th accepted row stops the import and marks the pass as
                                ' having errors.
                                If ((i4susc + 1) > ibShortCount) Then
                                    sRTB2 &= cmRed & "Demo maximum count has been exceeded.  Only " & ibShortCount & " records were imported." & smFeed
                                    bCheck = True
                                    bThereWereErrors = True
                                    Exit For
                                End If
                            End If
                            Dim intGroup As Integer = 0
                            ' Group number from samRecord(6): "D" is 1 (discount), "P" is 2
                            ' (premium), and any other value, blank included, is 3 (par). The
                            ' match is case-sensitive.
                            Select Case samRecord(6)
                                Case "D"
                                    intGroup = 1
                                Case "P"
                                    intGroup = 2
                                Case Else
                                    intGroup = 3
                            End Select
                            ' On a first pass each accepted row adds a "0.00" placeholder to
                            ' alPass1Interest; the Catch adds the same value.
                            If bThisIsSecondPass = False Then
                                Try
                                    alPass1Interest.Add("0.00")
                                Catch ex As Exception
                                    alPass1Interest.Add("0.00")
                                End Try
                            End If
                            ' With RB9 checked, a row maturing (samRecord(3)) in a later month
                            ' than the amortize-through date is not listed. The last alIDindex
                            ' entry is removed, the row is counted in Group(1) and in both
                            ' exclusion counters, and Exit For moves on to the next row.
                            If RB9.Checked = True Then
                                If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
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
                                ' Description is samRecord(30), followed by samRecord(60) and the
                                ' date in samRecord(59) when 59 is not blank.
                                sDesc = samRecord(30)
                                If samRecord(59) <> "" Then
                                    sDesc &= " " & samRecord(60)
                                    sDesc &= " " & ShowAnyDate(samRecord(59))
                                End If
                                ' The order in which subitems are added below fixes the column
                                ' indexes used later: 2-7 in the totals loop, 11 for the group
                                ' code, 12 and 13 for fields 45/46 or issue costs, and 14-15 for
                                ' the samRecord(55) pair. Adding or removing a subitem shifts all
                                ' of them.
                                lvi = pfunLVNewWHITEFiller(sDesc)
                                With lvi
                                    .SubItems.Add(samRecord(16)) 'amor coupnon 2 cost
                                    .SubItems.Add(samRecord(8)) 'units
                                    ' Recognition amount from samRecord(24). Premium rows add it
                                    ' to dGroupRecognitionPremiums and all others to
                                    ' dGroupRecognitionDiscounts. Only the displayed copy is
                                    ' negated when RBPremiumIsMinus is checked, so a premium of
                                    ' 150.00 shows as -150.00.
                                    timer1 = samRecord(24)
                                    If samRecord(6) = "P" Then
                                        dGroupRecognitionPremiums += samRecord(24)
                                        If RBPremiumIsMinus.Checked = True Then
                                            If timer1 <> 0 Then timer1 *= -1
                                        End If
                                    Else
                                        dGroupRecognitionDiscounts += samRecord(24)
                                    End If
                                    .SubItems.Add(Format(timer1, "#,##0.00"))  'amor p & a pl
                                    .SubItems.Add(samRecord(26)) 'BE
                                    .SubItems.Add(samRecord(29)) 'YCL
                                    .SubItems.Add(samRecord(42)) 'Par
                                    ' dMyCouponInterest is a form field, not a samRecord column,
                                    ' so column 7 shows whatever value it holds when this row is
                                    ' built.
                                    .SubItems.Add(Format(dMyCouponInterest, "#,##0.00")) 'coupon interest  p20
                                    .SubItems.Add(ShowAnyDate(samRecord(3))) 'tomature
                                    .SubItems.Add(samRecord(72)) 'All In COst
                                    .SubItems.Add(samRecord(1)) 'purchasedate
                                    ' Same group mapping as intGroup above, kept separately to
                                    ' index dTemp.
                                    Dim igroup9 As Integer = 3
                                    Dim dPurTot9units As Double = samRecord(4)
                                    Dim dPurTot9dollars As Double = samRecord(5)
                                    str = samRecord(6)
                                    Select Case samRecord(6)
                                        Case "D"
                                            igroup9 = 1
                                        Case "P"
                                            igroup9 = 2
                                    End Select
                                    Dim strG7 As String = ""
                                    ' A value equal to zero in samRecord(36) is shown blank
                                    ' instead.
                                    Dim strIDE = samRecord(36)
                                    If strIDE = 0 Then strIDE = ""
                                    Try
                                        strG7 = strIDE
                                        ' A non-blank strG7 is kept only when samRecord(31) is
                                        ' blank or falls, by modDateYYMM, within the months from
                                        ' sWasDate to sParAmortizeThruDate; a date outside that
                                        ' range blanks it.
                                        If Trim(strG7) <> "" Then
                                            Select Case Trim(samRecord(31))
                                                Case "" 'top
                                                Case Else
                                                    If modDateYYMM(samRecord(31)) < modDateYYMM(sWasDate) Then
                                                        strG7 = ""
                                                    ElseIf modDateYYMM(samRecord(31)) > modDateYYMM(sParAmortizeThruDate) Then
                                                        strG7 = ""
                                                    End If
                                            End Select
                                        End If 'Trim (strG7) <> ""
                                        Try
                                            ' Only rows with a non-blank description add to the
                                            ' totals inside this block.
                                            If samRecord(30) <> "" Then 'only top label unless description field also has data
                                                Try
                                                    ' Field 45 is added to Group(11) and the row's group
                                                    ' total in its own Try, so a value that fails to
                                                    ' convert skips only this total.
                                                    Group(11) += samRecord(45) 'accreted discount/premium
                                                    dGroupTotals(intGroup, 11) += samRecord(45)
                                                Catch ex As Exception
                                                End Try
                                                Try
                                                    If Trim(strG7) <> "" Then
                                                        ' strG7 is added as a number into Group(12) and the
                                                        ' group's column 12.
                                                        Group(12) += (strG7)
                                                        dGroupTotals(intGroup, 12) += (strG7)
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                                ' A description ending in "*" keeps the row out of
                                                ' all par and par-weighted sums. The Substring
                                                ' cannot fail here because the description was
                                                ' checked to be non-blank.
                                                If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
                                                    ' Only positive par counts. Each row adds par, par
                                                    ' times samRecord(16) and par times samRecord(1) to
                                                    ' its group's sums and to the portfolio sums. For
                                                    ' example, par 1000 at 0.98 and par 3000 at 1.02
                                                    ' give (980 + 3060) / 4000 = 1.01 as the weighted
                                                    ' value later.
                                                    If samRecord(42) > 0 Then
                                                        dGroupTotalExtensions(intGroup, 1) += samRecord(42) * samRecord(16)
                                                        dGroupTotalExtensions(intGroup, 2) += samRecord(42) * samRecord(1)
                                                        dGroupTotalExtensions(intGroup, 3) += samRecord(42)
                                                        dTotPayOff += samRecord(42)
                                                        dPayOffTimesC1 += samRecord(42) * samRecord(1)
                                                        dPayOffTimesCost += samRecord(42) * samRecord(16)
                                                        Group(9) += samRecord(42) 'par- denominator for those net...
                                                        Group(10) += samRecord(42) * samRecord(1) 'purch basis

                                                        ' Per-group weighted sums are chosen from the
                                                        ' case-sensitive code in str; anything other than
                                                        ' "P" or "D" goes to the at-par sums.
                                                        Select Case str
                                                            Case "P"
                                                                dTotPremiumPayoff += samRecord(42)
                                                                dTotPremiumC1 += samRecord(42) * samRecord(1)
                                                                dTotPremiumCost += samRecord(42) * samRecord(16)
                                                            Case "D"
                                                                dTotDiscountPayOff += samRecord(42)
                                                                dTotDiscountC1 += samRecord(42) * samRecord(1)
                                                                dTotDiscountCost += samRecord(42) * samRecord(16)
                                                            Case Else
                                                                dPayOffAndAllAtPar += samRecord(42)
                                                                dPayOffAndAllAtParC1 += samRecord(42) * samRecord(1)
                                                                dPayOffAndAllAtParCosts += samRecord(42) * samRecord(16)
                                                        End Select
                                                    End If
                                                End If
                                            End If
                                        Catch ex As Exception
                                        End Try
                                        ' Column 11 holds the group code; total lines later put
                                        ' their own code letter in the same column.
                                        .SubItems.Add(str)
                                        ' In normal mode columns 12 and 13 hold field 45 (blank
                                        ' when zero) and strG7, each only when that field is
                                        ' active. In issue-cost mode they hold the samRecord(53)
                                        ' date and samRecord(54), and any positive 54 sets
                                        ' bIssueCostsAreGreaterThanZero.
                                        If bOIDcolumnisIssueCosts = False Then
                                            If bField45Active = True Then
                                                If samRecord(45) = 0 Then
                                                    .SubItems.Add("")
                                                Else
                                                    .SubItems.Add(samRecord(45))
                                                End If
                                            Else
                                                .SubItems.Add("")
                                            End If
                                            If bField46Active = True Then
                                                .SubItems.Add(strG7)
                                            Else
                                                .SubItems.Add("")
                                            End If
                                        Else
                                            If Trim(samRecord(53)) <> "" Then
                                                .SubItems.Add(ShowAnyDate(samRecord(53)))
                                                .SubItems.Add(samRecord(54))
                                                If samRecord(54) > 0 Then bIssueCostsAreGreaterThanZero = True
                                            Else
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                            End If
                                        End If

                                        Dim dAmor8tmp As Double = 0
                                        ' Columns 14 and 15 are filled only when samRecord(53) is
                                        ' not blank and the amortize-through month is on or after
                                        ' the maturity month; otherwise two blanks keep the column
                                        ' count the same.
                                        If samRecord(53) <> "" And modDateYYMM(sParAmortizeThruDate) >= modDateYYMM(samRecord(3)) Then
                                            .SubItems.Add(samRecord(55))
                                            dAmor8tmp = 0
                                            ' In normal mode dAmor8tmp is always 0, shown as 0.00
                                            ' for discounts and blank otherwise. Issue-cost mode
                                            ' uses the form's dIssueCostBalance instead.
                                            If bOIDcolumnisIssueCosts = False Then
                                                If samRecord(6) = "D" Then
                                                    .SubItems.Add(Format(dAmor8tmp, "#,##0.00"))
                                                Else
                                                    dAmor8tmp = 0
                                                    .SubItems.Add("")
                                                End If
                                            Else
                                                dAmor8tmp = dIssueCostBalance
                                                .SubItems.Add(Format(dAmor8tmp, "#,##0.00"))
                                            End If


                                            ' Adds samRecord(55) and dAmor8tmp into dGroupTotals
                                            ' columns 13-14 and dTemp columns 9-10. The code is
                                            ' upper-cased here, so a lower-case "d" counts as a
                                            ' discount in these totals but as par in intGroup.
                                            Select Case UCase(samRecord(6))
                                                Case "D"
                                                    If bOIDcolumnisIssueCosts Then dGroupTotals(1, 12) += samRecord(54)
                                                    dGroupTotals(1, 13) += samRecord(55)
                                                    dGroupTotals(1, 14) += dAmor8tmp
                                                    dTemp(1, 9) += samRecord(55)
                                                    dTemp(1, 10) += dAmor8tmp

                                                Case "P"
                                                    If bOIDcolumnisIssueCosts Then dGroupTotals(2, 12) += samRecord(54)
                                                    dGroupTotals(2, 13) += samRecord(55)
                                                    dGroupTotals(2, 14) += dAmor8tmp
                                                    dTemp(2, 9) += samRecord(55)
                                                    dTemp(2, 10) += dAmor8tmp

                                                Case Else
                                                    If bOIDcolumnisIssueCosts Then dGroupTotals(3, 12) += samRecord(54)
                                                    dGroupTotals(3, 13) += samRecord(55)
                                                    dGroupTotals(3, 14) += dAmor8tmp
                                                    dTemp(3, 9) += samRecord(55)
                                                    dTemp(3, 10) += dAmor8tmp

                                            End Select
                                        Else
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                        End If


                                    Catch ex As Exception

                                    End Try

                                    ' The colour code passed for column 3 comes from the sign of
                                    ' the raw samRecord(24): "9" when negative, "3" otherwise. The
                                    ' row is added even when part of the block above failed and
                                    ' its Catch ended subitem building early.
                                    If samRecord(24) < 0 Then
                                        modLVAdd(ListView1, pfunLVBlue(lvi, 3, "9", False))
                                    Else
                                        modLVAdd(ListView1, pfunLVBlue(lvi, 3, "3", False))
                                    End If

                                    ' The count goes into dTemp and the group's column 0, and
                                    ' Group(1) counts every listed row; RB9 exclusions were
                                    ' counted in Group(1) as well.
                                    dTemp(igroup9, 0) += 1 'count
                                    Group(1) += 1
                                    dGroupTotals(intGroup, 0) += 1
                                    ' Columns 2-7 are totalled by reading the displayed subitem
                                    ' text back as numbers. Column 3 instead uses the raw
                                    ' samRecord(24), so the totals keep premiums positive whatever
                                    ' the display sign. A blank cell makes the conversion throw,
                                    ' and the outer Catch then skips the rest of this row's totals
                                    ' and its count.
                                    For i As Integer = 1 To 6 'col 2 thru 7
                                        If i = 2 Then
                                            dTemp(igroup9, i) += samRecord(24)

                                            Group(i + 1) += samRecord(24)
                                            dGroupTotals(intGroup, i) += samRecord(24)
                                        Else
                                            dTemp(igroup9, i) += .SubItems(i + 1).Text
                                            Group(i + 1) += .SubItems(i + 1).Text
                                            dGroupTotals(intGroup, i) += .SubItems(i + 1).Text
                                        End If

                                    Next
                                    ' Field 45 amounts from column 12 go into dTemp column 7. When
                                    ' field 47 is active, negatives are counted as 0, so -12.50
                                    ' adds nothing.
                                    If bField45Active = True Then
                                        Try
                                            If Trim(.SubItems(12).Text) <> "" Then
                                                Dim amor3 As Double = .SubItems(12).Text
                                                If bField47Active And amor3 < 0 Then amor3 = 0
                                                dTemp(igroup9, 7) += amor3
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If

                                    ' The strG7 amounts shown in column 13 go into dTemp column 8
                                    ' when field 46 is active.
                                    If bField46Active = True Then
                                        Try
                                            If Trim(.SubItems(13).Text) <> "" Then
                                                dTemp(igroup9, 8) += .SubItems(13).Text
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If

                                    ' Counts only rows that got through all totals; this count
                                    ' drives the demo cap, the maximum-import stop and the "Total
                                    ' OK Count" line.
                                    i4susc += 1
                                End With
                            Catch ex As Exception
                                ' The exception text goes only into a local, so a failing row
                                ' simply stays uncounted and the loop continues with the next row.
                                Dim sEX As String = ex.ToString
                            End Try
                        Else
                            ' A rejection counts as an error only when the check raised the error
                            ' counter. Past 99 errors the import stops, and the report asks for
                            ' the file to be corrected and imported again.
                            If iAmImportErrorCount > iAmImportGood Then
                                bThereWereErrors = True
                                If iAmImportErrorCount > 99 Then
                                    qsubImportErrorCountExceeded(99) ' give them stopper and hard exit
                                    sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                                    sRTB2 &= "Please fix problem and import again." & smFeed
                                    bCheck = True
                                    Exit For
                                End If
                            End If
                        End If
                        ' Checked after every row, accepted or not, although only accepted rows
                        ' raise i4susc. With imMaxImport 500, stopping at 500 accepted rows adds
                        ' the red message only when more than 500 rows were pasted.
                        If i4susc >= imMaxImport Then
                            If alPastedArray.Count > imMaxImport Then
                                sRTB2 &= cmRed & "Maximum import count of " & imMaxImport & " records has been reached." & smFeed
                                bThereWereErrors = True
                            End If
                            bCheck = True
                            Exit For
                        End If

                    Next i2pm
                    ' bCheck is set by cancel, demo cap, error limit or maximum count, and ends
                    ' the row loop.
                    If bCheck Then Exit For
                Next x
                modLVDone(ListView1)
            End If 'with endupdate 
            If bmCancelPBar = False Then
                ' Once the row error count is reported it is reset to 0, so the later checks in
                ' this branch always see zero errors.
                If iAmImportErrorCount <= 99 Then 'how to know when 99 but not 11 - 11 is also a marker for other error reporting
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= smFeed
                        sRTB2 &= cmRed & "Error rows count: " & CStr(iAmImportErrorCount) & smFeed
                        iAmImportErrorCount = 0
                        sRTB2 &= smFeed
                    End If
                    sRTB2 &= "Recap:" & smFeed

                    ' The recognition accumulators are rebuilt from the group totals (dTemp column
                    ' 2), which are never sign-flipped, so they end up holding positive premium
                    ' and discount sums.
                    dGroupRecognitionDiscounts = 0
                    dGroupRecognitionPremiums = 0
                    ' Group 0 ("None") never has a count, so only the discount, premium and par
                    ' groups produce total lines. The code letters for groups 1 and 2 are the
                    ' second and first characters of sPD, and group 3 uses "Z". That letter picks
                    ' the rate case below and is written into column 11.
                    For i As Integer = 0 To 3
                        Dim strG3 As String = "None"
                        str = "N"
                        Select Case i
                            Case 1
                                strG3 = "Total Discounts"
                                str = sPD.Substring(1, 1)
                                dGroupRecognitionDiscounts = dTemp(1, 2)
                            Case 2
                                strG3 = "Total Premiums"
                                str = sPD.Substring(0, 1)
                                dGroupRecognitionPremiums = dTemp(2, 2)
                            Case 3
                                str = "Z"
                                strG3 = "Total at Par"
                        End Select

                        ' Groups with no listed rows add neither a total line nor report text.
                        If dTemp(i, 0) > 0 Then
                            sJulian = ""
                            sInterest = ""
                            sDesc = ""
                            ' Both averages are par-weighted: sJulian is the weighted
                            ' samRecord(16) (shown in column 1) and sInterest the weighted
                            ' samRecord(1) (shown in column 10). A sum of zero leaves the text
                            ' blank. A non-zero sum only arises from positive par, so the divisor
                            ' is then above zero.
                            timer1 = dTemp(i, 2)
                            Select Case str
                                Case "P"
                                    ' The premium total's recognition is negated for display when
                                    ' RBPremiumIsMinus is checked, as on the detail rows.
                                    If RBPremiumIsMinus.Checked = True Then
                                        If timer1 <> 0 Then timer1 *= -1
                                    End If
                                    If dTotPremiumCost <> 0 Then
                                        Try
                                            sJulian = Format(dTotPremiumCost / dTotPremiumPayoff, "#0.00000")
                                        Catch ex As Exception
                                        End Try
                                    End If
                                    If dTotPremiumC1 <> 0 Then
                                        Try
                                            sInterest = Format(dTotPremiumC1 / dTotPremiumPayoff, "#0.00000")
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Case "D"
                                    If dTotDiscountCost <> 0 Then
                                        Try
                                            sJulian = Format(dTotDiscountCost / dTotDiscountPayOff, "#0.00000")
                                        Catch ex As Exception
                                        End Try
                                    End If
                                    If dTotDiscountC1 <> 0 Then
                                        Try
                                            sInterest = Format(dTotDiscountC1 / dTotDiscountPayOff, "#0.00000")
                                        Catch ex As Exception
                                        End Try
                                    End If
                                Case "Z"
                                    If dPayOffAndAllAtParCosts <> 0 Then
                                        Try
                                            sJulian = Format(dPayOffAndAllAtParCosts / dPayOffAndAllAtPar, "#0.00000")
                                        Catch ex As Exception
                                        End Try
                                    End If
                                    If dPayOffAndAllAtParC1 <> 0 Then
                                        Try
                                            sInterest = Format(dPayOffAndAllAtParC1 / dPayOffAndAllAtPar, "#0.00000")
                                        Catch ex As Exception
                                        End Try
                                    End If
                            End Select

                            ' sRecap1line keeps the label and count without the rate note, for the
                            ' report; the note is added to the list line only when at least one
                            ' rate string was produced.
                            strG3 &= "   Count: " & Format(dTemp(i, 0), "#0")
                            Dim sRecap1line As String = strG3
                            If sInterest <> "" Or sJulian <> "" Then
                                strG3 &= "   Rates are $Weighted"
                            End If
                            lvi = pfunLVNewWHITEFiller(strG3)
                            ' Always true for the groups that reach this point, so every group
                            ' total line gets the ModColorST2 background.
                            If i = 1 Or i = 2 Or i = 3 Then
                                lvi.BackColor = ModColorST2
                            End If
                            With lvi
                                .SubItems.Add(sJulian)
                                .SubItems.Add(Format(dTemp(i, 1), "#,##0.00"))  'eff
                                .SubItems.Add(Format(timer1, "#,##0.00")) 'paup
                                .SubItems.Add(Format(dTemp(i, 3), "#,##0.00")) 'ycl 
                                .SubItems.Add(Format(dTemp(i, 4), "#,##0.00"))
                                .SubItems.Add(Format(dTemp(i, 5), "#,##0.00"))
                                .SubItems.Add(Format(dTemp(i, 6), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(sInterest)
                                .SubItems.Add(str)
                                .SubItems.Add("")
                            End With
                            If i = 1 Or i = 2 Or i = 3 Then
                                ' The colour code follows the sign of the unsigned group
                                ' recognition total, not the possibly negated display value.
                                If dTemp(i, 2) < 0 Then
                                    ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvi, 3, "9", False))
                                Else ' prem disc total at par <0 reflects col-3 def
                                    ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvi, 3, "3", False))
                                End If
                            Else
                                ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                            ' Total lines are stored one after another separated by smdot, with
                            ' cells separated by cmChar; iAmScheduleTotalLines counts the stored
                            ' lines.
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines &= smdot
                            End If
                            sScheduleTotalLines &= lvi.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For ii = 1 To lvi.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & (lvi.SubItems(ii).Text)
                            Next
                            ' Discount and premium totals report units (column 2) and the
                            ' recognition under the column 3 header; every group reports the
                            ' principal from column 6 (par).
                            If i = 1 Or i = 2 Then
                                sRTB2 &= sRecap1line & " for " & lvi.SubItems(2).Text & smFeed
                                sRTB2 &= ListView1.Columns(3).Text & " recognition: " & lvi.SubItems(3).Text & smFeed
                                sRTB2 &= sPrincipal & ": " & lvi.SubItems(6).Text & smFeed
                            Else
                                sRTB2 &= sRecap1line & smFeed
                                sRTB2 &= sPrincipal & ": " & lvi.SubItems(6).Text & smFeed
                            End If
                            sRTB2 &= "-------------------" & smFeed
                        End If
                    Next

                    ' Counts groups with listed rows; the portfolio line is built when there is at
                    ' least one and shown only when there are two or more.
                    Dim iGTotals As Integer = 0
                    For i As Integer = 0 To 3
                        If dTemp(i, 0) > 0 Then
                            iGTotals += 1
                        End If
                    Next
                    If iGTotals >= 1 Then
                        Try
                            Dim str3 As String = "Portfolio   Count: " & Format(dTemp(0, 0) + dTemp(1, 0) + dTemp(2, 0) + dTemp(3, 0), "#0")
                            str3 &= "    Rates are $Weighted"
                            Dim bCostONE As Boolean = RBPremiumIsMinus.Checked
                            Dim sTotalIs As String = ""
                            sTotalIs = ""
                            Dim oraJ As String = ""
                            Dim oraJ2 As String = ""
                            Dim oraC As String = ""
                            Try
                                ' Portfolio averages use the sums over all groups: oraJ weights
                                ' samRecord(1) and goes in column 10, oraC weights samRecord(16)
                                ' and goes in column 1. Either stays blank when its sum or the par
                                ' total is zero, and oraJ2 is always blank.
                                If dPayOffTimesC1 <> 0 And dTotPayOff <> 0 Then
                                    oraJ = Format(dPayOffTimesC1 / dTotPayOff, "#0.00000")
                                Else
                                    sTotalIs = ""
                                    oraJ = ""
                                End If
                                oraC = ""
                                If dPayOffTimesCost <> 0 And dTotPayOff <> 0 Then
                                    oraC = Format(dPayOffTimesCost / dTotPayOff, "#0.00000")
                                Else
                                    sTotalIs = ""
                                    oraC = ""
                                End If
                            Catch ex As Exception
                                sTotalIs = ""
                                oraJ = ""
                                oraC = ""
                            End Try
                            lvi = pfunLVNewWHITEFiller(str3)
                            lvi.BackColor = ModColorST2
                            With lvi
                                .SubItems.Add(oraC)
                                .SubItems.Add(Format(dTemp(0, 1) + dTemp(1, 1) + dTemp(2, 1) + dTemp(3, 1), "#,##0.00"))
                                ' Portfolio recognition is discounts plus par minus premiums from
                                ' the unsigned group totals, whatever RBPremiumIsMinus says; a
                                ' discount of 200 and a premium of 150 give 50.00.
                                Dim sngl8 As Double = dTemp(0, 2) + dTemp(1, 2) - dTemp(2, 2) + dTemp(3, 2)
                                Dim bCostTT As Boolean = RBPremiumIsMinus.Checked
                                Dim dorDiffVALREREL15 As Double = sngl8
                                .SubItems.Add(Format(dorDiffVALREREL15, "#,##0.00"))
                                .SubItems.Add(Format(dTemp(0, 3) + dTemp(1, 3) + dTemp(2, 3) + dTemp(3, 3), "#,##0.00"))
                                .SubItems.Add(Format(dTemp(0, 4) + dTemp(1, 4) + dTemp(2, 4) + dTemp(3, 4), "#,##0.00"))
                                .SubItems.Add(Format(dTemp(0, 5) + dTemp(1, 5) + dTemp(2, 5) + dTemp(3, 5), "#,##0.00"))
                                .SubItems.Add(Format(dTemp(0, 6) + dTemp(1, 6) + dTemp(2, 6) + dTemp(3, 6), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(oraJ2)
                                .SubItems.Add(oraJ)
                                ' "T" in column 11 marks the portfolio line, where group lines
                                ' carry their own code letter.
                                .SubItems.Add("T")
                            End With
                            Dim ii5 As Integer = 0
                            ' With only one group present the portfolio line would repeat that
                            ' group's total, so it is added to the list and to sScheduleTotalLines
                            ' only when two or more groups have rows.
                            If iGTotals > 1 Then
                                ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvi, 3, "3", False))
                                If sScheduleTotalLines <> "" Then
                                    sScheduleTotalLines &= smdot
                                End If
                                sScheduleTotalLines &= lvi.SubItems(0).Text
                                iAmScheduleTotalLines += 1
                                For ii5 = 1 To lvi.SubItems.Count - 1
                                    sScheduleTotalLines &= cmChar & lvi.SubItems(ii5).Text
                                Next
                            End If

                            ' Values for the recap lines: discount recognition, premium
                            ' recognition and the coupon-interest sum. The column 8 sum is the
                            ' strG7 amounts, or samRecord(55) totals in issue-cost mode.
                            Dim costC8 As Double = dTemp(1, 2)
                            Dim bcostPC9 As Double = dTemp(2, 2)
                            Dim amorC11 As Double = dTemp(1, 6) + dTemp(2, 6) + dTemp(3, 6) 'amor Recog
                            Dim dsum12 As Double = dTemp(1, 8) + dTemp(2, 8) + dTemp(3, 8)
                            If bOIDcolumnisIssueCosts = True Then dsum12 = dTemp(1, 9) + dTemp(2, 9) + dTemp(3, 9)
                            Dim jj As Integer = 0
                            Dim bAll As Boolean = bmCostBasisAccounting
                            ' In issue-cost mode column 2's header becomes "Cost/Discount", and in
                            ' acquisition-cost mode "Cost/Premium"; when both apply, the later
                            ' assignment wins.
                            If bDoingIssueCosts Or bColumnFisIssueCosts Then
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(2).Text = "Cost/Discount")
                            End If
                            If bColumnFisAcquisitionCosts Then
                                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ListView1.Columns(2).Text = "Cost/Premium")
                            End If
                            ' jj takes only the value 1, so of the cases below only Case 1 is
                            ' evaluated.
                            For jj = 1 To 1
                                Dim sRecap2line As String = ""
                                Dim sAmor12 As String = ""
                                Dim sAmor14 As String = ""
                                Dim sNet As String = ""
                                Dim str15 As String = ""
                                Select Case jj
                                    Case 1
                                        sRecap2line = "Recap"
                                        ' With cost basis accounting the label reads "NET recap";
                                        ' either label ends with the column 3 header text.
                                        If bmCostBasisAccounting Then sRecap2line = "NET recap"
                                        sRecap2line &= " for " & ListView1.Columns(3).Text

                                    Case 2
                                        If bField46Active And Not bOIDcolumnisIssueCosts Then
                                            sRecap2line = "Earned (calculated) "
                                        Else
                                            sRecap2line = "Calculated "
                                        End If
                                        sRecap2line &= "coupon Interest"
                                        sAmor12 = Format(amorC11, "#,##0.00")
                                    Case 3
                                        If bField46Active Then
                                            sRecap2line = "Plus "
                                        End If
                                        sRecap2line &= "Discount recognition"
                                        sAmor12 = Format(costC8, "#,##0.00")
                                        If bDoingIssueCosts Or bColumnFisIssueCosts Then
                                            sRecap2line = "Discount (Issue Cost) amortization"
                                        End If
                                        If bColumnFisAcquisitionCosts Then
                                            If costC8 = 0 Then
                                                sRecap2line = "skip"
                                                sAmor12 = ""
                                            End If
                                        End If
                                    Case 4
                                        If bField46Active Then
                                            sRecap2line = "Minus "
                                        End If
                                        sRecap2line &= "Premium recognition"
                                        If bColumnFisAcquisitionCosts Then
                                            sRecap2line = "Premium (Acquisition Cost) amortization"
                                        End If

                                        sAmor12 = Format(bcostPC9 * -1, "#,##0.00")
                                        If RBPremiumIsMinus.Checked = False Then
                                            If bOIDcolumnisIssueCosts = False Then
                                                If bmMarketing = False Then
                                                    str15 = "Net:  Disc-Prem="
                                                    sNet = Format(costC8 - bcostPC9, "#,##0.00")
                                                End If
                                            End If
                                        End If
                                        If bDoingIssueCosts Or bColumnFisIssueCosts Then
                                            If bcostPC9 = 0 Then
                                                sRecap2line = "skip"
                                                sAmor12 = ""
                                            End If
                                        End If
                                    Case 5
                                        If bField46Active Then
                                            If bOIDcolumnisIssueCosts = False Then
                                                sRecap2line = "Plus Net Sales"
                                                sAmor12 = Format(dsum12, "#,##0.00")
                                            Else
                                                sRecap2line = "Plus Issue Costs"
                                                sAmor12 = Format(dsum12, "#,##0.00")
                                            End If
                                        Else
                                            sRecap2line = "skip"
                                        End If
                                    Case 6
                                        sRecap2line = "NET for Period"
                                        sAmor12 = Format(amorC11 + costC8 - bcostPC9 + dsum12, "#,##0.00")
                                        If bDoingIssueCosts Or bColumnFisIssueCosts Then
                                            If bcostPC9 = 0 Then
                                                sRecap2line = "Total for Period"
                                            End If
                                        End If
                                        If bColumnFisAcquisitionCosts Then
                                            If costC8 = 0 Then
                                                sRecap2line = "Total for Period"
                                            End If
                                        End If

                                End Select
                                sRecap2line = "skip"
                                If sRecap2line <> "skip" Then
                                    lvi = pfunLVNewWHITEFiller(sRecap2line)
                                    lvi.UseItemStyleForSubItems = False
                                    With lvi
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(sAmor12)
                                        If sRecap2line <> "" Then
                                            .SubItems(0).BackColor = ModColorST3
                                            .SubItems(1).BackColor = ModColorST3
                                            .SubItems(2).BackColor = ModColorST3
                                            .SubItems(3).BackColor = ModColorST3
                                        End If
                                        .SubItems.Add(str15)
                                        .SubItems.Add(sNet)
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
                                    ModInvokeListViewAddItem(ListView1, lvi)
                                    If sScheduleTotalLines <> "" Then
                                        sScheduleTotalLines &= smdot
                                    End If
                                    sScheduleTotalLines &= lvi.SubItems(0).Text
                                    iAmScheduleTotalLines += 1
                                    For ii5 = 1 To lvi.SubItems.Count - 1
                                        sScheduleTotalLines &= cmChar & lvi.SubItems(ii5).Text
                                    Next
                                End If
                            Next
                            If 1 = 0 Then
                                lvi = pfunLVNewWHITEFiller("Premium Balance - Discount Balance")
                                lvi.UseItemStyleForSubItems = False
                                With lvi
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    Dim danID As Double = dTemp(2, 3) - dTemp(1, 3)
                                    .SubItems.Add(Format(danID, "#,##0.00"))
                                    .SubItems.Add("plus Par =")
                                    .SubItems.Add(Format(danID + dTemp(0, 5) + dTemp(1, 5) + dTemp(2, 5) + dTemp(3, 5), "#,##0.00"))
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
                                ModInvokeListViewAddItem(ListView1, lvi)
                                If sScheduleTotalLines <> "" Then
                                    sScheduleTotalLines &= smdot
                                End If
                                sScheduleTotalLines &= lvi.SubItems(0).Text
                                iAmScheduleTotalLines += 1
                                For ii5 = 1 To lvi.SubItems.Count - 1
                                    sScheduleTotalLines &= cmChar & lvi.SubItems(ii5).Text
                                Next
                            End If
                        Catch ex As Exception
                        End Try

                    End If ' If iGtotals >=1

                    ' Principal for the report is the par column summed over all groups.
                    If i4susc > 0 Then
                        For i As Integer = 0 To 3
                            dPayOffAndTotalParCCC1487 += dTemp(i, 5)
                        Next
                        sRTB2 &= "Total OK Count: " & CStr(i4susc) & smFeed
                        sRTB2 &= sPrincipal & ": " & Format(dPayOffAndTotalParCCC1487, "#,##0.00") & smFeed
                        If dTotPayOff > 0 Then
                            Try
                            Catch ex As Exception
                            End Try
                        End If 'dTotPayOff > 0
                        ' The note about matured rows is added when either maturity counter is
                        ' above zero.
                        If iMatured > 0 Or iMaturedEarly > 0 Then sRTB2 &= "Matured and paid off records are not included in any $Weighted rate calculations." & smFeed
                        ' For a multi-month period balances are stated as of the ending month.
                        If iSecondPeriodMonths > 1 Then sRTB2 &= "Balances are " & cmQuote & "as of" & cmQuote & " ending month." & smFeed
                        sRTB2 &= smFeed & "Double click any bond to view a premium, discount schedule." & smFeed

                        ' The count of bonds sold in a prior year is worded through modfunPlural,
                        ' so 1 gives "bond was sold" and 2 gives "bonds were sold".
                        If bField47CashBasisBondWasSoldinaPriorYear = True Then
                            sRTB2 &= smFeed & "Note: " & iField47CashBasisBondWasSoldinaPriorYear & modfunPlural(iField47CashBasisBondWasSoldinaPriorYear, " bond was sold", " bonds were sold") & " prior to January 1st of the Calendar date year.  Any calculated NetSale has been set to zero (any worksheet CashInterest and PurchasedInterest has been included)." & smFeed
                        End If 'bSoldinaPriorYear = True

                        ' Cost basis checks compare the month of smDate with the number of months
                        ' calculated.
                        If bmCostBasisAccounting Then
                            ' report erors
                            If iSecondPeriodMonths < 2 Then
                                ' A single-month run is flagged unless smDate's month is 1.
                                If CInt(smDate.Substring(0, 2)) <> 1 Then
                                    sRTB2 &= smFeed & cmBold & cmRed & "Calculations and display cover a single month only." & smFeed
                                End If

                            End If
                            Dim sTemp As String = smDate.Substring(0, 2)
                            ' The CashInterest mismatch warning is skipped for a single-month run
                            ' in month 1. Otherwise, with no header error and outside marketing
                            ' mode, it appears when smDate's month differs from the month count.
                            ' Month 6 with 6 months matches, while month 6 with 3 months warns.
                            If CInt(sTemp.Substring(0, 2)) = 1 And iSecondPeriodMonths < 2 Then

                            Else
                                If sColumnHeaderError = "" Then
                                    If bmMarketing = False Then
                                        If CInt(sTemp) <> iSecondPeriodMonths Then
                                            sRTB2 &= cmRed & "In order for worksheet CashInterest" & sWasDate.Substring(6, 4) & " of " & Format(dFileNetInterestYTD, "#,##0.00") & " to coincide with premium and discount recognition, the Calendar date and Months to Calculate must match the same period through which CashInterest has been entered (such as selecting from the QuickDates dropdown)." & smFeed
                                        End If 'bmMarketing=False
                                    End If 'not sColumnHeaderError
                                End If 'row 4 check failed
                            End If
                            ' Same year test that switched field 47 off before the row loop, now
                            ' reported as a warning.
                            If iSecondPeriodMonths > 1 Then
                                Dim yy1 As String = sWasDate.Substring(6, 4)
                                Dim yy2 As String = sParAmortizeThruDate.Substring(6, 4)
                                If yy1 <> yy2 Then
                                    sRTB2 &= smFeed & cmBold & cmRed & "Warning:  Calculation period spans into next year." & smFeed
                                    sRTB2 &= "Any PurchasedInterest and CashInterest have been set to zero." & smFeed
                                End If
                            End If 'iSEcondPeriodMonths > 1 
                            Dim strWarn10 As String = cmBold & cmRed & "Warning:  NetCashBasis column may not accurately reflect the selected period.  Bond premium and discount schedules may be misleading"
                            ' Header problems gathered during the pass are listed after the
                            ' NetCashBasis warning, with guidance on matching the Calendar date
                            ' year to the worksheet.
                            If sColumnHeaderError <> "" Then
                                sRTB2 &= smFeed & strWarn10 & " due to:" & smFeed & sColumnHeaderError
                                sRTB2 &= cmRed & "If this is your only worksheet, please select a Calendar date year corresponding with worksheet column YYYY row 1 headers." & smFeed
                                sRTB2 &= cmRed & "If you have multiple worksheets, please import a worksheet corresponding with the selected Calendar date year." & smFeed
                                sRTB2 &= smFeed
                            End If
                        End If 'bmCostBasisAccounting
                        ' iAmImportErrorCount was reset to zero above, so this block appears
                        ' whenever the pass had errors.
                        If bThereWereErrors And iAmImportErrorCount = 0 Then
                            sRTB2 &= cmBold & cmRed & "Errors:" & smFeed
                            sRTB2 &= cmBold & cmRed & "Please scroll up and review error(s)." & smFeed
                            sRTB2 &= cmBold & cmRed & "     Records with an error were excluded from the listing.  The file must be imported again to included these records in any calculations." & smFeed
                        End If
                        ' An error marker line is added to the list and stored in
                        ' sScheduleTotalLines like the other total lines.
                        If bThereWereErrors = True Then
                            lvi = pfunLVNewWHITEFiller("Error(s):  All records not accounted for")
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
                                lvi.UseItemStyleForSubItems = False
                                lvi.SubItems(0).BackColor = FColors.LblError.BackColor
                            End With
                            ModInvokeListViewAddItem(ListView1, lvi)
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines &= smdot
                            End If
                            sScheduleTotalLines &= lvi.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For ii = 1 To lvi.SubItems.Count - 1
                                sScheduleTotalLines &= cmChar & lvi.SubItems(ii).Text
                            Next

                            ' When more than one calendar month is being calculated, bmCancelPBar
                            ' is set instead of showing a dialog; a single-month run shows the
                            ' "Errors detected" message box.
                            If iWasNumberOfCalendarMonthsToCalculate > 1 Then
                                bmCancelPBar = True
                            Else
                                Dim strE99 As String = "One or more errors." & smFeed
                                strE99 &= "All records not accounted for." & smFeed
                                strE99 &= "    Please review message that will appear in the upper left white box." & smFeed
                                qsubOK(strE99, "Errors detected")
                            End If ' If iWasNumberOfCalendarMonthsToCalculate > 1 
                        Else
                            ' Without errors a line pointing to the Reconciliation Report is
                            ' added. It raises iAmScheduleTotalLines, but its text is not appended
                            ' to sScheduleTotalLines.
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
                                lvi.UseItemStyleForSubItems = False

                            End With
                            ModInvokeListViewAddItem(ListView1, lvi)
                            iAmScheduleTotalLines += 1
                        End If 'bThereWereErrors = False
                        ' After any listed rows, Label1 is shown (brought to the front outside
                        ' marketing mode) and both menu items are enabled.
                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                            Label1.Visible = True
                            If bmMarketing = False Then
                                Label1.BringToFront()
                                Label1.Refresh()
                            End If
                            mMenuF2.Enabled = True
                            mMenuF3.Enabled = True
                        End Sub)
                    Else 'i4SUSC < 0
                        ' Reached when no row was fully processed, including when every row was
                        ' rejected or excluded.
                        sRTB2 &= "No records detected." & smFeed
                    End If 'i4susc > 0, else

                    ' bErrorWithImport stays set once any pass has errors; this method only ever
                    ' sets it to True.
                    If bThereWereErrors = True Then bErrorWithImport = True
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= cmRed & "Error rows count: " & CStr(iAmImportErrorCount) & smFeed
                    End If

                    If bmVALREREL53IsActive Then
                    End If
                End If ' with endupdate
            Else
                sRTB2 &= "Process was canceled." & smFeed
            End If
        Else
            sRTB2 &= "No records were imported." & smFeed
        End If
        If bmMarketing = True Then
        Else
        End If
        ' The whole report built in sRTB2 is written to RTB2 in one call, on every path.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)


        ' Restores the period start: the picker date when rows existed, otherwise the sCalcDate
        ' value held on entry.
        sCalcDate = sBivStartDate 'return to original settings
        ' Moves the progress bar one past the row count to mark the pass as finished.
        qsubPBar(alPastedArray.Count + 1, Nothing, " ")
        ' Closes the update bracket opened at the start so the list repaints with all added rows.
        ModInvokeListViewEndUpdate(ListView1)
    End Sub
End Class
