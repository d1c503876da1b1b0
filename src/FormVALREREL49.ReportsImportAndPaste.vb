' Turns packed bond records into report rows, shows them in the report viewer, and then runs the
' optional allocation and journal voucher stages. It also opens or imports a spreadsheet, reads
' pasted clipboard text, and saves the form's input presets. All of these share the working record
' samRecord: modUnpack loads one packed line into it, the code rewrites fields by index, and
' modPack serialises it again. bmCancelPBar is set by the progress bar cancel, by empty results
' and by errors, and once set it skips every later stage. bTheFileWasImported is set only while an
' imported file is being processed, so the paste routine does not replace the imported rows with
' clipboard data.
Option Strict Off
Option Explicit On
Imports System.Math
Imports System.IO
Partial Public Class FormVALREREL49
    Inherits MasterForm

    ''' <summary>
    ''' Each record in almRecords is remapped into report columns and, if it passes the RB9 date
    ''' filter, repacked. The list is then filtered, sorted and shown. After that, allocation and
    ''' the journal voucher run unless a stage has set bmCancelPBar, and the shared report lists are
    ''' cleared at the end.
    ''' </summary>
    Private Sub psubF8ThreadSub()
        ' thread one, report printing

        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        imError = 0
        salPage = New ArrayList
        bmCancelPBar = False
        Me.Cursor = Cursors.WaitCursor
        ' smAPPU and imMaxFields are changed to "PPQ" and 30 only for the psubModCustomerPPQ call
        ' and are restored right after it. This means modsubInitializeExtraBondFields and the rest
        ' of the routine see the caller's values again.
        Dim sAPPUSave As String = smAPPU
        Dim iMaxFieldsHold As Integer = imMaxFields
        imMaxFields = 30
        smAPPU = "PPQ"
        psubModCustomerPPQ()
        smAPPU = sAPPUSave
        imMaxFields = iMaxFieldsHold
        modsubInitializeExtraBondFields()

        qsubPBar(-1, almRecords.Count, "Building report records ....")

        Dim iCounter As Integer
        Dim alSavedOneRecordFromSamRecord As New ArrayList

        ' amCF(2) takes the from date and amCF(1) the thru date for these two reports. For the par
        ' amortization report, amCF(2) is set back from amCF(1) at the end of the routine.
        If bParAmortizationReport Or bInterestAccrualReport Then
            amCF(2) = sWasDate
            amCF(1) = sParAmortizeThruDate
        End If

        ' Both period bounds are computed once, outside the loop. Every payment-stream filter
        ' below compares stream dates against them, as modDateYYMM strings, with both bounds
        ' inclusive.
        Dim sLastDayofDateToMethodThru As String = modDateYYMM(sParAmortizeThruDate)
        Dim sLastDayofDateToMethodFrom As String = modDateYYMM(sWasDate)

        For iCounter = 0 To almRecords.Count - 1
            ' The progress bar and the cancel flag are checked only every 25th record: at counter
            ' 24 the bar shows 25, at 49 it shows 50. A cancel therefore stops the loop at the
            ' next multiple of 25, and the records built so far are not reported because later
            ' stages test bmCancelPBar.
            If (iCounter + 1) Mod 25 = 0 Then
                qsubPBar(iCounter + 1, 0, " ")
                If bmCancelPBar Then
                    Exit For
                End If
            End If
            modUnpack(almRecords.Item(iCounter))
            If Not bParAmortizationReport Then
                Select Case smUSCchoice
                    Case "13", "40", "44", "49"
                        ' Field 13 is a dot-separated line, split here before the accrual parts
                        ' are appended to it. Its parts 1 and 2 become fields 9 and 10, and
                        ' outside the NET report part 0 temporarily replaces field 3.
                        If bInterestAccrualReport Then
                            ' Accrual of Interest on
                            ' Costs as in if we bought the piece of paper a year later, and have to
                            '    estimate the Costs paid earlier that we got partial realization.
                            Dim sLineParts() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                            Dim sSaveQtr As String = samRecord(3)
                            Dim sSaveParAmortizeThruDate As String = amCF(2)
                            If bInterestAmoNETreport Then
                                sSaveParAmortizeThruDate = sParAmortizeThruDate
                            Else
                                sSaveParAmortizeThruDate = sParAmortizeThruDate
                                samRecord(3) = sLineParts(0)
                            End If
                            ' This snapshot is taken after field 3 may have been replaced. The
                            ' modUnpack call after the loop restores it, whatever state building
                            ' the payment stream leaves in samRecord.
                            Dim sUnpackedSamRecord As String = modPack()
                            Dim iCalcMonths As Integer = iSecondPeriodMonths
                            Dim decTotalAccrued As Decimal = 0
                            Dim sXB As String = samRecord(31)

                            Dim alPmtStream As ArrayList
                            If bInterestAmoNETreport Then
                                alPmtStream = modfunFASBConvertibleBondStraightLinePaymentStream(False, sSaveParAmortizeThruDate, sXB)
                            Else
                                If modDateYYMM(amCF(1)) = modDateYYMM(amCF(2)) Then
                                    alPmtStream = modfunFASBConvertibleBondStraightLinePaymentStream(False, sSaveParAmortizeThruDate, sXB)
                                Else
                                    alPmtStream = modfunFASBConvertibleBondStraightLinePaymentStream(False, sSaveParAmortizeThruDate, sXB)
                                End If
                            End If

                            Dim sLParts() As String = Nothing
                            Dim ii As Integer = 0

                            Try
                                ' Stream rows are split on cmChar. Column 0 is a date, and column
                                ' 2 is summed while the row's period lies between the from and
                                ' thru periods. The loop exits at the first row past the thru
                                ' period, so it relies on rows being in ascending date order. For
                                ' example, with bounds from 2401 to 2412, rows for 2312 are
                                ' skipped, 2401 through 2412 are summed, and the loop ends at
                                ' 2501.
                                If alPmtStream.Count > 0 Then
                                    For ii = 0 To alPmtStream.Count - 1
                                        sLParts = Split(CType(alPmtStream.Item(ii), String), cmChar, -1, CompareMethod.Text)
                                        If modDateYYMM(sLParts(0)) >= sLastDayofDateToMethodFrom Then
                                            If modDateYYMM(sLParts(0)) > sLastDayofDateToMethodThru Then Exit For
                                            decTotalAccrued = decTotalAccrued + CDec(sLParts(2))
                                        End If
                                    Next ii
                                End If

                            Catch
                            End Try

                            modUnpack(sUnpackedSamRecord)
                            ' Three dot-separated parts are appended to field 13: the formatted
                            ' total, column 10 of the last row the loop split (or an empty string
                            ' when the stream gave no rows), and sAccrualJVisFor. The parts 1 and
                            ' 2 used next come from the split taken before this append.
                            samRecord(13) &= smdot & Format(decTotalAccrued, "#,##0.00") & smdot & If(sLParts IsNot Nothing, sLParts(10), "") & smdot & sAccrualJVisFor

                            samRecord(9) = sLineParts(1)
                            samRecord(10) = sLineParts(2)
                            samRecord(3) = sSaveQtr
                        End If
                        ' These choices take report columns from fields 42, 29 and 22. Every other
                        ' choice takes them from fields 19 and 27 and leaves column 12 blank. Both
                        ' paths then move fields 8, 6 and 1 into columns 4, 11 and 15.
                        samRecord(14) = samRecord(42)
                        samRecord(17) = samRecord(29)
                        samRecord(12) = samRecord(22)
                    Case Else
                        samRecord(14) = samRecord(19)
                        samRecord(17) = samRecord(27)
                        samRecord(12) = CStr("")
                End Select
                samRecord(4) = samRecord(8)
                samRecord(8) = CStr("")
                samRecord(11) = samRecord(6)
                samRecord(15) = samRecord(1)
            Else
                If 1 <> 0 Then
                    Dim sWas6 As String = samRecord(6)
                    Dim sIncomeStatementTitle As String = samRecord(29)
                    ' Field 2 holds the debit amount. Field 5 and field 8 show it, field 27 and
                    ' field 29 get twice the amount, and field 4 is zeroed. For example, a debit
                    ' of 1500 gives field 5 "1,500.00" and fields 27 and 29 "3,000.00".
                    Dim decDebits As Double = CDbl(samRecord(2))

                    samRecord(4) = CStr("0.00")
                    samRecord(5) = Format(decDebits, "#,##0.00")
                    samRecord(6) = "P"
                    samRecord(8) = samRecord(5)

                    samRecord(27) = Format(decDebits * 2, "#,##0.00")
                    samRecord(28) = "100.00"
                    samRecord(29) = samRecord(27)

                    ' This stream is filtered by the same inclusive period window as the accrual
                    ' branch, but it sums column 3 into field 24. If the stream is empty, field 24
                    ' keeps the value it had.
                    Dim alPmtStream As ArrayList = modfunFASBConvertibleBondStraightLinePaymentStream(False, sParAmortizeThruDate, samRecord(31))
                    Dim sLParts() As String

                    Try
                        If alPmtStream.Count > 0 Then
                            Dim decTotalAccrued As Double = 0

                            Dim ii As Integer
                            For ii = 0 To alPmtStream.Count - 1
                                sLParts = Split(CType(alPmtStream.Item(ii), String), cmChar, -1, CompareMethod.Text)
                                If modDateYYMM(sLParts(0)) >= sLastDayofDateToMethodFrom Then
                                    If modDateYYMM(sLParts(0)) > sLastDayofDateToMethodThru Then Exit For
                                    decTotalAccrued = decTotalAccrued + CDec(sLParts(3))
                                End If
                            Next ii

                            samRecord(24) = Format(decTotalAccrued, "#,##0.00")
                        End If

                    Catch
                    End Try

                    ' Field 28 stays "0" unless the doubled amount is positive and the thru period
                    ' comes before the reference date. The reference date is field 31 when it is
                    ' not empty, otherwise field 22. In that case field 28 holds the time
                    ' modCalcTime returns between the two dates.
                    samRecord(28) = "0"
                    If CDbl(samRecord(29)) > 0 Then
                        Dim sWasDate As String = samRecord(22)
                        If samRecord(31) <> "" Then sWasDate = samRecord(31)

                        If modDateYYMM(sParAmortizeThruDate) < modDateYYMM(sWasDate) Then
                            Dim iMonths As Double = modCalcTime(modGetDate(sParAmortizeThruDate, True), modGetDate(sWasDate, True), 1)
                            samRecord(28) = CStr(iMonths)
                        End If
                    End If

                    ' Field 12 takes field 22. Field 4 takes field 2. Field 17 takes the title
                    ' saved from field 29 before field 29 was overwritten with the doubled amount.
                    ' Field 11 takes the original field 6 saved before it was set to "P".
                    samRecord(12) = samRecord(22)
                    samRecord(4) = samRecord(2)
                    samRecord(17) = sIncomeStatementTitle
                    samRecord(5) = "0.00"
                    samRecord(15) = samRecord(1)
                    samRecord(11) = sWas6

                    ' Field 13 must have at least five dot-separated parts here. A shorter value
                    ' raises an index error, and nothing inside the record loop catches it.
                    Dim sLineParts() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                    samRecord(9) = sLineParts(3)
                    samRecord(10) = sLineParts(4)
                Else
                    samRecord(6) = "3"
                    samRecord(12) = samRecord(22)
                    samRecord(4) = samRecord(2)
                    samRecord(17) = samRecord(29)
                    samRecord(5) = "0.00"
                    samRecord(15) = samRecord(1)
                    samRecord(18) = CStr("")
                    samRecord(19) = "0.00"
                    samRecord(20) = "0"
                    samRecord(8) = CStr("")

                    Dim sLineParts() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                    samRecord(9) = sLineParts(3)
                    samRecord(10) = sLineParts(4)

                    qsubCalcOneRecord(iCounter + 1)
                    Try

                        If samRecord(30) <> "" Then
                            If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) = "*" Then
                                Dim sWas As String = amCF(1)
                                amCF(1) = amCF(2)
                                qsubCalcOneRecord(iCounter + 1)
                                amCF(1) = sWas
                                If amCR(3) > 0 Then
                                    amCR(1) += amCR(3)
                                    amCR(2) += amCR(3)
                                    amCR(3) = 0
                                    amCR(5) = 0
                                    amCR(6) = 0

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

            Dim iZCounter As Integer = 0
            iZCounter = 1
            ' The loop body runs exactly once. It exists so that Exit Do can skip saving the
            ' record when RB9 is checked and the record's period in field 3 is later than the thru
            ' period.
            Do
                If RB9.Checked Then
                    If Not modDateYYMM(samRecord(3)) <= modDateYYMM(sParAmortizeThruDate) Then
                        Exit Do
                    End If
                End If
                alSavedOneRecordFromSamRecord.Add(modPack)
                iZCounter = iZCounter + 1
            Loop While iZCounter <= 1
        Next iCounter


        qsubPBar(almRecords.Count + 1, 0, " ")

        Dim sCode As String

        ' The filters run in a fixed order: new records only (compared with sCalcDate), then zero
        ' balances only, then take-all-this-month. Each one replaces the whole list, so each
        ' filter sees only the rows that the earlier filters kept.
        If Not bmCancelPBar Then
            If bNewRecordsReport Then
                alSavedOneRecordFromSamRecord = pfunModReportNewRecordsOnly(alSavedOneRecordFromSamRecord, sCalcDate)
            End If

            If bZeroBalanceReport Then
                alSavedOneRecordFromSamRecord = pfunModReportZeroBalanceRecordsOnly(alSavedOneRecordFromSamRecord)
            End If

            If bTakeAllThisMonth Then
                ' a feature.... irrelevant now
                alSavedOneRecordFromSamRecord = pfunModReportTakeAllThisMonth(alSavedOneRecordFromSamRecord)
            End If

            imRVWidthReportNumber = 2

            Try
                ' An empty list, including one emptied by the filters, shows a message and sets
                ' bmCancelPBar. This skips the viewer, the allocation and the journal voucher.
                If alSavedOneRecordFromSamRecord.Count = 0 Then
                    psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    psubmodLVUpdatePbar(3, "", 11, 0)

                    sCode = "No records meet the requirements." + smFeed
                    qsubOK(sCode, "Nothing to report")
                    bmCancelPBar = True
                Else
                    ' Each report type passes its own pair of sort lists and report key to
                    ' modReportingSortWork. It also sets imRVWidthReportNumber: 3 for par
                    ' amortization, 5 for the interest NET report and 4 for bond accrual. The
                    ' default of 2 is kept for the trial balance report.
                    If bInterestAccrualReport Or bParAmortizationReport Then
                        If bParAmortizationReport Then
                            modReportingSortWork(alSavedOneRecordFromSamRecord, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, Me.ListView1.Columns(2).Text, sExtraReportTitle)
                            imRVWidthReportNumber = 3
                        Else
                            If bInterestAmoNETreport Then
                                imRVWidthReportNumber = 5
                                Dim sSortList2 As String = ""
                                Dim sSortList1 As String = "41"
                                ' With bmVALREREL53IsActive, records are grouped only by field 41 and
                                ' there is no primary sort list.
                                If Not bmVALREREL53IsActive Then
                                    sSortList2 = "41,32"
                                    sSortList1 = "41,32"
                                End If
                                modReportingSortWork(alSavedOneRecordFromSamRecord, sSortList2, sSortList1, "VALREREL12INTERESTAMONET", bIncludeDetail, Me.ListView1.Columns(2).Text, sExtraReportTitle)
                            Else
                                modReportingSortWork(alSavedOneRecordFromSamRecord, "3,9,10", "9,10", "USCBONDACCRUAL", bIncludeDetail, Me.ListView1.Columns(2).Text, sExtraReportTitle)
                                imRVWidthReportNumber = 4

                            End If
                        End If


                    Else
                        Select Case smUSCchoice
                            ' Choice 40 shares the field mapping above but is excluded here, so
                            ' its title gets no suffix. For the other three choices, checking RB6
                            ' clears bFASBDiscountIsIncome unless issue costs are being processed.
                            Case "13", "44", "49"
                                If RB6.Checked Then
                                    If bDoingIssueCosts Then
                                    Else
                                        bFASBDiscountIsIncome = False
                                    End If
                                End If
                                If bDoingIssueCosts Then
                                    sExtraReportTitle &= "  Column O, Costs"
                                Else
                                    sExtraReportTitle &= "  Premiums and Discounts"
                                End If
                        End Select
                        ' The row-header layout groups by field 41, and also by field 32 unless
                        ' bmVALREREL53IsActive is set. It also turns the journal off, which later
                        ' sets bmCancelPBar and skips allocation and the voucher.
                        If Not bDoingRowHeaderReport Then
                            modReportingSortWork(alSavedOneRecordFromSamRecord, "3,9,10,11", "9,10,11", "USCFASBTB", bIncludeDetail, Me.ListView1.Columns(2).Text, sExtraReportTitle)
                        Else
                            Dim sSortList2 As String = ""
                            Dim sSortList1 As String = "41"
                            If Not bmVALREREL53IsActive Then
                                sSortList2 = "41,32"
                                sSortList1 = "41,32"
                            End If
                            modReportingSortWork(alSavedOneRecordFromSamRecord, sSortList2, sSortList1, "USCFASBTB", bIncludeDetail, Me.ListView1.Columns(2).Text, sExtraReportTitle)
                            bIncludeTheJournal = False
                        End If
                    End If
                End If
            Catch ex As Exception
                sCode = ex.ToString + smFeed
                qsubInternalError("An error occurred while building the report." & smFeed, sCode)
                bmCancelPBar = True
            End Try
        End If

        alSavedOneRecordFromSamRecord = New ArrayList

        If Not bmCancelPBar Then

            ' The viewer always opens in landscape with bmReportPrinter off. Both flags are put
            ' back to the caller's values afterwards, and the width number is reset to 1.
            Dim bReportPrinterHold As Boolean = bmReportPrinter
            Dim bLandcapeHold As Boolean = bmLandscape
            bmLandscape = True

            bmReportPrinter = False


            qfunOpenAForm(FPBarForm, "REPORTVIEW")
            imRVWidthReportNumber = 1
            bmReportPrinter = bReportPrinterHold
            bmLandscape = bLandcapeHold
        End If
        modReportingClear()
        ' Turning off the journal reuses the cancel flag, which stops both the allocation and the
        ' voucher stages below.
        If Not bIncludeTheJournal Then
            bmCancelPBar = True
        End If
        If Not bmCancelPBar And bmAllocate Then

            ' do allocate

            If almMethods.Count = 0 Then modAllocateReadMasterMethods()
            If imError = 0 Then
                If almCostCenters.Count = 0 Then modAllocateReadCostCenters()
            End If

            If imError = 0 Then

                bmDidAnyAllocationsOccur = False
                smJVLineDebits = ""

                ' The three title lines added to salPage match imTitleLines = 3.
                salPage.Add(samCompanies(0, 4))
                salPage.Add("As of: " & Date.Now)
                salPage.Add("In, Out = counters for system purposes only.")
                imTitleLines = 3

                ' almJVArray is passed to the allocation and replaced by the list it returns,
                ' which the journal voucher step uses later.
                almJVArray = modfunAllocateAllocate(almJVArray, False, True)

                If bmDidAnyAllocationsOccur Then
                    salPage.Add(" ")
                    Dim bAllocPrinterHold As Boolean = bmReportPrinter
                    bmReportPrinter = False
                    salPage.Add(" ")

                    ' The allocation report is shown only when allocations occurred and columns
                    ' were built. Either way, salPage is emptied afterwards.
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


        ' imError is cleared so that an error from loading the allocation data does not carry into
        ' the journal voucher step.
        imError = 0

        If Not bmCancelPBar Then
            modJVCreateALittleJournalVoucher(sExtraReportTitle)
            ' The voucher step can set bmCancelPBar itself. In that case neither the viewer nor
            ' the posting file save below runs.
            If Not bmCancelPBar Then
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                imRVWidthReportNumber = 1
            End If
        End If
        ' The posting file of the journal voucher is saved, then copied to the clipboard.
        If Not bmCancelPBar Then qsubSaveJVPostingFile()

        ' samRecord is reset to the layout for the current choice, because the remapping above
        ' overwrote many of its fields.
        modsubUSCsetSamRecord(smUSCchoice)

        If bParAmortizationReport Then
            amCF(2) = amCF(1)
            bParAmortizationReport = False
        End If

        ' The shared report lists and the sort state are emptied so that the next report starts
        ' from nothing.
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""
    End Sub
    ''' <summary>
    ''' Runs only when LabelF9 is visible. It opens the SetupEditPMethods dialog under lock "T",
    ''' then restores the form state that the dialog may change.
    ''' </summary>
    Private Sub psubF9LoadSetupEditPMethods()
        If LabelF9.Visible Then

            ' bmChanged, imCurrent and imWhat, together with the shared graph list, are saved
            ' before the dialog opens and put back after it closes.
            Dim bChanged As Boolean = bmChanged
            Dim iCurrent As Integer = imCurrent
            Dim iWhat As Integer = imWhat

            Dim alGraph As New ArrayList
            If ModListView.alGraph.Count > 0 Then
                alGraph.AddRange(ModListView.alGraph)
                ModListView.alGraph = New ArrayList
            End If

            Me.Cursor = Cursors.WaitCursor

            Call qsubLock("T")
            ' If the lock fails, imError is cleared and the dialog is not opened. The cleanup
            ' after this block runs either way.
            If imError = 0 Then
                Dim ThisForm As Form = New SetupEditPMethods
                bmWasSetupEditCalledFromFieldsScreen = True

                Try
                    ThisForm.ShowDialog(Me)

                Catch exError As Exception
                    Dim smM1 As String = Err.Description & smFeed & smFeed & exError.ToString & smFeed
                    Dim smM2 As String = "An error occurred trying to open (or while operating within) module: " & ThisForm.Name & smFeed
                    qsubInternalError(smM2, smM1)
                Finally
                    ThisForm.Dispose()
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

            ' Clearing these lists makes the next allocation in the report routine reread the
            ' methods and cost centers, which picks up any edits made in the dialog.
            almMethods = New ArrayList
            almCostCenters = New ArrayList

            ' The saved graph entries are available while the font sizes are set, and then the
            ' list is emptied at the end.
            If alGraph.Count > 0 Then
                ModListView.alGraph = New ArrayList
                ModListView.alGraph.AddRange(alGraph)
            Else
                ModListView.alGraph = New ArrayList
            End If

            bmChanged = bChanged
            imCurrent = iCurrent
            imWhat = iWhat

            imRVWidthReportNumber = 1

            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(Me.ListView1)
            psubModColorSetFontSizes()
            ModListView.alGraph = New ArrayList

            Me.Cursor = Cursors.Default
            qsubMoveCursor(alMoveCursorArray)

        End If

    End Sub
    ''' <summary>
    ''' Runs only when LabelF7 is visible. When bmOkayToOpenAndImportAFile is False, it opens the
    ''' chosen file through qsubShell. Otherwise it imports the file and passes the rows to psubF6.
    ''' </summary>
    Private Sub psubF7()
        If LabelF7.Visible Then
            ' usually should just open the file
            Dim OpenFileDlg As New OpenFileDialog
            Dim smReportMess As String = ""

            bTheFileWasImported = False

            Try
                OpenFileDlg = OpenFileDialog1
                ' In demo mode, the dialog defaults to the current directory and Bonds.xls only if
                ' no file has been opened yet. The demo note is shown before the open dialog, or
                ' passed into qfunOpenImport in import mode.
                If qfunTrialDemo() Then
                    If sExcelReportFileNameOpened = "" Then
                        OpenFileDlg.InitialDirectory = System.IO.Directory.GetCurrentDirectory
                        OpenFileDlg.FileName = "Bonds.xls"
                    End If
                    smReportMess = CStr(cmBold) + "Demo Note:" + smFeed
                    smReportMess = CStr(smReportMess) + "Multiple bond files will be listed." + smFeed
                    smReportMess = CStr(smReportMess) + "The system will initially default to and we suggest starting with:" + smFeed
                    smReportMess = CStr(smReportMess) + CStr(cmBold) + OpenFileDlg.FileName + smFeed
                    smReportMess = CStr(smReportMess) + smFeed
                    smReportMess = CStr(smReportMess) + "To view the contents of a file, select " + Chr(34) + "Open a file" + Chr(34) + smFeed
                    smReportMess = CStr(smReportMess) + CStr(cmGreen) + CStr(cmBold) + "Tip!  " + CStr(cmSplit) + "Row 1 column headers contain Excel comments describing column contents and values." + smFeed + smFeed


                End If

                If bmOkayToOpenAndImportAFile = False Then
                    If smReportMess <> "" Then
                        Call qsubOK(smReportMess, "Select a file")
                    End If
                    Dim ClassOpenAFileobject As New ClassOpenAFile
                    OpenFileDlg.Filter = ClassOpenAFileobject.ClassOpenAFileBrowseFilters(2)
                    OpenFileDlg.Title = "Open a file to launch Excel.exe"
                    ' Opening a file only records its name and launches it. No rows are loaded, so
                    ' bTheFileWasImported stays False.
                    If OpenFileDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        sExcelReportFileNameOpened = OpenFileDlg.FileName
                        Me.Cursor = Cursors.AppStarting
                        Me.Refresh()
                        qsubShell(OpenFileDlg.FileName, "", False)
                        bTheFileWasImported = False
                    End If
                Else
                    Try
                        Dim bRowOneHasFieldNames As Boolean = False
                        Dim pf As String = ""

                        alPastedArray = qfunOpenImport(Me, smReportMess, OpenFileDlg, sExcelReportFileNameOpened, bRowOneHasFieldNames, pf, iMaxImportColumns)
                        sExcelReportFileNameOpened = OpenFileDlg.FileName
                        ' bTheFileWasImported is True only during psubF6. This makes pfunPasteData
                        ' return True without reading the clipboard, so the imported alPastedArray
                        ' is kept.
                        If alPastedArray.Count > 0 Then
                            bTheFileWasImported = True
                            Call psubF6()
                            bTheFileWasImported = False
                        End If
                    Catch
                        bTheFileWasImported = False
                        Try
                            Me.Refresh()
                            Call qsubOK("Could not import the file.", "Error")
                        Catch
                        End Try
                    Finally
                        bTheFileWasImported = False
                    End Try
                End If

            Catch
            End Try
        End If
        ' The flag is cleared on every exit path so that a later paste reads the clipboard again.
        bTheFileWasImported = False
        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub


    ''' <summary>
    ''' Returns True without touching alPastedArray when no paste was requested or a file import is
    ''' being processed. Otherwise it loads the clipboard text into alPastedArray through the paste
    ''' file and returns whether that worked.
    ''' </summary>
    Private Function pfunPasteData() As Boolean

        If Not bTheyPasted Then
            pfunPasteData = True
            Exit Function
        End If

        If bTheFileWasImported Then
            pfunPasteData = True
            Exit Function
        End If

        alExcelFileNamesAndSheets = New ArrayList
        Dim ii As Integer
        bThisIsSecondPass = False

        alPastedArray = New ArrayList

        Call qsubDoing(True, "Pasting data")

        Dim bDoit As Boolean = True
        For ii = 1 To 1
            Dim sCode As String = ""

            Try
                ' Non-text clipboard content, or an exception while reading the clipboard, sets
                ' bDoit to False and stores the reason in sCode for the message below.
                If Not System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then
                    sCode = "Clipboard contains other than text data." + smFeed
                    sCode = CType(sCode, String) + "(one Clipboard serves ALL copy functions)" + smFeed
                    bDoit = False
                End If

            Catch ex As System.Exception
                sCode = ex.Message & smFeed
                bDoit = False
            End Try

            If bDoit Then
                ' The clipboard is saved to smUSCcopyfile and read back as rows. On success the
                ' function returns True at once, skipping the panel check at the end.
                bDoit = modDatafunGetClipboardAndSaveToPasteFile(smUSCcopyfile)
                If bDoit Then
                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Importing data")
                    Call qsubDoing(False, "")
                    pfunPasteData = bDoit
                    Exit Function
                End If
            End If
            If bDoit Then
                Dim iData As IDataObject = Clipboard.GetDataObject()

                Try
                    Dim sw As StreamWriter = File.CreateText(modDataFunGetUserFolder(smUSCcopyfile, False))
                    sw.Write(CStr(iData.GetData(DataFormats.StringFormat)))
                    sw.Flush()
                    sw.Close()

                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Pasted date")
                Catch ex As Exception
                    bDoit = False
                    Dim smM1 As String = Err.Description + smFeed + ex.ToString() + smFeed
                    Dim smM2 As String = "Problem pasting clipboard data to disk." + smFeed + smFeed
                    smM2 &= "File: " & CType(smUSCcopyfile, String) & smFeed & smFeed
                    smM2 &= CType(smM1, String) & smFeed
                    ModForm.qsubFileError(smM2)

                End Try

                Call qsubDoing(False, "")
            Else
                ' This branch is reached when the text check or the save fails. The reason, which
                ' is empty when the save only returned False, is followed by a request to paste
                ' again. It is appended to sRTB2, and alPastedArray is left empty.
                alPastedArray = New ArrayList
                sCode = sCode + smFeed + "Please copy data and paste again." + smFeed
                sRTB2 += sCode

                Call qsubDoing(False, "")
                Me.Refresh()

            End If
        Next ii

        ' The progress panel is hidden if it is still visible, so no failure path leaves it
        ' showing.
        If ModForm.qPanelDoing.Visible Then
            Call qsubDoing(False, "")
        End If
        pfunPasteData = bDoit
    End Function
    ''' <summary>
    ''' Field 2 gets the copy-row text, and fields 3 and 4 get "T" or "F" from RB1 and RB8. These
    ''' values overwrite the current samRecord, and the packed line is saved as the single entry
    ''' under "Input Data" in the presets file.
    ''' </summary>
    Private Sub psubSaveInputData()
        samRecord(2) = Me.TboxCopyRow.Text
        If RB1.Checked Then
            samRecord(3) = CStr("T")
        Else
            samRecord(3) = CStr("F")
        End If
        If RB8.Checked Then
            samRecord(4) = CStr("T")
        Else
            samRecord(4) = CStr("F")
        End If

        Dim alToSave As New ArrayList
        alToSave.Add(modPack())

        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alToSave, True)

    End Sub

End Class
