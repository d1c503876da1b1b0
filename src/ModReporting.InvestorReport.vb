Option Strict Off
Option Explicit On

Partial Module ModReporting

    ''' <summary>
    ''' The investor report of VALREREL 80/84 (EltaLio lending): one record a contract and its
    ''' investors as FormVALREREL84 builds them: 30 contract, 9 investor names, 10 member number, 3
    ''' date, 22 maturity, 27 and 2 the amounts of the contract's fields, 46 net commission, 47
    ''' management fee, 11 dot part 0 the percent owned. Sorted on date then member; "all
    ''' investors" subtotals each member. The selected investors (alFASBErrors) head the report.
    ''' </summary>
    Private Sub psubVALREREL80EltaLioInvestorReport(ByVal isection As Integer)
        Dim i As Integer
        Dim bWriteLine As Boolean = True
        ' Default label for the first column; the detail, subtotal and total sections each replace
        ' it.
        Dim sPartCount As String = "ST count " & Format(iaIDCount(isection), "#,##0")
        Dim sInvestor As String = ""
        Dim sMember As String = ""
        Dim sDate As String = ""
        Dim sMaturity As String = ""
        Dim sOwned As String = ""

        Select Case isection
            ' Title lines come from sReportTitleLine and the optional second title, without the
            ' USC name that the other listings use.
            Case 1
                ' Columns 1 field 27, 2 field 2, 3 net commission, 4 management fee.
                daTotals = New Decimal(10, 9) {}
                alMLVColumnNames = New ArrayList
                MLVColumns = New ArrayList
                MLV = New ArrayList
                MLVText = sReportTitleLine & smFeed
                If sReportTitleLine2 <> "" Then MLVText = MLVText & sReportTitleLine2 & smFeed
                salPage = New ArrayList
                salPage.Add(cmLineOne)
                salPage.Add(sReportTitleLine & cmPageNumber)
                imTitleLines = 4
                If sReportTitleLine2 <> "" Then
                    salPage.Add(sReportTitleLine2)
                    imTitleLines += 1
                End If
                ' Each entry of alFASBErrors becomes one title line on the screen and the page,
                ' with cmChar separators shown as spaces. imTitleLines grows with each entry so
                ' the page headings stay counted. Nothing is added when the list is Nothing or
                ' empty.
                If alFASBErrors IsNot Nothing Then
                    For Each o As Object In alFASBErrors
                        Dim sInv As String = Replace(CStr(o), cmChar, " ")
                        MLVText = MLVText & sInv & smFeed
                        salPage.Add(sInv)
                        imTitleLines += 1
                    Next
                End If
                salPage.Add("<Underline>")

                ' Ten entries, 0 to 9; the rows after the Select fill the same indexes.
                ReDim RF(9)
                ReDim RD(9)
                RF(0) = "L15" : RD(0) = saShortFName(30)
                RF(1) = "L20" : RD(1) = "Investor"
                RF(2) = "L10" : RD(2) = "Member"
                RF(3) = "R08" : RD(3) = saShortFName(3)
                RF(4) = "R08" : RD(4) = "Maturity"
                RF(5) = "R13" : RD(5) = saShortFName(27)
                RF(6) = "R13" : RD(6) = saShortFName(2)
                RF(7) = "R13" : RD(7) = "Net Commission"
                RF(8) = "R13" : RD(8) = "Management Fee"
                RF(9) = "R07" : RD(9) = "% Owned"
                salPage.Add(modfunListViewJoin("C"))

            Case 3
                ' Amounts go through pfunInvestorAmount, so a blank field adds 0 instead of
                ' failing.
                daTotals(3, 1) = pfunInvestorAmount(samRecord(27))
                daTotals(3, 2) = pfunInvestorAmount(samRecord(2))
                daTotals(3, 3) = pfunInvestorAmount(samRecord(46))
                daTotals(3, 4) = pfunInvestorAmount(samRecord(47))
                ' Totals are added before the detail check, so member subtotals and the report
                ' total include hidden details.
                psubaddtotals()
                If bmReportDetail = False Then bWriteLine = False : Exit Select
                sPartCount = samRecord(30)
                sInvestor = samRecord(9)
                sMember = samRecord(10)
                sDate = ShowAnyDate(samRecord(3))
                sMaturity = ShowAnyDate(samRecord(22))
                ' Only the text before the first smdot of field 11 is shown. A field without smdot
                ' shows whole, and an empty one shows empty, since Split returns one empty
                ' element.
                sOwned = Split(samRecord(11), smdot, -1, CompareMethod.Text)(0)

            Case 4, 5, 6, 7, 8, 9
                If iSubs(iSubTotal) > 0 Then
                    iSubTotalRunningCount += 1
                    sPartCount = "ST" & iSubTotalRunningCount & " Count=" & Format(iaIDCount(isection), "#,##0")
                    ' The break value goes in the member column; a "<BLANK VALUE>" break shows
                    ' empty.
                    sMember = Trim(sTotalBreak(iSubTotal))
                    If UCase(sMember) = "<BLANK VALUE>" Then sMember = ""
                Else
                    bWriteLine = False
                End If

            Case 10
                sPartCount = "Total count=" & Format(iaIDCount(isection), "#,##0")
                sInvestor = "Report Totals"
        End Select

        If isection > 2 Then
            RD(0) = sPartCount
            RD(1) = sInvestor
            RD(2) = sMember
            RD(3) = sDate
            RD(4) = sMaturity
            ' Entries 5 to 8 get this section's totals 1 to 4: field 27, field 2, net commission
            ' and management fee.
            For i = 1 To 4
                RD(i + 4) = Format(daTotals(isection, i), "#,##0.00")
            Next
            RD(9) = sOwned
            If bWriteLine Then
                salPage.Add(modfunListViewJoin("Y"))
                ' Total rows are followed by a blank row: coloured for sections 4 to 9, then an
                ' all-empty join for the screen and a space line on the page.
                If isection > 3 Then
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

    ''' <summary>
    ''' Blank or whitespace-only text gives 0; anything else goes to CDec, which raises an exception
    ''' on non-numeric text.
    ''' </summary>
    Private Function pfunInvestorAmount(ByVal sAmount As String) As Decimal
        If Trim(sAmount) = "" Then Return 0
        Return CDec(sAmount)
    End Function

End Module
