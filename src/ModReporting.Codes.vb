Option Strict Off
Option Explicit On

Partial Module ModReporting

    ''' <summary>
    ''' The code listing of VALREREL 15/17/20 (and of the Report Options screen's trial balance
    ''' testing): the amortization records with their balances, subtotalled on the code fields
    ''' passed (the code of field 13, field 7, or the GL accounts 9 and 10). Field 30 ID, 2
    ''' description, 4 amount, 24 this period, 25 accumulated, 26 balance, 3 begin, 12 matures, 7
    ''' term, 28 months to go. A testing listing: it posts no journal.
    ''' </summary>
    Private Sub psubVALREREL1520CODES(ByVal isection As Integer)
        Dim i As Integer
        ' Cleared when the row is not to be shown: a detail record while bmReportDetail is False,
        ' or a subtotal section with no subtotal field chosen (iSubs(iSubTotal) = 0).
        Dim bWriteLine As Boolean = True
        ' Default label for the first column; each section from 3 to 10 overwrites it with the
        ' record's ID, a running "ST" label or the report total count.
        Dim sPartCount As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Dim sSectionTitle As String = ""
        Dim sDescription As String = ""
        Dim sBegin As String = ""
        Dim sMatures As String = ""
        Dim sTerm As String = ""
        Dim sToGo As String = ""

        ' Section 1 builds the titles and headings, 3 is one record, 4 to 9 are subtotal breaks
        ' and 10 is the report total. Section 2 matches no case and writes nothing, because the
        ' row code after the Select only runs above 2.
        Select Case isection
            Case 1
                ' Columns 1 amount, 2 this period, 3 accumulated, 4 balance.
                daTotals = New Decimal(10, 9) {}
                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList
                MLVText = modfunUSCname(smUSCchoice) & smFeed
                MLVText = MLVText & "Calculation, Accumulated and Balances as of " & sReportTitleLine & smFeed
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
                ' Starts at 4 and grows by one for each optional title line added to salPage, so
                ' any new title line must raise it too.
                imTitleLines = 4
                If sReportTitleLine2 <> "" Then
                    MLVText = MLVText & sReportTitleLine2 & smFeed
                    salPage.Add(sReportTitleLine2)
                    imTitleLines += 1
                End If
                salPage.Add("<Underline>")

                ReDim RF(10)
                ReDim RD(10)
                RF(0) = "L10" : RD(0) = saShortFName(30)
                RF(1) = "L24" : RD(1) = saFName(2)
                RF(2) = "R13" : RD(2) = saShortFName(4)
                RF(3) = "R13" : RD(3) = sReportTitleLine
                RF(4) = "R13" : RD(4) = "Accumulated"
                RF(5) = "R13" : RD(5) = "Balance"
                RF(6) = "R08" : RD(6) = saShortFName(3)
                RF(7) = "R08" : RD(7) = saShortFName(12)
                RF(8) = "R05" : RD(8) = saShortFName(7)
                RF(9) = "R05" : RD(9) = "ToGo"
                ' The last heading is field 13's name; detail rows put field 13 in that place and
                ' subtotal rows leave it blank.
                RF(10) = "L20" : RD(10) = saFName(13)
                salPage.Add(modfunListViewJoin("C"))

            Case 3
                ' Fields 4, 24, 25 and 26 must hold numbers, because CDec of a blank or
                ' non-numeric string raises an exception.
                daTotals(3, 1) = CDec(samRecord(4))
                daTotals(3, 2) = CDec(samRecord(24))
                daTotals(3, 3) = CDec(samRecord(25))
                daTotals(3, 4) = CDec(samRecord(26))
                ' Totals are added before the detail check, so subtotals and the report total stay
                ' complete when detail rows are hidden.
                psubaddtotals()
                If bmReportDetail = False Then bWriteLine = False : Exit Select
                sPartCount = samRecord(30)
                sDescription = samRecord(2)
                sBegin = ShowAnyDate(samRecord(3))
                sMatures = samRecord(12)
                ' A maturity that is not a date is shown as stored.
                If IsDate(sMatures) Then sMatures = ShowAnyDate(sMatures)
                sTerm = samRecord(7)
                sToGo = samRecord(28)
                sSectionTitle = samRecord(13)

            Case 4, 5, 6, 7, 8, 9
                If iSubs(iSubTotal) > 0 Then
                    ' The running number goes up once for each written subtotal row across all
                    ' break levels, giving the labels ST1, ST2 and so on.
                    iSubTotalRunningCount += 1
                    sPartCount = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                    sSectionTitle = Trim(sTotalBreak(iSubTotal))
                    If UCase(sSectionTitle) = "<BLANK VALUE>" Then sSectionTitle = ""
                    sDescription = saFName(iSubs(iSubTotal)) & ": " & sSectionTitle
                    ' Cleared so the break value appears once, in the description as "field name:
                    ' value", and not again in the last column.
                    sSectionTitle = ""
                Else
                    bWriteLine = False
                End If

            Case 10
                sPartCount = "Total count=" & Format(iaIDCount(isection), "#,##0")
                sDescription = "Report Totals"
        End Select

        If isection > 2 Then
            RD(0) = sPartCount
            RD(1) = sDescription
            For i = 1 To 4
                ' Entries 2 to 5 get this section's totals 1 to 4. For section 4, daTotals(4, 1),
                ' the amount subtotal, lands in entry 2 under the amount heading.
                RD(i + 1) = Format(daTotals(isection, i), "#,##0.00")
            Next
            RD(6) = sBegin
            RD(7) = sMatures
            RD(8) = sTerm
            RD(9) = sToGo
            RD(10) = sSectionTitle
            If bWriteLine Then
                salPage.Add(modfunListViewJoin("Y"))
                If isection > 3 Then
                    ' A coloured total row, then a blank row on the screen and the page.
                    If isection < 10 Then psubAddColorOneRow(isection)
                    For i = 0 To UBound(RD)
                        RD(i) = ""
                    Next
                    modfunListViewJoin("Y")
                    salPage.Add(" ")
                End If
            End If
        End If
    End Sub

End Module
