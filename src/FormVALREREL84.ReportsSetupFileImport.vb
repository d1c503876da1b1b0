' Turns the loaded records into report rows and shows them, then may run cost-center allocation, a
' journal voucher and a posting upload file. It also handles a setup-edit dialog and opening or
' importing a spreadsheet. psubF8ThreadSub unpacks each entry of almRecords into the shared
' samRecord fields, remaps or recomputes fields according to the report flags held in this class's
' fields, and repacks the rows, which are then filtered, sorted and sent to a report view. psubF7
' either hands a chosen file to qsubShell or imports it into alPastedArray and calls psubF6 while
' bTheFileWasImported is True. Much of the work runs through shared state (samRecord, amCF,
' salPage and the bm flags), so values are saved and restored around the calls that change them.
#Region "Directives"

Option Explicit On

#End Region

#Region "Imports"

Imports System.IO.File

#End Region

Partial Public Class FormVALREREL84
    Inherits MasterForm

    ''' <summary>
    ''' psubF7 uses this dialog instance for both opening and importing, so the file name and filter
    ''' set on it carry over from one call to the next.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

#Region "Variable Declarations"
    ''' <summary>
    ''' Handed to qfunOpenImport together with the dialog when a file is imported.
    ''' </summary>
    Dim iMaxImportColumns As Integer
    ''' <summary>
    ''' True only while psubF6 runs after an import that produced at least one row; every other path
    ''' in psubF7 sets it back to False.
    ''' </summary>
    Dim bTheFileWasImported As Boolean
    ''' <summary>
    ''' In the interest-accrual path this chooses a stream call made without
    ''' bmCalculatingBondInterestAccrual set, and the VALREREL12INTERESTAMONETcostbasis report
    ''' layout with width number 5.
    ''' </summary>
    Dim bInterestAmoNETreport As Boolean
    Dim bDoingRowHeaderReport As Boolean
    ''' <summary>
    ''' For choices 13 and 44 this picks the "Column O, Costs" title suffix and keeps
    ''' bFASBDiscountIsIncome unchanged.
    ''' </summary>
    Dim bDoingIssueCosts As Boolean
    ''' <summary>
    ''' When False after the report view, bmCancelPBar is forced True, so allocation, the journal
    ''' voucher and the posting file are all skipped.
    ''' </summary>
    Dim bIncludeTheJournal As Boolean
    ''' <summary>
    ''' The three flags below apply their filters in this order: new records, then zero balance,
    ''' then take-all-this-month, and each one replaces the record list.
    ''' </summary>
    Dim bNewRecordsReport As Boolean
    Dim bZeroBalanceReport As Boolean
    Dim bTakeAllThisMonth As Boolean
    ''' <summary>
    ''' Selects the bond interest-accrual path for choices 80 and 84, which appends computed
    ''' interest to field 13.
    ''' </summary>
    Dim bInterestAccrualReport As Boolean
    ''' <summary>
    ''' Appended as the last dot-separated part of field 13 in the interest-accrual path.
    ''' </summary>
    Dim sAccrualJVisFor As String
    Dim sExtraReportTitle As String
    ''' <summary>
    ''' Reset to False at the end of psubF8ThreadSub, at the same point where amCF(2) is set back to
    ''' amCF(1).
    ''' </summary>
    Dim bParAmortizationReport As Boolean
    ''' <summary>
    ''' Empty until a file is chosen; while empty, psubF7 sets the default directory and file name
    ''' and adds the suggested-file hint.
    ''' </summary>
    Dim sExcelReportFileNameOpened As String
    Dim bIncludeDetail As Boolean
    ''' <summary>
    ''' Start of the reporting window; copied into amCF(2) and used as the lower month bound when
    ''' stream rows are summed.
    ''' </summary>
    Dim sWasDate As String
    ''' <summary>
    ''' Passed to the new-records-only filter.
    ''' </summary>
    Dim sCalcDate As String
#End Region

#Region "  Sub Recalculate()"
    ''' <summary>
    ''' Builds report rows from almRecords, applies the optional filters, sorts them and opens the
    ''' report view; unless cancelled or the journal is excluded, it then allocates, builds and
    ''' shows a journal voucher, and saves, copies and shows the posting file. bmCancelPBar is the
    ''' single switch that stops every later stage: it is set by the progress bar, by an empty
    ''' result, by an exception, or when bIncludeTheJournal is False.
    ''' </summary>
    Private Sub psubF8ThreadSub()

        ' These lists are cleared on every run, so the allocation stage further down reloads
        ' methods and cost centers, because it reads them only when the lists are empty.
        almJVLineAmounts = New ArrayList()
        almJVArray = New ArrayList()
        almMethods = New ArrayList()
        almCostCenters = New ArrayList()
        imError = 0

        salPage = New ArrayList

        bmCancelPBar = False
        ModInvokeDelegates.ModInvokeFormStep(Me, Sub() Cursor = Cursors.WaitCursor)
        ' psubModCustomerPPQ runs with smAPPU = "PPQ" and 30 fields; the caller's values are put
        ' back straight afterwards.
        Dim sSaveApp As String = smAPPU
        Dim iMaxFields As Integer = imMaxFields

        imMaxFields = 30
        smAPPU = "PPQ"
        psubModCustomerPPQ()
        smAPPU = sSaveApp
        imMaxFields = iMaxFields

        saShortFName(29) = smVALREREL80BookValue
        modsubInitializeExtraBondFields()

        bmAllowPBarToCancel = True
        ' The progress bar total is the record count, and it is advanced every 25 records in the
        ' loop.
        qsubPBar(-1, almRecords.Count, "Building report records ....")

        Dim i As Integer
        Dim alReportRecords As New ArrayList
        Dim aRec As String
        ' For these two reports amCF(2) holds the window start and amCF(1) the thru date; only the
        ' par-amortization path puts amCF(2) back at the end.
        If bParAmortizationReport Or bInterestAccrualReport Then
            amCF(2) = sWasDate
            amCF(1) = sParAmortizeThruDate
        End If
        ' A stream row counts when its month is at least sFromDateYYMM and no later than
        ' sCalcDateYYMM.
        Dim sCalcDateYYMM As String = modDateYYMM(sParAmortizeThruDate)
        Dim sFromDateYYMM As String = modDateYYMM(sWasDate)

        For i = 0 To almRecords.Count - 1
            ' Progress is updated and cancellation checked only on every 25th record (i = 24, 49,
            ' ...), so a cancel can take effect up to 24 records late.
            If (i + 1) Mod 25 = 0 Then
                qsubPBar(i + 1, 0, " ")
                If bmCancelPBar Then Exit For
            End If

            ' Loads the packed record into samRecord; the fields edited below are packed again by
            ' modPack when the row is added.
            modUnpack(almRecords(i))
            Dim j As Integer

            If Not bParAmortizationReport Then
                ' Choices 80 and 84 map bond fields (42, 29, 51) into the report columns; any
                ' other choice maps fields 19 and 27 and blanks field 12.
                Select Case smUSCchoice
                    Case "80", "84"
                        If bInterestAccrualReport Then
                            ' Field 13 is split before anything is appended to it; parts 1 and 2
                            ' end up in fields 9 and 10.
                            Dim aVals() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                            Dim sMRB As String = samRecord(3) '083007 Hold Date to get rid of it's second period stuff
                            Dim sToDate As String = amCF(2)
                            If bInterestAmoNETreport Then
                                sToDate = sParAmortizeThruDate
                            Else
                                sToDate = sParAmortizeThruDate 'Comming Reporting Period
                            End If

                            ' The whole record is snapshotted because the stream call runs with
                            ' fields 1, 29 and 16 replaced; modUnpack(sSavePack) restores every
                            ' field before the results are written.
                            Dim sSavePack As String = modPack()
                            Dim iCalcEachPeriod As Integer = iSecondPeriodMonths '1 = day amortization per day, 3 = Quarterly (get 3 months of interest per day)
                            Dim dInterest As Decimal = 0
                            Dim sSaveSHDate As String = samRecord(31)
                            Dim sSave1 As String = samRecord(1)
                            Dim sSave29 As String = samRecord(29)
                            Dim sSave16 As String = samRecord(16)

                            ' For the stream calculation, the principal-based fields 40, 33 and 34
                            ' stand in for fields 1, 29 and 16.
                            samRecord(1) = samRecord(40) 'Bond Principle Amount must be used instead of converted to equity rate.
                            samRecord(29) = samRecord(33) 'Bond Principle Amount regardless of "Book Balance here"
                            samRecord(16) = samRecord(34) 'Value pass to modCalculateNewBalance.
                            Dim alBondStream As ArrayList
                            ' Outside the AMO-net report, bmCalculatingBondInterestAccrual is True
                            ' only for the duration of the stream call; both month branches make
                            ' the same call.
                            If bInterestAmoNETreport Then
                                alBondStream = modfunFASBConvertibleBondPaymentStream(False, sToDate, sSaveSHDate)
                            Else
                                bmCalculatingBondInterestAccrual = True 'in modfunFASBConverttible cost basis
                                If modDateYYMM(amCF(1)) = modDateYYMM(amCF(2)) Then
                                    alBondStream = modfunFASBConvertibleBondPaymentStream(False, sToDate, sSaveSHDate)
                                Else
                                    alBondStream = modfunFASBConvertibleBondPaymentStream(False, sToDate, sSaveSHDate)
                                End If
                                bmCalculatingBondInterestAccrual = False 'in modfunFASBConverttible cost basis
                            End If
                            samRecord(1) = sSave1
                            samRecord(29) = sSave29
                            samRecord(16) = sSave16

                            ' aVal keeps the split of the last stream row read, and its part 10 is
                            ' appended to field 13.
                            Dim aVal() As String = Nothing 'to eliminate blur IDE warning that it may not be defined.
                            ' Sums column 2 of each row inside the window and stops at the first
                            ' row past the thru month, so rows are expected in date order.
                            ' Example: rows for Jan, Feb, Mar and Apr with a Jan–Mar window add
                            ' three amounts and exit on Apr. Any error is swallowed, leaving the
                            ' partial sum.
                            Try
                                If alBondStream.Count > 0 Then
                                    Dim ii As Integer
                                    For ii = 0 To alBondStream.Count - 1
                                        aVal = Split(alBondStream(ii), cmChar, -1, CompareMethod.Text) 'already the value for the PER period.
                                        Dim sVal0 As String = alBondStream(ii)
                                        If modDateYYMM(aVal(0)) >= sFromDateYYMM Then
                                            If modDateYYMM(aVal(0)) > sCalcDateYYMM Then Exit For
                                            dInterest += CDec(aVal(2))
                                        End If
                                    Next
                                End If
                            Catch
                            End Try
                            modUnpack(sSavePack)
                            ' Field 13 gains three parts: the interest formatted as "#,##0.00"
                            ' (for example 1234.5 gives "1,234.50"), aVal(10) or an empty string
                            ' when no row was read, and sAccrualJVisFor.
                            samRecord(13) &= smdot & Format(dInterest, "#,##0.00") & smdot & If(aVal Is Nothing, "", aVal(10)) & smdot & sAccrualJVisFor
                            samRecord(9) = aVals(1) 'interest expense
                            samRecord(10) = aVals(2) 'principle Expense
                            samRecord(3) = sMRB 'hold Maturity date (which is SHDATE) so do not clear out second period stuff (sSave1)
                            ' A surplus date whose month falls outside the window sets field 36 to
                            ' "0.00".
                            If Trim(samRecord(31)) <> "" Then 'Surplus Date
                                If modDateYYMM(samRecord(31)) < sFromDateYYMM Then
                                    samRecord(36) = "0.00" '083007
                                ElseIf modDateYYMM(samRecord(31)) > sCalcDateYYMM Then
                                    samRecord(36) = "0.00"
                                End If
                            End If
                        End If


                        samRecord(14) = samRecord(42)
                        samRecord(17) = samRecord(29)
                        samRecord(12) = samRecord(51)

                        aRec = samRecord(6)
                        samRecord(6) = aRec.Replace("D", "I").Replace("P", "E")
                    Case Else
                        samRecord(14) = samRecord(19)
                        samRecord(17) = samRecord(27)
                        samRecord(12) = ""
                End Select
                ' Shared remap for every choice: field 8 moves into field 4 and is blanked, field
                ' 6 is copied into field 11, and field 1 is copied into field 15.
                samRecord(4) = samRecord(8)
                samRecord(8) = ""
                samRecord(11) = samRecord(6)
                samRecord(15) = samRecord(1)


            Else 'Paramortization report
                If True Then
                    ' Fields 6 and 29 are held here because they are overwritten below and later
                    ' restored into fields 11 and 17.
                    Dim sT As String = samRecord(6)
                    Dim sR As String = samRecord(29)
                    ' Field 2 is converted from a string; with 1000 it gives field 5 "1,000.00",
                    ' field 27 "2,000.00", field 28 "100.00", and field 29 set equal to field 27.
                    Dim dOrg As Double = samRecord(2)
                    samRecord(4) = "0.00"
                    samRecord(5) = Format(dOrg, "#,##0.00")
                    samRecord(6) = "P"
                    samRecord(8) = samRecord(5)
                    samRecord(27) = Format(2 * dOrg, "#,##0.00")
                    samRecord(28) = "100.00"
                    samRecord(29) = samRecord(27)

                    ' The straight-line stream runs through the thru date, using surplus date 31,
                    ' while the overwritten fields above are in place.
                    Dim alBondStream As ArrayList = modfunFASBConvertibleBondStraightLinePaymentStream(False, sParAmortizeThruDate, samRecord(31))
                    Dim aVal() As String
                    Try
                        ' Adds column 3 of the rows in the window into field 24; if the stream is
                        ' empty or an error occurs, field 24 keeps its previous value.
                        If alBondStream.Count > 0 Then
                            Dim dAmount As Double = 0
                            Dim ii As Integer
                            For ii = 0 To alBondStream.Count - 1
                                aVal = Split(alBondStream(ii), cmChar, -1, CompareMethod.Text) 'already the value for the PER period.
                                If modDateYYMM(aVal(0)) >= sFromDateYYMM Then
                                    If modDateYYMM(aVal(0)) > sCalcDateYYMM Then Exit For
                                    dAmount += CDec(aVal(3))
                                End If
                            Next
                            samRecord(24) = Format(dAmount, "#,##0.00")
                        End If
                    Catch
                    End Try

                    ' Field 29 now holds twice the original amount, so the days value is computed
                    ' only when that amount is positive and the thru month is before the check
                    ' month; otherwise field 28 stays "0".
                    samRecord(28) = "0"
                    If CDbl(samRecord(29)) > 0 Then
                        ' The check date is surplus date 31 when it is present, otherwise field
                        ' 22.
                        Dim sCheckDate As String = samRecord(22)
                        If samRecord(31) <> "" Then sCheckDate = samRecord(31)
                        If modDateYYMM(sParAmortizeThruDate) < modDateYYMM(sCheckDate) Then
                            Dim dDays As Double = modCalcTime(modGetDate(sParAmortizeThruDate, True), modGetDate(sCheckDate, True), 1)
                            samRecord(28) = CType(dDays, String)
                        End If
                    End If
                    ' Writes the final par-amortization column layout, moving the original amount
                    ' into field 4 and zeroing field 5.
                    samRecord(12) = samRecord(51)
                    samRecord(4) = samRecord(2)
                    samRecord(17) = sR
                    samRecord(5) = "0.00"
                    samRecord(15) = samRecord(1)
                    samRecord(11) = sT

                    ' Field 13 must have at least five dot-separated parts; parts 3 and 4 become
                    ' fields 9 and 10.
                    Dim aABABC() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                    samRecord(9) = aABABC(3)
                    samRecord(10) = aABABC(4)
                Else 'put get-rid-of-all-of-these fields back in if we ever want to use this.
                    samRecord(6) = "3"
                    samRecord(12) = samRecord(51)
                    samRecord(4) = samRecord(2)
                    samRecord(17) = samRecord(29)
                    samRecord(5) = "0.00"
                    samRecord(15) = samRecord(1)
                    samRecord(18) = ""
                    samRecord(19) = "0.00"
                    samRecord(20) = "0"
                    samRecord(8) = ""
                    Dim aABABC() As String = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                    samRecord(9) = aABABC(3)
                    samRecord(10) = aABABC(4)
                    qsubCalcOneRecord(i + 1)
                    Try
                        If samRecord(30) <> "" Then
                            If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) = "*" Then
                                Dim sAmoFrom As String = amCF(1)
                                amCF(1) = amCF(2)
                                qsubCalcOneRecord(i + 1)
                                amCF(1) = sAmoFrom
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

            ' The loop body runs once per record; with RB9 checked, a record whose field 3 month
            ' is after the thru date is left out.
            j = 0
            j = 1
            Do
                If RB9.Checked Then 'through calc date
                    If modDateYYMM(samRecord(3)) > modDateYYMM(sParAmortizeThruDate) Then Exit Do
                End If
                alReportRecords.Add(modPack())
                j += 1
            Loop While j <= 1
        Next i
        ' Drives the bar past its total so it finishes.
        qsubPBar(almRecords.Count + 1, 0, " ")


        ' Filters run only when nothing was cancelled, and each one may shrink the list.
        If bmCancelPBar Then

        Else

            bmAllowPBarToCancel = True

            If bNewRecordsReport Then
                alReportRecords = pfunModReportNewRecordsOnly(alReportRecords, sCalcDate)
            End If

            If bZeroBalanceReport Then
                alReportRecords = pfunModReportZeroBalanceRecordsOnly(alReportRecords)
            End If

            If bTakeAllThisMonth Then
                alReportRecords = pfunModReportTakeAllThisMonth(alReportRecords)
            End If


            ' Width number 2 is the default; the par, accrual and AMO-net layouts change it, and
            ' it is put back to 1 after the view.
            imRVWidthReportNumber = 2

            Try
                bmAllowPBarToCancel = True
                ' An empty result shows a message and sets the cancel flag, which skips the view,
                ' the allocation, the journal voucher and the posting file.
                If alReportRecords.Count = 0 Then
                    psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    psubmodLVUpdatePbar(3, "", 11, 0)
                    Dim sMsg As String = "No records meet the requirements." & smFeed
                    qsubOK(sMsg, "Nothing to report")
                    bmCancelPBar = True
                Else
                    If bInterestAccrualReport Or bParAmortizationReport Then
                        If bParAmortizationReport Then
                            ' The arguments give the visible columns, the sort columns and the
                            ' report key, plus the detail flag, the heading of column 3 and the
                            ' extra title.
                            modReportingSortWork(alReportRecords, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            imRVWidthReportNumber = 3
                        Else
                            If bInterestAmoNETreport Then
                                imRVWidthReportNumber = 5
                                ' When bmVALREREL53IsActive is False, column 41 is added next to
                                ' column 32 in both column lists.
                                Dim s9x10 As String = ""
                                Dim s10 As String = "41"
                                If Not bmVALREREL53IsActive Then
                                    s9x10 = "41,32"
                                    s10 = "41,32"
                                End If
                                modReportingSortWork(alReportRecords, s9x10, s10, "VALREREL12INTERESTAMONETcostbasis", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            Else
                                modReportingSortWork(alReportRecords, "3,9,10", "9,10", "USCBONDACCRUAL", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                                imRVWidthReportNumber = 4
                            End If
                        End If
                    Else
                        ' For choices 13 and 44 a title suffix is appended; with RB6 checked and
                        ' no issue costs, bFASBDiscountIsIncome is set to False.
                        Select Case smUSCchoice
                            Case "13", "44"
                                If RB6.Checked AndAlso Not bDoingIssueCosts Then
                                    bFASBDiscountIsIncome = False
                                End If
                                If bDoingIssueCosts Then
                                    sExtraReportTitle &= "  Column O, Costs"
                                Else
                                    sExtraReportTitle &= "  Premiums and Discounts"
                                End If
                        End Select
                        ' The trial-balance layout sorts on column 30 first, or on column 3 in the
                        ' VALREREL82 variant.
                        If Not bDoingRowHeaderReport Then
                            smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,N,R,R,A"
                            If Not bmVALREREL80isVALREREL82 Then
                                modReportingSortWork(alReportRecords, "30,9,10,11", "9,10,11", "USCFASBTB", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            Else
                                modReportingSortWork(alReportRecords, "3,9,10,11", "9,10,11", "USCFASBTB", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            End If
                        Else
                            ' The row-header layout also turns the journal off, so the run stops
                            ' once the report view closes.
                            Dim sMakeVisibleColumns As String = ""
                            Dim s9x10 As String = "32"
                            If Not bmVALREREL53IsActive Then
                                sMakeVisibleColumns = "41,32"
                                s9x10 = "41,32"
                            End If
                            modReportingSortWork(alReportRecords, sMakeVisibleColumns, s9x10, "USCFASBTB", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                            bIncludeTheJournal = False
                        End If
                    End If
                End If
            Catch ex As Exception
                Dim sMsg As String = ex.ToString & smFeed
                qsubInternalError("An error occurred while building the report." & smFeed, sMsg)
                bmCancelPBar = True
            End Try

        End If
        alReportRecords = New ArrayList
        bmAllowPBarToCancel = False

        If Not bmCancelPBar Then

            ' The view is forced to landscape and non-printer, and the caller's settings are
            ' restored afterwards.
            Dim bDoingReportPrinter As Boolean = bmReportPrinter
            Dim bDoingLandscape As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            bmAllowPBarToCancel = True
            qfunOpenAForm(FPBarForm, "REPORTVIEW")

            imRVWidthReportNumber = 1 '041105
            bmReportPrinter = bDoingReportPrinter
            bmLandscape = bDoingLandscape
        End If


        bmAllowPBarToCancel = False
        modReportingClear()

        ' Excluding the journal reuses the cancel flag to stop allocation, the journal voucher and
        ' the posting file.
        If Not bIncludeTheJournal Then bmCancelPBar = True

        ' Allocation needs both methods and cost centers; each load may set imError, and that
        ' stops the following step.
        If Not bmCancelPBar And bmAllocate Then
            If almMethods.Count = 0 Then modAllocateReadMasterMethods()
            If imError = 0 Then
                If almCostCenters.Count = 0 Then modAllocateReadCostCenters()
            End If
            If imError = 0 Then
                bmDidAnyAllocationsOccur = False
                smJVLineDebits = ""
                ' Three title lines (company name, timestamp and a counter note), which matches
                ' imTitleLines = 3.
                salPage.Add(samCompanies(0, 4))
                salPage.Add("As of: " & Date.Now)
                salPage.Add("In, Out = counters for system purposes only.")
                imTitleLines = 3
                ' The allocation view opens only when an allocation occurred and columns are
                ' present; salPage is reset afterwards.
                almJVArray = modfunAllocateAllocate(almJVArray, False, True)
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
                    salPage = New System.Collections.ArrayList
                End If
            End If
        End If
        ' Cleared so an allocation error does not block the journal voucher.
        imError = 0
        If Not bmCancelPBar Then

            ' Builds the voucher from sExtraReportTitle; it is shown only if building it did not
            ' set the cancel flag.
            modJVCreateALittleJournalVoucher(sExtraReportTitle)
            If Not bmCancelPBar Then
                bmAllowPBarToCancel = True
                smReportViewBigTitle = "Journal Voucher"
                qfunOpenAForm(Me, "REPORTVIEW")
                smReportViewBigTitle = ""
                imRVWidthReportNumber = 1
            End If
        End If


        ' Restores the samRecord layout for the current choice and undoes the par-amortization
        ' window setting.
        modsubUSCsetSamRecord(smUSCchoice)
        If bParAmortizationReport Then
            amCF(2) = amCF(1)
            bParAmortizationReport = False
        End If
        ' Clears the page, column and sort state left over from the report views before the upload
        ' file is built.
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""
        If Not bmCancelPBar Then
            ' The upload lines are saved to the path in samCompanies(0, 17), copied to the
            ' clipboard with smFeed removed from each line, and then shown.
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
            If Not bmCancelPBar Then
                If salPage.Count > 0 Then
                    modDatasubSaveAnyFile(samCompanies(0, 17), "Posting file", salPage, False)
                    Dim alClipBoard As New ArrayList
                    For i = 0 To salPage.Count - 1
                        alClipBoard.Add(CType(salPage(i), String).Replace(smFeed, ""))
                    Next
                    qsubCopyToClipboard(alClipBoard, True, samCompanies(0, 17))
                    bmAllowPBarToCancel = True
                    smReportViewBigTitle = "General Ledger Postings"
                    qsubViewClipboard()
                    smReportViewBigTitle = ""
                    ' Goes through ModInvokeDelegates, the same way the wait cursor was set at the
                    ' start.
                    ModInvokeDelegates.ModInvokeFormStep(Me, AddressOf Refresh)
                End If
            End If
        End If
        bmAllowPBarToCancel = False
    End Sub

#End Region

    ''' <summary>
    ''' Runs only when LabelF9 is visible. It saves bmChanged, imCurrent, imWhat and the graph data,
    ''' locks "T", shows SetupEditPMethods modally, then always disposes the dialog and unlocks
    ''' before restoring the saved values.
    ''' </summary>
    Private Sub psubF9LoadSetupEditPMethods()


        If LabelF9.Visible Then
            Dim bSavebmChanged As Boolean = bmChanged
            Dim iSaveImCurrent As Integer = imCurrent
            Dim iSaveWhat As Integer = imWhat
            Dim alHoldGraphData As New ArrayList
            If alGraph.Count > 0 Then
                alHoldGraphData.AddRange(alGraph)
                alGraph = New ArrayList
            End If
            Me.Cursor = Cursors.WaitCursor
            qsubLock("T")
            ' A nonzero imError after qsubLock skips the dialog and is reset to 0.
            If imError = 0 Then
                Dim FEdit As Form = New SetupEditPMethods
                bmWasSetupEditCalledFromFieldsScreen = True
                Try
                    FEdit.ShowDialog(Me)
                Catch ex As Exception
                    Dim sLogMsg As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                    Dim sMsg As String = "An error occurred trying to open (or while operating within) module: " & FEdit.Name & smFeed
                    qsubInternalError(sMsg, sLogMsg)

                Finally
                    ' Unlock errors are ignored so disposal and the restore steps still run.
                    FEdit.Dispose()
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

            ' Cleared so the next allocation rereads methods and cost centers, which may have been
            ' edited in the dialog.
            almMethods = New ArrayList
            almCostCenters = New ArrayList
            If alHoldGraphData.Count > 0 Then
                alGraph = New ArrayList
                alGraph.AddRange(alHoldGraphData)
            Else
                alGraph = New ArrayList
            End If

            bmChanged = bSavebmChanged
            imCurrent = iSaveImCurrent
            imWhat = iSaveWhat
            imRVWidthReportNumber = 1 '04/11/04
            ' Font sizes are applied again to ListView1 only.
            alModColorChangeFontsForTheseForms = New ArrayList
            alModColorChangeFontsForTheseForms.Add(ListView1)
            psubModColorSetFontSizes()

            alGraph = New ArrayList
            Me.Cursor = Cursors.Default
            qsubMoveCursor(alMoveCursorArray)
        End If
    End Sub

    ''' <summary>
    ''' Runs only when LabelF7 is visible. Without bmOkayToOpenAndImportAFile, the chosen file is
    ''' passed to qsubShell; otherwise it is imported through qfunOpenImport and passed on to
    ''' psubF6. Every error is swallowed, and the import flag, cursor and focus are reset at the
    ''' end.
    ''' </summary>
    Private Sub psubF7()
        If LabelF7.Visible Then
            ' The new dialog is replaced straight away by OpenFileDialog1.
            Dim OF1 As New OpenFileDialog
            Dim sMsg As String = ""
            bTheFileWasImported = False
            Try
                OF1 = OpenFileDialog1
                ' The guidance text is built only when qfunTrialDemo returns True; otherwise sMsg
                ' stays empty and no message box is shown before the open dialog.
                If qfunTrialDemo() Then
                    ' On the first open in a session, the dialog starts in the current directory
                    ' with a sample file name, which differs for the VALREREL82 variant.
                    If sExcelReportFileNameOpened = "" Then
                        OF1.InitialDirectory = IO.Directory.GetCurrentDirectory
                        OF1.FileName = "MyRecords.xlsx"
                        If bmVALREREL80isVALREREL82 Then OF1.FileName = "MyRecordsAndFees.xlsx"
                    End If

                    sMsg = cmBold & "Note:" & smFeed & "Multiple files may be listed." & smFeed
                    If bmVALREREL80isVALREREL82 Then
                        sMsg &= cmItalic & "The Index file can be Opened for viewing but do not import the Index file (the software will automatically import indexes)." & smFeed
                    End If

                    If sExcelReportFileNameOpened = "" Then
                        sMsg &= cmBold & "The system will initially default to and we suggest starting with:" & smFeed _
                        & cmBold & OF1.FileName & smFeed
                        sMsg &= smFeed
                    End If
                    sMsg &= "To view the contents of a file, select ""Open a file""" & smFeed
                    sMsg &= cmGreen & cmBold & "Tip!  " & cmSplit & "Row 1 column headers contain Excel comments describing column contents and values." & smFeed
                    If Not bShortFile Then sMsg &= cmGreen & cmBold & "Tip!  " & cmSplit & "Do Not add your records to sample files provided.  Instead, open and ""File, Save As"" using your file names.  This way, you can always reference the sample file at a later date." & smFeed
                    sMsg &= smFeed 'end-of-tip spacer
                End If

                If Not bmOkayToOpenAndImportAFile Then
                    If sMsg <> "" Then qsubOK(sMsg, "Select a file")
                    Dim OFile As New ClassOpenAFile
                    OF1.Filter = OFile.ClassOpenAFileBrowseFilters(2)
                    OF1.Title = "Open a file to launch Excel.exe"

                    ' The chosen name is remembered, so later calls skip the defaults and the
                    ' suggested-file hint.
                    If OF1.ShowDialog() = DialogResult.OK Then
                        sExcelReportFileNameOpened = OF1.FileName
                        Me.Cursor = Cursors.AppStarting
                        Me.Refresh()
                        qsubShell(OF1.FileName, "", False)
                        bTheFileWasImported = False
                    End If
                Else
                    Try
                        Dim bDoingQuickZoom As Boolean = False
                        Dim sExcelReportFileName As String = ""
                        ' sMsg and the dialog go to qfunOpenImport, which returns the imported
                        ' rows.
                        alPastedArray = qfunOpenImport(Me, sMsg, OF1, sExcelReportFileNameOpened, bDoingQuickZoom, sExcelReportFileName, iMaxImportColumns)
                        sExcelReportFileNameOpened = OF1.FileName
                        ' psubF6 sees bTheFileWasImported = True only during this call, and only
                        ' when rows came back.
                        If alPastedArray.Count > 0 Then
                            bTheFileWasImported = True
                            psubF6()
                            bTheFileWasImported = False
                        End If

                    Catch ex1 As Exception
                        ' A failed import shows "Could not import the file."; the error from the
                        ' message box itself is also swallowed.
                        bTheFileWasImported = False
                        Try
                            'DO NOT USE bShowingForm or bShowingTemplate=false; it's necessary to allow F9 setup call.
                            Me.Refresh() '07.19.06
                            qsubOK("Could not import the file.", "Error")
                        Catch
                        End Try
                    Finally
                        bTheFileWasImported = False
                    End Try
                End If

            Catch
                'error-do-nothing
            End Try
        End If


        ' Every path ends with the flag False, the default cursor and the saved cursor position.
        bTheFileWasImported = False
        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub

End Class
