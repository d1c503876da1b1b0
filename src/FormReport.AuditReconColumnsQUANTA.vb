' Builds the two header rows and the matching data cells for a monthly audit reconciliation grid
' with quarter and year subtotal columns. The header and fill methods walk the same months,
' starting one step before the amCF(2) date and advancing once per month. Each month gets three
' columns, and each gets three more after a Mar/Jun/Sep/Dec quarter end and after each December.
' The final month always closes both a quarter and a year group, so header columns and data cells
' line up. Rows are handed to psubmodListViewCreateICorD with "C" or "D"; the ID method copies
' record fields into sIDColumn.
Partial Public Class FormReport
    Inherits MasterForm


    ''' <summary>
    ''' Emits two header rows: month, quarter and year labels, then New/Amortization/Balance
    ''' captions. For section 1 it also stores the column format and colour lists in the form's
    ''' fields. Because alj is ByVal and is replaced immediately, the caller's list never receives
    ''' these headers.
    ''' </summary>
    Private Sub psubHeadersAuditReconColumnsQUANTA(ByVal isection As Integer,
                                                   ByVal alj As ArrayList)
        Dim intRecebid As Integer

        intRecebid = 0
        alj = New ArrayList

        Dim sUPColumn As String = ""
        Dim sDNColumn As String = ""
        Dim saThisPeriodName As String

        ' Used only when bIsOutputMatrix is off, as the single period column.
        saThisPeriodName = saFName(24)
        If Not bCreateMultipleExportRecords Then
            saThisPeriodName = modfunThisPeriodFullName("ThisPeriod",
                 amCF(2), amCF(1))
        End If

        Dim intPHWork As Integer = 0
        Dim intYTDWork As Integer = 0

        ' Starts one step before amCF(2); each loop pass steps forward before labelling, so the
        ' first labelled month is the one at amCF(2).
        Dim dBeginDate As Date = modGetDate(amCF(2), True)
        dBeginDate = modAddTime(dBeginDate, -1, 1)
        Dim sBeginDate As String = ChangeDateToMDY(dBeginDate)

        Dim iLoopCounter As Integer = 0
        With alj
            .Add(saFName(1))
            .Add("ID")

            .Add("Term")
            .Add("Start/End")
            .Add(saFName(2))
            .Add(saFName(4))
            ' The leading YTD column is named for the month before the first labelled month.
            .Add("YTD-" & modFunGetAlphaMonth(sBeginDate) & " " & sBeginDate.Substring(6, 4))
        End With

        ' sUPColumn, sDNColumn and smPopulateExcelWithHeaderColors are comma-separated per-column
        ' lists; inside the loop each gains one entry per column added to alj.
        sUPColumn = "GL,"
        sUPColumn &= "A,A,A,MR,MR"

        sDNColumn = ",,,,,,g"
        smPopulateExcelWithHeaderColors = ",,,,,,,green"

        If bIsOutputMatrix Then
            ReDim sMTX(iExportCalculateMonths)
            Dim iEndingIntMTX As Integer = iExportCalculateMonths
            For intRecebid = 1 To iEndingIntMTX
                intPHWork = intPHWork + 1
                intYTDWork = intYTDWork + 1
                dBeginDate = modAddTime(dBeginDate, 1, 1)
                sBeginDate = ChangeDateToMDY(dBeginDate)
                With alj
                    .Add("'" & modFunGetAlphaMonth(sBeginDate) & " " & sBeginDate.Substring(6, 4))
                    sUPColumn &= ",MR"
                    .Add("'" & modFunGetAlphaMonth(sBeginDate) & " " & sBeginDate.Substring(6, 4))
                    sUPColumn &= ",MR"
                    .Add("'" & modFunGetAlphaMonth(sBeginDate) & " " & sBeginDate.Substring(6, 4))
                    sUPColumn &= ",MR"
                End With

                sDNColumn &= ",,,g"

                Dim sQuarter As String = "Q1-"
                Dim sYTD As String = ""
                smPopulateExcelWithHeaderColors &= ",,,G"

                Dim sCurrentMonth As String = modFunGetAlphaMonth(sBeginDate)

                ' With "QUANTA-Do as everyone" the quarter prefix stays "Q1-" for every quarter,
                ' and the year prefix stays empty unless the partial-year rule below applies.
                Select Case smSSJournalCustomUploadCreate
                    Case "QUANTA-Do as everyone"

                    Case Else
                        Select Case sCurrentMonth
                            Case "Jan", "Feb", "Mar"
                                sQuarter = "1Q-"
                            Case "Apr", "May", "Jun"
                                sQuarter = "2Q-"
                            Case "Jul", "Aug", "Sep"
                                sQuarter = "3Q-"
                            Case "Oct", "Nov", "Dec"
                                sQuarter = "4Q-"
                                sYTD = "YTD-"
                        End Select
                        If intRecebid = iExportCalculateMonths Then
                            sYTD = "YTD-"
                        End If

                End Select

                Dim bAddQuarterHeadersNext As Boolean = False
                Dim bAddYearlyHeadersNext As Boolean = False

                If sCurrentMonth = "Mar" OrElse sCurrentMonth = "Jun" OrElse sCurrentMonth = "Sep" OrElse sCurrentMonth = "Dec" Then
                    bAddQuarterHeadersNext = True
                    If sCurrentMonth = "Dec" Then
                        bAddYearlyHeadersNext = True
                    End If
                End If

                ' The last month always closes a quarter and a year group, even mid-quarter, so
                ' the grid ends on subtotals.
                If intRecebid = iExportCalculateMonths Then
                    bAddQuarterHeadersNext = True
                    bAddYearlyHeadersNext = True
                End If

                If bAddQuarterHeadersNext Then
                    ' intPHWork counts months since the last quarter group. A range starting in
                    ' February reaches March with 2, giving "PARTIAL 1Q-" plus the year.
                    If intPHWork <> 3 Then
                        sQuarter = "PARTIAL " & sQuarter
                    End If
                End If

                If bAddYearlyHeadersNext Then
                    iLoopCounter += 1
                    ' Only the first year group can be partial: when the first two characters of
                    ' tboxCalcFrom (MM of MM/DD/YYYY) are not "01". Trace Nov–Mar: December gives
                    ' "PARTIAL 4Q-" (2 months) and "PARTIAL YEAR-". March, the final month, gives
                    ' "1Q-" and, as the second year group, "YTD-".
                    If iLoopCounter = 1 AndAlso tboxCalcFrom.Text.Substring(0, 2) <> "01" Then
                        sYTD = "PARTIAL YEAR-"
                    End If
                End If
                If bAddQuarterHeadersNext Then
                    alj.Add(sQuarter & sBeginDate.Substring(6, 4))
                    sUPColumn &= ",MR"
                    alj.Add(sQuarter & sBeginDate.Substring(6, 4))
                    sUPColumn &= ",MR"
                    alj.Add(sQuarter & sBeginDate.Substring(6, 4))
                    sUPColumn &= ",MR"
                    sDNColumn &= ",,,gray"
                    smPopulateExcelWithHeaderColors &= ",y,y,y"
                    intPHWork = 0
                End If
                If bAddYearlyHeadersNext Then
                    alj.Add(sYTD & sBeginDate.Substring(6, 4))
                    sUPColumn &= ",MR"
                    alj.Add(sYTD & sBeginDate.Substring(6, 4))
                    sUPColumn &= ",MR"
                    alj.Add(sYTD & sBeginDate.Substring(6, 4))
                    sUPColumn &= ",MR"
                    sDNColumn &= ",,,gray"
                    smPopulateExcelWithHeaderColors &= ",green,green,green"
                    intYTDWork = 0
                End If
            Next
        Else
            alj.Add(saThisPeriodName)
            sUPColumn &= ",M"
        End If

        ' Only section 1 publishes the format and colour lists and writes its row with "C"; other
        ' sections write "D".
        If isection = 1 Then
            smPopulateExcelWithColorColumnFormats = sUPColumn
            smPopulateExcelWithColumnColors = sDNColumn
            psubmodListViewCreateICorD(alj, "C")
        Else
            psubmodListViewCreateICorD(alj, "D")
        End If
        alj = New ArrayList

        dBeginDate = modGetDate(amCF(2), True)
        dBeginDate = modAddTime(dBeginDate, -1, 1)
        sBeginDate = ChangeDateToMDY(dBeginDate)


        intPHWork = 0
        intYTDWork = 0
        With alj
            ' The period description and five blanks sit under the seven leading columns, with
            ' "Balance" under the YTD column.
            .Add("For the " & iExportCalculateMonths & " month period: " & modFunGetAlphaMonth(tboxCalcFrom.Text) & ", " & tboxCalcFrom.Text.Substring(6, 4) & " thru " & modFunGetAlphaMonth(tboxCalcThru.Text) & ", " & tboxCalcThru.Text.Substring(6, 4))
            alj.Add("")
            alj.Add("")
            alj.Add("")
            alj.Add("")
            alj.Add("")
            alj.Add("Balance")
        End With
        Dim intMoveEnding As Integer = iExportCalculateMonths

        ' This caption row walks every month even when bIsOutputMatrix is off, using the same
        ' quarter and year rules as the first row.
        For intRecebid = 1 To intMoveEnding
            intPHWork += 1
            intYTDWork += 1
            dBeginDate = modAddTime(dBeginDate, 1, 1)
            sBeginDate = ChangeDateToMDY(dBeginDate)
            With alj
                .Add("New")
                .Add("Amortization")
                .Add("Balance")
                Dim sCurrentMonth As String = modFunGetAlphaMonth(sBeginDate)

                Dim bAddQuarterHeadersNext As Boolean = False
                Dim bAddYearlyHeadersNext As Boolean = False

                If sCurrentMonth = "Mar" OrElse sCurrentMonth = "Jun" OrElse sCurrentMonth = "Sep" OrElse sCurrentMonth = "Dec" Then
                    bAddQuarterHeadersNext = True
                    If sCurrentMonth = "Dec" Then
                        bAddYearlyHeadersNext = True
                    End If
                End If

                If intRecebid = iExportCalculateMonths Then
                    bAddQuarterHeadersNext = True
                    bAddYearlyHeadersNext = True
                End If

                ' Trace Nov–Mar: December closes a quarter with 2 ("New 2 months"); March closes
                ' one with 3. As the final month, March also closes a year with intYTDWork = 3.
                Dim sWhat As String = intPHWork & modfunPlural(intPHWork, " month", " months")

                If bAddQuarterHeadersNext Then
                    .Add("New " & sWhat)
                    .Add("Amortization " & sWhat)
                    .Add("Balance ")
                    intPHWork = 0
                End If

                sWhat = "12 months"

                If bAddYearlyHeadersNext Then
                    sWhat = intYTDWork & modfunPlural(intYTDWork, " month", " months")
                    .Add("New " & sWhat)
                    .Add("Amortization " & sWhat)
                    .Add("Balance")
                    intYTDWork = 0
                End If
            End With
        Next
        psubmodListViewCreateICorD(alj, "D")
        alj = New ArrayList
    End Sub

    ''' <summary>
    ''' Appends one reconciliation line for section isection to alj. It adds two leading totals,
    ''' then three cells per month and three more per quarter and per year group, using the same
    ''' boundary rules as the headers. The dMonthlyRecon cells it reads are cleared as they are
    ''' used.
    ''' </summary>
    Private Sub psubFillAuditReconColumnsQUANTA(ByVal isection As Integer, ByRef alj As ArrayList)
        Dim intRecebid As Integer = 0

        Dim dLastMonthBeginDate As Date = modGetDate(amCF(2), True)
        dLastMonthBeginDate = modAddTime(dLastMonthBeginDate, -1, 1)
        Dim sLastMonthBeginDate As String = ChangeDateToMDY(dLastMonthBeginDate)

        Dim dBeginDate As Date = modGetDate(amCF(2), True)
        dBeginDate = modAddTime(dBeginDate, -1, 1)
        Dim sBeginDate As String = ChangeDateToMDY(dBeginDate)

        Dim iLoopCounter As Integer = 0
        Dim sWriteMonth As String = ""

        Dim dNotesAndInterest As Double = Convert.ToDouble(daTotals(isection, 1))
        Dim dAdminFees As Double = Convert.ToDouble(daTotals(5, 1))

        ' The leading cells are the section's grand total and its dAuditReconTotals entry at index
        ' isection - 3.
        psubAddBlanks(alj, dNotesAndInterest)
        psubAddBlanks(alj, dAuditReconTotals(isection - 3, 1))

        Dim dMonthlyTotal As Decimal = 0
        Dim dNotesAndInterestRatTotal As Double = 0.0
        Dim dFeesRatTotal As Double = 0.0
        Dim dBankNewInterest As Double = 0.0

        Dim dNotesAndInterestLUYTDTotal As Double = 0.0
        Dim dFeesLUYTDTotal As Double = 0.0
        Dim dBankYTDInterest As Double = 0.0

        For intRecebid = 1 To iExportCalculateMonths
            dBeginDate = modAddTime(dBeginDate, 1, 1)
            sBeginDate = ChangeDateToMDY(dBeginDate)


            ' Each month owns three consecutive dMonthlyRecon columns: month 1 uses 1–3, month 2
            ' uses 4–6, month m starts at 3m−2.
            Dim iColumnBaseCurrentMonth As Integer = ((intRecebid - 1) * 3) + 1

            bHistoryReconRecordAlreadyHasNewAmount = False
            bHistoryReconRecordAlreadyHasBeginDateTest = False


            ' For section 5, row 4's three amounts are added into each of rows 5–10 and row 4 is
            ' then zeroed. Section 5 therefore includes them, and a later pass adds nothing more
            ' from row 4.
            If isection = 5 Then
                bDuplicateID = False
                Dim ibankfabCOde As Integer = 0
                For ibankfabCOde = 5 To 10
                    dMonthlyRecon(ibankfabCOde, iColumnBaseCurrentMonth) += dMonthlyRecon(4,
                                iColumnBaseCurrentMonth)
                    dMonthlyRecon(ibankfabCOde, iColumnBaseCurrentMonth + 1) += dMonthlyRecon(4,
                                iColumnBaseCurrentMonth + 1)
                    dMonthlyRecon(ibankfabCOde, iColumnBaseCurrentMonth + 2) += dMonthlyRecon(4,
                                iColumnBaseCurrentMonth + 2)

                Next
                dMonthlyRecon(4, iColumnBaseCurrentMonth) = 0.0
                dMonthlyRecon(4, iColumnBaseCurrentMonth + 1) = 0.0
                dMonthlyRecon(4, iColumnBaseCurrentMonth + 2) = 0.0

                ReDim sHRC(20)

            End If
            Dim dNotesAndInterestRat As Double = dMonthlyRecon(isection, iColumnBaseCurrentMonth)
            Dim dFeesRat As Double = dMonthlyRecon(isection,
                                                   iColumnBaseCurrentMonth + 1)
            ' The second column's sign is flipped, both in its monthly cell and in the quarter and
            ' year sums built from it.
            dFeesRat *= -1
            Dim dBankLUNewInterest As Double = dMonthlyRecon(isection, iColumnBaseCurrentMonth + 2)

            psubAddBlanks(alj, dNotesAndInterestRat)
            psubAddBlanks(alj, dFeesRat)
            psubAddBlanks(alj, dBankLUNewInterest)

            dNotesAndInterestRatTotal += dNotesAndInterestRat
            dFeesRatTotal += dFeesRat
            ' The third column is a balance: quarter and year cells show the latest month's value
            ' rather than a sum.
            dBankNewInterest = dBankLUNewInterest

            dNotesAndInterestLUYTDTotal += dNotesAndInterestRat
            dFeesLUYTDTotal += dFeesRat
            dBankYTDInterest = dBankLUNewInterest

            Dim bAddQuarterHeadersNext As Boolean = False
            Dim bAddYearlyHeadersNext As Boolean = False

            Dim sCurrentMonth As String = modFunGetAlphaMonth(sBeginDate)
            If sCurrentMonth = "Mar" OrElse sCurrentMonth = "Jun" OrElse sCurrentMonth = "Sep" OrElse sCurrentMonth = "Dec" Then
                bAddQuarterHeadersNext = True
                If sCurrentMonth = "Dec" Then
                    bAddYearlyHeadersNext = True
                End If
            End If

            ' Mirrors the header rule, so every quarter or year header column gets a matching
            ' value cell.
            If intRecebid = iExportCalculateMonths Then
                bAddQuarterHeadersNext = True
                bAddYearlyHeadersNext = True
            End If

            If bAddQuarterHeadersNext Then
                psubAddBlanks(alj, dNotesAndInterestRatTotal)
                psubAddBlanks(alj, dFeesRatTotal)
                psubAddBlanks(alj, dBankNewInterest)

                dNotesAndInterestRatTotal = 0.0
                dFeesRatTotal = 0.0
                dBankNewInterest = 0.0
            End If

            If bAddYearlyHeadersNext Then
                psubAddBlanks(alj, dNotesAndInterestLUYTDTotal)
                psubAddBlanks(alj, dFeesLUYTDTotal)
                psubAddBlanks(alj, dBankYTDInterest)

                dNotesAndInterestLUYTDTotal = 0.0
                dFeesLUYTDTotal = 0.0
                dBankYTDInterest = 0.0
            End If

            ' Clearing the consumed cells means a second call for the same section produces blank
            ' monthly cells.
            dMonthlyRecon(isection, iColumnBaseCurrentMonth) = 0.0
            dMonthlyRecon(isection, iColumnBaseCurrentMonth + 1) = 0.0
            dMonthlyRecon(isection, iColumnBaseCurrentMonth + 2) = 0.0

            dMonthlyTotal += dMatrixTotals(isection - 3, intRecebid)
        Next

    End Sub
    ''' <summary>
    ''' Zero becomes an empty cell; other values get thousands separators and two decimals, e.g.
    ''' 1234.5 → "1,234.50" and −20 → "-20.00".
    ''' </summary>
    Private Sub psubAddBlanks(ByRef alj As ArrayList, ByVal dvalue As Double)
        If dvalue = 0.0 Then
            alj.Add("")
        Else
            alj.Add(Format(dvalue, "#,##0.00"))
        End If

    End Sub
    ''' <summary>
    ''' Maps samRecord fields into sIDColumn slots 1, 2, 3, 8 and 9. Slot 2 is the
    ''' samRecord(3)–samRecord(12) date range joined by " - ".
    ''' </summary>
    Private Sub psubFillIDColumnDataAuditReconQUANTA()
        sIDColumn(1) = samRecord(1)

        sIDColumn(8) = samRecord(30)
        sIDColumn(9) = samRecord(7)
        sIDColumn(2) = ShowAnyDate(samRecord(3)) & " - " & ShowAnyDate(samRecord(12))
        Dim saTmpDate() As String
        ' With bAddMoreTBStuff, slot 3 keeps only the text before the first backslash. A value
        ' with no backslash comes through whole as element 0.
        saTmpDate = Split(samRecord(2), "\", -1, CompareMethod.Text)
        If bAddMoreTBStuff Then
            sIDColumn(3) = saTmpDate(0)
        Else
            sIDColumn(3) = samRecord(2)
        End If

    End Sub


End Class
