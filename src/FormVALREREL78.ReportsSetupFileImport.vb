' Builds and shows bond reports from the loaded records, then an optional allocation report, a
' journal voucher and a general ledger posting file; it also runs the F9 setup screen and the F7
' spreadsheet open or import. psubF8ThreadSub unpacks each entry of almRecords into the shared
' samRecord buffer, rewrites its fields according to the report flags, packs it into a local list,
' filters and sorts that list, and opens the report view. Each later stage is skipped once
' bmCancelPBar is set, whether by the user, an empty result or an error. psubF7 either opens the
' chosen file in an external program or imports it into alPastedArray and calls psubF6.
' psubF9LoadSetupEditPMethods saves form state around the setup dialog and empties the method and
' cost center lists, so the next allocation reads them again.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.IO

Partial Public Class FormVALREREL78
    Inherits MasterForm

    ''' <summary>
    ''' psubF7 reuses this one dialog instance on every call, so the directory and file name left by
    ''' one F7 are still set on the next.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

#Region "Variables"

    ''' <summary>
    ''' Handed to qfunOpenImport by psubF7, together with the dialog and the last opened file name.
    ''' </summary>
    Dim iMaxImportColumns As Integer
#End Region
    ''' <summary>
    ''' Cleanup steps in the middle of this routine (modReportingClear, modsubUSCsetSamRecord and
    ''' clearing the MLV lists) run even after a cancel. The report view, allocation, journal
    ''' voucher and posting file each need bmCancelPBar to be False.
    ''' </summary>
    Private Sub psubF8ThreadSub()
        ' New lists on each run, so journal lines from an earlier run are not carried over.
        ' Because almMethods and almCostCenters start empty, the allocation step reads them again.
        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        ' Cleared here so the allocation checks further down start from zero.
        imError = 0
        ModCustomer.salPage = New ArrayList

        ' Reset before the loop. The progress bar can set it, and the loop checks it every 25
        ' records.
        bmCancelPBar = False
        Me.Cursor = Cursors.WaitCursor
        ' PPQ field setup runs with smAPPU at "PPQ" and 30 fields. Both are restored straight
        ' away, and the VALREREL layout is set back near the end of this routine.
        Dim sOldAPPU As String = smAPPU
        Dim imOldMaxFields = imMaxFields
        imMaxFields = 30
        smAPPU = "PPQ"
        ModCustomer.psubModCustomerPPQ()
        smAPPU = sOldAPPU
        imMaxFields = imOldMaxFields
        ' Set after the PPQ setup call, so that call cannot overwrite field 29's short name.
        ModCustomer.saShortFName(29) = "BookValue"
        modsubInitializeExtraBondFields()

        ' A first argument of -1 starts the bar with almRecords.Count as its total. Later calls
        ' pass the current position.
        qsubPBar(-1, almRecords.Count, "Building report records ....")
        Dim i As Integer = 0

        Dim alTheseRecords As New ArrayList

        ' For these two reports amCF(2) takes the from date and amCF(1) the thru date. After a par
        ' amortization run, amCF(2) is set back from amCF(1) near the end.
        If bParAmortizationReport Or bInterestAccrualReport Then
            amCF(2) = sWasDate
            amCF(1) = sParAmortizeThruDate
        End If

        ' Month keys for an inclusive window. Stream rows count from the sWasDate month through
        ' the thru month. For example, with March and May, rows for March, April and May are
        ' summed and the first June row ends the loop.
        Dim sFirstDayofThruDateMonth As String = modDateYYMM(sParAmortizeThruDate)
        Dim sFirstDayofWasDateMonth As String = modDateYYMM(sWasDate)

        For i = 0 To almRecords.Count - 1
            ' Every 25th record updates the bar and honours a cancel. Leaving the loop early keeps
            ' a partial list, but the set flag also skips every later stage.
            If (i + 1) Mod 25 = 0 Then
                qsubPBar(i + 1, 0, " ") : If bmCancelPBar Then Exit For
            End If
            ' Loads the record into samRecord. Every edit below works on that shared buffer until
            ' modPack captures it.
            modUnpack(almRecords(i))

            If Not bParAmortizationReport Then
                Select Case smUSCchoice
                    ' For these four choices the interest accrual report sums the stream amounts
                    ' inside the month window into the debit line.
                    Case "13", "40", "44", "49"
                        If bInterestAccrualReport Then
                            ' Split before any edits. Items 1 and 2 become CompLine and
                            ' CostCenterComp further down, so DrLine must hold at least three
                            ' smdot parts.
                            Dim saDebits As String() = Split(samRecord(ifld.DrLine), smdot, -1, CompareMethod.Text)
                            Dim sWasCostCenter As String = samRecord(ifld.CostCenter)
                            Dim sCalcDateXCEL As String = amCF(2) 'VALREREL78
                            If bInterestAmoNETreport Then
                                sCalcDateXCEL = sParAmortizeThruDate  'VALREREL12
                            Else
                                sCalcDateXCEL = sParAmortizeThruDate
                            End If
                            ' Packs the record before the temporary overrides. modUnpack of this
                            ' copy later throws away every change made to samRecord during the
                            ' stream calculation.
                            Dim sWasRecord As String = modPack()
                            Dim iWaSecondPeriodMonths As Integer = iSecondPeriodMonths
                            Dim cInterestForThisMonth As Decimal = 0
                            Dim sWasAmoStart As String = samRecord(ifld.NextAmoDt)
                            Dim sWasAmoStop As String = samRecord(ifld.AmoDateXCEL)
                            Dim sWasDivisor As String = samRecord(ifld.DivXCEL)

                            'VALREREL53

                            samRecord(ifld.AmoDateXCEL) = samRecord(ifld.OldAmount) 'VALREREL12

                            ' While the stream is calculated, AmoDateXCEL holds OldAmount and
                            ' DivXCEL holds BookValue. Both are put back right after the call.
                            samRecord(ifld.DivXCEL) = samRecord(ifld.BookValue) 'VALREREL53
                            Dim alPayments As ArrayList
                            If bInterestAmoNETreport Then
                                alPayments = modfunFASBConvertibleBondStraightLinePaymentStream(False, sCalcDateXCEL, sWasAmoStart)
                            Else
                                ' The flag is raised only around the stream call and lowered right
                                ' after it.
                                bmCalculatingBondInterestAccrual = True
                                If modDateYYMM(amCF(1)) = modDateYYMM(amCF(2)) Then
                                    alPayments = modfunFASBConvertibleBondStraightLinePaymentStream(False, sCalcDateXCEL, sWasAmoStart) 'VALREREL53 
                                Else
                                    alPayments = modfunFASBConvertibleBondStraightLinePaymentStream(False, sCalcDateXCEL, sWasAmoStart) 'VALREREL53 
                                End If
                                bmCalculatingBondInterestAccrual = False
                            End If
                            samRecord(ifld.AmoDateXCEL) = sWasAmoStop
                            samRecord(ifld.DivXCEL) = sWasDivisor
                            Dim saPayment() As String = Nothing
                            Dim iPayment As Integer = 0
                            ' A bad row, such as too few columns or a non-numeric column 2, ends
                            ' the summing without a message. The total keeps whatever was added
                            ' before it.
                            Try
                                If alPayments.Count > 0 Then
                                    For iPayment = 0 To alPayments.Count - 1
                                        saPayment = Split(alPayments(iPayment), cmChar, -1, CompareMethod.Text)
                                        ' Rows before the from month are skipped. The first row
                                        ' after the thru month ends the loop, so the stream rows
                                        ' are taken to be in date order.
                                        If modDateYYMM(saPayment(0)) >= sFirstDayofWasDateMonth Then
                                            If modDateYYMM(saPayment(0)) > sFirstDayofThruDateMonth Then Exit For 'VALREREL78
                                            cInterestForThisMonth += CDec(saPayment(2))
                                        End If
                                    Next
                                End If
                            Catch
                            End Try
                            ' saPayment is the last row split: the first row past the thru month
                            ' when the loop exits early, otherwise the final row of the stream.
                            ' Its column 10, when present, is appended to the debit line below.
                            Dim sWasInt As String = ""
                            If saPayment IsNot Nothing AndAlso saPayment.Length > 10 Then sWasInt = saPayment(10) 'VALREREL70012
                            ' Brings back the record packed before the overrides, then adds the
                            ' accrual to it.
                            modUnpack(sWasRecord)
                            ' DrLine gains three more smdot parts: the formatted sum (1234.5
                            ' becomes "1,234.50"), sWasInt, and sAccrualJVisFor.
                            samRecord(ifld.DrLine) &= smdot & Format(cInterestForThisMonth, "#,##0.00") & smdot & sWasInt & smdot & sAccrualJVisFor 'VALREREL70012
                            samRecord(ifld.CompLine) = saDebits(1)
                            samRecord(ifld.CostCenterComp) = saDebits(2)
                            samRecord(ifld.CostCenter) = sWasCostCenter

                            ' A blank NextAmoDt leaves AnnualRate alone. A NextAmoDt month before
                            ' the from month or after the thru month zeroes it.
                            If Trim(samRecord(ifld.NextAmoDt)) <> "" Then
                                If modDateYYMM(samRecord(ifld.NextAmoDt)) < sFirstDayofWasDateMonth Then
                                    samRecord(ifld.AnnualRate) = "0.00"
                                ElseIf modDateYYMM(samRecord(ifld.NextAmoDt)) > sFirstDayofThruDateMonth Then
                                    samRecord(ifld.AnnualRate) = "0.00"
                                End If
                            End If
                        End If
                        ' Runs for all four choices, with or without the accrual.
                        samRecord(ifld.OrigMeth) = samRecord(ifld.ConvReq) 'VALREREL53 'VALREREL12
                        samRecord(ifld.OldCarryVal) = samRecord(ifld.DivXCEL)
                        samRecord(ifld.DrObject) = samRecord(ifld.OrigEndDt)
                    ' Other choices fill the same report columns from CapCosts and FairAmort, and
                    ' leave DrObject blank.
                    Case Else
                        samRecord(ifld.OrigMeth) = samRecord(ifld.CapCosts)
                        samRecord(ifld.OldCarryVal) = samRecord(ifld.FairAmort)
                        samRecord(ifld.DrObject) = ""
                End Select
                ' Summary moves into CrLine and is then cleared.
                samRecord(ifld.CrLine) = samRecord(ifld.Summary)
                samRecord(ifld.Summary) = ""
                samRecord(ifld.DrSummary) = samRecord(ifld.IntType)
                samRecord(ifld.AmoOrigNam) = samRecord(ifld.AmoDateXCEL) 'VALREREL78

            Else 'b an amo
                'An amortization record and anything else

                Const bVALREREL53AmoOption As Boolean = True

                If bVALREREL53AmoOption Then

                    ' IntType and DivXCEL are overwritten below and come back later, into
                    ' DrSummary and OldCarryVal.
                    Dim sWasDate As String = samRecord(ifld.IntType)        'VALREREL59
                    Dim sWasCircleThing As String = samRecord(ifld.DivXCEL)  'VALREREL59
                    ' AmoentryDate is converted implicitly. A non-numeric value throws here,
                    ' outside any Try. Example: 2.5 gives OldAccum "2.50" and FairAmort "5.00".
                    Dim cRate As Double = samRecord(ifld.AmoentryDate)

                    samRecord(ifld.CrLine) = "0.00"   'VALREREL53

                    samRecord(ifld.OldAccum) = Format(cRate, "#,##0.00")
                    samRecord(ifld.IntType) = "P"
                    samRecord(ifld.Summary) = samRecord(ifld.OldAccum)

                    'VALREREL53
                    samRecord(ifld.FairAmort) = Format(cRate * 2, "#,##0.00")
                    ' The values set from here to the stream call are in place when the stream is
                    ' built. BooksCrPd, CrLine and OldAccum are all overwritten afterwards.
                    samRecord(ifld.BooksCrPd) = "100.00"
                    samRecord(ifld.DivXCEL) = samRecord(ifld.FairAmort)
                    ' When BondsOn is not blank it replaces OrigEndDt, which later feeds DrObject
                    ' and the fallback schedule date.
                    If Trim(samRecord(ifld.BondsOn)) <> "" Then
                        samRecord(ifld.OrigEndDt) = samRecord(ifld.BondsOn)
                    End If

                    'the bookvalue will be based on what the starting converted in VALREREL53 is determined as 
                    Dim alEndBalances As ArrayList = modfunFASBConvertibleBondStraightLinePaymentStream(False, sParAmortizeThruDate, samRecord(ifld.NextAmoDt))

                    Try
                        ' Sums column 3 of the rows in the same inclusive month window into
                        ' CurrentDollar. With no rows, or on an exception, CurrentDollar keeps its
                        ' earlier value.
                        If alEndBalances.Count > 0 Then
                            Dim cEndBal As Double = 0
                            Dim iIndex As Integer
                            Dim saSplitThisLine() As String
                            For iIndex = 0 To alEndBalances.Count - 1
                                saSplitThisLine = Split(alEndBalances(iIndex), cmChar, -1, CompareMethod.Text)
                                If modDateYYMM(saSplitThisLine(0)) >= sFirstDayofWasDateMonth Then 'VALREREL78
                                    If modDateYYMM(saSplitThisLine(0)) > sFirstDayofThruDateMonth Then Exit For 'VALREREL78
                                    cEndBal += CDec(saSplitThisLine(3))
                                End If
                            Next
                            samRecord(ifld.CurrentDollar) = Format(cEndBal, "#,##0.00")

                        End If
                    Catch
                    End Try
                    ' Stays "0" unless the time delta below applies.
                    samRecord(ifld.BooksCrPd) = "0"

                    ' DivXCEL now holds FairAmort with thousands separators, and CDbl reads it
                    ' back. A zero or negative value keeps BooksCrPd at "0".
                    If CDbl(samRecord(ifld.DivXCEL)) > 0 Then 'VALREREL70012
                        Dim sWasAmoSchedule As String = samRecord(ifld.OrigEndDt)
                        ' NextAmoDt takes priority over OrigEndDt when it is not blank.
                        If samRecord(ifld.NextAmoDt) <> "" Then sWasAmoSchedule = samRecord(ifld.NextAmoDt)
                        ' Only when the thru month comes before the schedule month is BooksCrPd
                        ' set to the modCalcTime result between the two dates.
                        If modDateYYMM(sParAmortizeThruDate) < modDateYYMM(sWasAmoSchedule) Then
                            Dim cWasTimeDelta As Double = modCalcTime(modGetDate(sParAmortizeThruDate, True), modGetDate(sWasAmoSchedule, True), 1)
                            samRecord(ifld.BooksCrPd) = cWasTimeDelta 'VALREREL1
                        End If
                    End If

                    samRecord(ifld.DrObject) = samRecord(ifld.OrigEndDt)

                    ' Replaces the "0.00" set before the stream call.
                    samRecord(ifld.CrLine) = samRecord(ifld.AmoentryDate)
                    samRecord(ifld.OldCarryVal) = sWasCircleThing
                    samRecord(ifld.OldAccum) = "0.00"
                    samRecord(ifld.AmoOrigNam) = samRecord(ifld.AmoDateXCEL)
                    samRecord(ifld.DrSummary) = sWasDate

                    ' DrLine must hold at least five smdot parts. Items 3 and 4 are used, and a
                    ' shorter line throws outside any Try.
                    Dim saJV() As String = Split(samRecord(ifld.DrLine), smdot, -1, CompareMethod.Text) 'VALREREL5034
                    samRecord(ifld.CompLine) = saJV(3)              'VALREREL5034
                    samRecord(ifld.CostCenterComp) = saJV(4)                'VALREREL5034
                Else
                    samRecord(ifld.IntType) = "3"
                    samRecord(ifld.DrObject) = samRecord(ifld.OrigEndDt)
                    samRecord(ifld.CrLine) = samRecord(ifld.AmoentryDate)
                    samRecord(ifld.OldCarryVal) = samRecord(ifld.DivXCEL)
                    samRecord(ifld.OldAccum) = "0.00"
                    samRecord(ifld.AmoOrigNam) = samRecord(ifld.AmoDateXCEL)
                    samRecord(ifld.BonusCost) = ""
                    samRecord(ifld.CapCosts) = "0.00"
                    samRecord(ifld.StdCost) = "0"
                    samRecord(ifld.Summary) = ""
                    Dim saJVLine() As String = Split(samRecord(ifld.DrLine), smdot, -1, CompareMethod.Text)
                    samRecord(ifld.CompLine) = saJVLine(3)
                    samRecord(ifld.CostCenterComp) = saJVLine(4)
                    qsubCalcOneRecord(i + 1)
                    Try
                        If samRecord(ifld.ProcFee) <> "" AndAlso samRecord(ifld.ProcFee).Substring(Len(samRecord(ifld.ProcFee)) - 1, 1) = "*" Then
                            Dim sWasFromDate As String = amCF(1)
                            amCF(1) = amCF(2)
                            qsubCalcOneRecord(i + 1)
                            amCF(1) = sWasFromDate
                            If amCR(3) > 0 Then
                                amCR(1) += amCR(3)
                                amCR(2) += amCR(3)
                                amCR(3) = 0
                                amCR(5) = 0
                                amCR(6) = 0
                                If samRecord(ifld.NextAmoDt) <> "" Then
                                    If modDateYYMM(samRecord(ifld.NextAmoDt)) < modDateYYMM(amCF(2)) Then
                                        amCR(1) = 0
                                    End If
                                ElseIf modDateYYMM(samRecord(ifld.DrObject)) < modDateYYMM(amCF(2)) Then
                                    amCR(1) = 0
                                End If
                            End If
                        End If
                    Catch
                    End Try
                    qsubUpdateSamRecord()
                End If

            End If

            'Special processing for a Convertible Bond
            Dim iLastElement As Integer = 0


            ' The Do loop body runs exactly once: iLastElement goes from 1 to 2 and the condition
            ' fails.
            iLastElement = 1

            Do
                ' With RB9 checked, a record whose CostCenter month is after the thru month is not
                ' added. For example, with a May thru date a June record is dropped.
                If RB9.Checked Then
                    'All has filtered to payments only so
                    'We will show only thru the last report date valid data 
                    If modDateYYMM(samRecord(ifld.CostCenter)) > modDateYYMM(sParAmortizeThruDate) Then
                        Exit Do
                    End If
                End If
                ' Snapshot of the edited buffer. The next record's modUnpack overwrites samRecord.
                alTheseRecords.Add(modPack())
                iLastElement += 1
            Loop While (iLastElement <= 1)
        Next

        'We have to run the ]PPQ reports thru a pre report process using mlv and mlvcolumns to calculate the results. Then run the report processes.
        'ie: VALREREL120PPQ is a live data file that initially is the same as the total report
        'Tot PPQ: Calcdatexcel is each day for the total report until apply week of t+1
        'Add the columns for each day
        qsubPBar(almRecords.Count + 1, 0, " ") 'VALREREL54
        'Put the report on the screen from the listview
        If Not bmCancelPBar Then
            bmAllowPBarToCancel = True

            'LAST LINE BEFORE REPORT and view: this is the report record array
            If bNewRecordsReport Then  'No old processing
                ' The three filters chain. Each one works on the previous result, and sCalcDate is
                ' given only to the new-records filter.
                alTheseRecords = pfunModReportNewRecordsOnly(alTheseRecords, sCalcDate)
            End If
            If bZeroBalanceReport Then  'no current processing
                alTheseRecords = pfunModReportZeroBalanceRecordsOnly(alTheseRecords)
            End If
            If bTakeAllThisMonth Then  'reversing and current
                alTheseRecords = pfunModReportTakeAllThisMonth(alTheseRecords)
            End If

            ' The report number is chosen per report type and reset to 1 once the viewer has been
            ' opened.
            imRVWidthReportNumber = 2

            Try
                ' An empty list shows a message and sets the cancel flag. That skips the report
                ' view, allocation, journal voucher and posting file.
                If alTheseRecords.Count = 0 Then 'VALREREL53SUMMARY
                    psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    psubmodLVUpdatePbar(3, "", 11, 0)
                    Dim sFile As String = ""
                    sFile = "No records meet the requirements." & smFeed
                    qsubOK(sFile, "Nothing to report")
                    bmCancelPBar = True
                ElseIf bInterestAccrualReport Or bParAmortizationReport Then
                    If bParAmortizationReport Then
                        modReportingSortWork(alTheseRecords, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                        imRVWidthReportNumber = 3
                    Else
                        If bInterestAmoNETreport Then
                            imRVWidthReportNumber = 5 'VALREREL1

                            Dim sSelect As String = ""
                            ' While bmVALREREL53IsActive is True, the sort string stays empty and
                            ' only "41" is totalled.
                            Dim sSelectTotal As String = "41"
                            ' When VALREREL53 is not active, field 32 is added to the sort and total
                            ' columns.
                            If bmVALREREL53IsActive = False Then '  not sSW_ENABLE VALREREL53 
                                sSelect = "41,32" 'VALREREL59
                                sSelectTotal = "41,32"
                            End If
                            modReportingSortWork(alTheseRecords, sSelect, sSelectTotal, "VALREREL12INTERESTAMONETcostbasis", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                        Else 'NOT A COST BASIS ACCRUAL 'VALREREL5038
                            'ISSUEMODREPORTING NOT CB ACCRUAL
                            modReportingSortWork(alTheseRecords, "3,9,10", "9,10", "USCBONDACCRUAL", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)

                            imRVWidthReportNumber = 4
                        End If
                    End If
                Else

                    ' Choice 40 is not in this list, so it gets neither the title suffix nor the
                    ' RB6 change.
                    Select Case smUSCchoice
                        Case "13", "44", "49"
                            If RB6.Checked Then
                                If Not bDoingIssueCosts Then
                                    bFASBDiscountIsIncome = False
                                End If
                            End If
                            If bDoingIssueCosts Then
                                ' sExtraReportTitle is also passed to
                                ' modJVCreateALittleJournalVoucher, so the suffix shows up in the
                                ' journal voucher.
                                sExtraReportTitle &= "  Column O, Costs"
                            Else
                                sExtraReportTitle &= "  Premiums and Discounts"
                            End If
                    End Select

                    If Not bDoingRowHeaderReport Then
                        modReportingSortWork(alTheseRecords, "3,9,10,11", "9,10,11", "USCFASBTB", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                    Else
                        Dim sSelect As String = ""
                        Dim sSelectTotal As String = "41"
                        If bmVALREREL53IsActive = False Then '  not sSW_ENABLE VALREREL53
                            sSelect = "41,32" 'VALREREL59
                            sSelectTotal = "41,32"
                        End If
                        modReportingSortWork(alTheseRecords, sSelect, sSelectTotal, "USCFASBTB", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                        ' Turning this off makes the check after modReportingClear set the cancel
                        ' flag. That skips allocation, the journal voucher and the posting file.
                        bIncludeTheJournal = False
                    End If

                End If
            Catch ex As Exception
                ' Any error while sorting or reporting is shown with its full text and cancels the
                ' later stages.
                Dim sFile As String = ex.ToString & smFeed
                qsubInternalError("An error occurred while building the report." & smFeed, sFile)
                bmCancelPBar = True
            End Try
        End If

        ' The local record list is not used after this point.
        alTheseRecords = New ArrayList

        If Not bmCancelPBar Then
            ' Printer and landscape settings are saved, forced for the viewer, and restored right
            ' after it opens.
            Dim bWasRPrinter As Boolean = bmReportPrinter
            Dim bWasLandscape As Boolean = bmLandscape
            bmLandscape = True 'VALREREL53
            bmReportPrinter = False
            qfunOpenAForm(FPBarForm, "REPORTVIEW")
            imRVWidthReportNumber = 1
            bmReportPrinter = bWasRPrinter
            bmLandscape = bWasLandscape
        End If

        ' Runs whether or not the run was cancelled.
        modReportingClear()

        If Not bIncludeTheJournal Then
            bmCancelPBar = True
        End If

        ' Allocation runs only when bmAllocate is set and nothing has cancelled.
        If Not bmCancelPBar And bmAllocate Then
            'make the poster
            If almMethods.Count = 0 Then modAllocateReadMasterMethods()
            If imError = 0 Then If almCostCenters.Count = 0 Then modAllocateReadCostCenters()
            If imError = 0 Then
                bmDidAnyAllocationsOccur = False
                smJVLineDebits = ""
                ' Three header lines, matching imTitleLines = 3.
                salPage.Add(samCompanies(0, 4))
                salPage.Add("As of: " & Date.Now)
                salPage.Add("In, Out = counters for system purposes only.")
                imTitleLines = 3

                ' The returned array replaces almJVArray, which the journal voucher and the
                ' posting file use afterwards.
                almJVArray = modfunAllocateAllocate(almJVArray, False, True) 'since we are not in the journal table function

                ' Reset to False before the call, so only allocations made in this run open the
                ' allocation view, and only when MLVColumns has columns.
                If bmDidAnyAllocationsOccur Then
                    salPage.Add(" ")
                    Dim bAllocPrinterHold As Boolean = bmReportPrinter
                    bmReportPrinter = False
                    salPage.Add(" ")
                    If MLVColumns.Count > 0 Then
                        imRVWidthReportNumber = 9
                        bmAllowPBarToCancel = True
                        qfunOpenAForm(FPBarForm, "REPORTVIEW")
                        imRVWidthReportNumber = 1
                    End If
                    bmReportPrinter = bAllocPrinterHold
                    salPage = New ArrayList

                End If
            End If
        End If

        ' Cleared so an allocation error does not affect the steps that follow.
        imError = 0

        If Not bmCancelPBar Then
            ' Builds the voucher first. The viewer opens only if that did not set the cancel flag,
            ' and the title and width are reset afterwards.
            modJVCreateALittleJournalVoucher(sExtraReportTitle)
            'Launch the Journal Voucher, not make it.
            If Not bmCancelPBar Then
                smReportViewBigTitle = "Journal Voucher"
                bmAllowPBarToCancel = True
                qfunOpenAForm(Me, "REPORTVIEW")
                bmAllowPBarToCancel = False
                smReportViewBigTitle = ""
                imRVWidthReportNumber = 1
            End If
        End If

        modsubUSCsetSamRecord(smUSCchoice)

        ' Puts amCF(2) back from amCF(1) and clears the flag, so the next run is not a par
        ' amortization report unless the flag is set again.
        If bParAmortizationReport Then
            amCF(2) = amCF(1)
            bParAmortizationReport = False
        End If

        ' Report buffers are emptied before salPage is reused for the posting file lines.
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""

        If Not bmCancelPBar Then

            ' salPage now holds the upload lines built from almJVArray.
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)

            If Not bmCancelPBar Then
                If salPage.Count > 0 Then
                    ' Saves to the company's SSU_JVFile path, then copies the same lines to the
                    ' clipboard with smFeed removed. The loop reuses i as its index.
                    modDatasubSaveAnyFile(samCompanies(0, ifld.SSU_JVFile), "Posting file", salPage, False)

                    Dim alCopy As New ArrayList
                    For i = 0 To salPage.Count - 1
                        alCopy.Add(CStr(salPage(i)).Replace(smFeed, ""))
                    Next
                    qsubCopyToClipboard(alCopy, True, samCompanies(0, ifld.SSU_JVFile))

                    smReportViewBigTitle = "General Ledger Postings"
                    qsubViewClipboard()
                    smReportViewBigTitle = ""
                    Me.Refresh()
                End If
            End If
        End If

        bmAllowPBarToCancel = False

    End Sub

    ''' <summary>
    ''' Saves bmChanged, imCurrent, imWhat and alGraph before the setup screen opens, and restores
    ''' them when it closes; alGraph is then emptied, so the next graph (F11) builds it again.
    ''' </summary>
    Private Sub psubF9LoadSetupEditPMethods()

        ' Does nothing unless the F9 label is shown.
        If LabelF9.Visible = False Then Exit Sub

        Dim bWasChanged As Boolean = bmChanged
        Dim imWasAccount As Integer = imCurrent
        Dim imWas As Integer = imWhat

        Dim alWas As New ArrayList
        ' alGraph is copied aside and emptied while the dialog is open.
        If alGraph.Count > 0 Then
            alWas.AddRange(alGraph)
            alGraph = New ArrayList
        End If

        'moddata.bmChanged), is the variable system wide used to skip reading or writing if no need.
        'imCurrent is the array element for records, codes, etc being processed now
        'imWhat might make sense as the setting to track 

        Me.Cursor = Cursors.WaitCursor

        ' A non-zero imError after qsubLock skips the dialog, and imError is cleared.
        qsubLock("T")
        If imError = 0 Then

            'call screen
            'based on what is ok inside the screen
            'and grab the original method
            'set the new method here
            Dim FS As Form = New SetupEditPMethods
            ' Raised only while the dialog is shown and lowered after it, whatever the outcome.
            bmWasSetupEditCalledFromFieldsScreen = True
            Try
                FS.ShowDialog(Me)
            Catch ex As Exception
                'inputform has its own trial demo checking .. why wrap here
                Dim sMsg As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim sError As String = "An error occurred trying to open (or while operating within) module: " & FS.Name & smFeed
                qsubInternalError(sError, sMsg)
            Finally
                ' The dialog is always disposed. The unlock has its own Try, so a failure there
                ' does not escape the Finally.
                FS.Dispose()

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

        ' Emptied so the next F8 allocation reads methods and cost centers again, picking up edits
        ' made in the dialog.
        almMethods = New ArrayList
        almCostCenters = New ArrayList

        If alWas.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alWas)
        Else
            alGraph = New ArrayList
        End If

        bmChanged = bWasChanged
        imCurrent = imWasAccount
        imWhat = imWas

        imRVWidthReportNumber = 1
        ' Font sizes are applied again, to ListView1 only.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        alGraph = New ArrayList
        Me.Cursor = Cursors.Default

        qsubMoveCursor(alMoveCursorArray)
    End Sub




    ''' <summary>
    ''' Does nothing unless the F7 label is shown.
    ''' </summary>
    Private Sub psubF7()
        If LabelF7.Visible Then

            'F7 Menu Select a file
            Dim fileDialog As New OpenFileDialog()
            Dim sWhat As String = ""
            bTheFileWasImported = False

            Try
                ' The local dialog is replaced by OpenFileDialog1, so the settings made below stay
                ' on that shared instance.
                fileDialog = OpenFileDialog1
                ' The suggested file name and the notes are built only when qfunTrialDemo returns
                ' True.
                If qfunTrialDemo() Then
                    ' A default file name is suggested only until a file has been opened once.
                    If sExcelReportFileNameOpened = "" Then
                        fileDialog.InitialDirectory = Directory.GetCurrentDirectory()
                        fileDialog.FileName = "BondFile.xls"
                        Try
                            If bmVALREREL53IsActive = False Then '  not sSW_ENABLE VALREREL53

                                fileDialog.FileName = "Bond file-GeneralLedger.xlsx"
                                ' The file name has no path, so File.Exists looks in the current
                                ' directory, the same folder set as InitialDirectory above. If the
                                ' .xlsx is missing, the .xls name is used.
                                If Not File.Exists(fileDialog.FileName) Then
                                    fileDialog.FileName = "Bond file-GeneralLedger.xls"
                                End If
                            ElseIf bmCostBasisAccounting = True Then
                                fileDialog.FileName = "BondsCashBasis.xlsx"
                                If Not File.Exists(fileDialog.FileName) Then
                                End If
                            Else
                                fileDialog.FileName = "BondFile.xlsx"
                                If Not File.Exists(fileDialog.FileName) Then
                                    fileDialog.FileName = "BondFile.xls"
                                End If
                            End If
                        Catch
                            ' Any error while choosing a default falls back to BondFile.xls.
                            fileDialog.FileName = "BondFile.xls"
                        End Try

                    End If
                    sWhat = cmBold & "Note:" & smFeed & "Multiple bond files may be listed." & smFeed
                    If bmCostBasisAccounting Then
                    End If

                    If sExcelReportFileNameOpened = "" Then
                        sWhat &= cmBold & "The system will initially default to and we suggest starting with:" & smFeed & cmBold & fileDialog.FileName & smFeed
                        sWhat &= smFeed
                    End If
                    sWhat &= "To view the contents of a file, select ""Open a file""" & smFeed
                    sWhat &= cmGreen & cmBold & "Tip!  " & cmSplit & "Row 1 column headers contain Excel comments describing column contents and values." & smFeed
                    If Not bShortFile Then
                        sWhat &= cmGreen & cmBold & "Tip!  " & cmSplit & "Do Not add your bonds to sample files provided.  Instead, open and ""File, Save As"" using your file names.  This way, you can always reference the sample files at a later date." & smFeed
                    End If
                    sWhat &= smFeed
                End If

                ' In one mode the chosen file is only opened in an external program through
                ' qsubShell. In the other it is imported and handed to psubF6.
                If bmOkayToOpenAndImportAFile = False Then
                    If sWhat <> "" Then qsubOK(sWhat, "Select a file")
                    Dim [OF] As New ClassOpenAFile
                    ' The browse filters come from ClassOpenAFileBrowseFilters(2).
                    fileDialog.Filter = [OF].ClassOpenAFileBrowseFilters(2)
                    fileDialog.Title = "Open a file to launch Excel.exe"
                    If fileDialog.ShowDialog() = DialogResult.OK Then
                        sExcelReportFileNameOpened = fileDialog.FileName
                        Me.Cursor = Cursors.AppStarting
                        Me.Refresh()
                        qsubShell(fileDialog.FileName, "", False)
                        bTheFileWasImported = False
                    End If
                Else
                    Try
                        Dim bDoNotCheck As Boolean = False
                        Dim stempDelim As String = ""


                        ' The rows come back from qfunOpenImport, with bDoNotCheck False and an
                        ' empty delimiter.
                        alPastedArray = qfunOpenImport(Me, sWhat, fileDialog, sExcelReportFileNameOpened,
                                                       bDoNotCheck,
                                                       stempDelim,
                                                       iMaxImportColumns)  ' If importing a table and using a new screen then do not check the number of fields.
                        ' Remembered so the next F7 skips the default file suggestion.
                        sExcelReportFileNameOpened = fileDialog.FileName
                        If alPastedArray.Count > 0 Then
                            ' True only for the duration of the psubF6 call. Every exit path sets
                            ' it back to False.
                            bTheFileWasImported = True
                            psubF6()
                            bTheFileWasImported = False
                        End If
                    Catch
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
        ' Cursor and flag are reset on every path, including the silent outer Catch.
        bTheFileWasImported = False
        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub

#Region "Dim"

    ''' <summary>
    ''' True only while psubF6 runs after a successful import in psubF7.
    ''' </summary>
    Dim bTheFileWasImported As Boolean

    ''' <summary>
    ''' Chooses the stream call without the accrual flag, and the VALREREL12INTERESTAMONETcostbasis
    ''' sort with report number 5.
    ''' </summary>
    Dim bInterestAmoNETreport As Boolean
    ''' <summary>
    ''' Sends the non-accrual report down the 41 or 41,32 sort path and turns off the journal.
    ''' </summary>
    Dim bDoingRowHeaderReport As Boolean

    ''' <summary>
    ''' When False, the run stops after the report view, with no allocation, journal voucher or
    ''' posting file.
    ''' </summary>
    Dim bIncludeTheJournal As Boolean
    ''' <summary>
    ''' Filters applied in order to the built records before sorting.
    ''' </summary>
    Dim bNewRecordsReport, bZeroBalanceReport As Boolean
    Dim bTakeAllThisMonth As Boolean
    ''' <summary>
    ''' Turns on the interest sum into DrLine for choices 13, 40, 44 and 49, and the USCBONDACCRUAL
    ''' or cost basis report.
    ''' </summary>
    Dim bInterestAccrualReport As Boolean
    ''' <summary>
    ''' Becomes the last smdot part added to DrLine for accrual records.
    ''' </summary>
    Dim sAccrualJVisFor As String
    ''' <summary>
    ''' Passed to every sort call and to the journal voucher. Choices 13, 44 and 49 append to it.
    ''' </summary>
    Dim sExtraReportTitle As String
    ''' <summary>
    ''' Selects the amortization record path and the USCPARAMORTIZATION report. It is cleared at the
    ''' end of psubF8ThreadSub.
    ''' </summary>
    Dim bParAmortizationReport As Boolean


#End Region

#Region "enter f"



#End Region
    ''' <summary>
    ''' Passed to every modReportingSortWork call.
    ''' </summary>
    Dim bIncludeDetail As Boolean
#Region "painters"

#Region "emailzip"

#End Region
#Region "LISTVIEW"

#End Region

#End Region
#Region "bond costs"

#End Region
    ''' <summary>
    ''' Given only to pfunModReportNewRecordsOnly.
    ''' </summary>
    Dim sCalcDate As String

End Class
