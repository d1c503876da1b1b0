' Turns delimited loan rows into deferred fee and cost amortization schedules. It works out an
' effective interest rate (EIR) for each loan and steps the loan month by month up to a
' calc-through date. Each row is unpacked into the shared samRecord array, checked field by field,
' given an EIR, then run through a monthly loop. That loop splits interest at the note rate and at
' the EIR and books the difference against the remaining deferral. File imports collect one packed
' summary record per loan in almRecords, and non-file calls return packed rows for the months they
' schedule. Errors pile up in alFASBErrors behind a header line, while module-level flags steer
' retro schedules, balance updates and multiple-fee passes.
Partial Module ModFASBUSCLoans501
    ''' <summary>
    ''' sCalcThruDate is the last month to amortize; 12/31/2199 is handled as an open end in several
    ''' places below. bisThisAFile True reads the rows of alimport; False works on the record
    ''' already held in samRecord, and only then is the returned list filled. iBeginRow sets the
    ''' first index to read and the offset used in row numbers in messages.
    ''' </summary>
    Friend Function modfunFASBLoanPaymentStream501(ByVal sCalcThruDate As String, bisThisAFile As Boolean _
                                                   , ByVal alimport As ArrayList _
                                                   , ByVal iBeginRow As Integer) As ArrayList

        ' Holds a packed copy of the record as unpacked, before amortization rewrites its fields.
        ' It is filled only in multiple-fee mode on the first pass, and that copy is what gets
        ' queued for the multiple-fee step.
        Dim SQL As String = ""
        ' Collects one packed pre-amortization record per file row in multiple-fee mode. It is
        ' handed to the multiple-fee step after the loop, but only when no error was logged.
        Dim alVALREREL10GroupPaydowns As ArrayList = New ArrayList
        Dim sDatePaidToBegin As String

        ' The 310 current-balance and current-rate values are cleared here and again for each row.
        ' A row without its own values therefore never picks up those of the row before it.
        dVALREREL310CurrentBalance = 0
        dVALREREL310CurrentBalanceDate = ""
        dVALREREL310CurrentRate = 0
        dVALREREL310CurrentRateDate = ""
        ' The list starts with a one-line header. Later code reads a count below 2 as "nothing
        ' logged", and a count above imMaxFASBimporterrors as a reason to stop the import.
        alFASBErrors = New ArrayList
        alFASBErrors.Add("Error:")
        Dim alFASBImport As ArrayList = New ArrayList
        ' The calc-through date is also kept in the shared sFASBCalcThruDate. The start-date
        ' checks below compare against that copy, while the monthly loop compares against the
        ' parameter.
        sFASBCalcThruDate = sCalcThruDate
        iUnpackLoop = 0
        ibumper = 2
        ' A cancel left over from an earlier run must not stop this one, so the flag the progress
        ' bar sets is cleared before any row is read.
        bmCancelPBar = False
        Dim bCancel As Boolean = False

        ' almRecords is reset for file imports only, so a single-record call leaves the records of
        ' a previous import in place.
        If bisThisAFile Then almRecords = New ArrayList

        Dim iCountRecords As Decimal = 0
        ' An empty list returns at once with one error line. The caller gets that same empty list
        ' back, not alFASBImport.
        If alimport.Count = 0 Then
            alFASBErrors.Add("Pasted file contains no records.")
            Return alimport
        End If

        ' On a first pass the trailing group name is cleared. On a pass over already-packed
        ' records, the name found by the earlier pass is kept.
        If bVALREREL10RecordsAreSamRecords = False Then smVALREREL10FinalGroupName = ""
        Dim bFoundGroupRecord As Boolean = False

        ' The body of this Do loop runs once, because Exit Do follows the row loop. It gives a
        ' cancel from the progress bar a way out before any row is touched.
        Do Until bCancel = True
            ' A single-record call always starts at index 0, so the offset cases below only matter
            ' for files.
            If bisThisAFile = False Then iBeginRow = 0
            Dim dSetModulo As Double
            ' iBeginRow becomes the first index to read, and ibumper becomes the number added to
            ' an index when a row is named. With 1, index 0 is skipped and index 1 shows as row 2,
            ' but a one-row list is read from index 0. A larger value n is read from index 0 and
            ' shown from row n upward; for example, n = 3 shows index 0 as Row 3.
            Select Case iBeginRow
                Case 0
                    iBeginRow = 0
                    ibumper = 1
                Case 1
                    iBeginRow = 1
                    ibumper = 1
                    If alimport.Count = 1 Then iBeginRow = 0
                Case Else
                    ibumper = iBeginRow
                    iBeginRow = 0
            End Select
            ' iCountRecords counts the rows visited in this pass. It only drives progress updates
            ' and is not a record count.
            iCountRecords = 0
            ' The bar is refreshed every dSetModulo rows. That is every 100 rows normally, and
            ' every 5 rows in the slower retro-search and packed-record modes set just below.
            dSetModulo = 100

            Dim smsg As String
            ' The progress text names the mode the import runs in. iPureSamCount holds the count
            ' stored at the end of an earlier multiple-fee run and is reset to 0 outside that
            ' mode.
            If bisThisAFile Then
                smsg = "Amortizing = " & Format(alimport.Count, "#,##0") & " records"
                If bmVALREREL310IsActive = True Then smsg = "Amortizing = " & Format(alimport.Count, "#,##0") & " records and rows with changes"
                If bmVALREREL501Retro = True And bVALREREL10RecordsAreSamRecords = False Then
                    smsg = "Searching file for " & Format(alimport.Count, "#,##0") & " records with multiple deferral amounts"
                    dSetModulo = 5
                End If
                If bVALREREL10RecordsAreSamRecords = True Then
                    smsg = "Amortizing " & Format(alimport.Count, "#,##0") & " deferrals for " & iPureSamCount & " records with and without multiple deferrals"
                    dSetModulo = 5
                Else
                    iPureSamCount = 0
                End If

                ' The bar is sized to the row count plus 2, and the closing call after ExitProject
                ' passes the count plus 3. The cancel flag is read right after the bar is shown.
                ModForm.qsubPBar(-1, alimport.Count + 2, smsg)
                bCancel = bmCancelPBar
                If bCancel = True Then Exit Do

            End If

            Dim dTotFeeAmount As Double = 0
            ' For a single-record call, field 15 of the record already in samRecord is read before
            ' any unpacking. When the loan has a net deferral, that value is later used as the EIR
            ' instead of calculating one. A value that does not convert counts as 0, and a 0 makes
            ' the EIR get calculated.
            If bisThisAFile = False Then
                Try
                    dTotFeeAmount = samRecord(15)
                Catch ex As Exception
                    dTotFeeAmount = 0
                End Try
            End If

            ' Set for zero-payment, interest-only loans. It makes each month's payment equal that
            ' month's interest and keeps interest out of the quarterly carry.
            Dim bEIRIsZERO As Boolean
            bEIRIsZERO = False

            ' Period counter for the current loan. It is reset to 0 before each monthly schedule
            ' and indexes the retro table rows.
            Dim dPeriodNo As Double = 0
            ' Each pass handles one list entry. iUnpackLoop + ibumper is the row number printed in
            ' messages.
            For iUnpackLoop = iBeginRow To alimport.Count - 1
                bEIRIsZERO = False
                ' The per-row 310 values are cleared before the row is read. A row that carries no
                ' current balance then leaves the update off.
                dVALREREL310CurrentBalance = 0
                dVALREREL310CurrentBalanceDate = ""
                dVALREREL310CurrentRate = 0
                dVALREREL310CurrentRateDate = ""
                Dim iRecordLoop As Integer = 0
                ' This loop runs exactly once per row. An Exit For inside it drops the rest of the
                ' row's work and falls through to the limit checks at NextRecord. That is how a
                ' rejected loan is skipped without being added to almRecords.
                For iRecordLoop = 1 To 1
                    iCountRecords = iCountRecords + 1
                    ' Every dSetModulo rows the bar advances (file imports only) and the cancel
                    ' flag is read. A cancel jumps straight to ExitProject, and the multiple-fee
                    ' step then does not run because it needs bmCancelPBar False.
                    If CDbl(iCountRecords) Mod dSetModulo = 0 Then
                        If bisThisAFile Then ModForm.qsubPBar(CInt(iCountRecords), 0, " ")
                        bCancel = bmCancelPBar
                        If bCancel = True Then GoTo ExitProject
                    End If
                    ' sErrorRow prefixes every message for this row. sFSRow is the row number
                    ' written into field 54 of the record.
                    Dim sErrorRow As String = ""
                    Dim sFSRow As String = ""

                    If bVALREREL10RecordsAreSamRecords = False Then
                        If bisThisAFile Then
                            sErrorRow = "Row " & CStr(iUnpackLoop + ibumper) & "  "
                            sFSRow = Format(iUnpackLoop + ibumper, "#0")

                            ' When several worksheets were merged, the last field of a row can
                            ' carry a tag of the form EFN/file index/row. The file index picks an
                            ' entry of alExcelFileNamesAndSheets whose second field is the
                            ' worksheet name, so EFN/2/15 reports that sheet and Row:15. A missing
                            ' or malformed tag leaves the plain row number, since any exception is
                            ' swallowed.
                            If bmOkayToImportMultipleWorksheets = True AndAlso alExcelFileNamesAndSheets.Count > 1 Then
                                Try
                                    Dim sArray() As String = Split(alimport.Item(iUnpackLoop), cmChar, -1, CompareMethod.Text)
                                    Dim ub As Integer = UBound(sArray)
                                    If ub > 1 Then
                                        Dim sArray2() As String = Split(sArray(ub), "/", -1, CompareMethod.Text)
                                        If sArray2(0) = "EFN" Then
                                            Dim iFileNumber As Integer = CInt(sArray2(1))
                                            Dim iRowNumber As Integer = CInt(sArray2(2))
                                            sArray2 = Split(alExcelFileNamesAndSheets.Item(iFileNumber), cmChar, -1, CompareMethod.Text)
                                            sErrorRow = "Worksheet: " & sArray2(1) & "   Row:" & Format(iRowNumber, "#,##0") & smFeed
                                            sFSRow = Format(iRowNumber, "#,##0")
                                        End If

                                    End If

                                Catch ex As Exception
                                End Try
                            End If

                        End If
                    End If

                    ' Marker rows in a file are handled before unpacking. Any exception from a
                    ' short row is ignored and the row is treated as a loan.
                    If bVALREREL10RecordsAreSamRecords = False Then
                        If bisThisAFile = True Then
                            Try

                                ' SKIP OVER GROUP NAMES AND LAST ROW
                                Dim sArray() As String = Split(alimport.Item(iUnpackLoop), cmChar, -1, CompareMethod.Text)
                                ' A first cell of STOP, in any case and trimmed, ends the whole
                                ' import through ExitProject. Rows after it are never read.
                                If UCase(Trim(sArray(0))) = "STOP" Then
                                    bCancel = True
                                    GoTo ExitProject
                                End If
                                ' When loan paydowns are allowed, the CHANGES, BALANCES and
                                ' PAYDOWNS sections follow the loan rows. Reaching the first of
                                ' them ends loan processing the same way STOP does.
                                If bAllowFASBLoanPaydown = True Then
                                    Select Case UCase(Trim(sArray(0)))
                                        Case "CHANGES", "BALANCES", "PAYDOWNS"
                                            bCancel = True
                                            GoTo ExitProject
                                    End Select
                                End If

                                ' A first field of five or more characters starting with GROUP, in
                                ' any case, is not a loan. Its full text becomes the group name
                                ' stamped into field 43 of the records that follow, and Continue
                                ' For ends this row at once. A four-character field can never
                                ' match.
                                Dim sFirstField As String = Trim(sArray(0))
                                If Len(sFirstField) > 4 Then
                                    If UCase(sFirstField.Substring(0, 5)) = "GROUP" Then
                                        smVALREREL10FinalGroupName = sFirstField
                                        bFoundGroupRecord = True
                                        Continue For
                                    End If
                                End If

                            Catch ex As Exception
                            End Try
                        End If
                    End If

                    ' In a packed-record pass each entry already is a packed record. It is
                    ' restored with modUnpack and taken as valid, and messages show "2nd pass"
                    ' instead of a row number.
                    If bVALREREL10RecordsAreSamRecords = True Then
                        modUnpack(alimport.Item(iUnpackLoop))
                        bUnpackedOkay = True
                        sErrorRow = "2nd pass "
                    Else
                        Dim sVALREREL10AmortLogic As String = ""
                        Dim sVALREREL10AmortLogicCode As String = ""
                        Dim sVALREREL10NumberPaydowns As String = ""
                        Dim sVALREREL10PaydownAmounts As String = ""
                        Dim sVALREREL10BalanceChanges As String = ""
                        Dim sVALREREL10RateChanges As String = ""
                        Dim sVALREREL10AcceleratedPandI As String = ""

                        ' For a single-record retro call, fields 54 and 56-61 of the record in
                        ' samRecord are saved before unpacking overwrites samRecord, then written
                        ' back afterwards. The record therefore keeps its retro settings,
                        ' paydowns, balances, rate changes and acceleration flag. Nothing is saved
                        ' when field 56 is not Y.
                        If bmVALREREL501Retro = True Then
                            If bisThisAFile = False AndAlso samRecord(56) = "Y" Then
                                sVALREREL10AmortLogic = samRecord(54)
                                sVALREREL10AmortLogicCode = samRecord(56)
                                sVALREREL10NumberPaydowns = samRecord(57)
                                sVALREREL10PaydownAmounts = samRecord(58)
                                sVALREREL10BalanceChanges = samRecord(59)
                                sVALREREL10RateChanges = samRecord(60)
                                sVALREREL10AcceleratedPandI = samRecord(61)
                            End If
                        End If

                        ' This call replaces the contents of samRecord with the row's fields, so
                        ' everything read from samRecord below belongs to this row.
                        modsubVALRERELUnpackFASBRecordVALREREL501(alimport.Item(iUnpackLoop), sErrorRow, bisThisAFile)

                        ' The spreadsheet row number goes into field 54. For a restored retro
                        ' record it is overwritten again by the saved value just below.
                        samRecord(54) = sFSRow 'fs row number

                        If sVALREREL10AmortLogicCode <> "" Then
                            samRecord(54) = sVALREREL10AmortLogic
                            samRecord(56) = sVALREREL10AmortLogicCode
                            samRecord(57) = sVALREREL10NumberPaydowns
                            samRecord(58) = sVALREREL10PaydownAmounts
                            samRecord(59) = sVALREREL10BalanceChanges
                            samRecord(60) = sVALREREL10RateChanges
                            samRecord(61) = sVALREREL10AcceleratedPandI
                        End If

                    End If


                    ' When bUnpackedOkay is False at this point, the row goes straight to the
                    ' limit checks and is not added.
                    If bUnpackedOkay = False Then GoTo NextRecord

                    ' Retro first pass. The rows after a retro loan row are scanned for "MY
                    ' PAYDOWNS" and "MY BALANCES" rows, and header rows are stepped over. The
                    ' first row with any other first cell ends the scan.
                    If bmVALREREL501Retro AndAlso bVALREREL10RecordsAreSamRecords = False Then
                        ' Only a row whose field 56 is Y has a MY block under it. The scan needs
                        ' at least one row after the loan row.
                        If samRecord(56) = "Y" Then
                            If iUnpackLoop < alimport.Count - 1 Then
                                Do
                                    Dim ir As Integer = 0
                                    ' ir walks the rows below the loan. Messages use ibumper + ir,
                                    ' which matches the numbering used for the loan rows.
                                    For ir = iUnpackLoop + 1 To alimport.Count - 1
                                        Try
                                            Dim sArray() As String = Split(alimport.Item(ir), cmChar, -1, CompareMethod.Text)
                                            Select Case UCase(sArray(0))
                                                Case "MONTH", "PAYMENT", "HELP"
                                                    GoTo NextRowThisPaydownStream
                                                Case "BALANCES", "PAYDOWNS"
                                                    GoTo NextRowThisPaydownStream
                                                Case "MY PAYDOWNS"
                                                    ' A MY PAYDOWNS row holds one cell per month after
                                                    ' its label. Cell t2 goes to slot t2 of an array
                                                    ' sized to the retro term in months, and slot 0 is a
                                                    ' "0" placeholder. Cells past the term are ignored,
                                                    ' and blank cells count as 0. For example, a
                                                    ' two-month term with cells "" and "5000" gives "0",
                                                    ' "0.00" and "5,000.00", joined with smdot.
                                                    If UBound(sArray) <= 0 Then GoTo NextRowThisPaydownStream

                                                    Dim sArray2(pfunGetRetroTermInMonths) As String
                                                    Dim t2 As Integer = 0
                                                    Dim bFoundDataInRow As Boolean = False

                                                    For t2 = 1 To UBound(sArray)
                                                        If t2 > pfunGetRetroTermInMonths Then Exit For
                                                        Try
                                                            If Trim(sArray(t2)) = "" Then sArray(t2) = "0"

                                                            If CType(sArray2(t2), Double) <> 0 Then
                                                                alFASBErrors.Add("Row " & Format(ibumper + ir, "#0") & " Another PAYDOWN of " & sArray2(t2) & " already exists for the PAYDOWN in column " & modfunGetSSColumn(t2 + 1) & " of: " & sArray(t2))
                                                                bUnpackedOkay = False
                                                                GoTo ExitSub
                                                            End If

                                                            ' Each value is rounded to cents with thousands
                                                            ' separators. The schedule later reads these strings
                                                            ' back as Double.
                                                            Dim dSArray As Double = Trim(sArray(t2))
                                                            sArray2(t2) = Format(dSArray, "#,##0.00")

                                                            bFoundDataInRow = True
                                                        Catch ex As Exception
                                                            ' A cell that does not convert logs the row and
                                                            ' spreadsheet column and drops the loan. The column
                                                            ' is t2 + 1 because the label takes the first
                                                            ' column.
                                                            alFASBErrors.Add("Row " & Format(ibumper + ir, "#0") & " Invalid PAYDOWN in column " & modfunGetSSColumn(t2 + 1) & " of: " & sArray(t2))
                                                            bUnpackedOkay = False
                                                            GoTo ExitSub

                                                        End Try
                                                    Next
                                                    If bFoundDataInRow = False Then GoTo NextRowThisPaydownStream

                                                    sArray2(0) = "0"
                                                    ' The join replaces field 57 as a whole, so a second
                                                    ' MY PAYDOWNS row under the same loan overrides the
                                                    ' first.
                                                    samRecord(57) = Join(sArray2, smdot)
                                                    GoTo NextRowThisPaydownStream

                                                ' A MY BALANCES row fills field 58 the same way, but
                                                ' with new balances. A blank cell gives "0", and a
                                                ' zero cell is also stored as "0", which is the same
                                                ' as an empty month. A negative value drops the
                                                ' loan, and only positive values count as data, so a
                                                ' row of blanks or zeros leaves field 58 as it was.
                                                Case "MY BALANCES"
                                                    If UBound(sArray) <= 0 Then GoTo NextRowThisPaydownStream

                                                    Dim sArray2(pfunGetRetroTermInMonths) As String
                                                    Dim t2 As Integer = 0
                                                    Dim bFoundDataInRow As Boolean = False

                                                    For t2 = 1 To UBound(sArray)
                                                        If t2 > UBound(sArray2) Then Exit For
                                                        Try
                                                            If Trim(sArray(t2)) = "" Then
                                                                sArray2(t2) = "0"
                                                                GoTo ContinueBalances
                                                            End If

                                                            If CType(sArray2(t2), Double) <> 0 Then
                                                                alFASBErrors.Add("Row " & Format(ibumper + ir, "#0") & " Another BALANCE change of " & sArray2(t2) & " already exists for the BALANCE in column " & modfunGetSSColumn(t2 + 1) & " of: " & sArray(t2))
                                                                bUnpackedOkay = False
                                                                GoTo ExitSub
                                                            End If

                                                            Dim dSArray As Double = Trim(sArray(t2))
                                                            ' A negative balance logs two lines, the second
                                                            ' explaining how to enter a zero balance, and drops
                                                            ' the loan.
                                                            If dSArray < 0 Then
                                                                alFASBErrors.Add("Row " & Format(ibumper + ir, "#0") & " Invalid BALANCE change in column " & modfunGetSSColumn(t2 + 1) & " can not be negative or zero: " & sArray(t2) & ".")
                                                                alFASBErrors.Add("     To bring a BALANCE to zero, use .01 because an empty cell might be considered zero.")
                                                                bUnpackedOkay = False
                                                                GoTo ExitSub
                                                            End If
                                                            If dSArray > 0 Then
                                                                If CType(sArray2(t2), Double) <> 0 Then
                                                                    alFASBErrors.Add("Row " & Format(ibumper + ir, "#0") & " Another BALANCE change of " & sArray2(t2) & " already exists for the BALANCE change in column " & modfunGetSSColumn(t2 + 1) & " of: " & sArray(t2))
                                                                    bUnpackedOkay = False
                                                                    GoTo ExitSub
                                                                End If

                                                                ' A positive balance is stored rounded to cents in
                                                                ' the month's slot.
                                                                sArray2(t2) = Format(dSArray, "#,##0.00")
                                                                bFoundDataInRow = True
                                                            Else
                                                                sArray2(t2) = "0"
                                                            End If
ContinueBalances:
                                                        Catch ex As Exception
                                                            alFASBErrors.Add("Row " & Format(ibumper + ir, "#0") & " Invalid BALANCE change in column " & modfunGetSSColumn(t2 + 1) & " of: " & sArray(t2))
                                                            bUnpackedOkay = False
                                                            GoTo ExitSub

                                                        End Try
                                                    Next
                                                    If bFoundDataInRow = False Then GoTo NextRowThisPaydownStream
                                                    sArray2(0) = "0"

                                                    ' As with paydowns, a later MY BALANCES row replaces
                                                    ' field 58 entirely.
                                                    samRecord(58) = Join(sArray2, smdot)
                                                    GoTo NextRowThisPaydownStream


                                                Case "MY RATES which we don't do any more"
                                                    If UBound(sArray) <= 0 Then GoTo NextRowThisPaydownStream

                                                    Dim sArray2(pfunGetRetroTermInMonths) As String
                                                    Dim t2 As Integer = 0
                                                    Dim bFoundDataInRow As Boolean = False

                                                    For t2 = 1 To UBound(sArray)
                                                        If t2 > UBound(sArray2) Then Exit For
                                                        Try
                                                            If Trim(sArray(t2)) = "" Then sArray(t2) = ""

                                                            If sArray2(t2) <> "" Then
                                                                alFASBErrors.Add("Row " & Format(ibumper + ir, "#0") & " Another RATE of " & sArray2(t2) & " already exists for the RATE in column " & modfunGetSSColumn(t2 + 1) & " of: " & sArray(t2))
                                                                bUnpackedOkay = False
                                                                GoTo ExitSub
                                                            End If

                                                            If Trim(sArray(t2)) <> "" Then
                                                                Dim dSArray As Double = Trim(sArray(t2))
                                                                If dSArray < 0 Then
                                                                    alFASBErrors.Add("Row " & Format(ibumper + ir, "#0") & " Invalid RATE in column " & modfunGetSSColumn(t2 + 1) & " can not be negative: " & sArray(t2))
                                                                    bUnpackedOkay = False
                                                                    GoTo ExitSub
                                                                End If

                                                                sArray2(t2) = Format(dSArray, "#0.#####")
                                                                bFoundDataInRow = True
                                                            Else
                                                                sArray2(t2) = ""
                                                            End If

                                                        Catch ex As Exception
                                                            alFASBErrors.Add("Row " & Format(ibumper + ir, "#0") & " Invalid RATE in column " & modfunGetSSColumn(t2 + 1) & " of: " & sArray(t2))
                                                            bUnpackedOkay = False
                                                            GoTo ExitSub

                                                        End Try
                                                    Next
                                                    If bFoundDataInRow = False Then GoTo NextRowThisPaydownStream
                                                    sArray2(0) = ""
                                                    samRecord(59) = Join(sArray2, smdot)
                                                    GoTo NextRowThisPaydownStream

                                                Case Else
                                                    GoTo ExitSub
                                            End Select
NextRowThisPaydownStream:
                                        Catch ex As Exception
                                            GoTo ExitSub
                                        End Try
                                    Next
                                    Exit Do
                                Loop
                            End If
                        End If
                    End If
ExitSub:
                    ' A rejected MY row drops the loan, and its messages are already logged.
                    If bUnpackedOkay = False Then GoTo NextRecord
                    ' This copy is taken before any field is reformatted. It is what the
                    ' multiple-fee step receives for this row.
                    If bVALREREL10RecordsAreSamRecords = False AndAlso bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then _
                        SQL = modPack()

                    ' With balance updates (310) active, a file row may carry a current balance
                    ' and date in fields 46-47 and a current rate and date in 48-49. The balance
                    ' date is kept only for a positive balance, and that date later triggers a
                    ' paydown row in its month. A bad value zeroes the balance and so switches the
                    ' update off for the row. Without 310, field 46 just mirrors par.
                    If bmVALREREL310IsActive = True Then
                        If bVALREREL10RecordsAreSamRecords = False Then
                            If bisThisAFile Then
                                Try
                                    dVALREREL310CurrentBalance = samRecord(46)
                                    If dVALREREL310CurrentBalance > 0 Then dVALREREL310CurrentBalanceDate = Trim(samRecord(47))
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

                    ' A positive balloon amount in field 29 makes the loan a balloon. For 4, 2 or
                    ' 1 payments a year, the balloon term in months (field 17) must be a whole
                    ' number of periods. Quarterly needs a multiple of 3, so a 25-month balloon
                    ' logs an error, but the row is not stopped. Monthly and bi-weekly loans are
                    ' not checked.
                    bFASBisBalloon = False
                    If samRecord(29) > 0 Then
                        bFASBisBalloon = True
                        Select Case samRecord(20)
                            Case "12", "26" 'bi-weekly
                            Case "4", "2", "1"
                                If samRecord(17) Mod (12 / samRecord(20)) <> 0 Then
                                    alFASBErrors.Add(sErrorRow & "Balloon term of " & samRecord(17) & " months does not tie to a payment cycle of " & samRecord(20) & " per year or represent an even number of years.")
                                End If
                            Case Else
                        End Select
                    End If

                    Dim bDefaultBalloonTerm As Boolean = False

                    ' From here on, messages also carry the loan ID from field 30.
                    If bisThisAFile Then sErrorRow = sErrorRow & "ID " & samRecord(30) & "  "

                    'CALC METHOD
                    Dim sVALREREL10CalcMethod As String = samRecord(14)
                    ' The method code in field 14 is rounded to a whole number before matching, so
                    ' "3.0" passes as 3. A non-numeric code, or one outside the listed set, drops
                    ' the loan.
                    Try

                        sVALREREL10CalcMethod = Format(CType(sVALREREL10CalcMethod, Double), "#0")
                        Select Case sVALREREL10CalcMethod
                            Case "1", "2", "3", "4", "5", "11", "12", "31", "32"
                            Case Else
                                alFASBErrors.Add(sErrorRow & " Invalid Calculation Method of: " & sVALREREL10CalcMethod)
                                Exit For
                        End Select

                    Catch ex As Exception
                        alFASBErrors.Add(sErrorRow & " Invalid Calculation Method of: " & sVALREREL10CalcMethod)
                        Exit For
                    End Try

                    Dim dAddedFeeIncome As Double = 0
                    Dim dAddedFeeExpense As Double = 0
                    Dim dPeriodsRemaining As Double = 0
                    iFASBOddMonths = 0
                    Dim dBegTerm As Double = 0
                    Dim dFeeIncome As Double = 0
                    Dim dFeeExpense As Double = 0
                    Dim dAmortization As Double = 0
                    Dim dEIR As Double = 0
                    Dim dPandIAmount As Double = 0
                    Dim dPaymentsPerYear As Double = 12
                    Dim dEIRPandI As Double = 0
                    Dim dTerm As Double = 0
                    Dim dONSum As Double = 0
                    Dim dParAmount As Double = 0
                    ' iFlip is the sign put on the net deferral when the carrying amount is
                    ' formed. It is -1 for net income, which lowers the carrying amount, and 1
                    ' otherwise.
                    Dim iFlip As Double = 1
                    Dim bZeroTerm As Boolean = False

                    ' A blank or zero term is normalised to "0" and flagged. The term is then
                    ' solved from par, rate and payment once the payment has been checked.
                    If Trim(samRecord(7)) = "0" Or Trim(samRecord(7)) = "" Then
                        samRecord(7) = "0"
                        dBegTerm = 0
                        bZeroTerm = True
                    End If

                    'TERM
                    Dim s7origvalue As String = samRecord(7)
                    ' A term that fails to convert becomes -1, so the single test below rejects
                    ' it, as does bmNegative. The original text is kept for the message.
                    samRecord(7) = pfunnegative(samRecord(7))
                    Try
                        dBegTerm = samRecord(7)
                    Catch ex As Exception
                        samRecord(7) = "0"
                        dBegTerm = -1
                    End Try
                    If dBegTerm < 0 Or bmNegative Then
                        alFASBErrors.Add(sErrorRow & "Invalid Term: " & s7origvalue)
                        Exit For
                    End If
                    ' The term is rounded to whole months (59.6 becomes 60) and copied into field
                    ' 28. dImportedTerm keeps it, because 365-day loans use it as is in the payoff
                    ' check.
                    samRecord(7) = Format(dBegTerm, "0")
                    samRecord(28) = samRecord(7)
                    Dim dImportedTerm As Double = samRecord(7)

                    'INCOME
                    Dim s4origvalue As String = samRecord(4)
                    ' Fee income (field 4) and cost (field 5) are rounded to cents through Format
                    ' and read back. Every later sum therefore uses the same two-decimal values
                    ' that are written out.
                    samRecord(4) = pfunnegative(samRecord(4))

                    Try
                        dFeeIncome = samRecord(4)
                        dFeeIncome = dFeeIncome + dAddedFeeIncome
                    Catch ex As Exception
                        alFASBErrors.Add(sErrorRow & "Invalid Fee Income: " & s4origvalue)
                        Exit For
                    End Try
                    samRecord(4) = Format(dFeeIncome, "#,##0.00")
                    dFeeIncome = samRecord(4)

                    'EXPENSE
                    Dim s5origvalue As String = samRecord(5)
                    samRecord(5) = pfunnegative(samRecord(5))
                    Try
                        dFeeExpense = samRecord(5)
                        dFeeExpense = dFeeExpense + dAddedFeeExpense
                    Catch ex As Exception
                        alFASBErrors.Add(sErrorRow & "Invalid Expense: " & s5origvalue)
                        Exit For
                    End Try
                    samRecord(5) = Format(dFeeExpense, "#,##0.00")
                    dFeeExpense = samRecord(5)

                    samRecord(6) = "N"
                    If dFeeIncome > dFeeExpense Then
                        dAmortization = (dFeeIncome - dFeeExpense)
                        samRecord(6) = "I"
                        iFlip = -1
                        If Trim(samRecord(9)) = "" Then samRecord(9) = "MyIncome"
                        If Trim(samRecord(10)) = "" Then samRecord(10) = "MyUnearned"
                    End If

                    If dFeeExpense > dFeeIncome Then
                        dAmortization = (dFeeExpense - dFeeIncome)
                        samRecord(6) = "E"
                        iFlip = 1
                        If Trim(samRecord(9)) = "" Then samRecord(9) = "MyExpense"
                        If Trim(samRecord(10)) = "" Then samRecord(10) = "MyPrepaid"

                    End If

                    ' Field 8 holds the net amount and field 26 the unamortized balance, starting
                    ' at the full amount. Fields 24 and 25 hold the current and cumulative
                    ' amortization, both 0 before the schedule runs.
                    samRecord(8) = Format(dAmortization, "#,##0.00")
                    dAmortization = samRecord(8)

                    dONSum = dAmortization
                    samRecord(26) = samRecord(8)
                    samRecord(24) = "0.00"
                    samRecord(25) = "0.00"

                    ' dParAmount keeps the starting principal. Field 19 is overwritten with the
                    ' running balance each month, and this value is reused for the
                    ' fee-to-principal calls and the no-schedule figures.
                    dParAmount = samRecord(19)
                    ' In the demo build, par must lie between 2,000,000.00 and 4,000,000.00
                    ' inclusive. Values outside that range drop the row.
                    If bShortFile = True Then
                        If dParAmount < 2000000 Then
                            alFASBErrors.Add(sErrorRow & " For demo only, Par can not be below 2,000,000.00")
                            Exit For
                        End If
                        If dParAmount > 4000000 Then
                            alFASBErrors.Add(sErrorRow & " For demo only, Par can not exceed 4,000,000.00")
                            Exit For
                        End If
                    End If
                    ' The note rate must be above 0 and at most 99. A zero rate is accepted for
                    ' balloons, and any rate is accepted when field 53 is filled, since no
                    ' note-rate interest is accrued then. Accepted rates are stored with five
                    ' decimals.
                    Try
                        dEIR = CType(samRecord(1), Decimal)
                    Catch ex As Exception
                        alFASBErrors.Add(sErrorRow & " Invalid Interest Rate: " & samRecord(1))
                        Exit For
                    End Try

                    If dEIR <= 0 Or dEIR > 99 Then
                        If bFASBisBalloon = True And dEIR = 0 Then
                        ElseIf Trim(samRecord(53)) = "" Then

                            alFASBErrors.Add(sErrorRow & " Invalid Interest Rate: " & samRecord(1))
                            Exit For

                        End If
                    End If
                    samRecord(1) = Format(dEIR, "0.00000")

                    ' The payment text as entered is kept, so messages show the original input
                    ' even after field 2 is rewritten.
                    Dim sPaymentOrg As String = samRecord(2)

                    Try
                        dPandIAmount = CType(samRecord(2), Decimal)
                    Catch ex As Exception
                        dPandIAmount = 0
                        samRecord(2) = "0.00"
                        alFASBErrors.Add(sErrorRow & "Invalid Payment: " & sPaymentOrg)
                        Exit For
                    End Try

                    ' A zero payment makes the loan interest-only.
                    ' modfunFASBcalculateOneMonthInterest returns "?" when it fails; otherwise
                    ' field 2 is read back as the payment. The loan then becomes a balloon: the
                    ' balloon amount defaults to par and the balloon term to the term, which is
                    ' flagged so it is written back as 0. Field 50 becomes T when field 52 holds
                    ' no fixed principal.
                    If dPandIAmount = 0 Then
                        If modfunFASBcalculateOneMonthInterest() = "?" Then
                            alFASBErrors.Add(sErrorRow & " Invalid Payment: " & sPaymentOrg)
                        Else
                            dPandIAmount = CType(samRecord(2), Decimal)
                            bEIRIsZERO = True 'This is just to prevent weird balloon CF's based on a ZERO EIR
                            If samRecord(52) = 0 Then
                                samRecord(50) = "T"
                            End If
                            bZeroTerm = False
                            bFASBisBalloon = True
                            If samRecord(29) = 0 Then
                                samRecord(29) = samRecord(19)
                            End If
                            'create defaults for the balloon par amt and balloon term
                            If samRecord(17) = 0 Then
                                samRecord(17) = samRecord(7)
                                bDefaultBalloonTerm = True
                            End If
                        End If

                    ElseIf bFASBisBalloon = True Then
                        Dim sPandI As String = samRecord(2)

                        If modfunFASBcalculateOneMonthInterest() = "?" Then
                            alFASBErrors.Add(sErrorRow & " Invalid Payment: " & sPaymentOrg)
                        Else
                            If CType(sPandI, Double) < CType(samRecord(2), Double) Then
                                alFASBErrors.Add(sErrorRow & " Minimum payment error. Must equal or exceed interest.")
                            End If

                        End If
                        samRecord(2) = sPandI


                    End If

                    ' These payment errors are logged without Exit For, so the loan is still
                    ' scheduled. Any logged error does, however, block the multiple-fee step at
                    ' the end.
                    If dPandIAmount < 0 Then alFASBErrors.Add(sErrorRow & " Invalid Payment - can not be negative: " & sPaymentOrg)
                    If dPandIAmount = 0 Then
                        If Trim(samRecord(53)) = "" Then
                            If samRecord(50) <> "T" Then
                                alFASBErrors.Add(sErrorRow & " Invalid Payment: " & sPaymentOrg)
                            End If
                        End If
                    End If
                    ' The payment is rounded to cents and read back, as the fees were.
                    samRecord(2) = Format(dPandIAmount, "#,##0.00")
                    dPandIAmount = samRecord(2)


                    ' A blank term is solved from par, rate, payment and cycle. Quarterly,
                    ' semi-annual and annual loans use the quarterly solver, and the others use
                    ' the monthly one. A result of zero or less drops the row, and a good result
                    ' is stored as the term in fields 7 and 28.
                    If bZeroTerm = True Then
                        If dBegTerm = 0 Then
                            Select Case samRecord(20)

                                Case "4", "2", "1" 'Q4322 Added 2 (Semi) & 1 YEAR PAYER
                                    dBegTerm = modfunFASBCalculateQuarterlyRemainingTerm(samRecord(19), samRecord(1), samRecord(2), samRecord(20), samRecord(21), 0, 0)
                                Case Else
                                    dBegTerm = modfunFASBCalculateRemainingTerm(samRecord(19), samRecord(1), samRecord(2), samRecord(20), samRecord(21))
                            End Select
                            If dBegTerm <= 0 Then
                                alFASBErrors.Add(sErrorRow & " Imported Term is blank and unable to calculate a remaining Term.")
                                Exit For
                            Else

                                samRecord(7) = Format(dBegTerm, "0")
                                samRecord(28) = samRecord(7)
                                dImportedTerm = samRecord(7)

                            End If
                        End If
                    Else
                        ' An entered term on a cycle that pfunIsFASBQuarterly accepts must be a
                        ' multiple of the months per payment. This check only logs.
                        If pfunIsFASBQuarterly(samRecord(20)) = True Then
                            If samRecord(7) Mod (12 / samRecord(20)) <> 0 Then
                                alFASBErrors.Add(sErrorRow & "Term of " & samRecord(7) & " months does not tie to a payment cycle of " & samRecord(20) & " per year or represent an even number of years.")
                            End If

                        End If
                    End If
                    ' A cycle other than 12 must be 1, 2, 3, 4, 6 or 26 payments a year. Anything
                    ' else, including a negative or non-numeric value, drops the loan.
                    If samRecord(20) <> "12" Then
                        Dim s20origvalue As String = samRecord(20)
                        samRecord(20) = pfunnegative(samRecord(20))
                        Try
                            dPaymentsPerYear = CType(samRecord(20), Double)
                            Select Case dPaymentsPerYear
                                Case 1, 2, 3, 4, 6, 12, 26
                                Case Else
                                    dPaymentsPerYear = -1
                            End Select
                        Catch ex As Exception
                            dPaymentsPerYear = -1
                        End Try


                        If bmNegative = True Or dPaymentsPerYear <= 0 Then
                            alFASBErrors.Add(sErrorRow & " Invalid Loan Payments per year: " & s20origvalue)
                            Exit For
                        End If

                    End If

                    ' Field 16 holds the EIR. With no net deferral it equals the note rate.
                    ' Otherwise a single-record call seeds it from dTotFeeAmount, and when that is
                    ' 0 (always so for files) the EIR is calculated in the block further down.
                    dEIRPandI = 0
                    If dONSum = 0 Then
                        samRecord(16) = samRecord(1)
                    Else
                        dEIRPandI = dTotFeeAmount
                        samRecord(16) = Format(dEIRPandI, "#0.0000000000")
                    End If

                    ' A par of zero or less gets no schedule, only the closing fields.
                    Dim bZeroAmort As Boolean = False
                    If dParAmount <= 0 Then bZeroAmort = True

                    ' dTerm is the schedule length in months: the term, or for a balloon the
                    ' balloon term, falling back to the term when that is 0.
                    ' dMonthlyBalloonMonthsRemaining counts down from it each month.
                    dTerm = dBegTerm
                    dPeriodsRemaining = dTerm
                    Dim dMonthCount As Double = 0
                    dMonthlyBalloonMonthsRemaining = 0

                    If bFASBisBalloon = True Then
                        dTerm = samRecord(17)
                        dMonthlyBalloonMonthsRemaining = dTerm
                        If dTerm = 0 Then dTerm = samRecord(7)
                    End If
                    Dim dTempLastPeriodNo As Double = dTerm

                    ' For cycles other than monthly and bi-weekly, month counts become payment
                    ' periods by dividing by 12 / payments per year. A 60-month quarterly loan has
                    ' 60 / 3 = 20 periods, and this period count is what the EIR solver receives.
                    If Trim(samRecord(20)) = "12" Or Trim(samRecord(20)) = "26" Then
                    Else
                        Try

                            dTempLastPeriodNo = dTerm / (12 / samRecord(20))
                            dPeriodsRemaining = dBegTerm / (12 / samRecord(20))

                        Catch ex As Exception
                            alFASBErrors.Add(sErrorRow & " Invalid Term: " & samRecord(7))
                            Exit For
                        End Try

                    End If
                    ' A non-balloon loan must pay off exactly within its term. The remaining term
                    ' solved from par, rate and payment must round to the entered term; for
                    ' quarterly-type cycles the periods are scaled back to months first. For
                    ' example, 100,000.00 at 6% paying 1,110.21 a month solves to 120, so a term
                    ' of 118 is rejected. Bi-weekly loans skip this test.
                    If bFASBisBalloon = False Then
                        Dim dCheckRemTerm As Double

                        dCheckRemTerm = modfunFASBCalculateRemainingTerm(samRecord(19), samRecord(1), samRecord(2), samRecord(20), samRecord(21))

                        Dim dCheckTerm As Double = dTempLastPeriodNo
                        If pfunIsFASBQuarterly(samRecord(20)) = True Then dCheckTerm = dTempLastPeriodNo * dmFASBquarterlyMonthsInPeriod

                        If pfunIsThis365Loan(samRecord(51)) = False Then
                            If Format(dCheckTerm, "#0") <> Format(dCheckRemTerm, "#0") _
                              AndAlso Trim(samRecord(20)) <> "26" Then
                                alFASBErrors.Add(sErrorRow & " Principal will not amortize to zero with a Term of " & (Format(dCheckTerm, "#0")) & " and Payment of " & samRecord(2) & ".")
                                Exit For
                            End If
                        Else
                            ' A 365-day loan takes the entered term in place of the solved one, so
                            ' the period count is not replaced by a 30/360 solution.
                            dCheckRemTerm = dImportedTerm
                        End If

                        ' For monthly and bi-weekly loans, the solved term becomes the period
                        ' count handed to the EIR solver.
                        If samRecord(20) = "12" Or samRecord(20) = "26" Then
                            dTempLastPeriodNo = dCheckRemTerm
                        End If
                        dPeriodsRemaining = dTempLastPeriodNo

                    End If

                    ' sDateNow is the next payment date and advances one cycle per payment month.
                    ' The begin date is read as MM/DD/YYYY, where characters 4-5 are the day. A
                    ' day past the 15th moves the first accrual month one month later, except for
                    ' retro records; day 16 moves it and day 15 does not.
                    Dim sDateNow As String = samRecord(3)
                    sDatePaidToBegin = modfunFASBCreateFirstPaidToDate(samRecord(3), samRecord(44))
                    smVALREREL10AccrualMonth = sDatePaidToBegin

                    ' sDateNowSave keeps the unshifted first accrual date. The straight-line path
                    ' uses it as the begin date of the one-line fee record it builds.
                    Dim sDateNowSave As String = sDatePaidToBegin
                    Dim dDayNow As Double = sDateNow.Substring(3, 2)
                    If dDayNow > 15 Then
                        If samRecord(56) <> "Y" Then 'ADDED TO FIX BEGIN DAY IN RETRO AMORT
                            sDatePaidToBegin = ChangeDateToMDY(modAddTime(modGetDate(sDatePaidToBegin, True), 1, 1))
                        End If
                    End If

                    ' A retro record whose field 60 reads as a positive whole number gets one
                    ' accrued-interest month ahead of the retro schedule. The start is recomputed
                    ' with field 56 blanked for the call and then set back to Y, and field 3
                    ' becomes that start. The original begin date is kept and written back once
                    ' the record is done.
                    iRetroAccruedInterestMonths = 0
                    sRetroOriginalSamBeginDate = samRecord(3)
                    If samRecord(56) = "Y" Then
                        If CType(samRecord(60), Integer) > 0 Then
                            iRetroAccruedInterestMonths = 1
                            samRecord(56) = ""
                            sDatePaidToBegin = modfunFASBCreateFirstPaidToDate(samRecord(3), samRecord(44))
                            samRecord(3) = sDatePaidToBegin
                            samRecord(56) = "Y"
                        End If
                    End If


                    Dim dEIRBeginBalance As Double = 0
                    Dim sEIRErrorReason As String = ""
                    Dim dFeesToPrinciple As Double = 0
                    Dim iSQLLoop As Integer = 0
                    Dim bPassToAdotMulti As Boolean = True

                    ' This loop runs once. Exit For leaves it with bPassToAdotMulti False, and the
                    ' row is dropped right after.
                    For iSQLLoop = 1 To 1
                        ' The EIR is solved from the carrying amount: principal (par, or the
                        ' balloon amount for balloons) plus the net deferral signed by iFlip. For
                        ' example, par 200,000.00 with 2,000.00 net income starts at 198,000.00.
                        ' Without a deferral or without principal, the note rate is used as is.
                        If dEIRPandI = 0 Then
                            Dim sPayment As String = samRecord(2)
                            Dim sAmort2 As String = samRecord(1)

                            Dim dPAmount As Double = 0
                            Dim dFIAmount As Double = dAmortization

                            imError = 0 'Must be reset--due to conversion of variables.
                            If bFASBisBalloon = False Then
                                dPAmount = dParAmount
                            Else
                                dPAmount = samRecord(29)
                            End If

                            imError = 0 'Must be reset--due to conversion of variables.

                            If dFIAmount = 0 Or dPAmount = 0 Then
                                dEIRPandI = CType(samRecord(1), Decimal)
                                imError = 0
                            End If

                            If imError = 0 Then

                                dEIRBeginBalance = dPAmount + (dFIAmount * iFlip)
                                ' For retro records, dRetroArray gets one row per month of the
                                ' term, plus one for an accrued-interest month, plus a final row
                                ' for the end marker and totals. Row 0 holds the start: par in
                                ' column 8, deferral in column 9 and carrying amount in column 10.
                                ' Column 11 holds the note rate and column 12 the EIR, both as
                                ' fractions, and column 18 holds the payment of each month row.
                                If samRecord(56) = "Y" Then
                                    ReDim dRetroArray(CInt(dTerm + 1 + iRetroAccruedInterestMonths), iRetroColumns)
                                    dRetroArray(0, 8) = dParAmount
                                    dRetroArray(0, 9) = dONSum
                                    dRetroArray(0, 10) = dParAmount + (dONSum * iFlip)

                                    Dim mLoop As Integer = 0
                                    samRecord(23) = samRecord(19)
                                    samRecord(3) = sDatePaidToBegin

                                    For mLoop = 0 To UBound(dRetroArray) - 1
                                        dRetroArray(mLoop, 11) = Format(dEIR / 100, "#0.0000000")
                                    Next

                                    ' The rate-change month is cleared on both sides of the EIR
                                    ' call, so the solve starts from the first month and leaves no
                                    ' month behind.
                                    iRateChangeMonth = 0
                                    If iRetroAccruedInterestMonths = 0 Then
                                        dEIRPandI = modfunVALREREL501CalculateNewEIR(-1, "")
                                    Else
                                        dEIRPandI = modfunVALREREL501CalculateNewEIR(-1, "")
                                    End If
                                    iRateChangeMonth = 0

                                    ' Row 0 gets the EIR rounded to five decimals of a percent.
                                    ' The month rows get the unrounded value at seven decimals of
                                    ' a fraction.
                                    Dim dDAConstant As Double = Format(dEIRPandI, "#0.00000")
                                    dRetroArray(0, 11) = dEIR / 100
                                    dRetroArray(0, 12) = dDAConstant / 100
                                    For mLoop = 1 To UBound(dRetroArray) - 1
                                        dRetroArray(mLoop, 11) = Format(dEIR / 100, "#0.0000000")
                                        dRetroArray(mLoop, 12) = Format(dEIRPandI / 100, "#0.0000000")
                                        dRetroArray(mLoop, 18) = samRecord(2)
                                    Next

                                Else
                                    ' Non-retro loans are solved by modfunFASBCalculateMonthlyEIR
                                    ' from the carrying amount, the period count, the payment and
                                    ' the cycle.
                                    dEIRPandI = modfunFASBCalculateMonthlyEIR(dEIRBeginBalance, dTempLastPeriodNo, sPayment, samRecord(20))
                                End If
                            End If

                            ' A value below -9999 is the solver's failure signal. A failure logs
                            ' the inputs, plus the reason when known, and drops the loan; a
                            ' success stores the EIR with five decimals in field 16.
                            If dEIRPandI < -9999 Then
                                imError = 1 'otherwise continue the FASB imports
                                sEIRErrorReason = "EIR calculation produced an error or a value less than zero."
                            End If

                            If imError <> 0 Then
                                imError = 0
                                alFASBErrors.Add(sErrorRow & " Can not calculate EIR using Amount:" & Format(dPAmount, "#,##0.00") & "  Payment:" & sPayment & "  Rate:" & sAmort2 & "  Term:" & Format(dTempLastPeriodNo, "#,##0.00"))
                                If sEIRErrorReason <> "" Then alFASBErrors.Add("     Error message: " & sEIRErrorReason)
                                bPassToAdotMulti = False
                                Exit For
                            Else
                                samRecord(16) = Format(dEIRPandI, "#0.00000")

                            End If


                        End If
                    Next

                    If bPassToAdotMulti = False Then Exit For


                    ' In multiple-fee mode, first-pass retro file rows get no schedule here. Their
                    ' packed pre-amortization copies are queued at alVALREREL10GroupPaydowns and handed
                    ' to the multiple-fees step at the end.
                    If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                        ' In multiple-fee mode, a first-pass retro file row gets no monthly loop
                        ' here, only the closing fields.
                        If samRecord(56) = "Y" Then
                            If bisThisAFile = True Then

                                If bVALREREL10RecordsAreSamRecords = False Then
                                    bZeroAmort = True
                                End If
                            End If
                        End If
                    End If

                    ' When accrual would start after the calc-through month, nothing is amortized
                    ' yet. The exception is a payoff date in field 36 on or before that month; the
                    ' schedule then runs from the payoff date, so the payoff month is still
                    ' booked.
                    If modDateYYMM(sDatePaidToBegin) > modDateYYMM(sFASBCalcThruDate) Then
                        bZeroAmort = True

                        If Trim(samRecord(36)) <> "" Then
                            Dim sDatePaid As String = Trim(samRecord(36))
                            If modDateYYMM(sDatePaid) <= modDateYYMM(sFASBCalcThruDate) Then
                                bZeroAmort = False
                                sDatePaidToBegin = sDatePaid
                            End If
                        End If

                    End If


                    ' A single-record call also starts at the payoff date when the payoff is no
                    ' later than the normal start month.
                    If bisThisAFile = False Then

                        If Trim(samRecord(36)) <> "" Then
                            Dim sDatePaid As String = Trim(samRecord(36))
                            If modDateYYMM(sDatePaid) <= modDateYYMM(sDatePaidToBegin) Then
                                bZeroAmort = False
                                sDatePaidToBegin = sDatePaid
                            End If

                        End If

                    End If

                    ' Field 23 keeps the original par, while field 19 becomes the running balance
                    ' below.
                    samRecord(23) = samRecord(19)


                    If bZeroAmort = False Then

                        Dim dTempTerm1 As Double = dTerm
                        ' dDateNow is the first of the start month, and for non-retro loans it
                        ' ends one month after the date modfunFASBCreateFirstPaidToDate returned.
                        ' For days past the 15th the start was already moved above; otherwise it
                        ' is moved here. Monthly loans compare it with sDateNow to find payment
                        ' months.
                        Dim dDateNow As String = sDatePaidToBegin.Substring(0, 2) & "/01/" & sDatePaidToBegin.Substring(6, 4)
                        Dim dTempRegularP As Double = dPandIAmount

                        If Not (dDayNow > 15) AndAlso samRecord(56) <> "Y" Then
                            dDateNow = ChangeDateToMDY(modAddTime(modGetDate(dDateNow, True), 1, 1))
                        End If

                        ' From here on dDayNow is 30, so note-rate and EIR interest use a 30/360
                        ' month.
                        dDayNow = 30

                        ' Two balances run side by side. The principal balance accrues at the note
                        ' rate dEIRPerDay, a fraction such as 0.06. The carrying amount, principal
                        ' plus signed deferral, accrues at the EIR dEIRPerDayEnd.
                        Dim dBeginBalance As Double = dParAmount
                        Dim dEndBalance As Double = dBeginBalance + (dONSum * iFlip)
                        Dim dEIRPerDay As Double = samRecord(1) / 100
                        Dim dEIRPerDayEnd As Double = samRecord(16) / 100

                        ' Bi-weekly loans get no monthly rows. They take the branch at the end
                        ' that adds an empty list.
                        Dim bltr_Make_ADotMulti_One_Row As Boolean = False
                        If samRecord(20) = "26" Then bltr_Make_ADotMulti_One_Row = True

                        If bltr_Make_ADotMulti_One_Row = False Then

                            Dim dINTBegin As Double = 0
                            Dim dINTEnd As Double = 0
                            Dim dTermDays As Double = 360
                            Dim dPaymentApplied As Double = 0
                            Dim dINTExpAmort As Double = 0
                            Dim dTotalSLAmort As Double = 0
                            Dim dSLInt As Double = 0
                            Dim dSLExp As Double = 0
                            dPeriodNo = 0
                            iRateChangeMonth = 0

                            Dim dAccumVariance As Double = 0
                            Dim dParPayDownAmount As Double = 0
                            Dim dPayoffThisAmount As Double = 0

                            ' For retro records, the month-by-month paydowns, balances and rate
                            ' changes are rebuilt from fields 57, 58 and 59, which are
                            ' smdot-joined with slot 0 as a placeholder. They are then merged with
                            ' the PAYDOWNS, BALANCES and CHANGES sections, looked up by loan ID
                            ' and month. iRetroViewWhichSchedule 9999 skips the fill.
                            If samRecord(56) = "Y" Then

                                ReDim dRetroParPaydowns(CInt(dTempTerm1))
                                ReDim dRetroParBalances(CInt(dTempTerm1))
                                ReDim sRetroRateChanges(CInt(dTempTerm1))

                                If iRetroViewWhichSchedule <> 9999 Then
                                    Dim sAllPaydowns() As String = Split(samRecord(57), smdot, -1, CompareMethod.Text)
                                    Dim sAllBalances() As String = Split(samRecord(58), smdot, -1, CompareMethod.Text)
                                    Dim sAllChanges() As String = Split(samRecord(59), smdot, -1, CompareMethod.Text)
                                    Dim bStopProcessVALREREL10 As Boolean = False

                                    ' dSeedDate advances one month per column from the original
                                    ' begin date, so column n is matched with month n of the loan.
                                    Dim dSeedDate As Date = modGetDate(sRetroOriginalSamBeginDate, True)

                                    Dim iArrayLoop As Integer = 0
                                    Dim iColumnsUsed As Integer = CInt(dTempTerm1)
                                    ' Only as many months as iRetroViewScheduleShowMaxPaydownsRow
                                    ' allows are filled. Later months keep the zeros of the fresh
                                    ' arrays.
                                    If iRetroViewScheduleShowMaxPaydownsRow < iColumnsUsed Then iColumnsUsed = iRetroViewScheduleShowMaxPaydownsRow
                                    For iArrayLoop = 1 To iColumnsUsed
                                        dRetroParPaydowns(iArrayLoop) = 0
                                        dRetroParBalances(iArrayLoop) = 0
                                        sRetroRateChanges(iArrayLoop) = ""
                                        If samRecord(57) <> "" Then
                                            If UBound(sAllPaydowns) >= iArrayLoop Then
                                                dRetroParPaydowns(iArrayLoop) = CType(sAllPaydowns(iArrayLoop), Double)
                                            End If
                                        End If
                                        If samRecord(58) <> "" Then
                                            If UBound(sAllBalances) >= iArrayLoop Then
                                                dRetroParBalances(iArrayLoop) = CType(sAllBalances(iArrayLoop), Double)
                                            End If
                                        End If
                                        If samRecord(59) <> "" Then
                                            If UBound(sAllChanges) >= iArrayLoop Then
                                                sRetroRateChanges(iArrayLoop) = sAllChanges(iArrayLoop)
                                            End If
                                        End If

                                        ' A section paydown may fill an empty month but may not
                                        ' replace one taken from the MY PAYDOWNS row. A month may
                                        ' also not hold both a paydown and a balance change from
                                        ' either source. Any conflict logs the column and month,
                                        ' stops the fill, and drops the loan at NextRecord.
                                        If alFASBLoanPaydownNumbers.Count > 0 Then
                                            Dim sPaydownLoanNoDate As String = ""
                                            Dim sPaydownDate As String = ChangeDateToMDY(dSeedDate)
                                            sPaydownLoanNoDate = modfunGetRetroPaydownAmountFromFASBarray(samRecord(30), sPaydownDate)
                                            If sPaydownLoanNoDate <> "" Then
                                                If dRetroParPaydowns(iArrayLoop) <> 0 Then
                                                    alFASBErrors.Add(sErrorRow & " A PAYDOWN in column " & modfunGetSSColumn(iArrayLoop + 1) & " aleady exists and can not be replaced by a subsequent Paydown in " & modfunGetAlphaMonthTickYear(sPaydownDate))
                                                    bStopProcessVALREREL10 = True
                                                    Exit For
                                                End If

                                                Dim dPaydownFromSheet As Double = CType(sPaydownLoanNoDate, Double)
                                                ' A zero amount from the section leaves the month as
                                                ' it was.
                                                If dPaydownFromSheet <> 0 Then
                                                    dRetroParPaydowns(iArrayLoop) = dPaydownFromSheet
                                                End If
                                            End If
                                            If dRetroParPaydowns(iArrayLoop) <> 0 And dRetroParBalances(iArrayLoop) <> 0 Then
                                                alFASBErrors.Add(sErrorRow & " Error in column " & modfunGetSSColumn(iArrayLoop + 1) & ".  Paydown AND BALANCE change are not permitted in the same month: " & modfunGetAlphaMonthTickYear(sPaydownDate))
                                                bStopProcessVALREREL10 = True
                                                Exit For
                                            End If
                                            Dim dBalanceFromSheet As Double = 0
                                            sPaydownLoanNoDate = modfunGetRetroBalanceAmountFromFASBarray(samRecord(30), sPaydownDate)
                                            If sPaydownLoanNoDate <> "" Then dBalanceFromSheet = CType(sPaydownLoanNoDate, Double)
                                            If dRetroParPaydowns(iArrayLoop) <> 0 And dBalanceFromSheet <> 0 Then
                                                alFASBErrors.Add(sErrorRow & " Error in column " & modfunGetSSColumn(iArrayLoop + 1) & ".  Paydown AND BALANCE change are not permitted in the same month: " & modfunGetAlphaMonthTickYear(sPaydownDate))
                                                bStopProcessVALREREL10 = True
                                                Exit For
                                            End If
                                        End If
                                        ' Balance changes from the BALANCES section follow the
                                        ' same rules and are checked again against section
                                        ' paydowns for the month.
                                        If alFASBLoanBalanceNumbers.Count > 0 Then
                                            Dim sPaydownLoanNoDate As String = ""
                                            Dim sPaydownDate As String = ChangeDateToMDY(dSeedDate)
                                            sPaydownLoanNoDate = modfunGetRetroBalanceAmountFromFASBarray(samRecord(30), sPaydownDate)
                                            Dim dBalanceFromSheet As Double = 0
                                            If sPaydownLoanNoDate <> "" Then

                                                If dRetroParBalances(iArrayLoop) <> 0 Then
                                                    alFASBErrors.Add(sErrorRow & " A BALANCE in column " & modfunGetSSColumn(iArrayLoop + 1) & " aleady exists and can not be replaced by a subsequent BALANCE change in " & modfunGetAlphaMonthTickYear(sPaydownDate))
                                                    bStopProcessVALREREL10 = True
                                                    Exit For
                                                End If

                                                dBalanceFromSheet = CType(sPaydownLoanNoDate, Double)
                                                If dBalanceFromSheet <> 0 Then
                                                    dRetroParBalances(iArrayLoop) = dBalanceFromSheet
                                                End If

                                            End If
                                            If dRetroParPaydowns(iArrayLoop) <> 0 And dRetroParBalances(iArrayLoop) <> 0 Then
                                                alFASBErrors.Add(sErrorRow & " Error in column " & modfunGetSSColumn(iArrayLoop + 1) & ".  Paydown AND BALANCE change are not permitted in the same month: " & modfunGetAlphaMonthTickYear(sPaydownDate))
                                                bStopProcessVALREREL10 = True
                                                Exit For
                                            End If

                                            dBalanceFromSheet = 0
                                            sPaydownLoanNoDate = modfunGetRetroPaydownAmountFromFASBarray(samRecord(30), sPaydownDate)
                                            Dim dPaydownFromSheet As Double = 0
                                            If sPaydownLoanNoDate <> "" Then dPaydownFromSheet = CType(sPaydownLoanNoDate, Double)
                                            If dRetroParBalances(iArrayLoop) <> 0 And dPaydownFromSheet <> 0 Then
                                                alFASBErrors.Add(sErrorRow & " Error in column " & modfunGetSSColumn(iArrayLoop + 1) & ".  Paydown AND BALANCE change are not permitted in the same month: " & modfunGetAlphaMonthTickYear(sPaydownDate))
                                                bStopProcessVALREREL10 = True
                                                Exit For
                                            End If

                                        End If
                                        ' A rate change from the CHANGES section fills an empty
                                        ' month, stored as a five-decimal percent. A change
                                        ' already present in that month is an error.
                                        If alFASBLoanRateChangeNumbers.Count > 0 Then
                                            Dim sChangeLoanNoDate As String = ""
                                            Dim sChangeMonth As String = ChangeDateToMDY(dSeedDate)
                                            sChangeLoanNoDate = modfunGetRetroRateChangeFromFASBarray(samRecord(30), sChangeMonth)
                                            If sChangeLoanNoDate <> "" Then
                                                If sRetroRateChanges(iArrayLoop) <> "" Then
                                                    alFASBErrors.Add(sErrorRow & " A RATE change in column " & modfunGetSSColumn(iArrayLoop + 1) & " aleady exists and can not be replaced by a subsequent rate change on " & ShowAnyDate(sChangeMonth) & ".")
                                                    bStopProcessVALREREL10 = True
                                                    Exit For
                                                End If

                                                Dim dRateChangeFromSheet As Double = CType(sChangeLoanNoDate, Double)
                                                If dRateChangeFromSheet <> 0 Then
                                                    sRetroRateChanges(iArrayLoop) = Format(dRateChangeFromSheet, "#0.00000")
                                                End If
                                            End If
                                        End If

                                        ' The seed date moves on whether or not anything was
                                        ' found, so columns stay aligned with months.
                                        dSeedDate = modAddTime(dSeedDate, 1, 1)

                                    Next
                                    ' A conflict drops the loan before any month is booked.
                                    If bStopProcessVALREREL10 = True Then GoTo NextRecord
                                End If
                            Else
                                'redimension array back to pre-501 retro format
                                If bmVALREREL501Retro = True Then
                                    If UBound(dRetroArray) > 1 Then
                                        ReDim dRetroArray(1, 1)
                                        ReDim dRetroParPaydowns(1)
                                        ReDim dRetroParBalances(1)
                                        ReDim sRetroRateChanges(1)
                                    End If
                                End If
                            End If

                            ' The quarterly interim interest and the months since the last payment
                            ' start at zero for each loan.
                            dFASBloansQuarterlyInterimInterest = 0
                            dMonthsPassedForQuarterly = 0
                            Dim bIs365Loan As Boolean = pfunIsThis365Loan(samRecord(51))
                            Dim bAccruedPeriod As Boolean = False
                            iRateChangeMonth = 0

                            ' The loop makes one pass per month, comparing year-month keys from
                            ' modDateYYMM. It runs until the calc-through month is booked or the
                            ' term reaches zero at the bottom.
                            While modDateYYMM(sDatePaidToBegin) <= modDateYYMM(sCalcThruDate)
                                dParPayDownAmount = 0
                                dPayoffThisAmount = 0
                                ' The month after an accrued-interest month returns to the regular
                                ' payment.
                                If bAccruedPeriod = True Then
                                    bAccruedPeriod = False
                                    dTempRegularP = dPandIAmount
                                End If

                                'WHEN RETRO ACCRUED INTEREST DECLARED: RUN THROUGH ONE PERIOD BEFORE STARTING RETRO
                                If iRetroAccruedInterestMonths > 0 And dPeriodNo = 0 Then
                                    bAccruedPeriod = True
                                    dINTBegin = CType(Format(pfunCalculate365InterestForVALREREL501(samRecord(51), samRecord(3), dBeginBalance, dEIRPerDay, 1), "#,##0.00"), Double)
                                    dINTEnd = CType(Format(pfunCalculate365InterestForVALREREL501(samRecord(51), samRecord(3), dEndBalance, dEIRPerDayEnd, 1), "#,##0.00"), Double)

                                    If samRecord(6) = "I" Then
                                        dINTExpAmort = CType(Format(dINTEnd - dINTBegin, "#,##0.00"), Double)
                                    Else
                                        dINTExpAmort = CType(Format(dINTBegin - dINTEnd, "#,##0.00"), Double)
                                    End If
                                    If dINTExpAmort < 0 Then dINTExpAmort = dINTExpAmort * -1

                                    dTempRegularP = dINTBegin
                                    dTempTerm1 += 1
                                    dRetroArray(1, 18) = dINTBegin

                                End If
                                smVALREREL10AccrualMonth = sDatePaidToBegin

                                Dim dPrincipalApplied As Double = 0
                                Dim dInterestApplied As Double = 0
                                dFeesToPrinciple = 0
                                dMonthCount = dMonthCount + 1
                                dPeriodNo = dPeriodNo + 1
                                dPaymentApplied = 0
                                dINTExpAmort = 0
                                dSLInt = 0
                                dSLExp = 0
                                samRecord(37) = "0.00"
                                samRecord(38) = "0.00"
                                samRecord(39) = ""
                                Dim bFeesAmortApplied As Boolean = False
                                Dim bFeesAlreadyAmortized As Boolean = False
                                ' Field 36 is a payoff date. From the month it is reached, the
                                ' whole balance is paid as principal, and both balances and the
                                ' term drop to zero, so the remaining deferral is recognized at
                                ' term end. The loan ID gets a single trailing *.
                                ' bFeesAlreadyAmortized marks a payoff in the calc-through month,
                                ' which keeps that month's figures from being zeroed below.
                                Dim sFeesDate As String = Trim(samRecord(36))

                                If sFeesDate <> "" Then
                                    If modDateYYMM(sFeesDate) <= modDateYYMM(sDatePaidToBegin) Then
                                        bFeesAmortApplied = True
                                        If modDateYYMM(sFeesDate) = modDateYYMM(sCalcThruDate) Then bFeesAlreadyAmortized = True
                                    End If
                                End If

                                If bFeesAmortApplied = True Then
                                    dPaymentApplied = dBeginBalance
                                    dBeginBalance = 0
                                    dEndBalance = 0
                                    dTempTerm1 = 0
                                    dSLInt = 0
                                    dSLExp = 0
                                    dInterestApplied = 0
                                    dPrincipalApplied = dPaymentApplied
                                    dDateNow = samRecord(36)
                                    If InStr(samRecord(30), "*") = 0 Then
                                        samRecord(30) = samRecord(30) & "*"
                                    End If
                                    dVALREREL310CurrentBalance = 0
                                    dVALREREL310CurrentBalanceDate = ""
                                Else
                                    ' With dDayNow held at 30, this branch runs for every month
                                    ' that is not a payoff month.
                                    If dDayNow > 0 AndAlso Not (dTempTerm1 > dBegTerm And dDayNow <> 30) Then
                                        dTermDays = 360
                                        dDayNow = 30
                                        ' For retro records outside multiple-fee mode, the paydown
                                        ' or balance change due this month is looked up before
                                        ' interest. One that would take the balance to zero or
                                        ' below becomes a payoff of the whole balance; with
                                        ' 10,000.00 owed, a 12,000.00 paydown becomes a payoff of
                                        ' 10,000.00.
                                        If bAccruedPeriod = False AndAlso bmVALREREL10CreateMultipleRecordsForMultipleFees = False AndAlso samRecord(56) = "Y" _
                                            AndAlso iRetroViewWhichSchedule <> 9999 AndAlso dTempTerm1 > 1 Then
                                            Dim dParPayDownAmountOrBalanceChange As Double = 0
                                            If CInt(dPeriodNo) <= iRetroViewScheduleShowMaxPaydownsRow Then
                                                dParPayDownAmountOrBalanceChange = pfunGetRetroPaydownOrBalanceChange(CInt(dPeriodNo) - iRetroAccruedInterestMonths, dBeginBalance)
                                            End If
                                            If dParPayDownAmountOrBalanceChange <> 0 AndAlso dBeginBalance - dParPayDownAmountOrBalanceChange <= 0 Then
                                                dParPayDownAmountOrBalanceChange = 0
                                                dParPayDownAmount = 0
                                                dPayoffThisAmount = dBeginBalance
                                            End If
                                        End If
                                        If bAccruedPeriod = False Then
                                            ' Interest is computed on both balances. 365-day loans
                                            ' use the 365 helpers, and the retro one also gets the
                                            ' period number. Other loans use balance × rate × 30 /
                                            ' 360 in cents: 100,000.00 × 0.06 gives 500.00 at the
                                            ' note rate, and 98,000.00 × 0.065 gives 530.83 at the
                                            ' EIR. When field 53 is filled, no interest accrues.
                                            If Trim(samRecord(53)) = "" Then
                                                If bIs365Loan = True Then
                                                    If samRecord(56) = "Y" Then
                                                        dINTBegin = pfunCalculate365InterestForVALREREL501(samRecord(51), sDatePaidToBegin, dBeginBalance, dEIRPerDay, CInt(dPeriodNo))
                                                        dINTEnd = pfunCalculate365InterestForVALREREL501(samRecord(51), sDatePaidToBegin, dEndBalance, dEIRPerDayEnd, CInt(dPeriodNo))
                                                    Else
                                                        dINTBegin = pfunCalculate365Interest(samRecord(51), sDatePaidToBegin, dBeginBalance, dEIRPerDay)
                                                        dINTEnd = pfunCalculate365Interest(samRecord(51), sDatePaidToBegin, dEndBalance, dEIRPerDayEnd)
                                                    End If
                                                Else
                                                    dINTBegin = CType(Format(dBeginBalance * dEIRPerDay * dDayNow / dTermDays, "#,##0.00"), Double)
                                                    dINTEnd = CType(Format(dEndBalance * dEIRPerDayEnd * dDayNow / dTermDays, "#,##0.00"), Double)
                                                    smLoanNumeratorDenominator = "30360"
                                                End If
                                            Else
                                                dINTBegin = 0
                                                dINTEnd = 0
                                            End If
                                        End If

                                        ' For retro records, interest is capped at the month's
                                        ' payment. For interest-only loans, the payment is set to
                                        ' the interest instead.
                                        If samRecord(56) = "Y" Then 'ADJUSTMENT TO FIX PARTIAL MONTH BEGIN
                                            If bEIRIsZERO = False Then
                                                If dINTBegin > dTempRegularP Then
                                                    dINTBegin = dTempRegularP
                                                End If
                                            Else
                                                dTempRegularP = dINTBegin
                                            End If
                                        End If
                                        dINTBegin = CType(Format(dINTBegin, "#,##0.00"), Double)
                                        dINTEnd = CType(Format(dINTEnd, "#,##0.00"), Double)

                                        ' dSLInt and dSLExp hold this month's two interest
                                        ' figures. They are written into field 22 and used for the
                                        ' amortization just below.
                                        dSLInt += dINTBegin
                                        dSLExp += dINTEnd
                                        If bEIRIsZERO = True Then
                                            dTempRegularP = dINTBegin
                                        End If
                                        ' What is left of the payment after interest is the
                                        ' principal due if this is a payment month: 1,110.21 −
                                        ' 500.00 = 610.21.
                                        dTempRegularP = dTempRegularP - dINTBegin
                                        dPaymentApplied += dINTBegin
                                        dInterestApplied += dINTBegin

                                        ' Amortization is the gap between the two interest
                                        ' figures, signed by type. Income loans take EIR interest
                                        ' minus note interest, and cost loans take the reverse.
                                        ' With the figures above, an income loan amortizes 530.83
                                        ' − 500.00 = 30.83.
                                        If samRecord(53) = "" Then
                                            If samRecord(6) = "I" Then
                                                dINTExpAmort = CType(Format(dSLExp - dSLInt, "#,##0.00"), Double)
                                            Else
                                                dINTExpAmort = CType(Format(dSLInt - dSLExp, "#,##0.00"), Double)
                                            End If

                                        Else
                                            ' Field 53 = SL replaces the interest method with a
                                            ' straight-line figure. The record is packed away and
                                            ' rebuilt as a one-line fee record: fee in field 4, no
                                            ' par, cycle 0, end date 12/31/2199. The form's
                                            ' single-record calculation runs it for this month,
                                            ' and its amortization is read from field 24. The
                                            ' packed record is then restored, so only dINTExpAmort
                                            ' survives, and any failure leaves it at 0.
                                            If UCase(samRecord(53)) = "SL" Then
                                                Dim sShipAway As String = modPack()
                                                samRecord(3) = sDateNowSave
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
                                                amCF(1) = sDatePaidToBegin
                                                amCF(2) = sDatePaidToBegin

                                                Try
                                                    ModForm.qsubCalcOneRecord(1)
                                                    ModForm.qsubUpdateSamRecord()

                                                    dINTExpAmort = samRecord(24)
                                                Catch ex As Exception
                                                    ex.ToString()
                                                End Try
                                                modUnpack(sShipAway)

                                            End If
                                        End If

                                        ' The amount is made positive and capped at the
                                        ' unamortized deferral, so the deferral never goes below
                                        ' zero. With 20.00 left, a computed 30.83 books 20.00.
                                        If dINTExpAmort < 0 Then dINTExpAmort = dINTExpAmort * -1
                                        If dINTExpAmort > dONSum Then dINTExpAmort = dONSum
                                        dTotalSLAmort += dINTExpAmort
                                        dONSum = dONSum - dINTExpAmort
                                    End If
                                    ' Balloon terms count down here every month. Other loans count
                                    ' down after the payment decision below, in both kinds of
                                    ' month.
                                    If bFASBisBalloon = True Then
                                        dTempTerm1 = dTempTerm1 - 1
                                        If dMonthlyBalloonMonthsRemaining > 0 Then dMonthlyBalloonMonthsRemaining -= 1
                                    End If
                                    ' bEndBalIsZero marks a payment month. Monthly loans with
                                    ' fixed principal in field 52 pay every 12 / field 44 months
                                    ' by count, so field 44 = 4 pays every third month. Other
                                    ' monthly loans pay when dDateNow reaches the month of the
                                    ' next payment date. Other cycles pay every 12 /
                                    ' payments-per-year months, so quarterly loans pay in months
                                    ' 3, 6, 9 and so on.
                                    Dim bEndBalIsZero As Boolean = False
                                    Dim sPayCycle As String = samRecord(20)
                                    Select Case sPayCycle
                                        Case "12" 'monthly
                                            If CType(samRecord(52), Double) > 0 Then
                                                If dMonthCount Mod (12 / CType(samRecord(44), Double)) = 0 Then
                                                    bEndBalIsZero = True
                                                End If
                                            Else
                                                If modDateYYMM(dDateNow) = modDateYYMM(sDateNow) Then
                                                    bEndBalIsZero = True

                                                End If
                                            End If
                                        Case Else
                                            If dMonthCount Mod (12 / CType(samRecord(20), Double)) = 0 Then bEndBalIsZero = True

                                    End Select

                                    'PRIOR ROW TOTAL PAYDOWNS
                                    If bEndBalIsZero = True Then
                                        ' Field 52 is a fixed principal payment, and a value below
                                        ' 1 is a share of the balance: 0.02 of 50,000.00 pays
                                        ' 1,000.00. In an accrued-interest month it pays nothing.
                                        Dim PandI52 As Double = samRecord(52)
                                        If PandI52 > 0 Then
                                            If PandI52 < 1 Then
                                                PandI52 = Format(dBeginBalance * PandI52, "#,##0.00")
                                            End If
                                            If bAccruedPeriod = True Then
                                                dTempRegularP = 0
                                            Else
                                                dTempRegularP = PandI52
                                            End If
                                        End If

                                        ' Principal is capped at the balance. Paying the balance
                                        ' off sets the term to zero, so the loop ends after this
                                        ' month.
                                        If dTempRegularP > dBeginBalance Then
                                            dTempRegularP = dBeginBalance
                                            dTempTerm1 = 0
                                        End If

                                        dPaymentApplied += dTempRegularP
                                        ' The balance drops by the principal rounded to cents, and
                                        ' the balance itself is rounded again below so no
                                        ' fractions build up.
                                        dBeginBalance = dBeginBalance - CType(Format(dTempRegularP, "#,##0.00"), Double)
                                        ' A payoff found for this month clears the balance and
                                        ' books no regular principal.
                                        If dPayoffThisAmount <> 0 Then
                                            dTempRegularP = 0
                                            dBeginBalance = 0
                                        End If
                                        dFeesToPrinciple += dTempRegularP
                                        dPrincipalApplied += dTempRegularP
                                        dFASBloansQuarterlyInterimInterest = 0
                                        dMonthsPassedForQuarterly = 0
                                        dBeginBalance = CType(Format(dBeginBalance, "#,##0.00"), Double)
                                        ' A zero balance recognizes all remaining deferral in this
                                        ' month.
                                        If dBeginBalance = 0 Then
                                            dTempTerm1 = 0
                                            dINTExpAmort += dONSum
                                            dTotalSLAmort += dONSum
                                            dONSum = 0
                                        ElseIf bmVALREREL310IsActive AndAlso dVALREREL310CurrentBalance > 0 AndAlso dVALREREL310CurrentBalanceDate <> "" _
                                            AndAlso modDateYYMM(dVALREREL310CurrentBalanceDate) = modDateYYMM(sDatePaidToBegin) Then
                                            ' With balance updates active, a positive current
                                            ' balance dated in this month calls
                                            ' psubVALREREL310CreatePaydownRow with the schedule
                                            ' balance and the imported one. If the imported rate
                                            ' differs from the note rate at five decimals, the
                                            ' change is registered for the loan and month. A
                                            ' CHANGES row (loan ID, balance date, four empty
                                            ' fields, rate) is then added, with the header written
                                            ' once before the first row.
                                            psubVALREREL310CreatePaydownRow(dBeginBalance, dVALREREL310CurrentBalance, UCase(samRecord(30)), dVALREREL310CurrentBalanceDate, CInt(dPeriodNo))

                                            'first check if I imported a new rate effective this month
                                            'If so, add that to the quarterly loans rate changes array
                                            Dim dNewRate As Double = CType(dVALREREL310CurrentRate, Double)
                                            If Format(dEIRPerDay, "#0.00000") <> Format(dNewRate / 100, "#0.00000") Then
                                                alFASBLoanRateChangeNumbers.Add(UCase(samRecord(30)) & smdot & modDateYYMM(dVALREREL310CurrentRateDate))
                                                alFASBLoanRateChangeRates.Add(Format(dNewRate, "#0.00000"))
                                                Dim sRCA As String = UCase(samRecord(30)) & cmChar
                                                sRCA = sRCA & dVALREREL310CurrentBalanceDate & cmChar
                                                sRCA = sRCA & cmChar
                                                sRCA = sRCA & cmChar
                                                sRCA = sRCA & cmChar
                                                sRCA = sRCA & cmChar
                                                sRCA = sRCA & Format(Format(dNewRate, "#0.00000"), "")

                                                If al310MasterFilePriorMonthCHANGES.Count = 0 Then al310MasterFilePriorMonthCHANGES.Add("CHANGES")

                                                al310MasterFilePriorMonthCHANGES.Add(sRCA)
                                            End If
                                        End If

                                        ' After a payment, the carrying amount is rebuilt from the
                                        ' new balance and the remaining deferral. The regular
                                        ' payment is restored and the next payment date moves one
                                        ' cycle.
                                        dEndBalance = CType(Format(dBeginBalance + (dONSum * iFlip), "#,##0.00"), Double)
                                        dTempRegularP = CType(Format(dPandIAmount, "#,##0.00"), Double)
                                        sDateNow = modfunFASBBumpPaidToDate(sDateNow, samRecord(20))

                                        If dTempTerm1 > 0 Then
                                            If bFASBisBalloon = False Then
                                                dTempTerm1 = dTempTerm1 - 1
                                            End If
                                            dPeriodsRemaining = dPeriodsRemaining - 1
                                        End If
                                    Else
                                        ' In other months, interest is added to the interim carry
                                        ' between quarterly payments (except for interest-only
                                        ' loans), and the months-since-payment count grows.
                                        If bEIRIsZERO = False Then
                                            dFASBloansQuarterlyInterimInterest += dINTBegin
                                        End If
                                        dMonthsPassedForQuarterly += 1
                                        If bmVALREREL310IsActive AndAlso dVALREREL310CurrentBalance > 0 AndAlso dVALREREL310CurrentBalanceDate <> "" _
                                            AndAlso modDateYYMM(dVALREREL310CurrentBalanceDate) = modDateYYMM(sDatePaidToBegin) Then
                                            ' This is the same balance and rate update as in a
                                            ' payment month, so an imported balance is applied in
                                            ' its own month whatever the cycle.
                                            psubVALREREL310CreatePaydownRow(dBeginBalance, dVALREREL310CurrentBalance, UCase(samRecord(30)), dVALREREL310CurrentBalanceDate, CInt(dPeriodNo))

                                            'first check if I imported a new rate effective this month
                                            'If so, add that to the quarterly loans rate changes array
                                            Dim dNewRate As Double = CType(dVALREREL310CurrentRate, Double)
                                            If Format(dEIRPerDay, "#0.00000") <> Format(dNewRate / 100, "#0.00000") Then
                                                alFASBLoanRateChangeNumbers.Add(UCase(samRecord(30)) & smdot & modDateYYMM(dVALREREL310CurrentRateDate))
                                                alFASBLoanRateChangeRates.Add(Format(dNewRate, "#0.00000"))
                                                Dim sRCA As String = UCase(samRecord(30)) & cmChar
                                                sRCA = sRCA & dVALREREL310CurrentBalanceDate & cmChar
                                                sRCA = sRCA & cmChar
                                                sRCA = sRCA & cmChar
                                                sRCA = sRCA & cmChar
                                                sRCA = sRCA & cmChar
                                                sRCA = sRCA & Format(Format(dNewRate, "#0.00000"), "")

                                                If al310MasterFilePriorMonthCHANGES.Count = 0 Then al310MasterFilePriorMonthCHANGES.Add("CHANGES")

                                                al310MasterFilePriorMonthCHANGES.Add(sRCA)
                                            End If
                                        End If

                                        ' A payoff in a month without a regular payment also
                                        ' clears the balance and recognizes the rest of the
                                        ' deferral.
                                        If dPayoffThisAmount <> 0 Then dBeginBalance = 0
                                        If dBeginBalance = 0 Then
                                            dTempTerm1 = 0
                                            dINTExpAmort += dONSum
                                            dTotalSLAmort += dONSum
                                            dONSum = 0
                                        End If
                                        dEndBalance = CType(Format(dBeginBalance + (dONSum * iFlip), "#,##0.00"), Double)
                                        If dTempTerm1 > 0 AndAlso bFASBisBalloon = False Then
                                            dTempTerm1 = dTempTerm1 - 1
                                        End If
                                    End If

                                    If bEndBalIsZero = True Then
                                        dFASBloansQuarterlyInterimInterest = 0
                                        dMonthsPassedForQuarterly = 0
                                    End If
                                End If

                                ' Field 22 describes the month as month\note-rate interest\EIR
                                ' interest\day-count basis. The basis text is cleared after use,
                                ' so a later month starts blank unless it is set again.
                                samRecord(22) = modfunGetAlphaMonthTickYear(sDatePaidToBegin)

                                samRecord(22) = samRecord(22) & "\" & Format(dSLInt, "#,##0.00")

                                samRecord(22) = samRecord(22) & "\" & Format(dSLExp, "#,##0.00")

                                samRecord(22) = samRecord(22) & "\" & smLoanNumeratorDenominator
                                smLoanNumeratorDenominator = ""

                                Dim dReverseDeferral As Double = 0
                                ' At term end, any unamortized deferral is recognized and a
                                ' balloon pays off its balance.
                                If dTempTerm1 = 0 Then

                                    If dONSum > 0 Then
                                        dINTExpAmort = dINTExpAmort + dONSum
                                        dTotalSLAmort += dONSum
                                        dONSum = 0
                                    End If

                                    If bFASBisBalloon = True Then
                                        dPaymentApplied += dBeginBalance
                                        dPrincipalApplied += dBeginBalance
                                        dBeginBalance = 0
                                        dEndBalance = 0
                                    End If

                                    dEndBalance = dBeginBalance + (dONSum * iFlip)
                                    ' For a non-retro loan that ended on or before the
                                    ' calc-through month, the ended month's amounts are zeroed.
                                    ' This does not apply when that month is the open-ended
                                    ' 12/31/2199 or when the payoff fell in the calc-through
                                    ' month. Field 22 then reports the calc-through month with
                                    ' zero interest, and dReverseDeferral keeps the amortization
                                    ' for the graph.
                                    If samRecord(56) <> "Y" Then
                                        If modDateYYMM(dDateNow) <= modDateYYMM(sCalcThruDate) Then
                                            If sCalcThruDate <> "12/31/2199" Then
                                                If bFeesAlreadyAmortized = False Then
                                                    If bmGraphAccumulateData = True Then dReverseDeferral = dINTExpAmort

                                                    dINTExpAmort = 0
                                                    dPaymentApplied = 0
                                                    dBeginBalance = 0
                                                    samRecord(22) = modfunGetAlphaMonthTickYear(sCalcThruDate) & "\0.00\0.00"
                                                    dFeesToPrinciple = 0
                                                End If
                                            End If
                                        End If
                                    End If

                                End If


                                ' Fields 19, 27 and 24 take the month's principal balance,
                                ' carrying amount and amortization.
                                samRecord(19) = Format(dBeginBalance, "#,##0.00")
                                samRecord(27) = Format(dEndBalance, "#,##0.00")
                                samRecord(24) = Format(dINTExpAmort, "#,##0.00")

                                Try
                                    ' For graph totals, imG1 is the month count from this month to
                                    ' the calc-through date. A month 3 months back lands in bucket
                                    ' imGraphPeriodInMonths − 3, and months further back than the
                                    ' graph period are left out. Cost amounts (type E) are
                                    ' subtracted and others added, with bucket 0 holding the
                                    ' total. Any error here is ignored.
                                    If bmGraphAccumulateData = True AndAlso imGraphPeriodInMonths > 1 Then
                                        Dim imG1 As Integer = modCalcTime(modGetDate(sDatePaidToBegin, True), modGetDate(sCalcThruDate, True), 1)
                                        If imG1 < imGraphPeriodInMonths Then

                                            Select Case UCase(samRecord(6))
                                                Case "E"
                                                    imGraphMonthlyAmounts(imGraphPeriodInMonths - imG1) -= (dINTExpAmort + dReverseDeferral)
                                                    imGraphMonthlyAmounts(0) -= (dINTExpAmort + dReverseDeferral)
                                                    ' Cash paid and note interest go to the second and
                                                    ' third series only for loan IDs with fewer than two
                                                    ' smdiamond separators.
                                                    If UBound(Split(samRecord(30), smdiamond, -1, CompareMethod.Text)) < 2 Then
                                                        imGraphMonthlyAmountsTWO(imGraphPeriodInMonths - imG1) += (dInterestApplied + dPrincipalApplied)
                                                        imGraphMonthlyAmountsTHREE(imGraphPeriodInMonths - imG1) += dInterestApplied
                                                    End If
                                                    imGraphMonthlyAmountsTHREE(imGraphPeriodInMonths - imG1) -= (dINTExpAmort + dReverseDeferral)
                                                Case Else
                                                    imGraphMonthlyAmounts(imGraphPeriodInMonths - imG1) += (dINTExpAmort + dReverseDeferral)
                                                    imGraphMonthlyAmounts(0) += (dINTExpAmort + dReverseDeferral)
                                                    If UBound(Split(samRecord(30), smdiamond, -1, CompareMethod.Text)) < 2 Then
                                                        imGraphMonthlyAmountsTWO(imGraphPeriodInMonths - imG1) += (dInterestApplied + dPrincipalApplied)
                                                        imGraphMonthlyAmountsTHREE(imGraphPeriodInMonths - imG1) += dInterestApplied
                                                    End If
                                                    imGraphMonthlyAmountsTHREE(imGraphPeriodInMonths - imG1) += (dINTExpAmort + dReverseDeferral)
                                            End Select

                                            ' The first month that lands in a bucket labels it as
                                            ' year-month-month name.
                                            If smGraphRowDescriptions(imGraphPeriodInMonths - imG1) = "" Then _
                                            smGraphRowDescriptions(imGraphPeriodInMonths - imG1) = sDatePaidToBegin.Substring(6, 4) & "-" & sDatePaidToBegin.Substring(0, 2) & "-" & modFunGetAlphaMonth(sDatePaidToBegin)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try

                                ' Field 25 is cumulative amortization and field 26 the unamortized
                                ' deferral.
                                samRecord(25) = Format(dTotalSLAmort, "#,##0.00")
                                samRecord(26) = Format(dONSum, "#,##0.00")

                                ' Retro records outside multiple-fee mode fill row dPeriodNo of
                                ' dRetroArray. The columns are: 2 total paid, 3 note interest, 4
                                ' and 13 amortization, 5 EIR interest, 6 scheduled principal, 7
                                ' paydown or payoff, and 8 principal balance. They continue with 9
                                ' deferral, 10 carrying amount, 11 note rate, 12 EIR, 14 booked
                                ' amortization, 15-17 restatement variances and 18 payment.
                                If bmVALREREL10CreateMultipleRecordsForMultipleFees = False AndAlso samRecord(56) = "Y" Then

                                    Dim iTermPlusTmp As Integer = CInt(dPeriodNo)
                                    dParPayDownAmount = 0
                                    ' A paydown or balance change due this month is looked up
                                    ' while more than one period and some balance remain. It goes
                                    ' into column 7 and reduces the principal balance after the
                                    ' scheduled principal.
                                    If bAccruedPeriod = False AndAlso bmVALREREL10CreateMultipleRecordsForMultipleFees = False _
                                        AndAlso iRetroViewWhichSchedule <> 9999 AndAlso (dTempTerm1 > 1 And dBeginBalance > 0) Then
                                        Dim dParPayDownAmountOrBalanceChange As Double = 0
                                        If CInt(dPeriodNo) <= iRetroViewScheduleShowMaxPaydownsRow Then
                                            dParPayDownAmountOrBalanceChange = pfunGetRetroPaydownOrBalanceChange(iTermPlusTmp - iRetroAccruedInterestMonths, dBeginBalance)
                                        End If

                                        If dParPayDownAmountOrBalanceChange <> 0 Then
                                            dParPayDownAmount = dParPayDownAmountOrBalanceChange
                                            dParPayDownAmountOrBalanceChange = 0
                                            dRetroArray(CInt(dPeriodNo), 7) = dParPayDownAmount
                                        End If
                                    End If

                                    If dAccumVariance <> 0 Then dAccumVariance = CType(Format(dAccumVariance, "#,##0.00"), Double)

                                    ' Scheduled principal is what was paid beyond note interest. A
                                    ' payoff covering it is reduced by it, so column 7 holds only
                                    ' the extra amount.
                                    dRetroArray(iTermPlusTmp, 6) = dPaymentApplied - dINTBegin

                                    If dPayoffThisAmount >= dPaymentApplied - dINTBegin Then
                                        dPayoffThisAmount -= (dPaymentApplied - dINTBegin)
                                    End If

                                    dRetroArray(iTermPlusTmp, 2) = dPaymentApplied + dParPayDownAmount + dPayoffThisAmount
                                    dRetroArray(iTermPlusTmp, 3) = dINTBegin
                                    dRetroArray(iTermPlusTmp, 4) = dINTExpAmort
                                    dRetroArray(iTermPlusTmp, 5) = dINTEnd
                                    dRetroArray(iTermPlusTmp, 7) = dParPayDownAmount + dPayoffThisAmount

                                    If dBeginBalance > 0 Then
                                        dBeginBalance = dBeginBalance - dParPayDownAmount
                                    End If

                                    dRetroArray(iTermPlusTmp, 13) = dINTExpAmort
                                    dRetroArray(iTermPlusTmp, 8) = dBeginBalance
                                    dRetroArray(iTermPlusTmp, 9) = dONSum

                                    ' The carrying amount is the principal balance minus the
                                    ' deferral for income, plus it for cost, and 0 once the
                                    ' balance is gone.
                                    dEndBalance = dBeginBalance
                                    If dEndBalance > 0 Then
                                        If samRecord(6) = "I" Then
                                            dEndBalance = dBeginBalance - dONSum
                                        Else
                                            dEndBalance = dBeginBalance + dONSum
                                        End If
                                    End If

                                    dRetroArray(iTermPlusTmp, 10) = dEndBalance

                                    dRetroArray(iTermPlusTmp, 11) = dEIRPerDay

                                    ' Fields 1 and 16 show this row's note rate and EIR as
                                    ' percentages.
                                    samRecord(1) = Format(dRetroArray(iTermPlusTmp, 11) * 100, "#.00000")

                                    samRecord(16) = Format(dRetroArray(iTermPlusTmp, 12) * 100, "#.00000")

                                    dRetroArray(iTermPlusTmp, 14) = dINTExpAmort
                                    dAccumVariance = 0
                                    Dim iRestateLoop As Integer = 0

                                    ' After a paydown with balance and more than one period left,
                                    ' an accelerated loan has its payment re-solved over the
                                    ' periods left. That needs field 61 Y, field 50 not T and no
                                    ' fixed principal; for example, a 60-month term after 12
                                    ' months gives 48 periods. Quarterly-type loans take it from
                                    ' psubAdjustRateDueToRateChange through dNewAdjustedPandI. A
                                    ' negative result keeps the old payment and logs a warning.
                                    If dParPayDownAmount <> 0 Then
                                        If dBeginBalance > 0 Then
                                            If CInt(dTempTerm1) > 1 Then
                                                If samRecord(50) <> "T" AndAlso samRecord(52) = 0 AndAlso samRecord(61) = "Y" Then
                                                    Dim iPeriodsLeft As Double = samRecord(7)
                                                    iPeriodsLeft = iPeriodsLeft - (iTermPlusTmp - iRetroAccruedInterestMonths)
                                                    Dim dNewPandI As Double = dTempRegularP
                                                    If pfunIsFASBQuarterly(samRecord(20)) = False Then
                                                        dNewPandI = modfunFASBCalculatePayment(dBeginBalance, dEIRPerDay * 100, iPeriodsLeft, samRecord(44)) ' currently calculate pandi amount due to paydown
                                                    Else
                                                        'get next payment based on rate that considers they will meet the original eir if nothing changes.
                                                        psubAdjustRateDueToRateChange(bisThisAFile, sErrorRow, dBeginBalance, dEndBalance, dPeriodsRemaining, dTempTerm1, dPandIAmount, bEIRIsZERO, dEIRPerDay, dEIRPerDayEnd)
                                                        dNewPandI = dNewAdjustedPandI
                                                    End If
                                                    If dNewPandI < 0 Then
                                                        alFASBErrors.Add(sErrorRow & "Warning:  Unable to calculate a new Payment due to a Paydown or Balance Change of " _
                                                            & Format(dParPayDownAmount, "#,##0.00") & " in month " & iTermPlusTmp - iRetroAccruedInterestMonths & ", " & modfunGetAlphaMonthTickYear(sDatePaidToBegin) & ".  Will continue at existing payment of " & Format(dPandIAmount, "#,##0.00"))

                                                    Else
                                                        dTempRegularP = dNewPandI
                                                        dPandIAmount = dNewPandI
                                                    End If
                                                End If

                                                Dim iTermPlusXTmp3 As Integer = 0

                                                ' Later rows carry the payment in force. Monthly
                                                ' rows get it copied, and quarterly rows are
                                                ' refilled by psubFillFutureQuarterlyPayments.
                                                If iTermPlusTmp < UBound(dRetroArray) - 1 Then
                                                    If pfunIsFASBQuarterly(samRecord(20)) = False Then
                                                        For iTermPlusXTmp3 = iTermPlusTmp + 1 To UBound(dRetroArray) - 1
                                                            dRetroArray(iTermPlusXTmp3, 18) = Format(dPandIAmount, "#,##0.00")
                                                        Next
                                                    Else
                                                        If samRecord(61) = "Y" Then 'accelerated quarterly pandi just once in quarter
                                                            dRetroArray(iTermPlusTmp, 18) = dRetroArray(iTermPlusTmp, 3) + dRetroArray(iTermPlusTmp, 6)
                                                            psubFillFutureQuarterlyPayments(dEIRPerDay, dTempRegularP, dBeginBalance, sDatePaidToBegin, iTermPlusTmp)
                                                            dTempRegularP = dTempRegularP - dFASBloansQuarterlyInterimInterest
                                                        Else 'slightly-accelerated quarterly curr qtr int and int accum in prior qtrs added to pandi amount
                                                            dRetroArray(iTermPlusTmp, 18) = dRetroArray(iTermPlusTmp, 3) + dRetroArray(iTermPlusTmp, 6)
                                                            psubFillFutureQuarterlyPayments(dEIRPerDay, dTempRegularP + dFASBloansQuarterlyInterimInterest, dBeginBalance, sDatePaidToBegin, iTermPlusTmp) 'PandI amount now includes interest
                                                        End If
                                                    End If
                                                End If

                                                ' The EIR is recomputed from this month on. A
                                                ' failure drops the loan, while a success writes the
                                                ' new EIR to column 12 of every row, so the
                                                ' restatement below uses it.
                                                Dim dEIRPerDay2 As Double = dEIRPerDayEnd

                                                'for paydown recalculation of eir
                                                dEIRPerDay2 = modfunVALREREL501CalculateNewEIR(iTermPlusTmp - iRetroAccruedInterestMonths, "")
                                                If dEIRPerDay2 < -9999 Then
                                                    alFASBErrors.Add(sErrorRow & "Unable to calculate a new Effective Rate due to a Paydown or Balance Change of " _
                                                                & Format(dParPayDownAmount, "#,##0.00") & " in month " & iTermPlusTmp - iRetroAccruedInterestMonths & ", " & modfunGetAlphaMonthTickYear(sDatePaidToBegin))
                                                    GoTo NextRecord
                                                Else

                                                    dEIRPerDay2 = dEIRPerDay2 / 100

                                                    dEIRPerDayEnd = dEIRPerDay2

                                                    For iTermPlusXTmp3 = 0 To UBound(dRetroArray) - 1
                                                        dRetroArray(iTermPlusXTmp3, 12) = Format(dEIRPerDay2, "#0.0000000")
                                                    Next

                                                End If
                                            Else
                                                dParPayDownAmount = 0
                                            End If
                                        Else
                                            dParPayDownAmount = 0
                                        End If
                                    End If

                                    ' A paydown restates every month so far at the new EIR.
                                    ' Starting from row 0, each row's interest on both balances is
                                    ' recomputed, the amortization is taken from the deferral, and
                                    ' the balances are reduced by that row's principal and
                                    ' paydown. The gap between restated (column 13) and booked
                                    ' (column 14) amortization of earlier rows builds up in
                                    ' dAccumVariance. The current row takes the restated figures.
                                    If dParPayDownAmount <> 0 Then
                                        Dim dRestateAmort As Double = 0
                                        Dim dRestateIntBegin As Double = 0
                                        Dim dRestateIntEnd As Double = 0
                                        Dim dRestateRate As Double = dRetroArray(0, 11)
                                        Dim dRestateEIR As Double = dRetroArray(0, 12)
                                        Dim dRestateBeginBal As Double = dRetroArray(0, 8)
                                        Dim dRestateEndBal As Double = dRetroArray(0, 10)
                                        Dim dRestateDeferred As Double = dRetroArray(0, 9)
                                        For iRestateLoop = 1 To iTermPlusTmp
                                            dRestateRate = dRetroArray(iRestateLoop, 11)
                                            dRestateEIR = dRetroArray(iRestateLoop, 12)
                                            dRestateBeginBal = dRetroArray(iRestateLoop - 1, 8)
                                            dRestateDeferred = dRetroArray(iRestateLoop - 1, 9)
                                            dRestateEndBal = dRetroArray(iRestateLoop - 1, 10)
                                            If bIs365Loan = True Then
                                                Dim sRestateDate As String = ChangeDateToMDY(modAddTime(modGetDate(samRecord(3), True), iRestateLoop - 1, 1))
                                                dRestateIntBegin = pfunCalculate365InterestForVALREREL501(samRecord(51), sRestateDate, dRestateBeginBal, dRestateRate, iRestateLoop)
                                                dRestateIntEnd = pfunCalculate365InterestForVALREREL501(samRecord(51), sRestateDate, dRestateEndBal, dRestateEIR, iRestateLoop)
                                            Else
                                                ' The 30/360 path uses dDayNow, which is 30, and
                                                ' dTermDays, which is 360.
                                                dRestateIntBegin = CType(Format(dRestateBeginBal * dRestateRate * dDayNow / dTermDays, "#,##0.00"), Double)
                                                dRestateIntEnd = CType(Format(dRestateEndBal * dRestateEIR * dDayNow / dTermDays, "#,##0.00"), Double)
                                                smLoanNumeratorDenominator = "30360"
                                            End If
                                            If samRecord(6) = "I" Then
                                                dRestateAmort = CType(Format(dRestateIntEnd - dRestateIntBegin, "#,##0.00"), Double)
                                            Else
                                                dRestateAmort = CType(Format(dRestateIntBegin - dRestateIntEnd, "#,##0.00"), Double)
                                            End If
                                            dRestateDeferred -= dRestateAmort
                                            If samRecord(6) = "I" Then
                                                dRestateEndBal = dRestateBeginBal - dRestateDeferred
                                            Else
                                                dRestateEndBal = dRestateBeginBal + dRestateDeferred
                                            End If
                                            dRetroArray(iRestateLoop, 4) = dRestateAmort
                                            dRetroArray(iRestateLoop, 13) = dRestateAmort
                                            Dim dRestatePrincipal As Double = dRetroArray(iRestateLoop, 6) + dRetroArray(iRestateLoop, 7)
                                            dRetroArray(iRestateLoop, 5) = CType(Format(dRestateIntEnd, "#,##0.00"), Double)
                                            dRetroArray(iRestateLoop, 8) = CType(Format(dRestateBeginBal - dRestatePrincipal, "#,##0.00"), Double)
                                            dRetroArray(iRestateLoop, 9) = CType(Format(dRestateDeferred, "#,##0.00"), Double)
                                            dRetroArray(iRestateLoop, 10) = CType(Format(dRestateEndBal - dRestatePrincipal, "#,##0.00"), Double)
                                            dRestateBeginBal = dRetroArray(iRestateLoop, 8)
                                            dRestateEndBal = dRetroArray(iRestateLoop, 10)
                                            dBeginBalance = dRestateBeginBal
                                            dEndBalance = dRestateEndBal
                                            dEIRPerDayEnd = dRestateEIR
                                            dRetroArray(iRestateLoop, 15) = 0
                                            dRetroArray(iRestateLoop, 16) = 0
                                            dRetroArray(iRestateLoop, 17) = 0
                                            Dim dRestateVariance As Double = CType(Format(dRetroArray(iRestateLoop, 13) - dRetroArray(iRestateLoop, 14), "#,##0.00"), Double)
                                            If iRestateLoop < iTermPlusTmp Then
                                                dAccumVariance += dRestateVariance
                                                dRetroArray(iRestateLoop, 15) = dRestateVariance
                                                dRetroArray(iRestateLoop, 16) = dAccumVariance
                                            Else
                                                dINTExpAmort = dRestateAmort
                                                dONSum = dRestateDeferred
                                                dRetroArray(iTermPlusTmp, 14) = dINTExpAmort
                                            End If
                                        Next
                                        dONSum = dRestateDeferred
                                    End If

                                    dParPayDownAmount = 0

                                    ' A rate change due this month, before the end marker and
                                    ' within the filled months, sets the note rate for all later
                                    ' rows. With more than one period left, field 50 not T and no
                                    ' fixed principal, the payment is re-solved over the remaining
                                    ' periods and copied to later rows. Field 34 records the
                                    ' payment in force, and a negative result keeps the current
                                    ' one.
                                    Dim bRateChangeReported As Boolean = False
                                    If iRetroViewWhichSchedule <> 9999 AndAlso dRetroArray(iTermPlusTmp + 1, 0) <> 999 _
                                        AndAlso CInt(dPeriodNo) <= iRetroViewScheduleShowMaxPaydownsRow _
                                        AndAlso pfunGetRetroRateChange(iTermPlusTmp - iRetroAccruedInterestMonths) <> "" Then

                                        Dim sDAConstant As String = pfunGetRetroRateChange(iTermPlusTmp - iRetroAccruedInterestMonths)
                                        'For all Future Daily Int Rates substitute the new EIR
                                        If sDAConstant <> "" Then
                                            dEIRPerDay = CType(sDAConstant, Double) / 100
                                            Dim iRCount As Integer = 0
                                            For iRCount = iTermPlusTmp + 1 To UBound(dRetroArray) - 1
                                                dRetroArray(iRCount, 11) = Format(dEIRPerDay, "#0.00000")
                                            Next

                                            bRateChangeReported = True

                                            If CInt(dTempTerm1) > 1 Then

                                                Dim dNewDailyPandI As Double = 0

                                                If samRecord(50) <> "T" AndAlso samRecord(52) = 0 Then
                                                    Dim iPeriodsLeft As Double = samRecord(7)
                                                    iPeriodsLeft = iPeriodsLeft - (iTermPlusTmp - iRetroAccruedInterestMonths)
                                                    dNewDailyPandI = modfunFASBCalculatePayment(dBeginBalance, dEIRPerDay * 100, iPeriodsLeft, samRecord(44))

                                                    If dNewDailyPandI < 0 Then

                                                        samRecord(34) = Format(dTempRegularP, "#,##0.00")
                                                        dNewDailyPandI = dTempRegularP
                                                    Else
                                                        samRecord(34) = Format(dNewDailyPandI, "#,##0.00")

                                                    End If
                                                    dPandIAmount = CType(Format(dNewDailyPandI, "#,##0.00"), Double)
                                                    dTempRegularP = dPandIAmount

                                                    For iRCount = iTermPlusTmp + 1 To UBound(dRetroArray) - 1
                                                        dRetroArray(iRCount, 11) = dEIRPerDay
                                                        dRetroArray(iRCount, 18) = dPandIAmount
                                                        dRetroArray(iRCount, 2) = dPandIAmount
                                                    Next
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' After a rate change, pfunGetIRRforRateChange solves a new
                                    ' EIR from the current balances, remaining term and payment,
                                    ' and it is written to later rows. A failure keeps the current
                                    ' EIR.
                                    If bRateChangeReported = True Then
                                        Dim dRateOnly As Double = pfunGetIRRforRateChange(dBeginBalance, dEIRPerDay * 100, dEndBalance, CInt(dPeriodNo), CInt(dTempTerm1), sDatePaidToBegin, dTempRegularP, dEIRPerDayEnd * 100)
                                        If dRateOnly < -9999 Then
                                            dRateOnly = dEIRPerDayEnd
                                        Else
                                            dEIRPerDayEnd = dRateOnly
                                            Dim iTermPlusX As Integer = 0
                                            For iTermPlusX = iTermPlusTmp + 1 To UBound(dRetroArray) - 1
                                                dRetroArray(iTermPlusX, 12) = Format(dRateOnly, "#0.0000000")
                                            Next
                                        End If
                                    End If

                                    ' The restatement catch-up is added to this month's
                                    ' amortization, or taken off it when negative, and recorded in
                                    ' column 17. Earlier rows that booked 5.00 more than the
                                    ' restatement give −5.00, which is taken off this month.
                                    If dAccumVariance <> 0 Then
                                        If dAccumVariance < 0 Then
                                            dINTExpAmort = dINTExpAmort - (dAccumVariance * -1)
                                        Else
                                            If dAccumVariance > 0 Then dINTExpAmort = dINTExpAmort + dAccumVariance
                                        End If

                                        dRetroArray(iTermPlusTmp, 17) = dAccumVariance

                                        dRetroArray(iTermPlusTmp, 14) = dINTExpAmort
                                        dRetroArray(iTermPlusTmp, 10) = dEndBalance
                                        samRecord(1) = Format(dRetroArray(iTermPlusTmp, 11) * 100, "#.00000")
                                        samRecord(16) = Format(dRetroArray(iTermPlusTmp, 12) * 100, "#.00000")

                                    End If
                                    dAccumVariance = 0
                                    ' Column 0 of the next row set to 999 marks the schedule end.
                                    ' That happens when the balance is gone, the term is used up,
                                    ' or this is the month asked for in iRetroViewWhichSchedule.
                                    If dBeginBalance <= 0 Or dTempTerm1 < 1 Then dRetroArray(iTermPlusTmp + 1, 0) = 999

                                    If iRetroViewWhichSchedule > 0 AndAlso iRetroViewWhichSchedule < 9999 Then
                                        If dPeriodNo = iRetroViewWhichSchedule Then
                                            dRetroArray(iTermPlusTmp + 1, 0) = 999
                                        End If
                                    End If

                                    dRetroArray(iTermPlusTmp, 18) = dRetroArray(iTermPlusTmp, 3) + dRetroArray(iTermPlusTmp, 6)
                                    ' File imports report this row's amortization, balance,
                                    ' deferral and carrying amount. Cumulative amortization is the
                                    ' starting deferral minus what is left, and a balance already
                                    ' gone before the calc-through month reports no amortization
                                    ' for it.
                                    If bisThisAFile = True Then

                                        samRecord(24) = Format(dRetroArray(iTermPlusTmp, 14), "#,##0.00")
                                        samRecord(19) = Format(dRetroArray(iTermPlusTmp, 8), "#,##0.00")
                                        samRecord(26) = Format(dRetroArray(iTermPlusTmp, 9), "#,##0.00")
                                        samRecord(27) = Format(dRetroArray(iTermPlusTmp, 10), "#,##0.00")
                                        samRecord(25) = Format(dRetroArray(0, 9) - dRetroArray(iTermPlusTmp, 9), "#,##0.00")

                                        If bisThisAFile = True Then
                                            If dRetroArray(iTermPlusTmp, 8) <= 0 Then
                                                If modDateYYMM(sDatePaidToBegin) < modDateYYMM(sCalcThruDate) Then
                                                    samRecord(24) = "0.00"
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' At the end marker, EIR interest is rebuilt from note
                                    ' interest and amortization. Any remaining principal is added
                                    ' to this row's payment and principal, and the balances are
                                    ' zeroed. The marker row receives totals of columns 2-7, 13
                                    ' and 14, each row rounded to cents, and the month loop ends.
                                    If dRetroArray(iTermPlusTmp + 1, 0) = 999 Then
                                        Select Case samRecord(6)
                                            Case "I"
                                                dRetroArray(iTermPlusTmp, 5) = dRetroArray(iTermPlusTmp, 3) + dRetroArray(iTermPlusTmp, 4)
                                            Case "E"
                                                dRetroArray(iTermPlusTmp, 5) = dRetroArray(iTermPlusTmp, 3) - dRetroArray(iTermPlusTmp, 4)
                                        End Select
                                        dRetroArray(iTermPlusTmp, 2) = dRetroArray(iTermPlusTmp, 2) + dRetroArray(iTermPlusTmp, 8)
                                        dRetroArray(iTermPlusTmp, 6) = dRetroArray(iTermPlusTmp, 6) + dRetroArray(iTermPlusTmp, 8)
                                        dRetroArray(iTermPlusTmp, 8) = 0
                                        dRetroArray(iTermPlusTmp, 10) = 0
                                        samRecord(27) = "0.00"
                                        samRecord(19) = "0.00"

                                        Dim iRow As Integer = 0
                                        Dim iCol As Integer = 0
                                        For iCol = 1 To iRetroColumns
                                            For iRow = 1 To iTermPlusTmp
                                                Select Case iCol
                                                    Case 2, 3, 4, 5, 6, 13, 14
                                                        dRetroArray(iTermPlusTmp + 1, iCol) = dRetroArray(iTermPlusTmp + 1, iCol) + CType(Format(dRetroArray(iRow, iCol), "#,##0.00"), Double)
                                                    Case 7
                                                        dRetroArray(iTermPlusTmp + 1, iCol) = dRetroArray(iTermPlusTmp + 1, iCol) + CType(Format(dRetroArray(iRow, iCol), "#,##0.00"), Double)
                                                End Select
                                            Next
                                        Next

                                        Exit While

                                    End If
                                End If

                                ' A single-record call returns one packed row per month for
                                ' non-retro loans, with the cash applied this month as the
                                ' payment.
                                If bisThisAFile = False Then

                                    If samRecord(56) <> "Y" Then

                                        samRecord(2) = Format(dPaymentApplied, "#,##0.00")
                                        ' dFeesToPrinciple is cleared after each row, so a month's
                                        ' principal is passed to psubDoWeChangeFeeToPrincipal
                                        ' once.
                                        psubDoWeChangeFeeToPrincipal(dParAmount, dFeesToPrinciple)
                                        dFeesToPrinciple = 0
                                        alFASBImport.Add(modPack())

                                    End If

                                End If
                                ' A finished term ends the loop after the month is booked.
                                ' Otherwise both month cursors advance one month.
                                If dTempTerm1 = 0 Then Exit While
                                sDatePaidToBegin = ChangeDateToMDY(modAddTime(modGetDate(sDatePaidToBegin, True), 1, 1))
                                dDateNow = ChangeDateToMDY(modAddTime(modGetDate(dDateNow, True), 1, 1))

                            End While
                        Else
                            Dim aldummy As ArrayList = New ArrayList
                            dTempTerm1 = dTempLastPeriodNo

                            If bisThisAFile = False Then alFASBImport.AddRange(aldummy)
                        End If
                    Else
                        ' Without a schedule, the record reports par plus the signed deferral as
                        ' the carrying amount, no amortization yet, and the full deferral
                        ' outstanding. Field 22 names the calc-through month, or the begin month
                        ' with zero interest when the calc-through date is the open-ended
                        ' 12/31/2199.
                        samRecord(27) = Format(dParAmount + dONSum * iFlip, "#,##0.00")
                        samRecord(24) = "0.00"
                        samRecord(25) = "0.00"
                        samRecord(26) = Format(dONSum, "#,##0.00")

                        If sCalcThruDate <> "12/31/2199" Then
                            samRecord(22) = modfunGetAlphaMonthTickYear(sCalcThruDate)
                        Else
                            samRecord(22) = modfunGetAlphaMonthTickYear(samRecord(3)) & "\0.00\0.00"
                        End If
                        If bisThisAFile = False Then

                            psubDoWeChangeFeeToPrincipal(dParAmount, dFeesToPrinciple)
                            dFeesToPrinciple = 0
                            alFASBImport.Add(modPack())

                        End If
                    End If 'End If bZeroAmort = True

                    ' The retro begin date moved for the accrued-interest month is put back before
                    ' packing.
                    If samRecord(56) = "Y" Then
                        samRecord(3) = sRetroOriginalSamBeginDate
                    End If
                    samRecord(0) = " "
                    ' For file imports, the record is tidied and packed into almRecords. A
                    ' defaulted balloon term goes back to 0 and an interest-only payment back to
                    ' 0.00. On a first pass, the current group name is stamped into field 43.
                    If bisThisAFile = True Then
                        If bDefaultBalloonTerm = True Then
                            samRecord(17) = "0"
                        End If
                        If bEIRIsZERO = True Then samRecord(2) = "0.00"
                        psubDoWeChangeFeeToPrincipal(dParAmount, dFeesToPrinciple)
                        If bVALREREL10RecordsAreSamRecords = False Then
                            samRecord(43) = smVALREREL10FinalGroupName
                        End If

                        almRecords.Add(modPack())


                        ' Once a group row has been seen, the queued pre-amortization copy gets
                        ' the same group name before it is added.
                        If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                            If bFoundGroupRecord = True Then
                                Dim sGroupName As String = samRecord(43)
                                modUnpack(SQL)
                                samRecord(43) = sGroupName
                                SQL = modPack()

                            End If
                            alVALREREL10GroupPaydowns.Add(SQL)
                        End If
                    End If


                Next

' NextRecord: the import stops at imMaxImport records, and the message appears only when the list
' held more rows than that.
NextRecord:
                If bisThisAFile = True Then
                    If almRecords.Count >= imMaxImport Then
                        If alimport.Count > imMaxImport Then _
                            alFASBErrors.Add("Maximum import count of " & imMaxImport & " records has been reached.")
                        Exit For
                    End If
                End If
                ' The demo limit is ibShortCount records, or four times that when the current loan
                ' ID contains smdiamond.
                If bShortFile = True And bisThisAFile = True Then
                    Dim ibFact As Integer = 1
                    If InStr(samRecord(30), smdiamond) > 0 Then ibFact = 4
                    If almRecords.Count >= ibShortCount * ibFact Then
                        If alimport.Count > ibShortCount * ibFact Then _
                        alFASBErrors.Add("Demo maximum count of " & ibShortCount & " records has been reached.")
                        Exit For
                    End If
                End If
                ' Too many errors stop the import, and the count includes the header line.
                If alFASBErrors.Count > imMaxFASBimporterrors Then
                    alFASBErrors.Add("More than " & Format(imMaxFASBimporterrors, "#0") & " errors.  Canceling process.")
                    Exit For
                End If

            Next
            Exit Do
        Loop
' ExitProject is reached after the last row, a cancel, a STOP or section marker, or a limit.
ExitProject:
        If bisThisAFile = True Then
            ModForm.qsubPBar(alimport.Count + 3, 0, "")
            bCancel = bmCancelPBar
        End If

        ' Setting alimport to Nothing only drops this procedure's reference, so the caller's list
        ' is untouched. The three alFASBOther lists are released as well.
        alimport = Nothing
        Try
            alFASBOther = Nothing
            alFASBOtherKey = Nothing
            alFASBOtherData = Nothing
        Catch ex As Exception
        End Try

        ' The multiple-fee step runs only when the import was not cancelled, produced records, and
        ' logged nothing beyond the header line. iPureSamCount is first set to the number of
        ' queued copies, and a packed-record pass reports that count in its progress text.
        If bmCancelPBar = False AndAlso almRecords.Count > 0 Then
            If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                If alFASBErrors.Count < 2 Then
                    iPureSamCount = alVALREREL10GroupPaydowns.Count
                    alVALREREL10GroupPaydowns = modfunFASBUSCloansCreateMultipleRecordsForMultipleFeesVALREREL501(sCalcThruDate, alVALREREL10GroupPaydowns)
                Else
                    alFASBErrors.Add("Additional fees were not included due to errors.")
                End If
            End If
        End If
        ' File imports return an empty list here; their records are in almRecords.
        Return alFASBImport

    End Function

End Module
