' Turns the bond records in almRecords into report rows, then runs the report view, optional cost
' allocation, journal voucher and posting-file stages from the same data. Each record is unpacked
' into the shared samRecord buffer by modUnpack. Its fields are remapped, and for some report
' types recalculated through modfunFASBConvertibleBondPaymentStream, before modPack turns the
' buffer back into a row for almNewRecords. The rows go to modReportingSortWork with total and
' subtotal column lists chosen by report number, flags and version, and qfunOpenAForm shows the
' result. Module-level fields carry all state between stages, and bmCancelPBar is the single stop
' signal: once the user, an empty result, an error or the lack of a journal sets it, every later
' stage is skipped.
Option Strict Off
Option Explicit On

Partial Public Class FormVALREREL72IssueCosts
    Inherits MasterForm


    ''' <summary>
    ''' Takes no arguments and returns nothing. All inputs come from form and module fields such as
    ''' almRecords, imReportNumber, smUSCchoice and the report flags, and all output goes to report
    ''' views, the clipboard and the saved posting file.
    ''' </summary>
    Private Sub psubF8ThreadSub()

        ' The four allocation lists, the error flag, the page list and the cancel flag are reset
        ' first, so nothing from an earlier run reaches this run's allocation, journal voucher or
        ' cancel checks.
        ModAllocate.almJVLineAmounts = New ArrayList
        ModAllocate.almJVArray = New ArrayList
        ModAllocate.almMethods = New ArrayList
        ModAllocate.almCostCenters = New ArrayList
        imError = False
        salPage = New ArrayList
        bmCancelPBar = False
        Me.Cursor = Cursors.WaitCursor

        ' smAPPU and imMaxFields are switched to "PPQ" and 30 only while psubModCustomerPPQ runs.
        ' The saved values are put back right after, so the rest of the routine sees the
        ' originals.
        Dim sTemp As String = smAPPU
        Dim imTemp As Integer = imMaxFields
        imMaxFields = 30
        smAPPU = "PPQ"

        psubModCustomerPPQ()
        smAPPU = sTemp
        imMaxFields = imTemp

        ' Field name slot 29 is set to "BookValue" before modsubInitializeExtraBondFields runs.
        saShortFName(29) = "BookValue"
        modsubInitializeExtraBondFields()

        bmAllowPBarToCancel = True
        ' The bar is started with -1 and the record count. Inside the loop it is advanced with the
        ' current position and 0, and after the loop with the count plus one. Because
        ' bmAllowPBarToCancel is on, the user can set bmCancelPBar while records are being built.
        qsubPBar(-1, almRecords.Count, "Building report records ....")
        Dim imCounter As Integer
        Dim almNewRecords As New ArrayList

        ' For par amortization and interest accrual reports, amCF(2) holds the span start date and
        ' amCF(1) the amortize-through date. In the par amortization case, amCF(1) is copied back
        ' into amCF(2) near the end of the routine.
        If bParAmortizationReport Or bInterestAccrualReport Then
            'Save the real date at [2]
            amCF(2) = sWasDate

            amCF(1) = sParAmortizeThruDate
        End If

        ' The two month keys bound the report span: the lower one comes from sWasDate and the
        ' upper one from the amortize-through date. They are compared with string < and >, so the
        ' ordering depends on modDateYYMM giving the same fixed-width form on both sides.
        Dim sAmortizeThruYYMM As String = modDateYYMM(sParAmortizeThruDate)
        Dim sReportSpanBeginDateYYMM As String = modDateYYMM(sWasDate)

        ' Kept in a field because the start-of-period payment stream calls below derive their
        ' start date from it.
        smVALREREL72ReportSpanBeginMonth = sWasDate

        Dim sUpperReportDateYYMM As String = sAmortizeThruYYMM
        Dim sLowerReportDateYYMM As String = sReportSpanBeginDateYYMM


        ' Progress and the cancel check happen every 25th record, or every 5th for report 5. With
        ' 60 records and the default step, updates fall at records 25 and 50 only. A cancel
        ' between them takes effect at the next multiple.
        Dim imPercentIncrement As Integer = 25
        If imReportNumber = 5 Then imPercentIncrement = 5


        Dim sTest() As String

        For imCounter = 0 To almRecords.Count - 1
            'Every 25th record, increment progress bar...

            If (imCounter + 1) Mod imPercentIncrement = 0 Then
                qsubPBar(imCounter + 1, 0, " ")
                If bmCancelPBar Then
                    ' Leaving the loop here skips the remaining records, and with bmCancelPBar
                    ' set, every stage after the loop is skipped too.
                    Exit For
                End If
            End If

            '//////////////////////////////////////////////////////////////////////////////////////
            'Translate record to sam... (used to write/rewrite record to disk)...
            modUnpack(CStr(almRecords.Item(imCounter)))
            '//////////////////////////////////////////////////////////////////////////////////////

            '//////////////////////////////////////////////////////////////////////////////////////
            If bmVALRERELPar2 Then
                ' dEIR is computed from the freshly unpacked record only when bmVALRERELPar2 is
                ' set. Otherwise it keeps whatever value it already had.
                dEIR = modfunFASBBondCalculateRate()
            End If
            '//////////////////////////////////////////////////////////////////////////////////////


            '//////////////////////////////////////////////////////////////////////////////////////
            'DEFAULT SAMRECORD[62] to 0.00
            samRecord(62) = "0.00"
            '//////////////////////////////////////////////////////////////////////////////////////

            Dim sBondKeyNumber As String = samRecord(30)
            'BondKey*1
            If InStr(sBondKeyNumber, "*") > 0 Then
                ' Only the text before the first "*" is kept as the key, trimmed, so "B100 * 2"
                ' becomes "B100". A key without "*" is used as it stands.
                Try
                    sBondKeyNumber = Trim(Split(sBondKeyNumber, "*", -1, CompareMethod.Text)(0))
                Catch
                End Try
            End If

            ' Every report other than 3 lists the bond key with the untouched packed record from
            ' almRecords. Report 3 adds its key further down with the recalculated record, and
            ' only in the accrual or finalized path of the discount and premium choices.
            Select Case imReportNumber
                Case 3
                    'Don't include in review listview for issue costs
                Case Else
                    alVALREREL72ReportViewBondKeys.Add(sBondKeyNumber)
                    alVALREREL72ReportViewBondSamRecords.Add(almRecords.Item(imCounter))
                    bmOkayToEditAReportRecord = True
            End Select

            Dim bAddedToATable As Boolean

            bAddedToATable = False
            ' Par amortization records skip all the field remapping below and reach the final
            ' filter exactly as unpacked.
            If Not bParAmortizationReport Then
                Dim bAddToView As Boolean

                Select Case smUSCchoice

                    ' These four choices are handled as discount and premium methods; every other
                    ' choice falls to Case Else.
                    Case "13", "40", "44", "49"
                        '13 amortized cost / ifrs
                        '40 rollforward (no longer on the menu)
                        '44 bond trial balance
                        '49 benefit sharing (no longer on the menu)


                        If bInterestAccrualReport Or bFinalizedReport Then

                            ' The accrual month is the amortize-through date. Field 36 is cleared
                            ' when the month of the field 31 date lies outside the span. With a
                            ' span of 2301 to 2312, a field 31 month of 2401 is above the upper
                            ' bound and zeroes field 36. A blank field 31 leaves field 36 alone.
                            smVALREREL72AccrualReportingMonth = sParAmortizeThruDate

                            If Trim(samRecord(31)) <> "" Then
                                Select Case True
                                    Case modDateYYMM(samRecord(31)) < sLowerReportDateYYMM
                                        samRecord(36) = "0.00"
                                    Case modDateYYMM(samRecord(31)) > sUpperReportDateYYMM
                                        samRecord(36) = "0.00"
                                End Select
                            End If

                            Dim almFASBBondDescriptionArray As New ArrayList

                            If imReportNumber = 3 Then
                                ' Report 3 recalculates with pfunCalculateOID, then moves field 49
                                ' into 16 and 34 and zeroes 45, 46 and 36. The order matters: 16
                                ' must take 49 before 34 copies 16.
                                pfunCalculateOID()
                                samRecord(16) = samRecord(49)
                                samRecord(34) = samRecord(16)
                                samRecord(45) = "0.00"
                                samRecord(46) = "0.00"
                                samRecord(36) = "0.00"
                                bmIncludeCalendarGraphInterest = False
                                almFASBBondDescriptionArray = modfunFASBConvertibleBondPaymentStream(bUseYield, smVALREREL72AccrualReportingMonth, samRecord(31))
                                bmIncludeCalendarGraphInterest = False
                                Try
                                    ' Field 13 is treated as a list separated by smdot. With at
                                    ' least three parts, the second and third become the account
                                    ' (9) and offset (10). With fewer parts, 9 and 10 keep their
                                    ' values, and any error puts the "Unknown" texts in them.
                                    Dim sAccounts() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                                    If UBound(sAccounts) > 1 Then
                                        samRecord(9) = sAccounts(1)
                                        samRecord(10) = sAccounts(2)
                                    End If
                                Catch ex As Exception
                                    samRecord(9) = "Unknown"
                                    samRecord(10) = "Unknown offset"
                                End Try
                                alVALREREL72ReportViewBondKeys.Add(sBondKeyNumber)
                                ' Unlike the other reports, report 3 lists the record as modPack
                                ' produces it after these changes.
                                alVALREREL72ReportViewBondSamRecords.Add(modPack())
                                bmOkayToEditAReportRecord = True
                            End If

                            modPack()

                        End If


                        ' Discount and premium choices take fields 14, 17 and 12 from 42, 29 and
                        ' 22. Other choices take 14 and 17 from 19 and 27 and blank 12.
                        samRecord(14) = samRecord(42)
                        samRecord(17) = samRecord(29)
                        samRecord(12) = samRecord(22)
                        '//////////////////////////////////////////////////////////////////////////////


                    Case Else   'Not a discount and premium method

                        samRecord(14) = samRecord(19)
                        samRecord(17) = samRecord(27)
                        samRecord(12) = ""

                End Select

                ' Field 8 is copied to 4 before it is blanked; swapping these two lines would put
                ' an empty value in 4.
                samRecord(4) = samRecord(8)
                samRecord(8) = ""
                samRecord(11) = samRecord(6)    '/// Beginning balances
                samRecord(15) = samRecord(1)    '/// Maturity balances

                If imReportNumber = 2 Then
                    ' Report 2 with the issue-costs-only flag pulls account and offset out of
                    ' field 13 the same way report 3 does, with its own "Unknown" fallback texts.
                    If bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly Then
                        Try
                            Dim sSample() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                            If UBound(sSample) > 1 Then
                                samRecord(9) = sSample(1)
                                samRecord(10) = sSample(2)
                            End If
                        Catch ex As Exception
                            samRecord(9) = "Unknown issue account"      'account
                            samRecord(10) = "Unknown issue account offset" 'offset
                        End Try
                    End If
                End If
                ' bAddToView starts True for every record, and only report 5 can turn it off. It
                ' decides whether field 13 is rebuilt below.
                bAddToView = True

                'IF SINGLE DAY REPORT THEN DO NOT ADD RECORDS AFTER THIS DATE
                If imReportNumber = 5 Then
                    ' A record whose field 3 month is after the through month is not rebuilt.
                    If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                        bAddToView = False
                    End If
                    ' Don't include issue cost bonds with installment payments known to be paid after the report period
                    If samRecord(59) <> "" Then
                        ' The date picker value is turned into the same date form as the fields. A
                        ' record whose field 59 month is earlier than the picker month is not
                        ' rebuilt. A blank field 59 skips this test.
                        Dim sTempPremDsc As String = ChangeToMDY(DP1.Value.ToShortDateString)
                        'Check to see if first interest payment date is later than the report period...

                        If modDateYYMM(samRecord(59)) < modDateYYMM(sTempPremDsc) Then
                            bAddToView = False
                        End If
                    End If

                    If bAddToView Then
                        ' Field 13 first gets a placeholder of eleven smdot-separated values:
                        ' fields 2, 8 and 33 followed by eight zeros. Field 8 is already blank
                        ' here because it was cleared above. The record is then packed into
                        ' sPackedRecord as a snapshot, so it can be restored after the fresh
                        ' unpacks below overwrite samRecord.
                        samRecord(13) = samRecord(2) & smdot & samRecord(8) & smdot & samRecord(33) & smdot & _
                        "0.00" & smdot & "0.00" & smdot & "0.00" & smdot & "0.00" & smdot & "0.00" & smdot & "0.00" & smdot & "0.00" & smdot & "0.00"

                        Dim sPackedRecord As String = modPack()
                        Dim almCurrentPeriodNewLoans As New ArrayList
                        Dim sAmortizeAmount As String
                        Dim sRegularAmoAmount As String
                        Dim sLeftoverAmoAmount As String
                        Dim CRNTStartDate As String
                        Dim dAmoBalAtStart As Double
                        Dim dOIDLeftAtStart As Double
                        Dim dAmoBalthruEndOfRPT As Double
                        Dim dOIDLeftthruEndOfRPT As Double

                        ' The stored record is unpacked again so the streams work from the stored
                        ' values rather than the remapped ones. Fields 40, 33 and 34 are copied
                        ' into 1, 29 and 16 first.
                        modUnpack(almRecords.Item(imCounter))
                        samRecord(1) = samRecord(40)
                        samRecord(29) = samRecord(33)
                        samRecord(16) = samRecord(34)

                        ' The first stream's start date is derived from the span begin month
                        ' through modAddTime(…, -1, 1) and ChangeDateToMDY.
                        CRNTStartDate = ChangeDateToMDY(modAddTime(modGetDate(smVALREREL72ReportSpanBeginMonth, True), -1, 1))
                        bmIncludeCalendarGraphInterest = False
                        almCurrentPeriodNewLoans = modfunFASBConvertibleBondPaymentStream(False, CRNTStartDate, samRecord(31))
                        bmIncludeCalendarGraphInterest = False
                        ' All amounts default to zero, so a bond whose first stream is empty ends
                        ' up with seven zero values in field 13.
                        sAmortizeAmount = "0.00"
                        sRegularAmoAmount = "0.00"
                        sLeftoverAmoAmount = "0.00"
                        dAmoBalAtStart = 0.0
                        dOIDLeftAtStart = 0.0
                        dAmoBalthruEndOfRPT = 0.0
                        dOIDLeftthruEndOfRPT = 0.0

                        ' The last row of the stream up to the start date is split on cmChar. Its
                        ' positions 5, 6 and 7 give the amortize, regular and leftover amounts.
                        If almCurrentPeriodNewLoans.Count > 0 Then
                            sTest = Split(almCurrentPeriodNewLoans.Item(almCurrentPeriodNewLoans.Count - 1), cmChar, -1, CompareMethod.Text)
                            sAmortizeAmount = sTest(5)
                            sRegularAmoAmount = sTest(6)
                            sLeftoverAmoAmount = sTest(7)

                            ' The same three field copies are made again, so the second stream
                            ' call gets the same field values as the first.
                            samRecord(1) = samRecord(40)
                            samRecord(29) = samRecord(33)
                            samRecord(16) = samRecord(34)

                            bmIncludeCalendarGraphInterest = False
                            ' The second stream runs to the amortize-through date, and only its
                            ' last imBackupPeriod rows are summed. That count comes from
                            ' iSecondPeriodMonths, with a minimum of 1. With 24 rows and 3 months,
                            ' rows 21 to 23 are summed. With 2 rows and 3 months, the start is
                            ' clamped to 0 and both rows are summed.
                            almCurrentPeriodNewLoans = modfunFASBConvertibleBondPaymentStream(False, sParAmortizeThruDate, samRecord(31))
                            bmIncludeCalendarGraphInterest = False
                            Dim imBackupPeriod As Integer = iSecondPeriodMonths
                            If imBackupPeriod = 0 Then imBackupPeriod = 1
                            Dim imSkipBackupPeriod As Integer = almCurrentPeriodNewLoans.Count - imBackupPeriod
                            If imSkipBackupPeriod < 0 Then imSkipBackupPeriod = 0
                            For imCounter2 As Integer = imSkipBackupPeriod To almCurrentPeriodNewLoans.Count - 1
                                sTest = Split(almCurrentPeriodNewLoans.Item(imCounter2), cmChar, -1, CompareMethod.Text)
                                ' Position 2 of each row adds to the OID left at the end. Position
                                ' 14, when present, is a "\"-separated group whose element 2 adds
                                ' to the OID left at the start. Position 19 gives element 2 for
                                ' the amortization balance at the start and element 13 for the
                                ' balance through the end of the report. A conversion error inside
                                ' either group is caught, and that value adds nothing.
                                dOIDLeftthruEndOfRPT += sTest(2)
                                If UBound(sTest) > 13 Then
                                    Dim sTest2() As String = Split(sTest(14), "\", -1, CompareMethod.Text)
                                    Try
                                        If UBound(sTest2) > 1 Then
                                            dOIDLeftAtStart += sTest2(2)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                If UBound(sTest) > 18 Then
                                    Dim sTest2() As String = Split(sTest(19), "\", -1, CompareMethod.Text)
                                    Try
                                        If UBound(sTest2) > 1 Then
                                            dAmoBalAtStart += sTest2(2)
                                        End If
                                        If UBound(sTest2) > 12 Then
                                            dAmoBalthruEndOfRPT += sTest2(13)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            Next
                        End If

                        ' Issue cost values default to zero and are calculated only when field 53
                        ' of the record is not blank.
                        Dim sIssueCostIRRAmt As String = "0.00"
                        dIssueCostBalance = 0.0

                        If samRecord(53) <> "" Then
                            ' Starts again from the stored record, repeats the field copies and
                            ' the OID recalculation used for report 3, and takes the starting
                            ' issue cost balance from field 8.
                            modUnpack(almRecords.Item(imCounter))
                            samRecord(1) = samRecord(40)
                            samRecord(29) = samRecord(33)
                            samRecord(16) = samRecord(34)
                            pfunCalculateOID()
                            samRecord(16) = samRecord(49)
                            samRecord(34) = samRecord(16)
                            samRecord(45) = "0.00"
                            samRecord(46) = "0.00"
                            samRecord(36) = "0.00"
                            dIssueCostBalance = samRecord(8)

                            CRNTStartDate = ChangeDateToMDY(modAddTime(modGetDate(smVALREREL72ReportSpanBeginMonth, True), -1, 1))
                            bmIncludeCalendarGraphInterest = False
                            almCurrentPeriodNewLoans = modfunFASBConvertibleBondPaymentStream(False, CRNTStartDate, samRecord(31))
                            bmIncludeCalendarGraphInterest = False

                            ' Position 6 of the last start-date row becomes the issue cost IRR
                            ' amount. The through-date stream then replaces the balance with
                            ' position 6 of its last row; the loop below covers that one row only.
                            If almCurrentPeriodNewLoans.Count > 0 Then
                                sTest = Split(almCurrentPeriodNewLoans.Item(almCurrentPeriodNewLoans.Count - 1), cmChar, -1, CompareMethod.Text)
                                sIssueCostIRRAmt = sTest(6)

                                samRecord(1) = samRecord(40)
                                samRecord(29) = samRecord(33)
                                samRecord(16) = samRecord(34)

                                bmIncludeCalendarGraphInterest = False
                                almCurrentPeriodNewLoans = modfunFASBConvertibleBondPaymentStream(False, sParAmortizeThruDate, samRecord(31))
                                bmIncludeCalendarGraphInterest = True
                                For imCounter2 As Integer = almCurrentPeriodNewLoans.Count - 1 To almCurrentPeriodNewLoans.Count - 1
                                    sTest = Split(almCurrentPeriodNewLoans.Item(imCounter2), cmChar, -1, CompareMethod.Text)
                                    dIssueCostBalance = sTest(6)
                                Next
                            End If
                        End If

                        ' Restoring the snapshot brings back the remapped record. Field 13 is then
                        ' replaced by seven results formatted with "#,##0.00", so 1234.5 becomes
                        ' "1,234.50".
                        modUnpack(sPackedRecord)
                        samRecord(13) = sAmortizeAmount & smdot & sRegularAmoAmount & smdot & sLeftoverAmoAmount & smdot & _
                                            Format(dOIDLeftAtStart, "#,##0.00") & smdot & _
                                            Format(dAmoBalAtStart, "#,##0.00") & smdot & _
                                            Format(dAmoBalthruEndOfRPT, "#,##0.00") & smdot & _
                                            Format(dOIDLeftthruEndOfRPT, "#,##0.00")

                        ' Four more values are appended, giving eleven values in field 13, the
                        ' same count as the placeholder written before the calculations.
                        samRecord(13) = samRecord(13) & smdot & sIssueCostIRRAmt & smdot & Format(dIssueCostBalance, "#,##0.00") & smdot & "0.00" & smdot & "0.00"
                    End If

                End If

            End If


            'Adds view items...
            For imCounter2 As Integer = 1 To 1
                ' The one-pass loop lets Exit For skip the add. A record is left out in three
                ' cases: RB9 is checked and its field 3 month is after the through month; the
                ' accrual, reversal, cash due or coupon flags apply together with bAddedToATable
                ' and the same date test; or it is a finalized report and field 59 is blank.
                If (RB9.Checked AndAlso modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate)) OrElse _
                    (bAddedToATable AndAlso modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) AndAlso _
                    (bInterestAccrualActualReport Or bInterestAccrualReversal Or bCashDueReport Or bCouponStatusReport)) OrElse _
                    (bFinalizedReport AndAlso samRecord(59) = "") Then
                    Exit For
                End If
                ' modPack turns the current samRecord into the added row, so whatever remapping
                ' happened above is what the report receives.
                almNewRecords.Add(modPack)
            Next

        Next

        ' The bar is moved past the last record. If the loop was cancelled, no report, allocation,
        ' voucher or posting stage runs, because each one is guarded by bmCancelPBar.
        qsubPBar(almRecords.Count + 1, 0, " ")
        If Not bmCancelPBar Then

            bmAllowPBarToCancel = True

            If bNewRecordsReport Then
                ' For the new-records report, pfunModReportNewRecordsOnly filters the built rows
                ' against sCalcDate, and the filtered list replaces them.
                almNewRecords = pfunModReportNewRecordsOnly(almNewRecords, sCalcDate)
            End If

            ' 2 is the default view width; the branches below set their own value around their
            ' sort call.
            imRVWidthReportNumber = 2
            Try

                bmAllowPBarToCancel = True
                ' An empty list shows a message, with an extra reason for reports 8 and 9 and a
                ' tip in the demo. It then sets bmCancelPBar, so every later stage, including the
                ' journal voucher and posting, is skipped.
                If almNewRecords.Count = 0 Then
                    psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    psubmodLVUpdatePbar(3, "", 11, 0)
                    Dim sMsg As String = smFeed
                    sMsg = sMsg & "No records meet the requirements for this report." & smFeed
                    Select Case imReportNumber
                        Case 8
                            sMsg = sMsg & smFeed & "Typically due to all Begin Dates being later than the selected Calendar month." & smFeed

                        Case 9
                            sMsg = sMsg & smFeed & "Typically due to no Coupon Payment Due dates, Maturity Dates or other finalization causes falling within the selected Calendar month." & smFeed

                    End Select
                    sMsg = sMsg & smFeed
                    If qfunTrialDemo() Then
                        sMsg = sMsg & "Demo tip:  Try setting the Calendar to a different month and running this report again." & smFeed
                    End If
                    qsubOK(sMsg, "Nothing to report")
                    bmCancelPBar = True

                Else
                    ' Accrual, par amortization and finalized reports use fixed column lists.
                    ' Every other report goes to the Else branch, where the choice, report number
                    ' and version decide.
                    If bInterestAccrualReport Or bParAmortizationReport Or bFinalizedReport Then
                        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
                        If bParAmortizationReport Then
                            imRVWidthReportNumber = 3
                            ' Column lists are comma-separated column numbers; here totals cover
                            ' 3, 9 and 10, and subtotals 9 and 10.
                            modReportingSortWork(almNewRecords, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                        Else
                            If bFinalizedReport Then
                                'Report 41 is the J.E. listing
                                bmMoreReportsAreComing = False
                                smPopulateExcelWithColorColumnFormats = "A,D,M,M,M,M,M,M,A"
                                bIncludeTheJournal = False
                                ' The finalized listing has no totals, subtotals only column 41,
                                ' and turns the journal off.
                                modReportingSortWork(almNewRecords, "", "41", "VALREREL72FINALIZEDREPORT", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                                imRVWidthReportNumber = 16
                            End If

                            ' Only report 3 reaches modReportingSortWork in this branch. Before
                            ' the call it turns the journal on, marks more reports as coming and
                            ' sets the issue-costs-only flag.
                            If bInterestAmoNETreport Then
                                imRVWidthReportNumber = 5
                                Dim sTotalsColumns As String = ""
                                Dim sSubtotalColumns As String = "41"   ' Always total the Journal Entry Amounts
                                Select Case imReportNumber
                                    Case 3
                                        sTotalsColumns = "3,9,10,11"
                                        sSubtotalColumns = "9,10,11"
                                        bIncludeTheJournal = True
                                        bmMoreReportsAreComing = True
                                        Dim sProgramName As String = "USCFASBTB"
                                        smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,D,R,A"
                                        bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = True
                                        modReportingSortWork(almNewRecords, sTotalsColumns, sSubtotalColumns, sProgramName, bIncludeDetail, _
                                                             ListView1.Columns(3).Text, sExtraReportTitle)
                                        imRVWidthReportNumber = 17
                                End Select
                            Else

                                ' These four checks are separate If blocks rather than
                                ' alternatives, so more than one can run for the same rows, each
                                ' with its own program name. The last one that runs sets the view
                                ' width. Only accrual actual and reversal turn the journal on.
                                If bCouponStatusReport Then
                                    bmMoreReportsAreComing = False
                                    smPopulateExcelWithColorColumnFormats = "A,D,M,M,M,M,M,M,D,D,D,A"
                                    bIncludeTheJournal = False
                                    modReportingSortWork(almNewRecords, "9,10", "9,10", "VALREREL72COUPONSTATUSREPORT", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                                    imRVWidthReportNumber = 15
                                End If
                                If bCashDueReport Then
                                    bmMoreReportsAreComing = False
                                    smPopulateExcelWithColorColumnFormats = "A,D,D,M,M,M,M,M,M,M,D,D,D,D,A"
                                    bIncludeTheJournal = False
                                    modReportingSortWork(almNewRecords, "9,10", "9,10", "VALREREL72CASHDUEREPORT", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                                    imRVWidthReportNumber = 14
                                End If
                                If bInterestAccrualActualReport Then
                                    bmMoreReportsAreComing = True
                                    smPopulateExcelWithColorColumnFormats = "A,D,M,M,M,M,D,D,D,M,M,A"
                                    modReportingSortWork(almNewRecords, "9,10", "9,10", "VALREREL72INTERESTACCRUAL", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                                    imRVWidthReportNumber = 12
                                    bIncludeTheJournal = True
                                End If
                                If bInterestAccrualReversal Then
                                    bmMoreReportsAreComing = True
                                    smPopulateExcelWithColorColumnFormats = "A,D,M,M,M,D,D,D,D,A"
                                    modReportingSortWork(almNewRecords, "9,10", "9,10", "VALREREL72INTERESTACCRUALREVERSAL", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                                    bIncludeTheJournal = True
                                    imRVWidthReportNumber = 13
                                End If
                            End If
                        End If
                        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
                    Else

                        Select Case smUSCchoice
                            ' For choices 13 and 44 with RB6 checked, bFASBDiscountIsIncome is
                            ' cleared unless issue costs are being done.
                            Case "13", "44"
                                If RB6.Checked Then
                                    If Not bDoingIssueCosts Then
                                        bFASBDiscountIsIncome = False
                                    End If
                                End If

                                If bColumnFisIssueCosts Or bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly Then
                                    sExtraReportTitle &= ""
                                Else
                                    sExtraReportTitle &= ""

                                End If
                        End Select

                        ' Row-header reports skip the coupon and trial balance setup and use the
                        ' column 41 and 32 lists instead.
                        If Not bDoingRowHeaderReport Then
                            '/////////////////////////////////////////////////////////////////////////////////////////////////////////////
                            'COUPON OUTPUT
                            If imReportNumber = 5 Then
                                ' Report 5 asks whether to subtotal. C cancels and jumps to M00,
                                ' skipping the sort. N clears both column lists, leaving a plain
                                ' listing. Y keeps 3,9,10,11 and 9,10,11 in the business version
                                ' and drops column 11 from both lists otherwise.
                                smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,M,M,M,M,M,M,M,M,D,D,R,R,A"
                                Dim sTotalsColumns As String = "3,9,10,11"
                                Dim sSubtotalColumns As String = "9,10,11"
                                Dim sProgramName As String = "VALREREL72RECONCILIATIONREPORTFORISSUERS"
                                imRVWidthReportNumber = 18
                                sExtraReportTitle = ""
                                smReportViewBigTitle = "Reconciliation Report for the selected period"
                                Dim sResponse As String
                                Dim sMsg As String = smFeed
                                sMsg &= "Report Period: " & ListView1.Columns(3).Text & smFeed
                                sMsg &= cmItalic & cmFont08 & "(period can be from any calendar month for 1 to 60 months)" & smFeed
                                sMsg &= smFeed
                                sMsg &= "The Reconciliation Report can be run with or without subtotals" & smFeed
                                If bmVALREREL72BusinessVersion Then
                                    sMsg &= "by general ledger Balance Sheet accounts." & smFeed
                                Else
                                    sMsg &= "by column U values." & smFeed
                                End If
                                sMsg &= smFeed
                                sMsg &= "Y = Yes, include subtotals" & smFeed
                                sMsg &= "N = No subtotals (listing only with Report Totals)" & smFeed
                                sMsg &= smFeed
                                ' qfunMsgBox is given the keys "YNC" with "N" as the default. A
                                ' response other than C or N leaves the lists as first set unless
                                ' the Y rule below changes them.
                                sResponse = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Which output format", "YNC", "N", "")
                                If sResponse = "C" Then
                                    bmCancelPBar = True
                                    GoTo M00
                                ElseIf sResponse = "N" Then
                                    sTotalsColumns = ""
                                    sSubtotalColumns = ""
                                End If
                                If sResponse = "Y" And bmVALREREL72BusinessVersion = False Then
                                    sTotalsColumns = "3,9,10"
                                    sSubtotalColumns = "9,10"
                                End If
                                modReportingSortWork(almNewRecords, sTotalsColumns, sSubtotalColumns, sProgramName, bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            Else
                                'INTEREST OUTPUT AND TRIAL BALANCES
                                smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,D,R,A"
                                Dim sTotalsColumns As String = ""
                                Dim sSubtotalColumns As String = ""
                                ' Report 2 totals columns 3, 9, 10 and 11, and in the business
                                ' version turns the journal on; other reports here turn it off.
                                ' Outside the business version the program name changes, and both
                                ' lists become 9 and 10 whatever the report number.
                                If imReportNumber = 2 Then
                                    sTotalsColumns = "3,9,10,11"
                                    sSubtotalColumns = "9,10,11"
                                    If bmVALREREL72BusinessVersion Then
                                        bIncludeTheJournal = True
                                        bmMoreReportsAreComing = True
                                    End If
                                Else
                                    bIncludeTheJournal = False
                                    bmMoreReportsAreComing = False
                                End If

                                Dim sProgramName As String = "USCFASBTB"
                                If Not bmVALREREL72BusinessVersion Then
                                    sProgramName = "VALREREL72TRIALBALANCE"
                                    sTotalsColumns = "9,10"
                                    sSubtotalColumns = "9,10"
                                End If
                                modReportingSortWork(almNewRecords, sTotalsColumns, sSubtotalColumns, sProgramName, bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            End If
                            '/////////////////////////////////////////////////////////////////////////////////////////////////////////////
                        Else
                            '/////////////////////////////////////////////////////////////////////////////////////////////////////////////
                            Dim sTotalsColumns As String = ""
                            ' With bmVALREREL53IsActive only column 32 is subtotaled and nothing is
                            ' totaled. Otherwise columns 41 and 32 get both.
                            Dim sSubtotalColumns As String = "32"
                            If Not bmVALREREL53IsActive Then
                                sTotalsColumns = "41,32"
                                sSubtotalColumns = "41,32"
                            End If
                            smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,D,R,A"
                            Dim sProgramName As String = "USCFASBTB"
                            If Not bmVALREREL72BusinessVersion Then sProgramName = "VALREREL72TRIALBALANCE"
                            modReportingSortWork(almNewRecords, sTotalsColumns, sSubtotalColumns, sProgramName, bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            ' The journal is turned off after the row-header sort, so this path
                            ' never leads to a journal voucher.
                            bIncludeTheJournal = False
                            '/////////////////////////////////////////////////////////////////////////////////////////////////////////////
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Any exception while sorting or reporting is shown with its full text and sets
                ' bmCancelPBar, so the report view and everything after it are skipped.
                Dim sMsg As String = ex.ToString & smFeed
                qsubInternalError("An error occurred while building the report." & smFeed, sMsg)
                bmCancelPBar = True
            End Try
        End If
' M00 is reached both by normal flow and by the Cancel answer in the report 5 prompt; in both
' cases the built rows are dropped here.
M00:
        almNewRecords = New ArrayList

        bmAllowPBarToCancel = False
        If Not bmCancelPBar Then
            ' The printer and orientation settings are saved, forced to landscape on screen for
            ' the report view, and restored after the call.
            Dim bCurrentPrinter As Boolean = bmReportPrinter
            Dim bCurrentLandscape As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            bmAllowPBarToCancel = True
            qfunOpenAForm(FPBarForm, "REPORTVIEW")
            '/////////////////////////////////////////////////////////////////////////////// CLEAR
            imRVWidthReportNumber = 1 'Reset to basic report view value when leaving the SUB so FORMS does not use last report number
            '/////////////////////////////////////////////////////////////////////////////// CLEAR
            bmReportPrinter = bCurrentPrinter
            bmLandscape = bCurrentLandscape
        End If

        '//////////////////////////////////////////////////////////////////////////////////
        smPopulateExcelWithColorColumnFormats = ""
        bmAllowPBarToCancel = False
        ' modReportingClear runs whether or not the report was shown.
        modReportingClear()

        ' Only the business version can keep the journal. Without a journal, bmCancelPBar is set
        ' even after a successful report, and that is what stops the allocation, voucher and
        ' posting stages.
        If Not bmVALREREL72BusinessVersion Then bIncludeTheJournal = False

        If Not bIncludeTheJournal Then bmCancelPBar = True
        '//////////////////////////////////////////////////////////////////////////////////

        '///////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
        If Not bmCancelPBar And bmAllocate Then
            If almMethods.Count = 0 Then modAllocateReadMasterMethods()
            If imError = False Then
                If almCostCenters.Count = 0 Then modAllocateReadCostCenters()
                If imError = False Then
                    bmDidAnyAllocationsOccur = False
                    smJVLineDebits = ""

                    ' Three title lines are added to the page, and imTitleLines is set to match.
                    salPage.Add(samCompanies(0, 4))
                    salPage.Add("As of: " & Date.Now)
                    salPage.Add("In, Out = counters for system purposes only.")
                    imTitleLines = 3
                    ' modfunAllocateAllocate returns the lines that replace almJVArray, which the
                    ' posting file is built from later.
                    almJVArray = modfunAllocateAllocate(almJVArray, False, True)
                    If bmDidAnyAllocationsOccur Then
                        salPage.Add(" ")
                        Dim bAllocPrinterHold As Boolean = bmReportPrinter
                        bmReportPrinter = False
                        salPage.Add(" ")
                        ' The allocation listing is shown only when allocations happened and
                        ' MLVColumns has entries, using view width 9. The page list is emptied
                        ' afterwards.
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
        End If
        ' imError is cleared here whatever happened, so a failed master read does not carry into
        ' the next run.
        imError = 0 'reset error


        If Not bmCancelPBar Then
            ' The voucher view opens only if bmCancelPBar is still clear after
            ' modJVCreateALittleJournalVoucher returns.
            modJVCreateALittleJournalVoucher(sExtraReportTitle)
            If Not bmCancelPBar Then
                bmAllowPBarToCancel = True
                smReportViewBigTitle = "Journal Voucher"
                qfunOpenAForm(Me, "REPORTVIEW")
                smReportViewBigTitle = ""
                '/////////////////////////////////////////////////////////////////////////////// CLEAR
                imRVWidthReportNumber = 1 'Reset to basic report view value when leaving the SUB so FORMS does not use last report number
                '/////////////////////////////////////////////////////////////////////////////// CLEAR
            End If
        End If

        'SET SMSAMRECORD AFTER QFUN OPEN FORM BECAUSE QFUNOPENFORM CLEARS ALL VARS!
        modsubUSCsetSamRecord(smUSCchoice)

        If bParAmortizationReport Then
            ' amCF(2) takes the value in amCF(1), and the par amortization flag is cleared so a
            ' later run starts without it.
            amCF(2) = amCF(1)
            bParAmortizationReport = False
        End If

        ' The page and view collections are replaced before the posting file is built, so none of
        ' the report's view data is left in them.
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""

        If Not bmCancelPBar Then

            ' modfunJVCreateUploadFile builds the posting lines from almJVArray and the custom
            ' upload setting. With no lines, nothing is saved or copied.
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
            If Not bmCancelPBar Then
                If salPage.Count > 0 Then
                    ' The lines are saved through modDatasubSaveAnyFile using samCompanies(0, 17),
                    ' then copied to the clipboard with smFeed removed from each line, so "A" &
                    ' smFeed becomes "A".
                    modDatasubSaveAnyFile(samCompanies(0, 17), "Posting file", salPage, False)

                    Dim salCTPage As New ArrayList
                    For imCounter = 0 To salPage.Count - 1
                        salCTPage.Add(CStr(salPage.Item(imCounter)).Replace(smFeed, ""))
                    Next
                    qsubCopyToClipboard(salCTPage, True, samCompanies(0, 17))

                    bmAllowPBarToCancel = True
                    smReportViewBigTitle = "General Ledger Postings"
                    qsubViewClipboard()
                    smReportViewBigTitle = ""
                End If
            End If
        End If

        ' Leaves the cancel option off on every path that reaches the end of the routine.
        bmAllowPBarToCancel = False
    End Sub


End Class
