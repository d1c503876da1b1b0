Partial Module ModFASBUSCLoans584

    ''' <summary>
    ''' Amortizes each imported deal month by month up to sCalcThruDate, which must be
    ''' MM/DD/YYYY because the year is read from characters 6 to 9. In file mode each finished
    ''' record goes to almRecords and the returned list stays empty. In single-record mode every
    ''' amortized month is packed into the returned list. Problems go to alFASBErrors rather
    ''' than being thrown.
    ''' </summary>
    Friend Function modfunFASBLoanPaymentStream584(ByVal sCalcThruDate As String, ByVal bisThisAFile As Boolean _
                                                   , ByVal alimport As ArrayList, ByVal iBeginRow As Integer _
                                                   , ByVal sFileImportDate As String) As ArrayList
        '
        samRecord(62) = "0.00"
        ' Gross original totals are reset only for a file run. Single-record calls leave them
        ' untouched.
        If bisThisAFile = True Then
            dmusc584GrossOriginalIncome = 0
            dmusc584GrossOriginalExpense = 0
        End If
        '
        Dim alal501Total As New ArrayList
        '
        alusc584DealAddedThisMonthWithPriorFirstPaymentDate = New ArrayList
        '
        Try
            ' This count is the second dimension of dRetroArray and bounds the totals loop. It
            ' must stay at least 18 because column 18 is written, and it is set only when
            ' history files are used.
            If bmVALREREL584UseHistoryFiles = True Then
                If bDOINGMONTHLYINCOME = True Then
                    iRetroColumns = 22
                Else
                    iRetroColumns = 18
                End If
            End If
            '
            Dim alPaymentHistoryFile As New ArrayList
            '
            alPaymentDates = New ArrayList
            alPaymentAmounts = New ArrayList
            '
            dMerchantYearlyRecognition = 0
            dMerchantMonthlyRecognition = 0
            dMerchantYearlyIncome = 0
            dMerchantMonthlyIncome = 0
            dMerchantYearlyExpense = 0
            dMerchantMonthlyExpense = 0
            dMerchantLTDRecognition = 0
            dInvestorLTDRecognition = 0
            dMerchantLTDIncome = 0
            dMerchantLTDExpense = 0
            dInvestorYearlyRecognition = 0
            dInvestorMonthlyRecognition = 0
            dInvestorYearlyIncome = 0
            dInvestorMonthlyIncome = 0
            dInvestorYearlyExpense = 0
            dInvestorMonthlyExpense = 0
            dInvestorLTDIncome = 0
            dInvestorLTDExpense = 0
            '
            Dim sThisCalcThruDateYYYY As String = sCalcThruDate.Substring(6, 4)
            Dim sLastMaturityDate As String = ""
            Dim sOriginalFASBBroughtForwardString As String = ""
            '
            Dim alPayments As New ArrayList
            '
            dVALREREL310CurrentBalance = 0
            dVALREREL310CurrentBalanceDate = ""
            dVALREREL310CurrentRate = 0
            dVALREREL310CurrentRateDate = ""

            alFASBErrors = New ArrayList()
            ' The header entry means the list is never empty, so later code treats a count
            ' below 2 as error-free.
            alFASBErrors.Add("Error:")
            sFASBCalcThruDate = sCalcThruDate

            iUnpackLoop = 0
            ' ibumper starts at 2 here, but the Select Case at the top of the Do loop gives it a
            ' value on every path before any row label is built, so this starting value never
            ' reaches a message.
            ibumper = 2

            ' The cancel flag is cleared at the start of the call, so the progress-bar checks
            ' inside the loop react only to a cancel asked for during this run and not to one left
            ' over from an earlier call.
            bmCancelPBar = False
            Dim bAmDone As Boolean = False
            If bisThisAFile = True Then
                ' File mode starts a fresh list of finished records. Single-record mode leaves
                ' almRecords as it was, and the import-limit check further down reads it only when
                ' a file is being processed.
                almRecords = New ArrayList
            End If
            '
            Dim idecSamRecordsCounter As Decimal = 0D
            '
            If alimport.Count = 0 Then
                ' An empty import returns before the progress bar, the history save and the
                ' multiple-fee pass, so the added message is the only trace the call leaves.
                alFASBErrors.Add("Imported file contains no records.")
                ' An empty import returns the input list itself.
                Return alimport
            End If

            If bVALREREL10RecordsAreSamRecords = False Then
                ' When rows are raw spreadsheet rows, the group name starts empty, so deals above
                ' the first GROUP row are packed with no group. In the second pass over
                ' already-packed records, the name is left as it was.
                smVALREREL10FinalGroupName = ""
            End If

            ' Set when a GROUP row is met and never cleared for the rest of the run. At the end of
            ' each deal it tells the multiple-fee code to copy the current group name into the
            ' brought-forward copy.
            Dim bVALREREL10ChangeInTerminology As Boolean = False

            'main processor loop to add every tiny inch of info.
            Do While bAmDone = False

                If bisThisAFile = False Then
                    ' Whatever start row was passed, single-record calls always begin at index 0,
                    ' and the Select Case below then gives ibumper 1.
                    iBeginRow = 0
                End If

                ' The start row sets the offset used in row labels. With 0, index 0 shows as
                ' Row 1. With 1, the header row is skipped, unless it is the only row. A
                ' larger value is the offset itself and processing starts at index 0.
                Select Case iBeginRow
                    Case 0
                        iBeginRow = 0
                        ibumper = 1
                    Case 1
                        iBeginRow = 1
                        ibumper = 1
                        If alimport.Count = 1 Then
                            iBeginRow = 0
                        End If
                    Case Else
                        'presumably passing the # of rows at bottom that will not be amortized
                        ibumper = iBeginRow
                        ' Processing starts at index 0 while ibumper keeps the passed value. For
                        ' example, a start row of 5 labels index 0 as Row 5 and index 3 as Row 8.
                        iBeginRow = 0
                End Select

                ' The counter feeds the progress bar and the cancel checks. It counts every row
                ' taken into the inner loop, including GROUP rows and rows that are later dropped,
                ' so progress matches rows read rather than records produced.
                idecSamRecordsCounter = 0D

                ' Progress is updated, and a cancel honored, only every iModulusCount records,
                ' so a cancel can take that many records to be noticed.
                Dim iModulusCount As Double = 100

                If bisThisAFile = True Then
                    '
                    Dim sConsoleTitle As String
                    sConsoleTitle = "Amortizing " & Format(alimport.Count, "#,##0") & " records"
                    If bmVALREREL310IsActive = True Then
                        sConsoleTitle = "Amortizing " & Format(alimport.Count, "#,##0") & " records and rows with changes"
                    End If
                    If bmVALREREL501Retro = True And bVALREREL10RecordsAreSamRecords = False Then
                        sConsoleTitle = "Searching file for " & Format(alimport.Count, "#,##0") & " records with multiple deferral amounts"
                        iModulusCount = 5
                    End If
                    If bVALREREL10RecordsAreSamRecords = True Then
                        sConsoleTitle = "Amortizing " & Format(alimport.Count, "#,##0") & " deferrals for " & iPureSamCount & " records with and without multiple deferrals"
                        iModulusCount = 5
                    Else
                        ' iPureSamCount is zeroed for a first pass over raw rows. The multiple-fee
                        ' branch at the end of the method sets it to the number of brought-forward
                        ' records before the second pass.
                        iPureSamCount = 0
                    End If
                    '
                    sConsoleTitle = "Amortizing " & Format(alimport.Count, "#,##0") & " deals"
                    ' File runs end up checking progress and cancel every 5 rows, while
                    ' single-record calls keep the initial 100.
                    iModulusCount = 5
                    ' When more than one fee is being imported, the description returned by
                    ' ModVALREREL584 is appended, so the title names the fee being amortized.
                    If imVALREREL584FeesToImportTotalCount > 1 Then
                        Dim sExtra As String = ModVALREREL584.modfunVALREREL584GetFeeDescription()
                        sConsoleTitle &= " for " & sExtra
                    End If
                    '
                    ModForm.qsubPBar(-1, alimport.Count + 2, sConsoleTitle)
                    ' A cancel set while the bar is being prepared stops the run before any
                    ' row is processed.
                    bAmDone = bmCancelPBar
                    If bAmDone = True Then
                        Exit Do
                    End If
                End If
                '
                Dim dMerchantsTotalLimit As Double = 0
                '
                If bisThisAFile = False Then
                    ' Column 15 is read only by single-record calls. File runs keep 0 here, so
                    ' every deal in a file with a non-zero deferral has its effective rate solved
                    ' rather than preset.
                    Try
                        ' A value that cannot be parsed becomes 0, which makes the effective
                        ' rate get calculated instead of preset.
                        dMerchantsTotalLimit = CDbl(samRecord(15))
                    Catch ex As Exception
                        dMerchantsTotalLimit = 0
                    End Try
                End If

                Dim bHasSamIdBeenProcessedAlready As Boolean = False
                ' This is the one-based month number of the current schedule. It is zeroed again
                ' before each deal's month loop, and it indexes dtotaldaysinEachMonth, the retro
                ' paydown lookup and the month-number row of dRetroArray.
                Dim dLifeToDateRecognitionSingleRecordsOnly As Double = 0
                '
                For iUnpackLoop = iBeginRow To alimport.Count - 1
                    '
                    sPaymentHistoryToSaveThisMonth = ""
                    '
                    Dim dTransactionLifetimeRecognized As Double = 0
                    ' Per-deal life-to-date recognition restarts at 0. Recognized history amounts
                    ' and the import-month recognition add into it, and its value is written into
                    ' that month's history line.
                    dLifeToDateRecognition = 0
                    bHasSamIdBeenProcessedAlready = False
                    '
                    'clear things out
                    alPaymentDates = New ArrayList
                    ' Each deal gets fresh payment lists. History and payment-file amounts are
                    ' appended per deal, and the duplicate-date lookup searches the whole list, so
                    ' entries from the previous deal would otherwise merge into this one.
                    alPaymentAmounts = New ArrayList

                    ' These are cleared per deal. Under VALREREL310 the balance is reloaded from
                    ' column 46 of the new row further down.
                    dVALREREL310CurrentBalance = 0
                    dVALREREL310CurrentBalanceDate = ""
                    dVALREREL310CurrentRate = 0
                    dVALREREL310CurrentRateDate = ""

                    Dim iIncomePass As Integer = 0

                    ' This loop runs once. It exists so that Exit For can abandon just the
                    ' current deal and fall through to the limit checks and the next row. Exit
                    ' Do, by contrast, ends the whole import.
                    For iIncomePass = 1 To 1
                        '
                        idecSamRecordsCounter += 1
                        If idecSamRecordsCounter Mod iModulusCount = 0 Then
                            If bisThisAFile = True Then
                                'allow console cancel:
                                ModForm.qsubPBar(CInt(idecSamRecordsCounter), 0, " ")
                            End If
                            ' Exit Do from inside these nested loops leaves all of them at once
                            ' and lands on the history save after the Do. A cancel therefore still
                            ' writes history for the deals already finished, but the multiple-fee
                            ' pass is skipped because bmCancelPBar is tested there.
                            bAmDone = bmCancelPBar
                            If bAmDone = True Then
                                Exit Do
                            End If
                        End If
                        '
                        Dim sPrependRowStringWithFileInfo As String = ""
                        '
                        If bVALREREL10RecordsAreSamRecords = False Then

                            If bisThisAFile = True Then

                                ' Addition binds tighter than &, so the label holds the sum. With
                                ' the usual start row of 0 or 1, ibumper is 1, and index 0 becomes
                                ' Row 1 while index 4 becomes Row 5.
                                sPrependRowStringWithFileInfo = "Row " & iUnpackLoop + ibumper & "  "

                                If bmOkayToImportMultipleWorksheets = True Then
                                    ' Sheet labels are tried only when several worksheets were
                                    ' imported. The number after EFN indexes
                                    ' alExcelFileNamesAndSheets, and the second cmChar field of
                                    ' that entry is shown as the worksheet.
                                    If alExcelFileNamesAndSheets.Count > 1 Then
                                        Try
                                            ' On multi-sheet imports the last field may carry
                                            ' "EFN/sheet index/row", used to label the message
                                            ' with its sheet. Any parse failure leaves the plain
                                            ' row label.
                                            Dim asNameSplit() As String = Split(alimport(iUnpackLoop), cmChar, , CompareMethod.Text)
                                            ' UBound gives the index of the last field, so a row
                                            ' needs at least three fields before its last one is
                                            ' checked for the EFN tag.
                                            Dim iEFN As Integer = UBound(asNameSplit)
                                            '
                                            If iEFN > 1 Then
                                                Dim asRowSplit() As String = Split(asNameSplit(iEFN), "/", , CompareMethod.Text)
                                                ' A last field is taken as a sheet tag only when its
                                                ' first slash-separated part is exactly EFN. Any
                                                ' other text keeps the plain row label.
                                                If asRowSplit(0) = "EFN" Then
                                                    ' From here iEFN no longer points at the last field
                                                    ' but at the sheet entry. For example, a last field
                                                    ' of EFN/2/15 selects entry 2 and labels the message
                                                    ' Row:15.
                                                    iEFN = CInt(asRowSplit(1))
                                                    Dim iRow As Integer = CInt(asRowSplit(2))
                                                    asRowSplit = Split(alExcelFileNamesAndSheets(iEFN), cmChar, , CompareMethod.Text)
                                                    sPrependRowStringWithFileInfo = "Worksheet: " & asRowSplit(1) & "   Row:" & Format(iRow, "#,##0") & smFeed
                                                End If
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    End If
                                End If
                            End If

                        End If
                        '
                        Dim asSplitStopRow() As String
                        '
                        If bVALREREL10RecordsAreSamRecords = False Then
                            If bisThisAFile = True Then
                                ' If a row cannot be split or checked, the Catch swallows the
                                ' failure and the row goes on to the unpack step as an ordinary
                                ' deal.
                                Try
                                    asSplitStopRow = Split(alimport(iUnpackLoop), cmChar, , CompareMethod.Text)
                                    ' A first cell of STOP ends the import. With paydowns
                                    ' allowed, CHANGES, BALANCES and PAYDOWNS do the same,
                                    ' because those sections follow the deals.
                                    If UCase(Trim(asSplitStopRow(0))) = "STOP" Then
                                        ' STOP ends the run at this row, and rows below it are
                                        ' never read, not even GROUP or schedule rows. Deals
                                        ' already added stay in almRecords and still reach the
                                        ' history save.
                                        bAmDone = True
                                        Exit Do
                                    End If
                                    'CANCEL RECORDS WITH THIS KEY WORD
                                    If ModFASBClients.bAllowFASBLoanPaydown = True Then
                                        Select Case UCase(Trim(asSplitStopRow(0)))
                                            Case "CHANGES", "BALANCES", "PAYDOWNS"
                                                bAmDone = True
                                                Exit Do
                                        End Select
                                    End If
                                    Dim sStopTrimMessage As String = Trim(asSplitStopRow(0))
                                    ' The length check keeps Substring(0, 5) from failing. A
                                    ' GROUP row sets the group name for every later row and is
                                    ' not amortized itself.
                                    If Len(sStopTrimMessage) > 4 Then
                                        If UCase(sStopTrimMessage.Substring(0, 5)) = "GROUP" Then
                                            ' The whole trimmed cell becomes the group name, not
                                            ' just the text after the word GROUP. For example, a
                                            ' cell reading Group North is stored as Group North
                                            ' and stamped into column 43 of every later deal.
                                            smVALREREL10FinalGroupName = sStopTrimMessage
                                            bVALREREL10ChangeInTerminology = True
                                            Exit For
                                        End If
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                        '
                        '******************************************************
                        '
                        'CHECK FOR VALREREL10, PROCESS ONE ROW OF DATA INTO THE SAMRECORD.
                        '
                        '******************************************************
                        '
                        If bVALREREL10RecordsAreSamRecords = True Then
                            'unpack just to see the info that is needed in SamRecord(62)
                            modUnpack(alimport(iUnpackLoop))
                            ' Second-pass rows are already in record layout, so they are
                            ' unpacked directly and counted as good.
                            bUnpackedOkay = True
                            ' The prefix replaces any positional label, so every message from
                            ' these records starts with 2nd pass, followed by the ID added further
                            ' down.
                            sPrependRowStringWithFileInfo = "2nd pass "
                            '
                        Else
                            'standard setup for VALREREL501, 502, 584
                            Dim sHoldRetroActive As String = ""
                            Dim sHoldYN As String = ""
                            Dim sHoldMoneyAmount As String = ""
                            Dim sHoldDate As String = ""
                            Dim sHoldRate As String = ""
                            Dim sHoldRate3 As String = ""
                            Dim sHoldSourceAmount As String = ""
                            '
                            If bmVALREREL501Retro = True Then
                                ' In single-record retro mode, columns 54 and 56 to 61 are copied
                                ' out before unpacking and written back right after it. Only a row
                                ' already marked Y in column 56 is saved this way.
                                If bisThisAFile = False Then
                                    If samRecord(56) = "Y" Then
                                        sHoldRetroActive = samRecord(54)        'label
                                        sHoldYN = samRecord(56)                 'is this row retroactive
                                        sHoldMoneyAmount = samRecord(57)
                                        sHoldDate = samRecord(58)
                                        sHoldRate = samRecord(59)
                                        sHoldRate3 = samRecord(60)
                                        sHoldSourceAmount = samRecord(61)
                                    End If
                                End If
                            End If
                            '
                            modsubVALRERELUnpackFASBRecordVALREREL584(alimport(iUnpackLoop), sPrependRowStringWithFileInfo, bisThisAFile, sFileImportDate)
                            '
                            bmusc584CashBasisRecognitionOccurred = False
                            '
                            sPureSam30 = Trim(samRecord(30))
                            ' History keys and the missing-ID list are built from this base
                            ' ID, so all suffixed rows of one deal share a history.
                            If InStr(sPureSam30, "-", CompareMethod.Binary) > 0 Then
                                'they send 101-1  or 101-2 instead of just 101.
                                sPureSam30 = Trim(Split(sPureSam30, "-", , CompareMethod.Text)(0))
                            End If
                            ' The freeze date is kept so it can be restored after the schedule
                            ' code rewrites column 66.
                            sOriginalFreezeDate = samRecord(66)
                            '
                            sPriorPaymentStream = ""
                            ' When column 54 is filled after unpacking, its text replaces the
                            ' positional label, including any worksheet label built above. Later
                            ' messages for the deal use that text.
                            If samRecord(54) <> "" Then
                                sPrependRowStringWithFileInfo = "Row " & samRecord(54) & "  "
                            End If
                            If sHoldYN <> "" Then       'restore info stomped on by FASBcalc
                                samRecord(54) = sHoldRetroActive
                                samRecord(56) = sHoldYN
                                samRecord(57) = sHoldMoneyAmount
                                samRecord(58) = sHoldDate
                                samRecord(59) = sHoldRate
                                samRecord(60) = sHoldRate3
                                samRecord(61) = sHoldSourceAmount
                            End If
                        End If

                        ' A deal that fails to unpack is abandoned, and the import continues
                        ' with the next row.
                        If bUnpackedOkay = False Then
                            Exit For
                        End If

                        ' Only first-pass rows can pull retro schedules from the rows beneath
                        ' them. Second-pass records skip the scan.
                        If bmVALREREL501Retro = True Then
                            If bVALREREL10RecordsAreSamRecords = False Then
                                'Has code above unpacked a retro row?
                                If samRecord(56) = "Y" Then
                                    ' A retro row takes its paydowns and balances from the
                                    ' rows directly below it. The scan skips the listed labels
                                    ' and stops at the first unrecognized row or one that
                                    ' cannot be split.
                                    If iUnpackLoop < alimport.Count - 1 Then
                                        'Populate Retro paydowns, balances and rates from the adjacent rows.
                                        For iLoopSearchforAdjacentRetroRows As Integer = iUnpackLoop + 1 To alimport.Count - 1
                                            '
                                            Try
                                                Dim datasplit() As String = Split(alimport(iLoopSearchforAdjacentRetroRows), cmChar, , CompareMethod.Text)

                                                ' Only the first cell is compared, and it is
                                                ' upper-cased, so my paydowns and My Paydowns both
                                                ' match. Skipping MONTH, PAYMENT, HELP, BALANCES and
                                                ' PAYDOWNS rows means header rows between a deal and
                                                ' its schedule rows do not end the scan.
                                                Dim sSearchCriterion As String = datasplit(0)
                                                Select Case UCase(sSearchCriterion)
                                                    Case "MONTH", "PAYMENT", "HELP", "BALANCES", "PAYDOWNS"
                                                        'nothing to do

                                                    Case "MY PAYDOWNS"
                                                        ' A MY PAYDOWNS row with only its label cell has
                                                        ' nothing to read. It is passed over without error,
                                                        ' and the scan continues with the next row.
                                                        If UBound(datasplit) > 0 Then
                                                            '
                                                            Dim asNew27Row(pfunGetRetroTermInMonths()) As String
                                                            '
                                                            Dim iProbe As Integer = 0
                                                            ' asNew27Row has slot 0 plus one slot per retro
                                                            ' month, and cell n of the row fills slot n. With a
                                                            ' 12-month term, cells 1 to 12 are read and any
                                                            ' cells past the term are ignored.
                                                            Dim bAnyIncomeAtAll As Boolean = False
                                                            '
                                                            For iProbe = 1 To UBound(datasplit)
                                                                '
                                                                If iProbe > pfunGetRetroTermInMonths() Then
                                                                    Exit For
                                                                End If
                                                                '
                                                                Try
                                                                    '
                                                                    If Trim(datasplit(iProbe)) = "" Then
                                                                        ' A blank cell becomes 0 so that the CDbl below
                                                                        ' reads it as no paydown instead of throwing.
                                                                        datasplit(iProbe) = "0"
                                                                    End If
                                                                    '
                                                                    If CDbl(asNew27Row(iProbe)) <> 0 Then
                                                                        ' The row number is ibumper plus the index of the
                                                                        ' schedule row, the same rule used for deal labels.
                                                                        ' modfunGetSSColumn receives iProbe + 1 because cell
                                                                        ' 0 holds the label, so cell 1 is the second
                                                                        ' spreadsheet column.
                                                                        alFASBErrors.Add("Row " & Format(ibumper + iLoopSearchforAdjacentRetroRows, "#0") & " Another PAYDOWN of " & asNew27Row(iProbe) & " already exists " & "for the PAYDOWN in column " & modfunGetSSColumn(iProbe + 1) & " of: " & datasplit(iProbe))
                                                                        ' Clearing bUnpackedOkay is how a bad cell reaches
                                                                        ' the deal. The checks after this loop see it, leave
                                                                        ' the row scan, and then abandon the whole deal.
                                                                        bUnpackedOkay = False
                                                                        Exit For
                                                                    End If
                                                                    '
                                                                    Dim dPaydownAmount As Double = CDbl(Trim(datasplit(iProbe)))
                                                                    '
                                                                    asNew27Row(iProbe) = Format(dPaydownAmount, "#,##0.00")
                                                                    '
                                                                    bAnyIncomeAtAll = True
                                                                Catch ex As Exception
                                                                    ' A cell that CDbl cannot read, such as text, lands
                                                                    ' here. The message quotes the raw cell, and the
                                                                    ' deal is dropped through the same flag.
                                                                    alFASBErrors.Add("Row " & Format(ibumper + iLoopSearchforAdjacentRetroRows, "#0") & " Invalid PAYDOWN in column " & modfunGetSSColumn(iProbe + 1) & " of: " & datasplit(iProbe))
                                                                    bUnpackedOkay = False
                                                                    Exit For
                                                                End Try
                                                            Next iProbe
                                                            ' A second check is needed because Exit For inside
                                                            ' the probe loop leaves only that loop. This one
                                                            ' also leaves the scan over adjacent rows.
                                                            If bUnpackedOkay = False Then
                                                                Exit For
                                                            End If
                                                            '
                                                            If bAnyIncomeAtAll = False Then
                                                                ' bAnyIncomeAtAll becomes True after any readable
                                                                ' cell, including zeros and blanks. This exit is
                                                                ' therefore reached only when no cell was read, for
                                                                ' example when the retro term is 0, and column 57 is
                                                                ' then left as it was.
                                                                Continue For
                                                            End If
                                                            '
                                                            asNew27Row(0) = "0"

                                                            ' Paydowns are joined with smdot into column 57.
                                                            ' Balances go to column 58 the same way.
                                                            samRecord(57) = Join(asNew27Row, smdot)
                                                        End If
                                                        '
                                                    Case "MY BALANCES"
                                                        ' Balances are checked cell by cell like paydowns.
                                                        ' Here, though, a blank cell is stored as 0 without
                                                        ' being parsed, and a negative amount is rejected.
                                                        If UBound(datasplit) > 0 Then
                                                            '
                                                            Dim asNew28Row(pfunGetRetroTermInMonths()) As String
                                                            Dim iProbe As Integer = 0
                                                            Dim bAnyIncomeAtAll As Boolean = False
                                                            '
                                                            For iProbe = 1 To UBound(datasplit)
                                                                '
                                                                If iProbe > UBound(asNew28Row) Then
                                                                    ' The bound is the array's own upper index, which
                                                                    ' equals the retro term, so cells beyond the term
                                                                    ' are ignored without a message.
                                                                    Exit For
                                                                End If
                                                                '
                                                                Try
                                                                    '
                                                                    If Trim(datasplit(iProbe)) = "" Then
                                                                        asNew28Row(iProbe) = "0"
                                                                    Else
                                                                        If CDbl(asNew28Row(iProbe)) <> 0 Then
                                                                            alFASBErrors.Add("Row " & Format(ibumper + iLoopSearchforAdjacentRetroRows, "#0") & " Another BALANCE change of " & asNew28Row(iProbe) & " already exists " & "for the BALANCE in column " & modfunGetSSColumn(iProbe + 1) & " of: " & datasplit(iProbe))
                                                                            bUnpackedOkay = False
                                                                            Exit For
                                                                        End If
                                                                        '
                                                                        Dim dPaydownAmount As Double = CDbl(Trim(datasplit(iProbe)))
                                                                        ' A negative amount stops the deal with two
                                                                        ' messages. An amount of exactly 0 is accepted by
                                                                        ' the branch below and stored as 0, which is why the
                                                                        ' message advises .01 to bring a balance to zero.
                                                                        If dPaydownAmount < 0 Then
                                                                            alFASBErrors.Add("Row " & Format(ibumper + iLoopSearchforAdjacentRetroRows, "#0") & " Invalid BALANCE change in column " & modfunGetSSColumn(iProbe + 1) & " can not be negative or zero: " & datasplit(iProbe) & ".")
                                                                            alFASBErrors.Add("     To bring a BALANCE to zero, use .01 because an empty cell might be considered zero.")
                                                                            bUnpackedOkay = False
                                                                            Exit For
                                                                        Else
                                                                            If dPaydownAmount > 0 Then
                                                                                If CDbl(asNew28Row(iProbe)) <> 0 Then
                                                                                    alFASBErrors.Add("Row " & Format(ibumper + iLoopSearchforAdjacentRetroRows, "#0") & " Another BALANCE change of " & asNew28Row(iProbe) & " already exists " & "for the BALANCE change in column " & modfunGetSSColumn(iProbe + 1) & " of: " & datasplit(iProbe))
                                                                                    bUnpackedOkay = False
                                                                                    Exit For
                                                                                End If
                                                                                ' The amount is stored with separators and two
                                                                                ' decimals, so 12500 becomes 12,500.00, and CDbl
                                                                                ' reads that form back when the duplicate test runs.
                                                                                asNew28Row(iProbe) = Format(dPaydownAmount, "#,##0.00")
                                                                                bAnyIncomeAtAll = True
                                                                            Else
                                                                                asNew28Row(iProbe) = "0"
                                                                            End If
                                                                        End If
                                                                    End If
                                                                Catch ex As Exception
                                                                    alFASBErrors.Add("Row " & Format(ibumper + iLoopSearchforAdjacentRetroRows, "#0") & " Invalid BALANCE change in column " & modfunGetSSColumn(iProbe + 1) & " of: " & datasplit(iProbe))
                                                                    bUnpackedOkay = False
                                                                    Exit For
                                                                End Try
                                                            Next iProbe
                                                            If bUnpackedOkay = False Then
                                                                Exit For
                                                            End If
                                                            '
                                                            If bAnyIncomeAtAll = False Then
                                                                Continue For
                                                            End If
                                                            ' Slot 0 is 0 and slot n holds month n. With a
                                                            ' three-month term and cells 5000, blank and 4000,
                                                            ' column 58 holds 0, 5,000.00, 0 and 4,000.00 joined
                                                            ' by smdot.
                                                            asNew28Row(0) = "0"
                                                            '
                                                            samRecord(58) = Join(asNew28Row, smdot)
                                                        End If

                                                    Case "MY RATES which we don't do any more"
                                                        If UBound(datasplit) > 0 Then
                                                            '
                                                            Dim asNew30Row(pfunGetRetroTermInMonths()) As String
                                                            Dim iProbe As Integer = 0
                                                            Dim bAnyIncomeAtAll As Boolean = False
                                                            '
                                                            For iProbe = 1 To UBound(datasplit)
                                                                '
                                                                If iProbe > UBound(asNew30Row) Then
                                                                    Exit For
                                                                End If
                                                                '
                                                                Try
                                                                    '
                                                                    If Trim(datasplit(iProbe)) = "" Then
                                                                        datasplit(iProbe) = ""
                                                                    End If
                                                                    '
                                                                    If asNew30Row(iProbe) <> "" Then
                                                                        alFASBErrors.Add("Row " & Format(ibumper + iLoopSearchforAdjacentRetroRows, "#0") & " Another RATE of " & asNew30Row(iProbe) & " already exists " & "for the RATE in column " & modfunGetSSColumn(iProbe + 1) & " of: " & datasplit(iProbe))
                                                                        bUnpackedOkay = False
                                                                        Exit For
                                                                    End If
                                                                    '
                                                                    If Trim(datasplit(iProbe)) <> "" Then
                                                                        Dim dPaydownAmount As Double = CDbl(Trim(datasplit(iProbe)))
                                                                        If dPaydownAmount < 0 Then
                                                                            alFASBErrors.Add("Row " & Format(ibumper + iLoopSearchforAdjacentRetroRows, "#0") & " Invalid RATE in column " & modfunGetSSColumn(iProbe + 1) & " can not be negative: " & datasplit(iProbe))
                                                                            bUnpackedOkay = False
                                                                            Exit For
                                                                        End If
                                                                        ' Rates keep up to five decimals and drop trailing
                                                                        ' zeros, so 7.250 is stored as 7.25. A blank cell
                                                                        ' stays empty rather than becoming 0, so an empty
                                                                        ' slot means no rate for that month.
                                                                        asNew30Row(iProbe) = Format(dPaydownAmount, "#0.#####")
                                                                        bAnyIncomeAtAll = True
                                                                    Else
                                                                        asNew30Row(iProbe) = ""
                                                                    End If
                                                                Catch ex As Exception
                                                                    alFASBErrors.Add("Row " & Format(ibumper + iLoopSearchforAdjacentRetroRows, "#0") & " Invalid RATE in column " & modfunGetSSColumn(iProbe + 1) & " of: " & datasplit(iProbe))
                                                                    bUnpackedOkay = False
                                                                    Exit For
                                                                End Try
                                                            Next iProbe
                                                            If bUnpackedOkay = False Then
                                                                Exit For
                                                            End If
                                                            '
                                                            If bAnyIncomeAtAll = False Then
                                                                Continue For
                                                            End If
                                                            asNew30Row(0) = ""
                                                            samRecord(59) = Join(asNew30Row, smdot)
                                                        End If

                                                    ' Any other first cell, such as the next deal's row,
                                                    ' ends the scan. Schedule rows must therefore sit
                                                    ' directly beneath their deal, and a deal row that
                                                    ' follows them is left for the main loop to process.
                                                    Case Else
                                                        Exit For
                                                End Select
                                                '
                                            Catch ex As Exception
                                                ' A row that cannot be split or read also ends the
                                                ' scan, quietly and without logging an error.
                                                Exit For
                                            End Try
                                        Next iLoopSearchforAdjacentRetroRows

                                        ' A bad paydown or balance row abandons the deal.
                                        If bUnpackedOkay = False Then
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        '
                        '******************************************************
                        ' #CHANGES
                        '******************************************************
                        '
                        If bVALREREL10RecordsAreSamRecords = False Then
                            If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                                ' The record is packed before any amount is scaled or
                                ' recalculated. This untouched copy is what the multiple-fee
                                ' pass receives.
                                sOriginalFASBBroughtForwardString = modPack()
                            End If
                        End If

                        ' Only file rows under VALREREL310 keep column 46 as imported. Every other
                        ' case copies the face in column 19 into column 46 below, so the current
                        ' balance starts at the original face.
                        If bmVALREREL310IsActive = True Then
                            'keep samrecord19 as it is.
                            If bVALREREL10RecordsAreSamRecords = False Then
                                If bisThisAFile = True Then
                                    Try
                                        ' Under VALREREL310 the current balance comes from column
                                        ' 46, and its date from column 47 only when the
                                        ' balance is positive. Otherwise column 46 restarts at
                                        ' the original face.
                                        dVALREREL310CurrentBalance = CDbl(samRecord(46))
                                        If dVALREREL310CurrentBalance > 0 Then
                                            dVALREREL310CurrentBalanceDate = Trim(samRecord(47))
                                        End If
                                    Catch ex As Exception
                                        ' An unreadable column 46 leaves the balance at 0 with no
                                        ' date, and column 46 itself is not rewritten here.
                                        dVALREREL310CurrentBalance = 0
                                    End Try
                                End If
                            End If
                            '
                        Else
                            'keeps original Facevalue from Effective Date
                            samRecord(46) = samRecord(19)
                        End If

                        ' The balloon flag is recomputed per deal from column 29. A positive
                        ' balloon makes the rate solver measure against that amount, and it makes
                        ' the month counter step down on every pass instead of only on payment
                        ' months.
                        bFASBisBalloon = False
                        '
                        If CDbl(samRecord(29)) > 0 Then
                            '
                            bFASBisBalloon = True
                            ' Cycles 12 and 26 pay every period, so any balloon term fits. For 4,
                            ' 2 and 1, the term in column 17 must be a whole number of cycles: a
                            ' 4-per-year cycle needs a multiple of 3 months, so 18 passes and 20
                            ' logs the message. The message does not drop the deal.
                            Select Case samRecord(20)
                                Case "12", "26"     'monthly payments have every month due
                                Case "4", "2", "1"
                                    If CDbl(samRecord(17)) Mod (12 / CDbl(samRecord(20))) <> 0 Then
                                        alFASBErrors.Add(sPrependRowStringWithFileInfo & "Balloon term of " & samRecord(17) & " months does not tie to a payment cycle of " & samRecord(20) & " per year.")
                                    End If
                            End Select
                        End If
                        '
                        Dim bVALREREL10IsItVariableRate As Boolean = False
                        '
                        If bisThisAFile = True Then
                            ' From here on, every message for the deal carries the ID from column
                            ' 30 after the row label, for example Row 7  ID 101-1.
                            sPrependRowStringWithFileInfo = sPrependRowStringWithFileInfo & "ID " & samRecord(30) & "  "
                        End If
                        '
                        Dim sThisCalcMethod As String = samRecord(14)
                        '
                        Try
                            ' The method is normalized through a number, so "2.0" matches "2".
                            ' Anything not listed drops the deal.
                            sThisCalcMethod = Format(CDbl(sThisCalcMethod), "#0")
                            Select Case sThisCalcMethod
                                Case "1"    'Statement of Financial Accounting Standards No.48
                                Case "2"    'Prescribed Effective Interest Method
                                Case "3"    'Retrospective Adjustment
                                Case "4"    'Straight-Line
                                Case "5"
                                Case "11"
                                Case "12"
                                Case "31"
                                Case "32"
                                Case Else
                                    alFASBErrors.Add(sPrependRowStringWithFileInfo & " Invalid Calculation Method of: " & sThisCalcMethod)
                                    Exit For
                            End Select
                        Catch ex As Exception
                            alFASBErrors.Add(sPrependRowStringWithFileInfo & " Invalid Calculation Method of: " & sThisCalcMethod)
                            Exit For
                        End Try

                        Dim iNumberOfPaymentsAfterFirstPaymentDate As Integer = 0
                        Dim dRateAdjustmentThisMonth As Double = 0
                        Dim dExpenseAdjustmentThisMonth As Double = 0
                        Dim dMonthsRemainingInSchedule As Double = 0
                        Dim dMonthlyPaymentAmount As Double = 0
                        '
                        iFASBOddMonths = 0
                        ' dInitialBalance is filled from column 7 further down and holds months
                        ' remaining, not an amount. The months-to-amortize, months-in-schedule and
                        ' months-left counters all start from it.
                        Dim dInitialBalance As Double = 0
                        Dim dMerchantsIncomeThisMonth As Double = 0
                        Dim dMerchantsExpenseThisMonth As Double = 0
                        Dim dRateAdjustmentTotal As Double = 0
                        Dim dStartingRatePercent As Double = 0
                        Dim dCashPaymentAmount As Double = 0
                        Dim dInterestApplicable As Double = 0
                        Dim dTotalMonthsToAmortize As Double = 0
                        Dim dUnamortizedDeferral As Double = 0
                        Dim dOriginalFaceValueLoanLife As Double = 0
                        Dim dCalculatedMonthlyPayment As Double = 0
                        ' This is the sign applied to the deferral when building the carrying
                        ' value: -1 for net income, +1 for net expense. For example, principal
                        ' 10,000 with a 300 income deferral carries at 9,700, and with a 300
                        ' expense deferral carries at 10,300.
                        Dim dPrayToGod As Double = 1
                        '
                        ModVALREREL584.bmusc584FreezeDate = False
                        ' Set when, in file mode, a history or payments file pushes current face
                        ' above original face. Once it is set, the payment-file step and the
                        ' maturity recalculation are skipped, and the deal is left after its
                        ' message is logged, with nothing packed.
                        Dim bmDealWasCloseButDidntPayOffThisMonth As Boolean = False
                        '
                        Dim dFaceValueOptionPercent As Double = CDbl(samRecord(1))
                        ' Column 1 is read as a percentage. Any value above 0 other than 100 is
                        ' turned into a fraction and scales the money columns: 50 becomes 0.5, and
                        ' a face of 20,000 in column 19 is stored as 10,000.00.
                        If dFaceValueOptionPercent > 0 And dFaceValueOptionPercent <> 100 Then
                            dFaceValueOptionPercent /= 100
                            Dim iAdjustMoney As Integer = 0
                            Dim iSamCol As Integer = 0
                            ' The eight passes map to columns 4, 29, 27, 19, 5, 46, 2 and 69 in
                            ' turn. Fee income, balloon, carrying value, face, expense, current
                            ' balance, calculated payment and regular payment are therefore all
                            ' scaled by the same fraction.
                            For iAdjustMoney = 1 To 8
                                Select Case iAdjustMoney
                                    Case 1
                                        iSamCol = 4
                                    Case 2
                                        iSamCol = 29
                                    Case 3
                                        iSamCol = 27
                                    Case 4
                                        iSamCol = 19
                                    Case 5
                                        iSamCol = 5
                                    Case 6
                                        iSamCol = 46
                                    Case 7
                                        iSamCol = 2
                                    Case 8
                                        iSamCol = 69
                                End Select
                                ' In the investor version, column 5 is left at its imported value
                                ' while the other seven columns are scaled.
                                If bmVALREREL584InvestorVersion = True And iSamCol = 5 Then      'invest fee
                                    'DO NOT DO ANYTHING TO INCOME PERCENT
                                Else
                                    ' A column that CDbl cannot read throws here. Because no inner
                                    ' Try covers this loop, the whole run ends in the outer Catch,
                                    ' and the history save and multiple-fee pass are skipped.
                                    samRecord(iSamCol) = Format(CDbl(samRecord(iSamCol)) * dFaceValueOptionPercent, "#,##0.00")
                                End If
                            Next iAdjustMoney
                        End If
                        '
                        dHistoryPaydowns = 0
                        '
                        Dim sPriorActualDate As String = sFileImportDate
                        ChangeDateToMDY(modAddTime(modGetDate(sPriorActualDate, True), 1, 1))
                        '
                        Dim dCurrentFaceValue As Double = CDbl(samRecord(19))
                        '
                        If bmReadPaymentsList = True AndAlso bmVALREREL584UseHistoryFiles = True Then
                            ' History amounts are read only when the payments list and history
                            ' files are both on and the prior-month history is loaded. Otherwise
                            ' current face stays the column 19 face until the payments file step.
                            If alHistoryIDPriorMonth.Count > 0 Then
                                sPriorActualDate = samRecord(3)
                                Dim dtStartDate As DateTime = modGetDate(sPriorActualDate, True)
                                ' The key is the six characters taken from position 6 of the prior
                                ' history file name, followed by the base ID. A deal with ID 101-2
                                ' is therefore looked up as those six characters plus 101.
                                Dim sKey As String = smVALREREL584PriorHistoryMonthFileName.Substring(6, 6) & sPureSam30
                                '
                                Try
                                    '
                                    Dim i As Integer = alHistoryIDPriorMonth.IndexOf(sKey)
                                    If i >= 0 Then
                                        '
                                        Dim sTAmount As String = alHistoryAmountPriorMonth(i)
                                        If InStr(sTAmount, "\") > 0 Then
                                            Dim sTSplit() As String = Split(sTAmount, "\", , CompareMethod.Text)
                                            If UBound(sTSplit) > 1 Then
                                                ' Field 3 of the backslash-separated entry holds the
                                                ' payment amounts, separated by smdot. An empty
                                                ' field 3 adds nothing.
                                                Dim sPaymentElements As String = Trim(sTSplit(3))
                                                If sPaymentElements <> "" Then
                                                    Dim sPayArray() As String = Split(sPaymentElements, smdot, , CompareMethod.Text)
                                                    Dim ihpud As Integer = 0
                                                    Dim dPaydownTotal As Double = 0
                                                    ' Every amount counts toward the paydown total. When
                                                    ' payments are allowed, each non-zero amount is also
                                                    ' listed as a YYYYMMDD-dated payment, one day apart
                                                    ' from the begin date. Blank entries do not move the
                                                    ' date forward.
                                                    For ihpud = 0 To UBound(sPayArray)      'add all the payments for each month
                                                        If Trim(sPayArray(ihpud)) <> "" Then
                                                            ' For amounts 500, blank, 0 and 250, the total is
                                                            ' 750. With payments allowed, 500 is dated the begin
                                                            ' day and 250 two days later, because the 0 still
                                                            ' moves the date forward even though it is not
                                                            ' listed.
                                                            dPaydownTotal += CDbl(sPayArray(ihpud))
                                                            If bmMCAallowPayments = True Then
                                                                If CDbl(sPayArray(ihpud)) <> 0 Then
                                                                    ' Dates are built as YYYYMMDD, matching the
                                                                    ' payments-file dates, so the duplicate lookup below
                                                                    ' and the text comparisons both work on the same
                                                                    ' form.
                                                                    alPaymentDates.Add(dtStartDate.Year.ToString & Format(dtStartDate.Month, "00") & Format(dtStartDate.Day, "00"))
                                                                    alPaymentAmounts.Add(Format(CDbl(sPayArray(ihpud)), "#,##0.00"))
                                                                End If
                                                                dtStartDate = modAddTime(dtStartDate, 1, 3)
                                                            End If
                                                        End If
                                                    Next ihpud
                                                    ' Once history is applied, the prior actual date
                                                    ' becomes the 1st of the import month, built from
                                                    ' the MM and YYYY parts of the import date.
                                                    ' Payment-file dates before that month are then
                                                    ' ignored.
                                                    sPriorActualDate = sFileImportDate.Substring(0, 2) & "/01/" & sFileImportDate.Substring(6, 4)
                                                    If bmMCAallowPayments = True Then
                                                        ' Column 46 is rewritten only when payments are
                                                        ' allowed. Otherwise the local current face is
                                                        ' lowered, but column 46 keeps its imported or
                                                        ' copied value.
                                                        samRecord(46) = Format(CDbl(samRecord(19)) - dPaydownTotal, "#,##0.00")
                                                    End If
                                                    ' For example, a face of 10,000 with history
                                                    ' paydowns of 750 gives a current face of 9,250 and
                                                    ' dHistoryPaydowns of 750. The payment-file step
                                                    ' then starts its running total from that 750.
                                                    dCurrentFaceValue = CDbl(Format(CDbl(samRecord(19)) - dPaydownTotal, "#,##0.00"))
                                                    dHistoryPaydowns = CDbl(Format(dPaydownTotal, "#,##0.00"))
                                                    ' Current face can only exceed the original when the
                                                    ' history amounts total a negative. In file mode
                                                    ' this marks the deal, and it is skipped further
                                                    ' down.
                                                    If dCurrentFaceValue > CDbl(samRecord(19)) Then
                                                        If bisThisAFile = True Then
                                                            alFASBErrors.Add(sPrependRowStringWithFileInfo & samRecord(30) & ".  A Negative amount in a prior month's History File is causing Current Face Value to exceed Original Face Value.")
                                                            bmDealWasCloseButDidntPayOffThisMonth = True
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                            '
                            'processes all payment files
                            If alFASBLoanPaydownNumbers.Count > 0 And bmDealWasCloseButDidntPayOffThisMonth = False Then
                                '
                                Try
                                    If dCurrentFaceValue > 0 Then
                                        ' Payment keys use the same dash-stripping as sPureSam30,
                                        ' so 101-2 looks up the payment entry for 101.
                                        Dim sKey As String = Trim(samRecord(30))
                                        If InStr(sKey, "-") > 0 Then
                                            sKey = Trim(Split(sKey, "-", , CompareMethod.Text)(0))
                                        End If
                                        '
                                        Dim iPaydownIndex As Integer = alFASBLoanPaydownNumbers.IndexOf(sKey)
                                        '
                                        Dim dtPDate As DateTime = modGetDate(sPriorActualDate, True)
                                        '
                                        If iPaydownIndex >= 0 Then
                                            '
                                            Dim asPayments() As String = Split(alFASBLoanPaydownAmounts(iPaydownIndex), cmChar, , CompareMethod.Text)
                                            ' Entries are read as date and amount pairs. An entry
                                            ' needs more than two fields, and a final date with no
                                            ' amount after it makes the amount read throw into the
                                            ' Catch below.
                                            If UBound(asPayments) > 1 Then
                                                '
                                                Dim dHoldRunningBalance As Double = dHistoryPaydowns
                                                Dim sFreezePaidToDate As String = ""
                                                If Trim(samRecord(66)) <> "" Then
                                                    ' The freeze date is turned into the compact form
                                                    ' that is compared as text with the YYYYMMDD payment
                                                    ' dates. A payment on the freeze day itself is
                                                    ' already excluded, because the test is
                                                    ' greater-or-equal.
                                                    sFreezePaidToDate = modDateYYYY(samRecord(66))
                                                End If
                                                ' Payments come as date and amount pairs. YYYYMMDD
                                                ' strings compare in date order because they are
                                                ' fixed width. Dates on or after the freeze date,
                                                ' after the import month, or before the prior actual
                                                ' month are ignored.
                                                For iBalanceKeyPass As Integer = 0 To UBound(asPayments) Step 2
                                                    Dim bThisDateIsGood As Boolean = True
                                                    If asPayments(iBalanceKeyPass) <> "" Then
                                                        If sFreezePaidToDate <> "" Then
                                                            If Trim(asPayments(iBalanceKeyPass)) >= sFreezePaidToDate Then
                                                                bThisDateIsGood = False
                                                            End If
                                                        End If
                                                        ' Only the YYYYMM part is compared, so every payment
                                                        ' inside the import month counts whatever its day,
                                                        ' and any payment in a later month is left out.
                                                        If Trim(asPayments(iBalanceKeyPass)).Substring(0, 6) > modDateYYYY(sFileImportDate).Substring(0, 6) Then
                                                            bThisDateIsGood = False
                                                        End If
                                                        ' Payments before the prior actual month are
                                                        ' dropped. When history was applied, that month is
                                                        ' the import month, so only import-month payments
                                                        ' remain.
                                                        If Trim(asPayments(iBalanceKeyPass)).Substring(0, 6) < modDateYYYY(sPriorActualDate).Substring(0, 6) Then
                                                            bThisDateIsGood = False
                                                        End If
                                                        '
                                                        If bThisDateIsGood = True Then
                                                            ' Only pairs that pass the date tests are parsed, so
                                                            ' an unreadable amount on an ignored date is never
                                                            ' read.
                                                            Dim dImportAmount As Double = CDbl(asPayments(iBalanceKeyPass + 1))
                                                            If dImportAmount <> 0 Then
                                                                ' The YYYYMMDD text is rebuilt as MM/DD/YYYY for
                                                                ' modGetDate. The latest payment date seen becomes
                                                                ' the prior actual date after the loop.
                                                                Dim dtThisPaymentDate As DateTime = modGetDate(asPayments(iBalanceKeyPass).Substring(4, 2) & "/" & asPayments(iBalanceKeyPass).Substring(6, 2) & "/" & asPayments(iBalanceKeyPass).Substring(0, 4), True)
                                                                If dtThisPaymentDate > dtPDate Then
                                                                    dtPDate = dtThisPaymentDate
                                                                End If
                                                                ' Payments are scaled by the same face-value
                                                                ' percentage as the balances, so they stay in
                                                                ' proportion.
                                                                If dFaceValueOptionPercent > 0 And dFaceValueOptionPercent <> 100 Then
                                                                    ' dFaceValueOptionPercent is already a fraction
                                                                    ' here, for example 0.5, so a payment of 400 is
                                                                    ' taken as 200, keeping the payments in step with
                                                                    ' the scaled face.
                                                                    dImportAmount = CDbl(Format(dImportAmount * dFaceValueOptionPercent, "#0.00000"))
                                                                End If
                                                            End If
                                                            ' A date that is already listed, from history or an
                                                            ' earlier pair, has its amount added onto the
                                                            ' existing entry rather than being listed twice.
                                                            Dim idate As Integer = alPaymentDates.IndexOf(asPayments(iBalanceKeyPass))
                                                            If idate < 0 Then
                                                                dHoldRunningBalance += dImportAmount
                                                                '
                                                                alPaymentDates.Add(asPayments(iBalanceKeyPass))
                                                                alPaymentAmounts.Add(Format(dImportAmount, "#,##0.00"))
                                                                ' In file mode, a payment dated before the begin
                                                                ' date pulls the begin date back to that payment.
                                                                Select Case asPayments(iBalanceKeyPass)
                                                                    ' Select Case Is < compares the YYYYMMDD texts.
                                                                    ' Single-record calls keep column 3 even when a
                                                                    ' payment comes before it.
                                                                    Case Is < modDateYYYY(samRecord(3))
                                                                        If bisThisAFile = True Then
                                                                            samRecord(3) = asPayments(iBalanceKeyPass).Substring(4, 2) & "/" & asPayments(iBalanceKeyPass).Substring(6, 2) & "/" & asPayments(iBalanceKeyPass).Substring(0, 4)
                                                                        End If
                                                                End Select
                                                            Else
                                                                'COLLAPSE DUPLICATES INTO A SINGLE MONTHLY TOTAL
                                                                dHoldRunningBalance += dImportAmount
                                                                ' A second amount on a date already listed is added
                                                                ' into the same entry. For example, 300 listed and
                                                                ' then 200 more on that day gives one entry of
                                                                ' 500.00, and both amounts count toward the running
                                                                ' total.
                                                                dImportAmount += CDbl(alPaymentAmounts(idate))
                                                                alPaymentAmounts(idate) = Format(dImportAmount, "#,##0.00")
                                                            End If
                                                        End If
                                                    End If
                                                Next iBalanceKeyPass
                                                '
                                                sPriorActualDate = ChangeDateToMDY(dtPDate)
                                                samRecord(46) = Format(CDbl(samRecord(19)) - dHoldRunningBalance, "#,##0.00")
                                                '
                                                dCurrentFaceValue = CDbl(Format(CDbl(samRecord(19)) - dHoldRunningBalance, "#,##0.00"))
                                                '
                                                If dCurrentFaceValue > CDbl(samRecord(19)) Then
                                                    If bisThisAFile = True Then
                                                        alFASBErrors.Add(sPrependRowStringWithFileInfo & samRecord(30) & ".  A Negative amount in the Payments File is causing Current Face Value to exceed Original Face Value.")
                                                        bmDealWasCloseButDidntPayOffThisMonth = True
                                                    End If
                                                End If
                                                '
                                                If Trim(samRecord(66)) = "" Then
                                                    ' Without a freeze date, a face that is not negative
                                                    ' sends the prior actual date back to the import
                                                    ' date, so the latest payment date is not used for
                                                    ' the maturity count. A negative face keeps the
                                                    ' latest payment date, and in file runs with
                                                    ' payments allowed it logs the message.
                                                    If CDbl(samRecord(46)) < 0 Then
                                                        If bisThisAFile = True And bmMCAallowPayments = True Then
                                                            alFASBErrors.Add(sPrependRowStringWithFileInfo & samRecord(30) & ".  Total Payments of " & Format(dHoldRunningBalance, "#,##0.00") & " is causing Face Value to drop to Negative " & samRecord(46))
                                                        End If
                                                    Else
                                                        sPriorActualDate = sFileImportDate
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Else
                                        dCurrentFaceValue = CDbl(samRecord(46))      'how close does facevalue get to zero.
                                    End If
                                Catch ex As Exception
                                    ' Any failure while reading payments is logged with the ID and
                                    ' the exception text, and the deal continues with whatever was
                                    ' applied before the failure.
                                    alFASBErrors.Add("Error finding payments Key with: " & samRecord(30) & "  " & ex.ToString)
                                End Try

                            End If

                        End If

                        ' The number of payments left is balance ÷ payment, rounded up. For
                        ' example, 10,000 ÷ 2,400 = 4.17, which rounds to 4; since 9,600 is
                        ' short, it becomes 5. Counting starts on the 1st of the month after
                        ' the prior actual date.
                        If bmVALREREL584CalculateFinalPaymentDueDate = True And bmDealWasCloseButDidntPayOffThisMonth = False Then
                            Dim dFaceValueForFinalPaymentDateCalculation As Double = dCurrentFaceValue

                            ' The payoff count uses column 46, the current balance, and not the
                            ' local current face value.
                            dFaceValueForFinalPaymentDateCalculation = CDbl(samRecord(46))
                            '
                            Dim dtStartDate As DateTime = modGetDate(sPriorActualDate, True)
                            dtStartDate = modAddTime(dtStartDate, 1, 1)
                            Dim sNextMonthDate As String = ChangeDateToMDY(dtStartDate)
                            sPriorActualDate = sNextMonthDate.Substring(0, 2) & "/01/" & sNextMonthDate.Substring(6, 4)
                            '
                            Dim dInitialMonthlyPayment As Double = CDbl(samRecord(69))
                            ' Both the balance and the regular payment in column 69 must be
                            ' positive. With a zero payment, maturity and term stay as imported
                            ' and no division by zero is attempted.
                            If dFaceValueForFinalPaymentDateCalculation > 0 And dInitialMonthlyPayment > 0 Then
                                If dFaceValueForFinalPaymentDateCalculation > 0 Then
                                    Dim dDivisor As Double = 0
                                    If dFaceValueForFinalPaymentDateCalculation > dInitialMonthlyPayment Then
                                        Try
                                            dDivisor = CDbl(Format(dFaceValueForFinalPaymentDateCalculation / dInitialMonthlyPayment, "#0"))
                                            If dInitialMonthlyPayment * dDivisor < dFaceValueForFinalPaymentDateCalculation Then
                                                dDivisor += 1
                                            End If
                                        Catch ex As Exception
                                            dDivisor = 1
                                        End Try
                                    Else
                                        ' A balance no larger than one payment, for example 1,500
                                        ' against 2,400, pays off in a single month.
                                        dDivisor = 1
                                    End If

                                    If dDivisor > 0 Then
                                        ' The new maturity is counted from the 1st of the next
                                        ' month for that many months. An empty result leaves
                                        ' maturity and term unchanged.
                                        Dim sMatDate As String = pfunCalculateNewMaturityDate(dDivisor, sPriorActualDate)
                                        If sMatDate <> "" Then
                                            ' Maturity and the term in column 7 are rewritten
                                            ' only when the new date differs. The term counts
                                            ' months inclusively, so maturity 11 months after
                                            ' begin gives a term of 12.
                                            If modDateYYYY(sMatDate) <> modDateYYYY(samRecord(65)) Then
                                                samRecord(65) = sMatDate
                                                Dim iTerm As Long = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(65), True), 1)
                                                iTerm += 1
                                                ' Column 7 is read right after this as the months
                                                ' remaining, so this rewrite changes the schedule
                                                ' length, the calculated payment and every month
                                                ' counter.
                                                samRecord(7) = Format(iTerm, "#0")
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        End If

                        '
                        If bmDealWasCloseButDidntPayOffThisMonth = True Then
                            ' Deals flagged by the face check end here. Their message is already
                            ' logged, and no record is packed.
                            Exit For
                        End If
                        '
                        dInitialBalance = CDbl(samRecord(7))  'monthly payments that are remaining
                        samRecord(28) = samRecord(7)
                        Dim dSamMonthsRemaining As Double = CDbl(samRecord(7))
                        '
                        dCalculatedMonthlyPayment = pfunCalculatePayment(samRecord(3), samRecord(65), CDbl(samRecord(19)))
                        ' A negative payment from the calculator means it failed, and the deal
                        ' is dropped.
                        If dCalculatedMonthlyPayment < 0 Then
                            alFASBErrors.Add(sPrependRowStringWithFileInfo & "Unable to calculate a payment from " & samRecord(3) & " to " & samRecord(65) & " for Face Value of: " & samRecord(19))
                            Exit For
                        End If
                        ' The calculated payment overwrites column 2 for every deal. The
                        ' schedule's regular payment is read from column 69 further down, while
                        ' column 2 is what psubPopulatePayments receives.
                        samRecord(2) = Format(dCalculatedMonthlyPayment, "#,##0.00")
                        '
                        dCashPaymentAmount = CDbl(samRecord(2))
                        '
                        dCalculatedMonthlyPayment = dCashPaymentAmount
                        samRecord(28) = samRecord(7)
                        ' Column 38 starts each deal at 0.00. The history code later stores the
                        ' import-month catch-up amount, or the freeze-day difference, there.
                        samRecord(38) = "0.00"
                        '
                        Dim sHoldInput As String = samRecord(4)
                        ' The raw text is kept in sHoldInput, so an error message quotes what was
                        ' imported rather than what pfunnegative returned.
                        samRecord(4) = pfunnegative(samRecord(4))
                        Try
                            dMerchantsIncomeThisMonth = CDbl(samRecord(4))
                            dMerchantsIncomeThisMonth += dRateAdjustmentThisMonth
                        Catch ex As Exception
                            alFASBErrors.Add(sPrependRowStringWithFileInfo & "Invalid Fee Income: " & sHoldInput)
                            Exit For
                        End Try
                        ' Formatting and re-parsing rounds income to cents, so the comparison with
                        ' expense below uses the same two-decimal value that is stored.
                        samRecord(4) = Format(dMerchantsIncomeThisMonth, "#,##0.00")
                        dMerchantsIncomeThisMonth = CDbl(samRecord(4))
                        '
                        sHoldInput = samRecord(5)
                        samRecord(5) = pfunnegative(samRecord(5))
                        Try
                            dMerchantsExpenseThisMonth = CDbl(samRecord(5))
                            dMerchantsExpenseThisMonth += dExpenseAdjustmentThisMonth
                        Catch ex As Exception
                            alFASBErrors.Add(sPrependRowStringWithFileInfo & "Invalid Expense: " & sHoldInput)
                            Exit For
                        End Try
                        samRecord(5) = Format(dMerchantsExpenseThisMonth, "#,##0.00")
                        dMerchantsExpenseThisMonth = CDbl(samRecord(5))
                        '
                        samRecord(6) = "N"
                        ' Only the net of income and expense is deferred. Income 500 and expense
                        ' 200 give a 300 income deferral, type I, with sign −1. Equal amounts
                        ' leave the type N, the deferral 0 and the sign 1.
                        If dMerchantsIncomeThisMonth > dMerchantsExpenseThisMonth Then
                            dRateAdjustmentTotal = dMerchantsIncomeThisMonth - dMerchantsExpenseThisMonth
                            samRecord(6) = "I"
                            dPrayToGod = -1
                            ' Blank account labels in columns 9 and 10 get default names for the
                            ' deferral type. Labels already present are kept.
                            If Trim(samRecord(9)) = "" Then samRecord(9) = "MyIncome"
                            If Trim(samRecord(10)) = "" Then samRecord(10) = "MyUnearned"
                        End If
                        If dMerchantsExpenseThisMonth > dMerchantsIncomeThisMonth Then
                            dRateAdjustmentTotal = dMerchantsExpenseThisMonth - dMerchantsIncomeThisMonth
                            samRecord(6) = "E"
                            dPrayToGod = 1
                            If Trim(samRecord(9)) = "" Then samRecord(9) = "MyExpense"
                            If Trim(samRecord(10)) = "" Then samRecord(10) = "MyPrepaid"
                        End If
                        samRecord(8) = Format(dRateAdjustmentTotal, "#,##0.00")
                        ' The deferral is stored with two decimals and read back, so the
                        ' unamortized amount starts at exactly the stored figure.
                        dRateAdjustmentTotal = CDbl(samRecord(8))
                        dUnamortizedDeferral = dRateAdjustmentTotal
                        '
                        samRecord(26) = samRecord(8)        'deferral before ANY amortization
                        samRecord(24) = "0.00"
                        samRecord(25) = "0.00"
                        ' The original face is taken after face-value scaling, so with column 1 at
                        ' 50 it is half the imported face.
                        dOriginalFaceValueLoanLife = CDbl(samRecord(19))
                        If ModCustomer.bShortFile = True Then
                            Dim dChkThis As Double = dOriginalFaceValueLoanLife
                            ' The demo limits apply to the unscaled face. A scaled face of
                            ' 10,000 at 50 is checked as 20,000.
                            Dim dNoteRate As Double = CDbl(samRecord(1))
                            If dNoteRate < 100 Then
                                Try
                                    dChkThis /= (dNoteRate / 100)
                                Catch ex As Exception
                                End Try
                            End If
                            '
                            If dChkThis < 20000 Then
                                alFASBErrors.Add(sPrependRowStringWithFileInfo & " For demo only, Original Face Value can not be less than 20,000.00")
                                Exit For
                            End If
                            If dChkThis > 40000 Then
                                alFASBErrors.Add(sPrependRowStringWithFileInfo & " For demo only, Original Face Value can not exceed 40,000.00")
                                Exit For
                            End If
                        End If

                        dStartingRatePercent = 0
                        sHoldInput = samRecord(2)
                        ' The payment is read from column 69. A value that cannot be parsed
                        ' drops the deal, and a negative one only warns. Zero is accepted only
                        ' when column 53 is filled or column 50 is "T".
                        sHoldInput = samRecord(69)
                        Try
                            dCashPaymentAmount = Convert.ToDouble(CDec(sHoldInput))
                        Catch ex As Exception
                            dCashPaymentAmount = 0
                            samRecord(2) = "0.00"
                            alFASBErrors.Add(sPrependRowStringWithFileInfo & "Invalid Payment: " & sHoldInput)
                            Exit For
                        End Try
                        If dCashPaymentAmount < 0 Then
                            alFASBErrors.Add(sPrependRowStringWithFileInfo & " Invalid Payment - can not be negative: " & sHoldInput)
                        End If
                        If dCashPaymentAmount = 0 Then
                            If Trim(samRecord(53)) = "" Then
                                If samRecord(50) <> "T" Then
                                    alFASBErrors.Add(sPrependRowStringWithFileInfo & " Invalid Payment: " & sHoldInput)
                                End If
                            End If
                        End If
                        '
                        dInterestApplicable = 0
                        ' A zero deferral needs no rate. Otherwise the single-record rate from
                        ' column 15 is used, and leaving that at 0 makes the effective rate
                        ' get solved below.
                        If dUnamortizedDeferral = 0 Then
                            samRecord(16) = "0.00000"
                        Else
                            dInterestApplicable = dMerchantsTotalLimit
                            ' In file runs this stores 0, which leaves the rate to be solved
                            ' below. A single-record rate is kept here with ten decimals until the
                            ' rate step rewrites column 16 with five.
                            samRecord(16) = Format(dInterestApplicable, "#0.0000000000")
                        End If
                        '
                        Dim bNothingToAmortize As Boolean = False
                        ' A face value of zero or less is recorded but not amortized.
                        If dOriginalFaceValueLoanLife <= 0 Then
                            bNothingToAmortize = True
                        End If
                        ' All the month counters start from the remaining term in column 7. A term
                        ' of 36 gives 36 months to amortize, 36 left in the schedule and 36 left
                        ' overall.
                        dTotalMonthsToAmortize = dInitialBalance
                        dMonthsRemainingInSchedule = dTotalMonthsToAmortize
                        Dim dMonthsLeft As Double = dInitialBalance
                        Dim dMonthsPassed As Double = 0
                        dMonthlyBalloonMonthsRemaining = 0
                        Dim dOriginalTermInMonths As Double = dTotalMonthsToAmortize
                        ' The next paid-to date starts at the begin date. On the monthly cycle it
                        ' decides which schedule month has a payment due, and after each payment
                        ' modfunFASBBumpPaidToDate moves it forward.
                        Dim sNextPaidToDate As String = samRecord(3)
                        Dim sAccrualMonthDate As String = samRecord(3)
                        ' A shared copy of the accrual month, refreshed at the start of every
                        ' month pass.
                        smVALREREL10AccrualMonth = sAccrualMonthDate
                        ' Day of month is taken from MM/DD/YYYY. A non-retro deal starting
                        ' after the 15th begins accruing next month; one starting on the 15th
                        ' or earlier accrues now but has its first payment month moved forward
                        ' at the schedule setup.
                        Dim dStartDay As Double = CDbl(sNextPaidToDate.Substring(3, 2))
                        ' Begin day 20 on a non-retro deal moves accrual to the same day of the
                        ' next month. Begin day 15 keeps accrual in the begin month.
                        If dStartDay > 15 AndAlso samRecord(56) <> "Y" Then
                            sAccrualMonthDate = ChangeDateToMDY(modAddTime(modGetDate(sAccrualMonthDate, True), 1, 1))
                        End If
                        iRetroAccruedInterestMonths = 0
                        ' The begin date is saved for every deal but written back only for retro
                        ' rows, just before packing.
                        sRetroOriginalSamBeginDate = samRecord(3)
                        ' A retro row with a positive column 60 gets one accrued-interest
                        ' month. The begin date moves to the first paid-to date, with column
                        ' 56 blanked only for the duration of that call.
                        If samRecord(56) = "Y" AndAlso CInt(samRecord(60)) > 0 Then
                            ' This adds one row to dRetroArray and shifts the retro paydown month
                            ' back by one. It also stops the rate solved after payment setup from
                            ' replacing dInterestApplicable. Column 60 must read as a whole
                            ' number, or CInt throws in the test above and ends the run in the
                            ' outer Catch.
                            iRetroAccruedInterestMonths = 1
                            samRecord(56) = ""
                            sAccrualMonthDate = modfunFASBCreateFirstPaidToDate(samRecord(3), samRecord(44))
                            samRecord(3) = sAccrualMonthDate
                            samRecord(56) = "Y"
                        End If
                        ' iTotalDays stays 1 unless a retro schedule is built, where it becomes
                        ' the inclusive day count that sizes dRetroArray.
                        Dim iTotalDays As Integer = 1
                        Dim dAmortizationBase As Double = 0
                        Dim sEIRErrorMessage As String = ""
                        ' The stop and write-off day counts are reset per deal. A value of 0 means
                        ' no limit, because the daily loop acts only on values above 0.
                        iStopDays = 0
                        Dim sNewFreezeDate As String = ""
                        iWriteOffDays = 0
                        Dim sCustomCode As String = Trim(UCase(smVALREREL310CustomCode))
                        ' The custom code is trimmed and upper-cased before the comparison, so
                        ' spacing or case in the setting does not matter. A write-off date 10 days
                        ' after begin gives iWriteOffDays of 11.
                        If sCustomCode = "VELVELOR20230516" AndAlso samRecord(71) <> "" Then
                            ' Write-off days are counted inclusively from the begin date to
                            ' column 71, and only under this custom code. From that day on,
                            ' payments and interest stop.
                            iWriteOffDays = CInt(modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(71), True), 3) + 1)
                        End If
                        ' Collects the principal paid at payment steps during a month. It is
                        ' handed to psubDoWeChangeFeeToPrincipal when a month or a deal is packed,
                        ' and cleared at the start of each month.
                        Dim dFeeToPrincipal As Double = 0
                        Dim iEIRPass As Integer = 0
                        Dim bEIROkay As Boolean = True
                        ' A one-pass loop again, so Exit For on a rate failure skips the rate text
                        ' and the list reset and goes straight to the bEIROkay check.
                        For iEIRPass = 1 To 1
                            If bmDealWasCloseButDidntPayOffThisMonth = True Then
                                Exit For
                            End If
                            ' Only deals without a preset rate are solved. A single-record rate
                            ' from column 15 skips this whole block and is already in column 16.
                            If dInterestApplicable = 0 Then
                                ' The payment text is taken after column 2 was set to the
                                ' calculated payment, and it is what the monthly solver receives.
                                Dim sPaymentText As String = samRecord(2)
                                Dim dEIRBalance As Double = 0
                                ' The deferral is the net amount and is positive for both types.
                                ' The direction comes only from dPrayToGod.
                                Dim dEIRDeferral As Double = dRateAdjustmentTotal
                                imError = 0
                                ' A balloon loan measures the effective rate against the
                                ' balloon amount in column 29 instead of the face value.
                                If bFASBisBalloon = False Then
                                    dEIRBalance = dOriginalFaceValueLoanLife
                                Else
                                    dEIRBalance = CDbl(samRecord(29))
                                End If
                                imError = 0
                                If dEIRDeferral = 0 Or dEIRBalance = 0 Then
                                    dInterestApplicable = 0
                                    imError = 0
                                End If
                                Dim dInitialIRR As Double = 0
                                ' Starts at 9999999 and is lowered only in prospective-only mode,
                                ' first to the day count of the first month and later to the count
                                ' up to each month's end.
                                imusc584ProspectiveOnlyDays = 9999999
                                If imError = 0 Then
                                    ' The amortization base is balance + deferral × sign; for
                                    ' example, 10,000 + 300 × −1 = 9,700.
                                    dAmortizationBase = dEIRBalance + dEIRDeferral * dPrayToGod
                                    ' Only retro rows get a daily schedule. Other rows solve a
                                    ' monthly effective rate instead.
                                    If samRecord(56) = "Y" Then
                                        ' Begin and maturity become DateTime values for the day
                                        ' counts. Column 3 is the accrual start if the retro
                                        ' accrued-interest step moved it.
                                        Dim dtBeginDate As DateTime = modGetDate(samRecord(3), True)
                                        Dim dtMaturityDate As DateTime = modGetDate(samRecord(65), True)
                                        ' Days are counted inclusively from begin to maturity.
                                        ' Row 0 of dRetroArray holds the starting principal
                                        ' (column 8), deferral (column 9) and carrying value
                                        ' (column 10). The extra 20 rows plus the accrued
                                        ' months leave room for the end marker and the totals
                                        ' row.
                                        iTotalDays = CInt(modCalcTime(dtBeginDate, dtMaturityDate, 3)) + 1
                                        ReDim dtotaldaysinEachMonth(CInt(modCalcTime(dtBeginDate, dtMaturityDate, 1) + 1))
                                        ' ReDim without Preserve clears the array. A 365-day term
                                        ' with no accrued month gives rows 0 to 385 and columns 0
                                        ' to iRetroColumns.
                                        ReDim ModFASBUSCLoans501.dRetroArray(iTotalDays + 20 + iRetroAccruedInterestMonths, iRetroColumns)
                                        ModFASBUSCLoans501.dRetroArray(0, 8) = dOriginalFaceValueLoanLife
                                        ModFASBUSCLoans501.dRetroArray(0, 9) = dUnamortizedDeferral
                                        ModFASBUSCLoans501.dRetroArray(0, 10) = dOriginalFaceValueLoanLife + dUnamortizedDeferral * dPrayToGod
                                        Dim iDay As Integer = 0
                                        Dim dIRRRounded As Double
                                        ' Column 23 keeps the original face for the frozen-summary
                                        ' arithmetic at the end of the schedule.
                                        samRecord(23) = samRecord(19)
                                        ' From here, column 3 holds the accrual start, so payment
                                        ' population and the rate steps count days from it.
                                        samRecord(3) = sAccrualMonthDate
                                        ' The paid-to date in column 47 is dropped in these
                                        ' cases: there is no import date; the begin date is
                                        ' after the import month; the paid-to date is after
                                        ' the import month; or maturity falls on or before
                                        ' paid-to, unless a freeze date on or before the
                                        ' import month exists.
                                        If sFileImportDate = "" Then
                                            samRecord(47) = ""
                                        Else
                                            ' modDateYYMM comparisons go by month only, so a begin
                                            ' date late in the import month still counts as in
                                            ' that month.
                                            If modDateYYMM(samRecord(3)) > modDateYYMM(sFileImportDate) Then
                                                samRecord(47) = ""
                                            End If
                                            If samRecord(47) <> "" Then
                                                If modDateYYMM(samRecord(47)) > modDateYYMM(sFileImportDate) Then
                                                    samRecord(47) = ""
                                                End If
                                                If modDateYYMM(samRecord(65)) <= modDateYYMM(samRecord(47)) Then
                                                    If samRecord(66) <> "" Then
                                                        ' This test uses smVALREREL502FileImportDate, a
                                                        ' separate shared import date, and not the
                                                        ' sFileImportDate parameter.
                                                        If modDateYYMM(samRecord(66)) > modDateYYMM(smVALREREL502FileImportDate) Then
                                                            samRecord(47) = ""
                                                        End If
                                                    Else
                                                        samRecord(47) = ""
                                                    End If
                                                End If
                                            End If
                                        End If
                                        If Trim(samRecord(47)) = "" Or sFileImportDate = "" Then
                                            ' Without a paid-to date, the whole term is populated
                                            ' from begin to maturity with the column 2 payment,
                                            ' starting at day slot 1 and using the full face.
                                            psubPopulatePayments(samRecord(30), samRecord(3), samRecord(65), CDbl(samRecord(2)), 1, CDbl(samRecord(19)), 0, 0, samRecord(70))
                                        Else
                                            ' Paid down is the original face less the paid-to
                                            ' balance. For example, 10,000 − 7,500 = 2,500.
                                            Dim dPaidToDateBalance As Double = CDbl(samRecord(46))
                                            Dim dPaidDownAmount As Double = dOriginalFaceValueLoanLife - dPaidToDateBalance
                                            Dim dtPaidToDate As DateTime = modGetDate(samRecord(47), True)
                                            Dim iFreezeOffset As Integer = 0
                                            Dim sFreezeDate As String = samRecord(66)
                                            ' A freeze date on or before the import month
                                            ' replaces the paid-to date as the cut point and
                                            ' turns on freeze handling.
                                            If samRecord(66) <> "" Then
                                                If modDateYYMM(sFreezeDate) <= modDateYYMM(smVALREREL502FileImportDate) Then
                                                    dtPaidToDate = modGetDate(sFreezeDate, True)
                                                    ModVALREREL584.bmusc584FreezeDate = True
                                                End If
                                            End If
                                            Dim sPaymentStartDate As String = ""
                                            ' Payments start on the last day of the paid-to
                                            ' month. A 30-day month gives day 30, a 31-day month
                                            ' gives day 31.
                                            sPaymentStartDate = samRecord(47).Substring(0, 3) & Format(DateTime.DaysInMonth(dtPaidToDate.Year, dtPaidToDate.Month), "00") & "/" & samRecord(47).Substring(6, 4)
                                            If ModVALREREL584.bmusc584FreezeDate = True Then
                                                sPaymentStartDate = sFreezeDate
                                                ' When frozen, payments start at the freeze date and
                                                ' the cut-off index is copied from iTotalTermInDays.
                                                ' Further down it is replaced by the begin-to-freeze
                                                ' day count when column 66 is still filled.
                                                iNumberOfPaymentsAfterFirstPaymentDate = iTotalTermInDays
                                                ' When frozen, row 0 is cut down to the paid-down
                                                ' part while keeping the carrying-to-principal
                                                ' ratio. For example, 9,700 ÷ 10,000 = 0.97, so
                                                ' 2,500 paid down carries at 2,425 and its deferral
                                                ' becomes 75.
                                                Dim dDeferralRatio As Double = ModFASBUSCLoans501.dRetroArray(0, 10) / ModFASBUSCLoans501.dRetroArray(0, 8)
                                                ModFASBUSCLoans501.dRetroArray(0, 10) = CDbl(Format(dPaidDownAmount * dDeferralRatio, "#,##0.00"))
                                                ModFASBUSCLoans501.dRetroArray(0, 8) = dPaidDownAmount
                                                ' Column 9 is the absolute gap between the cut-down
                                                ' principal and carrying value, so it stays positive
                                                ' for both deferral types.
                                                If ModFASBUSCLoans501.dRetroArray(0, 8) > ModFASBUSCLoans501.dRetroArray(0, 10) Then
                                                    ModFASBUSCLoans501.dRetroArray(0, 9) = ModFASBUSCLoans501.dRetroArray(0, 8) - ModFASBUSCLoans501.dRetroArray(0, 10)
                                                Else
                                                    ModFASBUSCLoans501.dRetroArray(0, 9) = ModFASBUSCLoans501.dRetroArray(0, 10) - ModFASBUSCLoans501.dRetroArray(0, 8)
                                                End If
                                            End If
                                            Dim dNewPayment As Double = 0
                                            If bmMCAallowPayments = True Then
                                                ' With payments allowed, column 2 is replaced by the
                                                ' regular payment from column 69 before the schedule
                                                ' is populated.
                                                samRecord(2) = samRecord(69)
                                                dNewPayment = CDbl(samRecord(2))
                                            Else
                                                dNewPayment = CDbl(samRecord(2))
                                            End If
                                            ' Without payments allowed, the schedule ends the
                                            ' day before the freeze date, and column 66 is
                                            ' temporarily overwritten with that day.
                                            ' sOriginalFreezeDate restores it before the record
                                            ' is packed.
                                            If samRecord(66) <> "" Then
                                                sPaymentStartDate = samRecord(66)
                                                If bmMCAallowPayments = False Then
                                                    sPaymentStartDate = ChangeDateToMDY(modAddTime(modGetDate(sPaymentStartDate, True), -1, 3))
                                                    iFreezeOffset = 0
                                                    samRecord(66) = sPaymentStartDate
                                                End If
                                            End If
                                            If bNotRetro And Not ModVALREREL584.bmusc584FreezeDate Then
                                                Dim dtFirstMonth As DateTime = modGetDate(samRecord(3), True)
                                                ' A begin date in a 30-day month gives a first-month
                                                ' end on day 30 of that month. When maturity falls
                                                ' in that month or earlier, maturity is used
                                                ' instead.
                                                Dim sFirstMonthEnd As String = samRecord(3).Substring(0, 3) & Format(DateTime.DaysInMonth(dtFirstMonth.Year, dtFirstMonth.Month), "00") & samRecord(3).Substring(5)
                                                If modDateYYMM(sFirstMonthEnd) >= modDateYYMM(samRecord(65)) Then
                                                    sFirstMonthEnd = samRecord(65)
                                                End If
                                                ' Days after the first month that have no payment
                                                ' yet are filled from column 69 wherever a payment
                                                ' is due. If the rate cannot be solved (-999999),
                                                ' bNotRetro is cleared so the rate is solved again
                                                ' below.
                                                If iTotalPaymentDays < iTotalTermInDays Then
                                                    Dim iFillDay As Integer = 0
                                                    ' Filling starts one slot past the days already
                                                    ' populated. For example, with 31 days populated and
                                                    ' a 365-day term, slots 32 to 365 are filled, and
                                                    ' the term counter is updated to 365.
                                                    Dim iFirstFillDay As Integer = iTotalTermInDays + 1
                                                    Dim dtFillDate As DateTime = modGetDate(sFirstMonthEnd, True)
                                                    dtFillDate = dtFillDate.AddDays(1)
                                                    Dim lTermDays As Long = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(65), True), 3) + 1
                                                    iTotalTermInDays = CInt(lTermDays)
                                                    For iFillDay = iFirstFillDay To CInt(lTermDays)
                                                        ' A return of 1 marks a payment day. Column 18 keeps
                                                        ' the scheduled payment, so the daily loop can copy
                                                        ' it back into column 2.
                                                        If pfunIsaPaymentDue(dtFillDate) = 1 Then
                                                            ModFASBUSCLoans501.dRetroArray(iFillDay, 2) = CDbl(samRecord(69))
                                                            ModFASBUSCLoans501.dRetroArray(iFillDay, 18) = ModFASBUSCLoans501.dRetroArray(iFillDay, 2)
                                                            iTotalPaymentDays += 1
                                                        Else
                                                            ModFASBUSCLoans501.dRetroArray(iFillDay, 2) = 0
                                                            ModFASBUSCLoans501.dRetroArray(iFillDay, 18) = 0
                                                        End If
                                                        dtFillDate = dtFillDate.AddDays(1)
                                                    Next iFillDay
                                                    ' The rate is solved from day 0 over the filled
                                                    ' schedule. Unless it fails, this result becomes the
                                                    ' deal's rate after the population steps.
                                                    dInitialIRR = modfunVALREREL584CalculateIRR(0)
                                                    If dInitialIRR = -999999 Then
                                                        bNotRetro = False
                                                    End If
                                                End If
                                            End If
                                            Dim bPopulateAllPayments As Boolean = True
                                            ' Prospective-only sets the first rate from the
                                            ' first month alone. The first month runs from the
                                            ' begin date to its month end, or to maturity if
                                            ' that comes first, counted inclusively.
                                            If ModVALREREL584.bmusc584FreezeDate = False AndAlso bmusc584ProspectiveOnly = True Then
                                                Dim dtProspectiveStart As DateTime = modGetDate(samRecord(3), True)
                                                Dim sProspectiveEnd As String = samRecord(3).Substring(0, 3) & Format(DateTime.DaysInMonth(dtProspectiveStart.Year, dtProspectiveStart.Month), "00") & samRecord(3).Substring(5)
                                                If modDateYYMM(sProspectiveEnd) >= modDateYYMM(samRecord(65)) Then
                                                    sProspectiveEnd = samRecord(65)
                                                End If
                                                ' Begin on day 10 of a 30-day month gives 20 days
                                                ' between the dates, plus 1, so 21 days.
                                                imusc584ProspectiveOnlyDays = CInt(modCalcTime(dtProspectiveStart, modGetDate(sProspectiveEnd, True), 3))
                                                imusc584ProspectiveOnlyDays += 1
                                                psubPopulatePayments(samRecord(30), samRecord(3), samRecord(65), CDbl(samRecord(2)), 1, dOriginalFaceValueLoanLife, 0, iFreezeOffset, samRecord(70))
                                                ' Prospective-only mode populates the whole term and
                                                ' solves the rate at once from the first month, and
                                                ' the general population below is skipped.
                                                dInterestApplicable = modfunVALREREL584CalculateIRR(0)
                                                bPopulateAllPayments = False
                                            End If
                                            If bPopulateAllPayments = True Then
                                                ' The first population runs from begin to the
                                                ' paid-to month end, or to the freeze date, using
                                                ' the paid-down amount as its balance. That is 2,500
                                                ' when 7,500 is still owed on a 10,000 face.
                                                psubPopulatePayments(samRecord(30), samRecord(3), sPaymentStartDate, CDbl(samRecord(2)), 1, dPaidDownAmount, 0, iFreezeOffset, samRecord(70))
                                            End If
                                            If ModVALREREL584.bmusc584FreezeDate = False Then
                                                ' After the paid-to date, the rest of the term
                                                ' restarts on the 1st of the following month. A new
                                                ' payment is computed on the paid-to balance and
                                                ' appended after the existing days, and the day
                                                ' counters are added together.
                                                If bPopulateAllPayments = True AndAlso modDateYYMM(samRecord(65)) > modDateYYMM(sFileImportDate) Then
                                                    ' The counters from the first population are held so
                                                    ' they can be added back after the second one. For
                                                    ' example, 90 days plus 275 new days gives 365.
                                                    Dim iHoldPaymentDays As Integer = iTotalPaymentDays
                                                    Dim iHoldTermDays As Integer = iTotalTermInDays
                                                    Dim lMonthsPaid As Long = modCalcTime(modGetDate(samRecord(3), True), dtPaidToDate, 1)
                                                    ' Months paid counts begin to paid-to inclusively,
                                                    ' so begin in January with paid-to in March gives 2
                                                    ' + 1 = 3.
                                                    lMonthsPaid += 1
                                                    If bmMCAallowPayments = True Then
                                                        ' With payments allowed, the restart balance is
                                                        ' dMyImportMonthFaceValue rounded to cents instead
                                                        ' of column 46.
                                                        dPaidToDateBalance = CDbl(Format(dMyImportMonthFaceValue, "#,##0.00"))
                                                    End If
                                                    ' When maturity falls in the import month and the
                                                    ' freeze date is in that same month, the restart is
                                                    ' at the freeze date and one fewer month counts as
                                                    ' paid.
                                                    If modDateYYMM(samRecord(65)) = modDateYYMM(smVALREREL502FileImportDate) Then
                                                        If samRecord(66) <> "" And modDateYYMM(samRecord(66)) = modDateYYMM(samRecord(65)) Then
                                                            ' Maturity and freeze both in the import month
                                                            ' restart the schedule at the freeze date, and
                                                            ' months paid drops by one, for example from 3 to 2.
                                                            sPaymentStartDate = samRecord(66)
                                                            lMonthsPaid -= 1
                                                        End If
                                                    Else
                                                        ' Otherwise the restart is the 1st of the month
                                                        ' after paid-to, so a March paid-to restarts on
                                                        ' April 1.
                                                        dtPaidToDate = modAddTime(dtPaidToDate, 1, 1)
                                                        sPaymentStartDate = ChangeDateToMDY(dtPaidToDate)
                                                        sPaymentStartDate = sPaymentStartDate.Substring(0, 3) & "01/" & sPaymentStartDate.Substring(6, 4)
                                                    End If
                                                    ' The new payment spreads the paid-to balance from
                                                    ' the restart date to maturity, and it replaces
                                                    ' column 2 for the second population and for the
                                                    ' daily schedule.
                                                    dNewPayment = pfunCalculatePayment(sPaymentStartDate, samRecord(65), dPaidToDateBalance)
                                                    samRecord(2) = Format(dNewPayment, "#,##0.00")
                                                    ' The second population starts at slot
                                                    ' iTotalTermInDays + 1, right after the first, and
                                                    ' also receives the months already paid.
                                                    psubPopulatePayments(samRecord(30), sPaymentStartDate, samRecord(65), CDbl(samRecord(2)), iTotalTermInDays + 1, dPaidToDateBalance, CInt(lMonthsPaid), 0, samRecord(70))
                                                    iTotalPaymentDays += iHoldPaymentDays
                                                    iTotalTermInDays += iHoldTermDays
                                                End If
                                            Else
                                                ' This branch is the frozen case. The freeze flag is
                                                ' confirmed, and the cut-off index is taken from the
                                                ' term counter.
                                                ModVALREREL584.bmusc584FreezeDate = True
                                                iNumberOfPaymentsAfterFirstPaymentDate = iTotalTermInDays
                                            End If
                                            ' A freeze date caps processing at the day index
                                            ' from begin to freeze, counted inclusively.
                                            If Trim(samRecord(66)) <> "" Then
                                                iNumberOfPaymentsAfterFirstPaymentDate = CInt(modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(66), True), 3) + 1)
                                            End If
                                        End If
                                        iRateChangeMonth = 0
                                        ' Retro rows with an accrued-interest month skip both
                                        ' branches, so they keep dInterestApplicable as it was set
                                        ' before this block.
                                        If iRetroAccruedInterestMonths = 0 Then
                                            If bNotRetro = False Then
                                                dInterestApplicable = modfunVALREREL584CalculateIRR(0)
                                            Else
                                                dInterestApplicable = dInitialIRR
                                            End If
                                        End If
                                        iRateChangeMonth = 0
                                        modGetDate(samRecord(3), True)
                                        ' The rate is a percentage rounded to 5 places and
                                        ' stored in the array as a fraction; for example,
                                        ' 8.123456 becomes 8.12346 and then 0.0812346.
                                        dIRRRounded = CDbl(Format(dInterestApplicable, "#0.00000"))
                                        ' dStartingRatePercent is 0 at this point, so row 0's
                                        ' column 11 holds 0. On day rows, column 11 is the flag
                                        ' that says whether a day accrues interest.
                                        ModFASBUSCLoans501.dRetroArray(0, 11) = dStartingRatePercent / 100
                                        ModFASBUSCLoans501.dRetroArray(0, 12) = dIRRRounded / 100
                                        ' Day rows from 1 to the next-to-last take the unrounded
                                        ' rate with seven decimals. Prospective-only and
                                        ' retro-balance steps later overwrite it from a given day
                                        ' onward.
                                        For iDay = 1 To UBound(ModFASBUSCLoans501.dRetroArray, 1) - 1
                                            ModFASBUSCLoans501.dRetroArray(iDay, 12) = CDbl(Format(dInterestApplicable / 100, "#0.0000000"))
                                        Next iDay
                                    Else
                                        ' Non-retro deals solve a monthly rate from the
                                        ' amortization base, the term in months, the payment text
                                        ' and the cycle in column 20. No daily array is built for
                                        ' them here.
                                        dInterestApplicable = modfunFASBCalculateMonthlyEIR(dAmortizationBase, dOriginalTermInMonths, CDbl(sPaymentText), samRecord(20))
                                    End If
                                End If
                                ' -999999 means the rate solver failed. The failure is
                                ' forgiven, with a zero rate, when the begin month is after
                                ' the import month (column 61 = "1"). It is also forgiven when
                                ' begin and maturity share a month and nothing has been paid
                                ' down (column 61 = "2").
                                If dInterestApplicable = -999999 Then
                                    imError = 1
                                    sEIRErrorMessage = "EIR calculation produced an error or a value less than zero."
                                End If
                                If imError <> 0 Then
                                    If modDateYYMM(samRecord(3)) > modDateYYMM(sFileImportDate) Then
                                        dInterestApplicable = 0
                                        samRecord(61) = "1"
                                        imError = 0
                                    End If
                                    ' samRecord(19) = samRecord(46) compares text, so 10,000.00
                                    ' and 10000 do not count as equal even though the amounts
                                    ' match.
                                    If imError <> 0 AndAlso modDateYYMM(samRecord(3)) = modDateYYMM(samRecord(65)) AndAlso samRecord(19) = samRecord(46) Then
                                        dInterestApplicable = 0
                                        samRecord(61) = "2"
                                        imError = 0
                                    End If
                                    If imError <> 0 Then
                                        imError = 0
                                        ' Any other rate failure drops the deal after the
                                        ' message.
                                        alFASBErrors.Add(sPrependRowStringWithFileInfo & " Unable to calculate an Effective Interest Rate.")
                                        bEIROkay = False
                                        Exit For
                                    End If
                                    ' Reaching here means the failure was forgiven. The rate
                                    ' becomes 0, and column 61 holds the reason code 1 or 2.
                                    imError = 0
                                    dInterestApplicable = 0
                                End If
                                ' Column 16 holds the rate as a percentage with five decimals, and
                                ' the month loop divides it by 100.
                                samRecord(16) = Format(dInterestApplicable, "#0.00000")
                            End If
                            ' The payment lists are emptied after the rate step whenever they hold
                            ' entries, so the dated payments gathered for this deal go no further.
                            If alPaymentDates.Count > 0 Then
                                alPaymentDates = New ArrayList
                                alPaymentAmounts = New ArrayList
                            End If
                        Next iEIRPass
                        If bEIROkay = False Then
                            Exit For
                        End If
                        ' Retro rows in a multiple-fee file run are not amortized on this
                        ' first pass.
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees = True AndAlso samRecord(56) = "Y" Then
                            If bisThisAFile = True AndAlso bVALREREL10RecordsAreSamRecords = False Then
                                bNothingToAmortize = True
                            End If
                        End If
                        ' An accrual start after calc-through amortizes nothing, unless a
                        ' restart date in column 36 falls on or before calc-through. In that
                        ' case the restart date becomes the accrual month.
                        If modDateYYMM(sAccrualMonthDate) > modDateYYMM(sFASBCalcThruDate) Then
                            bNothingToAmortize = True
                            If Trim(samRecord(36)) <> "" Then
                                Dim sRestartDate As String = Trim(samRecord(36))
                                If modDateYYMM(sRestartDate) <= modDateYYMM(sFASBCalcThruDate) Then
                                    bNothingToAmortize = False
                                    sAccrualMonthDate = sRestartDate
                                End If
                            End If
                        End If
                        ' Single-record calls also apply a restart date on or before the accrual
                        ' month, even when accrual is not past calc-through, and accrual then
                        ' starts at that date.
                        If bisThisAFile = False AndAlso Trim(samRecord(36)) <> "" Then
                            Dim sRestartDate As String = Trim(samRecord(36))
                            If modDateYYMM(sRestartDate) <= modDateYYMM(sAccrualMonthDate) Then
                                bNothingToAmortize = False
                                sAccrualMonthDate = sRestartDate
                            End If
                        End If
                        samRecord(23) = samRecord(19)
                        If bNothingToAmortize = False Then
                            ' This counter counts down to 0, which is one of the ways the month
                            ' loop ends early.
                            Dim dMonthsRemaining As Double = dTotalMonthsToAmortize
                            ' The schedule month is the 1st of the accrual month, moved one
                            ' month ahead for non-retro deals starting on or before the 15th.
                            Dim sScheduleMonth As String = sAccrualMonthDate.Substring(0, 2) & "/01/" & sAccrualMonthDate.Substring(6, 4)
                            ' Each month's scheduled payment starts as the regular payment from
                            ' column 69, and it is reset to that value after every payment step.
                            Dim dThisPayment As Double = dCashPaymentAmount
                            If Not (dStartDay > 15) AndAlso samRecord(56) <> "Y" Then
                                dStartDay = 30
                                ' A non-retro deal beginning on day 10 gets a schedule month one
                                ' ahead of its accrual month. The start day is set to 30 for the
                                ' month loop.
                                sScheduleMonth = ChangeDateToMDY(modAddTime(modGetDate(sScheduleMonth, True), 1, 1))
                            End If
                            ' Principal, carrying value and deferral start from row 0 of
                            ' dRetroArray, which a frozen schedule has already cut down to the
                            ' paid-down part.
                            Dim dPrincipalBalance As Double = ModFASBUSCLoans501.dRetroArray(0, 8)
                            Dim dCarryingBalance As Double = ModFASBUSCLoans501.dRetroArray(0, 10)
                            dUnamortizedDeferral = ModFASBUSCLoans501.dRetroArray(0, 9)
                            ' Column 16 holds a percentage, and this turns it into a fraction.
                            Dim dDailyRate As Double = CDbl(samRecord(16)) / 100
                            Dim bBiWeekly As Boolean = False
                            If samRecord(20) = "26" Then
                                bBiWeekly = True
                            End If
                            If bBiWeekly = False Then
                                Dim dDailyInterestIncome As Double = 0
                                Dim dDailyInterest As Double = 0
                                Dim dMonthPrincipalReduction As Double = 0
                                Dim dMonthAmortization As Double = 0
                                Dim dLifeToDateAmortization As Double = 0
                                Dim dMonthInterestIncome As Double = 0
                                Dim dMonthInterestAccrued As Double = 0
                                Dim dMonthDailyAmortization As Double = 0
                                dLifeToDateRecognitionSingleRecordsOnly = 0
                                iRateChangeMonth = 0
                                Dim dPaydownRounding As Double = 0
                                Dim dRetroPaydownOrBalanceAmount As Double = 0
                                Dim dPaydownToZero As Double = 0
                                ' The retro paydown, balance and rate arrays are sized to the
                                ' months remaining, one slot per month.
                                If samRecord(56) = "Y" Then
                                    ' ReDim without Preserve clears these arrays, so every retro
                                    ' deal starts with empty paydown, balance and rate slots sized
                                    ' to its months.
                                    ReDim dRetroParPaydowns(CInt(dMonthsRemaining))
                                    ReDim dRetroParBalances(CInt(dMonthsRemaining))
                                    ReDim sRetroRateChanges(CInt(dMonthsRemaining))
                                ElseIf bmVALREREL501Retro = True AndAlso UBound(ModFASBUSCLoans501.dRetroArray, 1) > 1 Then
                                    ' Non-retro deals in a retro run shrink dRetroArray to 2 × 2,
                                    ' dropping the previous deal's large schedule.
                                    ReDim ModFASBUSCLoans501.dRetroArray(1, 1)
                                    ReDim dRetroParPaydowns(1)
                                    ReDim dRetroParBalances(1)
                                    ReDim sRetroRateChanges(1)
                                End If
                                dFASBloansQuarterlyInterimInterest = 0
                                dMonthsPassedForQuarterly = 0
                                pfunIsThis365Loan(samRecord(51))
                                Dim bPaidOff As Boolean = False
                                iRateChangeMonth = 0
                                Dim iDayIndex As Integer = 0
                                Dim iMonthPass As Integer = 0
                                Dim dRetroBalanceAdjustment As Double = 0
                                Dim bSkipDailyIRR As Boolean = True
                                ' The test compares YYYYMM values, so every month up to and
                                ' including the calc-through month is processed. Exit Do leaves
                                ' sooner when the schedule ends.
                                Do While modDateYYMM(sAccrualMonthDate) <= modDateYYMM(sCalcThruDate)
                                    dRetroBalanceAdjustment = 0
                                    iMonthPass += 1
                                    ' In prospective-only mode, each month after the first
                                    ' rebuilds payments from the begin date to this month's
                                    ' end. The term and payment-day counters are put back
                                    ' afterwards so the full-term totals stay intact, and
                                    ' column 18 is protected across the rate call.
                                    If bmusc584ProspectiveOnly And Not ModVALREREL584.bmusc584FreezeDate AndAlso iMonthPass > 1 Then
                                        Dim sBeginDate As String = samRecord(3)
                                        Dim sMonthEndDate As String = sAccrualMonthDate.Substring(0, 3) & "01/" & sAccrualMonthDate.Substring(6, 4)
                                        Dim dtMonthDate As DateTime = modGetDate(sMonthEndDate, True)
                                        sMonthEndDate = sMonthEndDate.Substring(0, 3) & Format(DateTime.DaysInMonth(dtMonthDate.Year, dtMonthDate.Month), "00") & sMonthEndDate.Substring(5)
                                        If modDateYYMM(sMonthEndDate) >= modDateYYMM(samRecord(65)) Then
                                            sMonthEndDate = samRecord(65)
                                        End If
                                        ' Each later month counts days from the begin date to the
                                        ' end of this month, or to maturity, inclusively.
                                        imusc584ProspectiveOnlyDays = CInt(modCalcTime(modGetDate(sBeginDate, True), modGetDate(sMonthEndDate, True), 3) + 1)
                                        Dim iSaveTermDays As Integer = iTotalTermInDays
                                        Dim iSavePaymentDays As Integer = iTotalPaymentDays
                                        psubPopulatePayments(samRecord(30), samRecord(3), sMonthEndDate, CDbl(samRecord(2)), 0, ModFASBUSCLoans501.dRetroArray(0, 8), 0, 0, samRecord(70))
                                        iTotalTermInDays = iSaveTermDays
                                        iTotalPaymentDays = iSavePaymentDays
                                        Dim sHoldSam18 As String = samRecord(18)
                                        Dim dMonthIRR As Double = modfunVALREREL584CalculateIRR(iDayIndex)
                                        samRecord(18) = sHoldSam18
                                        ' A newly solved rate applies from the current day to
                                        ' the end of the term. Earlier days keep their rate.
                                        If dMonthIRR <> -999999 Then
                                            ' The solved rate is rounded to five decimals for
                                            ' column 16 and written per day as a fraction with
                                            ' eight decimals.
                                            dMonthIRR = CDbl(Format(dMonthIRR, "#0.00000"))
                                            samRecord(16) = Format(dMonthIRR, "#0.00000")
                                            ' Only days from the current index to the end of the
                                            ' term are rewritten. Earlier days keep the rate they
                                            ' accrued at.
                                            For iRateDay As Integer = iDayIndex To iTotalTermInDays
                                                ModFASBUSCLoans501.dRetroArray(iRateDay, 12) = CDbl(Format(dMonthIRR / 100, "#0.00000000"))
                                            Next iRateDay
                                        End If
                                    End If
                                    ' With retro added to balances, any gap between computed
                                    ' (column 13) and recognized (column 14) amortization on
                                    ' the last processed day is taken out of that day's
                                    ' amortization and carried forward. The rate is then
                                    ' solved again from that day. For example, 120 computed
                                    ' against 100 recognized moves 20.
                                    If bmusc584AddRetroToBalances And Not ModVALREREL584.bmusc584FreezeDate Then
                                        If iDayIndex > 0 Then
                                            Dim dRetroDifference As Double = CDbl(Format(ModFASBUSCLoans501.dRetroArray(iDayIndex, 13) - ModFASBUSCLoans501.dRetroArray(iDayIndex, 14), "#,##0.00"))
                                            If dRetroDifference <> 0 Then
                                                ' For income deferrals, the corrected day's net is
                                                ' payment − amortization and carrying is principal −
                                                ' deferral; expense uses plus in both. The deferral
                                                ' is rebuilt from the previous day's deferral less
                                                ' the corrected amortization.
                                                If samRecord(6) = "I" Then
                                                    ModFASBUSCLoans501.dRetroArray(iDayIndex, 5) -= dRetroDifference
                                                    ModFASBUSCLoans501.dRetroArray(iDayIndex, 6) = ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) - ModFASBUSCLoans501.dRetroArray(iDayIndex, 5)
                                                    ModFASBUSCLoans501.dRetroArray(iDayIndex, 9) = ModFASBUSCLoans501.dRetroArray(iDayIndex - 1, 9) - ModFASBUSCLoans501.dRetroArray(iDayIndex, 5)
                                                    ModFASBUSCLoans501.dRetroArray(iDayIndex, 10) = ModFASBUSCLoans501.dRetroArray(iDayIndex, 8) - ModFASBUSCLoans501.dRetroArray(iDayIndex, 9)
                                                Else
                                                    ModFASBUSCLoans501.dRetroArray(iDayIndex, 5) -= dRetroDifference
                                                    ModFASBUSCLoans501.dRetroArray(iDayIndex, 6) = ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) + ModFASBUSCLoans501.dRetroArray(iDayIndex, 5)
                                                    ModFASBUSCLoans501.dRetroArray(iDayIndex, 9) = ModFASBUSCLoans501.dRetroArray(iDayIndex - 1, 9) - ModFASBUSCLoans501.dRetroArray(iDayIndex, 5)
                                                    ModFASBUSCLoans501.dRetroArray(iDayIndex, 10) = ModFASBUSCLoans501.dRetroArray(iDayIndex, 8) + ModFASBUSCLoans501.dRetroArray(iDayIndex, 9)
                                                End If
                                                ' A day whose amortization is corrected down to
                                                ' exactly 0 also has its net cleared.
                                                If ModFASBUSCLoans501.dRetroArray(iDayIndex, 5) = 0 Then
                                                    ModFASBUSCLoans501.dRetroArray(iDayIndex, 6) = 0
                                                End If
                                                dUnamortizedDeferral = ModFASBUSCLoans501.dRetroArray(iDayIndex, 9)
                                                dCarryingBalance = ModFASBUSCLoans501.dRetroArray(iDayIndex, 10)
                                                ' Column 16 is cleared, the adjustment is remembered
                                                ' so this month's shown amortization can be reduced
                                                ' by it, and the lifetime difference starts again at
                                                ' 0.
                                                ModFASBUSCLoans501.dRetroArray(iDayIndex, 16) = 0
                                                dRetroBalanceAdjustment = dRetroDifference
                                                dPaydownRounding = 0
                                                dTransactionLifetimeRecognized = 0
                                                Dim sHoldSam18 As String = samRecord(18)
                                                Dim dNewIRR As Double = modfunVALREREL584CalculateIRR(iDayIndex)
                                                samRecord(18) = sHoldSam18
                                                If dNewIRR <> -999999 Then
                                                    dNewIRR = CDbl(Format(dNewIRR, "#0.00000"))
                                                    samRecord(16) = Format(dNewIRR, "#0.00000")
                                                    For iRateDay As Integer = iDayIndex To iTotalTermInDays
                                                        ModFASBUSCLoans501.dRetroArray(iRateDay, 12) = CDbl(Format(dNewIRR / 100, "#0.00000000"))
                                                    Next iRateDay
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' These per-month figures restart each pass.
                                    ' dMonthlyPaymentAmount gathers every day's payment and any
                                    ' payment-step amount, and it ends in column 3 of the month's
                                    ' row.
                                    dRetroPaydownOrBalanceAmount = 0
                                    dPaydownToZero = 0
                                    dMonthlyPaymentAmount = 0
                                    smVALREREL10AccrualMonth = sAccrualMonthDate
                                    ' Only the year of the accrual month is kept, and it decides
                                    ' whether this month counts toward yearly totals.
                                    sLastMaturityDate = sAccrualMonthDate.Substring(6, 4)
                                    Dim dMonthPrincipalPaid As Double = 0
                                    Dim dMonthInterestTotal As Double = 0
                                    dFeeToPrincipal = 0
                                    ' dLifeToDateRecognitionSingleRecordsOnly counts months
                                    ' from 1. It indexes the days-per-month table and the
                                    ' retro month rows.
                                    dMonthsLeft -= 1
                                    dMonthsPassed += 1
                                    dLifeToDateRecognitionSingleRecordsOnly += 1
                                    ' Columns 37 to 39 are cleared each month, so a packed month
                                    ' does not show values from the month before.
                                    dMonthPrincipalReduction = 0
                                    dMonthAmortization = 0
                                    dMonthInterestIncome = 0
                                    dMonthInterestAccrued = 0
                                    dMonthDailyAmortization = 0
                                    samRecord(37) = "0.00"
                                    samRecord(38) = "0.00"
                                    samRecord(39) = ""
                                    Dim bRestartMonth As Boolean = False
                                    Dim bRestartInCalcMonth As Boolean = False
                                    Dim sRestartMonth As String = Trim(samRecord(36))
                                    ' A restart date (column 36) on or before the accrual
                                    ' month treats the loan as paid off in that month. The
                                    ' whole principal becomes this month's reduction, the
                                    ' balances are zeroed, and "*" is added to the ID once.
                                    If sRestartMonth <> "" AndAlso modDateYYMM(sRestartMonth) <= modDateYYMM(sAccrualMonthDate) Then
                                        bRestartMonth = True
                                        ' A restart in the calc-through month itself sets a second
                                        ' flag. That flag keeps the final-month zeroing further
                                        ' down from wiping the payoff.
                                        If modDateYYMM(sRestartMonth) = modDateYYMM(sCalcThruDate) Then
                                            bRestartInCalcMonth = True
                                        End If
                                    End If
                                    If bRestartMonth = True Then
                                        ' For example, 6,000 of principal becomes a 6,000
                                        ' reduction with a balance of 0 in the restart month.
                                        dMonthPrincipalReduction = dPrincipalBalance
                                        dPrincipalBalance = 0
                                        dCarryingBalance = 0
                                        dMonthsRemaining = 0
                                        dMonthInterestIncome = 0
                                        dMonthInterestAccrued = 0
                                        dMonthInterestTotal = 0
                                        dMonthPrincipalPaid = dMonthPrincipalReduction
                                        ' The schedule month jumps to the restart date itself.
                                        sScheduleMonth = samRecord(36)
                                        If InStr(samRecord(30), "*", CompareMethod.Binary) = 0 Then
                                            ' The star is added only once. The freeze label later
                                            ' checks for it too, so a restarted deal gets no
                                            ' freeze label.
                                            samRecord(30) &= "*"
                                        End If
                                        dVALREREL310CurrentBalance = 0
                                        dVALREREL310CurrentBalanceDate = ""
                                    ElseIf dStartDay > 0 Then
                                        If Not (dMonthsRemaining > dInitialBalance And dStartDay <> 30) Then
                                            dStartDay = 30
                                            ' A retro paydown that would take the principal to
                                            ' zero or below is not applied as a paydown. The
                                            ' whole principal becomes a pay-to-zero instead.
                                            If bPaidOff = False AndAlso bmVALREREL10CreateMultipleRecordsForMultipleFees = False AndAlso samRecord(56) = "Y" AndAlso iRetroViewWhichSchedule <> 9999 AndAlso dMonthsRemaining > 1 Then
                                                ' The retro change for month n is looked up with the
                                                ' accrued month taken off, so month 3 with one
                                                ' accrued month asks for schedule month 2. Months
                                                ' past iRetroViewScheduleShowMaxPaydownsRow get no
                                                ' change.
                                                Dim dRetroChange As Double = 0
                                                If CInt(dLifeToDateRecognitionSingleRecordsOnly) <= iRetroViewScheduleShowMaxPaydownsRow Then
                                                    dRetroChange = pfunGetRetroPaydownOrBalanceChange(CInt(dLifeToDateRecognitionSingleRecordsOnly) - iRetroAccruedInterestMonths, dPrincipalBalance)
                                                End If
                                                ' With 1,000 of principal and a 1,200 paydown, no
                                                ' paydown is applied and 1,000 is marked as
                                                ' pay-to-zero.
                                                If dRetroChange <> 0 AndAlso dPrincipalBalance - dRetroChange <= 0 Then
                                                    dRetroChange = 0
                                                    dRetroPaydownOrBalanceAmount = 0
                                                    dPaydownToZero = dPrincipalBalance
                                                End If
                                            End If
                                            If bPaidOff = False Then
                                                ' A blank column 53 selects daily accrual. When
                                                ' column 53 holds anything, the month accrues no
                                                ' daily interest, and only the payment step changes
                                                ' the balances.
                                                If Trim(samRecord(53)) = "" Then
                                                    ' Each day of the month except the last is accrued
                                                    ' in this loop. The last day is handled after the
                                                    ' loop so that month-end payment logic runs once. A
                                                    ' day whose payment would clear the principal is
                                                    ' stepped back and left to the last-day handling.
                                                    If dtotaldaysinEachMonth(CInt(dLifeToDateRecognitionSingleRecordsOnly)) > 1 Then
                                                        Dim bRecalculateIRR As Boolean
                                                        ' Month n runs its first days-minus-one days here. A
                                                        ' 31-day month runs 30 days in the loop and day 31
                                                        ' after it, and a one-day month does all its work
                                                        ' after the loop.
                                                        For iDayOfMonth As Integer = 1 To CInt(dtotaldaysinEachMonth(CInt(dLifeToDateRecognitionSingleRecordsOnly))) - 1
                                                            bRecalculateIRR = False
                                                            ' The day index runs across the whole schedule, not
                                                            ' the month, so it keeps climbing from month to
                                                            ' month and matches the row in dRetroArray.
                                                            iDayIndex += 1
                                                            ' Days past the payment cutoff, the stop day or the
                                                            ' write-off day lose their payment and their
                                                            ' interest flag (column 11). Stop and write-off days
                                                            ' also end the month's daily loop.
                                                            If iNumberOfPaymentsAfterFirstPaymentDate > 0 AndAlso iDayIndex >= iNumberOfPaymentsAfterFirstPaymentDate Then
                                                                ModFASBUSCLoans501.dRetroArray(iDayIndex, 11) = 0
                                                                ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) = 0
                                                                ModFASBUSCLoans501.dRetroArray(iDayIndex, 18) = 0
                                                            End If
                                                            If iStopDays > 0 AndAlso iDayIndex >= iStopDays Then
                                                                ModFASBUSCLoans501.dRetroArray(iDayIndex, 11) = 0
                                                                ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) = 0
                                                                ModFASBUSCLoans501.dRetroArray(iDayIndex, 18) = 0
                                                                Exit For
                                                            End If
                                                            If iWriteOffDays > 0 AndAlso iDayIndex >= iWriteOffDays Then
                                                                ModFASBUSCLoans501.dRetroArray(iDayIndex, 11) = 0
                                                                ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) = 0
                                                                ModFASBUSCLoans501.dRetroArray(iDayIndex, 18) = 0
                                                                Exit For
                                                            End If
                                                            ' With 250 of principal and a 300 payment, the index
                                                            ' steps back and the loop ends. The increment after
                                                            ' the loop returns to this same day, so it is
                                                            ' handled as the month's last day.
                                                            If dPrincipalBalance - ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) <= 0 Then
                                                                iDayIndex -= 1
                                                                Exit For
                                                            End If
                                                            dDailyRate = ModFASBUSCLoans501.dRetroArray(iDayIndex, 12)
                                                            ' Column 12 holds the rate as a fraction, and a
                                                            ' negative value is used as positive.
                                                            If dDailyRate < 0 Then
                                                                dDailyRate *= -1
                                                            End If
                                                            dDailyInterestIncome = 0
                                                            dDailyInterest = 0
                                                            ' Interest accrues only on days flagged in column
                                                            ' 11. The formula is carrying balance × annual rate
                                                            ' ÷ 365, rounded to cents, so 10,000 × 0.08 ÷ 365 =
                                                            ' 2.19. Weekly frequency "W" divides by 52 instead,
                                                            ' giving 15.38.
                                                            If ModFASBUSCLoans501.dRetroArray(iDayIndex, 11) > 0 Then
                                                                Dim dDaysPerYear As Double = 365
                                                                Dim sPaymentFrequency As String = samRecord(70)
                                                                If sPaymentFrequency = "W" Then
                                                                    dDaysPerYear = 52
                                                                End If
                                                                dDailyInterest = CDbl(Format(dCarryingBalance * dDailyRate / dDaysPerYear, "#,##0.00"))
                                                            End If
                                                            ' Column 18 holds the scheduled payment, and it is
                                                            ' copied back into column 2 every day because the
                                                            ' cutoff checks above may have zeroed column 2.
                                                            ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) = ModFASBUSCLoans501.dRetroArray(iDayIndex, 18)
                                                            Dim bNegativePaymentUndone As Boolean = False
                                                            ' A negative payment lets pfunUndoNegativePayment
                                                            ' change the day's interest. When it does, the
                                                            ' partial-payment adjustment below is skipped for
                                                            ' that day.
                                                            If ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) < 0 Then
                                                                Dim dUndoneInterest As Double = pfunUndoNegativePayment(dDailyInterest, iDayIndex)
                                                                If Format(dUndoneInterest, "#0.00000") <> Format(dDailyInterest, "#0.00000") Then
                                                                    dDailyInterest = dUndoneInterest
                                                                    bRecalculateIRR = True
                                                                    bNegativePaymentUndone = True
                                                                End If
                                                            End If
                                                            dDailyInterestIncome = CDbl(Format(dDailyInterestIncome, "#,##0.00"))
                                                            ' Interest is rounded to cents again after any
                                                            ' adjustment, so the running totals add whole cents.
                                                            dDailyInterest = CDbl(Format(dDailyInterest, "#,##0.00"))
                                                            ' Principal falls by the day's payment before the
                                                            ' partial-payment check, which receives the new
                                                            ' balance.
                                                            dPrincipalBalance -= ModFASBUSCLoans501.dRetroArray(iDayIndex, 2)
                                                            ' A day with a payment lets pfunPartialPayments
                                                            ' change its interest, but only when the
                                                            ' negative-payment undo has not already changed it.
                                                            If bNegativePaymentUndone = False AndAlso ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) <> 0 Then
                                                                Dim dPartialInterest As Double = pfunPartialPayments(dDailyInterest, iDayIndex, dPrincipalBalance)
                                                                If Format(dPartialInterest, "#0.00000") <> Format(dDailyInterest, "#0.00000") Then
                                                                    dDailyInterest = dPartialInterest
                                                                    bRecalculateIRR = True
                                                                End If
                                                            End If
                                                            ' Daily payments add to the month's payment total.
                                                            ' An amount taken at the payment step is added
                                                            ' later.
                                                            dMonthlyPaymentAmount += ModFASBUSCLoans501.dRetroArray(iDayIndex, 2)
                                                            ' Each day row keeps that day's closing principal in
                                                            ' column 8.
                                                            ModFASBUSCLoans501.dRetroArray(iDayIndex, 8) = dPrincipalBalance
                                                            If samRecord(6) = "I" Then
                                                                dMonthAmortization = dDailyInterest
                                                            Else
                                                                dMonthAmortization = dDailyInterest
                                                            End If
                                                            ' Amortization is capped at the deferral still
                                                            ' unearned. Once principal is below one cent, all of
                                                            ' the remaining deferral is released on that day.
                                                            If dMonthAmortization >= dUnamortizedDeferral Then
                                                                dMonthAmortization = dUnamortizedDeferral
                                                            End If
                                                            If dPrincipalBalance < 0.01 Then
                                                                dMonthAmortization = dUnamortizedDeferral
                                                                dDailyInterest = dMonthAmortization
                                                            End If
                                                            ' Column 5 holds the day's amortization. A day with
                                                            ' zero amortization leaves column 6 as it was.
                                                            ModFASBUSCLoans501.dRetroArray(iDayIndex, 5) = dMonthAmortization
                                                            If ModFASBUSCLoans501.dRetroArray(iDayIndex, 5) <> 0 Then
                                                                ' Column 6 nets the payment against amortization in
                                                                ' the deferral's direction: for income it is payment
                                                                ' − amortization, and for expense it is payment +
                                                                ' amortization.
                                                                If samRecord(6) = "I" Then
                                                                    ModFASBUSCLoans501.dRetroArray(iDayIndex, 6) = ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) - ModFASBUSCLoans501.dRetroArray(iDayIndex, 5)
                                                                Else
                                                                    ModFASBUSCLoans501.dRetroArray(iDayIndex, 6) = ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) + ModFASBUSCLoans501.dRetroArray(iDayIndex, 5)
                                                                End If
                                                            End If
                                                            ' Each day's amortization counts in the life-to-date
                                                            ' total and in dMonthDailyAmortization, and column 9
                                                            ' gets the deferral still unearned after that day.
                                                            dLifeToDateAmortization += dMonthAmortization
                                                            dUnamortizedDeferral -= dMonthAmortization
                                                            ModFASBUSCLoans501.dRetroArray(iDayIndex, 9) = dUnamortizedDeferral
                                                            If samRecord(6) = "I" Then
                                                                ' The carrying value is rebuilt every day from
                                                                ' principal and deferral and is never allowed below
                                                                ' zero. The next day's interest uses it.
                                                                dCarryingBalance = dPrincipalBalance - dUnamortizedDeferral
                                                            Else
                                                                dCarryingBalance = dPrincipalBalance + dUnamortizedDeferral
                                                            End If
                                                            If dCarryingBalance < 0 Then
                                                                dCarryingBalance = 0
                                                            End If
                                                            ModFASBUSCLoans501.dRetroArray(iDayIndex, 10) = dCarryingBalance
                                                            dMonthInterestIncome += dDailyInterestIncome
                                                            dMonthInterestAccrued += dDailyInterest
                                                            dMonthDailyAmortization += dMonthAmortization
                                                            bRecalculateIRR = False
                                                        Next iDayOfMonth
                                                    End If
                                                    ' This moves to the month's last day row, or back to
                                                    ' the payoff day that the loop stepped back from.
                                                    iDayIndex += 1
                                                    Dim bAccrueLastDay As Boolean = True
                                                    ' With a freeze date, any last day beyond the
                                                    ' payment cutoff accrues nothing and takes no
                                                    ' payment.
                                                    If iNumberOfPaymentsAfterFirstPaymentDate > 0 AndAlso iDayIndex > iNumberOfPaymentsAfterFirstPaymentDate AndAlso Trim(samRecord(66)) <> "" Then
                                                        bAccrueLastDay = False
                                                        dThisPayment = 0
                                                        ModFASBUSCLoans501.dRetroArray(iDayIndex, 11) = 0
                                                        ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) = 0
                                                        ModFASBUSCLoans501.dRetroArray(iDayIndex, 18) = 0
                                                    End If
                                                    ' When the stop or write-off day falls on the
                                                    ' month's last day, the index is moved back one so
                                                    ' the month's row points at the last day that
                                                    ' actually accrued.
                                                    If iStopDays > 0 AndAlso iDayIndex >= iStopDays Then
                                                        iDayIndex -= 1
                                                        bAccrueLastDay = False
                                                        dThisPayment = 0
                                                        ModFASBUSCLoans501.dRetroArray(iDayIndex, 11) = 0
                                                        ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) = 0
                                                        ModFASBUSCLoans501.dRetroArray(iDayIndex, 18) = 0
                                                        ' For a stop day, column 1 is also cleared; the
                                                        ' freeze cut-off above leaves it.
                                                        ModFASBUSCLoans501.dRetroArray(iDayIndex, 1) = 0
                                                        dDailyInterestIncome = 0
                                                        dDailyInterest = 0
                                                    End If
                                                    If iWriteOffDays > 0 AndAlso iDayIndex >= iWriteOffDays Then
                                                        iDayIndex -= 1
                                                        bAccrueLastDay = False
                                                        dThisPayment = 0
                                                        ModFASBUSCLoans501.dRetroArray(iDayIndex, 11) = 0
                                                        ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) = 0
                                                        ModFASBUSCLoans501.dRetroArray(iDayIndex, 18) = 0
                                                        ModFASBUSCLoans501.dRetroArray(iDayIndex, 1) = 0
                                                        dDailyInterestIncome = 0
                                                        dDailyInterest = 0
                                                    End If
                                                    If bAccrueLastDay = True Then
                                                        dDailyRate = ModFASBUSCLoans501.dRetroArray(iDayIndex, 12)
                                                        If dDailyRate < 0 Then
                                                            dDailyRate *= -1
                                                        End If
                                                        dDailyInterestIncome = 0
                                                        dDailyInterest = 0
                                                        If ModFASBUSCLoans501.dRetroArray(iDayIndex, 11) > 0 Then
                                                            Dim dDaysInYear As Double = 365
                                                            Dim sLastDayFrequency As String = samRecord(70)
                                                            If sLastDayFrequency = "W" Then
                                                                dDaysInYear = 52
                                                            End If
                                                            dDailyInterest = CDbl(Format(dCarryingBalance * dDailyRate / dDaysInYear, "#,##0.00"))
                                                        End If
                                                        dThisPayment = ModFASBUSCLoans501.dRetroArray(iDayIndex, 2)
                                                        ' On the last day, the payment is read into
                                                        ' dThisPayment, and a negative payment turns
                                                        ' positive interest negative, so 2.19 becomes −2.19.
                                                        If dThisPayment < 0 And dDailyInterest > 0 Then
                                                            dDailyInterest *= -1
                                                        End If
                                                    End If
                                                Else
                                                    dDailyInterestIncome = 0
                                                    dDailyInterest = 0
                                                End If
                                            End If
                                            If samRecord(56) = "Y" Then
                                                If bHasSamIdBeenProcessedAlready = True Then
                                                    dThisPayment = dDailyInterestIncome
                                                End If
                                            End If
                                            ' The last day's interest is adjusted for a negative
                                            ' payment, and then for a partial payment before the
                                            ' final term day.
                                            If ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) < 0 Then
                                                Dim dUndoneAmount As Double = pfunUndoNegativePayment(dDailyInterest, iDayIndex)
                                                If Format(dUndoneAmount, "#0.00000") <> Format(dDailyInterest, "#0.00000") Then
                                                    dDailyInterest = dUndoneAmount
                                                End If
                                            End If
                                            If ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) <> 0 AndAlso iDayIndex < iTotalTermInDays Then
                                                Dim dPartialAmount As Double = pfunPartialPayments(dDailyInterest, iDayIndex, dPrincipalBalance)
                                                If Format(dPartialAmount, "#0.00000") <> Format(dDailyInterest, "#0.00000") Then
                                                    dDailyInterest = dPartialAmount
                                                End If
                                            End If
                                            ' If a positive payment is smaller than the day's
                                            ' interest and also smaller than the regular payment
                                            ' in column 69, recognition falls back to cash
                                            ' basis: payment × original deferral ÷ original
                                            ' principal. For example, 50 × 300 ÷ 10,000 = 1.50.
                                            ' Only single-record mode raises the flag.
                                            If ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) > 0 AndAlso dDailyInterest > ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) Then
                                                Try
                                                    If ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) < CDbl(samRecord(69)) Then
                                                        dDailyInterest = CDbl(Format(ModFASBUSCLoans501.dRetroArray(iDayIndex, 2) * (ModFASBUSCLoans501.dRetroArray(0, 9) / ModFASBUSCLoans501.dRetroArray(0, 8)), "#,##0.00"))
                                                        If bisThisAFile = False Then
                                                            bmusc584CashBasisRecognitionOccurred = True
                                                        End If
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            End If
                                            dDailyInterestIncome = CDbl(Format(dDailyInterestIncome, "#,##0.00"))
                                            dDailyInterest = CDbl(Format(dDailyInterest, "#,##0.00"))
                                            dMonthInterestIncome += dDailyInterestIncome
                                            dMonthInterestAccrued += dDailyInterest
                                            dMonthPrincipalReduction += dMonthInterestIncome
                                            dMonthInterestTotal += dMonthInterestIncome
                                        End If
                                        ' With column 53 blank, the month's amortization is
                                        ' the last day's interest. Any remainder is released
                                        ' on the final term day, unless payments are allowed.
                                        If samRecord(53) = "" Then
                                            ' dMonthAmortization holds only the last day. Column
                                            ' 13 later adds it to the daily sum, so in a 30-day
                                            ' month 29 days of 2.19 plus a last day of 2.19 give
                                            ' 65.70.
                                            If dUnamortizedDeferral = 0 Then
                                                dMonthAmortization = 0
                                            ElseIf samRecord(6) = "I" Then
                                                dMonthAmortization = CDbl(Format(dDailyInterest, "#,##0.00"))
                                            Else
                                                dMonthAmortization = CDbl(Format(dDailyInterest, "#,##0.00"))
                                            End If
                                        End If
                                        If dMonthAmortization > dUnamortizedDeferral Then
                                            dMonthAmortization = dUnamortizedDeferral
                                        End If
                                        If iDayIndex >= iTotalTermInDays AndAlso bmMCAallowPayments = False Then
                                            dMonthAmortization = dUnamortizedDeferral
                                        End If
                                        dLifeToDateAmortization += dMonthAmortization
                                        dUnamortizedDeferral -= dMonthAmortization
                                    End If
                                    ' Balloon loans count a month down on every pass, whether or
                                    ' not a payment is due. Other loans count down only at payment
                                    ' steps.
                                    If bFASBisBalloon = True Then
                                        dMonthsRemaining -= 1
                                        If dMonthlyBalloonMonthsRemaining > 0 Then
                                            dMonthlyBalloonMonthsRemaining -= 1
                                        End If
                                    End If
                                    Dim bPaymentDue As Boolean = False
                                    ' On a monthly cycle with a balloon payment in column 52,
                                    ' payment falls every 12 ÷ column 44 months; for example,
                                    ' 4 gives every third month. Without a balloon payment, it
                                    ' falls when the schedule month reaches the next paid-to
                                    ' month. Other cycles pay every 12 ÷ cycle months, so 2
                                    ' gives every sixth month.
                                    Select Case samRecord(20)
                                        Case "12"
                                            If CDbl(samRecord(52)) > 0 Then
                                                If dMonthsPassed Mod (12 / CDbl(samRecord(44))) = 0 Then
                                                    bPaymentDue = True
                                                End If
                                            ElseIf modDateYYMM(sScheduleMonth) = modDateYYMM(sNextPaidToDate) Then
                                                bPaymentDue = True
                                            End If
                                        Case Else
                                            If dMonthsPassed Mod (12 / CDbl(samRecord(20))) = 0 Then
                                                bPaymentDue = True
                                            End If
                                    End Select
                                    If bPaymentDue = True Then
                                        ' Column 52 must read as a number. CDbl on text throws and
                                        ' ends the run in the outer Catch.
                                        Dim dBalloonPayment As Double = CDbl(samRecord(52))
                                        ' A balloon amount below 1 is read as a fraction of
                                        ' the current principal; for example, 0.25 of 8,000 is
                                        ' 2,000. After payoff, the payment is 0.
                                        If dBalloonPayment > 0 Then
                                            If dBalloonPayment < 1 Then
                                                dBalloonPayment = CDbl(Format(dPrincipalBalance * dBalloonPayment, "#,##0.00"))
                                            End If
                                            If bPaidOff = True Then
                                                dThisPayment = 0
                                            Else
                                                dThisPayment = dBalloonPayment
                                            End If
                                        End If
                                        ' A payment larger than the remaining principal is cut
                                        ' down to that principal, and the schedule ends.
                                        If dThisPayment > dPrincipalBalance Then
                                            dThisPayment = dPrincipalBalance
                                            dMonthsRemaining = 0
                                        End If
                                        dMonthPrincipalReduction += dThisPayment
                                        dPrincipalBalance -= dThisPayment
                                        ' In a pay-to-zero month the principal is forced to
                                        ' zero and the payment is zeroed, so that none of it
                                        ' counts as fee-to-principal.
                                        If dPaydownToZero <> 0 Then
                                            dThisPayment = 0
                                            dPrincipalBalance = 0
                                        End If
                                        ' Only principal paid at payment steps counts as
                                        ' fee-to-principal. Payments taken on individual days are
                                        ' not included.
                                        dFeeToPrincipal += dThisPayment
                                        dMonthlyPaymentAmount += dThisPayment
                                        dMonthPrincipalPaid += dThisPayment
                                        ' The quarterly interim interest and its month counter
                                        ' restart after every payment.
                                        dFASBloansQuarterlyInterimInterest = 0
                                        dMonthsPassedForQuarterly = 0
                                        ' Principal is rounded to cents before the zero test, so a
                                        ' remainder under half a cent counts as paid off.
                                        dPrincipalBalance = CDbl(Format(dPrincipalBalance, "#,##0.00"))
                                        ' When principal reaches zero, the whole remaining
                                        ' deferral is released in this month.
                                        If dPrincipalBalance = 0 Then
                                            dMonthsRemaining = 0
                                            dMonthAmortization += dUnamortizedDeferral
                                            dLifeToDateAmortization += dUnamortizedDeferral
                                            dUnamortizedDeferral = 0
                                        End If
                                        ' With 4,000 of principal and a 120 income deferral, the
                                        ' carrying value is 4,000 + 120 × −1 = 3,880.
                                        dCarryingBalance = CDbl(Format(dPrincipalBalance + dUnamortizedDeferral * dPrayToGod, "#,##0.00"))
                                        If dCarryingBalance < 0 Then
                                            dCarryingBalance = 0
                                        End If
                                        ' The payment is reset to the regular cash amount so
                                        ' that a balloon or capped payment does not carry into
                                        ' later months.
                                        dThisPayment = CDbl(Format(dCashPaymentAmount, "#,##0.00"))
                                        ' After each payment, the next paid-to date steps by the
                                        ' cycle in column 20. The monthly-cycle test compares the
                                        ' schedule month with it.
                                        sNextPaidToDate = modfunFASBBumpPaidToDate(sNextPaidToDate, samRecord(20))
                                        If dMonthsRemaining > 0 Then
                                            If dUnamortizedDeferral <> 0 And dCarryingBalance <> 0 AndAlso ModVALREREL584.bmusc584FreezeDate = False AndAlso iDayIndex < iTotalTermInDays Then
                                                ' Principal and carrying value are written into the
                                                ' current day row before the optional rate
                                                ' recalculation.
                                                ModFASBUSCLoans501.dRetroArray(iDayIndex, 8) = dPrincipalBalance
                                                ModFASBUSCLoans501.dRetroArray(iDayIndex, 10) = dCarryingBalance
                                                If bSkipDailyIRR = False Then
                                                    Dim dDayIRR As Double = modfunVALREREL584CalculateIRR(iDayIndex)
                                                    If ModCustomer.bmMarketing = False AndAlso dDayIRR <> -999999 Then
                                                        dDayIRR = CDbl(Format(dDayIRR, "#0.00000"))
                                                        samRecord(16) = Format(dDayIRR, "#0.00000")
                                                    End If
                                                End If
                                            End If
                                            If bFASBisBalloon = False Then
                                                dMonthsRemaining -= 1
                                            End If
                                            ' Drops by one for each payment made while months
                                            ' remain.
                                            dMonthsRemainingInSchedule -= 1
                                        Else
                                            ' Runs at a payment step when no months remain, for
                                            ' example after the payment cleared the principal or
                                            ' capped it.
                                            If bHasSamIdBeenProcessedAlready = False Then
                                                dFASBloansQuarterlyInterimInterest += dDailyInterestIncome
                                            End If
                                            dMonthsPassedForQuarterly += 1
                                            If dPaydownToZero <> 0 Then
                                                dPrincipalBalance = 0
                                            End If
                                            If dPrincipalBalance = 0 Then
                                                dMonthsRemaining = 0
                                                dMonthAmortization += dUnamortizedDeferral
                                                dLifeToDateAmortization += dUnamortizedDeferral
                                                dUnamortizedDeferral = 0
                                            End If
                                            dCarryingBalance = CDbl(Format(dPrincipalBalance + dUnamortizedDeferral * dPrayToGod, "#,##0.00"))
                                            If dCarryingBalance < 0 Then
                                                dCarryingBalance = 0
                                            End If
                                            If dMonthsRemaining > 0 AndAlso bFASBisBalloon = False Then
                                                dMonthsRemaining -= 1
                                            End If
                                        End If
                                        If bPaymentDue = True Then
                                            dFASBloansQuarterlyInterimInterest = 0
                                            dMonthsPassedForQuarterly = 0
                                        End If
                                    End If
                                    ' Column 22 is built as month label\interest
                                    ' income\interest accrued\numerator-denominator text. The
                                    ' text is cleared so each month starts with an empty one.
                                    samRecord(22) = modfunGetAlphaMonthTickYear(sAccrualMonthDate)
                                    samRecord(22) &= "\" & Format(dMonthInterestIncome, "#,##0.00")
                                    samRecord(22) &= "\" & Format(dMonthInterestAccrued, "#,##0.00")
                                    samRecord(22) &= "\" & smLoanNumeratorDenominator
                                    smLoanNumeratorDenominator = ""
                                    ' In the final month, any deferral left with zero
                                    ' principal is released, and a balloon loan pays off its
                                    ' remaining principal.
                                    If dMonthsRemaining = 0 Then
                                        If dUnamortizedDeferral > 0 AndAlso dPrincipalBalance = 0 Then
                                            dMonthAmortization += dUnamortizedDeferral
                                            dLifeToDateAmortization += dUnamortizedDeferral
                                            dUnamortizedDeferral = 0
                                        End If
                                        If bFASBisBalloon = True Then
                                            ' A balloon loan pays all its remaining principal in
                                            ' its final month. For example, 3,000 left becomes a
                                            ' 3,000 principal reduction and a balance of 0.
                                            dMonthPrincipalReduction += dPrincipalBalance
                                            dMonthPrincipalPaid += dPrincipalBalance
                                            dPrincipalBalance = 0
                                            dCarryingBalance = 0
                                        End If
                                        ' The carrying value is recomputed here without rounding
                                        ' to cents, unlike at the payment step.
                                        dCarryingBalance = dPrincipalBalance + dUnamortizedDeferral * dPrayToGod
                                        If dCarryingBalance < 0 Then
                                            dCarryingBalance = 0
                                        End If
                                        ' If a non-retro schedule ends on or before the
                                        ' calc-through month, that month's amortization and
                                        ' principal reduction are zeroed. The exceptions are
                                        ' the open-ended calc-through value and a restart in
                                        ' the calc-through month.
                                        If samRecord(56) <> "Y" AndAlso modDateYYMM(sScheduleMonth) <= modDateYYMM(sCalcThruDate) AndAlso sCalcThruDate <> "12/31/2199" AndAlso bRestartInCalcMonth = False Then
                                            dMonthAmortization = 0
                                            dMonthPrincipalReduction = 0
                                            dPrincipalBalance = 0
                                            ' The month text is replaced by the calc-through month
                                            ' label with two zero interest fields, and the
                                            ' numerator-denominator part is dropped.
                                            samRecord(22) = modfunGetAlphaMonthTickYear(sCalcThruDate) & "\0.00\0.00"
                                            dFeeToPrincipal = 0
                                        End If
                                    End If
                                    ' The month's results land in the summary columns: 19
                                    ' principal, 27 carrying, 24 this month's amortization, 25
                                    ' life-to-date and 26 unamortized deferral. Retro rows then
                                    ' overwrite several of them from the day row.
                                    samRecord(19) = Format(dPrincipalBalance, "#,##0.00")
                                    samRecord(27) = Format(dCarryingBalance, "#,##0.00")
                                    samRecord(24) = Format(dMonthAmortization, "#,##0.00")
                                    samRecord(25) = Format(dLifeToDateAmortization, "#,##0.00")
                                    samRecord(26) = Format(dUnamortizedDeferral, "#,##0.00")
                                    If bmVALREREL10CreateMultipleRecordsForMultipleFees = False AndAlso samRecord(56) = "Y" Then
                                        ' The month's figures go into the row of the current day
                                        ' index, which is the month's last accrued day and not the
                                        ' month number.
                                        Dim iRetroRow As Integer = iDayIndex
                                        dRetroPaydownOrBalanceAmount = 0
                                        ' A retro change is looked up only while principal is
                                        ' positive and more than one month remains.
                                        If bPaidOff = False AndAlso bmVALREREL10CreateMultipleRecordsForMultipleFees = False AndAlso iRetroViewWhichSchedule <> 9999 AndAlso (dMonthsRemaining > 1 And dPrincipalBalance > 0) Then
                                            Dim dRetroChangeAmount As Double = 0
                                            If CInt(dLifeToDateRecognitionSingleRecordsOnly) <= iRetroViewScheduleShowMaxPaydownsRow Then
                                                dRetroChangeAmount = pfunGetRetroPaydownOrBalanceChange(CInt(dLifeToDateRecognitionSingleRecordsOnly) - iRetroAccruedInterestMonths, dPrincipalBalance)
                                            End If
                                            If dRetroChangeAmount <> 0 Then
                                                dRetroPaydownOrBalanceAmount = dRetroChangeAmount
                                                dRetroChangeAmount = 0
                                                ' The change is stored in column 7 of the
                                                ' month-number row, while the month's other figures
                                                ' go into the day row.
                                                ModFASBUSCLoans501.dRetroArray(CInt(dLifeToDateRecognitionSingleRecordsOnly), 7) = dRetroPaydownOrBalanceAmount
                                            End If
                                        End If
                                        If dPaydownRounding <> 0 Then
                                            dPaydownRounding = CDbl(Format(dPaydownRounding, "#,##0.00"))
                                        End If
                                        ' Pay-to-zero is reduced by this month's principal
                                        ' reduction, excluding the last day's interest income,
                                        ' but only while it still covers that amount.
                                        If dPaydownToZero >= dMonthPrincipalReduction - dDailyInterestIncome Then
                                            dPaydownToZero -= dMonthPrincipalReduction - dDailyInterestIncome
                                        End If
                                        ' Columns 3 and 4 of the day row start at 0, and column 5
                                        ' takes the month's last-day amortization.
                                        ModFASBUSCLoans501.dRetroArray(iRetroRow, 3) = 0
                                        ModFASBUSCLoans501.dRetroArray(iRetroRow, 4) = 0
                                        ModFASBUSCLoans501.dRetroArray(iRetroRow, 5) = dMonthAmortization
                                        If samRecord(6) = "I" Then
                                            ModFASBUSCLoans501.dRetroArray(iRetroRow, 6) = ModFASBUSCLoans501.dRetroArray(iRetroRow, 2) - ModFASBUSCLoans501.dRetroArray(iRetroRow, 5)
                                        Else
                                            ModFASBUSCLoans501.dRetroArray(iRetroRow, 6) = ModFASBUSCLoans501.dRetroArray(iRetroRow, 2) + ModFASBUSCLoans501.dRetroArray(iRetroRow, 5)
                                        End If
                                        ' When software-calculated payments take principal to 0,
                                        ' the row's net shows the previous day's carrying value
                                        ' instead.
                                        If dPrincipalBalance = 0 AndAlso bmProjectionPaymentsWereCalculatedBySoftware = True Then
                                            ModFASBUSCLoans501.dRetroArray(iRetroRow, 6) = ModFASBUSCLoans501.dRetroArray(iRetroRow - 1, 10)
                                        End If
                                        ModFASBUSCLoans501.dRetroArray(iRetroRow, 7) = 0
                                        ' A retro paydown or balance change lowers the
                                        ' principal after the month's schedule has run, so it
                                        ' takes effect from the next month.
                                        If dPrincipalBalance > 0 Then
                                            ' With 8,000 of principal and a 1,000 paydown, the
                                            ' next month starts at 7,000.
                                            dPrincipalBalance -= dRetroPaydownOrBalanceAmount
                                        End If
                                        ' Column 14, the recognized amount, starts equal to the
                                        ' computed amount until history or the import-month
                                        ' catch-up replaces it.
                                        ModFASBUSCLoans501.dRetroArray(iRetroRow, 13) = dMonthDailyAmortization + dMonthAmortization
                                        ModFASBUSCLoans501.dRetroArray(iRetroRow, 14) = ModFASBUSCLoans501.dRetroArray(iRetroRow, 13)
                                        ModFASBUSCLoans501.dRetroArray(iRetroRow, 8) = dPrincipalBalance
                                        ModFASBUSCLoans501.dRetroArray(iRetroRow, 9) = dUnamortizedDeferral
                                        ' The carrying value starts as principal and gets the
                                        ' deferral added or taken off only while principal is
                                        ' above 0, so a paid-off row carries at 0.
                                        dCarryingBalance = dPrincipalBalance
                                        If dCarryingBalance > 0 Then
                                            If samRecord(6) = "I" Then
                                                dCarryingBalance = dPrincipalBalance - dUnamortizedDeferral
                                            Else
                                                dCarryingBalance = dPrincipalBalance + dUnamortizedDeferral
                                            End If
                                        End If
                                        If dCarryingBalance < 0 Then
                                            dCarryingBalance = 0
                                        End If
                                        ModFASBUSCLoans501.dRetroArray(iRetroRow, 10) = dCarryingBalance
                                        dPaydownRounding = 0
                                        dRetroPaydownOrBalanceAmount = 0
                                        dPaydownRounding = 0
                                        ' A 9999 in column 0 of the next row marks the end of
                                        ' the schedule. It is set when principal is gone, when
                                        ' no months remain, or when a chosen schedule month
                                        ' has been reached.
                                        If dPrincipalBalance <= 0 Or dMonthsRemaining < 1 Then
                                            ModFASBUSCLoans501.dRetroArray(iRetroRow + 1, 0) = 9999
                                        End If
                                        If iRetroViewWhichSchedule > 0 AndAlso iRetroViewWhichSchedule < 9999 AndAlso dLifeToDateRecognitionSingleRecordsOnly = iRetroViewWhichSchedule Then
                                            ModFASBUSCLoans501.dRetroArray(iRetroRow + 1, 0) = 9999
                                        End If
                                        ' Column 24 shows the month's computed amortization. With
                                        ' a retro balance adjustment this month, it is shown net
                                        ' of that adjustment, so 120 less 20 shows 100.
                                        samRecord(24) = Format(ModFASBUSCLoans501.dRetroArray(iRetroRow, 13), "#,##0.00")
                                        If bmusc584AddRetroToBalances = True AndAlso dRetroBalanceAdjustment <> 0 Then
                                            samRecord(24) = Format(ModFASBUSCLoans501.dRetroArray(iRetroRow, 13) - dRetroBalanceAdjustment, "#,##0.00")
                                            ' The adjustment moves into the lifetime difference,
                                            ' so the import month's catch-up adds it back.
                                            dTransactionLifetimeRecognized += dRetroBalanceAdjustment
                                            dRetroBalanceAdjustment = 0
                                        End If
                                        Dim dHistoryBalance As Double = 0
                                        Dim dHistoryRecognized As Double = 0
                                        ' History is applied only to months up to the
                                        ' calc-through month. The key is the accrual YYYYMM
                                        ' plus the base ID. An entry is either
                                        ' "balance\recognized\..." or a bare balance, and with
                                        ' a bare balance the recognized amount stays 0.
                                        If modDateYYMM(sAccrualMonthDate) > modDateYYMM(sCalcThruDate) Then
                                            ModFASBUSCLoans501.dRetroArray(iRetroRow, 14) = 0
                                        Else
                                            Dim sHistoryKey As String = modDateYYMM(sAccrualMonthDate) & sPureSam30
                                            If alHistoryIDPriorMonth.Count > 0 Then
                                                Try
                                                    ' A key not found leaves both history values at 0,
                                                    ' and the month keeps its computed recognition.
                                                    Dim iHistoryIndex As Integer = alHistoryIDPriorMonth.IndexOf(sHistoryKey)
                                                    If iHistoryIndex >= 0 Then
                                                        Dim sHistoryAmount As String = alHistoryAmountPriorMonth(iHistoryIndex)
                                                        If InStr(sHistoryAmount, "\", CompareMethod.Binary) > 0 Then
                                                            Dim asHistoryAmounts() As String = Split(sHistoryAmount, "\", , CompareMethod.Text)
                                                            ' A value that fails CDbl throws to the Catch, which
                                                            ' zeroes both values and skips the rest of this
                                                            ' month's history handling.
                                                            dHistoryBalance = CDbl(asHistoryAmounts(0))
                                                            dHistoryRecognized = CDbl(asHistoryAmounts(1))
                                                        Else
                                                            dHistoryBalance = CDbl(sHistoryAmount)
                                                        End If
                                                        ' In any month other than the import month, the
                                                        ' history amount replaces column 14, and the
                                                        ' computed-minus-recognized difference (column 15)
                                                        ' builds up in dTransactionLifetimeRecognized. The
                                                        ' freeze month itself is skipped.
                                                        If modDateYYMM(smVALREREL502FileImportDate) <> modDateYYMM(sAccrualMonthDate) Then
                                                            Dim bUseHistory As Boolean = True
                                                            If ModVALREREL584.bmusc584FreezeDate = True AndAlso modDateYYMM(samRecord(66)) = modDateYYMM(sAccrualMonthDate) Then
                                                                bUseHistory = False
                                                            End If
                                                            If bUseHistory = True Then
                                                                ' Only file runs for the first fee save a line for
                                                                ' an earlier month, and it is the prior month's
                                                                ' entry copied unchanged under the same key.
                                                                If bisThisAFile = True AndAlso modDateYYMM(smVALREREL502FileImportDate) <> modDateYYMM(sAccrualMonthDate) AndAlso imVALREREL584FeeToImport = 1 Then
                                                                    sPaymentHistoryToSaveThisMonth = sHistoryKey & "\" & CStr(alHistoryAmountPriorMonth(iHistoryIndex))
                                                                End If
                                                                ' When history shows 85 recognized against 90
                                                                ' computed, column 15 holds 5, and the running
                                                                ' difference in column 16 grows by 5.
                                                                ModFASBUSCLoans501.dRetroArray(iRetroRow, 17) = dHistoryBalance
                                                                ModFASBUSCLoans501.dRetroArray(iRetroRow, 14) = dHistoryRecognized
                                                                ' Recognized history amounts add into the deal's
                                                                ' life-to-date recognition, which is written into
                                                                ' the import month's history line.
                                                                dLifeToDateRecognition += ModFASBUSCLoans501.dRetroArray(iRetroRow, 14)
                                                                ModFASBUSCLoans501.dRetroArray(iRetroRow, 15) = ModFASBUSCLoans501.dRetroArray(iRetroRow, 13) - ModFASBUSCLoans501.dRetroArray(iRetroRow, 14)
                                                                dTransactionLifetimeRecognized += CDbl(Format(ModFASBUSCLoans501.dRetroArray(iRetroRow, 15), "#,##0.00"))
                                                                ModFASBUSCLoans501.dRetroArray(iRetroRow, 16) = dTransactionLifetimeRecognized
                                                            End If
                                                        End If
                                                    End If
                                                    ' The import month catches up every earlier
                                                    ' difference. For example, if prior months computed
                                                    ' 90 and 80 but history recognized 85 and 80, the 5
                                                    ' is added to this month's computed 70, so 75 is
                                                    ' recognized. Column 38 keeps the 5, and -999 in
                                                    ' column 17 marks the row as the import month.
                                                    If modDateYYMM(smVALREREL502FileImportDate) = modDateYYMM(sAccrualMonthDate) Then
                                                        ' Column 17 first takes the month's unamortized
                                                        ' deferral and is then overwritten with −999 once
                                                        ' the catch-up is applied.
                                                        ModFASBUSCLoans501.dRetroArray(iRetroRow, 17) = ModFASBUSCLoans501.dRetroArray(iRetroRow, 9)
                                                        ModFASBUSCLoans501.dRetroArray(iRetroRow, 14) = ModFASBUSCLoans501.dRetroArray(iRetroRow, 13) + dTransactionLifetimeRecognized
                                                        dLifeToDateRecognition += ModFASBUSCLoans501.dRetroArray(iRetroRow, 14)
                                                        ModFASBUSCLoans501.dRetroArray(iRetroRow, 16) = dTransactionLifetimeRecognized
                                                        ' Frozen deals write no import-month history line,
                                                        ' and fees after the first never do.
                                                        If bisThisAFile = True Then
                                                            If ModVALREREL584.bmusc584FreezeDate = False Then
                                                                If imVALREREL584FeeToImport = 1 Then
                                                                    ' The line is key\deferral\recognized\life-to-date
                                                                    ' recognized\prior payment stream, with each amount
                                                                    ' carrying two decimals.
                                                                    sPaymentHistoryToSaveThisMonth = sHistoryKey & "\" & Format(ModFASBUSCLoans501.dRetroArray(iRetroRow, 9), "#,##0.00") & "\" & Format(ModFASBUSCLoans501.dRetroArray(iRetroRow, 14), "#,##0.00") & "\" & Format(dLifeToDateRecognition, "#,##0.00") & "\" & sPriorPaymentStream
                                                                End If
                                                            End If
                                                        End If
                                                        samRecord(38) = Format(dTransactionLifetimeRecognized, "#,##0.00")
                                                        dTransactionLifetimeRecognized = 0
                                                        ModFASBUSCLoans501.dRetroArray(iRetroRow, 17) = -999
                                                    End If
                                                Catch ex As Exception
                                                    ' A parse failure leaves both history values at 0.
                                                    ' Anything already written for the month stays.
                                                    dHistoryBalance = 0
                                                    dHistoryRecognized = 0
                                                End Try
                                            ElseIf bisThisAFile And imVALREREL584FeeToImport = 1 Then
                                                If modDateYYMM(smVALREREL502FileImportDate) = modDateYYMM(sAccrualMonthDate) Then
                                                    alPaymentHistoryFile.Add(sHistoryKey & "\" & Format(ModFASBUSCLoans501.dRetroArray(iRetroRow, 9), "#,##0.00") & "\" & Format(ModFASBUSCLoans501.dRetroArray(iRetroRow, 14), "#,##0.00") & "\" & Format(dLifeToDateRecognition, "#,##0.00") & "\" & sPriorPaymentStream)
                                                Else
                                                    Dim sRenewalCode As String = UCase(ModCustomer.smRenewalCode)
                                                    If sRenewalCode = "DORVENEX20220720" AndAlso modDateYYMM(smVALREREL502FileImportDate) = "202001" Then
                                                        sHistoryKey = "202001" & sHistoryKey.Substring(6)
                                                    End If
                                                End If
                                            End If
                                        End If
                                        If bisThisAFile = True Then
                                            ' The investor part is sized so that the recognized
                                            ' amount is column 64 percent of the total. For
                                            ' example, 60 at 75 gives 60 ÷ 75 × 100 − 60 = 20.
                                            ' At 100 the investor part is 0.
                                            Dim dInvestorAmount As Double = CDbl(samRecord(24))
                                            Dim dInvestorPercent As Double = CDbl(samRecord(64))
                                            Dim dMerchantAmount As Double = CDbl(samRecord(24))
                                            Try
                                                ' Nothing is split when the month's amortization is
                                                ' 0, so both parts stay 0.
                                                If dInvestorAmount <> 0 Then
                                                    dInvestorPercent = CDbl(samRecord(64))
                                                    ' A percentage of 0 gives the merchant nothing and
                                                    ' is then treated as 100, so the investor part is 0
                                                    ' as well.
                                                    If dInvestorPercent = 0 Then
                                                        dMerchantAmount = 0
                                                    End If
                                                    If dInvestorPercent = 100 Then
                                                        dInvestorAmount = 0
                                                    Else
                                                        If dInvestorPercent = 0 Then
                                                            dInvestorPercent = 100
                                                        End If
                                                        If dInvestorPercent <> 0 Then
                                                            dInvestorAmount = CDbl(Format(dInvestorAmount / dInvestorPercent * 100 - dInvestorAmount, "#,##0.00"))
                                                        End If
                                                    End If
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            ' Yearly totals include months in the calc-through
                                            ' year. Monthly totals include only the calc-through
                                            ' month, and life-to-date totals include every
                                            ' month. Column 62 accumulates yearly recognition
                                            ' across the deal.
                                            If sLastMaturityDate = sThisCalcThruDateYYYY Then
                                                dMerchantYearlyRecognition += dMerchantAmount
                                                dInvestorYearlyRecognition += dInvestorAmount
                                                samRecord(62) = Format(CDbl(samRecord(62)) + CDbl(samRecord(24)), "#,##0.00")
                                                Select Case samRecord(6)
                                                    Case "I"
                                                        dMerchantYearlyIncome += dMerchantAmount
                                                        dInvestorYearlyIncome += dInvestorAmount
                                                    Case "E"
                                                        dMerchantYearlyExpense += dMerchantAmount
                                                        dInvestorYearlyExpense += dInvestorAmount
                                                End Select
                                            End If
                                            If modDateYYMM(sCalcThruDate) = modDateYYMM(sAccrualMonthDate) Then
                                                dMerchantMonthlyRecognition += dMerchantAmount
                                                dInvestorMonthlyRecognition += dInvestorAmount
                                                Select Case samRecord(6)
                                                    Case "I"
                                                        dMerchantMonthlyIncome += dMerchantAmount
                                                        dInvestorMonthlyIncome += dInvestorAmount
                                                    Case "E"
                                                        dMerchantMonthlyExpense += dMerchantAmount
                                                        dInvestorMonthlyExpense += dInvestorAmount
                                                End Select
                                            End If
                                            dMerchantLTDRecognition += dMerchantAmount
                                            dInvestorLTDRecognition += dInvestorAmount
                                            Select Case samRecord(6)
                                                Case "I"
                                                    dMerchantLTDIncome += dMerchantAmount
                                                    dInvestorLTDIncome += dInvestorAmount
                                                Case "E"
                                                    dMerchantLTDExpense += dMerchantAmount
                                                    dInvestorLTDExpense += dInvestorAmount
                                            End Select
                                        End If
                                        ' The summary columns are refreshed from the day row, so
                                        ' retro rows show balances after any retro paydown for the
                                        ' month.
                                        samRecord(19) = Format(ModFASBUSCLoans501.dRetroArray(iRetroRow, 8), "#,##0.00")
                                        samRecord(26) = Format(ModFASBUSCLoans501.dRetroArray(iRetroRow, 9), "#,##0.00")
                                        samRecord(27) = Format(ModFASBUSCLoans501.dRetroArray(iRetroRow, 10), "#,##0.00")
                                        ' Life-to-date amortization is the starting deferral
                                        ' minus what remains.
                                        samRecord(25) = Format(ModFASBUSCLoans501.dRetroArray(0, 9) - ModFASBUSCLoans501.dRetroArray(iRetroRow, 9), "#,##0.00")
                                        ' In file runs, a paid-off retro row before the
                                        ' calc-through month shows 0.00 amortization in column 24.
                                        If bisThisAFile = True AndAlso ModFASBUSCLoans501.dRetroArray(iRetroRow, 8) <= 0 AndAlso modDateYYMM(sAccrualMonthDate) < modDateYYMM(sCalcThruDate) Then
                                            samRecord(24) = "0.00"
                                        End If
                                        ' Reaching the payment cut-off or the stop day also marks
                                        ' the next row as the end. The counter is cleared, so the
                                        ' marker is set once.
                                        If iNumberOfPaymentsAfterFirstPaymentDate > 0 AndAlso iRetroRow >= iNumberOfPaymentsAfterFirstPaymentDate Then
                                            ModFASBUSCLoans501.dRetroArray(iRetroRow + 1, 0) = 9999
                                            iNumberOfPaymentsAfterFirstPaymentDate = 0
                                        End If
                                        If iStopDays > 0 AndAlso iRetroRow >= iStopDays Then
                                            ModFASBUSCLoans501.dRetroArray(iRetroRow + 1, 0) = 9999
                                            iStopDays = 0
                                        End If
                                        ' Column 3 gets the month's payment total only on rows
                                        ' that are not the last. The last row gets it in the
                                        ' totals branch.
                                        If ModFASBUSCLoans501.dRetroArray(iRetroRow + 1, 0) <> 9999 Then
                                            ModFASBUSCLoans501.dRetroArray(iRetroRow, 3) = dMonthlyPaymentAmount
                                        End If
                                        ' At the end of the schedule, row iRetroRow + 1
                                        ' becomes a totals row. It sums columns 2 to 7 and 13
                                        ' to 14 over every day row, rounding each to cents
                                        ' before adding; column 15 is summed only when retro
                                        ' is added to balances.
                                        If ModFASBUSCLoans501.dRetroArray(iRetroRow + 1, 0) = 9999 Then
                                            ' Any lifetime difference still open before the
                                            ' import month is added into the last row's
                                            ' recognized amount. When the freeze date falls on
                                            ' the 1st, it is kept in column 38 instead.
                                            If dTransactionLifetimeRecognized <> 0 AndAlso modDateYYMM(sAccrualMonthDate) < modDateYYMM(sFileImportDate) Then
                                                ModFASBUSCLoans501.dRetroArray(iRetroRow, 16) = dTransactionLifetimeRecognized
                                                ModFASBUSCLoans501.dRetroArray(iRetroRow, 14) += dTransactionLifetimeRecognized
                                                If samRecord(66) <> "" AndAlso samRecord(66).Substring(3, 2) = "01" Then
                                                    ModFASBUSCLoans501.dRetroArray(iRetroRow, 14) -= dTransactionLifetimeRecognized
                                                    samRecord(38) = Format(dTransactionLifetimeRecognized, "#,##0.00")
                                                End If
                                                dTransactionLifetimeRecognized = 0
                                            End If
                                            If bmMCAallowPayments = True Then
                                                ' With payments allowed, the last row only receives
                                                ' its payment total before the sums run, and its
                                                ' principal stays as computed.
                                                ModFASBUSCLoans501.dRetroArray(iRetroRow, 3) = dMonthlyPaymentAmount
                                                For iTotalCol As Integer = 1 To iRetroColumns
                                                    For iTotalRow As Integer = 1 To iRetroRow
                                                        Select Case iTotalCol
                                                            Case 2, 3, 4, 5, 6, 13, 14
                                                                ' Rounding each value first means two days of 2.194
                                                                ' total 4.38 rather than 4.39.
                                                                ModFASBUSCLoans501.dRetroArray(iRetroRow + 1, iTotalCol) += CDbl(Format(ModFASBUSCLoans501.dRetroArray(iTotalRow, iTotalCol), "#,##0.00"))
                                                                If iTotalCol = 13 AndAlso (bmusc584AddRetroToBalances And Not ModVALREREL584.bmusc584FreezeDate) Then
                                                                    ModFASBUSCLoans501.dRetroArray(iRetroRow + 1, iTotalCol) = 0
                                                                End If
                                                            Case 7
                                                                ModFASBUSCLoans501.dRetroArray(iRetroRow + 1, iTotalCol) += CDbl(Format(ModFASBUSCLoans501.dRetroArray(iTotalRow, iTotalCol), "#,##0.00"))
                                                            Case 15
                                                                If bmusc584AddRetroToBalances And Not ModVALREREL584.bmusc584FreezeDate Then
                                                                    ModFASBUSCLoans501.dRetroArray(iRetroRow + 1, iTotalCol) += CDbl(Format(ModFASBUSCLoans501.dRetroArray(iTotalRow, iTotalCol), "#,##0.00"))
                                                                End If
                                                        End Select
                                                    Next iTotalRow
                                                Next iTotalCol
                                            Else
                                                ModFASBUSCLoans501.dRetroArray(iRetroRow, 3) = dMonthlyPaymentAmount
                                                ' Without payments allowed, the last row's payment
                                                ' absorbs the remaining principal, and principal and
                                                ' carrying are shown as zero.
                                                ModFASBUSCLoans501.dRetroArray(iRetroRow, 2) += ModFASBUSCLoans501.dRetroArray(iRetroRow, 8)
                                                ' The last row's net becomes the previous day row's
                                                ' carrying value, so a carrying value of 1,030 the
                                                ' day before shows as 1,030.
                                                ModFASBUSCLoans501.dRetroArray(iRetroRow, 6) = ModFASBUSCLoans501.dRetroArray(iRetroRow - 1, 10)
                                                ModFASBUSCLoans501.dRetroArray(iRetroRow, 8) = 0
                                                ModFASBUSCLoans501.dRetroArray(iRetroRow, 10) = 0
                                                ' The sums use the same columns and rounding as the
                                                ' payments-allowed branch, but they include the
                                                ' principal moved into column 2 above.
                                                For iTotalCol As Integer = 1 To iRetroColumns
                                                    For iTotalRow As Integer = 1 To iRetroRow
                                                        Select Case iTotalCol
                                                            Case 2, 3, 4, 5, 6, 13, 14
                                                                ModFASBUSCLoans501.dRetroArray(iRetroRow + 1, iTotalCol) += CDbl(Format(ModFASBUSCLoans501.dRetroArray(iTotalRow, iTotalCol), "#,##0.00"))
                                                                If iTotalCol = 13 AndAlso (bmusc584AddRetroToBalances And Not ModVALREREL584.bmusc584FreezeDate) Then
                                                                    ModFASBUSCLoans501.dRetroArray(iRetroRow + 1, iTotalCol) = 0
                                                                End If
                                                            Case 7
                                                                ModFASBUSCLoans501.dRetroArray(iRetroRow + 1, iTotalCol) += CDbl(Format(ModFASBUSCLoans501.dRetroArray(iTotalRow, iTotalCol), "#,##0.00"))
                                                            Case 15
                                                                If bmusc584AddRetroToBalances And Not ModVALREREL584.bmusc584FreezeDate Then
                                                                    ModFASBUSCLoans501.dRetroArray(iRetroRow + 1, iTotalCol) += CDbl(Format(ModFASBUSCLoans501.dRetroArray(iTotalRow, iTotalCol), "#,##0.00"))
                                                                End If
                                                        End Select
                                                    Next iTotalRow
                                                Next iTotalCol
                                            End If
                                            ' After restoring the freeze date, the freeze label
                                            ' is appended to the ID only once.
                                            samRecord(66) = sOriginalFreezeDate
                                            If bisThisAFile = True AndAlso Trim(samRecord(66)) <> "" AndAlso InStr(samRecord(30), "*", CompareMethod.Binary) = 0 Then
                                                samRecord(30) &= "* Freeze Schedule " & ShowAnyDate(samRecord(66))
                                            End If
                                            ' A schedule without a freeze stops the month loop
                                            ' here. A frozen schedule first rewrites the summary
                                            ' columns so they show what remains after the frozen
                                            ' portion, and then stops.
                                            If ModVALREREL584.bmusc584FreezeDate = False Then
                                                Exit Do
                                            End If
                                            ' Failures while building the frozen summary are
                                            ' swallowed, and the month loop still ends.
                                            Try
                                                If bisThisAFile = True AndAlso InStr(samRecord(30), "*", CompareMethod.Binary) = 0 Then
                                                    samRecord(30) &= "* Freeze Schedule " & ShowAnyDate(samRecord(66))
                                                End If
                                                ' Without history files, the frozen row shows row
                                                ' 0's whole deferral as this month's amortization.
                                                ' With them, a month before the import month shows
                                                ' 0.00.
                                                If bmVALREREL584UseHistoryFiles = False Then
                                                    samRecord(24) = Format(ModFASBUSCLoans501.dRetroArray(0, 9), "#,##0.00")
                                                ElseIf modDateYYMM(sFileImportDate) > modDateYYMM(sAccrualMonthDate) Then
                                                    samRecord(24) = "0.00"
                                                End If
                                                ' Remaining amounts are the original figure minus
                                                ' the frozen part. For example, face 10,000 less
                                                ' 2,500 frozen leaves 10,000 − 2,500 = 7,500. The
                                                ' carrying value follows the same rule: 9,700 −
                                                ' 2,425 = 7,275 for an income deferral.
                                                samRecord(19) = Format(CDbl(samRecord(23)) - ModFASBUSCLoans501.dRetroArray(0, 8), "#,##0.00")
                                                samRecord(26) = Format(CDbl(samRecord(8)) - ModFASBUSCLoans501.dRetroArray(0, 9), "#,##0.00")
                                                Dim dFrozenCarryingValue As Double = 0
                                                If samRecord(6) = "E" Then
                                                    dFrozenCarryingValue = CDbl(samRecord(23)) + CDbl(samRecord(8))
                                                Else
                                                    dFrozenCarryingValue = CDbl(samRecord(23)) - CDbl(samRecord(8))
                                                End If
                                                dFrozenCarryingValue -= ModFASBUSCLoans501.dRetroArray(0, 10)
                                                samRecord(27) = Format(dFrozenCarryingValue, "#,##0.00")
                                                ' Life-to-date is the original deferral less what
                                                ' remains, for example 300 − 225 = 75.
                                                samRecord(25) = Format(CDbl(samRecord(8)) - CDbl(samRecord(26)), "#,##0.00")
                                            Catch ex As Exception
                                            End Try
                                            Exit Do
                                        End If
                                    End If
                                    ' Single-record mode packs each non-retro month into the
                                    ' returned list, with column 2 showing that month's
                                    ' principal reduction.
                                    If bisThisAFile = False AndAlso samRecord(56) <> "Y" Then
                                        samRecord(2) = Format(dMonthPrincipalReduction, "#,##0.00")
                                        psubDoWeChangeFeeToPrincipal(dOriginalFaceValueLoanLife, dFeeToPrincipal)
                                        ' Fee-to-principal is applied and reset per packed month,
                                        ' so each returned month reflects only its own payments.
                                        dFeeToPrincipal = 0
                                        alal501Total.Add(modPack())
                                    End If
                                    ' A schedule that runs out of months ends here, even before
                                    ' the calc-through month.
                                    If dMonthsRemaining = 0 Then
                                        Exit Do
                                    End If
                                    ' Both the accrual month and the schedule month move
                                    ' forward together, one month per pass.
                                    sAccrualMonthDate = ChangeDateToMDY(modAddTime(modGetDate(sAccrualMonthDate, True), 1, 1))
                                    sScheduleMonth = ChangeDateToMDY(modAddTime(modGetDate(sScheduleMonth, True), 1, 1))
                                Loop
                            Else
                                Dim alBiWeeklyRecords As New ArrayList
                                dMonthsRemaining = dOriginalTermInMonths
                                If bisThisAFile = False Then
                                    alal501Total.AddRange(alBiWeeklyRecords)
                                End If
                            End If
                        Else
                            ' With nothing to amortize, the record shows its starting deferral
                            ' and carrying value and zero amortization. An open-ended
                            ' calc-through labels it from the begin date.
                            samRecord(27) = Format(dOriginalFaceValueLoanLife + dUnamortizedDeferral * dPrayToGod, "#,##0.00")
                            samRecord(24) = "0.00"
                            samRecord(25) = "0.00"
                            samRecord(26) = Format(dUnamortizedDeferral, "#,##0.00")
                            If sCalcThruDate <> "12/31/2199" Then
                                samRecord(22) = modfunGetAlphaMonthTickYear(sCalcThruDate)
                            Else
                                samRecord(22) = modfunGetAlphaMonthTickYear(samRecord(3)) & "\0.00\0.00"
                            End If
                            ' Single-record calls still return one packed record for a deal with
                            ' nothing to amortize.
                            If bisThisAFile = False Then
                                psubDoWeChangeFeeToPrincipal(dOriginalFaceValueLoanLife, dFeeToPrincipal)
                                dFeeToPrincipal = 0
                                alal501Total.Add(modPack())
                            End If
                        End If
                        ' The retro begin date shifted for accrued interest is put back before
                        ' packing.
                        If samRecord(56) = "Y" Then
                            samRecord(3) = sRetroOriginalSamBeginDate
                        End If
                        samRecord(0) = " "
                        If bisThisAFile = True Then
                            If bVALREREL10IsItVariableRate = True Then
                                samRecord(17) = "0"
                            End If
                            If bHasSamIdBeenProcessedAlready = True Then
                                samRecord(2) = "0.00"
                            End If
                            ' File runs apply fee-to-principal once per deal, using what the last
                            ' processed month left.
                            psubDoWeChangeFeeToPrincipal(dOriginalFaceValueLoanLife, dFeeToPrincipal)
                            If bVALREREL10RecordsAreSamRecords = False Then
                                ' Each first-pass record gets the current group name in column 43,
                                ' which is the last GROUP row seen above it.
                                samRecord(43) = smVALREREL10FinalGroupName
                            End If
                            If sNewFreezeDate <> "" Then
                                samRecord(66) = sNewFreezeDate
                            End If
                            ' The original freeze date is put back before packing, since the
                            ' schedule may have moved column 66 back by a day.
                            samRecord(66) = sOriginalFreezeDate
                            almRecords.Add(modPack())
                            ' History is written once per ID, for the first fee only.
                            If imVALREREL584FeeToImport = 1 And sPaymentHistoryToSaveThisMonth <> "" Then
                                alPaymentHistoryFile.Add(sPaymentHistoryToSaveThisMonth)
                            End If
                            ' Every ID found in this run is removed from the prior-month
                            ' missing list, so what remains are IDs that were absent this
                            ' month. Both lists lose the same index to stay parallel.
                            If bmVALREREL584UseHistoryFiles = True AndAlso bDOINGMONTHLYINCOME = True AndAlso alVALREREL584PriorMonthMissingID.Count > 0 Then
                                Try
                                    ' The missing-ID key has the same layout as the prior-month
                                    ' history key used for history paydowns.
                                    Dim sMissingKey As String = smVALREREL584PriorHistoryMonthFileName.Substring(6, 6) & sPureSam30
                                    Dim iMissingIndex As Integer = alVALREREL584PriorMonthMissingID.IndexOf(sMissingKey)
                                    If iMissingIndex >= 0 Then
                                        alVALREREL584PriorMonthMissingID.RemoveAt(iMissingIndex)
                                        alVALREREL584PriorMonthMissingDeferral.RemoveAt(iMissingIndex)
                                    End If
                                Catch ex As Exception
                                End Try
                            End If
                            ' A group name picked up during the run is copied into the
                            ' brought-forward copy so the multiple-fee pass files it under the
                            ' same group.
                            If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                                If bVALREREL10ChangeInTerminology = True Then
                                    ' Unpacking the copy replaces every samRecord field with the
                                    ' unscaled version. Only the group name read before the unpack
                                    ' is written back into it.
                                    Dim sGroupName As String = samRecord(43)
                                    modUnpack(sOriginalFASBBroughtForwardString)
                                    samRecord(43) = sGroupName
                                    sOriginalFASBBroughtForwardString = modPack()
                                End If
                                ' Each file-run deal that reaches here adds one brought-forward
                                ' record, so alPayments grows in step with almRecords.
                                alPayments.Add(sOriginalFASBBroughtForwardString)
                            End If
                        End If
                    Next iIncomePass

                    ' Processing stops when the import limit is reached. The message appears
                    ' only if the file held more rows than the limit.
                    If bisThisAFile = True AndAlso almRecords.Count >= ModCustomer.imMaxImport Then
                        ' With a limit of 500 and 500 rows, the run stops after the 500th record
                        ' with no message. With 600 rows, the message is logged.
                        If alimport.Count <= ModCustomer.imMaxImport Then
                            Exit Do
                        End If
                        alFASBErrors.Add("Maximum import count of " & ModCustomer.imMaxImport & " records has been reached.")
                        Exit Do
                    End If
                    If ModCustomer.bShortFile And bisThisAFile Then
                        Dim iShortMultiplier As Integer = 1
                        If InStr(samRecord(30), smdiamond, CompareMethod.Binary) > 0 Then
                            iShortMultiplier = 4
                        End If
                        ' The demo cap is four times larger for IDs carrying the diamond
                        ' marker.
                        If almRecords.Count >= ibShortCount * iShortMultiplier Then
                            ' An ibShortCount of 10 gives a cap of 40 for a diamond ID. An import
                            ' of 40 rows or fewer stops quietly at the cap, and a larger one logs
                            ' the demo message.
                            If alimport.Count <= ibShortCount * iShortMultiplier Then
                                Exit Do
                            End If
                            alFASBErrors.Add("Demo maximum count of " & ibShortCount & " records has been reached.")
                            Exit Do
                        End If
                    End If
                    ' The count includes the leading "Error:" entry.
                    If alFASBErrors.Count > imMaxFASBimporterrors Then
                        ' A limit of 20 stops the run once the list holds 21 entries, which is 20
                        ' messages after the header.
                        alFASBErrors.Add("More than " & Format(imMaxFASBimporterrors, "#0") & " errors.  Canceling process.")
                        Exit Do
                    End If
                Next
                ' The Do loop also runs only once. Its job is to give the nested loops an Exit
                ' Do that jumps straight to the history save and cleanup below.
                Exit Do
            Loop

            If bisThisAFile = True AndAlso bmVALREREL584UseHistoryFiles = True Then
                ModForm.qsubPBar(alimport.Count + 3, 0, "")
                ' In file runs with history, the bar moves to its last step, and any cancel
                ' requested by then is read into bAmDone.
                bAmDone = bmCancelPBar
                ' Even with no lines, the history file is still written for the first fee with
                ' a single entry, so the month's file exists.
                If almRecords.Count > 0 AndAlso imVALREREL584FeeToImport = 1 Then
                    If alPaymentHistoryFile.Count = 0 Then
                        alPaymentHistoryFile.Add("202001NothingInFile\0.00\0.00")
                    End If
                    ' The history file goes into the master files folder under the working folder
                    ' for smProgram, named with the current history month file name.
                    modDatasubSaveAnyFile(ModForm.qfunGetWorkingFolder(ModRENLAVO.smProgram) & "\" & smVALREREL310ExcelMasterFilesFolder & "\" & smVALREREL584CurrentHistoryMonthFileName, "Saving Posting Masters files", alPaymentHistoryFile, True)
                End If
            End If
            ' The import list and the other lists are released once the run is finished.
            alimport = Nothing
            Try
                alFASBOther = Nothing
                alFASBOtherKey = Nothing
                alFASBOtherData = Nothing
            Catch ex As Exception
            End Try
            ShowMeSam()
            ' The multiple-fee pass runs only when the run was not cancelled, produced
            ' records, and logged no errors; fewer than 2 entries means only the "Error:"
            ' header.
            If bmCancelPBar = False AndAlso almRecords.Count > 0 AndAlso bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                If alFASBErrors.Count < 2 Then
                    iPureSamCount = alPayments.Count
                    ' The second pass receives the brought-forward records and replaces alPayments
                    ' with its result. iPureSamCount holds their count, which the title code above
                    ' uses when rows are already records.
                    alPayments = modfunFASBUSCloansCreateMultipleRecordsForMultipleFeesVALREREL501(sCalcThruDate, alPayments, sFileImportDate)
                Else
                    alFASBErrors.Add("Additional fees were not included due to errors.")
                End If
            End If
        Catch ex As Exception
            ' Any unexpected failure ends the run with the full exception text, and whatever
            ' was collected so far is returned.
            Dim sError As String = ex.ToString
            alFASBErrors.Add("Unknown error during Calculation process." & smFeed & sError & smFeed)
        End Try
        ' A single-record retro deal that is amortized adds no months to this list, because only
        ' non-retro months are packed into it.
        Return alal501Total
    End Function
End Module
