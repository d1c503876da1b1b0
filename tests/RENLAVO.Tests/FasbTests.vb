' FASB import-table applications: ABQ bonds and PDQ loans, and the bond amortization
' the bond calculators share (ModFASBbondAmortize, ModFASBClients, ModFASBbondCommon,
' ModFASBUSCLoans). The sample files are those shipped in data/ for ABQ (company 10) and PDQ (11).
Imports RENLAVO

Public Class FasbTests

    ' data/ of the checkout, found from the test assembly's folder upward.
    Private Shared Function DataFolder() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing
            If File.Exists(Path.Combine(d.FullName, "data", "FASBabq10.txt")) Then Return Path.Combine(d.FullName, "data")
            d = d.Parent
        End While
        Throw New FileNotFoundException("data/FASBabq10.txt")
    End Function

    ' A scratch copy of the ABQ sample files, made the current folder as the program's start does.
    Private Shared Function AbqWorkFolder() As String
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-fasb-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        For Each sName As String In {"FASBabq10.txt", "GLTABLE.txt", "Unitpdq11.txt"}
            File.Copy(Path.Combine(DataFolder(), sName), Path.Combine(sWork, sName))
        Next
        Directory.SetCurrentDirectory(sWork)
        Return sWork
    End Function

    Private Shared Sub NewRecord()
        moddata.imMaxFields = 30
        ReDim moddata.samRecord(moddata.imMaxFields)
        For i As Integer = 0 To moddata.imMaxFields
            moddata.samRecord(i) = ""
        Next
        moddata.samRecord(0) = " "
    End Sub

    ' A bond in samRecord the way the bond calculators and the import table hold it.
    Private Shared Sub SetBond(sPurchase As String, sMaturity As String, sPar As String, sPricePercent As String, sCoupon As String, sFrequency As String)
        NewRecord()
        moddata.samRecord(3) = sPurchase
        moddata.samRecord(22) = sMaturity
        moddata.samRecord(2) = sPar
        moddata.samRecord(28) = sPricePercent
        moddata.samRecord(1) = sCoupon
        moddata.samRecord(20) = sFrequency
        moddata.samRecord(21) = "360"
    End Sub

    Private Shared Function Fields(sRow As Object) As String()
        Return Split(CStr(sRow), moddata.cmChar)
    End Function

    ' The calculated records, keyed by ID (field 30); element n is field n. Bond reversal records
    ' (field 6 holding "R") are left out.
    Private Shared Function RecordsById(Optional bBonds As Boolean = True) As Dictionary(Of String, String())
        Dim d As New Dictionary(Of String, String())
        For Each o As Object In moddata.almRecords
            Dim s() As String = Split(" " & moddata.cmChar & CStr(o), moddata.cmChar)
            If Not bBonds OrElse InStr(s(6), "R") = 0 Then d(s(30).TrimEnd("*"c)) = s
        Next
        Return d
    End Function

    Private Shared Sub RunBonds(sHistory As String, sCalcThru As String)
        NewRecord()
        moddata.smAPPU = "ABQ"
        ModFASB.sFASBImportTableName = "STANDARD"
        ModFASB.sFASBImportFileName = "FASBabq10.txt"
        ModFASB.sFASBGLTableName = "GLTABLE.txt"
        ModFASB.alFASBErrors = New ArrayList
        ModCustomer.samCompanies(0, 9) = "GLNames10.txt"
        ModFASBbondCommon.modsubFASBbondCommon(New System.Windows.Forms.Form, "", sHistory, sCalcThru, False)
    End Sub

    ' The bond reports' records from the import file, then a month later from that history:
    ' the history month goes on from the prior accumulated amortization to the same amounts a
    ' calculation from the purchase date gives.
    <Fact>
    Public Sub BondReportsAmortizeTheImportFileAndCarryOnFromHistory()
        Dim sWork As String = AbqWorkFolder()
        RunBonds("", "11/30/2024")
        Assert.Equal("BCOMMON", ModFASB.sFASBImportTableName)
        Dim dNovember = RecordsById()
        Assert.Equal(6, dNovember.Count)
        ' Discount bond: accreted, deferral = accumulated + unamortized, carrying = cost + accumulated.
        Dim b1 As String() = dNovember("B1001")
        Assert.Equal("I", b1(6))
        Assert.Equal(3500D, CDec(b1(25)) + CDec(b1(26)))
        Assert.Equal(96500D + CDec(b1(25)), CDec(b1(29)))
        Assert.True(CDec(b1(25)) > 0D)
        ' Premium bond: carrying falls from cost toward par.
        Dim b2 As String() = dNovember("B1002")
        Assert.Equal("E", b2(6))
        Assert.Equal(51625D - CDec(b2(25)), CDec(b2(29)))
        ' GL accounts come from the GL table: the discount accretion debits 1410 and credits income 4410.
        Assert.Equal("1410", b1(9))
        Assert.Equal("4410", b1(10))

        ' The history file name starts with its year and month, as the screen saves it.
        Dim sHistory As String = "202411Bonds10.txt"
        File.WriteAllLines(Path.Combine(sWork, sHistory), moddata.almRecords.Cast(Of String)().ToArray())

        RunBonds(sHistory, "12/31/2024")
        Dim dDecember = RecordsById()
        Dim b1Dec As String() = dDecember("B1001")
        Dim dThisMonth As Decimal = CDec(b1Dec(24))
        Assert.True(dThisMonth > 0D)
        Assert.Equal(CDec(b1(25)) + dThisMonth, CDec(b1Dec(25)))

        Dim alFromPurchase As ArrayList = ModFASBbondAmortize.modfunFASBBondAmortize("01/15/2023", "01/15/2033", "100,000.00", "96,500.00", "4.00000", "0", "360", "12/31/2024", "2", False, "0.00", "3,500.00")
        Dim sLast() As String = Fields(alFromPurchase(alFromPurchase.Count - 1))
        Assert.Equal(CDec(sLast(3)), CDec(b1Dec(25)))
        Assert.Equal(CDec(sLast(7)), CDec(b1Dec(29)))
    End Sub

    ' A second row with an ID already imported is refused, and the message names that ID.
    <Fact>
    Public Sub DuplicateBondIdIsReportedByItsOwnId()
        Dim sWork As String = AbqWorkFolder()
        File.AppendAllText(Path.Combine(sWork, "FASBabq10.txt"), "B1001" & vbTab & "100000.00" & vbTab & "01/15/2023" & vbTab & "01/15/2033" & vbTab & "0.04" & vbTab & "96500.00" & vbTab & "2" & vbCrLf)
        RunBonds("", "11/30/2024")
        Assert.Contains("Record:B1001 Duplicate Record ID Number.", ModFASB.alFASBErrors.Cast(Of String)())
    End Sub

    ' FASB 91 loan fees from the PDQ import file (ModPDQ, the Report Options screen's import):
    ' each loan's deferred fee is recognized over the loan, recognized plus deferred is the fee,
    ' and at payoff all of it is recognized.
    <Fact>
    Public Sub LoanFeesAmortizeFromTheImportFile()
        AbqWorkFolder()
        moddata.smAPPU = "PDQ"
        ModFASB.sFASBImportTableName = "STANDARD"
        ModFASB.sFASBImportFileName = "Unitpdq11.txt"
        ModFASB.alFASBErrors = New ArrayList From {"Error Exception listing"}
        ModPDQ.modsubPDQReadImportFile(New System.Windows.Forms.Form, "", "", "12/31/2024")
        Assert.Equal(1, ModFASB.alFASBErrors.Count)
        Dim d = RecordsById(False)
        Assert.Equal(4, d.Count)
        Dim l2 As String() = d("L2002")
        Assert.Equal(1200D, CDec(l2(25)) + CDec(l2(26)))
        Assert.True(CDec(l2(25)) > 0D AndAlso CDec(l2(26)) > 0D)

        ModFASB.alFASBErrors = New ArrayList From {"Error Exception listing"}
        ModPDQ.modsubPDQReadImportFile(New System.Windows.Forms.Form, "", "", "12/31/2099")
        Dim l2End As String() = RecordsById(False)("L2002")
        Assert.Equal(1200D, CDec(l2End(25)))
        Assert.Equal(0D, CDec(l2End(26)))
    End Sub

    ' A bond's schedule built month by month, each month started from the carrying amount
    ' and accumulated total the month before returned (FormViewABQbonds, FormKENforBonds), equals
    ' the schedule in one run and ends at par with the whole deferral amortized.
    <Fact>
    Public Sub BondScheduleMonthByMonthEndsAtParAtMaturity()
        Dim alWhole As ArrayList = ModFASBbondAmortize.modfunFASBBondAmortize("03/01/2022", "03/01/2030", "50,000.00", "51,625.00", "6.00000", "0", "360", "", "2", False, "0.00", "1,625.00")
        Dim sEnd() As String = Fields(alWhole(alWhole.Count - 1))
        Assert.Equal("03/01/2030", sEnd(0))
        Assert.Equal(50000D, CDec(sEnd(7)))
        Assert.Equal(1625D, CDec(sEnd(3)))
        Assert.Equal(0D, CDec(sEnd(4)))

        Dim sCarry As String = "51,625.00"
        Dim sAccumulated As String = "0.00"
        Dim sEIR As String = Fields(alWhole(0))(2)
        Dim dtMonth As New Date(2022, 3, 1)
        For i As Integer = 0 To alWhole.Count - 1
            Dim sStart As String = If(i = 0, "03/01/2022", ChangeDateToMDY(dtMonth))
            Dim al As ArrayList = ModFASBbondAmortize.modfunFASBBondAmortize(sStart, "03/01/2030", "50,000.00", sCarry, "6.00000", sEIR, "360", ChangeDateToMDY(dtMonth), "2", False, sAccumulated, "1,625.00")
            Dim s() As String = Fields(al(al.Count - 1))
            Assert.Equal(Fields(alWhole(i))(7), s(7))
            Assert.Equal(Fields(alWhole(i))(3), s(3))
            sCarry = s(7) : sAccumulated = s(3)
            dtMonth = dtMonth.AddMonths(1)
        Next
        Assert.Equal("0.00", Fields(alWhole(alWhole.Count - 1))(4))
    End Sub

    ' The client's import table. ABQ offers the bond tables, and a loan table name left from
    ' another company is replaced by the common bond table, which the bond import reads.
    <Fact>
    Public Sub ClientImportTablesOfTheApplication()
        moddata.smAPPU = "ABQ"
        Dim alTables As ArrayList = ModFASBClients.psubFASBcurrentTables()
        Dim sNames = alTables.Cast(Of String)().Select(Function(s) Split(s, moddata.cmChar)(0)).ToList()
        Assert.Equal({"BCOMMON", "BWELTETEC"}, sNames.ToArray())
        ModFASB.sFASBImportTableName = "STANDARD"
        ModFASBClients.psubFASBGetClientParameters()
        Assert.Equal("BCOMMON", ModFASB.sFASBImportTableName)
        Assert.Equal("BCOMMON", ModFASBClients.sFASBClientCode)
        moddata.smAPPU = "PDQ"
        Assert.Contains("STANDARD", ModFASBClients.psubFASBcurrentTables().Cast(Of String)().Select(Function(s) Split(s, moddata.cmChar)(0)))
    End Sub

    ' The effective rate solved for a bond's price gives that price back, and with it the
    ' discount accretes to par at maturity without a final-month plug.
    <Fact>
    Public Sub EffectiveRateSolvedFromPriceGivesThePriceBack()
        SetBond("01/15/2023", "01/15/2033", "100000", "96.5", "4", "2")
        Dim dEIR As Double = ModFASBbondAmortize.modfunFASBBondCalculateRate()
        Assert.True(dEIR > 4.0 AndAlso dEIR < 5.0)
        Dim dPrice As Double = ModFASBbondAmortize.pfunFASBBondGetPurchasePrice(dEIR)
        Assert.InRange(dPrice, 96499.5, 96500.5)
        Dim al As ArrayList = ModFASBbondAmortize.modfunFASBBondAmortize("01/15/2023", "01/15/2033", "100,000.00", "96,500.00", "4.00000", Format(dEIR, "0.00000"), "360", "", "2", False, "0.00", "3,500.00")
        Dim dLast As Decimal = CDec(Fields(al(al.Count - 1))(1))
        Dim dBefore As Decimal = CDec(Fields(al(al.Count - 2))(1))
        Assert.InRange(dLast, 0D, dBefore)
    End Sub

    ' A zero-rate bond earns no coupon; its whole discount accretes at the effective rate.
    <Fact>
    Public Sub ZeroRateBondAccretesItsDiscountToPar()
        Dim al As ArrayList = ModFASBbondAmortize.modfunFASBBondAmortize("07/01/2021", "07/01/2031", "25,000.00", "19,500.00", "0.00000", "0", "360", "", "1", False, "0.00", "5,500.00")
        For Each o As Object In al
            Assert.Equal(0D, CDec(Fields(o)(5)))
        Next
        Dim s() As String = Fields(al(al.Count - 1))
        Assert.Equal(25000D, CDec(s(7)))
        Assert.Equal(5500D, CDec(s(3)))
        ' Effective interest: the yearly accretion grows with the carrying amount.
        Assert.True(CDec(Fields(al(100))(1)) > CDec(Fields(al(10))(1)))
    End Sub

    ' A bond bought at par has nothing to amortize, and its interest on carrying is the coupon.
    <Fact>
    Public Sub ParBondHasNoAmortization()
        Dim al As ArrayList = ModFASBbondAmortize.modfunFASBBondAmortize("06/30/2020", "06/30/2027", "10,000.00", "10,000.00", "5.00000", "0", "360", "12/31/2024", "4", False, "0.00", "0.00")
        Dim s() As String = Fields(al(al.Count - 1))
        Assert.Equal(0D, CDec(s(3)))
        Assert.Equal(CDec(s(5)), CDec(s(6)))
        Assert.Equal(10000D, CDec(s(7)))
    End Sub

    ' A callable bond called early: the call month writes off the rest and no month follows.
    <Fact>
    Public Sub CalledBondWritesOffTheRestInTheCallMonth()
        SetBond("01/01/2024", "01/01/2034", "100,000.00", "104", "6", "2")
        moddata.samRecord(12) = "01/01/2034"
        moddata.samRecord(4) = "4,000.00"
        Dim al As ArrayList = ModFASBbondAmortizeStraightLine.modfunFASBStraightLineAmortization("", "07/15/2026")
        Dim s() As String = Fields(al(al.Count - 1))
        Assert.Equal("07/01/2026", s(0))
        Assert.Equal(0D, CDec(s(6)))
        Assert.Equal(4000D, CDec(s(7)))
        Assert.True(CDec(s(3)) > CDec(Fields(al(al.Count - 2))(3)))
    End Sub

    ' CHANGES rows ("#" in column A) after a bond row become paydowns keyed ID + smdot + YYYYMM,
    ' and a paydown above par is refused with its message.
    <Fact>
    Public Sub BondChangesRowsBecomePaydownsAndBadOnesAreRefused()
        SetBond("01/01/2024", "01/01/2034", "100,000.00", "100", "5", "2")
        moddata.samRecord(30) = "B77"
        ModFASBClients.alFASBLoanPaydownNumbers = New ArrayList
        ModFASBClients.alFASBLoanPaydownAmounts = New ArrayList
        Dim T As String = moddata.cmChar
        Dim al As New ArrayList From {"B77" & T & "x", "#" & T & "5000" & T & "03/15/2025", "#" & T & "200000" & T & "04/15/2025", "B78" & T & "y"}
        Dim sMsg As String = ModFASBClients.modfunFASBChangesIntoBondArray("P", 0, al)
        Assert.Equal(1, ModFASBClients.alFASBLoanPaydownNumbers.Count)
        Assert.Equal("B77" & moddata.smdot & "202503", ModFASBClients.alFASBLoanPaydownNumbers(0))
        Dim sEntry() As String = Split(CStr(ModFASBClients.alFASBLoanPaydownAmounts(0)), moddata.smdot)
        Assert.Equal("03/15/2025", sEntry(1))
        Assert.Equal(5000D, CDec(sEntry(2)))
        Assert.Contains("200000", sMsg)
    End Sub

    ' A rate change on a loan with a calculated payment re-solves the payment over the payments
    ' left and the effective rate on the carrying amount; a payment that can not repay fails.
    <Fact>
    Public Sub LoanRateChangeResolvesPaymentAndEffectiveRate()
        ModDocVALREREL.modsubUSCsetSamRecord("10")
        moddata.samRecord(20) = "12"
        moddata.samRecord(21) = "360"
        moddata.samRecord(30) = "L1"
        ModFASB.alFASBErrors = New ArrayList
        ModFASBUSCLoans.psubAdjustRateDueToRateChange(True, "", 100000, 99000, 120, 120, 1060.66, True, 0.08, 0.0823)
        Assert.False(ModFASBUSCLoans.bRateChangeErrorOccurred)
        Assert.InRange(RENLAVO.dNewAdjustedPandI, 1213.0, 1214.0)
        Assert.Equal(8.0, ModFASBUSCLoans.dNewAdjustedInterestRate, 5)
        Assert.True(ModFASBUSCLoans.dNewAdjustedEIR > 8.0)

        ModFASBUSCLoans.bChevronPaymentIsActive = True
        ModFASBUSCLoans.psubAdjustRateDueToRateChange(True, "", 100000, 99000, 120, 120, 500, True, 0.08, 0.0823)
        ModFASBUSCLoans.bChevronPaymentIsActive = False
        Assert.True(ModFASBUSCLoans.bRateChangeErrorOccurred)
        Assert.Equal(1, ModFASB.alFASBErrors.Count)
    End Sub

    ' A reprice that takes the rate to zero or below is refused, a cut as well as a rise.
    <Fact>
    Public Sub LoanRepriceToARateBelowZeroIsRefused()
        ModDocVALREREL.modsubUSCsetSamRecord("10")
        For Each i As Integer In {4, 5, 8, 16, 27, 29}
            moddata.samRecord(i) = "0"
        Next
        moddata.samRecord(30) = "L1"
        moddata.samRecord(3) = "01/15/2024"
        moddata.samRecord(1) = "6.5"
        moddata.samRecord(2) = "1956.53"
        moddata.samRecord(7) = "60"
        moddata.samRecord(14) = "1"
        moddata.samRecord(19) = "100000.00"
        moddata.samRecord(20) = "12"
        moddata.samRecord(21) = "360"
        ' Reprice at payment 12 by -8 points: 6.5 - 8 is below zero.
        moddata.samRecord(31) = "12"
        moddata.samRecord(32) = "-8"
        ModFASB.alFASBErrors = New ArrayList
        Assert.False(ModFASB.MyTestLoanSamRecord("Row 2 "))
        Assert.Contains("Row 2 Reprice will set Rate <= zero: -8", ModFASB.alFASBErrors.Cast(Of String)())
    End Sub

    ' A scratch copy of data/ started as company iCompany, with the test Print Work presets of
    ' the FASB screens (subtotals of field 9 within field 6 for bonds, field 6 for loans).
    Private Shared Function StartFasbCompany(ByVal iCompany As Integer) As String
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-fasbreports-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        For Each sFile As String In Directory.GetFiles(DataFolder())
            File.Copy(sFile, Path.Combine(sWork, Path.GetFileName(sFile)))
        Next
        Dim sTestData As String = Path.Combine(Directory.GetParent(DataFolder()).FullName, "tests", "RENLAVO.Tests", "data")
        For Each sName As String In {"Print.abq", "Print.pdq"}
            File.Copy(Path.Combine(sTestData, sName), Path.Combine(sWork, sName), True)
        Next
        moddata.smPPQdemoMessageHasBeenDisplayed = True
        Assert.True(Global.RENLAVO.My.MyApplication.pfunStartUp(sWork))
        ModListView.alProgressBar = New ArrayList
        ModCustomer.imCompanyNumber = iCompany
        ModCustomer.psubmodCustomerInitialize()
        ' The company's field names, as the System Menu's psubDisplayCompany sets them; no
        ' calculator screen is open there (the VALREREL menu clears its choice on closing).
        ModDocVALREREL.smUSCchoice = ""
        If moddata.smAPPU = "ABQ" Then ModABQ.psubABQ() Else ModCustomer.psubModCustomerPPQ()
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = False
        bmUseReportView = True
        Return sWork
    End Function

    ' Runs the report tasks sTasks of a FASB Report Options screen for the month of sFrom to
    ' sThru (typed in its boxes, unless none are given) as a monthly posting (from the import
    ' file); every report view that opens is read (its notes, then its rows, cells joined by
    ' "|") and closed.
    Private Shared Function RunFasbReport(ByVal tboxFrom As System.Windows.Forms.TextBox, ByVal tboxThru As System.Windows.Forms.TextBox, ByVal sTasks As String, ByVal sFrom As String, ByVal sThru As String, ByVal doReports As Action) As String
        Dim alRows As New List(Of String)
        ModCustomer.samReports(0, 1) = "Monthly Posting"
        ModCustomer.samReports(0, 2) = sTasks
        If tboxFrom IsNot Nothing Then tboxFrom.Text = sFrom : tboxThru.Text = sThru
        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each o As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
                                   Dim v As FormReportView = TryCast(o, FormReportView)
                                   If v IsNot Nothing AndAlso v.Visible Then
                                       alRows.Add(v.RTB1.Text)
                                       For Each item As System.Windows.Forms.ListViewItem In v.ListView1.Items
                                           Dim s As String = ""
                                           For Each c As System.Windows.Forms.ListViewItem.ListViewSubItem In item.SubItems
                                               s &= c.Text & "|"
                                           Next
                                           alRows.Add(s)
                                       Next
                                       v.Close()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        ModCustomer.bEOM = True
        Try
            doReports()
        Finally
            ModCustomer.bEOM = False
            t.Stop()
            t.Dispose()
        End Try
        Return String.Join(vbLf, alRows)
    End Function

    ' The bond Report Options screen of company 10 (ABQ) run on the tasks sTasks for November 2024
    ' (or sFrom to sThru) as a monthly posting of the import file; returns the report views' rows.
    ' With bNext the user's way: the month after the one the screen opens on, chosen by its Next
    ' button, run through its Records & Totals screen label.
    Private Shared Function RunBondReportOptions(ByVal sTasks As String, Optional ByVal sFrom As String = "11/01/2024", Optional ByVal sThru As String = "11/30/2024", Optional ByVal bNext As Boolean = False) As String
        ModFASB.sFASBImportFileName = "FASBabq10.txt"
        ModFASB.sFASBGLTableName = "GLTABLE.txt"
        ModFASB.sFASBImportTableName = "BCOMMON"
        bmUpload = True
        ' The report chosen on the System Menu, which the screen reads as it opens.
        ModCustomer.samReports(0, 1) = "Monthly Posting"
        ModCustomer.samReports(0, 2) = sTasks
        Dim f As New FormReportFASBbond
        Try
            If Not bNext Then
                f.Show()
                System.Windows.Forms.Application.DoEvents()
                Return RunFasbReport(f.tboxCalcFrom, f.tboxCalcThru, sTasks, sFrom, sThru, AddressOf f.psubDoReports)
            End If
            ' Opened modally, as the System Menu opens it; once shown, Next, then the label.
            Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   t.Dispose()
                                   f.btnCalcFromNext.PerformClick()
                                   LoanPortfolioScreensTests.CallPrivate(f, "LabelCRTRecords_MouseUp", f.LabelCRTRecords, New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 0, 0, 0))
                               End Sub
            t.Start()
            Return RunFasbReport(Nothing, Nothing, sTasks, Nothing, Nothing, Sub() f.ShowDialog())
        Finally
            f.Close()
        End Try
    End Function

    ' On the bond Report Options screen: the monthly posting of the import file prints the
    ' trial balance, a row a bond with a general ledger subtotal and the report total, writes
    ' the month's history file (EOM<year>File<company>\<yyyymm><master file>) with every bond, and
    ' the upload file: the month's discount accretion debits 1410 and credits income 4410, the
    ' premium amortization debits expense 5410 and credits 1420.
    <Fact>
    Public Sub BondReportOptionsPrintTheTrialBalanceAndWriteTheUploadFile()
        Dim sWork As String = StartFasbCompany(10)
        Dim sAll As String = RunBondReportOptions("RE00 CW00 SW01 PW01 UN00")
        Assert.Contains("B1001|", sAll)
        Assert.Contains("B1002|", sAll)
        Assert.Contains("Report Total|", sAll)
        Assert.Contains("ST1:", sAll)
        ' B1005, bought at par (code Z), is no ER/IR reversal record.
        Assert.DoesNotContain("ER/IR reversal", sAll)
        Dim sHistory As String = Path.Combine(sWork, "EOM2024File10", "202411" & ModCustomer.sqFileMaster)
        Assert.True(File.Exists(sHistory), sHistory)
        Dim alHistory As String() = File.ReadAllLines(sHistory)
        For Each sBond As String In {"B1001", "B1002"}
            Assert.Contains(alHistory, Function(s) s.Contains(sBond))
        Next
        Dim sUpload As String = File.ReadAllText(Path.Combine(sWork, "Upload10.txt"))
        Assert.Contains("A00001", sUpload)
        For Each sGL As String In {"1410", "4410", "5410", "1420"}
            Assert.Contains(sGL, sUpload)
        Next
    End Sub

    ' The bond reports month after month, the user's way: the Report Options screen, reopened on October 2024
    ' (the month an earlier posting saved in FutureOptions10.txt), steps on to November by Next and
    ' posts it; reopened on November, it steps on to December and posts it from November's history
    ' (the month before the screen's month): the premium bond B1002 amortizes one month, 15.72, to
    ' 495.99 accumulated, as its schedule does.
    <Fact>
    Public Sub BondMonthlyPostingGoesOnFromThePriorMonthsHistory()
        Dim sWork As String = StartFasbCompany(10)
        File.WriteAllLines(Path.Combine(sWork, "FutureOptions10.txt"), {"10/01/2024", "10/31/2024"})
        Dim alMessages As New List(Of String)
        Dim t As System.Windows.Forms.Timer = AnswerMessageBoxes(alMessages)
        Dim sAll As String
        Try
            RunBondReportOptions("RE00 CW00 SW01 PW01", bNext:=True)
            Assert.True(File.Exists(Path.Combine(sWork, "EOM2024File10", "202411" & ModCustomer.sqFileMaster)), String.Join(" // ", alMessages))
            sAll = RunBondReportOptions("RE00 CW00 SW01 PW01", bNext:=True)
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Assert.Contains("B1002|", sAll)
        Dim b2 As String() = File.ReadAllLines(Path.Combine(sWork, "EOM2024File10", "202412" & ModCustomer.sqFileMaster)).Select(Function(s) Split(" " & vbTab & s, vbTab)).First(Function(a) a(30) = "B1002")
        Assert.Equal({"15.72", "495.99"}, {b2(24), b2(25)})
    End Sub

    ' The bond Report Options screen opened as Future Projections (report 97) on November 2024
    ' finds that month's history file (data/EOM2024File10); its "View record listing for this
    ' History file  F4" lists the history's
    ' bonds, and double-clicking a bond shows its schedule in the report view.
    <Fact>
    Public Sub BondHistoryListingOpensABondsSchedule()
        Dim sWork As String = StartFasbCompany(10)
        ' Report 97, as the System Menu's psubF6 sets it for Future Projections.
        Dim iReport As Integer = ModCustomer.imReportNumber
        ModCustomer.imReportNumber = 97
        ModCustomer.samReports(0, 1) = "Future Projections Report"
        ModCustomer.samReports(0, 2) = "READ CW00 FP00 SW01 PW97 FE00"
        File.WriteAllLines(Path.Combine(sWork, "FutureOptions10.txt"), {"11/01/2024", "11/30/2024"})
        Directory.CreateDirectory(Path.Combine(sWork, "EOM2024File10"))
        File.Copy(Path.Combine(DataFolder(), "EOM2024File10", "202411Bonds10.txt"), Path.Combine(sWork, "EOM2024File10", "202411Bonds10.txt"))
        Dim alBonds As New List(Of String)
        Dim alSchedule As New List(Of String)
        Dim bClicked As Boolean = False
        Dim f As New FormReportFASBbond
        ' The schedule's report view opens inside the bond view's double-click: a timer of its own
        ' reads and closes it.
        Dim tSchedule As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler tSchedule.Tick, Sub()
                                       For Each r As FormReportView In System.Windows.Forms.Application.OpenForms.OfType(Of FormReportView)().ToList()
                                           If Not r.Visible Then Continue For
                                           For Each item As System.Windows.Forms.ListViewItem In r.ListView1.Items
                                               alSchedule.Add(String.Join("|", item.SubItems.Cast(Of System.Windows.Forms.ListViewItem.ListViewSubItem)().Select(Function(c) c.Text)))
                                           Next
                                           r.Close()
                                       Next
                                   End Sub
        Dim t As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each v As FormViewABQbonds In System.Windows.Forms.Application.OpenForms.OfType(Of FormViewABQbonds)().ToList()
                                   If Not v.Visible OrElse bClicked Then Continue For
                                   bClicked = True
                                   For Each item As System.Windows.Forms.ListViewItem In v.ListView1.Items
                                       alBonds.Add(item.Text)
                                   Next
                                   v.ListView1.Items(alBonds.IndexOf("B1002")).Selected = True
                                   tSchedule.Start()
                                   GetType(FormViewABQbonds).GetMethod("ListView1_DoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(v, {v.ListView1, EventArgs.Empty})
                                   v.Close()
                               Next
                           End Sub
        Try
            f.Show()
            System.Windows.Forms.Application.DoEvents()
            Assert.Equal("11/01/2024", f.tboxCalcFrom.Text)
            Assert.True(f.LabelFutureGo.Visible)
            t.Start()
            ' F4, the label's key on report 97.
            GetType(FormReportFASBbond).GetMethod("MasterPPQ_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.F4)})
        Finally
            t.Stop()
            t.Dispose()
            tSchedule.Stop()
            tSchedule.Dispose()
            f.Close()
            ModCustomer.imReportNumber = iReport
        End Try
        Assert.Equal({"B0999", "B1001", "B1002", "B1003", "B1005"}, alBonds.OrderBy(Function(s) s).ToArray())
        ' The schedule goes on from the history month to par: the whole premium amortized.
        Assert.Contains("ID|B1002| | | | | | |", alSchedule)
        Assert.Contains("2024, Nov|History|480.27|480.27|1,144.73|250.00|234.36|51,144.73|", alSchedule)
        Assert.StartsWith("2030, Feb|Future|20.86|1,625.00|0.00|", alSchedule.Last())
        Assert.EndsWith("|50,000.00|", alSchedule.Last())
    End Sub

    ' The FASB bond listing (System Menu "Lee ---> FASB Bond listing", psubGoto("26")) lists
    ' the bond on its screen a month a row, from the purchase month to maturity, the discount
    ' accreted to par.
    <Fact>
    Public Sub FasbBondListingAmortizesTheBondToMaturity()
        StartFasbCompany(10)
        Dim f As System.Windows.Forms.Form = ModRENLAVO.modTHRIFTYGetForm("FASBKEN1")
        Dim k As FormKENforBonds = Assert.IsType(Of FormKENforBonds)(f)
        Dim alRows As New List(Of String)
        Try
            f.Show()
            System.Windows.Forms.Application.DoEvents()
            GetType(FormKENforBonds).GetMethod("LabelF3_MouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(k, {k.LabelF3, New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 0, 0, 0)})
            For Each item As System.Windows.Forms.ListViewItem In k.ListView1.Items
                alRows.Add(String.Join("|", item.SubItems.Cast(Of System.Windows.Forms.ListViewItem.ListViewSubItem)().Select(Function(c) c.Text)))
            Next
        Finally
            f.Close()
        End Try
        ' The screen's sample bond: 10,000.00 par bought at 9,732.00 on 01/01/2007, maturing
        ' 06/30/2008; columns: month, discount, this period, accumulated, balance, ..., carrying value.
        Assert.Equal(18, alRows.Count)
        Assert.StartsWith("01/31/2007|268.00|13.53|13.53|254.47|", alRows(0))
        Dim sLast() As String = Split(alRows.Last(), "|")
        Assert.Equal({"06/30/2008", "268.00", "0.00", "10,000.00"}, {sLast(0), sLast(3), sLast(4), sLast(7)})
    End Sub

    ' A month after the system date is not posted: its history file is not written.
    <Fact>
    Public Sub BondHistoryIsNotSavedForAMonthAfterTheSystemDate()
        Dim sWork As String = StartFasbCompany(10)
        Dim sWasDate As String = moddata.smDate
        moddata.smDate = "10/15/2024"
        Dim sAll As String
        Try
            sAll = RunBondReportOptions("RE00 CW00 SW01 PW01")
        Finally
            moddata.smDate = sWasDate
        End Try
        Assert.Contains("B1001|", sAll)
        Assert.False(Directory.Exists(Path.Combine(sWork, "EOM2024File10")) AndAlso File.Exists(Path.Combine(sWork, "EOM2024File10", "202411" & ModCustomer.sqFileMaster)))
    End Sub

    ' The bond and loan Report Options screens reopen on the months saved in FutureOptions<n>.txt,
    ' the months they calculate, and show them, not the system month; Next steps on to the month
    ' after, up to the system month.
    <Theory>
    <InlineData(10)>
    <InlineData(11)>
    Public Sub ReportOptionsShowTheSavedMonthsTheyCalculate(ByVal iCompany As Integer)
        Dim sWork As String = StartFasbCompany(iCompany)
        File.WriteAllLines(Path.Combine(sWork, "FutureOptions" & iCompany & ".txt"), {"11/01/2024", "11/30/2024"})
        Dim f As System.Windows.Forms.Form = If(iCompany = 10, CType(New FormReportFASBbond, System.Windows.Forms.Form), New FormReportFASB)
        Dim sWasDate As String = moddata.smDate
        Try
            f.Show()
            System.Windows.Forms.Application.DoEvents()
            Assert.Equal({"Nov 2024", "Nov 2024", "11/01/2024"}, {"lblCalcDate1", "lblCalcDate2", "tboxCalcFrom"}.Select(Function(n) f.Controls.Find(n, True)(0).Text))
            ' December 2024 the system month: Next reaches it, and no further.
            moddata.smDate = "12/15/2024"
            Dim btnNext As System.Windows.Forms.Button = CType(f.Controls.Find("btnCalcFromNext", True)(0), System.Windows.Forms.Button)
            btnNext.PerformClick()
            Assert.Equal({"Dec 2024", "Dec 2024", "12/01/2024"}, {"lblCalcDate1", "lblCalcDate2", "tboxCalcFrom"}.Select(Function(n) f.Controls.Find(n, True)(0).Text))
            Assert.False(btnNext.Visible)
        Finally
            moddata.smDate = sWasDate
            f.Close()
        End Try
    End Sub

    ' On the loan Report Options screen: the monthly posting of the PDQ import file prints
    ' the loan trial balance, a row a loan and the report total, and writes the upload file: an
    ' expense fee debits its expense and credits its prepaid, an income fee (as deferred revenue)
    ' debits its unearned fees and credits its income.
    <Fact>
    Public Sub LoanReportOptionsPrintTheTrialBalanceOfTheImportFile()
        Dim sWork As String = StartFasbCompany(11)
        ModFASB.sFASBImportFileName = "Unitpdq11.txt"
        ModFASB.sFASBImportTableName = "STANDARD"
        bmUpload = True
        Dim f As New FormReportFASB
        Dim sAll As String
        Dim t As System.Windows.Forms.Timer = AnswerMessageBoxes(New List(Of String))
        Try
            f.Show()
            System.Windows.Forms.Application.DoEvents()
            sAll = RunFasbReport(f.tboxCalcFrom, f.tboxCalcThru, "RE00 CW00 SW01 PW01 UN00", "12/01/2024", "12/31/2024", AddressOf f.psubDoReports)
        Finally
            t.Stop()
            t.Dispose()
            f.Close()
        End Try
        For Each sLoan As String In {"L2001|", "L2002|", "L2003|", "L2004|"}
            Assert.Contains(sLoan, sAll)
        Next
        Assert.Contains("Report: ", sAll)
        ' Upload lines: A, the posting number, the account in 15 columns, D or C.
        Dim asPostings = File.ReadAllLines(Path.Combine(sWork, "Upload11.txt")).Select(Function(s) Trim(Mid(s, 7, 15)) & " " & Mid(s, 22, 1)).ToList()
        For Each sPosting As String In {"MyExpense D", "MyPrepaid C", "MyUnearned D", "MyIncome C"}
            Assert.Contains(sPosting, asPostings)
        Next
        Assert.DoesNotContain("MyIncome D", asPostings)
    End Sub

    ' The loan monthly posting's upload task cancelled at its question whether to consolidate the postings: no
    ' consolidated journal voucher is shown (a voucher shows in a print preview, read and closed).
    <Fact>
    Public Sub LoanUploadCancelledAtTheConsolidationQuestionShowsNoVoucher()
        StartFasbCompany(11)
        ModFASB.sFASBImportFileName = "Unitpdq11.txt"
        ModFASB.sFASBImportTableName = "STANDARD"
        bmUpload = True
        Dim f As New FormReportFASB
        Dim sAll As String
        Dim alPreviews As New List(Of String)
        Dim t As System.Windows.Forms.Timer = AnswerMessageBoxes(New List(Of String), "by consolidating")
        AddHandler t.Tick, Sub()
                               For Each p As System.Windows.Forms.PrintPreviewDialog In System.Windows.Forms.Application.OpenForms.OfType(Of System.Windows.Forms.PrintPreviewDialog)().ToList()
                                   alPreviews.Add(p.Text)
                                   p.Close()
                               Next
                           End Sub
        Try
            f.Show()
            System.Windows.Forms.Application.DoEvents()
            sAll = RunFasbReport(f.tboxCalcFrom, f.tboxCalcThru, "RE00 CW00 SW01 PW01 UN00", "12/01/2024", "12/31/2024", AddressOf f.psubDoReports)
        Finally
            t.Stop()
            t.Dispose()
            f.Close()
        End Try
        Assert.Contains("L2001|", sAll)
        Assert.DoesNotContain(alPreviews, Function(s) s.Contains("Consolidated"))
    End Sub

    ' Answers every message box of the program with its default button while it runs (with
    ' Cancel a box whose text holds sCancelOn, when given); the boxes' texts are kept.
    Private Shared Function AnswerMessageBoxes(ByVal alTexts As List(Of String), Optional ByVal sCancelOn As String = Nothing) As System.Windows.Forms.Timer
        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each o As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().ToList()
                                   Dim m As FormMessageBox = TryCast(o, FormMessageBox)
                                   If m IsNot Nothing AndAlso m.Visible Then
                                       alTexts.Add(m.RTB1.Text)
                                       moddata.smMsgBox(1) = Left(Trim(moddata.smMsgBox(3)) & "Y", 1)
                                       If sCancelOn IsNot Nothing AndAlso m.RTB1.Text.Contains(sCancelOn) Then moddata.smMsgBox(1) = "C"
                                       GetType(FormMessageBox).GetMethod("psubclose", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(m, Nothing)
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ' The company and choice the Amortization Schedules menu sets before it opens the loan fee
    ' screen (menu code 10); returns the working folder.
    Private Shared Function StartLoanFeeScreen() As String
        Dim sWork As String = StartFasbCompany(1)
        ModDocVALREREL.smUSCchoice = "10"
        moddata.bmVALREREL501Retro = False
        moddata.bmVALREREL502Retro = False
        ModDocVALREREL.modsetVALRERELWorkingFileNames("10")
        ModDocVALREREL.modsubUSCsetSamRecord("10")
        Return sWork
    End Function

    ' FASB 91 loan fees on the calculator's loan fee screen (menu code 10 → FormVALREREL10): opened as the menu
    ' opens it, its File menu's "Import a file" reads the chosen loan file, lists every loan and
    ' the file total, the copy item follows the list, its Methods F9 label opens the allocation
    ' methods setup, and a loan's row opens its schedule (the
    ' rows end at column H: no column I, so monthly payments, as the import reads them).
    <Fact>
    Public Sub LoanFeeScreenImportsAFileFromItsFileMenu()
        Dim sWork As String = StartLoanFeeScreen()
        Dim f As System.Windows.Forms.Form = ModRENLAVO.modTHRIFTYGetForm("VALREREL")
        Assert.IsType(Of FormVALREREL10)(f)
        Dim alTexts As New List(Of String)
        Dim t As System.Windows.Forms.Timer = AnswerMessageBoxes(alTexts)
        Try
            f.Show()
            System.Windows.Forms.Application.DoEvents()
            Dim f10 As FormVALREREL10 = CType(f, FormVALREREL10)
            Dim ms As System.Windows.Forms.MenuStrip = f.Controls.OfType(Of System.Windows.Forms.MenuStrip)().First()
            Dim mFile As System.Windows.Forms.ToolStripMenuItem = CType(ms.Items("File"), System.Windows.Forms.ToolStripMenuItem)
            Dim mCopy As System.Windows.Forms.ToolStripItem = mFile.DropDownItems("menuFileCopy")
            Assert.False(mCopy.Enabled)
            Assert.Contains("Calendar Date", f10.RTB1.Text)

            ' The file the user picks in the browse box: the PDQ loans under a row of column names.
            Dim sFile As String = Path.Combine(sWork, "Loans10.txt")
            File.WriteAllLines(sFile, {"ID" & vbTab & "Payment Date" & vbTab & "Term" & vbTab & "Fee Income" & vbTab & "Fee Expense" & vbTab & "Principal" & vbTab & "Rate" & vbTab & "Payment"}.Concat(File.ReadAllLines(Path.Combine(sWork, "Unitpdq11.txt"))))
            f10.DP1.Value = New Date(2024, 12, 31)
            GetType(MasterForm).GetField("bqAskFileImportOpenQuestion", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, False)
            f10.OpenFileDialog1.FileName = sFile
            mFile.DropDownItems("MenuFileOpen").PerformClick()

            Dim sRows As New List(Of String)
            For Each item As System.Windows.Forms.ListViewItem In f10.ListView1.Items
                sRows.Add(item.Text)
            Next
            For Each sLoan As String In {"L2001", "L2002", "L2003", "L2004"}
                Assert.Contains(sLoan, sRows)
            Next
            Assert.Contains("Rows imported count: 5", f10.RTB2.Text)
            Assert.True(mCopy.Enabled)
            ' The loan with a 1,200.00 fee: recognized to date plus still deferred is the fee.
            Dim l2 As String() = RecordsById(False)("L2002")
            Assert.Equal(1200D, CDec(l2(25)) + CDec(l2(26)))
            Dim bMethods As Boolean = False
            Dim tMethods As New System.Windows.Forms.Timer With {.Interval = 200, .Enabled = True}
            AddHandler tMethods.Tick, Sub()
                                          For Each m As SetupEditPMethods In System.Windows.Forms.Application.OpenForms.OfType(Of SetupEditPMethods)().ToList()
                                              bMethods = True
                                              m.Close()
                                          Next
                                      End Sub
            GetType(System.Windows.Forms.Label).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f10.LabelF9, {New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 0, 0, 0)})
            tMethods.Dispose()
            Assert.True(bMethods)

            ' Double-clicking the loan opens its schedule on the one-loan calculator: a row a
            ' payment of its 60; the screen's own choice is back after.
            Dim iScheduleRows As Integer = -1
            Dim tSchedule As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler tSchedule.Tick, Sub()
                                           For Each o As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().ToList()
                                               Dim c As FormVALREREL01 = TryCast(o, FormVALREREL01)
                                               If c IsNot Nothing AndAlso c.Visible Then
                                                   iScheduleRows = c.ListView1.Items.Count
                                                   c.Close()
                                               End If
                                           Next
                                       End Sub
            tSchedule.Start()
            Try
                f10.ListView1.Items(sRows.IndexOf("L2002")).Selected = True
                GetType(FormVALREREL10).GetMethod("ListView1_DoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f10, {f10.ListView1, EventArgs.Empty})
            Finally
                tSchedule.Stop()
                tSchedule.Dispose()
            End Try
            Assert.True(iScheduleRows >= 60, "schedule rows: " & iScheduleRows & " " & String.Join(" // ", alTexts))
            Assert.Equal("10", ModDocVALREREL.smUSCchoice)
        Finally
            t.Stop()
            t.Dispose()
            f.Close()
        End Try
    End Sub

    ' A loan whose column H is "P&I" takes the payment worked out from its balance, rate and
    ' term; with a maturity date in column C the term is the months to it (60), so the loan fee
    ' screen's "Import a file" takes the loan at 2,899.92 a month.
    <Fact>
    Public Sub LoanPaymentIsWorkedOutFromTheMaturityDateTerm()
        Dim sWork As String = StartLoanFeeScreen()
        Dim f10 As FormVALREREL10 = CType(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), FormVALREREL10)
        Dim t As System.Windows.Forms.Timer = AnswerMessageBoxes(New List(Of String))
        Try
            f10.Show()
            System.Windows.Forms.Application.DoEvents()
            Dim sFile As String = Path.Combine(sWork, "Loans10.txt")
            File.WriteAllLines(sFile, {"ID" & vbTab & "Payment Date" & vbTab & "Term", "L3001" & vbTab & "01/01/2024" & vbTab & "01/01/2029" & vbTab & "600.00" & vbTab & "0.00" & vbTab & "150000.00" & vbTab & "6.00000" & vbTab & "P&I" & vbTab & "12" & vbTab & ""})
            f10.DP1.Value = New Date(2024, 12, 31)
            GetType(MasterForm).GetField("bqAskFileImportOpenQuestion", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f10, False)
            f10.OpenFileDialog1.FileName = sFile
            CType(f10.Controls.OfType(Of System.Windows.Forms.MenuStrip)().First().Items("File"), System.Windows.Forms.ToolStripMenuItem).DropDownItems("MenuFileOpen").PerformClick()
            Dim d = RecordsById(False)
            Assert.True(d.ContainsKey("L3001"), f10.RTB2.Text)
            Assert.Equal(2899.92D, CDec(d("L3001")(2)))
        Finally
            t.Stop()
            t.Dispose()
            f10.Close()
        End Try
    End Sub

End Class
