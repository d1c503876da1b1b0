' Builds one report section by section, both as page lines in salPage and as screen rows in the
' MLV lists. Each call handles the part named by isection: 1 sets up titles, column formats and
' headers; 3 turns one record into a detail row and passes its amounts to psubaddtotals through
' row 3 of daTotals; 4 to 10 print subtotal, summary and report total rows from daTotals. A detail
' call leaves the record's type letter in sDetail1, and later subtotal calls read it to pick a
' journal side, so detail calls must come before the subtotals they close. Choice "40" adds a
' trailing Row column to screen rows.
Imports System.Data.OleDb

Partial Module ModReporting

    Private Sub psubVALREREL40PAYDOWNS(ByVal isection As Integer)

        '12/29/2016
        Dim i As Integer = 0
        Dim sgl As String = ""
        Dim bIsDetailPrinted As Boolean = True
        Dim bIsSummaryPrinted As Boolean = False
        ' Default first-column text, later replaced by a record key or a subtotal count in most
        ' sections.
        Dim sSTCount As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Dim sDetail As String = ""
        Dim sPrem As String = ""
        Dim sAmort As String = ""
        Dim sIntAmort As String = ""
        Dim sUnAmort As String = ""
        Dim sCH As String = ""
        ' Trailing screen column for choice "40"; a single space keeps that column present but
        ' blank on rows that are not detail rows.
        Dim sAmortLeft As String = " "
        Dim sAmortLeftRF As String = " "

        Select Case isection
            Case Is = 1
                'Initialize the totals array
                ReDim daTotals(10, 6)
                'standard header writing routine
                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList
                MLVText = ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & smFeed
                MLVText = MLVText & "Calculations for " & sReportTitleLine
                If bmMoreReportsAreComing Then
                    MLVText = MLVText & "    Click ""Finished F4"" for the next report." & smFeed
                Else
                    MLVText = MLVText & smFeed
                End If
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & cmPageNumber)
                If sReportTitleLine2 <> "" Then
                    MLVText = MLVText & sReportTitleLine2 & smFeed
                    salPage.Add(sReportTitleLine2)
                End If
                Dim sMess As String = "Amortized = Deferral recognition based on difference between " & saShortFname(2) & " at " & saShortFname(1) & " and Carrying balance at EIR rate."
                salPage.Add(sMess)
                'write to screen
                MLVText = MLVText & sMess & smFeed
                sMess = "Paydown = Deferal recognition based on dollar paydown as a percent of " & saShortFname(2) & "."
                salPage.Add(sMess)
                'write to screen
                MLVText = MLVText & sMess & smFeed
                salPage.Add("<Underline>")
                ' Counted before the column header row is added, plus one.
                imTitleLines = salPage.Count + 1
                'THIS SECTION CREATES THE HEADER OF MULTICOLUMN OUTPUT
                ReDim RF(11)
                ReDim RD(11)
                RF(0) = "L17"
                RD(0) = saShortFname(30)
                RF(1) = "R13"
                RD(1) = "Amortized+"
                RF(2) = "R13"
                RD(2) = "Paydown="
                RF(3) = "R13"
                RD(3) = sReportTitleLine & "Total"
                RF(4) = "R13"
                RD(4) = "Paydown"
                RF(5) = "R14"
                RD(5) = saShortFname(2)
                RF(6) = "R14"
                RD(6) = saShortFname(29)
                RF(7) = "R08"
                RD(7) = saShortFname(3)
                RF(8) = "R08"
                RD(8) = saShortFname(22)
                RF(9) = "R07"
                RD(9) = "EIR"
                RF(10) = "R07"
                RD(10) = saShortFname(1)
                RF(11) = "R02"
                RD(11) = "PD"
                salPage.Add(modfunListViewJoin("C"))

                ' A second header row that relabels columns 1 to 4. MLVColumns is cleared first,
                ' so the screen keeps only this second header, while the page keeps only the first.
                RD(1) = "Prem/DiscAmortized+"
                RD(2) = "Prem/DiscForPaydown="
                RD(3) = sReportTitleLine & "Amortized+Paydown"
                RD(4) = saShortFname(2) & "Paydowns"
                MLVColumns = New ArrayList 'This deletes the column header line in the multicolumn holder (and it is just about at the end of a page)
                sCH = modfunListViewJoin("C")

                ' Only choice "40" extends the screen header with a Row column, matching the extra
                ' value appended to its screen rows.
                Select Case ModDocVALREREL.smUSCchoice
                    Case Is = "40"
                        sCH = CStr(MLVColumns(MLVColumns.Count - 1))
                        sCH = sCH & LB & "R04" & LB & "Row"
                        MLVColumns(MLVColumns.Count - 1) = sCH
                End Select

            Case Is = 3
                ' Record field 7 goes to the trailing Row column and field 30 to the first screen
                ' column; both are used only for choice "40".
                sAmortLeft = samRecord(7)
                sAmortLeftRF = samRecord(30)
                sDetail1 = UCase(samRecord(11))
                Dim decOther As Decimal = 0
                Dim decHand As Decimal = 0
                Dim dPaydown As Decimal = 0
                Dim decPaydown As Decimal = CDec(samRecord(24))
                dPaydown = decPaydown

                ' Field 23 holds two amounts separated by a backslash. With field 24 = "1000" and
                ' field 23 = "50\30": other = 50, handling = 30, net paydown = 970. An empty field
                ' leaves net equal to gross. A field with no backslash fails at saPD(1), so other
                ' keeps the first part, handling stays 0 and net stays gross.
                If samRecord(23) <> "" Then
                    Try
                        Dim saPD() As String = Split(samRecord(23), "\", -1, CompareMethod.Text)
                        'if it was ever like this it was in version 2024.4 and earlier when the field was 2 fields. Not anymore.

                        decOther = CDec(saPD(0))
                        decHand = CDec(saPD(1))
                        dPaydown = decPaydown - decHand
                    Catch

                    End Try
                End If

                'Paydown is subtracting accrued interest so it is matched with the interest portion of the payment
                daTotals(3, 1) = dPaydown
                daTotals(3, 2) = decHand
                daTotals(3, 3) = decPaydown
                daTotals(3, 4) = decOther
                daTotals(3, 5) = CDec(samRecord(14))
                daTotals(3, 6) = CDec(samRecord(17))
                ' Row 3 is refilled for every record before psubaddtotals runs, so it holds only
                ' the current record's amounts.
                psubaddtotals()
                ' With detail turned off, the amounts still reach the totals; only the detail row
                ' is suppressed.
                If bmReportDetail = False Then
                    bIsDetailPrinted = False
                Else
                    sSTCount = samRecord(30)
                    sDetail = ShowAnyDate(samRecord(3))
                    '12/21/2020
                    Select Case ModDocVALREREL.smUSCchoice
                        Case Is = "13", "40", "44"
                            sPrem = ShowAnyDate(samRecord(12))
                        Case Else
                            sPrem = samRecord(7)
                    End Select
                    '12/21/2020
                    Select Case ModDocVALREREL.smUSCchoice
                        Case Is = "40"
                            ' For choice "40" the page shows "key,R#row" in one column, while the
                            ' screen row below splits the key and row into the first and last
                            ' columns.
                            sSTCount = samRecord(30) & ",R#" & samRecord(7)
                    End Select
                    sAmort = samRecord(16)
                    sIntAmort = samRecord(15)
                    sUnAmort = samRecord(11)
                End If

            Case Is = 4, 5
                ' A subtotal level of zero means no break at this level, so nothing is printed.
                If iSubs(iSubTotal) > 0 Then
                    iSubTotalRunningCount = iSubTotalRunningCount + 1
                    sgl = Trim(sTotalBreak(iSubTotal))
                    sSTCount = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                    If (iSubs(iSubTotal) = 9) Or (iSubs(iSubTotal) = 10) Then 'amortization
                        Dim sDP As String = ""
                        Dim sDP2 As String = ""
                        If (sDetail1 = "D") Or (sDetail1 = "I") Then
                            sDP2 = "I"
                            If isection = 4 Then
                                sDP = "Income"
                            Else
                                sDP = "Liability"
                            End If

                        End If
                        If (sDetail1 = "P") Or (sDetail1 = "E") Then
                            sDP2 = "E"
                            If isection = 4 Then
                                sDP = "Expense"
                            Else
                                sDP = "Asset"
                            End If
                        End If
                        If sDP2 <> "" Then
                            psubMakeJV(isection, sDP2, sgl, "", daTotals(isection, 2), iSubTotalRunningCount)
                        End If
                        ' For example, section 4, type D and break "4000" give "Income GL: 4000".
                        ' An unmatched type gives " GL: 4000".
                        sDP = sDP & " GL: " & sgl
                        sgl = sDP
                    End If
                Else
                    bIsDetailPrinted = False
                End If
            Case Is = 6
                If iSubs(iSubTotal) > 0 Then
                    sSTCount = "Total count=" & Format(iaIDCount(isection), "#,##0")
                    bIsSummaryPrinted = True
                    ' Level 11 replaces the break value with a name for the last detail record's
                    ' type letter.
                    If iSubs(iSubTotal) = 11 Then
                        Select Case UCase(sDetail1)
                            Case Is = "D"
                                sgl = "DISCOUNTS"
                            Case Is = "E"
                                sgl = "Fee Expense"
                            Case Is = "I"
                                sgl = "Fee Income"
                            Case Is = "P"
                                sgl = "PREMIUMS"
                            Case Is = "N"
                                sgl = "Neither"
                            Case Else
                                sgl = Trim(sTotalBreak(iSubTotal))
                        End Select
                    Else
                        sgl = Trim(sTotalBreak(iSubTotal))
                    End If
                Else
                    bIsDetailPrinted = False
                End If
            ' Here the running count rises even when nothing is printed, unlike sections 4 and 5.
            Case Is = 7, 8, 9
                iSubTotalRunningCount = iSubTotalRunningCount + 1
                sSTCount = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    sgl = Trim(sTotalBreak(iSubTotal))
                Else
                    bIsDetailPrinted = False
                End If
            Case Is = 10
                ' The report total row is always printed, whatever the subtotal levels.
                sSTCount = "Total count=" & Format(iaIDCount(isection), "#,##0")
                sgl = "Report"
        End Select

        ' Section 2 writes nothing. Every later section prints one row of the six totals for its
        ' own daTotals row.
        If isection > 2 Then
            'write flat record
            RD(0) = sSTCount
            RD(1) = Format(daTotals(isection, 1), "#,##0.00")
            RD(2) = Format(daTotals(isection, 2), "#,##0.00")
            RD(3) = Format(daTotals(isection, 3), "#,##0.00")
            RD(4) = Format(daTotals(isection, 4), "#,##0.00")
            RD(5) = Format(daTotals(isection, 5), "#,##0.00")
            RD(6) = Format(daTotals(isection, 6), "#,##0.00")
            RD(7) = sDetail
            RD(8) = sPrem
            RD(9) = sAmort
            RD(10) = sIntAmort
            RD(11) = sUnAmort
            If bIsDetailPrinted Then
                salPage.Add(modfunListViewJoin("Y"))

                Select Case ModDocVALREREL.smUSCchoice
                    Case Is = "40"
                        ' For choice "40", the screen row just written is replaced with the same
                        ' values plus the trailing column. On detail rows the first column is
                        ' field 30 without the row suffix.
                        sCH = CStr(MLV(MLV.Count - 1))
                        If isection = 3 Then
                            RD(0) = sAmortLeftRF
                        End If
                        MLV(MLV.Count - 1) = Join(RD, cmChar) & cmChar & sAmortLeft
                End Select

            End If

            ' Subtotal and total sections add a label row under their totals row, with every other
            ' column cleared.
            If isection > 3 Then
                For i = 0 To UBound(RD)
                    RD(i) = ""
                Next
                RD(0) = sgl
                If bIsDetailPrinted Then
                    ' Only the screen keeps this joined row; the page gets just the bare label.
                    modfunListViewJoin("Y")
                    'write flat record
                    salPage.Add(RD(0))

                    Select Case ModDocVALREREL.smUSCchoice
                        Case Is = "40"
                            sCH = CStr(MLV(MLV.Count - 1))
                            sAmortLeft = " "
                            MLV(MLV.Count - 1) = Join(RD, cmChar) & cmChar & sAmortLeft
                    End Select

                    ' Cleared so that the summary row joined below is fully blank.
                    RD(0) = ""
                    ' Sections 4 and 5 are coloured and boxed, while section 6 only colours its
                    ' first column; 7 to 10 get neither.
                    If isection > 3 And isection < 7 Then
                        If isection <> 6 Then
                            psubAddColor(isection)
                            salPage = moddatasubInsertBox(salPage, 2, 0)
                        Else
                            psubAddColorFirstColumn(7)
                        End If

                    End If

                    ' Only section 6 sets this, so it adds a blank separator row on screen. The
                    ' page gets one blank line, or two for choice "40".
                    If bIsSummaryPrinted Then
                        modfunListViewJoin("Y")

                        Select Case ModDocVALREREL.smUSCchoice
                            Case Is = "40"
                                sCH = CStr(MLV(MLV.Count - 1))
                                sAmortLeft = " "
                                MLV(MLV.Count - 1) = Join(RD, cmChar) & cmChar & sAmortLeft
                                salPage.Add(" ")
                        End Select

                        salPage.Add(" ")
                    End If

                End If
            End If

        End If
    End Sub

End Module
