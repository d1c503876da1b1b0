' Builds and shows a bond report from the loaded records, then can run allocations, a journal
' voucher and a posting upload file. It also opens a setup dialog while keeping the form's state,
' and opens or imports a spreadsheet. psubF8ThreadSub loads each packed record into samRecord with
' modUnpack, moves its fields into report positions and saves the result with modPack. It then
' filters and sorts those rows and opens the report view. Each later stage runs only while
' bmCancelPBar stays False. psubF7 either launches a chosen file in its own program or reads rows
' into alPastedArray and passes them to psubF6, with bTheFileWasImported True only during that
' call.
Imports RENLAVO.ModReporting
Imports RENLAVO.ModDocVALREREL
Imports System.IO

Partial Public Class FormVALREREL80
    Inherits MasterForm

    ''' <summary>
    ''' psubF7 swaps its own new dialog for this shared one, so FileName, InitialDirectory and
    ''' Filter set on one call carry over to the next.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    ''' <summary>
    ''' Passed to qfunOpenImport on every import call.
    ''' </summary>
    Dim iMaxImportColumns As Integer
    ''' <summary>
    ''' True only while psubF6 processes freshly imported rows; every other path through psubF7
    ''' leaves it False.
    ''' </summary>
    Dim bTheFileWasImported As Boolean
    ''' <summary>
    ''' Within the accrual report, picks the VALREREL12INTERESTAMONETcostbasis layout sorted on
    ''' fields 41/32 instead of USCBONDACCRUAL, and leaves bmCalculatingBondInterestAccrual unset
    ''' while the payment stream is built.
    ''' </summary>
    Dim bInterestAmoNETreport As Boolean
    ''' <summary>
    ''' In the standard report, switches the sort to the 41/32 fields and clears bIncludeTheJournal,
    ''' so no allocation, voucher or upload file follows.
    ''' </summary>
    Dim bDoingRowHeaderReport As Boolean
    ''' <summary>
    ''' For choices 13 and 44, chooses the "Column O, Costs" title suffix and keeps RB6 from
    ''' changing bFASBDiscountIsIncome.
    ''' </summary>
    Dim bDoingIssueCosts As Boolean
    ''' <summary>
    ''' When False once the report is shown, bmCancelPBar is forced True, which skips allocation,
    ''' the journal voucher and the upload file.
    ''' </summary>
    Dim bIncludeTheJournal As Boolean
    ''' <summary>
    ''' The three filter flags are applied to the built rows in this order: new records, zero
    ''' balance, take all this month.
    ''' </summary>
    Dim bNewRecordsReport As Boolean
    Dim bZeroBalanceReport As Boolean
    Dim bTakeAllThisMonth As Boolean
    ''' <summary>
    ''' Selects the accrual path, which sums payment-stream amounts inside the report window and
    ''' appends the total to field 13.
    ''' </summary>
    Dim bInterestAccrualReport As Boolean
    ''' <summary>
    ''' Appended as the last smdot-separated part of field 13 in accrual rows.
    ''' </summary>
    Dim sAccrualJVisFor As String
    ''' <summary>
    ''' Extended by the standard report for choices 13 and 44, then passed to every sort call and to
    ''' the journal voucher builder.
    ''' </summary>
    Dim sExtraReportTitle As String
    ''' <summary>
    ''' Selects the par amortization path; psubF8ThreadSub sets it back to False after copying
    ''' amCF(1) into amCF(2).
    ''' </summary>
    Dim bParAmortizationReport As Boolean
    ''' <summary>
    ''' Remembers the last chosen file; while it is empty, trial-demo instructions suggest a default
    ''' file name and set the starting folder.
    ''' </summary>
    Dim sExcelReportFileNameOpened As String
    ''' <summary>
    ''' Passed unchanged to every modReportingSortWork call.
    ''' </summary>
    Dim bIncludeDetail As Boolean
    ''' <summary>
    ''' Rows returned by qfunOpenImport; psubF6 runs only when there is at least one.
    ''' </summary>
    Dim alPastedArray As ArrayList
    ''' <summary>
    ''' Copied into amCF(2) for the par and accrual reports; its YYMM value is the lower bound of
    ''' the window in which stream amounts are summed.
    ''' </summary>
    Dim sWasDate As String
    ''' <summary>
    ''' Passed to the new-records filter.
    ''' </summary>
    Dim sCalcDate As String

    ''' <summary>
    ''' Runs the report pipeline in stages: build rows, filter, sort and view, allocate, journal
    ''' voucher, then upload file. A cancel or error sets bmCancelPBar, which stops every later
    ''' stage.
    ''' </summary>
    Private Sub psubF8ThreadSub()

        almJVLineAmounts = New ArrayList  'clears out retained values ONLY when starting to calculate another JV
        almJVArray = New ArrayList
        ' Emptying these lists makes the allocation stage call modAllocateReadMasterMethods and
        ' modAllocateReadCostCenters again.
        almMethods = New ArrayList
        almCostCenters = New ArrayList

        ' Cleared so that only errors raised during this run stop the allocation reads.
        imError = 0

        salPage = New ArrayList
        bmCancelPBar = False
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() Cursor = Cursors.WaitCursor)


        'For PPQ purposes we're going to restore the array of phrases

        Dim sCompareAPPU As String = smAPPU
        Dim iCompareMax As Integer = imMaxFields
        ' smAPPU is switched to "PPQ" and imMaxFields to 30 only for the psubModCustomerPPQ call;
        ' both are put back right after it, so the rest of the run sees the original values.
        imMaxFields = 30

        smAPPU = "PPQ"
        psubModCustomerPPQ()

        smAPPU = sCompareAPPU
        imMaxFields = iCompareMax

        Dim k As Integer

        ' Slot 29 of saShortFName is set before modsubInitializeExtraBondFields runs.
        saShortFName(29) = smVALREREL80BookValue
        modsubInitializeExtraBondFields()

        bmAllowPBarToCancel = True
        ' The bar's maximum is the record count. Progress and the cancel check happen once every
        ' 25 records: with 60 records, at the 25th and 50th only. A cancel between checks
        ' therefore takes effect at the next multiple of 25.
        qsubPBar(-1, almRecords.Count, "Building report records ....")

        Dim alReport As New ArrayList       'the report's detail records
        Dim alAccrual As ArrayList

        ' During the loop amCF(2) holds the window start and amCF(1) the thru date. The par report
        ' later copies amCF(1) back into amCF(2).
        If bParAmortizationReport = True Or bInterestAccrualReport = True Then
            amCF(2) = sWasDate
            amCF(1) = sParAmortizeThruDate
        End If

        ' Stream entries count only when their month is at or after the report month and at or
        ' before the thru month. With report month M and thru month M+2, entries in M, M+1 and M+2
        ' are summed, and the first entry after M+2 ends the loop.
        Dim iParYYMM As String = modDateYYMM(sParAmortizeThruDate)
        Dim iReportYYMM As String = modDateYYMM(sWasDate)

        For k = 0 To almRecords.Count - 1

            If (k + 1) Mod 25 = 0 Then
                qsubPBar(k + 1, 0, " ")
                If bmCancelPBar = True Then
                    Exit For
                End If
            End If

            ' Loads the packed record into samRecord; each branch below rewrites samRecord fields,
            ' and modPack later packs them back.
            modUnpack(almRecords(k))

            ' Non-par path: moves fields into report columns according to smUSCchoice, adding an
            ' accrual total first when the accrual report is chosen.
            If bParAmortizationReport = False Then
                Select Case smUSCchoice
                    Case "80"

                        If bInterestAccrualReport Then
                            ' Field 13 is split before it is extended, so fields 9 and 10 later
                            ' take its original second and third parts.
                            Dim s13array() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)

                            'keep this value
                            Dim sKeepPurchaseDate As String = samRecord(3)

                            Dim sAmortizeThrough As String = amCF(2)
                            If bInterestAmoNETreport Then
                                sAmortizeThrough = sParAmortizeThruDate
                            Else
                                sAmortizeThrough = sParAmortizeThruDate

                            End If

                            ' Snapshot of the whole record. After the stream is summed, the record
                            ' is reloaded from this snapshot before field 13 is extended, so the
                            ' temporary field swaps below never reach the report.
                            Dim sKeepUploadRecordCreate As String = modPack()

                            Dim iSecondPeriod As Integer = iSecondPeriodMonths 'in case a second has been chosen accrual period

                            Dim dAccrualThisPeriod As Decimal = 0
                            Dim sKeepInterestMaturityDate As String = samRecord(31)

                            Dim sKeepIS1 As String = samRecord(1)
                            Dim sKeepIS16 As String = samRecord(16)
                            Dim sKeepIS29 As String = samRecord(29)

                            ' Fields 1, 29 and 16 briefly take the values of fields 40, 33 and 34
                            ' for the stream call, then get their saved values back.
                            samRecord(1) = samRecord(40)
                            samRecord(29) = samRecord(33)
                            samRecord(16) = samRecord(34)

                            Dim alBondStream As ArrayList

                            If bInterestAmoNETreport Then
                                alBondStream = modfunFASBConvertibleBondPaymentStream(False, sAmortizeThrough, sKeepInterestMaturityDate)
                            Else
                                ' bmCalculatingBondInterestAccrual is True only around the stream
                                ' call, and only for the non-AmoNET accrual report.
                                bmCalculatingBondInterestAccrual = True
                                If modDateYYMM(amCF(1)) = modDateYYMM(amCF(2)) Then
                                    alBondStream = modfunFASBConvertibleBondPaymentStream(False, sAmortizeThrough, sKeepInterestMaturityDate)
                                Else
                                    alBondStream = modfunFASBConvertibleBondPaymentStream(False, sAmortizeThrough, sKeepInterestMaturityDate)
                                End If
                                bmCalculatingBondInterestAccrual = False
                            End If

                            samRecord(1) = sKeepIS1
                            samRecord(29) = sKeepIS29
                            samRecord(16) = sKeepIS16

                            'if the date is found then it will add all of the records until it reaches the interest maturity date less 1 day
                            'the totals will be in the Purchased accrual interest fields 

                            Dim saParts() As String = Nothing
                            Dim i As Integer = 0

                            ' The empty Catch means a bad entry, such as a non-numeric amount,
                            ' ends the sum at the total gathered so far and the report carries on.
                            Try
                                If alBondStream.Count > 0 Then
                                    i = 0
                                    While i <= alBondStream.Count - 1
                                        '09810811.311.00123
                                        'YYMMDD.transNumber1transNumber2 .interest amount

                                        '2010 2879#103#1158#40#1.00#.00#.00#Accrual Thru 2009/12/31<JV 09 10 28>

                                        saParts = Split(alBondStream(i), cmChar, -1, CompareMethod.Text)
                                        Dim sstring As String = alBondStream(i)

                                        ' Entries are split on cmChar: part 0 is the date and part
                                        ' 2 the amount. Entries before the report month are
                                        ' skipped without ending the loop. Example: entries in M,
                                        ' M+1 and M+2 with amounts 10, 20 and 30 and a thru month
                                        ' of M+1 give 30, and the loop exits at M+2.
                                        If modDateYYMM(saParts(0)) >= iReportYYMM Then
                                            If modDateYYMM(saParts(0)) > iParYYMM Then
                                                'DONE SO EXIT the loop
                                                Exit While
                                            End If

                                            dAccrualThisPeriod += CDec(saParts(2))

                                        End If
                                        i += 1

                                    End While

                                End If

                            Catch
                            End Try

                            modUnpack(sKeepUploadRecordCreate)
                            ' saParts holds the last entry split: the one past the thru month, or
                            ' the final entry, and is empty when the stream yields none. The amount
                            ' is formatted with grouping and two decimals, so 1234.5 becomes
                            ' "1,234.50".
                            samRecord(13) &= smdot & Format(dAccrualThisPeriod, "#,##0.00") & smdot & If(saParts Is Nothing, "", saParts(10)) & smdot & sAccrualJVisFor
                            ' Fields 9 and 10 take the second and third parts of field 13 as it
                            ' stood before the accrual parts were added.
                            samRecord(9) = s13array(1)
                            samRecord(10) = s13array(2)
                            samRecord(3) = sKeepPurchaseDate

                            ' A blank field 31 keeps field 36. Otherwise field 36 is zeroed when
                            ' field 31 falls before the report month or after the thru month, so
                            ' only maturities inside the window keep their amount.
                            If Trim(samRecord(31)) <> "" Then

                                If modDateYYMM(samRecord(31)) < iReportYYMM Then
                                    samRecord(36) = "0.00"

                                Else
                                    If modDateYYMM(samRecord(31)) > iParYYMM Then
                                        samRecord(36) = "0.00"
                                    End If

                                End If

                            End If

                        End If

                        'Changed to a Premium Bond on the 3rd procedure and the purchased columns contain the 1st interval
                        'if the amort Thru date falls on the next interval this will add that accrued amount to this field
                        'called nextaccrual

                        samRecord(14) = samRecord(42)
                        samRecord(17) = samRecord(29)
                        samRecord(12) = samRecord(51)
                        samRecord(6) = samRecord(6).Replace("D", "I").Replace("P", "E")

                    Case Else
                        ' Any other choice takes fields 14 and 17 from 19 and 27 and blanks field
                        ' 12.
                        samRecord(14) = samRecord(19)
                        samRecord(17) = samRecord(27)
                        samRecord(12) = ""

                End Select

                samRecord(4) = samRecord(8) 'interests are both 7 and 8 set same

                ' Field 8 has already been copied into field 4, so clearing it loses nothing.
                samRecord(8) = "" 'revised acquisition entry so clear out
                samRecord(11) = samRecord(6)  'type
                samRecord(15) = samRecord(1) 'Interest

            Else
                If 1 <> 0 Then

                    ' Fields 6 and 29 are saved here because the steps below overwrite them; they
                    ' come back as fields 11 and 17.
                    Dim sKeepSamRecord6 As String = samRecord(6)
                    Dim sKeepSamRecord17 As String = samRecord(29)
                    Dim dAccountingYieldPercent As Double = samRecord(2)

                    samRecord(4) = "0.00"
                    samRecord(5) = Format(dAccountingYieldPercent, "#,##0.00")
                    samRecord(6) = "P"
                    samRecord(8) = samRecord(5)
                    ' Field 27 is twice the yield from field 2, formatted with grouping and two
                    ' decimals: 1.25 gives "2.50". Field 29 then copies it.
                    samRecord(27) = Format(dAccountingYieldPercent * 2, "#,##0.00")
                    samRecord(28) = "100.00"
                    samRecord(29) = samRecord(27)

                    'this is a stream of ONLY premiums(met code a.)
                    alAccrual = modfunFASBConvertibleBondStraightLinePaymentStream(False, sParAmortizeThruDate, samRecord(31))

                    Dim dMetaA As Double = 0

                    'will need to have reports for extra years, leave name the same but changed for 2 years etc

                    Dim saParts() As String

                    Try
                        If alAccrual.Count > 0 Then

                            Dim i As Integer = 0
                            While i <= alAccrual.Count - 1
                                saParts = Split(alAccrual(i), cmChar, -1, CompareMethod.Text)


                                If modDateYYMM(saParts(0)) >= iReportYYMM Then
                                    If modDateYYMM(saParts(0)) > iParYYMM Then
                                        'DONE SO EXIT the loop
                                        Exit While
                                    End If

                                    ' Sums part 3 of each straight-line entry over the same
                                    ' report-month to thru-month window. Field 24 is written only
                                    ' when the stream returns entries.
                                    dMetaA += CDec(saParts(3))
                                End If


                                i += 1
                            End While

                            samRecord(24) = Format(dMetaA, "#,##0.00")
                        End If
                    Catch
                    End Try

                    ' Field 28 defaults to "0". When field 29 is positive and the thru month comes
                    ' before the stream start month, field 28 gets modCalcTime between the two
                    ' dates. The start is field 31 if set, otherwise field 22.
                    samRecord(28) = "0"
                    If samRecord(29) > 0 Then
                        Dim sBondStreamStartDate As String = samRecord(22)

                        If samRecord(31) <> "" Then
                            sBondStreamStartDate = samRecord(31)

                        End If

                        If modDateYYMM(sParAmortizeThruDate) < modDateYYMM(sBondStreamStartDate) Then

                            samRecord(28) = modCalcTime(modGetDate(sParAmortizeThruDate, True), modGetDate(sBondStreamStartDate, True), 1)
                        End If
                    End If

                    samRecord(12) = samRecord(51)
                    samRecord(4) = samRecord(2)
                    samRecord(17) = sKeepSamRecord17
                    samRecord(5) = "0.00"
                    samRecord(15) = samRecord(1)
                    samRecord(11) = sKeepSamRecord6


                    ' Fields 9 and 10 take the fourth and fifth parts of field 13.
                    Dim sTempArray() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)

                    samRecord(9) = sTempArray(3)
                    samRecord(10) = sTempArray(4)

                Else

                    samRecord(6) = "3"
                    samRecord(12) = samRecord(51)
                    samRecord(4) = samRecord(2)
                    samRecord(17) = samRecord(29)
                    samRecord(5) = "0.00"
                    samRecord(15) = samRecord(1)

                    'need to calculate the extra years and amortization
                    samRecord(18) = ""
                    samRecord(19) = "0.00"
                    samRecord(20) = "0"
                    samRecord(8) = ""

                    Dim saExtra() As String
                    saExtra = Split(samRecord(13), smdot, -1, CompareMethod.Text)

                    'the new value became the third element, probably because we added a third value element
                    samRecord(9) = saExtra(3)
                    samRecord(10) = saExtra(4)

                    'calculate the record

                    qsubCalcOneRecord(k + 1) ' among other things performs modFinalizeBondSection(2)

                    'price is @301*,301*   @

                    Try
                        'the FULL Bond amortization was calculated and now we are going for the segmented one @301*

                        If samRecord(30) <> "" Then
                            If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) = "*" Then
                                Dim svar As String = amCF(1)
                                amCF(1) = amCF(2)

                                'will overwrite the full
                                qsubCalcOneRecord(k + 1) ' among other things performs modFinalizeBondSection(2)
                                amCF(1) = svar
                                If amCR(3) > 0 Then

                                    amCR(1) += amCR(3) ' Costs
                                    amCR(2) += amCR(3) ' Costs
                                    amCR(3) = 0 'adjustment
                                    amCR(5) = 0 '31 interest
                                    amCR(6) = 0 'interest received

                                    If samRecord(31) <> "" Then
                                        If modDateYYMM(samRecord(31)) < modDateYYMM(amCF(2)) Then
                                            amCR(1) = 0
                                        End If
                                    Else
                                        If modDateYYMM(samRecord(12)) < modDateYYMM(amCF(2)) Then
                                            amCR(1) = 0
                                        End If
                                    End If

                                End If
                            End If
                        End If

                    Catch

                    End Try

                    qsubUpdateSamRecord()


                End If

            End If

            Dim google As Integer = 0
            For google = 1 To 1 'must be one since both data points are within the same record on one line

                ' With RB9 checked, a record whose field 3 month is after the thru month is left
                ' out of the report.
                If RB9.Checked = True AndAlso modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                    'done
                    Exit For
                End If

                ' Packs the rewritten samRecord into the row list; almRecords itself is not
                ' modified here.
                alReport.Add(modPack)


            Next

        Next k

        ' Final progress call with the count plus one, after the last 25-record step.
        qsubPBar(almRecords.Count + 1, 0, " ")

        ' A cancel during the loop skips filtering and the report, and because the flag stays set,
        ' all later stages are skipped as well.
        If bmCancelPBar = False Then

            bmAllowPBarToCancel = True

            If bNewRecordsReport Then
                alReport = pfunModReportNewRecordsOnly(alReport, sCalcDate)

            End If

            If bZeroBalanceReport Then
                alReport = pfunModReportZeroBalanceRecordsOnly(alReport)

            End If

            If bTakeAllThisMonth Then
                alReport = pfunModReportTakeAllThisMonth(alReport)

            End If

            ' Each report path sets its own value here; it goes back to 1 after the report view
            ' opens.
            imRVWidthReportNumber = 2

            'Do Report
            Try

                bmAllowPBarToCancel = True

                ' An empty result shows a message and sets bmCancelPBar, so no view, allocation,
                ' voucher or upload file follows.
                If alReport.Count = 0 Then 'Nothing to return!

                    psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    psubmodLVUpdatePbar(3, "", 11, 0)
                    Dim sTemp As String = "No records meet the requirements." & smFeed

                    qsubOK(sTemp, "Nothing to report") 'shows the nothing is here text

                    bmCancelPBar = True

                ElseIf bInterestAccrualReport = True Or bParAmortizationReport = True Then

                    ' Par rows sort on fields 3, 9 and 10 under USCPARAMORTIZATION. The AmoNET
                    ' interest report uses fields 41/32. Other accrual rows use USCBONDACCRUAL
                    ' with the par sort keys.
                    If bParAmortizationReport = True Then
                        modReportingSortWork(alReport,
                                                 "3,9,10",
                                                 "9,10",
                                                 "USCPARAMORTIZATION",
                                                 bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)

                        imRVWidthReportNumber = 3


                    ElseIf bInterestAmoNETreport = True Then
                        'interest Accrued
                        imRVWidthReportNumber = 5
                        Dim sCostCenter As String = ""
                        ' When bmVALREREL53IsActive, there is no cost center sort and the sort is by
                        ' method 41 only. Otherwise both use fields 41 and 32.
                        Dim sMethod As String = "41"
                        If Not bmVALREREL53IsActive Then
                            sCostCenter = "41,32"
                            sMethod = "41,32"
                        End If

                        modReportingSortWork(alReport,
                                                    sCostCenter,
                                                   sMethod,
                                                     "VALREREL12INTERESTAMONETcostbasis",
                                                   bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)

                    Else
                        'interest Accrued
                        modReportingSortWork(alReport,
                                                    "3,9,10",
                                                    "9,10",
                                                     "USCBONDACCRUAL",
                                                   bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                        imRVWidthReportNumber = 4


                    End If

                Else 'standard passthru report

                    'FASB
                    Select Case smUSCchoice
                        ' For choices 13 and 44, RB6 clears bFASBDiscountIsIncome unless the
                        ' report is for issue costs.
                        Case "13", "44"
                            If RB6.Checked = True AndAlso bDoingIssueCosts = False Then
                                bFASBDiscountIsIncome = False

                            End If

                            'added second line title for discount vs premium
                            If bDoingIssueCosts Then
                                sExtraReportTitle &= "  Column O, Costs"
                            Else
                                sExtraReportTitle &= "  Premiums and Discounts"
                            End If

                    End Select


                    ' The plain sort list starts with field 30, or with field 3 when
                    ' bmVALREREL80isVALREREL82 is set; the detail keys 9, 10 and 11 are the same
                    ' in both.
                    If bDoingRowHeaderReport = False Then
                        'normal
                        If bmVALREREL80isVALREREL82 = False Then
                            modReportingSortWork(alReport,
                                                     "30,9,10,11",
                                                   "9,10,11",
                                                     "USCFASBTB",
                                                   bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                        Else
                            modReportingSortWork(alReport,
                                                      "3,9,10,11",
                                                   "9,10,11",
                                                     "USCFASBTB",
                                                   bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                        End If
                    Else
                        Dim sCostCenter As String = ""
                        ' Unlike the accrual report, the method key here is "32" when
                        ' bmVALREREL53IsActive; otherwise both lists become "41,32".
                        Dim sMethod As String = "32"
                        If Not bmVALREREL53IsActive Then
                            sCostCenter = "41,32"
                            sMethod = "41,32"
                        End If

                        modReportingSortWork(alReport,
                                                     sCostCenter,
                                                   sMethod,
                                                     "USCFASBTB",
                                                   bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)

                        ' Turning off the journal here makes the run stop after the report view.
                        bIncludeTheJournal = False
                    End If
                End If


            Catch ex As Exception
                Dim sTempError As String = ex.ToString & smFeed
                ' Any exception while sorting or rendering is reported with its full text, and the
                ' run is cancelled.
                qsubInternalError("An error occurred while building the report." & smFeed, sTempError)


                bmCancelPBar = True

            End Try
        End If

        alReport = New ArrayList

        bmAllowPBarToCancel = False

        If bmCancelPBar = False Then

            Dim bKeepTheJournal As Boolean = bmReportPrinter

            ' Landscape is forced on and bmReportPrinter off only while the report view is open;
            ' both are restored right after.
            Dim bKeepBMLandscape As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False

            bmAllowPBarToCancel = True
            qfunOpenAForm(FPBarForm, "REPORTVIEW")

            imRVWidthReportNumber = 1

            bmReportPrinter = bKeepTheJournal
            bmLandscape = bKeepBMLandscape

        End If

        bmAllowPBarToCancel = False
        ' Clears the reporting state once the view closes, whether or not it was shown.
        modReportingClear()

        If bIncludeTheJournal = False Then
            bmCancelPBar = True

        End If

        ' Allocation runs only when bmAllocate is set. Methods and cost centers are read only if
        ' their lists are empty, and a nonzero imError after a read skips the rest of the stage.
        If bmCancelPBar = False And bmAllocate = True Then


            If almMethods.Count = 0 Then
                modAllocateReadMasterMethods()
            End If

            If imError = 0 Then

                If almCostCenters.Count = 0 Then
                    modAllocateReadCostCenters()
                End If
            End If

            If imError = 0 Then


                bmDidAnyAllocationsOccur = False
                smJVLineDebits = ""

                ' Three title lines (company field 4, current time and a note) match imTitleLines
                ' = 3.
                salPage.Add(samCompanies(0, 4))
                salPage.Add("As of: " & Date.Now)

                salPage.Add("In, Out = counters for system purposes only.")

                imTitleLines = 3
                ' almJVArray is replaced by the allocated version. The allocation report opens
                ' only when an allocation occurred and MLVColumns has columns; salPage is reset
                ' afterwards.
                almJVArray = modfunAllocateAllocate(almJVArray, False, True)

                If bmDidAnyAllocationsOccur = True Then
                    salPage.Add(" ")
                    Dim bAllocPrinterHold As Boolean = bmReportPrinter
                    bmReportPrinter = False
                    salPage.Add(" ")

                    If MLVColumns.Count > 0 Then
                        imRVWidthReportNumber = 9
                        bmAllowPBarToCancel = True
                        qfunOpenAForm(FPBarForm, "REPORTVIEW")

                        bmAllowPBarToCancel = False
                        imRVWidthReportNumber = 1
                    End If
                    bmReportPrinter = bAllocPrinterHold

                    salPage = New ArrayList

                End If

            End If
        End If
        ' Reset after the allocation stage; the voucher stage below depends only on bmCancelPBar.
        imError = 0
        If bmCancelPBar = False Then

            ' The voucher is built with the report's title suffix and shown under "Journal
            ' Voucher"; the big title is cleared afterwards.
            modJVCreateALittleJournalVoucher(sExtraReportTitle)

            If bmCancelPBar = False Then


                bmAllowPBarToCancel = True
                smReportViewBigTitle = "Journal Voucher"

                qfunOpenAForm(Me, "REPORTVIEW")
                smReportViewBigTitle = ""
                imRVWidthReportNumber = 1

            End If
        End If

        'Also need to reinit the top stuff
        modsubUSCsetSamRecord(smUSCchoice)

        ' For the par report, amCF(2) takes the thru date and the flag is cleared, so the next run
        ' must select the par report again.
        If bParAmortizationReport Then

            amCF(2) = amCF(1)
            bParAmortizationReport = False


        End If
        ' The page, column and text lists used by the views are reset before the upload file is
        ' built into salPage.
        salPage = New ArrayList

        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""

        smFormReportViewSortStuff = ""
        If bmCancelPBar = False Then

            ' Upload lines come from almJVArray in the smSSJournalCustomUploadCreate layout. When
            ' there are any, they are saved to the path in company field 17, copied to the
            ' clipboard and shown.
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)

            If bmCancelPBar = False Then
                If salPage.Count > 0 Then

                    modDatasubSaveAnyFile(samCompanies(0, 17), "Posting file", salPage, False)

                    Dim alm As New ArrayList
                    For k = 0 To salPage.Count - 1
                        ' smFeed is stripped so that each clipboard entry holds a single line.
                        alm.Add(CStr(salPage(k)).Replace(smFeed, ""))
                    Next k

                    qsubCopyToClipboard(alm, True, samCompanies(0, 17))
                    bmAllowPBarToCancel = True
                    smReportViewBigTitle = "General Ledger Postings"
                    qsubViewClipboard()
                    smReportViewBigTitle = ""

                    ' The refresh goes through ModInvokeFormStep, the same way the cursor change
                    ' at the start does.
                    ModInvokeDelegates.ModInvokeFormStep(Me, AddressOf Refresh)
                End If
            End If
        End If

        bmAllowPBarToCancel = False

    End Sub
    ''' <summary>
    ''' Opens the SetupEditPMethods dialog modally, only when LabelF9 is visible. bmChanged,
    ''' imCurrent and imWhat are saved and put back afterwards, and the method and cost center lists
    ''' are emptied so the next allocation reads them again.
    ''' </summary>
    Private Sub psubF9LoadSetupEditPMethods()
        If LabelF9.Visible = False Then Exit Sub
        Dim bKeepchanged As Boolean = bmChanged
        Dim iKeepCurrent As Integer = imCurrent
        Dim iKeepWhat As Integer = imWhat
        Dim alKeepgraph As New ArrayList

        ' alGraph is emptied while the dialog is open, and a copy is kept.
        If alGraph.Count > 0 Then
            alKeepgraph.AddRange(alGraph)
            alGraph = New ArrayList

        End If

        Me.Cursor = Cursors.WaitCursor
        qsubLock("T")

        ' A pending error skips the dialog and is cleared, so the next call can open it.
        If imError = 0 Then

            Dim FO As Form
            FO = New SetupEditPMethods


            ' True only while the dialog is shown.
            bmWasSetupEditCalledFromFieldsScreen = True
            Try
                FO.ShowDialog(Me)
            Catch ex As Exception

                Dim sTemp As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim sError As String = "An error occurred trying to open (or while operating within) module: " & FO.Name & smFeed
                qsubInternalError(sError, sTemp)
            Finally
                ' The dialog is disposed and the "T" lock released even when the dialog throws; a
                ' failure in the unlock is swallowed.
                FO.Dispose()
                Try
                    qsubUnLock("T")
                Catch

                End Try
            End Try
        Else
            imError = 0
        End If

        bmWasSetupEditCalledFromFieldsScreen = False
        Me.Refresh()

        'add to clean out new 
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        If alKeepgraph.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alKeepgraph)
        Else
            alGraph = New ArrayList
        End If

        'end add
        bmChanged = bKeepchanged
        imCurrent = iKeepCurrent
        imWhat = iKeepWhat

        imRVWidthReportNumber = 1
        ' The font list is rebuilt with only ListView1 before the sizes are reapplied.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        alGraph = New ArrayList
        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)

    End Sub


    ''' <summary>
    ''' Works in one of two modes chosen by bmOkayToOpenAndImportAFile: open a file in its own
    ''' program, or import rows and process them through psubF6.
    ''' </summary>
    Private Sub psubF7()

        If LabelF7.Visible = True Then

            Dim FDImport As New OpenFileDialog
            Dim sInstructions As String = ""

            bTheFileWasImported = False
            Try
                ' The new dialog is replaced by the shared one, so settings persist between calls.
                FDImport = OpenFileDialog1
                ' In trial-demo mode instructions are built, and when nothing has been opened yet
                ' the default file name and current folder are preset. The name is
                ' MyRecordsAndFees.xlsx for VALREREL82.
                If qfunTrialDemo() = True Then
                    If sExcelReportFileNameOpened = "" Then
                        FDImport.InitialDirectory = Directory.GetCurrentDirectory

                        FDImport.FileName = "MyRecords.xlsx" 'original code

                        If bmVALREREL80isVALREREL82 = True Then
                            FDImport.FileName = "MyRecordsAndFees.xlsx" 'original code
                        End If
                    End If

                    ' cmBold, cmItalic, cmGreen and cmSplit are markers for the message display.
                    ' The text is shown with qsubOK in open mode and passed to qfunOpenImport in
                    ' import mode.
                    sInstructions = cmBold & "Note:" & smFeed &
                          "Multiple files may be listed." & smFeed

                    If bmVALREREL80isVALREREL82 = True Then
                        sInstructions &= cmItalic & "The Index file can be Opened for viewing but do not import the Index file (the software will automatically import indexes)." & smFeed

                    End If


                    If sExcelReportFileNameOpened = "" Then
                        sInstructions &= cmBold & "The system will initially default to and we suggest starting with:" & smFeed &
                                   cmBold & FDImport.FileName & smFeed
                        sInstructions &= smFeed

                    End If

                    sInstructions &= "To view the contents of a file, select ""Open a file""" & smFeed

                    sInstructions &= cmGreen & cmBold & "Tip!  " & cmSplit &
                           "Row 1 column headers contain Excel comments describing column contents and values." & smFeed

                    If bShortFile = False Then
                        sInstructions &= cmGreen & cmBold & "Tip!  " & cmSplit &
                        "Do Not add your records to sample files provided.  Instead, open and ""File, Save As"" using your file names.  This way, you can always reference the sample file at a later date." & smFeed

                    End If


                    sInstructions &= smFeed

                End If

                ' Open mode only shells the chosen file with qsubShell; nothing is imported, and
                ' the file name is remembered for next time.
                If bmOkayToOpenAndImportAFile = False Then
                    If sInstructions <> "" Then qsubOK(sInstructions, "Select a file")

                    Dim FO As New ClassOpenAFile
                    FDImport.Filter = FO.ClassOpenAFileBrowseFilters(2)

                    FDImport.Title = "Open a file to launch Excel.exe"
                    If FDImport.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        sExcelReportFileNameOpened = FDImport.FileName 'remember where we were last time

                        Me.Cursor = Cursors.AppStarting
                        Me.Refresh()
                        qsubShell(FDImport.FileName, "", False)

                        bTheFileWasImported = False
                    End If

                Else


                    Try
                        Dim bHeader As Boolean = False

                        Dim sHeader As String = ""

                        ' The dialog's file name is stored even when no rows are returned.
                        alPastedArray = qfunOpenImport(Me, sInstructions, FDImport, sExcelReportFileNameOpened, bHeader, sHeader, iMaxImportColumns)

                        sExcelReportFileNameOpened = FDImport.FileName


                        ' psubF6 sees bTheFileWasImported as True only for these rows; the flag is
                        ' cleared as soon as it returns.
                        If alPastedArray.Count > 0 Then

                            bTheFileWasImported = True
                            psubF6() 'import the imported file

                            bTheFileWasImported = False
                        End If

                    Catch 'when we getnext the file Err = 62
                        ' Any import failure shows a message; the inner Try swallows a failure of
                        ' the message itself, and Finally clears the flag on every path.
                        bTheFileWasImported = False
                        Try
                            Me.Refresh()
                            qsubOK("Could not import the file.", "Error")
                        Catch
                        End Try

                    Finally
                        bTheFileWasImported = False
                    End Try

                End If
            Catch
            End Try

        End If

        ' Whatever path was taken, the flag ends False and the cursor goes back to default.
        bTheFileWasImported = False

        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub

End Class
