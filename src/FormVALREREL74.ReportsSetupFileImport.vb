' Builds and shows bond reports, journal vouchers and posting files, opens the payment-method
' setup dialog, and opens or imports bond spreadsheets for this form. psubF8ThreadSub unpacks each
' record of almRecords into samRecord, rewrites its fields for the chosen report, and packs it
' into a list. That list then passes through optional filters and modReportingSortWork before the
' report view opens, followed by optional allocation, a journal voucher and a posting file. The
' module-level report flags choose that path, and bParAmortizationReport is cleared again at the
' end. psubF9LoadSetupEditPMethods saves form state around a modal dialog, and psubF7 either
' launches a file externally or imports it and hands the rows to psubF6.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class FormVALREREL74
	Inherits MasterForm

    ''' <summary>
    ''' psubF7 browses with this dialog instead of a fresh one, so a file name set on it stays on
    ''' the same instance between calls.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

	''' <summary>
	''' Handed to qfunOpenImport on every import, and nothing in this file resets it.
	''' </summary>
	Dim iMaxImportColumns As Integer 'MUST be initialized to ZERO.
	''' <summary>
	''' True only while psubF6 runs after an import that returned rows; every exit path of psubF7
	''' puts it back to False.
	''' </summary>
	Dim bTheFileWasImported As Boolean
    ''' <summary>
    ''' Within the accrual report, selects the convertible payment-stream call, the INTERESTAMONET
    ''' sort key and report width 5.
    ''' </summary>
    Dim bInterestAmoNETreport As Boolean
	''' <summary>
	''' When True, the trial-balance sort gets column lists "32" or "41,32" instead of "3,9,10,11",
	''' and the journal is switched off.
	''' </summary>
	Dim bDoingRowHeaderReport As Boolean
    ''' <summary>
    ''' When False after sorting, bmCancelPBar is forced True, so allocation, the journal voucher
    ''' and the posting file are all skipped.
    ''' </summary>
    Dim bIncludeTheJournal As Boolean
    ''' <summary>
    ''' The three filter flags are applied in this order: new records, zero balance,
    ''' take-all-this-month; each filter receives the previous filter's output.
    ''' </summary>
    Dim bNewRecordsReport As Boolean
	Dim bZeroBalanceReport As Boolean
	Dim bTakeAllThisMonth As Boolean
	''' <summary>
	''' Makes each record carry the interest summed over the reporting period, appended to
	''' samRecord(13).
	''' </summary>
	Dim bInterestAccrualReport As Boolean
	''' <summary>
	''' Appended as the last dot-separated segment of samRecord(13) on each accrual record.
	''' </summary>
	Dim sAccrualJVisFor As String
	''' <summary>
	''' Passed as the extra title to every sort call and to the journal voucher; choices 13 and 44
	''' append a suffix to it first.
	''' </summary>
	Dim sExtraReportTitle As String
	''' <summary>
	''' Takes the recalculation branch for every record; the method clears it at the end after
	''' copying amCF(1) into amCF(2).
	''' </summary>
	Dim bParAmortizationReport As Boolean
	Dim bIncludeDetail As Boolean
	''' <summary>
	''' Cutoff handed to the new-records filter.
	''' </summary>
	Dim sCalcDate As String

	''' <summary>
	''' Runs in stages, each guarded by bmCancelPBar: build records, filter, sort and view, then
	''' allocation, journal voucher, record reload and posting file; any stage that sets the flag
	''' skips the later guarded ones.
	''' </summary>
	Private Sub psubF8ThreadSub()
        Dim sProgram As String
        'Here we go.
        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        imError = 0
        salPage = New ArrayList
        ' Cleared before the progress bar starts, so a cancel left over from a previous run cannot
        ' stop this one.
        bmCancelPBar = False
        Cursor = Cursors.WaitCursor
        'the following would initialize some fields
        'unique to a few methods
        sProgram = smAPPU
        ' smAPPU and imMaxFields are swapped to "PPQ" and 30 only for psubModCustomerPPQ, then
        ' both are restored in reverse order.
        Dim iSaveMaxFields As Integer
        iSaveMaxFields = imMaxFields
        imMaxFields = 30
        smAPPU = "PPQ"
        psubModCustomerPPQ()
        smAPPU = sProgram
        imMaxFields = iSaveMaxFields
        saShortFName(29) = "BookValue" 'not a mistake
        modsubInitializeExtraBondFields()
        bmAllowPBarToCancel = True
        ' Progress maximum is the record count, and cancelling is allowed while records are built.
        qsubPBar(-1, almRecords.Count, "Building report records ....")
        Dim i As Integer
        Dim alReportRecords As New ArrayList
        ' amCF(2) holds the period start and amCF(1) the through date during the run; only the par
        ' path copies amCF(1) back into amCF(2) at the end.
        If bParAmortizationReport Or bInterestAccrualReport Then
            amCF(2) = sWasDate
            amCF(1) = sParAmortizeThruDate
        End If
        Dim sEndingPeriodYYmm As String
        Dim sPeriodYYMM As String
        ' Both period bounds are inclusive: a payment row counts when its period is at least the
        ' start and at most the end, and the first row past the end stops the scan, so rows are
        ' treated as date-ordered.
        sEndingPeriodYYmm = modDateYYMM(sParAmortizeThruDate)
        sPeriodYYMM = modDateYYMM(sWasDate)
        For i = 0 To almRecords.Count - 1
            ' Progress and cancel are checked every 25 records, e.g. at i = 24, 49 and 74; a
            ' cancel exits the loop with the records built so far.
            If (i + 1) Mod 25 = 0 Then
                qsubPBar(i + 1, 0, " ")
                If bmCancelPBar = True Then Exit For
            End If
            modUnpack(almRecords(i)) 'load old record
            If bParAmortizationReport = False Then
                ' Choices 13, 40, 44 and 49 take fields 42, 29 and 22 into 14, 17 and 12; any
                ' other choice takes 19 and 27 and blanks 12.
                Select Case smUSCchoice
                    Case "13", "40", "44", "49"
                        'do financial statement for period
                        If bInterestAccrualReport Then
                            Dim s3333 As String()
                            Dim sOutstandingDescriptionString As String
                            Dim sSaveDescription As String 'rev 19-may-14
                            ' Field 13 is split before any recalculation; its segments 1 and 2 are
                            ' written back into fields 9 and 10 after the snapshot is restored.
                            s3333 = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                            sSaveDescription = samRecord(3) 'rev 19-may-14
                            'note: value in start dater could be any month, day [arbitrary days now supported]
                            Dim sEndDate As String
                            sEndDate = amCF(2) 'assume this was set to periodyymm
                            If bInterestAmoNETreport Then
                                sEndDate = sParAmortizeThruDate
                            Else
                                sEndDate = sParAmortizeThruDate
                            End If
                            Dim sSaveRec As String
                            ' Snapshot taken before fields are swapped and the stream is computed;
                            ' modUnpack(sSaveRec) later discards whatever the stream calculation
                            ' changed in samRecord.
                            sSaveRec = modPack()
                            Dim iNumber As Integer
                            iNumber = iSecondPeriodMonths
                            Dim dTotalInterest As Decimal
                            dTotalInterest = 0
                            Dim sSavedORIGmatDate As String 'original ending date, before recalculating
                            sSavedORIGmatDate = samRecord(31)
                            Dim sSavedData1 As String
                            Dim sSavedData29 As String
                            Dim sSavedData16 As String
                            ' Fields 1, 29 and 16 are temporarily replaced by 40, 33 and 34 for
                            ' the payment-stream call and put back immediately afterwards.
                            sSavedData1 = samRecord(1)
                            sSavedData29 = samRecord(29)
                            sSavedData16 = samRecord(16)
                            samRecord(1) = samRecord(40)
                            samRecord(29) = samRecord(33)
                            samRecord(16) = samRecord(34)
                            Dim sPaymentsArray As ArrayList
                            If bInterestAmoNETreport Then
                                sPaymentsArray = modfunFASBConvertibleBondPaymentStream(False, sEndDate, sSavedORIGmatDate)
                            Else
                                ' The flag is True only around the non-convertible stream call and
                                ' is cleared before the sum starts.
                                bmCalculatingBondInterestAccrual = True 'rev 29-mar-11
                                If modDateYYMM(amCF(1)) = modDateYYMM(amCF(2)) Then
                                    'do nothing - something was asked of this date
                                    '[This is called when scheduled accruals are run]
                                    '[May be an issue if some feature was used that changed the CF data]
                                    sPaymentsArray = modfunFASBConvertibleBondPaymentStream(False, sEndDate, sSavedORIGmatDate)
                                Else
                                    'rev 4-feb-13
                                    sPaymentsArray = modfunFASBConvertibleBondPaymentStream(False, sEndDate, sSavedORIGmatDate)
                                End If
                                bmCalculatingBondInterestAccrual = False
                            End If
                            samRecord(1) = sSavedData1
                            samRecord(29) = sSavedData29
                            samRecord(16) = sSavedData16
                            Dim s() As String
                            Dim j As Integer
                            ' A non-numeric amount, a short row or a missing stream ends the sum
                            ' through the empty Catch, keeping whatever total was reached.
                            Try
                                If sPaymentsArray.Count > 0 Then
                                    For j = 0 To sPaymentsArray.Count - 1
                                        s = Split(sPaymentsArray(j), cmchar, -1, CompareMethod.Text)
                                        '0 = record date, 1=string
                                        '2=interest accrual, 3=dividend accrual circa 2016
                                        sOutstandingDescriptionString = sPaymentsArray(j)
                                        ' Example: with the period running from March to May, a
                                        ' February row is skipped, the March to May rows add
                                        ' column 2, and a June row ends the loop.
                                        If modDateYYMM(s(0)) >= sPeriodYYMM Then
                                            If modDateYYMM(s(0)) > sEndingPeriodYYmm Then
                                                Exit For
                                            Else
                                                dTotalInterest = dTotalInterest + CDec(s(2))
                                            End If
                                        End If
                                    Next j
                                End If
                            Catch
                            End Try
                            modUnpack(sSaveRec)
                            ' Adds three segments: the total with thousands separators (1234.5
                            ' becomes "1,234.50"), column 10 of the last payment row split (empty
                            ' when none was split), and sAccrualJVisFor.
                            samRecord(13) &= smdot & Format(dTotalInterest, "#,##0.00") & smdot & If(s Is Nothing, "", s(10)) & smdot & sAccrualJVisFor
                            samRecord(9) = s3333(1)
                            samRecord(10) = s3333(2)
                            samRecord(3) = sSaveDescription 'rev 19-may-14
                            ' When the ending date in field 31 falls before the period start or
                            ' after the period end, the accrued balance in field 36 is zeroed.
                            If Trim(samRecord(31)) <> "" Then
                                'rev 21-jun-14
                                If modDateYYMM(samRecord(31)) < sPeriodYYMM Then
                                    'this bond was canceled
                                    samRecord(36) = "0.00" 'accrued interest balance
                                ElseIf modDateYYMM(samRecord(31)) > sEndingPeriodYYmm Then
                                    'theoretical future accrued interest
                                    samRecord(36) = "0.00" 'accrued interest balance
                                End If
                            End If
                        End If
                        samRecord(14) = samRecord(42)
                        samRecord(17) = samRecord(29)
                        samRecord(12) = samRecord(22)
                    Case Else
                        samRecord(14) = samRecord(19)
                        samRecord(17) = samRecord(27)
                        samRecord(12) = ""
                End Select
                ' Moves the balance-after from 8 to 4 and blanks 8, the method letter from 6 to
                ' 11, and field 1 to 15, matching the column layout the sort expects.
                samRecord(4) = samRecord(8) 'balance after
                samRecord(8) = ""
                samRecord(11) = samRecord(6) 'L, M or P
                samRecord(15) = samRecord(1)
            Else
                'NEW CODE AS OF 19 August 2011
                'all Amortizations have to be recalculated, not just ILS,
                'but also minus bond amortizations that end...
                'part of bug correction 19-aug-11.
                Dim sOriginalMethod As String
                ' The original method and balance are kept so fields 11 and 17 can show them after
                ' the record is rewritten as method "P".
                sOriginalMethod = samRecord(6)
                Dim sOriginalBalance As String
                sOriginalBalance = samRecord(29)
                Dim iCurrentAmortizationAmount As Double
                ' CDbl throws on a non-numeric field 2; this is outside any Try, so the exception
                ' leaves the method.
                iCurrentAmortizationAmount = CDbl(samRecord(2))
                'For this initial version of par amoretization, I am
                'ommiting a lot of stuff
                samRecord(4) = "0.00" 'amortization amount to date-in custom calc
                samRecord(5) = Format((iCurrentAmortizationAmount), "#,##0.00")
                samRecord(6) = "P"
                samRecord(8) = samRecord(5) 'like straight line
                ' Field 27 is twice the current amount, e.g. 500 gives "1,000.00", and is copied
                ' to 29, which later decides whether remaining months are computed.
                samRecord(27) = Format(iCurrentAmortizationAmount * 2, "#,##0.00")
                samRecord(28) = "100.00" 'amORtization PERIOD - in percent, default =100%
                samRecord(29) = samRecord(27)
                ' A non-blank field 43 replaces field 22, which is the fallback ending date and
                ' ends up in field 12.
                If Trim(samRecord(43)) <> "" Then samRecord(22) = samRecord(43)
                Dim sPaymentsArray As ArrayList
                ' The straight-line stream sums column 3 instead of column 2 within the same
                ' inclusive period; field 24 stays unchanged if the stream is empty or parsing
                ' fails.
                sPaymentsArray = modfunFASBConvertibleBondStraightLinePaymentStream(False, sParAmortizeThruDate, samRecord(31))
                Try
                    If sPaymentsArray.Count > 0 Then
                        Dim s1111() As String
                        Dim j As Integer
                        Dim dTotal As Double
                        dTotal = 0
                        For j = 0 To sPaymentsArray.Count - 1
                            s1111 = Split(sPaymentsArray(j), cmchar, -1, CompareMethod.Text)
                            If modDateYYMM(s1111(0)) >= sPeriodYYMM Then
                                If modDateYYMM(s1111(0)) > sEndingPeriodYYmm Then
                                    Exit For
                                Else
                                    dTotal = dTotal + CDec(s1111(3))
                                End If
                            End If
                        Next j
                        samRecord(24) = Format(dTotal, "#,##0.00") 'AmortizationAmount-TheTotalDebitsOrCredits
                    End If
                Catch
                End Try
                ' Field 28 stays "0" unless the balance is positive and the through date is in an
                ' earlier period than the ending date (field 31, else field 22); then it gets
                ' modCalcTime's result.
                samRecord(28) = "0" 'months count, default = 100%
                If CDbl(samRecord(29)) > 0 Then
                    Dim sDate As String
                    sDate = samRecord(22)
                    If samRecord(31) <> "" Then sDate = samRecord(31) 'ending date
                    If modDateYYMM(sParAmortizeThruDate) < modDateYYMM(sDate) Then
                        Dim lsMonths As Double
                        lsMonths = modCalcTime(modGetDate(sParAmortizeThruDate, True), modGetDate(sDate, True), 1)
                        samRecord(28) = CStr(lsMonths) 'whatever the calc function yields for a normal table
                    End If
                End If
                samRecord(12) = samRecord(22)
                samRecord(4) = samRecord(2)
                samRecord(17) = sOriginalBalance
                samRecord(5) = "0.00"
                samRecord(15) = samRecord(1)
                samRecord(11) = sOriginalMethod
                Dim s3333() As String
                ' The par path reads segments 3 and 4 of field 13; a value with fewer than five
                ' segments throws outside any Try.
                s3333 = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                samRecord(9) = s3333(3)
                samRecord(10) = s3333(4)
            End If
            Dim k As Integer
            k = 0
            ' Since k starts at 1, the body runs once per record; with RB9 checked, a record whose
            ' field 3 date lies after the through period is not added.
            k = 1
            Do
                If RB9.Checked AndAlso modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then Exit Do
                alReportRecords.Add(modPack)
                k = k + 1
            Loop While k <= 1
        Next i
        ' Pushes progress past the last record so the bar reads complete.
        qsubPBar(almRecords.Count + 1, 0, " ")

        If bmCancelPBar = False Then
            bmAllowPBarToCancel = True
            If bNewRecordsReport Then
                ' Each filter returns a new list that replaces alReportRecords, so later filters
                ' only see survivors.
                alReportRecords = pfunModReportNewRecordsOnly(alReportRecords, sCalcDate)
            End If
            If bZeroBalanceReport Then
                alReportRecords = pfunModReportZeroBalanceRecordsOnly(alReportRecords)
            End If
            If bTakeAllThisMonth Then
                alReportRecords = pfunModReportTakeAllThisMonth(alReportRecords)
            End If
            ' Layout code for the report view: 2 for trial balance, 3 for par, 4 for accrual, 5
            ' for convertible accrual; it is reset to 1 after viewing.
            imRVWidthReportNumber = 2
            Try
                bmAllowPBarToCancel = True
                ' An empty result shows a message and sets the cancel flag, so the report view,
                ' allocation, journal and posting file are all skipped.
                If alReportRecords.Count = 0 Then
                    psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    psubmodLVUpdatePbar(3, "", 11, 0)
                    Dim s55 As String
                    s55 = "No records meet the requirements." & smFeed
                    qsubOK(s55, "Nothing to report")
                    bmCancelPBar = True
                Else
                    If bInterestAccrualReport Or bParAmortizationReport Then
                        If bParAmortizationReport = True Then
                            ' Par and bond accrual use the same column lists and differ only in
                            ' report key and width.
                            modReportingSortWork(alReportRecords, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            imRVWidthReportNumber = 3
                        Else
                            If bInterestAmoNETreport Then
                                imRVWidthReportNumber = 5
                                Dim sComment1 As String
                                sComment1 = ""
                                Dim sComment2 As String
                                sComment2 = "41"
                                ' When bmVALREREL53IsActive is False, both arguments become "41,32".
                                If bmVALREREL53IsActive = False Then
                                    sComment1 = "41,32"
                                    sComment2 = "41,32"
                                End If
                                '23-may-14
                                'Co 52 affect: interestamonet now references/uses the conversion account.
                                '[originally only added to preserve the conversion account for original bond and restore a balance]
                                modReportingSortWork(alReportRecords, sComment1, sComment2, "VALREREL12INTERESTAMONETcostbasis", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            Else
                                modReportingSortWork(alReportRecords, "3,9,10", "9,10", "USCBONDACCRUAL", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                                imRVWidthReportNumber = 4
                            End If
                        End If
                    Else
                        ' For choices 13 and 44, the title suffix depends on bDoingIssueCosts, and
                        ' RB6 without issue costs clears bFASBDiscountIsIncome.
                        Select Case smUSCchoice 'reset here b/c fields were changed in modusc.
                            Case "13", "44"
                                If RB6.Checked AndAlso bDoingIssueCosts = False Then
                                    bFASBDiscountIsIncome = False
                                End If
                                If bDoingIssueCosts Then
                                    sExtraReportTitle &= "  Column O, Costs"
                                Else
                                    sExtraReportTitle &= "  Premiums and Discounts"
                                End If
                        End Select
                        If bDoingRowHeaderReport = False Then
                            modReportingSortWork(alReportRecords, "3,9,10,11", "9,10,11", "USCFASBTB", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                        Else 'the balance test report with all the rowheader option balances against the col 20 quad balance
                            Dim sComment1 As String
                            sComment1 = ""
                            Dim sComment2 As String
                            sComment2 = "32"
                            If bmVALREREL53IsActive = False Then
                                sComment1 = "41,32"
                                sComment2 = "41,32"
                            End If
                            modReportingSortWork(alReportRecords, sComment1, sComment2, "USCFASBTB", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            ' The row-header balance report never produces a journal.
                            bIncludeTheJournal = False
                        End If
                    End If
                End If
            Catch ex As Exception
                Dim s As String
                s = ex.ToString & smFeed
                qsubInternalError("An error occurred while building the report." & smFeed, s)
                bmCancelPBar = True
            End Try

        End If
        alReportRecords = New ArrayList
        bmAllowPBarToCancel = False
        If bmCancelPBar = False Then
            ' The report view is opened in landscape with the report printer off; both settings
            ' are restored afterwards.
            Dim bSaveReportPrinter As Boolean = bmReportPrinter
            Dim bSaveLandscape As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            bmAllowPBarToCancel = True
            qfunOpenAForm(FPBarForm, "REPORTVIEW")
            imRVWidthReportNumber = 1
            bmReportPrinter = bSaveReportPrinter
            bmLandscape = bSaveLandscape
        End If
        bmAllowPBarToCancel = False
        modReportingClear()

        'generate report journal voucher for ALL bonds
        If bIncludeTheJournal = False Then bmCancelPBar = True
        If bmCancelPBar = False And bmAllocate = True Then
            ' These lists were emptied at the start, so they are normally read here; a failed read
            ' leaves imError non-zero and skips allocation.
            If almMethods.Count = 0 Then modAllocateReadMasterMethods()
            If imError = 0 Then
                If almCostCenters.Count = 0 Then modAllocateReadCostCenters()
            End If
            If imError = 0 Then
                bmDidAnyAllocationsOccur = False
                smJVLineDebits = ""
                ' Three heading lines are added, matching imTitleLines = 3.
                salPage.Add(samCompanies(0, 4))
                salPage.Add("As of: " & DateTime.Now)
                salPage.Add("In, Out = counters for system purposes only.")
                imTitleLines = 3
                ' almJVArray is replaced by the allocated version, which later feeds the posting
                ' file.
                almJVArray = modfunAllocateAllocate(almJVArray, False, True) 'sets bDidAnyAllocationsOccur
                If bmDidAnyAllocationsOccur = True Then
                    'allocation has been done.
                    'create alJVArray for each cycle
                    salPage.Add(" ")
                    Dim bAllocPrinterHold As Boolean = bmReportPrinter
                    bmReportPrinter = False
                    salPage.Add(" ")
                    ' The allocation report is viewed only when MLVColumns has entries; salPage is
                    ' emptied afterwards either way.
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
        ' Cleared so an allocation read error does not carry into the journal step or the next
        ' run.
        imError = 0
        If bmCancelPBar = False Then
            ' Can itself set bmCancelPBar, which suppresses both its view and the posting file.
            modJVCreateALittleJournalVoucher(sExtraReportTitle)
            If bmCancelPBar = False Then
                bmAllowPBarToCancel = True
                smReportViewBigTitle = "Journal Voucher"
                qfunOpenAForm(Me, "REPORTVIEW") 'note: Me is OPEN.
                smReportViewBigTitle = ""
                imRVWidthReportNumber = 1
            End If
        End If
        'NOTE: the following call reloads the original bond record with it's original post allocation
        'data better refreshing the record.
        modsubUSCsetSamRecord(smUSCchoice)
        'now restore back to last used bond ending date.
        If bParAmortizationReport = True Then
            amCF(2) = amCF(1)
            ' Cleared so a later run needs the par flag set again.
            bParAmortizationReport = False
        End If
        'clear some of the weird data.
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""
        If bmCancelPBar = False Then
            'add the Posting file here.....
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
            If bmCancelPBar = False And salPage.Count > 0 Then
                modDatasubSaveAnyFile(samCompanies(0, 17), "Posting file", salPage, False)
                Dim alPosting As New ArrayList
                For i = 0 To salPage.Count - 1
                    ' Line feeds are stripped from each line before the text goes to the
                    ' clipboard.
                    alPosting.Add(CStr(salPage(i)).Replace(smFeed, ""))
                Next i
                qsubCopyToClipboard(alPosting, True, samCompanies(0, 17))
                bmAllowPBarToCancel = True
                'below allows a general heading to be used here
                smReportViewBigTitle = "General Ledger Postings"
                qsubViewClipboard()
                smReportViewBigTitle = ""
                Refresh()
            End If
        End If
        ' Leaves cancelling disabled whichever path the method took.
        bmAllowPBarToCancel = False
    End Sub
	''' <summary>
	''' Does nothing unless LabelF9 is visible; otherwise it saves bmChanged, imCurrent, imWhat and
	''' alGraph, runs SetupEditPMethods modally, then restores them.
	''' </summary>
	Private Sub psubF9LoadSetupEditPMethods()
		If LabelF9.Visible = False Then Exit Sub
        Dim bSavebmChanged As Boolean
        Dim iSavePCurrent As Integer
        Dim iSavePWhat As Integer
        bSavebmChanged = bmChanged
        iSavePCurrent = imCurrent
        iSavePWhat = imWhat
        Dim alSaveGraph As New ArrayList 'This is a method of unloading the ListView1.
        'module first and the THEN dispaying the method.
        If alGraph.Count > 0 Then
            alSaveGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        Cursor = Cursors.WaitCursor
        qsubLock("T")
        ' imError is checked right after locking; when it is non-zero, the dialog is skipped and
        ' imError is reset.
        If imError = 0 Then
            Dim frm As Form
            frm = New SetupEditPMethods
            bmWasSetupEditCalledFromFieldsScreen = True
            Try
                ' Exceptions raised while the dialog is open are reported as internal errors
                ' naming the form.
                frm.ShowDialog(Me)
            Catch ex As Exception
                Dim s As String
                s = (Err.Description & smFeed & smFeed & ex.ToString & smFeed)
                qsubInternalError("An error occurred trying to open (or while operating within) module: " & frm.Name & smFeed, s)
            Finally
                ' The form is disposed and the lock released even after an error; unlock failures
                ' are ignored.
                frm.Dispose()
                Try
                    qsubUnLock("T")
                Catch
                End Try
            End Try
        Else
            imError = 0
        End If
        bmWasSetupEditCalledFromFieldsScreen = False
        Refresh()
        ' Emptied so the next report run reads the possibly edited methods and cost centres again.
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        If alSaveGraph.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alSaveGraph)
        Else
            alGraph = New ArrayList
        End If
        bmChanged = bSavebmChanged
        imCurrent = iSavePCurrent
        imWhat = iSavePWhat
        ' Resets the report layout and reapplies font sizes to ListView1 after the dialog.
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        Cursor = Cursors.Default
		qsubMoveCursor(alMoveCursorArray)
    End Sub
	''' <summary>
	''' Runs only when LabelF7 is visible; the cursor and move-cursor reset at the end run on every
	''' path.
	''' </summary>
	Private Sub psubF7()
		If LabelF7.Visible Then
		Dim cdl As OpenFileDialog
		cdl = New OpenFileDialog
		Dim s111 As String
        s111 = ""
        bTheFileWasImported = False
		Try
			cdl = OpenFileDialog1
			'Below: a not always reset feature
			If qfunTrialDemo() Then
                If sExcelReportFileNameOpened = "" Then
                    cdl.InitialDirectory = System.IO.Directory.GetCurrentDirectory
                    cdl.FileName = "BondFile.xls"
                    Try
                        ' File.Exists resolves these relative names against the current directory;
                        ' .xlsx falls back to .xls when missing, and any exception falls back to
                        ' "BondFile.xls".
                        If bmVALREREL53IsActive = False Then
                            cdl.FileName = "Bond file-GeneralLedger.xlsx"
                            If Not System.IO.File.Exists(cdl.FileName) Then
                                cdl.FileName = "Bond file-GeneralLedger.xls"
                            End If
                        ElseIf bmCostBasisAccounting = True Then 'rev 20150605
                            cdl.FileName = "BondsCashBasis.xlsx"
                            If Not System.IO.File.Exists(cdl.FileName) Then
                            End If
                        Else
                            cdl.FileName = "BondFile.xlsx"
                            If Not System.IO.File.Exists(cdl.FileName) Then
                                cdl.FileName = "BondFile.xls"
                            End If
                        End If
                    Catch
                        cdl.FileName = "BondFile.xls"
                    End Try
                End If
                s111 = cmBold & "Note:" & smFeed & "Multiple bond files may be listed." & smFeed
                Dim bImportAccessFile As Boolean
                bImportAccessFile = True
                bImportAccessFile = bmCostBasisAccounting
                If sExcelReportFileNameOpened = "" Then
                    s111 &= cmBold & "The system will initially default to and we suggest starting with:" & smFeed _
                    & cmBold & CStr(cdl.FileName) & smFeed
                    s111 &= smFeed
                End If
                s111 &= "To view the contents of a file, select ""Open a file""" & smFeed
                s111 = s111 & cmGreen & cmBold & "Tip!  " & cmSplit & "Row 1 column headers contain Excel comments describing column contents and values." & smFeed
                ' The second tip appears only when bShortFile is False.
                If bShortFile = False Then s111 = s111 & cmGreen & cmBold & "Tip!  " & cmSplit & "Do Not add your bonds to sample files provided.  Instead, open and ""File, Save As"" using your file names.  This way, you can always reference the sample files at a later date." & smFeed
                s111 &= smFeed
            End If
            ' When importing is not allowed, the chosen file is only launched through qsubShell
            ' and nothing is imported.
            If bmOkayToOpenAndImportAFile = False Then
                If s111 <> "" Then qsubOK(s111, "Select a file")
                Dim oClass As New ClassOpenAFile
                cdl.Filter = oClass.ClassOpenAFileBrowseFilters(2)
                'does the necessary filtering of file types
                cdl.Title = "Open a file to launch Excel.exe"
                If cdl.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    sExcelReportFileNameOpened = cdl.FileName
                    Cursor = Cursors.AppStarting
                    Refresh()
                    qsubShell(cdl.FileName, "", False)
                    bTheFileWasImported = False
                End If
            Else
                Try
                    Dim bThisBondQueryFile As Boolean
                    Dim sThisBondQueryFile As String
                    bThisBondQueryFile = False
                    sThisBondQueryFile = ""

                    ' The import gets the note text, the dialog and the last file name; psubF6
                    ' runs only when rows come back, with bTheFileWasImported True for that call.
                    alPastedArray = qfunOpenImport(Me, s111, cdl, sExcelReportFileNameOpened, bThisBondQueryFile, sThisBondQueryFile, iMaxImportColumns)
                    sExcelReportFileNameOpened = cdl.FileName
                    If alPastedArray.Count > 0 Then
                        bTheFileWasImported = True
                        psubF6()
                        bTheFileWasImported = False
                    End If
                Catch
                    bTheFileWasImported = False
                    Try
                        Refresh()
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
        ' Runs whether or not LabelF7 was visible or an error was swallowed.
        bTheFileWasImported = False
        Cursor = Cursors.Default
		qsubMoveCursor(alMoveCursorArray)
	End Sub
End Class
