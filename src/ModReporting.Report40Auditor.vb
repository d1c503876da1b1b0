' Builds a twelve-column report of premium/discount recognition per loan, split into an amortized
' part and a paydown part, with subtotal, total and grand-total rows. The single procedure is
' called once per section code: 1 sets up titles, headers and the totals array, 3 handles one loan
' record, and 4 to 10 emit break and report totals. Each pass fills the shared RD row and calls
' modfunListViewJoin, then adds the result to the printable page list salPage and adjusts the last
' entry of the view list MLV. Section 1 has to run first, because it sizes daTotals and creates
' the lists that later sections append to.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports DCS = RENLAVO.ModDataViewCreateSettings

Partial Module ModReporting
    ''' <summary>
    ''' Length of the reporting period in months; it appears in the title text and in the "N Month
    ''' Total" label, and only the last this many monthly entries of a loan are reported.
    ''' </summary>
    Friend iSendToModReportingA As Integer
    ''' <summary>
    ''' Number of monthly entries the loop in section 3 walks; entries 1 to B minus A are skipped,
    ''' so with B = 12 and A = 3 entries 10, 11 and 12 (split elements 9 to 11) are used.
    ''' </summary>
    Friend iSendToModReportingB As Integer
    ''' <summary>
    ''' Date string labelling the final monthly entry; earlier entries are dated by offsetting it
    ''' back by B minus their entry number.
    ''' </summary>
    Friend sSendtoModReportingC As String

    ''' <summary>
    ''' Row 3 of daTotals holds the current loan and rows 4 to 10 the break and report totals read
    ''' by isection; columns 1 to 4 are the amortized, paydown, combined and paydown-dollar amounts,
    ''' 5 and 6 the values under the saShortFName(2) and saShortFName(29) headers, and 7 and 8 the
    ''' beginning values of those two.
    ''' </summary>
    Private Sub psubVALREREL40AUDITORREPORT(ByVal isection As Integer)
        'dims
        Dim l As Integer
        Dim Temp As String
        Dim bAddRecord As Boolean
        Dim bPrintIt As Boolean
        Dim sST As String
        Dim sTotalDescription As String
        Dim sLastDate As String
        Dim sNextDate As String
        Dim sRate1 As String
        Dim sTotalCol3 As String
        Dim sTotalCol4 As String
        Dim sReportTotals As String
        Dim sLineEnd As String

        Dim iX As Integer

        l = 0
        sTotalDescription = ""
        bAddRecord = True
        bPrintIt = False
        ' sST is the first-column label unless a section replaces it.
        sST = "ST count " & VB.Format(iaIDCount(isection), "#,##0")
        sLastDate = ""
        sNextDate = ""
        sRate1 = ""
        sTotalCol3 = ""
        sTotalCol4 = ""
        sReportTotals = ""
        ' sLineEnd is the trailing field appended after the joined columns when a row's MLV entry
        ' is overwritten.
        sLineEnd = " "

        Select Case isection
            ' Sizing daTotals to rows 0 to 10 and columns 0 to 8 covers isection values 3 to 10
            ' and amount columns 1 to 8, and the ReDim drops totals left from an earlier report;
            ' iSendToModReportingA must already be set because the title text reads it.
            Case 1
                'set up report
                ReDim daTotals(10, 8)

                'if the first record, intialize the columns and clear the MLV
                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList

                'build the first 3 lines of the view
                MLVText = modfunUSCname(smUSCchoice) & smFeed

                'fix print info
                MLVText = MLVText & "Calculations span a " & iSendToModReportingA & " month period." & smFeed
                If bmMoreReportsAreComing Then
                    MLVText = MLVText & "    Click ""Finished F4"" for the next report." & smFeed
                Else
                    MLVText = MLVText & smFeed
                End If

                'set up the view
                'create the page holder
                salPage = New ArrayList
                ' The page starts with the cmLineOne entry and the name with the cmPageNumber
                ' token, then the optional second title, the two definition lines and an underline
                ' entry.
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
                If Not sReportTitleLine2 = "" Then
                    MLVText = MLVText & sReportTitleLine2 & smFeed
                    salPage.Add(sReportTitleLine2)
                End If
                Temp = "Amortized = Premium/Discount recognition based on difference between " & saShortFName(2) & " at " & saShortFName(1) & " and Carrying balance at EIR rate."
                salPage.Add(Temp)
                MLVText = MLVText & Temp & smFeed
                Temp = "Paydown = Premium/Discount recognition based on dollar paydown as a percent of " & saShortFName(2) & "."
                salPage.Add(Temp)
                MLVText = MLVText & Temp & smFeed
                salPage.Add("<Underline>")


                ' Counts the title lines plus one for the header row added after them.
                imTitleLines = salPage.Count + 1

                ' RF holds a layout code per column and RD the column text; rows in sections 3 to
                ' 10 fill the same twelve positions in this order.
                ReDim RF(11)
                ReDim RD(11)
                'build the headers for the first 4 lines
                RF(0) = "L17"
                RD(0) = saShortFName(30)
                RF(1) = "R13"
                RD(1) = "Amortized+"
                RF(2) = "R13"
                RD(2) = "Paydown="
                RF(3) = "R13"
                RD(3) = "Prem/DiscTotal"
                RF(4) = "R13"
                RD(4) = "Paydowns"
                RF(5) = "R14"
                RD(5) = saShortFName(2) '"Original"
                RF(6) = "R14"
                RD(6) = saShortFName(29) '"Settlement"
                RF(7) = "R08"
                RD(7) = saShortFName(3)
                RF(8) = "R08"
                RD(8) = saShortFName(22)
                RF(9) = "R07"
                RD(9) = "EIR"
                RF(10) = "R07"
                RD(10) = saShortFName(1) '"Rate@"
                RF(11) = "R02"
                ' The PD column shows the record's samRecord(11) code, the same code later read
                ' from sDetail1.
                RD(11) = "PD"
                ' The first header row goes onto the page; the texts set next form the second
                ' header row.
                salPage.Add(modfunListViewJoin("C"))


                ' Read with the first row, the headers give Amortized + Paydown = Prem/Disc Total
                ' over columns 1 to 3.
                RD(1) = "Prem/DiscAmortized+"
                RD(2) = "Prem/DiscForPaydown="
                RD(3) = "Amortized+Paydown"
                RD(4) = saShortFName(2) & "Paydowns"

                'magic for bottom lin of this section
                MLVColumns = New ArrayList

                ' MLVColumns was emptied so this join rebuilds it from the second-row headers; the
                ' join's return is replaced at once, and the last column definition gets an extra
                ' R04 "Row" entry appended with the LB separator.
                sReportTotals = modfunListViewJoin("C")
                sReportTotals = MLVColumns.Item(MLVColumns.Count - 1)
                sReportTotals = sReportTotals & LB & "R04" & LB & "Row"
                MLVColumns.Item(MLVColumns.Count - 1) = sReportTotals

            ' samRecord(7) becomes the trailing field of this loan's "Beginning=" row, and
            ' sDetail1 keeps the loan's type code for the subtotal and total sections that follow.
            Case 3
                'move the daTotals
                sLineEnd = samRecord(7)
                Temp = samRecord(30)
                sDetail1 = UCase(samRecord(11)) '"D"

                ' These defaults apply when the loan has no monthly entries: samRecord(24) in
                ' columns 1 and 3 and zero in columns 2 and 4.
                Dim dBeggingBalanceEndingBalance As Decimal = 0
                Dim dMonthlyActivity As Decimal = 0
                Dim dPaydowns As Decimal = 0
                Dim dBegginBalancePaydowns As Decimal

                dBegginBalancePaydowns = CType(samRecord(24), Decimal)
                dPaydowns = dBegginBalancePaydowns
                sST = samRecord(30)

                sLastDate = ShowAnyDate(samRecord(3))
                sNextDate = ShowAnyDate(samRecord(12))
                sRate1 = samRecord(16)
                sTotalCol3 = samRecord(15)
                sTotalCol4 = samRecord(11)

                ' samRecord(57) holds monthly entries joined by smdot, each a backslash-separated
                ' field list; fields 1 to 5 fill the beginning row and fields 6 to 14 a month row,
                ' with fields 6 to 11 going to columns 1 to 6.
                If Not samRecord(57) = "" Then
                    ' The counts and the two beginning totals are captured so the Catch block can
                    ' undo a partly processed loan.
                    Dim iPageCountBefore As Integer = salPage.Count
                    Dim iMLVCountBefore As Integer = MLV.Count
                    Dim dBeginTotal7 As Decimal = daTotals(3, 7)
                    Dim dBeginTotal8 As Decimal = daTotals(3, 8)
                    Try
                        Dim getSplits() As String
                        getSplits = VB.Split(samRecord(57), smdot, Compare:=VB.CompareMethod.Text)
                        Dim avWork() As String
                        Dim i1 As Integer
                        Dim iPreviousSplitSubscript As Integer = 0
                        Dim sSendtoDate As String
                        ' A missing entry or a non-numeric field throws and sends the loan to the
                        ' fallback in Catch; for example, B = 12 with only 11 entries fails at
                        ' entry 12 when getSplits(11) is read.
                        for i1 = 1 to iSendToModReportingB
                        
                            ' True only for the last A entries: with B = 12 and A = 3, for i1 =
                            ' 10, 11 and 12.
                            If i1 > iSendToModReportingB - iSendToModReportingA Then
                                avWork = VB.Split(getSplits(i1 - 1), "\", Compare:=VB.CompareMethod.Text)
                                iPreviousSplitSubscript += 1
                                ' The first used entry also supplies the loan's beginning values,
                                ' added once into columns 7 and 8.
                                If iPreviousSplitSubscript = 1
                                    daTotals(3, 7) += CType(avWork(1), Decimal)
                                    daTotals(3, 8) += CType(avWork(2), Decimal)
                                    If bmReportDetail
                                        'create and display a line for beginning
                                        RD(0) = samRecord(30)
                                        RD(1) = ""
                                        RD(2) = ""
                                        RD(3) = ""
                                        RD(4) = "Beginning="
                                        RD(5) = avWork(1)
                                        RD(6) = avWork(2)
                                        RD(7) = ShowAnyDate(samRecord(3))
                                        RD(8) = ShowAnyDate(avWork(4))
                                        RD(9) = avWork(5)
                                        RD(10) = avWork(3)
                                        RD(11) = samRecord(11)
                                        salPage.Add(modfunListViewJoin("Y"))
                                        ' The view entry for the beginning row gets the joined
                                        ' columns plus samRecord(7) as its trailing field.
                                        MLV.Item(MLV.Count - 1) = Join(RD, cmChar) & cmChar & sLineEnd
                                    End If
                                End If
                                'create and display a line for each monthly split
                                'convert month number to text month
                                If bmReportDetail
                                    sSendtoDate = sSendtoModReportingC
                                    ' The last entry keeps the date in sSendtoModReportingC as
                                    ' given; earlier entries are moved by i1 minus B, so entry 10
                                    ' of 12 is moved by -2.
                                    if i1 < iSendToModReportingB 
                                        sSendtoDate = ChangeDateToMDY( modAddTime(modGetDate(sSendtoModReportingC, True), i1 - iSendToModReportingB, 1))
                                    end if
                                   
                                    ' The shifted date is turned into the month text used in the
                                    ' row label.
                                    sSendtoDate = modfunGetAlphaMonthTick(sSendtoDate)
                                    
                                    RD(0) = "     Month " & i1 & "  " & sSendtoDate
                                    RD(1) = avWork(6)
                                    RD(2) = avWork(7)
                                    RD(3) = avWork(8)
                                    RD(4) = avWork(9)
                                    RD(5) = avWork(10)
                                    RD(6) = avWork(11)
                                    RD(7) = ""
                                    RD(8) = ShowAnyDate(avWork(12))
                                    RD(9) = avWork(13)
                                    RD(10) = avWork(14)
                                    RD(11) = samRecord(11)
                                    salPage.Add(modfunListViewJoin("Y"))
                                End If

                                'accumulate for sending to total report
                                daTotals(3, 1) += CType(avWork(6), Decimal)
                                ' Fields 6 to 9 of each used entry are added into columns 1 to 4
                                ' of row 3 on top of what the row already holds, so three entries
                                ' with field 6 of 10.00, 12.50 and 8.00 add 30.50 to column 1.
                                daTotals(3, 2) += CType(avWork(7), Decimal)
                                daTotals(3, 3) += CType(avWork(8), Decimal)

                                'Total paydowns
                                daTotals(3, 4) += CType(avWork(9), Decimal)
                                ' On the last entry the row becomes the period total: columns 5
                                ' and 6 come from the record rather than the entries, the per-loan
                                ' date, rate and code columns are blanked, and bPrintIt adds a
                                ' blank separator row after it.
                                If i1 = iSendToModReportingB
                                    sST = "     " & iSendToModReportingA & " Month Total:"
                                    'accumulate Monthly Activity into Total Activity
                                    daTotals(3, 5) = CType(samRecord(14), Decimal)
                                    'accumulate Current Balance into Balance
                                    daTotals(3, 6) = CType(samRecord(17), Decimal)

                                    sLastDate = ""
                                    sNextDate = ""
                                    sRate1 = ""
                                    sTotalCol3 = ""
                                    sTotalCol4 = ""
                                    bPrintIt = True
                                End If
                            End If
                        Next
                    Catch
                        ' If parsing fails, the loan falls back to samRecord(24) in columns 1 and
                        ' 3 and zero in columns 2 and 4. Rows already added to salPage and MLV and
                        ' amounts already added to daTotals(3, 7) and (3, 8) are taken back.
                        salPage.RemoveRange(iPageCountBefore, salPage.Count - iPageCountBefore)
                        MLV.RemoveRange(iMLVCountBefore, MLV.Count - iMLVCountBefore)
                        daTotals(3, 7) = dBeginTotal7
                        daTotals(3, 8) = dBeginTotal8
                        daTotals(3, 1) = dPaydowns
                        daTotals(3, 2) = dMonthlyActivity
                        daTotals(3, 3) = dBegginBalancePaydowns
                        daTotals(3, 4) = dBeggingBalanceEndingBalance
                        'accumulate Monthly Activity into Total Activity
                        daTotals(3, 5) = CType(samRecord(14), Decimal)
                        'accumulate Current Balance into Balance
                        daTotals(3, 6) = CType(samRecord(17), Decimal)
                    End Try
                Else
                    ' Without monthly entries the defaults are assigned, not added, to row 3.
                    daTotals(3, 1) = dPaydowns
                    daTotals(3, 2) = dMonthlyActivity
                    daTotals(3, 3) = dBegginBalancePaydowns
                    daTotals(3, 4) = dBeggingBalanceEndingBalance
                    'accumulate Monthly Activity into Total Activity
                    daTotals(3, 5) = CType(samRecord(14), Decimal)
                    'accumulate Current Balance into Balance
                    daTotals(3, 6) = CType(samRecord(17), Decimal)

                End If

                ' psubaddtotals runs after row 3 is complete, whether it came from the entries or
                ' from the fallback.
                psubaddtotals()
                ' In summary mode the loan still reaches psubaddtotals but gets no row of its own.
                If Not bmReportDetail Then bAddRecord = False
            ' With iSubs zero for this break nothing prints, because bAddRecord false suppresses
            ' both the total row and the description row.
            Case 4, 5
                'print the total line
                If iSubs(iSubTotal) > 0 Then
                    bPrintIt = True
                    ' The running ST number advances here only when a subtotal prints, unlike in
                    ' sections 7 to 9.
                    iSubTotalRunningCount += 1
                    sTotalDescription = VB.Trim(sTotalBreak(iSubTotal))
                    sST = "ST" & iSubTotalRunningCount & " Count=" & VB.Format(iaIDCount(isection), "#,##0")

                    'do JV
                    If iSubs(iSubTotal) = 9 Or iSubs(iSubTotal) = 10 Then
                        Dim stemp As String = ""
                        Dim sTemp1 As String = ""
                        If sDetail1 = "D" Or sDetail1 = "I" Then
                            sTemp1 = "I"
                            If isection = 4 Then
                                stemp = "Income"
                            Else
                                stemp = "Liability"
                            End If
                        End If
                        If sDetail1 = "P" Or sDetail1 = "E" Then
                            sTemp1 = "E"
                            If isection = 4 Then
                                stemp = "Expense"
                            Else
                                stemp = "Asset"
                            End If
                        End If

                        If Not sTemp1 = "" Then
                            psubMakeJV(isection, sTemp1, sTotalDescription, "", daTotals(isection, 2), iSubTotalRunningCount)
                        End If

                        stemp = stemp & " GL: " & sTotalDescription
                        sTotalDescription = stemp
                    End If
                Else
                    bAddRecord = False
                End If
            Case 6
                'print the total line
                If iSubs(iSubTotal) > 0 Then
                    sST = "Total count=" & VB.Format(iaIDCount(isection), "#,##0")
                    bPrintIt = True
                    ' Break type 11 labels the total by the last loan's type code instead of by
                    ' the break text.
                    If iSubs(iSubTotal) = 11 Then
                        Select Case UCase(sDetail1)
                            Case "D"
                                sTotalDescription = "DISCOUNTS"
                            Case "E"
                                sTotalDescription = "Fee Expense"
                            Case "I"
                                sTotalDescription = "Fee Income"
                            Case "P"
                                sTotalDescription = "PREMIUMS"
                            Case "N"
                                sTotalDescription = "Neither"
                            Case Else
                                sTotalDescription = VB.Trim(sTotalBreak(iSubTotal))
                        End Select
                    Else
                        sTotalDescription = VB.Trim(sTotalBreak(iSubTotal))

                    End If
                Else
                    bAddRecord = False
                End If
            Case 7, 8, 9 'grand total for groups of totals
                ' Here the ST number advances even when iSubs is zero and nothing prints.
                iSubTotalRunningCount += 1
                sST = "ST" & iSubTotalRunningCount & " Count=" & VB.Format(iaIDCount(isection), "#,##0")
                If iSubs(iSubTotal) > 0 Then
                    sTotalDescription = VB.Trim(sTotalBreak(iSubTotal))
                Else
                    bAddRecord = False
                End If
            Case 10
                ' The report total leaves bAddRecord true, so it prints without any iSubs check.
                sST = "Total count=" & VB.Format(iaIDCount(isection), "#,##0")
                sTotalDescription = "Report"
        End Select

        ' Sections 3 to 10 build the amount row from row isection of daTotals; sections below 3
        ' end before this.
        If Not isection < 3 Then
            'build the total line
            RD(0) = sST
            RD(1) = VB.Format(daTotals(isection, 1), "#,##0.00")
            RD(2) = VB.Format(daTotals(isection, 2), "#,##0.00")
            RD(3) = VB.Format(daTotals(isection, 3), "#,##0.00")
            RD(4) = VB.Format(daTotals(isection, 4), "#,##0.00")
            RD(5) = VB.Format(daTotals(isection, 5), "#,##0.00")
            RD(6) = VB.Format(daTotals(isection, 6), "#,##0.00")
            ' A loan row leaves its two balance columns blank, although they are still held in row
            ' 3 of daTotals.
            If isection = 3 Then
                RD(5) = ""
                RD(6) = ""
            End If
            ' For a loan these are the record's dates, rates and type code; period-total and break
            ' rows carry empty strings here.
            RD(7) = sLastDate
            RD(8) = sNextDate
            RD(9) = sRate1
            RD(10) = sTotalCol3
            RD(11) = sTotalCol4
            If bAddRecord Then
                If isection > 3 Then
                    ' A break total is preceded by a "Beginning=" row showing columns 7 and 8. The
                    ' total row is parked as a cmChar-joined string and split back into RD
                    ' afterwards, which yields twelve elements only while no column text contains
                    ' cmChar.
                    sReportTotals = Join(RD, cmChar)
                    For iX = 0 To 11
                        RD(iX) = ""
                    Next
                    RD(4) = "Beginning="
                    RD(5) = VB.Format(daTotals(isection, 7), "#,##0.00")
                    RD(6) = VB.Format(daTotals(isection, 8), "#,##0.00")
                    salPage.Add(modfunListViewJoin("Y"))
                    ' Overwriting the view entry gives the beginning row a single-space trailing
                    ' field.
                    MLV.Item(MLV.Count - 1) = Join(RD, cmChar) & cmChar & " "
                    RD = Split(sReportTotals, cmChar, Compare:=CompareMethod.Text)
                End If
                salPage.Add(modfunListViewJoin("Y"))
                ' A loan row flagged by bPrintIt is followed by an all-blank row in both the page
                ' and the view.
                If isection = 3 Then
                    If bPrintIt Then
                        RD(0) = ""
                        RD(1) = ""
                        RD(2) = ""
                        RD(3) = ""
                        RD(4) = ""
                        RD(5) = ""
                        RD(6) = ""
                        RD(7) = ""
                        RD(8) = ""
                        RD(9) = ""
                        RD(10) = ""
                        RD(11) = ""
                        salPage.Add(modfunListViewJoin("Y"))
                        MLV.Item(MLV.Count - 1) = Join(RD, cmChar) & cmChar & " "
                    End If
                End If
            End If


            ' Break and report totals then get a description row, with the total text in column 0
            ' and the rest blank.
            If isection > 3 Then
                'clear totals line
                For l = 0 To UBound(RD)
                    RD(l) = ""
                Next
                'Print the ST label, count and total description
                RD(0) = sTotalDescription
                If bAddRecord Then
                    ' The join's return is not put on the page, which gets only the description
                    ' text; for choice "40" the view entry is replaced by the description row.
                    modfunListViewJoin("Y")
                    salPage.Add(RD(0))

                    Select Case smUSCchoice
                        Case "40"
                            'pop the totals line
                            sReportTotals = MLV.Item(MLV.Count - 1)
                            sLineEnd = " "
                            MLV.Item(MLV.Count - 1) = Join(RD, cmChar) & cmChar & sLineEnd
                        Case Else
                    End Select

                    RD(0) = ""
                    ' Sections 4 and 5 colour their rows and wrap the page in a box, section 6
                    ' colours only its first column, and sections 7 to 10 get no colour.
                    If isection > 3 And isection < 7 Then
                        If Not isection = 6 Then
                            psubAddColor(isection)
                            salPage = moddatasubInsertBox(salPage, 2, 0)
                        Else
                            psubAddColorFirstColumn(7)
                        End If
                    End If

                    ' After a printed subtotal or total, the now-blank RD adds an empty view row,
                    ' and the page gets one spacer line, or two when smUSCchoice is "40".
                    If bPrintIt Then
                        'print the line
                        modfunListViewJoin("Y")
                        Select Case smUSCchoice
                            Case "40"
                                'pop the totals line
                                sReportTotals = MLV.Item(MLV.Count - 1)
                                sLineEnd = " "

                                MLV.Item(MLV.Count - 1) = Join(RD, cmChar) & cmChar & sLineEnd
                                salPage.Add(" ")

                            Case Else
                        End Select
                        salPage.Add(" ")
                    End If
                End If
            End If
        End If

    End Sub


End Module
