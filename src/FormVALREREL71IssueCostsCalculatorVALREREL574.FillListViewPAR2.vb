' Builds the schedule shown in ListView1 from the current moddata.samRecord and from the list of
' delimited period strings that ModVALRERELPar2.modfunVALRERELPar2 returns. Record fields are
' normalized first and the calculation runs once. Each returned string is then split on
' moddata.cmChar and turned into display rows, while local Decimal and Double accumulators feed
' the subtotal and totals rows. State is shared through samRecord, through module flags in ModFASB
' and ModFASBConvertibleCostBasis, and through fields declared outside this method such as
' bTotalsOnly and iEndingFiscalMonth. The list update is bracketed by BeginUpdate and EndUpdate
' calls made through ModInvokeDelegates.
Partial Public Class FormVALREREL71IssueCostsCalculatorVALREREL574
    Inherits MasterForm

    ''' <summary>
    ''' Fills ListView1 with the issue-cost schedule. It starts with a header row of the loan's
    ''' starting values, then adds one row per period from modfunVALRERELPar2, with rate-change, paydown
    ''' and increase-to-par detail rows sorted by date inside the period. After those come quarterly
    ''' and annual subtotals, a totals row, report notes when bIWasCalledByReports is set, and one
    ''' ModListView.alGraph entry per period for the chart. The early redemption fields and their
    ''' text boxes are reset to an empty date and a price of 100 several times, so no call data
    ''' survives the fill. The list must already hold its header rows: the chart header reads rows
    ''' iLineStart and iLineStart + 1, and later steps write into rows 0, 2 and 3.
    ''' </summary>
    Private Sub psubFillListViewPAR2()

        ' Both flags are reset on every call, so values from an earlier schedule cannot carry
        ' over. bDueDateIsTheFirst is set again only when the accrued-from date falls on day 01.
        bDueDateIsTheFirst = False
        bShowColumnKasNotApplicable = False
        ' An empty deferral beginning balance is stored as "0" first, so the next test treats
        ' empty and zero alike and clears the accrued-from date in either case.
        If moddata.samRecord(IND57_dDeferralBeginningBalance) = "" Then moddata.samRecord(IND57_dDeferralBeginningBalance) = "0"

        If moddata.samRecord(IND57_dDeferralBeginningBalance) = "0" Then moddata.samRecord(IND56_sAccruedFrom) = ""
        Try
            If moddata.samRecord(IND56_sAccruedFrom) <> "" Then
                ' Characters 3 and 4 are the day in the MM/DD/YYYY layout that the sort keys
                ' further down also slice, so a day of 01 sets bDueDateIsTheFirst. A value shorter
                ' than five characters makes Substring raise, and the empty Catch then leaves the
                ' flag False.
                If moddata.samRecord(IND56_sAccruedFrom).Substring(3, 2) = "01" Then bDueDateIsTheFirst = True
            End If
            If moddata.samRecord(IND56_sAccruedFrom) = "" Or moddata.samRecord(IND57_dDeferralBeginningBalance) = "0" Then
            End If
        Catch ex As Exception
        End Try

        ' The converted-value text is cleared here and set again for each period and for the
        ' totals row.
        sConvertibleValue = ""

        Dim sCallDate As String = ""
        Dim dPriceToCallBond As Double = 0
        Dim lvi As ListViewItem

        ' The wait cursor, the BeginUpdate call and qsubDoing are switched on here and are paired
        ' with EndUpdate, qsubDoing(False) and the default cursor in the closing steps, after
        ' every row has been added.
        Me.Cursor = Cursors.WaitCursor
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        qsubDoing(True, "Calculating")

        bDoingAConvertibleBond = False
        ' Any non-empty value in record field 37 marks the loan as a convertible bond. Within this
        ' method the flag only decides whether the totals row shows the converted total.
        If moddata.samRecord(37) <> "" Then
            bDoingAConvertibleBond = True
            If ModFASB.bmVALREREL72DoingStraightLine = True Then
                bIShowedColumnFNarrowWidthMessage = True
            End If

            If bIShowedColumnFNarrowWidthMessage = False Then
                Dim iColumnWidth As Integer
                iColumnWidth = ListView1.Columns(5).Width
            End If

        End If
        psubSetLV1ColumnNames()

        Dim bNegativeNumberShownInRed As Boolean = False
        Dim iLineNumber As Integer = 0

        ' A fresh list is created on every call, so the chart never holds lines from an earlier
        ' schedule. The header line comes first, then one line per period, and a totals line is
        ' appended when more than two lines were added.
        ModListView.alGraph = New ArrayList

        Dim sLineToWrite As String = ""
        Dim iLineStart As Integer = 0
        ' When called by reports, the list carries one more leading row, so the two header rows
        ' the chart reads start at index 1 instead of 0.
        If bIWasCalledByReports = True Then
            iLineStart = 1
        End If

        ' The chart header starts with "C" and takes its first value from the first cell of the
        ' second header row. It then joins the two header rows column by column for columns 2 to
        ' 7, separated by a space, so header cells "Book" and "Value" would become "Book Value".
        ' Every field is joined with moddata.cmChar.
        sLineToWrite = "C" & moddata.cmChar & ListView1.Items(iLineStart + 1).SubItems(0).Text & moddata.cmChar & "Desc" & moddata.cmChar & "Count"
        sLineToWrite &= moddata.cmChar & "Net"
        For iLineNumber = 2 To 7
            sLineToWrite &= moddata.cmChar & ListView1.Items(iLineStart).SubItems(iLineNumber).Text

            sLineToWrite &= " " & ListView1.Items(iLineStart + 1).SubItems(iLineNumber).Text
        Next

        ModListView.alGraph.Add(sLineToWrite)

        ModListView.imGraphInputLV2Highlight = 5
        Dim sDeferredLoanFeeLine As String
        sDeferredLoanFeeLine = "(" & Format(dprincipal + dexpense - dincome, "#,##0.00") & ")"
        sDeferredLoanFeeLine = " "

        ' Deferred loan fees are cleared only for an interactive fill; a reports call keeps the
        ' stored value.
        If bIWasCalledByReports = False Then moddata.samRecord(IND30_sDeferredLoanFees) = ""
        moddata.samRecord(IND43_sEarlyRedemptionDate) = ""
        Me.TboxNewCallDate.Text = ""
        moddata.samRecord(IND44_dEarlyRedemptionPricePct) = "100"
        Me.TboxNewCallPrice.Text = ""
        lvi = ModListView.pfunLVNewWHITEFiller("")
        Dim sTotalsLine As String = ""
        Dim bHighlight_TotalsLine As Boolean = False
        Dim sDoNotHighlight As String = ""
        Dim dcallgain As Double

        If Trim(moddata.samRecord(IND43_sEarlyRedemptionDate)) <> "" Then
            If CDbl(moddata.samRecord(IND44_dEarlyRedemptionPricePct)) <> 100 Then
                Try
                    dcallgain = (CDbl(moddata.samRecord(IND44_dEarlyRedemptionPricePct)) / 100 * dprincipal) - dprincipal
                    sTotalsLine = "CallGain: " & Format(dcallgain, "#,##0.00")
                    bHighlight_TotalsLine = True
                    If CDbl(moddata.samRecord(IND29_sProcessingPrincipal)) >= CDbl(moddata.samRecord(IND2_dPrincipal)) Then
                        dcallgain -= CDbl(moddata.samRecord(IND5_dPrincipalDue))
                    End If
                    If CDbl(moddata.samRecord(IND29_sProcessingPrincipal)) < CDbl(moddata.samRecord(IND2_dPrincipal)) Then
                        dcallgain += CDbl(moddata.samRecord(IND4_dPrincipalAvailable))
                    End If
                    If dcallgain <> 0 Then
                        sDoNotHighlight = ""
                    End If
                Catch
                    sTotalsLine = ""
                End Try
            Else
                sTotalsLine = "Call: " & Format(dprincipal, "#,##0.00")
            End If

            sTotalsLine &= ModDocVALREREL.sDebt & ": " & Format(dprincipal, "#,##0.00")
        Else
            ' The label is the debt name from ModDocVALREREL.sDebt, a colon, and the principal
            ' with thousands separators and two decimals. With comma grouping, 1234567.5 becomes
            ' "1,234,567.50".
            sTotalsLine = ModDocVALREREL.sDebt & ": " & Format(dprincipal, "#,##0.00")

        End If
        lvi = ModListView.pfunLVNewWHITEFiller(sTotalsLine)

        Dim iLineVariableIndex As Integer

        ' Items.Count is read before this row is added, so iLineVariableIndex becomes the index of
        ' the starting-values row once it is in the list. Straight-line mode later overwrites its
        ' column 10 by that index.
        iLineVariableIndex = ListView1.Items.Count

        With lvi
            Dim sColumnBHeader As String = "equals Expense"
            ' Option "D" changes the column B header to "Reductions". Any other option value,
            ' including empty, keeps "equals Expense".
            If moddata.samRecord(IND64_sSAMMarkSweepOption) = "D" Then
                sColumnBHeader = "Reductions"
            End If
            .SubItems.Add(sColumnBHeader)
            .SubItems.Add("")
            .SubItems.Add(sDoNotHighlight)
            .SubItems.Add("")
            .SubItems.Add("")
            ' Column 6 shows the principal. Column 7 shows the principal again under option D and
            ' the deferral otherwise, and column 8 shows the adjusted principal. This lines the
            ' row up with the period rows, whose columns 6 to 8 carry fields 5, 6 and 7.
            .SubItems.Add(Format(dprincipal, "#,##0.00"))
            If moddata.samRecord(IND64_sSAMMarkSweepOption) = "D" Then
                .SubItems.Add(Format(dprincipal, "#,##0.00"))
            Else
                .SubItems.Add(Format(ddeferral, "#,##0.00"))
            End If
            .SubItems.Add(Format(dadjustedprincipal, "#,##0.00"))

            ' The "#.00000" pattern has no required integer digit, so 5.25 shows as "5.25000" and
            ' 0.5 as ".50000". Columns 9 to 11 here match the rate columns 9 to 11 that the period
            ' and rate-change rows fill.
            .SubItems.Add(Format(dnoterate, "#.00000") & "%")
            .SubItems.Add(Format(Format(dEIR, "#.00000") & "%", ""))

            .SubItems.Add(Format(moddata.samRecord(IND39_dEndingAccretion) & "%", ""))

            ' This is also read before the row is added, so it holds the same index as
            ' iLineVariableIndex.
            irowcelltoupdate = ListView1.Items.Count
            ' Under option D six more labels fill columns 12 to 17. They match the six extra cells
            ' each D period row adds (four interest values, the decrement total and the running
            ' principal) and the six cells added to the D totals row.
            If moddata.samRecord(IND64_sSAMMarkSweepOption) = "D" Then
                If moddata.samRecord(IND57_dDeferralBeginningBalance) = "0" Then
                    .SubItems.Add("Accrue only")
                Else
                    .SubItems.Add("earned interest")
                End If
                .SubItems.Add("Regular Payments")
                If bShowColumnKasNotApplicable = True Then
                    .SubItems.Add("not the 1st")
                Else
                    .SubItems.Add("next month N")

                End If
                .SubItems.Add("payment ")
                .SubItems.Add("date")
                .SubItems.Add("")
            End If
        End With

        ' Per-cell back colors take effect only when UseItemStyleForSubItems is False, a WinForms
        ' ListViewItem rule. Every shaded row in this method sets it before coloring.
        lvi.UseItemStyleForSubItems = False
        If bHighlight_TotalsLine = True Then lvi.SubItems(0).BackColor = ModColor.ModColorST3

        If Trim(sDoNotHighlight) <> "" Then
        End If
        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)

        ' Grand totals are kept in Double and feed the single totals row. The quarterly and annual
        ' sets below use Decimal; they are handed to psubQuarterlyTotals for each period and
        ' cleared at the end of a quarter or fiscal year.
        Dim dAccelRecognitionTotal As Double = 0
        Dim dNewParTotal As Double = 0
        Dim dTotalColumnB As Double = 0
        Dim dTotalColumnC As Double = 0
        Dim dTotalColumnD As Double = 0
        Dim dTotalColumnE As Double = 0
        Dim dTotalConvert As Double = 0
        Dim dTotalInterestPayments As Double = 0

        Dim aFASBConvertibleLines(6) As Double
        Dim aFASBConvertiblePar2Array As New ArrayList
        Dim bForRestatement As Boolean = False
        Dim sMaturityToPrint As String = ""
        Dim sMaturityToLookFor As String = ""

        sMaturityToLookFor = Trim(moddata.samRecord(IND31_sMaturityDate))

        'Quarterly totals
        Dim dQuarterColumnB As Decimal = 0
        Dim dQuarterColumnC As Decimal = 0
        Dim dQuarterColumnD As Decimal = 0
        Dim dQuarterColumnE As Decimal = 0
        Dim dQuarterConvert As Decimal = 0
        Dim dQuarterInterest As Decimal = 0
        'Annual totals
        Dim dAnnualColumnB As Decimal = 0
        Dim dAnnualColumnC As Decimal = 0
        Dim dAnnualColumnD As Decimal = 0
        Dim dAnnualColumnE As Decimal = 0
        Dim dAnnualConvert As Decimal = 0
        Dim dAnnualInterest As Decimal = 0

        Dim bAccrueOnly As Boolean = False
        If moddata.samRecord(IND56_sAccruedFrom) <> "" AndAlso moddata.samRecord(IND57_dDeferralBeginningBalance) = "0" Then
            bAccrueOnly = True
        End If

        ' The message is cleared before the calculation. If it is non-empty afterwards, no period,
        ' totals or report rows are built, and the fill ends with only the starting rows and the
        ' trailing blank rows.
        ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
        Dim sWorkDate As String
        ' The quarter add-back field is rebuilt as the computed work date followed by four literal
        ' labels, joined with moddata.smdot and ended with moddata.smFeed.
        sWorkDate = ModReporting.pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(moddata.samRecord(IND3_sOriginationDate))
        moddata.samRecord(IND13_sQuarterAddBack) = sWorkDate & moddata.smdot & "sIncomeGL" & moddata.smdot & "sAccrualGL" & moddata.smdot _
        & "sParDebitGL" & moddata.smdot & "sParCreditGL" & moddata.smFeed
        ' The restatement date survives only for reports calls. When it is set, IND55 becomes
        ' "SL", which switches the column 3 headers to straight-line text and copies the note rate
        ' into column 10 of the starting-values row.
        If bIWasCalledByReports = False Then moddata.samRecord(IND53_sRestatementtotheDate) = ""
        If moddata.samRecord(IND53_sRestatementtotheDate) <> "" Then
            moddata.samRecord(IND55_sLine72) = "SL"
        Else
            moddata.samRecord(IND55_sLine72) = ""
        End If

        If bAccrueOnly = False Then
            ' The flag is True only for the duration of the modfunVALRERELPar2 call and False again
            ' afterwards; both branches make the same call.
            ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual = True
            aFASBConvertiblePar2Array = ModVALRERELPar2.modfunVALRERELPar2(bForRestatement, "", sMaturityToLookFor)
            ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual = False
        Else
            ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual = True
            aFASBConvertiblePar2Array = ModVALRERELPar2.modfunVALRERELPar2(bForRestatement, "", sMaturityToLookFor)
            ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual = False

        End If
        moddata.samRecord(IND43_sEarlyRedemptionDate) = ""
        Me.TboxNewCallDate.Text = ""
        moddata.samRecord(IND44_dEarlyRedemptionPricePct) = "100"
        Me.TboxNewCallPrice.Text = ""

        Try
            ' Headers change only when the calculation returned at least one period. Column 3
            ' reads "D=E-F" when income exceeds expense and "D=F-E" otherwise, including when the
            ' two are equal. Straight-line mode then replaces either text with "Days in Month".
            If aFASBConvertiblePar2Array.Count > 0 Then
                If dincome > dexpense Then
                    ListView1.Columns(3).Text = "D=E-F"
                Else
                    ListView1.Columns(3).Text = "D=F-E"
                End If
                If moddata.samRecord(IND55_sLine72) = "SL" Then
                    ListView1.Columns(3).Text = "Days in Month"
                End If
                Dim sATColumn3Text As String
                sATColumn3Text = "GAAP recognition"
                If moddata.samRecord(IND55_sLine72) = "SL" Then
                    sATColumn3Text = "Straight Line"
                    ListView1.Items(iLineVariableIndex).SubItems(10).Text = Format(dnoterate, "#.00000") & "%"
                End If

                ' Row 0 must already exist as a header row; its column 3 gets "GAAP recognition"
                ' or "Straight Line". If the row is missing, the access raises and the Catch below
                ' skips the rest of this block.
                ListView1.Items(0).SubItems(3).Text = sATColumn3Text

                If moddata.samRecord(IND31_sMaturityDate) = "" Then
                    Dim sPar2MaturityDate As String
                    sPar2MaturityDate = ""
                    If moddata.samRecord(IND22_sDueDate).Substring(3, 2) = "01" Then sPar2MaturityDate = moddata.samRecord(IND22_sDueDate)
                    If moddata.samRecord(IND43_sEarlyRedemptionDate) <> "" AndAlso moddata.samRecord(IND43_sEarlyRedemptionDate).Substring(3, 2) = "01" _
                    AndAlso ModFASB.bmACalledCallableBondRequiresASaleDate = False Then
                        sPar2MaturityDate = moddata.samRecord(IND43_sEarlyRedemptionDate)
                    End If

                    If bIWasCalledByReports = True AndAlso moddata.samRecord(IND59_sMonthEndMaturSellerCommentary) <> "" AndAlso moddata.samRecord(IND60_sMonthEndMaturityDate).Substring(0, 1) = "P" Then
                    End If

                End If
            End If

        Catch ex As Exception
        End Try
        bIShowedScheduleTerminationMessage = False
        ' Rows are built only when the calculation left no error message. Otherwise control goes
        ' straight to the trailing blank rows and the closing steps, which run in both cases.
        If Trim(ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage) = "" Then
            Dim dTotalDays As Double = 0
            Dim arrParLine() As String = Nothing

            Try
                ' A yield that CDec cannot read, including an empty one, is replaced with "0.00",
                ' so after this step the field holds text CDec can convert.
                Dim dxx As Decimal
                dxx = CDec(moddata.samRecord(IND36_dYieldPercentage))
            Catch
                moddata.samRecord(IND36_dYieldPercentage) = "0.00"
            End Try

            Dim dNoteRateForNewRepricingSchedule As Double = dnoterate
            Dim dParSchedulePrincipal As Double = dprincipal
            Dim dParSchedulePriorPrincipal As Double = 0
            Dim bWasIncreased As Boolean = False
            Dim iValueLine As Integer

            ' Each element is one period. The whole body is inside a Try, so a period with a field
            ' that cannot be parsed keeps the rows it already added, clears the chart list and
            ' hides LabelF6. The loop then moves on to the next period, which adds to the fresh
            ' chart list.
            For iLineNumber = 0 To aFASBConvertiblePar2Array.Count - 1
                Try
                    Dim dPaydownAmount As Double = 0
                    Dim dInnerColumn10 As Double = 0

                    ' The fields used below are: 0 the period date (MM/DD/YYYY); 1 to 4 columns B
                    ' to E; 5 to 7 the values shown in columns 6 to 8; 8 the day count; 12 a
                    ' maturity date; 13 the converted value; 14, 16 and 19 backslash-separated
                    ' detail for paydowns, rate changes and increases to par; and 15, 20 and 21
                    ' rates shown with a percent sign.
                    arrParLine = Split(CStr(aFASBConvertiblePar2Array(iLineNumber)), moddata.cmChar, -1, CompareMethod.Text)

                    ' Only the first period writes field 15 into column 11 of the starting-values
                    ' row, replacing the ending accretion placed there.
                    If iLineNumber = 0 Then ListView1.Items(irowcelltoupdate).SubItems(11).Text = arrParLine(15) & "%"

                    Dim sMonthLine As String = ""
                    Dim sWorkDateAsDate As Date
                    Dim sSecurityKey As String
                    Dim cInterestdetailstatement As ArrayList
                    Dim sLineYear As String
                    Dim dLineColumn5 As Double
                    Dim sLineDate As String
                    Dim dInterestColumn As Double
                    Dim dDeferralColumn As Double
                    Dim sWorkValue As String

                    Try
                        moddata.modfunGetAlphaMonthTickYear(arrParLine(0))
                        sLineYear = arrParLine(0).Substring(6, 4)
                        If CDbl(arrParLine(5)) <> 0 Then
                            dLineColumn5 = CDbl(arrParLine(5))
                        End If
                    Catch ex As Exception
                        ex.ToString()
                    End Try
                    sLineDate = arrParLine(0)
                    Try
                        ' A non-numeric day count is left out of the total rather than stopping
                        ' the period. The total appears in the "Totals: Days" label on the last
                        ' period.
                        dTotalDays += CDbl(arrParLine(8))
                    Catch ex As Exception
                        ex.ToString()
                    End Try

                    ' The label is the 1-based period number, the day count and the month text.
                    ' For example, the first period with 31 days begins "1) 31 " followed by the
                    ' word modfunPlural returns for 31. CInt on a non-numeric day count raises
                    ' here, so unlike the total above, it sends the period to the outer Catch.
                    sMonthLine = Format(iLineNumber + 1, "##0") & ") " & arrParLine(8) & " " & moddata.modfunPlural(CInt(arrParLine(8)), "day", "days") & ", " & moddata.modfunGetAlphaMonthTickYear(arrParLine(0))
                    Try
                        ' Column B is recomputed from C and D before it is displayed and totalled.
                        ' Under option D, or when record field 6 is "P", it is C plus D; otherwise
                        ' it is C minus D. With C at 1,000.00 and D at 250.00 that gives
                        ' "1,250.00" or "750.00". If either value will not convert, field 1 keeps
                        ' what the calculation returned.
                        If moddata.samRecord(IND64_sSAMMarkSweepOption) = "D" Then
                            arrParLine(1) = Format(CDbl(arrParLine(2)) + CDbl(arrParLine(3)), "#,##0.00")
                        Else
                            dInterestColumn = CDbl(arrParLine(2))
                            dDeferralColumn = CDbl(arrParLine(3))
                            If moddata.samRecord(6) = "P" Then
                                arrParLine(1) = Format(CDbl(arrParLine(2)) + CDbl(arrParLine(3)), "#,##0.00")
                                If moddata.samRecord(IND64_sSAMMarkSweepOption) = "N" Then
                                End If
                            Else
                                arrParLine(1) = Format(CDbl(arrParLine(2)) - CDbl(arrParLine(3)), "#,##0.00")
                                If moddata.samRecord(IND64_sSAMMarkSweepOption) = "N" Then
                                End If
                            End If
                        End If
                    Catch
                        sWorkValue = arrParLine(2)
                    End Try

                    moddata.samRecord(IND43_sEarlyRedemptionDate) = ""
                    Me.TboxNewCallDate.Text = ""
                    moddata.samRecord(IND44_dEarlyRedemptionPricePct) = "100"
                    Me.TboxNewCallPrice.Text = ""

                    ' The period date, combined with the IND70 key, forms the lookup key for both
                    ' the rate-change list and the paydown list below.
                    sWorkDateAsDate = moddata.modGetDate(arrParLine(0), True)
                    sSecurityKey = moddata.samRecord(IND70_SCallMaturityFromExcel)

                    If ModFASB.alFASBUSCPar2RateChangeNumbers.Count > 0 Then
                        'The rate change key is the security, then yyyy mm.
                        Dim svcDate As String
                        Dim iRateChangeIndex As Integer
                        Dim arr1234() As String
                        svcDate = sSecurityKey
                        svcDate &= moddata.smdot & Format(sWorkDateAsDate.Year, "0000") & Format(sWorkDateAsDate.Month, "00")
                        ' IndexOf finds the first matching key, so at most one rate-change row is
                        ' shown per period. The rates list is read at the same index, so the two
                        ' lists must stay parallel. Each entry splits on smdot into a description,
                        ' a date and the new rate.
                        iRateChangeIndex = ModFASB.alFASBUSCPar2RateChangeNumbers.IndexOf(svcDate)
                        If iRateChangeIndex >= 0 Then
                            arr1234 = Split(CStr(ModFASB.alFASBUSCPar2RateChangeRates(iRateChangeIndex)), moddata.smdot, -1, CompareMethod.Text)

                            ' A change dated in a year before the origination year is not shown.
                            ' The row is marked "Pro-rated" unless the change falls on day 01 or
                            ' carries "@EOM". After six blank cells, its columns 9 to 11 show the
                            ' new rate and the period's fields 21 and 15.
                            If moddata.modDateYYYY(arr1234(1)) >= moddata.modDateYYYY(moddata.samRecord(IND3_sOriginationDate)) Then
                                lvi = ModListView.pfunLVNewWHITEFiller("   " & moddata.ShowAnyDate(arr1234(1)) & " " & arr1234(0))
                                Dim ix As Integer = 0
                                lvi.SubItems.Add("")
                                If arr1234(1).Substring(3, 2) <> "01" And InStr(arr1234(1), "@EOM") = 0 Then
                                    lvi.SubItems.Add("Pro-rated")
                                Else
                                    lvi.SubItems.Add("")
                                End If
                                For ix = 3 To 8
                                    lvi.SubItems.Add("")
                                Next
                                lvi.SubItems.Add(arr1234(2) & "%")
                                lvi.SubItems.Add(arrParLine(21) & "%")
                                lvi.SubItems.Add(arrParLine(15) & "%")

                                ' With bTotalsOnly set, detail rows are built but not added, while
                                ' the period's totals are still accumulated.
                                If bTotalsOnly = False Then ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                        End If
                    End If

                    'Paydown amount line in Column F
                    If ModFASB.alFASBUSCPar2PaydownNumbers.Count > 0 Then
                        Dim svcdate1 As String
                        Dim ibbc1377 As Integer
                        Dim arrPaydownInfo() As String
                        svcdate1 = sSecurityKey
                        svcdate1 &= moddata.smdot & Format(sWorkDateAsDate.Year, "0000") & Format(sWorkDateAsDate.Month, "00")
                        ' Paydowns are looked up the same way as rate changes, in a parallel pair
                        ' of paydown lists. The amount is the third smdot piece, and paydowns
                        ' dated in a year before the origination year are skipped.
                        ibbc1377 = ModFASB.alFASBUSCPar2PaydownNumbers.IndexOf(svcdate1)
                        If ibbc1377 >= 0 Then
                            arrPaydownInfo = Split(CStr(ModFASB.alFASBUSCPar2PaydownAmounts(ibbc1377)), moddata.smdot, -1, CompareMethod.Text)

                            If moddata.modDateYYYY(arrPaydownInfo(1)) >= moddata.modDateYYYY(moddata.samRecord(IND3_sOriginationDate)) Then
                                lvi = ModListView.pfunLVNewWHITEFiller("   " & moddata.ShowAnyDate(arrPaydownInfo(1)) & " " & arrPaydownInfo(0))
                                dPaydownAmount = CDbl(arrPaydownInfo(2))
                                ' Under option D the amount lands in column 3 and is added to the
                                ' quarterly and annual column D sums, even when bTotalsOnly hides
                                ' the row. Otherwise three more blanks move it to column 6 and it
                                ' is negated, so a paydown of 5,000 is passed to modbrackets as
                                ' -5000.
                                If moddata.samRecord(IND64_sSAMMarkSweepOption) = "D" Then
                                    lvi.SubItems.Add("")
                                    dQuarterColumnD += CDec(dPaydownAmount)
                                    dAnnualColumnD += CDec(dPaydownAmount)
                                Else
                                    lvi.SubItems.Add("")
                                End If
                                lvi.SubItems.Add("")
                                If moddata.samRecord(IND64_sSAMMarkSweepOption) <> "D" Then
                                    lvi.SubItems.Add("")
                                    lvi.SubItems.Add("")
                                    lvi.SubItems.Add("")
                                    dPaydownAmount *= -1
                                End If
                                If bTotalsOnly = False Then
                                    lvi.SubItems.Add(moddata.modbrackets(dPaydownAmount))
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                End If
                            End If
                        End If
                    End If

                    cInterestdetailstatement = New ArrayList

                    ' Up to three detail entries can follow the period row: a rate change in field
                    ' 16, a paydown or reduction to par in field 14, and an increase to par in
                    ' field 19. Each adds at most one key made of yyyyMMdd plus a letter, sliced
                    ' from the MM/DD/YYYY text that ChangeToMDY is expected to return.
                    If UBound(arrParLine) > 15 Then
                        Dim arrAccelerationInfo() As String
                        arrAccelerationInfo = Split(arrParLine(16), "\", -1, CompareMethod.Text)
                        'check for acceleration
                        If Trim(arrAccelerationInfo(0)) <> "" Then
                            ' Only the text before the first space of the first backslash piece is
                            ' taken as the date.
                            Dim sScreenDay As String = moddata.ChangeToMDY(Split(arrAccelerationInfo(0), " ")(0))
                            Dim sSortKey As String = sScreenDay.Substring(6, 4) & sScreenDay.Substring(0, 2) & sScreenDay.Substring(3, 2) & "R"
                            cInterestdetailstatement.Add(sSortKey)
                        End If
                    End If
                    If UBound(arrParLine) > 13 Then
                        Dim tt As String = arrParLine(14)
                        Dim ArrParReductionLine1() As String = Split(arrParLine(14), "\", -1, CompareMethod.Text)
                        If Trim(ArrParReductionLine1(0)) <> "" Then
                            Dim sScreenDay As String = moddata.ChangeToMDY(ArrParReductionLine1(1))
                            Dim sSortKey As String = sScreenDay.Substring(6, 4) & sScreenDay.Substring(0, 2) & sScreenDay.Substring(3, 2) & "P"
                            cInterestdetailstatement.Add(sSortKey)
                        End If
                    End If

                    If UBound(arrParLine) > 18 Then
                        Dim arrIncreaseToPar() As String

                        arrIncreaseToPar = Split(arrParLine(19), "\", -1, CompareMethod.Text)
                        ' An increase entry needs a second piece, its date, before a key is made.
                        If Trim(arrIncreaseToPar(0)) <> "" AndAlso UBound(arrIncreaseToPar) > 0 Then
                            Dim sScreenDay As String = moddata.ChangeToMDY(arrIncreaseToPar(1))
                            Dim sSortKey As String = sScreenDay.Substring(6, 4) & sScreenDay.Substring(0, 2) & sScreenDay.Substring(3, 2) & "I"
                            cInterestdetailstatement.Add(sSortKey)
                        End If
                    End If

                    If cInterestdetailstatement.Count > 0 Then
                        ' Sorting orders the detail rows by date and, on the same date, by letter,
                        ' so an increase (I) comes before a paydown (P) and a paydown before a
                        ' rate change (R). Character 8 of each key is the letter that selects the
                        ' block below.
                        cInterestdetailstatement.Sort()
                        Dim ix12 As Integer = 0
                        Dim sRCPControlsRV As String
                        For ix12 = 0 To cInterestdetailstatement.Count - 1
                            sRCPControlsRV = CStr(cInterestdetailstatement(ix12)).Substring(8, 1)

                            ' The rate-change detail row shows its first backslash piece as
                            ' written. "Pro-rated" is added unless the fourth piece's day is 01 or
                            ' the text carries "@EOM", and columns 9 to 11 get the period's fields
                            ' 20, 21 and 15. bWasIncreased is set whether or not the row is added,
                            ' and it drives the report notes at the end.
                            If UBound(arrParLine) > 15 And sRCPControlsRV = "R" Then
                                Try
                                    If arrParLine(16) <> "" Then
                                        Dim aRCPRow() As String
                                        aRCPRow = Split(arrParLine(16), "\", -1, CompareMethod.Text)
                                        If Trim(aRCPRow(0)) <> "" Then
                                            Dim sScreenDay As String = aRCPRow(0)
                                            lvi = ModListView.pfunLVNewWHITEFiller("   " & sScreenDay)
                                            lvi.UseItemStyleForSubItems = False
                                            With lvi
                                                .SubItems.Add("")

                                                If aRCPRow(3).Substring(3, 2) <> "01" And InStr(sScreenDay, "@EOM") = 0 Then
                                                    .SubItems.Add("Pro-rated")
                                                Else
                                                    .SubItems.Add("")

                                                End If

                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add(arrParLine(20) & "%")
                                                .SubItems.Add(arrParLine(21) & "%")
                                                .SubItems.Add(arrParLine(15) & "%")
                                            End With

                                            bWasIncreased = True
                                            If bTotalsOnly = False Then ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)

                                        End If
                                    End If
                                Catch ex As Exception
                                    ex.ToString()
                                End Try

                            End If
                            ' Paydown or reduction-to-par detail comes from field 14, split on
                            ' backslashes. Piece 0 is the description, 1 the date, 2 the amount
                            ' and 4 the accelerated recognition. Piece 6 is an as-of date, 7 and 8
                            ' are inner balances, 9 is the column 2 text, 10 to 14 are inner
                            ' amounts, and 15 is a label suffix.
                            If UBound(arrParLine) > 13 And sRCPControlsRV = "P" AndAlso Trim(arrParLine(14)) <> "" Then

                                Try
                                    Dim aRCPRow() As String
                                    aRCPRow = Split(arrParLine(14), "\", -1, CompareMethod.Text)

                                    Dim stLineWithAccel As String
                                    stLineWithAccel = "  " & aRCPRow(1) & "  " & aRCPRow(0) & "   ReductionToPar:" _
                                    & aRCPRow(2) & "   NewPar:" & aRCPRow(3) & "   AcceleratedRecognition:" & aRCPRow(4)

                                    'Put inner month balances line here.
                                    If Trim(aRCPRow(7)) <> "" Then
                                        Dim stccbb As Double

                                        stccbb = 0
                                        Try
                                            stccbb = CDbl(aRCPRow(4))
                                        Catch ex As Exception
                                            stccbb = 0
                                        End Try
                                        ' The inner-balances row needs a non-blank piece 7 and a
                                        ' non-zero accelerated recognition; an unreadable piece 4
                                        ' counts as zero. The row is never added under option D.
                                        If stccbb <> 0 Then
                                            lvi = ModListView.pfunLVNewWHITEFiller("   Inner month balances")

                                            lvi.UseItemStyleForSubItems = False
                                            With lvi
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("as of: " & aRCPRow(6))
                                                .SubItems.Add(aRCPRow(7))
                                                .SubItems.Add(aRCPRow(8))
                                                For i2773 As Integer = 0 To 0
                                                Next
                                            End With

                                            If moddata.samRecord(IND64_sSAMMarkSweepOption) <> "D" AndAlso bTotalsOnly = False Then
                                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                            End If
                                        End If
                                    End If

                                    Dim sDayOfRecalcChange As String
                                    sDayOfRecalcChange = aRCPRow(0)

                                    lvi = ModListView.pfunLVNewWHITEFiller("   " & moddata.ShowAnyDate(aRCPRow(1)) & " " & aRCPRow(0))
                                    ' A description carrying "@EOM" gets a short row: five blanks,
                                    ' then the amount negated in column 6. Otherwise the full row
                                    ' is built, with the accelerated-recognition text in column 3
                                    ' when piece 4 is non-zero.
                                    If InStr(aRCPRow(0), "@EOM") > 0 Then
                                        lvi.SubItems.Add("")
                                        lvi.SubItems.Add("")
                                        lvi.SubItems.Add("")
                                        lvi.SubItems.Add("")
                                        lvi.SubItems.Add("")
                                        dPaydownAmount = CDbl(aRCPRow(2))
                                        lvi.SubItems.Add(moddata.modbrackets(dPaydownAmount * -1))
                                    Else
                                        If UBound(aRCPRow) > 14 Then lvi.SubItems(0).Text &= aRCPRow(15)
                                        lvi.UseItemStyleForSubItems = False
                                        With lvi
                                            If moddata.samRecord(IND64_sSAMMarkSweepOption) = "D" Then
                                                .SubItems.Add("")
                                                ' Under option D the period's field 3 is zeroed
                                                ' here, before the period row and every total read
                                                ' it. The reduction amount is added to the
                                                ' quarterly, annual and grand column D totals
                                                ' instead. With field 3 at 400 and a reduction of
                                                ' 1,000, the D totals grow by 1,000, not 1,400.
                                                arrParLine(3) = "0.00"
                                            Else
                                                .SubItems.Add("")
                                            End If
                                            .SubItems.Add(aRCPRow(9))
                                            If CDbl(aRCPRow(4)) <> 0 Then
                                                .SubItems.Add("Accelerated Recognition " & aRCPRow(4))
                                            ElseIf moddata.samRecord(IND64_sSAMMarkSweepOption) = "D" Then
                                                .SubItems.Add(aRCPRow(2))
                                            Else
                                                .SubItems.Add("")
                                            End If
                                            .SubItems.Add("")
                                            dPaydownAmount = CDbl(aRCPRow(2))
                                            If moddata.samRecord(IND64_sSAMMarkSweepOption) = "D" Then
                                                dQuarterColumnD += CDec(dPaydownAmount)
                                                dAnnualColumnD += CDec(dPaydownAmount)
                                                dTotalColumnD += CDec(dPaydownAmount)
                                            End If
                                            .SubItems.Add("")
                                            ' Outside option D the amount is negated for column 6,
                                            ' so a reduction of 1,000 is passed to modbrackets as
                                            ' -1000; a zero amount stays zero.
                                            If moddata.samRecord(IND64_sSAMMarkSweepOption) <> "D" Then
                                                If moddata.samRecord(IND64_sSAMMarkSweepOption) <> "D" Then
                                                    If dPaydownAmount <> 0 Then
                                                        dPaydownAmount *= -1
                                                    End If
                                                    .SubItems.Add(moddata.modbrackets(dPaydownAmount))
                                                End If
                                            Else
                                                .SubItems.Add("")
                                            End If
                                            .SubItems.Add("")

                                            Dim dColumn11 As Double
                                            Dim dColumn12 As Double
                                            Dim dColumn14 As Double
                                            Dim dInnerTotal As Double
                                            Dim bShowInnerBalances As Boolean
                                            dColumn11 = 0
                                            dColumn12 = 0
                                            ' Inner amounts are read only when piece 13 exists. If
                                            ' any of pieces 10, 11, 12 or 14 fails to convert,
                                            ' pieces 10 to 12 all count as 0, which leaves the
                                            ' interest cells blank.
                                            If UBound(aRCPRow) > 12 Then
                                                Try
                                                    dInnerColumn10 = CDbl(aRCPRow(10))
                                                    dColumn11 = CDbl(aRCPRow(11))
                                                    dColumn12 = CDbl(aRCPRow(12))
                                                    dColumn14 = CDbl(aRCPRow(14))
                                                Catch ex As Exception
                                                    ex.ToString()
                                                    dInnerColumn10 = 0
                                                    dColumn11 = 0
                                                    dColumn12 = 0
                                                End Try
                                            End If
                                            ' A positive sum of pieces 10 to 12 is added to the
                                            ' quarterly, annual and grand interest totals. It is
                                            ' shown in column 13, with the date in column 14 and
                                            ' piece 13 as "[Actual= ...]" in column 15. While
                                            ' bShowInnerBalances stays True, column 11 shows
                                            ' pieces 10 and 11 combined and negated: 100, 50 and
                                            ' 25 give "175.00" and "-150.00". A sum of zero or
                                            ' less leaves only columns 8 to 10, all blank.
                                            dInnerTotal = dInnerColumn10 + dColumn11 + dColumn12
                                            If dInnerTotal > 0 Then
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                dInnerColumn10 += dColumn11
                                                .SubItems.Add("")
                                                dQuarterInterest += CDec(dInnerTotal)
                                                dAnnualInterest += CDec(dInnerTotal)
                                                dTotalInterestPayments += dInnerTotal
                                                bShowInnerBalances = True
                                                If moddata.modDateYYMM(sCallDate) = moddata.modDateYYMM(aRCPRow(6)) AndAlso moddata.modDateYYYY(sCallDate) < moddata.modDateYYYY(aRCPRow(6)) Then
                                                    bShowInnerBalances = False
                                                End If
                                                If bShowInnerBalances = False Then
                                                    .SubItems.Add("")
                                                ElseIf dInnerColumn10 <> 0 Then
                                                    .SubItems.Add(Format(dInnerColumn10 * -1, "#,##0.00"))
                                                Else
                                                    .SubItems.Add("")
                                                End If
                                                If bShowInnerBalances = False Then
                                                    If dColumn12 <> 0 Then
                                                        If sCallDate.Substring(3, 2) = "01" Then
                                                            lvi.SubItems(lvi.SubItems.Count - 1).Text = Format(dColumn12 * -1, "#,##0.00")
                                                            .SubItems.Add("")
                                                        Else
                                                            .SubItems.Add(Format(dColumn12 * -1, "#,##0.00"))
                                                        End If
                                                    Else
                                                        .SubItems.Add("")
                                                    End If
                                                Else
                                                    .SubItems.Add("")
                                                End If
                                                If dInnerTotal <> 0 Then
                                                    .SubItems.Add(Format(dInnerTotal, "#,##0.00"))
                                                    .SubItems.Add(moddata.ShowAnyDate(aRCPRow(1)))
                                                    .SubItems.Add("[Actual= " & aRCPRow(13) & "]")
                                                Else
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                End If
                                                If bShowInnerBalances = False Then
                                                    dInnerColumn10 = 0
                                                End If
                                            Else
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                                .SubItems.Add("")
                                            End If
                                        End With
                                    End If
                                    ' The row is added only after all its cells are set. The
                                    ' accelerated-recognition and new-par pieces are summed
                                    ' whether or not the row is shown, and the accelerated total
                                    ' is printed only in the report notes.
                                    If bTotalsOnly = False Then ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                    Try
                                        dAccelRecognitionTotal += CDbl(aRCPRow(4))
                                        dNewParTotal += CDbl(aRCPRow(5))
                                    Catch ex As Exception
                                        ex.ToString()
                                    End Try
                                Catch ex As Exception
                                    ex.ToString()
                                End Try

                            End If
                            ' Increase-to-par detail comes from field 19, split on backslashes. It
                            ' can add an inner-balances row when piece 9 is non-blank and a
                            ' new-fee row when piece 13 exists and is non-blank. It then adds the
                            ' "to Par" row, with piece 9 in column 2 and piece 2 in column 6. The
                            ' first cell of each of these rows is shaded with the label control
                            ' color.
                            If UBound(arrParLine) > 18 And sRCPControlsRV = "I" AndAlso Trim(arrParLine(19)) <> "" Then
                                Try
                                    Dim arrIncreaseRow() As String
                                    arrIncreaseRow = Split(arrParLine(19), "\", -1, CompareMethod.Text)
                                    Dim stLineWithIncrease As String
                                    stLineWithIncrease = arrIncreaseRow(1) & "  " & arrIncreaseRow(0) & "   IncreaseToPar" & arrIncreaseRow(2) _
                                    & "   NewPar:" & arrIncreaseRow(3) & "   AcceleratedRecognition:" & arrIncreaseRow(4)

                                    If Trim(arrIncreaseRow(9)) <> "" Then
                                        lvi = ModListView.pfunLVNewWHITEFiller("   Inner month balances")
                                        lvi.UseItemStyleForSubItems = False
                                        With lvi
                                            .SubItems.Add(arrIncreaseRow(5))
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("")
                                            .SubItems.Add("as of " & arrIncreaseRow(6))
                                            .SubItems.Add(arrIncreaseRow(9))
                                            .SubItems.Add(arrIncreaseRow(10))
                                            For iBackColorIndex As Integer = 0 To 0
                                                .SubItems(iBackColorIndex).BackColor = ModColor.FColors.LblControl.BackColor
                                            Next
                                        End With
                                        If bTotalsOnly = False Then ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                    End If

                                    If UBound(arrIncreaseRow) > 12 Then
                                        Try
                                            If Trim(arrIncreaseRow(13)) <> "" Then
                                                Dim stChangeSchedule As String
                                                stChangeSchedule = arrIncreaseRow(0)
                                                ' When bmBondsCanHaveCHANGES is set, "#" characters
                                                ' are removed from the description before it is
                                                ' shown; the "to Par" row does the same.
                                                If ModFASBClients.bmBondsCanHaveCHANGES = True Then stChangeSchedule = arrIncreaseRow(0).Replace("#", "")
                                                lvi = ModListView.pfunLVNewWHITEFiller("   " & arrIncreaseRow(1) & " " & stChangeSchedule & " New fee")
                                                lvi.UseItemStyleForSubItems = False
                                                With lvi
                                                    .SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add("")
                                                    .SubItems.Add("NewFee" & arrIncreaseRow(13))
                                                    .SubItems.Add(arrIncreaseRow(12))
                                                    .SubItems.Add(arrIncreaseRow(14))
                                                End With
                                                If bTotalsOnly = False Then ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)

                                            End If
                                        Catch ex As Exception
                                            ex.ToString()
                                        End Try
                                    End If

                                    Dim sLineXX18 As String
                                    sLineXX18 = arrIncreaseRow(0)

                                    If ModFASBClients.bmBondsCanHaveCHANGES = True Then
                                        sLineXX18 = arrIncreaseRow(0).Replace("#", "")
                                    End If
                                    lvi = ModListView.pfunLVNewWHITEFiller("   " & arrIncreaseRow(1) & " " & sLineXX18 & " to Par")

                                    ' Piece 15, when present, is appended to the label, as it is
                                    ' for reduction rows.
                                    If UBound(arrIncreaseRow) > 14 Then lvi.SubItems(0).Text &= arrIncreaseRow(15)
                                    lvi.UseItemStyleForSubItems = False
                                    With lvi
                                        .SubItems(0).BackColor = ModColor.FColors.LblControl.BackColor
                                        .SubItems.Add("")
                                        .SubItems.Add(arrIncreaseRow(9))
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                        .SubItems.Add(arrIncreaseRow(2) & " Increase To Par")
                                    End With
                                    If bTotalsOnly = False Then ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                Catch ex As Exception
                                    ex.ToString()
                                End Try

                            End If
                        Next
                    End If

                    ' Under option D, field 19 is also split on smdot, separately from the
                    ' backslash split above. Pieces 3 to 6 become the four values shown in columns
                    ' 12 to 15, and piece 7 becomes the decrement total for column 16. Piece 6 is
                    ' added to the grand, quarterly and annual interest totals, and field 2 is
                    ' added to the running principal shown in column 17. Fewer than eight pieces
                    ' send the period to the outer Catch.
                    Dim aFASBConvertiblePar2CircularArray(4) As Double
                    Dim sDecrementTotal As String = ""
                    If moddata.samRecord(IND64_sSAMMarkSweepOption) = "D" Then
                        Dim aDeltaArray() As String
                        aDeltaArray = Split(arrParLine(19), moddata.smdot, -1, CompareMethod.Text)

                        aFASBConvertibleLines(0) = CDbl(aDeltaArray(2))
                        aFASBConvertibleLines(1) = CDbl(arrParLine(2))
                        aFASBConvertibleLines(2) = CDbl(aDeltaArray(0))

                        aFASBConvertiblePar2CircularArray(1) = CDbl(aDeltaArray(3))
                        aFASBConvertiblePar2CircularArray(2) = CDbl(aDeltaArray(4))
                        aFASBConvertiblePar2CircularArray(3) = CDbl(aDeltaArray(5))
                        aFASBConvertiblePar2CircularArray(4) = CDbl(aDeltaArray(6))
                        sDecrementTotal = Trim(aDeltaArray(7))
                        dTotalInterestPayments += aFASBConvertiblePar2CircularArray(4)
                        dParSchedulePriorPrincipal += CDbl(arrParLine(2))
                        dQuarterInterest += CDec(aFASBConvertiblePar2CircularArray(4))
                        dAnnualInterest += CDec(aFASBConvertiblePar2CircularArray(4))
                    End If

                    ' Zero amounts appear as blank cells. CDec raises on an empty field, which
                    ' sends the period to the outer Catch before this row is added.
                    lvi = ModListView.pfunLVNewWHITEFiller(sMonthLine)
                    With lvi
                        If CDec(arrParLine(1)) <> 0 Then
                            .SubItems.Add(arrParLine(1))
                        Else
                            .SubItems.Add("")
                        End If
                        ' On the final period under the D option, column C shows the running sum
                        ' of C, which already includes this period; with 100, 200 and 300 in C the
                        ' last row shows 600.00.
                        Dim sColumnC As String = arrParLine(2)
                        If moddata.samRecord(IND64_sSAMMarkSweepOption) = "D" AndAlso iLineNumber >= aFASBConvertiblePar2Array.Count - 1 Then
                            sColumnC = Format(dParSchedulePriorPrincipal, "#,##0.00")
                        End If
                        If CDec(sColumnC) <> 0 Then
                            .SubItems.Add(sColumnC)
                        Else
                            .SubItems.Add("")
                        End If
                        ' Column 3 stays blank on period rows under option D, where amounts in
                        ' that column come from the paydown and reduction rows.
                        If CDec(arrParLine(3)) <> 0 Then
                            If moddata.samRecord(IND64_sSAMMarkSweepOption) = "D" Then
                                .SubItems.Add("")
                            Else
                                .SubItems.Add(arrParLine(3))
                            End If
                        Else
                            .SubItems.Add("")
                        End If
                        If CDec(arrParLine(4)) <> 0 Then
                            .SubItems.Add(arrParLine(4))
                        Else
                            .SubItems.Add("")
                        End If
                        ' Column 5 shows field 13 reformatted with thousands separators, while
                        ' column 6 shows field 5 exactly as returned.
                        .SubItems.Add(Format(CDbl(arrParLine(13)), "#,##0.00"))
                        .SubItems.Add(arrParLine(5))
                        Try
                            Dim dColumn5 As Double = CDbl(arrParLine(5))
                            If dColumn5 <> dParSchedulePrincipal Then
                                dParSchedulePrincipal = dColumn5
                            End If
                        Catch ex As Exception
                            ex.ToString()
                        End Try
                        sConvertibleValue = ""
                        If CDec(arrParLine(6)) <> 0 Then
                            .SubItems.Add(arrParLine(6))
                        Else
                            .SubItems.Add("")
                        End If
                        If CDec(arrParLine(7)) <> 0 Then
                            .SubItems.Add(arrParLine(7))
                        Else
                            .SubItems.Add("")
                        End If
                        .SubItems.Add(arrParLine(20) & "%")
                        .SubItems.Add(arrParLine(21) & "%")
                        .SubItems.Add(arrParLine(15) & "%")
                        ' Under option D the label gains "  Interest Payment" only when a
                        ' decrement total is present and the payment value is non-zero. Columns 12
                        ' to 17 are then filled in the same order as the header labels.
                        If moddata.samRecord(IND64_sSAMMarkSweepOption) = "D" Then
                            If Trim(sDecrementTotal) <> "" And Not (aFASBConvertiblePar2CircularArray(4) = 0) Then
                                lvi.Text &= "  Interest Payment"
                            End If
                            Dim iInterestColumn As Integer = 0
                            For iInterestColumn = 1 To 4
                                .SubItems.Add(moddata.modbracketsBlank(aFASBConvertiblePar2CircularArray(iInterestColumn)))
                            Next
                            .SubItems.Add(sDecrementTotal)
                            .SubItems.Add(moddata.modbracketsBlank(dParSchedulePriorPrincipal))
                        End If
                        If bTotalsOnly = False Then ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        ' These balances are overwritten for each period, so after the loop they
                        ' hold the last period's fields 6 and 7. If a field will not convert, the
                        ' remaining assignments for that period are skipped.
                        Try
                            dQuarterlyDeferralBalance = CDbl(arrParLine(6))
                            dQuarterlyBookValue = CDbl(arrParLine(7))
                            dAnnualDeferralBalance = CDbl(arrParLine(6))
                            dAnnualBookValue = CDbl(arrParLine(7))
                        Catch ex As Exception
                            ex.ToString()
                        End Try
                    End With

                    Try
                        ' A negative column D is shaded with the error color. The first time this
                        ' happens, row 2 column 3 gets "(Red: Opposite of typical)"; if the list
                        ' has no such row, only the note is lost.
                        If CDbl(arrParLine(3)) < 0 Then
                            lvi.UseItemStyleForSubItems = False
                            lvi.SubItems(3).BackColor = ModColor.FColors.LblError.BackColor
                            If bNegativeNumberShownInRed = False Then
                                Try
                                    ListView1.Items(2).SubItems(3).Text = "(Red: Opposite of typical)"
                                Catch ex As Exception
                                    ex.ToString()
                                End Try
                                bNegativeNumberShownInRed = True
                            End If
                        ElseIf CDec(arrParLine(3)) <> 0 Then
                            If moddata.samRecord(IND64_sSAMMarkSweepOption) = "D" Then
                            End If
                        End If
                    Catch ex As Exception
                        ex.ToString()
                    End Try

                    ' The quarterly and annual sums add fields 1 to 4 and field 13 as Decimal, one
                    ' set for each subtotal level, after any option D zeroing of field 3.
                    dQuarterColumnB += CDec(arrParLine(1))
                    dQuarterColumnC += CDec(arrParLine(2))
                    dQuarterColumnD += CDec(arrParLine(3))
                    dQuarterColumnE += CDec(arrParLine(4))
                    dQuarterConvert += CDec(arrParLine(13))
                    dQuarterInterest += 0
                    dAnnualColumnB += CDec(arrParLine(1))
                    dAnnualColumnC += CDec(arrParLine(2))
                    dAnnualColumnD += CDec(arrParLine(3))
                    dAnnualColumnE += CDec(arrParLine(4))
                    dAnnualConvert += CDec(arrParLine(13))
                    dAnnualInterest += 0

                    Dim sGraphDate As String
                    Dim sGraphDescription As String
                    sMonthLine = arrParLine(0)
                    ' The chart date is the year, the month number and the month name, then "/"
                    ' and the day count: a period dated MM/DD/YYYY with 30 days gives "YYYY-MM ",
                    ' the full month name, then "/30". The description and columns 1 to 7 are read
                    ' back from the last row of the list, which is this period's row unless
                    ' bTotalsOnly kept that row out.
                    sGraphDate = arrParLine(0).Substring(6, 4) & "-" & arrParLine(0).Substring(0, 2) & " " & moddata.modFunGetAlphaFullMonth(arrParLine(0))
                    sGraphDate &= "/" & arrParLine(8)
                    sGraphDescription = ListView1.Items(ListView1.Items.Count - 1).SubItems(0).Text
                    sLineToWrite = "1" & moddata.cmChar & sGraphDate & moddata.cmChar & sGraphDescription & moddata.cmChar & "0"
                    Dim iGraphColumn As Integer = 0
                    For iGraphColumn = 1 To 7
                        sLineToWrite &= moddata.cmChar & ListView1.Items(ListView1.Items.Count - 1).SubItems(iGraphColumn).Text
                    Next
                    ModListView.alGraph.Add(sLineToWrite)

                    ' Blank or non-decimal values in fields 1 to 4 are set to "0", so the CDbl
                    ' grand totals below cannot raise on them.
                    Dim iDigit As Integer = 0
                    Dim decCheck As Decimal
                    For iDigit = 1 To 4
                        If Trim(arrParLine(iDigit)) = "" Then
                            arrParLine(iDigit) = "0"
                        Else
                            Try
                                decCheck = CDec(arrParLine(iDigit))
                            Catch ex As Exception
                                ex.ToString()
                                arrParLine(iDigit) = "0"
                            End Try
                        End If
                    Next
                    dTotalColumnB += CDbl(arrParLine(1))
                    dTotalColumnC += CDbl(arrParLine(2))
                    dTotalColumnD += CDbl(arrParLine(3))
                    dTotalColumnE += CDbl(arrParLine(4))
                    dTotalConvert += CDbl(arrParLine(13))

                    Dim bIsLastLine As Boolean
                    bIsLastLine = False
                    If iLineNumber = aFASBConvertiblePar2Array.Count - 1 Then
                        bIsLastLine = True
                    End If
                    Try
                        ' psubQuarterlyTotals receives the period date and both sets of sums, and
                        ' when it returns True the quarterly sums restart at zero. The annual sums
                        ' restart when the period's month equals iEndingFiscalMonth, after they
                        ' have been passed in. So with a fiscal year ending in month 12, a
                        ' December period is counted in the year it closes.
                        If psubQuarterlyTotals(bShowQuarterlyTotals, ListView1, bIsLastLine, iEndingFiscalMonth, arrParLine(0), _
                            dQuarterColumnB, dQuarterColumnC, dQuarterColumnD, dQuarterColumnE, dQuarterConvert, dQuarterInterest, _
                            dAnnualColumnB, dAnnualColumnC, dAnnualColumnD, dAnnualColumnE, dAnnualConvert, dAnnualInterest) Then
                            dQuarterColumnB = 0
                            dQuarterColumnC = 0
                            dQuarterColumnD = 0
                            dQuarterColumnE = 0
                            dQuarterConvert = 0
                            dQuarterInterest = 0
                        End If
                        If iEndingFiscalMonth = CInt(arrParLine(0).Substring(0, 2)) Then
                            dAnnualColumnB = 0
                            dAnnualColumnC = 0
                            dAnnualColumnD = 0
                            dAnnualColumnE = 0
                            dAnnualConvert = 0
                            dAnnualInterest = 0
                        End If
                    Catch ex As Exception
                        ex.ToString()
                    End Try

                    ' Only the last period adds the totals row, so a failure earlier in that
                    ' period's steps leaves the schedule without one. Format with "#" shows a zero
                    ' day total as "Totals: Days " with no digits.
                    If iLineNumber = aFASBConvertiblePar2Array.Count - 1 Then
                        lvi = ModListView.pfunLVNewWHITEFiller("Totals: Days " & Format(dTotalDays, "#"))
                        lvi.UseItemStyleForSubItems = False
                        With lvi
                            .SubItems.Add(Format(dTotalColumnB, "#,##0.00"))
                            .SubItems.Add(Format(dTotalColumnC, "#,##0.00"))
                            .SubItems.Add(Format(dTotalColumnD, "#,##0.00"))
                            .SubItems.Add(Format(dTotalColumnE, "#,##0.00"))
                            ' The converted total is shown only for convertible bonds or when
                            ' bmVALRERELPar2 is set.
                            If bDoingAConvertibleBond Or ModFASB.bmVALRERELPar2 Then
                                sConvertibleValue = Format(dTotalConvert, "#,##0.00")
                            Else
                                sConvertibleValue = ""
                            End If
                            .SubItems.Add(sConvertibleValue)
                            .SubItems.Add("")
                            ' In straight-line mode, the column E total and the converted total in
                            ' columns 4 and 5 are blanked after being added.
                            If ModFASB.bmVALREREL72DoingStraightLine = True Then
                                lvi.SubItems(4).Text = ""
                                lvi.SubItems(5).Text = ""
                            End If
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            ' Under option D, six more cells keep the row aligned with columns 12
                            ' to 17. The interest total sits in column 15, under the fourth
                            ' interest value of the period rows.
                            If moddata.samRecord(IND64_sSAMMarkSweepOption) = "D" Then
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add(Format(dTotalInterestPayments, "#,##0.00"))
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End If
                        End With
                        ' Every cell gets the totals color first, so the error color for a
                        ' negative column D total, applied next, overrides it.
                        For iSubItem As Integer = 0 To lvi.SubItems.Count - 1
                            lvi.SubItems(iSubItem).BackColor = ModColor.ModColorST4
                        Next
                        Try
                            If dTotalColumnD < 0 Then
                                lvi.SubItems(3).BackColor = ModColor.FColors.LblError.BackColor
                            End If
                        Catch ex As Exception
                            ex.ToString()
                        End Try
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        If dPriceToCallBond <> 0 Then
                            lvi = ModListView.pfunLVNewWHITEFiller("Purchased Interest:")
                            With lvi
                                .SubItems.Add("")
                                .SubItems.Add(moddata.samRecord(IND45_dPurchasedInterest))
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                                .SubItems.Add("")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        End If
                        Try
                            If UBound(arrParLine) > 11 Then
                                sMaturityToPrint = moddata.ShowAnyDate(arrParLine(12))
                            End If
                        Catch ex As Exception
                            ex.ToString()
                            sMaturityToPrint = ""
                        End Try
                        Exit For
                    End If
                Catch ex As Exception
                    ex.ToString()
                    ModListView.alGraph = New ArrayList
                    LabelF6.Visible = False
                End Try
            Next

            ' Report notes follow the totals only for reports calls. They are: an
            ' accelerated-recognition total, preceded by a blank row, when that total is non-zero;
            ' the Excel row number; a begin or setup date chosen by the option; a maturity line;
            ' and three notes when a rate-change row was seen. Any failure here ends the notes
            ' without a message.
            If bIWasCalledByReports = True Then
                Try

                    If dAccelRecognitionTotal <> 0 Then
                        lvi = ModListView.pfunLVNewWHITEFiller("")
                        With lvi
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        lvi = ModListView.pfunLVNewWHITEFiller("Accelerated Recognition due to UNKNOWN Reductions to " & ModDocVALREREL.sDebt)
                        With lvi
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add(Format(dAccelRecognitionTotal, "#,##0.00"))
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                    End If
                    lvi = ModListView.pfunLVNewWHITEFiller("Excel row number " & moddata.samRecord(IND52_sRowNumber))
                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)

                    ' Options D and N show the setup date as "Begin Date". Option C shows it as
                    ' "Setup Date" together with the action date, or with "Same" when no action
                    ' date is stored.
                    Select Case moddata.samRecord(IND64_sSAMMarkSweepOption)
                        Case "D", "N"
                            sDeferredLoanFeeLine &= "Begin Date: " & moddata.ShowAnyDate(moddata.samRecord(IND73_sSetupDate)) & moddata.smFeed
                            lvi = ModListView.pfunLVNewWHITEFiller("Begin Date: " & moddata.ShowAnyDate(moddata.samRecord(IND73_sSetupDate)))
                        Case "C"
                            If moddata.samRecord(IND51_sActionDate) = "" Then
                                lvi = ModListView.pfunLVNewWHITEFiller("Setup Date: " & moddata.ShowAnyDate(moddata.samRecord(IND73_sSetupDate)) & "  Action Date: Same")
                            Else
                                lvi = ModListView.pfunLVNewWHITEFiller("Setup Date: " & moddata.ShowAnyDate(moddata.samRecord(IND73_sSetupDate)) & "  Action Date: " & moddata.ShowAnyDate(moddata.samRecord(IND51_sActionDate)))
                            End If
                    End Select
                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)

                    Dim sSecondMaturityLine As String

                    ' The month-end maturity is appended as stored when a maturity date exists.
                    ' When only the month-end value is present, it is appended with a note naming
                    ' Excel column J.
                    sSecondMaturityLine = "Maturity: " & moddata.ShowAnyDate(moddata.samRecord(IND22_sDueDate))
                    If moddata.samRecord(IND31_sMaturityDate) <> "" Then
                        sSecondMaturityLine &= "  " & moddata.samRecord(IND60_sMonthEndMaturityDate)
                    ElseIf moddata.samRecord(IND60_sMonthEndMaturityDate) <> "" Then
                        sSecondMaturityLine &= "  " & moddata.samRecord(IND60_sMonthEndMaturityDate) & " in Excel file Column J"
                    End If
                    lvi = ModListView.pfunLVNewWHITEFiller(sSecondMaturityLine)
                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                    If bWasIncreased = True Then
                        lvi = ModListView.pfunLVNewWHITEFiller("One or more UNKNOWN rate changes occurred.")
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        lvi = ModListView.pfunLVNewWHITEFiller("     When this happens, the Constant Rate column does not complete as scheduled.")
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        lvi = ModListView.pfunLVNewWHITEFiller("     Column Totals for Interest Rate and Constant Rate will likely not agree.")
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                    End If
                Catch
                End Try

            End If

            sDeferredLoanFeeLine = moddata.ShowAnyDate(moddata.samRecord(IND3_sOriginationDate)) & " To " & moddata.ShowAnyDate(moddata.samRecord(IND22_sDueDate))

            lvi = New ListViewItem(sDeferredLoanFeeLine)
            With lvi
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
            End With

            moddata.samRecord(IND43_sEarlyRedemptionDate) = ""
            Me.TboxNewCallDate.Text = ""
            moddata.samRecord(IND44_dEarlyRedemptionPricePct) = "100"
            Me.TboxNewCallPrice.Text = ""

            If sMaturityToPrint <> "" Then
            End If

            iValueLine = 0
            For iValueLine = 1 To 5
                Select Case iValueLine
                    Case 0
                        lvi = New ListViewItem("VALUES")
                    Case 1
                        lvi = New ListViewItem(Trim(LabelPrincipal.Text) & ": " & Trim(TboxPrincipal.Text))
                    Case 2
                        lvi = New ListViewItem(Trim(LabelRate.Text) & ": " & Trim(TboxRate.Text))
                    Case 3
                        lvi = New ListViewItem(Trim(LabelPayment.Text) & ": " & Trim(TboxPayment.Text))
                    Case 4
                        lvi = New ListViewItem(Trim(LabelTerm.Text) & ": " & Trim(TboxTerm.Text))
                    Case 5
                        lvi = New ListViewItem(Trim(LabelIncome.Text) & ": " & Trim(TboxIncome.Text))
                End Select
            Next

            ' The totals chart line is written only when the chart holds more than the header and
            ' one period. Columns 1 to 5 are read from the last list row, which is the totals row
            ' unless report notes followed it, and columns 6 and 7 come from row 3 with "SKIPT"
            ' appended.
            If ModListView.alGraph.Count > 2 Then
                sLineToWrite = "T" & moddata.cmChar & "Totals"
                sLineToWrite &= moddata.cmChar & " "
                sLineToWrite &= moddata.cmChar & "0"
                Dim sGraphValue As String
                For iGraphTotalColumn As Integer = 1 To 7
                    If iGraphTotalColumn > 5 Then
                        sGraphValue = ListView1.Items(3).SubItems(iGraphTotalColumn).Text & "SKIPT"
                    Else
                        sGraphValue = ListView1.Items(ListView1.Items.Count - 1).SubItems(iGraphTotalColumn).Text
                    End If
                    sLineToWrite &= moddata.cmChar & sGraphValue
                Next
                ModListView.alGraph.Add(sLineToWrite)
                ' Chart data is kept only when neither worker thread is alive; LabelF6 shows it is
                ' available unless bmVALRERELPar2 is set.
                If qfunIsEitherThreadAlive() = False Then
                    If ModFASB.bmVALRERELPar2 = False Then
                        LabelF6.Visible = True
                    End If
                Else
                    ModListView.alGraph = New ArrayList
                    LabelF6.Visible = False
                End If
            End If
        End If

        ' At the end of each fill, with or without schedule rows, five blank rows are added. Then
        ' the update ends, the horizontal bar is set, and the F2 and F3 labels and menu items and
        ' the file open and copy menus are enabled.
        For iLineNumber = 1 To 5
            lvi = New ListViewItem("")
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
        Next
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        qsubDoing(False, "")
        ModListView.psubListViewSetHorizontalBar(ListView1, LBar2)
        ModFASBConvertibleCostBasis.bmKillConvertibleDateMessageOnSchedule = False
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        LabelF2.Visible = True
        LabelF3.Visible = True
        mMenuF2.Enabled = True
        mMenuF3.Enabled = True
        menuFileOpen.Enabled = True
        menuFileCopy.Enabled = True
        Me.Cursor = Cursors.Default

    End Sub

End Class
