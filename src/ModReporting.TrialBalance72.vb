Option Strict Off
Option Explicit On

Partial Module ModReporting

    ''' <summary>
    ''' Trial balance of the bond calculators outside the business version (subtotals 9,10 or the
    ''' row header subtotals). The USCFASBTB layout for bonds: field 4 premium/discount, 24 this
    ''' period's recognition, 25 accumulated, 26 P/D balance, 14 par, 17 cost basis, 3 begin, 12
    ''' maturity, 16 EIR, 15 coupon, 11 the P or D type. This version posts no journal, so its
    ''' subtotals carry no journal lines; totals show par-weighted EIR and coupon.
    ''' </summary>
    Private Sub psubVALREREL72TRIALBALANCE(ByVal isection As Integer)
        Dim i As Integer
        Dim sValue As String = ""
        Dim bDetail As Boolean = True
        Dim bTotal As Boolean = False
        ' Default label for a line; every printed line replaces it, at 391 for a detail record or
        ' at 448 for a total section.
        Dim cDetailID As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Dim sDate As String = ""
        Dim sDue As String = ""
        Dim sValue1 As String = ""
        Dim sValue2 As String = ""
        Dim sTypeBreak As String = ""

        Select Case isection
            Case 1
                ' Columns 1 to 6 the amounts; 7 and 8 par times EIR and coupon, 9 the par weight.
                daTotals = New Decimal(10, 9) {}

                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList
                MLVText = modfunUSCname(smUSCchoice) & smFeed
                MLVText = MLVText & "Calculation, Accumulated and Balances as of " & sReportTitleLine
                ' With more reports queued, the screen heading tells the user how to move on to
                ' the next one.
                If bmMoreReportsAreComing Then
                    MLVText = MLVText & "    Click ""Finished F4"" for the next report." & smFeed
                Else
                    MLVText = MLVText & smFeed
                End If
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
                ' Counts the heading lines put on the page so far; the second title line below
                ' raises it by one.
                imTitleLines = 4
                If sReportTitleLine2 <> "" Then
                    MLVText = MLVText & "Trial Balance " & sReportTitleLine2 & smFeed
                    salPage.Add("Trial Balance " & sReportTitleLine2)
                    imTitleLines += 1
                End If
                salPage.Add("<Underline>")

                ' Twelve columns, 0 to 11. RF holds each column's format code and RD the text that
                ' modfunListViewJoin joins into one line; every later section refills RD in this
                ' same layout.
                ReDim RF(11)
                ReDim RD(11)
                RF(0) = "L17" : RD(0) = "Reporting for: " & sReportTitleLine
                RF(1) = "R13" : RD(1) = "Prem/Disc"
                If bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly Then RD(1) = "Issue Cost"
                RF(2) = "R13" : RD(2) = sReportTitleLine
                RF(3) = "R13" : RD(3) = "Accumulated"
                RF(4) = "R13" : RD(4) = "P/D Balance"
                If bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly Then RD(4) = "Balance"
                RF(5) = "R14" : RD(5) = "Par"
                RF(6) = "R14" : RD(6) = "Cost Basis"
                RF(7) = "R08" : RD(7) = "Begin"
                RF(8) = "R08" : RD(8) = "Maturity"
                RF(9) = "R07" : RD(9) = "EIR"
                RF(10) = "R07" : RD(10) = "Coupon"
                RF(11) = "R02" : RD(11) = "PD"
                salPage.Add(modfunListViewJoin("C"))

            Case 3
                ' Kept after this record so the subtotal of its group, written next when the group
                ' ends, can label its P&L side by this record's type.
                sDetail1 = UCase(samRecord(11))
                ' Row 3 holds only the current record; psubaddtotals then adds it to rows 4 to 10.
                daTotals(3, 1) = CDec(samRecord(4))
                daTotals(3, 2) = CDec(samRecord(24))
                daTotals(3, 3) = CDec(samRecord(25))
                daTotals(3, 4) = CDec(samRecord(26))
                daTotals(3, 5) = CDec(samRecord(14))
                daTotals(3, 6) = CDec(samRecord(17))
                ' IDs ending in "*" (finalized) stay out of the par weighting, as in USCFASBTB.
                If samRecord(30) <> "" AndAlso samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
                    ' Column 7 is par times coupon (field 15), column 8 par times EIR (field 16),
                    ' and column 9 the par weight. A rate that does not convert zeroes columns 7
                    ' and 8 and leaves column 9 unset.
                    Try
                        daTotals(3, 7) = daTotals(3, 5) * CDec(samRecord(15))
                        daTotals(3, 8) = daTotals(3, 5) * CDec(samRecord(16))
                        daTotals(3, 9) = daTotals(3, 5)
                    Catch
                        daTotals(3, 7) = 0
                        daTotals(3, 8) = 0
                    End Try
                End If
                ' Runs before the detail check, so the totals include this record even when its
                ' own line is hidden.
                psubaddtotals()
                If bmReportDetail Then
                    cDetailID = samRecord(30)
                    If samRecord(59) <> "" Then cDetailID = cDetailID & " " & samRecord(60) & " " & ShowAnyDate(samRecord(59))
                    sDate = ShowAnyDate(samRecord(3))
                    sDue = ShowAnyDate(samRecord(12))
                    sValue1 = samRecord(16)
                    Try
                        ' A rate that is not numeric is shown as its raw text.
                        sValue1 = Format(CDbl(sValue1), "#0.00000")
                    Catch
                    End Try
                    sValue2 = samRecord(15)
                    Try
                        sValue2 = Format(CDbl(sValue2), "#0.00000")
                    Catch
                    End Try
                    sTypeBreak = samRecord(11)
                Else
                    bDetail = False
                End If

            Case 4, 5
                ' A level number of zero or less means no subtotal field at this level, so no line
                ' is printed.
                If iSubs(iSubTotal) > 0 Then
                    iSubTotalRunningCount += 1
                    sValue = Trim(sTotalBreak(iSubTotal))
                    If iSubs(iSubTotal) = 9 Or iSubs(iSubTotal) = 10 Then
                        ' The headings of USCFASBTB's bond subtotals: the P&L side by type, else Offset.
                        Dim sPlusHeading As String = "Offset"
                        If isection = 4 Then
                            ' Section 4 is the P&L side: type "P" gives PremiumP&L, and any other
                            ' type gives DiscountP&L. Section 5 keeps "Offset".
                            If sDetail1 = "P" Then sPlusHeading = "PremiumP&L" Else sPlusHeading = "DiscountP&L"
                        End If
                        sValue = sPlusHeading & ": " & sValue
                    End If
                Else
                    bDetail = False
                End If

            Case 6
                If iSubs(iSubTotal) > 0 Then
                    ' Marks the line as a total so it is followed by blank rows below.
                    bTotal = True
                    sValue = Trim(sTotalBreak(iSubTotal))
                Else
                    bDetail = False
                End If

            Case 7, 8, 9
                ' The running subtotal number advances before the level check, so it also counts
                ' levels that print nothing.
                iSubTotalRunningCount += 1
                If iSubs(iSubTotal) > 0 Then
                    sValue = Trim(sTotalBreak(iSubTotal))
                Else
                    bDetail = False
                End If

            Case 10
                sValue = "Report"
        End Select

        ' Sections 1 and 2 print no data line; section 3 prints a record, and sections 4 to 10
        ' print totals.
        If isection > 2 Then
            If isection > 3 Then
                cDetailID = Format(iaIDCount(isection), "#,##0") & " for " & sValue
                sValue1 = "0.00000"
                sValue2 = "0.00000"
                ' A zero par weight leaves both averages at "0.00000" instead of dividing by zero.
                If daTotals(isection, 9) <> 0 Then
                    ' Example: par 200,000 at coupon 4 and par 600,000 at coupon 6 give (800,000 +
                    ' 3,600,000) / 800,000 = 5.50000 for the Coupon column. Column 8 gives EIR the
                    ' same way.
                    sValue2 = Format(daTotals(isection, 7) / daTotals(isection, 9), "#0.00000")
                    sValue1 = Format(daTotals(isection, 8) / daTotals(isection, 9), "#0.00000")
                End If
                ' On totals the Maturity column carries this label for the weighted rates beside
                ' it.
                sDue = "$Weighted:"
            End If

            RD(0) = cDetailID
            For i = 1 To 6
                RD(i) = Format(daTotals(isection, i), "#,##0.00")
            Next
            RD(7) = sDate
            RD(8) = sDue
            RD(9) = sValue1
            RD(10) = sValue2
            RD(11) = sTypeBreak
            ' The line goes to the page only when bDetail is set; a hidden record still counted in
            ' the totals above.
            If bDetail Then salPage.Add(modfunListViewJoin("Y"))

            If isection > 3 AndAlso bDetail Then
                ' RD is emptied after a total line, so the colouring and blank row below start
                ' from empty cells.
                For i = 0 To UBound(RD)
                    RD(i) = ""
                Next
                If isection < 7 Then
                    If isection <> 6 Then
                        ' Subtotal sections 4 and 5 colour the whole row (colour 1 or 2) and box
                        ' it on the page. Section 6 colours only the first cell.
                        psubAddColorOneRow(isection)
                        salPage = moddatasubInsertBox(salPage, 1, 0)
                    Else
                        psubAddColorFirstColumn(7)
                    End If
                End If
                If bTotal Then
                    ' The return value is dropped, so the empty row reaches the list view only.
                    ' The page gets a " " line instead.
                    modfunListViewJoin("Y")
                    salPage.Add(" ")
                End If
            End If
        End If
    End Sub

End Module
