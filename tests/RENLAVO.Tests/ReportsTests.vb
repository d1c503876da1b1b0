' Reports: the Report Options screen (FormReport) and its task stream, the report view,
' monthly posting (history and upload files), the audit comparison, the PDF of a report and the
' graph of the master file. The sample company is company 1 (PPQ) of data/, with its own Print
' Work presets; a January 2026 history file comes from tests/RENLAVO.Tests/data/.
Imports System.Windows.Forms
Imports RENLAVO

Public Class ReportsTests

    ' A folder of the checkout holding sFile, found from the test assembly's folder upward.
    Private Shared Function CheckoutFolder(ByVal sFile As String) As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing
            If File.Exists(Path.Combine(d.FullName, sFile)) Then Return d.FullName
            d = d.Parent
        End While
        Throw New FileNotFoundException(sFile)
    End Function

    ' A scratch copy of data/, started as company 1.
    Private Shared Function StartCompany() As String
        Dim sRoot As String = CheckoutFolder(Path.Combine("data", "System.txt"))
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-reports-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        For Each sFile As String In Directory.GetFiles(Path.Combine(sRoot, "data"))
            File.Copy(sFile, Path.Combine(sWork, Path.GetFileName(sFile)))
        Next
        moddata.smPPQdemoMessageHasBeenDisplayed = True
        Assert.True(Global.RENLAVO.My.MyApplication.pfunStartUp(sWork))
        ModListView.alProgressBar = New ArrayList
        ' Company 1 made current with its field names, as the System Menu's psubDisplayCompany does.
        ModCustomer.imCompanyNumber = 1
        ModCustomer.psubmodCustomerInitialize()
        ModCustomer.psubModCustomerPPQ()
        Return sWork
    End Function

    Private Shared Function HistoryFile() As String
        Dim sRoot As String = CheckoutFolder(Path.Combine("data", "System.txt"))
        Return Path.Combine(sRoot, "tests", "RENLAVO.Tests", "data", "EOM2026File1", "202601Master1.ppq")
    End Function

    ' Answers the program's modal message boxes (FormMessageBox with its default answer, FormError
    ' with OK) while a job runs; their texts go to alMessages.
    Private Shared Function AnswerDialogs(ByVal alMessages As List(Of String)) As Timer
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each o As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                   If Not o.Visible Then Continue For
                                   If TypeOf o Is FormMessageBox Then
                                       alMessages.Add(o.Text & ": " & String.Join(" ", o.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                                       moddata.smMsgBox(1) = Left(Trim(moddata.smMsgBox(3)) & "Y", 1)
                                       o.GetType().GetMethod("psubclose", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(o, Nothing)
                                   ElseIf TypeOf o Is FormError Then
                                       alMessages.Add(moddata.smHelpDescription)
                                       o.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Return t
    End Function

    ' Opens the Report Options screen as the System Menu does (row 0 of samReports holds the
    ' report's title and tasks; the screen is modal) and, once it shows, runs the report for
    ' January 2026 (through sThru) with "Go" (its checks, then psubDoReports on the report
    ' thread). Every report view that opens is read (its rows, cells joined by "|") and closed,
    ' and so is every print preview (the page lines it shows, salPage); message boxes are
    ' answered into alMessages. With sPrintFile, the screen's printer prints to that file; with
    ' bMonthButtons the months are picked with the screen's Prior / Next buttons; onScreen acts on
    ' the screen before "Go", onView on each report view before it is read.
    Private Shared Function RunReport(ByVal sTitle As String, ByVal sTasks As String, ByVal alMessages As List(Of String), Optional ByVal sThru As String = "01/31/2026", Optional ByVal sPrintFile As String = "", Optional ByVal bMonthButtons As Boolean = False, Optional ByVal onView As Action(Of FormReportView) = Nothing, Optional ByVal onScreen As Action(Of FormReport) = Nothing) As List(Of String)
        ModCustomer.samReports(0, 1) = sTitle
        ModCustomer.samReports(0, 2) = sTasks
        Dim alRows As New List(Of String)
        Dim f As New FormReport
        If sPrintFile <> "" Then
            f.PrintDocument1.PrinterSettings.PrintToFile = True
            f.PrintDocument1.PrinterSettings.PrintFileName = sPrintFile
        End If
        Dim tGo As New Timer With {.Interval = 100}
        AddHandler tGo.Tick, Sub()
                                 If Not f.Visible Then Exit Sub
                                 tGo.Stop()
                                 If bMonthButtons Then
                                     ClickToMonth(f.lblCalcDate1, #1/1/2026#, f.btnCalcFromPrior, f.btnCalcFromNext)
                                     ClickToMonth(f.lblCalcDate2, CDate(sThru), f.btnCalcThruPrior, f.btnCalcThruNext)
                                 Else
                                     f.tboxCalcFrom.Text = "01/31/2026"
                                     f.tboxCalcThru.Text = sThru
                                     f.RB1.Checked = True
                                 End If
                                 If onScreen IsNot Nothing Then onScreen(f)
                                 f.GetType().GetMethod("psubF4", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing)
                                 If f.Visible Then f.Close()
                             End Sub
        Dim alPreviews As New List(Of Form)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each o As Form In Application.OpenForms
                                   Dim v As FormReportView = TryCast(o, FormReportView)
                                   If v IsNot Nothing AndAlso v.Visible Then
                                       t.Stop()
                                       If onView IsNot Nothing Then onView(v)
                                       t.Start()
                                       For Each item As ListViewItem In v.ListView1.Items
                                           Dim s As String = ""
                                           For Each c As ListViewItem.ListViewSubItem In item.SubItems
                                               s &= c.Text & "|"
                                           Next
                                           alRows.Add(s)
                                       Next
                                       v.Close()
                                       Exit For
                                   End If
                                   If TypeOf o Is FormViewClipboard AndAlso o.Visible Then
                                       o.Close()
                                       Exit For
                                   End If
                                   Dim pv As PrintPreviewDialog = TryCast(o, PrintPreviewDialog)
                                   If pv IsNot Nothing AndAlso pv.Visible AndAlso Not alPreviews.Contains(pv) Then
                                       alPreviews.Add(pv)
                                       For Each sLine As Object In ModCustomer.salPage
                                           alRows.Add(CStr(sLine))
                                       Next
                                       pv.Close()
                                       Exit For
                                   End If
                               Next
                           End Sub
        Dim tDialogs As Timer = AnswerDialogs(alMessages)
        tGo.Start()
        t.Start()
        Try
            f.ShowDialog()
        Finally
            tGo.Dispose()
            t.Stop()
            t.Dispose()
            tDialogs.Stop()
            tDialogs.Dispose()
            f.Dispose()
        End Try
        Return alRows
    End Function

    ' Steps the screen's month (label "Jan 2026") with its Prior / Next buttons to dMonth's month.
    Private Shared Sub ClickToMonth(ByVal lbl As Label, ByVal dMonth As Date, ByVal btnPrior As Button, ByVal btnNext As Button)
        For i As Integer = 1 To 240
            Dim dShown As Date = Date.ParseExact(lbl.Text, "MMM yyyy", Globalization.CultureInfo.InvariantCulture)
            If dShown.Year = dMonth.Year AndAlso dShown.Month = dMonth.Month Then Exit Sub
            If dShown > dMonth Then btnPrior.PerformClick() Else btnNext.PerformClick()
        Next
    End Sub

    <Fact>
    Public Sub TrialBalanceShowsEachSampleRecordAndTheTotalOnTheReportView()
        StartCompany()
        ModCustomer.imReportNumber = 3
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = False
        bmUseReportView = True
        Dim alMessages As New List(Of String)
        Dim alRows As List(Of String) = RunReport("Trial Balance Subsidiary Listing", "READ CW00 SW01 PW01", alMessages)
        Assert.True(alMessages.Count = 0, String.Join(vbLf, alMessages))
        Dim sAll As String = String.Join(vbLf, alRows)
        Assert.Contains("Insurance premium 2026", sAll)
        Assert.Contains("Software maintenance", sAll)
        Assert.Contains("Rent paid in advance", sAll)
        ' January 2026: only the premium has begun, 12,000.00 over 12 months.
        Assert.Contains("1,000.00", sAll)
        Assert.Contains("23,400.00", sAll)
    End Sub

    ' A Method 7 record (30-day months from 01/15/2025 to its review date 03/10/2027: 16 days, 25
    ' whole months and 9 days, 775 units) takes 1,200.00 * 30 / 775 = 46.45 in a middle month.
    <Fact>
    Public Sub TrialBalanceTakesAMethod7RecordsMiddleMonthShare()
        Dim sWork As String = StartCompany()
        File.AppendAllText(Path.Combine(sWork, "Master1.ppq"), "Service contract" & vbTab & "Method 7" & vbTab & "01/15/2025" & vbTab & "1200.00" & vbTab & "0.00" & vbTab & "7" & vbTab & "0" & vbTab & vbTab & "6100" & vbTab & "1400" & vbTab & vbTab & "03/10/2027" & vbTab & "SVC" & vbTab & vbTab & "Sample Vendor" & vbTab & vbTab & "HQ" & vbTab & vbTab & "0.00" & vbTab & "0" & vbTab & vbTab & "0.00" & vbTab & vbTab & "0.00" & vbTab & "0.00" & vbTab & "0.00" & vbTab & "0" & vbTab & "0" & vbTab & "0" & vbTab & "000000000009" & vbCrLf)
        ModCustomer.imReportNumber = 3
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = False
        bmUseReportView = True
        Dim alMessages As New List(Of String)
        Dim alRows As List(Of String) = RunReport("Trial Balance Subsidiary Listing", "READ CW00 SW01 PW01", alMessages)
        Assert.True(alMessages.Count = 0, String.Join(vbLf, alMessages))
        Dim sRow As String = alRows.First(Function(s) s.Contains("Service contract"))
        Assert.Contains("|46.45|", sRow)
    End Sub

    ' The report view's Copy F3 puts its rows on the clipboard; its Populate Excel F5 writes them to
    ' the export file and the workbook, figures as numbers.
    <Fact>
    Public Sub ReportViewCopiesItsRowsAndPopulatesExcel()
        StartCompany()
        ModCustomer.imReportNumber = 3
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = False
        bmUseReportView = True
        Dim sBook As String = moddata.modfungetVALRERELUserFolderpath() & "BELTERA-PopulateExcel.xlsx"
        If File.Exists(sBook) Then File.Delete(sBook)
        Dim sClip As String = ""
        Dim alMessages As New List(Of String)
        ' The workbook is handed to the Excel program, here the stand-in of the checkout.
        Dim sPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", Path.Combine(CheckoutFolder(Path.Combine("stubs", "ExcelProgram", "Excel")), "stubs", "ExcelProgram") & Path.PathSeparator & sPath)
        Try
            RunReport("Trial Balance Subsidiary Listing", "READ CW00 SW01 PW01", alMessages, onView:=Sub(v)
                                                                                                  v.btnCopy.PerformClick()
                                                                                                  sClip = Clipboard.GetText()
                                                                                                  v.btnExcel.PerformClick()
                                                                                                  Do While moddata.pThread IsNot Nothing AndAlso moddata.pThread.IsAlive
                                                                                                      Application.DoEvents()
                                                                                                  Loop
                                                                                              End Sub)
        Finally
            Environment.SetEnvironmentVariable("PATH", sPath)
        End Try
        Assert.Contains("Insurance premium 2026" & vbTab & "Property and casualty" & vbTab & "000000000001" & vbTab & "01/01/2026" & vbTab & "12,000.00" & vbTab & "1,000.00", sClip)
        Assert.Contains("Report Total", File.ReadAllText(moddata.modDataFunGetUserFolder(ModCustomer.samCompanies(0, 15), True).Replace("\", Path.DirectorySeparatorChar.ToString())))
        Using wb As New ClosedXML.Excel.XLWorkbook(sBook.Replace("\", Path.DirectorySeparatorChar.ToString()))
            Dim ws As ClosedXML.Excel.IXLWorksheet = wb.Worksheet(1)
            Assert.Equal("Prepaid Amount", ws.Cell(1, 5).GetText())
            Dim rTotal As ClosedXML.Excel.IXLRow = ws.RowsUsed().First(Function(r) r.Cell(1).GetString() = "Report Total")
            Assert.Equal(23400.0, rTotal.Cell(5).GetDouble())
        End Using
    End Sub

    ' A Begin Date typed as 13/45/2026 is flagged when the user leaves its box, and the report
    ' does not run.
    <Fact>
    Public Sub ReportOptionsRefusesABadBeginDate()
        StartCompany()
        ModCustomer.imReportNumber = 3
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = False
        bmUseReportView = True
        Dim bFlagged As Boolean = False
        Dim alMessages As New List(Of String)
        Dim alRows As List(Of String) = RunReport("Trial Balance Subsidiary Listing", "READ CW00 SW01 PW01", alMessages, onScreen:=Sub(f)
                                                                                                                                 f.tboxAcqFrom.Focus()
                                                                                                                                 f.tboxAcqFrom.Text = "13/45/2026"
                                                                                                                                 f.tboxReviewFrom.Focus()
                                                                                                                                 bFlagged = CStr(f.tboxAcqFrom.Tag) = "Error" AndAlso Not f.LabelCRTRecords.Enabled
                                                                                                                             End Sub)
        Assert.True(bFlagged)
        Assert.Empty(alRows)
    End Sub

    ' Print options stored shorter than five characters ("01") open the screen with the screen
    ' totals choice, and the report runs.
    <Fact>
    Public Sub ReportOptionsOpensWithShortStoredPrintOptions()
        StartCompany()
        ModCustomer.imReportNumber = 3
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = False
        bmUseReportView = True
        Dim sSaved As String = moddata.smPrintOptions
        moddata.smPrintOptions = "01"
        Dim bTotals As Boolean = False
        Dim alMessages As New List(Of String)
        Try
            Dim alRows As List(Of String) = RunReport("Trial Balance Subsidiary Listing", "READ CW00 SW01 PW01", alMessages, onScreen:=Sub(f) bTotals = f.LabelCRTTotals.Visible AndAlso Not f.LabelCRTRecords.Visible)
            Assert.True(bTotals)
            Assert.Contains("23,400.00", String.Join(vbLf, alRows))
        Finally
            moddata.smPrintOptions = sSaved
        End Try
    End Sub

    ' A field filter set, changed and cleared on Report Options leaves the field's row with one
    ' Filter marker while set and as it was once cleared.
    <Fact>
    Public Sub FieldFilterMarkerIsReplacedWhenTheFilterChanges()
        StartCompany()
        ModCustomer.imReportNumber = 3
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = False
        bmUseReportView = True
        Dim alTexts As New List(Of String)
        Dim alMessages As New List(Of String)
        RunReport("Trial Balance Subsidiary Listing", "READ CW00 SW01 PW01", alMessages, onScreen:=Sub(f)
                                                                                                       Dim m As Reflection.MethodInfo = f.GetType().GetMethod("psubDisplaySearchFields", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                                                                                       Dim iRow As Integer = f.lboxFields.FindString("15 ")
                                                                                                       alTexts.Add(CStr(f.lboxFields.Items(iRow)))
                                                                                                       For Each sValue As String In {"Acme", "Sample", ""}
                                                                                                           m.Invoke(f, New Object() {15, sValue})
                                                                                                           alTexts.Add(CStr(f.lboxFields.Items(iRow)))
                                                                                                       Next
                                                                                                   End Sub)
        Assert.Equal(alTexts(0) & "    " & moddata.smdot & "  Filter  " & moddata.smdot, alTexts(1))
        Assert.Equal(alTexts(1), alTexts(2))
        Assert.Equal(alTexts(0), alTexts(3))
    End Sub

    ' With the print preview format, Report Options offers "Export Report" beside the title; the
    ' user checks it and the report goes to the export file and the clipboard.
    <Fact>
    Public Sub ExportReportBoxSendsTheReportToTheExportFileAndClipboard()
        RequirePrinter()
        StartCompany()
        ModCustomer.imReportNumber = 3
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = False
        bmUseReportView = False
        Dim bOnPanel As Boolean = False
        Dim alMessages As New List(Of String)
        Try
            RunReport("Trial Balance Subsidiary Listing", "READ CW00 SW01 PW01", alMessages, onScreen:=Sub(f)
                                                                                                           bOnPanel = f.CBExportReport.Visible AndAlso f.CBExportReport.Width > 0 AndAlso f.LbExportReport.Right <= f.PanelReportName.Width
                                                                                                           f.CBExportReport.Checked = True
                                                                                                       End Sub)
        Finally
            bmUseReportView = True
        End Try
        Assert.True(bOnPanel)
        Dim sExport As String = File.ReadAllText(moddata.modDataFunGetUserFolder(ModCustomer.samCompanies(0, 15), True).Replace("\", Path.DirectorySeparatorChar.ToString()))
        Assert.Contains("000000000001) Insurance premium 2026 Property and casualty", sExport)
        Assert.Contains("23,400.00", sExport)
        Assert.Contains("Insurance premium 2026", Clipboard.GetText())
    End Sub

    ' The credit account's subtotal on the trial balance and its journal voucher line carry the
    ' account's name from the General Ledger Names file, as the debit accounts' do.
    <Fact>
    Public Sub CreditAccountSubtotalAndJournalLineShowTheAccountName()
        StartCompany()
        ModCustomer.imReportNumber = 2
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = False
        bmUseReportView = True
        Dim alMessages As New List(Of String)
        ' The trial balance (subtotals on the GL accounts) and the journal voucher, as one run.
        Dim alRows As List(Of String) = RunReport("Journal Voucher", "READ CW00 SW01 PW01 PW02", alMessages)
        ' The subtotal rows start with the account, the journal lines hold it in their second cell.
        Dim saWith1400() As String = alRows.Where(Function(s) Split(s, "|")(0).StartsWith("1400") Or Split(s & "||", "|")(1).Trim() = "1400").ToArray()
        Assert.Equal(3, saWith1400.Length)
        Assert.All(saWith1400, Sub(s) Assert.Contains("Prepaid expenses", s))
    End Sub

    ' Printing: the Trial Balance sent to the printer (report printer chosen, print preferences set
    ' to go straight to the default printer). Under Mono the PrintDocument goes to CUPS (the
    ' machine's default printer is a CUPS PDF printer); the screen's document also prints to a
    ' PostScript file here, whose pages hold the lines PrintPage drew.
    <Fact>
    Public Sub PrintingTheTrialBalanceDrawsItsLinesOnThePrintedPages()
        RequirePrinter()
        Dim sWork As String = StartCompany()
        ModCustomer.imReportNumber = 3
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = True
        moddata.bmAlwaysUseDefaultPrinter = True
        Dim sPrintFile As String = Path.Combine(sWork, "Printed.ps")
        Dim alMessages As New List(Of String)
        Dim alRows As List(Of String)
        Try
            alRows = RunReport("Trial Balance Subsidiary Listing", "READ CW00 SW01 PW01", alMessages, sPrintFile:=sPrintFile)
        Finally
            ModCustomer.bmReportPrinter = False
            moddata.bmAlwaysUseDefaultPrinter = False
        End Try
        Assert.True(alMessages.Count = 0, String.Join(vbLf, alMessages))
        Assert.Empty(alRows)
        Dim sPrinted As String = File.ReadAllText(sPrintFile)
        ' The preset breaks the page after each debit account's subtotal: three pages of one
        ' record each, then the credit account, group and grand totals.
        Assert.Contains("%%Pages: 4" & vbLf, sPrinted)
        Dim sText As String = PostScriptText(sPrinted)
        Assert.Contains("Insurance premium 2026", sText)
        Assert.Contains("Rent paid in advance", sText)
        Assert.Contains("GrandTotal: 3 records for this Report", sText)
        Assert.Contains("23,400.00", sText)
    End Sub

    ' The printed journal voucher keeps its lines together: one page for the sample's four lines.
    <Fact>
    Public Sub PrintedJournalVoucherHoldsItsLinesOnOnePage()
        RequirePrinter()
        Dim sWork As String = StartCompany()
        ModCustomer.imReportNumber = 2
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = True
        moddata.bmAlwaysUseDefaultPrinter = True
        Dim sPrintFile As String = Path.Combine(sWork, "Printed.ps")
        Dim alMessages As New List(Of String)
        Try
            RunReport("Journal Voucher", "READ CW00 SW01 PW02", alMessages, sPrintFile:=sPrintFile)
        Finally
            ModCustomer.bmReportPrinter = False
            moddata.bmAlwaysUseDefaultPrinter = False
        End Try
        Dim sPrinted As String = File.ReadAllText(sPrintFile)
        Assert.Contains("%%Pages: 1" & vbLf, sPrinted)
        Assert.Contains("Journal Totals:", PostScriptText(sPrinted))
    End Sub

    ' Printing and the print preview need a printer: without one the report thread's error ends
    ' the program (and the test run) through qsubFileError.
    Private Shared Sub RequirePrinter()
        Assert.True(System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0, "No printer: printing needs CUPS with its PDF printer (.ci/run).")
    End Sub

    ' The text shown on the pages of a PostScript file (cairo's "(text) Tj" and "[(te)5(xt)] TJ").
    Private Shared Function PostScriptText(ByVal sPs As String) As String
        Dim sb As New System.Text.StringBuilder
        For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(sPs, "\[((?:\\.|\([^)\\]*(?:\\.[^)\\]*)*\)|[^\]])*)\]\s*TJ|(\((?:\\.|[^)\\])*\))\s*Tj")
            Dim sPart As String = If(m.Groups(1).Success, m.Groups(1).Value, m.Groups(2).Value)
            For Each t As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(sPart, "\(((?:\\.|[^)\\])*)\)")
                sb.Append(System.Text.RegularExpressions.Regex.Replace(t.Groups(1).Value, "\\([()\\])", "$1"))
            Next
            sb.Append(vbLf)
        Next
        Return sb.ToString()
    End Function

    <Fact>
    Public Sub MonthlyPostingWritesTheHistoryFileAndTheUploadFile()
        Dim sWork As String = StartCompany()
        ' Report 1 of the company's Reports file, as the System Menu lists it.
        Dim saReport() As String = Split(CStr(moddata.modDataFunReadAnyFile(ModCustomer.samCompanies(0, 14), "Reports")(0)), vbTab)
        ModCustomer.imReportNumber = 1
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = False
        bmUseReportView = True
        Dim alMessages As New List(Of String)
        Dim alRows As List(Of String)
        Try
            alRows = RunReport(saReport(0), saReport(1), alMessages)
        Finally
            ModCustomer.bEOM = False
        End Try
        ' Only the demo copy's note about the Monthly Posting report stream is shown.
        Assert.True(alMessages.Count = 1 AndAlso alMessages(0).StartsWith("Viewing a report stream"), String.Join(vbLf, alMessages))
        ' The trial balance and the journal voucher: 1,000.00 debited to 6100, credited to 1400.
        Dim sAll As String = String.Join(vbLf, alRows)
        Assert.Contains("Insurance premium 2026", sAll)
        Assert.Contains("Journal Totals:", sAll)
        Dim sHistory As String = Path.Combine(sWork, "EOM2026File1", "202601Master1.ppq")
        Assert.True(File.Exists(sHistory))
        Assert.Equal(4, File.ReadAllLines(sHistory).Length)
        Dim sUpload As String = File.ReadAllText(Path.Combine(sWork, "Upload1.txt"))
        ' One line a general ledger account: 1,000.00 to expense 6100 and from prepaid 1400.
        Assert.Contains("A00001", sUpload)
        Assert.Contains("6100", sUpload)
        Assert.Contains("1400", sUpload)
        Assert.Contains("00000100000", sUpload)
    End Sub

    ' Future Projections (System Menu "Future Projections": report 97 and its own task stream)
    ' for January through December 2026: the summary page on the print preview, one row a month,
    ' and the same rows saved to the export file. The projection is run twice from the screen
    ' (Yes to run another report), first with its F4 key: the second shows the same dollar
    ' weighted averages.
    <Fact>
    Public Sub FutureProjectionsShowEachMonthAndSaveTheExportFile()
        RequirePrinter()
        StartCompany()
        ModCustomer.imReportNumber = 97
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = False
        bmUseReportView = True
        Dim alMessages As New List(Of String)
        Dim alRows As List(Of String) = RunReport("Future Projections Report", "READ CW00 FP00 SW01 PW97 FE00", alMessages, "12/31/2026",
            onScreen:=Sub(f) f.GetType().GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {New KeyEventArgs(Keys.F4)}))
        ' Only the screen's own question after each projection: run another report.
        Assert.True(alMessages.Count = 2 AndAlso alMessages.All(Function(s) s.StartsWith("Run another report?")), String.Join(vbLf, alMessages))
        Dim alAverages As List(Of String) = alRows.Where(Function(s) s.Contains(" X Term = ")).ToList()
        ' Two lines a run, the first and the last month (2026 Dec: 7.26 months X Term).
        Assert.Equal(4, alAverages.Count)
        Assert.Equal(alAverages.Take(2), alAverages.Skip(2))
        Dim sAll As String = String.Join(vbLf, alRows)
        Assert.Contains("Projection period of 12 months: January 2026 Through December 2026", sAll)
        ' October: the premium (1,000.00 a month), the software (200.00 from July) and the rent
        ' (1,500.00 from October); December: the premium's term ends.
        Assert.Matches("2026 Oct +23,400\.00 +2,700\.00 +12,300\.00 +11,100\.00", sAll)
        Assert.Matches("2026 Dec +23,400\.00 +2,700\.00 +17,700\.00 +5,700\.00 +0\.00 +12,000\.00", sAll)
        Dim sExport As String = moddata.modDataFunGetUserFolder(ModCustomer.samCompanies(0, 15), True)
        Dim saExport() As String = File.ReadAllLines(sExport.Replace("\", Path.DirectorySeparatorChar.ToString()))
        Assert.Equal(14, saExport.Length)
        Assert.Equal("2026 Oct" & vbTab & "Totals for Report Summary" & vbTab & vbTab & vbTab & "23400.00" & vbTab & "2700.00" & vbTab & "12300.00" & vbTab & "11100.00" & vbTab & "0.00" & vbTab & "0.00", saExport(11))
    End Sub

    ' Future Projections through 2027 with renewal at maturity cut by 100% ("R-100"): the
    ' premium renewed in January 2027 comes back at 0.01% of its 12,000.00, not at full value.
    <Fact>
    Public Sub FutureProjectionsRenewalCutByAHundredPercent()
        RequirePrinter()
        StartCompany()
        ModCustomer.imReportNumber = 97
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = False
        bmUseReportView = True
        Dim alMessages As New List(Of String)
        Dim alRows As List(Of String) = RunReport("Future Projections Report", "READ CW00 FP00 SW01 PW97 FE00", alMessages, "12/31/2027",
            onScreen:=Sub(f) f.tboxRenewRecords.Text = "R-100")
        Assert.Matches("2027 Jan +23,401\.20 ", String.Join(vbLf, alRows))
    End Sub

    ' Future Projections without a twelve-month year (System.txt YearTwelveMonths F, DaysInPeriod
    ' 28): each row is a period of 28 days on from the last, not a row dated 01/01/0001.
    <Fact>
    Public Sub FutureProjectionsStepByPeriodsWithoutATwelveMonthYear()
        RequirePrinter()
        StartCompany()
        ModCustomer.imReportNumber = 97
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = False
        bmUseReportView = True
        ModCustomer.bmIsYearTwelveMonths = False
        ModCustomer.LmDaysInPeriod = 28
        Try
            Dim alRows As List(Of String) = RunReport("Future Projections Report", "READ CW00 FP00 SW01 PW97 FE00", New List(Of String), "12/31/2026")
            Dim sAll As String = String.Join(vbLf, alRows)
            Assert.DoesNotContain("0001", sAll)
            Assert.Matches("2027 Jan +23,400\.00 +1,700\.00 +19,400\.00 +4,000\.00", sAll)
        Finally
            ModCustomer.bmIsYearTwelveMonths = True
            ModCustomer.LmDaysInPeriod = 30
        End Try
    End Sub

    ' The History Audit report of the sample Reports file, run from the Report Options screen
    ' (months picked with its own buttons, so that it finds the history file of January 2026
    ' from the test data): changes of
    ' the January history against the current master (on the print preview), then the trial
    ' balance of the net change (on the report view).
    <Fact>
    Public Sub HistoryAuditReportListsTheChangesSinceTheJanuaryHistory()
        RequirePrinter()
        Dim sWork As String = StartCompany()
        Directory.CreateDirectory(Path.Combine(sWork, "EOM2026File1"))
        File.Copy(HistoryFile(), Path.Combine(sWork, "EOM2026File1", "202601Master1.ppq"))
        ModCustomer.imReportNumber = 3
        ModCustomer.bmReportDetail = True
        ModCustomer.bmReportPrinter = False
        bmUseReportView = True
        Dim alMessages As New List(Of String)
        ' The audit line of the company's Reports file, as the System Menu lists it.
        Dim saReport() As String = Split(moddata.modDataFunReadAnyFile(ModCustomer.samCompanies(0, 14), "Reports").Cast(Of String)().First(Function(s) s.StartsWith("History Audit")), vbTab)
        Dim alRows As List(Of String) = RunReport(saReport(0), saReport(1), alMessages, bMonthButtons:=True)
        Assert.True(alMessages.Count = 0, String.Join(vbLf, alMessages))
        Dim sAll As String = String.Join(vbLf, alRows)
        Assert.Contains("Comparing records in the January, 2026 History File(#1)  to records in the current Master File(#2)", sAll)
        ' ID 1's amount went from 10,000.00 to 12,000.00; ID 4 is gone from the master.
        Assert.Contains("Changes to ID 000000000001", sAll)
        Assert.Matches("#1= 10000\.00.*#2= 12000\.00.*\+2,000\.00", sAll)
        Assert.Contains("ID 000000000004", sAll)
        Assert.DoesNotContain("Changes to ID 000000000002", sAll)
        ' The trial balance: ID 1 backed out and added again, ID 4 backed out; net -1,000.00.
        Assert.Contains("000000000001) (-#1)Insurance premium 2026", sAll)
        Assert.Contains("000000000004) (-Gone) Security deposit", sAll)
        Assert.Matches("GrandTotal: 3 records for this Report\| \| \|-1,000\.00\|", sAll)
    End Sub

    <Fact>
    Public Sub AuditComparesTheJanuaryHistoryWithTheMaster()
        StartCompany()
        Dim alOld As ArrayList = moddata.modDataFunReadAnyFile(HistoryFile(), "History file")
        Dim alNew As ArrayList = moddata.modDataFunReadAnyFile(ModCustomer.sqFileMaster, "Master file")
        alOld.RemoveAt(0)
        alNew.RemoveAt(0)
        ModCustomer.salPage = New ArrayList
        ModAuditReport.ModAuditCompareTheFiles("January, 2026 History File", alOld, "current Master File", alNew, False, HistoryFile(), ModCustomer.sqFileMaster)
        Dim sPage As String = String.Join(vbLf, ModCustomer.salPage.ToArray())
        ' ID 1 changed its amount (10,000.00 to 12,000.00); ID 4 is gone from the master.
        Assert.Contains("Insurance premium 2026", sPage)
        Assert.Contains("Security deposit", sPage)
        Dim sChanged As String = String.Join(vbLf, moddata.almRecords.ToArray())
        Assert.Contains("000000000001", sChanged)
        Assert.Contains("000000000004", sChanged)
        Assert.DoesNotContain("000000000002", sChanged)
    End Sub

    ' ID 4, gone from the master, held -500.00 under a GL ending in "-" (its amounts shown with
    ' the sign turned): the gone list shows it turned, 500.00, rather than stopping at "--500.00".
    <Fact>
    Public Sub AuditTurnsTheSignOfANegativeAmountUnderAMinusGL()
        StartCompany()
        Dim alOld As ArrayList = moddata.modDataFunReadAnyFile(HistoryFile(), "History file")
        Dim alNew As ArrayList = moddata.modDataFunReadAnyFile(ModCustomer.sqFileMaster, "Master file")
        alOld.RemoveAt(0)
        alNew.RemoveAt(0)
        Dim i4 As Integer = alOld.Cast(Of String)().ToList().FindIndex(Function(r) r.EndsWith("000000000004"))
        Dim sa() As String = Split(CStr(alOld(i4)), vbTab)
        sa(3) = "-500.00" : sa(8) = "2990-"
        alOld(i4) = Join(sa, vbTab)
        ModCustomer.salPage = New ArrayList
        ModAuditReport.ModAuditCompareTheFiles("January, 2026 History File", alOld, "current Master File", alNew, False, HistoryFile(), ModCustomer.sqFileMaster)
        Assert.Contains("#1 Total: 500.00", String.Join(vbLf, ModCustomer.salPage.ToArray()))
    End Sub

    <Fact>
    Public Sub PopulateAdobeWritesTheReportLinesIntoThePdf()
        StartCompany()
        moddata.bmPDFmessageWasDisplayed = True
        Dim alLines As New ArrayList From {"Demo Company - Prepaid Expenses", "Trial Balance Subsidiary Listing", "Insurance premium 2026   12,000.00   1,000.00", "Report Total   23,400.00"}
        moddata.imTitleLines = 2
        ' The program hands the PDF it saved to the opener (stubs/Opener) without an error.
        Dim alMessages As New List(Of String)
        Dim tDialogs As Timer = AnswerDialogs(alMessages)
        Dim sError As String
        Try
            sError = moddata.ModForm.pfunCreatePDF(alLines)
        Finally
            tDialogs.Stop()
            tDialogs.Dispose()
        End Try
        Assert.Equal("", sError)
        Assert.True(alMessages.Count = 0, String.Join(vbLf, alMessages))
        Dim sPdf As String = moddata.modfungetVALRERELUserFolderpath() & moddata.smPDFfilename
        Dim doc As PdfSharp.Pdf.PdfDocument = PdfSharp.Pdf.IO.PdfReader.Open(sPdf.Replace("\", Path.DirectorySeparatorChar.ToString()), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
        Dim sb As New System.Text.StringBuilder
        For Each page As PdfSharp.Pdf.PdfPage In doc.Pages
            CollectText(PdfSharp.Pdf.Content.ContentReader.ReadContent(page), sb)
        Next
        Dim sText As String = sb.ToString()
        Assert.Contains("Insurance premium 2026", sText)
        Assert.Contains("Report Total", sText)
    End Sub

    ' Populate Adobe with nothing to write, then with a report: the report's PDF starts again at
    ' page 1.
    <Fact>
    Public Sub PopulateAdobeAfterAnEmptyOneStartsAtPageOne()
        StartCompany()
        moddata.bmPDFmessageWasDisplayed = True
        moddata.imTitleLines = 2
        Dim alMessages As New List(Of String)
        Dim tDialogs As Timer = AnswerDialogs(alMessages)
        Try
            Assert.Equal("", moddata.ModForm.pfunCreatePDF(New ArrayList))
            Assert.Equal("", moddata.ModForm.pfunCreatePDF(New ArrayList From {"Demo Company - Prepaid Expenses", "Trial Balance Subsidiary Listing <PAGE>", "Report Total   23,400.00"}))
        Finally
            tDialogs.Stop()
            tDialogs.Dispose()
        End Try
        Dim sPdf As String = moddata.modfungetVALRERELUserFolderpath() & moddata.smPDFfilename
        Dim doc As PdfSharp.Pdf.PdfDocument = PdfSharp.Pdf.IO.PdfReader.Open(sPdf.Replace("\", Path.DirectorySeparatorChar.ToString()), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
        Dim sb As New System.Text.StringBuilder
        CollectText(PdfSharp.Pdf.Content.ContentReader.ReadContent(doc.Pages(0)), sb)
        Assert.Contains("Page 1", sb.ToString())
    End Sub

    Private Shared Sub CollectText(ByVal o As PdfSharp.Pdf.Content.Objects.CObject, ByVal sb As System.Text.StringBuilder)
        If TypeOf o Is PdfSharp.Pdf.Content.Objects.CString Then
            sb.Append(CType(o, PdfSharp.Pdf.Content.Objects.CString).Value)
        ElseIf TypeOf o Is PdfSharp.Pdf.Content.Objects.COperator Then
            CollectText(CType(o, PdfSharp.Pdf.Content.Objects.COperator).Operands, sb)
        ElseIf TypeOf o Is PdfSharp.Pdf.Content.Objects.CSequence Then
            For Each c As PdfSharp.Pdf.Content.Objects.CObject In CType(o, PdfSharp.Pdf.Content.Objects.CSequence)
                CollectText(c, sb)
            Next
        End If
    End Sub

    <Fact>
    Public Sub ReportViewShowsTheRowsAndOnlyThePrintingViewPrints()
        StartCompany()
        Dim fill As Action = Sub()
                                 ModListView.MLVText = "Trial Balance" & moddata.smFeed
                                 ModListView.MLVColumns = New ArrayList From {"L30" & moddata.LB & "Description" & moddata.LB & "R13" & moddata.LB & "Amount"}
                                 ModListView.MLV = New ArrayList From {"Insurance premium 2026" & moddata.cmChar & "12,000.00", "2" & moddata.cmfullRow & "Report Total" & moddata.cmChar & "23,400.00"}
                                 ModCustomer.salPage = New ArrayList From {"Trial Balance", "Insurance premium 2026   12,000.00"}
                             End Sub
        fill()
        moddata.bmFormReportViewCanPrint = True
        Dim v As Form = ModRENLAVO.modTHRIFTYGetForm("REPORTVIEW")
        Try
            v.Show()
            Application.DoEvents()
            Dim rv As FormReportView = CType(v, FormReportView)
            ' The title lines show at the top, not under the base form's button bar.
            Assert.Same(rv.RTB1, rv.GetChildAtPoint(New System.Drawing.Point(rv.RTB1.Left + 2, rv.RTB1.Top + 2), GetChildAtPointSkip.Invisible))
            Assert.Equal(2, rv.ListView1.Items.Count)
            Assert.Equal("Report Total", rv.ListView1.Items(1).Text)
            Assert.Equal("23,400.00", rv.ListView1.Items(1).SubItems(1).Text)
            Assert.True(rv.btnPrint.Visible)
        Finally
            v.Close()
        End Try
        fill()
        Dim n As Form = ModRENLAVO.modTHRIFTYGetForm("REPORTVIEWNOPRINT")
        Try
            n.Show()
            Application.DoEvents()
            Dim nv As FormReportView = CType(n, FormReportView)
            Assert.Equal(2, nv.ListView1.Items.Count)
            Assert.False(nv.btnPrint.Visible)
        Finally
            n.Close()
            moddata.bmFormReportViewCanPrint = True
        End Try
    End Sub

    <Fact>
    Public Sub GraphOfTheMasterFileTotalsTheChosenAmountByField()
        StartCompany()
        moddata.almRecords = moddata.modDataFunReadAnyFile(ModCustomer.sqFileMaster, "Master file")
        ModListView.alGraph = New ArrayList
        ModListView.bmGraphWasCalledbyQuickTotals = True
        Dim g As New FormGraphInput
        Try
            g.Show()
            Application.DoEvents()
            g.ListBoxFields.SelectedItem = "09 " & moddata.saFName(9)
            g.ComboBoxAmount.SelectedItem = "04 " & moddata.saFName(4)
            g.btnGraph.PerformClick()
            Application.DoEvents()
            ' Header, then one line a GL account in order: 6100, 6200, 6300.
            Assert.Equal(4, ModListView.alGraph.Count)
            Dim sa() As String = Split(CStr(ModListView.alGraph(1)), moddata.cmChar)
            Assert.Equal("6100", sa(1))
            Assert.Equal("1", sa(3))
            Assert.Equal("12,000.00", sa(4))
            Assert.Equal("9,000.00", Split(CStr(ModListView.alGraph(3)), moddata.cmChar)(4))
            Assert.Equal(3, g.ListView2.Items.Count)
            Assert.NotNull(g.PictureBox1.Image)
        Finally
            ModListView.bmGraphWasCalledbyQuickTotals = False
            g.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FieldFiltersFollowTheReportOptionsRules()
        StartCompany()
        Dim f As New FormReport
        Try
            ' Alpha: ?contains, -excludes, plain equals without case.
            Assert.True(ModFASB.pfunFieldMeetsFilter(15, "Acme Insurance", "?acme"))
            Assert.False(ModFASB.pfunFieldMeetsFilter(15, "Sample Software", "?acme"))
            Assert.False(ModFASB.pfunFieldMeetsFilter(15, "Sample Software", "-Sample"))
            Assert.True(ModFASB.pfunFieldMeetsFilter(15, "Acme Insurance", "-Sample"))
            Assert.True(ModFASB.pfunFieldMeetsFilter(13, "ins", "INS" & vbCrLf & "SW"))
            Assert.False(ModFASB.pfunFieldMeetsFilter(13, "RENT", "INS" & vbCrLf & "SW"))
            ' ?blank and ?value.
            Assert.True(ModFASB.pfunFieldMeetsFilter(16, "", "?blank"))
            Assert.False(ModFASB.pfunFieldMeetsFilter(16, "T-1", "?blank"))
            Assert.True(ModFASB.pfunFieldMeetsFilter(16, "T-1", "?value"))
            ' Numeric: whole values, both > and < must hold.
            Assert.True(ModFASB.pfunFieldMeetsFilter(4, "9000.00", ">5000" & vbCrLf & "<10000"))
            Assert.False(ModFASB.pfunFieldMeetsFilter(4, "12000.00", ">5000" & vbCrLf & "<10000"))
            Assert.True(ModFASB.pfunFieldMeetsFilter(4, "12,000.00", "12000"))
            Assert.False(ModFASB.pfunFieldMeetsFilter(4, "1000.00", "-1000"))
            ' Partial values: #start.length, and #n the n-th hyphenated part of a GL number.
            Assert.True(ModFASB.pfunFieldMeetsFilter(15, "Acme Insurance", "#1.4" & vbCrLf & "ACME"))
            Assert.False(ModFASB.pfunFieldMeetsFilter(15, "Sample Software", "#1.4" & vbCrLf & "ACME"))
            Assert.True(ModFASB.pfunFieldMeetsFilter(9, "123-45-6789", "#2" & vbCrLf & "45"))
            Assert.True(ModFASB.pfunFieldMeetsFilter(9, "123 45 6789", "#2" & vbCrLf & "45"))
            Assert.False(ModFASB.pfunFieldMeetsFilter(9, "123-46-6789", "#2" & vbCrLf & "45"))
        Finally
            f.Dispose()
        End Try
    End Sub

    ' The par amortization report of the FASB calculators (USCPARAMORTIZATION through
    ' modReportingSortWork): records sorted and subtotalled on their par GL accounts (fields 9
    ' and 10), the par totals, and one journal line a subtotal, field 9's account credited and
    ' field 10's debited with the period's par amortization.
    <Fact>
    Public Sub ParAmortizationReportTotalsAndJournalsEachParAccount()
        moddata.imMaxFields = 63
        ModDocVALREREL.smUSCchoice = "44"
        ModAllocate.almJVArray = New ArrayList
        moddata.bmCancelPBar = False
        moddata.bmMoreReportsAreComing = False
        Dim alRecords As New ArrayList
        For Each sa As String() In {New String() {"B1", "01/15/2025", "100000.00", "1000.00", "3000.00", "97000.00"},
                                    New String() {"B2", "03/01/2025", "50000.00", "500.00", "1500.00", "48500.00"}}
            ReDim moddata.samRecord(moddata.imMaxFields)
            For i As Integer = 0 To moddata.imMaxFields
                moddata.samRecord(i) = ""
            Next
            moddata.samRecord(0) = " "
            moddata.samRecord(30) = sa(0)
            moddata.samRecord(3) = sa(1)
            moddata.samRecord(12) = "12/31/2029"
            moddata.samRecord(4) = sa(2)
            moddata.samRecord(24) = sa(3)
            moddata.samRecord(25) = sa(4)
            moddata.samRecord(26) = sa(5)
            moddata.samRecord(27) = "60"
            moddata.samRecord(29) = "48"
            moddata.samRecord(11) = "D"
            moddata.samRecord(9) = "4000"
            moddata.samRecord(10) = "1200"
            alRecords.Add(moddata.modPack())
        Next

        ModReporting.modReportingSortWork(alRecords, "3,9,10", "9,10", "USCPARAMORTIZATION", True, "January 2026", "Par amortization")

        Dim sPage As String = String.Join(vbLf, ModCustomer.salPage.Cast(Of Object).Select(Function(o) CStr(o)))
        Assert.Contains("B1", sPage)
        Assert.Contains("B2", sPage)
        Assert.Contains("150,000.00", sPage)
        Assert.Contains("145,500.00", sPage)
        Assert.Equal(2, ModAllocate.almJVArray.Count)
        ModAllocate.modsubAllocateUnpackJVArray(CStr(ModAllocate.almJVArray(0)))
        Assert.Equal("4000", ModGlobals.smJVGLNumber)
        Assert.Equal("C", ModAllocate.smJournalDorC)
        Assert.Equal(1500D, ModAllocate.dmJournalAmount)
        ModAllocate.modsubAllocateUnpackJVArray(CStr(ModAllocate.almJVArray(1)))
        Assert.Equal("1200", ModGlobals.smJVGLNumber)
        Assert.Equal("D", ModAllocate.smJournalDorC)
        Assert.Equal(1500D, ModAllocate.dmJournalAmount)
    End Sub

    ' The FASB trial balance (USCFASBTB) weights its rates by par: a holding whose EIR is blank
    ' adds neither its coupon nor its par, so the report total's rate is the other holding's.
    <Fact>
    Public Sub TrialBalanceLeavesAHoldingWithABlankRateOutOfTheWeightedRates()
        StartCompany()
        moddata.imMaxFields = 63
        ModDocVALREREL.smUSCchoice = "44"
        ModAllocate.almJVArray = New ArrayList
        moddata.bmCancelPBar = False
        moddata.bmMoreReportsAreComing = False
        Dim alRecords As New ArrayList
        For Each sa As String() In {New String() {"B1", "5", "6"}, New String() {"B2", "4", ""}}
            ReDim moddata.samRecord(moddata.imMaxFields)
            For i As Integer = 0 To moddata.imMaxFields
                moddata.samRecord(i) = "0"
            Next
            moddata.samRecord(0) = " "
            moddata.samRecord(30) = sa(0)
            moddata.samRecord(14) = "100000.00"
            moddata.samRecord(15) = sa(1)
            moddata.samRecord(16) = sa(2)
            moddata.samRecord(11) = "D"
            alRecords.Add(moddata.modPack())
        Next

        ModReporting.modReportingSortWork(alRecords, "30", "", "USCFASBTB", False, "January 2026", "")

        Dim sTotal As String = ModCustomer.salPage.Cast(Of Object).Select(Function(o) CStr(o)).Last(Function(s) s.Contains("2 for Report"))
        Assert.Contains("200,000.00", sTotal)
        Assert.Contains("6.00000", sTotal)
        Assert.Contains("5.00000", sTotal)
    End Sub

    ' GLQ's Trial Balance Listing, clicked on the System Menu's Reports list: its Report Options
    ' screen offers the printer icon, and the printed February 2026 listing holds the accounts.
    <Fact>
    Public Sub GlTrialBalanceFromTheReportsListPrintsOnThePrinter()
        RequirePrinter()
        Dim sWork As String = StartCompany()
        Dim sPrintFile As String = Path.Combine(sWork, "Printed.ps")
        Dim bPrinterIcon As Boolean = False
        Dim t As Timer = AnswerDialogs(New List(Of String))
        AddHandler t.Tick, Sub()
                               For Each g As FormReportGL In Application.OpenForms.OfType(Of FormReportGL)().ToList()
                                   If Not g.Visible OrElse bPrinterIcon Then Continue For
                                   bPrinterIcon = g.LabelPrintRecords.Visible
                                   If Not bPrinterIcon Then g.Close() : Continue For
                                   g.PrintDocument1.PrinterSettings.PrintToFile = True
                                   g.PrintDocument1.PrinterSettings.PrintFileName = sPrintFile
                                   g.tboxCalcFrom.Text = "02/01/2026"
                                   g.tboxCalcThru.Text = "02/28/2026"
                                   g.GetType().GetMethod("LabelPrintRecords_MouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {g.LabelPrintRecords, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
                                   If g.Visible Then g.Close()
                               Next
                           End Sub
        moddata.bmAlwaysUseDefaultPrinter = True
        ' The System Menu's Load sets print settings for the session; they are put back after it
        ' closes, as the other tests find them (with its bmMultipleScreens a print preview closed
        ' at once cancels a report).
        Dim bMultipleScreens As Boolean = moddata.bmMultipleScreens
        Dim bBlankLine As Boolean = moddata.bmPrintBlankLineAfterBoxedTitle
        Dim f As New FormSystem
        Try
            f.Show()
            Application.DoEvents()
            f.ListView1.Items(4).Selected = True
            Application.DoEvents()
            f.ListView2.Items(0).Selected = True
            GetType(FormSystem).GetMethod("ListView2_MouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.ListView2, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
            GetType(FormSystem).GetMethod("ListView2_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.ListView2, EventArgs.Empty})
        Finally
            moddata.bmAlwaysUseDefaultPrinter = False
            t.Stop()
            t.Dispose()
            f.Close()
            moddata.bmMultipleScreens = bMultipleScreens
            moddata.bmPrintBlankLineAfterBoxedTitle = bBlankLine
        End Try
        Assert.True(bPrinterIcon)
        Dim sText As String = PostScriptText(File.ReadAllText(sPrintFile))
        Assert.Contains("Cash in bank", sText)
        Assert.Contains("15,000.00", sText)
    End Sub
End Class
