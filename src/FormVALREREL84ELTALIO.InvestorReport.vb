' Builds an investor report from two lists of cmChar-separated rows, new loans first and then
' renewals. It keeps the rows whose investor number is in sInvestorNumberString and whose date
' falls in a window of months starting at the calculation month. Kept rows become packed records
' in a local list, built through the shared samRecord buffer with modPack and modUnpack. The first
' selected investor's row for a deal starts a record, and later investors' rows for the same deal
' are added into it. The records go to modReportingSortWork and a report view form, with
' form-level print, width and graph settings overridden around that call and reset afterwards;
' with no records, a notice shows the searched range instead. pfunGetInvestorsForReport rebuilds
' alFormOptionArray, which the report step reads by investor number.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class FormVALREREL84ELTALIO
	Inherits MasterForm

    ''' <summary>
    ''' Runs as a worker behind one progress bar that spans both row lists. A cancel seen at a
    ''' progress update skips the rest of both loops and the report view, but the cleanup at the end
    ''' still runs.
    ''' </summary>
    Private Sub psubThreadForInvestorReportSub()

        Dim sMessage As String = ""
        Dim idiv As Integer

        idiv = 0
        ' The bar total is the combined row count, because iDealCount keeps counting across both
        ' loops.
        idiv = alVALREREL80InvestorSam.Count + alVALREREL80InvestorRenewals.Count
        qsubPBar(-1, idiv, "Creating report records ....")

        Dim sFromDate As String = sCalcDate
        Dim sToDate As String = ""
        Try
            ' Reads sCalcDate as MM/DD/YYYY and puts 15 in the day, so MM/DD/YYYY becomes
            ' MM/15/YYYY before the month arithmetic. The year is read at index 6 further down,
            ' which relies on the same layout.
            sToDate = sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5)
            ' Adds the report period less one to the mid-month date, so the calculation month plus
            ' the added months make up the period. Any failure, such as a date string too short to
            ' cut, leaves the window at the calculation date alone.
            sFromDate = ChangeDateToMDY(modAddTime(modGetDate(sToDate, True), dVALREREL80InvestorReportPeriod - 1, 1))
        Catch
            sFromDate = sCalcDate
        End Try
        ' sToDate keeps the MDY end date for the no-records message. sFromDate, despite its name,
        ' becomes the YYMM upper bound, and sToCalcDate is the YYMM lower bound.
        sToDate = sFromDate
        sFromDate = modDateYYMM(sFromDate)
        Dim sToCalcDate As String = modDateYYMM(sCalcDate)

        ' alDeals holds packed records in the order they are made. smLastContractNo is the
        ' contract number of the last record added, and a later row must match it to be merged.
        Dim alDeals As New ArrayList
        Dim smLastContractNo As String = ""

        Dim iDealCount As Integer = 0
        Dim k As Integer = 0

        ' Runs exactly once; the loop is there only so that Exit Do on cancel leaves both For
        ' loops at the same time.
        Do
            For k = 0 To alVALREREL80InvestorSam.Count - 1
                iDealCount = iDealCount + 1
                ' Updates the bar only when the count reaches a multiple of the step from
                ' qfunBumpPbar, so the cancel flag is checked only at those points.
                If (iDealCount + 1) Mod ModForm.qfunBumpPbar(idiv) = 0 Then
                    qsubPBar(iDealCount + 1, 0, " ")
                    If bmCancelPBar Then Exit Do
                End If
                Dim sTempData As String = CType(alVALREREL80InvestorSam.Item(k), String)
                Dim SplitArray() As String
                ' The fields read by index are: 0 the deal's contract number, 1 the row date, 8
                ' the investor number, 5 the fee, 9 and 15 the numerator and denominator of its
                ' scaling, 10 the base for a percentage fee, 11 an ID, and 12 to 14 the dot-joined
                ' group.
                SplitArray = Split(alVALREREL80InvestorSam.Item(k), cmChar, -1, CompareMethod.Text)
                ' InStr matches the investor digit anywhere in the selection string. Option 6
                ' takes every investor except EltaLio (0), whose row equals the sum of the others
                ' and would double count.
                If InStr(sInvestorNumberString, SplitArray(8)) > 0 Or (sInvestorNumberString = "6") Then 'EltaLio lending code added 9/27/22
                    If sInvestorNumberString = "6" And SplitArray(8) = "0" Then
                        'EltaLio total equals the sum of all other Investors
                    Else
                        ' Position 1 means the row's investor is listed first in the selection and
                        ' starts a new deal record. Any other position is merged into the last
                        ' record added when it holds the same deal, else it starts its own record.
                        ' This needs each deal's rows to be adjacent, with the first-selected
                        ' investor's row first. With one character, such as "6", every row starts
                        ' its own record.
                        Dim iEltaLioRow As Integer = 1 'EltaLio lending code added 9/27/22
                        If Len(sInvestorNumberString) > 1 Then iEltaLioRow = InStr(sInvestorNumberString, SplitArray(8)) 'EltaLio lending code added 9/27/22
                        ' Both bounds are YYMM strings compared as text, so the window test
                        ' depends on modDateYYMM giving values of fixed width. Rows outside the
                        ' window leave alDeals untouched.
                        If modDateYYMM(SplitArray(1)) >= sToCalcDate And modDateYYMM(SplitArray(1)) <= sFromDate Then
                            samRecord(30) = SplitArray(0)
                            samRecord(3) = SplitArray(1)
                            samRecord(22) = SplitArray(2)
                            samRecord(27) = SplitArray(3)
                            samRecord(46) = SplitArray(4)
                            Dim sWork As String
                            sWork = SplitArray(5)
                            ' A nonzero fee setting fills a blank fee. Below 100 it is a
                            ' percentage of field 10, so 2 with 1,500.00 gives 30.00; at 100 or
                            ' more it is a flat amount. If field 10 does not convert, the fee
                            ' stays blank.
                            If dusc80InvestorManagementFee <> 0 Then
                                If Trim(SplitArray(5)) = "" Then
                                    Try
                                        If dusc80InvestorManagementFee < 100 Then
                                            Dim dInteresetIncome As Double = CDbl(SplitArray(10))
                                            SplitArray(5) = Format(dusc80InvestorManagementFee / 100 * dInteresetIncome, "#,##0.00")
                                        Else
                                            SplitArray(5) = Format(dusc80InvestorManagementFee, "#,##0.00")
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                            ' Scales the fee by field 9 over field 15, so 30.00 with 25 and 100
                            ' gives 7.50, and a blank fee becomes 0.00. Field 10 must convert too,
                            ' because it is read first; any failed conversion leaves the fee as it
                            ' was, unscaled.
                            Try
                                If Trim(SplitArray(5)) <> "" Then
                                    Dim dCutbackPercent As Double = CDbl(SplitArray(10))
                                    dCutbackPercent = CDbl(SplitArray(9))
                                    dCutbackPercent = dCutbackPercent / CDbl(SplitArray(15))
                                    Dim dMan As Double = CDbl(SplitArray(5))
                                    SplitArray(5) = Format(CDbl(SplitArray(5)) * dCutbackPercent, "#,##0.00")

                                Else
                                    SplitArray(5) = "0.00"
                                End If
                            Catch
                            End Try
                            If iEltaLioRow <> 1 AndAlso (alDeals.Count = 0 OrElse smLastContractNo <> SplitArray(0)) Then iEltaLioRow = 1
                            If iEltaLioRow = 1 Then 'EltaLio lending code added 9/27/22
                                ' A new record copies this row's amounts and labels. Field 8
                                ' indexes sEltaLioParticipantNames to get the investor name, and
                                ' the ID has its diamond markers removed before it is stored.
                                samRecord(47) = SplitArray(5)
                                samRecord(2) = SplitArray(6)
                                samRecord(31) = SplitArray(7)
                                samRecord(9) = sEltaLioParticipantNames(CInt(SplitArray(8)))
                                If InStr(SplitArray(11), smdiamond) > 0 Then
                                    SplitArray(11) = Trim(modfunRemoveDiamondsFromID(SplitArray(11), True))
                                End If
                                samRecord(10) = Trim(SplitArray(11))
                                samRecord(11) = SplitArray(12) & smdot & SplitArray(13) & smdot & SplitArray(14) 'EltaLio lending code added 9/27/22
                                samRecord(12) = Trim(SplitArray(15))
                                ' modPack turns the current samRecord into the stored entry.
                                ' smLastContractNo then becomes the contract number that later
                                ' rows of the same deal are matched against.
                                alDeals.Add(modPack()) 'EltaLio lending code added 9/27/22
                                smLastContractNo = SplitArray(0)
                            Else
                                ' The merge passes the last stored record to modUnpack, and the
                                ' sums then build on what samRecord holds. It adds this row's four
                                ' amounts and appends its investor name, so a deal with two
                                ' investors lists both names joined by a comma.
                                modUnpack(alDeals.Item(alDeals.Count - 1)) 'EltaLio lending code added 9/27/22
                                samRecord(27) = Format(CDbl(samRecord(27)) + CDbl(SplitArray(3)), "#,##0.00")
                                samRecord(46) = Format(CDbl(samRecord(46)) + CDbl(SplitArray(4)), "#,##0.00")
                                samRecord(47) = Format(CDbl(samRecord(47)) + CDbl(SplitArray(5)), "#,##0.00")
                                samRecord(2) = Format(CDbl(samRecord(2)) + CDbl(SplitArray(6)), "#,##0.00")
                                samRecord(9) = samRecord(9) & ", " & sEltaLioParticipantNames(CInt(SplitArray(8))) 'EltaLio lending code added 9/27/22
                                ' Only the first part of the dot-joined field is summed, while
                                ' parts two and three stay from the deal's first row; 1.50 plus
                                ' 0.75 gives 2.25. The repacked record replaces the last entry
                                ' instead of adding a new one.
                                Dim saSplit() As String = Split(samRecord(11), smdot, -1, CompareMethod.Text) '09/23/14
                                Dim dTempWork As Double = CDbl(saSplit(0)) + CDbl(SplitArray(12))
                                samRecord(11) = Format(dTempWork, "#0.00") & smdot & saSplit(1) & smdot & saSplit(2)
                                alDeals.Item(alDeals.Count - 1) = modPack() '09/22/14
                            End If
                        End If
                    End If
                End If
            Next k
            ' Renewals go through the same filter, fee and merge steps. alDeals and
            ' smLastContractNo carry over from the loan loop, so a renewal row from a
            ' later-selected investor merges into the last loan record when it has the same
            ' contract number.
            If alVALREREL80InvestorRenewals.Count > 0 Then
                For k = 0 To alVALREREL80InvestorRenewals.Count - 1
                    iDealCount = iDealCount + 1
                    If (iDealCount + 1) Mod ModForm.qfunBumpPbar(idiv) = 0 Then
                        qsubPBar(iDealCount + 1, 0, " ")
                        If bmCancelPBar Then Exit Do
                    End If
                    Dim SplitArray() As String
                    SplitArray = Split(alVALREREL80InvestorRenewals.Item(k), cmChar, -1, CompareMethod.Text)
                    If InStr(sInvestorNumberString, SplitArray(8)) > 0 Or (sInvestorNumberString = "6") Then
                        If sInvestorNumberString = "6" And SplitArray(8) = "0" Then
                            'nop
                        Else
                            Dim iEltaLioRow As Integer = 1
                            If Len(sInvestorNumberString) > 1 Then iEltaLioRow = InStr(sInvestorNumberString, SplitArray(8))
                            If modDateYYMM(SplitArray(1)) >= sToCalcDate And modDateYYMM(SplitArray(1)) <= sFromDate Then
                                samRecord(30) = SplitArray(0)
                                samRecord(3) = SplitArray(1)
                                samRecord(22) = SplitArray(2)
                                samRecord(27) = SplitArray(3)
                                samRecord(46) = SplitArray(4)
                                If dusc80InvestorManagementFee <> 0 Then
                                    If Trim(SplitArray(5)) = "" Then
                                        Try
                                            If dusc80InvestorManagementFee < 100 Then
                                                SplitArray(5) = Format(dusc80InvestorManagementFee / 100 * CDbl(SplitArray(10)), "#,##0.00")
                                            Else
                                                SplitArray(5) = Format(dusc80InvestorManagementFee, "#,##0.00")
                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If
                                End If
                                Dim iHold As Integer = UBound(SplitArray)
                                Try
                                    If Trim(SplitArray(5)) <> "" Then
                                        Dim dCutbackPercent As Double = CDbl(SplitArray(10))
                                        dCutbackPercent = CDbl(SplitArray(9))
                                        dCutbackPercent = dCutbackPercent / CDbl(SplitArray(15))
                                        SplitArray(5) = Format(CDbl(SplitArray(5)) * dCutbackPercent, "#,##0.00")
                                    Else
                                        SplitArray(5) = "0.00"
                                    End If
                                Catch
                                End Try
                                If iEltaLioRow <> 1 AndAlso (alDeals.Count = 0 OrElse smLastContractNo <> SplitArray(0)) Then iEltaLioRow = 1
                                If iEltaLioRow = 1 Then
                                    samRecord(47) = SplitArray(5)
                                    samRecord(2) = SplitArray(6)
                                    samRecord(31) = SplitArray(7)
                                    samRecord(9) = sEltaLioParticipantNames(CInt(SplitArray(8)))
                                    If InStr(SplitArray(11), smdiamond) > 0 Then
                                        SplitArray(11) = Trim(modfunRemoveDiamondsFromID(SplitArray(11), True))
                                    End If
                                    samRecord(10) = Trim(SplitArray(11))
                                    samRecord(12) = Trim(SplitArray(15))
                                    samRecord(11) = SplitArray(12) & smdot & SplitArray(13) & smdot & SplitArray(14)
                                    Dim sTempData As String = samRecord(11)
                                    alDeals.Add(modPack())
                                    smLastContractNo = SplitArray(0)
                                Else
                                    modUnpack(alDeals.Item(alDeals.Count - 1))
                                    samRecord(27) = Format(CDbl(samRecord(27)) + CDbl(SplitArray(3)), "#,##0.00")
                                    samRecord(46) = Format(CDbl(samRecord(46)) + CDbl(SplitArray(4)), "#,##0.00")
                                    samRecord(47) = Format(CDbl(samRecord(47)) + CDbl(SplitArray(5)), "#,##0.00")
                                    samRecord(2) = Format(CDbl(samRecord(2)) + CDbl(SplitArray(6)), "#,##0.00")
                                    samRecord(9) = samRecord(9) & ", " & sEltaLioParticipantNames(CInt(SplitArray(8)))
                                    Dim saSplit() As String = Split(samRecord(11), smdot, -1, CompareMethod.Text) '09/23/14
                                    Dim dTempWork As Double = CDbl(saSplit(0)) + CDbl(SplitArray(12))
                                    samRecord(11) = Format(dTempWork, "#0.00") & smdot & saSplit(1) & smdot & saSplit(2)
                                    alDeals.Item(alDeals.Count - 1) = modPack() '09/22/14
                                End If
                            End If
                        End If
                    End If
                Next k
            End If
        Loop While False
        qsubPBar(3, idiv, "")
        If alDeals.Count > 0 Then
            Dim sSaveMethod As String = "EltaLio Lending Investor Report"
            ' The column 3 header of ListView1 is passed to the sort as its fourth title.
            Dim sSortTitle4 As String = ListView1.Columns.Item(3).Text
            ' alFASBErrors is filled with the option entries of the selected investors for the
            ' report stage and is cleared again at the end. Each piece of the selection between
            ' cmChar separators is used as an option index, and any failure stops the list where
            ' it got to.
            alFASBErrors = New ArrayList
            Try
                Dim saInvestors() As String
                saInvestors = Split(sInvestorNumberString, cmChar, -1, CompareMethod.Text)
                Dim k2 As Integer = 0
                For k2 = 0 To UBound(saInvestors)
                    alFASBErrors.Add(alFormOptionArray.Item(CInt(saInvestors(k2))))
                Next
            Catch ex As Exception
            End Try
            ' The graph state is form-level: accumulation is switched on, and the monthly arrays
            ' get period + 1 slots, 0 through the period, before the sort and report run.
            bmGraphAccumulateData = True
            imGraphPeriodInMonths = dVALREREL80InvestorReportPeriod
            ReDim imGraphMonthlyAmounts(imGraphPeriodInMonths)
            ReDim smGraphRowDescriptions(imGraphPeriodInMonths)
            alVALREREL80InvestorGraph = New ArrayList
            ' Every choice uses the same sort keys. Only option 6 adds break key 10, which matches
            ' its menu text of subtotals by each deal.
            Dim sTopSort As String = "03,10"
            Dim sTopBreak As String = ""
            If sInvestorNumberString = "6" Then
                sTopSort = "03,10"
                sTopBreak = "10"
            End If
            modReportingSortWork(alDeals, sTopSort, sTopBreak, "VALREREL80NEWERAINVESTORREPORT", bIncludeDetail, sSaveMethod, sSortTitle4)
            ' The width is saved outside the cancel check so that it is restored whether or not
            ' the report view opens.
            Dim imRVSaveWidth As Integer = imRVWidthReportNumber
            If bmCancelPBar = False Then
                alDeals = New ArrayList
                imGraphPeriodInMonths = 0
                alVALREREL80InvestorGraph = New ArrayList
                If imGraphPeriodInMonths > 1 Then
                    Try
                        Dim iLoop3240 As Integer = 0
                        alDeals.Add(cmChar & "Investor Report for " & sSortTitle4)
                        For iLoop3240 = 0 To alVALREREL80InvestorGraph.Count - 1
                            alDeals.Add(CStr(alVALREREL80InvestorGraph.Item(iLoop3240)))
                        Next
                        Dim sTempFile As String = samCompanies(0, 15)
                        modDatasubSaveAnyFileNew(sTempFile, "ReportView", alDeals, True)
                        ModForm.qsubSetDataObjectFromAFile(sTempFile)
                        alVALREREL80InvestorGraph = New ArrayList
                        bmFormReportViewShowOkayToGraphMessage = True
                    Catch
                        bmGraphAccumulateData = False
                        imGraphPeriodInMonths = 0
                    End Try
                End If
                ' The printer and orientation flags are overridden only around the report view
                ' call and restored straight after it, so later reports keep the earlier settings.
                ' Width 6 and the cancel permission are set for the same call.
                Dim bmSaveReportPrinter As Boolean = bmReportPrinter

                Dim bmLandscapeSave As Boolean = bmLandscape
                bmLandscape = True
                bmReportPrinter = False
                imRVWidthReportNumber = 6
                bmAllowPBarToCancel = True

                ' 11/4/19 changed to suppress duplicate Orig. Fees
                smPopulateExcelWithColorColumnFormats = "A,A,A,A,A,D,D,M,M,M,M,M,M,R,M,M,M,M,M,M,M,M,M,M,M,M,M,M,M"


                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                bmReportPrinter = bmSaveReportPrinter
                bmLandscape = bmLandscapeSave
                bmFormReportViewCanPrint = True
            End If
            imRVWidthReportNumber = imRVSaveWidth
            ' Clears the graph state whenever records existed, cancelled or not, and shrinks both
            ' arrays back to two slots, 0 and 1.
            bmFormReportViewShowOkayToGraphMessage = False
            bmGraphAccumulateData = False
            imGraphPeriodInMonths = 0
            ReDim imGraphMonthlyAmounts(1)
            ReDim smGraphRowDescriptions(1)
        Else
            ' With no rows kept, the notice shows the range from sCalcDate's month to sToDate's.
            ' Both dates are read as MM/DD/YYYY, with the year at index 6.
            sMessage = smFeed
            sMessage = sMessage & "No Investor Reporting new loans, renewals or modifications fall within the requested date range of" & smFeed
            sMessage = sMessage & dVALREREL80InvestorReportPeriod & " months" & smFeed
            sMessage = sMessage & modFunGetAlphaFullMonth(sCalcDate) & ", " & sCalcDate.Substring(6, 4) & " through " & modFunGetAlphaFullMonth(sToDate) & ", " & sToDate.Substring(6, 4) & smFeed
            sMessage = sMessage & smFeed
            qsubOK(sMessage, "No records found")
        End If
        ' Runs on both paths: clears the investor list and the error count, then ends the progress
        ' bar thread.
        alFASBErrors = New ArrayList
        imError = 0
        qsubPBarEndoThread()
    End Sub
    ''' <summary>
    ''' Builds the investor selection prompt and refills alFormOptionArray with seven entries, each
    ''' a number, cmChar, then a name, for options 0 through 6. Because the list is recreated on
    ''' every call, entries from earlier calls never build up.
    ''' </summary>
    Private Function pfunGetInvestorsForReport() As String
        Dim sMessage As String = ""
        alFormOptionArray = New ArrayList
        sMessage = smFeed
        sMessage = sMessage & "In order for this report to function correctly:" & smFeed
        sMessage = sMessage & "     ALL fees should be imported so that all fees can be amortized." & smFeed
        sMessage = sMessage & "The fee amortization period corresponds to the import screen Calendar Month and number of Months to Calculate." & smFeed
        sMessage = sMessage & smFeed
        sMessage = sMessage & "Please select:" & smFeed
        sMessage = sMessage & "     1 Investor" & smFeed
        sMessage = sMessage & "     Multiple Investors" & smFeed
        sMessage = sMessage & "     All Investors A through E" & smFeed
        sMessage = sMessage & "     If ""All Investors A through E with subtotals by each deal"" is selected, any other selection(s) will be ignored." & smFeed
        sMessage = sMessage & "If EltaLio is included with 1 or more Investors, recognition totals will be inflated because EltaLio's percentage equals the sum of all other Investors." & smFeed
        sMessage = sMessage & smFeed
        Dim iLoop As Integer = 0
        Dim iAnswers As Integer = 5
        ' Options 0 to 5 take their names from sEltaLioParticipantNames, which needs at least six
        ' entries. Each option's list position equals its number, and the lookup above depends on
        ' that.
        For iLoop = 0 To iAnswers
            alFormOptionArray.Add(Format(iLoop, "#0") & cmChar & sEltaLioParticipantNames(iLoop))
        Next
        ' Option 6 is added after the loop with fixed text, so its list position is also 6, as the
        ' lookup by number needs.
        alFormOptionArray.Add(Format(iAnswers + 1, "#0") & cmChar & "All Investors A through E with subtotals by each deal")
        ' The returned string is the prose followed by four cmChar-separated fields: an investor
        ' number heading, 120, a description of the name source, and 10.
        sMessage = sMessage & cmChar
        sMessage = sMessage & "Investor #" & cmChar
        sMessage = sMessage & "120" & cmChar
        sMessage = sMessage & "Investor name from worksheet columns AF through AJ" & cmChar
        sMessage = sMessage & "10"
        pfunGetInvestorsForReport = sMessage
    End Function
End Class
