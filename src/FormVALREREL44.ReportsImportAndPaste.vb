' Builds bond reports from the loaded records, imports or pastes spreadsheet data, opens the
' pay-methods setup dialog and saves an input preset. psubF8ThreadSub unpacks each record in
' almRecords into samRecord and rewrites its columns for the chosen report (par amortization,
' interest accrual or the general trial balance). It packs each record into a page list, filters
' and sorts that list, and opens the report view. If the run is not cancelled and the journal is
' included, it goes on to allocation, a journal voucher and the posting file. psubF7 either
' launches a chosen file or imports it into alPastedArray and calls psubF6 while
' bTheFileWasImported is True. pfunPasteData returns True without touching the clipboard while
' that flag is set, and it fills alPastedArray from the clipboard otherwise. The report flags
' below are form-level state that psubF8ThreadSub only reads, except that it clears
' bParAmortizationReport when it finishes.
Partial Public Class FormVALREREL44
    Inherits MasterForm
    ''' <summary>
    ''' Passed to qfunOpenImport on every import in psubF7.
    ''' </summary>
    Dim iMaxImportColumns As Integer
    ''' <summary>
    ''' True only for the span of the psubF6 call after an import that returned rows; it is reset in
    ''' the Catch, in the Finally and at the end of psubF7.
    ''' </summary>
    Dim bTheFileWasImported As Boolean
    ''' <summary>
    ''' Selects the five-column VALREREL12INTERESTAMONET sort and, during accrual, keeps record
    ''' column 3 as it is instead of replacing it with the first piece of column 13.
    ''' </summary>
    Dim bInterestAmoNETreport As Boolean
    ''' <summary>
    ''' When True, the report sorts on columns 41,32 (or 32 alone) instead of 3,9,10,11 and
    ''' bIncludeTheJournal is forced off, so no allocation or journal voucher follows.
    ''' </summary>
    Dim bDoingRowHeaderReport As Boolean
    ''' <summary>
    ''' When False, bmCancelPBar is set after the report view, which skips allocation, the journal
    ''' voucher and the posting file.
    ''' </summary>
    Dim bIncludeTheJournal As Boolean
    ''' <summary>
    ''' The three filter flags below are applied in order, each to the result of the previous one.
    ''' </summary>
    Dim bNewRecordsReport As Boolean
    Dim bZeroBalanceReport As Boolean
    Dim bTakeAllThisMonth As Boolean
    Dim bInterestAccrualReport As Boolean
    ''' <summary>
    ''' Appended as the last dot-separated piece of record column 13 for each accrual record.
    ''' </summary>
    Dim sAccrualJVisFor As String
    ''' <summary>
    ''' Passed to every sort as a title and to the journal voucher; the FASB path appends to it on
    ''' each run.
    ''' </summary>
    Dim sExtraReportTitle As String
    ''' <summary>
    ''' Cleared at the end of psubF8ThreadSub, which also copies amCF(1) into amCF(2).
    ''' </summary>
    Dim bParAmortizationReport As Boolean
    ''' <summary>
    ''' When empty in demo mode, the dialog starts in the current directory with a default file
    ''' name.
    ''' </summary>
    Dim sExcelReportFileNameOpened As String
    Dim bIncludeDetail As Boolean
    ''' <summary>
    ''' Starts True; pfunPasteData does nothing while it is False.
    ''' </summary>
    Dim bTheyPasted As Boolean = True

    ''' <summary>
    ''' Runs the report pipeline end to end: reset shared lists, rework each record, filter, sort,
    ''' view, then optional allocation, journal voucher and posting file, then clear shared report
    ''' state.
    ''' </summary>
    Private Sub psubF8ThreadSub()
        ' Shared lists are emptied so that methods, cost centers and journal lines from an earlier
        ' run are not reused.
        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        imError = 0
        salPage = New ArrayList
        bmCancelPBar = False
        Me.Cursor = Cursors.WaitCursor

        ' smAPPU and imMaxFields are switched to "PPQ" and 30 only for psubModCustomerPPQ, then
        ' restored, so later unpacking uses the form's own layout.
        Dim smSaveAPPU As String = smAPPU
        Dim iSaveMaxFields As Integer = imMaxFields

        imMaxFields = 30
        smAPPU = "PPQ"
        psubModCustomerPPQ()
        smAPPU = smSaveAPPU
        imMaxFields = iSaveMaxFields

        modsubInitializeExtraBondFields()

        qsubPBar(-1, almRecords.Count, "Building report records ....")

        Dim i As Integer
        Dim alPage As New ArrayList
        ' For these two reports amCF(2) holds the from date and amCF(1) the through date; par
        ' amortization restores amCF(2) from amCF(1) at the end.
        If bParAmortizationReport Or bInterestAccrualReport Then
            amCF(2) = sWasDate
            amCF(1) = sParAmortizeThruDate
        End If
        ' Schedule lines are summed when their month lies from sMinYYMM through sMaxYYMM, compared
        ' as strings; the loop stops at the first later month, so it relies on schedules being in
        ' date order.
        Dim sMaxYYMM As String = modDateYYMM(sParAmortizeThruDate)
        Dim sMinYYMM As String = modDateYYMM(sWasDate)
        For i = 0 To almRecords.Count - 1
            ' The progress bar and the cancel check run only on every 25th record (i = 24, 49,
            ' ...), so a cancel takes effect at the next such record.
            If (i + 1) Mod 25 = 0 Then
                qsubPBar(i + 1, 0, " ")
                If bmCancelPBar Then Exit For
            End If
            modUnpack(almRecords(i))
            If bParAmortizationReport = False Then
                Select Case smUSCchoice
                    Case "13", "40", "44", "49"
                        If bInterestAccrualReport Then
                            ' Column 13 holds dot-separated pieces; pieces 0, 1 and 2 are used
                            ' below, so it must have at least three or an index error is raised.
                            Dim asX() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                            Dim smThisStuff As String = samRecord(3)
                            ' Both branches below overwrite this start value with
                            ' sParAmortizeThruDate.
                            Dim sThrough As String = amCF(2)
                            If bInterestAmoNETreport Then
                                sThrough = sParAmortizeThruDate
                            Else
                                sThrough = sParAmortizeThruDate
                                samRecord(3) = asX(0)
                            End If
                            ' The record, with column 3 possibly replaced, is packed here and
                            ' reloaded after the schedule call, so the appends below start from
                            ' this state.
                            Dim x As String = modPack()
                            Dim iSecondPeriodMonthsTheReport As Integer = iSecondPeriodMonths
                            Dim dmCalcInterestTHEREPORT As Decimal = 0
                            Dim smCalcDate As String = samRecord(31)
                            Dim alSched As ArrayList
                            If bInterestAmoNETreport Then
                                alSched = modfunFASBConvertibleBondPaymentStream(False, sThrough, smCalcDate)
                            ElseIf modDateYYMM(amCF(1)) = modDateYYMM(amCF(2)) Then
                                alSched = modfunFASBConvertibleBondPaymentStream(False, sThrough, smCalcDate)
                            Else
                                alSched = modfunFASBConvertibleBondPaymentStream(False, sThrough, smCalcDate)
                            End If

                            ' asJV stays Nothing when the schedule is empty; otherwise it holds
                            ' the last line split, which is the first line past the through month
                            ' or the final line.
                            Dim asJV() As String = Nothing
                            Dim iLoc As Integer = 0
                            ' A bad schedule line ends the loop silently, keeping the interest
                            ' summed up to that point.
                            Try
                                If alSched.Count > 0 Then
                                    For iLoc = 0 To alSched.Count - 1
                                        asJV = Split(alSched(iLoc), cmChar, -1, CompareMethod.Text)
                                        If modDateYYMM(asJV(0)) >= sMinYYMM Then
                                            If modDateYYMM(asJV(0)) > sMaxYYMM Then Exit For
                                            ' Element 2 of each schedule line is summed as
                                            ' interest; for example, lines of 100.00 and 250.50 in
                                            ' range give 350.50.
                                            dmCalcInterestTHEREPORT = dmCalcInterestTHEREPORT + CDec(asJV(2))
                                        End If
                                    Next iLoc
                                End If
                            Catch
                            End Try

                            modUnpack(x)
                            ' Three pieces are added to column 13: the interest formatted with
                            ' thousands separators and two decimals (1234.5 becomes "1,234.50"),
                            ' element 10 of the last schedule line or empty, and sAccrualJVisFor.
                            samRecord(13) &= smdot & Format(dmCalcInterestTHEREPORT, "#,##0.00") & smdot & If(asJV Is Nothing, "", asJV(10)) & smdot & sAccrualJVisFor
                            samRecord(9) = asX(1) 'the GL account!!!! of the INTEREST EXPENSE type
                            samRecord(10) = asX(2)
                            ' Column 3 gets back the value saved before any replacement.
                            samRecord(3) = smThisStuff
                        End If 'If bInterestAccrualReport Then
                        samRecord(14) = samRecord(42) 'next payment amount
                        samRecord(17) = samRecord(29)
                        samRecord(12) = samRecord(22)
                    Case Else
                        ' Types other than 13, 40, 44 and 49 take the next payment from column 19,
                        ' column 17 from column 27, and have no call date.
                        samRecord(14) = samRecord(19)
                        samRecord(17) = samRecord(27)
                        samRecord(12) = ""
                End Select
                'no more adjustments for premium or discount, it is just more amortization (adds to interest expense)
                samRecord(4) = samRecord(8)
                ' Column 8 is cleared after its value moves to column 4.
                samRecord(8) = ""
                samRecord(11) = samRecord(6)
                samRecord(15) = samRecord(1)
            Else
                ' Columns 6 and 29 are kept because both are overwritten below but are written to
                ' columns 11 and 17 at the end.
                Dim smD As String = samRecord(6)
                Dim smE As String = samRecord(29)
                ' Column 2 is converted implicitly, so non-numeric par text raises an exception
                ' that this method does not catch.
                Dim dParVal As Double = samRecord(2)
                samRecord(4) = "0.00"
                samRecord(5) = Format(dParVal, "#,##0.00")
                samRecord(6) = "P"
                samRecord(8) = samRecord(5)
                ' Columns 27 and 29 get twice the par; par 1000 gives "2,000.00", which makes the
                ' check on column 29 below true for any positive par.
                samRecord(27) = Format(dParVal * 2, "#,##0.00")
                samRecord(28) = "100.00"
                samRecord(29) = samRecord(27)
                ' Element 3 of each straight-line schedule line in the month range is summed into
                ' column 24.
                Dim alSched As ArrayList = modfunFASBConvertibleBondStraightLinePaymentStream(False, sParAmortizeThruDate, samRecord(31))

                Try
                    Dim dmPayments As Double
                    If alSched.Count > 0 Then
                        Dim asJV() As String
                        Dim iLoc As Integer
                        dmPayments = 0
                        For iLoc = 0 To alSched.Count - 1
                            asJV = Split(alSched(iLoc), cmChar, -1, CompareMethod.Text)
                            If modDateYYMM(asJV(0)) >= sMinYYMM Then
                                If modDateYYMM(asJV(0)) > sMaxYYMM Then Exit For
                                dmPayments = dmPayments + CDec(asJV(3))
                            End If
                        Next iLoc
                        ' Column 24 is written only when the schedule has lines; a parse error
                        ' inside leaves it unchanged.
                        samRecord(24) = Format(dmPayments, "#,##0.00")
                    End If
                Catch
                End Try


                ' Column 28 stays "0" unless the through month is before the estimated sale month.
                samRecord(28) = "0"
                If CDbl(samRecord(29)) > 0 Then
                    ' The estimated sale date is column 31 when it is not empty, else column 22.
                    Dim sEstimatedSaleDate As String = samRecord(22)
                    If samRecord(31) <> "" Then
                        sEstimatedSaleDate = samRecord(31)
                    End If
                    If modDateYYMM(sParAmortizeThruDate) < modDateYYMM(sEstimatedSaleDate) Then
                        ' The time from the through date to the sale date is computed by
                        ' modCalcTime with mode 1 and stored in column 28.
                        Dim dAnniversaryTime As Double = modCalcTime(modGetDate(sParAmortizeThruDate, True), modGetDate(sEstimatedSaleDate, True), 1)
                        samRecord(28) = dAnniversaryTime
                    End If
                End If
                samRecord(12) = samRecord(22) 'major assumption call date = maturity date!
                samRecord(4) = samRecord(2) 'par, this column is to be the basis to calc with, J amount
                samRecord(17) = smE '29, the original J amount column
                samRecord(5) = "0.00"
                samRecord(15) = samRecord(1)
                samRecord(11) = smD
                ' Column 13 must have at least five dot-separated pieces; pieces 3 and 4 become
                ' columns 9 and 10.
                Dim asT() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                samRecord(9) = asT(3)
                samRecord(10) = asT(4)
            End If
            Dim p As Integer = 0
            ' The single-pass loop lets Exit For skip the Add: with RB9 checked, records whose
            ' column 3 month is after the through month are left off the page.
            For p = 1 To 1
                If RB9.Checked Then
                    If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then
                        Exit For
                    End If
                End If
                alPage.Add(modPack)
            Next p
        Next i
        ' A count past the total marks the progress bar as finished.
        qsubPBar(almRecords.Count + 1, 0, " ")
        If bmCancelPBar = False Then
            'make sure to filter only critical records by qualifiers!!!
            If bNewRecordsReport Then alPage = pfunModReportNewRecordsOnly(alPage, sCalcDate)
            If bZeroBalanceReport Then alPage = pfunModReportZeroBalanceRecordsOnly(alPage)
            If bTakeAllThisMonth Then alPage = pfunModReportTakeAllThisMonth(alPage)
            imRVWidthReportNumber = 2 'modListView start with this bond report at this width, etc.
            Try
                Dim sMessage As String
                ' With nothing to report, a message is shown and the run is cancelled, so no
                ' report view, allocation or journal follows.
                If alPage.Count = 0 Then
                    'nothing to report
                    psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    psubmodLVUpdatePbar(3, "", 11, 0)
                    sMessage = "No records meet the requirements." & smFeed
                    qsubOK(sMessage, "Nothing to report")
                    bmCancelPBar = True
                ElseIf bInterestAccrualReport Or bParAmortizationReport Then
                    'last 2 columns are 9 and 10
                    If bParAmortizationReport Then
                        ' Sorted on 3,9,10 and subtotaled on 9,10; the report view is set to width
                        ' layout 3.
                        modReportingSortWork(alPage, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                        'adjust the grid
                        imRVWidthReportNumber = 3
                    ElseIf bInterestAmoNETreport Then
                        'use the amortization price columns in this special 5 column report wide
                        imRVWidthReportNumber = 5
                        Dim sIssue As String = ""
                        Dim sMETHOD As String = "41"
                        ' When VALREREL53 is active, the issue sort key is empty and only column 41 is
                        ' used for the method.
                        If bmVALREREL53IsActive = False Then
                            sIssue = "41,32"
                            sMETHOD = "41,32"
                        End If
                        modReportingSortWork(alPage, sIssue, sMETHOD, "VALREREL12INTERESTAMONET", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                    Else
                        modReportingSortWork(alPage, "3,9,10", "9,10", "USCBONDACCRUAL", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                        'adjust the grid
                        imRVWidthReportNumber = 4
                    End If
                Else
                    Select Case smUSCchoice
                        Case "13", "44"
                            ' On the RB6 path the discount-is-income flag is turned off unless
                            ' issue costs are being reported.
                            If RB6.Checked AndAlso bDoingIssueCosts = False Then
                                bFASBDiscountIsIncome = False  'reset the default back to expense 3/18/21
                            End If
                            ' The title suffix is appended, so it repeats if the same form runs
                            ' this path more than once.
                            If bDoingIssueCosts Then sExtraReportTitle &= "  Column O, Costs" Else sExtraReportTitle &= "  Premiums and Discounts"
                    End Select
                    If bDoingRowHeaderReport = False Then
                        modReportingSortWork(alPage, "3,9,10,11", "9,10,11", "USCFASBTB", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                    Else
                        Dim sIssue As String = ""
                        Dim sMETHOD As String = "32"
                        If bmVALREREL53IsActive = False Then
                            sIssue = "41,32"
                            sMETHOD = "41,32"
                        End If
                        modReportingSortWork(alPage, sIssue, sMETHOD, "USCFASBTB", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                        'override below
                        bIncludeTheJournal = False
                    End If
                End If
            Catch ex As Exception
                ' Any error while filtering or sorting is reported and cancels the rest of the
                ' run.
                Dim sMsg As String = ex.ToString & smFeed
                qsubInternalError("An error occurred while building the report." & smFeed, sMsg)
                bmCancelPBar = True
            End Try
        End If

        ' The local page list is discarded before the report view opens.
        alPage = New ArrayList
        If bmCancelPBar = False Then
            ' Printer and landscape flags are saved, forced to landscape on screen for the view,
            ' then restored, and the width layout goes back to 1.
            Dim bD As Boolean = bmReportPrinter
            Dim bE As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            qfunOpenAForm(FPBarForm, "REPORTVIEW")
            imRVWidthReportNumber = 1
            bmReportPrinter = bD
            bmLandscape = bE
        End If

        ' modReportingClear runs whether or not the report was cancelled.
        modReportingClear() 'clear all routines for sorts etc.

        If bIncludeTheJournal = False Then
            bmCancelPBar = True
        End If

        ' Allocation runs only when it is enabled and nothing has cancelled the run.
        If bmCancelPBar = False And bmAllocate Then

            'check the methods list and process anything needed
            If almMethods.Count = 0 Then modAllocateReadMasterMethods()

            'check the cost centers
            If imError = 0 Then
                If almCostCenters.Count = 0 Then modAllocateReadCostCenters()
            End If

            If imError = 0 Then
                bmDidAnyAllocationsOccur = False
                smJVLineDebits = ""
                ' Three title lines are added, matching imTitleLines = 3.
                salPage.Add(samCompanies(0, 4))
                salPage.Add("As of: " & Date.Now)
                salPage.Add("In, Out = counters for system purposes only.")
                imTitleLines = 3
                almJVArray = modfunAllocateAllocate(almJVArray, False, True)
                If bmDidAnyAllocationsOccur Then
                    salPage.Add(" ")
                    ' The allocation report is shown on screen only, using width layout 9, and
                    ' only when it has columns; the page list is then emptied.
                    Dim bAllocPrinterHold As Boolean = bmReportPrinter
                    bmReportPrinter = False
                    salPage.Add(" ")

                    If MLVColumns.Count > 0 Then
                        imRVWidthReportNumber = 9 'only need the last at this point
                        qfunOpenAForm(FPBarForm, "REPORTVIEW")
                        imRVWidthReportNumber = 1 'only need the last at this point
                    End If
                    bmReportPrinter = bAllocPrinterHold
                    salPage = New ArrayList
                End If
            End If

        End If

        ' imError is reset so that an allocation error does not block the journal voucher.
        imError = 0
        'check that the process was not cancelled

        If bmCancelPBar = False Then
            ' The journal voucher can itself cancel the run; its view opens only if it does not.
            modJVCreateALittleJournalVoucher(sExtraReportTitle)
            If bmCancelPBar = False Then
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                imRVWidthReportNumber = 1
            End If
        End If


        If bmCancelPBar = False Then
            ' The posting file of the journal voucher is saved, then copied to the clipboard.
            qsubSaveJVPostingFile()
        End If
        ' The record layout for the current USC choice is set again, since the loop above rewrote
        ' samRecord.
        modDocVALREREL.modsubUSCsetSamRecord(smUSCchoice)
        ' Par amortization restores amCF(2) from the through date and clears its flag, so the next
        ' run defaults to another report.
        If bParAmortizationReport Then
            amCF(2) = amCF(1)
            bParAmortizationReport = False
        End If
        ' Shared report-view state is cleared so that the next report starts empty.
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList 'to hold the column names for junked screen (misc folder)
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""
    End Sub
    ''' <summary>
    ''' Opens the pay-methods setup dialog modally, then restores the form state the dialog may
    ''' change and forces methods and cost centers to be read again.
    ''' </summary>
    Private Sub psubF9LoadSetupEditPMethods()
        If LabelF9.Visible Then
            ' bmChanged, imCurrent, imWhat and the graph contents are saved here and put back
            ' after the dialog closes.
            Dim bX As Boolean = bmChanged
            Dim iX As Integer = imCurrent
            Dim iW As Integer = imWhat
            Dim alGraphTemp As New ArrayList
            If alGraph.Count > 0 Then
                alGraphTemp.AddRange(alGraph)
                alGraph = New ArrayList
            End If
            Me.Cursor = Cursors.WaitCursor
            ' The "T" lock must succeed (imError 0) for the dialog to open; otherwise the error is
            ' cleared and the dialog is skipped.
            qsubLock("T")
            If imError = 0 Then
                Dim Fancy As Form = New SetupEditPMethods()
                ' This flag is True only while the dialog is open.
                bmWasSetupEditCalledFromFieldsScreen = True
                Try
                    Fancy.ShowDialog(Me)
                Catch ex As Exception
                    Dim sMsg As String
                    sMsg = Err.Description & smFeed & smFeed
                    sMsg = sMsg & ex.ToString & smFeed
                    qsubInternalError("An error occurred trying to open (or while operating within) module: " & Fancy.Name & smFeed, sMsg)
                Finally
                    ' The dialog is disposed and the lock released even if it throws; an unlock
                    ' error is ignored.
                    Fancy.Dispose()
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
            'start over
            almMethods = New ArrayList
            almCostCenters = New ArrayList
            If alGraphTemp.Count > 0 Then
                alGraph = New ArrayList
                alGraph.AddRange(alGraphTemp)
            Else
                alGraph = New ArrayList
            End If
            bmChanged = bX
            imCurrent = iX
            imWhat = iW
            imRVWidthReportNumber = 1 'ONLY 9 WIDTH IS USED THIS by allocation, but, reset to 1 to cover wild cards!
            ' Font sizes are reapplied to ListView1 only.
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(ListView1)
            psubModColorSetFontSizes()
            alGraph = New ArrayList 'reinitialize the G2 text area graph

            Me.Cursor = Cursors.Default
            qsubMoveCursor(alMoveCursorArray)
        End If
    End Sub

    ''' <summary>
    ''' Depending on bmOkayToOpenAndImportAFile, either lets the user pick a file and launches it,
    ''' or imports a file into alPastedArray and passes it to psubF6.
    ''' </summary>
    Private Sub psubF7()
        If LabelF7.Visible Then
            Dim ofdIn As New OpenFileDialog
            Dim sMsg As String = ""
            bTheFileWasImported = False
            Try
                ' The form's own dialog replaces the new one, so the last folder and file name
                ' carry over between calls.
                ofdIn = OpenFileDialog1
                ' In demo mode a note is built; it is shown only on the browse-and-launch branch.
                If qfunTrialDemo() Then
                    If sExcelReportFileNameOpened = "" Then
                        ofdIn.InitialDirectory = System.IO.Directory.GetCurrentDirectory()
                        ofdIn.FileName = "Bonds.xls"
                    End If
                    sMsg = cmBold & "Demo Note:" & smFeed & "Multiple bond files will be listed." & smFeed
                    sMsg = sMsg & "The system will initially default to and we suggest starting with:" & smFeed
                    sMsg = sMsg & cmBold & ofdIn.FileName & smFeed & smFeed
                    sMsg = sMsg & "To view the contents of a file, select ""Open a file""" & smFeed
                    sMsg = sMsg & cmGreen & cmBold & "Tip!  " & cmSplit & "Row 1 column headers contain Excel comments describing column contents and values." & smFeed & smFeed
                End If
                'branching:
                'if not a file from the imports list then "Open a file" to see
                'if a file from the imports list, then open and import it
                If bmOkayToOpenAndImportAFile = False Then

                    If sMsg <> "" Then
                        qsubOK(sMsg, "Select a file")
                    End If

                    Dim OAF As New ClassOpenAFile
                    ' The browse filter comes from entry 2 of ClassOpenAFileBrowseFilters.
                    ofdIn.Filter = OAF.ClassOpenAFileBrowseFilters(2)
                    ofdIn.Title = "Open a file to launch Excel.exe"
                    If ofdIn.ShowDialog() = DialogResult.OK Then
                        sExcelReportFileNameOpened = ofdIn.FileName
                        Me.Cursor = Cursors.AppStarting
                        Me.Refresh()
                        ' The chosen file is launched with qsubShell; nothing is imported on this
                        ' branch.
                        qsubShell(ofdIn.FileName, "", False)
                        bTheFileWasImported = False
                    End If

                Else
                    Try
                        Try
                            Dim bPasteAdjustAllocate As Boolean = False
                            Dim sPastePath As String = ""
                            ' qfunOpenImport fills alPastedArray; psubF6 runs only when at least
                            ' one row came back, with bTheFileWasImported set so that
                            ' pfunPasteData leaves the array alone.
                            alPastedArray = qfunOpenImport(Me, sMsg, ofdIn, sExcelReportFileNameOpened, bPasteAdjustAllocate, sPastePath, iMaxImportColumns)
                            sExcelReportFileNameOpened = ofdIn.FileName
                            If alPastedArray.Count > 0 Then
                                bTheFileWasImported = True
                                psubF6()
                                bTheFileWasImported = False
                            End If
                        Catch
                            ' Any import failure shows one message, and an error while showing it
                            ' is ignored.
                            bTheFileWasImported = False
                            Try
                                Me.Refresh()
                                qsubOK("Could not import the file.", "Error")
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
        ' The flag, the cursor and the saved cursor position are reset whichever branch ran.
        bTheFileWasImported = False
        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    ''' <summary>
    ''' Fills alPastedArray from the clipboard text through the paste file smUSCcopyfile and returns
    ''' whether that succeeded; it returns True without work when pasting is off or a file import is
    ''' in progress.
    ''' </summary>
    Private Function pfunPasteData() As Boolean
        pfunPasteData = True
        If bTheyPasted = False Then Exit Function
        If bTheFileWasImported Then Exit Function
        ' The list of imported file names and sheets is cleared so that pasted data is not tied to
        ' an earlier import.
        moddata.alExcelFileNamesAndSheets = New ArrayList
        bThisIsSecondPass = False
        Dim bok As Boolean
        alPastedArray = New ArrayList
        qsubDoing(True, "Pasting data")
        Dim i As Integer
        bok = True
        ' The single-pass loop holds the paste steps in one block.
        For i = 1 To 1
            Dim smHeader As String = ""
            'need text for import all formats here, not just the SINGLE values format per the paste code
            Try
                ' Only text can be pasted; any other clipboard content, or an error reading the
                ' clipboard, sets bok False with a reason in smHeader.
                If Not System.Windows.Forms.Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then
                    smHeader = "Clipboard contains other than text data." & smFeed
                    smHeader = smHeader & "(one Clipboard serves ALL copy functions)" & smFeed
                    bok = False
                End If
            Catch ex As Exception
                smHeader = ex.Message & smFeed
                bok = False
            End Try

            'test pasting with imports module format as file path and names available
            If bok Then
                ' The clipboard is saved to the paste file and read back as rows; on success the
                ' method returns at once.
                bok = modDatafunGetClipboardAndSaveToPasteFile(smUSCcopyfile)
                If bok Then
                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Importing data")
                    qsubDoing(False, "")
                    pfunPasteData = bok
                    Exit Function
                End If
            End If

            If bok Then

                'start up stream reader etc.
                Dim stm As System.IO.StreamWriter
                Dim dataob As System.Windows.Forms.IDataObject = System.Windows.Forms.Clipboard.GetDataObject()
                Try
                    'the gateway to data; readers and stream readers use the file handle setup by stream writers
                    stm = System.IO.File.CreateText(modDatafunGetUserFolder(smUSCcopyfile, False))
                    stm.Write(CStr(dataob.GetData(DataFormats.StringFormat)))
                    stm.Flush()
                    stm.Close()
                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Pasted date")
                Catch ex As Exception
                    bok = False
                    Dim sMsg As String
                    sMsg = Err.Description & smFeed & ex.ToString & smFeed
                    sMsg = "Problem pasting clipboard data to disk." & smFeed & smFeed & "File: " & smUSCcopyfile & smFeed & smFeed & sMsg & smFeed
                    moddata.ModForm.qsubFileError(sMsg)
                End Try
                qsubDoing(False, "")
            Else
                ' When the clipboard is not text or saving it failed, the array is left empty and
                ' a message is added to sRTB2; after a failed save smHeader is empty, so only the
                ' request to copy again is added.
                alPastedArray = New ArrayList
                smHeader &= smFeed & "Please copy data and paste again." & smFeed
                sRTB2 &= smHeader
                qsubDoing(False, "")
                Me.Refresh()
            End If
        Next
        ' The progress panel is hidden if any path left it showing.
        If moddata.ModForm.qPanelDoing.Visible Then qsubDoing(False, "")
        pfunPasteData = bok
    End Function

    ''' <summary>
    ''' Writes the copy-row text and two radio-button states into columns 2 to 4 of the current
    ''' record, packs it and saves it as the single row of the presets file.
    ''' </summary>
    Private Sub psubSaveInputData()
        'temp to init and save input sample for VALREREL13
        samRecord(2) = TboxCopyRow.Text  '2 for most of them except 50 Col A
        ' RB1 and RB8 are stored as "T" or "F" in columns 3 and 4.
        If RB1.Checked Then samRecord(3) = "T" Else samRecord(3) = "F" 'called and removed (a/k/a retired), interest not paid off big one
        If RB8.Checked Then samRecord(4) = "T" Else samRecord(4) = "F"
        Dim alOut As New ArrayList
        alOut.Add(modPack)
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alOut, True)
    End Sub

End Class
