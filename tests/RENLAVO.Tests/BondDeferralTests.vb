' Bond portfolio and deferral-recognition calculators: the import screens of the
' "Amortization Schedules" menu, each run as the program runs it: the screen opened for its menu
' code in the sample VALREREL company (18), the rows of a file pasted as a user pastes them (put
' on the clipboard, F6), the amounts calculated as of a month, and the journal voucher's
' posting file. The files are in tests/RENLAVO.Tests/data: Bonds.txt (a fixed-rate discount
' bond, a callable premium bond, a zero-rate bond and one row whose begin date is no date),
' Deferrals.txt and DateToDate.txt (contracts, one row with a mistake, then the SD and SC rows
' that total the rows above them under their accounts), Depreciation.txt (assets: cost, term,
' salvage, then the SD and SC rows).
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports RENLAVO

Public Class BondDeferralTests

#Region "Set-up"

    Private Shared Function CheckoutFolder(ByVal sFile As String) As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing
            If File.Exists(Path.Combine(d.FullName, sFile)) Then Return d.FullName
            d = d.Parent
        End While
        Throw New FileNotFoundException(sFile)
    End Function

    ' A scratch copy of data/ started as the System Menu starts it, the VALREREL company (18)
    ' current, and menu code sCode chosen as FormVALRERELMenu chooses it (working files, field
    ' names and record set).
    Friend Shared Function StartScreen(ByVal sCode As String) As String
        Dim sRoot As String = CheckoutFolder(Path.Combine("data", "System.txt"))
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-bonds-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        For Each sFile As String In Directory.GetFiles(Path.Combine(sRoot, "data"))
            File.Copy(sFile, Path.Combine(sWork, Path.GetFileName(sFile)))
        Next
        moddata.smPPQdemoMessageHasBeenDisplayed = True
        Assert.True(Global.RENLAVO.My.MyApplication.pfunStartUp(sWork))
        ModListView.alProgressBar = New ArrayList
        ModCustomer.imCompanyNumber = 18
        ModCustomer.psubmodCustomerInitialize()
        ModDocVALREREL.bmUSCcrossapp = False
        ModDocVALREREL.smUSCchoice = sCode
        ModDocVALREREL.modsetVALRERELWorkingFileNames(sCode)
        ModDocVALREREL.modsubUSCsetSamRecord(sCode)
        Return sWork
    End Function

    ' The rows of a sample file as a worksheet copies them: tab-separated, CRLF rows.
    Private Shared Function TestRows(ByVal sName As String) As String
        Return Join(File.ReadAllLines(Path.Combine(CheckoutFolder(Path.Combine("tests", "RENLAVO.Tests", "data", sName)), "tests", "RENLAVO.Tests", "data", sName)), vbCrLf)
    End Function

    Private Shared Function CallPrivate(o As Object, sName As String, ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.IgnoreCase).Invoke(o, args)
    End Function

    Private Shared Sub SetPrivate(o As Object, sName As String, value As Object)
        o.GetType().GetField(sName, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.IgnoreCase).SetValue(o, value)
    End Sub

    ' Windows Forms wants a single-threaded apartment; a step that hangs fails instead.
    Private Shared Sub RunSta(body As Action)
        Dim err As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    body()
                                Catch ex As Exception
                                    err = ex
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        If Not t.Join(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("a screen was left open")
        If err IsNot Nothing Then Throw New Exception(err.ToString())
    End Sub

    ' Closes the report viewer and message boxes the import and the journal voucher show, as a
    ' user would.
    Private Class ScreenCloser
        Implements IDisposable
        Private ReadOnly tmr As New System.Windows.Forms.Timer With {.Interval = 200}
        Private ReadOnly screen As Form
        ' The row double-clicked in a report selection (option box); closed unanswered when below 0.
        Friend OptionRow As Integer = -1
        ' Reads each screen before it is closed.
        Friend Seen As Action(Of Form)

        Sub New(ByVal fScreen As Form)
            screen = fScreen
            AddHandler tmr.Tick, AddressOf Tick
            tmr.Start()
        End Sub

        Private Sub Tick(sender As Object, e As EventArgs)
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If f Is screen OrElse Not f.Visible OrElse f Is moddata.FPBarForm Then Continue For
                If TypeOf f Is FormOptionBox AndAlso OptionRow >= 0 Then
                    Dim lv As ListView = CType(f, FormOptionBox).ListView1
                    lv.Items(OptionRow).Selected = True
                    OptionRow = -1
                    CallPrivate(f, "ListView1_DoubleClick", lv, EventArgs.Empty)
                    Continue For
                End If
                If TypeOf f Is FormMessageBox Then
                    moddata.smMsgBox(1) = Left(Trim(moddata.smMsgBox(3)) & "Y", 1)
                End If
                If Seen IsNot Nothing Then Seen(f)
                f.Close()
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            tmr.Stop()
            tmr.Dispose()
        End Sub
    End Class

    ' The screen of menu code sCode, loaded, its calendar month set to December 2024 (or, on the
    ' date-to-date screen, its days from dFrom up to dTo), the rows of sFile imported through its
    ' F6 as a user pastes them (copied from a worksheet); returns the screen.
    Friend Shared Function ImportFile(f As Form, ByVal sFile As String, Optional ByVal dFrom As Date = #12/31/2024#, Optional ByVal dTo As Date = Nothing) As Form
        f.Show()
        Application.DoEvents()
        ' DP1 (the calendar month) is a WithEvents control, so it is reached through its property.
        CType(f.GetType().GetProperty("DP1", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f), DateTimePicker).Value = dFrom
        If dTo <> Nothing Then
            CType(f.GetType().GetProperty("DP2", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f), DateTimePicker).Value = dTo
            CallPrivate(f, "pfunAssignDays")
        End If
        ' The rows copied from a worksheet (Excel copies CRLF rows) are pasted with F6.
        Clipboard.SetText(TestRows(sFile))
        ' The import ends with a note of what was done (a message box), answered as a user would.
        Using c As New ScreenCloser(f)
            CallPrivate(f, "btnf6_Click", f, EventArgs.Empty)
            Application.DoEvents()
        End Using
        Return f
    End Function

    ' The imported records, each split as modUnpack splits it: index n is samRecord(n).
    Private Shared Function Records() As List(Of String())
        Dim l As New List(Of String())
        For Each s As String In moddata.almRecords
            l.Add(Split(" " & moddata.cmChar & s, moddata.cmChar))
        Next
        Return l
    End Function

    ' The imported contracts: the records less the refused (ERROR), SKIP and subtotal rows.
    Private Shared Function ContractRecords() As List(Of String())
        Return Records().Where(Function(r) Not {"ERROR", "SKIP", "SC", "SD", "ST", "GT"}.Contains(UCase(r(1)))).ToList()
    End Function

    ' Each imported bond's premium or discount (field iDeferral: 8 in the effective-interest
    ' record, 4 in the straight-line one) is split between what was recognized up to the month
    ' (25) and what is left (26); the bonds begun before the month recognized some.
    Private Shared Sub AssertBondsAmortized(ByVal iExpected As Integer, ByVal iDeferral As Integer)
        Dim l = Records()
        Assert.Equal(iExpected, l.Count)
        For Each sa In l
            Dim dDeferral As Decimal = Math.Abs(CDec(sa(iDeferral)))
            Dim dRecognized As Decimal = Math.Abs(CDec(sa(25)))
            Dim dLeft As Decimal = Math.Abs(CDec(sa(26)))
            Assert.True(Math.Abs(dDeferral - dRecognized - dLeft) <= 0.01D, sa(30) & ": " & dDeferral & " <> " & dRecognized & " + " & dLeft)
            Assert.True(dRecognized > 0D, sa(30) & " recognized nothing")
        Next
    End Sub

    ' The list's rows, their cells joined by blanks.
    Private Shared Function ListText(f As Form) As String
        Return String.Join(" ", CType(f.Controls.Find("ListView1", True)(0), ListView).Items.Cast(Of ListViewItem)().SelectMany(Function(r) r.SubItems.Cast(Of ListViewItem.ListViewSubItem)()).Select(Function(t) t.Text))
    End Function

    ' The import's note of its refused rows (the results box; the count itself is reset once shown).
    Private Shared Function ImportErrorRows(f As Form) As String
        Return CType(f.GetType().GetProperty("RTB2", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f), RichTextBox).Text
    End Function

    ' The journal voucher of the month's recognition: the posting file is written with the
    ' accounts of the records.
    Private Shared Sub AssertPostingFileWritten(f As Form, ParamArray saAccounts() As String)
        If File.Exists(ModDocVALREREL.smUSCcopyfile) Then File.Delete(ModDocVALREREL.smUSCcopyfile)
        Using c As New ScreenCloser(f)
            CallPrivate(f, "psubF8ThreadSub")
            Application.DoEvents()
        End Using
        Assert.True(File.Exists(ModDocVALREREL.smUSCcopyfile), "no posting file")
        Dim sPosting As String = File.ReadAllText(ModDocVALREREL.smUSCcopyfile)
        For Each sAccount As String In saAccounts
            Assert.Contains(sAccount, sPosting)
        Next
    End Sub

#End Region

#Region "Jobs"

    ' Effective-interest bond portfolio (044): the three good bonds are imported and amortized
    ' as of December 2024; the row whose begin date is no date is refused.
    <Fact>
    Public Sub EffectiveInterestBondPortfolioIsImportedAndAmortized()
        StartScreen("44")
        RunSta(Sub()
                   Dim f As Form = ImportFile(New FormVALREREL44, "Bonds.txt")
                   AssertBondsAmortized(3, 8)
                   Assert.Contains("Error rows count: 1", ImportErrorRows(f))
                   ' The par outstanding in the month is headed "Balance", as the import's summary names it, from the first paste on.
                   Assert.Equal("Balance", CType(f.GetType().GetProperty("ListView1", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f), ListView).Columns(6).Text)
                   ' The trial balance, journal voucher and posting file report (2), as F8 sets it.
                   SetPrivate(f, "bIncludeTheJournal", True)
                   SetPrivate(f, "bIncludeDetail", True)
                   AssertPostingFileWritten(f, "4100", "1500")
                   f.Close()
               End Sub)
    End Sub

    ' Code 044: more good rows pasted than the import maximum (2 here): the import stops there.
    <Fact>
    Public Sub BondImportStopsAtTheMaximumCount()
        StartScreen("44")
        Dim iWas As Integer = ModCustomer.imMaxImport
        ModCustomer.imMaxImport = 2
        Try
            RunSta(Sub()
                       Dim f As Form = ImportFile(New FormVALREREL44, "Bonds.txt")
                       Assert.Equal(2, Records().Count)
                       f.Close()
                   End Sub)
        Finally
            ModCustomer.imMaxImport = iWas
        End Try
    End Sub

    ' Code 074 (opened as the menu opens it): the graph (F11) of the imported bonds gives each
    ' row as many columns as its header, eight amounts from the period's through the weighted EIR.
    <Fact>
    Public Sub CostBasisBondGraphRowsMatchTheirHeader()
        StartScreen("74")
        ' The menu sets 074's record up as 044's.
        ModDocVALREREL.modsubUSCsetSamRecord("44")
        Try
            RunSta(Sub()
                       Dim f As Form = ImportFile(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), "Bonds.txt")
                       Using c As New ScreenCloser(f)
                           PressKey(f, Keys.F11)
                           Application.DoEvents()
                       End Using
                       Dim iColumns As Integer = Split(CStr(ModListView.alGraph(0)), CStr(moddata.cmChar)).Length
                       Assert.Equal(3 + 2, ModListView.alGraph.Count)
                       Assert.All(ModListView.alGraph.Cast(Of String)(), Sub(r) Assert.Equal(iColumns, Split(r, CStr(moddata.cmChar)).Length))
                       f.Close()
                   End Sub)
        Finally
            bmCostBasisRateChangeOkay = False : moddata.bmUseCostBasis = False
        End Try
    End Sub

    ' Straight-line bond portfolio (012): the same file, straight line; the discount bond
    ' of 80,000.00 bought at 96 has a 3,200.00 discount to recognize. 049 imports it the same
    ' way, and its Reports (F8) trial balance report (2) writes the posting file.
    <Fact>
    Public Sub StraightLineBondPortfolioIsImportedAndAmortized()
        StartScreen("12")
        RunSta(Sub()
                   Dim f As Form = ImportFile(New FormVALREREL12, "Bonds.txt")
                   AssertBondsAmortized(3, 4)
                   Dim sa() As String = Records().First(Function(r) r(30).Contains("discount"))
                   Assert.Equal(3200D, CDec(sa(4)))
                   Assert.Contains("Error rows count: 1", ImportErrorRows(f))
                   ' The trial balance, journal voucher and posting file report (2), as F8 sets it.
                   SetPrivate(f, "bIncludeTheJournal", True)
                   SetPrivate(f, "bIncludeDetail", True)
                   AssertPostingFileWritten(f, "4100", "1500")
                   f.Close()
                   ' A bond whose year days (column G) are left blank takes 365; 200 is refused.
                   ' Its ID ends in "*", so no par is weighted and the portfolio shows no rate.
                   f = ImportFile(New FormVALREREL12, "BondsYearDays.txt")
                   Assert.Equal({"365"}, Records().Select(Function(r) r(21)).ToArray())
                   Assert.Contains("Invalid YearDays:200", ImportErrorRows(f))
                   Assert.DoesNotContain("NaN", ListText(f))
                   f.Close()
               End Sub)
        StartScreen("49")
        RunSta(Sub()
                   Dim f As Form = ImportFile(New FormVALREREL49, "Bonds.txt")
                   Assert.Equal(3, Records().Count)
                   ' The list has the keyboard back once the import's notes are answered.
                   Assert.True(CType(f.Controls.Find("ListView1", True)(0), ListView).Focused, "the list does not have the keyboard")
                   ' Copy F3 copies the discount bond's 3,200.00; the list has the keyboard back once its
                   ' question and "Copy complete" note are answered.
                   AssertCopied(f, Sub() TypeKey(Keys.F3), "3,200.00")
                   Assert.True(CType(f.Controls.Find("ListView1", True)(0), ListView).Focused, "the list does not have the keyboard after Copy")
                   AssertReportsPostJournal(f, Sub() PressKey(f, Keys.F8), 1, "4100", "1500")
                   f.Close()
               End Sub)
    End Sub

    ' Deferred revenue, 30-day months (015): each contract's amount is recognized month by
    ' month (recognized + balance = amount); the row whose amount is no number is an ERROR row;
    ' the journal voucher writes the posting file with the SD and SC accounts.
    <Fact>
    Public Sub DeferredRevenueIsRecognizedAndPosted()
        StartScreen("15")
        RunSta(Sub()
                   Dim f As Form = ImportFile(New FormVALREREL15, "Deferrals.txt")
                   Dim l = ContractRecords()
                   Assert.Equal(3, l.Count)
                   For Each sa In l
                       Assert.Equal(CDec(sa(4)), Math.Abs(CDec(sa(25))) + Math.Abs(CDec(sa(26))))
                   Next
                   Assert.Contains(Records(), Function(r) r(1) = "ERROR")
                   AssertPostingFileWritten(f, "2400", "4100")
                   f.Close()
               End Sub)
    End Sub

    ' 015 and 018: the contract pasted below the last SD and SC rows has no subtotal row of its
    ' own, so it keeps the "GL Debit" and "GL Credit" labels, while the contract above them gets
    ' their accounts (DeferralsAfterSubtotals.txt). 018 is pasted with the setting that allows
    ' several worksheets on: only the first pasted row is the header row.
    <Fact>
    Public Sub ContractBelowTheLastSubtotalKeepsTheGLLabels()
        For Each sCode As String In {"15", "18"}
            StartScreen(sCode)
            moddata.bmOkayToImportMultipleWorksheets = (sCode = "18")
            Try
                RunSta(Sub()
                           Dim f As Form = ImportFile(If(sCode = "15", New FormVALREREL15, CType(New FormVALREREL18, Form)), "DeferralsAfterSubtotals.txt")
                           Dim l = ContractRecords()
                           Assert.Equal(2, l.Count)
                           Assert.Contains("2400", l(0)(9))
                           Assert.Contains("4100", l(0)(10))
                           Assert.Equal({"GL Debit", "GL Credit"}, {l(1)(9), l(1)(10)})
                           f.Close()
                       End Sub)
            Finally
                moddata.bmOkayToImportMultipleWorksheets = False
            End Try
        Next
    End Sub

    ' 015 with the NORRATRA journal upload: the import builds the graph values and gives the
    ' contracts the SD and SC rows' accounts.
    <Fact>
    Public Sub NorraTraImportBuildsTheGraphValues()
        StartScreen("15")
        RunSta(Sub()
                   Dim f As Form = ImportFile(New FormVALREREL15NorraTra, "Deferrals.txt")
                   Assert.Equal(3 + 2, ModListView.alGraph.Count)
                   Dim l = ContractRecords()
                   Assert.Equal(3, l.Count)
                   Assert.All(l, Sub(r) Assert.Contains("2400", r(9)))
                   f.Close()
               End Sub)
    End Sub

    ' Deferred income with long-term to short-term transfers (017): the contracts are
    ' imported and their recognition calculated as of the month.
    <Fact>
    Public Sub DeferredIncomeIsImportedWithItsRecognition()
        StartScreen("17")
        RunSta(Sub()
                   Dim f As Form = ImportFile(New FormVALREREL17, "Deferrals.txt")
                   Dim l = ContractRecords()
                   Assert.Equal(3, l.Count)
                   Assert.True(l.All(Function(r) Math.Abs(CDec(r(25))) > 0D))
                   ' The results box totals the three contracts' deferred amounts.
                   Assert.Contains("Total Deferral: 50,400.00", ImportErrorRows(f))
                   ' A row selected, Copy F3's question answered Cancel: the list has the keyboard back, so F3 is heard again.
                   CType(f.Controls.Find("ListView1", True)(0), ListView).Items(0).Selected = True
                   Using c As New ScreenCloser(f) With {.Seen = Sub(o As Form) moddata.smMsgBox(1) = "C"}
                       TypeKey(Keys.F3)
                       Application.DoEvents()
                   End Using
                   AssertCopied(f, Sub() TypeKey(Keys.F3), "12,000.00")
                   AssertPostingFileWritten(f, "2400", "4100")
                   f.Close()
               End Sub)
    End Sub

    ' Straight line, percentage and units recognition (018): straight-line rows recognize
    ' their amount over the term as of the month.
    <Fact>
    Public Sub StraightLinePercentageUnitsRecognition()
        StartScreen("18")
        RunSta(Sub()
                   Dim f As Form = ImportFile(New FormVALREREL18, "Deferrals.txt")
                   Dim l = ContractRecords()
                   Assert.Equal(3, l.Count)
                   For Each sa In l
                       Assert.Equal(CDec(sa(4)), Math.Abs(CDec(sa(25))) + Math.Abs(CDec(sa(26))))
                   Next
                   AssertPostingFileWritten(f, "2400", "4100")
                   f.Close()
               End Sub)
    End Sub

    ' Date-to-date recognition (020): each row is recognized from its begin date up to its
    ' calculate-to date; the row ending on 02/30/2024 is refused. Calculated for the days of 2024,
    ' both rows are recognized within them: Copy F3, typed once the import's note is answered,
    ' copies the sponsorship's 9,000.00, Reports F2 after the copy's question and note gives the
    ' trial balance (first report) showing it, and after a row's schedule its journal voucher
    ' (second report) posts them.
    <Fact>
    Public Sub DateToDateRecognition()
        StartScreen("20")
        RunSta(Sub()
                   Dim f As Form = ImportFile(New FormVALREREL20New, "DateToDate.txt", #1/1/2024#, #1/1/2025#)
                   Dim l = ContractRecords()
                   Assert.Equal(2, l.Count)
                   ' The function labels show at the top, over the base form's button bar (its
                   ' Escape and F4 answer no click).
                   Dim m As MasterForm = CType(f, MasterForm)
                   Assert.NotSame(m.PanelHelp, f.GetChildAtPoint(New System.Drawing.Point(m.btnEscape.Left + 2, m.btnEscape.Top + 2), GetChildAtPointSkip.Invisible))
                   ' Both ended within 2024: recognized in full, all of it in the days calculated.
                   For Each sa In l
                       Assert.Equal(CDec(sa(4)), Math.Abs(CDec(sa(25))))
                       Assert.Equal(CDec(sa(4)), Math.Abs(CDec(sa(24))))
                   Next
                   AssertCopied(f, Sub() TypeKey(Keys.F3), "9000.00")
                   Dim sTrialBalance As String = ""
                   Using c As New ScreenCloser(f) With {.OptionRow = 0, .Seen = Sub(o As Form) If TypeOf o Is FormReportView Then sTrialBalance = String.Join(" ", CType(o, FormReportView).ListView1.Items.Cast(Of ListViewItem)().SelectMany(Function(r) r.SubItems.Cast(Of ListViewItem.ListViewSubItem)()).Select(Function(t) t.Text))}
                       TypeKey(Keys.F2)
                       Application.DoEvents()
                   End Using
                   Assert.Contains("SD 2400 Deferred revenue Count: 2 12,000.00", sTrialBalance)
                   OpenRowSchedule(f, 0)
                   AssertReportsPostJournal(f, Sub() TypeKey(Keys.F2), 1, "2400", "4100")
                   ' Pasted again for March 2024 on the same screen: the subscription (3,000.00 over
                   ' 90 days, 33.33 a day) recognizes its 31 days, 60 days accumulated to April 1.
                   ImportFile(f, "DateToDate.txt", #3/1/2024#, #4/1/2024#)
                   Dim sa2() As String = ContractRecords().First(Function(r) r(30).Contains("Quarter"))
                   Assert.Equal({1033.23D, 1999.8D, 1000.2D}, {CDec(sa2(24)), CDec(sa2(25)), CDec(sa2(26))})
                   f.Close()
               End Sub)
    End Sub

    ' Effective-interest bond import (013): the coupon rate is kept on each bond, so the 5%
    ' discount bond (80,000.00 at 96, yield 5.92633%) recognizes 48.51 in December 2024 (book
    ' 77,318.18 x 5.92633% / 12 less the 333.33 coupon) and 566.69 in the year; its Reports
    ' (F8) trial balance report (2) writes the posting file.
    <Fact>
    Public Sub EffectiveInterestBondImportKeepsTheCouponRate()
        StartScreen("13")
        RunSta(Sub()
                   Dim f As Form = ImportFile(New FormVALREREL13, "Bonds.txt")
                   Assert.Equal(3, Records().Count)
                   Dim sa() As String = Records().First(Function(r) r(30).Contains("discount"))
                   Assert.Equal(5D, CDec(sa(1)))
                   Assert.Equal(48.51D, CDec(sa(24)))
                   Assert.Equal(566.69D, CDec(sa(25)))
                   Assert.Contains("Error rows count: 1", ImportErrorRows(f))
                   ' Reports (F8), the trial balance report (2), writes the posting file.
                   AssertReportsPostJournal(f, Sub() PressKey(f, Keys.F8), 1, "4100", "1500")
                   f.Close()
                   ' A bond whose year days (column G) are left blank takes 360; 200 is refused.
                   ' Its ID ends in "*", so no par is weighted and the portfolio shows no rate.
                   f = ImportFile(New FormVALREREL13, "BondsYearDays.txt")
                   Assert.Equal({"360"}, Records().Select(Function(r) r(21)).ToArray())
                   Assert.Contains("Invalid YearDays:200", ImportErrorRows(f))
                   Assert.DoesNotContain("NaN", ListText(f))
                   f.Close()
               End Sub)
    End Sub

    ' Straight-line depreciation import (061): cost less salvage over the term in months, as
    ' of December 2024; the journal voucher writes the posting file with the SD and SC accounts.
    <Fact>
    Public Sub DepreciationIsImportedAndPosted()
        StartScreen("61")
        RunSta(Sub()
                   Dim f As Form = ImportFile(New FormVALREREL61, "Depreciation.txt")
                   Dim l = ContractRecords()
                   Assert.Equal(2, l.Count)
                   ' The truck: (36,000.00 - 6,000.00) / 60 = 500.00 a month, twelve months taken.
                   Assert.Equal({500D, 6000D, 30000D}, {CDec(l(0)(24)), CDec(l(0)(25)), CDec(l(0)(26))})
                   AssertPostingFileWritten(f, "6100", "1590")
                   f.Close()
               End Sub)
    End Sub

    ' A subtotal (ST) row between the assets is a total, not an asset: the graph rows the import
    ' builds hold the two assets only.
    <Fact>
    Public Sub DepreciationSubtotalIsNotGraphedAsAnAsset()
        StartScreen("61")
        RunSta(Sub()
                   Dim f As Form = ImportFile(New FormVALREREL61, "DepreciationSubtotals.txt")
                   Assert.Equal(2, ModListView.alGraph.Cast(Of String)().Count(Function(s) s.StartsWith("1" & moddata.cmChar)))
                   f.Close()
               End Sub)
    End Sub

#End Region

#Region "Function keys and labels after an import"

    ' A function label clicked, or a key pressed, as the user does on the screen.
    Private Shared Sub Press(f As Form, ByVal sLabel As String)
        Dim lbl As Label = CType(f.GetType().GetProperty(sLabel, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f), Label)
        Assert.True(lbl.Visible, sLabel & " is not shown")
        CallPrivate(lbl, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    Private Shared Sub PressKey(f As Form, ByVal k As Keys)
        CallPrivate(f, "OnKeyDown", New KeyEventArgs(k))
    End Sub

    ' A key typed as the user types it: the window system hands it to the control that has the
    ' keyboard, so it reaches the screen only when the screen's list (or another of its controls)
    ' has it.
    Friend Shared Sub TypeKey(ByVal k As Keys)
        Dim tXplatUI As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUI")
        Dim h As IntPtr = CType(tXplatUI.GetMethod("GetFocus", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(Nothing, Nothing), IntPtr)
        Dim c As Control = Control.FromHandle(h)
        Assert.True(c IsNot Nothing, "no control has the keyboard")
        CallPrivate(c, "WndProc", Message.Create(h, &H100, New IntPtr(k), IntPtr.Zero))
        Application.DoEvents()
    End Sub

    ' Row iRow double-clicked as the user does: its schedule screen opens and is closed, as with
    ' its Finished F4; sFigure, when given, is among the schedule's months.
    Friend Shared Sub OpenRowSchedule(f As Form, ByVal iRow As Integer, Optional ByVal sFigure As String = "")
        Dim lv As ListView = CType(f.GetType().GetProperty("ListView1", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f), ListView)
        lv.Items(iRow).Selected = True
        Dim bOpened As Boolean = False
        Dim sSchedule As String = ""
        Using c As New ScreenCloser(f) With {.Seen = Sub(o As Form)
                                                         bOpened = bOpened OrElse Not TypeOf o Is FormMessageBox
                                                         If TypeOf o Is FormVALREREL08More Then sSchedule = String.Join(" ", CType(o, FormVALREREL08More).ListView1.Items.Cast(Of ListViewItem)().SelectMany(Function(r) r.SubItems.Cast(Of ListViewItem.ListViewSubItem)()).Select(Function(t) t.Text))
                                                     End Sub}
            CallPrivate(lv, "OnDoubleClick", EventArgs.Empty)
            Application.DoEvents()
        End Using
        Assert.True(bOpened, "no schedule screen opened")
        Assert.Contains(sFigure, sSchedule)
    End Sub

    ' Reports (press) with the journal voucher (row iRow of the report selection) writes the
    ' posting file with the accounts of the records.
    Private Shared Sub AssertReportsPostJournal(f As Form, press As Action, ByVal iRow As Integer, ParamArray saAccounts() As String)
        If File.Exists(ModDocVALREREL.smUSCcopyfile) Then File.Delete(ModDocVALREREL.smUSCcopyfile)
        Using c As New ScreenCloser(f) With {.OptionRow = iRow}
            press()
            Application.DoEvents()
        End Using
        Assert.True(File.Exists(ModDocVALREREL.smUSCcopyfile), "no posting file")
        Dim sPosting As String = File.ReadAllText(ModDocVALREREL.smUSCcopyfile)
        For Each sAccount As String In saAccounts
            Assert.Contains(sAccount, sPosting)
        Next
    End Sub

    ' Copy (press) puts the schedule on the Clipboard.
    Private Shared Sub AssertCopied(f As Form, press As Action, ByVal sFigure As String)
        Clipboard.SetText("nothing")
        Using c As New ScreenCloser(f)
            press()
            Application.DoEvents()
        End Using
        Assert.Contains(sFigure, Clipboard.GetText())
    End Sub

    ' 015 (also 014, 016 and U02): F3 copies the schedule, the annual contract's 1,000.00 of
    ' December 2024 among it; F2's journal voucher writes the posting file. The keys are heard
    ' after a row's schedule screen is opened and closed.
    <Fact>
    Public Sub MonthlyRecognitionKeysCopyAndPost()
        StartScreen("15")
        RunSta(Sub()
                   Dim f As Form = ImportFile(New FormVALREREL15, "Deferrals.txt")
                   OpenRowSchedule(f, 0)
                   AssertCopied(f, Sub() TypeKey(Keys.F3), "1000.00")
                   AssertReportsPostJournal(f, Sub() TypeKey(Keys.F2), 1, "2400", "4100")
                   f.Close()
               End Sub)
    End Sub

    ' 018: the same keys, after a row's schedule.
    <Fact>
    Public Sub StraightLineRecognitionKeysCopyAndPost()
        StartScreen("18")
        RunSta(Sub()
                   Dim f As Form = ImportFile(New FormVALREREL18, "Deferrals.txt")
                   OpenRowSchedule(f, 0)
                   AssertCopied(f, Sub() TypeKey(Keys.F3), "1000.00")
                   AssertReportsPostJournal(f, Sub() TypeKey(Keys.F2), 1, "2400", "4100")
                   f.Close()
               End Sub)
    End Sub

    ' 061: Paste F6 imports, writing its results box on the screen's thread (written from the
    ' paste's worker, it raced the box's painting and ended the program), then Copy F3 and Reports
    ' F2 show and their keys are heard: the truck's 500.00 a month is copied and the journal voucher
    ' (third report) posts; F3 is heard again after the report.
    <Fact>
    Public Sub DepreciationLabelsPasteCopyAndPost()
        StartScreen("61")
        RunSta(Sub()
                   Dim f As Form = ImportFile(New FormVALREREL61, "Depreciation.txt")
                   moddata.almRecords = New ArrayList
                   Dim rtb As RichTextBox = CType(f, FormVALREREL61).RTB2
                   Dim iWorkerWrites As Integer = 0
                   AddHandler rtb.TextChanged, Sub() If rtb.InvokeRequired Then iWorkerWrites += 1
                   Using c As New ScreenCloser(f)
                       Press(f, "LabelF6")
                       Application.DoEvents()
                   End Using
                   Assert.Equal(2, ContractRecords().Count)
                   Assert.Contains("Total OK Records Count: 2", rtb.Text)
                   Assert.Equal(0, iWorkerWrites)
                   OpenRowSchedule(f, 0, "500.00")
                   AssertCopied(f, Sub() TypeKey(Keys.F3), "500.00")
                   AssertReportsPostJournal(f, Sub() TypeKey(Keys.F2), 2, "6100", "1590")
                   AssertCopied(f, Sub() TypeKey(Keys.F3), "500.00")
                   f.Close()
               End Sub)
    End Sub

#End Region

#Region "Rules"

    ' The NET report's payment stream takes every month's full interest accrual (column 17) even
    ' while the interest accrual mode (interest only from the AccrueFrom date in field 13) is on,
    ' and leaves that mode as it found it.
    <Fact>
    Public Sub NetReportingStreamIgnoresTheAccrueFromDate()
        StartScreen("13")
        Dim sa(47) As String
        For i As Integer = 0 To 47
            sa(i) = ""
        Next
        ' A 5% bond of 80,000.00 bought at 76,800.00: a discount (4, 6 "D") of 3,200.00 to defer (8).
        sa(0) = " " : sa(1) = "5.00000" : sa(2) = "80,000.00" : sa(3) = "01/01/2024" : sa(4) = "3,200.00" : sa(5) = "0.00"
        sa(6) = "D" : sa(8) = "3,200.00" : sa(13) = "07/01/2024" : sa(20) = "2" : sa(21) = "360" : sa(22) = "01/01/2029"
        sa(29) = "76,800.00" : sa(36) = "0.00" : sa(38) = "0.00000" : sa(39) = "0.00000" : sa(46) = "0"
        ' Field 40 is the starting coupon the stream puts back into field 1 before each run.
        sa(40) = "5.00000"
        moddata.samRecord = sa
        ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual = True
        Dim alNet As ArrayList = ModVALRERELBondPortfolio.modfunFASBBondPaymentStreamForNETreporting(False, "12/31/2024", "")
        Assert.True(ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual)
        Dim dMarch As Decimal = 0D
        For Each s As String In alNet
            Dim p() As String = Split(s, moddata.cmChar)
            If moddata.modDateYYMM(p(0)) = moddata.modDateYYMM("03/01/2024") Then dMarch = CDec(p(17))
        Next
        Assert.True(dMarch <> 0D, "March (before AccrueFrom) has no interest in the NET stream")
    End Sub

    ' A convertible date later in the purchase month splits that month's days at it: a bond of
    ' 80,000.00 bought 01/15/2024 (16 days on a 360 basis) at 5% turning 7% on 01/20 earns 5 days
    ' at 5% and 11 at 7%.
    <Fact>
    Public Sub ConvertibleDateInThePurchaseMonthSplitsItsDays()
        StartScreen("13")
        Dim sa(moddata.imMaxFields) As String
        For i As Integer = 0 To moddata.imMaxFields
            sa(i) = ""
        Next
        sa(0) = " " : sa(1) = "5.00000" : sa(2) = "80,000.00" : sa(3) = "01/15/2024" : sa(4) = "3,200.00" : sa(5) = "0.00"
        sa(6) = "D" : sa(8) = "3,200.00" : sa(20) = "2" : sa(21) = "360" : sa(22) = "01/15/2029"
        sa(29) = "76,800.00" : sa(36) = "0.00" : sa(37) = "01/20/2024" : sa(38) = "7.00000" : sa(39) = "5.00000" : sa(40) = "5.00000" : sa(46) = "0"
        moddata.samRecord = sa
        Dim alStream As ArrayList = ModFASBConvertibleBonds.modfunFASBConvertibleBondPaymentStream(False, "", "")
        Dim p() As String = Split(CStr(alStream(0)), moddata.cmChar)
        Assert.Equal("01/15/2024", p(0))
        Assert.Equal(226.67D, CDec(p(2)))
    End Sub

    ' Another month chosen after a paste recalculates the pasted rows, not what the clipboard
    ' holds by then (018).
    <Fact>
    Public Sub AnotherMonthRecalculatesThePastedRows()
        StartScreen("18")
        RunSta(Sub()
                   Dim f As Form = ImportFile(New FormVALREREL18, "Deferrals.txt")
                   Clipboard.SetText("Not a record")
                   CType(f.GetType().GetProperty("DP1", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f), DateTimePicker).Value = #1/31/2025#
                   Using c As New ScreenCloser(f)
                       CallPrivate(f, "DP1_CloseUp", f, EventArgs.Empty)
                       Application.DoEvents()
                   End Using
                   Assert.Equal(3, ContractRecords().Count)
                   f.Close()
               End Sub)
    End Sub

    ' Date-to-date: the days run from the begin date up to, not including, the "Calculate TO" date.
    <Fact>
    Public Sub DateToDateDaysExcludeTheToDate()
        StartScreen("20")
        RunSta(Sub()
                   Dim f As New FormVALREREL20New
                   f.Show()
                   Application.DoEvents()
                   f.DP1.Value = New Date(2024, 1, 10)
                   f.DP2.Value = New Date(2024, 4, 10)
                   Assert.Equal(91, CInt(CallPrivate(f, "pfunAssignDays")))
                   Assert.Equal("91", f.TboxCalcDays.Text)
                   f.Close()
               End Sub)
    End Sub

    ' The cross-field checks of an imported deferral: Method 3 needs its Review date, not before
    ' the begin date; Method 1 needs a term; a consistent record passes.
    <Fact>
    Public Sub DeferralCrossFieldChecks()
        StartScreen("15")
        RunSta(Sub()
                   Dim f As New FormVALREREL15
                   Dim sa(30) As String
                   For i As Integer = 0 To 30
                       sa(i) = ""
                   Next
                   sa(0) = " " : sa(3) = "03/01/2024" : sa(4) = "1200.00" : sa(6) = "3" : sa(7) = "0" : sa(19) = "0.00"
                   moddata.samRecord = sa
                   Assert.NotEqual("", CStr(CallPrivate(f, "pfunTestFieldToField")))
                   moddata.samRecord(12) = "02/01/2024"
                   Assert.NotEqual("", CStr(CallPrivate(f, "pfunTestFieldToField")))
                   moddata.samRecord(12) = "02/01/2025"
                   Assert.Equal("", CStr(CallPrivate(f, "pfunTestFieldToField")))
                   moddata.samRecord(6) = "1" : moddata.samRecord(7) = "0"
                   Assert.NotEqual("", CStr(CallPrivate(f, "pfunTestFieldToField")))
                   moddata.samRecord(7) = "12"
                   Assert.Equal("", CStr(CallPrivate(f, "pfunTestFieldToField")))
                   f.Dispose()
               End Sub)
    End Sub

    ' Issue costs (574), opened as the menu opens it (572's screen 72 with the 574 settings, the
    ' screen picked by the menu's modTHRIFTYGetForm, which goes on as 44): a
    ' file of D rows pasted twice is imported both times (the second paste reads the master
    ' numbers the first one kept) and Reports (F8) is shown; 12,000,000.00 at 5% earns 50,000.00
    ' in December 2024. The file's totals follow the rows, the headings name 574's columns and the
    ' trial balance is titled with the month.
    <Fact>
    Public Sub IssueCostDebtIsImportedAgainAndShowsReports()
        StartScreen("44")
        ModDocVALREREL.modsetVALRERELWorkingFileNames("72")
        ModDocVALREREL.smUSCchoice = "72"
        bmVALREREL574 = True : bmVALRERELPar2 = True : bmVALREREL72BusinessVersion = True : bmVALREREL72DoingIssueCosts = True : bmVALREREL72isVALREREL72 = True
        Try
            RunSta(Sub()
                       Dim f As Form = ImportFile(ImportFile(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), "IssueCosts574.txt"), "IssueCosts574.txt")
                       Assert.DoesNotContain("ERROR", ImportErrorRows(f))
                       Dim lv As ListView = CType(f.GetType().GetProperty("ListView1", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f), ListView)
                       Assert.Contains("50,000.00", lv.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "Term loan").SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))
                       ' The C row under it (issue costs) is amortized: December 2024's reduction.
                       Assert.Contains("(1,840.25)", lv.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text.Trim() = "Loan issue costs").SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))
                       ' Under the rows, the file's totals; each heading names the figures under it.
                       Assert.Contains("23,000,000.00", lv.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text.StartsWith("File Total: Debt")).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))
                       ' An import without errors ends with the hint to run the Reconciliation Report.
                       Assert.Contains("For a complete analysis, run the Reconciliation Report", lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                       Assert.Equal({"Prem/Disc", "Dec'2024 Reduction", "Accumulated", "P/D Balance", "Code", "EIR", "Coupon", "Coupon Interest", "Begin Date"}, lv.Columns.Cast(Of ColumnHeader)().Skip(1).Take(9).Select(Function(c) c.Text))
                       Assert.True(CType(f.GetType().GetProperty("LabelF8", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f), Label).Visible)
                       ' Reports F8's trial balance (second row) is titled with the month.
                       Dim sTitle As String = ""
                       Using c As New ScreenCloser(f) With {.OptionRow = 1, .Seen = Sub(o As Form) If TypeOf o Is FormReportView AndAlso sTitle = "" Then sTitle = CType(o, FormReportView).ListView1.Columns(0).Text}
                           TypeKey(Keys.F8)
                           Application.DoEvents()
                       End Using
                       Assert.Equal("Reporting for: Dec'2024 Reduction", sTitle)
                       ' Option 1, the enlarged list, lists the rows (a blank row with one cell threw).
                       Dim saListed As New List(Of String)
                       Using c As New ScreenCloser(f) With {.OptionRow = 0, .Seen = Sub(o As Form) If TypeOf o Is FormReportView Then saListed.AddRange(CType(o, FormReportView).ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))}
                           TypeKey(Keys.F8)
                           Application.DoEvents()
                       End Using
                       Assert.Contains("File Total: Debt Count: 2", saListed)
                       ' Graph F11 heads its amounts by 574's columns: the amount (1), then the month's (2).
                       Dim saGraphed As New List(Of String)
                       Using c As New ScreenCloser(f) With {.Seen = Sub(o As Form) If TypeOf o Is FormGraphInput Then saGraphed.AddRange(CType(o, FormGraphInput).ComboBoxColumn.Items.Cast(Of String)())}
                           TypeKey(Keys.F11)
                           Application.DoEvents()
                       End Using
                       Assert.Equal({"Prem/Disc", "Dec'20 Inc/Exp", "Dec'20 Accumulated", "Dec'20P/D Balance", "P/D Balance"}, saGraphed.Take(5))
                       f.Close()
                   End Sub)
        Finally
            bmVALREREL574 = False : bmVALRERELPar2 = False : bmVALREREL72BusinessVersion = False : bmVALREREL72DoingIssueCosts = False : bmVALREREL72isVALREREL72 = False
            bmVALREREL53IsActive = False : bmCostBasisRateChangeOkay = False : moddata.bmUseCostBasis = False
        End Try
    End Sub

    ' Bonds (072), opened as the menu opens it: after a paste without errors, the enlarged list
    ' (Reports F8, first report) lists each total line once, the screen's note under them left out.
    <Fact>
    Public Sub EnlargedBondListShowsEachTotalOnce()
        StartScreen("44")
        ModDocVALREREL.modsetVALRERELWorkingFileNames("72")
        ModDocVALREREL.smUSCchoice = "72"
        bmVALREREL72isVALREREL72 = True
        Try
            RunSta(Sub()
                       Dim f As Form = ModRENLAVO.modTHRIFTYGetForm("VALREREL")
                       ' The screen opens with its demo note, answered as a user would.
                       Using c As New ScreenCloser(f)
                           f.Show()
                           Application.DoEvents()
                       End Using
                       ImportFile(f, "Bonds72.txt")
                       Assert.DoesNotContain("ERROR", ImportErrorRows(f))
                       Dim saListed As New List(Of String)
                       Using c As New ScreenCloser(f) With {.Seen = Sub(o As Form) If TypeOf o Is FormReportView Then saListed.AddRange(CType(o, FormReportView).ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))}
                           CallPrivate(f, "btnf2_Click", f, EventArgs.Empty)
                           Application.DoEvents()
                       End Using
                       Assert.Single(saListed.Where(Function(s) s.StartsWith("Total Discounts")))
                       f.Close()
                   End Sub)
        Finally
            bmVALREREL72isVALREREL72 = False : bmVALREREL53IsActive = False : bmCostBasisRateChangeOkay = False : moddata.bmUseCostBasis = False
        End Try
    End Sub

    ' Compound interest bonds (072 with issue costs, for the CYLEVIA client), opened as the menu
    ' opens it: after a paste without errors, the enlarged list (Reports F2) lists the bonds, the
    ' recap of their GROUP row and the portfolio line.
    <Fact>
    Public Sub CompoundBondListShowsItsTotalLines()
        StartScreen("44")
        ModDocVALREREL.modsetVALRERELWorkingFileNames("72")
        ModDocVALREREL.smUSCchoice = "72"
        bmVALREREL72isVALREREL72 = True : bmVALREREL72DoingIssueCosts = True : modDocVALREREL.bmBondsAreCompoundInterest = True
        ModFASBClients.sFASBClientCode = "CYLEVIA"
        Try
            RunSta(Sub()
                       Dim f As Form = ModRENLAVO.modTHRIFTYGetForm("VALREREL")
                       Assert.IsType(Of FormVALREREL72CyleVia)(f)
                       Using c As New ScreenCloser(f)
                           f.Show()
                           Application.DoEvents()
                       End Using
                       ImportFile(f, "BondsCompound72.txt")
                       Assert.DoesNotContain("ERROR", ImportErrorRows(f))
                       Dim saListed As New List(Of String)
                       Using c As New ScreenCloser(f) With {.Seen = Sub(o As Form) If TypeOf o Is FormReportView Then saListed.AddRange(CType(o, FormReportView).ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))}
                           CallPrivate(f, "btnf2_Click", f, EventArgs.Empty)
                           Application.DoEvents()
                       End Using
                       Assert.Contains("Compound 5% note", saListed)
                       Assert.Contains(saListed, Function(s) s.StartsWith("GROUP Notes: Recap   Count: 2"))
                       Assert.Contains(saListed, Function(s) s.StartsWith("Portfolio   Count: 2"))
                       f.Close()
                   End Sub)
        Finally
            bmVALREREL72isVALREREL72 = False : bmVALREREL72DoingIssueCosts = False : modDocVALREREL.bmBondsAreCompoundInterest = False
            ModFASBClients.sFASBClientCode = ""
            bmVALREREL53IsActive = False : bmCostBasisRateChangeOkay = False : moddata.bmUseCostBasis = False
        End Try
    End Sub

    ' Issue costs (574): a "C" row is a credit, its amounts are made negative before they are
    ' added to the totals; a blank amount stays blank.
    <Fact>
    Public Sub IssueCostCreditRowsAreNegative()
        StartScreen("574")
        RunSta(Sub()
                   Dim f As New FormVALREREL72IssueCostsVALREREL574
                   Dim sa(80) As String
                   For i As Integer = 0 To 80
                       sa(i) = ""
                   Next
                   sa(8) = "1,500.00" : sa(24) = "25.00" : sa(25) = "-300.00"
                   moddata.samRecord = sa
                   CallPrivate(f, "psubMakeSamCreditNegative")
                   Assert.Equal(-1500D, CDec(moddata.samRecord(8)))
                   Assert.Equal(-25D, CDec(moddata.samRecord(24)))
                   Assert.Equal(-300D, CDec(moddata.samRecord(25)))
                   Assert.Equal("", moddata.samRecord(26))
                   f.Dispose()
               End Sub)
    End Sub

#End Region

End Class
