' Lets the user pick which fee column set of a pasted worksheet to amortize, runs the monthly
' report and journal voucher stream, and opens the SetupEditPMethods dialog.
' psubGetMultipleFeeColumns reads the header row of alPastedArray and fills the fee and general
' ledger header arrays. It then records the chosen set in
' imVALREREL10ImportMultipleFeesColumnNumber and the multiple-records flag. psubF8ThreadForJV runs
' psubF8ThreadSub under a progress bar. That sub rewrites each record of almRecords into report
' layout, filters and shows the report, then optionally allocates, builds the journal voucher and
' saves a posting file, with bmCancelPBar stopping every later stage. The private option fields
' steer that sub, and psubF9LoadSetupEditPMethods empties almMethods and almCostCenters so the
' next run reloads them.
Imports System.Math
Partial Public Class FormVALREREL502Retro
    Inherits MasterForm

#Region " Windows Form Designer generated code "

#End Region

#Region "multiplefees"
    ''' <summary>
    ''' Runs only when more than one pasted row exists and multiple-fee import is on; row 0 is
    ''' treated as the header row. The multiple-records flag is cleared first, so a run that exits
    ''' early never leaves it set from an earlier import.
    ''' </summary>
    Private Sub psubGetMultipleFeeColumns()
        bmVALREREL10CreateMultipleRecordsForMultipleFees = False
        If alPastedArray.Count > 1 And bmVALREREL10ImportMultipleFees Then
            Dim smMessageString As String = ""
            ' These defaults (option 0, columns D-E) are what remains if the header check below
            ' exits early.
            imVALREREL10ImportMultipleFeesColumnNumber = 0
            smVALREREL10ImportMultipleFeesTheirColumnHeaders = "Deferral = Net of Columns D) FeeIncome,  E) FeeExpense"
            ReDim smVALREREL10GeneralLedgerColumnHeaderNames(8)

            Try
                Dim smaString() As String = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                ' UBound below 26 means fewer than 27 fields, so column AA (index 26) would be out
                ' of range. For example, a row split into 20 fields reports 20 columns and keeps
                ' the D-E defaults. The Finally block still runs after Exit Sub.
                If UBound(smaString, 1) < 26 Then
                    smMessageString = smFeed
                    smMessageString = smMessageString & "Caution:" & smFeed
                    smMessageString = smMessageString & "The system is expecting at least 27 columns (A thru AA) to be imported." & smFeed
                    smMessageString = smMessageString & "     Only " & (UBound(smaString, 1) + 1) & " columns were found in the first worksheet." & smFeed
                    smMessageString = smMessageString & "     (Were any columns closed?  Excel omits a closed column from import.)" & smFeed
                    smMessageString = smMessageString & smFeed
                    smMessageString = smMessageString & "As such, the system will default to and report:" & smFeed
                    smMessageString = smMessageString & smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
                    smMessageString = smMessageString & smFeed
                    qsubOK(smMessageString, "Insufficient columns were imported")
                    smMessageString = ""
                    Exit Sub
                End If

                'Fees
                Dim iiIndex As Integer = 0
                Dim iiColumnNumber As Integer = 0
                ReDim smVALREREL10ColumnHeadersPTX(4)
                Try
                    ' Fee descriptions come from zero-based fields 3, 15, 19 and 23 (columns D, P,
                    ' T, X). The default "Fee n" is kept unless the trimmed header is longer than
                    ' four characters and does not start with "FEE " in any case. So "Fee 2" stays
                    ' "Fee 2", while "Origination" replaces it. The inner Try lets one bad column
                    ' fall back to its default without stopping the others.
                    For iiIndex = 1 To 4
                        Select Case iiIndex
                            Case 1
                                iiColumnNumber = 3
                            Case 2
                                iiColumnNumber = 15
                            Case 3
                                iiColumnNumber = 19
                            Case 4
                                iiColumnNumber = 23
                        End Select
                        smVALREREL10ColumnHeadersPTX(iiIndex) = "Fee " & iiIndex
                        Try
                            Dim smDummy As String = Trim(smaString(iiColumnNumber))
                            If Len(smDummy) > 4 Then
                                If UCase(smDummy.Substring(0, 4)) <> "FEE " Then
                                    smVALREREL10ColumnHeadersPTX(iiIndex) = smDummy
                                End If
                            End If
                        Catch ex As Exception
                        End Try
                    Next iiIndex
                Catch ex As Exception
                End Try

                Try
                    ' The eight general ledger header names come from the column pairs beside each
                    ' fee set: fields 10-11, 17-18, 21-22 and 25-26 (K-L, R-S, V-W, Z-AA). They
                    ' fill positions 1-8 of the array sized at the start.
                    For iiIndex = 1 To 8
                        Select Case iiIndex
                            Case 1
                                iiColumnNumber = 10
                            Case 2
                                iiColumnNumber = 11
                            Case 3
                                iiColumnNumber = 17
                            Case 4
                                iiColumnNumber = 18
                            Case 5
                                iiColumnNumber = 21
                            Case 6
                                iiColumnNumber = 22
                            Case 7
                                iiColumnNumber = 25
                            Case 8
                                iiColumnNumber = 26
                        End Select
                        Dim smTwo As String = smaString(iiColumnNumber)
                        smVALREREL10GeneralLedgerColumnHeaderNames(iiIndex) = Trim(smaString(iiColumnNumber))
                    Next iiIndex
                Catch ex As Exception
                End Try

                alFormOptionArray = New System.Collections.ArrayList

                Dim smaFormOptionArrays() As String
                ReDim smaFormOptionArrays(5)
                iiIndex = 0
                ' Builds one option line per fee set plus an ALL fees line. Lines are added in
                ' loop order, so a line's list position is iiIndex - 1: D-E is 0, X-Y is 3 and ALL
                ' fees is 4. A blank header yields a caution line instead of a Deferral
                ' description.
                For iiIndex = 1 To 5
                    iiColumnNumber = 0
                    Dim smColumnNames As String = ""
                    Select Case iiIndex
                        Case 1
                            iiColumnNumber = 3
                            smColumnNames = "Columns D-E "
                        Case 2
                            iiColumnNumber = 15
                            smColumnNames = "Columns P-Q "
                        Case 3
                            iiColumnNumber = 19
                            smColumnNames = "Columns T-U "
                        Case 4
                            iiColumnNumber = 23
                            smColumnNames = "Columns X-Y "
                        Case 5
                    End Select
                    If iiIndex = 5 Then
                        smaFormOptionArrays(iiIndex) = "ALL fees.  Create multiple records, one for each fee"
                    Else
                        ' With at least 27 fields guaranteed above, this holds for every set; the
                        ' highest start field, 23, needs UBound above 24.
                        If UBound(smaString, 1) > iiColumnNumber + 1 Then
                            If Trim(smaString(iiColumnNumber)) = "" Then
                                smaFormOptionArrays(iiIndex) = "Caution:  Column " & smColumnNames & " header on Row 1 is a blank value, indicating this set of columns is not in use"
                            Else
                                smaFormOptionArrays(iiIndex) = "Deferral = " & Trim(smaString(iiColumnNumber)) & ":  Net of " & smColumnNames
                            End If
                        End If
                    End If
                    alFormOptionArray.Add(smaFormOptionArrays(iiIndex))
                Next iiIndex

                smMessageString = smFeed & "Please select which set of fee columns to amortize." & smFeed
                smMessageString = smMessageString & "     If both columns in a set contain values, the system will subtract one from the other and amortize the net result as either income or expense." & smFeed
                smMessageString = smMessageString & smFeed
                smMessageString = smMessageString & "Fee column headings on row 1 in the worksheet can be changed to descriptions more meaningful to your operation, bearing in mind the first column in a set will be considered income and the second column expense.  When importing multiple worksheets at the same time, column headings from the first worksheet will be selected." & smFeed
                smMessageString = smMessageString & smFeed
                smMessageString = smMessageString & "Column D, P, T and X headings become each fee description." & smFeed
                smMessageString = smMessageString & smFeed
                smMessageString = smMessageString & "ALL fees:  The system will create multiple records, one for each net fee amount.  Doing so allows all fees to be included in monthly accounting and reporting at the same time." & smFeed
                smMessageString = smMessageString & smFeed
                smMessageString = smMessageString & cmChar
                smMessageString = smMessageString & "Fee columns" & cmChar
                smMessageString = smMessageString & "1000"
                If alFormOptionArray.Count > 0 Then
                    ' A return of "C" forces selection "0" and raises bmCancelPBar, so cancelling
                    ' still leaves the D-E set chosen. Otherwise the chosen position is read back
                    ' from smHelpDescription, converted to Integer and used to fetch that option's
                    ' text. Position 4 (ALL fees) turns on creation of one record per fee.
                    If ModForm.qfunOptionBox(Me, smMessageString, "Amortize which fees", "C", "C", "", True) = "C" Then
                        smHelpDescription = "0"
                        bmCancelPBar = True
                    End If
                    imVALREREL10ImportMultipleFeesColumnNumber = smHelpDescription
                    smVALREREL10ImportMultipleFeesTheirColumnHeaders = alFormOptionArray(imVALREREL10ImportMultipleFeesColumnNumber)
                    If imVALREREL10ImportMultipleFeesColumnNumber = 4 Then
                        bmVALREREL10CreateMultipleRecordsForMultipleFees = True
                    End If
                End If
            Catch e As System.Exception
            Finally
                ' Finally runs on every exit, including the early Exit Sub and swallowed errors,
                ' so the shared option list and smHelpDescription never carry this dialog's values
                ' into the next one.
                alFormOptionArray = New System.Collections.ArrayList
                smHelpDescription = ""
            End Try
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Report options read by psubF8ThreadSub; the flags pick which filters, report layout and
    ''' follow-on journal steps run.
    ''' </summary>
    Private bIncludeTheJournal As Boolean
    Private bNewRecordsReport As Boolean
    Private bZeroBalanceReport As Boolean
    Private bTakeAllThisMonth As Boolean
    Private bInterestAccrualReport As Boolean
    ''' <summary>
    ''' sAccrualJVisFor is appended to field 13 of each interest accrual record. sExtraReportTitle
    ''' is passed to the report and gains a suffix on choice 13.
    ''' </summary>
    Private sAccrualJVisFor As String
    Private sExtraReportTitle As String
    Private bParAmortizationReport As Boolean
    ''' <summary>
    ''' For par amortization and interest accrual runs, this through date goes into amCF(1) and
    ''' sWasDate into amCF(2), the date the bond payment stream is computed from.
    ''' </summary>
    Private sParAmortizeThruDate As String
    Private bIncludeDetail As Boolean
    Private sWasDate As String
    ''' <summary>
    ''' Drives the new-records filter and the month-end date used for the posting file.
    ''' </summary>
    Private sCalcDate As String

    ''' <summary>
    ''' Wraps psubF8ThreadSub with progress bar begin and end calls, clearing imError and the cancel
    ''' flag first. An exception is reported through qsubThreadExError and leaves bmCancelPBar set,
    ''' and the end call is not made on that path.
    ''' </summary>
    Private Sub psubF8ThreadForJV()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubF8ThreadSub()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
            Exit Sub
        Finally
        End Try
        imError = 0
    End Sub

    ''' <summary>
    ''' Stages run in order: reshape records, filter, show the report, optional allocation, journal
    ''' voucher, posting file. Each later stage runs only while bmCancelPBar is False. A cancel, an
    ''' empty report, an error or a cleared bIncludeTheJournal therefore stops everything after it.
    ''' </summary>
    Private Sub psubF8ThreadSub()

        ' The accumulators filled by the allocation and journal steps start empty on every run.
        almJVLineAmounts = New System.Collections.ArrayList
        almJVArray = New System.Collections.ArrayList
        almMethods = New System.Collections.ArrayList
        almCostCenters = New System.Collections.ArrayList
        imError = 0
        salPage = New System.Collections.ArrayList
        bmCancelPBar = False

        Me.Cursor = Cursors.WaitCursor

        Dim saSystemFile As String = saFName(4)
        Dim saSystemDefaultGLFile As String = saFName(5)
        Dim saEditPMethodsFile As String = saFName(19)
        ' psubModCustomerPPQ runs with smAPPU set to "PPQ" and imMaxFields at 30. Both globals are
        ' restored straight after, so the rest of the form keeps its own settings.
        Dim smHoldAPPU As String = smAPPU
        Dim iiHoldMaxFields As Integer = imMaxFields
        imMaxFields = 30
        smAPPU = "PPQ"
        psubModCustomerPPQ()
        smAPPU = smHoldAPPU
        imMaxFields = iiHoldMaxFields

        qsubPBar(-1, almRecords.Count, "Building report records ....")

        'needed by MVP Loader input!
        If bmVALREREL501Retro Then
            ' Puts back the three file names captured before psubModCustomerPPQ, undoing any
            ' change that call made to them.
            saFName(4) = saSystemFile
            saFName(5) = saSystemDefaultGLFile
            saFName(19) = saEditPMethodsFile
        End If

        Dim siex As Integer = 0
        Dim alNewArray As New System.Collections.ArrayList

        If bParAmortizationReport Or bInterestAccrualReport Then
            amCF(2) = sWasDate
            amCF(1) = sParAmortizeThruDate
        End If

        For siex = 0 To almRecords.Count - 1
            ' Progress and cancel are checked only on every 25th record: siex 24 reports 25. A
            ' cancel leaves the loop early, and the stages below are skipped.
            If (siex + 1) Mod 25 = 0 Then
                qsubPBar(siex + 1, 0, " ")
                If bmCancelPBar = True Then
                    Exit For
                End If
            End If
            ' modUnpack loads the packed record into samRecord; each modPack call below turns the
            ' current samRecord back into one output record.
            modUnpack(almRecords(siex))

            If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
                samRecord(30) = modfunRemoveDiamondsFromID(samRecord(30), False)
            End If

            If bParAmortizationReport = False Then
                Select Case smUSCchoice
                    Case "13", "40"
                        If bInterestAccrualReport Then
                            ' For interest accrual, field 13 holds smdot-separated parts. Part 0
                            ' is swapped into the contract field while the payment stream is
                            ' computed, and parts 1 and 2 become fields 9 and 10.
                            Dim smaFix As String() = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                            Dim smSaveContract As String = samRecord(3)
                            samRecord(3) = smaFix(0)
                            Dim smPack As String = modPack()
                            ' Sums column 2 of the last N stream rows, where N is
                            ' iSecondPeriodMonths with a minimum of 1. For example, N = 3 on a
                            ' 10-row stream adds rows 7, 8 and 9. Indexes below 0 are skipped when
                            ' the stream is shorter than N.
                            Dim iNumberOfMonthsForComputedAmortization As Integer = iSecondPeriodMonths
                            If iNumberOfMonthsForComputedAmortization < 2 Then iNumberOfMonthsForComputedAmortization = 1
                            Dim curSumForAccrualAmortization As Decimal = 0
                            Dim alTemp As System.Collections.ArrayList = modfunFASBBondPaymentStream(False, amCF(2), "")
                            Dim smaString() As String = Nothing
                            For ii = alTemp.Count - iNumberOfMonthsForComputedAmortization To alTemp.Count - 1
                                If ii >= 0 Then
                                    smaString = Split(alTemp(ii), cmChar, -1, CompareMethod.Text)
                                    curSumForAccrualAmortization += CDec(smaString(2))
                                End If
                            Next ii
                            ' Restores samRecord as packed before the stream call, then appends
                            ' three values to field 13: the formatted sum, field 10 of the last
                            ' row read and sAccrualJVisFor.
                            modUnpack(smPack)
                            samRecord(13) &= smdot & Format(curSumForAccrualAmortization, "#,##0.00") & smdot & smaString(10) & smdot & sAccrualJVisFor
                            samRecord(9) = smaFix(1)
                            samRecord(10) = smaFix(2)
                            samRecord(3) = smSaveContract
                        End If
                        ' Choices 13 and 40 take report fields from 2, 29 and 22; other choices
                        ' take them from 19 and 27 and leave field 12 blank.
                        samRecord(14) = samRecord(2)
                        samRecord(17) = samRecord(29)
                        samRecord(12) = samRecord(22)
                    Case Else
                        samRecord(14) = samRecord(19)
                        samRecord(17) = samRecord(27)
                        samRecord(12) = ""
                End Select

                ' Field 8 is copied into field 4 before it is cleared, so this order must stay.
                samRecord(4) = samRecord(8)
                samRecord(8) = ""
                samRecord(11) = samRecord(6)
                samRecord(15) = samRecord(1)

                ' When fees are principal, fields 9 and 10 carry two backslash-separated parts.
                ' Part 0 builds a principal record, added here. Part 1 builds a fee record marked
                ' "E" in field 11, added after the If. Field 24 takes the second part of field 22,
                ' or "0.00" when there is none, so each source record yields two output records.
                If bmFASBLoanFeesAreInsteadPrincipal Then
                    Dim smOne() As String = Split(samRecord(9), "\", -1, CompareMethod.Text)
                    Dim smTwo() As String = Split(samRecord(10), "\", -1, CompareMethod.Text)
                    samRecord(9) = smOne(0)
                    samRecord(10) = smTwo(0)
                    alNewArray.Add(modPack())
                    'two records.  One is for principal, other is for fees....
                    samRecord(11) = "E"
                    samRecord(9) = smOne(1)
                    samRecord(10) = smTwo(1)
                    Dim smaString() As String = Split(samRecord(22), "\", -1, CompareMethod.Text)
                    If UBound(smaString, 1) > 0 Then
                        samRecord(24) = smaString(1)
                    Else
                        samRecord(24) = "0.00"
                    End If
                End If 'bmFASBLoanFeesAreInsteadPrincipal

            Else
                ' Par amortization sets zero amounts and takes fields 9 and 10 from parts 3 and 4
                ' of field 13. It then recalculates the record through qsubCalcOneRecord with the
                ' record's 1-based position before packing.
                samRecord(6) = 3
                samRecord(12) = samRecord(22)
                samRecord(4) = samRecord(2)
                samRecord(17) = samRecord(29)
                samRecord(5) = "0.00"
                samRecord(15) = samRecord(1)
                samRecord(18) = ""
                samRecord(19) = "0.00"
                samRecord(20) = "0"
                samRecord(8) = ""
                Dim smaString() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                samRecord(9) = smaString(3)
                samRecord(10) = smaString(4)
                qsubCalcOneRecord(siex + 1)
                qsubUpdateSamRecord()
            End If

            alNewArray.Add(modPack())
        Next siex
        qsubPBar(almRecords.Count + 1, 0, " ")

        ' Filters apply in this order, each taking the previous result: new records (checked
        ' against sCalcDate), zero balance, then take all this month.
        If bmCancelPBar = False Then
            If bNewRecordsReport Then
                alNewArray = pfunModReportNewRecordsOnly(alNewArray, sCalcDate)
            End If
            If bZeroBalanceReport Then
                alNewArray = pfunModReportZeroBalanceRecordsOnly(alNewArray)
            End If
            If bTakeAllThisMonth Then
                alNewArray = pfunModReportTakeAllThisMonth(alNewArray)
            End If
            imRVWidthReportNumber = 2
            Try
                bmAllowPBarToCancel = True
                ' An empty result shows a message and sets the cancel flag, so neither the report
                ' nor the journal steps run.
                If alNewArray.Count = 0 Then
                    psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    psubmodLVUpdatePbar(3, "", 11, 0)
                    Dim smMessage As String = ""
                    smMessage = "No records meet the requirements." & smFeed
                    qsubOK(smMessage, "Nothing to report")
                    bmCancelPBar = True

                Else
                    ' The report kind picks the sort keys and layout name passed to
                    ' modReportingSortWork, and the view width number: 3 for par amortization, 4
                    ' for interest accrual, 2 otherwise.
                    If bInterestAccrualReport Or bParAmortizationReport Then
                        If bParAmortizationReport Then
                            modReportingSortWork(alNewArray, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            imRVWidthReportNumber = 3
                        Else
                            modReportingSortWork(alNewArray, "3,9,10", "9,10", "USCBONDACCRUAL", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            imRVWidthReportNumber = 4
                        End If
                    Else 'ends bInterestAccrualReport = True
                        Select Case smUSCchoice
                            Case "13" 'fasbtb
                                ' On choice 13, RB6 clears bFASBDiscountIsIncome unless issue
                                ' costs are being done. The title also gains a suffix naming the
                                ' column set reported.
                                If RB6.Checked = True Then
                                    If bDoingIssueCosts = False Then
                                        bFASBDiscountIsIncome = False
                                    End If
                                End If
                                If bDoingIssueCosts Then
                                    sExtraReportTitle &= "  Column O, Costs"
                                Else
                                    sExtraReportTitle &= "  Premiums and Discounts"
                                End If
                        End Select
                        smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,N,R,R,A"
                        modReportingSortWork(alNewArray, "3,9,10,11", "9,10,11", "USCFASBTB", bIncludeDetail,
                       ListView1.Columns(3).Text, sExtraReportTitle)
                    End If

                End If

            Catch ex As System.Exception
                Dim smSaveMessagestring As String = ex.ToString & smFeed
                qsubInternalError("An error occurred while building the report." & smFeed, smSaveMessagestring)
                bmCancelPBar = True
            End Try
        End If
        bmAllowPBarToCancel = False

        ' The built records are released once handed to the report; later steps read almJVArray,
        ' not this list.
        alNewArray = New System.Collections.ArrayList

        If bmCancelPBar = False Then
            ' The report view opens in landscape to screen rather than printer; both globals and
            ' the width number are restored straight after.
            Dim bFormPrinterHold As Boolean = bmReportPrinter
            Dim bSaveLandscape As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            qfunOpenAForm(FPBarForm, "REPORTVIEW")
            imRVWidthReportNumber = 1
            bmReportPrinter = bFormPrinterHold
            bmLandscape = bSaveLandscape
        End If
        modReportingClear()

        ' Without the journal option, the cancel flag is set here, ending the run after the
        ' report: allocation, voucher and posting file are all skipped.
        If bIncludeTheJournal = False Then
            bmCancelPBar = True
        End If

        ' Allocation runs only when enabled and not for a new-records report. Methods and cost
        ' centers, emptied at the top of this sub, are loaded only while their lists are still
        ' empty. A load error in imError skips the rest.
        If (bmCancelPBar = False) And (bmAllocate = True) Then
            If bNewRecordsReport = False Then
                If almMethods.Count = 0 Then modAllocateReadMasterMethods()
                If (imError = 0) And (almCostCenters.Count = 0) Then modAllocateReadCostCenters()
                If imError = 0 Then
                    bmDidAnyAllocationsOccur = False
                    smJVLineDebits = "" 'used in accumulating each JV line.amount
                    ' salPage receives three title lines, matching imTitleLines = 3.
                    salPage.Add(samCompanies(0, 4))
                    salPage.Add("As of: " & System.DateTime.Now)
                    salPage.Add("In, Out = counters for system purposes only.")
                    imTitleLines = 3 'valrerel15 starting point for jv allocation = fifth line
                    almJVArray = modfunAllocateAllocate(almJVArray, False, True)  'False = Journal Voucher is not being created...emerging use of system.
                    ' The allocation view opens only when an allocation occurred and columns were
                    ' set up, using width number 9; salPage is emptied afterwards.
                    If bmDidAnyAllocationsOccur Then
                        salPage.Add(" ")
                        Dim bAllocPrinterHold As Boolean = bmReportPrinter
                        bmReportPrinter = False
                        salPage.Add(" ")
                        If MLVColumns.Count > 0 Then
                            imRVWidthReportNumber = 9
                            qfunOpenAForm(FPBarForm, "REPORTVIEW")
                            imRVWidthReportNumber = 1
                        End If
                        bmReportPrinter = bAllocPrinterHold
                        salPage = New System.Collections.ArrayList
                    End If
                End If  'check for imError=0
            End If  'bNewRecordsReport
        End If 'check if allocate = true
        ' Allocation errors are dropped here so they do not block the journal voucher.
        imError = 0

        If bmCancelPBar = False Then
            modJVCreateALittleJournalVoucher(sExtraReportTitle)
            ' bmCancelPBar is checked again after the voucher is created, and the voucher view
            ' opens only while it is still False.
            If bmCancelPBar = False Then
                smReportViewBigTitle = "Monthly Report Stream: Journal Voucher"
                Call qfunOpenAForm(Me, "REPORTVIEW")
                imRVWidthReportNumber = 1
            End If

        End If

        smReportViewBigTitle = ""
        modsubUSCsetSamRecord(smUSCchoice)

        ' A par amortization run is one-shot. amCF(2) is set to the through date now held in
        ' amCF(1), and the flag is cleared so the next run uses normal reporting.
        If bParAmortizationReport Then
            amCF(2) = amCF(1)
            bParAmortizationReport = False
        End If

        ' Report view state shared with other reports is cleared.
        salPage = New System.Collections.ArrayList
        alMLVColumnNames = New System.Collections.ArrayList
        MLVColumns = New System.Collections.ArrayList
        MLV = New System.Collections.ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""

        If bmCancelPBar = False Then
            ' For the posting file, amCF(1) temporarily becomes the last day of sCalcDate's month.
            ' Characters 3-4 are replaced with the month's length, so a calc date in a 30-day
            ' month gets day 30. amCF(1) is restored at the end.
            Dim sSaveDate As String = amCF(1)
            Dim dTempdate As Date = modGetDate(sCalcDate, True)
            amCF(1) = sCalcDate.Substring(0, 3) & Format(System.DateTime.DaysInMonth(dTempdate.Year, dTempdate.Month), "00") & sCalcDate.Substring(5)
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
            If (bmCancelPBar = False) Then
                If salPage.Count > 0 Then
                    ' The posting lines are saved to the path in samCompanies(0, 17). They are
                    ' then copied to the clipboard with smFeed removed from each line and shown in
                    ' the clipboard viewer.
                    modDatasubSaveAnyFile(samCompanies(0, 17), "Posting file", salPage, False)
                    Dim alTemp As New System.Collections.ArrayList
                    For siex = 0 To salPage.Count - 1
                        alTemp.Add(CStr(salPage(siex)).Replace(smFeed, ""))
                    Next
                    qsubCopyToClipboard(alTemp, True, samCompanies(0, 17))
                    smReportViewBigTitle = "General Ledger Postings"
                    qsubViewClipboard()
                    smReportViewBigTitle = ""
                    Me.Refresh()
                End If
            End If
            amCF(1) = sSaveDate
        End If
    End Sub

    ''' <summary>
    ''' Opens SetupEditPMethods modally, only when the F9 label is visible, and restores the saved
    ''' form state afterwards.
    ''' </summary>
    Private Sub psubF9LoadSetupEditPMethods()
        If LabelF9.Visible = False Then Exit Sub

        Dim bSaveChanged As Boolean = bmChanged
        Dim iiSaveCurrent As Integer = imCurrent
        Dim iiSaveWhat As Integer = imWhat
        Dim alSaveGraph As New System.Collections.ArrayList
        ' alGraph is copied aside and emptied during the dialog, then rebuilt from the copy
        ' afterwards; an empty copy just leaves a fresh empty list.
        If alGraph.Count > 0 Then
            alSaveGraph.AddRange(alGraph)
            alGraph = New System.Collections.ArrayList
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        qsubLock("T")

        ' imError after the "T" lock decides whether the dialog opens. Only that branch unlocks in
        ' its Finally; otherwise imError is simply reset.
        If imError = 0 Then
            Dim f As System.Windows.Forms.Form = New SetupEditPMethods
            bmWasSetupEditCalledFromFieldsScreen = True
            Try
                Call f.ShowDialog(Me) 'called from custom2 to edit methods...
            Catch ex As Exception
                Dim smMessagestring As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubInternalError("An error occurred trying to open (or while operating within) module: " & f.Name & smFeed, smMessagestring)
            Finally
                f.Dispose()
                Try
                    qsubUnLock("T")
                Catch ex As Exception
                End Try
            End Try
        Else
            imError = 0
        End If
        bmWasSetupEditCalledFromFieldsScreen = False 'global
        Me.Refresh()
        ' Methods and cost centers may have been edited, so both lists are emptied;
        ' psubF8ThreadSub reloads them when it finds them empty.
        almMethods = New System.Collections.ArrayList
        almCostCenters = New System.Collections.ArrayList 'these data may have changed too

        If alSaveGraph.Count > 0 Then
            alGraph = New System.Collections.ArrayList
            alGraph.AddRange(alSaveGraph)
        Else
            alGraph = New System.Collections.ArrayList
        End If
        bmChanged = bSaveChanged
        imCurrent = iiSaveCurrent
        imWhat = iiSaveWhat
        imRVWidthReportNumber = 1
        ' Font sizes are reapplied to ListView1 only, before the cursor is restored.
        alModColorChangeFontsForTheseForms = New System.Collections.ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub
End Class
