' The Amortization Schedules menu and the one-loan / one-bond calculators: the dispatch
' that opens a calculator for a menu code (ModRENLAVO.modTHRIFTYGetForm), the loan calculator
' (code 001, FormVALREREL01) computing a schedule from typed terms and catching a mistyped box,
' the GL posting file's journal consolidation (code 065, FormVALREREL65), and the calculators'
' common actions (print, copy, save input, graph, "Populate Adobe") on the loan and bond screens.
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

    ' A reprice after 6 months with the reprice-by box left blank stores a reprice-by of zero.
    <Fact>
    Public Sub LoanCalculatorStoresABlankRepriceByAsZero()
        NewRecord()
        moddata.smDate = "01/15/2030"
        ModDocVALREREL.bmUSCcrossapp = False
        Using f As New FormVALREREL01
            f.TboxPrincipal.Text = "100000.00"
            f.TboxRate.Text = "6.00000"
            f.TboxPayment.Text = "8606.64"
            f.TboxTerm.Text = "12"
            f.TBoxRepriceAt.Text = "6"
            f.TBoxRepriceBy.Text = ""
            Assert.Equal("", CStr(CallPrivate(f, "psubSetVariables", "")))
            Assert.Equal("0.00000", moddata.samRecord(32))
        End Using
    End Sub

    ' The Trinity batch (FormCustomTrinity): a lease of 1,000.00 paid 300.00 a month up to
    ' 04/01/2030 ends with a final payment of 100.00, which stays 100.00 and is not raised to the
    ' scheduled 300.00.
    <Fact>
    Public Sub TrinityLeaseKeepsASmallFinalPayment()
        NewRecord()
        Using f As New FormCustomTrinity
            Dim sInput As String = String.Join(moddata.cmChar, {"1000", "02/01/2030", "02/01/2030", "04/01/2030", "0", "1000", "300", "02/01/2030", "2"})
            CallPrivate(f, "psubVerifyData", sInput, "2")
            Dim dR(,) As Double = CType(FieldOf(f, "dR"), Double(,))
            Dim x As Integer = Array.IndexOf(CType(FieldOf(f, "sR"), String()), "04/01/2030")
            Assert.Equal(100.0, dR(x, 2), 2)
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

    ' ---- The calculators' common actions: print, copy schedule, save input, graph and "Populate
    ' Adobe", each through the screen's own handler on the loan calculator (code 001,
    ' FormVALREREL01) and on the bond calculator (code 471, FormVALREREL71Bonds).

    ' Answers what an action opens while it runs: a message box gets its default answer (its text
    ' kept in Messages), the error window is OKed, and any other modal screen (print preview,
    ' graph) is handed to OnScreen, then closed.
    Private Class ActionAnswerer
        Implements IDisposable
        Private ReadOnly tmr As New System.Windows.Forms.Timer With {.Interval = 100}
        Friend ReadOnly Messages As New List(Of String)
        Friend ReadOnly Screens As New List(Of String)
        Friend OnScreen As Action(Of Form)

        Sub New()
            AddHandler tmr.Tick, AddressOf Tick
            tmr.Start()
        End Sub

        Private Sub Tick(sender As Object, e As EventArgs)
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If Not f.Visible OrElse Equals(f.Tag, "answered") Then Continue For
                If TypeOf f Is FormMessageBox Then
                    f.Tag = "answered"
                    Messages.Add(CType(f, FormMessageBox).RTB1.Text)
                    moddata.smMsgBox(1) = Left(Trim(moddata.smMsgBox(3)) & "Y", 1)
                    CallPrivate(f, "psubclose")
                ElseIf TypeOf f Is FormError Then
                    f.Tag = "answered"
                    Messages.Add(moddata.smHelpDescription)
                    f.Close()
                ElseIf f.Modal Then
                    f.Tag = "answered"
                    Screens.Add(f.GetType().Name)
                    Try
                        If OnScreen IsNot Nothing Then OnScreen(f)
                    Finally
                        f.Close()
                    End Try
                End If
            Next
        End Sub

        ' Closes f, answering what its closing asks (save input? clear the Clipboard?) without
        ' counting those among the action's messages.
        Friend Sub CloseScreen(ByVal f As Form)
            Dim n As Integer = Messages.Count
            f.Close()
            Messages.RemoveRange(n, Messages.Count - n)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            tmr.Stop()
            tmr.Dispose()
        End Sub
    End Class

    ' Closes f (or presses its closing key) as the user would, answering what its closing asks.
    Private Shared Sub CloseAnswered(ByVal f As Form, Optional ByVal k As Keys = Keys.None)
        Using New ActionAnswerer
            If k = Keys.None Then f.Close() Else Press(f, k)
        End Using
    End Sub

    ' The loan calculator as the menu opens it for code 001, shown, with 100,000 at 6% for 12
    ' monthly payments of 8,606.64 typed and its schedule displayed.
    Private Shared Function ShownLoanCalculator() As FormVALREREL01
        NewRecord()
        moddata.smDate = "01/15/2030"
        ModCustomer.smSSJournalCustomUploadCreate = ""
        Dim f As FormVALREREL01 = CType(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), FormVALREREL01)
        f.Show()
        Application.DoEvents()
        f.TboxPrincipal.Text = "100000.00"
        f.TboxRate.Text = "6.00000"
        f.TboxPayment.Text = "8606.64"
        f.TboxTerm.Text = "12"
        f.TboxIncome.Text = "1000.00"
        f.TboxExpense.Text = ""
        f.TBoxOverride.Text = ""
        CallPrivate(f, "BtnDisplay_Click", f, EventArgs.Empty)
        Assert.True(f.ListView1.Items.Count >= 12)
        Return f
    End Function

    ' The bond calculator as the bond portfolio screens open it for one bond (code 471): par
    ' 100,000 at 5% bought for 98,000 on 01/01/2030, maturing 12/31/2031, schedule displayed.
    Private Shared Function ShownBondCalculator() As FormVALREREL71Bonds
        NewRecord()
        moddata.smDate = "01/15/2030"
        ModDocVALREREL.smUSCchoice = "471"
        ModDocVALREREL.modsetVALRERELWorkingFileNames("71")
        ModDocVALREREL.modsubUSCsetSamRecord("71")
        Dim f As FormVALREREL71Bonds = CType(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), FormVALREREL71Bonds)
        f.Show()
        Application.DoEvents()
        f.TboxPrincipal.Text = "100,000.00"
        f.TboxRate.Text = "5.00000"
        f.TboxPayment.Text = "98,000.00"
        f.TboxTerm.Text = "01/01/2030"
        f.TboxIncome.Text = "12/31/2031"
        CallPrivate(f, "BtnDisplay_Click", f, EventArgs.Empty)
        Assert.True(f.ListView1.Items.Count >= 24)
        Return f
    End Function

    ' The bond calculators' payment streams take the coupon from the record's field 40: the typed
    ' 5% must reach it, so January's 31 days accrue 424.66 of coupon interest on 100,000 (365-day
    ' year), on the bond screen (code 471) and on the compound interest screen (client CYLEVIA).
    <Fact>
    Public Sub BondCalculatorsAccrueTheTypedCoupon()
        Using f As FormVALREREL71Bonds = ShownBondCalculator()
            Assert.Contains("|424.66|", RowText(f.ListView1, "Jan'2030"))
            CloseAnswered(f)
        End Using
        NewRecord()
        moddata.smDate = "01/15/2030"
        ModDocVALREREL.smUSCchoice = "71"
        ModDocVALREREL.modsetVALRERELWorkingFileNames("71")
        ModDocVALREREL.modsubUSCsetSamRecord("71")
        ModFASBClients.sFASBClientCode = "CYLEVIA"
        modDocVALREREL.bmBondsAreCompoundInterest = True
        Try
            Using f As FormVALREREL71CyleVia = CType(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), FormVALREREL71CyleVia)
                f.Show()
                Application.DoEvents()
                f.TboxPrincipal.Text = "100,000.00"
                f.TboxRate.Text = "5.00000"
                f.TboxPayment.Text = "98,000.00"
                f.TboxTerm.Text = "01/01/2030"
                f.TboxIncome.Text = "12/31/2031"
                CallPrivate(f, "BtnDisplay_Click", f, EventArgs.Empty)
                Assert.Contains("|424.66|", RowText(f.ListView1, "Jan'2030"))
                f.Close()
            End Using
        Finally
            ModFASBClients.sFASBClientCode = ""
            modDocVALREREL.bmBondsAreCompoundInterest = False
        End Try
    End Sub

    ' Quarterly totals on the bond calculator: the first quarter's row reads "1st Quarter total".
    <Fact>
    Public Sub BondCalculatorNamesItsQuarterTotals()
        Using f As FormVALREREL71Bonds = ShownBondCalculator()
            f.CB1.Checked = True
            Assert.Contains("1st Quarter total", f.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
            CloseAnswered(f)
        End Using
    End Sub

    ' Code 071 as the Amortization Schedules menu opens it (no Par2 option): the user types the
    ' bond's terms, clicks "Update Schedule" and gets the schedule; F4 closes the screen.
    <Fact>
    Public Sub Code71UpdateScheduleBuildsTheScheduleAndF4Closes()
        NewRecord()
        moddata.smDate = "01/15/2030"
        ModFASB.bmVALRERELPar2 = False
        ModDocVALREREL.smUSCchoice = "71"
        ModDocVALREREL.modsetVALRERELWorkingFileNames("71")
        ModDocVALREREL.modsubUSCsetSamRecord("71")
        Dim f As FormVALREREL71Bonds = CType(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), FormVALREREL71Bonds)
        f.Show()
        Application.DoEvents()
        f.TboxPrincipal.Text = "100,000.00"
        f.TboxRate.Text = "5.00000"
        f.TboxPayment.Text = "98,000.00"
        f.TboxTerm.Text = "01/01/2030"
        f.TboxIncome.Text = "12/31/2031"
        f.BtnDisplay.PerformClick()
        Assert.Contains("|424.66|", RowText(f.ListView1, "Jan'2030"))
        CloseAnswered(f, Keys.F4)
        Assert.True(f.IsDisposed)
    End Sub

    ' The calculator the Amortization Schedules menu opens for sCode, shown, with the terms typed
    ' into its boxes (pairs of box name and text).
    Private Shared Function ShownCalculator(ByVal sCode As String, ParamArray typed() As String) As Form
        NewRecord()
        moddata.smDate = "01/15/2030"
        ModDocVALREREL.bmUSCcrossapp = False
        ModDocVALREREL.smUSCchoice = sCode
        ModDocVALREREL.modsetVALRERELWorkingFileNames(sCode)
        ModDocVALREREL.modsubUSCsetSamRecord(sCode)
        Dim f As Form = ModRENLAVO.modTHRIFTYGetForm("VALREREL")
        f.Show()
        Application.DoEvents()
        For i As Integer = 0 To typed.Length - 1 Step 2
            CType(f.GetType().GetProperty(typed(i), BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f), TextBox).Text = typed(i + 1)
        Next
        Return f
    End Function

    Private Shared Sub Press(ByVal f As Form, ByVal k As Keys)
        CallPrivate(f, "OnKeyDown", New KeyEventArgs(k))
    End Sub

    Private Shared Sub Click(ByVal f As Form, ByVal sButton As String)
        CType(f.GetType().GetProperty(sButton, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f), Button).PerformClick()
    End Sub

    ' Codes 052 (effective interest) and 076 (straight line): a price typed as a percent of par,
    ' as the screens' examples show (98.64), buys the bond at that percent: 98.62% of 149,200.00 is
    ' 147,141.04 and 98% of 49,200.00 is 48,216.00. F7 builds the 052 schedule, "Update Schedule"
    ' the 076 one.
    <Fact>
    Public Sub Code52And76TakeAPriceInPercentOfPar()
        Using f As Form = ShownCalculator("52", "TboxPrincipal", "149,200.00", "TboxRate", "6.125", "TboxPayment", "98.62", "TboxTerm", "12/15/2026", "TboxIncome", "03/15/2030")
            Press(f, Keys.F7)
            Assert.Contains("|147,141.04|", RowText(ListViewOf(f), "Begin"))
            Assert.Contains("|761.54|", RowText(ListViewOf(f), "Jan'2027"))
            CloseAnswered(f)
        End Using
        Using f As Form = ShownCalculator("76", "TboxPrincipal", "49,200.00", "TboxRate", "5.00", "TboxPayment", "98", "TboxTerm", "12/15/2026", "TboxIncome", "12/15/2031")
            Click(f, "BtnDisplay")
            Assert.Contains("|48,216.00|", String.Join("", ListViewOf(f).Items.Cast(Of ListViewItem)().Select(Function(r) RowText(ListViewOf(f), r.Text))))
            Assert.Contains("|208.93|", RowText(ListViewOf(f), "Jan'2027"))
            f.Close()
        End Using
    End Sub

    ' Code 052: an override typed while the desired rate box holds a rate clears the desired rate
    ' and stays itself.
    <Fact>
    Public Sub Code52OverrideTypedOverADesiredRateStays()
        Using f As Form = ShownCalculator("52", "TboxPrincipal", "149,200.00", "TboxRate", "6.125", "TboxPayment", "98.62", "TboxTerm", "12/15/2026", "TboxIncome", "03/15/2030", "TBoxDesired", "5.5")
            Dim tOverride As TextBox = CType(f.GetType().GetProperty("TBoxOverride", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f), TextBox)
            tOverride.Text = "6.2"
            Assert.Equal("6.2", tOverride.Text)
            Assert.Equal("", CType(f.GetType().GetProperty("TBoxDesired", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f), TextBox).Text)
            CloseAnswered(f)
        End Using
    End Sub

    ' Code 058 (one loan with rate changes): "Update Schedule" on 165,000.00 at 6.125% for 360
    ' months of 1,002.56 gives a first month of 842.19 interest and 164,839.63 left; F4 closes.
    ' Code 041 (bond with issue costs): F7 on 149,200.00 at 1.125% less 500.00 of costs starts
    ' the schedule at 148,700.00 and accrues 139.88 of coupon a 30-day month; Escape closes.
    <Fact>
    Public Sub Code58And41UpdateScheduleAndClose()
        Dim f As Form = ShownCalculator("58", "TboxPrincipal", "165,000.00", "TboxRate", "6.125", "TboxPayment", "1,002.56", "TboxTerm", "360", "TboxIncome", "", "TboxExpense", "500.00")
        Click(f, "BtnDisplay")
        Dim sRow As String = RowText(ListViewOf(f), "Mo 001")
        Assert.Contains("|842.19|", sRow)
        Assert.Contains("|164,839.63|", sRow)
        Press(f, Keys.F4)
        Assert.True(f.IsDisposed)
        f = ShownCalculator("41", "TboxPrincipal", "149,200.00", "TboxRate", "1.125", "TboxPayment", "-500.00", "TboxTerm", "12/15/2026", "TboxIncome", "12/15/2031", "TBoxConvertibleDate", "", "TBoxConvertibleRate", "")
        Press(f, Keys.F7)
        Assert.Contains("|148,700.00|", RowText(ListViewOf(f), "Begin"))
        Assert.Contains("|139.88|", RowText(ListViewOf(f), "Jan'2027"))
        Press(f, Keys.Escape)
        Assert.True(f.IsDisposed)
    End Sub

    ' Codes 081 (FASB 91 rate) and 083 (daily interest): F7 builds the schedule from the typed
    ' terms (081: 5% coupon on 49,200.00 accrues 208.93 in January's 31 days, and the Quarterly box
    ' adds rows such as "1st Quarter total"; 083: 49,200.00 repaid over 1,826 days is 26.94 a day)
    ' and F4 closes the screen.
    <Fact>
    Public Sub Code81And83ComputeOnF7AndCloseOnF4()
        Dim f As Form = ShownCalculator("81", "TboxPrincipal", "49,200.00", "TboxRate", "5.00", "TboxPayment", "48,216.00", "TboxTerm", "12/15/2026", "TboxIncome", "12/15/2031")
        Press(f, Keys.F7)
        Assert.Contains("|208.93|", RowText(ListViewOf(f), "Jan'2027"))
        CType(f.GetType().GetProperty("CB1", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f), CheckBox).Checked = True
        Assert.NotEqual("", RowText(ListViewOf(f), "1st Quarter total"))
        CloseAnswered(f, Keys.F4)
        Assert.True(f.IsDisposed)
        f = ShownCalculator("83", "TboxPrincipal", "49,200.00", "TboxPayment", "49,000.00", "TboxTerm", "12/15/2026", "TboxIncome", "12/15/2031")
        Press(f, Keys.F7)
        ' Daily rate: 49,000 = 49,200/1,826 a day discounted (RATE 0.00000446207), 0.16063% a 360-day
        ' year; day 2: B 48,973.28, interest 48,973.28 x 0.16063%/360 = 0.22, deferral 200-0.44 = 199.56.
        Assert.Contains("|48,973.28|26.94|0.22|26.72|48,946.56|199.56|49,146.12|", RowText(ListViewOf(f), "12/16/2026"))
        Assert.Contains("|0.00|0.00|0.00|", RowText(ListViewOf(f), "12/14/2031"))
        CloseAnswered(f, Keys.F4)
        Assert.True(f.IsDisposed)
    End Sub

    ' Codes 048 and 042 (straight line): the demo's Par of 149,200.00 bought at 97 from 01/01/2027
    ' to 01/01/2030 spreads its 4,476.00 discount evenly, 124.33 in each 30-day month, beside
    ' 497.33 of coupon at 4% (F7); 042's issuance cost of 500.00 from 12/15/2026 to 12/15/2031
    ' is 8.33 a 30-day month ("Update Schedule"), and its New Rate of 2.5% from 12/15/2028 on
    ' makes the coupon 310.83 a month.
    <Fact>
    Public Sub Code48And42SpreadTheDiscountEvenly()
        Using f As Form = ShownCalculator("48", "TboxRate", "4", "TboxPayment", "97", "TboxTerm", "01/01/2027", "TboxIncome", "01/01/2030", "TBoxConvertibleDate", "")
            Press(f, Keys.F7)
            Assert.Contains("|621.66|497.33|124.33|149,200.00|4,351.67|144,848.33|", RowText(ListViewOf(f), "Jan'2027"))
            Assert.Contains("|0.00|149,200.00|", RowText(ListViewOf(f), "Dec'2029"))
            CloseAnswered(f)
        End Using
        Using f As Form = ShownCalculator("42", "TboxRate", "1.125", "TboxPayment", "-500.00", "TboxTerm", "12/15/2026", "TboxIncome", "12/15/2031", "TBoxConvertibleDate", "12/15/2028", "TBoxConvertibleRate", "2.5")
            Click(f, "BtnDisplay")
            Assert.Contains("|148,700.00|", RowText(ListViewOf(f), "Begin"))
            Assert.Contains("|139.88|8.33|", RowText(ListViewOf(f), "Jan'2027"))
            Assert.Contains("|310.83|8.33|", RowText(ListViewOf(f), "Jan'2029"))
            CloseAnswered(f)
        End Using
    End Sub

    ' Codes 054 (effective interest) and 070 (effective interest beside straight line), the bond
    ' at 97 from 01/01/2027 to 01/01/2030 with its 4% coupon: F7 solves the effective rate and fills
    ' the schedule. 054 (149,200.00, 360 days): 5.08025%, January accretes 612.70 - 497.33 = 115.37.
    ' 070 (49,200.00, 365 days): January accretes 38.73 against 41.79 straight line (1,476.00 x 31
    ' of 1,095 days), and the effective book value is 3.06 below the straight-line one.
    <Fact>
    Public Sub Code54And70SolveTheRateAndFillTheSchedule()
        Using f As Form = ShownCalculator("54", "TboxRate", "4", "TboxPayment", "97", "TboxTerm", "01/01/2027", "TboxIncome", "01/01/2030", "TBoxConvertibleDate", "")
            Press(f, Keys.F7)
            Assert.Contains("|612.70|497.33|115.37|612.70|497.33|4,360.63|144,839.37|", RowText(ListViewOf(f), "Jan'2027"))
            Assert.Equal("5.08025", CType(f.GetType().GetProperty("TboxEIRC", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f), TextBox).Text)
            CloseAnswered(f)
        End Using
        Using f As Form = ShownCalculator("70", "TboxRate", "4", "TboxPayment", "97", "TboxTerm", "01/01/2027", "TboxIncome", "01/01/2030", "TBoxConvertibleDate", "")
            Press(f, Keys.F7)
            Assert.Contains("|205.88|167.15|38.73|205.88|167.15|41.79|-3.06|47,762.73|47,765.79|-3.06|", RowText(ListViewOf(f), "Jan'2027"))
            CloseAnswered(f)
        End Using
    End Sub

    ' Code 076 (straight line): 49,200.00 at 97 from 01/01/2027 to 01/01/2030 on the 360-day
    ' basis spreads its 1,476.00 discount at 41.00 a month (F7); Print Schedule (F2) sends it to
    ' the print preview; File, Copy schedule copies it.
    <Fact>
    Public Sub Code76IsStraightLineAndItsFileMenuCopies()
        Using f As Form = ShownCalculator("76", "TboxRate", "4", "TboxPayment", "97", "TboxTerm", "01/01/2027", "TboxIncome", "01/01/2030")
            CType(f.GetType().GetProperty("RB1", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f), RadioButton).Checked = True
            Press(f, Keys.F7)
            Assert.Contains("|41.00|", RowText(ListViewOf(f), "Feb'2027"))
            Dim sPage As String = ""
            Using a As New ActionAnswerer
                a.OnScreen = Sub(d As Form) sPage = String.Join(vbLf, ModCustomer.salPage.ToArray())
                Press(f, Keys.F2)
                Assert.True(a.Messages.Count = 0, String.Join(vbLf, a.Messages))
                Assert.Contains("PrintPreviewDialog", a.Screens)
            End Using
            Assert.Contains("41.00", sPage)
            Using a As New ActionAnswerer
                f.Menu.MenuItems(0).MenuItems(3).PerformClick()
                Assert.Contains("copied to the Clipboard", String.Join(vbLf, a.Messages))
            End Using
            Assert.Contains("41.00", File.ReadAllText(moddata.ModdataFunGetOurFolderPathAndFileName(ModDocVALREREL.smUSCcopyfile).Replace("\", Path.DirectorySeparatorChar)))
            CloseAnswered(f)
        End Using
    End Sub

    ' Code 058: a loan pasted with its rate change and paydown (the paste label, F9) is dated from
    ' its first payment date and keyed under its loan ID: the 10,000.00 paydown with payment 4
    ' leaves 101,093.55, and from payment 8 interest is at 7% (59,801.30 x 7% / 12 = 348.84).
    <Fact>
    Public Sub Code58PastedChangesChangeTheSchedule()
        Using f As Form = ShownCalculator("58")
            Clipboard.SetText(Join({"Loan ID" & vbTab & "First_Payment_Date" & vbTab & "Term" & vbTab & "Income" & vbTab & "Expense" & vbTab & "Principal" & vbTab & "Interest_Rate" & vbTab & "Payment" & vbTab & "Freq",
                                    "L1" & vbTab & "02/01/2027" & vbTab & "12" & vbTab & "1200" & vbTab & "0" & vbTab & "165000" & vbTab & "6" & vbTab & "14200.96" & vbTab & "12",
                                    "Loan ID" & vbTab & "Date" & vbTab & vbTab & vbTab & vbTab & vbTab & "New rate" & vbTab & "Paydown",
                                    "L1" & vbTab & "P4" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "10000",
                                    "L1" & vbTab & "P7" & vbTab & vbTab & vbTab & vbTab & vbTab & "7" & vbTab}, vbCrLf))
            Dim lb As Label = CType(f.GetType().GetProperty("LabelF9", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f), Label)
            CallPrivate(lb, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
            Assert.Contains("|101,093.55|", RowText(ListViewOf(f), "Mo 04"))
            Assert.Contains("|348.84|", RowText(ListViewOf(f), "Mo 08"))
            CloseAnswered(f)
        End Using
    End Sub

    ' Code 007 (30-day financial months): the demo's 1,200.01 over a Term of 12 is 100.00 a month,
    ' whatever the begin day (F7).
    <Fact>
    Public Sub Code7SpreadsTheAmountIn30DayMonths()
        Using f As Form = ShownCalculator("7", "TboxPayment", "12")
            Press(f, Keys.F7)
            Assert.Contains("|100.00|", RowText(ListViewOf(f), "Mar'2030"))
            Assert.Contains("|0.00|", RowText(ListViewOf(f), "Dec'2030"))
            CloseAnswered(f)
        End Using
    End Sub

    ' A bond's double-click on the portfolio screens 013 (effective interest), 012 (straight line)
    ' and 044 (effective interest) opens its one-bond calculator (052, 048, 054) with the bond's
    ' own terms and schedule: the 5% discount bond of Bonds.txt, 80,000.00 bought at 96 on
    ' 01/01/2024, accrues 333.33 of coupon in January 2024 (30 days of a 360-day year).
    <Fact>
    Public Sub PortfolioDoubleClickOpensTheBondsCalculator()
        For Each sCode As String In {"13", "12", "44"}
            BondDeferralTests.StartScreen(sCode)
            Dim f As Form = BondDeferralTests.ImportFile(CType(Activator.CreateInstance(Type.GetType("RENLAVO.FormVALREREL" & sCode & ", RENLAVO")), Form), "Bonds.txt")
            Dim lv As ListView = ListViewOf(f)
            lv.Items.Cast(Of ListViewItem)().First(Function(r) r.Text.Contains("discount")).Selected = True
            Dim sPar As String = "", sRow As String = ""
            Using a As New ActionAnswerer
                a.OnScreen = Sub(d As Form)
                                 sPar = CType(d.GetType().GetProperty("TboxPrincipal", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(d), TextBox).Text
                                 sRow = RowText(ListViewOf(d), "Jan'2024")
                             End Sub
                CallPrivate(lv, "OnDoubleClick", EventArgs.Empty)
                Assert.True(a.Messages.Count = 0, String.Join(vbLf, a.Messages))
            End Using
            Assert.Equal(sCode & ": 80,000.00", sCode & ": " & sPar)
            Assert.Contains("|333.33|", sRow)
            f.Close()
        Next
    End Sub

    ' The cells of the first schedule row whose label holds sMonth, joined by "|".
    Private Shared Function RowText(lv As ListView, sMonth As String) As String
        For Each lvi As ListViewItem In lv.Items
            If lvi.Text.Contains(sMonth) Then Return "|" & String.Join("|", lvi.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text)) & "|"
        Next
        Return ""
    End Function

    Private Shared Function ListViewOf(f As Form) As ListView
        Return CType(f.GetType().GetProperty("ListView1", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f), ListView)
    End Function

    Private Shared Function Calculators() As Func(Of Form)()
        Return {Function() ShownLoanCalculator(), Function() ShownBondCalculator()}
    End Function

    ' Print (F2): the schedule's rows, with the screen's title lines, go to the print preview.
    <Fact>
    Public Sub PrintSendsTheScheduleToThePreview()
        For Each open As Func(Of Form) In Calculators()
            Dim f As Form = open()
            Dim lv As ListView = ListViewOf(f)
            Dim sRow As String = lv.Items(lv.Items.Count \ 2).SubItems(1).Text
            Dim sPage As String = ""
            Using a As New ActionAnswerer
                a.OnScreen = Sub(d As Form) sPage = String.Join(vbLf, ModCustomer.salPage.ToArray())
                Try
                    CallPrivate(f, "btnf2_Click", f, EventArgs.Empty)
                Finally
                    a.CloseScreen(f)
                End Try
                Assert.True(a.Messages.Count = 0, String.Join(vbLf, a.Messages))
                Assert.Contains("PrintPreviewDialog", a.Screens)
            End Using
            Assert.Contains(sRow, sPage)
        Next
    End Sub

    ' Code 083's print (F2) heads every page with the typed terms above the column headings.
    <Fact>
    Public Sub Code83PrintHeadsEveryPageWithItsTerms()
        Dim f As Form = ShownCalculator("83", "TboxPrincipal", "49,200.00", "TboxPayment", "49,000.00", "TboxTerm", "12/15/2026", "TboxIncome", "12/15/2031")
        Press(f, Keys.F7)
        Dim sTitles As String = ""
        Using a As New ActionAnswerer
            a.OnScreen = Sub(d As Form) sTitles = String.Join(vbLf, ModCustomer.salPage.ToArray().Take(moddata.imTitleLines))
            Try
                CallPrivate(f, "btnf2_Click", f, EventArgs.Empty)
            Finally
                a.CloseScreen(f)
            End Try
        End Using
        Assert.Contains(CType(FieldOf(f, "_LabelPrincipal"), Label).Text & ":  49,200.00", sTitles)
        Assert.Contains("Deferral Balance", sTitles)
    End Sub

    ' Copy schedule (F3): the rows as shown go to the copy file (and the clipboard from it).
    <Fact>
    Public Sub CopyScheduleWritesTheRowsToTheCopyFile()
        For Each open As Func(Of Form) In Calculators()
            Dim f As Form = open()
            Dim lv As ListView = ListViewOf(f)
            Dim sRow As String = lv.Items(lv.Items.Count - 1).SubItems(1).Text
            Dim iRows As Integer = lv.Items.Count
            Using a As New ActionAnswerer
                Try
                    CallPrivate(f, "btnf3_Click", f, EventArgs.Empty)
                Finally
                    a.CloseScreen(f)
                End Try
                Assert.Equal(2, a.Messages.Count)
                Assert.Contains("copied to the Clipboard", a.Messages(1))
            End Using
            Dim sCopy As String = moddata.ModdataFunGetOurFolderPathAndFileName(ModDocVALREREL.smUSCcopyfile).Replace("\", Path.DirectorySeparatorChar)
            Assert.Contains(sRow, File.ReadAllText(sCopy))
            Assert.True(File.ReadAllLines(sCopy).Length >= iRows)
        Next
    End Sub

    ' Save Input data (F5): the typed terms are saved in the Presets file, and the screen opened
    ' next for the same code starts from them.
    <Fact>
    Public Sub SavedInputIsWhatTheScreenOpensWithNextTime()
        Using f As FormVALREREL01 = ShownLoanCalculator()
            f.TboxRate.Text = "6.50000"
            CallPrivate(f, "btnf5_Click", f, EventArgs.Empty)
            f.Close()
        End Using
        Using g As Form = ModRENLAVO.modTHRIFTYGetForm("VALREREL")
            g.Show()
            Application.DoEvents()
            Assert.Equal("6.50000", CType(g, FormVALREREL01).TboxRate.Text)
            g.Close()
        End Using
        Using f As FormVALREREL71Bonds = ShownBondCalculator()
            f.TboxRate.Text = "4.25000"
            CallPrivate(f, "btnf5_Click", f, EventArgs.Empty)
            CloseAnswered(f)
        End Using
        ModDocVALREREL.smUSCchoice = "471"
        Using g As Form = ModRENLAVO.modTHRIFTYGetForm("VALREREL")
            g.Show()
            Application.DoEvents()
            Assert.Equal("4.25000", CType(g, FormVALREREL71Bonds).TboxRate.Text)
            CloseAnswered(g)
        End Using
    End Sub

    ' The debt calculator (code 071 with the Par2 and 574 options): the quarterly and totals-only
    ' choices its F5 saves ("T", fiscal month, "T") are checked on the screen opened next.
    <Fact>
    Public Sub SavedTotalsChoicesAreWhatTheDebtCalculatorOpensWith()
        NewRecord()
        ModFASB.bmVALRERELPar2 = True : ModFASB.bmVALREREL574 = True
        ModDocVALREREL.smUSCchoice = "71"
        ModDocVALREREL.modsetVALRERELWorkingFileNames("71")
        ModDocVALREREL.modsubUSCsetSamRecord("71")
        moddata.modDatasubSaveAnyFileNew(ModDocVALREREL.smVALRERELFilePath & "VALREREL-71More-18Presets.txt", "Input Data", New ArrayList From {"T", "12", "T"}, True)
        Try
            Using g As FormVALREREL71IssueCostsCalculatorVALREREL574 = CType(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), FormVALREREL71IssueCostsCalculatorVALREREL574)
                g.Show()
                Application.DoEvents()
                Assert.True(g.CB1.Checked)
                Assert.True(g.CBTotalsOnly.Checked)
                CloseAnswered(g)
            End Using
        Finally
            ModFASB.bmVALRERELPar2 = False : ModFASB.bmVALREREL574 = False
        End Try
    End Sub

    ' Graph (F6): the graph screen opens on the schedule's lines, a bar a period.
    <Fact>
    Public Sub GraphOpensOnTheScheduleLines()
        For Each open As Func(Of Form) In Calculators()
            Dim f As Form = open()
            Dim iBars As Integer = 0
            Using a As New ActionAnswerer
                a.OnScreen = Sub(d As Form) iBars = CType(d, FormGraphInput).ListView2.Items.Count
                Try
                    CallPrivate(f, "btnf6_Click", f, EventArgs.Empty)
                Finally
                    a.CloseScreen(f)
                End Try
                Assert.True(a.Messages.Count = 0, String.Join(vbLf, a.Messages))
                Assert.Contains("FormGraphInput", a.Screens)
            End Using
            Assert.True(iBars >= 12, f.GetType().Name & " bars: " & iBars)
        Next
    End Sub

    ' Populate Adobe (F9): the schedule's rows are written into the PDF the program opens.
    <Fact>
    Public Sub PopulateAdobeWritesTheScheduleIntoThePdf()
        For Each open As Func(Of Form) In Calculators()
            Dim f As Form = open()
            moddata.bmPDFmessageWasDisplayed = True
            Dim sPdf As String = (moddata.modfungetVALRERELUserFolderpath() & moddata.smPDFfilename).Replace("\", Path.DirectorySeparatorChar)
            If File.Exists(sPdf) Then File.Delete(sPdf)
            Dim lv As ListView = ListViewOf(f)
            Dim sRow As String = lv.Items(lv.Items.Count \ 2).SubItems(1).Text
            Using a As New ActionAnswerer
                Try
                    CallPrivate(f, "pdf_Click", f, EventArgs.Empty)
                Finally
                    a.CloseScreen(f)
                End Try
                ' The PDF is handed to the opener (stubs/Opener) without an error.
                Assert.True(a.Messages.Count = 0, String.Join(vbLf, a.Messages))
            End Using
            Dim doc As PdfSharp.Pdf.PdfDocument = PdfSharp.Pdf.IO.PdfReader.Open(sPdf, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            Dim sb As New System.Text.StringBuilder
            For Each page As PdfSharp.Pdf.PdfPage In doc.Pages
                PdfText(PdfSharp.Pdf.Content.ContentReader.ReadContent(page), sb)
            Next
            Assert.Contains(sRow, sb.ToString())
        Next
    End Sub

    Private Shared Sub PdfText(ByVal o As PdfSharp.Pdf.Content.Objects.CObject, ByVal sb As System.Text.StringBuilder)
        If TypeOf o Is PdfSharp.Pdf.Content.Objects.CString Then
            sb.Append(CType(o, PdfSharp.Pdf.Content.Objects.CString).Value)
        ElseIf TypeOf o Is PdfSharp.Pdf.Content.Objects.COperator Then
            PdfText(CType(o, PdfSharp.Pdf.Content.Objects.COperator).Operands, sb)
        ElseIf TypeOf o Is PdfSharp.Pdf.Content.Objects.CSequence Then
            For Each c As PdfSharp.Pdf.Content.Objects.CObject In CType(o, PdfSharp.Pdf.Content.Objects.CSequence)
                PdfText(c, sb)
            Next
        End If
    End Sub

End Class
