' The Amortization Schedules menu and the one-loan / one-bond calculators (issue 9): the dispatch
' that opens a calculator for a menu code (ModRENLAVO.modTHRIFTYGetForm), the loan calculator
' (code 001, FormVALREREL01) computing a schedule from typed terms and catching a mistyped box,
' and the GL posting file's journal consolidation (code 065, FormVALREREL65).
Imports System.Reflection
Imports System.Windows.Forms
Imports RENLAVO

Public Class CalculatorsTests

    Private Shared Function CallPrivate(o As Object, sName As String, ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase).Invoke(o, args)
    End Function

    Private Shared Function FieldOf(o As Object, sName As String) As Object
        Return o.GetType().GetField(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase).GetValue(o)
    End Function

    Private Shared Function CheckoutFolder(ByVal sFile As String) As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing
            If File.Exists(Path.Combine(d.FullName, sFile)) Then Return d.FullName
            d = d.Parent
        End While
        Throw New FileNotFoundException(sFile)
    End Function

    ' A scratch copy of data/ started as the System Menu starts it, the sample VALREREL company
    ' (18) current, and an empty record with the loan calculator's (code 001) field names and
    ' types, as the Amortization Schedules menu sets it up before opening the screen.
    Private Shared Sub NewRecord()
        Dim sRoot As String = CheckoutFolder(Path.Combine("data", "System.txt"))
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-calc-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        For Each sFile As String In Directory.GetFiles(Path.Combine(sRoot, "data"))
            File.Copy(sFile, Path.Combine(sWork, Path.GetFileName(sFile)))
        Next
        moddata.smPPQdemoMessageHasBeenDisplayed = True
        Assert.True(Global.RENLAVO.My.MyApplication.pfunStartUp(sWork))
        ModListView.alProgressBar = New ArrayList
        ModCustomer.imCompanyNumber = 18
        ModCustomer.psubmodCustomerInitialize()
        ModDocVALREREL.smUSCchoice = "1"
        ModDocVALREREL.modsetVALRERELWorkingFileNames("1")
        ModDocVALREREL.modsubUSCsetSamRecord("1")
    End Sub

    ' The accounting calculators: codes 6 (SYD), 7 (30-day straight line) and 8 (date to date)
    ' all open FormVALREREL08More, the screen that holds the three.
    <Fact>
    Public Sub Code6And8OpenTheAccountingCalculator()
        ModDocVALREREL.sUSCcallingMenu = "FormVALREREL13"
        For Each sCode As String In {"6", "7", "8"}
            ModDocVALREREL.smUSCchoice = sCode
            Using f As Form = ModRENLAVO.modTHRIFTYGetForm("VALREREL")
                Assert.IsType(Of FormVALREREL08More)(f)
            End Using
        Next
        ModDocVALREREL.sUSCcallingMenu = ""
    End Sub

    ' The loan calculator is the code 001 screen; the Trinity client gets its batch screen.
    <Fact>
    Public Sub Code1OpensTheLoanCalculator()
        ModDocVALREREL.smUSCchoice = "1"
        ModCustomer.smSSJournalCustomUploadCreate = ""
        Using f As Form = ModRENLAVO.modTHRIFTYGetForm("VALREREL")
            Assert.IsType(Of FormVALREREL01)(f)
        End Using
    End Sub

    ' A code whose screen is not in this source opens no calculator (a plain form comes back).
    <Fact>
    Public Sub CodeWithoutAScreenOpensNoCalculator()
        ModDocVALREREL.smUSCchoice = "55"
        Using f As Form = ModRENLAVO.modTHRIFTYGetForm("VALREREL")
            Assert.Equal(GetType(Form), f.GetType())
        End Using
    End Sub

    ' 100,000 at 6% for 12 monthly payments of 8,606.64 with no fees (the sample company is a demo,
    ' whose principal can not be below 100,000.00): the schedule has a row a month,
    ' the principal is paid off, and the effective rate equals the note rate.
    <Fact>
    Public Sub LoanCalculatorComputesTheScheduleFromTypedTerms()
        NewRecord()
        moddata.smDate = "01/15/2030"
        ModDocVALREREL.smUSCchoice = "1"
        ModDocVALREREL.bmUSCcrossapp = False
        Using f As New FormVALREREL01
            f.TboxPrincipal.Text = "100000.00"
            f.TboxRate.Text = "6.00000"
            f.TboxPayment.Text = "8606.64"
            f.TboxTerm.Text = "12"
            f.TboxIncome.Text = ""
            f.TboxExpense.Text = ""
            f.TBoxOverride.Text = ""
            Assert.Equal("", CStr(CallPrivate(f, "psubSetVariables", "")))
            CallPrivate(f, "BtnDisplay_Click", f, EventArgs.Empty)
            Dim lv As ListView = f.ListView1
            Assert.True(lv.Items.Count >= 12)
            Assert.Equal(6.0, CDbl(f.TboxEIRC.Text), 3)
        End Using
    End Sub

    ' A principal typed as text is caught before any schedule is built.
    <Fact>
    Public Sub LoanCalculatorCatchesANonNumericPrincipal()
        NewRecord()
        moddata.smDate = "01/15/2030"
        ModDocVALREREL.bmUSCcrossapp = False
        Using f As New FormVALREREL01
            f.TboxPrincipal.Text = "ten thousand"
            f.TboxRate.Text = "6.00000"
            f.TboxPayment.Text = "860.66"
            f.TboxTerm.Text = "12"
            Dim sError As String = CStr(CallPrivate(f, "psubSetVariables", ""))
            Assert.Contains("Invalid Principal", sError)
        End Using
    End Sub

    ' The posting file's consolidation joins postings to the same account on the same side and
    ' keeps the others apart, in the order first seen.
    <Fact>
    Public Sub PostingFileConsolidatesDuplicateAccounts()
        Using f As New FormVALREREL65
            Dim alJV As New ArrayList From {
                ModAllocate.modfunAllocatePackJVArray("1000", "Cash", "Rent", "D", 100D, ""),
                ModAllocate.modfunAllocatePackJVArray("4000", "Income", "Rent", "C", 100D, ""),
                ModAllocate.modfunAllocatePackJVArray("1000", "Cash", "Fees", "D", 25.5D, ""),
                ModAllocate.modfunAllocatePackJVArray("1000", "Cash", "Refund", "C", 10D, "")}
            Dim alOut As ArrayList = CType(CallPrivate(f, "modfunConsolidateJournal", alJV), ArrayList)
            Assert.Equal(3, alOut.Count)
            ModAllocate.modsubAllocateUnpackJVArray(CStr(alOut(0)))
            Assert.Equal("1000", ModGlobals.smJVGLNumber)
            Assert.Equal(125.5D, ModAllocate.dmJournalAmount)
            ModAllocate.modsubAllocateUnpackJVArray(CStr(alOut(2)))
            Assert.Equal("C", ModAllocate.smJournalDorC)
            Assert.Equal(10D, ModAllocate.dmJournalAmount)
        End Using
    End Sub

End Class
