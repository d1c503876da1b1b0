' Two report builders share one protocol. Each is called once per section number: 1 sets up
' headings and page state, 3 fills one record from samRecord into row 3 of daTotals, 4 to 9 handle
' subtotal breaks, and 10 handles report totals. Both rely on module-level state such as daTotals,
' RF/RD, salPage, MLVText, svariable1 and iSubTotalRunningCount, so section 1 must run first
' because it resizes daTotals, RF and RD. The first builder reports cash interest,
' premium/discount recognition and their net, with weighted rates, optional journal entries and
' extra sale rows. The second reports ending par against cost basis or book value and splits gain
' or loss by its source. For every section above 2, row isection of daTotals is formatted into RD
' and appended to salPage through modfunListViewJoin.
Partial Module ModReporting


    '========================================================================================================
    Private Sub psubVALREREL72CASHINTERESTAMONET(ByVal isection As Integer) '{f}
        '========================================================================================================
        Dim iMaxSubs As Integer = 0
        ' spreadst holds the break value printed on a subtotal label row. bDetailRecords decides
        ' whether this call writes any rows at all. bSubTotalValue adds a trailing blank line
        ' after a subtotal.
        Dim spreadst As String = ""
        Dim bDetailRecords As Boolean = True
        Dim bSubTotalValue As Boolean = False

        ' This default title is overwritten by sections 3 to 10. A call with isection 2 matches no
        ' case and fails the isection > 2 test below, so it builds nothing else.
        Dim stitle As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Dim slocaldate As String = ""
        Dim srate As String = ""
        Dim spaydate As String = ""
        Dim sPD As String = ""
        Select Case isection
            Case 1 'Initialize variables ======================================================================
                ' svariable1 carries the sale explanation from a detail record to its sale row.
                ' dVariable1 counts records with blank cash interest, and that count feeds the
                ' warning written at section 10.
                svariable1 = ""
                dVariable1 = 0
                ' daTotals is indexed as (section, column). Row 3 holds the current record and
                ' rows 4 to 10 hold subtotals and report totals. Columns 1 to 6 are the printed
                ' money columns, 7 is rate times par, 8 is par for the weighted rate, and 9 is the
                ' sale gain or loss.
                ReDim daTotals(10, 9)  'Usually define using number of entries in section columns
                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList 'Initialize Column Headings
                MLV = New ArrayList

                ' MLVText collects the plain-text heading, and each line ends with smFeed.
                MLVText = modfunUSCname(smUSCchoice) & smFeed

                Dim sdetail As String = "Columns: " & sReportTitleLine & " Cash Interest (received during the period). " &
                    "    " & sReportTitleLine & " Recognition of Premium/Discount.  " &
                    "    NET= Interest-Premium or Interest+Discount."
                MLVText = MLVText & sdetail & smFeed
                MLVText = MLVText & smFeed

                Dim sNotation = "For records with " & Chr(34) & "*" & Chr(34) & ", Maturity date column is earliest of Maturity, Sale/EarlyRedemption, Call Date or Paid off date."
                MLVText = MLVText & sNotation & smFeed
                MLVText = MLVText & "Calculated as of " & sReportTitleLine & smFeed


                ' imTitleLines ends at 6 (7 with a second title line). That equals the entries
                ' added to salPage up to and including the column header row: line one, name,
                ' notation, optional title 2, detail, underline and header.
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
                salPage.Add(sNotation)
                imTitleLines = 5
                If sReportTitleLine2 <> "" Then
                    MLVText = MLVText & sReportTitleLine2 & smFeed
                    salPage.Add(sReportTitleLine2)
                    imTitleLines = imTitleLines + 1
                End If
                salPage.Add(sdetail)
                imTitleLines = imTitleLines + 1
                salPage.Add("<Underline>")
                ' RF holds one format code per column and RD the cell text of the row being built.
                ' Both run from index 0 to 10, giving eleven columns.
                ReDim RF(10) : ReDim RD(10)
                RF(0) = "L16" : RD(0) = "ID   For: " & sReportTitleLine
                RF(1) = "R14" : RD(1) = "Cash Interest"
                RF(2) = "R14" : RD(2) = "PD Recognition"
                RF(3) = "R13" : RD(3) = "NET:I-P,I+D"
                RF(4) = "R13" : RD(4) = "Par"
                ' The business version changes only the heading wording. Column 5 values come from
                ' samRecord(29) either way.
                RF(5) = "R15" : RD(5) = "Cost Basis" : If bmVALREREL72BusinessVersion = True Then RD(5) = "Book Value"
                RF(6) = "R15" : RD(6) = "Par-CostBasis" : If bmVALREREL72BusinessVersion = True Then RD(6) = "Par-BookValue"
                RF(7) = "R09" : RD(7) = "Begin"
                RF(8) = "R09" : RD(8) = "Mature"
                RF(9) = "R09" : RD(9) = "Rate"
                RF(10) = "R02" : RD(10) = "PD"

                ' After the header row is joined, the last MLVColumns entry is rewritten with
                ' longer wording. If MLVColumns is empty, ix is -1 and the Catch skips the
                ' rewrite.
                salPage.Add(modfunListViewJoin("C"))
                Try
                    Dim ix As Integer = MLVColumns.Count - 1
                    Dim Col As String = CStr(MLVColumns(ix)).Replace("PD Recognition", "-Premium, +Discount Recognition").Replace("NET:I-P,I+D", "NET= I-Prem or I+Disc")
                    MLVColumns(ix) = Col
                Catch
                End Try
            Case 3
                ' Cash interest starts at 0 for every record, so a blank or "0" column 57 leaves
                ' the interest column at zero.
                daTotals(3, 1) = 0
                Dim sCashInterest As String = Trim(samRecord(57)) 'Adj Interest from spreadsheet 2 to TF, column BE (57).
                ' Column 57 only decides whether interest exists; the amount comes from the sixth
                ' field of samRecord(13). A blank column 57 is counted in dVariable1 and flagged
                ' in the title. A value of "0" stays zero with no warning.
                If sCashInterest <> "" Then
                    If sCashInterest <> "0" Then
                        'Get "interest/odd+1 days" from spreadsheet
                        Dim ia As String() = Split(samRecord(13), smdot, -1, CompareMethod.Text)
                        daTotals(3, 1) = ia(5)
                    End If
                Else
                    dVariable1 = dVariable1 + 1
                    ' The appended warning makes samRecord(30) end in "0" instead of "*". So this
                    ' record still passes the "*" test that guards the weighted-rate inputs
                    ' further down.
                    samRecord(30) = samRecord(30) & " *WARNING: Interest = 0.00"
                End If

                ' Column 2 receives the recognition amount as given; it is negated below only for
                ' premiums.
                daTotals(3, 2) = samRecord(24)  'PD Recognition spreadsheet column AL or AO (24) - same data for single or block sales
                daTotals(3, 3) = daTotals(3, 1)
                ' A discount adds recognition to interest and a premium subtracts it. Example with
                ' interest 100 and PD 20: "D" gives NET 120 with PD 20 shown, and "P" gives NET 80
                ' with PD -20 shown. Any other code gives NET 100 with PD 20 shown.
                Select Case UCase(samRecord(11))  'Assumes Coupon Type does not change
                    Case "D"  'Discount based on premium/discount code PD
                        daTotals(3, 3) = daTotals(3, 1) + CDec(samRecord(24))
                    Case "P" 'Premium based on premium/discount code PD
                        daTotals(3, 2) *= -1
                        daTotals(3, 3) = daTotals(3, 1) - CDec(samRecord(24))
                End Select

                ' Par and cost basis are assigned straight from the record's text through implicit
                ' conversion.
                daTotals(3, 4) = samRecord(42)  'Begin Par: Blank with block sale. (42)
                daTotals(3, 5) = samRecord(29)  'Begin cost basis/book value plus odd+1days capitalized interest (29)
                ' Zero par, which is blank for block sales, forces Par minus Cost to 0. Example:
                ' par 1000 and cost 980 give 20, while par 0 and cost 980 give 0 rather than -980.
                If daTotals(3, 4) <> 0 Then 'Exclude month totals with "block sales"
                    daTotals(3, 6) = daTotals(3, 4) - daTotals(3, 5)
                Else
                    daTotals(3, 6) = 0
                End If

                ' The ending date starts from samRecord(12), is replaced by samRecord(31) when
                ' that is present, and then by samRecord(43) if modDateYYYY ranks it earlier. If a
                ' date can't be compared, the Catch keeps the choice made so far.
                Dim sdate As String
                sdate = samRecord(12)
                If samRecord(31) <> "" Then sdate = samRecord(31)
                Try
                    If samRecord(43) <> "" Then
                        If modDateYYYY(samRecord(43)) < modDateYYYY(sdate) Then sdate = samRecord(43)
                    End If
                Catch
                End Try

                ' Column 9 takes the sale gain or loss from samRecord(36). svariable1 explains its
                ' source: zero proceeds in samRecord(46) point to column M, otherwise column O
                ' minus cost basis or minus par, depending on bmBondTakeFinalBalanceIfSold. A
                ' conversion failure leaves whatever was already assigned.
                Try : daTotals(3, 9) = samRecord(36)
                    If daTotals(3, 9) <> 0 Then
                        If samRecord(46) = 0 Then
                            svariable1 = "(from spreadshet column M, Gain/-Loss on sale = " & samRecord(36) & ")"
                        Else
                            If bmBondTakeFinalBalanceIfSold = True Then
                                svariable1 = "(from spreadshet column O, Sale Proceeds of " & samRecord(46) & " minus Cost Basis of " & samRecord(29) & ")"
                            Else
                                svariable1 = "(from spreadshet column O, Sale Proceeds of " & samRecord(46) & " minus Par)"
                            End If
                        End If
                    End If
                Catch
                End Try

                ' Par times rate goes to column 7 and par is added to column 8; total sections
                ' divide these to get the weighted rate. This step is skipped when the maturity
                ' text is empty or ends in "*".
                If samRecord(30) <> "" Then
                    If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
                        Try
                            daTotals(3, 7) = daTotals(3, 4) * CDec(samRecord(15))
                            daTotals(3, 8) += daTotals(3, 4)
                        Catch
                        End Try
                    End If
                End If

                ' Called only after every column of row 3 has been set for this record.
                psubaddtotals()

                ' With detail off, the totals above are still accumulated; only the printed detail
                ' row is suppressed.
                If bmReportDetail = False Then
                    bDetailRecords = False
                Else
                    stitle = samRecord(30) 'maturity date
                    ' For choice "44" with the VALREREL53 flag set, the title also shows
                    ' samRecord(60) and the date in samRecord(59), but only when samRecord(59) is
                    ' not blank.
                    If smUSCchoice = "44" Then
                        If bmVALREREL53IsActive = True Then
                            If samRecord(59) <> "" Then
                                stitle = stitle & " " & samRecord(60) & " " & ShowAnyDate(samRecord(59))
                            End If
                        End If
                    End If
                    slocaldate = ShowAnyDate(samRecord(3)) 'Begin Date
                    spaydate = ShowAnyDate(sdate)  'Ending Date, blank for block sales
                    srate = samRecord(15)  'Rate ROUNDED
                    sPD = samRecord(11)  'Discount/Premium/Neither
                End If
                'End Case 3 ============================================================================================================================================================================
            Case 4, 5 'Initialize ==================================================================================================================================================================================
                ' Runs only when a subtotal level is active, and numbers each subtotal through
                ' iSubTotalRunningCount. A "<BLANK VALUE>" break whose count equals every work
                ' record suppresses the line and resets the counter. The title then reads ST0.
                If iSubs(iSubTotal) > 0 Then  'SUBTOTAL TOTALS ONLY
                    bSubTotalValue = True
                    iSubTotalRunningCount = iSubTotalRunningCount + 1
                    spreadst = Trim(sTotalBreak(iSubTotal))
                    If UCase(spreadst) = "<BLANK VALUE>" Then
                        spreadst = ""
                        If iaIDCount(isection) = salWorkRecords.Count Then 'Reset counter to supress subtotal line
                            bDetailRecords = False
                            iSubTotalRunningCount = 0
                        End If
                    End If
                    stitle = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")

                    ' Subtotal types 9 and 10 also post a journal entry, labelled Credit for
                    ' section 4 and Debit for section 5. sDetail1 "1" posts PD recognition (column
                    ' 2) and "2" posts NET (column 3). Any other value, or a zero amount, posts
                    ' nothing.
                    If iSubs(iSubTotal) = 9 Or iSubs(iSubTotal) = 10 Then
                        Dim sJVDescription As String = ""
                        Dim sJVAccount As String = ""
                        sJVAccount = "I"
                        sJVDescription = "Interest Accrual"
                        If isection = 4 Then '"Accrual - Is a Credit to the 13301.00 balance sheet account"
                            sJVDescription = sJVDescription & " Credit"
                        Else
                            sJVDescription = sJVDescription & " Debit"
                        End If

                        Dim dAmount As Decimal = 0
                        If sDetail1 = "1" Then dAmount = daTotals(isection, 2)
                        If sDetail1 = "2" Then dAmount = daTotals(isection, 3)

                        If dAmount <> 0 Then
                            psubMakeJV(isection, sJVAccount, spreadst, sJVDescription, dAmount, iSubTotalRunningCount)
                        End If
                        sJVDescription = sJVDescription & ": " & spreadst
                    End If
                Else
                    bDetailRecords = False
                End If
            Case 6 'Initialize ======================================================================
                ' For break type 11, the codes D, P and N become readable labels; any other value
                ' falls back to the raw break text.
                If iSubs(iSubTotal) > 0 Then  'SUBTOTAL TOTALS ONLY
                    stitle = "Total count=" & Format(iaIDCount(isection), "#,##0")
                    bSubTotalValue = True
                    If iSubs(iSubTotal) = 11 Then 'D, Discount, P, Premium, N, neither
                        Select Case UCase(sDetail1)
                            Case "D"
                                spreadst = "Discounts"
                            Case "P"
                                spreadst = "Premiums"
                            Case "N"
                                spreadst = "Neither"
                            Case Else
                                spreadst = Trim(sTotalBreak(iSubTotal))
                        End Select
                    Else
                        spreadst = Trim(sTotalBreak(iSubTotal))
                    End If
                Else
                    bDetailRecords = False
                End If
                'End Case 6 ============================================================================================================================================================================
            Case 7, 8, 9
                ' Unlike sections 4 and 5, these sections raise the running count even when no
                ' subtotal level is active.
                iSubTotalRunningCount = iSubTotalRunningCount + 1
                stitle = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    spreadst = Trim(sTotalBreak(iSubTotal))
                Else
                    bDetailRecords = False
                End If
            Case 10 'Initialize ======================================================================
                stitle = "Report Totals  Count:" & Format(iaIDCount(isection), "#,##0")
        End Select

        'Perform these steps for all isection>2  ===================================================================================================================================================
        If isection > 2 Then
            ' For total rows, the rate is column 7 divided by column 8 to five decimals, which
            ' weights each record's rate by its par. Example: 50,000 over 1,000,000 gives
            ' "0.05000". A zero in either column gives "0.00000". The "$Weighted:" label sits in
            ' the Mature column beside the rate.
            If isection > 3 Then 'For other total columns compute correct totals =================================
                Try : Dim dSum As Decimal = daTotals(isection, 5)
                    Dim lSumDec As Decimal = daTotals(isection, 7)
                    If lSumDec = 0 Or daTotals(isection, 8) = 0 Then
                        srate = "0.00000"
                    Else
                        srate = Format(daTotals(isection, 7) / daTotals(isection, 8), "#0.00000")
                    End If
                    spaydate = "$Weighted:"
                Catch
                    srate = ""
                End Try
            End If
            'Move values to Row Data
            RD(0) = stitle
            ' Money columns use two decimals with thousands separators. Columns 7, 8 and 10 are
            ' filled from locals set only in section 3, so on total rows they are blank apart from
            ' the weighted label and rate.
            RD(1) = Format(daTotals(isection, 1), "#,##0.00")
            RD(2) = Format(daTotals(isection, 2), "#,##0.00")
            RD(3) = Format(daTotals(isection, 3), "#,##0.00")
            RD(4) = Format(daTotals(isection, 4), "#,##0.00")
            RD(5) = Format(daTotals(isection, 5), "#,##0.00")
            RD(6) = Format(daTotals(isection, 6), "#,##0.00")
            RD(7) = slocaldate
            RD(8) = spaydate
            RD(9) = srate
            RD(10) = sPD
            If bDetailRecords = True Then
                ' At section 10, the totals row is skipped when exactly one subtotal was counted.
                If isection <> 10 Or (isection = 10 And iSubTotalRunningCount <> 1) Then
                    salPage.Add(modfunListViewJoin("Y"))
                    Dim i As Integer = 0
                    ' For detail rows, the joined line is replaced by the title alone, and a
                    ' second line with column 0 blanked carries the figures. This puts a long
                    ' title on its own line. RD(0) is restored afterwards.
                    If isection = 3 Then
                        salPage(salPage.Count - 1) = RD(0)
                        Dim ss As String = RD(0)
                        RD(0) = ""
                        salPage.Add(modfunListViewJoinSalPageOnly(0, UBound(RD)))
                        RD(0) = ss
                    End If

                    ' The sale row appears when column 9 is nonzero. The interest column shows the
                    ' gain and the NET column shows NET plus gain; for example, NET 80 and gain 15
                    ' show 95. i counts the colored rows so moddatasubInsertBox receives the right
                    ' number.
                    If daTotals(isection, 9) <> 0 Then
                        If isection > 3 And isection < 9 Then
                            psubAddColorOneRow(isection)
                            i = i + 1
                        End If
                        If isection = 10 Then
                            psubAddColorOneRow(5)
                        End If

                        RD(0) = "     Sale with new NET " & svariable1
                        RD(1) = Format(daTotals(isection, 9), "#,##0.00")
                        RD(2) = ""
                        RD(3) = Format(daTotals(isection, 3) + daTotals(isection, 9), "#,##0.00")
                        RD(4) = ""
                        RD(5) = ""
                        RD(6) = ""
                        RD(7) = ""
                        RD(8) = ""
                        RD(9) = ""
                        RD(10) = ""
                        salPage.Add(modfunListViewJoin("Y"))
                        If isection = 3 Then
                            salPage.Add(RD(0))
                        End If
                        ' Cleared so the next record's sale row cannot reuse this explanation.
                        svariable1 = ""
                    End If

                    ' For total sections, RD is blanked before the label and spacer rows, so no
                    ' figures repeat. Sections 4 to 8 color rows, add the spreadst label and pass
                    ' the colored-row count i to moddatasubInsertBox.
                    If isection > 3 Then
                        For iinner As Integer = 0 To UBound(RD)
                            RD(iinner) = ""
                        Next
                        If isection > 3 And isection < 9 Then
                            psubAddColorOneRow(isection)
                            i = i + 1
                            RD(0) = spreadst
                            modfunListViewJoin("Y")
                            psubAddColorOneRow(isection)
                            i = i + 1
                            salPage.Add(RD(0))
                            RD(0) = " "
                            salPage = moddatasubInsertBox(salPage, i, 0)
                        End If
                        ' isection is set to 5 only for the coloring call and then restored to 10,
                        ' because the later tests in this method depend on it being 10.
                        If isection = 10 Then
                            isection = 5
                            psubAddColorOneRow(isection)
                            isection = 10
                            RD(1) = sReportTitleLine & " Interest"
                            RD(2) = sReportTitleLine & " Recognition"
                            RD(3) = "NET= Interest -Premium or +Discount"
                            RD(4) = ""
                            RD(5) = ""
                            modfunListViewJoin("Y")
                            salPage.Add(" ")
                        End If
                        If bSubTotalValue = True Then
                            modfunListViewJoin("Y")
                            salPage.Add(" ")
                        End If
                    End If

                End If
            End If
            ' The sale footnotes appear only at section 10 when sale gains exist, and only for
            ' choice "44" with VALREREL53 active. Each note replaces the joined row in salPage
            ' with plain text and is also appended to MLVText.
            If isection = 10 And daTotals(isection, 9) <> 0 Then
                For iinner As Integer = 0 To UBound(RD)
                    RD(iinner) = ""
                Next
                If smUSCchoice = "44" And bmVALREREL53IsActive = True Then
                    For inn As Integer = 0 To 2
                        Select Case inn
                            Case 0
                                RD(0) = "Sale with new NET = any Gain or -Loss based on either spreadsheet column M, Gain on Sale value, or"
                            Case 1
                                RD(0) = "      spreadsheet column O, Sale Proceeds minus Cost Basis/Book Value"
                                If bmVALREREL72BusinessVersion = True Then
                                    RD(0) = "      spreadsheet column O, Sale Proceeds minus Book Value"
                                End If
                            Case 2
                                RD(0) = "Cash interest excludes Purchased Interest"
                        End Select
                        salPage.Add(modfunListViewJoin("Y"))
                        salPage(salPage.Count - 1) = RD(0)
                        MLVText = MLVText & RD(0) & smFeed
                    Next
                End If
            End If
            ' The warning reports how many records lacked cash interest. modfunPlural picks
            ' "record" or "records" from dVariable1.
            If isection = 10 And dVariable1 > 0 Then
                RD(0) = "* WARNING: Interest is 0.00 for " & dVariable1 & modfunPlural(dVariable1, " record", " records") & " missing spreadsheet column R, Coupon payment date."
                salPage.Add(modfunListViewJoin("Y"))
                salPage(salPage.Count - 1) = RD(0)
                MLVText = MLVText & RD(0) & smFeed
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same section protocol as the builder above, but with nine columns whose heading
    ''' letters show the arithmetic: E = C - D and H = F + G.
    ''' </summary>
    Private Sub psubVALREREL72FINALIZEDREPORT(ByVal isection As Integer) '{f}
        '========================================================================================================
        Dim iMaxSubs As Integer = 0
        Dim spreadst As String = ""
        Dim bDetailRecords As Boolean = True
        Dim bSubTotalValue As Boolean = False

        Dim stitle As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Dim slocaldate As String = ""
        Dim spaydate As String = ""
        Select Case isection

            Case 1
                svariable1 = ""
                ' This report uses columns 1 to 6 of daTotals; the shape matches the other
                ' builder.
                ReDim daTotals(10, 9)  'Usually define using number of entries in section columns
                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList 'Initialize Column Headings
                MLV = New ArrayList

                MLVText = modfunUSCname(smUSCchoice) & smFeed
                MLVText = MLVText & smFeed
                MLVText = MLVText & "As of " & sReportTitleLine & smFeed

                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
                ' imTitleLines ends at 4, or 5 with a second title line. There are no notation or
                ' detail lines in this report's heading.
                imTitleLines = 4
                If sReportTitleLine2 <> "" Then
                    MLVText = MLVText & sReportTitleLine2 & smFeed
                    salPage.Add(sReportTitleLine2)
                    imTitleLines = imTitleLines + 1
                End If
                salPage.Add("<Underline>")
                ' Nine columns, indexed 0 to 8.
                ReDim RF(8) : ReDim RD(8)
                RF(0) = "L10" : RD(0) = "A) ID"
                RF(1) = "R10" : RD(1) = "B) Finalized"
                RF(2) = "R17" : RD(2) = "C) Ending Par"
                RF(3) = "R17" : RD(3) = "D) Ending Cost Basis"
                If bmVALREREL72BusinessVersion = True Then RD(3) = "D) Ending Book Value"
                RF(4) = "R17" : RD(4) = "E) = C - D"
                RF(5) = "R17" : RD(5) = "F) Col M Gain/-Loss"
                RF(6) = "R17" : RD(6) = "G) Col O - Cost Basis"
                If bmVALREREL72BusinessVersion = True Then RD(6) = "G) Col O - Book Value"
                RF(7) = "R17" : RD(7) = "H) = F + G"
                RF(8) = "R02" : RD(8) = "PD"

                ' In issue-cost mode the three gain columns are blanked, both here in the heading
                ' and on every row below.
                If bmVALREREL72DoingIssueCosts = True Then
                    RD(5) = ""
                    RD(6) = ""
                    RD(7) = ""
                End If

                salPage.Add(modfunListViewJoin("C"))
            Case 3
                ' Column 3 is par minus cost basis; for example, par 1000 and cost 970 give 30.
                daTotals(3, 1) = samRecord(42) 'Begin Par: Blank with block sale. (42)
                daTotals(3, 2) = samRecord(29)
                daTotals(3, 3) = daTotals(3, 1) - daTotals(3, 2) 'Begin cost basis/book value plus odd days interest
                ' samRecord(36) goes to column 4 (column M) when the proceeds in samRecord(46) are
                ' zero, and to column 5 (column O) otherwise. For each record, one of the two is
                ' zero and column 6 equals samRecord(36). Example: proceeds 0 and gain 12 give F
                ' 12, G 0, H 12.
                If CDec(samRecord(46)) = 0 Then
                    daTotals(3, 4) = samRecord(36) 'gain on sale
                    daTotals(3, 5) = 0
                Else
                    daTotals(3, 4) = 0
                    daTotals(3, 5) = samRecord(36) 'gain on sale
                End If

                daTotals(3, 6) = daTotals(3, 4) + daTotals(3, 5) 'paid off = gain on sale par - book

                psubaddtotals()

                If bmReportDetail = False Then
                    bDetailRecords = False
                Else
                    stitle = samRecord(30) & " " & samRecord(60)
                    ' Sale proceeds are added to the title only when nonzero.
                    If samRecord(46) <> 0 Then
                        stitle = stitle & "   Column O Sale proceeds: " & samRecord(46)
                    End If
                    slocaldate = ShowAnyDate(samRecord(59))
                    spaydate = samRecord(6)  'WARNING, the paid off record is the ST0 record with this record type
                End If
                'End Case 3 ============================================================================================================================================================================
            Case 4, 5 'Initialize ==================================================================================================================================================================================
                ' Same subtotal numbering and "<BLANK VALUE>" suppression as in the cash interest
                ' builder.
                If iSubs(iSubTotal) > 0 Then  'SUBTOTAL TOTALS ONLY
                    bSubTotalValue = True
                    iSubTotalRunningCount = iSubTotalRunningCount + 1
                    spreadst = Trim(sTotalBreak(iSubTotal))
                    If UCase(spreadst) = "<BLANK VALUE>" Then
                        spreadst = ""
                        If iaIDCount(isection) = salWorkRecords.Count Then 'Reset counter to supress subtotal line
                            bDetailRecords = False
                            iSubTotalRunningCount = 0
                        End If
                    End If
                    stitle = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                Else
                    bDetailRecords = False
                End If
            Case 6
                ' Section 6 only decides suppression here; it sets no label, and the title keeps
                ' the default count.
                If iSubs(iSubTotal) <= 0 Then
                    bDetailRecords = False
                End If
                'End Case 6 ============================================================================================================================================================================
            Case 7, 8, 9
                ' The running count rises even when no subtotal level is active.
                iSubTotalRunningCount = iSubTotalRunningCount + 1
                stitle = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    spreadst = Trim(sTotalBreak(iSubTotal))
                Else
                    bDetailRecords = False
                End If
            Case 10 'Initialize ======================================================================
                stitle = "Report Totals  Count:" & Format(iaIDCount(isection), "#,##0")
        End Select

        'Perform these steps for all isection>2  ===================================================================================================================================================
        If isection > 2 Then
            'Move values to Row Data
            RD(0) = stitle
            ' The Finalized column holds the date from samRecord(59) on detail rows and stays
            ' empty on total rows.
            RD(1) = slocaldate
            RD(2) = Format(daTotals(isection, 1), "#,##0.00")
            RD(3) = Format(daTotals(isection, 2), "#,##0.00")
            RD(4) = Format(daTotals(isection, 3), "#,##0.00")
            RD(5) = Format(daTotals(isection, 4), "#,##0.00")
            RD(6) = Format(daTotals(isection, 5), "#,##0.00")
            RD(7) = Format(daTotals(isection, 6), "#,##0.00")
            RD(8) = spaydate

            If bmVALREREL72DoingIssueCosts = True Then
                RD(5) = ""
                RD(6) = ""
                RD(7) = ""
            End If

            If bDetailRecords = True Then
                If isection <> 10 Or (isection = 10 And iSubTotalRunningCount <> 1) Then
                    salPage.Add(modfunListViewJoin("Y"))
                    If isection = 3 Then
                        salPage(salPage.Count - 1) = RD(0)
                        Dim ss As String = RD(0)
                        RD(0) = ""
                        salPage.Add(modfunListViewJoinSalPageOnly(0, UBound(RD)))
                        RD(0) = ss
                    End If
                    If isection > 3 Then
                        For iinner As Integer = 0 To UBound(RD)
                            RD(iinner) = ""
                        Next
                        ' moddatasubInsertBox receives a fixed 2, one for each psubAddColorOneRow
                        ' call just before it.
                        If isection > 3 And isection < 9 Then
                            psubAddColorOneRow(isection)
                            RD(0) = spreadst
                            modfunListViewJoin("Y")
                            psubAddColorOneRow(isection)
                            salPage.Add(RD(0))
                            RD(0) = " "
                            salPage = moddatasubInsertBox(salPage, 2, 0)
                        End If
                        If bSubTotalValue = True Then
                            modfunListViewJoin("Y")
                            salPage.Add(" ")
                        End If
                    End If
                End If
            End If
            If isection = 10 And daTotals(isection, 9) <> 0 Then
                For iinner As Integer = 0 To UBound(RD)
                    RD(iinner) = ""
                Next
            End If
        End If
    End Sub
End Module
