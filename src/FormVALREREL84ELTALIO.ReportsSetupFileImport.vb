' Turns loaded records into reports, journal vouchers and a posting file, opens a methods setup
' dialog, and opens or imports record files. psubF8ThreadSub unpacks each entry of almRecords into
' samRecord, rewrites fields for the report mode the flags select, and packs the result into a
' second list. That list is filtered, sorted and shown, and then optional allocation, journal
' voucher and posting-file stages follow. bmCancelPBar is the shared gate: once it is set, every
' later stage is skipped. psubF7 either launches a chosen file or imports one and hands the rows
' to psubF6, while psubF9LoadSetupEditPMethods saves and restores form state around a modal
' dialog.
Imports System.IO

Partial Public Class FormVALREREL84ELTALIO
    Inherits MasterForm

    ''' <summary>
    ''' psubF7 uses this form-level instance rather than its local dialog, so the FileName and
    ''' filter set on it carry over from one call to the next.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    ''' <summary>
    ''' Passed to qfunOpenImport as its last argument; it is not assigned anywhere in this code.
    ''' </summary>
    Private iMaxImportColumns As Integer '/// get this from the imports!
    ''' <summary>
    ''' True only while psubF6 runs after an import that returned rows; every exit path of psubF7
    ''' sets it back to False.
    ''' </summary>
    Private bTheFileWasImported As Boolean
    ''' <summary>
    ''' Within the interest accrual report, picks the payment-stream branch and the
    ''' VALREREL12INTERESTAMONETcostbasis sort over USCBONDACCRUAL.
    ''' </summary>
    Private bInterestAmoNETreport As Boolean
    Private bDoingRowHeaderReport As Boolean
    Private bDoingIssueCosts As Boolean
    Private bIncludeTheJournal As Boolean
    Private bNewRecordsReport As Boolean
    Private bZeroBalanceReport As Boolean
    Private bTakeAllThisMonth As Boolean
    Private bInterestAccrualReport As Boolean
    Private sAccrualJVisFor As String
    Private sExtraReportTitle As String
    ''' <summary>
    ''' Set before a run; psubF8ThreadSub clears it at the end and copies amCF(1) back into amCF(2).
    ''' </summary>
    Private bParAmortizationReport As Boolean
    ''' <summary>
    ''' While empty, psubF7 suggests a default file name; once set, the defaults and the "starting
    ''' with" hint are no longer shown.
    ''' </summary>
    Private sExcelReportFileNameOpened As String
    Private bIncludeDetail As Boolean
    ''' <summary>
    ''' Start of the reporting window; its YYMM form is the lower bound when summing stream entries.
    ''' </summary>
    Private sWasDate As String
    ''' <summary>
    ''' Passed only to the new-records filter.
    ''' </summary>
    Private sCalcDate As String

#Region " ''''''''''''''''''''''' F8 RUN BUSINESS LOGIC  "

    ''' <summary>
    ''' Stages run in order: reset lists, PPQ customer pass, per-record rewrite, filter and report,
    ''' optional allocation view, journal voucher, posting file. Each stage after the record loop
    ''' runs only while bmCancelPBar is still False.
    ''' </summary>
    Private Sub psubF8ThreadSub()

        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        imError = 0
        salPage = New ArrayList
        bmCancelPBar = False
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() Cursor = Cursors.WaitCursor)

        ' smAPPU and imMaxFields are swapped for psubModCustomerPPQ and put back straight after,
        ' so the rest of the run sees the original values.
        Dim smPPQ As String = smAPPU
        Dim imMaxFieldsBU As Integer = imMaxFields
        imMaxFields = 30
        smAPPU = "PPQ"
        psubModCustomerPPQ()
        smAPPU = smPPQ
        imMaxFields = imMaxFieldsBU
        ' Slot 29 is set only after imMaxFields is restored, so the PPQ pass does not see this
        ' value.
        saShortFName(29) = smVALREREL80BookValue
        modsubInitializeExtraBondFields()

        bmAllowPBarToCancel = True
        ' The bar total is the record count; the loop advances it every 25 records.
        qsubPBar(-1, almRecords.Count, "Building report records ....")

        Dim i As Integer
        Dim alRecords2 As New ArrayList
        Dim ai As Integer
        ' Both report modes store the window dates in amCF; the par mode puts amCF(2) back at the
        ' end of the sub.
        If bParAmortizationReport Or bInterestAccrualReport Then
            amCF(2) = sWasDate
            amCF(1) = sParAmortizeThruDate
        End If
        ' smX is the YYMM of the thru date and smY that of the start. They are compared as
        ' strings, so an entry counts when smY <= its YYMM <= smX.
        Dim smX As String = modDateYYMM(sParAmortizeThruDate)
        Dim smY As String = modDateYYMM(sWasDate)

        For i = 0 To almRecords.Count - 1
            ' Cancellation is only checked every 25th record, e.g. at i = 24, 49, 74. A cancel
            ' leaves alRecords2 partial, but the later stages are skipped.
            If (i + 1) Mod 25 = 0 Then
                qsubPBar(i + 1, 0, " ")
                If bmCancelPBar Then Exit For
            End If
            Call modUnpack(almRecords(i))
            If bParAmortizationReport = False Then
                Select Case smUSCchoice
                    Case "80", "84"
                        If bInterestAccrualReport Then
                            ' Taken before field 13 is extended below. Its parts 1 and 2 later go
                            ' into fields 9 and 10.
                            Dim smD() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)

                            Dim smOrigMethod As String = samRecord(3)
                            Dim smCalcThruDate As String = amCF(2)
                            If bInterestAmoNETreport Then
                                smCalcThruDate = sParAmortizeThruDate
                            Else
                                smCalcThruDate = sParAmortizeThruDate
                            End If
                            ' A snapshot of the whole record; unpacking it after the stream call
                            ' undoes anything done to samRecord in between.
                            Dim smPacked As String = modPack()

                            Dim imsecondPeriodMonths As Integer = iSecondPeriodMonths
                            Dim dcSumInterestAccrual As Decimal = 0

                            Dim smExtraMonthlyAmounts As String = samRecord(31)
                            Dim smX2 As String = samRecord(1)
                            Dim smX3 As String = samRecord(29)
                            Dim smX5 As String = samRecord(16)
                            ' For the stream calculation, fields 40, 33 and 34 stand in place of
                            ' 1, 29 and 16; the originals are put back right after.
                            samRecord(1) = samRecord(40)
                            samRecord(29) = samRecord(33)
                            samRecord(16) = samRecord(34)

                            Dim alLVRA As ArrayList
                            If bInterestAmoNETreport Then
                                alLVRA = modfunFASBConvertibleBondPaymentStream(False, smCalcThruDate, smExtraMonthlyAmounts)
                            Else
                                ' The flag is True only for the duration of the stream call.
                                bmCalculatingBondInterestAccrual = True
                                If modDateYYMM(amCF(1)) = modDateYYMM(amCF(2)) Then
                                    '///must then use prior month ECF and dates!  
                                    alLVRA = modfunFASBConvertibleBondPaymentStream(False, smCalcThruDate, smExtraMonthlyAmounts)
                                Else
                                    alLVRA = modfunFASBConvertibleBondPaymentStream(False, smCalcThruDate, smExtraMonthlyAmounts)
                                End If
                                bmCalculatingBondInterestAccrual = False
                            End If

                            samRecord(1) = smX2
                            samRecord(29) = smX3
                            samRecord(16) = smX5

                            ' After the loop, smE holds the entry that ended it: either the first
                            ' one past smX or the last one. Its part 10 is appended to field 13,
                            ' or an empty string if the stream was empty.
                            Dim smE() As String = Nothing
                            Dim k As Integer = 0
                            ' Any failure while splitting or converting an entry keeps whatever
                            ' sum had been accumulated so far.
                            Try
                                If alLVRA.Count > 0 Then
                                    For k = 0 To alLVRA.Count - 1
                                        smE = Split(alLVRA(k), cmChar, -1, CompareMethod.Text)
                                        Dim smOnOff As String = alLVRA(k)
                                        ' The loop exits at the first entry past smX, so entries
                                        ' are expected in ascending date order. With a window of
                                        ' Jan to Mar, entries for Dec are skipped, Jan to Mar are
                                        ' summed, and the loop stops at Apr.
                                        If modDateYYMM(smE(0)) >= smY Then
                                            If modDateYYMM(smE(0)) > smX Then Exit For
                                            dcSumInterestAccrual += CDec(smE(2))
                                        End If
                                    Next
                                End If
                            Catch
                            End Try

                            ' The restored record has the original field 3 and the original field
                            ' 13, which then grows by three smdot-separated parts.
                            Call modUnpack(smPacked)
                            ' The sum is formatted with grouping and two decimals, e.g. 1234.5
                            ' becomes "1,234.50".
                            samRecord(13) &=
                                smdot & Format(dcSumInterestAccrual, "#,##0.00") & _
                                smdot & If(smE Is Nothing, "", smE(10)) & _
                                smdot & sAccrualJVisFor

                            samRecord(9) = smD(1)
                            samRecord(10) = smD(2)
                            samRecord(3) = smOrigMethod

                            ' Field 36 keeps its value when field 31 is blank or its YYMM falls
                            ' inside smY..smX; otherwise it is set to "0.00".
                            If Trim(samRecord(31)) = "" Then 'adjust bonds showing interest but not paid
                            Else
                                If modDateYYMM(samRecord(31)) < smY Then
                                    samRecord(36) = "0.00"
                                Else
                                    If modDateYYMM(samRecord(31)) > smX Then
                                        samRecord(36) = "0.00"
                                    End If
                                End If
                            End If
                        End If
                        samRecord(14) = samRecord(42)
                        samRecord(17) = samRecord(29)
                        samRecord(12) = samRecord(51)
                        Dim smPreCPMethod As String = samRecord(6)
                        samRecord(6) = smPreCPMethod.Replace("D", "I").Replace("P", "E")

                    Case Else
                        ' For all other choices, fields 19 and 27 are used and field 12 is
                        ' cleared.
                        samRecord(14) = samRecord(19)
                        samRecord(17) = samRecord(27)
                        samRecord(12) = ""
                End Select

                ' Applies to both choice branches: field 8 moves to 4 and is then emptied, and
                ' field 11 takes the possibly remapped method.
                samRecord(4) = samRecord(8)
                samRecord(8) = ""
                samRecord(11) = samRecord(6)
                samRecord(15) = samRecord(1)
            Else
                ' The original method and field 29 are kept aside because the fields below are
                ' overwritten for the straight-line stream call.
                Dim sCP As String = samRecord(6)
                Dim sNext As String = samRecord(29)
                Dim dcPAR As Double = CDbl(samRecord(2))

                ' Temporary values are set for the stream. For par 1000, field 5 becomes
                ' "1,000.00" and fields 27 and 29 become "2,000.00".
                samRecord(4) = "0.00"
                samRecord(5) = Format(dcPAR, "#,##0.00")
                samRecord(6) = "P"
                samRecord(8) = samRecord(5)
                samRecord(27) = Format(dcPAR * 2, "#,##0.00")
                samRecord(28) = "100.00"
                samRecord(29) = samRecord(27)
                Dim alLVRA As ArrayList =
                    modfunFASBConvertibleBondStraightLinePaymentStream(False, sParAmortizeThruDate, samRecord(31))

                Dim sStraightLine() As String
                Try
                    If alLVRA.Count > 0 Then
                        Dim dcSLbondInterest As Double = 0
                        For j As Integer = 0 To alLVRA.Count - 1
                            sStraightLine = Split(alLVRA(j), cmChar, -1, CompareMethod.Text)
                            If modDateYYMM(sStraightLine(0)) >= smY Then
                                If modDateYYMM(sStraightLine(0)) > smX Then Exit For
                                ' Part 3 of each entry inside the smY..smX window is summed into
                                ' field 24. Any failure keeps the previous field 24.
                                dcSLbondInterest += CDec(sStraightLine(3))
                            End If
                        Next j
                        samRecord(24) = Format(dcSLbondInterest, "#,##0.00")
                    End If

                Catch

                End Try
                ' Field 28 defaults to "0". It takes the day count from the thru date to field 31
                ' (or field 22 when 31 is blank) only if the thru date's YYMM is earlier.
                samRecord(28) = "0"
                If CDbl(samRecord(29)) > 0 Then 'add logic to reduce coupon for partial left in first month.
                    Dim smDate As String = samRecord(22)
                    If samRecord(31) <> "" Then
                        smDate = samRecord(31)
                    End If
                    If modDateYYMM(sParAmortizeThruDate) < modDateYYMM(smDate) Then
                        Dim ddcNumDays As Double = modCalcTime(modGetDate(sParAmortizeThruDate, True), modGetDate(smDate, True), 1)
                        samRecord(28) = CStr(ddcNumDays)
                    End If
                End If

                samRecord(12) = samRecord(51) '///doing this for print just the par report.

                ' The final par values: field 4 gets the par text, field 17 the saved field 29,
                ' field 5 zero, and field 11 the saved method.
                samRecord(4) = samRecord(2)
                samRecord(17) = sNext

                samRecord(5) = "0.00"
                samRecord(15) = samRecord(1)

                samRecord(11) = sCP

                ' For par, parts 3 and 4 of field 13 go into fields 9 and 10, not parts 1 and 2.
                Dim smD() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                samRecord(9) = smD(3)
                samRecord(10) = smD(4)
            End If

            ' A loop of one pass, so that Exit For can skip the Add. When RB9 is checked, records
            ' whose field 3 YYMM is after the thru date are not added.
            For ai = 1 To 1
                If RB9.Checked Then If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then Exit For
                alRecords2.Add(modPack())
            Next
        Next i
        qsubPBar(almRecords.Count + 1, 0, " ")

        Dim rsMsg As String
        If bmCancelPBar = False Then
            bmAllowPBarToCancel = True
            ' The filters run in this order, each returning the list the next one receives.
            If bNewRecordsReport Then alRecords2 = pfunModReportNewRecordsOnly(alRecords2, sCalcDate)
            If bZeroBalanceReport Then alRecords2 = pfunModReportZeroBalanceRecordsOnly(alRecords2)
            If bTakeAllThisMonth Then alRecords2 = pfunModReportTakeAllThisMonth(alRecords2)

            ' Each report path sets its own width number; it is put back to 1 after the view.
            imRVWidthReportNumber = 2
            Try
                bmAllowPBarToCancel = True 'this changes after having called the NON NOTE Report Type
                ' An empty list shows a message and sets the cancel flag, which skips every later
                ' stage.
                If alRecords2.Count = 0 Then
                    Call psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    Call psubmodLVUpdatePbar(3, "", 11, 0)
                    rsMsg = "No records meet the requirements." & smFeed
                    qsubOK(rsMsg, "Nothing to report")
                    bmCancelPBar = True
                ElseIf bInterestAccrualReport Or bParAmortizationReport Then
                    If bParAmortizationReport Then
                        modReportingSortWork(alRecords2, "3,9,10",
                            "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                        imRVWidthReportNumber = 3
                    Else
                        If bInterestAmoNETreport Then
                            imRVWidthReportNumber = 5
                            Dim smSortA As String = ""
                            Dim smSortC As String = "41"
                            ' When bmVALREREL53IsActive is False, column 41 is placed before 32 in
                            ' both sort lists.
                            If bmVALREREL53IsActive = False Then
                                smSortA = "41,32"
                                smSortC = "41,32"
                            End If
                            modReportingSortWork(alRecords2, smSortA,
                                smSortC, "VALREREL12INTERESTAMONETcostbasis", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                        Else
                            modReportingSortWork(alRecords2, "3,9,10",
                                "9,10", "USCBONDACCRUAL", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            imRVWidthReportNumber = 4
                        End If
                    End If
                Else
                    Select Case smUSCchoice
                        ' For choices 13 and 44, a suffix is added to sExtraReportTitle, which the
                        ' journal voucher also receives.
                        Case "13", "44"
                            If RB6.Checked = True Then
                                If bDoingIssueCosts = False Then bFASBDiscountIsIncome = False
                            End If
                            If bDoingIssueCosts Then
                                sExtraReportTitle &= "  Column O, Costs"
                            Else
                                sExtraReportTitle &= "  Premiums and Discounts"
                            End If
                    End Select
                    ' Only the column-style path sets the color format string. The row-header path
                    ' also turns off the journal, which cancels the later stages.
                    If bDoingRowHeaderReport = False Then 'print US32 style columns
                        smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,N,R,R,A"
                        If bmVALREREL80isVALREREL82 = False Then
                            modReportingSortWork(alRecords2, "30,9,10,11",
                                "9,10,11", "USCFASBTB", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                        Else
                            modReportingSortWork(alRecords2, "3,9,10,11",
                                "9,10,11", "USCFASBTB", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                        End If
                    Else
                        Dim smSortA As String = ""
                        Dim smSortC As String = "32"
                        If bmVALREREL53IsActive = False Then
                            smSortA = "41,32"
                            smSortC = "41,32"
                        End If
                        modReportingSortWork(alRecords2, smSortA,
                            smSortC, "USCFASBTB", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                        bIncludeTheJournal = False
                    End If
                End If
            Catch ex As Exception
                ' Any error while building the report cancels all later stages.
                rsMsg = ex.ToString & smFeed
                qsubInternalError("An error occurred while building the report." & smFeed, rsMsg)
                bmCancelPBar = True
            End Try
        End If

        alRecords2 = New ArrayList

        bmAllowPBarToCancel = False
        If bmCancelPBar = False Then
            ' Landscape on and printer off are forced for the view, and both are restored
            ' afterwards.
            Dim bBu As Boolean = bmReportPrinter
            Dim lsunattended As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            bmAllowPBarToCancel = True
            qfunOpenAForm(FPBarForm, "REPORTVIEW")
            imRVWidthReportNumber = 1

            bmReportPrinter = bBu
            bmLandscape = lsunattended
        End If
        bmAllowPBarToCancel = False
        modReportingClear()

        ' Without the journal, the cancel flag is set here, so allocation, voucher and posting
        ' file are all skipped.
        If bIncludeTheJournal = False Then bmCancelPBar = True
        If bmCancelPBar = False And bmAllocate Then
            ' These lists are emptied at the start of each run and by the F9 dialog, so they are
            ' read again on a run's first allocation.
            If almMethods.Count = 0 Then modAllocateReadMasterMethods()
            If imError = 0 Then If almCostCenters.Count = 0 Then modAllocateReadCostCenters()
            If imError = 0 Then
                ModAllocate.bmDidAnyAllocationsOccur = False
                smJVLineDebits = ""
                ' Three title lines are added, matching imTitleLines = 3.
                salPage.Add(samCompanies(0, 4)) 'this removes the date which is useless in the JV!)
                salPage.Add("As of: " & DateTime.Now)
                salPage.Add("In, Out = counters for system purposes only.")
                imTitleLines = 3
                almJVArray = modfunAllocateAllocate(almJVArray, False, True)
                ' The allocation view opens only when an allocation occurred and MLVColumns has
                ' columns.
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
                    salPage = New ArrayList
                End If
            End If
        End If

        ' Cleared so an error from the allocation reads does not carry into the next run.
        imError = 0

        If bmCancelPBar = False Then
            Call modJVCreateALittleJournalVoucher(sExtraReportTitle)
            If bmCancelPBar = False Then
                bmAllowPBarToCancel = True
                smReportViewBigTitle = "Journal Voucher"
                qfunOpenAForm(Me, "REPORTVIEW")
                smReportViewBigTitle = ""
                imRVWidthReportNumber = 1
            End If
        End If

        '///now output 
        modsubUSCsetSamRecord(smUSCchoice)
        ' Par mode is turned off after one run, and amCF(2) gets back the thru date stored in
        ' amCF(1).
        If bParAmortizationReport Then
            amCF(2) = amCF(1)
            bParAmortizationReport = False
        End If
        ' View state is cleared so the posting file starts from an empty page list.
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""
        If bmCancelPBar = False Then
            ' The lines built from almJVArray are saved to the path in samCompanies(0, 17), then
            ' copied without smFeed to the clipboard and shown.
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
            If bmCancelPBar = False Then
                If salPage.Count > 0 Then
                    Call modDatasubSaveAnyFile(samCompanies(0, 17), "Posting file", salPage, False)
                    Dim smSL As New ArrayList
                    For i1 As Integer = 0 To salPage.Count - 1
                        smSL.Add(CStr(salPage(i1)).Replace(smFeed, ""))
                    Next
                    Call qsubCopyToClipboard(smSL, True, samCompanies(0, 17))
                    bmAllowPBarToCancel = True
                    smReportViewBigTitle = "General Ledger Postings"
                    Call qsubViewClipboard()
                    smReportViewBigTitle = ""
                    ' The refresh goes through ModInvokeFormStep, as the cursor change at the
                    ' start does.
                    ModInvokeDelegates.ModInvokeFormStep(Me, AddressOf Refresh)
                End If
            End If
        End If
        bmAllowPBarToCancel = False
    End Sub

#End Region

#Region " '''''''''''''''''''F9''''''''''''''''''''' Setup/Edit P Methods "
    ''' <summary>
    ''' Runs only when LabelF9 is visible. bmChanged, imCurrent and imWhat are saved before the
    ''' modal dialog and restored after it.
    ''' </summary>
    Private Sub psubF9LoadSetupEditPMethods()
        If LabelF9.Visible Then
            Dim bWasChanged As Boolean = bmChanged
            Dim iCurrent As Integer = imCurrent
            Dim iWhat As Integer = imWhat
            Dim alGraphBefore As New ArrayList
            If alGraph.Count > 0 Then
                alGraphBefore.AddRange(alGraph)
                alGraph = New ArrayList
            End If
            Cursor = Cursors.WaitCursor
            Call qsubLock("T")
            ' If the lock left imError non-zero, the dialog is skipped and imError is cleared.
            If imError = 0 Then
                Dim objForm As Form = New SetupEditPMethods

                ' Set only while the dialog may run; it is cleared on both paths below.
                bmWasSetupEditCalledFromFieldsScreen = True
                Try
                    objForm.ShowDialog(Me)
                Catch ex As Exception
                    Dim description As String = Err.Description & smFeed & smFeed &
                                                ex.ToString & smFeed
                    Dim sMessage1 As String = _
                        "An error occurred trying to open (or while operating within) module: " & objForm.Name & smFeed
                    qsubInternalError(sMessage1, description)
                Finally
                    objForm.Dispose()
                    ' The unlock always runs after the dialog closes, and any failure in it is
                    ' ignored.
                    Try
                        Call qsubUnLock("T")
                    Catch

                    End Try
                End Try
            Else
                imError = 0
            End If
            bmWasSetupEditCalledFromFieldsScreen = False
            Refresh()
            ' Emptying these lists makes the next F8 run read the methods and cost centers again,
            ' picking up any edits made in the dialog.
            almMethods = New ArrayList
            almCostCenters = New ArrayList
            If alGraphBefore.Count > 0 Then
                alGraph = New ArrayList
                alGraph.AddRange(alGraphBefore)
            Else
                alGraph = New ArrayList
            End If
            bmChanged = bWasChanged
            imCurrent = iCurrent
            imWhat = iWhat
            imRVWidthReportNumber = 1
            ' Font sizing is reapplied to ListView1 alone.
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(ListView1)
            psubModColorSetFontSizes()
            alGraph = New ArrayList
            Cursor = Cursors.Default
            Call qsubMoveCursor(alMoveCursorArray)
        End If

    End Sub

#End Region
    ''' <summary>
    ''' Runs only when LabelF7 is visible. When bmOkayToOpenAndImportAFile is False, the chosen file
    ''' is launched. Otherwise it is imported and the rows are passed to psubF6.
    ''' </summary>
    Private Sub psubF7()
        If LabelF7.Visible Then
            Dim OpenFile As New OpenFileDialog

            Dim smEE As String = ""
            bTheFileWasImported = False
            Try
                OpenFile = OpenFileDialog1
                ' The help text is built only when qfunTrialDemo returns True; otherwise smEE
                ' stays empty and no note is shown.
                If qfunTrialDemo() Then
                    ' Default folder and file name are offered only until a file has been opened
                    ' once; the VALREREL82 variant gets its own name.
                    If sExcelReportFileNameOpened = "" Then
                        OpenFile.InitialDirectory = Directory.GetCurrentDirectory
                        OpenFile.FileName = "MyRecords.xlsx"
                        If bmVALREREL80isVALREREL82 Then OpenFile.FileName = "MyRecordsAndFees.xlsx"
                    End If
                    smEE = cmBold & "Note:" & smFeed &
                              "Multiple files may be listed." & smFeed
                    If bmVALREREL80isVALREREL82 Then
                        smEE &= cmItalic & "The Index file can be Opened for viewing but do not import the Index file (the software will automatically import indexes)." & smFeed
                    End If
                    If sExcelReportFileNameOpened = "" Then
                        smEE &=
                            cmBold & "The system will initially default to and we suggest starting with:" & smFeed &
                            cmBold & OpenFile.FileName & smFeed
                        smEE &= smFeed
                    End If
                    smEE &= "To view the contents of a file, select ""Open a file""" & smFeed
                    smEE &= cmGreen & cmBold & "Tip!  " & cmSplit & "Row 1 column headers contain Excel comments describing column contents and values." & smFeed
                    If bShortFile = False Then
                        smEE &= cmGreen & cmBold & "Tip!  " & cmSplit & "Do Not add your records to sample files provided.  Instead, open and ""File, Save As"" using your file names.  This way, you can always reference the sample file at a later date." & smFeed
                    End If
                    smEE &= smFeed
                End If

                If bmOkayToOpenAndImportAFile = False Then
                    If smEE <> "" Then
                        Call qsubOK(smEE, "Select a file")
                    End If
                    Dim gg As New ClassOpenAFile
                    ' The filter comes from ClassOpenAFileBrowseFilters(2).
                    OpenFile.Filter = gg.ClassOpenAFileBrowseFilters(2)
                    OpenFile.Title = "Open a file to launch Excel.exe"
                    If OpenFile.ShowDialog = DialogResult.OK Then
                        ' Remembering the name suppresses the defaults on later calls.
                        sExcelReportFileNameOpened = OpenFile.FileName
                        Cursor = Cursors.AppStarting
                        Refresh()
                        Call qsubShell(OpenFile.FileName, "", False) 'now launche Excel.exe 
                        bTheFileWasImported = False
                    End If
                Else
                    Try
                        Dim bCreatingDocumentDoNotEraseALV As Boolean = False
                        Dim smWorksheetNameToSelect As String = ""
                        Try
                            ' The help text, the dialog, the last file name and iMaxImportColumns
                            ' all go to the import, which returns the rows.
                            alPastedArray = qfunOpenImport(Me, smEE, OpenFile, sExcelReportFileNameOpened, bCreatingDocumentDoNotEraseALV, smWorksheetNameToSelect, iMaxImportColumns)
                            sExcelReportFileNameOpened = OpenFile.FileName
                            If alPastedArray.Count > 0 Then
                                bTheFileWasImported = True
                                ' psubF6 runs while the flag is True; the flag is cleared as soon
                                ' as it returns.
                                Call psubF6()

                                bTheFileWasImported = False
                            End If
                        Catch
                            ' A failed import shows a message, and a failure in showing that
                            ' message is ignored.
                            bTheFileWasImported = False
                            Try
                                Refresh()
                                Call qsubOK("Could not import the file.", "Error")
                            Catch
                            End Try
                        End Try

                    Finally
                        bTheFileWasImported = False
                    End Try
                End If

            Catch
            End Try
        End If
        ' Reset on every exit, including when LabelF7 is hidden.
        bTheFileWasImported = False
        Cursor = Cursors.Default
        Call qsubMoveCursor(alMoveCursorArray)

    End Sub

End Class
