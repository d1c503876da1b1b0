Partial Public Class FormVALREREL40Omnibus

    ' Report selection of the Reports list (F8).
    Private bNewRecordsReport As Boolean
    Private bMaturityReport As Boolean
    Private sReportFormat As String = "VALREREL40TRIALBALANCE"
    Private bCashFlowReport As Boolean
    Private bIncludeDetail As Boolean = True
    Private bIncludeTheJournal As Boolean = True
    Private sExtraReportTitle As String = ""
    Private iCashFlowMonths As Integer = 12

    ''' <summary>
    ''' Reports - Accounting Reports List (F8). alGraph holds this screen's graph; it is kept aside
    ''' while the report runs and put back.
    ''' </summary>
    Private Sub btnf8_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim alScreenGraph As New ArrayList
        If alGraph.Count > 0 Then
            alScreenGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        psubF8PrintJournal()
        imRVWidthReportNumber = 1
        alGraph = New ArrayList
        If alScreenGraph.Count > 0 Then alGraph.AddRange(alScreenGraph)
        ' Under Mono the list does not get the keyboard back from a closed report by itself.
        ListView1.Focus()
    End Sub

    ''' <summary>
    ''' Asks which report to print (ModReporting's report list for choice 40,
    ''' pfunModReportFASBUSC40Questions: 0 the enlarged schedule, then each report as records and
    ''' subtotals or subtotals only: the monthly stream of trial balance, journal voucher and posting
    ''' file, the recognition breakdown, the interest report, new records, the cash flow projection,
    ''' maturing records, the audit recap), sets the report flags and runs the report stream under
    ''' the progress bar.
    ''' </summary>
    Private Sub psubF8PrintJournal()
        bNewRecordsReport = False
        bMaturityReport = False
        bCashFlowReport = False
        sReportFormat = "VALREREL40TRIALBALANCE"
        bIncludeDetail = True
        bIncludeTheJournal = True
        sExtraReportTitle = ""

        If iSecondPeriodMonths > 1 AndAlso bmVALREREL53IsActive = False Then
            qsubOK("Reminder ..." & smFeed & "Calculation month is a period spanning " & iSecondPeriodMonths & " months." & smFeed & "Balances are ""as of"" ending month." & smFeed, "Multiple months")
        End If

        Dim sAns As String = ModForm.qfunOptionBox(Me, pfunModReportFASBUSC40Questions(), "Report Selection", "C", "C", "", True)
        Refresh()
        Dim iChoice As Integer = -1
        If sAns <> "C" Then iChoice = CInt(smHelpDescription)
        smHelpDescription = ""
        alFormOptionArray = New ArrayList
        smReportViewBigTitle = ""

        If iChoice = 0 Then
            smReportViewBigTitle = "Record listing"
            btnf2_Click(New System.Windows.Forms.Button, New System.EventArgs)
        ElseIf iChoice > 0 Then
            ' Even entries are the subtotals-only version of the report before them.
            If iChoice Mod 2 = 0 Then bIncludeDetail = False
            Dim bGo As Boolean = True
            If iChoice > 2 Then bIncludeTheJournal = False
            Select Case iChoice
                Case 1, 2
                    ' Trial balance, journal voucher and posting file.
                Case 3, 4
                    sReportFormat = "VALREREL40PAYDOWNS"
                    sExtraReportTitle = "Recognition breakdown"
                Case 5, 6
                    ' The interest report's routine (psubVALREREL40InterestStream) is not in this source.
                    qsubOK("The Interest report is not available.", "Report Selection")
                    bGo = False
                Case 7, 8
                    bNewRecordsReport = True
                    sExtraReportTitle = "New records"
                Case 11, 12
                    bMaturityReport = True
                    sExtraReportTitle = "Maturing records"
                Case 13, 14
                    ' The audit recap lists each month calculated, from row 2's Start month to the
                    ' calendar month.
                    sReportFormat = "VALREREL40AUDITORREPORT"
                    iSendToModReportingA = aldays.Count
                    iSendToModReportingB = aldays.Count
                    sSendtoModReportingC = sCalcDate
                    sExtraReportTitle = "Audit recap"
                Case Else
                    bCashFlowReport = True
                    bGo = pfunAskCashFlowMonths()
                    sExtraReportTitle = "Remaining Terms + Cash Flow for " & CStr(iCashFlowMonths) & modfunPlural(iCashFlowMonths, " month", " months")
            End Select
            If bGo Then
                oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
                qsubPBarStartoThread(Me, "Journal Voucher")
            End If
        End If

        smReportViewBigTitle = ""
        imRVWidthReportNumber = 1
        bmCancelPBar = False
        imError = 0
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Asks for the number of months (1 through 120) the cash flow projection covers; an entry out
    ''' of range is refused and asked again. False when cancelled.
    ''' </summary>
    Private Function pfunAskCashFlowMonths() As Boolean
        Dim sInvalid As String = ""
        Do
            If sInvalid <> "" Then qsubSoundError("1")
            smHelpDescription = sInvalid & "Enter the number of months, 1 through 120, to project from the Calendar month." & smFeed & smFeed & cmChar & "value" & smdot & iCashFlowMonths
            Dim bOpened As Boolean = qfunOpenAForm(Me, "GETONEVALUE")
            Me.Refresh()
            If Not (bOpened And modDialogResult = Windows.Forms.DialogResult.OK And smHelpDescription <> smsquare) Then
                smHelpDescription = ""
                Return False
            End If
            sInvalid = ""
            Try
                Dim iMonths As Integer = CInt(Trim(smHelpDescription))
                If iMonths < 1 Or iMonths > 120 Then
                    sInvalid = "Invalid" & smFeed
                Else
                    iCashFlowMonths = iMonths
                End If
            Catch
                sInvalid = "Invalid" & smFeed
            End Try
        Loop While sInvalid <> ""
        smHelpDescription = ""
        Return True
    End Function

    Private Sub psubF8ThreadForJV()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubF8ThreadSub()
            qsubPBarEndoThread()
        Catch exP8 As Exception
            qsubThreadExError(exP8.Message, exP8.ToString)
            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0
    End Sub

    ''' <summary>
    ''' The report stream: each calculated record is laid out for the reports as ModReporting reads
    ''' choice 40 (14 par, 17 book value, 12 maturity, 4 premium/discount, 11 P or D, 15 coupon, 7
    ''' the worksheet row), selected for the chosen report and printed; the trial balance goes on to
    ''' the allocation, the journal voucher and the general ledger posting file.
    ''' </summary>
    Private Sub psubF8ThreadSub()
        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        imError = 0
        salPage = New ArrayList
        bmCancelPBar = False

        ' The customer read needs the "PPQ" application code and 30 fields; both are put back.
        Dim sProgramAppu As String = smAPPU
        Dim iSaveMax As Integer = imMaxFields
        imMaxFields = 30
        smAPPU = "PPQ"
        psubModCustomerPPQ()
        smAPPU = sProgramAppu
        imMaxFields = iSaveMax

        qsubPBar(-1, almRecords.Count, "Building report records ....")
        Dim alNewRecords As New ArrayList
        For i As Integer = 0 To almRecords.Count - 1
            If ((i + 1) Mod 25) = 0 Then
                qsubPBar(i + 1, 0, " ")
                If bmCancelPBar Then Exit For
            End If
            modUnpack(almRecords(i))
            samRecord(7) = samRecord(12)
            samRecord(14) = samRecord(2)
            samRecord(17) = samRecord(29)
            samRecord(12) = samRecord(22)
            samRecord(4) = samRecord(8)
            samRecord(8) = ""
            samRecord(11) = samRecord(6)
            samRecord(15) = samRecord(1)
            alNewRecords.Add(modPack())
        Next
        qsubPBar(almRecords.Count + 1, 0, " ")

        If Not bmCancelPBar Then
            If bNewRecordsReport Then alNewRecords = pfunModReportNewRecordsOnly(alNewRecords, sCalcDate)
            If bMaturityReport Then alNewRecords = pfunModReportMaturingRecordsOnly(alNewRecords, sCalcDate)
            imRVWidthReportNumber = 2
            Try
                bmAllowPBarToCancel = True
                If alNewRecords.Count = 0 Then
                    qsubOK("No records meet the requirements." & smFeed, "Nothing to report")
                    bmCancelPBar = True
                ElseIf bCashFlowReport Then
                    alVALREREL80MerchantRenewalKeys = New ArrayList
                    modReportingSortWork(alNewRecords, "", "", "USCOMNIBUSCASHFLOW", bIncludeDetail, sCalcDate & smdot & CStr(iCashFlowMonths), sExtraReportTitle)
                    alVALREREL80MerchantRenewalKeys = New ArrayList
                Else
                    smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,N,R,R,A"
                    modReportingSortWork(alNewRecords, "3,9,10,11", "9,10,11", sReportFormat, bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                End If
            Catch exr As Exception
                qsubThreadExError(exr.Message, exr.ToString)
                bmCancelPBar = True
            End Try
        End If
        bmAllowPBarToCancel = False
        alNewRecords = New ArrayList

        If Not bmCancelPBar Then
            Dim bPrinter As Boolean = bmReportPrinter
            Dim bLand As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            qfunOpenAForm(FPBarForm, "REPORTVIEW")
            imRVWidthReportNumber = 1
            bmReportPrinter = bPrinter
            bmLandscape = bLand
        End If
        modReportingClear()

        If bIncludeTheJournal = False Then bmCancelPBar = True
        If Not bmCancelPBar AndAlso bmAllocate Then
            If almMethods.Count = 0 Then modAllocateReadMasterMethods()
            If imError = 0 AndAlso almCostCenters.Count = 0 Then modAllocateReadCostCenters()
            If imError = 0 Then
                bmDidAnyAllocationsOccur = False
                smJVLineDebits = ""
                salPage.Add(samCompanies(0, 4))
                salPage.Add("As of: " & DateTime.Now)
                salPage.Add("In, Out = counters for system purposes only.")
                imTitleLines = 3
                almJVArray = modfunAllocateAllocate(almJVArray, False, True)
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
                    salPage = New ArrayList
                End If
            End If
        End If

        imError = 0
        If Not bmCancelPBar Then
            modJVCreateALittleJournalVoucher(sExtraReportTitle)
            If Not bmCancelPBar Then
                smReportViewBigTitle = "Monthly Report Stream: Journal Voucher"
                qfunOpenAForm(Me, "REPORTVIEW")
                imRVWidthReportNumber = 1
            End If
        End If
        smReportViewBigTitle = ""
        ' The screen's own field layout is set again for the records still listed.
        modsubUSCsetSamRecord(smUSCchoice)
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""

        If Not bmCancelPBar Then
            ' amCF(1) is moved to the month end only while the upload file is built, then restored.
            Dim sSaveDateString As String = amCF(1)
            Dim dt As Date = modGetDate(sCalcDate, True)
            amCF(1) = sCalcDate.Substring(0, 3) & Format(DateTime.DaysInMonth(dt.Year, dt.Month), "00") & sCalcDate.Substring(5)
            salPage = modJVCustomUpload.modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
            If bmCancelPBar = False AndAlso salPage.Count > 0 Then
                modDatasubSaveAnyFile(samCompanies(0, 17), "Posting file", salPage, False)
                Dim alc As New ArrayList
                For i As Integer = 0 To salPage.Count - 1
                    alc.Add(CStr(salPage(i)).Replace(smFeed, ""))
                Next
                qsubCopyToClipboard(alc, True, samCompanies(0, 17))
                smReportViewBigTitle = "General Ledger Postings"
                qsubViewClipboard()
                smReportViewBigTitle = ""
            End If
            amCF(1) = sSaveDateString
        End If
        salPage = New ArrayList
    End Sub

End Class
