' Loan portfolio screens: each screen, chosen by its code as the calculator menu
' chooses it (ModRENLAVO.modTHRIFTYGetForm "VALREREL"), opens set up: its Load has run, its
' menus are built (what is behind them can be reached) and its help box is filled.
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports RENLAVO

Public Class LoanPortfolioScreensTests

    Friend Shared Function FolderHolding(sRelative As String) As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing
            If File.Exists(Path.Combine(d.FullName, sRelative)) Then Return Path.GetDirectoryName(Path.Combine(d.FullName, sRelative))
            d = d.Parent
        End While
        Throw New FileNotFoundException(sRelative)
    End Function

    ' A scratch copy of data/ made the current folder, with company 1 (PPQ) loaded as the System
    ' Menu leaves it.
    Private Shared Sub PpqWorkFolder()
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-loanscreens-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        For Each sFile As String In Directory.GetFiles(FolderHolding(Path.Combine("data", "System.txt")))
            File.Copy(sFile, Path.Combine(sWork, Path.GetFileName(sFile)))
        Next
        Directory.SetCurrentDirectory(sWork)
        ModCustomer.psubModCustomerReadSystem()
        ModCustomer.psubModCustomerPPQ()
    End Sub

    ' The screen opened for a code: shown, its Load has set bIAmLoaded, its File menu (MainMenu or
    ' the 2019 menu strip) holds the import and exit items, and RTB1 holds the screen's help.
    <Theory>
    <InlineData("141", "", False, "FormVALREREL141")>
    <InlineData("310", "", False, "FormVALREREL310")>
    <InlineData("10", "", True, "FormVALREREL502Retro")>
    <InlineData("10", "", False, "FormVALREREL501Retro")>
    <InlineData("80", "", False, "FormVALREREL80")>
    <InlineData("84", "", False, "FormVALREREL84")>
    <InlineData("84", "ELTALIO", False, "FormVALREREL84ELTALIO")>
    <InlineData("500", "", False, "FormVALREREL500RetroLoans")>
    <InlineData("584", "", False, "FormVALREREL584RetroMCA")>
    <InlineData("99", "", False, "FormVALRERELCompareDirectories")>
    <InlineData("59", "", False, "FormVALREREL59")>
    Public Sub PortfolioScreenOpensWithItsMenusAndHelp(sCode As String, sClient As String, bRetro502 As Boolean, sForm As String)
        PpqWorkFolder()
        Dim sHoldClient As String = ModFASBClients.sFASBClientCode
        Dim bHold501 As Boolean = moddata.bmVALREREL501Retro
        ModFASBClients.sFASBClientCode = sClient
        moddata.bmVALREREL502Retro = bRetro502
        moddata.bmVALREREL501Retro = (sForm = "FormVALREREL501Retro")
        ModDocVALREREL.smUSCchoice = sCode
        Dim f As Form = Nothing
        Try
            f = ModRENLAVO.modTHRIFTYGetForm("VALREREL")
            Assert.Equal(sForm, f.GetType().Name)
            f.Show()
            Application.DoEvents()

            Assert.True(CBool(f.GetType().GetField("bIAmLoaded", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))

            Dim alFileItems As New List(Of String)
            Dim ms As MenuStrip = f.Controls.OfType(Of MenuStrip)().FirstOrDefault()
            If ms IsNot Nothing Then
                alFileItems.AddRange(CType(ms.Items(0), ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem).Select(Function(t) t.Text))
            Else
                alFileItems.AddRange(f.Menu.MenuItems(0).MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text))
            End If
            Assert.Contains("E&xit", alFileItems)
            Assert.Contains(alFileItems, Function(s) s.Contains("&Import") OrElse s.Contains("&Open") OrElse s.Contains("&Excel"))

            Dim rtb As RichTextBox = CType(f.GetType().GetProperty("RTB1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), RichTextBox)
            Assert.True(rtb.Text.Trim().Length > 100, "RTB1 holds no help")
        Finally
            If f IsNot Nothing Then f.Close() : f.Dispose()
            ModFASBClients.sFASBClientCode = sHoldClient
            moddata.bmVALREREL502Retro = False
            moddata.bmVALREREL501Retro = bHold501
        End Try
    End Sub

#Region "Jobs: a portfolio file through the screen's import"

    ' A scratch copy of data/ started as the System Menu starts it, the VALREREL company (18)
    ' current and menu code sCode chosen as FormVALRERELMenu chooses it: its working files, and the
    ' sample record of sSampleCode (the menu loads screen 44's for 80 and 84).
    Friend Shared Sub StartVALREREL(sCode As String, sSampleCode As String)
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-loanjobs-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        For Each sFile As String In Directory.GetFiles(FolderHolding(Path.Combine("data", "System.txt")))
            File.Copy(sFile, Path.Combine(sWork, Path.GetFileName(sFile)))
        Next
        moddata.smPPQdemoMessageHasBeenDisplayed = True
        Assert.True(Global.RENLAVO.My.MyApplication.pfunStartUp(sWork))
        ' The System Menu's Load sizes the report dates the posting file reads.
        ReDim moddata.amCF(14)
        ModListView.alProgressBar = New ArrayList
        ModCustomer.imCompanyNumber = 18
        ModCustomer.psubmodCustomerInitialize()
        ModDocVALREREL.bmUSCcrossapp = False
        ModDocVALREREL.smUSCchoice = sCode
        ModDocVALREREL.modsetVALRERELWorkingFileNames(sCode)
        ModDocVALREREL.modsubUSCsetSamRecord(sSampleCode)
        moddata.alExcelFileNamesAndSheets = New ArrayList
    End Sub

    Friend Shared Function CallPrivate(o As Object, sName As String, ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.IgnoreCase).Invoke(o, args)
    End Function

    ' Windows Forms wants a single-threaded apartment; a step that hangs fails instead.
    Friend Shared Sub RunSta(body As Action)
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

    ' Answers the message boxes and closes the report views the import and the journal voucher
    ' show, as a user would; the texts shown are kept.
    Friend Class ScreenCloser
        Implements IDisposable
        Private ReadOnly tmr As New System.Windows.Forms.Timer With {.Interval = 200}
        Private ReadOnly screen As Form
        Friend ReadOnly Messages As New List(Of String)
        ' The row picked in the report selection (option box); closed unanswered when below 0.
        Friend OptionRow As Integer = -1
        ' The answer to a question box when not its default (e.g. "Y").
        Friend Answer As String = ""

        Sub New(ByVal fScreen As Form)
            screen = fScreen
            AddHandler tmr.Tick, AddressOf Tick
            tmr.Start()
        End Sub

        ' Each screen is answered on its own thread (BeginInvoke): the calculation threads open
        ' theirs, and Mono's X11 back end is not safe across threads.
        Private Sub Tick(sender As Object, e As EventArgs)
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If f Is screen OrElse Not f.Visible OrElse f Is moddata.FPBarForm OrElse Equals(f.Tag, "answered") Then Continue For
                f.Tag = "answered"
                If TypeOf f Is FormOptionBox AndAlso OptionRow >= 0 Then
                    Dim lv As ListView = CType(f, FormOptionBox).ListView1
                    Dim iRow As Integer = OptionRow
                    OptionRow = -1
                    f.BeginInvoke(Sub()
                                      lv.Items(iRow).Selected = True
                                      CallPrivate(f, "ListView1_DoubleClick", lv, EventArgs.Empty)
                                  End Sub)
                    Continue For
                End If
                ' A value asked for (FormGetOneValue) is given as shown, as after Enter.
                If TypeOf f Is FormGetOneValue Then f.BeginInvoke(Sub() f.DialogResult = DialogResult.OK) : Continue For
                If TypeOf f Is FormMessageBox Then Messages.Add(CType(f, FormMessageBox).RTB1.Text)
                If TypeOf f Is FormError Then Messages.Add(moddata.smHelpDescription)
                If TypeOf f Is FormReportView Then Messages.Add(String.Join(vbLf, ModListView.MLV.ToArray()))
                f.BeginInvoke(Sub()
                                  If TypeOf f Is FormMessageBox Then moddata.smMsgBox(1) = Left(Answer & Trim(moddata.smMsgBox(3)) & "Y", 1)
                                  f.Close()
                              End Sub)
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            tmr.Stop()
            tmr.Dispose()
        End Sub
    End Class

    ' The screen shown, its calendar month set, and the portfolio file sFile (tests data) imported
    ' by its own F7 (or press, the key or label that runs it): the file named in its import dialog
    ' is read (ClassOpenAFile) and calculated.
    Friend Shared Sub ImportThroughF7(f As Form, dp As DateTimePicker, ofd As OpenFileDialog, sFile As String, dMonth As Date, Optional press As Action = Nothing)
        f.Show()
        Application.DoEvents()
        dp.Value = dMonth
        ofd.FileName = Path.Combine(FolderHolding(Path.Combine("tests", "RENLAVO.Tests", "data", sFile)), sFile)
        ' The dialog is not shown: the file named in it is taken, as after the user picked it.
        GetType(MasterForm).GetField("bqAskFileImportOpenQuestion", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, False)
        f.GetType().GetField("sExcelReportFileNameOpened", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, ofd.FileName)
        Using c As New ScreenCloser(f)
            If press Is Nothing Then CallPrivate(f, "psubF7") Else press()
            Application.DoEvents()
        End Using
    End Sub

    ' The calculated records, each split as modUnpack splits it: index n is samRecord(n).
    Friend Shared Function Records() As List(Of String())
        Dim l As New List(Of String())
        For Each s As String In moddata.almRecords
            l.Add(Split(" " & moddata.cmChar & s, moddata.cmChar))
        Next
        Return l
    End Function

    ' The journal voucher of the month (F8): the posting file samCompanies(0, 17) is written.
    Friend Shared Function PostingFile(f As Form, sRoutine As String, iOptionRow As Integer, ParamArray args() As Object) As String
        Dim sPosting As String = ModCustomer.samCompanies(0, 17)
        If File.Exists(sPosting) Then File.Delete(sPosting)
        Dim sShown As String
        Using c As New ScreenCloser(f) With {.OptionRow = iOptionRow}
            CallPrivate(f, sRoutine, args)
            Application.DoEvents()
            sShown = String.Join(" / ", c.Messages)
        End Using
        Assert.True(File.Exists(sPosting), "no posting file " & sPosting & ": " & sShown)
        Return File.ReadAllText(sPosting)
    End Function


    ' Each loan of the file is a record whose discount (8) is its face value (2) less its
    ' proceeds (27), split between what is recognized up to the month (25) and what is left (26),
    ' some of it recognized; returns the month's recognition (24) of them all. sResults: the
    ' screen's results box, which tells why a row was left out.
    Friend Shared Function AssertDiscountsAmortized(iExpected As Integer, sResults As String) As Decimal
        Dim l = Records()
        Assert.True(iExpected = l.Count, l.Count & " records: " & sResults)
        Dim dMonth As Decimal = 0
        For Each sa In l
            Assert.Equal(CDec(sa(2)) - CDec(sa(27)), CDec(sa(8)))
            Assert.Equal(CDec(sa(8)), CDec(sa(25)) + CDec(sa(26)))
            Assert.True(CDec(sa(25)) > 0D, sa(30) & " recognized nothing")
            dMonth += CDec(sa(24))
        Next
        Return dMonth
    End Function

    ' Code 080: the discounted-proceeds portfolio Loans80.txt imported by the Open Excel F7 label as of December 2024:
    ' the three loans are amortized, the row whose maturity is no date is reported and left out;
    ' the trial balance's journal voucher (report 2) writes the month's recognition to the posting
    ' file.
    <Fact>
    Public Sub DiscountedProceedsPortfolioIsImportedAndPosted()
        StartVALREREL("80", "44")
        RunSta(Sub()
                   Dim f As New FormVALREREL80
                   ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Loans80.txt", New Date(2024, 12, 31),
                                   Sub() CallPrivate(f.LabelF7, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
                   Dim dMonth As Decimal = AssertDiscountsAmortized(3, f.RTB2.Text)
                   Assert.Contains("Invalid Maturity date: not a date", f.RTB2.Text)
                   ' Reports F8 and Copy F3 are offered once the file is calculated.
                   Assert.True(f.LabelF8.Visible AndAlso f.LabelF3.Visible)
                   Dim sPosting As String = PostingFile(f, "psubF8PrintJournal", 1)
                   Assert.Contains(vbTab & Format(dMonth, "#,##0.00"), sPosting)
                   f.Close()
               End Sub)
    End Sub

    ' Codes 080 and 084: Loans80BlankProceeds.txt as of December 2024: M80-2 (70,000) with a blank
    ' column F after M80-1's 76,000 proceeds is refused for its blank price, not for M80-1's proceeds.
    <Theory>
    <InlineData("80")>
    <InlineData("84")>
    Public Sub DiscountedProceedsRowWithBlankProceedsIsRefusedForItsPrice(sCode As String)
        StartVALREREL(sCode, "44")
        RunSta(Sub()
                   Dim f As Form = ModRENLAVO.modTHRIFTYGetForm("VALREREL")
                   Dim Part = Function(sName As String) f.GetType().GetProperty(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                   ImportThroughF7(f, Part("DP1"), Part("OpenFileDialog1"), "Loans80BlankProceeds.txt", New Date(2024, 12, 31),
                                   Sub() CallPrivate(Part("LabelF7"), "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
                   Assert.Contains("Invalid Column F Price: ", Part("RTB2").Text)
                   Assert.DoesNotContain("exceeds", Part("RTB2").Text)
                   f.Close()
               End Sub)
    End Sub

    ' Code 084: the indexed-rate screen solves each loan's effective rate from its proceeds: the
    ' same portfolio is amortized and posted as on screen 080, through the labels the import
    ' shows: Reports F8 (trial balance, journal voucher, posting file) and Copy F3.
    <Fact>
    Public Sub IndexedRatePortfolioIsImportedAndPosted()
        StartVALREREL("84", "44")
        RunSta(Sub()
                   Dim f As New FormVALREREL84
                   ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Loans80.txt", New Date(2024, 12, 31),
                                   Sub() CallPrivate(f.LabelF7, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
                   Dim dMonth As Decimal = AssertDiscountsAmortized(3, f.RTB2.Text)
                   Assert.Contains("Invalid Maturity date: not a date", f.RTB2.Text)
                   Assert.True(f.LabelF8.Visible AndAlso f.LabelF3.Visible)
                   Dim sPosting As String = PostingFile(f, "LabelF_MouseUp", 1, f.LabelF8, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                   Assert.Contains(vbTab & Format(dMonth, "#,##0.00"), sPosting)
                   Clipboard.SetText("nothing")
                   Using c As New ScreenCloser(f)
                       CallPrivate(f.LabelF3, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                   End Using
                   Assert.Contains(Records()(0)(30), Clipboard.GetText())
                   f.Close()
               End Sub)
    End Sub

    ' Code 084: Loans84.txt as of December 2026, its third loan beginning on 02/30/2026: K80-1
    ' (80,000 bought for 76,000 over 2026-2027) gets the rate 080 gives it and December's
    ' recognition, the bad row is listed as an error.
    <Fact>
    Public Sub IndexedRatePortfolioListsItsErrorRow()
        StartVALREREL("84", "44")
        RunSta(Sub()
                   ' Opened as the menu opens it: with the multiple-fee import on.
                   Dim f As FormVALREREL84 = CType(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), FormVALREREL84)
                   ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Loans84.txt", New Date(2026, 12, 31))
                   Dim rows = f.ListView1.Items.Cast(Of ListViewItem)().Select(Function(r) String.Join("|", r.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))).ToList()
                   Assert.True(rows.Any(Function(r) r.StartsWith("K80-1|2.56741|") AndAlso r.Contains("|166.47|")), String.Join(vbLf, rows))
                   Assert.Contains(rows, Function(r) r.StartsWith("Error"))
                   f.Close()
               End Sub)
    End Sub

    ' Code 084: the investor report of investors 1 and 2 for December 2026: loan LoanQ1 owned
    ' 60/40 and loan LoanQ2 owned by investor 2 alone are two records, LoanQ2 not merged into LoanQ1.
    <Fact>
    Public Sub InvestorReportKeepsALoanOfTheSecondInvestorApart()
        StartVALREREL("84", "44")
        RunSta(Sub()
                   Dim f As New FormVALREREL84
                   ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Loans84.txt", New Date(2026, 12, 31))
                   ModFASBClients.alVALREREL80InvestorSam = New ArrayList
                   ModFASBClients.alVALREREL80InvestorRenewals = New ArrayList
                   For Each sLoan As String In {"LoanQ1|60|40", "LoanQ2||100"}
                       Dim sa(35) As String
                       Dim saLoan() As String = sLoan.Split("|"c)
                       sa(0) = saLoan(0) : sa(31) = saLoan(1) : sa(32) = saLoan(2)
                       moddata.samRecord(27) = "1,000.00"
                       Assert.Equal("", ModVALREREL84.pfunModVALREREL84GetInvestorPortions(True, Join(sa, moddata.cmChar), saLoan(0), "12/01/2026", "12/31/2027", 900, 100, 0, 1000, ""))
                   Next
                   f.GetType().GetField("sInvestorNumberString", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, "1" & moddata.cmChar & "2")
                   f.GetType().GetField("dVALREREL80InvestorReportPeriod", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, 1.0)
                   Dim sReport As String
                   Using c As New ScreenCloser(f)
                       CallPrivate(f, "psubThreadForInvestorReportSub")
                       Application.DoEvents()
                       sReport = String.Join(vbLf, c.Messages)
                   End Using
                   Assert.Contains("Total count=2" & vbTab, sReport)
                   f.Close()
               End Sub)
    End Sub

    ' Code 082: the indexed-rate choice opens the 080 screen (ModRENLAVO) for notes with a coupon:
    ' X82-1, 80,000 at 5% bought for 76,000 over 2026-2027, yields 7.70559 and recognizes 165.97
    ' in December 2026 beside its 333.33 interest; Reports and Copy are offered.
    <Fact>
    Public Sub IndexedRateNotesAreAmortizedOnThe080Screen()
        StartVALREREL("82", "44")
        Try
            RunSta(Sub()
                       Dim f As FormVALREREL80 = CType(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), FormVALREREL80)
                       ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Indexed82.txt", New Date(2026, 12, 31))
                       Dim rows = f.ListView1.Items.Cast(Of ListViewItem)().Select(Function(r) String.Join("|", r.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))).ToList()
                       Assert.True(rows.Any(Function(r) r.StartsWith("X82-1|7.70559|") AndAlso r.Contains("|165.97|") AndAlso r.Contains("|333.33|")), String.Join(vbLf, rows))
                       Assert.True(f.LabelF8.Visible AndAlso f.LabelF3.Visible)
                       f.Close()
                   End Sub)
        Finally
            ModFASBClients.bmVALREREL80isVALREREL82 = False
        End Try
    End Sub

    ' Code 059: one record pasted by Paste F6 as Excel copies it: B59-1, 5,000,000 at 5% bought at
    ' 98 over 2024-2028 (360 days) yields 5.45796%, so January 2024 earns 22,286.67 on 4,900,000
    ' against its 20,833.33 coupon and recognizes 1,453.34; Copy Schedule F3 copies the schedule.
    <Fact>
    Public Sub OneRecordIsPastedAndItsScheduleCopied()
        StartVALREREL("59", "59")
        RunSta(Sub()
                   Dim f As New FormVALREREL59
                   f.Show()
                   Application.DoEvents()
                   Clipboard.SetDataObject(Join({"ID", "Par", "Purchase", "Maturity", "Rate", "Price", "Days"}, vbTab) & vbCrLf & Join({"B59-1", "5000000", "01/01/2024", "12/31/2028", "5", "98", "360"}, vbTab) & vbCrLf)
                   Using c As New ScreenCloser(f)
                       CallPrivate(f, "OnKeyDown", New KeyEventArgs(Keys.F6))
                       Assert.Equal("5.45796", moddata.samRecord(16))
                       CallPrivate(f, "OnKeyDown", New KeyEventArgs(Keys.F3))
                       Assert.Contains(Join({"Jan'2024", "20,833.33", "20,833.33", "1,453.34", "22,286.67", "5,000,000.00", "98,546.66", "4,901,453.34"}, vbTab), Clipboard.GetText())
                       f.Close()
                   End Using
               End Sub)
    End Sub

    ' Code 084 (client ELTALIO): the investor layout (columns through X, column E the share owned):
    ' a loan owned 80% is taken at 80% of its face value and proceeds; amortized and posted by the
    ' Reports F8 label the import shows.
    <Fact>
    Public Sub EltaLioPortfolioIsTakenAtTheShareOwned()
        Dim sHold As String = ModFASBClients.sFASBClientCode
        StartVALREREL("84", "44")
        ModFASBClients.sFASBClientCode = "ELTALIO"
        Try
            RunSta(Sub()
                       Dim f As New FormVALREREL84ELTALIO
                       ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Loans84ELTALIO.txt", New Date(2024, 12, 31))
                       Dim dMonth As Decimal = AssertDiscountsAmortized(3, f.RTB2.Text)
                       Dim sa() As String = Records().First(Function(r) r(30) = "E84-2")
                       Assert.Equal(80000D, CDec(sa(2)))
                       Assert.Equal(77600D, CDec(sa(27)))
                       Dim sPosting As String = PostingFile(f, "LabelF_MouseUp", 1, f.LabelF8, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                       Assert.Contains(vbTab & Format(dMonth, "#,##0.00"), sPosting)
                       f.Close()
                   End Sub)
        Finally
            ModFASBClients.sFASBClientCode = sHold
        End Try
    End Sub

    ' Code 500: the retrospective loans Loans500.txt (each loan with its MONTH, SCHEDULE and
    ' PAYMENTS rows) imported by F7 as of April 2024: each loan's term runs begin to maturity, its
    ' schedule is worked out in the Excel formulas and the discount (par less price) is split
    ' between what is recognized and what is left; the month's recognition is posted.
    <Fact>
    Public Sub RetrospectiveLoansAreWorkedOutInTheirWorkbook()
        StartVALREREL("500", "500")
        ModFASB.bmVALREREL72BusinessVersion = True
        ModFASB.bmVALREREL72IsOmnibus = True
        Try
            RunSta(Sub()
                       Dim f As New FormVALREREL500RetroLoans
                       ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Loans500.txt", New Date(2024, 4, 30))
                       Dim l = Records()
                       Assert.True(2 = l.Count, f.RTB2.Text)
                       Dim sa() As String = l.First(Function(r) r(30) = "R500-1")
                       Assert.Equal("84", sa(72))
                       Assert.Equal(20000D, CDec(sa(8)))
                       Assert.Equal(CDec(sa(8)), CDec(sa(25)) + CDec(sa(26)))
                       Assert.NotEqual(0D, CDec(sa(24)))
                       Dim dMonth As Decimal = l.Sum(Function(r) CDec(r(24)))
                       Assert.Contains("Apr'2024 recognition: " & Format(dMonth, "#,##0.00"), f.RTB2.Text)
                       Dim sPosting As String = PostingFile(f, "psubF8PrintJournal", 1)
                       Assert.True(sPosting.Contains(vbTab & Format(Math.Abs(dMonth), "0.00")), sPosting)
                       f.Close()
                   End Sub)
        Finally
            ModFASB.bmVALREREL72BusinessVersion = False
            ModFASB.bmVALREREL72IsOmnibus = False
        End Try
    End Sub

    ' Code 502: the Presets file's field 4 "F" turns "display expense as (negative)" off for the
    ' next import; any other value leaves it on.
    <Fact>
    Public Sub Retro502PresetsChooseHowExpenseIsShown()
        StartVALREREL("10", "10")
        moddata.bmVALREREL502Retro = True
        Try
            RunSta(Sub()
                       For Each s As String In {"F", ""}
                           moddata.samRecord(2) = "1" : moddata.samRecord(3) = "" : moddata.samRecord(4) = s
                           moddata.modDatasubSaveAnyFileNew(ModDocVALREREL.smVALRERELPresets, "Input Data", New ArrayList From {moddata.modPack()}, True)
                           Using f As New FormVALREREL502Retro
                               CallPrivate(f, "psubRefreshInput")
                               Assert.Equal(s <> "F", CBool(f.GetType().GetField("bDisplayExpenseAsNegative", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                           End Using
                       Next
                   End Sub)
        Finally
            moddata.bmVALREREL502Retro = False
        End Try
    End Sub

    ' Code 500: the Presets file's field 6 "T", saved by File, "Spreadsheet row number: Append to
    ' description", turns the row numbers on when the screen opens again; "F" leaves them off.
    <Fact>
    Public Sub Retro500PresetsKeepTheRowNumberChoice()
        StartVALREREL("500", "500")
        RunSta(Sub()
                   For Each s As String In {"T", "F"}
                       moddata.samRecord(2) = "1" : moddata.samRecord(3) = "T" : moddata.samRecord(4) = "T" : moddata.samRecord(5) = "T" : moddata.samRecord(6) = s
                       moddata.modDatasubSaveAnyFileNew(ModDocVALREREL.smVALRERELPresets, "Input Data", New ArrayList From {moddata.modPack()}, True)
                       Using f As New FormVALREREL500RetroLoans
                           CallPrivate(f, "psubRefreshInput")
                           Assert.Equal(s = "T", CBool(f.GetType().GetField("bAppendRowNumber", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                       End Using
                   Next
               End Sub)
    End Sub

    ' Code 500: a loan not started by the month asked for, or matured before it, is imported with
    ' the balances of its loan row or its last month (T500-2: 2,160,000 from 07/2024 to 06/2027).
    <Theory>
    <InlineData(2024, 3, 2160000)>
    <InlineData(2027, 12, 0)>
    Public Sub RetrospectiveLoanBeforeItsStartOrAfterItsMaturityIsImported(iYear As Integer, iMonth As Integer, dPool As Integer)
        StartVALREREL("500", "500")
        ModFASB.bmVALREREL72BusinessVersion = True
        ModFASB.bmVALREREL72IsOmnibus = True
        Try
            RunSta(Sub()
                       Dim f As New FormVALREREL500RetroLoans
                       ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Loans500Yields.txt", New Date(iYear, iMonth, Date.DaysInMonth(iYear, iMonth)))
                       Dim sa() As String = Records().First(Function(r) r(30) = "T500-2")
                       Assert.Equal(CDec(dPool), CDec(sa(42)))
                       f.Close()
                   End Sub)
        Finally
            ModFASB.bmVALREREL72BusinessVersion = False
            ModFASB.bmVALREREL72IsOmnibus = False
        End Try
    End Sub

    ' Code 500: a loan whose PAYMENTS row is left off (its SCHEDULE row the file's last line) is
    ' imported.
    <Fact>
    Public Sub RetrospectiveLoanWithoutPaymentsRowIsImported()
        StartVALREREL("500", "500")
        ModFASB.bmVALREREL72BusinessVersion = True
        ModFASB.bmVALREREL72IsOmnibus = True
        Try
            RunSta(Sub()
                       Dim f As New FormVALREREL500RetroLoans
                       ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Loans500NoPayments.txt", New Date(2026, 12, 31))
                       Assert.True(1 = Records().Count, f.RTB2.Text)
                       f.Close()
                   End Sub)
        Finally
            ModFASB.bmVALREREL72BusinessVersion = False
            ModFASB.bmVALREREL72IsOmnibus = False
        End Try
    End Sub

    ' Code 500: T500-1 of Loans500Yields.txt with a PAYMENTS row that holds only its first three
    ' months (Loans500ShortPayments.txt) is imported: the months past the list have no payment.
    <Fact>
    Public Sub RetrospectiveLoanIsImportedWithAShortPaymentsList()
        StartVALREREL("500", "500")
        ModFASB.bmVALREREL72BusinessVersion = True
        ModFASB.bmVALREREL72IsOmnibus = True
        Try
            RunSta(Sub()
                       Dim f As New FormVALREREL500RetroLoans
                       ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Loans500ShortPayments.txt", New Date(2026, 12, 31))
                       Assert.True(Records().Exists(Function(r) r(30) = "T500-1"), f.RTB2.Text)
                       f.Close()
                   End Sub)
        Finally
            ModFASB.bmVALREREL72BusinessVersion = False
            ModFASB.bmVALREREL72IsOmnibus = False
        End Try
    End Sub

    ' Code 500: Loans500Yields.txt as of December 2026: T500-1 (1,200,000 at 5% bought at 98, 20,000
    ' a month over 2024-2028) yields what its price and its principal and interest give (a monthly
    ' 0.48902%, 6.02872% a year) and recognizes 339.77 in December; its label Copy F3 copies the list.
    <Fact>
    Public Sub RetrospectiveLoanYieldIsThatOfItsPriceAndPayments()
        StartVALREREL("500", "500")
        ModFASB.bmVALREREL72BusinessVersion = True
        ModFASB.bmVALREREL72IsOmnibus = True
        Try
            RunSta(Sub()
                       Dim f As New FormVALREREL500RetroLoans
                       ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Loans500Yields.txt", New Date(2026, 12, 31))
                       Dim sa() As String = Records().First(Function(r) r(30) = "T500-1")
                       Assert.Equal("6.02872", sa(16))
                       Assert.Equal(339.77D, CDec(sa(24)))
                       Assert.True(f.LabelF8.Visible AndAlso f.LabelF3.Visible)
                       Clipboard.SetText("nothing")
                       Using c As New ScreenCloser(f)
                           CallPrivate(f.LabelF3, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                       End Using
                       Assert.Contains("339.77", Clipboard.GetText())
                       f.Close()
                   End Sub)
        Finally
            ModFASB.bmVALREREL72BusinessVersion = False
            ModFASB.bmVALREREL72IsOmnibus = False
        End Try
    End Sub

    ' Code 099: "Compare 2 directories" takes the list pasted on it: the PDF to write, the line of
    ' its last page and the pictures to put before that page; its worker routine builds the PDF, a
    ' page a picture sized to it, then the page with the line. The routine is run on the screen's
    ' thread: run as a worker it ends the program when the finished PDF cannot be opened, and this
    ' machine has no PDF viewer (the one error of opening it is answered).
    <Fact>
    Public Sub CompareDirectoriesPastesItsListIntoAPdf()
        StartVALREREL("99", "99")
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "renlavo-compare-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Dim sPicture As String = Path.Combine(sDir, "Page1.png")
        Using bmp As New System.Drawing.Bitmap(200, 100)
            bmp.Save(sPicture, System.Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim sPdf As String = Path.Combine(sDir, "Marketing.pdf")
        ' Paths are written with "\" as the program writes them: one without is taken from the
        ' program's marketing folder.
        Dim sList As String = Join({sPdf.Replace("/", "\"), "Compare 2 directories", sPicture.Replace("/", "\")}, vbCrLf)
        Dim sShown As String = ""
        RunSta(Sub()
                   Dim f As New FormVALRERELCompareDirectories
                   f.Show()
                   Application.DoEvents()
                   Clipboard.SetDataObject(sList)
                   Using c As New ScreenCloser(f)
                       Assert.True(CBool(CallPrivate(f, "pfunPasteData")), f.RTB2.Text)
                       CallPrivate(f, "psubF6ThreadForBonds")
                       Application.DoEvents()
                       sShown = String.Join(" / ", c.Messages)
                   End Using
                   f.Close()
               End Sub)
        Assert.True(File.Exists(sPdf), "no PDF: " & sShown)
        Dim doc As PdfSharp.Pdf.PdfDocument = PdfSharp.Pdf.IO.PdfReader.Open(sPdf, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
        Assert.Equal(2, doc.PageCount)
        Assert.Equal(275.0, doc.Pages(0).Width.Point)
    End Sub

#End Region

    ' Code 040: Omnibus40.txt (Start Jan 2026) imported by Open Excel (F7) as of March 2026: P40-2,
    ' 200,000 at 4% bought at 98 on 01/01/2025, carries 2025's stream (730.64 recognized) into its
    ' start and recognizes 64.02 in March, 915.84 in all.
    <Fact>
    Public Sub OmnibusPackageIsImportedAndCalculated()
        StartVALREREL("40", "40")
        RunSta(Sub()
                   Dim f As FormVALREREL40Omnibus = CType(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), FormVALREREL40Omnibus)
                   ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Omnibus40.txt", New Date(2026, 3, 31))
                   Dim rows = f.ListView1.Items.Cast(Of ListViewItem)().Select(Function(r) String.Join("|", r.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))).ToList()
                   Assert.True(rows.Any(Function(r) r.StartsWith("P40-2|4.44685|") AndAlso r.Contains("|64.02|915.84|")), f.RTB2.Text & String.Join(vbLf, rows))
                   f.Close()
               End Sub)
    End Sub

    ' Code 140: the Omnibus screen with paydowns entered as balances: Omnibus140.txt's package
    ' (through column AF) is paid down to a 90,000 balance on February 15 and recognizes 67.95 in
    ' December 2026, its EIR solved again after the paydown.
    <Fact>
    Public Sub OmnibusPaydownBalancesAreImported()
        StartVALREREL("140", "40")
        RunSta(Sub()
                   Dim f As FormVALREREL40Omnibus = CType(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), FormVALREREL40Omnibus)
                   ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Omnibus140.txt", New Date(2026, 12, 31))
                   Dim rows = f.ListView1.Items.Cast(Of ListViewItem)().Select(Function(r) String.Join("|", r.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))).ToList()
                   Assert.True(rows.Any(Function(r) r.StartsWith("P140-1|6.16454|5,000.00|67.95|1,292.94|3,707.06|90,000.00|")), f.RTB2.Text & String.Join(vbLf, rows))
                   f.Close()
               End Sub)
    End Sub

    ' Code 040: Omnibus40.txt imported by the Open Excel label (F7) as of December 2026 shows Reports
    ' F8 and New Year F3; the F8 key's trial balance stream posts the month's 141.69 recognition.
    <Fact>
    Public Sub OmnibusReportsKeyPostsTheMonth()
        StartVALREREL("40", "40")
        RunSta(Sub()
                   Dim f As FormVALREREL40Omnibus = CType(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), FormVALREREL40Omnibus)
                   ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Omnibus40.txt", New Date(2026, 12, 31), Sub() CallPrivate(f, "LabelF_MouseUp", f.LabelF7, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
                   Assert.True(f.LabelF8.Visible AndAlso f.LabelF3.Visible)
                   Dim sPosting As String = PostingFile(f, "OnKeyDown", 1, New KeyEventArgs(Keys.F8))
                   Assert.Contains(vbTab & "141.69", sPosting)
                   f.Close()
               End Sub)
    End Sub

    ' Code 040: the Reports label's cash flow projection (report 9, 12 months asked) pays P40-1's
    ' 100,000 at 5% off over its 48 remaining months at 2,302.93 a month.
    <Fact>
    Public Sub OmnibusReportsLabelProjectsTheCashFlow()
        StartVALREREL("40", "40")
        RunSta(Sub()
                   Dim f As FormVALREREL40Omnibus = CType(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), FormVALREREL40Omnibus)
                   ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Omnibus40.txt", New Date(2026, 12, 31))
                   Using c As New ScreenCloser(f) With {.OptionRow = 9}
                       CallPrivate(f, "LabelF_MouseUp", f.LabelF8, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                       Application.DoEvents()
                       Assert.Contains("2,302.93", String.Join(vbLf, c.Messages))
                   End Using
                   f.Close()
               End Sub)
    End Sub

    ' Code 040: New Year (F3 label), answered Yes, writes the next worksheet: Start January 2027 in
    ' A2 and P40-1 with its December book value 95,880.91 as its new Start value; also when the
    ' worksheet's row 2 holds only its Start cell (Omnibus40ShortRow2.txt).
    <Theory>
    <InlineData("Omnibus40.txt")>
    <InlineData("Omnibus40ShortRow2.txt")>
    Public Sub OmnibusNewYearLabelWritesTheNextWorksheet(sFile As String)
        StartVALREREL("40", "40")
        RunSta(Sub()
                   Dim f As FormVALREREL40Omnibus = CType(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), FormVALREREL40Omnibus)
                   ImportThroughF7(f, f.DP1, f.OpenFileDialog1, sFile, New Date(2026, 12, 31))
                   Using c As New ScreenCloser(f) With {.Answer = "Y"}
                       CallPrivate(f, "LabelF_MouseUp", f.LabelF3, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                       Application.DoEvents()
                   End Using
                   Dim sNext() As String = File.ReadAllLines(moddata.modDataFunGetUserFolder(ModDocVALREREL.smUSCcopyfile, True))
                   Assert.StartsWith("StartJan2027" & vbTab, sNext(1))
                   Assert.Equal("95,880.91", Split(sNext.First(Function(r) r.StartsWith("P40-1")), vbTab)(12))
                   f.Close()
               End Sub)
    End Sub

    ' Code 040: Omnibus40.txt imported as of December 2026 (Start Jan 2026) and the report run by a
    ' label's click or its key (sPress, the key's name); the texts shown are returned.
    Friend Shared Function OmnibusDecemberReport(sPress As String, Optional iOptionRow As Integer = -1, Optional sFile As String = "Omnibus40.txt") As String
        Dim sShown As String = ""
        StartVALREREL("40", "40")
        RunSta(Sub()
                   Dim f As FormVALREREL40Omnibus = CType(ModRENLAVO.modTHRIFTYGetForm("VALREREL"), FormVALREREL40Omnibus)
                   ImportThroughF7(f, f.DP1, f.OpenFileDialog1, sFile, New Date(2026, 12, 31))
                   Using c As New ScreenCloser(f) With {.OptionRow = iOptionRow}
                       Dim lbl As Label = CType(f.GetType().GetProperty("Label" & sPress, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(f), Label)
                       Assert.True(lbl.Visible, lbl.Name & " hidden")
                       If sPress = "F5" Then CallPrivate(f, "OnKeyDown", New KeyEventArgs(Keys.F5)) Else CallPrivate(f, "LabelF_MouseUp", lbl, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                       Application.DoEvents()
                       If moddata.pThread IsNot Nothing Then moddata.pThread.Join(TimeSpan.FromMinutes(2))
                       sShown = String.Join(vbLf, c.Messages)
                   End Using
                   f.Close()
               End Sub)
        Return sShown
    End Function

    ' Code 040: Full View (F2 label) shows the list enlarged: P40-2's December 66.19.
    <Fact>
    Public Sub OmnibusFullViewLabelShowsTheList()
        Assert.Contains("P40-2" & moddata.cmChar & "4.44685" & moddata.cmChar & "4,000.00" & moddata.cmChar & "66.19", OmnibusDecemberReport("F2"))
    End Sub

    ' Code 040: Graph (F11 label) opens the graph screen on the packages: their premium/discount
    ' totals -9,000.00; every row has as many columns as the header.
    <Fact>
    Public Sub OmnibusGraphLabelGraphsThePackages()
        OmnibusDecemberReport("F11")
        Assert.Contains(ModListView.alGraph.Cast(Of String)(), Function(r) r.StartsWith("T" & moddata.cmChar) AndAlso r.Contains(moddata.cmChar & "-9,000.00"))
        Dim iColumns As Integer = Split(CStr(ModListView.alGraph(0)), CStr(moddata.cmChar)).Length
        Assert.All(ModListView.alGraph.Cast(Of String)(), Sub(r) Assert.Equal(iColumns, Split(r, CStr(moddata.cmChar)).Length))
    End Sub

    ' Code 040: the Reports label's recognition breakdown (report 3): December's 141.69 all amortized;
    ' imported again with P40-1 paid down 10,000 on December 1 (Omnibus40Paydown.txt), its 487.41 is
    ' 67.95 amortized + 419.46 for the paydown (a tenth of its 4,194.59 discount), the two records
    ' listed once.
    <Fact>
    Public Sub OmnibusReportsLabelBreaksDownTheRecognition()
        Assert.Contains("Total count=2" & moddata.cmChar & "141.69" & moddata.cmChar & "0.00" & moddata.cmChar & "141.69", OmnibusDecemberReport("F8", 3))
        Assert.Contains("Total count=2" & moddata.cmChar & "134.14" & moddata.cmChar & "419.46" & moddata.cmChar & "553.60" & moddata.cmChar & "10,000.00", OmnibusDecemberReport("F8", 3, "Omnibus40Paydown.txt"))
    End Sub

    ' Code 040: the Reports label's list is the Omnibus one (pfunModReportFASBUSC40Questions): its
    ' audit recap (report 13) lists P40-1's twelve months of 2026, 880.91 recognized, all amortized.
    <Fact>
    Public Sub OmnibusReportsLabelRecapsTheYear()
        Dim sShown As String = OmnibusDecemberReport("F8", 13)
        Assert.Contains("     Month 12  Dec'26", sShown)
        Assert.Contains("12 Month Total:" & moddata.cmChar & "880.91" & moddata.cmChar & "0.00" & moddata.cmChar & "880.91", sShown)
    End Sub

End Class
