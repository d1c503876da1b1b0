' Builds the BELTERA audit reconciliation layout: two header rows with a column triple per month
' plus optional quarter and year-to-date triples, one data row per section taken from the monthly
' recon totals, and footer text lines appended to salLines. The header and fill routines walk the
' same months, starting from the date in amCF(2) and stepping with modAddTime, and they apply the
' same quarter and year-end rules, so each data value lands under its label. The fill writes
' sIDColumn after the monthly columns, and psubFillIDColumnDataAuditReconBELTERA fills sIDColumn
' from samRecord. The fill clears it again after section 5. The R10x routines add totals, counts
' and warnings to the footer, and psubPostRecap turns the last eight values of a print row into
' one labeled recap line.
Partial Public Class FormReport

    Inherits MasterForm

    ''' <summary>
    ''' Writes two header rows through psubmodListViewCreateICorD. Row one holds the labels and, for
    ''' section 1, stores the column format and color strings used for the Excel export. Row two
    ''' holds the sub-labels.
    ''' </summary>
    Private Sub psubHeadersAuditReconColumnsBELTERA(isection As Integer, alj As Collections.ArrayList)
        Dim iFor As Integer = 0
        ' Starts from an empty list, so whatever the caller passed in is never read or added to.
        alj = New Collections.ArrayList
        Dim sLine, sColColor As String
        sLine = ""
        sColColor = ""

        ' s1 is used only in the non-matrix branch as the single value column. It takes the
        ' period's full name unless multiple export records are being created.
        Dim s1 As String = saFName(24)
        If bCreateMultipleExportRecords = False Then
            s1 = modfunThisPeriodFullName("ThisPeriod", amCF(2), amCF(1))
        End If

        Dim iAuditRecapQuarterCountMonths As Integer = 0
        Dim iAuditRecapYTDCountMonths As Integer = 0

        ' Steps back one period so that the first loop pass, which steps forward one, lands on the
        ' starting period.
        Dim dealerPD As Date = modGetDate(amCF(2), True)
        dealerPD = modAddTime(dealerPD, -1, 1)
        Dim dealerPeriodDate As String = ChangeDateToMDY(dealerPD)

        Dim iPeriodCount As Integer = 0

        With alj
            .Add(saFName(1))
            .Add(saFName(2))
            .Add("ID")
            .Add("Begin Date")
            .Add(saFName(4))
            .Add("Beginning")

            ' One format code for each of the six leading headers; every header added later
            ' appends its own code, so both lists must grow together.
            sLine = "GL,"
            sLine &= "A,A,A,MR,MR"
            sColColor = ",,,,,g"

            smPopulateExcelWithHeaderColors = ",,,,,,g"


            If bIsOutputMatrix Then
                ReDim sMTX(0 To iExportCalculateMonths)

                ' Each month adds three columns with the same "Mon YYYY" label, one each for new
                ' amount, amortization and balance. The year is the four characters at index 6 of
                ' the date text.
                For iFor = 1 To iExportCalculateMonths
                    iAuditRecapQuarterCountMonths += 1
                    iAuditRecapYTDCountMonths += 1
                    dealerPD = modAddTime(dealerPD, 1, 1)
                    dealerPeriodDate = ChangeDateToMDY(dealerPD)
                    .Add("'" & modFunGetAlphaMonth(dealerPeriodDate) & " " & dealerPeriodDate.Substring(6, 4))
                    sLine &= ",MR"


                    .Add("'" & modFunGetAlphaMonth(dealerPeriodDate) & " " & dealerPeriodDate.Substring(6, 4))
                    sLine &= ",MR"
                    .Add("'" & modFunGetAlphaMonth(dealerPeriodDate) & " " & dealerPeriodDate.Substring(6, 4))
                    sLine &= ",MR"
                    sColColor &= ",,,g"

                    ' These are the default labels. When smSSJournalCustomUploadCreate matches the
                    ' single listed value, they stay as they are.
                    Dim sQX As String = "Q1-"
                    Dim sYX As String = ""
                    smPopulateExcelWithHeaderColors &= ",,,G"

                    Dim sAlphaMonth As String = modFunGetAlphaMonth(dealerPeriodDate)
                    Select Case smSSJournalCustomUploadCreate
                        Case "QUANTA-Do as everyone"
                        Case Else
                            Select Case sAlphaMonth
                                Case "Jan", "Feb", "Mar"
                                    sQX = "1Q-"
                                Case "Apr", "May", "Jun"
                                    sQX = "2Q-"
                                Case "Jul", "Aug", "Sep"
                                    sQX = "3Q-"
                                Case "Oct", "Nov", "Dec"
                                    sQX = "4Q-"
                                    sYX = "YTD-"
                            End Select
                            ' The last month always closes a year-to-date block, even when it is
                            ' not December.
                            If iFor = iExportCalculateMonths Then
                                sYX = "YTD-"
                            End If
                    End Select

                    Dim bIsQtr As Boolean = False
                    Dim bIsQtrEndMonth As Boolean = False

                    ' Quarters close in Mar, Jun, Sep and Dec; only December also closes a year.
                    If sAlphaMonth = "Mar" OrElse
                        sAlphaMonth = "Jun" OrElse
                        sAlphaMonth = "Sep" OrElse
                        sAlphaMonth = "Dec" Then
                        bIsQtr = True
                        If sAlphaMonth = "Dec" Then
                            bIsQtrEndMonth = True
                        End If
                    End If
                    ' override for last month
                    If iFor = iExportCalculateMonths Then
                        bIsQtr = True
                        bIsQtrEndMonth = True
                    End If

                    ' The quarter counter counts months since the last quarter triple. Starting in
                    ' Feb, Mar closes a quarter after 2 months, so the label is "PARTIAL 1Q-" plus
                    ' the year.
                    If bIsQtr Then
                        If iAuditRecapQuarterCountMonths <> 3 Then
                            sQX = "PARTIAL " & sQX
                        End If
                    End If

                    ' Only the first year-end block can be partial. It is partial when the
                    ' calc-from date text does not start with month "01", so a run from Apr gives
                    ' "PARTIAL YEAR-" on its first December.
                    If bIsQtrEndMonth Then
                        iPeriodCount += 1
                        If iPeriodCount = 1 Then
                            If tboxCalcFrom.Text.Substring(0, 2) <> "01" Then
                                sYX = "PARTIAL YEAR-"
                            End If
                        End If
                    End If

                    ' Adds a quarter triple only when quarter columns are turned on. The counter
                    ' is reset here, so with those columns off it just keeps growing and is never
                    ' read.
                    If bIsQtr And bDoQuarterlyReconColumns Then
                        .Add(sQX & dealerPeriodDate.Substring(6, 4))
                        sLine &= ",MR"
                        .Add(sQX & dealerPeriodDate.Substring(6, 4))
                        sLine &= ",MR"
                        .Add(sQX & dealerPeriodDate.Substring(6, 4))
                        sLine &= ",MR"
                        sColColor &= ",,,gray"

                        smPopulateExcelWithHeaderColors &= ",y,y,y"
                        iAuditRecapQuarterCountMonths = 0
                    End If

                    ' Adds the year-to-date triple. The same three format, color and Excel-color
                    ' entries are appended so that every column keeps its code.
                    If bIsQtrEndMonth Then
                        .Add(sYX & dealerPeriodDate.Substring(6, 4))
                        sLine &= ",MR"
                        .Add(sYX & dealerPeriodDate.Substring(6, 4))
                        sLine &= ",MR"
                        .Add(sYX & dealerPeriodDate.Substring(6, 4))
                        sLine &= ",MR"
                        sColColor &= ",,,gray"
                        smPopulateExcelWithHeaderColors &= ",dg,dg,dg"
                        iAuditRecapYTDCountMonths = 0
                    End If
                Next

                ' These trailing labels are paired, in order, with the sIDColumn values that
                ' psubFillAuditReconColumnsBELTERA adds after its monthly columns.
                .Add(saFName(7))
                .Add(saShortFName(28))
                .Add("Review")
                .Add(saFName(6))
                .Add("Alternate")
                .Add("Alternate")
                .Add("Alternate")
                .Add("Take Prior")
                .Add(saShortFName(13))
                .Add(saShortFName(14))
                .Add(saShortFName(15))
                .Add(saShortFName(16))
                .Add(saShortFName(17))
                .Add("Addit Desc #2")
                .Add("Addit Desc #3")
                .Add("Addit Desc #4")
                .Add(saFName(9))
                .Add(saFName(10))
                .Add(saFName(11))

                ' Holds format codes for the 19 trailing headers above, in the same order.
                sLine &= ",N,N,D" & ",A" & ",D" & ",MR" & ",N,D,A" & ",A,A,A,A" & ",A,A,A,A,A,A"
            Else
                ' Without the matrix, the row has one value column after the leading headers.
                .Add(s1)
                sLine &= ",M"
            End If
        End With

        ' Only section 1 stores the format and color strings. It goes to list "C", while other
        ' sections put their first row in "D".
        If isection = 1 Then
            smPopulateExcelWithColorColumnFormats = sLine

            smPopulateExcelWithColumnColors = sColColor
            psubmodListViewCreateICorD(alj, "C")
        Else
            psubmodListViewCreateICorD(alj, "D")
        End If
        alj = New Collections.ArrayList

        ' Restarts the month walk and counters so the second row keeps the same column positions
        ' as the first.
        dealerPD = modGetDate(amCF(2), True)
        dealerPD = modAddTime(dealerPD, -1, 1)
        dealerPeriodDate = ChangeDateToMDY(dealerPD)
        iAuditRecapQuarterCountMonths = 0
        iAuditRecapYTDCountMonths = 0
        With alj
            ' The first cell states the span, such as "For the 12 month period: Jan, 2023 thru
            ' Dec, 2023". The month names and years come from the calc-from and calc-thru text
            ' boxes.
            .Add("For the " & iExportCalculateMonths & " month period: " & modFunGetAlphaMonth(tboxCalcFrom.Text) & ", " & tboxCalcFrom.Text.Substring(6, 4) & " thru " & modFunGetAlphaMonth(tboxCalcThru.Text) & ", " & tboxCalcThru.Text.Substring(6, 4))
            .Add("")
            .Add("")
            .Add("")
            .Add("")
            .Add("Balance")
            For iFor = 1 To iExportCalculateMonths
                iAuditRecapQuarterCountMonths += 1
                iAuditRecapYTDCountMonths += 1
                dealerPD = modAddTime(dealerPD, 1, 1)
                dealerPeriodDate = ChangeDateToMDY(dealerPD)
                .Add("New")
                .Add(modAmoType)
                .Add("Balance")

                Dim sAlphaMonth As String = modFunGetAlphaMonth(dealerPeriodDate)
                Dim bIsQtr As Boolean = False
                Dim bIsQtrEndMonth As Boolean = False
                If sAlphaMonth = "Mar" OrElse
                    sAlphaMonth = "Jun" OrElse
                    sAlphaMonth = "Sep" OrElse
                    sAlphaMonth = "Dec" Then
                    bIsQtr = True
                    If sAlphaMonth = "Dec" Then
                        bIsQtrEndMonth = True
                    End If
                End If
                ' override for last month
                If iFor = iExportCalculateMonths Then
                    bIsQtr = True
                    bIsQtrEndMonth = True
                End If
                ' Shows how many months the quarter covers. Two months since the last quarter give
                ' "2 months", with modfunPlural choosing singular or plural.
                Dim sMon As String = CStr(iAuditRecapQuarterCountMonths) & modfunPlural(iAuditRecapQuarterCountMonths, " month", " months")
                If bIsQtr And bDoQuarterlyReconColumns Then
                    .Add("New " & sMon)
                    .Add(modAmoType & " " & sMon)
                    .Add("Ending Balance ")
                    iAuditRecapQuarterCountMonths = 0
                End If
                ' This default is always replaced, because the year-to-date label is used only on
                ' a year-end month, and that sets sMon from the YTD counter.
                sMon = "12 months"
                If bIsQtrEndMonth Then
                    sMon = CStr(iAuditRecapYTDCountMonths) & modfunPlural(iAuditRecapYTDCountMonths, " month", " months")
                    .Add("New " & sMon)
                    .Add(modAmoType & " " & sMon)
                    .Add("Balance")
                    iAuditRecapYTDCountMonths = 0
                End If
            Next
            Dim iFld As Integer = 0
            ' Eighteen sub-labels follow the trailing headers; only positions 3, 5, 6, 7 and 8
            ' have text.
            For iFld = 1 To 18
                Select Case iFld
                    Case 3 : .Add("Date")
                    Case 5 : .Add("Begin Date")
                    Case 6 : .Add("Amount")
                    Case 7 : .Add("Term")
                    Case 8 : .Add("Through Date")
                    Case Else : .Add("")
                End Select
            Next iFld
        End With

        psubmodListViewCreateICorD(alj, "D")
        alj = New Collections.ArrayList
    End Sub

    ''' <summary>
    ''' Appends one section's data row to alj. Two leading totals come first, then a month triple
    ''' and any quarter and YTD triples per month, using the same boundary rules as the headers, and
    ''' then the record's ID column values.
    ''' </summary>
    Private Sub psubFillAuditReconColumnsBELTERA(ByVal isection As Integer, ByRef alj As Collections.ArrayList)
        Dim dealerPD As Date = modGetDate(amCF(2), True)
        dealerPD = modAddTime(dealerPD, -1, 1)
        Dim dealerPeriodDate As String = ChangeDateToMDY(dealerPD)

        With alj
            dealerPD = modGetDate(amCF(2), True)
            dealerPD = modAddTime(dealerPD, -1, 1)
            dealerPeriodDate = ChangeDateToMDY(dealerPD)
            Dim iCount As Integer = 0
            Dim dActAmount As Double = Convert.ToDouble(daTotals(isection, 1))
            Dim dActAdd As Double = Convert.ToDouble(daTotals(5, 1))
            ' The leading values are this section's total and its audit recon total; the recon
            ' array is indexed as isection minus 3.
            psubAddBlanks(alj, daTotals(isection, 1))
            psubAddBlanks(alj, dAuditReconTotals(isection - 3, 1))

            Dim dTotalMatrixAmount As Decimal = 0
            Dim dRecapTotDollar As Double = 0
            Dim dRecapTotInterest As Double = 0
            Dim dRecapTotBalance As Double = 0
            Dim dRecapTotDollarYTD As Double = 0
            Dim dRecapTotInterestYTD As Double = 0
            Dim dRecapTotBalanceYTD As Double = 0

            For iCount = 1 To iExportCalculateMonths
                dealerPD = modAddTime(dealerPD, 1, 1)
                dealerPeriodDate = ChangeDateToMDY(dealerPD)
                ' Each month uses three adjacent columns of dMonthlyRecon: month 1 uses 1 to 3,
                ' month 2 uses 4 to 6, and so on.
                Dim iCol As Integer = (iCount - 1) * 3 + 1

                bHistoryReconRecordAlreadyHasNewAmount = False
                bHistoryReconRecordAlreadyHasBeginDateTest = False
                ' In section 5, row 4's month triple is added into rows 5 to 10 and then zeroed.
                ' Section 5's own values read below therefore include row 4, and rows 6 to 10 keep
                ' the added amounts.
                If isection = 5 Then
                    'All loops sets REC bucket
                    bDuplicateID = False

                    Dim iFld As Integer = 0
                    For iFld = 5 To 10
                        dMonthlyRecon(iFld, iCol) += dMonthlyRecon(4, iCol)
                        dMonthlyRecon(iFld, iCol + 1) += dMonthlyRecon(4, iCol + 1)
                        dMonthlyRecon(iFld, iCol + 2) += dMonthlyRecon(4, iCol + 2)
                    Next
                    dMonthlyRecon(4, iCol) = 0
                    dMonthlyRecon(4, iCol + 1) = 0
                    dMonthlyRecon(4, iCol + 2) = 0
                    ReDim sHRC(0 To 20)
                End If

                ' The three values are the new amount, the amortization and the balance for this
                ' month and section.
                Dim dNR As Double = dMonthlyRecon(isection, iCol)
                Dim dAE As Double = dMonthlyRecon(isection, iCol + 1)
                dAE = dAE * -1 ' change all to positive number for display and rounding purposes
                Dim dBA As Double = dMonthlyRecon(isection, iCol + 2)

                psubAddBlanks(alj, dNR)
                psubAddBlanks(alj, dAE)
                psubAddBlanks(alj, dBA)
                ' Dollar and amortization amounts add up over the block, while the balance takes
                ' the latest month. For a quarter with new amounts of 100, 200 and 300, the
                ' quarter shows 600 and March's balance.
                dRecapTotDollar += dNR
                dRecapTotInterest += dAE
                dRecapTotBalance = dBA
                dRecapTotDollarYTD += dNR
                dRecapTotInterestYTD += dAE
                dRecapTotBalanceYTD = dBA

                Dim bIsQtr As Boolean = False
                Dim bIsQtrEndMonth As Boolean = False
                Dim sAlphaMonth As String = modFunGetAlphaMonth(dealerPeriodDate)
                If sAlphaMonth = "Mar" OrElse
                    sAlphaMonth = "Jun" OrElse
                    sAlphaMonth = "Sep" OrElse
                    sAlphaMonth = "Dec" Then
                    bIsQtr = True
                    If sAlphaMonth = "Dec" Then
                        bIsQtrEndMonth = True
                    End If
                End If
                ' override for last month
                If iCount = iExportCalculateMonths Then
                    bIsQtr = True
                    bIsQtrEndMonth = True
                End If

                ' These quarter and YTD boundaries must match the ones used in
                ' psubHeadersAuditReconColumnsBELTERA, or values shift under the wrong headers.
                If bIsQtr And bDoQuarterlyReconColumns Then
                    psubAddBlanks(alj, dRecapTotDollar)
                    psubAddBlanks(alj, dRecapTotInterest)
                    psubAddBlanks(alj, dRecapTotBalance)
                    dRecapTotDollar = 0
                    dRecapTotInterest = 0
                    dRecapTotBalance = 0
                End If

                If bIsQtrEndMonth Then
                    psubAddBlanks(alj, dRecapTotDollarYTD)
                    psubAddBlanks(alj, dRecapTotInterestYTD)
                    psubAddBlanks(alj, dRecapTotBalanceYTD)
                    dRecapTotDollarYTD = 0
                    dRecapTotInterestYTD = 0
                    dRecapTotBalanceYTD = 0
                End If


                ' Clears this section's month triple once it has been written, so the totals are
                ' not carried into a later fill.
                dMonthlyRecon(isection, iCol) = 0
                dMonthlyRecon(isection, iCol + 1) = 0
                dMonthlyRecon(isection, iCol + 2) = 0

                dTotalMatrixAmount += dMatrixTotals(isection - 3, iCount)
            Next

            ' Indices follow the header order: 7, 28, then 12 under "Review", 6, then 18 to 20
            ' under "Alternate", 8 under "Take Prior", 13 to 17, then 31 to 33 under the extra
            ' description columns, and 9 to 11.
            .Add(sIDColumn(7))
            .Add(sIDColumn(28))
            .Add(sIDColumn(12))
            .Add(sIDColumn(6))
            .Add(sIDColumn(18))
            .Add(sIDColumn(19))
            .Add(sIDColumn(20))
            .Add(sIDColumn(8))
            .Add(sIDColumn(13))
            .Add(sIDColumn(14))
            .Add(sIDColumn(15))
            .Add(sIDColumn(16))
            .Add(sIDColumn(17))
            .Add(sIDColumn(31))
            .Add(sIDColumn(32))
            .Add(sIDColumn(33))
            .Add(sIDColumn(9))
            .Add(sIDColumn(10))
            .Add(sIDColumn(11))
        End With

        ' After the section 5 row, every ID column from index 1 up is blanked so the next record
        ' starts empty.
        If isection = 5 Then
            Dim iIdx As Integer = 0
            For iIdx = 1 To UBound(sIDColumn)
                sIDColumn(iIdx) = ""
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies the current record's fields 1 to 30 into sIDColumn, formatting date-type fields with
    ''' ShowAnyDate. It then spreads backslash-separated parts of field 2 into columns 31 to 33.
    ''' </summary>
    Private Sub psubFillIDColumnDataAuditReconBELTERA()
        Dim iUBound As Integer = UBound(sIDColumn)

        ' Field 2 may hold several backslash-separated parts, and only the first part is kept in
        ' the record. "Main\B\C" leaves "Main" in field 2, puts "B" in column 31 and "C" in column
        ' 32.
        Dim sRV() As String = Split(samRecord(2), "\", -1, CompareMethod.Text)
        samRecord(2) = sRV(0)
        Dim iFld As Integer = 0
        For iFld = 1 To 30
            If saFType(iFld) = "D" Then
                sIDColumn(iFld) = ShowAnyDate(samRecord(iFld))
            Else
                sIDColumn(iFld) = samRecord(iFld)
            End If
        Next
        ' Extra columns are set only when that part exists, so any column with no matching part
        ' keeps its earlier value.
        If UBound(sRV) > 0 Then sIDColumn(31) = sRV(1)
        If UBound(sRV) > 1 Then sIDColumn(32) = sRV(2)
        If UBound(sRV) > 2 Then sIDColumn(33) = sRV(3)
    End Sub

    ''' <summary>
    ''' Builds one recap line from the last eight values of a print row, such as "BegBal x +New y
    ''' ... =Variance z". Each piece is followed by four spaces.
    ''' </summary>
    Private Sub psubPostRecap(alJPrint As Collections.ArrayList)

        Try

            ' Needs more than eight items. With 10 items, ix is 2, so items 2 to 9 are used.
            If alJPrint.Count > 8 Then
                Dim sD As String = ""
                Dim iCol As Integer = 0
                Dim iCnt As Integer = 0
                Dim ix As Integer = alJPrint.Count - 8
                For iCol = ix To alJPrint.Count - 1
                    iCnt += 1
                    Select Case iCnt
                        Case 1 : sD = "BegBal " & CStr(alJPrint.Item(iCol))
                        Case 2 : sD &= "+New " & CStr(alJPrint.Item(iCol))
                        Case 3 : sD &= "+Adj " & CStr(alJPrint.Item(iCol))
                        ' Uses the first three characters of modAmoType. Any exception in the
                        ' routine is caught and ignored, and no line is added.
                        Case 4 : sD &= "-" & modAmoType.Substring(0, 3) & " " & CStr(alJPrint.Item(iCol))
                        Case 5 : sD &= "=NetChange " & CStr(alJPrint.Item(iCol))
                        Case 6 : sD &= "ReconBal " & CStr(alJPrint.Item(iCol))
                        Case 7 : sD &= "-ActBal " & CStr(alJPrint.Item(iCol))
                        Case 8 : sD &= "=Variance " & CStr(alJPrint.Item(iCol))
                    End Select
                    sD &= "    "
                Next
                salLines.Add(sD)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the current section's five audit values into the totals. Audit columns 1 to 5 go to
    ''' total columns 1, 5, 6, 7 and 2 in that order.
    ''' </summary>
    Private Sub psubR101()
        daTotals(iSection, 1) = dAudit(iSection, 1)
        daTotals(iSection, 5) = dAudit(iSection, 2)
        daTotals(iSection, 6) = dAudit(iSection, 3)
        daTotals(iSection, 7) = dAudit(iSection, 4)
        daTotals(iSection, 2) = dAudit(iSection, 5)
    End Sub

    ''' <summary>
    ''' For non-monthly runs, adds a line counting term expirations before, within and after the
    ''' month in amCF(1), plus a note when alternate fields are hidden.
    ''' </summary>
    Private Sub psubR102()

        If bHistoryReconIsMonthly = False Then
            Dim sLine As String = "Record count of term expirations compared to " & modFunGetAlphaFullMonth(amCF(1)) & ", " & amCF(1).Substring(6, 4)
            sLine &= ".  Prior to: " & iMaturityCount(1) & "   Within: " & iMaturityCount(2) & "   The month after: " & iMaturityCount(3)
            ' Stores the sum in slot 0 so that "Other" is the section's ID count minus the records
            ' in the three groups. Counts of 3, 5 and 2 out of 12 IDs give Other 2.
            iMaturityCount(0) = iMaturityCount(1) + iMaturityCount(2) + iMaturityCount(3)
            sLine &= "   Other: " & iaIDCount(iSection) - iMaturityCount(0)
            salLines.Add(sLine)
            ' The note appears when smAPPU does not start with "U", sDo(3) is not "0" and
            ' alternates are not displayed. For "FXQ" it also names salvage value.
            If smAPPU.Substring(0, 1) <> "U" AndAlso (sDo(3) <> "0" And bDisplayAlternates = False) Then
                sLine = "Report Options Screen File Menu: Display Alternate field values"
                If smAPPU = "FXQ" Then sLine &= " and Salvage Value"
                sLine &= " = No"
                salLines.Add(sLine)
            End If
        End If
    End Sub

    Private Sub psubR103()
        ' The warning appears only for non-monthly runs where neither recap flag is set.
        If bHistoryReconIsMonthly = False AndAlso (bAuditRecapWasTrue Or bAuditRecapDetail) = False Then
            salLines.Add(" ")
            ' Builds the first day of the calc-from month from its text, then moves it one step
            ' with modAddTime to give the suggested From filter date.
            Dim d As Date = modAddTime(modGetDate(tboxCalcFrom.Text.Substring(0, 2) & "/01/" & tboxCalcFrom.Text.Substring(6), True), 1, 1)
            salLines.Add("WARNING:  One or more records has an Alternate Begin Date greater than the Calculation From date AND an " & saFName(19) & " greater than zero.")
            salLines.Add("     Therefore, " & modAmoType & " for the month(s) prior to Alternate Begin Date is zero, which is misleading.")
            salLines.Add("           " & saFName(25) & " and " & saFName(26) & " are correct.")
            salLines.Add("     The system is unable to calculate previous (prior to) " & modAmoType & " for a record with an Alternate BeginDate, " & saFName(4) & " and Term.")
            salLines.Add("     To isolate these records, run this report again: Display Records & Totals.  Filter Alternate Begin Date.  Set From Filter = " & d.ToShortDateString)
            ' Flags that the report should be run again.
            bRunReportAgain = True
        End If
    End Sub

    ''' <summary>
    ''' For monthly runs, only the search fields are adjusted. Otherwise, when any counts exist,
    ''' lines are added explaining why monthly amounts change.
    ''' </summary>
    Private Sub psubR104()
        If bHistoryReconIsMonthly Then
            psubOmitSearchFields(False)
        Else
            Dim iTotal As Integer = 0
            ' The total adds column 1 of every dSpanTotals row plus the method 2 and 3 workers.
            ' daWorker(7) is not included, so its line shows only when another count is positive.
            For iCol As Integer = 1 To UBound(dSpanTotals, 1)
                iTotal += CInt(dSpanTotals(iCol, 1))
            Next
            iTotal += CInt(daWorker(2) + daWorker(3))
            If iTotal > 0 Then
                salLines.Add(" ")
                salLines.Add("The following information about records may help resolve " & saFName(24) & " fluctuations from one month to the next:")
                ' Each worker count is divided by the number of months, so 24 over 12 months
                ' prints 2.
                If daWorker(2) > 0 Then salLines.Add(daWorker(2) / iExportCalculateMonths & " = Method 2, Accelerated/Sum-of-the-years digits (S-Y-D).  " & saFName(24) & " declines.")
                If daWorker(3) > 0 Then salLines.Add(daWorker(3) / iExportCalculateMonths & " = Method 3, Daily Basis.  " & saFName(24) & " varies depending on number of days in a month.  Also, first and last months can be partial months.")
                If daWorker(7) > 0 Then salLines.Add(daWorker(7) / iExportCalculateMonths & " = Method 7, Daily Basis.  " & saFName(24) & " may vary because first and last months might be partial months using actual days.")
                ' Each span line shows the count from column 1 and the amount from column 2. The
                ' amount is padded to 16 characters by modFieldRight and then trimmed.
                If dSpanTotals(1, 1) > 0 Then salLines.Add("Positive " & saFName(4) & " with ending Term within Period.  Count " & dSpanTotals(1, 1) & "  " & saFName(4) & " " & Trim(modFieldRight(dSpanTotals(1, 2), 16)) & "  (Subsequent " & saFName(24) & " goes down)")
                If dSpanTotals(2, 1) > 0 Then salLines.Add("Negative " & saFName(4) & " with ending Term within Period.  Count " & dSpanTotals(2, 1) & "  " & saFName(4) & " " & Trim(modFieldRight(dSpanTotals(2, 2), 16)) & "  (Subsequent " & saFName(24) & " goes up)")
                If dSpanTotals(3, 1) > 0 Then salLines.Add("Positive " & saFName(4) & " with a BeginDate within Period.  Count " & dSpanTotals(3, 1) & "  " & saFName(4) & " " & Trim(modFieldRight(dSpanTotals(3, 2), 16)) & "  (" & saFName(24) & " goes up)")
                If dSpanTotals(4, 1) > 0 Then salLines.Add("Negative " & saFName(4) & " with a BeginDate within Period.  Count " & dSpanTotals(4, 1) & "  " & saFName(4) & " " & Trim(modFieldRight(dSpanTotals(4, 2), 16)) & "  (" & saFName(24) & " goes down)")
                If dSpanTotals(5, 1) > 0 Then salLines.Add("Positive " & saFName(4) & " with an AlternateBeginDate within Period.  Count " & dSpanTotals(5, 1) & "  " & saFName(4) & " " & Trim(modFieldRight(dSpanTotals(5, 2), 16)) & "  (" & saFName(24) & " goes up)")
                If dSpanTotals(6, 1) > 0 Then salLines.Add("Negative " & saFName(4) & " with an AlternateBeginDate within Period.  Count " & dSpanTotals(6, 1) & "  " & saFName(4) & " " & Trim(modFieldRight(dSpanTotals(6, 2), 16)) & "  (" & saFName(24) & " goes down)")
                If dSpanTotals(7, 1) > 0 Then salLines.Add("Positive " & saFName(4) & " with a TakePriorThruDate within Period.  Count " & dSpanTotals(7, 1) & "  " & saFName(4) & " " & Trim(modFieldRight(dSpanTotals(7, 2), 16)) & "  (" & saFName(24) & " is for multiple months and goes up)")
                If dSpanTotals(8, 1) > 0 Then salLines.Add("Negative " & saFName(4) & " with a TakePriorThruDate within Period.  Count " & dSpanTotals(8, 1) & "  " & saFName(4) & " " & Trim(modFieldRight(dSpanTotals(8, 2), 16)) & "  (" & saFName(24) & " is for multiple months and goes down)")
            End If
        End If
    End Sub

End Class
