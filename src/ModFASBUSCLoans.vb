' Builds a month-by-month loan amortization stream for imported rows or one pasted record,
' charging interest at both the note rate and an effective interest rate (EIR) so that the gap
' between the two amortizes the loan's net deferred fee or cost. Each row is unpacked into the
' shared samRecord array and then validated: term, fee income and expense, rate, payment, payment
' frequency and term-to-frequency fit. The EIR is then derived, and the loan is walked one month
' at a time up to the calc-thru date, applying scheduled payments, paydowns, rate changes, payment
' changes and scheduled rate adjustments through shared helper routines. In file mode each
' finished record is packed into the module-level almRecords; in single-record mode each month's
' packed record goes into the returned list. Errors accumulate in alFASBErrors behind a header
' entry, so a count below 2 means no row reported a problem.
Partial Module ModFASBUSCLoans

    ''' <summary>
    ''' Returns alOutputSamRecords, which is filled only when bisThisAFile is False; file results
    ''' end up in almRecords instead. When alimport is empty it returns alimport itself. iBeginRow
    ''' selects the first import index and the row-number offset used in messages; in single-record
    ''' mode it is forced to 0 on every pass of the outer loop.
    ''' </summary>
    Friend Function modfunFASBLoanPaymentStream(ByVal sCalcThruDate As String, ByVal bisThisAFile As Boolean,
                                                ByVal alimport As ArrayList, ByVal iBeginRow As Integer) As ArrayList
        'makes a complete stream of loan payments.
        'bisThisAFile: True if processing a file, false if processing one record like attachment B or pasted info
        Dim sPackcopy As String = ""
        ' Holds one snapshot per file record, taken before validation rewrites samRecord. It is
        ' handed to modfunFASBUSCloansCreateMultipleRecordsForMultipleFees after the run, and only
        ' when multiple-fee mode is on.
        Dim almOutputsamrecordsWithAdditionalFees As New ArrayList
        ' The history (VALREREL310) balance, payment and rate values are cleared here and again at
        ' the start of every row, so one loan's history values never leak into the next loan.
        dVALREREL310CurrentPayment = 0
        dVALREREL310CurrentPaymentDate = ""
        dVALREREL310CurrentBalance = 0
        dVALREREL310CurrentBalanceDate = ""
        dVALREREL310CurrentRate = 0
        dVALREREL310CurrentRateDate = ""

        ' The list starts with a single "Error:" header, so later checks compare the count with 2
        ' to tell whether any real error was added.
        alFASBErrors = New ArrayList
        alFASBErrors.Add("Error:")
        Dim alOutputSamRecords As New ArrayList

        ' The calc-thru date is kept module-wide as well, because the start-month check further
        ' down compares against sFASBCalcThruDate rather than the parameter.
        sFASBCalcThruDate = sCalcThruDate

        iUnpackLoop = 0
        ' ibumper is the offset added to the loop index to produce the spreadsheet row number
        ' shown in messages; the Select below resets it before rows are read.
        ibumper = 2
        bmCancelPBar = False
        Dim bDoWeExit As Boolean = False
        ' almRecords is recreated only in file mode; the end of the method reads its Count in
        ' either mode.
        If bisThisAFile = True Then
            almRecords = New ArrayList
        End If

        Dim decRow As Decimal
        decRow = 0

        ' An empty import returns at once with one error, before the progress bar is shown or any
        ' shared state is touched.
        If alimport.Count = 0 Then
            alFASBErrors.Add("Pasted file contains no records.")
            Return alimport
        End If

        ' The group name carries over only on the second pass, when the rows are already packed
        ' sam records; on a first pass it is cleared so a GROUP row found earlier cannot tag these
        ' records.
        If bVALREREL10RecordsAreSamRecords = False Then
            smVALREREL10FinalGroupName = ""
        End If
        Dim bVALREREL10DidWeWriteGroupToSam As Boolean = False

        ' The body runs once and leaves through Exit While after the row loop. The While exists so
        ' that a cancel inside the nested For loops can abandon the whole run with Exit While.
        While bDoWeExit = False
            If bisThisAFile = False Then
                iBeginRow = 0
            End If
            ' With iBeginRow 1, reading starts at index 1 (skipping a header row) and index 1 is
            ' reported as Row 2; a single-row import starts at index 0 instead. With any larger
            ' value, for example 5, reading starts at index 0 and ibumper becomes 5, so index 3 is
            ' reported as Row 8.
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
                    ibumper = iBeginRow
                    iBeginRow = 0
            End Select
            decRow = 0
            Dim sStatus As String
            If bisThisAFile = True Then
                sStatus = "Calculating = " & Format(alimport.Count, "#,##0") & " records"
                If bmVALREREL310IsActive = True Then
                    sStatus = "Calculating = " & Format(alimport.Count, "#,##0") & " records plus History (Master File) changes"
                End If
                If bVALREREL10RecordsAreSamRecords = True Then
                    sStatus = "Calculating " & Format(alimport.Count, "#,##0") & " records with additional fees"
                End If
                ' The progress bar maximum is the row count plus 2. Reading bmCancelPBar straight
                ' afterwards lets a cancel made while the bar opens stop processing before any row
                ' is read.
                ModForm.qsubPBar(-1, alimport.Count + 2, sStatus)
                bDoWeExit = bmCancelPBar
                If bDoWeExit = True Then
                    Exit While
                End If
            End If

            'used when selecting an entire worksheet.
            Dim dNumLoanstoProcess As Double = 0
            Dim bwasthereanumberinP As Boolean = False
            ' In single-record mode samRecord(15) is read before the row is unpacked, so it
            ' reflects whatever record samRecord already holds. A nonzero value seeds the EIR at
            ' the EIR step and, through bwasthereanumberinP, blocks EIR recalculation on paydowns,
            ' rate changes and scheduled adjustments.
            If bisThisAFile = False Then
                Try
                    dNumLoanstoProcess = samRecord(15)
                Catch ex As Exception
                    dNumLoanstoProcess = 0
                End Try
                If dNumLoanstoProcess <> 0 Then
                    bwasthereanumberinP = True
                    'less recalculating
                End If
            End If

            Dim bDoWeHaveToCalculateAPayment As Boolean = False
            Dim dLoopForGraph As Double = 0
            For iUnpackLoop = iBeginRow To alimport.Count - 1
                bDoWeHaveToCalculateAPayment = False
                ' These per-row resets keep the history values and the payment-change flag of the
                ' previous row from applying to this one.
                dVALREREL310CurrentPayment = 0
                dVALREREL310CurrentPaymentDate = ""
                bChevronPaymentIsActive = False
                dVALREREL310CurrentBalance = 0
                dVALREREL310CurrentBalanceDate = ""
                dVALREREL310CurrentRate = 0
                dVALREREL310CurrentRateDate = ""
                Dim iNumberOfMultiples As Integer = 0
                ' Progress is refreshed every 100 rows, or every 10 rows for imports under 200;
                ' for example, 150 rows refresh at rows 10, 20, … 150.
                Dim drecCounter As Integer = 100
                If alimport.Count < 200 Then drecCounter = 10
                ' This single-pass loop makes every Exit For below abandon only the current row,
                ' so rejected rows are skipped and the next import row is still processed.
                For iNumberOfMultiples = 1 To 1

                    decRow = decRow + 1
                    If decRow Mod drecCounter = 0 Then
                        If bisThisAFile = True Then
                            ModForm.qsubPBar(decRow, 0, " ")
                        End If
                        bDoWeExit = bmCancelPBar
                        If bDoWeExit = True Then
                            ' Exit While here leaves both For loops and the While at once, so a
                            ' cancel ends the run and falls through to the cleanup at bottom.
                            Exit While
                        End If
                    End If

                    Dim sSpacer As String = ""
                    Dim sExcelRowNumber As String = ""
                    If bVALREREL10RecordsAreSamRecords = False Then
                        If bisThisAFile = True Then
                            ' For example, index 3 with ibumper 1 gives "Row 4  ". This label
                            ' prefixes every error message for the row.
                            sSpacer = "Row " & iUnpackLoop + ibumper & "  "
                            sExcelRowNumber = Format(iUnpackLoop + ibumper, "#0")
                            ' When several worksheets were imported, a last field of the form
                            ' EFN/sheetIndex/row replaces the label with the sheet name and that
                            ' sheet's own row. For example, "EFN/2/15" reads entry 2 of
                            ' alExcelFileNamesAndSheets and takes its second cmChar field as the
                            ' sheet name. Any parsing exception keeps the plain Row label.
                            If bmOkayToImportMultipleWorksheets = True AndAlso alExcelFileNamesAndSheets.Count > 1 Then
                                Try
                                    Dim sWorksheettest() As String
                                    sWorksheettest = Split(alimport(iUnpackLoop), cmChar, -1, CompareMethod.Text)
                                    Dim iNumberOfElements As Integer = UBound(sWorksheettest)
                                    If iNumberOfElements > 1 Then
                                        Dim sBreaksApart() As String
                                        sBreaksApart = Split(sWorksheettest(iNumberOfElements), "/", -1, CompareMethod.Text)
                                        If sBreaksApart(0) = "EFN" Then
                                            iNumberOfElements = CInt(sBreaksApart(1))
                                            Dim iRowNumber As Integer = CInt(sBreaksApart(2))
                                            sBreaksApart = Split(alExcelFileNamesAndSheets(iNumberOfElements), cmChar, -1, CompareMethod.Text)
                                            sSpacer = "Worksheet: " & sBreaksApart(1) & "   Row:" & Format(iRowNumber, "#,##0") & smFeed
                                            sExcelRowNumber = Format(iRowNumber, "#,##0")
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try

                            End If
                        End If
                    End If

                    Dim sunpacksamrecord() As String
                    If bVALREREL10RecordsAreSamRecords = False Then
                        If bisThisAFile = True Then
                            Try
                                ' The raw row is split here only to inspect its first field for
                                ' STOP, CHANGES and GROUP markers; the full unpack happens below.
                                sunpacksamrecord = Split(alimport(iUnpackLoop), cmChar, -1, CompareMethod.Text)
                                'see if we are stopping
                                If UCase(Trim(sunpacksamrecord(0))) = "STOP" Then
                                    bDoWeExit = True
                                    GoTo bottom
                                End If
                                ' With paydowns enabled, a CHANGES row marks the start of the
                                ' change rows that follow the loans, so loan processing stops
                                ' there.
                                If bAllowFASBLoanPaydown = True Then
                                    If UCase(Trim(sunpacksamrecord(0))) = "CHANGES" Then
                                        bDoWeExit = True
                                        GoTo bottom
                                    End If
                                End If
                                Dim sGroupName As String = Trim(sunpacksamrecord(0))
                                ' The Len check keeps Substring from throwing on first fields
                                ' shorter than 5 characters. A GROUP row is not a loan: it only
                                ' sets the group name that is stamped into samRecord(43) of the
                                ' records after it.
                                If Len(sGroupName) > 4 AndAlso UCase(sGroupName.Substring(0, 5)) = "GROUP" Then
                                    smVALREREL10FinalGroupName = sGroupName
                                    bVALREREL10DidWeWriteGroupToSam = True
                                    Exit For
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                    ' On the second pass the row is already a packed record and is unpacked
                    ' directly, so bUnpackedOkay is forced True and messages are labelled "2nd
                    ' pass". First-pass rows go through modsubVALRERELUnpackFASBRecord, and their
                    ' spreadsheet row is stored in samRecord(54).
                    If bVALREREL10RecordsAreSamRecords = True Then
                        modUnpack(alimport(iUnpackLoop))
                        bUnpackedOkay = True
                        sSpacer = "2nd pass "
                    Else
                        modsubVALRERELUnpackFASBRecord(alimport(iUnpackLoop), sSpacer, bisThisAFile)
                        samRecord(54) = sExcelRowNumber

                        ' The copy is taken before the validation below reformats and fills
                        ' samRecord fields. It is written out as the multiple-fee input at the end
                        ' of the row.
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                            sPackcopy = modPack()
                        End If

                    End If

                    ' A row that failed to unpack is skipped without adding a message here.
                    If bUnpackedOkay = False Then
                        Exit For
                    End If
                    ' In history mode on a first-pass file, the starting balance (46/47) and the
                    ' rate change (48/49) come from the spreadsheet. A balance date is read only
                    ' for a positive balance, and any conversion failure zeroes the balance so no
                    ' paydown row is written. Outside history mode, column 46 simply copies the
                    ' original principal in column 19.
                    If bmVALREREL310IsActive = True Then
                        If bVALREREL10RecordsAreSamRecords = False Then
                            If bisThisAFile = True Then
                                'we want the beginning balance as of the first of the month - get it from spreadsheet

                                Try
                                    dVALREREL310CurrentBalance = samRecord(46)
                                    If dVALREREL310CurrentBalance > 0 Then
                                        dVALREREL310CurrentBalanceDate = Trim(samRecord(47))
                                    End If
                                    'also get rate changes
                                    dVALREREL310CurrentRate = samRecord(48)
                                    dVALREREL310CurrentRateDate = Trim(samRecord(49))
                                Catch ex As Exception
                                    dVALREREL310CurrentBalance = 0
                                End Try
                            End If
                        End If

                    Else
                        samRecord(46) = samRecord(19)
                    End If

                    bFASBisBalloon = False
                    ' A positive balloon amount in samRecord(29) marks the loan as a balloon. That
                    ' amount later replaces the principal as the present value in the EIR
                    ' calculation.
                    If samRecord(29) > 0 Then
                        bFASBisBalloon = True

                        ' For one specific client code, a first-pass non-straight-line balloon
                        ' file row takes a payment and payment date from columns 62/63. They feed
                        ' the payment-change check in the monthly loop.
                        If UCase(samRecord(53)) <> "SL" AndAlso bVALREREL10RecordsAreSamRecords = False Then
                            If bisThisAFile = True Then
                                Dim sclienCode As String = UCase(sFASBClientCode)
                                Select Case sclienCode
                                    Case "CHEVRON"
                                        dVALREREL310CurrentPayment = CDbl(samRecord(62))
                                        dVALREREL310CurrentPaymentDate = Trim(samRecord(63))

                                End Select

                            End If
                        End If
                        ' For quarterly, semiannual or annual balloons, the balloon term in months
                        ' must divide evenly into periods. With 4 payments a year (3 months each),
                        ' 24 passes and 25 gets an error. This check adds an error but does not
                        ' skip the row.
                        Select Case samRecord(20)
                            Case "12", "26"

                            Case "4", "2", "1"
                                If samRecord(17) Mod (12 / samRecord(20)) = 0 Then

                                Else
                                    alFASBErrors.Add(sSpacer & "Balloon term of " & samRecord(17) & " months does not tie to a payment cycle of " & samRecord(20) & " per year or represent an even number of years.")
                                End If

                        End Select
                    End If

                    ' This flag is set when the balloon term is copied from the loan term; the
                    ' blank balloon term is then put back before the record is packed.
                    Dim bChangeBalloonmaturityToOneMonth As Boolean = False
                    If bisThisAFile = True Then
                        sSpacer = sSpacer & "ID " & samRecord(30) & "  "
                    End If
                    ' The method code is normalised to a whole number before matching, so "3.0"
                    ' becomes "3" and is accepted, while "7" or non-numeric text is rejected and
                    ' the row is skipped.
                    Dim sMethodOfCalculation As String = samRecord(14)
                    Try
                        sMethodOfCalculation = Format(CDbl(sMethodOfCalculation), "#0")
                        Select Case sMethodOfCalculation
                            Case "1", "2", "3", "4", "5", "11", "12", "31", "32"
                            Case Else
                                alFASBErrors.Add(sSpacer & " Invalid Calculation Method of: " & sMethodOfCalculation)
                                Exit For
                        End Select
                    Catch ex As Exception
                        alFASBErrors.Add(sSpacer & " Invalid Calculation Method of: " & sMethodOfCalculation)
                        Exit For
                    End Try

                    Dim dOpenAR As Double = 0
                    Dim dOpenDeferredFees As Double = 0
                    Dim dColumnMAdjustment As Double = 0
                    Dim dAmortTerm As Double = 0
                    iFASBOddMonths = 0
                    Dim dTerm As Double = 0
                    Dim dIncomeRecognized As Double = 0
                    Dim dExpenseRecognized As Double = 0
                    Dim dNetChange As Double = 0
                    Dim dintrate As Double = 0
                    Dim dPayment As Double = 0
                    Dim iPayments_yr As Double = 12
                    Dim dNewEIR As Double = 0
                    Dim dBalloonTerm As Double = 0
                    Dim dTotalDeferredorAccretedFees As Double = 0
                    Dim dTotalamounttobeamortized As Double = 0
                    ' This holds the sign of the net fee: -1 when fee income exceeds expense (net
                    ' deferred income lowers the carrying value), +1 otherwise (net cost raises
                    ' it). Every present-value formula below multiplies the net fee by it.
                    Dim dDeferredOrAccrued As Double = 1
                    Dim bIsLoanGraceFree As Boolean = False

                    'check for zero term
                    If Trim(samRecord(7)) = "0" Or Trim(samRecord(7)) = "" Then
                        samRecord(7) = "0"
                        dTerm = 0
                        bIsLoanGraceFree = True
                    End If
                    Dim sOriginalAlphaData As String = samRecord(7)
                    ' After pfunnegative, a set bmNegative flag or a non-numeric value (dTerm -1)
                    ' rejects the row, and the original text is quoted in the error.
                    samRecord(7) = pfunnegative(samRecord(7))
                    Try
                        dTerm = samRecord(7)
                    Catch
                        samRecord(7) = "0"
                        dTerm = -1
                    End Try
                    If dTerm < 0 Or bmNegative = True Then
                        alFASBErrors.Add(sSpacer & "Invalid Term: " & sOriginalAlphaData)
                        Exit For
                    End If
                    ' The term is rounded to whole months and mirrored into samRecord(28), and it
                    ' becomes the reference term for the remaining-term checks.
                    samRecord(7) = Format(dTerm, "0")
                    samRecord(28) = samRecord(7)
                    Dim dOriginalLoanTerm As Double
                    dOriginalLoanTerm = CDbl(samRecord(7))
                    sOriginalAlphaData = samRecord(4)
                    samRecord(4) = pfunnegative(samRecord(4))
                    Try
                        dIncomeRecognized = samRecord(4)
                        dIncomeRecognized = dIncomeRecognized + dOpenAR
                    Catch
                        alFASBErrors.Add(sSpacer & "Invalid Fee Income: " & sOriginalAlphaData)
                        Exit For
                    End Try
                    ' Formatting and parsing back rounds the amount to cents; for example,
                    ' 1234.567 becomes "1,234.57" and then 1234.57. The expense below is handled
                    ' the same way.
                    samRecord(4) = Format(dIncomeRecognized, "#,##0.00")
                    dIncomeRecognized = CDbl(samRecord(4))
                    sOriginalAlphaData = samRecord(5)
                    samRecord(5) = pfunnegative(samRecord(5))
                    Try
                        dExpenseRecognized = samRecord(5)
                        dExpenseRecognized = dExpenseRecognized + dOpenDeferredFees
                    Catch
                        alFASBErrors.Add(sSpacer & "Invalid Expense: " & sOriginalAlphaData)
                        Exit For
                    End Try
                    samRecord(5) = Format(dExpenseRecognized, "#,##0.00")
                    dExpenseRecognized = CDbl(samRecord(5))

                    ' Fee income above expense gives type "I" and sign -1, and expense above
                    ' income gives "E" and sign +1. For example, income 1,000 with expense 400
                    ' nets 600 as "I". Equal amounts leave "N", a net of 0 and sign +1. Blank
                    ' account names get defaults that match the type.
                    samRecord(6) = "N"
                    If dIncomeRecognized > dExpenseRecognized Then
                        dNetChange = dIncomeRecognized - dExpenseRecognized
                        samRecord(6) = "I"
                        dDeferredOrAccrued = -1
                        If Trim(samRecord(9)) = "" Then
                            samRecord(9) = "MyIncome"
                        End If
                        If Trim(samRecord(10)) = "" Then
                            samRecord(10) = "MyUnearned"
                        End If
                    End If
                    If dExpenseRecognized > dIncomeRecognized Then
                        dNetChange = dExpenseRecognized - dIncomeRecognized
                        samRecord(6) = "E"
                        dDeferredOrAccrued = 1
                        If Trim(samRecord(9)) = "" Then
                            samRecord(9) = "MyExpense"
                        End If
                        If Trim(samRecord(10)) = "" Then
                            samRecord(10) = "MyPrepaid"
                        End If
                    End If
                    samRecord(8) = Format(dNetChange, "#,##0.00")
                    dNetChange = CDbl(samRecord(8))
                    dTotalDeferredorAccretedFees = dNetChange
                    ' Column 26 holds the unamortized fee balance, starting at the full net
                    ' amount. Columns 24 (this month's amortization) and 25 (cumulative
                    ' amortization) start at zero and are rewritten each month.
                    samRecord(26) = samRecord(8)
                    samRecord(24) = "0.00"
                    samRecord(25) = "0.00"

                    dTotalamounttobeamortized = CDbl(samRecord(19))
                    'SKIP ROWS WITH BAD DATA
                    If UCase(samRecord(53)) <> "SL" AndAlso dTotalamounttobeamortized <= 0 Then
                        alFASBErrors.Add(sSpacer & " Original Principal must be greater than 0")

                        If bisThisAFile = False Then
                            Exit For
                        End If
                        alFASBErrors.Add(" First Payment Date: " & ShowAnyDate(samRecord(3)))
                        Exit For
                    End If
                    'skip large data sets - only for evaluation
                    Select Case smUSCchoice
                        Case "2", "11"
                        Case Else
                            If bShortFile = True Then
                                Select Case UCase(smUSCchoice)
                                    Case "2"

                                    Case "11"

                                    Case Else
                                        If dTotalamounttobeamortized < 100000 Then
                                            alFASBErrors.Add(sSpacer & " For demo only, Principal can not be below 100,000.00")

                                            Exit For
                                        End If
                                        If dTotalamounttobeamortized > 300000 Then
                                            alFASBErrors.Add(sSpacer & " For demo only, Principal can not exceed 300,000.00")

                                            Exit For
                                        End If
                                End Select
                            End If
                    End Select

                    ' The rate must lie above 0 and at most 99. A zero rate passes for balloons,
                    ' and any rate passes when samRecord(53) holds a calculation code such as SL.
                    ' The rate is stored with five decimals; for example, 6.5 becomes "6.50000".
                    dintrate = Convert.ToDouble(CDec(samRecord(1)))
                    If dintrate <= 0 Or dintrate > 99 Then
                        If bFASBisBalloon = True And dintrate = 0 Then
                        Else
                            If Trim(samRecord(53)) = "" Then
                                alFASBErrors.Add(sSpacer & "Invalid Interest Rate: " & samRecord(1))

                                Exit For
                            End If
                        End If
                    End If
                    samRecord(1) = Format(dintrate, "0.00000")

                    sOriginalAlphaData = samRecord(2)
                    Try
                        dPayment = Convert.ToDouble(CDec(samRecord(2)))
                    Catch
                        dPayment = 0
                        samRecord(2) = "0.00"
                        alFASBErrors.Add(sSpacer & "Invalid Payment: " & sOriginalAlphaData)

                        Exit For
                    End Try
                    'calculate a payment if you have to.
                    If dPayment = 0 Then
                        If modfunFASBcalculateOneMonthInterest() = "?" Then
                            alFASBErrors.Add(sSpacer & "Invalid Payment: " & sOriginalAlphaData)
                        Else
                            dPayment = Convert.ToDouble(CDec(samRecord(2)))
                            bDoWeHaveToCalculateAPayment = True

                            If samRecord(52) = 0 Then
                                samRecord(50) = "T"
                            End If
                            bIsLoanGraceFree = False
                            bFASBisBalloon = True

                            If samRecord(29) = 0 Then
                                samRecord(29) = samRecord(19)
                            End If
                            If samRecord(17) = 0 Then
                                samRecord(17) = samRecord(7)
                                bChangeBalloonmaturityToOneMonth = True
                            End If
                        End If

                    Else
                        ' For a balloon with a stated payment, the same call overwrites
                        ' samRecord(2) with one month's interest. The stated payment must be at
                        ' least that amount and is then restored. For example, a 400.00 payment
                        ' against 500.00 of interest rejects the row.
                        If bFASBisBalloon = True Then
                            'insure the minimum payment is in the new pmt
                            Dim sPayment As String = samRecord(2)
                            'get correct minimum payment
                            If modfunFASBcalculateOneMonthInterest() = "?" Then
                                alFASBErrors.Add(sSpacer & "Invalid Payment: " & sOriginalAlphaData)
                            Else
                                If CDbl(sPayment) < CDbl(samRecord(2)) Then
                                    alFASBErrors.Add(sSpacer & " Minimum payment error. Must equal or exceed interest.")
                                    Exit For
                                End If
                            End If
                            samRecord(2) = sPayment
                        End If
                    End If

                    If dPayment < 0 Then
                        alFASBErrors.Add(sSpacer & " Invalid Payment - can not be negative: " & sOriginalAlphaData)

                        Exit For
                    End If

                    ' A zero payment that remains at this point passes only for straight-line
                    ' style rows (column 53 set) or rows marked "T"; all others are rejected.
                    If dPayment = 0 Then
                        If Trim(samRecord(53)) = "" Then

                            If samRecord(50) <> "T" Then
                                alFASBErrors.Add(sSpacer & " Invalid Payment: " & sOriginalAlphaData)

                                Exit For
                            End If
                        End If
                    End If
                    samRecord(2) = Format(dPayment, "#,##0.00")
                    dPayment = CDbl(samRecord(2))

                    'here correct for zero term
                    If bIsLoanGraceFree = True Then
                        If dTerm = 0 Then
                            Select Case samRecord(20)
                                Case "4", "2", "1"
                                    dTerm = modfunFASBCalculateQuarterlyRemainingTerm(samRecord(19), samRecord(1),
                                         samRecord(2), samRecord(20), samRecord(21), 0, 0)
                                Case Else

                                    dTerm = modfunFASBCalculateRemainingTerm(samRecord(19), samRecord(1), samRecord(2), samRecord(20), samRecord(21))
                            End Select

                            If samRecord(19) = 0 Then
                                dTerm = 1
                            End If
                            If dTerm <= 0 Then
                                alFASBErrors.Add(sSpacer & "Imported Term is blank and unable to calculate a remaining Term.")
                                Exit For
                            End If
                            samRecord(7) = Format(dTerm, "0")
                            samRecord(28) = samRecord(7)
                            dOriginalLoanTerm = CDbl(samRecord(7))
                        End If
                    Else
                        ' A supplied term for a quarterly-type frequency must be a whole number of
                        ' periods. For example, with 2 payments a year (6 months each), 60 months
                        ' passes and 62 is rejected.
                        If pfunIsFASBQuarterly(samRecord(20)) = True Then
                            If samRecord(7) Mod (12 / samRecord(20)) = 0 Then

                            Else
                                alFASBErrors.Add(sSpacer & " Term of " & samRecord(7) & " months does not tie to a payment cycle of " & samRecord(20) & " per year or represent an even number of years.")

                                Exit For
                            End If
                        End If
                    End If
                    ' Only 1, 2, 3, 4, 6, 12 and 26 payments a year are accepted; for example, "5"
                    ' or a negative entry rejects the row.
                    If samRecord(20) <> "12" Then
                        sOriginalAlphaData = samRecord(20)
                        samRecord(20) = pfunnegative(samRecord(20))
                        Try
                            iPayments_yr = samRecord(20)
                            Select Case iPayments_yr
                                Case 1, 2, 3, 4, 6, 12, 26
                                Case Else
                                    iPayments_yr = -1
                            End Select
                        Catch
                            iPayments_yr = -1
                        End Try
                        If bmNegative = True Or iPayments_yr <= 0 Then
                            alFASBErrors.Add(sSpacer & "Invalid Loan Payments per year: " & sOriginalAlphaData)

                            Exit For
                        End If
                    End If
                    dNewEIR = 0
                    'now do EIR calcs
                    If dTotalDeferredorAccretedFees = 0 Then
                        samRecord(16) = samRecord(1)
                    Else
                        dNewEIR = dNumLoanstoProcess
                        samRecord(16) = Format(dNewEIR, "#0.0000000000")
                    End If
                    ' Columns 67 and 68 carry the current note rate and EIR. Rate changes, payment
                    ' changes and paydowns overwrite them in file mode.
                    samRecord(67) = samRecord(1)
                    samRecord(68) = samRecord(16)

                    Dim bDoWeExitWhileLoop As Boolean = False
                    ' A non-positive principal, which reaches this point only for straight-line
                    ' rows, skips the monthly loop and takes the not-started branch at the end.
                    If dTotalamounttobeamortized <= 0 Then
                        bDoWeExitWhileLoop = True
                    End If

                    ' dBalloonTerm is the number of months the schedule runs: the balloon term for
                    ' balloons, falling back to the loan term when column 17 is 0. dAmortTerm
                    ' starts as the full term and later counts down payment periods.
                    dBalloonTerm = dTerm
                    dAmortTerm = dBalloonTerm
                    Dim dMonthsPassedsofar As Double = 0
                    dMonthlyBalloonMonthsRemaining = 0

                    If bFASBisBalloon = True Then
                        dBalloonTerm = CDbl(samRecord(17))
                        dMonthlyBalloonMonthsRemaining = dBalloonTerm
                        If dBalloonTerm = 0 Then
                            dBalloonTerm = CDbl(samRecord(7))
                        End If
                    End If
                    Dim dPeriodTerm As Double = dBalloonTerm
                    ' For frequencies other than monthly and biweekly, the terms are converted
                    ' from months to periods. For example, 60 months at 4 payments a year gives
                    ' 60/3 = 20 periods for the EIR solver.
                    If Not (Trim(samRecord(20)) = "12" Or Trim(samRecord(20)) = "26") Then
                        Try
                            dPeriodTerm = dBalloonTerm / (12 / CDbl(samRecord(20)))
                            dAmortTerm = dTerm / (12 / CDbl(samRecord(20)))
                        Catch
                            alFASBErrors.Add(sSpacer & "Invalid Term: " & samRecord(7))
                            Exit For
                        End Try
                    End If
                    ' Column M (samRecord(31)) is a month count that triggers the scheduled rate
                    ' adjustment at the end of each month. Converted to periods, a negative result
                    ' is rejected; for example, -3 months at 4 payments a year gives -1.
                    dColumnMAdjustment = CDbl(samRecord(31))
                    If Not (Trim(samRecord(20)) = "12" Or Trim(samRecord(20)) = "26") Then
                        Try
                            Dim dAdjustmentInPeriods As Double = dColumnMAdjustment / (12 / CDbl(samRecord(20)))
                            If Math.Abs(dAdjustmentInPeriods) <> dAdjustmentInPeriods Then
                                alFASBErrors.Add(sSpacer & "Column M Payment Adjustment " & samRecord(31) & " must agree with Payment Frequency.")
                                Exit For
                            End If
                        Catch
                            alFASBErrors.Add(sSpacer & "Invalid Column M Payment Adjustment " & samRecord(31))
                            Exit For
                        End Try
                    End If

                    ' A fully amortizing loan must pay off within its term. The solved maturity is
                    ' compared with the term at whole-number rounding (for example, 359.6 and 360
                    ' both show "360", while 358.4 fails). Quarterly period counts are scaled back
                    ' to months first. Biweekly loans skip the comparison, and 365-day loans skip
                    ' it and take the original term.
                    If bFASBisBalloon = False Then
                        'make sure the loan amortizes to zero over its term
                        Dim dMaturity As Double = modfunFASBCalculateRemainingTerm(samRecord(19), samRecord(1), samRecord(2), samRecord(20), samRecord(21))

                        Dim dTimesofar As Double = dPeriodTerm
                        If pfunIsFASBQuarterly(samRecord(20)) = True Then
                            dTimesofar = dTimesofar * dmFASBquarterlyMonthsInPeriod
                        End If
                        Dim bAvoidChecks365 As Boolean = pfunIsThis365Loan(samRecord(51))
                        If bAvoidChecks365 = False Then
                            If Format(dTimesofar, "#0") <> Format(dMaturity, "#0") AndAlso Trim(samRecord(20)) <> "26" Then
                                alFASBErrors.Add(sSpacer & "Principal will not amortize to zero with a Term of " & Format(dTimesofar, "#0") & " and Payment of " & samRecord(2) & ".")
                                Exit For
                            End If
                        Else
                            dMaturity = dOriginalLoanTerm
                        End If

                        ' For monthly and biweekly loans, the solved maturity becomes the number
                        ' of periods the amortization counts down.
                        If samRecord(20) = "12" Or samRecord(20) = "26" Then
                            dPeriodTerm = dMaturity
                        End If

                        dAmortTerm = dPeriodTerm
                    End If

                    Dim sPaidtoDateMMDDYYYY As String = samRecord(3)

                    ' The accrual start comes from the first payment date and column 44.
                    ' sPaidtoDateMMDDYYYY keeps the raw first payment date, which is compared with
                    ' the next payment month to detect payment months.
                    Dim sAccrualStartDate As String = modfunFASBCreateFirstPaidToDate(samRecord(3), samRecord(44))

                    smVALREREL10AccrualMonth = sAccrualStartDate

                    Dim sLastPaymentDate As String = sAccrualStartDate

                    ' Characters 3–4 of an MM/DD/YYYY string are the day. A first payment on day
                    ' 20 therefore moves the accrual start one modAddTime month step later, the
                    ' same step the monthly loop uses to advance.
                    Dim dDayinMonthsPassed As Double = CDbl(sPaidtoDateMMDDYYYY.Substring(3, 2))
                    'when the first payment is past the 15th this code bumps it to first of the next month.
                    If dDayinMonthsPassed > 15 Then
                        sAccrualStartDate = ChangeDateToMDY(modAddTime(modGetDate(sAccrualStartDate, True), 1, 1))
                    End If

                    Dim dCostsExpenses As Double = 0
                    Dim sEIRErrorMessage As String = ""
                    Dim dPrincipalCollected As Double = 0
                    Dim iQuarterlyMonthsPassedForAccrual As Integer = 0
                    Dim bEIRCalculatedOkay As Boolean = True

                    ' This single-pass loop lets an EIR failure leave just this block with Exit
                    ' For; bEIRCalculatedOkay then carries the failure out so the row is skipped.
                    For iQuarterlyMonthsPassedForAccrual = 1 To 1
                        If dNewEIR = 0 Then

                            Dim sPayment As String = samRecord(2)
                            Dim sAPR As String = samRecord(1)
                            Dim dPVamountiextedtobeaamormtized As Double = 0
                            Dim dFirstFeeamountchargedOrAccrued As Double = dNetChange
                            imError = 0
                            ' The present value is the principal, or the balloon amount for
                            ' balloons. Adding the signed net fee gives the carrying amount the
                            ' EIR must discount. For example, 100,000 with 2,000 of net income
                            ' gives 98,000, and with 1,500 of net cost gives 101,500. A result
                            ' below -9999 is the solver's failure signal.
                            If bFASBisBalloon = False Then
                                dPVamountiextedtobeaamormtized = dTotalamounttobeamortized
                            Else
                                dPVamountiextedtobeaamormtized = CDbl(samRecord(29))
                            End If

                            If dFirstFeeamountchargedOrAccrued = 0 Or dPVamountiextedtobeaamormtized = 0 Then
                                'with no fees  EIR = orig rate
                                dNewEIR = Convert.ToDouble(CDec(samRecord(1)))
                                imError = 0
                            Else
                                dCostsExpenses = dPVamountiextedtobeaamormtized + dFirstFeeamountchargedOrAccrued * dDeferredOrAccrued
                                dNewEIR = modfunFASBCalculateMonthlyEIR(dCostsExpenses, dPeriodTerm, CDbl(sPayment), samRecord(20))
                                'imError will tell us if there is an error
                                If dNewEIR < -9999 Then
                                    imError = 1
                                    sEIRErrorMessage = "EIR calculation produced an error or a value less than zero."
                                End If

                            End If

                            If imError <> 0 Then
                                imError = 0
                                alFASBErrors.Add(sSpacer & "Can not calculate EIR using Amount:" & Format(dPVamountiextedtobeaamormtized, "#,##0.00") _
                                    & "  Payment:" & sPayment & "  Rate:" & sAPR _
                                    & "  Term:" & Format(dPeriodTerm, "#,##0.00"))
                                If sEIRErrorMessage <> "" Then
                                    alFASBErrors.Add("     Error message: " & sEIRErrorMessage)
                                End If
                                bEIRCalculatedOkay = False
                                Exit For
                            End If
                            ' The solved EIR is stored with five decimals, and this stored value,
                            ' not the full-precision one, becomes the EIR rate used in the monthly
                            ' loop.
                            samRecord(16) = Format(dNewEIR, "#0.00000")

                            samRecord(68) = samRecord(16)
                        End If
                    Next

                    If bEIRCalculatedOkay = False Then
                        Exit For
                    End If

                    ' If the first accrual month falls after the calc-thru month, no months are
                    ' walked, unless a paydown date in column 36 falls on or before the calc-thru
                    ' month; accrual then starts at the paydown date so the payoff is still
                    ' recorded.
                    If modDateYYMM(sAccrualStartDate) > modDateYYMM(sFASBCalcThruDate) Then
                        bDoWeExitWhileLoop = True
                        If Trim(samRecord(36)) <> "" Then
                            Dim dBufferDate As String = Trim(samRecord(36))
                            If modDateYYMM(dBufferDate) <= modDateYYMM(sFASBCalcThruDate) Then
                                bDoWeExitWhileLoop = False
                                sAccrualStartDate = dBufferDate
                            End If
                        End If
                    End If
                    'here we will not skip but immediately paydown

                    If bisThisAFile = False AndAlso Trim(samRecord(36)) <> "" Then
                        Dim dBufferDate As String = Trim(samRecord(36))
                        If modDateYYMM(dBufferDate) <= modDateYYMM(sAccrualStartDate) Then
                            bDoWeExitWhileLoop = False
                            sAccrualStartDate = dBufferDate
                        End If
                    End If
                    ' For one specific custom code in file mode, the row is forced to
                    ' straight-line, monthly terms, and a zero principal is replaced with a
                    ' nominal amount.
                    If smVALREREL310CustomCode = "xxxxxGALBELIOBANK20230322" And bisThisAFile = True Then
                        samRecord(53) = "SL"
                        samRecord(20) = "12"
                        samRecord(44) = samRecord(20)

                        Try
                            If samRecord(19) = 0 Then
                                samRecord(19) = "999.99"
                                samRecord(27) = samRecord(27)
                            End If
                        Catch ex As Exception

                        End Try

                    End If
                    ' The term is rechecked here because a grace-free loan may have had its term
                    ' recalculated above.
                    If dOriginalLoanTerm <= 0 Then
                        alFASBErrors.Add(sSpacer & " Term must be greater than 0")
                        Exit For
                    End If

                    ' Column 23 keeps the starting principal, because column 19 is overwritten
                    ' with the running balance every month.
                    samRecord(23) = samRecord(19)

                    Dim sGroupNameBuffer As String
                    If bDoWeExitWhileLoop = False Then
                        Dim dPaymentsRemaining As Double = dBalloonTerm
                        ' The next payment month starts as the first of the accrual month and
                        ' moves one month further, unless the first payment day was past the 15th
                        ' (the accrual start was already moved). dDayinMonthsPassed is then fixed
                        ' at 30 for 30/360 accrual.
                        Dim sNextPaymentDate As String = sAccrualStartDate.Substring(0, 2) & "/01/" & sAccrualStartDate.Substring(6, 4)
                        Dim dPaymentToApply As Double = dPayment
                        If Not (dDayinMonthsPassed > 15) Then
                            sNextPaymentDate = ChangeDateToMDY(modAddTime(modGetDate(sNextPaymentDate, True), 1, 1))
                        End If
                        dDayinMonthsPassed = 30
                        Dim dPrincipaltouse As Double = dTotalamounttobeamortized
                        ' The carrying value starts at principal plus the signed net fee. Both
                        ' rates are converted from percent text to fractions; for example,
                        ' "6.50000" becomes 0.065.
                        Dim dPVofLoan As Double = dPrincipaltouse + dTotalDeferredorAccretedFees * dDeferredOrAccrued
                        Dim dRate As Double = CDbl(samRecord(1)) / 100
                        Dim dEIRRate As Double = CDbl(samRecord(16)) / 100
                        Dim bIsBiWeekly As Boolean = False
                        If samRecord(20) = "26" Then
                            bIsBiWeekly = True
                        End If

                        ' Biweekly loans (26 a year) are handed to the separate biweekly routine;
                        ' all other frequencies are walked month by month here.
                        If bIsBiWeekly = False Then
                            Dim dCurrentPeriodInterest As Double = 0
                            Dim dEIRInterest As Double = 0
                            Dim dDaysInYear As Double = 360
                            Dim dTotalPaidThisPeriod As Double = 0
                            Dim dMonthlyFeeAmortization As Double = 0
                            Dim dCumulativeFeeAmortization As Double = 0
                            Dim dMonthInterest As Double = 0
                            Dim dMonthEIRInterest As Double = 0
                            dLoopForGraph = 0
                            dFASBloansQuarterlyInterimInterest = 0
                            dMonthsPassedForQuarterly = 0
                            Dim bIsThis365Loan As Boolean = pfunIsThis365Loan(samRecord(51))

                            'LOOP THRU EACH MONTH to collect interest and principal up to the calc thru date
                            While modDateYYMM(sAccrualStartDate) <= modDateYYMM(sCalcThruDate)
                                smVALREREL10AccrualMonth = sAccrualStartDate
                                Dim dPrincipalPaidThisMonth As Double = 0
                                Dim dInterestPaidThisMonth As Double = 0
                                dPrincipalCollected = 0
                                dMonthsPassedsofar = dMonthsPassedsofar + 1
                                dLoopForGraph = dLoopForGraph + 1
                                dTotalPaidThisPeriod = 0
                                dMonthlyFeeAmortization = 0
                                dMonthInterest = 0
                                dMonthEIRInterest = 0
                                ' The paydown, fee-paydown and note columns are cleared every
                                ' month, so only a month with an actual paydown shows values in
                                ' them.
                                samRecord(37) = "0.00"
                                samRecord(38) = "0.00"
                                samRecord(39) = ""
                                samRecord(64) = ""
                                Dim bAreAtPaydownDate As Boolean = False
                                Dim bAreAftePaydownDate As Boolean = False
                                ' A paydown date at or before this month triggers the payoff. When
                                ' the paydown month is also the calc-thru month,
                                ' bAreAftePaydownDate keeps the end-of-schedule block from zeroing
                                ' that month's figures.
                                Dim sBufferDate As String = Trim(samRecord(36))
                                If sBufferDate <> "" Then
                                    If modDateYYMM(sBufferDate) <= modDateYYMM(sAccrualStartDate) Then
                                        bAreAtPaydownDate = True
                                        If modDateYYMM(sBufferDate) = modDateYYMM(sCalcThruDate) Then
                                            bAreAftePaydownDate = True
                                        End If
                                    End If
                                End If

                                'handles paydowns and final payoff.
                                If bAreAtPaydownDate = True Then
                                    dTotalPaidThisPeriod = dPrincipaltouse
                                    dPrincipaltouse = 0
                                    dPVofLoan = 0
                                    dPaymentsRemaining = 0
                                    dMonthInterest = 0
                                    dMonthEIRInterest = 0
                                    dInterestPaidThisMonth = 0
                                    dPrincipalPaidThisMonth = dTotalPaidThisPeriod
                                    sNextPaymentDate = samRecord(36)
                                    If InStr(samRecord(30), "*") = 0 Then
                                        samRecord(30) = samRecord(30) & "*"
                                    End If
                                    dVALREREL310CurrentBalance = 0
                                    dVALREREL310CurrentBalanceDate = ""

                                Else
                                    Dim bIsPaymentMonth As Boolean
                                    Dim sPackSave As String

                                    ' dDayinMonthsPassed is 30 from before the loop onward, so
                                    ' this test passes and interest accrues every month that is
                                    ' not a payoff.
                                    If dDayinMonthsPassed > 0 AndAlso Not (dPaymentsRemaining > dTerm And dDayinMonthsPassed <> 30) Then
                                        dDaysInYear = 360
                                        dDayinMonthsPassed = 30

                                        If Trim(samRecord(53)) = "" Then
                                            ' 30/360 interest on both balances, rounded to cents.
                                            ' For example, 100,000 at 0.06 gives 100,000 × 0.06 ×
                                            ' 30/360 = 500.00, and a carrying value of 98,000 at
                                            ' 0.0645 gives 526.75. 365-day loans use
                                            ' pfunCalculate365Interest instead.
                                            If bIsThis365Loan = True Then
                                                dCurrentPeriodInterest = pfunCalculate365Interest(samRecord(51), sAccrualStartDate, dPrincipaltouse, dRate)
                                                dEIRInterest = pfunCalculate365Interest(samRecord(51), sAccrualStartDate, dPVofLoan, dEIRRate)
                                            Else
                                                'changed everything to 30/360
                                                dCurrentPeriodInterest = CDbl(Format(dPrincipaltouse * dRate * dDayinMonthsPassed / dDaysInYear, "#,##0.00"))
                                                dEIRInterest = CDbl(Format(dPVofLoan * dEIRRate * dDayinMonthsPassed / dDaysInYear, "#,##0.00"))
                                                smLoanNumeratorDenominator = "30360"
                                            End If

                                        Else
                                            ' Rows with a calculation code in column 53 accrue no
                                            ' interest here; their fee amortization comes from the
                                            ' one-record calculator below.
                                            dCurrentPeriodInterest = 0
                                            dEIRInterest = 0
                                        End If

                                        dMonthInterest = dMonthInterest + dCurrentPeriodInterest
                                        dMonthEIRInterest = dMonthEIRInterest + dEIRInterest
                                        ' For an interest-only loan, the amount applied is set to
                                        ' the interest, so nothing is left for principal.
                                        ' Otherwise the interest comes out of the payment; for
                                        ' example, 600.00 less 500.00 leaves 100.00 of principal.
                                        ' dPaymentToApply is reset only in payment months, so with
                                        ' quarterly payments three months of interest come out of
                                        ' one payment: 1,800 − 3 × 500 leaves 300.
                                        If bDoWeHaveToCalculateAPayment = True Then
                                            dPaymentToApply = dCurrentPeriodInterest
                                        End If
                                        dPaymentToApply = dPaymentToApply - dCurrentPeriodInterest
                                        dTotalPaidThisPeriod = dTotalPaidThisPeriod + dCurrentPeriodInterest
                                        dInterestPaidThisMonth = dInterestPaidThisMonth + dCurrentPeriodInterest

                                        If samRecord(53) = "" Then
                                            ' The monthly fee amortization is the gap between EIR
                                            ' interest and note interest; with the figures above
                                            ' it is 526.75 − 500.00 = 26.75.
                                            dMonthlyFeeAmortization = CDbl(Format(dMonthEIRInterest - dMonthInterest, "#,##0.00"))
                                        ElseIf UCase(samRecord(53)) = "SL" Then
                                            'straight line - let the calculator produce the amount for this month
                                            sPackSave = modPack()
                                            samRecord(3) = sLastPaymentDate
                                            samRecord(4) = samRecord(8)
                                            samRecord(5) = "0.00"
                                            samRecord(6) = "1"
                                            samRecord(7) = samRecord(7)
                                            samRecord(8) = ""
                                            samRecord(12) = "12/31/2199"
                                            samRecord(18) = ""
                                            samRecord(19) = "0.00"
                                            samRecord(20) = "0"
                                            samRecord(21) = ""
                                            ReDim amCF(14)
                                            amCF(1) = sAccrualStartDate
                                            amCF(2) = sAccrualStartDate
                                            Try
                                                ModForm.qsubCalcOneRecord(1)
                                                ModForm.qsubUpdateSamRecord()
                                                dMonthlyFeeAmortization = CDbl(samRecord(24))
                                            Catch ex As Exception
                                            End Try
                                            modUnpack(sPackSave)
                                        End If
                                        ' The amount is taken as positive and capped at the fee
                                        ' balance still unamortized; for example, 26.75 against a
                                        ' remaining 10.00 recognizes only 10.00.
                                        If dMonthlyFeeAmortization < 0 Then
                                            dMonthlyFeeAmortization = dMonthlyFeeAmortization * -1
                                        End If
                                        If dMonthlyFeeAmortization > dTotalDeferredorAccretedFees Then
                                            dMonthlyFeeAmortization = dTotalDeferredorAccretedFees
                                        End If
                                        dCumulativeFeeAmortization = dCumulativeFeeAmortization + dMonthlyFeeAmortization
                                        dTotalDeferredorAccretedFees = dTotalDeferredorAccretedFees - dMonthlyFeeAmortization
                                    End If

                                    ' A balloon counts its remaining months down every month,
                                    ' payment month or not.
                                    If bFASBisBalloon = True Then
                                        dPaymentsRemaining = dPaymentsRemaining - 1
                                        If dMonthlyBalloonMonthsRemaining > 0 Then
                                            dMonthlyBalloonMonthsRemaining = dMonthlyBalloonMonthsRemaining - 1
                                        End If
                                    End If

                                    bIsPaymentMonth = False
                                    Dim sFrequency As String = samRecord(20)
                                    ' A monthly loan with additional principal pays every
                                    ' 12/column-44 months; for example, 4 gives every 3rd month.
                                    ' Other monthly loans pay when the next payment month matches
                                    ' the paid-to month. Other frequencies pay when the month
                                    ' count is a multiple of 12/frequency, so quarterly pays in
                                    ' months 3, 6, 9 and so on.
                                    Select Case sFrequency
                                        Case "12"
                                            If CDbl(samRecord(52)) > 0 Then
                                                If dMonthsPassedsofar Mod (12 / CDbl(samRecord(44))) = 0 Then
                                                    bIsPaymentMonth = True
                                                End If
                                            ElseIf modDateYYMM(sNextPaymentDate) = modDateYYMM(sPaidtoDateMMDDYYYY) Then
                                                bIsPaymentMonth = True
                                            End If
                                        Case Else
                                            If dMonthsPassedsofar Mod (12 / CDbl(samRecord(20))) = 0 Then
                                                bIsPaymentMonth = True
                                            End If
                                    End Select

                                    If bIsPaymentMonth = True Then
                                        ' we hit the payment date

                                        Dim dAdditionalPrincipal As Double = CDbl(samRecord(52))
                                        ' An additional-principal value below 1 is a fraction of
                                        ' the current balance, so 0.02 on 50,000 applies 1,000.00;
                                        ' a value of 1 or more is a fixed amount. Either replaces
                                        ' the principal part of the payment.
                                        If dAdditionalPrincipal > 0 Then
                                            If dAdditionalPrincipal < 1 Then
                                                dAdditionalPrincipal = CDbl(Format(dPrincipaltouse * dAdditionalPrincipal, "#,##0.00"))
                                            End If
                                            dPaymentToApply = dAdditionalPrincipal
                                        End If
                                        ' The payment never takes the balance below zero: an
                                        ' oversized payment is cut to the balance and ends the
                                        ' schedule.
                                        If dPaymentToApply > dPrincipaltouse Then
                                            dPaymentToApply = dPrincipaltouse
                                            dPaymentsRemaining = 0
                                        End If
                                        dTotalPaidThisPeriod = dTotalPaidThisPeriod + dPaymentToApply
                                        dPrincipaltouse = dPrincipaltouse - CDbl(Format(dPaymentToApply, "#,##0.00"))
                                        dPrincipalCollected = dPrincipalCollected + dPaymentToApply
                                        dPrincipalPaidThisMonth = dPrincipalPaidThisMonth + dPaymentToApply
                                        dFASBloansQuarterlyInterimInterest = 0
                                        dMonthsPassedForQuarterly = 0
                                        dPrincipaltouse = CDbl(Format(dPrincipaltouse, "#,##0.00"))
                                        ' Once the balance reaches zero, all fee balance still
                                        ' unamortized is recognized in this month.
                                        If dPrincipaltouse = 0 Then
                                            dPaymentsRemaining = 0
                                            dMonthlyFeeAmortization = dMonthlyFeeAmortization + dTotalDeferredorAccretedFees
                                            dCumulativeFeeAmortization = dCumulativeFeeAmortization + dTotalDeferredorAccretedFees
                                            dTotalDeferredorAccretedFees = 0

                                        ElseIf bmVALREREL310IsActive = True AndAlso dVALREREL310CurrentBalance > 0 Then
                                            If dVALREREL310CurrentBalanceDate <> "" AndAlso modDateYYMM(dVALREREL310CurrentBalanceDate) = modDateYYMM(sAccrualStartDate) Then
                                                'time to write a paydown ln
                                                psubVALREREL310CreatePaydownRow(dPrincipaltouse, dVALREREL310CurrentBalance, UCase(samRecord(30)), dVALREREL310CurrentBalanceDate)
                                            End If
                                            ' A spreadsheet payment in this month that differs
                                            ' from the current payment is recorded under the key
                                            ' ID.YYMM and as a change line; the CHANGES header is
                                            ' added before the first such line. The lookup further
                                            ' down finds the key in this same month and applies
                                            ' it.
                                            If dVALREREL310CurrentPaymentDate <> "" AndAlso modDateYYMM(dVALREREL310CurrentPaymentDate) = modDateYYMM(sAccrualStartDate) Then
                                                Dim dPayinXE As Double = dVALREREL310CurrentPayment
                                                If Format(dPayment, "#,##0.00") <> Format(dPayinXE, "#,##0.00") Then
                                                    alFASBPaymentChangeNumbers.Add(UCase(samRecord(30)) & smdot & modDateYYMM(dVALREREL310CurrentPaymentDate))
                                                    alFASBPaymentChangeAmounts.Add(Format(dPayinXE, "#,##0.00"))
                                                    Dim sCHANGELINE As String = UCase(samRecord(30)) & cmChar
                                                    sCHANGELINE = sCHANGELINE & dVALREREL310CurrentBalanceDate & cmChar
                                                    sCHANGELINE = sCHANGELINE & cmChar & cmChar & cmChar & cmChar & cmChar & cmChar & cmChar & cmChar
                                                    sCHANGELINE = sCHANGELINE & Format(dPayinXE, "#,##0.00")
                                                    If al310MasterFilePriorMonthCHANGES.Count = 0 Then
                                                        al310MasterFilePriorMonthCHANGES.Add("CHANGES")
                                                    End If
                                                    al310MasterFilePriorMonthCHANGES.Add(sCHANGELINE)

                                                End If
                                            End If
                                        End If

                                        ' After a payment, the carrying value is recomputed, the
                                        ' full payment is restored for the next period, and the
                                        ' paid-to date moves forward one period. The amortization
                                        ' term counts down only in payment months.
                                        dPVofLoan = CDbl(Format(dPrincipaltouse + dTotalDeferredorAccretedFees * dDeferredOrAccrued, "#,##0.00"))
                                        dPaymentToApply = CDbl(Format(dPayment, "#,##0.00"))
                                        sPaidtoDateMMDDYYYY = modfunFASBBumpPaidToDate(sPaidtoDateMMDDYYYY, samRecord(20))

                                        If dPaymentsRemaining > 0 Then
                                            If bFASBisBalloon = False Then
                                                dPaymentsRemaining = dPaymentsRemaining - 1
                                            End If
                                            dAmortTerm = dAmortTerm - 1
                                        End If
                                        'End of payment due this time interval!!
                                    Else
                                        ' In non-payment months the interest is accumulated and
                                        ' the month count within the period advances; both reset
                                        ' in the next payment month.
                                        If bDoWeHaveToCalculateAPayment = False Then
                                            dFASBloansQuarterlyInterimInterest = dFASBloansQuarterlyInterimInterest + dCurrentPeriodInterest
                                        End If
                                        dMonthsPassedForQuarterly = dMonthsPassedForQuarterly + 1
                                        If bmVALREREL310IsActive = True AndAlso dVALREREL310CurrentBalance > 0 Then
                                            If dVALREREL310CurrentBalanceDate <> "" AndAlso modDateYYMM(dVALREREL310CurrentBalanceDate) = modDateYYMM(sAccrualStartDate) Then
                                                'time to write a paydown ln
                                                psubVALREREL310CreatePaydownRow(dPrincipaltouse, dVALREREL310CurrentBalance, UCase(samRecord(30)), dVALREREL310CurrentBalanceDate)
                                            End If
                                            If dVALREREL310CurrentPaymentDate <> "" AndAlso modDateYYMM(dVALREREL310CurrentPaymentDate) = modDateYYMM(sAccrualStartDate) Then
                                                Dim dPayinXE As Double = dVALREREL310CurrentPayment
                                                If Format(dPayment, "#,##0.00") <> Format(dPayinXE, "#,##0.00") Then
                                                    alFASBPaymentChangeNumbers.Add(UCase(samRecord(30)) & smdot & modDateYYMM(dVALREREL310CurrentPaymentDate))
                                                    alFASBPaymentChangeAmounts.Add(Format(dPayinXE, "#,##0.00"))

                                                    Dim sCHANGELINE As String = UCase(samRecord(30)) & cmChar
                                                    sCHANGELINE = sCHANGELINE & dVALREREL310CurrentBalanceDate & cmChar
                                                    sCHANGELINE = sCHANGELINE & cmChar & cmChar & cmChar & cmChar & cmChar & cmChar & cmChar & cmChar
                                                    sCHANGELINE = sCHANGELINE & Format(dPayinXE, "#,##0.00")
                                                    If al310MasterFilePriorMonthCHANGES.Count = 0 Then
                                                        al310MasterFilePriorMonthCHANGES.Add("CHANGES")
                                                    End If
                                                    al310MasterFilePriorMonthCHANGES.Add(sCHANGELINE)

                                                End If
                                            End If
                                        End If

                                        If dPrincipaltouse = 0 Then
                                            dPaymentsRemaining = 0
                                            dMonthlyFeeAmortization = dMonthlyFeeAmortization + dTotalDeferredorAccretedFees
                                            dCumulativeFeeAmortization = dCumulativeFeeAmortization + dTotalDeferredorAccretedFees
                                            dTotalDeferredorAccretedFees = 0
                                        End If
                                        dPVofLoan = CDbl(Format(dPrincipaltouse + dTotalDeferredorAccretedFees * dDeferredOrAccrued, "#,##0.00"))
                                        ' Non-balloon loans also count months down in non-payment
                                        ' months, so dPaymentsRemaining tracks months while
                                        ' dAmortTerm tracks payment periods.
                                        If dPaymentsRemaining > 0 AndAlso bFASBisBalloon = False Then
                                            dPaymentsRemaining = dPaymentsRemaining - 1
                                        End If
                                    End If

                                    'APPLY PAYDOWNS, RATE CHANGES AND PAYMENT CHANGES HERE
                                    Try
                                        ' Paydowns are looked up by ID.YYMM, using the part of the
                                        ' ID before smdiamond when one is present. Rows with a
                                        ' column-53 code take no paydowns.
                                        If dPrincipaltouse > 0 AndAlso bAllowFASBLoanPaydown = True Then
                                            Dim iFoundIndex As Integer = -1
                                            Dim sLookupKey As String = ""
                                            If alFASBLoanPaydownNumbers.Count > 0 Then
                                                iFoundIndex = -1
                                                sLookupKey = samRecord(30) & smdot & modDateYYMM(sAccrualStartDate)
                                                If InStr(sLookupKey, smdiamond) > 0 Then
                                                    sLookupKey = Trim(Split(sLookupKey, smdiamond, -1, CompareMethod.Text)(0)) & smdot & modDateYYMM(sAccrualStartDate)
                                                End If
                                                iFoundIndex = alFASBLoanPaydownNumbers.IndexOf(sLookupKey)
                                                If Trim(samRecord(53)) <> "" Then
                                                    iFoundIndex = -1
                                                End If
                                                If iFoundIndex >= 0 Then
                                                    Dim dPaydownAmount As Double = CDbl(alFASBLoanPaydownAmounts(iFoundIndex))
                                                    If dPaydownAmount > 0 Then
                                                        ' The paydown is capped at the balance, and it
                                                        ' releases fees in proportion. For example, 20,000
                                                        ' off 80,000 with 1,600 of unamortized fees releases
                                                        ' 400.00. Paying the whole balance releases all
                                                        ' remaining fees and ends the schedule.
                                                        If dPaydownAmount > dPrincipaltouse Then
                                                            dPaydownAmount = dPrincipaltouse
                                                        End If
                                                        Dim dFeePaydown As Double = 0
                                                        If dTotalDeferredorAccretedFees >= 0 Then
                                                            dFeePaydown = CDbl(Format(dPaydownAmount / dPrincipaltouse * dTotalDeferredorAccretedFees, "#,#00.00"))
                                                            If dFeePaydown > dTotalDeferredorAccretedFees Then
                                                                dFeePaydown = dTotalDeferredorAccretedFees
                                                            End If
                                                            dPrincipaltouse = dPrincipaltouse - dPaydownAmount
                                                            If dPrincipaltouse = 0 Then
                                                                dFeePaydown = dTotalDeferredorAccretedFees
                                                                dPaymentsRemaining = 0
                                                            End If
                                                            dTotalPaidThisPeriod = dTotalPaidThisPeriod + dPaydownAmount
                                                            dMonthlyFeeAmortization = dMonthlyFeeAmortization + dFeePaydown
                                                            dCumulativeFeeAmortization = dCumulativeFeeAmortization + dFeePaydown
                                                            dTotalDeferredorAccretedFees = dTotalDeferredorAccretedFees - dFeePaydown
                                                            dPrincipalCollected = dPrincipalCollected + dPaydownAmount
                                                            dPrincipalPaidThisMonth = dPrincipalPaidThisMonth + dPaydownAmount
                                                            If dPrincipaltouse > 0 Then
                                                                dPVofLoan = CDbl(Format(dPrincipaltouse + dTotalDeferredorAccretedFees * dDeferredOrAccrued, "#,##0.00"))
                                                            Else
                                                                dPVofLoan = 0
                                                            End If
                                                            samRecord(37) = Format(dPaydownAmount, "#,##0.00")
                                                            samRecord(38) = Format(dFeePaydown, "#,##0.00")
                                                            ' If a balance and payments remain and no P value
                                                            ' was supplied, the EIR is re-solved for the reduced
                                                            ' balance. A changed EIR is appended to the
                                                            ' fee-paydown column after a "\" and, in file mode,
                                                            ' stored in column 68.
                                                            If dPrincipaltouse > 0 AndAlso dPaymentsRemaining > 0 Then
                                                                Dim dPriorEIR As Double = dEIRRate
                                                                If bwasthereanumberinP = False Then
                                                                    psubAdjustEIRduetoPaydown(bisThisAFile, sSpacer, dPrincipaltouse, dPVofLoan, dAmortTerm, dPaymentsRemaining, dPayment, bDoWeHaveToCalculateAPayment, dRate, dEIRRate)
                                                                    dEIRRate = dNewAdjustedEIR / 100
                                                                    If dPriorEIR <> dEIRRate Then
                                                                        samRecord(38) = samRecord(38) & "\" & Format(dNewAdjustedEIR, "#0.00000")
                                                                        If bisThisAFile = True Then
                                                                            samRecord(68) = Format(dNewAdjustedEIR, "#.00000")
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If

                                            ' In history mode, a spreadsheet rate dated this month
                                            ' that differs from the current rate is added to the
                                            ' rate-change list and the CHANGES lines. It is then
                                            ' applied by the lookup just below in the same month.
                                            If dPrincipaltouse > 0 AndAlso dTotalDeferredorAccretedFees >= 0 Then
                                                If bmVALREREL310IsActive = True AndAlso samRecord(53) = "" AndAlso Trim(dVALREREL310CurrentRateDate) <> "" AndAlso modDateYYMM(dVALREREL310CurrentRateDate) = modDateYYMM(sAccrualStartDate) Then
                                                    Dim dNewRate As Double = dVALREREL310CurrentRate
                                                    If Format(dRate, "#0.00000") <> Format(dNewRate / 100, "#0.00000") Then
                                                        alFASBLoanRateChangeNumbers.Add(UCase(samRecord(30)) & smdot & modDateYYMM(dVALREREL310CurrentRateDate))
                                                        alFASBLoanRateChangeRates.Add(Format(dNewRate, "#0.00000"))
                                                        Dim sRateChangeLine As String = UCase(samRecord(30)) & cmChar
                                                        sRateChangeLine = sRateChangeLine & dVALREREL310CurrentBalanceDate & cmChar
                                                        sRateChangeLine = sRateChangeLine & cmChar & cmChar & cmChar & cmChar
                                                        sRateChangeLine = sRateChangeLine & Format(Format(dNewRate, "#0.00000"), "")
                                                        If al310MasterFilePriorMonthCHANGES.Count = 0 Then
                                                            al310MasterFilePriorMonthCHANGES.Add("CHANGES")
                                                        End If
                                                        al310MasterFilePriorMonthCHANGES.Add(sRateChangeLine)
                                                    End If
                                                End If

                                                ' Rate changes are matched on ID.YYMM as given, then
                                                ' upper-cased. A change is applied only when the
                                                ' rate differs and payments remain.
                                                ' psubAdjustRateDueToRateChange returns the new
                                                ' payment, rate and EIR through module-level values.
                                                ' On error the prior payment, rate and EIR are
                                                ' restored. An interest-only loan has column 2
                                                ' zeroed first so that the payment is recalculated.
                                                If alFASBLoanRateChangeNumbers.Count > 0 Then
                                                    iFoundIndex = -1
                                                    sLookupKey = samRecord(30) & smdot & modDateYYMM(sAccrualStartDate)
                                                    If InStr(sLookupKey, smdiamond) > 0 Then
                                                        sLookupKey = Trim(Split(sLookupKey, smdiamond, -1, CompareMethod.Text)(0)) & smdot & modDateYYMM(sAccrualStartDate)
                                                    End If
                                                    iFoundIndex = alFASBLoanRateChangeNumbers.IndexOf(sLookupKey)
                                                    If iFoundIndex < 0 Then
                                                        iFoundIndex = alFASBLoanRateChangeNumbers.IndexOf(UCase(sLookupKey))
                                                    End If
                                                    If Trim(samRecord(53)) <> "" Then
                                                        iFoundIndex = -1
                                                    End If
                                                    If iFoundIndex >= 0 Then
                                                        Dim dChangedRate As Double = CDbl(alFASBLoanRateChangeRates(iFoundIndex))
                                                        dChangedRate = dChangedRate / 100
                                                        If Format(dRate, "#0.00000") <> Format(dChangedRate, "#0.00000") AndAlso dPaymentsRemaining > 0 Then
                                                            Dim dSavedEIR As Double = dEIRRate
                                                            Dim dSavedRate As Double = dRate
                                                            Dim dSavedPayment As Double = dPayment
                                                            If bwasthereanumberinP = False Then
                                                                dRate = dChangedRate
                                                                If bDoWeHaveToCalculateAPayment = True Then
                                                                    samRecord(2) = "0.00"
                                                                End If
                                                                bRateChangeErrorOccurred = False
                                                                psubAdjustRateDueToRateChange(bisThisAFile, sSpacer, dPrincipaltouse, dPVofLoan, dAmortTerm, dPaymentsRemaining, dPayment, bDoWeHaveToCalculateAPayment, dRate, dEIRRate)
                                                                If bRateChangeErrorOccurred = True Then
                                                                    dPayment = dSavedPayment
                                                                    dPaymentToApply = dPayment
                                                                    dRate = dSavedRate
                                                                    dEIRRate = dSavedEIR
                                                                Else
                                                                    dPayment = CDbl(Format(dNewAdjustedPandI, "#,##0.00"))
                                                                    dPaymentToApply = dPayment
                                                                    dRate = dNewAdjustedInterestRate / 100
                                                                    dEIRRate = dNewAdjustedEIR / 100
                                                                    If bisThisAFile = True Then
                                                                        samRecord(67) = Format(dNewAdjustedInterestRate, "#.00000")
                                                                        samRecord(68) = Format(dNewAdjustedEIR, "#.00000")
                                                                    End If
                                                                End If
                                                                bRateChangeErrorOccurred = False
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                                ' A payment change sets the new payment and
                                                ' re-solves through the same routine, with
                                                ' bChevronPaymentIsActive set only for the duration
                                                ' of the call. On success the note rate is kept and
                                                ' only the payment and EIR change; on error the old
                                                ' values return, and in file mode the reason is
                                                ' added to the errors.
                                                If bmVALREREL310IsActive = True AndAlso alFASBPaymentChangeNumbers.Count > 0 Then
                                                    iFoundIndex = -1
                                                    sLookupKey = samRecord(30) & smdot & modDateYYMM(sAccrualStartDate)
                                                    If InStr(sLookupKey, smdiamond) > 0 Then
                                                        sLookupKey = Trim(Split(sLookupKey, smdiamond, -1, CompareMethod.Text)(0)) & smdot & modDateYYMM(sAccrualStartDate)
                                                    End If
                                                    iFoundIndex = alFASBPaymentChangeNumbers.IndexOf(sLookupKey)
                                                    If iFoundIndex < 0 Then
                                                        iFoundIndex = alFASBPaymentChangeNumbers.IndexOf(UCase(sLookupKey))
                                                    End If
                                                    If iFoundIndex >= 0 Then
                                                        Dim dNewPayment As Double = CDbl(alFASBPaymentChangeAmounts(iFoundIndex))
                                                        Dim dSavedEIRForPayment As Double = dEIRRate
                                                        Dim dSavedRateForPayment As Double = dRate
                                                        Dim dSavedPaymentForPayment As Double = dPayment
                                                        dPayment = dNewPayment
                                                        dPaymentToApply = dPayment
                                                        bChevronPaymentIsActive = True
                                                        bRateChangeErrorOccurred = False
                                                        psubAdjustRateDueToRateChange(bisThisAFile, sSpacer, dPrincipaltouse, dPVofLoan, dAmortTerm, dPaymentsRemaining, dPayment, bDoWeHaveToCalculateAPayment, dRate, dEIRRate)
                                                        bChevronPaymentIsActive = False
                                                        If bRateChangeErrorOccurred = True Then
                                                            dPayment = dSavedPaymentForPayment
                                                            dPaymentToApply = dPayment
                                                            dRate = dSavedRateForPayment
                                                            dEIRRate = dSavedEIRForPayment
                                                            If bisThisAFile = True Then
                                                                alFASBErrors.Add("(above errors trying to change P&I from: " & Format(dSavedPaymentForPayment, "#,##0.00") & " to " & Format(dNewPayment, "#,##0.00") & ",")
                                                                alFASBErrors.Add("quite often because new payment is insufficent to cover interest.)")
                                                            End If
                                                        Else
                                                            dPayment = CDbl(Format(dNewAdjustedPandI, "#,##0.00"))
                                                            dPaymentToApply = dPayment
                                                            dRate = dSavedRateForPayment
                                                            dEIRRate = dNewAdjustedEIR / 100
                                                            If bisThisAFile = True Then
                                                                samRecord(68) = Format(dNewAdjustedEIR, "#.00000")
                                                            End If
                                                        End If
                                                        bRateChangeErrorOccurred = False
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try

                                    ' A payment month closes the period, so the interim interest
                                    ' and the month count within the period start over.
                                    If bIsPaymentMonth = True Then
                                        dFASBloansQuarterlyInterimInterest = 0
                                        dMonthsPassedForQuarterly = 0
                                    End If
                                End If

                                ' Column 22 becomes the month label, then "\" note interest, "\"
                                ' EIR interest and "\" the day-count code, for example
                                ' "…\500.00\526.75\30360". The code is cleared afterwards so it
                                ' appears only in months that were accrued on 30/360.
                                samRecord(22) = modfunGetAlphaMonthTickYear(sAccrualStartDate)
                                samRecord(22) = samRecord(22) & "\" & Format(dMonthInterest, "#,##0.00")
                                samRecord(22) = samRecord(22) & "\" & Format(dMonthEIRInterest, "#,##0.00")
                                samRecord(22) = samRecord(22) & "\" & smLoanNumeratorDenominator
                                smLoanNumeratorDenominator = ""
                                Dim dInterimPaydown As Double = 0
                                ' When the schedule ends, any positive fee balance is recognized
                                ' and any balloon remainder is paid off this month. If the
                                ' following month still falls within the calc-thru date, which is
                                ' not the open-ended value, the record is zeroed and shows the
                                ' calc-thru month with no activity; a paydown in the calc-thru
                                ' month is exempt.
                                If dPaymentsRemaining = 0 Then
                                    If dTotalDeferredorAccretedFees > 0 Then
                                        dMonthlyFeeAmortization = dMonthlyFeeAmortization + dTotalDeferredorAccretedFees
                                        dCumulativeFeeAmortization = dCumulativeFeeAmortization + dTotalDeferredorAccretedFees
                                        dTotalDeferredorAccretedFees = 0
                                    End If
                                    If bFASBisBalloon = True Then
                                        dTotalPaidThisPeriod = dTotalPaidThisPeriod + dPrincipaltouse
                                        dPrincipalPaidThisMonth = dPrincipalPaidThisMonth + dPrincipaltouse
                                        dPrincipaltouse = 0
                                        dPVofLoan = 0
                                    End If
                                    dPVofLoan = dPrincipaltouse + dTotalDeferredorAccretedFees * dDeferredOrAccrued
                                    Dim bPastCalcDate As Boolean = False
                                    If samRecord(3).Substring(3, 2) > "15" Then
                                        If modDateYYMM(ChangeDateToMDY(modAddTime(modGetDate(sAccrualStartDate, True), 1, 1))) <= modDateYYMM(sCalcThruDate) Then
                                            bPastCalcDate = True
                                        End If
                                    ElseIf modDateYYMM(sNextPaymentDate) <= modDateYYMM(sCalcThruDate) Then
                                        bPastCalcDate = True
                                    End If
                                    If bPastCalcDate = True AndAlso sCalcThruDate <> "12/31/2199" AndAlso bAreAftePaydownDate = False Then
                                        If bmGraphAccumulateData = True Then
                                            dInterimPaydown = dMonthlyFeeAmortization
                                        End If
                                        dMonthlyFeeAmortization = 0
                                        dTotalPaidThisPeriod = 0
                                        dPrincipaltouse = 0
                                        samRecord(22) = modfunGetAlphaMonthTickYear(sCalcThruDate) & "\0.00\0.00"
                                        dPrincipalCollected = 0
                                    End If
                                End If

                                'update the record
                                samRecord(19) = Format(dPrincipaltouse, "#,##0.00")
                                samRecord(27) = Format(dPVofLoan, "#,##0.00")
                                samRecord(24) = Format(dMonthlyFeeAmortization, "#,##0.00")

                                Try
                                    'start add for graph.
                                    If bmGraphAccumulateData = True AndAlso imGraphPeriodInMonths > 1 Then
                                        Dim iCounter As Integer = CInt(modCalcTime(modGetDate(sAccrualStartDate, True), modGetDate(sCalcThruDate, True), 1))
                                        If iCounter < imGraphPeriodInMonths Then
                                            Dim sDorCorA As String = UCase(samRecord(6))
                                            Select Case sDorCorA
                                                Case "E"
                                                    'decreases interest for fees
                                                    imGraphMonthlyAmounts(imGraphPeriodInMonths - iCounter) = imGraphMonthlyAmounts(imGraphPeriodInMonths - iCounter) - (dMonthlyFeeAmortization + dInterimPaydown)
                                                    imGraphMonthlyAmounts(0) = imGraphMonthlyAmounts(0) - (dMonthlyFeeAmortization + dInterimPaydown)
                                                    If UBound(Split(samRecord(30), smdiamond, -1, CompareMethod.Text)) < 2 Then
                                                        imGraphMonthlyAmountsTWO(imGraphPeriodInMonths - iCounter) = imGraphMonthlyAmountsTWO(imGraphPeriodInMonths - iCounter) + (dInterestPaidThisMonth + dPrincipalPaidThisMonth)
                                                        imGraphMonthlyAmountsTHREE(imGraphPeriodInMonths - iCounter) = imGraphMonthlyAmountsTHREE(imGraphPeriodInMonths - iCounter) + dInterestPaidThisMonth
                                                    End If
                                                    imGraphMonthlyAmountsTHREE(imGraphPeriodInMonths - iCounter) = imGraphMonthlyAmountsTHREE(imGraphPeriodInMonths - iCounter) - (dMonthlyFeeAmortization + dInterimPaydown)
                                                Case Else
                                                    imGraphMonthlyAmounts(imGraphPeriodInMonths - iCounter) = imGraphMonthlyAmounts(imGraphPeriodInMonths - iCounter) + (dMonthlyFeeAmortization + dInterimPaydown)
                                                    imGraphMonthlyAmounts(0) = imGraphMonthlyAmounts(0) + (dMonthlyFeeAmortization + dInterimPaydown)
                                                    If UBound(Split(samRecord(30), smdiamond, -1, CompareMethod.Text)) < 2 Then
                                                        imGraphMonthlyAmountsTWO(imGraphPeriodInMonths - iCounter) = imGraphMonthlyAmountsTWO(imGraphPeriodInMonths - iCounter) + (dInterestPaidThisMonth + dPrincipalPaidThisMonth)
                                                        imGraphMonthlyAmountsTHREE(imGraphPeriodInMonths - iCounter) = imGraphMonthlyAmountsTHREE(imGraphPeriodInMonths - iCounter) + dInterestPaidThisMonth
                                                    End If
                                                    imGraphMonthlyAmountsTHREE(imGraphPeriodInMonths - iCounter) = imGraphMonthlyAmountsTHREE(imGraphPeriodInMonths - iCounter) + (dMonthlyFeeAmortization + dInterimPaydown)
                                            End Select

                                            If smGraphRowDescriptions(imGraphPeriodInMonths - iCounter) = "" Then
                                                smGraphRowDescriptions(imGraphPeriodInMonths - iCounter) = sAccrualStartDate.Substring(6, 4) & "-" & sAccrualStartDate.Substring(0, 2) & "-" & modFunGetAlphaMonth(sAccrualStartDate)
                                            End If
                                        End If
                                    End If
                                Catch
                                End Try
                                samRecord(25) = Format(dCumulativeFeeAmortization, "#,##0.00")
                                samRecord(26) = Format(dTotalDeferredorAccretedFees, "#,##0.00")
                                ' In single-record mode every month is emitted as its own packed
                                ' record, with column 2 showing the total paid that month and the
                                ' principal collected passed to psubDoWeChangeFeeToPrincipal.
                                If bisThisAFile = False Then
                                    samRecord(2) = Format(dTotalPaidThisPeriod, "#,##0.00")
                                    psubDoWeChangeFeeToPrincipal(dTotalamounttobeamortized, dPrincipalCollected)
                                    dPrincipalCollected = 0
                                    alOutputSamRecords.Add(modPack())

                                End If

                                ' The loop leaves here once payments are exhausted, before the
                                ' date moves forward, so the final month is the last one emitted.
                                If dPaymentsRemaining = 0 Then
                                    Exit While
                                End If
                                sAccrualStartDate = ChangeDateToMDY(modAddTime(modGetDate(sAccrualStartDate, True), 1, 1))
                                sNextPaymentDate = ChangeDateToMDY(modAddTime(modGetDate(sNextPaymentDate, True), 1, 1))

                                'here to adjust the P&I for a scheduled rate adjustment
                                If bFASBAllowLoanRateAdjustment = True AndAlso bwasthereanumberinP = False _
                                        AndAlso CDbl(samRecord(31)) > 0 _
                                        AndAlso CDbl(samRecord(31)) = dLoopForGraph _
                                        AndAlso dPaymentsRemaining > 0 Then

                                    dPrincipaltouse = CDbl(Format(dPrincipaltouse, "#,##0.00"))
                                    If bDoWeHaveToCalculateAPayment = True Then
                                        samRecord(2) = "0.00"
                                    End If
                                    Dim dSavedAdjRate As Double = dRate
                                    Dim dSavedAdjEIR As Double = dEIRRate
                                    Dim dSavedAdjPayment As Double = dPayment
                                    Dim sSavedAdjRateText As String = samRecord(1)
                                    samRecord(35) = Format(dRate * 100 + CDbl(samRecord(32)), "#0.00000")
                                    dRate = CDbl(samRecord(35)) / 100
                                    samRecord(1) = samRecord(35)
                                    bRateChangeErrorOccurred = False
                                    psubAdjustRateDueToRateChange(bisThisAFile, sSpacer, dPrincipaltouse, dPVofLoan, dAmortTerm, dPaymentsRemaining, dPayment, bDoWeHaveToCalculateAPayment, dRate, dEIRRate)
                                    If bRateChangeErrorOccurred = True Then
                                        dPayment = dSavedAdjPayment
                                        dPaymentToApply = dPayment
                                        dRate = dSavedAdjRate
                                        dEIRRate = dSavedAdjEIR
                                        samRecord(1) = sSavedAdjRateText
                                    Else
                                        dPayment = CDbl(Format(dNewAdjustedPandI, "#,##0.00"))
                                        dPaymentToApply = dPayment
                                        dRate = dNewAdjustedInterestRate / 100
                                        dEIRRate = dNewAdjustedEIR / 100
                                        If bisThisAFile = False Then
                                            samRecord(1) = samRecord(35)
                                            samRecord(2) = Format(dNewAdjustedPandI, "#,##0.00")
                                            samRecord(16) = Format(dNewAdjustedEIR, "#0.00000")
                                        End If
                                    End If
                                    bRateChangeErrorOccurred = False

                                End If
                            End While

                        Else
                            '########################################################
                            '#################BIWEEKLY ROUTINE #########################
                            '########################################################

                            Dim almReturned As New ArrayList
                            ' The biweekly routine starts with the period term as payments
                            ' remaining and returns its own per-period records. These are kept
                            ' only in single-record mode.
                            dPaymentsRemaining = dPeriodTerm
                            almReturned = modfunFASBUSCLoansBiWeeklyPaymentStream(bDoWeHaveToCalculateAPayment, bFASBisBalloon, sSpacer, sCalcThruDate,
                                                                               bisThisAFile, dDeferredOrAccrued, dTotalamounttobeamortized, dTotalDeferredorAccretedFees, dPayment,
                                                                               dAmortTerm, dPaymentsRemaining, bwasthereanumberinP)
                            If bisThisAFile = False Then
                                alOutputSamRecords.AddRange(almReturned)
                            End If

                        End If
                    Else
                        ' A loan whose accrual has not started by the calc-thru date reports its
                        ' carrying value with the full fee balance and no amortization. Column 22
                        ' shows the calc-thru month, or the first payment month with zeros when
                        ' the calc-thru date is open-ended.
                        samRecord(27) = Format(dTotalamounttobeamortized + dTotalDeferredorAccretedFees * dDeferredOrAccrued, "#,##0.00")
                        samRecord(24) = "0.00"
                        samRecord(25) = "0.00"
                        samRecord(26) = Format(dTotalDeferredorAccretedFees, "#,##0.00")
                        If sCalcThruDate <> "12/31/2199" Then
                            samRecord(22) = modfunGetAlphaMonthTickYear(sCalcThruDate)
                        Else
                            samRecord(22) = modfunGetAlphaMonthTickYear(samRecord(3)) & "\0.00\0.00"
                        End If
                        If bisThisAFile = False Then
                            psubDoWeChangeFeeToPrincipal(dTotalamounttobeamortized, dPrincipalCollected)
                            dPrincipalCollected = 0
                            alOutputSamRecords.Add(modPack())
                        End If
                    End If

                    ' The first field, where the STOP and GROUP markers are read, is blanked
                    ' before packing.
                    samRecord(0) = " "
                    If bisThisAFile = True Then

                        ' Inputs filled in during validation are put back, the blank balloon term
                        ' and the zero payment, so the stored record keeps the user's original
                        ' entries.
                        If bChangeBalloonmaturityToOneMonth = True Then
                            samRecord(17) = "0"
                        End If

                        If bDoWeHaveToCalculateAPayment = True Then
                            samRecord(2) = "0.00"
                        End If
                        psubDoWeChangeFeeToPrincipal(dTotalamounttobeamortized, dPrincipalCollected)
                        If bVALREREL10RecordsAreSamRecords = False Then
                            samRecord(43) = smVALREREL10FinalGroupName
                        End If
                        ' The finished record is stored with its group name. In multiple-fee mode,
                        ' the pre-validation copy gets the same group name, when a GROUP row was
                        ' seen, and is queued for the second pass.
                        almRecords.Add(modPack())
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                            If bVALREREL10DidWeWriteGroupToSam = True Then
                                sGroupNameBuffer = samRecord(43)
                                modUnpack(sPackcopy)
                                samRecord(43) = sGroupNameBuffer
                                sPackcopy = modPack()
                            End If
                            almOutputsamrecordsWithAdditionalFees.Add(sPackcopy)
                        End If

                    End If

                Next
                ' Reaching imMaxImport records ends the run. The message is added only when the
                ' import actually held more rows than the limit.
                If bisThisAFile = True Then
                    If almRecords.Count >= imMaxImport Then
                        If alimport.Count > imMaxImport Then
                            alFASBErrors.Add("Maximum import count of " & imMaxImport & " records has been reached.")

                        End If
                        GoTo bottom
                    End If

                    ' The evaluation limit is multiplied by 4 when the last ID contains smdiamond;
                    ' for example, a limit of 10 stops after 40 records.
                    If bShortFile = True Then
                        Dim imultiplechecker As Integer = 1
                        If InStr(samRecord(30), smdiamond) > 0 Then imultiplechecker = 4
                        If almRecords.Count >= ibShortCount * imultiplechecker Then
                            If alimport.Count > ibShortCount * imultiplechecker Then
                                alFASBErrors.Add("Demo maximum count of " & ibShortCount & " records has been reached.")
                            End If
                            GoTo bottom
                        End If
                    End If
                End If

                ' Once errors exceed imMaxFASBimporterrors (the header entry included), the run
                ' stops instead of continuing through the rest of the import.
                If alFASBErrors.Count > imMaxFASBimporterrors Then
                    alFASBErrors.Add("More than " & Format(imMaxFASBimporterrors, "#0") & " errors.  Canceling process.")
                    GoTo bottom
                End If
            Next

            ' Leaving after a single pass over the rows.
            Exit While
        End While
' Reached by falling through, or by GoTo from STOP, CHANGES, the import and evaluation limits, and
' the error cap.
bottom:
        If bisThisAFile = True Then
            ' Closes the progress bar by sending a position past its maximum.
            ModForm.qsubPBar(alimport.Count + 3, 0, "")
            bDoWeExit = bmCancelPBar
        End If
        'clear memory
        alimport = Nothing
        Try
            alFASBOther = Nothing
            alFASBOtherKey = Nothing
            alFASBOtherData = Nothing
        Catch

        End Try

        ' Additional-fee records are built only when the run was not cancelled, records exist and
        ' no errors were added beyond the header; otherwise a note explains why they were left
        ' out.
        If Not bmCancelPBar = True AndAlso almRecords.Count > 0 Then
            'now create records if you have more than one fee.
            If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                If alFASBErrors.Count < 2 Then
                    almOutputsamrecordsWithAdditionalFees = modfunFASBUSCloansCreateMultipleRecordsForMultipleFees(sCalcThruDate, almOutputsamrecordsWithAdditionalFees)
                Else
                    alFASBErrors.Add("Additional fees were not included due to errors.")
                End If
            End If
        End If
        ' In file mode this list stays empty, because every addition to it is limited to
        ' single-record mode; file results are in almRecords.
        Return alOutputSamRecords
    End Function
End Module
