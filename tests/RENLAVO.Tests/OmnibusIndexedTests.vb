' Omnibus packages and indexed-rate screens: the monthly changes of an
' Omnibus record (ModFASBbondOmnibus, screens 40/59), and the shared routines of the VALREREL80/83/84
' screens (ModVALREREL84): renewal and rate rows, investor portions and the daily schedule.
Imports RENLAVO

Public Class OmnibusIndexedTests

    ' An Omnibus record (choice 40 layout) starting 01/2024: par 100,000 bought at 95,000, 5% coupon,
    ' maturing 12/31/2028, with the groups of samRecord(35) for three months.
    Private Shared Sub OmnibusRecord(sGroups As String)
        ModDocVALREREL.smUSCchoice = "40"
        ModDocVALREREL.modsubUSCsetSamRecord("40")
        For i As Integer = 1 To UBound(moddata.samRecord)
            moddata.samRecord(i) = "0.00"
        Next
        moddata.samRecord(3) = "01/01/2024"
        moddata.samRecord(6) = "D"
        moddata.samRecord(21) = "360"
        moddata.samRecord(22) = "12/31/2028"
        moddata.samRecord(31) = "100,000.00"
        moddata.samRecord(32) = "12/31/2028"
        moddata.samRecord(33) = "5.00000"
        moddata.samRecord(34) = "95,000.00"
        Dim dEIR As Double = ModFASBbondAmortize.pfunSolveRate(New Date(2024, 1, 1), New Date(2028, 12, 31), 100000, 95000, 5, 360)
        moddata.samRecord(16) = Format(dEIR, "#0.00000")
        moddata.samRecord(35) = sGroups
    End Sub

    ' Three months with a 10,000 paydown on day 15 of February: par falls to 90,000, the paid-down
    ' share of the discount is recognized with it, the book value stays below par and the auditor
    ' detail holds one group a month.
    <Fact>
    Public Sub OmnibusPaydownReducesParAndRecognizesItsShareOfTheDiscount()
        Dim d As String = moddata.smdot
        OmnibusRecord("0\\0\1\0" & d & "0\\0\15\10000" & d & "0\\0\1\0" & d)
        Dim alDays As ArrayList = ModFASBbondOmnibus.modfunFASBBondCreateALdays("01/01/2024", 3)
        Assert.Equal(3, alDays.Count)

        Dim sError As String = ModFASBbondOmnibus.modfunFASBBondPrincipalReductions("01/01/2024", 3, alDays, 3)

        Assert.Equal("", sError)
        Assert.Equal(90000.0, CDbl(moddata.samRecord(2)))
        Dim dBook As Double = CDbl(moddata.samRecord(29))
        Assert.InRange(dBook, 85000.0, 89999.99)
        ' Accumulated = prior recognition (0) + three months, at least the 500 share of the paydown.
        Assert.True(CDbl(moddata.samRecord(25)) > 500)
        Assert.Equal(Math.Round(90000 - dBook, 2), CDbl(moddata.samRecord(26)))
        Assert.Equal(3, Split(moddata.samRecord(57), moddata.smdot).Length)
        Assert.Equal("10,000.00\0.00", moddata.samRecord(23))
    End Sub

    ' A paydown larger than the par balance is refused with the row's error and the record is left
    ' as it was.
    <Fact>
    Public Sub OmnibusPaydownAboveParIsRefused()
        Dim d As String = moddata.smdot
        OmnibusRecord("0\\0\1\250000" & d)
        Dim alDays As ArrayList = ModFASBbondOmnibus.modfunFASBBondCreateALdays("01/01/2024", 1)

        Dim sError As String = ModFASBbondOmnibus.modfunFASBBondPrincipalReductions("01/01/2024", 1, alDays, 7)

        Assert.Contains("Row 7", sError)
        Assert.Equal("0.00", moddata.samRecord(2))
    End Sub

    ' A "!" renewal row after the record adds its face value and proceeds to the renewal totals and
    ' carries the record to the renewal's maturity.
    <Fact>
    Public Sub RenewalRowAddsToTheTotalsAndExtendsTheMaturity()
        ModDocVALREREL.modsubUSCsetSamRecord("84")
        moddata.samRecord(30) = "M1"
        moddata.samRecord(51) = "06/30/2024"
        ModFASBClients.dmRenewalsFaceValue = 0
        ModFASBClients.dmRenewalsgrossProceeds = 0
        ModFASBClients.alFASBLoanRateChangeNumbers = New ArrayList
        ModFASBClients.alFASBLoanRateChangeRates = New ArrayList
        ModGlobals.alVALREREL80MerchantMaturityDateKeys = New ArrayList
        ModGlobals.alVALREREL80MerchantMaturityDateData = New ArrayList
        Dim c As String = moddata.cmChar
        Dim alRows As New ArrayList
        alRows.Add("M1" & c & "10000" & c & "01/01/2024" & c & "06/30/2024" & c & "" & c & "9000")
        alRows.Add("!" & c & "5000" & c & "03/01/2024" & c & "09/30/2024" & c & "" & c & "4500")
        alRows.Add("M2" & c & "8000" & c & "01/01/2024" & c & "06/30/2024" & c & "" & c & "7000")

        Dim sError As String = ModVALREREL84.modfunVALREREL80TestForRateMerchantRenewalRows(0, alRows, "01/01/2024", "06/30/2024")

        Assert.Equal("", sError)
        Assert.Equal(5000.0, ModFASBClients.dmRenewalsFaceValue)
        Assert.Equal(4500.0, ModFASBClients.dmRenewalsgrossProceeds)
        Assert.Equal(moddata.modDateYYMM("09/30/2024"), moddata.modDateYYMM(moddata.samRecord(51)))
        Assert.Equal(0, ModGlobals.alVALREREL80MerchantMaturityDateKeys.IndexOf("M1"))
    End Sub

    ' A "#" row whose new rate is out of range is reported and no rate change is kept.
    <Fact>
    Public Sub RateRowWithAnInvalidRateIsReported()
        ModDocVALREREL.modsubUSCsetSamRecord("84")
        moddata.samRecord(30) = "M1"
        moddata.samRecord(51) = "06/30/2024"
        ModFASBClients.alFASBLoanRateChangeNumbers = New ArrayList
        ModFASBClients.alFASBLoanRateChangeRates = New ArrayList
        Dim c As String = moddata.cmChar
        Dim alRows As New ArrayList
        alRows.Add("M1" & c & "10000" & c & "01/01/2024" & c & "06/30/2024" & c & "" & c & "9000")
        alRows.Add("#" & c & "" & c & "" & c & "03/01/2024" & c & "150")

        Dim sError As String = ModVALREREL84.modfunVALREREL80TestForRateMerchantRenewalRows(0, alRows, "01/01/2024", "06/30/2024")

        Assert.Contains("Column E", sError)
        Assert.Equal(0, ModFASBClients.alFASBLoanRateChangeNumbers.Count)
    End Sub

    ' Investor portions in columns AF and AG: each investor gets an entry with its number and its
    ' share of the face value; portions above 100% in all are refused.
    <Fact>
    Public Sub InvestorPortionsAreSharedAndCappedAt100Percent()
        ModDocVALREREL.modsubUSCsetSamRecord("84")
        moddata.samRecord(27) = "1,000.00"
        moddata.samRecord(48) = ""
        Dim sa(35) As String
        For i As Integer = 0 To 35
            sa(i) = ""
        Next
        sa(0) = "M1"
        sa(31) = "60"
        sa(32) = "50"
        ModFASBClients.alVALREREL80InvestorSam = New ArrayList
        Dim sError As String = ModVALREREL84.pfunModVALREREL84GetInvestorPortions(True, Join(sa, moddata.cmChar), "M1", "01/01/2024", "06/30/2024", 9000, 100, 0, 10000, "")
        Assert.Contains("more than 100%", sError)
        Assert.Equal(0, ModFASBClients.alVALREREL80InvestorSam.Count)

        sa(32) = "40"
        sError = ModVALREREL84.pfunModVALREREL84GetInvestorPortions(True, Join(sa, moddata.cmChar), "M1", "01/01/2024", "06/30/2024", 9000, 100, 0, 10000, "")
        Assert.Equal("", sError)
        Assert.Equal(2, ModFASBClients.alVALREREL80InvestorSam.Count)
        Dim saFirst() As String = Split(CStr(ModFASBClients.alVALREREL80InvestorSam(0)), moddata.cmChar)
        Dim saSecond() As String = Split(CStr(ModFASBClients.alVALREREL80InvestorSam(1)), moddata.cmChar)
        Assert.Equal("1", saFirst(8))
        Assert.Equal(6000.0, CDbl(saFirst(6)))
        Assert.Equal("2", saSecond(8))
        Assert.Equal(4000.0, CDbl(saSecond(6)))
    End Sub

    ' The daily schedule of a 30-day purchase: one row a day, the face value collected and the
    ' discount recognized in full, leaving nothing to collect, recognize or carry on the last day.
    <Fact>
    Public Sub DailyScheduleCollectsTheFaceAndRecognizesTheDiscount()
        ModDocVALREREL.modsubUSCsetSamRecord("83")
        moddata.bmCancelPBar = False
        moddata.samRecord(2) = "3,000.00"
        moddata.samRecord(3) = "01/01/2024"
        moddata.samRecord(21) = "360"
        moddata.samRecord(22) = "01/31/2024"
        moddata.samRecord(27) = "2,900.00"
        moddata.samRecord(34) = "41.00000"
        Dim bCancel As Boolean = True

        Dim alRows As ArrayList = ModVALREREL84.pfunModVALREREL84CalculateDailyInterestSchedule(bCancel, "", "")

        Assert.False(bCancel)
        Assert.Equal(30, alRows.Count)
        Assert.Equal("30", moddata.samRecord(57))
        Dim dPaid As Double = 0, dInterest As Double = 0
        For Each sRow As String In alRows
            Dim sa() As String = Split(sRow, moddata.cmChar)
            dPaid += CDbl(sa(1))
            dInterest += CDbl(sa(3))
        Next
        Assert.Equal(3000.0, Math.Round(dPaid, 2))
        Assert.Equal(100.0, Math.Round(dInterest, 2))
        Dim saLast() As String = Split(CStr(alRows(alRows.Count - 1)), moddata.cmChar)
        Assert.Equal(0.0, CDbl(saLast(5)))
        Assert.Equal(0.0, CDbl(saLast(6)))
        Assert.Equal(0.0, CDbl(saLast(7)))
    End Sub

End Class
