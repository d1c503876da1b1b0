' Builds the investor report from the fee rows in alVALREREL80InvestorSam and then
' alVALREREL80InvestorRenewals. Each row is kept when its investor was selected and its fee date
' falls in the reporting window, and its management fee is worked out before it is packed into a
' local list of report records. A row from a later-listed investor for the same contract is summed
' into the record before it. The list goes to modReportingSortWork and the report view form; an
' empty list instead shows a message naming the date range. The selection numbers are used as
' indexes into the option list that pfunGetInvestorsForReport builds, so each option's number must
' equal its list position.
Partial Public Class FormVALREREL84
    Inherits MasterForm
#Region " Windows Form Designer generated code "

#End Region

#Region " Reporting sub and functions "
    Private Sub psubThreadForInvestorReportSub()
        Dim smError As String = ""
        ' The progress bar spans both lists. One counter runs across both loops, so the bar keeps
        ' advancing from the first list into the second.
        Dim imMaxCount As Integer = alVALREREL80InvestorSam.Count + alVALREREL80InvestorRenewals.Count
        qsubPBar(-1, imMaxCount, "Creating report records ....") ' 8-21-05
        Dim smEndDate As String = sCalcDate
        Dim smBeginForPrint As String = ""
        Try
            ' sCalcDate is sliced as MM/DD/YYYY: characters 0–2 keep "MM/", and from index 5 on
            ' keeps "/YYYY". This sets the day to 15 before the period is added. Later only year
            ' and month are compared, because both bounds go through modDateYYMM.
            smEndDate = sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5) ' Day ALWAYS to middle of the month
            ' The window's end is moved from the calculation date by the report period minus one.
            ' A period of 1 therefore leaves the window as the single starting month.
            smEndDate = ChangeDateToMDY(modAddTime(modGetDate(smEndDate, True), dVALREREL80InvestorReportPeriod - 1, 1))
        Catch
            ' If sCalcDate is too short or the date helpers throw, the window falls back to the
            ' calculation month alone.
            smEndDate = sCalcDate
        End Try
        ' This keeps the full end date before it is cut down to year-month, because the no-records
        ' message needs its month name and year.
        smBeginForPrint = smEndDate
        smEndDate = modDateYYMM(smEndDate)
        Dim smBeginDate As String = modDateYYMM(sCalcDate)

        Dim alTemp As System.Collections.ArrayList = New System.Collections.ArrayList
        Dim imLastFasbContractNo As Integer = 0
        Dim smLastContractNo As String = ""
        Dim imLoan As Integer = 0
        ' This pass loop runs exactly once. A cancel inside it exits through GoBottom, and the
        ' records already built are still reported.
        For imPass As Integer = 1 To 1 Step 1
            For imLoan = 0 To alVALREREL80InvestorSam.Count - 1 Step 1
                imLastFasbContractNo += 1
                'UPGRADE_WARNING: Bumping PBAR is typically critical and can fire the event many times. Please review CLICK and DOEVENTS KEYWORDS : 2074
                If (imLastFasbContractNo + 1) Mod ModForm.qfunBumpPbar(imMaxCount) = 0 Then
                    qsubPBar(imLastFasbContractNo + 1, 0, " ")
                    If moddata.bmCancelPBar Then GoTo GoBottom
                End If
                Dim smSamLine As String = CStr(alVALREREL80InvestorSam.Item(imLoan)) ' Using the sam file ...
                ' The field layout is by position: 0 is the contract, 1 the fee date, 3–6 amounts,
                ' 8 the investor number, 9, 10 and 15 feed the fee calculation, 11 the member ID,
                ' and 12–14 the member-name parts.
                Dim imSamSV() As String = Split(CStr(alVALREREL80InvestorSam.Item(imLoan)), cmChar, -1, CompareMethod.Text)
                ' The investor number is found by substring search in the selection string. The
                ' all-investors choice "6" accepts every investor except number 0.
                If (InStr(sInvestorNumberString, imSamSV(8)) > 0 Or sInvestorNumberString = "6") AndAlso Not (sInvestorNumberString = "6" And imSamSV(8) = "0") Then
                    Dim imCumulativeSam As Integer = 1
                    ' With more than one investor selected, the position of this row's investor in
                    ' the selection string decides its handling. Only position 1 starts a new
                    ' report record; any other position is merged into the record added last
                    ' when it holds the same contract, else it starts its own record, so
                    ' each contract's rows must arrive together with the first listed investor
                    ' first. With "6", the string is one character long, so every row stays
                    ' separate.
                    If Len(sInvestorNumberString) > 1 Then imCumulativeSam = InStr(sInvestorNumberString, imSamSV(8))
                    ' Both bounds are inclusive and compared as year-month text. Rows outside the
                    ' window are dropped without touching alTemp.
                    If modDateYYMM(imSamSV(1)) >= smBeginDate And modDateYYMM(imSamSV(1)) <= smEndDate Then
                        ' These fields are loaded into samRecord before the merge decision. On the
                        ' merge path, modUnpack reloads samRecord from the last packed record, so
                        ' the earlier record's contract and date are kept.
                        samRecord(30) = imSamSV(0) ' contract number
                        samRecord(3) = imSamSV(1) ' Date of fee
                        samRecord(22) = imSamSV(2)
                        samRecord(27) = imSamSV(3)
                        samRecord(46) = imSamSV(4)
                        Dim smMgtFee As String = imSamSV(5)
                        ' A default fee is used only when the row has no fee and a default is set.
                        ' Below 100 it is a percent of the monthly accrual in field 10: for
                        ' example, 2 with an accrual of 500 gives 10.00. At 100 or more it is used
                        ' as a flat amount.
                        If dusc80InvestorManagementFee <> 0 AndAlso Trim(imSamSV(5)) = "" Then
                            Try
                                If dusc80InvestorManagementFee < 100 Then  ' a percent
                                    Dim dMonthlyAccrual As Double = CDbl(imSamSV(10)) ' Monthly accrual
                                    imSamSV(5) = Format((dusc80InvestorManagementFee / 100) * CDbl(imSamSV(10)), "#,##0.00")
                                Else ' a flat fee.
                                    imSamSV(5) = Format(dusc80InvestorManagementFee, "#,##0.00")
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                        'The VALREREL80 report needs to calculate the fee amortization percent (col15) for renewals and mid-month new contracts.
                        Try
                            ' The fee is scaled by field 9 divided by field 15. For example, a fee
                            ' of 10.00 with 300 and 600 gives 5.00. If any field fails to parse,
                            ' the catch leaves field 5 as it was.
                            If Trim(imSamSV(5)) <> "" Then 'Fee (MSTR) = (col6/col16)*col10
                                Dim dFeeAmort As Double = CDbl(imSamSV(10))
                                Dim dSamFee As Double = CDbl(imSamSV(9))
                                dSamFee = dSamFee / CDbl(imSamSV(15))
                                Dim dMgtFee As Double = CDbl(imSamSV(5))
                                imSamSV(5) = Format(dMgtFee * dSamFee, "#,##0.00")
                            Else
                                imSamSV(5) = "0.00"
                            End If
                        Catch
                        End Try
                        ' A row from a non-first investor still starts its own record when nothing
                        ' has been added yet or the last record is for a different contract. This
                        ' keeps rows from ever being merged across contracts.
                        If imCumulativeSam <> 1 AndAlso (alTemp.Count = 0 OrElse smLastContractNo <> imSamSV(0)) Then imCumulativeSam = 1
                        If imCumulativeSam = 1 Then
                            samRecord(47) = imSamSV(5)
                            samRecord(2) = imSamSV(6) ' No fee
                            samRecord(31) = imSamSV(7)
                            samRecord(9) = sEltaLioParticipantNames(imSamSV(8)) ' invest #
                            ' Diamond markers are stripped from the member ID before it is stored.
                            ' The same ID text is then shown for every investor merged into the
                            ' record.
                            If InStr(imSamSV(11), smdiamond) > 0 Then imSamSV(11) = Trim(modfunRemoveDiamondsFromID(imSamSV(11), True))
                            samRecord(10) = Trim(imSamSV(11)) ' member #
                            ' Member name is three parts joined by smdot. The first part must be
                            ' numeric, because merging adds each later row's field 12 to it.
                            samRecord(11) = imSamSV(12) & smdot & imSamSV(13) & smdot & imSamSV(14) ' Member name
                            samRecord(12) = Trim(imSamSV(15)) ' dlr #
                            ' smLastContractNo must be set with each new record. It is what later
                            ' rows are matched against for merging.
                            alTemp.Add(modPack())
                            smLastContractNo = imSamSV(0)
                        Else
                            ' The merge reads and rewrites the last element in place, so alTemp
                            ' keeps one entry per run of a contract's rows.
                            modUnpack(CStr(alTemp(alTemp.Count - 1))) 'base record
                            ' The amount columns are summed as numbers and reformatted with two
                            ' decimals. A non-numeric value here throws out of the method, because
                            ' nothing in this block catches it.
                            samRecord(27) = Format(CDbl(samRecord(27)) + CDbl(imSamSV(3)), "#,##0.00")
                            samRecord(46) = Format(CDbl(samRecord(46)) + CDbl(imSamSV(4)), "#,##0.00")
                            samRecord(47) = Format(CDbl(samRecord(47)) + CDbl(imSamSV(5)), "#,##0.00")
                            samRecord(2) = Format(CDbl(samRecord(2)) + CDbl(imSamSV(6)), "#,##0.00")
                            ' The merged record lists every investor name in order, separated by
                            ' ", ".
                            samRecord(9) += ", " & sEltaLioParticipantNames(imSamSV(8))
                            Dim imPension() As String = Split(samRecord(11), smdot, -1, CompareMethod.Text)
                            Dim dPension As Double = CDbl(imPension(0)) + CDbl(imSamSV(12))
                            ' Only the first name part is summed. The second and third parts are
                            ' kept from the base record.
                            samRecord(11) = Format(dPension, "#0.00") & smdot & imPension(1) & smdot & imPension(2)
                            alTemp(alTemp.Count - 1) = modPack()
                        End If
                    End If
                End If
            Next imLoan
            ' Renewal rows go through the same filter, fee scaling and merge rules as the first
            ' list. They are appended after it, so a renewal can merge into a record from the
            ' first list when the contract numbers match.
            If alVALREREL80InvestorRenewals.Count > 0 Then
                For imLoan = 0 To alVALREREL80InvestorRenewals.Count - 1 Step 1
                    imLastFasbContractNo += 1
                    'UPGRADE_WARNING: Bumping PBAR is typically critical and can fire the event many times. Please review CLICK and DOEVENTS KEYWORDS : 2074
                    If (imLastFasbContractNo + 1) Mod ModForm.qfunBumpPbar(imMaxCount) = 0 Then
                        qsubPBar(imLastFasbContractNo + 1, 0, " ")
                        If moddata.bmCancelPBar Then GoTo GoBottom
                    End If
                    Dim imSamSV() As String = Split(CStr(alVALREREL80InvestorRenewals.Item(imLoan)), cmChar, -1, CompareMethod.Text)
                    If (InStr(sInvestorNumberString, imSamSV(8)) > 0 Or sInvestorNumberString = "6") AndAlso Not (sInvestorNumberString = "6" And imSamSV(8) = "0") Then
                        Dim imCumulativeSam As Integer = 1
                        If Len(sInvestorNumberString) > 1 Then imCumulativeSam = InStr(sInvestorNumberString, imSamSV(8))
                        If modDateYYMM(imSamSV(1)) >= smBeginDate And modDateYYMM(imSamSV(1)) <= smEndDate Then
                            samRecord(30) = imSamSV(0) ' contract number
                            samRecord(3) = imSamSV(1) ' Date of fee
                            samRecord(22) = imSamSV(2)
                            samRecord(27) = imSamSV(3)
                            samRecord(46) = imSamSV(4)
                            If dusc80InvestorManagementFee <> 0 AndAlso Trim(imSamSV(5)) = "" Then
                                Try
                                    If dusc80InvestorManagementFee < 100 Then  ' a percent
                                        imSamSV(5) = Format((dusc80InvestorManagementFee / 100) * CDbl(imSamSV(10)), "#,##0.00")
                                    Else ' a flat fee.
                                        imSamSV(5) = Format(dusc80InvestorManagementFee, "#,##0.00")
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                            Dim ilast As Integer = UBound(imSamSV)
                            'The VALREREL80 report needs to calculate the fee amortization percent (col15) for renewals and mid-month new contracts.
                            Try
                                If Trim(imSamSV(5)) <> "" Then 'Fee (MSTR) = (col6/col16)*col10
                                    Dim dFeeAmort As Double = CDbl(imSamSV(10))
                                    Dim dSamFee As Double = CDbl(imSamSV(9))
                                    dSamFee = dSamFee / CDbl(imSamSV(15))
                                    imSamSV(5) = Format(CDbl(imSamSV(5)) * dSamFee, "#,##0.00")
                                Else
                                    imSamSV(5) = "0.00"
                                End If
                            Catch
                            End Try
                            If imCumulativeSam <> 1 AndAlso (alTemp.Count = 0 OrElse smLastContractNo <> imSamSV(0)) Then imCumulativeSam = 1
                            If imCumulativeSam = 1 Then
                                samRecord(47) = imSamSV(5)
                                samRecord(2) = imSamSV(6)
                                samRecord(31) = imSamSV(7)
                                samRecord(9) = sEltaLioParticipantNames(imSamSV(8)) ' invest #
                                If InStr(imSamSV(11), smdiamond) > 0 Then imSamSV(11) = Trim(modfunRemoveDiamondsFromID(imSamSV(11), True))
                                samRecord(10) = Trim(imSamSV(11)) ' member #
                                samRecord(12) = Trim(imSamSV(15)) ' dlr #
                                samRecord(11) = imSamSV(12) & smdot & imSamSV(13) & smdot & imSamSV(14) ' Member name
                                Dim smTemp As String = samRecord(11)
                                alTemp.Add(modPack())
                                smLastContractNo = imSamSV(0)
                            Else
                                modUnpack(CStr(alTemp(alTemp.Count - 1))) 'base record
                                samRecord(27) = Format(CDbl(samRecord(27)) + CDbl(imSamSV(3)), "#,##0.00")
                                samRecord(46) = Format(CDbl(samRecord(46)) + CDbl(imSamSV(4)), "#,##0.00")
                                samRecord(47) = Format(CDbl(samRecord(47)) + CDbl(imSamSV(5)), "#,##0.00")
                                samRecord(2) = Format(CDbl(samRecord(2)) + CDbl(imSamSV(6)), "#,##0.00")
                                samRecord(9) += ", " & sEltaLioParticipantNames(imSamSV(8))
                                Dim imPension() As String = Split(samRecord(11), smdot, -1, CompareMethod.Text)
                                Dim dPension As Double = CDbl(imPension(0)) + CDbl(imSamSV(12))
                                samRecord(11) = Format(dPension, "#0.00") & smdot & imPension(1) & smdot & imPension(2)
                                alTemp(alTemp.Count - 1) = modPack()
                            End If
                        End If
                    End If
                Next imLoan
            End If
        Next imPass
GoBottom:
        ' The bar is reset whether the loops finished or were cancelled.
        qsubPBar(3, imMaxCount, "")
        If alTemp.Count > 0 Then
            Dim smProgramTitle As String = "EltaLio Lending Investor Report"
            Dim smSubTitle As String = ListView1.Columns(3).Text
            ' alFASBErrors is rebuilt to hold the option entry for each selected investor. Each
            ' selection number is used directly as an index into alFormOptionArray. The first bad
            ' entry ends the filling silently.
            alFASBErrors = New System.Collections.ArrayList
            Try
                Dim sv() As String
                sv = Split(sInvestorNumberString, cmChar, -1, CompareMethod.Text)
                Dim imLoop As Integer = 0
                For imLoop = 0 To UBound(sv)
                    alFASBErrors.Add(alFormOptionArray.Item(CInt(sv(imLoop))))
                Next imLoop
            Catch ex As Exception
            End Try
            ' The graph flags and arrays are set up before the sort and report call, and all of
            ' them are cleared again after it whatever the outcome.
            bmGraphAccumulateData = True
            imGraphPeriodInMonths = dVALREREL80InvestorReportPeriod
            ReDim imGraphMonthlyAmounts(imGraphPeriodInMonths), smGraphRowDescriptions(imGraphPeriodInMonths)
            alVALREREL80InvestorGraph = New System.Collections.ArrayList
            Dim smSortPriority1 As String = "03,10"
            Dim smSortPriority2 As String = ""
            ' Both choices sort by columns 03 and 10 first. Only the all-investors choice adds 10
            ' as a second sort key.
            If sInvestorNumberString = "6" Then
                smSortPriority1 = "03,10"
                smSortPriority2 = "10"
            End If
            modReportingSortWork(alTemp, smSortPriority1, smSortPriority2, "VALREREL80NEWERAINVESTORREPORT", bIncludeDetail, smProgramTitle, smSubTitle)
            ' The width report number is saved here and restored after the block, even when the
            ' report view is skipped because of a cancel.
            Dim imSaveIMRVWidthReportNumber As Integer = imRVWidthReportNumber
            If Not bmCancelPBar Then ' Bring up Report View ...
                alTemp = New System.Collections.ArrayList
                imGraphPeriodInMonths = 0
                alVALREREL80InvestorGraph = New System.Collections.ArrayList
                If imGraphPeriodInMonths > 1 Then
                    Try
                        Dim imLoop As Integer = 0
                        'The graphing data must be displayed in the vertical mode at the top of the report
                        alTemp.Add(cmChar & "Investor Report for " & smSubTitle)
                        For imLoop = 0 To alVALREREL80InvestorGraph.Count - 1 Step 1
                            alTemp.Add(CStr(alVALREREL80InvestorGraph.Item(imLoop)))
                        Next imLoop
                        Dim smFileName As String = samCompanies(0, 15)
                        moddata.modDatasubSaveAnyFileNew(smFileName, "ReportView", alTemp, True)
                        ModForm.qsubSetDataObjectFromAFile(smFileName) ' So it can be read in subsequently ...
                        alVALREREL80InvestorGraph = New System.Collections.ArrayList
                        bmFormReportViewShowOkayToGraphMessage = True
                    Catch
                        bmGraphAccumulateData = False
                        imGraphPeriodInMonths = 0
                    End Try
                End If
                ' The printer and orientation flags are forced for the landscape report view and
                ' put back as soon as qfunOpenAForm returns.
                Dim bmReportPrinterSave As Boolean = bmReportPrinter
                Dim bmLandscapeSave As Boolean = bmLandscape
                bmLandscape = True
                bmReportPrinter = False
                imRVWidthReportNumber = 6
                bmAllowPBarToCancel = True
                ' The column formats give one letter code per report column, in column order.
                smPopulateExcelWithColorColumnFormats = "A,A,A,A,A,D,D,M,M,M,M,M,M,R,M,M,M,M,M,M,M,M,M,M,M,M,M,M,M"
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                bmReportPrinter = bmReportPrinterSave
                bmLandscape = bmLandscapeSave
                bmFormReportViewCanPrint = True
            End If
            imRVWidthReportNumber = imSaveIMRVWidthReportNumber
            bmFormReportViewShowOkayToGraphMessage = False
            bmGraphAccumulateData = False
            imGraphPeriodInMonths = 0
            ReDim imGraphMonthlyAmounts(1), smGraphRowDescriptions(1)
        Else
            ' The message runs from the calculation month to the computed end month. Substring(6,
            ' 4) takes the year, so both dates must be in MM/DD/YYYY form.
            smError = smFeed
            smError = smError & "No Investor Reporting new records, renewals or modifications fall within the requested date range of" & smFeed
            smError = smError & dVALREREL80InvestorReportPeriod & " months" & smFeed
            smError = smError & modFunGetAlphaFullMonth(sCalcDate) & ", " & sCalcDate.Substring(6, 4) & " through " & modFunGetAlphaFullMonth(smBeginForPrint) & ", " & smBeginForPrint.Substring(6, 4) & smFeed
            smError = smError & smFeed
            qsubOK(smError, "No records found")
        End If
        ' Shared error state is cleared on both paths before the progress thread is ended.
        alFASBErrors = New System.Collections.ArrayList
        imError = 0 ' Reset error number
        qsubPBarEndoThread()
    End Sub
    ''' <summary>
    ''' Builds the instruction text for the investor picker and fills alFormOptionArray. The text
    ''' ends with cmChar-separated column settings for the option list.
    ''' </summary>
    Private Function pfunGetInvestorsForReport() As String ' displays option column.
        Dim smError As String = ""
        ' The option list is rebuilt on each call, so an earlier selection's entries never remain.
        alFormOptionArray = New System.Collections.ArrayList
        smError = smFeed
        smError = smError & "In order for this report to function correctly:" & smFeed
        smError = smError & "     ALL fees should be imported so that all fees can be amortized." & smFeed
        smError = smError & "The fee amortization period corresponds to the import screen Calendar Month and number of Months to Calculate." & smFeed
        smError = smError & smFeed
        smError = smError & "Please select:" & smFeed
        smError = smError & "     1 Investor" & smFeed
        smError = smError & "     Multiple Investors" & smFeed
        smError = smError & "     All Investors A through E" & smFeed
        smError = smError & "     If ""All Investors A through E with subtotals by each deal"" is selected, any other selection(s) will be ignored." & smFeed
        smError = smError & "If EltaLio is included with 1 or more Investors, recognition totals will be inflated because EltaLio's percentage equals the sum of all other Investors." & smFeed
        smError = smError & smFeed
        Dim imEltaLioNumber As Integer = 5 ' A through E ...
        ' Entries 0 through 5 are numbered with their own index, followed by the investor name.
        ' The report code depends on number and position matching when it copies selected entries
        ' into alFASBErrors.
        For imLoop As Integer = 0 To imEltaLioNumber Step 1
            alFormOptionArray.Add(Format(imLoop, "#0") & cmChar & sEltaLioParticipantNames(imLoop))
        Next imLoop
        ' The all-investors entry is numbered 6. This is the value the report code tests for to
        ' accept every investor but 0 and to add the extra sort key.
        alFormOptionArray.Add(Format(imEltaLioNumber + 1, "#0") & cmChar & "All Investors A through E with subtotals by each deal")
        smError = smError & cmChar
        smError = smError & "Investor #" & cmChar
        smError = smError & "120" & cmChar
        smError = smError & "Investor name from worksheet columns AF through AJ" & cmChar
        smError = smError & "10"
        Return smError
    End Function
#End Region

End Class
