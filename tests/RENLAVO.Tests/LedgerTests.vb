' General ledger, rentals and leases, LSBO, RTQ and SLQ: the GLQ Record Listing
' (SetupEditGL) and its postings, the GL listing of FormReportGL (MTD, YTD, year ago), the FDS
' Record Listing (SetupEditBELTERA), and the field layouts and rules of ModLSBO, ModRTQ and ModSLQ.
' Each test works on a scratch copy of data/ with the sample company of its application: 5 GLQ,
' 6 FDS, 7 LSQ, 8 RTQ, 9 SLQ.
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports RENLAVO

Public Class LedgerTests

#Region "Set-up"

    Private Shared Function CheckoutFolder(ByVal sFile As String) As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing
            If File.Exists(Path.Combine(d.FullName, sFile)) Then Return d.FullName
            d = d.Parent
        End While
        Throw New FileNotFoundException(sFile)
    End Function

    ' A scratch copy of data/ started as the System Menu starts it, then company iCompany made
    ' current with its field names, as psubDisplayCompany does.
    Private Shared Function StartCompany(ByVal iCompany As Integer) As String
        Dim sRoot As String = CheckoutFolder(Path.Combine("data", "System.txt"))
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-ledger-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        For Each sFile As String In Directory.GetFiles(Path.Combine(sRoot, "data"))
            File.Copy(sFile, Path.Combine(sWork, Path.GetFileName(sFile)))
        Next
        moddata.smPPQdemoMessageHasBeenDisplayed = True
        Assert.True(Global.RENLAVO.My.MyApplication.pfunStartUp(sWork))
        ModListView.alProgressBar = New ArrayList
        ModCustomer.imCompanyNumber = iCompany
        ModCustomer.psubmodCustomerInitialize()
        Select Case moddata.smAPPU
            Case "GLQ"
                ModGL.psubModGLGetFieldNames()
            Case "FDS"
                ModFDSSInew.psubModBELTERAGetFieldNames()
            Case "LSQ"
                ModLSBO.psubModLSBOGetFieldNames()
            Case "RTQ"
                ModRTQ.psubRTQ()
            Case "SLQ"
                ModSLQ.psubSLQ()
        End Select
        Return sWork
    End Function

    Private Shared Function CallPrivate(o As Object, sName As String, ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, args)
    End Function

    Private Shared Sub SetPrivate(o As Object, sName As String, value As Object)
        o.GetType().GetField(sName, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(o, value)
    End Sub

    Private Shared Function GetPrivate(o As Object, sName As String) As Object
        Return o.GetType().GetField(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function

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
        If Not t.Join(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("a screen was left open")
        If err IsNot Nothing Then Throw New Exception(err.ToString())
    End Sub

    Private Shared Function RowOf(lv As ListView, sID As String) As Integer
        For i As Integer = 0 To lv.Items.Count - 1
            If Trim(lv.Items(i).SubItems(1).Text) = sID Then Return i
        Next
        Return -1
    End Function

    ' A timer on the test's thread: a modal screen named sForm gets onScreen at each tick while it
    ' shows (a Close during its Load is not taken), and any message box takes its default answer
    ' (or N).
    Private Shared Function WhenShown(sForm As String, onScreen As Action(Of Form)) As System.Windows.Forms.Timer
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each o As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                     If Not o.Visible Then Continue For
                                     If TypeOf o Is FormMessageBox Then
                                         moddata.smMsgBox(1) = Left(Trim(moddata.smMsgBox(3)) & "N", 1)
                                         CallPrivate(o, "psubclose")
                                     ElseIf o.GetType().Name = sForm Then
                                         onScreen(o)
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Return tmr
    End Function

#End Region

#Region "General-ledger records"

    <Fact>
    Public Sub GlListingDeletesAFlaggedAccountWhenF4UpdatesTheMasterFile()
        Dim sWork As String = StartCompany(5)
        RunSta(Sub()
                   Dim f As New SetupEditGL
                   f.Show()
                   Application.DoEvents()
                   Dim lv As ListView = f.ListView1
                   ' Default and the three sample accounts.
                   Assert.Equal(4, lv.Items.Count)
                   SetPrivate(f, "iRow", RowOf(lv, "4010"))
                   CallPrivate(f, "psubDeleteRecord")
                   Assert.Equal("Delete", lv.Items(RowOf(lv, "4010")).SubItems(0).Text)
                   CallPrivate(f, "psubF4")
                   Application.DoEvents()
               End Sub)
        Dim sMaster As String = File.ReadAllText(Path.Combine(sWork, "Master5.glq"))
        Assert.Contains("Cash in bank", sMaster)
        Assert.Contains("Retained earnings", sMaster)
        Assert.DoesNotContain("Sales", sMaster)
    End Sub

    ' F6 adds an account: the ID dialog (FormGetOneValue) takes 1200, the field screen its
    ' description, and F4 on the listing writes it to the Master File.
    <Fact>
    Public Sub GlListingAddsAnAccountUnderTheIDEnteredInTheIDDialog()
        Dim sWork As String = StartCompany(5)
        RunSta(Sub()
                   Dim f As New SetupEditGL
                   f.Show()
                   Application.DoEvents()
                   Dim bID As Boolean = False
                   Using tmrID As System.Windows.Forms.Timer = WhenShown("FormGetOneValue", Sub(o As Form)
                                                                                                If bID Then Exit Sub
                                                                                                bID = True
                                                                                                CType(o, FormGetOneValue).TextBox1.Text = "1200"
                                                                                                CallPrivate(o, "LabelF4_MouseUp", o, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                                                                            End Sub),
                         tmrFields As System.Windows.Forms.Timer = WhenShown("FieldsGL", Sub(o As Form)
                                                                                             CType(CType(GetPrivate(o, "alBoxes"), ArrayList)(1), TextBox).Text = "Receivables"
                                                                                             CallPrivate(o, "psubF4")
                                                                                         End Sub)
                       CallPrivate(f, "LabelF6_MouseUp", f.LabelF6, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                   End Using
                   Assert.True(bID)
                   Assert.Equal("New", f.ListView1.Items(RowOf(f.ListView1, "1200")).SubItems(0).Text)
                   CallPrivate(f, "psubF4")
                   Application.DoEvents()
               End Sub)
        Dim sAccount As String = File.ReadAllLines(Path.Combine(sWork, "Master5.glq")).Single(Function(l) l.StartsWith("Receivables"))
        Assert.Equal("1200", sAccount.Split(ControlChars.Tab)(29))
    End Sub

    ' F7 on account 1010: FieldsGL posts 250.00 to it with offset 2990; the listing posts the
    ' offset to 2990's balance and history and flags both accounts Edited.
    <Fact>
    Public Sub GlPostingOnTheFieldScreenPostsItsOffsetToTheOffsetAccount()
        Dim sWork As String = StartCompany(5)
        RunSta(Sub()
                   Dim f As New SetupEditGL
                   f.Show()
                   Application.DoEvents()
                   Dim lv As ListView = f.ListView1
                   SetPrivate(f, "iRow", RowOf(lv, "1010"))
                   Using tmr As System.Windows.Forms.Timer = WhenShown("FieldsGL", Sub(o As Form)
                                                                                      Dim fields As FieldsGL = CType(o, FieldsGL)
                                                                                      fields.TB1.Text = "02/20/2026"
                                                                                      fields.TB2.Text = "250.00"
                                                                                      fields.TB3.Text = "Transfer"
                                                                                      fields.TB5.Text = "2990"
                                                                                      CallPrivate(o, "psubF4")
                                                                                  End Sub)
                       CallPrivate(f, "psubEditSelectedRecord", 1)
                   End Using
                   Assert.Equal("", ModGL.smLSBOFieldChangeBySystem)
                   Assert.Equal("Edited", lv.Items(RowOf(lv, "1010")).SubItems(0).Text)
                   Dim i As Integer = RowOf(lv, "2990")
                   Assert.Equal("Edited", lv.Items(i).SubItems(0).Text)
                   moddata.modUnpack(CStr(moddata.almRecords(i)))
                   Assert.Equal("-10,250.00", moddata.samRecord(4))
                   CallPrivate(f, "psubF4")
                   Application.DoEvents()
               End Sub)
        Dim sCash As String = File.ReadAllLines(Path.Combine(sWork, "Master5.glq")).Single(Function(l) l.Contains("Cash in bank"))
        Assert.Equal("15,250.00", sCash.Split(ControlChars.Tab)(3))
        Dim saHistory() As String = File.ReadAllLines(Path.Combine(sWork, "GLHID2990.txt"))
        Assert.Equal(2, saHistory.Length)
        Assert.StartsWith("2990" & vbTab & "02/20/2026" & vbTab & "-250.00" & vbTab & "Transfer", saHistory(1))
    End Sub

#End Region

#Region "General-ledger reports"

    <Fact>
    Public Sub GlListingExportsBeginningMtdYtdBalanceAndYearAgoWithTotals()
        Dim sWork As String = StartCompany(5)
        RunSta(Sub()
                   ModCustomer.imReportNumber = 1
                   ModCustomer.bmReportPrinter = False
                   ModCustomer.bEOM = False
                   ModCustomer.samReports(0, 1) = "Trial Balance Listing"
                   ModCustomer.samReports(0, 2) = "READ CW00 SW01 EW01"
                   ' The Report Options screen opens modally, as REPORTSGL opens it; its screen icon,
                   ' clicked as the user clicks it, checks the boxes, runs the reports and closes it.
                   Dim bClicked As Boolean = False
                   Using tmrView As System.Windows.Forms.Timer = WhenShown("FormReportView", Sub(o As Form) o.Close()),
                         tmr As System.Windows.Forms.Timer = WhenShown("FormReportGL", Sub(o As Form)
                                                                                          If bClicked Then Exit Sub
                                                                                          bClicked = True
                                                                                          Dim f As FormReportGL = CType(o, FormReportGL)
                                                                                          f.tboxCalcFrom.Text = "02/01/2026"
                                                                                          f.tboxCalcThru.Text = "02/28/2026"
                                                                                          CallPrivate(f, "LabelCRTRecords_MouseUp", f.LabelCRTRecords, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                                                                      End Sub)
                       Using f As New FormReportGL
                           f.ShowDialog()
                       End Using
                   End Using
                   Assert.True(bClicked)
               End Sub)
        Dim saExport() As String = File.ReadAllLines(Path.Combine(sWork, ModCustomer.samCompanies(0, 15)))
        ' February 2026: 1010 received 10,000.00 in January and 5,000.00 in February.
        Assert.Contains("1010" & vbTab & "Cash in bank" & vbTab & "10,000.00" & vbTab & "5,000.00" & vbTab & "15,000.00" & vbTab & "15,000.00" & vbTab & "0.00", saExport)
        ' Account 2990 carries its balance but no month or year activity.
        Assert.Contains("2990" & vbTab & "Retained earnings" & vbTab & "-10,000.00" & vbTab & "0.00" & vbTab & "0.00" & vbTab & "-10,000.00" & vbTab & "0.00", saExport)
        ' An income account (HiOrder 4) has its year to date in its balance.
        Assert.Contains("4010" & vbTab & "Sales" & vbTab & "0.00" & vbTab & "-5,000.00" & vbTab & "-5,000.00" & vbTab & "-5,000.00" & vbTab & "0.00", saExport)
        Assert.Contains("Total" & vbTab & "3 accounts" & vbTab & "0.00" & vbTab & "0.00" & vbTab & "10,000.00" & vbTab & "0.00" & vbTab & "0.00", saExport)
    End Sub

    <Fact>
    Public Sub GlMonthBalancesCountOnlyPostingsThroughTheReportMonth()
        StartCompany(5)
        ModGL.psubmodGLSaveOneHistory("1010", "1010" & vbTab & "03/05/2026" & vbTab & "700.00" & vbTab & "Next month" & vbTab & "" & vbTab & "4010")
        moddata.modUnpack(CStr(moddata.modDataFunReadAnyFile(ModCustomer.sqFileMaster, "Master File")(1)))
        ModGL.psubModGLSetThreeYears("1010", "02/28/2026")
        Assert.Equal("15,000.00", moddata.samRecord(66))
        Assert.Equal("10,000.00", moddata.samRecord(65))
        Assert.Equal("0.00", moddata.samRecord(64))
        ModGL.psubModGLSetThreeYears("1010", "03/31/2026")
        Assert.Equal("15,700.00", moddata.samRecord(66))
        ' A year before March 2026 nothing had been posted.
        Assert.Equal("0.00", moddata.samRecord(54))
    End Sub

    <Fact>
    Public Sub GlMonthAndYearToDateFollowTheHiOrderAndAccount2990()
        StartCompany(5)
        For i As Integer = 31 To 66
            moddata.samRecord(i) = "0.00"
        Next
        moddata.samRecord(54) = "300.00"
        moddata.samRecord(63) = "1,000.00"
        moddata.samRecord(65) = "1,500.00"
        moddata.samRecord(66) = "1,800.00"
        ' Balance sheet accounts: this month less last month; year to date less the month before
        ' the year began (field 66 less the month number).
        Assert.Equal(300.0, ModGL.pfunModGLgetMTD("1010", "1", "03/31/2026"))
        Assert.Equal(800.0, ModGL.pfunModGLgetYTD("1010", "1", "03/31/2026"))
        Assert.Equal(1500.0, ModGL.pfunModGLgetBOM("1010", "1", "03/31/2026"))
        Assert.Equal(300.0, ModGL.pfunModGLgetYearAgoBalance("1010", "1", "03/31/2026"))
        ' Retained earnings shows no activity and begins at its balance.
        Assert.Equal(0.0, ModGL.pfunModGLgetMTD("2990", "2", "03/31/2026"))
        Assert.Equal(0.0, ModGL.pfunModGLgetYTD("2990", "2", "03/31/2026"))
        Assert.Equal(1800.0, ModGL.pfunModGLgetBOM("2990", "2", "03/31/2026"))
        ' Income accounts: January's month to date is the whole balance, and nothing came before.
        Assert.Equal(1800.0, ModGL.pfunModGLgetMTD("4010", "4", "01/31/2026"))
        Assert.Equal(0.0, ModGL.pfunModGLgetBOM("4010", "4", "01/31/2026"))
        Assert.Equal(300.0, ModGL.pfunModGLgetMTD("4010", "4", "03/31/2026"))
        Assert.Equal(1800.0, ModGL.pfunModGLgetYTD("4010", "4", "03/31/2026"))
    End Sub

#End Region

#Region "Rentals and leases records"

    <Fact>
    Public Sub FdsListingShowsTheClientsUnderTheirFieldNamesWithoutTheInvoiceLabels()
        StartCompany(6)
        RunSta(Sub()
                   Dim f As New SetupEditBELTERA
                   f.Show()
                   Application.DoEvents()
                   Dim lv As ListView = f.ListView1
                   Assert.Equal(2, lv.Items.Count)
                   Dim iName As Integer = -1
                   For i As Integer = 0 To lv.Columns.Count - 1
                       If lv.Columns(i).Text = "Name" Then iName = i
                   Next
                   Assert.True(iName > 1)
                   Assert.Equal("Acme Rentals", lv.Items(RowOf(lv, "1")).SubItems(iName).Text)
                   ' The invoice and maintenance layouts are not in this source.
                   Assert.False(f.LabelF3.Visible)
                   Assert.False(f.LabelMaintenance.Visible)
                   CallPrivate(f, "psubEscape")
                   Application.DoEvents()
               End Sub)
    End Sub

    ' F7 edits a client on the SetUp Edit records screen, which has no posting for these records
    ' and so leaves their fields 4 and 8 (Address, Email) open; F4 there and on the listing writes
    ' the Master File.
    <Fact>
    Public Sub FdsClientEditedOnTheFieldScreenIsSavedByF4()
        Dim sWork As String = StartCompany(6)
        RunSta(Sub()
                   Dim f As New SetupEditBELTERA
                   f.Show()
                   Application.DoEvents()
                   SetPrivate(f, "iRow", RowOf(f.ListView1, "1"))
                   Dim bPostingShown As Boolean = True
                   Dim bAddressOpen As Boolean = False
                   Using tmr As System.Windows.Forms.Timer = WhenShown("FieldsGL", Sub(o As Form)
                                                                                      bPostingShown = CType(o, FieldsGL).PanelPost.Visible
                                                                                      Dim alBoxes As ArrayList = CType(GetPrivate(o, "alBoxes"), ArrayList)
                                                                                      CType(alBoxes(3), TextBox).Text = "Chris Poe"
                                                                                      bAddressOpen = CType(alBoxes(4), TextBox).Enabled
                                                                                      CType(alBoxes(4), TextBox).Text = "1 Elm Street"
                                                                                      CallPrivate(o, "psubF4")
                                                                                  End Sub)
                       CallPrivate(f, "psubEditSelectedRecord", 1)
                   End Using
                   Assert.False(bPostingShown)
                   Assert.True(bAddressOpen)
                   Assert.Equal("Edited", f.ListView1.Items(RowOf(f.ListView1, "1")).SubItems(0).Text)
                   CallPrivate(f, "psubF4")
                   Application.DoEvents()
               End Sub)
        Dim sAcme As String = File.ReadAllLines(Path.Combine(sWork, "Master6.fds")).Single(Function(l) l.Contains("Acme Rentals"))
        Assert.Equal("Chris Poe", sAcme.Split(ControlChars.Tab)(2))
        Assert.Equal("1 Elm Street", sAcme.Split(ControlChars.Tab)(3))
    End Sub

    ' A bad date there: after Field Errors the screen returns to that field (10, Updated), and the
    ' date typed again is saved.
    <Fact>
    Public Sub FieldScreenReturnsToTheBadDateAfterFieldErrors()
        Dim sWork As String = StartCompany(6)
        RunSta(Sub()
                   Dim f As New SetupEditBELTERA
                   f.Show()
                   Application.DoEvents()
                   SetPrivate(f, "iRow", RowOf(f.ListView1, "1"))
                   Dim bBack As Boolean = False
                   Dim bDone As Boolean = False
                   Using tmr As System.Windows.Forms.Timer = WhenShown("FieldsGL", Sub(o As Form)
                                                                                      If bDone Then Exit Sub
                                                                                      bDone = True
                                                                                      Dim alBoxes As ArrayList = CType(GetPrivate(o, "alBoxes"), ArrayList)
                                                                                      CType(alBoxes(10), TextBox).Text = "13/45/2026"
                                                                                      ' The message box it opens is answered on a later tick.
                                                                                      o.BeginInvoke(Sub()
                                                                                                        CallPrivate(o, "psubF4")
                                                                                                        bBack = o.Visible AndAlso GetPrivate(o, "iCurrentBox") Is alBoxes(10)
                                                                                                        CType(alBoxes(10), TextBox).Text = "02/01/2026"
                                                                                                        CallPrivate(o, "psubF4")
                                                                                                    End Sub)
                                                                                  End Sub)
                       CallPrivate(f, "psubEditSelectedRecord", 1)
                   End Using
                   Assert.True(bBack)
                   CallPrivate(f, "psubF4")
                   Application.DoEvents()
               End Sub)
        Dim sAcme As String = File.ReadAllLines(Path.Combine(sWork, "Master6.fds")).Single(Function(l) l.Contains("Acme Rentals"))
        Assert.Equal("02/01/2026", sAcme.Split(ControlChars.Tab)(9))
    End Sub

    ' A value keyed in on a listing whose Master File holds only the Default record: Enter finds
    ' nothing, and the search value is cleared, on the GL and the FDS listing alike.
    <Theory>
    <InlineData(5, "Master5.glq", GetType(SetupEditGL))>
    <InlineData(6, "Master6.fds", GetType(SetupEditBELTERA))>
    Public Sub ListingSearchWithOnlyTheDefaultRecordFindsNothing(iCompany As Integer, sMaster As String, tListing As Type)
        Dim sFile As String = Path.Combine(StartCompany(iCompany), sMaster)
        File.WriteAllLines(sFile, {File.ReadAllLines(sFile)(0)})
        RunSta(Sub()
                   Dim f As SetupEditListing = CType(Activator.CreateInstance(tListing), SetupEditListing)
                   f.Show()
                   Application.DoEvents()
                   Assert.Equal(1, f.ListView1.Items.Count)
                   Using tmr As System.Windows.Forms.Timer = WhenShown("", Nothing)
                       CallPrivate(f, "OnKeyDown", New KeyEventArgs(Keys.X))
                       Assert.StartsWith(" Find:  X", f.lblKeyin.Text)
                       CallPrivate(f, "OnKeyDown", New KeyEventArgs(Keys.Return))
                   End Using
                   Assert.StartsWith(" Keyin ID to find:", f.lblKeyin.Text)
                   CallPrivate(f, "psubEscape")
                   Application.DoEvents()
               End Sub)
    End Sub

#End Region

#Region "LSBO records"

    <Fact>
    Public Sub LsboLayoutZeroesEachFieldByTypeAndRenamesTheDetailLoanFields()
        StartCompany(7)
        Assert.Equal(66, moddata.imMaxFields)
        Assert.Equal(67, Len(moddata.ModsFieldType))
        ' Rates, money and counts start at their zero, the ID blank.
        Assert.Equal("0.00000", moddata.samRecord(21))
        Assert.Equal("0.00", moddata.samRecord(25))
        Assert.Equal("0", moddata.samRecord(35))
        Assert.Equal("", moddata.samRecord(30))
        ' The type digit of field i sits at position i.
        Assert.Equal("6", moddata.ModsFieldType.Substring(21, 1))
        Assert.Equal("3", moddata.ModsFieldType.Substring(25, 1))
        Assert.Equal("2", moddata.ModsFieldType.Substring(24, 1))
        ' The Detail Loans help tells which fields change their names for Detail Loan reporting.
        Assert.NotEqual(moddata.saFName(8), ModLSBO.saFNameDetail(8))
        Assert.Equal(moddata.saFName(25), ModLSBO.saFNameDetail(25))
        ' The sample master file's records fit the layout.
        For Each sRecord As String In moddata.modDataFunReadAnyFile(ModCustomer.sqFileMaster, "Master File")
            moddata.modUnpack(sRecord)
            Assert.Equal(66, UBound(moddata.samRecord))
        Next
    End Sub

#End Region

#Region "RTQ general ledgers"

    ' The System Menu on the RTQ company lists its general ledgers (GL, description, offset,
    ' offset description, RCFile, File#); clicking one makes it current with its report code
    ' names and master file.
    <Fact>
    Public Sub RtqGeneralLedgerPickedOnTheSystemMenuNamesTheReportCodesAndTheMasterFile()
        Dim sWork As String = StartCompany(1)
        File.WriteAllLines(Path.Combine(sWork, "GLNames8.rtq"), {"1010" & vbTab & "Cash" & vbTab & "2990" & vbTab & "Equity" & vbTab & "" & vbTab & "1",
                                                                 "1200" & vbTab & "Receivables" & vbTab & "2990" & vbTab & "Equity" & vbTab & "" & vbTab & "7"})
        RunSta(Sub()
                   Dim f As New FormSystem
                   Try
                       f.Show()
                       Application.DoEvents()
                       f.ListView1.Items(7).Selected = True
                       Application.DoEvents()
                       Dim lv As ListView = f.PanelScreens.Controls.OfType(Of ListView)().Single()
                       Assert.Equal(2, lv.Items.Count)
                       Assert.Equal(1, ModRTQ.imRTQGLNumber)
                       lv.Items(1).Selected = True
                       CallPrivate(f, "LVNew_MouseUp", lv, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                   Finally
                       f.Close()
                       f.Dispose()
                   End Try
               End Sub)
        Assert.Equal(7, ModRTQ.imRTQGLNumber)
        Assert.Equal("ReportCodeA", moddata.saFName(6))
        Assert.Equal("Purpose Code", moddata.saFName(9))
        Assert.EndsWith("Master8-7.rtq", ModCustomer.sqFileMaster)
        Assert.EndsWith("TempMaster8-7.rtq", ModRTQ.sqFileTemp)
        Assert.True(File.Exists(ModSLQ.smSLQReportCodeFileName))
    End Sub

    <Fact>
    Public Sub RtqWarningAmountIsTheExcessOverALimitOfTheSameSign()
        Assert.Equal("500.00", ModRTQ.modfunRTQGetWarningAmount("1,500.00", "1,000.00"))
        Assert.Equal("500.00", ModRTQ.modfunRTQGetWarningAmount("-1,500.00", "-1,000.00"))
        Assert.Equal("0.00", ModRTQ.modfunRTQGetWarningAmount("900.00", "1,000.00"))
        Assert.Equal("0.00", ModRTQ.modfunRTQGetWarningAmount("1,500.00", "-1,000.00"))
        Assert.Equal("0.00", ModRTQ.modfunRTQGetWarningAmount("1,500.00", "0.00"))
    End Sub

#End Region

#Region "SLQ records"

    <Fact>
    Public Sub SlqReportCodeNamesComeFromTheCompanyFileOrItsDefaults()
        StartCompany(9)
        ' No names file yet: six defaults are written and used.
        Assert.True(File.Exists(ModSLQ.smSLQReportCodeFileName))
        Assert.Equal("ReportCodeA", moddata.saFName(6))
        Assert.Equal("ReportCodeF", moddata.saFName(11))
        File.WriteAllLines(ModSLQ.smSLQReportCodeFileName, {"County", "Property", "Lender", "Zone", "Agent", "Tract"})
        ModSLQ.psubSLQ()
        Assert.Equal("County", moddata.saFName(6))
        Assert.Equal("Tract", moddata.saFName(11))
        ' The appraisal rows replace "Apprsl" with a second appraisal's name.
        Assert.Contains("Apprsl", moddata.saFName(28))
        Assert.Contains("Apprsl", moddata.saFName(29))
    End Sub

    <Fact>
    Public Sub SlqAppraisalRatioAndOverdueDatesFollowTheirRules()
        Assert.Equal("75.00%", ModSLQ.modfunSLQAppraisalRatio(200000D, 150000D))
        Assert.Equal(">100.00%", ModSLQ.modfunSLQAppraisalRatio(100000D, 150000D))
        Assert.Equal("", ModSLQ.modfunSLQAppraisalRatio(0D, 150000D))
        Assert.True(ModSLQ.modfunSLQIsThisDateOverdue("01/31/2026", "01/31/2026"))
        Assert.False(ModSLQ.modfunSLQIsThisDateOverdue("", "01/31/2026"))
        Assert.False(ModSLQ.modfunSLQIsThisDateOverdue("02/01/2026", "01/31/2026"))
    End Sub

#End Region

#Region "U01 to U07 utilities"

    ' The System Menu on the utility's sample company: its label opens the utility's screen
    ' (psubUstuff → psubGoto("24")), which the test closes, answering any message box.
    <Theory>
    <InlineData(12, "Allocate spreadsheet data", "FormU01Allocate", "")>
    <InlineData(13, "Future Projections", "FormVALREREL15", "")>
    <InlineData(14, "Date to Date Processing", "FormVALREREL20New", "")>
    <InlineData(15, "General Ledger Postings", "FormU05Upload", "")>
    <InlineData(16, "Calculate Effective Rate", "FormU06EffectiveRate", "1")>
    <InlineData(17, "Calculate Sum of Years Digits", "FormU07SYD", "6")>
    Public Sub UtilityLabelOnTheSystemMenuOpensItsScreen(iCompany As Integer, sLabel As String, sForm As String, sChoice As String)
        Dim sWork As String = StartCompany(1)
        Dim sOpened As String = ""
        Dim sOpenedChoice As String = ""
        RunSta(Sub()
                   Dim f As New FormSystem
                   Dim tmr As System.Windows.Forms.Timer = Nothing
                   Try
                       f.Show()
                       Application.DoEvents()
                       f.ListView1.Items(iCompany - 1).Selected = True
                       Application.DoEvents()
                       Dim lbl As Control = f.PanelScreens.Controls.Cast(Of Control)().First(Function(c) c.Text.Contains(sLabel))
                       tmr = WhenShown(sForm, Sub(o As Form)
                                                  sOpened = sForm
                                                  sOpenedChoice = ModDocVALREREL.smUSCchoice
                                                  o.Close()
                                              End Sub)
                       CallPrivate(f, "LabelU_MouseUp", lbl, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                   Finally
                       If tmr IsNot Nothing Then tmr.Dispose()
                       f.Close()
                       f.Dispose()
                   End Try
               End Sub)
        Assert.Equal(sForm, sOpened)
        If sChoice <> "" Then Assert.Equal(sChoice, sOpenedChoice)
    End Sub

    ' U06 on its sample loan (165,000.00 at 6.125% for 360 payments of 1,002.56, costs 500.00):
    ' fee income of 1,000.00 leaves 500.00 of net income, which the effective rate spreads over
    ' the payments (the rate at which they are worth 164,500.00).
    <Fact>
    Public Sub U06EffectiveRateSpreadsTheNetFeeIncomeOverThePayments()
        StartCompany(16)
        ModDocVALREREL.bmUSCcrossapp = False
        RunSta(Sub()
                   Using f As New FormU06EffectiveRate
                       f.Show()
                       Application.DoEvents()
                       f.TboxIncome.Text = "1000.00"
                       GetType(FormVALREREL01).GetMethod("BtnDisplay_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
                       Assert.Equal(6.1535, CDbl(f.TboxEIRC.Text), 4)
                   End Using
               End Sub)
    End Sub

    ' Rows of tests/RENLAVO.Tests/data/sName put on the Clipboard, as a user copies them from a
    ' worksheet.
    Private Shared Sub CopyRows(ByVal sName As String)
        Dim sFile As String = Path.Combine("tests", "RENLAVO.Tests", "data", sName)
        Clipboard.SetText(Join(File.ReadAllLines(Path.Combine(CheckoutFolder(sFile), sFile)), vbCrLf) & vbCrLf)
    End Sub

    ' The records the paste left, less the subtotal, skip and error rows, by amount.
    Private Shared Function PastedContract(ByVal dAmount As Decimal) As String()
        For Each s As String In moddata.almRecords
            moddata.modUnpack(s)
            If IsNumeric(moddata.samRecord(4)) AndAlso CDec(moddata.samRecord(4)) = dAmount Then Return CType(moddata.samRecord.Clone(), String())
        Next
        Throw New Xunit.Sdk.XunitException("no contract of " & dAmount)
    End Function

    ' U02: contracts pasted (F6) into the monthly amortization screen are recognized as of its
    ' month: the annual contract begun 01/01/2024 takes its twelfth 1,000.00 in December 2024 and
    ' leaves nothing.
    <Fact>
    Public Sub U02PastedContractsAreRecognizedAsOfTheMonth()
        StartCompany(13)
        ' The System Menu has shown its first company's fields before (psubDisplayCompany).
        ModCustomer.psubModCustomerPPQ()
        ModDocVALREREL.smUSCchoice = "1"
        RunSta(Sub()
                   Using f As New FormVALREREL15
                       f.Show()
                       Application.DoEvents()
                       f.DP1.Value = #12/31/2024#
                       ' A results box shorter than the import's note, which it must scroll.
                       f.RTB2.Height = 40
                       CopyRows("Deferrals.txt")
                       Using tmr As System.Windows.Forms.Timer = WhenShown("FormReportView", Sub(o As Form) o.Close())
                           CallPrivate(f, "btnf6_Click", f, EventArgs.Empty)
                       End Using
                   End Using
               End Sub)
        Dim sa() As String = PastedContract(12000D)
        Assert.Equal(1000D, Math.Abs(CDec(sa(24))))
        Assert.Equal(0D, CDec(sa(26)))
    End Sub

    ' U04: contracts pasted (F6) into the date-to-date screen, with the U04 switches the System
    ' Menu sets, are recognized for the days from 01/01/2024 up to 01/01/2025: the sponsorship
    ' ended 04/10/2024 is recognized in full within them.
    <Fact>
    Public Sub U04PastedContractsAreRecognizedForTheDays()
        StartCompany(14)
        ' The System Menu has shown its first company's fields before (psubDisplayCompany).
        ModCustomer.psubModCustomerPPQ()
        ModDocVALREREL.smUSCchoice = "1"
        moddata.bmodU04CalculateActualDays = True
        ModCustomer.bEOM = True
        Try
            RunSta(Sub()
                       Using f As New FormVALREREL20New
                           f.Show()
                           Application.DoEvents()
                           f.DP1.Value = #1/1/2024#
                           f.DP2.Value = #1/1/2025#
                           CallPrivate(f, "pfunAssignDays")
                           f.RTB2.Height = 40
                           CopyRows("DateToDate.txt")
                           Using tmr As System.Windows.Forms.Timer = WhenShown("FormReportView", Sub(o As Form) o.Close())
                               CallPrivate(f, "btnf6_Click", f, EventArgs.Empty)
                           End Using
                       End Using
                   End Sub)
        Finally
            moddata.bmodU04CalculateActualDays = False
            ModCustomer.bEOM = False
        End Try
        Dim sa() As String = PastedContract(9000D)
        Assert.Equal(9000D, Math.Abs(CDec(sa(24))))
        Assert.Equal(9000D, Math.Abs(CDec(sa(25))))
    End Sub

#Region "U02 and U04 after a paste: keys, labels and the Report Options screen"

    ' U02: after a paste and a row's schedule screen (opened and closed), F2, typed where the
    ' keyboard is, gives the journal voucher (second report), which writes the posting file with
    ' the SD and SC accounts.
    <Fact>
    Public Sub U02ReportsKeyPostsTheJournalVoucher()
        StartCompany(13)
        ModCustomer.psubModCustomerPPQ()
        ModDocVALREREL.smUSCchoice = "1"
        Dim sPosting As String = ""
        RunSta(Sub()
                   Using f As New FormVALREREL15
                       f.Show()
                       Application.DoEvents()
                       f.DP1.Value = #12/31/2024#
                       CopyRows("Deferrals.txt")
                       Using tmr As System.Windows.Forms.Timer = WhenShown("FormReportView", Sub(o As Form) o.Close())
                           CallPrivate(f, "OnKeyDown", New KeyEventArgs(Keys.F6))
                       End Using
                       BondDeferralTests.OpenRowSchedule(f, 0)
                       If File.Exists(ModDocVALREREL.smUSCcopyfile) Then File.Delete(ModDocVALREREL.smUSCcopyfile)
                       Using tmrOption As System.Windows.Forms.Timer = WhenShown("FormOptionBox", AddressOf PickSecondRow),
                             tmr As System.Windows.Forms.Timer = WhenShown("FormReportView", Sub(o As Form) o.Close())
                           BondDeferralTests.TypeKey(Keys.F2)
                       End Using
                       sPosting = File.ReadAllText(ModDocVALREREL.smUSCcopyfile)
                   End Using
               End Sub)
        Assert.Contains("2400", sPosting)
        Assert.Contains("4100", sPosting)
    End Sub

    ' The report selection answered with its second row, or with the row in the option box's Tag.
    Private Shared Sub PickSecondRow(o As Form)
        If Equals(o.Tag, "answered") Then Return
        Dim lv As ListView = CType(o, FormOptionBox).ListView1
        lv.Items(If(o.Tag Is Nothing, 1, lv.Items.Count - 1)).Selected = True
        o.Tag = "answered"
        CallPrivate(o, "ListView1_DoubleClick", lv, EventArgs.Empty)
    End Sub

    ' U04: after a paste, the label Reports F2 offers the report of its Report Options screen
    ' (FormReportU04, the company's Reports file): for the days of 2024 it calculates the pasted
    ' records again, prints the journal voucher (printer icon Totals Only, OK on the print dialog)
    ' on the default CUPS PDF printer and writes the upload file (company column 17) with the
    ' 12,000.00 both contracts recognized in 2024. (Mono prints the amount columns off the page.)
    <Fact>
    Public Sub U04ReportsRunTheReportOptionsScreenOnThePastedRecords()
        Dim sWork As String = StartCompany(14)
        Dim dStart As Date = Date.Now
        Dim bPrinterIcon As Boolean = False
        ' The report picked, last in the company's Reports file, is titled with the test's folder,
        ' which the printed title names.
        File.AppendAllText(Path.Combine(sWork, ModCustomer.samCompanies(0, 14)), Path.GetFileName(sWork) & vbTab & "READ CW00 SW01 PW02 UW03" & vbCrLf)
        ModCustomer.psubModCustomerPPQ()
        ModDocVALREREL.smUSCchoice = "1"
        moddata.bmodU04CalculateActualDays = True
        ModCustomer.bEOM = True
        Dim bUpload As Boolean = moddata.bmUpload
        moddata.bmUpload = True
        Try
            RunSta(Sub()
                       Using f As New FormVALREREL20New
                           f.Show()
                           Application.DoEvents()
                           f.DP1.Value = #1/1/2024#
                           f.DP2.Value = #1/1/2025#
                           CallPrivate(f, "pfunAssignDays")
                           CopyRows("DateToDate.txt")
                           Using tmr As System.Windows.Forms.Timer = WhenShown("FormReportView", Sub(o As Form) o.Close())
                               CallPrivate(f, "LabelF_MouseUp", f.LabelF6, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                           End Using
                           Using tmrOption As System.Windows.Forms.Timer = WhenShown("FormOptionBox", Sub(o As Form)
                                                                                                         If o.Tag Is Nothing Then o.Tag = "last"
                                                                                                         PickSecondRow(o)
                                                                                                     End Sub),
                                 tmrReport As System.Windows.Forms.Timer = WhenShown("FormReportU04", Sub(o As Form)
                                                                                                         Dim r As FormReportU04 = CType(o, FormReportU04)
                                                                                                         If Equals(r.Tag, "run") Then Return
                                                                                                         r.Tag = "run"
                                                                                                         r.tboxCalcFrom.Text = "01/01/2024"
                                                                                                         r.tboxCalcThru.Text = "12/31/2024"
                                                                                                         bPrinterIcon = r.LabelPrintTotals.Visible
                                                                                                         CallPrivate(r, "LabelPrintTotals_MouseUp", r.LabelPrintTotals, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                                                                                         r.Close()
                                                                                                     End Sub),
                                 tmrPrint As System.Windows.Forms.Timer = WhenShown("DialogForm", Sub(o As Form)
                                                                                                     If o.Tag Is Nothing Then o.Tag = "OK" : o.BeginInvoke(Sub() CType(o.AcceptButton, Button).PerformClick())
                                                                                                 End Sub)
                               CallPrivate(f, "LabelF_MouseUp", f.LabelF2, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                           End Using
                       End Using
                   End Sub)
        Finally
            moddata.bmodU04CalculateActualDays = False
            ModCustomer.bEOM = False
            moddata.bmUpload = bUpload
        End Try
        Dim sUpload As String = File.ReadAllText(Path.Combine(sWork, ModCustomer.samCompanies(0, 17)))
        Assert.Contains("D00001200000", sUpload)
        Assert.Contains("C00001200000", sUpload)
        Assert.True(bPrinterIcon)
        ' The PDF of this test's journal voucher.
        Dim sPrinted As String = ""
        For iWait As Integer = 1 To 60
            For Each sPdf As String In Directory.GetFiles(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF"), "*.pdf")
                If File.GetLastWriteTime(sPdf) < dStart Then Continue For
                Dim p As Process = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & sPdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                Dim sText As String = p.StandardOutput.ReadToEnd()
                If sText.Contains(Path.GetFileName(sWork)) Then sPrinted = sText
            Next
            If sPrinted <> "" Then Exit For
            Thread.Sleep(500)
        Next
        Assert.Contains("Debits & Credits represent 12 months: January, 2024", sPrinted)
    End Sub

#End Region

    ' U05: pasted postings (account, amount, description) are processed (F7) into the upload file,
    ' which goes on the Clipboard; the Clipboard window then lists its rows.
    <Fact>
    Public Sub U05PastedPostingsGoToTheUploadFileAndTheClipboardWindow()
        Dim sWork As String = StartCompany(15)
        ModCustomer.psubModCustomerPPQ()
        Dim bUpload As Boolean = moddata.bmUpload
        moddata.bmUpload = True
        Dim sClipboardWindow As String = ""
        Try
            RunSta(Sub()
                       Clipboard.SetText(Join({"Account" & vbTab & "Amount" & vbTab & "Description",
                                               "6100" & vbTab & "400.00" & vbTab & "Rent",
                                               "1400" & vbTab & "-400.00" & vbTab & "Prepaid rent"}, vbCrLf))
                       Using tmrView As System.Windows.Forms.Timer = WhenShown("FormReportView", Sub(o As Form) o.Close()),
                             tmr As System.Windows.Forms.Timer = WhenShown("FormViewClipboard", Sub(o As Form)
                                                                                                   sClipboardWindow = o.Text
                                                                                                   o.Close()
                                                                                               End Sub)
                           Using f As New FormU05Upload
                               f.Show()
                               Application.DoEvents()
                               GetType(FormVALREREL65).GetMethod("btnf2_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
                               f.TboxJV.Text = "JV7"
                               f.TBoxDescription.Text = "Monthly rent"
                               GetType(FormVALREREL65).GetMethod("btnf7_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
                           End Using
                       End Using
                   End Sub)
        Finally
            moddata.bmUpload = bUpload
        End Try
        Assert.Contains("Prepaid rent", File.ReadAllText(Path.Combine(sWork, ModCustomer.samCompanies(0, 17))))
        Assert.StartsWith("Clipboard: ", sClipboardWindow)
    End Sub

    ' U07: 780.00 over a Term of 12 months by the sum of the years digits (78) takes 12/78,
    ' 120.00, in the first month and 1/78, 10.00, in the twelfth, which leaves nothing.
    <Fact>
    Public Sub U07SumOfYearsDigitsSpreadsTheAmountOverTheTerm()
        StartCompany(17)
        ModDocVALREREL.bmUSCcrossapp = False
        RunSta(Sub()
                   Using f As New FormU07SYD
                       f.Show()
                       Application.DoEvents()
                       f.TboxPrincipal.Text = "780.00"
                       f.TboxPayment.Text = "12"
                       GetType(FormVALREREL08More).GetMethod("BtnDisplay_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
                       Dim months = f.ListView1.Items.Cast(Of ListViewItem)().Where(Function(r) r.Text.Contains("/")).ToList()
                       Assert.Equal(12, months.Count)
                       Assert.Equal("120.00", months(0).SubItems(1).Text)
                       Assert.Equal("10.00", months(11).SubItems(1).Text)
                       Assert.Equal("0.00", months(11).SubItems(3).Text)
                       ' -780.00 is spread the same way with each row negative, the opening balance too.
                       f.TboxPrincipal.Text = "-780.00"
                       GetType(FormVALREREL08More).GetMethod("BtnDisplay_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
                       Assert.Equal("-780.00", f.ListView1.Items(0).SubItems(3).Text)
                       Assert.Equal("-120.00", f.ListView1.Items(1).SubItems(1).Text)
                   End Using
               End Sub)
    End Sub

#End Region

End Class
