' Builds the rows for one of several bond and loan reports, shows them, and can then run
' allocation, a journal voucher and a posting file. Each packed record in almRecords is unpacked
' into samRecord by modUnpack and reshaped according to the report flags, imReportNumber and
' smUSCchoice, often using payment streams from modfunFASBConvertibleBondPaymentStream. If the
' record passes the filters, modPack packs it back into alNewRecords. Around the stream calls,
' fields 1, 29 and 16 are swapped for fields 40, 33 and 34 inside a modPack snapshot, and
' modUnpack restores them afterward. The kept rows go through optional filters and a
' report-specific modReportingSortWork call before the viewer opens. bmCancelPBar gates every
' later stage, and the code after the label TheGirlSellsSeashellsAtTheSeaShore runs whether or not
' it is set.
Option Strict Off
Option Explicit On

Partial Public Class FormVALREREL500RetroLoans
    Inherits MasterForm

    ''' <summary>
    ''' Works only on shared form state: flags such as bInterestAccrualReport and imReportNumber
    ''' choose the path, and results leave through samRecord, almJVArray, salPage and the report
    ''' viewer rather than through a return value.
    ''' </summary>
    Private Sub psubF8ThreadSub()
        ' These lists are replaced on each run, so JV lines, allocation methods and cost centers
        ' from an earlier run never carry over. The allocation stage reloads methods and cost
        ' centers only when these lists are empty.
        almJVLineAmounts = New ArrayList()
        almJVArray = New ArrayList()
        almMethods = New ArrayList()
        almCostCenters = New ArrayList()

        ' The allocation stage proceeds only while imError is 0. salPage collects the allocation
        ' title lines and is replaced again before the posting file is built.
        imError = 0
        salPage = New ArrayList()

        ' Cleared here and checked after progress updates and before each later stage, so anything
        ' that sets it during the run stops the remaining work.
        bmCancelPBar = False
        Cursor = Cursors.WaitCursor

        ' To ensure that a Marquet rate/yield doesn't get calculated ----
        Dim smSavedAPPU As String = smAPPU
        ' smAPPU and imMaxFields are set to "PPQ" and 30 only for the psubModCustomerPPQ call and
        ' are put back right after it, so no later code sees the temporary values.
        Dim imSavedMaxFields As Integer = imMaxFields
        imMaxFields = 30
        smAPPU = "PPQ"
        psubModCustomerPPQ()
        smAPPU = smSavedAPPU
        imMaxFields = imSavedMaxFields
        ' Done after the restore and before any record is unpacked, so the record work below sees
        ' slot 29 named "BookValue" and the extra bond fields already initialised.
        saShortFName(29) = "BookValue"
        modsubInitializeExtraBondFields()

        bmAllowPBarToCancel = True
        ' Starts the bar with almRecords.Count as its total. The loop then reports positions with
        ' a 0 total, and the final call passes Count + 1 to finish it.
        qsubPBar(-1, almRecords.Count, "Building report records ....")

        Dim imI As Integer
        Dim alNewRecords As New ArrayList()

        ' These two report kinds carry their dates in amCF. For the par amortization report,
        ' amCF(2) is reset from amCF(1) at the end of the method.
        If (bParAmortizationReport = True Or bInterestAccrualReport = True) Then
            amCF(2) = sWasDate
            amCF(1) = sParAmortizeThruDate
        End If

        ' This is the date window for payment stream rows: a row is used when its month is at
        ' least smMinDateYYMM and not past smMinDateAllowed, which at first spans from sWasDate's
        ' month to the thru month. The variables live outside the record loop, so narrowing done
        ' for reports 3, 6, 7 and 9 carries into the next record until reset.
        Dim smMinDateAllowed As String = modDateYYMM(sParAmortizeThruDate)
        Dim smMinDateYYMM As String = modDateYYMM(sWasDate)
        smVALREREL72ReportSpanBeginMonth = sWasDate
        Dim smMaxDateAllowed As String = smMinDateAllowed
        Dim smMaxDateYYMM As String = smMinDateYYMM
        ' Progress is reported, and cancellation checked, only on every tenth record (every fifth
        ' for report 5). With 23 records the bar moves at records 10 and 20, and a cancel is
        ' noticed only at the next such record.
        Dim imPBarIncrement As Integer = 10
        If imReportNumber = 5 Then imPBarIncrement = 5
        For imI = 0 To almRecords.Count - 1
            If (imI + 1) Mod imPBarIncrement = 0 Then
                qsubPBar(imI + 1, 0, " ")
                If bmCancelPBar = True Then Exit For
            End If
            ' Starts True for each record and only the report 12 checks clear it. It and
            ' bmIsEOMrecord must both stay True for the record to be kept.
            Dim bmIsEOM As Boolean = True
            Dim smParAmoAccrualPrinCurrentYr As Decimal = 0
            Dim smTempCalcDate As String
            ' Loads this packed record into samRecord. The steps below edit samRecord in place,
            ' and modPack re-serialises the edited fields when the record is kept.
            modUnpack(CType(almRecords(imI), String))
            samRecord(62) = "0.00"  'Erase if cash paid
            samRecord(68) = ""
            ' The bond key is field 30 up to its first "*", trimmed, so "ABC 5% * note" gives "ABC
            ' 5%". It is added for each record reached, before any filter can drop the record,
            ' except in the Omni projections report.
            Dim smDescription As String = samRecord(30)
            If InStr(smDescription, "*") > 0 Then
                Try
                    smDescription = Split(smDescription, "*")(0)
                    smDescription = Trim(smDescription)
                Catch
                End Try
            End If
            If bOmniProjectionsReport = False Then
                alVALREREL72ReportViewBondKeys.Add(smDescription)
            End If

            If bmVALREREL72BusinessVersion = True Then  'Changes for table - force the display to be all Post, not split
                ' The swap goes through smG4. In the accrual and finalized branch below, fields 9
                ' and 10 are overwritten again from the GL parts of field 13.
                If samRecord(6) = "P" Then 'Bonds Paid records only
                    Dim smG4 As String = samRecord(9)  'Overwrite GL nums with tag info
                    samRecord(9) = samRecord(10)
                    samRecord(10) = smG4
                End If
            End If
            ' Set True only after the Case Else stream scan below. The filter step then uses it to
            ' drop records whose field 3 month is after the thru month, for the actual accrual,
            ' reversal, cash due, coupon status and Omni projections reports.
            Dim bmDoAmortizationAccrualFromDayOneForBookValues As Boolean = False

            ' Par amortization records skip all reshaping here and reach the filter step with
            ' their unpacked fields.
            If bParAmortizationReport = False Then
                '-----------------------------------------------------------------------------------
                Select Case smUSCchoice
                    '-----------------------------------------------------------------------------------
                    'RETRO BOND and LOAN with an SSLparAmo worksheet.
                    Case "13", "40", "44", "49", "500"
                        ' Other reports for these choices skip the payment stream work and only
                        ' get the field copies that follow this If.
                        If (bInterestAccrualReport = True) Or (bFinalizedReport = True) Then

                            'Get the gl accounts
                            Dim asGLs() As String = Split(samRecord(13), smdot)
                            ' Field 13 splits into GL parts: the second and third become fields 9
                            ' and 10 at the end of this branch, so field 13 needs at least three
                            ' parts here. Field 3 is kept and written back after the snapshot
                            ' restore.
                            Dim smBookKey As String = samRecord(3)
                            Dim smAccrualDate As String = amCF(2)
                            ' The accrual date in effect is sParAmortizeThruDate. Reports 7 and 9
                            ' move it back with modAddTime(-1, 1), and it also becomes the
                            ' reporting month that ends report 3's monthly loop.
                            smAccrualDate = sParAmortizeThruDate

                            smVALREREL72AccrualReportingMonth = smAccrualDate

                            ' Field 36 is zeroed when field 31 holds a date whose month is before
                            ' sWasDate's month or after the thru month. A blank field 31 leaves
                            ' field 36 untouched.
                            If Trim(samRecord(31)) <> "" Then
                                If modDateYYMM(samRecord(31)) < smMaxDateYYMM Then
                                    samRecord(36) = "0.00"
                                ElseIf modDateYYMM(samRecord(31)) > smMaxDateAllowed Then
                                    samRecord(36) = "0.00"
                                End If
                            End If

                            ' Each stream row is one string split on cmChar. Column 0 is a date
                            ' compared by month, and columns such as 2, 10, 17 and 18 are read as
                            ' amounts. smTempInterestAccrued stays "0.00" unless report 7 finds a
                            ' matching final row.
                            Dim almPaymentStream As New ArrayList
                            Dim smTempInterestAccrued As String = "0.00" ' in case this was a payment due month
                            Dim smPaymentDueAtBeginningInsteadOfEnd As String = samRecord(31)
                            Dim imI2 As Integer = 0
                            Dim asCalcLine() As String = Nothing
                            ' Report 3 builds smParAmoAccrualPrinCurrentYr month by month only
                            ' when field 56 is filled and field 57 is neither blank nor "0";
                            ' otherwise that total stays 0.
                            If imReportNumber = 3 Then
                                If samRecord(56) <> "" Then
                                    Dim Table1FyDiR As String = samRecord(57)
                                    If Table1FyDiR <> "" AndAlso Table1FyDiR <> "0" Then

                                        Try
                                            ' Snapshot of samRecord taken before the stream call
                                            ' and restored with modUnpack at the end of this Try.
                                            Dim TempPack As String = modPack()

                                            ' SolveIRRForCalcDate is the span begin month moved
                                            ' back with modAddTime(-1, 1). The accrue-from and
                                            ' coupon dates are set for it, and
                                            ' bmCalculatingBondInterestAccrual is True only while
                                            ' the stream is built.
                                            Dim SolveIRRForCalcDate As String = ChangeDateToMDY(modAddTime(modGetDate(smVALREREL72ReportSpanBeginMonth, True), -1, 1))
                                            pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(SolveIRRForCalcDate)
                                            bmCalculatingBondInterestAccrual = True
                                            almPaymentStream = modfunFASBConvertibleBondPaymentStream(False, SolveIRRForCalcDate, samRecord(31))
                                            bmCalculatingBondInterestAccrual = False

                                            ' The opening balance is column 10 of the stream's
                                            ' last row when that row falls in the same month as
                                            ' SolveIRRForCalcDate; otherwise the running balance
                                            ' starts at 0.
                                            Dim smEoMBalance As Decimal = 0
                                            If almPaymentStream.Count > 0 Then
                                                Dim asCalcLine4green() As String = Split(CType(almPaymentStream(almPaymentStream.Count - 1), String), cmChar)
                                                If modDateYYMM(asCalcLine4green(0)) = modDateYYMM(SolveIRRForCalcDate) Then
                                                    smEoMBalance = asCalcLine4green(10)
                                                End If
                                            End If

                                            Dim PipRunningBalanceMonth As String = smVALREREL72ReportSpanBeginMonth
                                            ' Walks month by month from the span begin month
                                            ' through the reporting month, inclusive, adding each
                                            ' month's earned-but-not-accrued amount to the
                                            ' balance. In a payment month (the flag read after the
                                            ' monthly call, or field 59 in that month) the balance
                                            ' is added to the year total and restarts at the carry
                                            ' forward. Example: start 100, then 10 and 10 with
                                            ' payment in month two and carry 0 gives a total of
                                            ' 120 and a balance of 0.
                                            Do While modDateYYMM(PipRunningBalanceMonth) <= modDateYYMM(smVALREREL72AccrualReportingMonth)
                                                pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(PipRunningBalanceMonth)
                                                Dim imPips As Double = modfunVALREREL72GetOneMonthEarnedButNotAccruedInterest(PipRunningBalanceMonth)
                                                Dim bm As Boolean = bmVALREREL72CashPaymentWasMade
                                                If samRecord(59) <> "" AndAlso modDateYYMM(samRecord(59)) = modDateYYMM(PipRunningBalanceMonth) Then
                                                    bm = True
                                                End If

                                                If bm = True Then
                                                    smEoMBalance = smEoMBalance + CDec(imPips)
                                                    smParAmoAccrualPrinCurrentYr = smParAmoAccrualPrinCurrentYr + smEoMBalance
                                                    smEoMBalance = dmVALREREL72CashPaymentCarryForward

                                                Else
                                                    smEoMBalance = smEoMBalance + CDec(imPips)
                                                End If
                                                PipRunningBalanceMonth = ChangeDateToMDY(modAddTime(modGetDate(PipRunningBalanceMonth, True), 1, 1))
                                            Loop

                                            ' Narrows the scan window to the thru month alone.
                                            ' Because smMinDateYYMM lives outside the record loop,
                                            ' this narrowing also holds for the records that
                                            ' follow.
                                            smMinDateYYMM = smMinDateAllowed
                                            modUnpack(TempPack)
                                        Catch ex As Exception
                                            ex.ToString()
                                        End Try
                                    End If
                                End If

                            End If

                            If imReportNumber = 6 Then
                                ' For 6-31, add the interest amo net column so the accumulated balance is not wiped out
                                Dim TempPack As String = modPack()

                                ' Both window bounds become the month before the accrual date.
                                ' Column 10 of the last row in that month goes to field 62, field
                                ' 58 is added, and after the restore the sum is written back: 1000
                                ' and 25.5 give "1,025.50".
                                Dim SolveIRRForCalcDate As String = ChangeDateToMDY(modAddTime(modGetDate(smAccrualDate, True), -1, 1))

                                pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(SolveIRRForCalcDate)
                                smMinDateYYMM = modDateYYMM(SolveIRRForCalcDate)
                                smMinDateAllowed = smMinDateYYMM
                                bmCalculatingBondInterestAccrual = True
                                almPaymentStream = modfunFASBConvertibleBondPaymentStream(False, SolveIRRForCalcDate, smPaymentDueAtBeginningInsteadOfEnd)
                                bmCalculatingBondInterestAccrual = False

                                Try
                                    If almPaymentStream.Count > 0 Then
                                        For imI2 = 0 To almPaymentStream.Count - 1
                                            asCalcLine = Split(CType(almPaymentStream(imI2), String), cmChar)
                                            smTempCalcDate = CType(almPaymentStream(imI2), String)
                                            If modDateYYMM(asCalcLine(0)) >= smMinDateYYMM Then
                                                If modDateYYMM(asCalcLine(0)) > smMinDateAllowed Then Exit For
                                                samRecord(62) = asCalcLine(10)
                                            End If
                                        Next
                                    End If
                                Catch
                                End Try
                                Dim smEoMBalance As Double = samRecord(62)
                                smEoMBalance = smEoMBalance + samRecord(58)
                                modUnpack(TempPack)
                                samRecord(62) = Format(smEoMBalance, "#,##0.00")

                                ' Both bounds are reset to the accrual month, so the main scan
                                ' below covers that month only.
                                smMinDateYYMM = modDateYYMM(smAccrualDate)
                                smMinDateAllowed = smMinDateYYMM

                            End If


                            If imReportNumber = 9 Then

                                ' Report 9 moves the accrual date back with modAddTime(-1, 1) and
                                ' confines the scan window to that single month.
                                smAccrualDate = ChangeDateToMDY(modAddTime(modGetDate(smAccrualDate, True), -1, 1))
                                pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(smAccrualDate)
                                smMinDateYYMM = modDateYYMM(smAccrualDate)
                                smMinDateAllowed = smMinDateYYMM

                            End If

                            If imReportNumber = 7 Then
                                Try
                                    ' Report 7 puts fields 40, 33 and 34 into fields 1, 29 and 16
                                    ' before the snapshot below is taken, so unlike the other
                                    ' reports these values remain in the output record.
                                    samRecord(1) = samRecord(40)  'G4
                                    samRecord(29) = samRecord(33)    'J31 rate
                                    samRecord(16) = samRecord(34)  'K31

                                    ' bmBondTakeFinalBalanceIfSold is forced False only for this
                                    ' call and put back afterwards.
                                    Dim old As Boolean = bmBondTakeFinalBalanceIfSold
                                    bmBondTakeFinalBalanceIfSold = False
                                    bmCalculatingBondInterestAccrual = True
                                    almPaymentStream = modfunFASBConvertibleBondPaymentStream(False, smAccrualDate, samRecord(31))
                                    bmCalculatingBondInterestAccrual = False
                                    bmBondTakeFinalBalanceIfSold = old
                                    If almPaymentStream.Count > 0 Then
                                        Dim IsThisSettlementOrMaturityDateAmoRow() As String = Split(CType(almPaymentStream(almPaymentStream.Count - 1), String), cmChar)
                                        ' When the last row is in the accrual month and column 14
                                        ' is not blank, the third "\"-separated part of column 14
                                        ' becomes the accrued interest, so "a\b\1234.5" gives
                                        ' "1,234.50". Any error leaves it at "0.00".
                                        If modDateYYMM(IsThisSettlementOrMaturityDateAmoRow(0)) = modDateYYMM(smAccrualDate) AndAlso Trim(IsThisSettlementOrMaturityDateAmoRow(14)) <> "" Then
                                            smTempInterestAccrued = Format(CDbl(Split(IsThisSettlementOrMaturityDateAmoRow(14), "\")(2)), "#,##0.00")
                                        End If
                                    End If
                                Catch ex As Exception
                                    ex.ToString()
                                End Try

                                ' The stream is discarded, the accrual date moved back with
                                ' modAddTime(-1, 1), and the window confined to that month for the
                                ' main scan.
                                almPaymentStream = New ArrayList
                                smAccrualDate = ChangeDateToMDY(modAddTime(modGetDate(smAccrualDate, True), -1, 1))

                                pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(smAccrualDate)
                                smMinDateYYMM = modDateYYMM(smAccrualDate)
                                smMinDateAllowed = smMinDateYYMM

                            End If

                            ' Snapshot taken before the main stream call. Fields 1, 29 and 16 are
                            ' saved and replaced by 40, 33 and 34 for the call; in the Case Else
                            ' path both the explicit restore and the later modUnpack undo the
                            ' swap.
                            Dim smTempPack As String = modPack()
                            Dim EOMMonthDifference As Integer = iSecondPeriodMonths
                            Dim smJVTotalForPeriod As Decimal = 0
                            Dim smSavedYear As String = samRecord(1)
                            Dim smSavedInterestFrequency As String = samRecord(29)
                            Dim smSavedYieldTableList As String = samRecord(16)
                            samRecord(1) = samRecord(40)
                            samRecord(29) = samRecord(33)
                            samRecord(16) = samRecord(34)

                            Select Case imReportNumber
                                Case 4
                                    If samRecord(59) <> "" Then  ' If this is not a coupon due date month, bypass the Cash Interest Amo Net schedule
                                        ' Report 4 asks for the stream with an empty date and
                                        ' copies column 7 of its last row into field 29. This path
                                        ' neither restores the snapshot nor rebuilds field 13, so
                                        ' fields 1 and 16 keep the values from fields 40 and 34.
                                        almPaymentStream = modfunFASBConvertibleBondPaymentStream(False, "", smPaymentDueAtBeginningInsteadOfEnd)

                                        Try
                                            If almPaymentStream.Count > 0 Then
                                                asCalcLine = Split(CType(almPaymentStream(almPaymentStream.Count - 1), String), cmChar)
                                                samRecord(29) = asCalcLine(7) 'par7

                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If

                                Case Else


                                    ' The two calls differ only in whether
                                    ' bmCalculatingBondInterestAccrual is True around the call,
                                    ' which happens when this is not the interest amo net report.
                                    If bInterestAmoNETreport = True Then
                                        almPaymentStream = modfunFASBConvertibleBondPaymentStream(False, smAccrualDate, smPaymentDueAtBeginningInsteadOfEnd)
                                    Else
                                        bmCalculatingBondInterestAccrual = True
                                        almPaymentStream = modfunFASBConvertibleBondPaymentStream(False, smAccrualDate, smPaymentDueAtBeginningInsteadOfEnd)
                                        bmCalculatingBondInterestAccrual = False
                                    End If

                                    ' The original fields 1, 29 and 16 come back as soon as the
                                    ' stream is built.
                                    samRecord(1) = smSavedYear
                                    samRecord(29) = smSavedInterestFrequency
                                    samRecord(16) = smSavedYieldTableList
                                    Dim smTempInterestAccrued1 As String = "0.00"
                                    Dim smLastCalcLine10 As String = "0.00"
                                    Dim smLastCalcLine2 As String = "0.00"
                                    Try
                                        If almPaymentStream.Count > 0 Then
                                            ' Rows before the window are skipped, and the scan
                                            ' stops at the first row past it, so later rows are
                                            ' never examined. For in-window rows the total takes
                                            ' the par amo figure for report 3, adds column 2 for
                                            ' report 5, and adds column 17 otherwise; columns 18,
                                            ' 10 and 2 of the last in-window row are kept.
                                            ' In-window column 17 values of 10.00 and 12.50 give
                                            ' 22.50.
                                            For imI2 = 0 To almPaymentStream.Count - 1
                                                asCalcLine = Split(CType(almPaymentStream(imI2), String), cmChar)
                                                smTempCalcDate = CType(almPaymentStream(imI2), String)
                                                If modDateYYMM(asCalcLine(0)) >= smMinDateYYMM Then
                                                    If modDateYYMM(asCalcLine(0)) > smMinDateAllowed Then Exit For
                                                    ' A column that does not convert to Decimal throws,
                                                    ' and the empty Catch absorbs it, leaving the totals
                                                    ' from the rows already scanned.
                                                    Dim dmCalcLine2 As Decimal = asCalcLine(2)
                                                    Dim dmCalcLine10 As Decimal = asCalcLine(10)
                                                    Dim dmCalcLine17 As Decimal = asCalcLine(17)
                                                    Select Case imReportNumber
                                                        Case 3 'Par Amo, already totaled
                                                            ' For report 3 the total is assigned, not
                                                            ' accumulated, so it equals
                                                            ' smParAmoAccrualPrinCurrentYr when at least one row
                                                            ' is in the window and 0 otherwise.
                                                            smJVTotalForPeriod = smParAmoAccrualPrinCurrentYr
                                                        Case 5
                                                            smJVTotalForPeriod = smJVTotalForPeriod + CDec(asCalcLine(2))
                                                        Case Else
                                                            smJVTotalForPeriod = smJVTotalForPeriod + CDec(asCalcLine(17))
                                                    End Select
                                                    smTempInterestAccrued1 = asCalcLine(18)
                                                    smLastCalcLine10 = asCalcLine(10)
                                                    smLastCalcLine2 = asCalcLine(2)
                                                    If imReportNumber = 7 Then
                                                        If samRecord(59) <> "" Then
                                                            If samRecord(59).Substring(3, 2) = "01" Then
                                                                If modDateYYMM(samRecord(59)) = modDateYYMM(sParAmortizeThruDate) Then
                                                                    Try
                                                                        Dim smSummary8 As Decimal = asCalcLine(5)
                                                                    Catch ex As Exception

                                                                    End Try
                                                                End If
                                                            End If

                                                        End If
                                                    End If

                                                End If
                                            Next
                                        End If
                                    Catch
                                    End Try

                                    bmDoAmortizationAccrualFromDayOneForBookValues = True

                                    ' Restores the snapshot, undoing the swap and any other change
                                    ' made to samRecord since it was taken, before field 13 is
                                    ' extended.
                                    modUnpack(smTempPack)

                                    ' Field 13 becomes the GL parts followed by six
                                    ' smdot-separated values: period total, column 10,
                                    ' sAccrualJVisFor, column 2, then the two accrued-interest
                                    ' amounts. Columns 10 and 2 come from the last in-window row,
                                    ' or "0.00" when no row is in the window. A
                                    ' total of 1234.5 is written as "1,234.50".
                                    samRecord(13) &= smdot & Format(smJVTotalForPeriod, "#,##0.00") & smdot & smLastCalcLine10 & smdot & sAccrualJVisFor & smdot & smLastCalcLine2 & smdot & smTempInterestAccrued & smdot & smTempInterestAccrued1
                                    ' The GL parts split from field 13 before the stream work
                                    ' become fields 9 and 10, and the saved field 3 is written
                                    ' back.
                                    samRecord(9) = asGLs(1)
                                    samRecord(10) = asGLs(2)
                                    samRecord(3) = smBookKey
                            End Select


                        End If

                        ' For these choices the display fields 14, 17 and 12 come from fields 42,
                        ' 29 and 22. For report 4, field 29 can be the column 7 value set above.
                        samRecord(14) = samRecord(42)
                        samRecord(17) = samRecord(29)
                        samRecord(12) = samRecord(22)

                        '-----------------------------------------------------------------------------------
                        'RETRO LOANs
                    Case Else
                        ' Any other choice takes fields 14 and 17 from fields 19 and 27 and leaves
                        ' field 12 blank.
                        samRecord(14) = samRecord(19)
                        samRecord(17) = samRecord(27)
                        samRecord(12) = ""
                End Select


                If imReportNumber = 12 Then   'Cost basis statements
                    ' A record is dropped here when its field 3 month is after the thru month, or
                    ' when field 59 holds a date in a month before the calendar picker's month.
                    If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                        bmIsEOM = False
                    End If
                    If samRecord(59) <> "" Then
                        Dim smMaxDate As String = ChangeToMDY(DP1.Value.ToShortDateString)

                        If modDateYYMM(samRecord(59)) < modDateYYMM(smMaxDate) Then bmIsEOM = False
                    End If
                    If bmIsEOM Then
                        ' Default field 13 is fields 2, 8 and 33 followed by four "0.00" values,
                        ' smdot-separated. It stays when the first stream below is empty.
                        samRecord(13) = samRecord(2) & smdot & samRecord(8) & smdot & samRecord(33) & smdot & "0.00" & smdot & "0.00" & smdot & "0.00" & smdot & "0.00"
                        ' The record with the default field 13 is saved. The original packed
                        ' record is then reloaded, so the stream calls see unmodified fields plus
                        ' the usual 40, 33, 34 swap.
                        Dim sSaveThisRecord As String = modPack()
                        Dim almPaymentStream As New ArrayList
                        modUnpack(CType(almRecords(imI), String))
                        samRecord(1) = samRecord(40)
                        samRecord(29) = samRecord(33)
                        samRecord(16) = samRecord(34)

                        ' The first stream is built for the period before the span begin month,
                        ' using modAddTime(-1, 1). Columns 5, 6 and 7 of its last row become the
                        ' first three parts of field 13.
                        Dim smAccrualDate As String = ChangeDateToMDY(modAddTime(modGetDate(smVALREREL72ReportSpanBeginMonth, True), -1, 1))
                        almPaymentStream = modfunFASBConvertibleBondPaymentStream(False, smAccrualDate, samRecord(31))
                        Dim bad As String = ""
                        If almPaymentStream.Count > 0 Then
                            Dim asCalcLine555() As String = Split(CType(almPaymentStream(almPaymentStream.Count - 1), String), cmChar)
                            bad = asCalcLine555(5)
                            Dim ok2dis16 As String = asCalcLine555(6)
                            Dim ok320 As String = asCalcLine555(7)

                            samRecord(1) = samRecord(40)
                            samRecord(29) = samRecord(33)
                            samRecord(16) = samRecord(34)

                            almPaymentStream = modfunFASBConvertibleBondPaymentStream(False, sParAmortizeThruDate, samRecord(31))
                            Dim EOM As Double = 0.0
                            Dim thru20 As Double = 0.0
                            Dim thisM As Double = 0.0
                            Dim also As Double = 0.0

                            ' Sums the last iSecondPeriodMonths rows of the stream built to the
                            ' thru date, using at least one row and starting at row 0 if the
                            ' stream is shorter; 10 rows and a count of 3 cover rows 7 to 9.
                            ' Column 2 feeds also, part 2 of column 14 feeds thru20, and parts 2
                            ' and 13 of column 19 feed EOM and thisM, each only when that row part
                            ' exists.
                            Dim secondcount As Integer = iSecondPeriodMonths
                            If secondcount = 0 Then secondcount = 1
                            Dim ilmiI As Integer = almPaymentStream.Count - secondcount
                            If ilmiI < 0 Then ilmiI = 0
                            Dim imI4 As Integer = 0
                            For imI4 = ilmiI To almPaymentStream.Count - 1
                                asCalcLine555 = Split(CType(almPaymentStream(imI4), String), cmChar)
                                also = also + asCalcLine555(2)
                                If UBound(asCalcLine555) > 13 Then
                                    Dim asSeparator As String() = Split(asCalcLine555(14), "\")
                                    Try
                                        If UBound(asSeparator) > 1 Then
                                            thru20 = thru20 + asSeparator(2)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                If UBound(asCalcLine555) > 18 Then
                                    Dim asSeparator As String() = Split(asCalcLine555(19), "\")
                                    Try
                                        If UBound(asSeparator) > 1 Then
                                            EOM = EOM + asSeparator(2)
                                        End If

                                        If UBound(asSeparator) > 12 Then
                                            thisM = thisM + asSeparator(13)
                                        End If

                                    Catch ex As Exception
                                    End Try

                                End If
                            Next
                            ' The saved record is restored, and field 13 is rebuilt from the three
                            ' column values and the four sums, each sum formatted as "#,##0.00".
                            modUnpack(sSaveThisRecord)

                            samRecord(13) = bad & smdot & ok2dis16 & smdot & ok320 & smdot & Format(thru20, "#,##0.00") & smdot & Format(EOM, "#,##0.00") & smdot & Format(thisM, "#,##0.00") & smdot & Format(also, "#,##0.00")
                        Else
                            modUnpack(sSaveThisRecord)
                        End If

                    End If
                End If

                ' Each non-par record moves field 8 into field 4 before clearing field 8, and
                ' copies field 6 to 11 and field 1 to 15.
                samRecord(4) = samRecord(8)
                samRecord(8) = ""
                samRecord(11) = samRecord(6)
                samRecord(15) = samRecord(1)
            End If

            Dim imI3 As Integer = 0
            ' The loop runs once, so Exit For can drop the current record without leaving the
            ' record loop. Only records reaching its end are packed into alNewRecords.
            For imI3 = 1 To 1
                ' With RB9 checked, records whose field 3 month is after the thru month are
                ' dropped.
                If RB9.Checked = True AndAlso modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                    Exit For
                End If
                ' Also dropped: a record whose field 3 month is after the thru month when the Day
                ' One flag was set for one of the listed report kinds, and any finalized report
                ' record with a blank field 59.
                If (bmDoAmortizationAccrualFromDayOneForBookValues = True AndAlso modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) AndAlso (bInterestAccrualActualReport = True Or bInterestAccrualReversal = True Or bCashDueReport = True Or bCouponStatusReport = True OrElse bOmniProjectionsReport = True)) OrElse
                    (bFinalizedReport = True AndAlso samRecord(59) = "") Then

                    Exit For

                End If

                If imReportNumber = 10 Then
                    Dim smMaxDate As String = ChangeToMDY(DP1.Value.ToShortDateString)
                    ' Report 10 keeps a record only when field 64 is not blank, field 59 is blank
                    ' or in a year after the picker's year, and field 3's year is not after the
                    ' picker's year.
                    If Trim(samRecord(64)) = "" OrElse (Trim(samRecord(59)) <> "" AndAlso modDateYYYY(samRecord(59)) <= modDateYYYY(smMaxDate)) OrElse (modDateYYYY(samRecord(3)) > modDateYYYY(smMaxDate)) Then

                        Exit For
                    Else
                        ' The original record is reloaded, discarding the edits above. Field 31 is
                        ' set to the picker date, the 40, 33, 34 swap is applied, and
                        ' bmBondTakeFinalBalanceIfSold is True only for the call. The swap stays,
                        ' so field 15 ends up with field 40's value.
                        modUnpack(CType(almRecords(imI), String))
                        samRecord(31) = smMaxDate


                        samRecord(1) = samRecord(40)
                        samRecord(29) = samRecord(33)
                        samRecord(16) = samRecord(34)
                        Dim sinbook As Boolean = bmBondTakeFinalBalanceIfSold
                        bmBondTakeFinalBalanceIfSold = True
                        Dim both As ArrayList = modfunFASBConvertibleBondPaymentStream(False, smMaxDate, smMaxDate)
                        bmBondTakeFinalBalanceIfSold = sinbook
                        Try
                            If both.Count > 0 Then
                                Dim smTempSummary As String = Split(CType(both(both.Count - 1), String), cmChar)(7)
                            End If
                        Catch ex As Exception
                        End Try

                        samRecord(14) = samRecord(42)
                        samRecord(17) = samRecord(29)
                        samRecord(12) = samRecord(22)


                        samRecord(4) = samRecord(8)
                        samRecord(8) = ""
                        samRecord(11) = samRecord(6)
                        samRecord(15) = samRecord(1)

                    End If
                End If


                Dim bmIsEOMrecord As Boolean = True
                ' Omni projections keep only records with a blank field 59.
                If bOmniProjectionsReport = True Then
                    If samRecord(59) <> "" Then
                        bmIsEOMrecord = False
                    End If
                End If

                If bmIsEOMrecord = True And bmIsEOM = True Then
                    alNewRecords.Add(modPack())
                End If
            Next

        Next

        ' A position past the last record closes out the bar.
        qsubPBar((almRecords.Count + 1), 0, " ")

        ' Everything up to the label runs only when the record loop was not cancelled.
        If bmCancelPBar = False Then
            bmAllowPBarToCancel = True

            If bNewRecordsReport = True Then
                ' Optional filters, both against sCalcDate: the new-records-only pass, then the
                ' coupon due date pass for reports 6 to 9.
                alNewRecords = pfunModReportNewRecordsOnly(alNewRecords, sCalcDate)
            End If
            Select Case imReportNumber
                Case 6, 7, 8, 9
                    alNewRecords = pfunModReportCouponDueDateRequired(alNewRecords, sCalcDate, imReportNumber)
            End Select
            ' Default viewer width. The branches below override it per report, and it is set back
            ' to 1 after the viewer opens.
            imRVWidthReportNumber = 2

            Try
                bmAllowPBarToCancel = True
                ' With no rows, the bar is closed and a reason is shown, with extra hints for
                ' reports 8, 9 and 10. bmCancelPBar is then set, so the viewer, allocation,
                ' journal and posting stages are all skipped.
                If alNewRecords.Count = 0 Then
                    psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    psubmodLVUpdatePbar(3, "", 11, 0)
                    Dim smMsg1 As String = smFeed
                    smMsg1 &= "No records meet the requirements for this report." & smFeed
                    Select Case imReportNumber
                        Case 8
                            smMsg1 &= smFeed & "Typically due to all Begin Dates being later than the selected Calendar month." & smFeed
                        Case 9
                            smMsg1 &= smFeed & "Typically due to no Coupon Payment Due dates, Maturity Dates or other finalization causes falling within the selected Calendar month." & smFeed
                        Case 10
                            smMsg1 &= smFeed & "Typically due to no bonds containing a value in spreadsheet column V." & smFeed

                    End Select
                    smMsg1 &= smFeed
                    If qfunTrialDemo() = True AndAlso imReportNumber <> 10 Then 'report 10 does not depend upon the calendar
                        smMsg1 &= "Tip:  Try setting the Calendar to a different month and running this report again." & smFeed
                    End If
                    qsubOK(smMsg1, "Nothing to report")
                    bmCancelPBar = True

                Else
                    ' Accrual, par amortization, finalized and Omni reports are handled here;
                    ' every other report goes to the Else branch.
                    If bInterestAccrualReport = True Or bParAmortizationReport = True Or bFinalizedReport = True Or bOmniProjectionsReport = True Then
                        'US Call section
                        If bParAmortizationReport = True Then
                            imRVWidthReportNumber = 3
                            modReportingSortWork(alNewRecords, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)

                        Else
                            ' The finalized block runs independently of the blocks after it.
                            ' Within the Else, the coupon status, cash due, accrual actual,
                            ' reversal and Omni blocks are separate Ifs, so several can call
                            ' modReportingSortWork in turn when more than one flag is set.
                            If bFinalizedReport Then
                                bmMoreReportsAreComing = False
                                smPopulateExcelWithColorColumnFormats = "A,D,M,M,M,M,M,M,A"
                                ' Without the journal, the cleanup sets bmCancelPBar after the
                                ' viewer, so allocation, the journal voucher and the posting file
                                ' are skipped for this report.
                                bIncludeTheJournal = False
                                modReportingSortWork(alNewRecords, "", "41", "VALREREL72FINALIZEDREPORT", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                                imRVWidthReportNumber = 16
                            End If

                            If bInterestAmoNETreport Then
                                imRVWidthReportNumber = 5
                                Dim smDoQuotesOnColumns As String = ""
                                Dim smDoRightJustifyColumns As String = "41"
                                Select Case imReportNumber
                                    Case 3
                                        smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,D,R,A"
                                        modReportingSortWork(alNewRecords, smDoQuotesOnColumns, smDoRightJustifyColumns, "VALREREL72CASHINTERESTAMONET", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                                        imRVWidthReportNumber = 17
                                    Case Else    'units and costbasis
                                        smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,D,R,A"
                                        modReportingSortWork(alNewRecords, smDoQuotesOnColumns, smDoRightJustifyColumns, "VALREREL12INTERESTAMONETcostbasis", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                                        imRVWidthReportNumber = 5
                                End Select

                            Else
                                If bCouponStatusReport = True Then
                                    bmMoreReportsAreComing = False
                                    smPopulateExcelWithColorColumnFormats = "A,D,M,M,M,M,M,M,D,D,D,A"
                                    bIncludeTheJournal = False
                                    modReportingSortWork(alNewRecords, "9,10", "9,10", "VALREREL72COUPONSTATUSREPORT", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                                    imRVWidthReportNumber = 15
                                End If

                                If bCashDueReport = True Then

                                    bmMoreReportsAreComing = False
                                    smPopulateExcelWithColorColumnFormats = "A,D,D,M,M,M,M,M,M,M,D,D,D,D,A"
                                    bIncludeTheJournal = False
                                    modReportingSortWork(alNewRecords, "9,10", "9,10", "VALREREL72CASHDUEREPORT", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                                    imRVWidthReportNumber = 14
                                End If

                                ' The accrual actual and reversal reports are the ones here that
                                ' turn the journal on, which lets the allocation and journal
                                ' stages run after the viewer in the business version.
                                If bInterestAccrualActualReport = True Then
                                    bmMoreReportsAreComing = True
                                    smPopulateExcelWithColorColumnFormats = "A,D,M,M,M,M,D,D,D,M,M,A"
                                    modReportingSortWork(alNewRecords, "9,10", "9,10", "VALREREL72INTERESTACCRUAL", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                                    imRVWidthReportNumber = 12
                                    bIncludeTheJournal = True
                                End If

                                If bInterestAccrualReversal = True Then
                                    bmMoreReportsAreComing = True
                                    smPopulateExcelWithColorColumnFormats = "A,D,M,M,M,D,D,D,D,A"
                                    modReportingSortWork(alNewRecords, "9,10", "9,10", "VALREREL72INTERESTACCRUALREVERSAL", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                                    bIncludeTheJournal = True
                                    imRVWidthReportNumber = 13
                                End If

                                If bOmniProjectionsReport = True Then
                                    ' The prompt repeats until the entry is valid or the dialog is
                                    ' cancelled. An error message from the previous pass is
                                    ' prepended, and a sound is played.
                                    Dim imNewTERM As Integer = 0    'This drives the variable N while loop
                                    Dim smPrecedingError As String = ""
                                    Dim imL As Integer = 1
                                    Do While imL = 1
                                        If smPrecedingError <> "" Then qsubSoundError("1")
                                        ' A stored term of 0 defaults to 12 months. The previous
                                        ' term, plus the CPR when it is positive, is offered as
                                        ' the default value, for example "12/6.25000".
                                        If imVALREREL72OmniProjectionsMonths = 0 Then imVALREREL72OmniProjectionsMonths = 12
                                        Dim dmOmniReplacementCPR As Double = dmVALREREL72OmniProjectionsCPR
                                        Dim smPrompt As String = smFeed
                                        smPrompt = smPrompt & "Enter a projection term of 1 to 120 months." & smFeed
                                        smPrompt = smPrompt & "     The system will calculate a P&I schedule for that period." & smFeed
                                        smPrompt = smPrompt & smFeed

                                        smPrompt = smPrompt & "To replace a P&I with a CPR (Conditional Prepayment Rate) value," & smFeed
                                        smPrompt = smPrompt & "enter the term followed by ""/"" and a CPR:" & smFeed
                                        smPrompt = smPrompt & "Ex:  12/6.25 means a 12 month term with a monthly 6.25% reduction to Par/Principal." & smFeed
                                        smPrompt = smPrompt & smFeed


                                        imNewTERM = imVALREREL72OmniProjectionsMonths
                                        Dim smPrevious4thNumber As String = Format(imVALREREL72OmniProjectionsMonths, "0")
                                        If dmOmniReplacementCPR > 0 Then smPrevious4thNumber = smPrevious4thNumber & "/" & Format(dmOmniReplacementCPR, "#,##0.00000")
                                        ' smHelpDescription carries the prompt into the
                                        ' GETONEVALUE form as the error and prompt text, then
                                        ' after cmChar the label and after smdot the default. On
                                        ' return it holds the entered text.
                                        smHelpDescription = smPrecedingError & smPrompt & smFeed & cmChar & "Projection terms of 1 to 120 months" & smdot & smPrevious4thNumber

                                        Dim bmFormOpened As Boolean = qfunOpenAForm(Me, "GETONEVALUE")
                                        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() Refresh())
                                        ' Anything other than a confirmed entry that differs from
                                        ' smsquare cancels: the term becomes 0, bmCancelPBar is
                                        ' set and the loop ends.
                                        If bmFormOpened And modDialogResult = DialogResult.OK And smHelpDescription <> smsquare Then
                                            ' The error is preset and cleared only once the term
                                            ' parses. "12/6.25" splits into term "12" and CPR
                                            ' "6.25". The term must be 1 to 120 and the CPR 0 to
                                            ' 99.99; non-numeric text fails with the term or CPR
                                            ' message respectively.
                                            smPrecedingError = "Invalid entry" & smFeed & smFeed
                                            Dim smLocalTempSecondRecord As String = ""
                                            If InStr(smHelpDescription, "/") > 0 Then
                                                Dim asParts() As String = Split(smHelpDescription, "/")
                                                smHelpDescription = Trim(asParts(0))
                                                If UBound(asParts) > 0 Then
                                                    smLocalTempSecondRecord = Trim(asParts(1))
                                                End If
                                            End If
                                            Try
                                                imNewTERM = Trim(smHelpDescription)
                                                If imNewTERM > 0 And imNewTERM < 121 Then
                                                    smPrecedingError = ""
                                                Else
                                                    smPrecedingError = "Invalid term in months" & smFeed & smFeed
                                                End If
                                            Catch ex As Exception
                                                smPrecedingError = "Invalid term in months" & smFeed & smFeed
                                            End Try

                                            If smPrecedingError = "" Then
                                                dmOmniReplacementCPR = 0.0
                                                If smLocalTempSecondRecord <> "" Then
                                                    Try
                                                        dmOmniReplacementCPR = smLocalTempSecondRecord
                                                        If dmOmniReplacementCPR < 0 Or dmOmniReplacementCPR > 99.99 Then
                                                            smPrecedingError = "Invalid CPR rate" & smFeed & smFeed
                                                        Else
                                                            dmVALREREL72OmniProjectionsCPR = dmOmniReplacementCPR
                                                        End If
                                                    Catch ex As Exception
                                                        smPrecedingError = "Invalid CPR rate" & smFeed & smFeed
                                                    End Try
                                                Else
                                                    ' An entry without "/" resets the stored CPR to 0.
                                                    dmOmniReplacementCPR = 0.0
                                                    dmVALREREL72OmniProjectionsCPR = dmOmniReplacementCPR
                                                End If
                                            End If
                                        Else
                                            smPrecedingError = ""
                                            imNewTERM = 0
                                            bmCancelPBar = True
                                        End If
                                        ' A valid entry ends the loop and stores the term and CPR
                                        ' as the default for the next prompt.
                                        If smPrecedingError = "" Then
                                            imL = 0
                                            If imNewTERM > 0 Then imVALREREL72OmniProjectionsMonths = imNewTERM
                                            dmVALREREL72OmniProjectionsCPR = dmOmniReplacementCPR
                                        End If
                                    Loop
                                    smHelpDescription = ""
                                    ' A positive term turns on graph accumulation with arrays
                                    ' indexed 0 to the term, appends the term to the title and
                                    ' forces detail. It passes sCalcDate and the term,
                                    ' smdot-separated, to modReportingSortWork.
                                    If imNewTERM > 0 Then
                                        bmGraphAccumulateData = True
                                        imGraphPeriodInMonths = imNewTERM
                                        ReDim imGraphMonthlyAmounts(imGraphPeriodInMonths)
                                        ReDim smGraphRowDescriptions(imGraphPeriodInMonths)
                                        alVALREREL80InvestorGraph = New ArrayList()
                                        alVALREREL80MerchantRenewalKeys = New ArrayList()
                                        sExtraReportTitle &= " for " & imNewTERM & modfunPlural(imNewTERM, " month", " months")
                                        bIncludeDetail = True
                                        modReportingSortWork(alNewRecords, "", "", "USCOMNIBUSCASHFLOW", bIncludeDetail, sCalcDate & smdot & imNewTERM, sExtraReportTitle)

                                        alVALREREL80MerchantRenewalKeys = New ArrayList()
                                        If bmCancelPBar = False Then
                                            Dim al19 As New ArrayList()
                                            ' For terms over one month, the accumulated graph
                                            ' lines, under a title line starting with cmChar, are
                                            ' saved to the file named in samCompanies(0, 15) and
                                            ' passed to qsubSetDataObjectFromAFile, except on web.
                                            ' A failure switches graph accumulation off.
                                            If imGraphPeriodInMonths > 1 Then

                                                Try
                                                    Dim imX As Integer = 0
                                                    al19.Add(cmChar & "Cash flow projection report")
                                                    For imX = 0 To alVALREREL80InvestorGraph.Count - 1
                                                        al19.Add(CType(alVALREREL80InvestorGraph(imX), String))
                                                    Next
                                                    If bmWeb = False Then
                                                        Dim sDisplayFname As String = samCompanies(0, 15)
                                                        modDatasubSaveAnyFileNew(sDisplayFname, "Omni Cash Projection Report", al19, True)
                                                        ModForm.qsubSetDataObjectFromAFile(sDisplayFname)
                                                    End If
                                                    alVALREREL80InvestorGraph = New ArrayList()
                                                    bmFormReportViewShowOkayToGraphMessage = True

                                                Catch

                                                    bmGraphAccumulateData = False
                                                    imGraphPeriodInMonths = 0
                                                End Try
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Choices 13 and 44 get a title suffix that depends on bDoingIssueCosts.
                        ' RB6 without issue costs also sets bFASBDiscountIsIncome False.
                        Select Case smUSCchoice
                            Case "13", "44"
                                If RB6.Checked = True AndAlso bDoingIssueCosts = False Then
                                    bFASBDiscountIsIncome = False
                                End If
                                If bDoingIssueCosts = True Then
                                    sExtraReportTitle &= "  Column O, Costs"
                                Else
                                    sExtraReportTitle &= "  Premiums and Discounts"
                                End If
                        End Select


                        If bDoingRowHeaderReport = False Then

                            smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,D,R,R,A"                   '12 cols
                            Dim smDoQuotesOnColumns As String = ""
                            Dim smDoRightJustifyColumns As String = ""
                            ' Report 10 asks for confirmation when the picker is on the last day
                            ' of its month, for example day 30 of a 30-day month; anything but "Y"
                            ' cancels. Either way the progress message is cleared and the Excel
                            ' variables are closed.
                            If imReportNumber = 10 Then
                                Dim smDoImperialMarchOnly As String = "Y"
                                Dim dtDatePickerContents As Date = DP1.Value
                                Dim days As Long = System.DateTime.DaysInMonth(dtDatePickerContents.Year, dtDatePickerContents.Month)
                                If DP1.Value.Day = days Then

                                    Dim smMsg As String = smFeed
                                    smMsg &= "Calendar 'dd' day is the last day of the month." & smFeed
                                    smMsg &= "Premium, discount recognition is ""TO"" the 'dd' day (not including)." & smFeed
                                    smMsg &= smFeed
                                    smMsg &= "If you are creating a ""Mark to Market"" report as of End of Month, the calendar date should be set to the 1st of next month so that premium, discount recognition includes the final day of the current month." & smFeed
                                    smMsg &= smFeed

                                    smMsg &= "Continue?" & smFeed
                                    smDoImperialMarchOnly = qfunMsgBox(smMsg, "Date is end of month", "YC", "Y", "")

                                End If
                                Dim smMaxDate As String = ChangeToMDY(DP1.Value.ToShortDateString)
                                If smDoImperialMarchOnly = "Y" Then
                                    smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,D,R,R,A"
                                    modReportingSortWork(alNewRecords, "66", "66", "VALREREL72MARKETQUOTE", bIncludeDetail, smMaxDate, sExtraReportTitle)
                                Else
                                    bmCancelPBar = True
                                End If

                                ModForm.psubProgressBarMessage(False, "")
                                modExcelCloseVariables()

                            ElseIf imReportNumber = 12 Then
                                ' Report 12 offers Y, N or C. C sets bmCancelPBar and jumps
                                ' straight to the cleanup label. N drops the quote and
                                ' right-justify columns. Y keeps them, narrowed to columns 9 and
                                ' 10 outside the business version.
                                smVALREREL72AccrualReportingMonth = sParAmortizeThruDate
                                smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,M,M,M,M,M,M,M,M,D,D,R,R,A"   '20 cols
                                smDoQuotesOnColumns = "3,9,10,11"  '4 title cols
                                smDoRightJustifyColumns = "9,10,11"
                                Dim smReportFileName As String = "VALREREL72RECONCILIATIONREPORT"
                                imRVWidthReportNumber = 18
                                sExtraReportTitle = ""


                                smReportViewBigTitle = "Reconciliation Report for the selected period"
                                Dim smTemp As String = smFeed
                                smTemp &= "Report Period: " & ListView1.Columns(3).Text & smFeed
                                smTemp &= cmItalic & cmFont08 & "(period can be from any calendar month for 1 to 60 months)" & smFeed
                                smTemp &= smFeed

                                smTemp &= "The Reconciliation Report can be run with or without subtotals" & smFeed
                                If bmVALREREL72BusinessVersion = True Then
                                    smTemp &= "by general ledger Balance Sheet accounts." & smFeed
                                Else
                                    smTemp &= "by column U values." & smFeed
                                End If
                                smTemp &= smFeed
                                smTemp &= "Y = Yes, include subtotals" & smFeed
                                smTemp &= "N = No subtotals (listing only with Report Totals)" & smFeed
                                smTemp &= smFeed
                                Dim smOutputFormat As String = qfunMsgBox(smTemp & qfunPadForBiggerMsgBox(400), "Which output format", "YNC", "N", "")
                                If smOutputFormat = "C" Then
                                    bmCancelPBar = True
                                    GoTo TheGirlSellsSeashellsAtTheSeaShore
                                End If

                                If smOutputFormat = "N" Then
                                    smDoQuotesOnColumns = "" : smDoRightJustifyColumns = ""
                                End If
                                If smOutputFormat = "Y" And bmVALREREL72BusinessVersion = False Then
                                    smDoQuotesOnColumns = "3,9,10" : smDoRightJustifyColumns = "9,10"
                                End If

                                modReportingSortWork(alNewRecords, smDoQuotesOnColumns, smDoRightJustifyColumns, smReportFileName, bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            Else
                                ' Report 2 quotes columns 3, 9, 10 and 11 and, in the business
                                ' version, turns the journal on; any other report turns it off.
                                ' Outside the business version the file is VALREREL72TRIALBALANCE
                                ' and the columns become 9 and 10 for all these reports.
                                If imReportNumber = 2 Then
                                    smDoQuotesOnColumns = "3,9,10,11" : smDoRightJustifyColumns = "9,10,11"

                                    If bmVALREREL72BusinessVersion = True Then
                                        bIncludeTheJournal = True
                                        bmMoreReportsAreComing = True
                                    End If

                                Else
                                    bIncludeTheJournal = False
                                    bmMoreReportsAreComing = False
                                End If

                                Dim smReportFileName As String = "USCFASBTB"
                                If bmVALREREL72BusinessVersion = False Then smReportFileName = "VALREREL72TRIALBALANCE" : smDoQuotesOnColumns = "9,10" : smDoRightJustifyColumns = "9,10"
                                modReportingSortWork(alNewRecords, smDoQuotesOnColumns, smDoRightJustifyColumns, smReportFileName, bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)

                            End If

                        Else

                            Dim smDoQuotesOnColumns As String = ""
                            Dim smRowHeader As String = "32"
                            ' The row header layout uses column 32 alone unless VALREREL53 is
                            ' inactive, in which case columns 41 and 32 serve for both quoting and
                            ' row headers.
                            If bmVALREREL53IsActive = False Then
                                smDoQuotesOnColumns = "41,32"
                                smRowHeader = "41,32"
                            End If
                            smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,N,R,R,A"                           '11 cols
                            Dim smReportFileName As String = "USCFASBTB"
                            modReportingSortWork(alNewRecords, smDoQuotesOnColumns, smRowHeader, smReportFileName, bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            bIncludeTheJournal = False

                        End If

                    End If

                End If
            Catch ex As Exception
                ' Any exception while building the report is shown as an internal error and
                ' cancels the remaining stages.
                Dim smEmsg2 As String = ex.ToString() & smFeed
                qsubInternalError("An error occurred while building the report." & smFeed, smEmsg2)
                bmCancelPBar = True
            End Try
        End If
TheGirlSellsSeashellsAtTheSeaShore:

        ' The collected rows are released whether or not the run was cancelled.
        alNewRecords = New ArrayList
        bmAllowPBarToCancel = False
        If bmCancelPBar = False Then

            'Show the Report viewer first ------------------------------------------------
            Dim bmTemp As Boolean = bmReportPrinter
            ' The viewer is opened in landscape and not to the printer; both settings are put back
            ' afterwards.
            Dim bmTempLandscape As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            bmAllowPBarToCancel = True
            qfunOpenAForm(FPBarForm, "REPORTVIEW")

            imRVWidthReportNumber = 1

            bmReportPrinter = bmTemp
            bmLandscape = bmTempLandscape
        End If
        smPopulateExcelWithColorColumnFormats = ""

        bmAllowPBarToCancel = False

        modReportingClear()
        ' Outside the business version the journal is forced off. Without the journal,
        ' bmCancelPBar is set, so allocation, the journal voucher and the posting file are
        ' skipped.
        If bmVALREREL72BusinessVersion = False Then bIncludeTheJournal = False
        If bIncludeTheJournal = False Then
            bmCancelPBar = True
        End If

        If bmCancelPBar = False And bmAllocate = True Then
            ' Methods and cost centers are read only when their lists are empty, and each step
            ' continues only while imError stays 0.
            If almMethods.Count = 0 Then modAllocateReadMasterMethods()
            If imError = 0 AndAlso almCostCenters.Count = 0 Then modAllocateReadCostCenters()
            If imError = 0 Then
                bmDidAnyAllocationsOccur = False
                smJVLineDebits = ""
                ' Three title lines go into salPage to match imTitleLines = 3, and almJVArray is
                ' replaced by the allocation result.
                salPage.Add(samCompanies(0, 4))  'Ordered by
                salPage.Add("As of: " & CStr(Date.Now))
                salPage.Add("In, Out = counters for system purposes only.")
                imTitleLines = 3
                almJVArray = modfunAllocateAllocate(almJVArray, False, True)
                ' The allocation view opens only when allocations occurred and MLVColumns has
                ' entries. Printing is off for it, and salPage is cleared afterwards.
                If bmDidAnyAllocationsOccur Then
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
                    salPage = New ArrayList()
                End If
            End If
        End If

        imError = 0
        If bmCancelPBar = False Then
            '----------------------------------------------------------------------------------------
            'This writes the JV and a little report to screen
            modJVCreateALittleJournalVoucher(sExtraReportTitle)
            '----------------------------------------------------------------------------------------
            If bmCancelPBar = False Then
                ' The journal voucher viewer opens only if creating the voucher left bmCancelPBar
                ' False.
                bmAllowPBarToCancel = True
                smReportViewBigTitle = "Journal Voucher"
                qfunOpenAForm(Me, "REPORTVIEW")
                smReportViewBigTitle = ""
                imRVWidthReportNumber = 1
            End If

        End If
        ' Runs whether or not the run was cancelled, as does the par amortization reset. amCF(2)
        ' takes amCF(1), and the flag is cleared so the next run is not a par amortization run
        ' unless it is set again.
        ModDocVALREREL.modsubUSCsetSamRecord(smUSCchoice)
        If bParAmortizationReport Then
            amCF(2) = amCF(1)
            bParAmortizationReport = False
        End If

        ' Viewer and list state is emptied whether or not the run was cancelled.
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""
        If bmCancelPBar = False Then

            ' The posting lines built from almJVArray are saved to the file named in
            ' samCompanies(0, 17), copied to the clipboard with smFeed removed from each line, and
            ' then shown.
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
            If bmCancelPBar = False AndAlso salPage.Count > 0 Then
                modDatasubSaveAnyFile(samCompanies(0, 17), "Posting file", salPage, False)

                Dim alCopyToClipboard As New ArrayList
                For imI = 0 To salPage.Count - 1
                    alCopyToClipboard.Add(CType(salPage(imI), String).Replace(smFeed, ""))
                Next
                qsubCopyToClipboard(alCopyToClipboard, True, samCompanies(0, 17))
                bmAllowPBarToCancel = True
                smReportViewBigTitle = "General Ledger Postings"
                qsubViewClipboard()

                smReportViewBigTitle = ""
                ModInvokeDelegates.ModInvokeFormStep(Me, Sub() Refresh())
            End If
        End If

        ' Cancellation from the bar is switched off on this final exit.
        bmAllowPBarToCancel = False

    End Sub

End Class
