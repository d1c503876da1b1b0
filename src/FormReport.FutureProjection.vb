' Builds a month-by-month future projection report from the records held in alWork.
' psubFutureBegin can first append renewed copies of records to alWork. It then recalculates every
' record as of each projected month's date and adds the results into parallel ArrayLists keyed by
' month plus subtotal values. It also gathers term-weighted sums for the first and last month.
' psubTBFUT is driven by a section number: section 1 writes the title through psubTitleFuture,
' sections 4 to 8 build subtotal keys and print totals, and section 10 prints grand totals,
' weighted averages and the legend. Section 10 then replaces the accumulated lists with empty
' ones.
Imports System.Math
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Partial Public Class FormReport
    Inherits MasterForm

    ''' <summary>
    ''' Runs in two stages: an optional rollover stage that grows alWork, then a projection stage
    ''' that makes imProjectionMonths + 1 passes over every record in alWork. The projection stage
    ''' fills smFutureDates, the alF lists and the weighted-average accumulators. It can leave early
    ''' through Exit Sub when bmCancelPBar is set, in which case the lists are only partly filled.
    ''' </summary>
    Private Sub psubFutureBegin()
        '=====================================================================================================================
        Dim m, j, c, iUB, iLastLevel, lDifferenceInMonths As Integer
        Dim dDummy, dNegativeMultiplier As Decimal
        Dim imPass As Integer
        Dim yyy, sSam6, sError, sDummy, sProgress As String
        Dim dn1, dn2 As Date
        Dim l1 As Long
        ' Counts the renewal records appended to alWork below; it stays 0 when rollover is off.
        iRolloverRecordsCreated = 0 'use for Renewal records if selected
        j = 0
        m = 0
        '**********************************************************************************
        '10/30/2015 Add new feature Rollover amortized installment loans to next term.
        '**********************************************************************************
        'first, see if we are simply rolling over amortizing loans that ended:
        If bRolloverFutureAmounts Then
            If dRolloverInflation > 0 Then
                ' Turns a percentage into a multiplier, for example 5 becomes 1.05; a value of 0
                ' stays 0, and the scaling step below is then skipped.
                dRolloverInflation = 1 + dRolloverInflation / 100
            ElseIf dRolloverInflation < 0 Then
                ' Caps a cut of 100% or more at -99.99 so the multiplier becomes 0.0001 and
                ' never goes to zero or below.
                If dRolloverInflation <= -100 Then dRolloverInflation = -99.99D
                ' A cut of 20 gives 1 - 20/100 = 0.8.
                dRolloverInflation = 1 - ((dRolloverInflation * -1) / 100)
            End If
            j = 1 'record key
            ' Both calculation dates start at the Calc Thru date for the rollover pass.
            ReDim amCF(14)
            amCF(1) = tboxCalcThru.Text
            amCF(2) = amCF(1)
            ' The For bound is evaluated once, so records appended inside this loop are not
            ' visited again by the outer loop; the inner loop keeps renewing the current record
            ' instead.
            For m = 0 To alWork.Count - 1
                modUnpack(alWork.Item(m))
                sSam6 = modGetSam6()
                ' Only records whose modGetSam6 value is "1", "2" or "3" are renewed; others are
                ' passed over.
                If sSam6 = "1" OrElse sSam6 = "2" OrElse sSam6 = "3" Then
                    ' Each pass recalculates the record as changed by the previous pass, so one
                    ' source record can produce a chain of renewals; 99999 bounds the chain.
                    For imPass = 1 To 99999
                        qsubCalcOneRecord(j)  'calculates record and displays Live progress bar
                        j = j + 1
                        '7/25/2017 make sure not fully accumulated.
                        '(This setting is not retained if we change the index later.)
                        If amCR(6) <= 0 Then Exit For
                        ' Clears these fields on the copy before it is packed as a new record.
                        samRecord(18) = ""
                        samRecord(19) = "0.00"
                        samRecord(20) = "0"
                        samRecord(8) = "" 'set Interest Rate to zero
                        'Set new Begin Date And Term
                        sSam6 = modGetSam6()
                        If sSam6 = "1" OrElse sSam6 = "2" Then
                            'Monthly: change the begin date, leave the term the same
                            dn2 = modAddTime(modGetDate(amCF(2), True), CInt((amCR(6) - 1) * -1), 1) 'Add negative months, go backwards
                            samRecord(3) = ChangeDateToMDY(dn2)
                        ElseIf sSam6 = "3" Then
                            'Exact Days: the new term begins at maturity and runs the same number of days
                            l1 = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(12), True), 3)

                            samRecord(3) = samRecord(12) 'first, set to Matures as begin date
                            ' If l1 is 30, the renewal starts on the old maturity date and matures
                            ' 30 days after it.
                            dn1 = modAddTime(modGetDate(samRecord(3), True), CInt(l1), 3)
                            samRecord(12) = ChangeDateToMDY(dn1)
                        End If
                        If dRolloverInflation <> 0 Then
                            ' For example, an amount of 1000 with a multiplier of 1.05 becomes
                            ' 1050, and with 0.8 it becomes 800; a negative result is clamped to
                            ' 0.
                            dDummy = CDec(samRecord(4)) * dRolloverInflation
                            If dDummy < 0 Then dDummy = 0
                            samRecord(4) = Trim(modFieldRight(dDummy, 16))
                        End If
                        ' The packed record goes to the end of alWork. sList receives the old
                        ' iWorkCount padded to 6 characters before the count is raised.
                        alWork.Add(modPack()) 'put new record in memory
                        sList.Add(modFieldRight(iWorkCount, 6))
                        iWorkCount += 1
                        iRolloverRecordsCreated += 1
                    Next
                End If
            Next
        End If
        '----------------------------------------------------------------------
        '  ********************* MAIN PROGRAM - Scan every record ***************************
        '----------------------------------------------------------------------
        sReportError = ""
        dOKImportCountTotal = 0
        dOKImportAmountTotal = 0
        ' imError, the begin-date exclusion count and the excluded amount restart at zero for each
        ' run.
        imError = 0 'use as crossfoot count of records that could not be calculated
        iExcludeBeginDates = 0
        dexcludeBeginDatesAmount = 0
        ' smFutureDates has imProjectionMonths + 1 slots; slot 0 holds a period start date and
        ' slots 1 to N hold fiscal month-end dates.
        ReDim smFutureDates(imProjectionMonths)
        sDummy = ChangeDateToMDY(ModDataFunGetFirstDayofPeriod(-1, tboxCalcFrom.Text))
        smFutureDates(0) = sDummy     'this goes backwards if necessary (no boxes during report...feature)
        For j = 1 To imProjectionMonths 'add calendar months to Fiscal begin date - may go past Fiscal end date
            ' Slot j takes the last day of fiscal month j - 1 counted from the Calc From date.
            sDummy = ChangeDateToMDY(ModDataFunGetLastDayofPeriod(j - 1, tboxCalcFrom.Text)) 'always returns last day of fiscal month
            smFutureDates(j) = sDummy
        Next
        ' These lists run in parallel: index i in each list belongs to key i in alFutureKeys, so
        ' entries must always be added to all of them together.
        alFutureKeys = New ArrayList
        alFAmount = New ArrayList
        alFThisPeriod = New ArrayList
        alFAccum = New ArrayList
        alFBalance = New ArrayList
        alFSalvage = New ArrayList
        alFEndedTerm = New ArrayList
        alFutureExportRecords = New ArrayList

        ' Weighted sums and their dollar bases are gathered only in pass 0 and in the last pass.
        dDollarWeightedRemainingBegin = 0
        dDollarWeightedRemainingEnd = 0
        dCalcDollarsRemainBegin = 0
        dCalcDollarsRemainEnd = 0
        dCalcDollarsTermBegin = 0
        dCalcDollarsTermEnd = 0
        dAmountWeightedTermBegin = 0
        dAmountWeightedTermEnd = 0
        Dim xxx, dEndedTerm As Decimal
        xxx = 0
        dEndedTerm = 0
        Dim x As Decimal
        ' Each pass recalculates every record in alWork, so the work grows as (months + 1) times
        ' the number of records.
        For j = 0 To imProjectionMonths 'BUILD each column for a projected month
            ' Takes the four characters from position 6 of the date string, the same slice the
            ' title code uses as the year.
            sProgress = "Calculating: Pass " & j & " of " & imProjectionMonths & "  for " & modFunGetAlphaMonth(smFutureDates(j)) & "-" & smFutureDates(j).Substring(6, 4)
            If bmCancelPBar Then Exit Sub
            qsubPBar(-1, alWork.Count, sProgress)
            xxx = 0
            ' Calculation variables are reset and both dates are set to this month's date, so each
            ' record is recalculated as of this column.
            ReDim amCF(14) 'Calc variables reset
            amCF(1) = smFutureDates(j) 'do dates go backwards?
            amCF(2) = smFutureDates(j)
            yyy = modDateYYMM(smFutureDates(j)) 'desired FUTURE YearMonth to calculate to
            m = 0
            For iUB = 0 To alWork.Count - 1
                ' The sign is read after psubGetRecord and before modUnpack loads the record from
                ' alWork.
                psubGetRecord(iUB)
                dNegativeMultiplier = 1
                If CDec(samRecord(4)) < 0 Then dNegativeMultiplier = -1
                modUnpack(alWork.Item(iUB))
                ' Both YearMonth values are compared as strings; a record that begins after the
                ' column month goes to the Else branch.
                If modDateYYMM(samRecord(3)) <= yyy Then 'Accounting period is less than or equal to the desired YearMonth
                    m += 1
                    ' m counts only the records actually calculated in this pass.
                    qsubCalcOneRecord(m)
                    If dNegativeMultiplier < 0 Then
                        qsubUpdateSamRecord()
                        psubGetRecordNegatives() 'reset FIELDS and AMOUNTS
                        'when using continue earnings, multiply each Cumulative Balance item by -1 to get positive value.
                        amCR(1) *= dNegativeMultiplier 'multiply accounting amounts By -1
                        amCR(2) *= dNegativeMultiplier
                        amCR(3) *= dNegativeMultiplier
                    End If
                Else
                    ' Counted only in the last pass, so each excluded record is counted once; a
                    ' non-numeric amount is skipped by the empty Catch.
                    If j = imProjectionMonths Then
                        iExcludeBeginDates += 1
                        Try
                            dexcludeBeginDatesAmount += CDec(samRecord(4)) * dNegativeMultiplier
                        Catch
                        End Try
                    End If
                    ' The record still passes through the key and sum steps below, adding zero
                    ' amounts, so its month and subtotal keys still exist.
                    samRecord(4) = "0" 'reset AMOUNT to zero if ends before beginning of projected amortization
                    samRecord(5) = "0"
                    ReDim amCR(7) 'Calc variables zero for this record
                End If
                dEndedTerm = 0
                ' dEndedTerm holds the record amount only in the month its term ends, and 0
                ' otherwise.
                If amCR(4) <> 0 Then
                    sSam6 = modGetSam6()
                    If sSam6 = "1" OrElse sSam6 = "2" Then
                        'Monthly: when calc term = original term and remaining term = 0, the term ended
                        If amCR(4) = moddmTerm AndAlso amCR(6) = 0 Then
                            dEndedTerm = samRecord(4)
                        End If
                    ElseIf sSam6 = "3" Then
                        ' Exact Days records end in the column whose month equals the maturity
                        ' month.
                        If modDateYYMM(amCF(2)) = modDateYYMM(samRecord(12)) Then  'mature calculate to date
                            dEndedTerm = samRecord(4)
                        End If
                    End If
                End If
                '----------------
                'averages are weighted by term
                '----------------
                x = 1 ' make weighted average by term always positive
                If amCR(3) < 0 Then x = -1 'when using Continue Earnings double negatives make positive
                ' For example, a balance of 1000 with amCR(5) = 12 adds 12000 to the weighted sum
                ' and 1000 to its base.
                If j = 0 AndAlso amCR(5) > 0 Then 'Show begin date weighted average Percent
                    If amCR(3) <> 0 Then
                        dDollarWeightedRemainingBegin += (amCR(3) * x) * amCR(5)
                        dCalcDollarsRemainBegin += amCR(3) * x
                    End If
                    ' The term-weighted sum uses the same approach: amount times term, with the
                    ' amount added to its base.
                    If moddmCalcAmount > 0 AndAlso moddmTerm > 0 Then
                        dAmountWeightedTermBegin += moddmCalcAmount * moddmTerm
                        dCalcDollarsTermBegin += moddmCalcAmount
                    End If
                End If
                If j = imProjectionMonths AndAlso amCR(5) > 0 Then 'Show final(End) date weighted average Percent
                    If amCR(3) <> 0 Then
                        dDollarWeightedRemainingEnd += (amCR(3) * x) * amCR(5)
                        dCalcDollarsRemainEnd += amCR(3) * x
                    End If
                    If moddmCalcAmount > 0 AndAlso moddmTerm > 0 Then
                        dAmountWeightedTermEnd += moddmCalcAmount * moddmTerm
                        dCalcDollarsTermEnd += moddmCalcAmount
                    End If
                End If

                sDummy = ""
                iLastLevel = 3
                ' Without report detail, only the plain date key (level 0) is built.
                If bmReportDetail = False Then iLastLevel = 0
                For c = 0 To iLastLevel 'check to see if we need or use subtotals (dates and amount 0-3)
                    ' Level 0 always runs; levels 1 to 3 run only when that subtotal level is set
                    ' in isubtotals.
                    If c = 0 Or (c > 0 And isubtotals(c) > 0) Then 'dDate or a subtotal
                        sDummy = smFutureDates(j)
                        If c > 0 Then
                            ' lDifferenceInMonths is reused here as the level index 1 to 3. Every
                            ' level adds a diamond, but a value only where c <= level. So c = 2
                            ' gives date, diamond, diamond, value 2, diamond, value 3, the same
                            ' diamond-and-value layout psubTBFUT builds without the date.
                            For lDifferenceInMonths = 1 To 3
                                sDummy &= smDiamond
                                sError = Trim(UCase(modDataFunGetField(isubtotals(lDifferenceInMonths))))
                                ' An empty field, or a level not in use, is written as "<blank
                                ' value>" so the key keeps its shape.
                                If sError = "" Or isubtotals(lDifferenceInMonths) = 0 Then sError = "<blank value>"
                                If c <= lDifferenceInMonths Then
                                    sDummy &= sError
                                End If
                            Next
                        End If
                        ' A new key is appended to alFutureKeys and to every parallel list at the
                        ' same index; an existing key has its amounts added in place.
                        lDifferenceInMonths = alFutureKeys.IndexOf(sDummy)
                        If lDifferenceInMonths < 0 Then alFutureKeys.Add(sDummy)
                        If lDifferenceInMonths < 0 Then
                            alFAmount.Add(CDec(samRecord(4)))
                            alFThisPeriod.Add(amCR(1))
                            alFAccum.Add(amCR(2))
                            alFBalance.Add(amCR(3))
                            alFSalvage.Add(CDec(samRecord(5)))
                            alFEndedTerm.Add(dEndedTerm)
                        Else
                            ' A blank or non-numeric amount or salvage value is skipped without
                            ' stopping the run.
                            If Trim(samRecord(4)) <> "" Then
                                Try
                                    dDummy = CDec(alFAmount.Item(lDifferenceInMonths)) + CDec(samRecord(4))
                                    alFAmount.Item(lDifferenceInMonths) = dDummy
                                Catch
                                End Try
                            End If
                            dDummy = CDec(alFThisPeriod.Item(lDifferenceInMonths)) + amCR(1)
                            alFThisPeriod.Item(lDifferenceInMonths) = dDummy
                            dDummy = CDec(alFAccum.Item(lDifferenceInMonths)) + amCR(2)
                            alFAccum.Item(lDifferenceInMonths) = dDummy
                            dDummy = CDec(alFBalance.Item(lDifferenceInMonths)) + amCR(3)
                            alFBalance.Item(lDifferenceInMonths) = dDummy
                            If Trim(samRecord(5)) <> "" Then
                                Try
                                    dDummy = CDec(alFSalvage.Item(lDifferenceInMonths)) + CDec(samRecord(5))
                                    alFSalvage.Item(lDifferenceInMonths) = dDummy
                                Catch
                                End Try
                            End If
                            dDummy = CDec(alFEndedTerm.Item(lDifferenceInMonths)) + dEndedTerm
                            alFEndedTerm.Item(lDifferenceInMonths) = dDummy
                        End If
                    End If
                Next
                xxx += 1
                ' The progress bar and the cancel flag are checked once every 200 records.
                If (xxx Mod 200) = 0 Then
                    qsubPBar(iUB + 1, alWork.Count, " ")
                    If bmCancelPBar Then Exit Sub
                End If
            Next
            If bmCancelPBar Then Exit Sub
            qsubPBar(alWork.Count + 1, alWork.Count, " ")
        Next 'BUILD each column for a projected month

        ' Without detail, the subtotal levels are cleared so later report sections do not look for
        ' them.
        If bmReportDetail = False Then
            isubtotals(1) = 0
            isubtotals(2) = 0
            isubtotals(3) = 0
        End If

    End Sub
    ''' <summary>
    ''' Writes the report header lines into salLines; with iDo &gt; 0 it also adds the
    ''' projection-period line.
    ''' </summary>
    Private Sub psubTitleFuture(ByVal iDo As Integer)
        '---------------------------------------------------------------------------------------------
        Dim sTitle, sDummy As String
        Dim l1 As Long
        '12/07/2021 Added option for automatic rollover of amortized installment loan data.
        '-------------------------------------------------------------------
        '8/12/2016 Change order and order by revision
        '3/16/2016 Installed new header routine
        salLines.Add(cmLineOne) 'set up first line with Serial Numbers and run time minutes (upper right)
        If iDo > 0 Then
            sDummy = modFunGetAlphaFullMonth(saDatesPrint(1, 1)) & " " & saDatesPrint(1, 1).Substring(6, 4)
            sTitle = modFunGetAlphaFullMonth(saDatesPrint(1, 2)) & " " & saDatesPrint(1, 2).Substring(6, 4)
            ' Adds 1 so that both end months are counted; a difference of 11 between January and
            ' December gives "12 months".
            l1 = modCalcTime(modGetDate(saDatesPrint(1, 1), True), modGetDate(saDatesPrint(1, 2), True), 1) + 1
            '
            sTitle = "Projection period of " & l1 & If(l1 = 1, " month: ", " months: ") & sDummy & " Through " & sTitle
            salLines.Add(sTitle)
        End If
        salLines.Add("<Underline>")
        '-----------------------------------------------------------------------------------------
        sDummy = ""
        sDummy = sShortReportName & smReportTitle
        If bRolloverFutureAmounts Then
            sDummy = sDummy & "  " & "Options: Automatically renew at Maturity."
            ' The renew box text has its first character dropped by Substring(1), so the line
            ' appears only when the text is longer than one character.
            If dRolloverInflation <> 0 And Len(tboxRenewRecords.Text) > 1 Then
                sDummy = sDummy & "  " & "Increase renewed " & saFName(4) & "s by: " & tboxRenewRecords.Text.Substring(1) & "%."
            End If
        End If
        salLines.Add(sDummy & cmPageNumber)

    End Sub
    ''' <summary>
    ''' Dispatches on the report section number: 1 prints the title, 4 to 8 print subtotal blocks,
    ''' 10 prints grand totals and then clears the lists; other sections do nothing.
    ''' </summary>
    Private Sub psubTBFUT(ByVal iAmSection As Integer)
        '****************************************************************
        '6/23/2005 Add total of top of Registers
        Dim sDummy, sLineThree, sKey As String
        Dim sNum, sTransferKey, sFirstPaymentDate, sLineOne, sLineTwo As String
        Dim iLevel, iTbox, iField As Integer
        iSection = iAmSection

        '----------------------------------------------------
        ' Note:  On this program an undesired record will not be put into arrays for printing
        '----------------------------------------------------
        Select Case iSection
            Case 1
                psubTitleFuture(1)
                Exit Sub
                '---------------------------------------------------------------------------------------------
            Case 2
            Case 9
            Case 3
            Case 4 To 8
                ' A level with no subtotal field set marks its section as off in sDo instead of
                ' printing.
                If iSubs(iSubTotal) > 0 Then
                    iField = iSubs(iSubTotal)
                    ' Outside bmAreTheseMyFiles, field numbers above 9 are shifted up by 3 before
                    ' lookup.
                    If Not bmAreTheseMyFiles AndAlso iField > 9 Then iField += 3
                    sLineOne = qfunXApp(iField, sTotalBreak(iSubTotal)) '
                    sLineTwo = ""
                    sLineThree = ""
                    sTransferKey = saShortFName(iField) & " " & sTotalBreak(iSubTotal)
                    sFirstPaymentDate = ""
                    sNum = ""
                    iLevel = 9
                    ' Lower levels also show the values of the higher subtotal levels (2 and 3) as
                    ' extra lines, each paired with a short key text.
                    If iSubTotal < 3 Then
                        If iSubTotal < 2 AndAlso iSubs(2) <> 0 Then
                            iLevel = iSubs(2)
                            sLineTwo = saShortFName(iLevel) & " " & qfunXApp(iLevel, sTotalBreak(2))
                            sFirstPaymentDate = saShortFName(iLevel) & " " & sTotalBreak(2)
                        End If
                        If iSubs(3) <> 0 Then
                            iLevel = iSubs(3)
                            sLineThree = saShortFName(iLevel) & " " & qfunXApp(iLevel, sTotalBreak(3))
                            sNum = saShortFName(iLevel) & " " & sTotalBreak(3)
                        End If
                    End If
                    sKey = ""
                    ' Builds the same three-diamond layout as psubFutureBegin, filling values only
                    ' from this subtotal level upward, so the key matches the subtotal keys stored
                    ' there minus the date.
                    For iTbox = 1 To 3
                        sKey &= smDiamond
                        If iTbox >= iSubTotal Then
                            If iSubs(iTbox) <> 0 Then
                                sDummy = Trim(UCase(modDataFunGetField(iSubs(iTbox))))
                                If sDummy = "" Then sDummy = "<blank value>"
                                sKey &= sDummy
                            Else
                                sKey &= "<blank value>"
                            End If
                        End If
                    Next
                    If bmAreTheseMyFiles Then
                        sDummy = sLineOne
                        sLineOne = saShortFName(iSubs(iSubTotal)) & " " & sDummy
                    End If
                    ' iSection - 3 maps sections 4 to 8 onto levels 1 to 5.
                    psubTBFUTTotals(iSection - 3, sKey, sLineOne, sLineTwo, sLineThree, sTransferKey, sFirstPaymentDate, sNum)
                    psubTBFUTLegend()
                Else
                    sDo(iSection) = "0"
                End If
            Case 10
                ' Both values are reset to zero before the grand-total call; the lines below print
                ' whatever values they hold after that call.
                dDollarWtdPctBegin = 0
                dDollarWtdPctEnd = 0
                psubTBFUTTotals(0, " ", "Totals for Report Summary", " ", " ", "Totals for Report Summary", " ", " ")


                salLines.Add(" ")
                Dim sBeginMonthYear, sEndMonthYear As String
                sDummy = smFutureDates(0) 'get Projection begin date
                ' Formats the label as year, then month, from the first and last projection dates.
                sBeginMonthYear = sDummy.Substring(6, 4) & " " & modFunGetAlphaMonth(sDummy)
                sDummy = smFutureDates(imProjectionMonths) 'get Projection end date
                sEndMonthYear = sDummy.Substring(6, 4) & " " & modFunGetAlphaMonth(sDummy)
                salLines.Add("8" & cmBox & "Dollar weighted averages.  Each includes a record only if the record had a Remaining Term at the time") '04/13/2007
                salLines.Add("and only if the record's Begin Date is less than or equal to the Month/Year:") '04/13/2007
                salLines.Add(sBeginMonthYear & " " _
                        & saShortFName(26) & " X Remaining Term = " _
                        & modFieldRight(dDollarWtdPctBegin, 7) & " months.    " & sBeginMonthYear _
                        & " " & saFName(4) & " X Term = " _
                        & modFieldRight(dAmountWtdPctBegin, 7) & " months.") '04/13/2007
                salLines.Add(sEndMonthYear & " " _
                        & saShortFName(26) & " X Remaining Term = " _
                        & modFieldRight(dDollarWtdPctEnd, 7) & " months.    " & sEndMonthYear _
                        & " " & saFName(4) & " X Term = " _
                        & modFieldRight(dAmountWtdPctEnd, 7) & " months.") '04/13/2007
                psubTBFUTLegend()
                ' The export note and file path are printed only when export rows were collected.
                If alFutureExportRecords.Count > 0 Then
                    salLines.Add("2" & cmBox & "YearMonth rows are saved to both the Clipboard and the following tab-delimited file for further processing by a spreadsheet program:")
                    salLines.Add("Path\Name: " & modDataFunGetUserFolder(samCompanies(0, 15), True))
                    salLines.Add("<STPixels>")
                End If
                salLines.Add(" ")
                psubOmitSearchFields(False)
                psubReportFormat()
                ' Empty lists replace the filled ones, so a later run starts from nothing.
                alFutureKeys = New ArrayList
                alFAmount = New ArrayList
                alFThisPeriod = New ArrayList
                alFAccum = New ArrayList
                alFBalance = New ArrayList
                alFSalvage = New ArrayList
                alFEndedTerm = New ArrayList

            Case Else
        End Select
    End Sub

End Class
