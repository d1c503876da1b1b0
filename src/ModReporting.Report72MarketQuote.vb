' Builds the Market Position report one section at a time: section 1 sets up headings and
' explanatory notes, section 3 handles each bond record, sections 4 to 9 emit subtotal breaks, and
' section 10 emits grand totals. Each detail row turns the Market Quote (record field 64) and
' Market Position (field 65) cells into dollar amounts, evaluating formulas through
' modExcelGetValue where asked. It then stores the row's figures in daTotals row 3 and calls
' psubaddtotals. Section 1 must run first because it resets the error counter and running subtotal
' count and re-dimensions daTotals, RF and RD, which every later section reads.
Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Partial Module ModReporting

    ''' <summary>
    ''' Counts detail rows whose quote or position could not be turned into a number; reset in
    ''' section 1 and reported as a warning row in section 10.
    ''' </summary>
    Dim iErrorCounter As Integer

    ''' <summary>
    ''' isection selects the report stage: 1 header, 3 detail, 4-9 subtotal levels, 10 grand totals;
    ''' only sections above 2 produce a data row.
    ''' </summary>
    Private Sub psubVALREREL72MARKETQUOTE(ByVal isection As Integer)
        Dim bContinue As Boolean = True
        Dim bContinue2 As Boolean = True
        Dim iIDLoop As Integer = 0
        Dim sST As String = ""
        Dim bPrintable As Boolean = True
        Dim bSpaceNeeded As Boolean = False
        Dim sCount As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Dim sMarket As String = ""
        Dim sPosition As String = ""
        Dim sBegin As String = ""
        Dim sEIRWeighted As String = ""
        Dim sChar1Weighted As String = ""
        Dim sChar2Weighted As String = ""
        Dim sPD As String = ""
        Dim sDetail41 As String = " "
        Dim sDetail42 As String = " "
        Select Case isection
            Case 1
                iErrorCounter = 0
                iSubTotalRunningCount = 0
                ' Rows 0 to 10 are indexed by section number and columns 0 to 9 by amount kind, so
                ' daTotals(isection, n) works for detail, subtotal and total rows alike.
                ReDim daTotals(10, 9)
                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList

                ' MLVText starts with a feed, so the first note line written in section 10 is
                ' blank; the text is split on smFeed there.
                MLVText = smFeed
                MLVText = MLVText & modDocVALREREL.modfunUSCname(smUSCchoice) & smFeed
                MLVText = MLVText & " " & smFeed
                MLVText = MLVText & "Market Position Report.  Calculations as of the DAY for " & ShowAnyDate(sReportTitleLine) & smFeed
                MLVText = MLVText & "     NOTE:  As of the actual ""dd"" (day) portion of the date.  The 1st, 14th and 30th will all general different results." & smFeed
                MLVText = MLVText & "     Premium, discount recognition is TO (not including) this day.  To include this day, bump the calendar by 1 day." & smFeed
                MLVText = MLVText & "     NOTE:  Mark to Market:  If doing End of Month Mark to Market, set calendar date to the 1st of next month." & smFeed
                MLVText = MLVText & " " & smFeed
                MLVText = MLVText & "Market Quote is imported from the bond file spreadsheet column V and can be:" & smFeed
                MLVText = MLVText & "     Dollar amount" & smFeed
                MLVText = MLVText & "     Percentage, such as 101.35 or 98.6575 (which the system will apply against par and determine the dollar amount)" & smFeed
                MLVText = MLVText & "     An on-line quote using Excel formulas such as BDH or other RTD functions" & smFeed
                MLVText = MLVText & " " & smFeed
                MLVText = MLVText & "Cost Basis (calculated by the software) = Par + Premium Balance or Par - Discount Balance." & smFeed
                MLVText = MLVText & "     Premium and Discount balances are amortized TO (not including) " & ShowAnyDate(sReportTitleLine) & "." & smFeed
                MLVText = MLVText & "     Double clicking and viewing a lifetime bond schedule from within the software will temporarily show the above as a Sale date." & smFeed
                MLVText = MLVText & " " & smFeed
                MLVText = MLVText & "Market Position is typically Market Quote minus Cost Basis but can be adjusted to take other factors into consideration," & smFeed
                MLVText = MLVText & "     such as subtracting broker/trade fees, prior to determining a gain/loss if sold." & smFeed

                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modDocVALREREL.modfunUSCname(smUSCchoice) & cmPageNumber)
                imTitleLines = 4
                salPage.Add("<Underline>")
                ' RF and RD each hold 12 columns (0 to 11); RD is later reused as the data row
                ' buffer, so the order here must match the RD assignments in the shared output
                ' block below.
                ReDim RF(11)
                ReDim RD(11)
                RF(0) = "L17"
                RD(0) = "ID/Cusip/Description"
                RF(1) = "R13"
                RD(1) = "Market Quote"
                RF(2) = "R14"
                RD(2) = "Cost Basis " & ShowAnyDate(sReportTitleLine)
                RF(3) = "R13"
                RD(3) = "Market Position"
                RF(4) = "R13"
                RD(4) = "Prem/Disc"
                RF(5) = "R13"
                RD(5) = "P/D Balance"
                RF(6) = "R14"
                RD(6) = "Par"
                RF(7) = "R08"
                RD(7) = "Begin"
                RF(8) = "R08"
                RD(8) = "Maturity"
                RF(9) = "R07"
                RD(9) = "EIR"
                RF(10) = "R07"
                RD(10) = "Rate"
                RF(11) = "R02"
                RD(11) = "PD"
                '-----------12/14/2022
                salPage.Add(modListView.modfunListViewJoin("C"))
            Case 3 'Detail
                ' sDetail41 (the record's row number) is only written out for choice 40, as an
                ' extra trailing column.
                sDetail41 = samRecord(7)
                sDetail42 = samRecord(30)
                sDetail2 = samRecord(30)

                ' samRecord 64 = repository column for Mkt Quote
                Dim bMarketQuoteParameters As Boolean = False   'Market Quote Parameters included in column V
                Dim bMarketPositionParameters As Boolean = False 'Market Position Parameters included in column W
                If samRecord(64) <> "" Then
                    ' Checking the first character is possible because the cell is known to be
                    ' non-blank; a leading "|" marks the cell as a formula or token expression
                    ' rather than a plain value.
                    If samRecord(64).Substring(0, 1) = "|" Then
                        ' A lone "|" is not stripped or flagged, and later becomes "CB", meaning
                        ' the quote equals cost basis.
                        If samRecord(64).Length > 1 Then
                            samRecord(64) = Trim(samRecord(64).Substring(1))
                            bMarketQuoteParameters = True
                        End If

                    Else 'load cell as percentage
                        ' Text that is not numeric, such as "PAR" or "CB", makes CDbl throw and is
                        ' left as it is.
                        Try
                            Dim dTemp As Double = CDbl(samRecord(64))
                            ' Values strictly between 0 and 200 are read as a percentage of par;
                            ' for example 101.35 with par 10,000 gives 10,135.00, while 250 or 0
                            ' is kept as a dollar amount.
                            If dTemp > 0 And dTemp < 200 Then   'normal range of percentage
                                dTemp = (dTemp / 100) * CDbl(samRecord(14))  'calculate dollar amount based on 100% = Par
                                samRecord(64) = Format(dTemp, "#,##0.00")
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                    ' A quote with no position cell gets the default formula "|= MQ-CB", which is
                    ' then flagged as a position formula below.
                    If Trim(samRecord(65)) = "" Then
                        samRecord(65) = "|= MQ-CB"
                    End If
                End If
                If samRecord(65) <> "" Then
                    If samRecord(65).Substring(0, 1) = "|" Then
                        If samRecord(65).Length > 1 Then
                            samRecord(65) = Trim(samRecord(65).Substring(1))
                            bMarketPositionParameters = True
                        End If
                    End If
                End If

                ' Plain tokens "CB" and "PAR" (any case) are swapped for cost basis (field 17) or
                ' par (field 14) with thousands separators removed so they parse.
                sMarket = Trim(samRecord(64))
                If sMarket = "|" Then sMarket = "CB"
                If UCase(sMarket) = "CB" Then sMarket = samRecord(17).Replace(",", "")
                If UCase(sMarket) = "PAR" Then sMarket = samRecord(14).Replace(",", "")
                sPosition = Trim(samRecord(65))
                Try
                    If bMarketQuoteParameters Then
                        ' Tokens are replaced in this order: CB, PAR, then MM, DD and YYYY taken
                        ' from fixed positions 0, 3 and 6 of sReportTitleLine, which assumes a
                        ' two-digit month, two-digit day and four-digit year layout. For example
                        ' "PAR*0.98" with par 10,000 becomes "10000*0.98" before evaluation.
                        sMarket = UCase(sMarket).Replace("CB", samRecord(17).Replace(",", ""))
                        sMarket = UCase(sMarket).Replace("PAR", samRecord(14).Replace(",", ""))
                        sMarket = UCase(sMarket).Replace("MM", sReportTitleLine.Substring(0, 2))
                        sMarket = UCase(sMarket).Replace("DD", sReportTitleLine.Substring(3, 2))
                        sMarket = UCase(sMarket).Replace("YYYY", sReportTitleLine.Substring(6, 4))
                        sMarket = modExcelGetValue(sMarket)
                    End If
                    If sMarket <> "" Then
                        Try
                            ' A result starting with "?" is treated as a failed lookup; both this
                            ' and a parse failure clear bContinue so the raw text is shown instead
                            ' of a number.
                            If sMarket.Substring(0, 1) <> "?" Then
                                Dim dTemp As Decimal = CDec(sMarket)
                                daTotals(3, 2) = dTemp
                                sMarket = Format(dTemp, "#,##0.00")
                            Else
                                bContinue = False

                            End If
                        Catch ex As Exception
                            bContinue = False

                        End Try
                    End If

                    ' The position formula is evaluated only when the quote succeeded. MQ is
                    ' replaced by the quote without commas, so the default "= MQ-CB" with a quote
                    ' of 10,135.00 and cost basis 10,050.00 becomes "= 10135.00-10050.00".
                    If bMarketPositionParameters Then
                        If bContinue Then
                            sPosition = UCase(sPosition).Replace("MQ", sMarket.Replace(",", ""))
                            sPosition = UCase(sPosition).Replace("CB", samRecord(17).Replace(",", ""))
                            sPosition = UCase(sPosition).Replace("PAR", samRecord(14).Replace(",", ""))
                            sPosition = UCase(sPosition).Replace("MM", sReportTitleLine.Substring(0, 2))
                            sPosition = UCase(sPosition).Replace("DD", sReportTitleLine.Substring(3, 2))
                            sPosition = UCase(sPosition).Replace("YYYY", sReportTitleLine.Substring(6, 4))
                            sPosition = modExcelGetValue(sPosition)
                        End If
                    End If
                Catch
                    ' Could be an error line on the Excel formula unable to determine a number.
                End Try
                If bContinue Then
                    If sPosition <> "" Then
                        Try
                            ' The same "?" and parse-failure rules apply to the position, but they
                            ' clear bContinue2 instead.
                            If sPosition.Substring(0, 1) <> "?" Then
                                Dim dTemp As Decimal = CDec(sPosition)
                                daTotals(3, 3) = dTemp
                                sPosition = Format(dTemp, "#,##0.00")
                            Else
                                bContinue2 = False

                            End If
                        Catch ex As Exception
                            bContinue2 = False
                        End Try
                    Else
                        '---default is MQ minus CB
                        If daTotals(3, 2) <> 0 Then
                            ' With no position text, the position defaults to quote minus cost
                            ' basis, for example 10,135.00 - 10,050.00 = 85.00; a zero quote
                            ' leaves the position unset.
                            If sPosition = "" Then
                                daTotals(3, 3) = daTotals(3, 2) - CDec(samRecord(17))
                            End If
                        End If
                    End If
                End If
                ' A failure in either cell replaces the position text with an error label and
                ' counts the row toward the warning shown in section 10.
                If bContinue = False Or bContinue2 = False Then
                    sPosition = "ERROR in Column V or W"
                    iErrorCounter += 1
                End If

                sDetail1 = UCase(samRecord(11))
                ' Column 1 is the premium or discount amount, 4 the remaining balance, 5 par and 6
                ' cost basis; together with 2 (quote) and 3 (position) these feed the printed
                ' columns.
                daTotals(3, 1) = CDec(samRecord(4))
                daTotals(3, 4) = CDec(samRecord(26)) 'Prem Disc balance of premium and discount remaining amortize "TO not including" then subtract.  NOT INCLUDING sale date.
                daTotals(3, 5) = CDec(samRecord(14)) 'Par
                daTotals(3, 6) = CDec(samRecord(17)) 'Cost Basis

                If samRecord(30) <> "" Then
                    ' Records whose ID (field 30) ends in "*" are left out of the par-weighted
                    ' sums.
                    If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
                        Try
                            ' Columns 7 and 8 hold par times the rates in fields 15 and 16, and
                            ' column 9 holds par. The subtotal and total rows divide 7 and 8 by 9
                            ' to get par-weighted averages. If either rate fails to convert, both
                            ' products are zeroed, but par has already been added to column 9.
                            daTotals(3, 7) = daTotals(3, 5) * CDec(samRecord(15)) 'Begin = Cusip EIR = value in column P        
                            daTotals(3, 8) = daTotals(3, 5) * CDec(samRecord(16)) 'Maturity = Cusip EIR = value in column Q        
                            daTotals(3, 9) += daTotals(3, 5)
                        Catch
                            daTotals(3, 7) = 0
                            daTotals(3, 8) = 0
                        End Try
                    End If
                End If

                ' Row 3 amounts must be complete before this call, because the subtotal and total
                ' rows read their own daTotals rows afterwards.
                psubaddtotals()
                ' With detail printing turned off, the record still adds to the totals but
                ' produces no row.
                If bmReportDetail = False Then bPrintable = False

                If bPrintable Then
                    sCount = samRecord(30)
                    sBegin = ShowAnyDate(samRecord(3))
                    Select Case smUSCchoice
                        ' For these choices the Maturity column shows the date in field 12; for
                        ' all other choices it shows the row number.
                        Case "13", "44", "40", "49", "80", "84"
                            sEIRWeighted = ShowAnyDate(samRecord(12))
                            ' For choice 44 with VALREREL53 active, the date from samRecord(59) is
                            ' appended. samRecord(60) is added only when samRecord(50) is not
                            ' already in the text.
                            If smUSCchoice = "44" AndAlso bmVALREREL53IsActive Then
                                If samRecord(59) <> "" Then
                                    If InStr(UCase(sCount), UCase(samRecord(50))) = 0 Then
                                        sCount = sCount & " " & samRecord(60)
                                    End If
                                    sCount = sCount & " " & ShowAnyDate(samRecord(59))
                                End If
                            End If
                            '---12/04/2017
                        Case Else
                            sEIRWeighted = samRecord(7) 'begin with row number instead
                    End Select
                    Select Case smUSCchoice
                        Case "40"
                            ' Choice 40 appends the row number to the ID, overwriting any text
                            ' added for choice 44.
                            sCount = samRecord(30) & ",R#" & samRecord(7) 'shows any notes with underlying quotes.
                    End Select
                    ' EIR (column 9) shows field 16 and Rate (column 10) shows field 15, the same
                    ' pairing used for the weighted averages.
                    sChar1Weighted = samRecord(16)
                    sChar2Weighted = samRecord(15)
                    sPD = samRecord(11)
                End If

            Case 4, 5, 6 'totals area
                ' A subtotal level with no break count is suppressed; otherwise the running
                ' subtotal number is used in the label, for example "ST2 Count= 14".
                If iSubs(iSubTotal) > 0 Then
                    iSubTotalRunningCount += 1
                    sST = Trim(sTotalBreak(iSubTotal))
                    sCount = "ST" & iSubTotalRunningCount & " Count= " & Format(iaIDCount(isection), "#,##0")
                Else
                    bPrintable = False
                End If
                '----during sort - all records were blank - so break failed.
                If UCase(sST) = "<BLANK VALUE>" Then
                    ' When the break value is blank and the group covers every work record, the
                    ' break separates nothing, so the row is hidden and the running number
                    ' restarts.
                    If iaIDCount(isection) = salWorkRecords.Count Then
                        bPrintable = False
                        iSubTotalRunningCount = 0
                    End If
                End If

            Case 7, 8, 9
                ' Unlike sections 4 to 6, the running number is advanced before the break count is
                ' checked, so a suppressed level still uses up a number.
                iSubTotalRunningCount += 1
                sCount = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    sST = Trim(sTotalBreak(iSubTotal))
                Else
                    bPrintable = False
                End If
            Case 10
                ModForm.psubProgressBarMessage(False, "")
                ' Section 10 is the last call, so the progress message and the Excel evaluation
                ' state are closed here.
                modExcelCloseVariables()
                sCount = "Report Totals: Count= " & Format(iaIDCount(isection), "#,##0")
                sST = ""
        End Select
        If isection > 2 Then
            If isection > 3 Then
                Try
                    sChar1Weighted = "0.00000"
                    sChar2Weighted = "0.00000"
                    ' The weighted averages stay "0.00000" when the total par is zero. For
                    ' example, pars 10,000 and 30,000 at rates 0.05 and 0.03 give (500 + 900) /
                    ' 40,000 = 0.03500.
                    If daTotals(isection, 9) <> 0 Then
                        If daTotals(isection, 7) <> 0 Then sChar2Weighted = Format(daTotals(isection, 7) / daTotals(isection, 9), "#0.00000")
                        If daTotals(isection, 8) <> 0 Then sChar1Weighted = Format(daTotals(isection, 8) / daTotals(isection, 9), "#0.00000")
                    End If
                    sEIRWeighted = "$Weighted:"
                    ' For choices 80 and 84 the weighted columns are blanked unless bmVALREREL80isVALREREL82
                    ' is set.
                    If smUSCchoice = "80" Or smUSCchoice = "84" Then '12/20/2017
                        ' For choices 80 and 84 the weighted label and averages are blanked unless
                        ' bmVALREREL80isVALREREL82 is set.
                        If bmVALREREL80isVALREREL82 = False Then
                            sEIRWeighted = ""
                            sChar1Weighted = ""
                            sChar2Weighted = ""
                        End If
                    End If
                Catch
                    ' Any failure while computing or formatting the averages blanks all three
                    ' weighted columns rather than stopping the report.
                    sEIRWeighted = ""
                    sChar1Weighted = ""
                    sChar2Weighted = ""
                End Try
            End If
            ' The shared output block: RD is filled in header order, so cost basis comes from
            ' daTotals column 6, position from 3, premium or discount from 1, balance from 4 and
            ' par from 5.
            RD(0) = sCount
            '---print the totals
            RD(1) = Format(daTotals(isection, 2), "#,##0.00")
            If daTotals(isection, 2) = 0 Then RD(1) = ""
            ' A failed quote shows the unparsed quote text in place of the amount, and a failure
            ' in either cell shows the error label in the position column.
            If bContinue = False Then RD(1) = sMarket

            RD(2) = Format(daTotals(isection, 6), "#,##0.00")
            RD(3) = Format(daTotals(isection, 3), "#,##0.00")
            If daTotals(isection, 3) = 0 Then RD(3) = ""
            If bContinue = False Or bContinue2 = False Then RD(3) = sPosition
            RD(4) = Format(daTotals(isection, 1), "#,##0.00")
            RD(5) = Format(daTotals(isection, 4), "#,##0.00")
            RD(6) = Format(daTotals(isection, 5), "#,##0.00")
            RD(7) = sBegin
            RD(8) = sEIRWeighted
            RD(9) = sChar1Weighted
            RD(10) = sChar2Weighted
            RD(11) = sPD
            If bPrintable Then
                salPage.Add(modfunListViewJoin("Y"))
                Select Case smUSCchoice
                    Case "40"
                        If isection = 3 Then RD(0) = sDetail42
                        ' Choice 40 rewrites the most recent MLV entry with sDetail41 as an extra
                        ' column; on detail rows the ID replaces the combined ID and row-number
                        ' label.
                        MLV.Item(MLV.Count - 1) = Join(RD, cmChar) & cmChar & sDetail41
                End Select
                If bContinue = False Or bContinue2 = False Then
                    If isection = 3 Then
                        ' Only detail rows are coloured maroon on error; subtotal and total rows
                        ' are never flagged.
                        psubAddColorOneRow(9) 'maroon
                    End If
                End If
            End If
            If isection = 10 Then
                ' A zero running subtotal count means no subtotal was printed (or it was reset by
                ' the blank-break rule), so the totals row is coloured grey.
                If iSubTotalRunningCount = 0 Then
                    psubAddColorOneRow(5) 'grey
                End If
                If iErrorCounter > 0 Then
                    For iIDLoop = 0 To UBound(RD)
                        RD(iIDLoop) = ""
                    Next
                    ' The warning reuses RD after clearing every column, so no total amounts carry
                    ' into it.
                    RD(0) = "WARNING:  Report has " & Format(iErrorCounter, "#0") & modfunPlural(iErrorCounter, " Error row", " Error rows")
                    salPage.Add(modfunListViewJoin("Y"))
                    psubAddColorOneRow(9) 'maroon
                End If
                Try
                    For iIDLoop = 0 To UBound(RD)
                        RD(iIDLoop) = ""
                    Next
                    ' Each note line becomes the first column of an otherwise blank row appended
                    ' to MLV, so the notes appear below the totals. A failure here is ignored.
                    Dim sa() As String = Split(MLVText, smFeed, , vbTextCompare)
                    For iIDLoop = 0 To UBound(sa)
                        RD(0) = sa(iIDLoop)
                        MLV.Add(Join(RD, cmChar))
                    Next
                Catch
                End Try

            End If
            ' Subtotal sections then add a label row holding only the break value; the joined list
            ' row is built while the page list receives just the label text.
            If isection > 3 And isection < 10 Then
                For iIDLoop = 0 To UBound(RD)
                    RD(iIDLoop) = ""
                Next
                RD(0) = sST
                If bPrintable Then
                    modfunListViewJoin("Y")
                    salPage.Add(RD(0))
                    Select Case smUSCchoice
                        Case "40"
                            sDetail41 = " "
                            MLV.Item(MLV.Count - 1) = Join(RD, cmChar) & cmChar & sDetail41
                    End Select
                    RD(0) = ""
                    If isection > 3 And isection < 7 Then
                        ' Only sections 4 and 5 are coloured and get a box inserted into the page
                        ' list; section 6 and sections 7 to 9 get the plain label row.
                        If isection <> 6 Then
                            psubAddColor(isection)
                            salPage = moddata.moddatasubInsertBox(salPage, 2, 0)
                        End If
                    End If

                    If bSpaceNeeded Then
                        modfunListViewJoin("Y")
                        Select Case smUSCchoice
                            Case "40"
                                sDetail41 = " "
                                MLV.Item(MLV.Count - 1) = Join(RD, cmChar) & cmChar & sDetail41
                                salPage.Add(" ")
                        End Select
                        salPage.Add(" ")
                    End If
                End If
            End If
        End If
    End Sub
End Module
