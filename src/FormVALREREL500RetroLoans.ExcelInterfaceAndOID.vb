Imports System.Threading
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Public Class FormVALREREL500RetroLoans
    Inherits MasterForm

    Dim bOIDcolumnisIssueCosts As Boolean
    Dim bUseReportView As Boolean
    Private dprincipal As Double
    Private dadjustedprincipal As Double
    Private dincome As Double
    Private dexpense As Double

    Private Function pfunBuildExcelInterface() As ArrayList

        Dim alExcel As New ArrayList
        Try

            'dim array once, at the top
            Dim iline As Integer = 0
            ' Row 0 is a placeholder so that list index n is spreadsheet row n; every formula
            ' below depends on that, e.g. row 3 holds the stated rate used as B3.
            alExcel.Add("Filler for row 0")
            ' In the formulas RD(n) is the nth column (A = RD(1), F = RD(6), L = RD(12)), so RD(0)
            ' sits before column A and is always empty.
            ReDim RD(22)
            RD(0) = ""
            RD(1) = " "
            RD(2) = " "
            RD(3) = " "
            RD(4) = " "
            RD(5) = " "
            RD(6) = " "
            RD(7) = " "
            RD(8) = " "
            RD(9) = " "
            RD(10) = " "
            RD(11) = " "
            RD(12) = " "
            RD(13) = " "
            RD(14) = " "
            RD(15) = " "
            RD(16) = " "
            RD(17) = " "
            RD(18) = " "
            RD(19) = " "
            RD(20) = " "
            RD(21) = " "
            RD(22) = " "

            'Top summary portion
            For iline = 1 To 8
                Select Case iline
                    Case 1
                        RD(1) = "Loan number"
                        RD(2) = samRecord(30)
                    Case 2
                        RD(1) = "Fee"
                        RD(2) = samRecord(71) & "%"
                    Case 3
                        RD(1) = "Stated Rate"
                        RD(2) = samRecord(1) & "%"
                    Case 4
                        RD(1) = "Compounds per year"
                        RD(2) = samRecord(20)
                    Case 5
                        RD(1) = "Effective interest rate"
                        RD(2) = "=EFFECT(B3,B4)"
                    Case 6
                        RD(1) = "Effective rate monthly"
                        ' Converts the annual effective rate to a monthly one: stated 12% with 12
                        ' compounds gives EFFECT 12.6825%, which gives 1.00% a month.
                        RD(2) = "=((1+B5)^(1/12)-1)"
                    Case 7
                        RD(1) = "Effective Yield"
                        ' IRR runs over the monthly net flows in column E, from the loan row 13
                        ' to the last month row (the totals row follows it), and ^12 annualizes it.
                        RD(2) = "=((1+IRR(E13:E" & Format(13 + CInt(samRecord(72)), "#") & ",))^12)-1"
                    Case 8
                        RD(1) = "Effective Yield monthly"
                        RD(2) = "=((1+B7)^(1/12))-1"
                End Select

                ' Only RD(1) and RD(2) change per summary row; the other cells keep the blanks set
                ' above.
                alExcel.Add(Join(RD, smdot))
            Next

            RD(0) = ""
            RD(1) = " "
            RD(2) = " "
            RD(3) = " "
            RD(4) = " "
            RD(5) = " "
            RD(6) = " "
            RD(7) = " "
            RD(8) = " "
            RD(9) = " "
            RD(10) = "Principal -"
            RD(11) = "PY -"
            RD(12) = " "
            RD(13) = " "
            RD(14) = " "
            RD(15) = "Original"
            RD(16) = "Adjustment"
            RD(17) = "Total"
            RD(18) = "Adjustments"
            RD(19) = "Amount"
            RD(20) = "Running"
            RD(21) = " "
            RD(22) = " "
            alExcel.Add(Join(RD, smdot))

            RD(0) = ""
            RD(1) = " "
            RD(2) = " "
            RD(3) = " "
            RD(4) = "Schedule or"
            RD(5) = "Total Cash"
            RD(6) = "Actual Principal *"
            RD(7) = " "
            RD(8) = "PY Carrying *"
            RD(9) = " "
            RD(10) = "Unamortized"
            RD(11) = "(Cash Flow -"
            RD(12) = "Actual"
            RD(13) = " "
            RD(14) = " "
            RD(15) = "Column G"
            RD(16) = "each month"
            RD(17) = "Adjustments"
            RD(18) = "posted"
            RD(19) = "posted"
            RD(20) = "Adjustments"
            RD(21) = " "
            RD(22) = " "
            alExcel.Add(Join(RD, smdot))

            RD(0) = ""
            RD(1) = " "
            RD(2) = " "
            RD(3) = " "
            RD(4) = "CASH"
            RD(5) = "Inflow"
            RD(6) = "Coupon Rate"
            RD(7) = "H - F ="
            RD(8) = "Effective Rate"
            RD(9) = "Unamortized"
            RD(10) = "Discount"
            RD(11) = "Coupon )"
            RD(12) = "Principal"
            RD(13) = "Calculated at"
            RD(14) = "Calculated at"
            RD(15) = "using"
            RD(16) = "due to"
            RD(17) = "to each CASH"
            RD(18) = "during prior"
            RD(19) = "each"
            RD(20) = "to next CASH"
            RD(21) = " "
            RD(22) = " "
            alExcel.Add(Join(RD, smdot))


            ' RD(0) is not reset here; it is still empty from the previous header row.
            RD(1) = "Month"
            RD(2) = "Added Loan"
            RD(3) = "Cash Out"
            RD(4) = "Payments In"
            RD(5) = "(Outflow)"
            RD(6) = "Stated Interest"
            RD(7) = "Amortization"
            RD(8) = "Interest Income"
            RD(9) = "Discount"
            RD(10) = "Carrying Amount"
            RD(11) = "Pool Principal"
            RD(12) = "Balance"
            RD(13) = "YIELD"
            RD(14) = "Monthly YIELD"
            RD(15) = "SCHEDULE"
            RD(16) = "CASH"
            RD(17) = "(Running P)"
            RD(18) = "months"
            RD(19) = "month"
            RD(20) = "(Qrow-Rrow)"
            RD(21) = " "
            RD(22) = " "
            alExcel.Add(Join(RD, smdot))

            RD(1) = " "
            RD(2) = samRecord(2) 'added to balance
            ' Cash out is the carrying amount paid (column J), so column E on row 13 holds the
            ' outflow that starts the IRR series.
            RD(3) = "=-J13"
            RD(4) = " "
            RD(5) = RD(3)
            RD(6) = " "
            RD(7) = " "
            RD(8) = " "
            RD(9) = samRecord(8)
            RD(11) = RD(2)
            ' A "D" record treats the amount in samRecord(8) as a discount and subtracts it from
            ' principal; any other code adds it as a premium.
            If samRecord(6) = "D" Then
                RD(10) = Format(CDbl(RD(2)) - CDbl(RD(9)), "#,###.00")
            Else
                RD(10) = Format(CDbl(RD(2)) + CDbl(RD(9)), "#,###.00")
            End If
            RD(12) = RD(2)
            RD(13) = " "
            RD(14) = " "
            RD(15) = " "
            RD(16) = " "
            RD(17) = "0.00"
            RD(18) = "0.00"
            RD(19) = "0.00"
            RD(20) = "0.00"
            RD(21) = " "
            RD(22) = " "
            alExcel.Add(Join(RD, smdot))

            ' Entries are read by month number, so index 0 of both arrays is never used as a
            ' month.
            Dim acashpayments() As String = Split(samRecord(73), smdot, -1, CompareMethod.Text)
            Dim acashfractions() As String = Split(samRecord(74), smdot, -1, CompareMethod.Text)
            Dim icashdates As Integer = CInt(samRecord(72))

            Dim srow As String = ""
            Dim sprev As String = ""
            Dim irowactual As Integer = 13
            Dim s As String
            For iline = 1 To icashdates
                srow = Format(13 + iline, "#")
                sprev = Format(13 + iline - 1, "#")
                ' The month label is the date offset by iline - 1 from samRecord(3), moved to that
                ' month's last day. The split expects ToShortDateString to give month/day/year, so
                ' aDate(0) is the month and aDate(2) the year.
                Dim stemp As String = modAddTime(modGetDate(samRecord(3), True), iline - 1, 1).ToShortDateString
                Dim aDate() As String = Split(stemp, "/", -1, CompareMethod.Text)
                Dim iMaxDays As Long = Date.DaysInMonth(aDate(2), aDate(0))
                stemp = aDate(0) & "/" & Format(iMaxDays, "#") & "/" & aDate(2)

                RD(1) = Format(iline, "00") & " - " & stemp
                RD(2) = "" 'added to balance
                RD(3) = "" 'cash out
                ' Months beyond the supplied payments get a zero payment.
                If UBound(acashpayments) >= iline Then RD(4) = acashpayments(iline) Else RD(4) = "0.00"
                RD(5) = "=C" & srow & "+D" & srow & "+F" & srow 'net inflow: principal and stated interest
                ' Each month reads the row above, so month 1 draws its balance, carrying amount
                ' and discount from the loan row 13.
                RD(6) = "=ROUND(L" & sprev & "*$B$6,2)" ' stated interest
                RD(7) = "=ROUND(H" & srow & "-F" & srow & ",2)" 'amortization value
                RD(8) = "=ROUND(J" & sprev & "*$B$8,2)" 'interest income
                ' The remaining discount is the previous one less this month's amortization, plus
                ' the fee percentage in B2 applied to any loan added this month.
                RD(9) = "=ROUND((I" & sprev & "-G" & srow & ")+(B" & srow & "*($B$2/100)),2)" 'Discount
                RD(10) = "=K" & srow & "-I" & srow 'carrying amount
                RD(11) = "=K" & sprev & "+B" & srow & "-D" & srow 'pool principal
                RD(12) = "=L" & sprev & "-D" & srow 'balance
                RD(13) = "" 'yield
                RD(14) = "" 'monthly yield
                RD(15) = "" 'scheudle cash
                RD(16) = "=ROUND(G" & srow & "-O" & srow & ",2)" 'running cash schedule
                RD(17) = ""
                RD(18) = ""
                RD(19) = "0.00 "
                ' The last month pays the prior pool principal (with its stated interest in column
                ' E), amortizes all remaining discount and leaves every balance at zero.
                If iline = icashdates Then
                    RD(4) = "=K" & sprev
                    RD(7) = "=I" & sprev
                    RD(9) = "0.00"
                    RD(10) = "0.00"
                    RD(11) = "0.00"
                    RD(12) = "0.00"
                ElseIf False AndAlso CDbl(acashfractions(iline)) <> 0 Then
                    Dim igroup As Integer = iline + 13
                    RD(4) = Trim(acashfractions(iline))
                    RD(10) = "=NPV(B8,D" & Format(igroup + 1, "#") & ":D" & Format(icashdates + 13, "#")
                    RD(8) = "=ROUND(J" & Format(igroup, "#") & "-J" & Format(igroup - 1, "#") & "+D" & Format(igroup, "#") & ",2) '=W73-W72+Q73" 'effective interest

                End If
                alExcel.Add(Join(RD, smdot))
                irowactual += 1

            Next
            ' irowactual now equals 13 + icashdates, the last month row, so the totals run from
            ' row 14 to that row.
            s = Format(irowactual, "#")

            RD(0) = ""
            RD(1) = "Totals"
            RD(2) = " " 'added to balance
            RD(3) = " " 'cash out
            RD(4) = "=SUM(D14:D" & s & ")" 'sum additions
            RD(5) = "=SUM(E14:E" & s & ")" 'inflow - cash flow
            RD(6) = "=SUM(F14:F" & s & ")" 'stated interest
            RD(7) = "=SUM(G14:G" & s & ")" 'amortization value
            RD(8) = "=SUM(H14:H" & s & ")" 'interest income
            RD(9) = " " 'unamortized discount
            RD(10) = " " 'carrying amount
            RD(11) = " " 'pool principal
            RD(12) = " " 'balance
            RD(13) = " " 'yield
            RD(14) = " " 'monthly yield
            RD(15) = "=SUM(O14:O" & s & ")" 'scheudle cash
            RD(16) = "=SUM(P14:P" & s & ")" 'running cash schedule
            RD(17) = "=SUM(Q14:Q" & s & ")" 'running total adjustments
            RD(18) = " " 'adjustments posting months
            RD(19) = "=SUM(S14:S" & s & ")" 'cash balanci
            alExcel.Add(Join(RD, smdot))


        Catch ex As Exception
            ' On any failure the partial rows are discarded and the list holds only one error text
            ' line.
            alExcel = New ArrayList
            alExcel.Add("Error attempting to build this record for Excel interface" & smFeed & smFeed & ex.ToString & smFeed)
        End Try
        Return alExcel
    End Function


    Private Sub psubZeroTheGroupTotals()
        'do all four group totals
        For iGroup As Integer = 0 To 3
            For icolume As Integer = 0 To 14
                dGroupTotals(iGroup, icolume) = 0
            Next
        Next


        ' Only rows 1 to 3 and columns 1 to 3 of the extensions are cleared; index 0 in either
        ' dimension keeps its value.
        For iy As Integer = 1 To 3
            dGroupTotalExtensions(iy, 1) = 0
            dGroupTotalExtensions(iy, 2) = 0
            dGroupTotalExtensions(iy, 3) = 0
        Next
    End Sub


    Private Function pfunCalculateOID() As String
        'this routine also calculates issue costs.
        'in vb6 it was part of the oid filter even though it had a different menu option
        ' since this routine uses the SAM RECORD
        'run this on a loan by loan basis
        'returns an error message in case of trouble or a null string
        'samrecord(3) is set to samrecord(53), the closing date from the loan billing screen
        'principal is in samrecord(2)
        'OID in samrecord(54)


        Dim serrmessage As String = ""
        Try

            'set the dates the same here.


            Dim ddiscount As Double
            ' The schedule builder dates its months from samRecord(3), so this has to run before
            ' the Excel rows are built.
            samRecord(3) = samRecord(53) ' set closing date same as last billing date that we have already updated for screen memory
            dprincipal = CDbl(samRecord(2))   'principal
            ' Percentage discount: principal 100,000 at 2 gives 2,000.
            ddiscount = dprincipal * CDbl(samRecord(54)) / 100 'dollar discount
            If bOIDcolumnisIssueCosts Then
                ' In issue-cost mode samRecord(54) is already a dollar amount and the percentage
                ' result above is replaced.
                ddiscount = CDbl(samRecord(54)) ' this is an issue cost.
                samRecord(44) = "100.00"
            Else
                ddiscount = dprincipal - ddiscount 'dollar adjusted principal
            End If
            samRecord(4) = Format(ddiscount, "#,##0.00") 'adjusted principal
            samRecord(5) = "0.00" 'adjusted principal expense
            samRecord(6) = "D" 'D


            dincome = samRecord(4)  'adjusted principal
            dexpense = samRecord(5)      'adjusted principal expense
            ' With samRecord(5) forced to zero this is principal less samRecord(4): 100,000 -
            ' 98,000 = 2,000 in the OID case.
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            samRecord(33) = samRecord(29)
            samRecord(27) = samRecord(29)
            ddiscount = dincome - dexpense 'reuse for OID amount always a debit
            ' The stored amount is never negative.
            If ddiscount < 0 Then ddiscount = ddiscount * -1
            samRecord(8) = Format(ddiscount, "#,##0.00") 'OID issue costs


        Catch ex As Exception

            If bOIDcolumnisIssueCosts = False Then
                serrmessage &= "Error during attempt to create data for OID calculation portion" & smFeed

            Else
                serrmessage &= "Error during attempt to create data for Issue Cost calculation portion" & smFeed

            End If

            serrmessage &= ex.ToString & smFeed
        End Try

        ' An empty string means success; otherwise the text names the OID or issue-cost step and
        ' holds the exception details.
        Return serrmessage


    End Function


    Private Sub psubPrintListView(ByVal buseRV As Boolean)
        ' Stored in a field before the worker thread is created, because the thread procedure
        ' takes no arguments.
        bUseReportView = buseRV
        Me.Cursor = Cursors.WaitCursor
        bmCancelPBar = False
        oThread = New Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Print schedule")


        '11/16/17 set up colors for the listview
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        'header for listview
        salPage = New ArrayList

        bmCancelPBar = False
        qsubDoing(False, "")

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubPrintListViewThreadStart()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False

            psubPrintListViewThread()

            qsubPBarEndoThread()
        Catch ex As Exception
            ' Exceptions are caught here because an unhandled exception on a worker thread ends
            ' the whole process.
            qsubThreadExError(ex.Message, ex.ToString)
        End Try

        ' imError is cleared even after an exception has been reported.
        imError = 0
    End Sub


End Class
