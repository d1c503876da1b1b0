' Loan portfolio calculators: the retrospective FASB 91 stream of screens 501/502
' (ModFASBUSCLoans501), its CHANGES lookups and effective-rate solver, the merchant cash advance fee
' selector (ModVALREREL584) and the posting file of the calculators' journal voucher
' (ModJVCustomUpload). The portfolio is tests/RENLAVO.Tests/data/Loans501.txt: three loans and one
' whose rate is not a number.
Imports RENLAVO

Public Class LoanPortfolioTests

    Private Shared Function TestDataFile(sName As String) As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing
            Dim sPath As String = Path.Combine(d.FullName, "tests", "RENLAVO.Tests", "data", sName)
            If File.Exists(sPath) Then Return sPath
            d = d.Parent
        End While
        Throw New FileNotFoundException(sName)
    End Function

    ' The rows of a tab-separated portfolio, as the import hands them to the stream.
    Private Shared Function PortfolioRows(sName As String) As ArrayList
        Dim al As New ArrayList
        For Each sLine As String In File.ReadAllLines(TestDataFile(sName))
            al.Add(sLine.Replace(vbTab, moddata.cmChar))
        Next
        Return al
    End Function

    Private Shared Sub NewChangesLists()
        ModFASBClients.alFASBLoanPaydownNumbers = New ArrayList
        ModFASBClients.alFASBLoanPaydownAmounts = New ArrayList
        ModFASBClients.alFASBLoanBalanceNumbers = New ArrayList
        ModFASBClients.alFASBLoanBalanceAmounts = New ArrayList
        ModFASBClients.alFASBLoanRateChangeNumbers = New ArrayList
        ModFASBClients.alFASBLoanRateChangeRates = New ArrayList
    End Sub

    ' The calculated records, keyed by ID (field 30); a record holds fields 1 on, so element n is
    ' field n once a blank field 0 is put before it.
    Private Shared Function RecordsById() As Dictionary(Of String, String())
        Dim d As New Dictionary(Of String, String())
        For Each sRecord As String In moddata.almRecords
            Dim sa() As String = Split(" " & moddata.cmChar & sRecord, moddata.cmChar)
            d(Trim(sa(30))) = sa
        Next
        Return d
    End Function

#Region "Retrospective loan-fee portfolio (501)"

    ' The portfolio file through the 501 stream as of December 2024: each good loan is a record
    ' whose recognized (25) and deferred (26) fee add up to its net fee, some of it recognized;
    ' the loan whose rate is not a number is refused with its row's error and the others go on.
    <Fact>
    Public Sub Retro501PortfolioIsAmortizedAsOfTheMonth()
        ' The menu opens 501 as screen 10 with the retrospective flag set (FormVALRERELMenu).
        ModDocVALREREL.smUSCchoice = "10"
        ModDocVALREREL.modsubUSCsetSamRecord("10")
        moddata.bmVALREREL501Retro = True
        ModFASBClients.bAllowFASBLoanPaydown = True
        moddata.alExcelFileNamesAndSheets = New ArrayList
        ModFASBUSCLoans501.iRetroViewWhichSchedule = 0
        ModFASBUSCLoans501.iRetroViewScheduleShowMaxPaydownsRow = 9999
        NewChangesLists()
        Try
            ModFASBUSCLoans501.modfunFASBLoanPaymentStream501("12/31/2024", True, PortfolioRows("Loans501.txt"), 1)
        Finally
            moddata.bmVALREREL501Retro = False
        End Try

        Dim d = RecordsById()
        Assert.Equal(3, d.Count)
        Assert.False(d.ContainsKey("R501-4"))
        Assert.Contains(ModFASB.alFASBErrors.Cast(Of Object).Select(Function(o) CStr(o)), Function(s) s.Contains("Invalid Rate"))

        Dim dFees As New Dictionary(Of String, Decimal) From {{"R501-1", 600D}, {"R501-2", 450D}, {"R501-3", 200D}}
        For Each kv In dFees
            Dim sa() As String = d(kv.Key)
            Dim dRecognized As Decimal = CDec(sa(25))
            Dim dDeferred As Decimal = CDec(sa(26))
            Assert.Equal(kv.Value, Math.Abs(dRecognized) + Math.Abs(dDeferred))
            Assert.True(dRecognized <> 0D, kv.Key & " recognized nothing")
            Assert.True(dDeferred <> 0D, kv.Key & " has nothing left to defer")
        Next
    End Sub

#End Region

#Region "Retro CHANGES lookups"

    ' The CHANGES lists are keyed by ID and month: any day of the month finds the month's paydown,
    ' balance and new rate of the loan, another month or loan finds none.
    <Fact>
    Public Sub RetroChangesAreFoundByLoanAndMonth()
        NewChangesLists()
        ModFASBClients.modsubFASBChangesIntoArray("P", "r501-1", "03/10/2024", "500")
        ModFASBClients.modsubFASBChangesIntoArray("B", "R501-1", "05/20/2024", "8000")
        ModFASBClients.modsubFASBChangesIntoArray("R", "R501-1", "07/01/2024", "6.5")

        Assert.Equal("500.00", ModFASBUSCLoans501.modfunGetRetroPaydownAmountFromFASBarray("R501-1", "03/31/2024"))
        Assert.Equal("8000.00", ModFASBUSCLoans501.modfunGetRetroBalanceAmountFromFASBarray(" r501-1 ", "05/01/2024"))
        Assert.Equal("6.50000", ModFASBUSCLoans501.modfunGetRetroRateChangeFromFASBarray("R501-1", "07/31/2024"))
        Assert.Equal("", ModFASBUSCLoans501.modfunGetRetroPaydownAmountFromFASBarray("R501-1", "04/30/2024"))
        Assert.Equal("", ModFASBUSCLoans501.modfunGetRetroPaydownAmountFromFASBarray("R501-2", "03/31/2024"))
        Assert.Equal("", ModFASBUSCLoans501.modfunGetRetroBalanceAmountFromFASBarray("R501-1", ""))
    End Sub

    ' A month's par reduction is its paydown; a month given a balance instead reduces the balance
    ' to it (a raised balance is a negative reduction); months outside the schedule have none.
    <Fact>
    Public Sub RetroMonthReductionIsThePaydownOrTheBalanceChange()
        ModFASBUSCLoans501.dRetroParPaydowns = New Double() {0, 250, 0, 0}
        ModFASBUSCLoans501.dRetroParBalances = New Double() {0, 0, 9000, 9800}
        Assert.Equal(250.0, ModFASBUSCLoans501.pfunGetRetroPaydownOrBalanceChange(1, 9700))
        Assert.Equal(600.0, ModFASBUSCLoans501.pfunGetRetroPaydownOrBalanceChange(2, 9600))
        Assert.Equal(-300.0, ModFASBUSCLoans501.pfunGetRetroPaydownOrBalanceChange(3, 9500))
        Assert.Equal(0.0, ModFASBUSCLoans501.pfunGetRetroPaydownOrBalanceChange(0, 9500))
        Assert.Equal(0.0, ModFASBUSCLoans501.pfunGetRetroPaydownOrBalanceChange(4, 9500))
    End Sub

    ' The term of the MY PAYDOWNS rows is the record's term in months, at least one month.
    <Fact>
    Public Sub RetroTermIsTheRecordTermInMonths()
        ModDocVALREREL.modsubUSCsetSamRecord("501")
        moddata.samRecord(7) = "36"
        Assert.Equal(36, ModFASBUSCLoans501.pfunGetRetroTermInMonths())
        moddata.samRecord(7) = ""
        Assert.Equal(1, ModFASBUSCLoans501.pfunGetRetroTermInMonths())
    End Sub

#End Region

#Region "Effective rate solver"

    ' 36 payments of 332.14 repay 10,000 at 1% a period; a carrying amount below the payments'
    ' present value gives a higher rate; flows that repay nothing have no rate.
    <Fact>
    Public Sub PeriodicRateRepaysTheCarryingAmount()
        Dim dFlows(35) As Double
        For k As Integer = 0 To 35
            dFlows(k) = 332.14
        Next
        Dim r As Double = ModFASBUSCLoans501.modfunRetroPeriodicRate(10000, dFlows, 0.005)
        Assert.Equal(0.01, r, 5)
        Dim rDiscounted As Double = ModFASBUSCLoans501.modfunRetroPeriodicRate(9400, dFlows, 0.005)
        Assert.True(rDiscounted > r)
        Dim dNPV As Double = 0
        For k As Integer = 0 To 35
            dNPV += dFlows(k) / (1 + rDiscounted) ^ (k + 1)
        Next
        Assert.Equal(9400.0, dNPV, 4)
        Assert.Equal(-999999.0, ModFASBUSCLoans501.modfunRetroPeriodicRate(10000, New Double() {0, 0, 0}, 0.01))
    End Sub

#End Region

#Region "Posting file"

    Private Shared Function Journal() As ArrayList
        Return New ArrayList From {
            ModAllocate.modfunAllocatePackJVArray("1400", "Deferred fees", "Fee recognition", "D", 123.45D, ""),
            ModAllocate.modfunAllocatePackJVArray("4100", "Fee income", "Fee recognition", "C", 123.45D, ""),
            ModAllocate.modfunAllocatePackJVArray("4200", "Fee expense", "Nothing this month", "D", 0D, "")}
    End Function

    ' The SYS layout: one fixed-width line a journal line (A, line number, GL account in 15, D or C,
    ' the amount in cents in 11, the date); lines of no amount are left out.
    <Fact>
    Public Sub PostingFileInTheSystemLayout()
        moddata.smShortDate = "12/31/24"
        Dim al As ArrayList = ModJVCustomUpload.modfunJVCreateUploadFile("UWSYS", Journal())
        Assert.Equal(2, al.Count)
        Dim s1 As String = CStr(al(0))
        Assert.StartsWith("A00001" & "1400".PadRight(15) & "D" & "00000012345" & "12/31/24", s1)
        Assert.StartsWith("A00002" & "4100".PadRight(15) & "C" & "00000012345", CStr(al(1)))
        Assert.EndsWith(moddata.smFeed, s1)
    End Sub

    ' Any other layout (EXC) is a heading and tab-delimited lines, debit and credit in their own
    ' columns; a journal of no amounts writes no file.
    <Fact>
    Public Sub PostingFileTabDelimited()
        Dim al As ArrayList = ModJVCustomUpload.modfunJVCreateUploadFile("EXC", Journal())
        Assert.Equal(3, al.Count)
        Assert.Equal({"1400", "Deferred fees", "Fee recognition", "123.45", ""}, Split(CStr(al(1)).Replace(moddata.smFeed, ""), vbTab))
        Assert.Equal({"4100", "Fee income", "Fee recognition", "", "123.45"}, Split(CStr(al(2)).Replace(moddata.smFeed, ""), vbTab))
        Dim alNone As New ArrayList From {Journal()(2)}
        Assert.Empty(ModJVCustomUpload.modfunJVCreateUploadFile("EXC", alNone))
    End Sub

#End Region

#Region "Merchant cash advances (584)"

    ' The deferral selected names itself by its fee columns' heading, "Fee n" without one, and
    ' nothing when none is selected.
    <Fact>
    Public Sub SelectedDeferralIsNamedByItsHeading()
        ReDim ModDocVALREREL.smVALREREL10ColumnHeadersPTX(4)
        ModDocVALREREL.smVALREREL10ColumnHeadersPTX(1) = "Origination"
        Try
            moddata.imVALREREL584FeeToImport = 1
            Assert.Equal("Origination", ModVALREREL584.modfunVALREREL584GetFeeDescription())
            moddata.imVALREREL584FeeToImport = 2
            Assert.Equal("Fee 2", ModVALREREL584.modfunVALREREL584GetFeeDescription())
            moddata.imVALREREL584FeeToImport = 0
            Assert.Equal("", ModVALREREL584.modfunVALREREL584GetFeeDescription())
        Finally
            moddata.imVALREREL584FeeToImport = 0
        End Try
    End Sub

#End Region


#Region "Purchased loan pools (141)"

    ' The pools file through the 141 stream as of December 2024: each pool with a payment date is a
    ' record with its fee split into recognized and deferred, the row without one is not; a pool of
    ' last month's history that the file no longer has is listed as missing with the deferral
    ' balance it had, the pools still there are not.
    <Fact>
    Public Sub PoolsAreAmortizedAndLastMonthsMissingPoolsListed()
        ModDocVALREREL.smUSCchoice = "141"
        ModDocVALREREL.modsubUSCsetSamRecord("141")
        ModFASBClients.bAllowFASBLoanPaydown = True
        moddata.alExcelFileNamesAndSheets = New ArrayList
        NewChangesLists()
        ModFASBUSCLoans584.alHistoryIDPriorMonth = New ArrayList From {"POOL-A", "POOL-Z"}
        ModFASBUSCLoans584.alHistoryAmountPriorMonth = New ArrayList From {
            "100000.00" & moddata.cmChar & "10.00" & moddata.cmChar & "1490.00",
            "5000.00" & moddata.cmChar & "40.00" & moddata.cmChar & "160.00"}
        ModFASBUSCLoans584.smVALREREL584CurrentHistoryMonthFileName = ""

        ModFASBUSCLoans141.modfunFASBLoanPaymentStream141("12/31/2024", True, PortfolioRows("Pools141.txt"), 1, "12/01/2024")

        Dim d = RecordsById()
        Assert.Equal(3, d.Count)
        Assert.False(d.ContainsKey("POOL-D"))
        Dim sa() As String = d("POOL-A")
        Assert.Equal(1500D, Math.Abs(CDec(sa(25))) + Math.Abs(CDec(sa(26))))
        Assert.True(CDec(sa(25)) <> 0D)
        Assert.Equal(New ArrayList From {"POOL-Z"}, ModFASBUSCLoans584.alVALREREL584PriorMonthMissingID)
        Assert.Equal(New ArrayList From {"160.00"}, ModFASBUSCLoans584.alVALREREL584PriorMonthMissingDeferral)
        Assert.Equal("12/01/2024", ModFASBUSCLoans501.smVALREREL502FileImportDate)
    End Sub

#End Region

End Class
