' Builds the reconciliation report one call at a time, with isection choosing the step. Section 1
' resets totals and writes the title and heading rows. Section 3 runs once per record: it loads
' row 3 of daTotals from the current samRecord and calls psubaddtotals. Sections 4 through 10
' print subtotal and total rows from their own daTotals row. The module-level sDetail1, dVariable1
' and dvariable2 carry values from one call to the next, so section 1 must run before any section
' 3 call.
Partial Module ModReporting

    ''' <summary>
    ''' Set to samRecord(30) of the most recent detail record in section 3.
    ''' </summary>
    Dim sDetail2 As String
    ''' <summary>
    ''' Reset in section 1; for report choice "44" it adds up column 4 of each record whose type
    ''' code is "D".
    ''' </summary>
    Dim dVariable1 As Double
    ''' <summary>
    ''' Same as dVariable1, but for records whose type code is "P".
    ''' </summary>
    Dim dvariable2 As Double


    Private Sub psubVALREREL72ReconciliationReport(ByVal isection As Integer)
        Dim I As Integer
        Dim sTotalBreakDesc As String = ""
        Dim bDataLine As Boolean = True
        Dim bTotalCount As Boolean = False
        ' Default label for the row. Every section that prints a count replaces it, and the detail
        ' branch of section 3 puts the record's own text here.
        Dim sTotalCount As String = "ST count " & Format(iaIDCount(isection), "#,##0")

        Dim sDate As String = ""
        Dim sMaturity As String = ""
        Dim sWeightedEIR As String = ""
        Dim sWeightedCouponRate As String = ""
        Dim sRiskLevel As String = ""

        Dim sDateCell As String = " "
        Dim sMaturityCell As String = " "
        Dim sAltBV As String
        Dim sDates() As String
        Dim sDate2 As String

        ' Section 2 has no case here and is also skipped by the isection > 2 test below, so a call
        ' with 2 does nothing.
        Select Case isection

            Case 1 'PSUbBeginAddTotalssection1

                dVariable1 = 0
                dvariable2 = 0
                ' Clears every total to zero, rows 0 to 10 by columns 0 to 19; a row is chosen by
                ' section number and a column by the report column number.
                ReDim daTotals(10, 19)

                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList

                MLVText = modDocVALREREL.modfunUSCname(modDocVALREREL.smUSCchoice) & smFeed
                MLVText = MLVText & "Ending balances as of " & sReportTitleLine
                If bmMoreReportsAreComing Then
                    MLVText = MLVText & "    Click ""Finished F4"" for the next report." & smFeed
                Else
                    MLVText = MLVText & smFeed
                End If

                'every report on the salPage array starts with Line 1, page number, title line, underline and column headings
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modDocVALREREL.modfunUSCname(modDocVALREREL.smUSCchoice) & cmPageNumber)
                ' Counts the four lines already added plus the title line, so it ends at 5.
                imTitleLines = 4 'we always have 4 title lines on the most detailed reports
                salPage.Add("Reconciliation Report " & sReportTitleLine2)
                imTitleLines = imTitleLines + 1
                salPage.Add("<Underline>")

                ReDim RF(19)
                ReDim RD(19)

                RF(0) = "L17" : RD(0) = "Reconciliation for " & sReportTitleLine

                'preset the column names
                For I = 1 To 14
                    ' Slots 1 to 14 line up with daTotals columns 1 to 14, which the total rows
                    ' format into the same positions. Slots 15 to 19 hold the date, maturity, two
                    ' rate values and risk text instead.
                    RF(I) = "R13"
                    Select Case I
                        Case 1 : RD(I) = "Par Begin"
                        Case 2 : RD(I) = "Premium Begin"
                        Case 3 : RD(I) = "Discount Begin"
                        Case 4 : RD(I) = "Book Value Begin"
                        Case 5 : RD(I) = "Par New"
                        Case 6 : RD(I) = "Premium New"
                        Case 7 : RD(I) = "Discount New"
                        Case 8 : RD(I) = "Par Repaid"
                        Case 9 : RD(I) = "Premium Expense"
                        Case 10 : RD(I) = "Discount Income"
                        Case 11 : RD(I) = "Par End"
                        Case 12 : RD(I) = "Premium End"
                        Case 13 : RD(I) = "Discount End"
                        Case 14 : RD(I) = "Book Value End"
                    End Select
                Next I

                RF(15) = "R08" : RD(15) = "Begin Date"
                RF(16) = "R08" : RD(16) = "Maturity"
                RF(17) = "R07" : RD(17) = "EIR"
                RF(18) = "R07" : RD(18) = "Rate"
                RF(19) = "R02" : RD(19) = "PD"

                salPage.Add(modListView.modfunListViewJoin("C"))


            Case 3 'PSUbAddTotalssection3

                sDateCell = moddata.samRecord(7)
                sMaturityCell = moddata.samRecord(30)
                sDetail2 = moddata.samRecord(30)
                sDetail1 = UCase(moddata.samRecord(11))
                ' samRecord(13) holds several amounts joined by smdot. The code reads pieces 0, 1,
                ' 2, 4, 5 and 6, so a field with fewer than seven pieces raises an index error
                ' here, because there is no Try around these lines.
                sDates = Split(moddata.samRecord(13), moddata.smdot, -1, CompareMethod.Text)

                ' Compares the record's begin date with the span's first month as YYMM values.
                ' Older records fill the Begin columns 1 to 4; records that start inside the span
                ' fill the New columns 5 to 7. Type "P" goes to the premium column and any other
                ' type code goes to the discount column.
                If moddata.modDateYYMM(moddata.samRecord(3)) < moddata.modDateYYMM(ModFASB.smVALREREL72ReportSpanBeginMonth) Then
                    daTotals(3, 1) = CDec(sDates(0))
                    If sDetail1 = "P" Then
                        daTotals(3, 2) = CDec(sDates(1))
                    Else
                        daTotals(3, 3) = CDec(sDates(1))
                    End If
                    daTotals(3, 4) = CDec(sDates(2))
                Else
                    daTotals(3, 5) = CDec(sDates(0))

                    If sDetail1 = "P" Then
                        daTotals(3, 6) = CDec(sDates(1))
                    Else
                        daTotals(3, 7) = CDec(sDates(1))
                    End If

                End If

                ' Pieces 4 and 5 add to New par and New premium or discount in both branches. A
                ' record that already existed at the start can still show new amounts.
                daTotals(3, 5) = daTotals(3, 5) + CDec(sDates(4))

                If sDetail1 = "P" Then
                    daTotals(3, 6) = daTotals(3, 6) + CDec(sDates(5))
                Else
                    daTotals(3, 7) = daTotals(3, 7) + CDec(sDates(5))
                End If

                daTotals(3, 11) = CDec(moddata.samRecord(42))

                If sDetail1 = "P" Then
                    daTotals(3, 12) = CDec(moddata.samRecord(26))
                Else
                    daTotals(3, 13) = CDec(moddata.samRecord(26))
                End If

                daTotals(3, 14) = CDec(moddata.samRecord(17))
                ' Example: begin par 1,000, new par 200 and end par 900 give (900 − 1,200) × −1 =
                ' 300 repaid.
                daTotals(3, 8) = (daTotals(3, 11) - (daTotals(3, 1) + daTotals(3, 5))) * -1 'par repaid in is the negative of the math for the balance

                If sDetail1 = "P" Then
                    daTotals(3, 9) = CDec(moddata.samRecord(24))
                Else
                    daTotals(3, 10) = CDec(moddata.samRecord(24))
                End If

                If Not moddata.samRecord(59) = "" Then
                    'amortizing assets do not have a disposition date
                Else
                    ' If a rate field will not convert, the Catch swallows the error and columns
                    ' 15 to 17 keep whatever they held before.
                    Try
                        Dim dEIRRate As Decimal = CDec(moddata.samRecord(16))
                        Dim dNRRate As Decimal = CDec(moddata.samRecord(15))
                        'weighted eir
                        daTotals(3, 15) = daTotals(3, 11) * dEIRRate
                        'weighted nr
                        daTotals(3, 16) = daTotals(3, 11) * dNRRate
                        'total weighting divisor
                        daTotals(3, 17) = daTotals(3, 17) + daTotals(3, 11)
                    Catch

                    End Try
                End If


                ' Reads column 4 of the current section's row. In section 3 that column is set
                ' only on the begin-balance branch above.
                If modDocVALREREL.smUSCchoice = "44" Then
                    Select Case UCase(moddata.samRecord(11))
                        Case "D" : dVariable1 = dVariable1 + daTotals(isection, 4)
                        Case "P" : dvariable2 = dvariable2 + daTotals(isection, 4)
                    End Select
                End If

                ' Piece 6 becomes column 18, the Earned Interest line of the P&L recap.
                daTotals(3, 18) = CDec(sDates(6))

                Try
                    'accrual
                    sDate2 = Trim(moddata.samRecord(59))
                    If Not sDate2 = "" Then
                        ' Both ends are inclusive by YYMM. With a span from 2301 to an accrual
                        ' month of 2312, a date in 2312 is counted and one in 2401 is not. Without
                        ' a date, or with a bad value, column 19 is left as it was.
                        If moddata.modDateYYMM(sDate2) >= moddata.modDateYYMM(ModFASB.smVALREREL72ReportSpanBeginMonth) _
                        AndAlso moddata.modDateYYMM(sDate2) <= moddata.modDateYYMM(ModFASB.smVALREREL72AccrualReportingMonth) Then
                            daTotals(3, 19) = CDec(moddata.samRecord(36))
                        End If
                    End If

                Catch

                End Try

                ' Called only after every row 3 column for this record is set.
                psubaddtotals()


                ' With detail turned off, the totals above are still added but no row is printed
                ' for the record.
                If ModCustomer.bmReportDetail = False Then
                    bDataLine = False
                Else
                    sTotalCount = moddata.samRecord(30)
                    If Not moddata.samRecord(59) = "" Then
                        ' A record with a date in field 59 gets field 60 and that date added to
                        ' its label.
                        sTotalCount = sTotalCount & " " & moddata.samRecord(60) & " " & moddata.ShowAnyDate(moddata.samRecord(59))
                    End If
                    sDate = moddata.ShowAnyDate(moddata.samRecord(3))
                    sMaturity = moddata.ShowAnyDate(moddata.samRecord(12))
                    sWeightedEIR = moddata.samRecord(16)
                    sWeightedCouponRate = moddata.samRecord(15)
                    sRiskLevel = moddata.samRecord(11)
                End If

            Case 4, 5 '(without panel stat sections) 4- PSUbAddTotalssection3byDetail

                ' A break value of 0 prints nothing for this subtotal.
                If iSubs(iSubTotal) > 0 Then

                    ' The counter is never reset in this method, so ST numbers keep rising across
                    ' sections 4, 5, 7, 8 and 9.
                    iSubTotalRunningCount = iSubTotalRunningCount + 1
                    sTotalBreakDesc = Trim(sTotalBreak(iSubTotal))
                    sTotalCount = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                    ' sDetail1 still holds the type code of the last detail record from section 3,
                    ' so the label depends on the record just before the break.
                    If (iSubs(iSubTotal) = 9) Or (iSubs(iSubTotal) = 10) Then
                        Dim sPL As String = ""
                        Dim sRow As String = ""

                        If sDetail1 = "D" Or sDetail1 = "I" Then 'deferred balance offset or p&l reconciliation in the account

                            sRow = "I"

                            ' Example: choice "13", type "D", section 4 → "DiscountP&L". Choice
                            ' "40" in the same case → "DeferralP&L".
                            If isection = 4 Then
                                'used by deferral and pl reports

                                Select Case modDocVALREREL.smUSCchoice
                                    Case "13", "40", "44", "49"
                                        sPL = "DiscountP&L"
                                    Case Else 'all other categories
                                        sPL = "DeferralP&L"
                                End Select

                            Else
                                'used by maturity and effective interest reports
                                sPL = "Offset"

                            End If
                        End If

                        If sDetail1 = "P" Or sDetail1 = "E" Then 'premium only
                            sRow = "E"
                            ' In section 5 a premium record sets only sRow, so sPL stays empty.
                            If isection = 4 Then
                                'used by deferral and pl reports

                                Select Case modDocVALREREL.smUSCchoice
                                    Case "13", "40", "44", "49"
                                        sPL = "PremiumP&L"
                                    Case Else
                                        sPL = "DeferralP&L"
                                End Select

                            End If
                        End If

                        ' Runs after both branches above, so report "44" never gets a P&L prefix.
                        If modDocVALREREL.smUSCchoice = "44" Then 'the pl columns are for all party codes except the merged investment and loan report
                            sPL = ""
                        End If

                        ' Example: "13" with "DiscountP&L" → "DiscountP&L: " + break text. "44"
                        ' with an empty sPL → break text alone. "40" with an empty sPL → " GL: " +
                        ' break text.
                        If modDocVALREREL.smUSCchoice = "13" Or modDocVALREREL.smUSCchoice = "44" Or modDocVALREREL.smUSCchoice = "49" Then
                            If sPL = "" Then
                            Else
                                sPL = sPL & ": "
                            End If
                        Else
                            sPL = sPL & " GL: "
                        End If


                        sPL = sPL & sTotalBreakDesc

                        sTotalBreakDesc = sPL

                    End If

                Else
                    bDataLine = False
                End If

            Case 6 'PSUbAddTotalssection1byDetail

                If iSubs(iSubTotal) > 0 Then

                    sTotalCount = "Total count=" & Format(iaIDCount(isection), "#,##0") & " for"
                    bTotalCount = True

                    ' Break 11 labels the group by the last record's type code. Any other letter
                    ' falls back to the stored break text.
                    If iSubs(iSubTotal) = 11 Then
                        Select Case UCase(sDetail1)
                            Case "D" : sTotalBreakDesc = "All Discounts"
                            Case "E" : sTotalBreakDesc = "Fee Expense"
                            Case "I" : sTotalBreakDesc = "Fee Income"
                            Case "P" : sTotalBreakDesc = "All Premiums"
                            Case "N" : sTotalBreakDesc = "Neither"
                            Case Else : sTotalBreakDesc = Trim(sTotalBreak(iSubTotal))
                        End Select
                    Else
                        sTotalBreakDesc = Trim(sTotalBreak(iSubTotal))
                    End If

                Else
                    bDataLine = False
                End If


            Case 7, 8, 9 '7-GET PSUbBeginAddTotalssection4Totals8- PSUbAddDateTotals9-PSUbBeginAddTotalssection0Totals

                ' These sections count up even when the break value is 0 and nothing is printed.
                iSubTotalRunningCount = iSubTotalRunningCount + 1
                sTotalCount = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    sTotalBreakDesc = Trim(sTotalBreak(iSubTotal))
                Else
                    bDataLine = False
                End If

            ' The grand total is never suppressed and has no ST number.
            Case 10 'psubBeginAddTotalssection2
                sTotalCount = "Total count=" & Format(iaIDCount(isection), "#,##0")
                sTotalBreakDesc = "Report"

        End Select

        If isection > 2 Then

            ' Total rows show dollar-weighted rates. Detail rows (section 3) keep the raw record
            ' rates read above.
            If isection > 3 Then
                Try
                    sWeightedEIR = "0.00000"
                    sWeightedCouponRate = "0.00000"
                    ' Example: column 15 = 250,000 and divisor column 17 = 5,000,000 → "0.05000".
                    ' A zero sum or divisor leaves "0.00000".
                    If Not daTotals(isection, 15) = 0 Then
                        If Not daTotals(isection, 17) = 0 Then
                            sWeightedEIR = Format(daTotals(isection, 15) / daTotals(isection, 17), "#0.00000")
                        End If
                        If Not daTotals(isection, 16) = 0 Then
                            sWeightedCouponRate = Format(daTotals(isection, 16) / daTotals(isection, 17), "#0.00000")
                        End If
                    End If

                    ' On total rows the maturity slot shows this label, and the date slot stays
                    ' empty because sDate is set only for detail rows.
                    sMaturity = "$Weighted:"
                Catch
                End Try
            End If

            ' Total rows take amounts from their own section row, and detail rows take them from
            ' row 3.
            RD(0) = sTotalCount
            RD(1) = Format(daTotals(isection, 1), "#,##0.00")
            RD(2) = Format(daTotals(isection, 2), "#,##0.00")
            RD(3) = Format(daTotals(isection, 3), "#,##0.00")
            RD(4) = Format(daTotals(isection, 4), "#,##0.00")
            RD(5) = Format(daTotals(isection, 5), "#,##0.00")
            RD(6) = Format(daTotals(isection, 6), "#,##0.00")
            RD(7) = Format(daTotals(isection, 7), "#,##0.00")
            RD(8) = Format(daTotals(isection, 8), "#,##0.00")
            RD(9) = Format(daTotals(isection, 9), "#,##0.00")
            RD(10) = Format(daTotals(isection, 10), "#,##0.00")
            RD(11) = Format(daTotals(isection, 11), "#,##0.00")
            RD(12) = Format(daTotals(isection, 12), "#,##0.00")
            RD(13) = Format(daTotals(isection, 13), "#,##0.00")
            RD(14) = Format(daTotals(isection, 14), "#,##0.00")

            RD(15) = sDate
            RD(16) = sMaturity
            RD(17) = sWeightedEIR
            RD(18) = sWeightedCouponRate
            RD(19) = sRiskLevel


            If bDataLine = True Then

                ' salPage gets this row before the "40" branch below rewrites the last MLV entry.
                salPage.Add(modListView.modfunListViewJoin("Y"))

                Select Case modDocVALREREL.smUSCchoice
                    Case "40"
                        sAltBV = MLV(MLV.Count - 1)
                        If isection = 3 Then
                            ' For report "40" a detail row's first cell becomes samRecord(30). The
                            ' begin date from samRecord(7) is added as an extra cell after the
                            ' joined slots.
                            RD(0) = sMaturityCell
                        End If
                        MLV(MLV.Count - 1) = Join(RD, cmChar) & cmChar & sDateCell
                End Select

            End If

            If isection > 3 Then

                For I = 0 To UBound(RD)
                    RD(I) = ""
                Next

                ' After the slots are cleared, the break description becomes a label row under the
                ' total.
                RD(0) = sTotalBreakDesc

                If bDataLine = True Then
                    ' The grand total gets no label row.
                    If isection = 10 Then
                    Else
                        ' For section 4 the returned line is not used; salPage gets only the plain
                        ' label text.
                        modListView.modfunListViewJoin("Y")
                        salPage.Add(RD(0))
                        Select Case modDocVALREREL.smUSCchoice
                            Case "40"
                                sAltBV = MLV(MLV.Count - 1)
                                sDateCell = " "
                                MLV(MLV.Count - 1) = Join(RD, cmChar) & cmChar & sDateCell
                        End Select
                    End If
                    RD(0) = ""

                    ' Section 6 colours only the first column, using 7. Sections 4 and 5 colour
                    ' their own section and insert a box into salPage.
                    If isection > 3 And isection < 7 Then

                        If isection = 6 Then
                            psubAddColorFirstColumn(7)
                        Else
                            psubAddColor(isection)
                            salPage = moddata.moddatasubInsertBox(salPage, 2, 0)
                        End If

                    End If

                    Dim bExtraStuff As Boolean = False

                    ' Sections 5 and 10 always get the recap. Section 4 gets it only when
                    ' bmVALREREL72BusinessVersion is off.
                    If (isection = 5) Or (isection = 10) Then
                        bExtraStuff = True
                    End If

                    If ((isection = 4) Or (isection = 5)) AndAlso (Not bmVALREREL72BusinessVersion) Then
                        bExtraStuff = True
                    End If

                    If bExtraStuff = True Then

                        For I = 0 To UBound(RD)
                            RD(I) = ""
                        Next

                        salPage.Add(modListView.modfunListViewJoin("Y"))

                        ' The balance sheet recap uses slots 1 to 8 as four label/value pairs:
                        ' par, premium, discount and book value.
                        RD(0) = "For the period " & sReportTitleLine
                        RD(1) = "BALANCE SHEET RECAP"
                        RD(2) = "PAR"
                        RD(3) = ""
                        RD(4) = "PREMIUMS"
                        RD(5) = ""
                        RD(6) = "DISCOUNTS"
                        RD(7) = ""
                        RD(8) = "BOOK VALUE"

                        salPage.Add(modListView.modfunListViewJoin("Y"))

                        RD(0) = ""
                        RD(1) = "Par Begin"
                        ' The first three pairs add begin + new − repaid or expensed to reach the
                        ' End line. The fourth pair runs Par End + Premium End − Discount End to
                        ' get Book Value End.
                        RD(2) = Format(daTotals(isection, 1), "#,##0.00")
                        RD(3) = "Premium Begin"
                        RD(4) = Format(daTotals(isection, 2), "#,##0.00")
                        RD(5) = "Discount Begin"
                        RD(6) = Format(daTotals(isection, 3), "#,##0.00")
                        RD(7) = "Par End"
                        RD(8) = Format(daTotals(isection, 11), "#,##0.00")

                        salPage.Add(modListView.modfunListViewJoin("Y"))

                        RD(0) = ""
                        RD(1) = "Par New +"
                        RD(2) = Format(daTotals(isection, 5), "#,##0.00")
                        RD(3) = "Premium New +"
                        RD(4) = Format(daTotals(isection, 6), "#,##0.00")
                        RD(5) = "Discount New +"
                        RD(6) = Format(daTotals(isection, 7), "#,##0.00")
                        RD(7) = "Premium End +"
                        RD(8) = Format(daTotals(isection, 12), "#,##0.00")

                        salPage.Add(modListView.modfunListViewJoin("Y"))

                        RD(0) = ""
                        RD(1) = "Par Repaid -"
                        RD(2) = Format(daTotals(isection, 8), "#,##0.00")
                        RD(3) = "Premium Expense -"
                        RD(4) = Format(daTotals(isection, 9), "#,##0.00")
                        RD(5) = "Discount Income -"
                        RD(6) = Format(daTotals(isection, 10), "#,##0.00")
                        RD(7) = "Discount End -"
                        RD(8) = Format(daTotals(isection, 13), "#,##0.00")

                        salPage.Add(modListView.modfunListViewJoin("Y"))

                        RD(0) = ""
                        RD(1) = "Par End ="
                        RD(2) = Format(daTotals(isection, 11), "#,##0.00")
                        RD(3) = "Premium End ="
                        RD(4) = Format(daTotals(isection, 12), "#,##0.00")
                        RD(5) = "Discount End ="
                        RD(6) = Format(daTotals(isection, 13), "#,##0.00")
                        RD(7) = "Book Value End ="
                        RD(8) = Format(daTotals(isection, 14), "#,##0.00")

                        salPage.Add(modListView.modfunListViewJoin("Y"))

                        RD(0) = ""
                        RD(1) = ""
                        RD(2) = ""
                        RD(3) = ""
                        RD(4) = ""
                        RD(5) = ""
                        RD(6) = ""
                        RD(7) = "Book Value Begin -"
                        RD(8) = Format(daTotals(isection, 4), "#,##0.00")

                        salPage.Add(modListView.modfunListViewJoin("Y"))

                        RD(0) = ""
                        RD(1) = "Par Change ="
                        ' Each change is End minus Begin. Example: par 900 end, 1,000 begin →
                        ' −100.00.
                        RD(2) = Format(daTotals(isection, 11) - daTotals(isection, 1), "#,##0.00")
                        RD(3) = "Premium Change ="
                        RD(4) = Format(daTotals(isection, 12) - daTotals(isection, 2), "#,##0.00")
                        RD(5) = "Discount Change ="
                        RD(6) = Format(daTotals(isection, 13) - daTotals(isection, 3), "#,##0.00")
                        RD(7) = "Book Value Change ="
                        RD(8) = Format(daTotals(isection, 14) - daTotals(isection, 4), "#,##0.00")

                        salPage.Add(modListView.modfunListViewJoin("Y"))

                        For I = 0 To UBound(RD)
                            RD(I) = ""
                        Next
                        salPage.Add(modListView.modfunListViewJoin("Y"))

                        ' This shows the weighted coupon rate worked out above. For section 10 it
                        ' stays "0.00000", because its row's column 15 is not written here.
                        RD(0) = "$Dollar weighted coupon rate: " & sWeightedCouponRate
                        RD(1) = "P&L RECAP"
                        salPage.Add(modListView.modfunListViewJoin("Y"))

                        RD(0) = ""
                        RD(1) = "Earned Interest"
                        RD(2) = Format(daTotals(isection, 18), "#,##0.00")
                        salPage.Add(modListView.modfunListViewJoin("Y"))

                        RD(0) = "(the report excludes records finalized"
                        RD(1) = "Premium Expense -"
                        RD(2) = Format(daTotals(isection, 9), "#,##0.00")
                        salPage.Add(modListView.modfunListViewJoin("Y"))

                        RD(0) = "prior to the beginning of the period"
                        RD(1) = "Discount Income +"
                        RD(2) = Format(daTotals(isection, 10), "#,##0.00")
                        salPage.Add(modListView.modfunListViewJoin("Y"))

                        RD(0) = "and records having a Begin Date"
                        RD(1) = "Gain on Sale +"
                        RD(2) = Format(daTotals(isection, 19), "#,##0.00")
                        salPage.Add(modListView.modfunListViewJoin("Y"))

                        RD(0) = "after the end of the period)"
                        RD(1) = "Net Income ="
                        ' Example: interest 500, premium expense 120, discount income 30, gain 10
                        ' → 500 − 120 + 30 + 10 = 420.00.
                        RD(2) = Format(daTotals(isection, 18) - daTotals(isection, 9) + daTotals(isection, 10) + daTotals(isection, 19), "#,##0.00")
                        salPage.Add(modListView.modfunListViewJoin("Y"))

                        ' Section 5 adds one more blank row after its recap.
                        If isection = 5 Then

                            For I = 0 To UBound(RD)
                                RD(I) = ""
                            Next
                            salPage.Add(modListView.modfunListViewJoin("Y"))

                        End If


                    End If

                    ' Only section 6 sets bTotalCount. The count text is not printed here; this
                    ' block only adds blank spacing, one extra line for "40".
                    If bTotalCount = True Then
                        'print the count
                        For I = 0 To UBound(RD)
                            RD(I) = ""
                        Next

                        modListView.modfunListViewJoin("Y")

                        Select Case modDocVALREREL.smUSCchoice
                            Case "40"
                                sAltBV = MLV(MLV.Count - 1)
                                sDateCell = " "
                                MLV(MLV.Count - 1) = Join(RD, cmChar) & cmChar & sDateCell
                                salPage.Add(" ")
                        End Select

                        salPage.Add(" ")

                    End If

                End If

            End If

        End If


    End Sub


End Module
