' Builds a month-by-month amortization schedule for one worksheet row and opens it in a report
' view, with quarter, fiscal-year and whole-report total rows. psubGenerateASchedule first saves
' the form's shared calculation state (counters, the current date in amCF, the tax flag). It then
' validates the row through pfunIsSamRecordOkayForPPQ and, for each month, re-runs that
' calculation to refresh SamRecord before writing a row to both salPage (print lines) and MLV
' (list-view rows). After each month it calls psubQuarterlyTotals, which writes subtotal rows and
' returns True when the caller must reset its running sums. psubSTReport and
' psubSTReportThreadStart run psubSTReportThreadDoit on a progress-bar thread.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Threading

Partial Public Class FormVALREREL17
    Inherits MasterForm

    ''' <summary>
    ''' Cancellation amounts read when the calculation flags bCanceledThisMonth; the SD amount
    ''' always appears in the text row, and the LT part is appended only when it is nonzero.
    ''' </summary>
    Dim dCancellationReversalAmountSD As Double
    Dim dCancellationReversalAmountLT As Double
    Dim sWorksheetName As String
    Dim sWorksheetRow As String
    Dim sdesc0 As String
    Dim iFiscalYearMonth As Integer
    ''' <summary>
    ''' Saved, forced False for the whole schedule, then restored from the saved copy at the end of
    ''' psubGenerateASchedule.
    ''' </summary>
    Dim bShowFutureRecordsAsBlankIfCalculatingAPriorDate As Boolean
    ''' <summary>
    ''' When True, RD columns 7 to 9 hold tax figures from a second, tax-enabled calculation pass;
    ''' otherwise those columns stay blank.
    ''' </summary>
    Dim bTheyHaveTheTaxOption As Boolean
    Dim sPercentFile As String
    Dim sExcelReportFileNameOpened As String
    ''' <summary>
    ''' Copied each month into locals right after the non-tax pass, and printed as indented sub-rows
    ''' only when nonzero.
    ''' </summary>
    Dim dLTCalculated As Double
    Dim dLTImported As Double
    Dim irecordscount As Integer
    ''' <summary>
    ''' Kept equal to amCF(1) while the schedule runs, and restored at the end.
    ''' </summary>
    Dim sWasDate As String

    '8888888888888888888888888888888888888888888888888888888888888888888888888888888888888888888
    Private Sub psubGenerateASchedule(sworksheetrowRecord As String, irow As Integer)
        ' The calculation is re-run many times below with different flags and dates, so every
        ' shared value it touches is saved here and put back after the End If.
        Dim iSaveiCalcCounter As Integer = iCalcCounter
        Dim iSaverecordscount As Integer = irecordscount
        Dim sSaveCF1 As String = amCF(1)
        Dim sSaveCF2 As String = amCF(2)
        Dim sSaveWasDate As String = sWasDate
        Dim bSaveCalculateTaxes As Boolean = bCalculateTaxes
        Dim bSaveShowFutureRecordsAsBlank As Boolean = bShowFutureRecordsAsBlankIfCalculatingAPriorDate

        iCalcCounter = 0
        bCalculateTaxes = False
        bShowFutureRecordsAsBlankIfCalculatingAPriorDate = False
        ' VB's And does not short-circuit, so the function always runs first and fills SamRecord
        ' before SamRecord(1) is tested.
        If pfunIsSamRecordOkayForPPQ(irow, sworksheetrowRecord) And SamRecord(1) = "OK" Then

            ' The term converts implicitly from text. A zero term becomes 1 so the month loop runs
            ' at least once.
            Dim iTerm As Integer = SamRecord(7)
            If iTerm = 0 Then iTerm = 1

            bmCancelPBar = False


            ' Clears the list-view buffers, then starts the header text with the chosen name and a
            ' line feed.
            ModListView.alMLVColumnNames = New ArrayList
            MLVColumns = New ArrayList
            MLV = New ArrayList
            ModListView.MLVText = modfunUSCname(ModDocVALREREL.smUSCchoice) & smFeed

            If bTermCouldBeExcelColumnLetter Then
                If sPercentFile <> "" Then
                    ModListView.MLVText &= "Percentage File Name: " & sPercentFile & smFeed
                    If SamRecord(11) <> "" Then
                        ModListView.MLVText &= pfunLTRecognitionExplanation(True).Replace(cmBold, "")
                    End If
                End If
            End If

            If sdesc0 <> "" Then
                ModListView.MLVText &= "Row: " & sdesc0
                If sWorksheetName <> "" Then
                    ModListView.MLVText &= "  Worksheet: " & sWorksheetName & "  WorksheetRow: " & sWorksheetRow & smFeed
                Else
                    ModListView.MLVText &= smFeed
                End If
            End If


            ' The print page gets its title lines first; imTitleLines tells the printer how many
            ' lines repeat as the title.
            salPage = New ArrayList
            salPage.Add(cmLineOne)
            salPage.Add(sCellTitle & cmPageNumber)
            salPage.Add("Row:" & SamRecord(30))
            salPage.Add("<Underline>")
            imTitleLines = 5

            Dim sAppend As String
            Dim dLTcalculatedForBondOnly As Double = 0
            Dim dLTimportedForBondOnly As Double = 0

            Try

                ' Ten columns: the description column uses the L15 format and the nine amount
                ' columns use R12.
                ReDim RF(9)
                ReDim RD(9)
                RF(0) = "L15"
                RF(1) = "R12"
                RF(2) = "R12"
                RF(3) = "R12"
                RF(4) = "R12"
                RF(5) = "R12"
                RF(6) = "R12"
                RF(7) = "R12"
                RF(8) = "R12"
                RF(9) = "R12"

                Dim sdesc As String = ""
                RD(0) = "Month"
                RD(1) = "This Month"
                RD(2) = "Accumulated"
                RD(3) = "Deferral Balance"
                RD(4) = "Reclass LT to SD"
                RD(5) = "Reclass History"
                RD(6) = "LT Balance"
                ' Tax captions appear only with the tax option; otherwise the three tax columns
                ' get empty headers.
                If bTheyHaveTheTaxOption Then
                    RD(7) = "Tax This Month"
                    RD(8) = "Tax Accumulated"
                    RD(9) = "Taxable Balance"
                Else
                    RD(7) = ""
                    RD(8) = ""
                    RD(9) = ""
                End If

                ModListView.modfunListViewJoin("C")
                ' Joins the captions now in RD into the column-header line of the print page.
                salPage.Add(ModListView.modfunListViewJoin("C"))

                ' Writes up to six text-only description rows. Each is added only when its text is
                ' non-empty, and every amount column is blanked so the row carries just the
                ' description.
                For i = 0 To 5
                    sdesc = ""
                    Select Case i
                        Case 0
                            sdesc = "Row: " & sdesc0
                            If sWorksheetName <> "" Then
                                sdesc &= "  Worksheet: " & sWorksheetName & "  WorksheetRow: " & sWorksheetRow
                            End If
                        Case 1
                            sdesc = SamRecord(30)
                        Case 2
                            sdesc = ListView1.Columns(1).Text & " " & ShowAnyDate(SamRecord(3))
                            If SamRecord(8) <> "" Then
                                sdesc &= "  (Actual set up was " & modfunGetAlphaMonthTickYear(SamRecord(8)) & ")"
                            End If
                        Case 3
                            sdesc = "Term: " & pfunDisplayTerm(SamRecord(7))
                        Case 4
                            If SamRecord(8) <> "" Then
                                sdesc = "Begin and include prior amortization in " & modfunGetAlphaMonthTickYear(SamRecord(8))
                            End If
                        Case 5
                            If SamRecord(18) <> "" Then
                                sdesc = "Delay amortizing until " & modfunGetAlphaMonthTickYear(SamRecord(18))
                            End If
                    End Select

                    If sdesc <> "" Then
                        RD(0) = sdesc
                        RD(1) = ""
                        RD(2) = ""
                        RD(3) = ""
                        RD(4) = ""
                        RD(5) = ""
                        RD(6) = ""
                        RD(7) = ""
                        RD(8) = ""
                        RD(9) = ""
                        salPage.Add(RD(0))
                        MLV.Add(Join(RD, cmChar))
                    End If
                Next i

                ' Moves the start date to the first of its month, e.g. "03/17/YYYY" becomes
                ' "03/01/YYYY". This expects the MM/dd/yyyy layout, with the year starting at
                ' position 6.
                amCF(1) = SamRecord(3).Substring(0, 2) & "/01/" & SamRecord(3).Substring(6)
                amCF(2) = amCF(1)
                sWasDate = amCF(1)
                Dim sLTamount As String = ""
                ' SamRecord(17) is a backslash-separated list; its first field is the LT amount
                ' shown on the Begin row, or "N/A" when the list is empty.
                If SamRecord(17) <> "" Then
                    Dim saDate() As String = Split(SamRecord(17), "\", -1, CompareMethod.Text)
                    sLTamount = saDate(0)
                Else
                    sLTamount = "N/A"
                End If
                RD(0) = "Begin:"
                RD(1) = ""
                RD(2) = ""
                RD(3) = SamRecord(4)
                RD(4) = ""
                RD(5) = ""
                RD(6) = sLTamount
                If bTheyHaveTheTaxOption Then
                    RD(7) = ""
                    RD(8) = ""
                    RD(9) = SamRecord(4)

                    Try
                        ' If the row text holds "TAXTERM=" and the first word after it equals 0,
                        ' the opening taxable balance is blanked. The string-to-number comparison
                        ' can throw on text that is not numeric, and the empty Catch then leaves
                        ' RD(9) as set.
                        Dim sa() As String = Split(SamRecord(30), "TAXTERM=", -1, CompareMethod.Text)
                        If UBound(sa) > 0 Then
                            If Trim(sa(1)) <> "" Then
                                If Split(sa(1), " ", -1, CompareMethod.Text)(0) = 0 Then
                                    RD(9) = ""
                                End If
                            End If
                        End If
                    Catch
                    End Try

                End If
                ' The join also appends the row to MLV. The last MLV entry is then re-prefixed
                ' with "3" & cmHalfRow, the marker the report view gets for this opening row.
                salPage.Add(ModListView.modfunListViewJoin("Y"))
                sAppend = MLV(MLV.Count - 1)
                MLV.Item(MLV.Count - 1) = "3" & cmHalfRow & sAppend

                ' Running sums, whatever their names say. Debit Q1, Q2 and Q3 hold this month's
                ' amortization, the LT reclass and the tax amortization, and reset after each
                ' quarter row. The matching credit sums carry the same amounts but reset only at
                ' fiscal year end. The two Q4 sums and dTaxAmortizationAmountFYTD never reset and
                ' feed the report-total row.
                Dim dDebitTotalQ1orM1 As Decimal = 0
                Dim dDebitTotalQ2orM1 As Decimal = 0
                Dim dDebitTotalQ3orM1 As Decimal = 0
                Dim dCreditTotalQ1orM1 As Decimal = 0
                Dim dCreditTotalQ2orM1 As Decimal = 0
                Dim dCreditTotalQ3orM1 As Decimal = 0
                Dim iMonthCounter As Integer = 0
                Dim dDebitTotalQ4orM1 As Decimal = 0
                Dim dCreditTotalQ4orM1 As Decimal = 0
                Dim dTaxAmortizationAmountFYTD As Decimal = 0

                ' k is pulled back by one in the last month while the deferral balance is nonzero.
                ' The loop therefore keeps adding months past the term until the balance reaches
                ' zero: with a term of 12 and 50.00 still left after month 12, month 13 is
                ' printed.
                For k = 1 To iTerm
                    ' Non-tax pass for the current schedule date; iCalcCounter is zeroed before
                    ' every call so each pass starts fresh.
                    bCalculateTaxes = False
                    iCalcCounter = 0
                    pfunIsSamRecordOkayForPPQ(irow, sworksheetrowRecord)
                    If bCanceledThisMonth Then
                        RD(0) = "Canceled in the following month which will Reverse: " & Format(dCancellationReversalAmountSD, "#,##0.00")
                        If dCancellationReversalAmountLT <> 0 Then
                            RD(0) &= " [Includes LT to SD transfer of " & Format(dCancellationReversalAmountLT, "#,##0.00") & "]"
                        End If
                        RD(1) = ""
                        RD(2) = ""
                        RD(3) = ""
                        RD(4) = ""
                        RD(5) = ""
                        RD(6) = ""
                        RD(7) = ""
                        RD(8) = ""
                        RD(9) = ""
                        salPage.Add(RD(0))
                        MLV.Add(Join(RD, cmChar))
                    End If
                    ' Captured right after the non-tax pass, before the tax pass below runs the
                    ' calculation again.
                    dLTcalculatedForBondOnly = dLTCalculated
                    dLTimportedForBondOnly = dLTImported

                    iMonthCounter = iMonthCounter + 1
                    ' Deferral balance after this month, converted to Double; checked at the
                    ' bottom of the loop to decide whether to extend the schedule.
                    Dim dAmortizationAmount As Double = SamRecord(26)
                    Dim sCol6Text As String

                    RD(0) = modfunGetAlphaMonthTickYear(amCF(1)) & " Month " & iMonthCounter
                    ' pfunTackOnPercentage gets the percent column, the month index and the term;
                    ' any non-blank text it returns is appended to the month label.
                    sCol6Text = pfunTackOnPercentage(SamRecord(11), k, SamRecord(7))
                    If Trim(sCol6Text) <> "" Then
                        RD(0) &= sCol6Text
                    End If
                    RD(1) = SamRecord(24)
                    ' This month's amortization goes into the report total, the annual sum and the
                    ' quarter sum.
                    dDebitTotalQ4orM1 += CDec(SamRecord(24))
                    dCreditTotalQ1orM1 += CDec(SamRecord(24))
                    dDebitTotalQ1orM1 += CDec(SamRecord(24))
                    RD(2) = SamRecord(25)
                    RD(3) = SamRecord(26)
                    If SamRecord(17) <> "" Then
                        ' Fields 2 to 4 of the list are the reclass amount, the reclass history
                        ' and the LT balance. They are shown and summed only when field 2 is
                        ' nonzero.
                        Dim saDate() As String = Split(SamRecord(17), "\", -1, CompareMethod.Text)
                        If saDate(2) <> 0 Then
                            RD(4) = saDate(2)
                            dCreditTotalQ4orM1 += CDec(saDate(2))
                            RD(5) = saDate(3)
                            RD(6) = saDate(4)
                            dCreditTotalQ2orM1 += CDec(saDate(2))
                            dDebitTotalQ2orM1 += CDec(saDate(2))
                        Else
                            RD(4) = ""
                            RD(5) = ""
                            RD(6) = ""
                        End If
                    Else
                        RD(4) = ""
                        RD(5) = ""
                        RD(6) = ""
                    End If

                    ' The tax pass overwrites SamRecord(24) to (26) with tax figures, which is why
                    ' RD(1) to RD(3) were taken first. The flag is cleared right after so the next
                    ' month starts with a non-tax pass.
                    If bTheyHaveTheTaxOption Then
                        bCalculateTaxes = True
                        iCalcCounter = 0
                        pfunIsSamRecordOkayForPPQ(irow, sworksheetrowRecord)
                        bCalculateTaxes = False

                        If SamRecord(24) <> 0 Then
                            RD(7) = SamRecord(24)
                            dTaxAmortizationAmountFYTD += CDec(SamRecord(24))
                            RD(8) = SamRecord(25)
                            RD(9) = SamRecord(26)
                            dCreditTotalQ3orM1 += CDec(SamRecord(24))
                            dDebitTotalQ3orM1 += CDec(SamRecord(24))
                        Else
                            RD(7) = ""
                            RD(8) = ""
                            RD(9) = ""
                        End If
                    End If
                    ' Writes the month row to both salPage and MLV.
                    salPage.Add(ModListView.modfunListViewJoin("Y"))

                    If dLTcalculatedForBondOnly <> 0 Then
                        RD(0) = "  LT Calculated: " & Format(dLTcalculatedForBondOnly, "#,##0.00")
                        RD(1) = ""
                        RD(2) = ""
                        RD(3) = ""
                        RD(4) = ""
                        RD(5) = ""
                        RD(6) = ""
                        RD(7) = ""
                        RD(8) = ""
                        RD(9) = ""
                        salPage.Add(RD(0))
                        MLV.Add(Join(RD, cmChar))
                    End If

                    If dLTimportedForBondOnly <> 0 Then
                        RD(0) = "  LT Imported: " & Format(dLTimportedForBondOnly, "#,##0.00")
                        RD(1) = ""
                        RD(2) = ""
                        RD(3) = ""
                        RD(4) = ""
                        RD(5) = ""
                        RD(6) = ""
                        RD(7) = ""
                        RD(8) = ""
                        RD(9) = ""
                        salPage.Add(RD(0))
                        MLV.Add(Join(RD, cmChar))
                    End If


                    ' Checks whether the month just printed closes a quarter. On True, the quarter
                    ' sums reset, and the annual sums reset too when that month equals the fiscal
                    ' month. Errors are swallowed so one bad month does not stop the schedule.
                    Try
                        If psubQuarterlyTotals(True, ListView1, _
                            False, iFiscalYearMonth, amCF(1), dDebitTotalQ1orM1, dDebitTotalQ2orM1, dDebitTotalQ3orM1, dCreditTotalQ1orM1, dCreditTotalQ2orM1, dCreditTotalQ3orM1) Then
                            dDebitTotalQ1orM1 = 0
                            dDebitTotalQ2orM1 = 0
                            dDebitTotalQ3orM1 = 0
                            If iFiscalYearMonth = CInt(amCF(1).Substring(0, 2)) Then
                                dCreditTotalQ1orM1 = 0
                                dCreditTotalQ2orM1 = 0
                                dCreditTotalQ3orM1 = 0
                            End If
                            salPage.Add("")
                        End If
                    Catch
                    End Try

                    ' k = iTerm with a nonzero balance decrements k, so Next brings it back to
                    ' iTerm and runs one more month.
                    If iTerm > 1 AndAlso k = iTerm AndAlso dAmortizationAmount <> 0 Then
                        k = k - 1
                    End If
                    ' Advances the schedule date for the next pass; amCF(2) and sWasDate are kept
                    ' equal to it.
                    amCF(1) = ChangeDateToMDY(modAddTime(modGetDate(amCF(1), True), 1, 1))
                    amCF(2) = amCF(1)
                    sWasDate = amCF(1)
                Next k


                ' After the loop, amCF(1) is one month past the last printed month. With bIsLVdone
                ' True, any leftover sums are printed as "Final" quarter and annual rows. This
                ' happens only when the annual amortization sum is still nonzero.
                Try
                    If dCreditTotalQ1orM1 <> 0 Then
                        If psubQuarterlyTotals(True, ListView1, True, iFiscalYearMonth, amCF(1), dDebitTotalQ1orM1, dDebitTotalQ2orM1, dDebitTotalQ3orM1, dCreditTotalQ1orM1, dCreditTotalQ2orM1, dCreditTotalQ3orM1) Then
                            dDebitTotalQ1orM1 = 0
                            dDebitTotalQ2orM1 = 0
                            dDebitTotalQ3orM1 = 0
                            If iFiscalYearMonth = CInt(amCF(1).Substring(0, 2)) Then
                                dCreditTotalQ1orM1 = 0
                                dCreditTotalQ2orM1 = 0
                                dCreditTotalQ3orM1 = 0
                            End If
                        End If
                    End If
                Catch
                End Try


                ' The report-total row appears only when some amortization was posted; reclass and
                ' tax totals are shown when nonzero, and the row gets the "3" & cmfullRow marker.
                If dDebitTotalQ4orM1 <> 0 Then
                    RD(0) = "Report totals:"
                    RD(1) = Format(dDebitTotalQ4orM1, "#,##0.00")
                    RD(2) = ""
                    RD(3) = ""
                    If dCreditTotalQ4orM1 <> 0 Then
                        RD(4) = Format(dCreditTotalQ4orM1, "#,##0.00")
                    Else
                        RD(4) = ""
                    End If
                    RD(5) = ""
                    RD(6) = ""
                    If dTaxAmortizationAmountFYTD <> 0 Then
                        RD(7) = Format(dTaxAmortizationAmountFYTD, "#,##0.00")
                    Else
                        RD(7) = ""
                    End If
                    RD(8) = ""
                    RD(9) = ""
                    salPage.Add(ModListView.modfunListViewJoin("Y"))
                    sAppend = MLV(MLV.Count - 1)
                    MLV.Item(MLV.Count - 1) = "3" & cmfullRow & sAppend
                End If


                ' Footer naming the percentage column and file, shown only for percentage-driven
                ' terms.
                If bTermCouldBeExcelColumnLetter Then
                    If SamRecord(11) <> "" Then
                        RD(0) = "%Column " & SamRecord(11) & "  File " & sPercentFile
                        RD(1) = ""
                        RD(2) = ""
                        RD(3) = ""
                        RD(4) = ""
                        RD(5) = ""
                        RD(6) = ""
                        RD(7) = ""
                        RD(8) = ""
                        RD(9) = ""
                        salPage.Add(RD(0))
                        MLV.Add(Join(RD, cmChar))
                    End If
                End If


                ' The printer flag is forced False while REPORTVIEW opens at width setting 4, then
                ' both values are put back.
                Dim bSave As Boolean = bmReportPrinter
                qsubDoing(False, "")

                bmReportPrinter = False
                imRVWidthReportNumber = 4
                qfunOpenAForm(Me, "REPORTVIEW")
                imRVWidthReportNumber = 1
                bmReportPrinter = bSave
            Catch ex As Exception
                ' Any failure while building or opening the schedule ends in a message box; the
                ' cleanup below still runs.
                qfunMsgBox(ex.ToString,
                            "Generating schedule in " & Me.Name.ToString,
                            "K", "K", "1")
            End Try
        End If
        ' Runs whether or not the row passed validation. It empties the report buffers and
        ' restores every value saved at the start, so the form's own listing is left as it was.
        smFormReportViewSortStuff = ""
        smFormReportViewSalPageStuff = ""
        bmCancelPBar = False
        salPage = New ArrayList
        ModListView.alMLVColumnNames = New ArrayList
        ModListView.MLVColumns = New ArrayList
        MLV = New ArrayList
        ModListView.MLVText = ""
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
        iCalcCounter = iSaveiCalcCounter
        irecordscount = iSaverecordscount
        bShowFutureRecordsAsBlankIfCalculatingAPriorDate = bSaveShowFutureRecordsAsBlank
        amCF(1) = sSaveCF1
        amCF(2) = sSaveCF2
        sWasDate = sSaveWasDate
        bCalculateTaxes = bSaveCalculateTaxes
        imRVWidthReportNumber = 1
        ' Re-registers ListView1 as the only control whose fonts are resized, then reapplies the
        ' sizes.
        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()
        qsubDoing(False, "")

    End Sub

    '8888888888888888888888888888888888888888888888888888888888888888888888888888888888888888888
    Private Function psubQuarterlyTotals(bQuarterlyIsActive As Boolean, _
                ByVal MyLV As System.Windows.Forms.ListView, bIsLVdone As Boolean, _
                iFiscalMonth As Integer, sThisMonth As String, _
                DQ1 As Decimal, DQ2 As Decimal, DQ3 As Decimal, _
                DA1 As Decimal, DA2 As Decimal, DA3 As Decimal) As Boolean

        ' No totals when quarterly totals are off or the fiscal month is outside 1 to 12.
        If bQuarterlyIsActive = False Then Return False
        If iFiscalMonth < 1 Or iFiscalMonth > 12 Then Return False

        ' Parameters are ByVal, so zeroing the tax sums here only hides the tax column and leaves
        ' the caller's sums unchanged.
        If bTheyHaveTheTaxOption = False Then
            DA3 = 0
            DQ3 = 0
        End If


        '*****************DOLLAR TOTAL
        Dim bProceed As Boolean = False
        ' Month number from the first two characters of the MM/dd/yyyy date. A positive iqtr means
        ' a quarter row is due this month and picks its label; any positive value other than 2 to
        ' 4 is labeled "1st".
        Dim iThisMonth As Integer = sThisMonth.Substring(0, 2)
        Dim iqtr As Integer = ModFASBbondAmortizeStraightLine.modfunGetaFiscalQuarter(iThisMonth, iFiscalMonth)
        If iqtr > 0 Then
            bProceed = True
        End If
        Dim sqtr As String = ""

        ' At the end of the list, a leftover quarter amount produces a "Final Quarter total" row
        ' even when this month closes no quarter.
        If bProceed = False Then
            If bIsLVdone AndAlso DQ1 <> 0 Then
                bProceed = True
                sqtr = "Final"
            End If
        Else
            sqtr = "1st"
            If iqtr = 2 Then
                sqtr = "2nd"
            ElseIf iqtr = 3 Then
                sqtr = "3rd"
            ElseIf iqtr = 4 Then
                sqtr = "4th"
            End If
        End If
        Dim sAppend As String = ""
        ' Returns False with nothing printed, so the caller keeps accumulating.
        If bProceed = False And bIsLVdone = False Then
            Return False
        Else
            ' On the final call, a zero quarter amount suppresses the quarter row even when iqtr
            ' is positive.
            If bIsLVdone AndAlso DQ1 = 0 Then bProceed = False
            If bProceed Then
                sqtr &= " Quarter total"
                RD(0) = sqtr
                If DQ1 <> 0 Then
                    RD(1) = Format(DQ1, "#,##0.00")
                Else
                    RD(1) = ""
                End If
                RD(2) = ""
                RD(3) = ""
                If DQ2 <> 0 Then
                    RD(4) = Format(DQ2, "#,##0.00")
                Else
                    RD(4) = ""
                End If

                RD(5) = ""
                RD(6) = ""
                If DQ3 <> 0 Then
                    RD(7) = Format(DQ3, "#,##0.00")
                Else
                    RD(7) = ""
                End If
                RD(8) = ""
                RD(9) = ""
                salPage.Add(ModListView.modfunListViewJoin("Y"))
                sAppend = MLV(MLV.Count - 1)
                ' Quarter rows get the "1" & cmfullRow marker and annual rows get "2".
                MLV.Item(MLV.Count - 1) = "1" & cmfullRow & sAppend
            End If
            ' And binds tighter than Or, so the annual row prints when this is the fiscal month,
            ' or when this is the final call and the annual amount is nonzero.
            If iThisMonth = iFiscalMonth Or bIsLVdone And DA1 <> 0 Then
                Dim sB As String = ""
                ' With fiscal month 12 the label is just the year, e.g. "YYYY Annual Total".
                ' Otherwise the month name from modFunGetAlphaMonth comes before the year.
                If iFiscalMonth = 12 Then
                    sB = sThisMonth.Substring(6, 4) & " Annual Total"
                Else
                    sB = modFunGetAlphaMonth(sThisMonth) & " " & sThisMonth.Substring(6, 4) & " Annual Total"
                End If
                RD(0) = sB
                If DA1 <> 0 Then
                    RD(1) = Format(DA1, "#,##0.00")
                Else
                    RD(1) = ""
                End If
                RD(2) = ""
                RD(3) = ""
                If DA2 <> 0 Then
                    RD(4) = Format(DA2, "#,##0.00")
                Else
                    RD(4) = ""
                End If

                RD(5) = ""
                RD(6) = ""
                If DA3 <> 0 Then
                    RD(7) = Format(DA3, "#,##0.00")
                Else
                    RD(7) = ""
                End If
                RD(8) = ""
                RD(9) = ""
                salPage.Add(ModListView.modfunListViewJoin("Y"))
                sAppend = MLV(MLV.Count - 1)
                MLV.Item(MLV.Count - 1) = "2" & cmfullRow & sAppend
            End If
            ' Returns True whenever it gets past the early return, even when the final call
            ' printed nothing. The caller then resets its sums.
            Return True
        End If
    End Function


    '8888888888888888888888888888888888888888888888888888888888888888888888888888888888888888888
    Private ibSTnumber As Integer
    Private Sub psubSTReport(ioption As Integer)
        ibSTnumber = ioption

        Try
            ' The thread is only constructed here and then handed to qsubPBarStartoThread together
            ' with the progress bar.
            oThread = New System.Threading.Thread(AddressOf psubSTReportThreadStart)
            qsubPBarStartoThread(Me, "Reports")
        Catch ex As Exception
            qfunMsgBox(ex.ToString,
                        "Opening ProgressBar open in " & Me.Name.ToString,
                        "K", "K", "1")
        End Try

        ' These resets run after the progress-bar call returns, even if it failed.
        bmCancelPBar = False
        bmMoreReportsAreComing = False
        imRVWidthReportNumber = 1
        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
        Refresh()
    End Sub
    '8888888888888888888888888888888888888888888888888888888888888888888888888888888888888888888
    Private Sub psubSTReportThreadStart()
        ' Thread entry: runs the report between the progress-bar begin and end calls. On an
        ' exception it reports the error and sets bmCancelPBar True, skipping the end call;
        ' imError is left at 0 either way.
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False

            psubSTReportThreadDoit()

            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0
    End Sub

End Class
