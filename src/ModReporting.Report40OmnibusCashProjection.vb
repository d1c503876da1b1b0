' Builds the rows of the omnibus cash projection report, one call per report section. Section 1
' sets up the column headings, the page header and a per-month accumulator list. Section 3 expands
' one record into its monthly projected interest, principal, I + P and balance rows. Sections 4 to
' 9 write subtotal rows with a control-break marker, and section 10 writes the report totals.
' Section 1 must run first, since it sizes daTotals, RF and RD and fills
' alVALREREL80MerchantRenewalKeys; section 3 adds into that list by month position and section 10
' reads it back. Rows go to salPage as printed lines and, through modfunListViewJoin, to the MLV
' list.
Option Strict Off
Option Explicit On

Imports System.DateTime

Partial Module ModReporting

    ''' <summary>
    ''' isection selects the work: 1 is the header, 3 a detail record, 4 to 9 subtotal levels and 10
    ''' final totals. Any other value, such as 2, matches no Case and falls outside the closing
    ''' block, so the call adds nothing.
    ''' </summary>
    Private Sub psubVALREREL40OmnibusCashProjection(ByVal isection As Integer)
        Dim i As Integer
        Dim j As Integer
        Dim k As String
        Dim s As String
        '
        Dim bAllowprint As Boolean
        Dim bFinalTotal As Boolean
        '
        Dim sST2 As String        'line 2 in report, 2nd subtotal
        Dim sKeyRecord As String
        'cash projection report
        Dim sReportDate As String
        Dim sBondAccount As String
        Dim sValue As String
        Dim sEIR As String
        Dim sCouponRate As String
        Dim sPD As String
        Dim sTerm As String
        '

        Dim aProjection As ArrayList
        Dim aFields() As String
        Dim sProjectDate As String
        Dim dproj As Double
        Dim dprin As Double
        Dim diandp As Double
        Dim dprinbal As Double

        k = ""
        bAllowprint = True
        bFinalTotal = False
        sST2 = "ST count " & Format(iaIDCount(isection), "#,##0")

        sKeyRecord = ""
        'cash projection report
        sReportDate = ""
        sBondAccount = " "
        sValue = ""
        sEIR = ""
        sCouponRate = ""
        sPD = ""
        sTerm = " "
        '
        Dim sProjectTitleLine As String
        Dim iProjectTitleLine As Integer
        Dim aProjectTitleLine() As String
        ' sReportTitleLine holds two smdot-separated parts. Part 0 is the projection start, later
        ' compared through modDateYYMM, and part 1 is the number of months. A title without a
        ' second part fails at index 1, and a non-numeric second part fails at CInt.
        aProjectTitleLine = Split(sReportTitleLine, smdot, -1, CompareMethod.Text)
        sProjectTitleLine = aProjectTitleLine(0)
        iProjectTitleLine = CInt(aProjectTitleLine(1))
        '
        Select Case isection
            Case 1
                ' define defaults for merchant keys
                alVALREREL80MerchantRenewalKeys = New ArrayList
                ' One zeroed entry per projected month, with six cmChar-separated fields: label,
                ' interest, principal, I + P, balance and weighted coupon dollars. Section 3 adds
                ' into them by index.
                For i = 1 To iProjectTitleLine
                    alVALREREL80MerchantRenewalKeys.Add("None" & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00")
                Next

                ' Rows 0 to 10 line up with isection values. Columns 2 to 6 hold interest,
                ' principal, I + P, ending balance and beginning principal. Redimensioning here
                ' starts every total at zero for a new run.
                ReDim daTotals(10, 6)
                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList
                MLVText = modfunUSCname(smUSCchoice) & smFeed
                MLVText = MLVText & "Click ""Finished F4"" when done." & smFeed
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
                ' The header is 4 lines, or 5 when the optional second title line is added to both
                ' the screen text and the page.
                imTitleLines = 4
                If sReportTitleLine2 <> "" Then
                    MLVText = MLVText & sReportTitleLine2 & smFeed
                    salPage.Add(sReportTitleLine2)
                    imTitleLines = 5
                End If
                MLVText = MLVText & "Primarily for MBS and similar type records which typify ""one big loan""." & smFeed
                MLVText = MLVText & "The system will calculcate a monthly P&I payment based on ending Par/Principal balance as of Calendar month, coupon rate and remaining term." & smFeed
                MLVText = MLVText & "Projected monthly interest (360/360), principal plus the sum of both as I + P." & smFeed
                MLVText = MLVText & "Where a P&I can't be determined, such as a zero interest rate, monthly principal will be principal/remaining term." & smFeed
                MLVText = MLVText & "Finalized records, such as paid off or matured, do not appear on the report." & smFeed

                'start detail
                salPage.Add("<Underline>")
                ' Columns 0 to 11. RF holds each column's format code and RD its heading; every
                ' later row reuses RD for its cell values before they are joined.
                ReDim RF(11)
                ReDim RD(11)
                'create columns
                RF(0) = "L17"
                RD(0) = saShortFName(30)
                RF(1) = "R13"
                RD(1) = "Month"
                RF(2) = "R15"
                RD(2) = "Interest"
                RF(3) = "R16"
                RD(3) = "Par at P&I"
                ' A CPR above zero replaces the principal heading with the rate to five decimals,
                ' e.g. 6 gives "Par at CPR 6.00000%".
                If dmVALREREL72OmniProjectionsCPR > 0 Then
                    RD(3) = "Par at CPR " & Format(dmVALREREL72OmniProjectionsCPR, "#,##0.00000") & "%"
                End If
                RF(4) = "R16"
                RD(4) = "I + P"
                RF(5) = "R16"
                RD(5) = "Principal Balance"
                RF(6) = "R08"
                RD(6) = saShortFName(3)
                RF(7) = "R08"
                RD(7) = "Mature"
                RF(8) = "R07"
                RD(8) = "EIR"
                ' The EIR heading is blanked only for a non-detail marketing run.
                If bmReportDetail = False Then
                    If bmMarketing = True Then
                        RD(8) = ""
                    End If
                End If
                RF(9) = "R07"
                RD(9) = "Coupon Rate"
                RF(10) = "R02"
                RD(10) = "PD"
                RF(11) = "R03"
                RD(11) = "Term"
                salPage.Add(modfunListViewJoin("C"))

            Case 3
                ' Kept in sDetail1 so the subtotal sections 4 to 6 can map this record's type
                ' letter to journal and label text.
                sDetail1 = UCase(samRecord(11))
                'matures column
                sBondAccount = samRecord(30)
                ' Outside USC choice "40", the account cell also carries field 60 and the date in
                ' field 59, when field 59 is not empty.
                If smUSCchoice <> "40" Then
                    If samRecord(59) <> "" Then
                        sBondAccount = sBondAccount & " " & samRecord(60) & " " & ShowAnyDate(samRecord(59))
                    End If
                End If
                '
                sKeyRecord = samRecord(30) & ",R#" & samRecord(7)
                sReportDate = ShowAnyDate(samRecord(3))
                sValue = ShowAnyDate(samRecord(12))
                sEIR = samRecord(16)
                sCouponRate = samRecord(15)
                sPD = samRecord(11)
                '
                ' generate arraylist of strings for projected interest
                aProjection = New ArrayList
                ' Each returned string has six cmChar-separated fields: month label, interest,
                ' principal, I + P, principal balance and term. The New ArrayList above is
                ' replaced by this return value.
                aProjection = modfunOmnibusCashProjectionStream(sProjectTitleLine, iProjectTitleLine)
                ' An empty projection still yields one "None" row with the record's current
                ' principal (field 14) as its balance, so the record still appears and its balance
                ' still reaches the totals.
                If aProjection.Count = 0 Then
                    aProjection.Add("None" & cmChar & "0.00" & cmChar & "0.00" & cmChar & "0.00" & cmChar & samRecord(14) & cmChar & "0")
                End If
                'add beginning principal value on report
                daTotals(3, 6) += CDec(samRecord(14))
                For i = 0 To aProjection.Count - 1
                    aFields = Split(aProjection.Item(i), cmChar, -1, CompareMethod.Text)
                    dproj = aFields(1)
                    ' update fund grand totals
                    dprin = aFields(2)
                    diandp = aFields(3)
                    dprinbal = aFields(4)
                    sTerm = aFields(5)

                    daTotals(3, 2) += CDec(dproj)
                    daTotals(3, 3) += CDec(dprin)
                    daTotals(3, 4) += CDec(diandp)
                    ' Balance is assigned, not added, so column 5 ends up holding the last month's
                    ' balance of the latest record.
                    daTotals(3, 5) = dprinbal
                    ' Month i of this record is added into accumulator entry i. Sums are written
                    ' back through Format with two decimals, so each addition is rounded to cents.
                    ' If a step throws, such as a failed conversion or i past the list's end, the
                    ' empty Catch skips that month's accumulation and the report goes on.
                    Try
                        ' client overall accumulation, for reporting in slope graph
                        'format of elements; merchantkey, dproj, dprin, dpandi, balance, coupon rate
                        Dim aKeyFields() As String
                        aKeyFields = Split(alVALREREL80MerchantRenewalKeys(i), cmChar, -1, CompareMethod.Text)
                        Dim dproj2 As Double
                        Dim dprin2 As Double
                        Dim dpandi2 As Double
                        Dim dbal2 As Double
                        Dim dcrate2 As Double
                        dproj2 = dproj + aKeyFields(1)
                        dprin2 = dprin + aKeyFields(2)
                        dpandi2 = diandp + aKeyFields(3)
                        dbal2 = dprinbal + aKeyFields(4)
                        dcrate2 = aKeyFields(5)
                        '
                        If modDateYYMM(samRecord(22)) > modDateYYMM(sProjectTitleLine) Then
                            dcrate2 = aKeyFields(5) + dprinbal * (samRecord(15) / 100)
                        End If
                        '
                        alVALREREL80MerchantRenewalKeys(i) = aFields(0) & cmChar _
                        & Format(dproj2, "#,##0.00") & cmChar _
                        & Format(dprin2, "#,##0.00") & cmChar _
                        & Format(dpandi2, "#,##0.00") & cmChar _
                        & Format(dbal2, "#,##0.00") & cmChar _
                        & Format(dcrate2, "#,##0.00")
                    Catch ex As Exception
                    End Try
                    'end client accumulation
                    If bmReportDetail = True Then
                        ' A record's first month is preceded by a Begin row with its identifying
                        ' columns and current principal. The term shown comes from the first
                        ' projection row.
                        If i = 0 Then
                            RD(0) = sBondAccount
                            RD(1) = "Begin"
                            RD(2) = ""
                            RD(3) = ""
                            RD(4) = ""
                            RD(5) = samRecord(14)
                            RD(6) = sReportDate
                            RD(7) = sValue
                            RD(8) = sEIR
                            RD(9) = sCouponRate
                            RD(10) = sPD
                            RD(11) = sTerm
                            salPage.Add(modfunListViewJoin("Y"))
                        End If
                        ' suppress fields
                        sBondAccount = ""
                        sKeyRecord = ""
                        sReportDate = ""
                        sValue = ""
                        sEIR = ""
                        sCouponRate = ""
                        sPD = ""
                        sTerm = ""
                        '
                        RD(0) = sBondAccount
                        RD(1) = aFields(0)
                        RD(2) = Format(dproj, "#,##0.00")
                        RD(3) = Format(dprin, "#,##0.00")
                        RD(4) = Format(diandp, "#,##0.00")
                        RD(5) = Format(dprinbal, "#,##0.00")
                        RD(6) = sReportDate
                        RD(7) = sValue
                        RD(8) = sEIR
                        RD(9) = sCouponRate
                        RD(10) = sPD
                        RD(11) = sTerm
                        salPage.Add(modfunListViewJoin("Y"))
                        'inset the bond totals after the print, but before the terminated final.
                        If i = aProjection.Count - 1 Then
                            If aProjection.Count > 1 Then
                                RD(0) = sKeyRecord
                                RD(1) = iProjectTitleLine & " month Totals:"
                                RD(2) = Format(daTotals(isection, 2), "#,##0.00")
                                RD(3) = Format(daTotals(isection, 3), "#,##0.00")
                                RD(4) = Format(daTotals(isection, 4), "#,##0.00")
                                RD(5) = ""
                                RD(6) = ""
                                RD(7) = sReportDate
                                RD(8) = sValue
                                RD(9) = sEIR
                                RD(10) = sCouponRate
                                RD(11) = sPD
                                salPage.Add(modfunListViewJoin("Y"))
                            End If
                            ' For projections of more than one month, modfunListViewJoin creates
                            ' an extra MLV row. That row is then overwritten with twelve blank
                            ' cells plus a trailing marker field, separating records in MLV.
                            ' salPage just gets a blank line.
                            If iProjectTitleLine > 1 Then
                                For j = 0 To UBound(RD)
                                    RD(j) = ""
                                Next
                                modfunListViewJoin("Y")
                                s = MLV.Item(MLV.Count - 1)
                                sTerm = " "
                                MLV.Item(MLV.Count - 1) = Join(RD, cmChar) & cmChar & sTerm 'marker
                                salPage.Add(" ")
                            End If
                        End If
                    End If
                Next
                ' psubaddtotals runs once per record, after all its months are in the detail
                ' totals row.
                psubaddtotals()
                bAllowprint = False
                '
            Case 4, 5
                ' A zero at the current subtotal level means no break: nothing is counted and the
                ' closing block prints nothing.
                If iSubs(iSubTotal) > 0 Then
                    iSubTotalRunningCount = iSubTotalRunningCount + 1
                    k = Trim(sTotalBreak(iSubTotal))
                    sST2 = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                    If iSubs(iSubTotal) = 9 Or iSubs(iSubTotal) = 10 Then 'fund
                        Dim smA As String
                        Dim smDE As String
                        smA = "" 'type of report - asset or liability
                        smDE = "" 'journal type - debit/credit
                        If sDetail1 = "D" Or sDetail1 = "I" Then 'dr / Income is always a debit
                            smDE = "I"
                            If isection = 4 Then
                                smA = "Income"
                            Else
                                smA = "Liability"
                            End If
                        End If
                        If sDetail1 = "P" Or sDetail1 = "E" Then 'cr - expense is a credit
                            smDE = "E"
                            If isection = 4 Then
                                smA = "Expense"
                            Else
                                smA = "Asset"
                            End If
                        End If
                        If smDE <> "" Then
                            ' The journal amount is column 2 of this section's totals, the
                            ' projected interest.
                            psubMakeJV(isection, smDE, k, "", daTotals(isection, 2), iSubTotalRunningCount) 'journal station
                        End If
                        'change the literals
                        smA = smA & " GL: " & k
                        k = smA
                    End If
                Else
                    bAllowprint = False
                End If
                '

            Case 6
                If iSubs(iSubTotal) > 0 Then
                    sST2 = "Total count=" & Format(iaIDCount(isection), "#,##0")
                    ' Makes the closing block add a blank marker row after the label.
                    bFinalTotal = True
                    ' Level 11 replaces the break key with a name for the type letter. Unknown
                    ' letters fall back to the trimmed break key.
                    If iSubs(iSubTotal) = 11 Then 'doc code
                        Select Case UCase(sDetail1)
                            Case "D"
                                k = "DISCOUNTS"
                            Case "E"
                                k = "Fee Expense"
                            Case "I"
                                k = "Fee Income"
                            Case "P"
                                k = "PREMIUMS"
                            Case "N"
                                k = "Neither"
                            Case Else
                                k = Trim(sTotalBreak(iSubTotal))
                        End Select
                    Else
                        k = Trim(sTotalBreak(iSubTotal))
                    End If
                Else
                    bAllowprint = False
                End If
            Case 7, 8, 9 'fund, doc code, sub doc (future use)
                ' Unlike sections 4 and 5, the running subtotal number advances here even when the
                ' level is zero and nothing prints.
                iSubTotalRunningCount = iSubTotalRunningCount + 1
                sST2 = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    k = Trim(sTotalBreak(iSubTotal))
                Else
                    bAllowprint = False
                End If
            Case 10 'final totals            
                If bmReportDetail = True Then
                    RD(0) = "REPORT TOTALS"
                Else
                    RD(0) = "CASH PROJECTION TOTALS"
                End If
                RD(1) = "Begin"
                RD(2) = ""
                RD(3) = ""
                RD(4) = ""
                ' The Begin balance is column 6 of the section 10 totals row, the beginning
                ' principal column.
                RD(5) = Format(daTotals(isection, 6), "#,##0.00")
                RD(6) = ""
                RD(7) = ""
                RD(8) = ""
                RD(9) = ""
                RD(10) = ""
                RD(11) = ""
                salPage.Add(modfunListViewJoin("Y"))


                ' One row per projected month, read from the accumulator entries filled in section
                ' 3.
                For i = 0 To alVALREREL80MerchantRenewalKeys.Count - 1
                    aFields = Split(alVALREREL80MerchantRenewalKeys(i), cmChar, -1, CompareMethod.Text)
                    RD(0) = ""
                    RD(1) = aFields(0)
                    RD(2) = aFields(1)
                    RD(3) = aFields(2)
                    RD(4) = aFields(3)
                    RD(5) = aFields(4)

                    RD(6) = ""
                    RD(7) = ""
                    RD(8) = "$Weighted:"
                    ' The weighted rate is summed coupon dollars / summed balance × 100, e.g.
                    ' 5,000.00 / 100,000.00 gives 5.00000. A zero in either field gives 0, and a
                    ' conversion failure leaves the 0 set here.
                    Dim dwcr As Double
                    dwcr = 0.0
                    Try
                        Dim dProjBal As Double
                        Dim dbal As Double
                        dProjBal = aFields(4)
                        dbal = aFields(5)
                        If dProjBal = 0 Or dbal = 0 Then
                            dwcr = 0
                        Else
                            dwcr = aFields(5) / aFields(4)
                            dwcr = dwcr * 100
                        End If

                    Catch ex As Exception
                    End Try
                    RD(9) = Format(dwcr, "#0.00000")
                    RD(10) = ""
                    RD(11) = ""
                    salPage.Add(modfunListViewJoin("Y"))
                    'add to master list, alVALREREL80InvestorGraph
                    alVALREREL80InvestorGraph.Add(RD(1) & cmChar & RD(4))

                    ' After the last month, a month-totals row with the record count prints only
                    ' when there is more than one month.
                    If i = alVALREREL80MerchantRenewalKeys.Count - 1 Then
                        If alVALREREL80MerchantRenewalKeys.Count > 1 Then
                            RD(0) = "Total records: " & Format(iaIDCount(isection), "#,##0")
                            RD(1) = iProjectTitleLine & " month Totals:"
                            RD(2) = Format(daTotals(isection, 2), "#,##0.00")
                            RD(3) = Format(daTotals(isection, 3), "#,##0.00")
                            RD(4) = Format(daTotals(isection, 4), "#,##0.00")
                            RD(5) = ""
                            RD(6) = ""
                            RD(7) = ""
                            RD(8) = ""
                            RD(9) = ""
                            RD(10) = ""
                            RD(11) = ""
                            salPage.Add(modfunListViewJoin("Y"))
                        End If
                    End If
                Next
        End Select
        '

        If isection > 3 And isection < 10 Then
            RD(0) = sST2
            RD(1) = iProjectTitleLine & " month Totals:"
            RD(2) = Format(daTotals(isection, 2), "#,##0.00")
            RD(3) = Format(daTotals(isection, 3), "#,##0.00")
            RD(4) = Format(daTotals(isection, 4), "#,##0.00")
            RD(5) = Format(daTotals(isection, 5), "#,##0.00")
            RD(6) = sReportDate
            RD(7) = sValue
            RD(8) = sEIR
            RD(9) = sCouponRate
            RD(10) = sPD
            RD(11) = ""
            If bAllowprint = True Then salPage.Add(modfunListViewJoin("Y"))

            ' Next comes a control-break row. All cells are cleared and column 0 is set to the
            ' label k. The MLV row just created by modfunListViewJoin is then overwritten with
            ' these cells plus a trailing marker field.
            If isection > 3 Then 'sets DV control break for ST's unless fund. start new report after print
                For j = 0 To UBound(RD)
                    RD(j) = ""
                Next
                RD(0) = k
                If bAllowprint = True Then
                    modfunListViewJoin("Y")
                    s = MLV.Item(MLV.Count - 1)
                    sTerm = " "
                    MLV.Item(MLV.Count - 1) = Join(RD, cmChar) & cmChar & sTerm 'marker
                    'add C2 label, ST1 etc to page.
                    salPage.Add(RD(0))
                    RD(0) = ""
                    ' Sections 4 to 6 also apply the section colour and insert a box into the page
                    ' list after the label.
                    If isection > 3 And isection < 7 Then
                        psubAddColor(isection)
                        salPage = moddatasubInsertBox(salPage, 2, 0)
                    End If
                    ' Section 6 adds one more blank marker row and a blank page line after its
                    ' label.
                    If bFinalTotal = True Then
                        modfunListViewJoin("Y")
                        s = MLV.Item(MLV.Count - 1)
                        sTerm = " "
                        MLV.Item(MLV.Count - 1) = Join(RD, cmChar) & cmChar & sTerm 'marker
                        salPage.Add(" ")
                    End If
                End If
            End If
        End If


    End Sub

End Module
