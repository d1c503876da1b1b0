Imports VB = Microsoft.VisualBasic

Partial Module ModReporting

    ''' <summary>
    ''' The NET report (interest +/- premium or discount recognition) of the par bond calculators,
    ''' the par counterpart of psubVALREREL12INTERESTAMONETcostbasis: field 13 dot part 5 the
    ''' interest earned over the period and part 7 the journal type ("1" amortization, "2" interest
    ''' income), 24 the recognition, 11 P or D, 14 par, 17 book value, 3 begin, 12 maturity (or the
    ''' earlier early redemption 31 or paid off 43 date), 15 the coupon rate.
    ''' </summary>
    Private Sub psubVALREREL12INTERESTAMONET(ByVal isection As Integer)
        Dim ielementcounter As Integer = 0
        Dim sDetailLineLeft40 As String = ""
        ' Set to False to keep the row off both the screen and the page: hidden details, subtotal
        ' sections without a subtotal field, or a blank break whose group holds every work record.
        Dim bVisibleDetailLines As Boolean = True
        ' True only for sections 4, 5 and 6 that have a subtotal field; it adds one more blank row
        ' after the total row.
        Dim bDetailLineBuild As Boolean = False
        Dim sDetailLineLeft41 As String = ("ST count " & VB.Format(iaIDCount(isection), "#,##0"))
        Dim sDetailLineCol1 As String = ""
        Dim sDetailLineCol2 As String = ""
        Dim sDetailLineCol3 As String = ""
        Dim sDetailLineCol8 As String = ""
        Select Case isection
            Case 1 ' Report Title
                ' A fresh array zeroes every running total. Rows are sections 0 to 10 and columns
                ' 0 to 9; columns 1 to 6 are shown, and 7 and 8 hold the weighted coupon parts.
                daTotals = New Decimal(10, 9) {}
                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList
                MLVText = modfunUSCname(smUSCchoice) & smFeed

                Dim sTitleColumns As String = "Columns: " & sReportTitleLine & " Earned Interest during the period.    " _
                 & sReportTitleLine & " Recognition of Premium/Discount.      NET= Interest-Premium or Interest+Discount."
                MLVText = MLVText & sTitleColumns & smFeed
                MLVText = MLVText & smFeed
                Dim sTitleMaturity As String = "Maturity date column is earliest of Maturity, Sale/EarlyRedemption, Call Date or Paid off date."
                MLVText = MLVText & sTitleMaturity & smFeed
                MLVText = MLVText & "Calculated as of " & sReportTitleLine & smFeed
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
                salPage.Add(sTitleMaturity)
                ' Five title lines so far; one more is counted for the optional second title and
                ' one for the columns legend below.
                imTitleLines = 5
                If sReportTitleLine2 <> "" Then
                    MLVText = MLVText & sReportTitleLine2 & smFeed
                    salPage.Add(sReportTitleLine2)
                    imTitleLines = imTitleLines + 1
                End If
                salPage.Add(sTitleColumns)
                imTitleLines = imTitleLines + 1

                salPage.Add("<Underline>")
                ReDim RF(10)
                ReDim RD(10)
                RF(0) = "L16" : RD(0) = "ID   For: " & sReportTitleLine
                RF(1) = "R14" : RD(1) = "Interest"
                RF(2) = "R14" : RD(2) = "PD Recognition"
                RF(3) = "R13" : RD(3) = "NET:I-P,I+D"
                RF(4) = "R13" : RD(4) = "Par"
                RF(5) = "R15" : RD(5) = "Book Value"
                RF(6) = "R15" : RD(6) = "Par-BookValue"
                RF(7) = "R09" : RD(7) = "Begin"
                RF(8) = "R09" : RD(8) = "Mature"
                RF(9) = "R09" : RD(9) = "Rate"
                RF(10) = "R02" : RD(10) = "PD"

                salPage.Add(modfunListViewJoin("C"))
                ' The screen headings, the last entry of MLVColumns after the heading join, get
                ' longer names than the page. The Replace calls run in order, and the new
                ' recognition text holds no "Interest", so only the interest heading gains
                ' "Earned". If MLVColumns is empty, Item(-1) throws and the Catch keeps the short
                ' names.
                Try
                    Dim ilast As Integer = MLVColumns.Count - 1
                    Dim slast As String = CStr(MLVColumns.Item(ilast))
                    slast = slast.Replace("PD Recognition", "-Premium, +Discount Recognition") _
                     .Replace("Interest", "Earned Interest") _
                     .Replace("NET:I-P,I+D", "NET= I-Prem or I+Disc")
                    MLVColumns.Item(ilast) = slast
                Catch : End Try

            Case 3 ' Detail
                ' Field 13 is split on smDot: part 5 is this record's interest (missing or blank
                ' gives 0) and part 7 is the journal type. sDetail1 keeps the type of the last
                ' detail record, and sections 4 and 5 use it to choose the journal amount.
                Dim saParsed() As String = Split(samRecord(13), smDot, -1, CompareMethod.Text)
                sDetail1 = ""
                If UBound(saParsed) >= 7 Then sDetail1 = saParsed(7)
                Dim dInterest As Decimal = 0
                If UBound(saParsed) >= 5 AndAlso Trim(saParsed(5)) <> "" Then dInterest = CDec(saParsed(5))
                daTotals(3, 1) = dInterest
                daTotals(3, 2) = CDec(samRecord(24))
                daTotals(3, 3) = dInterest
                ' Worked example with interest 100.00 and recognition 20.00. A discount gives
                ' column 2 as 20.00 and NET as 120.00. A premium gives column 2 as -20.00 and NET
                ' as 80.00. Any other field 11 leaves NET at the interest and column 2 unsigned.
                Select Case UCase(samRecord(11))
                    Case "D"
                        daTotals(3, 3) = dInterest + CDec(samRecord(24))
                    Case "P"
                        ' A premium's recognition shows as a reduction of interest.
                        daTotals(3, 2) *= -1
                        daTotals(3, 3) = dInterest - CDec(samRecord(24))
                End Select
                daTotals(3, 4) = CDec(samRecord(14))
                daTotals(3, 5) = CDec(samRecord(17))
                ' Par less book value is shown only when par is non-zero; a zero par shows 0
                ' whatever the book value.
                If daTotals(3, 4) <> 0 Then
                    daTotals(3, 6) = daTotals(3, 4) - daTotals(3, 5)
                Else
                    daTotals(3, 6) = 0
                End If
                ' When field 31 is present it replaces the maturity outright. Field 43 then
                ' replaces the result only when modDateYYYY orders it earlier, and a comparison
                ' that throws keeps the date already chosen.
                Dim sMatDate As String = samRecord(12)
                If samRecord(31) <> "" Then sMatDate = samRecord(31)
                Try
                    If samRecord(43) <> "" AndAlso modDateYYYY(samRecord(43)) < modDateYYYY(sMatDate) Then
                        sMatDate = samRecord(43)
                    End If
                Catch : End Try
                ' Columns 7 and 8 collect par times coupon and par, which give the par-weighted
                ' rate of the total rows. An empty ID or one ending in "*" adds nothing, and a
                ' coupon that fails CDec is skipped.
                If samRecord(30) <> "" Then
                    If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) <> "*" Then
                        Try
                            daTotals(3, 7) = daTotals(3, 4) * CDec(samRecord(15))
                            daTotals(3, 8) += daTotals(3, 4)
                        Catch : End Try
                    End If
                End If
                ' Called before the detail check, so hidden details still count in the subtotals.
                psubaddtotals()
                If bmReportDetail = False Then
                    bVisibleDetailLines = False
                Else
                    sDetailLineLeft41 = samRecord(30)
                    ' For USC choice "44" with bmVALREREL53IsActive, a record with field 59 shows
                    ' field 60 and the field 59 date after its ID.
                    If smUSCchoice = "44" AndAlso bmVALREREL53IsActive AndAlso samRecord(59) <> "" Then
                        sDetailLineLeft41 = sDetailLineLeft41 & " " & samRecord(60) & " " & ShowAnyDate(samRecord(59))
                    End If
                    sDetailLineCol1 = ShowAnyDate(samRecord(3))
                    sDetailLineCol2 = ShowAnyDate(sMatDate)
                    sDetailLineCol3 = samRecord(15)
                    sDetailLineCol8 = samRecord(11)
                End If

            Case 4, 5
                If iSubs(iSubTotal) > 0 Then
                    bDetailLineBuild = True
                    iSubTotalRunningCount = iSubTotalRunningCount + 1
                    sDetailLineLeft40 = Trim(sTotalBreak(iSubTotal))
                    If UCase(sDetailLineLeft40) = ("<BLANK VALUE>") Then
                        sDetailLineLeft40 = ""
                        ' When a blank break's group holds every work record, the group is the
                        ' whole report: its row is hidden and the running count restarts at 0.
                        If iaIDCount(isection) = salWorkRecords.Count Then
                            bVisibleDetailLines = False
                            iSubTotalRunningCount = 0
                        End If
                    End If
                    sDetailLineLeft41 = ("ST" & iSubTotalRunningCount) & " Count=" & VB.Format(iaIDCount(isection), "#,##0")
                    ' Breaks on field 9 or 10 post a journal line, "Credit" for section 4 and
                    ' "Debit" for section 5. Journal type "1" posts the recognition total (column
                    ' 2) and type "2" posts the NET total (column 3). Any other type, or a zero
                    ' amount, posts nothing.
                    If iSubs(iSubTotal) = 9 Or iSubs(iSubTotal) = 10 Then
                        Dim sRefDesc As String = "Interest Accrual"
                        If isection = 4 Then
                            sRefDesc = sRefDesc & " Credit"
                        Else
                            sRefDesc = sRefDesc & " Debit"
                        End If
                        Dim dAmount As Decimal = 0
                        If sDetail1 = "1" Then dAmount = daTotals(isection, 2)
                        If sDetail1 = "2" Then dAmount = daTotals(isection, 3)
                        If dAmount <> 0 Then
                            psubMakeJV(isection, "I", sDetailLineLeft40, sRefDesc, dAmount, iSubTotalRunningCount)
                        End If
                    End If
                Else
                    bVisibleDetailLines = False
                End If
            ' The section 6 row is labelled as a total count and does not advance the running ST
            ' number.
            Case 6
                If iSubs(iSubTotal) > 0 Then
                    sDetailLineLeft41 = "Total count=" & VB.Format(iaIDCount(isection), "#,##0")
                    bDetailLineBuild = True
                    sDetailLineLeft40 = Trim(sTotalBreak(iSubTotal))
                Else
                    bVisibleDetailLines = False
                End If
            Case 7, 8, 9
                ' Here the running number advances even when no subtotal field is chosen and the
                ' row is hidden.
                iSubTotalRunningCount = iSubTotalRunningCount + 1
                sDetailLineLeft41 = ("ST" & iSubTotalRunningCount) & " Count=" & VB.Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    sDetailLineLeft40 = Trim(sTotalBreak(iSubTotal))
                Else
                    bVisibleDetailLines = False
                End If
            Case 10
                sDetailLineLeft41 = ("Report Totals  Count:" & VB.Format(iaIDCount(isection), "#,##0"))
        End Select

        If isection > 2 Then
            If isection > 3 Then
                ' Par-weighted coupon of the group.
                If daTotals(isection, 7) = 0 Or daTotals(isection, 8) = 0 Then
                    sDetailLineCol3 = "0.00000"
                Else
                    sDetailLineCol3 = VB.Format(daTotals(isection, 7) / daTotals(isection, 8), "#0.00000")
                End If
                sDetailLineCol2 = "$Weighted:"
            End If
            RD(0) = sDetailLineLeft41
            For ielementcounter = 1 To 6
                RD(ielementcounter) = VB.Format(daTotals(isection, ielementcounter), "#,##0.00")
            Next
            RD(7) = sDetailLineCol1
            RD(8) = sDetailLineCol2
            RD(9) = sDetailLineCol3
            RD(10) = sDetailLineCol8

            ' The report total row is skipped when iSubTotalRunningCount is exactly 1 at section
            ' 10.
            If bVisibleDetailLines AndAlso Not (isection = 10 And iSubTotalRunningCount = 1) Then
                Dim iSaleLine As Integer = 0
                salPage.Add(ModListView.modfunListViewJoin("Y"))
                ' A detail record takes two page lines. The joined line just added is replaced by
                ' the ID alone, then entry 0 is blanked and the remaining entries go on a line of
                ' their own.
                If isection = 3 Then
                    salPage.Item(salPage.Count - 1) = (RD(0))
                    RD(0) = ""
                    salPage.Add(ModListView.modfunListViewJoinSalPageOnly(0, UBound(RD)))
                End If
                If isection > 3 Then
                    For ielementcounter = 0 To UBound(RD)
                        RD(ielementcounter) = ""
                    Next
                    ' Sections 4 to 8 add a coloured blank row, a row with the break value and a
                    ' second colour call. They then put the break value on the page and pass
                    ' salPage with iSaleLine (2) to moddatasubInsertBox.
                    If isection < 9 Then
                        psubAddColorOneRow(isection)
                        iSaleLine += 1
                        RD(0) = sDetailLineLeft40
                        ModListView.modfunListViewJoin("Y")
                        psubAddColorOneRow(isection)
                        iSaleLine += 1
                        salPage.Add(RD(0))
                        RD(0) = " "
                        salPage = moddata.moddatasubInsertBox(salPage, iSaleLine, 0)
                    End If
                    If isection = 10 Then
                        ' psubAddColorOneRow is called as for section 5, then isection is set back
                        ' to 10 before the legend row that names the three amount columns.
                        isection = 5 : psubAddColorOneRow(isection)
                        isection = 10 : RD(1) = sReportTitleLine & " Interest"
                        RD(2) = sReportTitleLine & " Recognition"
                        RD(3) = "NET= Interest -Premium or +Discount"
                        ModListView.modfunListViewJoin("Y")
                        salPage.Add(" ")
                    End If
                    If bDetailLineBuild = True Then
                        ModListView.modfunListViewJoin("Y")
                        salPage.Add(" ")
                    End If
                End If
            End If
        End If
    End Sub

End Module
