' Builds a trial-balance report from one routine that is called once per section number. Section 1
' sets up the titles and column headings, section 3 handles each detail record, sections 4 through
' 9 close subtotal groups, and section 10 closes the report. State is shared through module-level
' fields: the daTotals rows indexed by section, the RF and RD column buffers, the page list
' salPage, the list rows in MLV, and sDetail1 and sDetail2, which carry the last detail record's
' type and ID into the subtotal passes. Section 1 must run first, because it creates daTotals,
' salPage and the column lists that every later section writes into. Subtotal sections whose break
' kind is 9 or 10 also post a journal line through psubMakeJV.
Partial Module ModReporting
    ''' <summary>
    ''' isection chooses the work: 1 is setup, 3 is one record, 4 through 9 are subtotals, 6 is the
    ''' total and 10 is the report total. Every section above 2 ends by writing RD out as one report
    ''' line, unless bDetail has been cleared.
    ''' </summary>
    Private Sub psubUSCFASBTB(ByVal isection As Integer)
        Dim i As Integer = 0
        Dim sValue As String = ""
        Dim bDetail As Boolean = True
        Dim bTotal As Boolean = False
        Dim cDetailID As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Dim sDate As String = ""
        Dim sDue As String = ""
        Dim sValue1 As String = ""
        Dim sValue2 As String = ""
        Dim sTypeBreak As String = ""
        Dim vDetailShareColumn10 As String = ""
        ' These start as a single space, so rows for choice "40" other than detail rows still get
        ' a filled last Row cell when the list row is rebuilt.
        Dim vDetailShareColumn3 As String = " "
        Dim vDetailShareID As String = " "

        Select Case isection
            Case 1
                dVariable1 = 0
                dvariable2 = 0
                ' Rows are indexed by section number (0 to 10) and columns 1 to 9. Columns 1 to 6
                ' are the printed amounts, 7 and 8 hold rate times par, and 9 holds the par weight
                ' used to turn 7 and 8 into weighted rates.
                daTotals = New Decimal(10, 9) {}

                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList
                ' MLVText collects the on-screen heading, one line per smFeed, while salPage
                ' collects the same kind of lines for the printed page.
                MLVText = modfunUSCname(smUSCchoice) & moddata.smFeed
                MLVText = MLVText & "Calculation, Accumulated and Balances as of " & sReportTitleLine
                If moddata.bmMoreReportsAreComing Then
                    MLVText = MLVText & "    Click ""Finished F4"" for the next report." & moddata.smFeed
                Else
                    MLVText = MLVText & moddata.smFeed
                End If

                'alMLVColumnNames - field names (must be EXACTLY as in the table
                'MLVColumns - heading text and data type required
                'Heading text reformatted into MLV at end; 

                'One line page, 2 lines page header then a blank line.
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
                ' imTitleLines counts the header lines. It starts at 4 and goes up by one for each
                ' optional title line added below.
                moddata.imTitleLines = 4
                If bmVALREREL72DoingIssueCosts Then
                    If sReportTitleLine2 <> "" Then
                        moddata.imTitleLines += 1
                    End If
                Else
                    If sReportTitleLine2 <> "" Then
                        MLVText = MLVText & "Trial Balance " & sReportTitleLine2 & moddata.smFeed
                        salPage.Add("Trial Balance " & sReportTitleLine2)
                        moddata.imTitleLines += 1
                    End If
                End If
                If bmVALREREL10ImportMultipleFees AndAlso smVALREREL10ImportMultipleFeesTheirColumnHeaders <> "" Then
                    MLVText = MLVText & smVALREREL10ImportMultipleFeesTheirColumnHeaders & moddata.smFeed
                    salPage.Add(smVALREREL10ImportMultipleFeesTheirColumnHeaders)
                    moddata.imTitleLines += 1
                End If

                If smUSCchoice = "80" Then
                    ' For the 82 variant nothing is added. Only the plain 80 choice gets the
                    ' warning line about inflated recognition.
                    Select Case bmVALREREL80isVALREREL82
                        Case True
                        Case False
                            sValue = sReportTitleLine & " recognition can appear inflated due to recognition within a month prior to a Renewal or Modification day"
                            MLVText = MLVText & sValue & moddata.smFeed
                            salPage.Add(sValue)
                            moddata.imTitleLines += 1
                    End Select
                End If

                salPage.Add("<Underline>")
                ' Both arrays hold 12 entries, indexes 0 to 11. RF holds a format code per column
                ' and RD holds that column's heading here. RD is later reused as the buffer for
                ' every printed row.
                ReDim RF(11)
                ReDim RD(11)
                'Populate the fields and descriptions
                'Layout of Report
                RF(0) = "L17" & ""                 ' Group name
                RD(0) = "Reporting for: " & sReportTitleLine
                RF(1) = "R13"                     'set reporting info for columns
                ' The heading of column 1 depends on the choice: "Prem/Disc" for 13, 44 and 49;
                ' otherwise a custom deferral description if one is set, or else "Deferral".
                Select Case smUSCchoice
                    Case "13", "44", "49"
                        RD(1) = "Prem/Disc"
                    Case Else
                        If smVALREREL10DeferralDescription <> "" Then
                            RD(1) = smVALREREL10DeferralDescription
                        Else
                            RD(1) = "Deferral"
                        End If
                End Select
                ' This comes after the Select so the issue-cost heading wins over every VALREREL
                ' choice; the same applies to the balance heading below.
                If bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly Then
                    RD(1) = "Issue Cost"
                End If
                RF(2) = "R13"
                RD(2) = sReportTitleLine
                RF(3) = "R13"
                RD(3) = "Accumulated"
                RF(4) = "R13"
                Select Case smUSCchoice
                    Case "13", "44", "49"
                        RD(4) = "P/D Balance"
                    Case "80", "84"
                        RD(4) = "DeferralBalance"
                    Case Else
                        RD(4) = "Balance"
                End Select
                If bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly Then
                    RD(4) = "Balance"
                End If


                RF(5) = "R14"   'Set alignment for columns; R10,R13,R08
                RD(5) = "Par"
                RF(6) = "R14"
                RD(6) = saShortFName(29)
                RF(7) = "R08"
                RD(7) = "Begin"
                RF(8) = "R08"
                RD(8) = "Maturity"
                RF(9) = "R07"
                RD(9) = "EIR"
                RF(10) = "R07"
                RD(10) = "Rate"
                RF(11) = "R02"
                ' The choice-specific blocks overwrite only some of the headings set above. Any
                ' column they do not touch keeps its default heading.
                Select Case smUSCchoice
                    Case "13", "44", "49"
                        RD(11) = "PD"
                        RD(10) = "Coupon"
                        Select Case smUSCchoice
                            Case "49"
                                RD(9) = "OrigRate"
                        End Select
                    Case "40"
                        RD(11) = "PD"
                        RD(0) = saShortFName(30)
                        RD(5) = saShortFName(2)
                        RD(7) = saShortFName(1)
                        RD(8) = saShortFName(22)
                        RD(7) = saShortFName(3)
                    Case "80", "84"
                        RD(11) = "EI"
                        RD(8) = "Maturity"
                        RD(5) = "FaceValue"
                        RD(6) = "BookValue"
                        If bmVALREREL80isVALREREL82 Then
                        Else
                            RD(10) = "Days"
                        End If
                    Case "500"
                        RD(5) = "Pool Principal"
                        RD(6) = "Carrying Amount"
                        RD(8) = "Term"
                        RD(11) = "PD"
                    Case Else
                        RD(11) = "EI"
                        RD(8) = "Term"
                        RD(5) = "Principal"
                        RD(6) = "BookValue"
                        RD(9) = "EIR"

                        If bmVALREREL501Retro Then
                            RD(9) = "EIR"
                            RD(5) = saFName(19)
                            RD(6) = "Book Value"
                        End If
                End Select

                ' The "C" join turns the RF/RD headings into the column heading line and fills
                ' MLVColumns. That is why the choice "40" step below can read MLVColumns' last
                ' entry right after it.
                salPage.Add(modfunListViewJoin("C"))

                Select Case smUSCchoice
                    Case "40"
                        ' For choice "40" an extra right-aligned "Row" column is appended to the
                        ' last column definition. Detail rows later fill it with record field 7.
                        vDetailShareColumn10 = MLVColumns(MLVColumns.Count - 1)
                        vDetailShareColumn10 = vDetailShareColumn10 & moddata.LB & "R04" & moddata.LB & "Row"
                        MLVColumns(MLVColumns.Count - 1) = vDetailShareColumn10
                End Select

            Case 3  'ST breaks. Accumulate the totals.
                vDetailShareColumn3 = moddata.samRecord(7)
                vDetailShareID = moddata.samRecord(30)
                sDetail2 = moddata.samRecord(30)
                sDetail1 = UCase(moddata.samRecord(11))
                ' Row 3 is overwritten with this record's amounts. Field 4 goes to column 1,
                ' fields 24 to 26 to columns 2 to 4, par (field 14) to column 5 and field 17 to
                ' column 6.
                daTotals(3, 1) = moddata.samRecord(4)
                daTotals(3, 2) = moddata.samRecord(24)   'IMPAIRLOSS
                daTotals(3, 3) = moddata.samRecord(25)
                daTotals(3, 4) = moddata.samRecord(26)


                daTotals(3, 5) = moddata.samRecord(14)
                daTotals(3, 6) = moddata.samRecord(17)  'UTERM
                ' IDs ending in "*" are left out of the weighted rates. The empty check comes
                ' first so that Substring never gets a negative start.
                If moddata.samRecord(30) <> "" Then
                    If moddata.samRecord(30).Substring(Len(moddata.samRecord(30)) - 1, 1) <> "*" Then
                        Try
                            ' Weighted-rate products: par times field 15 goes into column 7, and
                            ' par times field 16 (field 40 for choice 49) goes into column 8. For
                            ' example, par 100,000 at 0.05 adds 5,000.
                            daTotals(3, 7) = daTotals(3, 5) * CDec(moddata.samRecord(15))   'weighted rate
                            Select Case smUSCchoice
                                Case "49"
                                    daTotals(3, 8) = daTotals(3, 5) * CDec(moddata.samRecord(40))
                                Case Else
                                    daTotals(3, 8) = daTotals(3, 5) * CDec(moddata.samRecord(16))
                            End Select
                            ' Par is added to column 9 as the weight only when both conversions
                            ' succeed. A failed CDec jumps to the Catch, which zeroes columns 7
                            ' and 8 and skips this line.
                            daTotals(3, 9) += +daTotals(3, 5)
                        Catch
                            daTotals(3, 7) = 0
                            daTotals(3, 8) = 0
                        End Try
                    End If
                End If
                ' For choice "44" the balance in column 4 is routed by the record type in field
                ' 11, so the report-total pass can print premium minus discount.
                If smUSCchoice = "44" Then
                    Select Case UCase(moddata.samRecord(11))
                        Case "D"
                            ' For VALREREL 44, discount and premium balances are kept apart so the
                            ' report total can show their net.
                            dVariable1 += daTotals(isection, 4)
                        Case "P"
                            dvariable2 += daTotals(isection, 4)
                    End Select
                End If
                ' psubaddtotals is called once row 3 holds this record's figures and before the
                ' detail text is formatted.
                Call psubaddtotals()
                ' With detail reporting off, the record still counts toward the totals above, but
                ' no line is printed for it.
                If bmReportDetail Then
                    cDetailID = moddata.samRecord(30)
                    sDate = moddata.ShowAnyDate(moddata.samRecord(3))
                    ' The due column shows a formatted date from field 12 for the bond-like
                    ' choices, field 72 for choice "500", and raw field 7 for all other choices.
                    Select Case smUSCchoice
                        Case "13", "44", "40", "49", "80", "84"
                            sDue = moddata.ShowAnyDate(moddata.samRecord(12))
                            ' For choice "44" with the 53 feature on and field 59 filled, the ID
                            ' also shows field 60 and the date from field 59.
                            If smUSCchoice = "44" AndAlso bmVALREREL53IsActive AndAlso moddata.samRecord(59) <> "" Then
                                cDetailID = cDetailID & " " & moddata.samRecord(60) & " " & moddata.ShowAnyDate(moddata.samRecord(59))
                            End If
                        Case "500"
                            sDue = moddata.samRecord(72)
                        Case Else
                            sDue = moddata.samRecord(7)
                    End Select
                    Select Case smUSCchoice
                        Case "40"
                            ' For VALREREL 40 this replaces the ID set above with the ID plus ",R#" and
                            ' record field 7.
                            cDetailID = moddata.samRecord(30) & ",R#" & moddata.samRecord(7)
                    End Select

                    Select Case smUSCchoice
                        Case "49"
                            sValue1 = moddata.samRecord(40)
                        Case Else
                            sValue1 = moddata.samRecord(16)
                    End Select
                    Try
                        ' The rate is shown with five decimals. Text that cannot be converted is
                        ' left as it is, because the Catch is empty.
                        sValue1 = Format(CDbl(sValue1), "#0.00000")
                    Catch ex As Exception

                    End Try
                    sValue2 = moddata.samRecord(15)
                    ' For choices 80 and 84 (except the 82 variant), the Rate column shows field
                    ' 21, which section 1 heads "Days".
                    If smUSCchoice = "80" Or smUSCchoice = "84" Then
                        If bmVALREREL80isVALREREL82 Then
                        Else
                            sValue2 = moddata.samRecord(21)
                        End If
                    End If
                    sTypeBreak = moddata.samRecord(11)
                Else
                    bDetail = False
                End If
            Case 4, 5  'Subtotal report
                ' A subtotal line is produced only when the current break level is active.
                ' Otherwise bDetail is cleared and nothing is printed.
                If iSubs(iSubTotal) > 0 Then
                    iSubTotalRunningCount += 1
                    sValue = Trim(sTotalBreak(iSubTotal))
                    cDetailID = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                    ' Break kinds 9 and 10 also build a journal entry. sDetail1 and sDetail2 still
                    ' hold the type and ID of the last record seen in section 3, so that pass must
                    ' run before this one.
                    If iSubs(iSubTotal) = 9 Or iSubs(iSubTotal) = 10 Then
                        Dim sPlusHeading As String = ""
                        Dim sSignPosNeg As String = ""
                        'Plus heading for D and M is Interest Recognized, P/D Recognized for each pass
                        If sDetail1 = "D" Or sDetail1 = "I" Then
                            sSignPosNeg = "I"
                            If isection = 4 Then
                                Select Case smUSCchoice
                                    Case "13", "40", "44", "49"
                                        sPlusHeading = "DiscountP&L"
                                    Case Else
                                        sPlusHeading = "DeferralP&L"
                                End Select
                            Else
                                sPlusHeading = "Offset"
                            End If
                        End If
                        If sDetail1 = "P" Or sDetail1 = "E" Then
                            sSignPosNeg = "E"
                            If isection = 4 Then
                                Select Case smUSCchoice
                                    Case "13", "40", "44", "49"
                                        sPlusHeading = "PremiumP&L"
                                    Case Else
                                        sPlusHeading = "DeferralP&L"
                                End Select
                            Else
                                sPlusHeading = "Offset"
                            End If
                        End If
                        If smUSCchoice = "44" Then
                            sPlusHeading = ""
                        End If
                        If sSignPosNeg <> "" Then
                            Dim sTableDesc As String = ""
                            ' A second title line that contains "COLUMN O" (in any case) labels
                            ' the entry "Costs", whatever the record type.
                            Select Case InStr(UCase(sReportTitleLine2), "COLUMN O")
                                Case Is > 0
                                    sTableDesc = "Costs"
                                Case Else
                                    Select Case sDetail1
                                        Case "D"
                                            sTableDesc = "Discount"
                                        Case "P"
                                            sTableDesc = "Premium"
                                        Case "I"
                                            sTableDesc = "Fee income"
                                            Select Case bmVALREREL501Retro
                                                Case True
                                                    sTableDesc = "Deferral P&L Income"  'these are swapped
                                                    If isection = 5 Then
                                                        'skip on this first pass of the ST for the detail lines; this prints on pass 2
                                                        sTableDesc = sTableDesc & " Offset"
                                                    End If
                                            End Select
                                        Case "E"
                                            sTableDesc = "Fee expense"
                                            Select Case bmVALREREL501Retro
                                                Case True
                                                    sTableDesc = "Deferral P&L Expense"
                                                    If isection = 5 Then
                                                        'skip on this first pass of the ST for the detail lines; this prints on pass 2
                                                        sTableDesc = sTableDesc & " Offset"
                                                    End If
                                            End Select
                                    End Select
                            End Select
                            If bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly Then
                                Select Case sDetail1
                                    Case "D"
                                        sTableDesc = "Issue cost"
                                    Case "P"
                                        sTableDesc = "Issue cost"
                                End Select
                            End If
                            ' Example: type "D" in section 5, without the 72 flag, gives "Discount
                            ' recognition offset"; in section 4 it gives "Discount recognition".
                            If sTableDesc <> "" Then
                                sTableDesc = sTableDesc & " recognition"
                                If isection = 5 Then
                                    If bmVALREREL72isVALREREL72 Then
                                        'skip
                                    Else
                                        sTableDesc = sTableDesc & " offset"
                                    End If
                                End If
                            End If
                            ' The journal amount is normally column 2 of this section's row, the
                            ' amount headed by sReportTitleLine. For the one client code checked
                            ' below, a new-records report uses column 1 instead.
                            Dim dAccumulation As Decimal = daTotals(isection, 2)
                            If sFASBClientCode = "DORNETEC" Then
                                If InStr(UCase(sReportTitleLine2), "NEW RECORDS REPORT") > 0 Then
                                    dAccumulation = daTotals(isection, 1)
                                    sTableDesc = "New loans"
                                End If
                            End If
                            If bmVALREREL10ImportMultipleFees AndAlso smVALREREL10ImportMultipleFeesTheirColumnHeaders <> "" Then
                                sTableDesc = smVALREREL10ImportMultipleFeesTheirColumnHeaders
                                If bmVALREREL10ImportMultipleFees Then
                                    ' iCol marks the imported-fees column that holds the fee type.
                                    ' Columns before it take their header from the header list,
                                    ' and the iCol column itself takes its label from the record
                                    ' ID.
                                    Dim iCol As Integer = 4 'if VALREREL80 then col5, else col4. Starting at 0 so 4 is 5th
                                    Select Case smUSCchoice
                                        Case "80", "84"
                                            iCol = 5
                                    End Select
                                    Try
                                        Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                            Case Is < iCol
                                                ' A header is used only if it is longer than 3
                                                ' characters and does not start with "FEE";
                                                ' otherwise the description set above is kept. The
                                                ' index is shifted by one against the column number.
                                                If Len(smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1)) > 3 Then
                                                    If UCase(smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1).Substring(0, 3)) <> "FEE" Then
                                                        sTableDesc = smVALREREL10ColumnHeadersPTX(imVALREREL10ImportMultipleFeesColumnNumber + 1)
                                                    End If
                                                End If
                                                If bmVALREREL501Retro Then
                                                    'this is an ex96 run; use generic Balance Sheet Offset.
                                                    Select Case imVALREREL10ImportMultipleFeesColumnNumber
                                                        Case 0
                                                            'this is actually switch columns.
                                                            Select Case sDetail1
                                                                Case "I"
                                                                    sTableDesc = saFName(4) '   "Fee Income"   'this is first col #14
                                                                Case "E"
                                                                    sTableDesc = saFName(5)
                                                            End Select
                                                            If isection = 4 Then
                                                                'must do P&L to SA rows
                                                                sTableDesc = sTableDesc & " P&L"
                                                            Else
                                                                sTableDesc = sTableDesc & " Balance Sheet Offset"
                                                            End If
                                                    End Select
                                                End If
                                            Case Is = iCol
                                                Try
                                                    ' The number of separators in the ID picks the
                                                    ' header: an ID with two separators has UBound 2 and
                                                    ' uses header 2. For VALREREL 10, when there is at least
                                                    ' one separator, the second part of the ID is used
                                                    ' instead.
                                                    Dim saS() As String = Split(sDetail2, moddata.smdiamond, -1, CompareMethod.Text)  ' <--May be insufficient or no data
                                                    ' Any index or split failure is swallowed, and
                                                    ' sTableDesc keeps the imported header text set
                                                    ' above.
                                                    sTableDesc = Trim(smVALREREL10ColumnHeadersPTX(UBound(saS)))
                                                    If smUSCchoice = "10" And UBound(saS) > 0 Then
                                                        sTableDesc = Trim(saS(1))
                                                    End If
                                                Catch ex As Exception
                                                End Try

                                        End Select
                                    Catch EX2 As Exception
                                    End Try
                                End If

                            End If


                            ' psubMakeJV gets the section, so that 4 and 5 can post the two sides
                            ' of the entry, along with the sign, group label, description, amount
                            ' and the running subtotal number.
                            psubMakeJV(isection, sSignPosNeg, sValue, sTableDesc, dAccumulation, iSubTotalRunningCount)
                        End If

                        ' Choices 13, 44 and 49 add ": " only when there is a heading. Other
                        ' choices always add " GL: ", so an empty heading gives " GL: 1234".
                        ' Example: choice 13, type D, section 4 gives "DiscountP&L: 1234".
                        Select Case smUSCchoice
                            Case "13", "44", "49"
                                If sPlusHeading <> "" Then
                                    sPlusHeading = sPlusHeading & ": "
                                End If
                            Case Else
                                sPlusHeading = sPlusHeading & " GL: "
                        End Select
                        sPlusHeading = sPlusHeading & sValue
                        sValue = sPlusHeading
                    End If
                Else
                    bDetail = False
                End If
            Case 6 'total
                If iSubs(iSubTotal) > 0 Then
                    cDetailID = "Total count=" & Format(iaIDCount(isection), "#,##0") & " for"
                    bTotal = True
                    ' Break kind 11 labels the total by record type rather than by the break
                    ' value. Types it does not list fall back to the break text.
                    If iSubs(iSubTotal) = 11 Then
                        Select Case UCase(sDetail1)
                            Case "D"
                                sValue = "All Discounts"
                            Case "E"
                                sValue = "Fee Expense"
                                Select Case bmVALREREL501Retro
                                    Case True
                                        sValue = "Expense"
                                End Select
                            Case "I"
                                sValue = "Fee Income"
                                Select Case bmVALREREL501Retro
                                    Case True
                                        sValue = "Income"
                                End Select
                            Case "P"
                                sValue = "All Premiums"
                            Case "N"
                                sValue = "Neither"
                            Case Else
                                sValue = Trim(sTotalBreak(iSubTotal))
                        End Select
                    Else
                        sValue = Trim(sTotalBreak(iSubTotal))
                    End If
                Else
                    bDetail = False
                End If
            Case 7, 8, 9
                ' Unlike sections 4 and 5, the running subtotal number goes up here even when the
                ' break level is inactive.
                iSubTotalRunningCount += 1
                cDetailID = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    sValue = Trim(sTotalBreak(iSubTotal))
                Else
                    bDetail = False
                End If
            Case 10 'Report Total
                cDetailID = "Total count=" & Format(iaIDCount(isection), "#,##0")
                sValue = "Report"
        End Select
        If isection > 2 Then
            If isection > 3 Then
                Try
                    ' Example: a count of 1234 and the label "Report" give "1,234 for Report".
                    cDetailID = Format(iaIDCount(isection), "#,##0") & " for " & sValue
                    sValue1 = "0.00000"
                    sValue2 = "0.00000"
                    ' Weighted rates are the rate-times-par sums divided by the par weight.
                    ' Example: (5,000 + 18,000) / 400,000 gives "0.05750". A zero weight leaves
                    ' "0.00000".
                    If daTotals(isection, 9) <> 0 Then
                        If daTotals(isection, 7) <> 0 Then
                            sValue2 = Format(daTotals(isection, 7) / daTotals(isection, 9), "#0.00000")
                        End If
                        If daTotals(isection, 8) <> 0 Then
                            sValue1 = Format(daTotals(isection, 8) / daTotals(isection, 9), "#0.00000")
                        End If
                    End If
                    ' "$Weighted:" goes in the due column as the label for the two rates beside
                    ' it. For the plain 80 and 84 choices all three are blanked.
                    sDue = "$Weighted:"
                    Select Case smUSCchoice
                        Case "80", "84"
                            Select Case bmVALREREL80isVALREREL82
                                Case True
                                Case False
                                    sDue = ""
                                    sValue1 = ""
                                    sValue2 = ""
                            End Select
                    End Select
                Catch
                    sDue = ""
                    sValue1 = ""
                    sValue2 = ""
                End Try
            End If

            'RD = each detail line
            RD(0) = cDetailID
            RD(1) = Format(daTotals(isection, 1), "#,##0.00")
            RD(2) = Format(daTotals(isection, 2), "#,##0.00")
            RD(3) = Format(daTotals(isection, 3), "#,##0.00")
            RD(4) = Format(daTotals(isection, 4), "#,##0.00")
            RD(5) = Format(daTotals(isection, 5), "#,##0.00")
            RD(6) = Format(daTotals(isection, 6), "#,##0.00")
            RD(7) = sDate
            RD(8) = sDue
            RD(9) = sValue1
            RD(10) = sValue2
            RD(11) = sTypeBreak
            If bDetail Then
                salPage.Add(modfunListViewJoin("Y"))
                Select Case smUSCchoice
                    Case "40"
                        ' This rewrites the list row just added so it carries the extra Row column
                        ' that section 1 appended for VALREREL 40. It relies on the join having added a
                        ' row to MLV.
                        vDetailShareColumn10 = MLV(MLV.Count - 1)
                        ' Detail rows for choice "40" show the raw record ID instead of the ID
                        ' with ",R#" added, and the Row column carries field 7.
                        If isection = 3 Then
                            'ST. add the ST key in column 1
                            RD(0) = vDetailShareID
                        End If
                        MLV(MLV.Count - 1) = Join(RD, cmChar) & cmChar & vDetailShareColumn3
                End Select
            End If
            If isection > 3 Then
                ' After the subtotal or total figures have been written, RD is reused for the
                ' label and spacing line that follows.
                For i = 0 To UBound(RD)
                    RD(i) = ""
                Next
                RD(0) = sValue
                If bDetail Then 'totals line
                    RD(0) = ""
                    ' Subtotal sections 4 and 5 highlight their row and put a box into the page.
                    ' The total, section 6, colours only its first column.
                    If isection > 3 And isection < 7 Then ''Insert column highlighting.
                        If isection <> 6 Then
                            psubAddColorOneRow(isection)
                            salPage = moddata.moddatasubInsertBox(salPage, 1, 0)
                        Else
                            psubAddColorFirstColumn(7)
                        End If
                    End If
                    If bTotal Then
                        ' The join result is not added to the page here; the page gets only blank
                        ' separator lines. For choice "40" the new list row is rebuilt with a
                        ' blank Row cell.
                        modfunListViewJoin("Y")
                        Select Case smUSCchoice
                            Case "40"
                                vDetailShareColumn10 = MLV(MLV.Count - 1)
                                vDetailShareColumn3 = " "
                                MLV(MLV.Count - 1) = Join(RD, cmChar) & cmChar & vDetailShareColumn3
                                salPage.Add(" ")
                        End Select
                        salPage.Add(" ")
                    End If

                    ' The net line uses the discount and premium balances gathered in section 3,
                    ' so it is correct only after every record has passed through there.
                    If isection = 10 Then
                        'Use variable 1 for total discount, variable 2 for total premium
                        If smUSCchoice = "44" Then
                            For i = 0 To UBound(RD)
                                RD(i) = ""
                            Next
                            ' Net line for VALREREL 44. Example: premiums 12,000 and discounts 5,000
                            ' give 7,000 in column 4; with a par total of 1,000,000, column 5
                            ' shows 1,007,000.
                            RD(0) = "Net: Premium - Discount, then plus Par"
                            RD(4) = Format(dvariable2 - dVariable1, "#,##0.00")
                            ' CDbl is applied to the par total so it can be added to the Decimal
                            ' difference before formatting.
                            RD(5) = Format((dvariable2 - dVariable1 + CDbl(daTotals(isection, 5))), "#,##0.00")
                            salPage.Add(modfunListViewJoin("Y"))
                        End If
                    End If



                End If

            End If
        End If


    End Sub


End Module
