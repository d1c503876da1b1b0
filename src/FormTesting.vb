' Builds and shows a monthly amortization schedule for a bond bought at a discount or premium, and
' separately lists the lines of a downloaded text file. Button1_Click passes raw text-box strings
' to pfunFASBBondCalculate, which turns them into dates and numbers, splits the span from buy date
' to maturity into monthly day counts, then accretes the gap between par and purchase price month
' by month. Each schedule row becomes one separator-joined string from pfunFASBbondFormatArray,
' and the list is written to TextBox8. Button2_Click calls ReadAFile and writes its rows to
' TextBox10.
Imports RENLAVO.moddata

Public Class FormTesting

    Private Function pfunFASBBondCalculate(ByVal sd1 As String, _
                       ByVal sd2 As String, ByVal spar As String, _
                       ByVal spurchase As String, ByVal srate As String, _
                       ByVal seir As String, ByVal sYearDays As String, ByVal scalcdate As String, ByVal bCalcThruMaturity As Boolean) As ArrayList
        '*******************************************
        'Calculates Premium or Discount Amort on Bonds
        '*******************************************

        Dim arList As New ArrayList
        Dim datelist As New ArrayList
        ' Index 0 holds a placeholder so that datelist(z) lines up with iDaysInMonth(z), which are
        ' both used from index 1.
        datelist.Add("")

        Try
            Dim pcode As Integer = 1
            ' pcode starts at 1 and is raised to 2 at the end of the body, so the loop body runs
            ' exactly once.
            Do

                sd1 = ChangeToMDY(modTestDate(sd1))
                Dim d1 As Date = modGetDate(sd1, True)
                sd2 = ChangeToMDY(modTestDate(sd2))
                Dim d2 As Date = modGetDate(sd2, True)

                scalcdate = ChangeToMDY(modTestDate(scalcdate))
                Dim calcDate As Date = modGetDate(scalcdate, True)


                Dim funPar As Double = spar
                Dim funPurchase As Double = spurchase
                Dim funRate As Double = srate
                Dim funEIR As Double = seir
                Dim iYearDays As Integer = 360
                ' An empty year-days string keeps the 360-day basis; any other value must convert
                ' with CInt or the Catch returns an error row.
                If Trim(sYearDays) <> "" Then iYearDays = CInt(sYearDays)

                '-- total days of discount or premium
                Dim dDays As Double = 0.0
                Dim iMonthsLeft As Long = modCalcTime(d1, d2, 1)
                ' The month count is raised by one so that both the partial buy month and the
                ' partial maturity month get a row.
                iMonthsLeft += 1
                ' Slots 1 to iMonthsLeft are used; slot 0 stays zero.
                Dim iDaysInMonth(iMonthsLeft + 1) As Integer
                Dim i As Integer = 0
                Dim dBeginBookValue As Double
                Dim dInterest As Double
                Dim dAmort As Double
                Dim bPos As Boolean = True
                Dim dEndBookValue As Double
                Dim dCoupon As Double = 0.0
                Dim dInterestearned As Double = 0.0 'Coupon plus Accretion
                Dim dTotalDiscount As Double
                Dim dBondTotalDiscount As Double
                Dim bNoStartBook As Boolean = False, bNoEndBook As Boolean = False
                Dim dCoInterest As Double
                Dim dCoAccretion As Double

                If iMonthsLeft > 1 Then
                    Dim dt1 As Integer = d1.Day


                    'First get number days in each monthly period.
                    Dim days As Integer = 30
                    ' On the 360 basis every month counts 30 days; otherwise the real month length
                    ' is used, except that the 365 basis always counts February as 28.
                    If iYearDays <> 360 Then '360
                        days = DateTime.DaysInMonth(d1.Year, d1.Month)
                        If iYearDays = 365 Then
                            If d1.Month = 2 Then days = 28
                        End If
                    End If
                    ' The first period runs from the buy day to month end inclusive, e.g. bought
                    ' on the 10th on the 360 basis gives 1 + 30 - 10 = 21 days.
                    iDaysInMonth(1) = 1 + days - dt1

                    'add the buydate
                    datelist.Add(d1)

                    If iMonthsLeft > 2 Then
                        Dim tempdate As Date = d1
                        '---- month beginning, 
                        i = 2
                        Do Until i > iMonthsLeft - 1
                            tempdate = modAddTime(tempdate, 1, 1)
                            If iYearDays <> 360 Then '360
                                days = DateTime.DaysInMonth(tempdate.Year, tempdate.Month)
                                If iYearDays = 365 Then
                                    If tempdate.Month = 2 Then days = 28
                                End If
                            End If
                            iDaysInMonth(i) = days
                            datelist.Add(tempdate)
                            i += 1
                        Loop
                    End If

                    'add for last row od table, the matures date.
                    days = d2.Day
                    ' The last period counts the maturity day of the month, capped at 28 for
                    ' February on the 365 basis.
                    If iYearDays = 365 Then
                        If d2.Month = 2 Then
                            If days > 28 Then
                                days = 28
                            End If
                        End If
                    End If
                    ' Button1_Click passes False, so the maturity day itself is excluded.
                    If Not bCalcThruMaturity Then
                        days -= 1 'days prior to the maturity
                    End If
                    iDaysInMonth(iMonthsLeft) = days 'days
                    datelist.Add(d2) 'date 2
                ElseIf iMonthsLeft = 1 Then
                    ' Buy and maturity fall in one month: bought on the 5th, maturing on the 20th
                    ' gives 1 + 20 - 5 = 16 days, or 15 when the maturity day is excluded.
                    iDaysInMonth(1) = 1 + d2.Day - d1.Day
                    If Not bCalcThruMaturity Then iDaysInMonth(1) -= 1
                    datelist.Add(d2)
                End If 'dif moths > 1

                For i = 1 To iMonthsLeft
                    dDays += iDaysInMonth(i)
                Next

                'Par-FaceValue - PurchasePrice(PurchaseCost)
                'cost to value bond Purchased - this should be the -dAmort
                dTotalDiscount = funPar - funPurchase 'bonddiscount
                ' The discount is rounded to cents by formatting to two decimals and parsing back.
                dTotalDiscount = CDbl(Format(dTotalDiscount, "##0.00").ToString)

                '## Allocate the discount or premium
                '-- allocate first period disc/prem
                dInterest = 0.0
                dAmort = 0.0
                bPos = True
                dCoupon = 0.0
                dInterestearned = 0.0 'Coupon plus Accretion
                ' A purchase above par gives a negative difference, a premium; bPos records the
                ' sign and the amount is made positive, so later steps only work with positive
                ' totals.
                If dTotalDiscount < 0 Then
                    bPos = False
                    dTotalDiscount *= -1
                End If
                dBondTotalDiscount = dTotalDiscount

                dCoInterest = dTotalDiscount
                dCoAccretion = 0.0
                Dim bLastMonth As Boolean = False
                Dim bNoEndData As Boolean = False

                'If the calculation time is prior to the buydate then ZERO all date.
                If (modDateYYMM(scalcdate) < modDateYYMM(sd1)) Then
                    bNoStartBook = True
                    iMonthsLeft = 0
                    arList.Add(pfunFASBbondFormatArray(calcDate, dCoInterest, dCoAccretion, dAmort, dTotalDiscount, dCoupon, dInterestearned, funPurchase, dDays))
                ElseIf (modDateYYMM(scalcdate) > modDateYYMM(sd2)) Then

                    bNoEndBook = True

                    '---- use this later. already maturity dates calculated.
                    dAmort = dTotalDiscount
                    dTotalDiscount = 0
                    dCoAccretion = 0

                    '--- fake it so the entire bonds par is added.
                    funPurchase = funPar
                    arList.Add(pfunFASBbondFormatArray(calcDate, dCoInterest, dCoAccretion, dAmort, dTotalDiscount, dCoupon, dInterestearned, funPurchase, dDays))
                Else
                    ' Otherwise the schedule is cut off at the calculation month, while the day
                    ' counts still come from the full buy-to-maturity table.
                    iMonthsLeft = modCalcTime(d1, calcDate, 1) + 1
                End If

                If Not bNoEndBook And Not bNoStartBook Then
                    bLastMonth = False
                    Dim z As Integer

                    For z = 1 To iMonthsLeft
                        Dim iTemp As Double = iYearDays
                        '366 days in leap years 2000, 04, 08, 12, 16, 20, 24, ... 
                        If iTemp = 366 Then
                            Dim dz As Date = datelist.Item(z)
                            Dim ith As Double = dz.Year
                            If ith = 2000.0 Or ith Mod 4 = 0 Then
                                iTemp = 366
                            Else
                                iTemp = 365
                            End If
                        End If

                        '365 or360
                        dInterest = funPar * funRate / 100 * iDaysInMonth(z) / iTemp
                        ' Example on the 360 basis over 30 days: par 100000 at 5 gives 416.67
                        ' coupon, purchase 95000 at an effective rate of 6 gives 475.00, so the
                        ' accretion is 58.33.
                        dAmort = funPurchase * funEIR / 100 * iDaysInMonth(z) / iTemp
                        dInterest = CDbl(Format(dInterest, "##0.00"))
                        dAmort = CDbl(Format(dAmort, "##0.00"))
                        dCoAccretion = dInterest - dAmort
                        ' Accretion is taken as a positive amount whichever of the two interest
                        ' figures is larger.
                        If dCoAccretion <= 0 Then dCoAccretion *= -1
                        ' Once the cumulative accretion would pass the total discount, this month
                        ' takes only the remainder and the schedule stops after its row.
                        If dInterestearned + dCoAccretion > dBondTotalDiscount Then
                            bLastMonth = True
                            dCoAccretion = dBondTotalDiscount - dInterestearned
                        End If

                        dInterestearned += dCoAccretion
                        dTotalDiscount = dTotalDiscount - dCoAccretion
                        ' A discount raises the carrying value toward par and a premium lowers it
                        ' toward par.
                        If bPos Then
                            funPurchase = funPurchase + dCoAccretion 'bond carrying value
                        Else
                            funPurchase = funPurchase - dCoAccretion
                        End If
                        ' Columns: date, total discount, this month's accretion, cumulative
                        ' accretion, remaining discount, coupon interest, effective interest,
                        ' carrying value, total days.
                        arList.Add(pfunFASBbondFormatArray(CDate(datelist.Item(z)), dBondTotalDiscount, dCoAccretion, dInterestearned, dTotalDiscount, dInterest, dAmort, funPurchase, dDays))
                        If bLastMonth Then
                            Exit For
                        End If

                    Next
                End If 'bno start or end dates

                pcode += 1
            Loop Until pcode > 1

        Catch ex As Exception
            ' Any conversion or date failure drops the partial schedule and returns a single row
            ' starting with "Error".
            arList = New ArrayList
            arList.Add("Error" & smFeed & ex.Message.ToString & smFeed)
        Finally

        End Try


        Return arList

    End Function

    Private Function pfunFASBbondFormatArray(ByVal sdate As Date, _
        ByVal dOD As Double, ByVal dTP As Double, _
        ByVal dAC As Double, ByVal dB As Double, _
        ByVal dPI As Double, ByVal dCAi As Double, _
        ByVal dCA As Double, ByVal dTD As Double) As String
        ' Every amount uses the format "#,###.00", which adds thousands separators and shows zero
        ' as ".00".
        Dim sProject As String = ChangeDateToMDY(sdate) & cmChar & _
            Format(dOD, "#,###.00") & cmChar & _
            Format(dTP, "#,###.00")

        'Accreted discount, Beginning Book Value, Amort, Ending Book Value ,
        'Interest Earned-coupon,  Accreted Interest Earned, Total Discount-Ending
        sProject &= cmChar & Format(dAC, "#,###.00") & cmChar & _
        Format(dB, "#,###.00") & cmChar & Format(dPI, "#,###.00") & _
        cmChar & Format(dCAi, "#,###.00") & cmChar & _
            Format(dCA, "#,###.00") & cmChar & _
            Format(dTD, "#,###.00")

        Return sProject

    End Function 'pfunFASBbondFormatArray

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '### Bonds Calculation
        Dim alndata As New ArrayList, ln As Integer

        'calculate
        TextBox8.Text = ""
        alndata = pfunFASBBondCalculate( _
               TextBox1.Text, _
               TextBox2.Text, _
               TextBox3.Text, _
               TextBox4.Text, _
               TextBox5.Text, _
               TextBox9.Text, _
               TextBox6.Text, _
               TextBox7.Text, False)
        ' Each schedule row, or the single error row, goes on its own line after the separator
        ' smFeed.
        For ln = 0 To alndata.Count - 1
            TextBox8.Text &= alndata.Item(ln) & smFeed
        Next

        ' Refresh repaints the box at once after the text is rebuilt.
        TextBox8.Refresh()

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim sfile As String = "GL-Names.txt"
        Dim alnData As ArrayList
        Try
            alnData = ReadAFile(sfile, "Testing local web read")
            Dim ln As Integer
            TextBox10.Text = ""
            ' ReadAFile catches its own errors and returns the message as one row, so a failed
            ' read still shows here with a count of 1.
            If alnData.Count > 0 Then
                For ln = 0 To alnData.Count - 1
                    TextBox10.Text &= alnData.Item(ln) & smFeed
                Next
            End If
            TextBox10.Text &= alnData.Count & " rows." & smFeed


        Catch ex As Exception
            ' This handler only sees failures raised outside ReadAFile, such as while filling the
            ' text box.
            Dim sMsg As String = ex.ToString
            TextBox10.Text = "Button2 click Error:" & smFeed
            TextBox10.Text &= sMsg

        Finally


        End Try

    End Sub


    Private Function ReadAFile(sFileName As String, sUserDescription As String) As ArrayList
        Dim alnData As New ArrayList
        Dim sMsg As String
        Try
            ' The string handed to DownloadString is the file name with a tilde in front.
            Dim customerDB As String = "~" & sFileName '"~GL-Names.txt"
            Dim sr As New System.Net.WebClient
            ' The downloaded text is split on smFeed with text comparison and no limit on pieces,
            ' so a trailing separator yields an empty last row.
            Dim slndata() As String = Split(sr.DownloadString(customerDB), smFeed, -1, CompareMethod.Text)
            Dim ln As Integer
            For ln = 0 To UBound(slndata)
                alnData.Add(slndata(ln))
            Next


        Catch ex As Exception
            ' On failure the list keeps any rows added before the error and gets one extra row
            ' with the error description and exception text.
            sMsg = Err.Description & smFeed & ex.ToString & smFeed
            sMsg = "Reading the file error:" & smFeed & sMsg
            alnData.Add(sMsg)

        Finally

        End Try

        Return alnData
    End Function

End Class
