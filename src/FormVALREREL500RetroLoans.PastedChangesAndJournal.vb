' Holds the paste-checking, list-filling and journal-report steps of the retro loans form, where
' each long task runs as a thread body between qsubPBarBeginoThread and qsubPBarEndoThread and
' reports exceptions through qsubThreadExError. Pasted rows in alPastedArray are screened for a
' CHANGES block. Each change row is applied to the bond array through
' modfunFASBChangesIntoBondArray, and also through modfunFASBChangesIntoBondArrayRates when it
' carries a rate. Accepted rows are replaced by blank rows, while rejected ones are dropped and
' described in alBondCHANGESerrorList. The F8 path asks which report to run, sets the private
' report flags, starts psubF8ThreadForJV, and afterwards resets the shared report, date and cursor
' state.
Partial Public Class FormVALREREL500RetroLoans
    Inherits MasterForm


    Private bIssueCostsAreGreaterThanZero As Boolean
    ''' <summary>
    ''' Set as a side effect of pfunGetWorksheetNameAndRowNumber, together with sWorksheetRow, from
    ''' the EFN tag in a row's last field.
    ''' </summary>
    Private sWorksheetName As String
    Private sWorksheetRow As String
    Private bInterestAmoNETreport As Boolean
    Private bDoingRowHeaderReport As Boolean


    ''' <summary>
    ''' These report flags are all reset at the start of psubF8PrintJournal, and then some are
    ''' turned on by the chosen report number.
    ''' </summary>
    Private bCouponStatusReport As Boolean
    Private bInterestAccrualActualReport As Boolean
    Private bInterestAccrualReversal As Boolean
    Private bCashDueReport As Boolean
    Private bOmniProjectionsReport As Boolean
    Private bMarketQuoteReport As Boolean
    Private bIncludeTheJournal As Boolean
    Private bNewRecordsReport As Boolean
    Private bFinalizedReport As Boolean
    Private bTakeAllThisMonth As Boolean
    Private bInterestAccrualReport As Boolean
    Private sAccrualJVisFor As String
    Private sExtraReportTitle As String
    Private bParAmortizationReport As Boolean
    Private sParAmortizeThruDate As String
    Private bIncludeDetail As Boolean

    ''' <summary>
    ''' Copied back into amCF(1) and amCF(2) after an interest accrual or par amortization report.
    ''' </summary>
    Private sCalcDate As String

    ''' <summary>
    ''' Passed with ListView1 to the horizontal bar helper once the bond list has been filled.
    ''' </summary>
    Friend WithEvents LBar2 As Label


    ''' <summary>
    ''' Thread body that rewrites alPastedArray. A CHANGES header turns on change mode, and each
    ''' change row is applied to the bond array. Rows that are applied, or that carry the header,
    ''' become blank rows of eight empty fields. Rejected change rows are dropped and described in
    ''' alBondCHANGESerrorList. END or STOP ends the scan.
    ''' </summary>
    Private Sub psubThreadForChanges()
        Dim I As Integer
        ' One past the last row. It is sent to the progress bar when the scan finishes.
        Dim iFirstError As Integer = alPastedArray.Count + 1
        'The user has cut or pasted CHANGES. Check date and format.
        Dim alArrayList As New ArrayList
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            qsubPBar(-1, alPastedArray.Count, "Checking " & alPastedArray.Count & " rows for CHANGES ....")
            Dim sChangesKey As String = ""
            ' Seven separators make one empty row of eight fields, used in place of every consumed
            ' CHANGES row.
            For I = 0 To 6
                sChangesKey = sChangesKey & cmChar
            Next I
            Dim bDoingChanges As Boolean = False
            For I = 0 To alPastedArray.Count - 1
                ' The progress bar is updated, and cancellation is checked, only on every 25th
                ' row. For example, a cancel pressed at row 30 takes effect at row 50.
                If (I + 1) Mod 25 = 0 Then
                    qsubPBar(I + 1, 0, " ")
                    If bmCancelPBar Then Exit For
                End If
                Dim saRow() As String = Split(alPastedArray(I), cmChar)
                ' END or STOP is copied and the scan stops. Later rows never reach alArrayList, so
                ' they vanish when alArrayList replaces alPastedArray.
                If (UCase(Trim(saRow(0))) = "END") Then
                    bDoingChanges = False
                    alArrayList.Add(alPastedArray(I))
                    Exit For
                ElseIf (UCase(Trim(saRow(0))) = "STOP") Then
                    bDoingChanges = False
                    alArrayList.Add(alPastedArray(I))
                    Exit For
                Else
                    Dim iLoop As Integer
                    ' A one-pass loop, so that Exit For leaves this chain of tests without leaving
                    ' the outer row loop.
                    For iLoop = 1 To 1
                        If (UCase(Trim(saRow(0))) = "CHANGES") Then 'This starts the CHANGES process
                            bDoingChanges = True
                            alArrayList.Add(sChangesKey)
                            Exit For
                        ElseIf UBound(saRow) > 4 AndAlso Trim(saRow(5)) <> "" Then
                            bDoingChanges = False
                            alArrayList.Add(alPastedArray(I))
                            Exit For
                        ElseIf (bDoingChanges And UBound(saRow) > 1) Then
                            Dim sRow As String = "Row " & I + 1
                            If Trim(saRow(0)) <> "" Then
                                Dim saNewChanges As New ArrayList
                                ' Column C (index 2) is the change date and column D (index 3) is
                                ' the rate change date. imError is cleared after each test so that
                                ' a bad date does not carry into later steps.
                                Dim sDate As String = ModDataTestImportDate(saRow(2))
                                imError = 0
                                Dim sRateChangeDate As String = sDate
                                If UBound(saRow) > 2 Then
                                    sRateChangeDate = ModDataTestImportDate(saRow(3))
                                    imError = 0
                                End If
                                ' samRecord(30) gets the key from column A. Dates 3 and 22 take
                                ' column C, or column D if C is blank. With both blank, they keep
                                ' whatever they held.
                                samRecord(30) = Trim(saRow(0))
                                If Trim(saRow(2)) <> "" Then
                                    samRecord(3) = sDate
                                    samRecord(22) = sDate
                                ElseIf UBound(saRow) > 2 AndAlso Trim(saRow(3)) <> "" Then
                                    samRecord(3) = sRateChangeDate
                                    samRecord(22) = sRateChangeDate
                                End If
                                ' saNewChanges becomes a three-row block: a blank row, this row
                                ' with "#" in column A, and another blank row. Columns A to C are
                                ' blanked after the join. The last field, which holds any EFN tag
                                ' for the worksheet lookup, survives when the row has more than
                                ' three fields.
                                saRow(0) = ""
                                saNewChanges.Add(sChangesKey)
                                saRow(0) = "#"
                                saNewChanges.Add(Join(saRow, cmChar))
                                saRow(0) = ""
                                saRow(1) = ""
                                saRow(2) = ""
                                saNewChanges.Add(sChangesKey)

                                Dim bChangeItWorthSaving As Boolean = True
                                ' Any non-empty message rejects the row. With more than one Excel
                                ' file loaded, the error is labelled with the worksheet and row
                                ' from the EFN tag. Otherwise it is labelled with the pasted row
                                ' number.
                                Dim sSubMessage As String = modfunFASBChangesIntoBondArray("P", 0, saNewChanges)
                                If sSubMessage <> "" Then
                                    If alExcelFileNamesAndSheets.Count > 1 Then
                                        Dim sWorksheet As String = pfunGetWorksheetNameAndRowNumber(Join(saRow, cmChar))
                                        If sWorksheet <> "" Then
                                            alBondCHANGESerrorList.Add(sWorksheet & smFeed & "CHANGES " & Trim(sSubMessage.Replace("#", "")))
                                        End If
                                    Else
                                        alBondCHANGESerrorList.Add("CHANGES " & sRow & Trim(sSubMessage.Replace("#", "")))
                                    End If
                                    bChangeItWorthSaving = False
                                End If
                                ' A new rate in column E is applied with the "R" call. If column D
                                ' is filled, dates 3 and 22 are switched to the rate change date
                                ' first.
                                If UBound(saRow) > 3 Then
                                    If Trim(saRow(4)) <> "" Then
                                        If Trim(saRow(3)) <> "" Then
                                            samRecord(3) = sRateChangeDate
                                            samRecord(22) = sRateChangeDate
                                        End If
                                        sSubMessage = modfunFASBChangesIntoBondArrayRates("R", 0, saNewChanges)
                                        If sSubMessage <> "" Then
                                            If alExcelFileNamesAndSheets.Count > 1 Then
                                                Dim sWorksheet As String = pfunGetWorksheetNameAndRowNumber(Join(saRow, cmChar))
                                                If sWorksheet <> "" Then
                                                    alBondCHANGESerrorList.Add(sWorksheet & smFeed & "CHANGES " & Trim(sSubMessage.Replace("#", "")))
                                                End If
                                            Else
                                                alBondCHANGESerrorList.Add("CHANGES " & sRow & Trim(sSubMessage.Replace("#", "")))
                                            End If
                                            bChangeItWorthSaving = False
                                        End If
                                    ElseIf Trim(saRow(3)) <> "" And Trim(saRow(4)) = "" Then
                                        sSubMessage = "Column D has a Rate Change Date but column E does not have a new Rate" & smFeed
                                        If alExcelFileNamesAndSheets.Count > 1 Then
                                            Dim sWorksheet As String = pfunGetWorksheetNameAndRowNumber(Join(saRow, cmChar))
                                            If sWorksheet <> "" Then
                                                alBondCHANGESerrorList.Add(sWorksheet & smFeed & "CHANGES: " & sSubMessage)
                                            End If
                                        Else
                                            alBondCHANGESerrorList.Add("CHANGES " & sRow & ": " & sSubMessage)
                                        End If
                                        bChangeItWorthSaving = False
                                    End If
                                End If
                                ' Only an accepted row leaves a blank row in the output. A
                                ' rejected one leaves nothing.
                                If bChangeItWorthSaving Then
                                    alArrayList.Add(sChangesKey)
                                End If
                            End If
                        Else
                            alArrayList.Add(alPastedArray(I))
                        End If
                    Next iLoop
                End If
            Next I
            ' alPastedArray is replaced only when the scan was not cancelled and collected at
            ' least one row. On cancel it stays as pasted, and the error list is emptied below.
            If bmCancelPBar = False Then
                If alArrayList.Count > 0 Then
                    alPastedArray = New ArrayList
                    alPastedArray.AddRange(alArrayList)
                End If
            End If
            qsubPBar(iFirstError, 0, " ")
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        imError = 0
        If bmCancelPBar Then
            alBondCHANGESerrorList = New ArrayList
            Return
        End If

    End Sub
    ''' <summary>
    ''' Reads an "EFN/fileIndex/row" tag from the last field of a cmChar-separated row. Example:
    ''' "EFN/2/17" looks up entry 2 of alExcelFileNamesAndSheets, takes that entry's second field as
    ''' the sheet name, and returns it with row 17. It returns "" when there are fewer than three
    ''' fields, when there is no EFN tag, or on any exception.
    ''' </summary>
    Private Function pfunGetWorksheetNameAndRowNumber(sRow As String) As String
        Dim rtn As String = ""
        Try
            Dim saList() As String = Split(sRow, cmChar)
            Dim iPos As Integer = UBound(saList)
            If iPos > 1 Then
                Dim saEFNrowSheet() As String = Split(saList(iPos), "/")
                If saEFNrowSheet(0) = "EFN" Then
                    iPos = CInt(saEFNrowSheet(1))
                    Dim iRow As Integer = CInt(saEFNrowSheet(2))
                    sWorksheetRow = saEFNrowSheet(2)
                    saEFNrowSheet = Split(alExcelFileNamesAndSheets(iPos), cmChar)
                    sWorksheetName = saEFNrowSheet(1)
                    rtn = "Worksheet Name: " & sWorksheetName & "    Row: " & sWorksheetRow
                End If
            End If

        Catch ex As Exception
            rtn = ""
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Thread body that fills the bond list view. Then, through ModInvokeDelegates, it asks the
    ''' form to set the list's horizontal bar after the progress bar has ended.
    ''' </summary>
    Private Sub psubF6ThreadForBonds()

        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubFillListViewForBonds()
            qsubPBarEndoThread()
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub() ModListView.psubListViewSetHorizontalBar(ListView1, LBar2))
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        imError = 0
    End Sub
    ''' <summary>
    ''' The report view key and record lists are cleared both before the report run and after it, so
    ''' nothing carries over between runs.
    ''' </summary>
    Private Sub psubF8PrintJournal()
        ModFASB.alVALREREL72ReportViewBondKeys = New ArrayList
        ModFASB.alVALREREL72ReportViewBondSamRecords = New ArrayList
        Dim bDoingOmniReport As Boolean = False
        bInterestAmoNETreport = False
        bMarketQuoteReport = False
        bDoingRowHeaderReport = False
        bIncludeDetail = True
        bIncludeTheJournal = True
        bNewRecordsReport = False
        bFinalizedReport = False
        bTakeAllThisMonth = False
        bInterestAccrualReport = False
        bCouponStatusReport = False
        bInterestAccrualActualReport = False
        bInterestAccrualReversal = False
        bCashDueReport = False
        bOmniProjectionsReport = False
        sAccrualJVisFor = ""
        sExtraReportTitle = ""
        bParAmortizationReport = False
        ' Only a reminder: a period of several months is still allowed here unless an omni report
        ' is chosen below.
        If iSecondPeriodMonths > 1 AndAlso ModDocVALREREL.bmVALREREL53IsActive = False Then
            qsubOK("Reminder ..." & smFeed & "Calculation month is a period spanning " & iSecondPeriodMonths & " months." & smFeed & _
                   "Balances are ""as of"" ending month." & smFeed, "Multiple months")
        End If

        Dim sPrompt As String = ""
        Dim sAns As String = ""

        Dim iSequence As Integer = -1
        ' Builds the report menu, and the option count is taken right after. An answer of "C"
        ' means cancel. Otherwise the chosen menu index is read back from smHelpDescription.
        sPrompt = ModReporting.pfunModReportSetBondReportQuestionsVALREREL72(bDoingIssueCosts)

        Dim iReportCount As Integer = alFormOptionArray.Count
        sAns = ModForm.qfunOptionBox(Me, sPrompt, "Report Selection", "C", "C", "", True)
        Refresh()
        If sAns <> "C" Then
            iSequence = CInt(smHelpDescription)
        End If
        smReportViewBigTitle = ""
        ' Menu index 0 runs the plain record listing through the F2 handler, called with new
        ' sender and argument objects.
        If iSequence = 0 Then
            smHelpDescription = ""
            alFormOptionArray = New ArrayList
            Dim y As New EventArgs, x As New Button
            smReportViewBigTitle = "Record listing"
            btnf2_Click(x, y)
        Else
            If sAns <> "C" Then
                'Every report starts with "Transaction journal ", hence, the + 1 below. 
                iSequence += 1
                ModCustomer.imReportNumber = iSequence
                Dim sUSCchoice As String = smUSCchoice
                Select Case sUSCchoice
                    Case "500"
                    Case Else
                        ' Outside VALREREL 500, the last menu entry always maps to report 12, whatever
                        ' its position.
                        If iSequence = iReportCount Then
                            iSequence = 12
                            ModCustomer.imReportNumber = iSequence
                        End If
                End Select
                ' Without the business version, report 8 is run as report 10.
                If ModCustomer.imReportNumber = 8 AndAlso ModFASB.bmVALREREL72BusinessVersion = False Then
                    ModCustomer.imReportNumber = 10
                End If
                bIncludeDetail = True
                smReportViewBigTitle = ModReporting.pfunModReportingVALREREL72ReportTitles(ModCustomer.imReportNumber).Replace(smFeed, "")
                sExtraReportTitle = smReportViewBigTitle
                Try
                    ' Each case turns on the flags for its report. bDoingOmniReport marks reports
                    ' that must cover exactly one month.
                    bIncludeTheJournal = False
                    Select Case ModCustomer.imReportNumber
                        Case 2 'JOURNAL  ONLY
                            sExtraReportTitle = ""
                            bDoingOmniReport = False
                            ' For the journal, only the business version also counts as an omni
                            ' report and sets bmMoreReportsAreComing.
                            If ModFASB.bmVALREREL72BusinessVersion Then
                                bmMoreReportsAreComing = True
                                bDoingOmniReport = True
                            End If
                        Case 3 'NEW  RECORDS   ONLY
                            bNewRecordsReport = True
                            bIncludeTheJournal = False
                            bInterestAmoNETreport = True
                            bInterestAccrualReport = True
                            bIncludeTheJournal = False
                            bNewRecordsReport = False
                        Case 4 'FINALIZED  ONLY
                            bFinalizedReport = True
                            bIncludeTheJournal = False
                        Case 5 'S-T  INTEREST (Interest - Amortization - NET)
                            bInterestAmoNETreport = True
                            bInterestAccrualReport = True
                            bIncludeTheJournal = False
                        Case 6 'INTEREST ACCRUAL  ONLY
                            bInterestAccrualReport = True
                            bDoingOmniReport = True
                            bCouponStatusReport = True
                        Case 7 'TOTAL INTEREST + CASH  DUE  ONLY
                            bInterestAccrualReport = True
                            bDoingOmniReport = True
                            bCashDueReport = True
                        Case 8 'ACTUAL INTEREST ACCRUAL  ONLY
                            bDoingOmniReport = True
                            bInterestAccrualReport = True
                            bmMoreReportsAreComing = True
                            bInterestAccrualActualReport = True
                            sAccrualJVisFor = "1"
                        Case 9 'INTEREST ACCRUAL  ACTUAL  REVERSAL 
                            bInterestAccrualReport = True
                            bDoingOmniReport = True
                            bInterestAccrualReversal = True
                            bmMoreReportsAreComing = True
                            sAccrualJVisFor = "1"
                        Case 10
                            bMarketQuoteReport = True
                        Case 11
                            bOmniProjectionsReport = True
                        Case 1 'ACTUAL PORTION ONLY
                        Case 12
                    End Select
                Catch ex As Exception
                    iSequence = 0
                End Try
            End If
            smHelpDescription = ""
            alFormOptionArray = New ArrayList
            If bDoingOmniReport Then
                ' An omni report is refused, by forcing sAns to "C", when sParAmortizeThruDate and
                ' amCF(2) fall in different year-months.
                If ModDateYYMM(sParAmortizeThruDate) <> ModDateYYMM(amCF(2)) Then
                    sPrompt = smFeed
                    sPrompt &= "This report does not support multiple months." & smFeed
                    sPrompt &= smFeed
                    sPrompt &= "Please set Calendar to desired Calculation month with Number of Months to Calculate = 1" & smFeed
                    sPrompt &= smFeed
                    qsubOK(sPrompt, "Set reporting period to 1 month")
                    sAns = "C"
                End If
            End If
            If sAns <> "C" Then
                ModFASB.bFASBDiscountIsIncome = True
                'sClientKeyReload stores the currently active client so that after the JV routine runs its course, the subroutine will reload this client if a new one was loaded in the sub. 
                Dim sClientKeyReload As String = samCompanies(0, 4)
                ' The journal work runs in psubF8ThreadForJV. The thread object is stored in
                ' oThread and handed to qsubPBarStartoThread along with the caption.
                oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
                qsubPBarStartoThread(Me, "Journal Voucher")
                Refresh()
                samCompanies(0, 4) = sClientKeyReload
                ModReporting.modReportingClearAll()
            End If

        End If
        ModFASB.alVALREREL72ReportViewBondKeys = New ArrayList
        ModFASB.alVALREREL72ReportViewBondSamRecords = New ArrayList
        ModID.bmOkayToEditAReportRecord = False
        smReportViewBigTitle = ""
        ' Interest accrual and par amortization reports change the calculation dates, so both
        ' amCF(1) and amCF(2) are put back to sCalcDate.
        If bInterestAccrualReport Or bParAmortizationReport Then
            amCF(1) = sCalcDate
            amCF(2) = amCF(1)
            bParAmortizationReport = False
        End If
        ModFASB.bFASBDiscountIsIncome = True
        bInterestAmoNETreport = False
        ' This resets the report-view width number, the list view fonts, the progress flags and
        ' the cursor, whether the report ran or was cancelled.
        ModListView.imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()
        bmCancelPBar = False
        bmMoreReportsAreComing = False
        imError = 0
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Thread body for the journal voucher. On an exception it sets bmCancelPBar and returns early,
    ''' leaving bmCalculatingBondInterestAccrual as it was. Only a normal finish clears that flag.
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
            Return
        End Try
        ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual = False
        imError = 0
    End Sub
End Class
