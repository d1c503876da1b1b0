' Excel: the retrospective workbooks of the loan portfolio screens 501, 502 and 584, the
' import of screen 141 and the deals files of screen 584 with their history. Each test imports a
' portfolio through the screen's File menu and lets the screen calculate it as of a month (December
' 2024; March 2024 for 584); for 501, 502 and 584 it then opens one loan's schedule as
' the screen does (double-click, then the schedule chosen in the option box) and reads back the
' workbook saved and handed to Excel (the stand-in stubs/ExcelProgram/Excel).
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports RENLAVO

Partial Public Class ExcelTests

#Region "Loan portfolio screens"

    Private Shared Function FindMethod(t As Type, sName As String) As MethodInfo
        While t IsNot Nothing
            Dim m As MethodInfo = t.GetMethod(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
            If m IsNot Nothing Then Return m
            t = t.BaseType
        End While
        Throw New MissingMethodException(sName)
    End Function

    Private Shared Function FindField(t As Type, sName As String) As FieldInfo
        While t IsNot Nothing
            Dim fi As FieldInfo = t.GetField(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly)
            If fi IsNot Nothing Then Return fi
            t = t.BaseType
        End While
        Throw New MissingFieldException(sName)
    End Function

    ' The stand-in for the Excel program (stubs/ExcelProgram/Excel) first on the PATH, noting in a
    ' log the workbooks it is handed; without it the hand-off fails and, with a worker thread
    ' alive, the error ends the program.
    Private Class ExcelProgramOnPath
        Implements IDisposable
        Private ReadOnly sPath As String = Environment.GetEnvironmentVariable("PATH")
        Friend ReadOnly Log As String = Path.Combine(Path.GetTempPath(), "renlavo-excel-" & Guid.NewGuid().ToString("N") & ".txt")

        Sub New()
            Environment.SetEnvironmentVariable("PATH", FolderHolding(Path.Combine("stubs", "ExcelProgram", "Excel")) & Path.PathSeparator & sPath)
            Environment.SetEnvironmentVariable("EXCEL_STANDIN_LOG", Log)
        End Sub

        ' The workbooks handed to Excel, waiting a little for the last to be noted.
        Function Opened(iCount As Integer) As String()
            For i As Integer = 1 To 50
                If File.Exists(Log) AndAlso File.ReadAllLines(Log).Length >= iCount Then Exit For
                Thread.Sleep(100)
            Next
            Return If(File.Exists(Log), File.ReadAllLines(Log), New String() {})
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Environment.SetEnvironmentVariable("PATH", sPath)
            Environment.SetEnvironmentVariable("EXCEL_STANDIN_LOG", Nothing)
            File.Delete(Log)
        End Sub
    End Class

    ' A control of the screen (a WithEvents property) or a field.
    Private Shared Function Member(o As Object, sName As String) As Object
        Dim p As PropertyInfo = o.GetType().GetProperty(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return FindField(o.GetType(), sName).GetValue(o)
    End Function

    ' A scratch copy of data/ made the current folder, with company 1 (PPQ) loaded as the System
    ' Menu leaves it, and the test portfolio copied in under the name given.
    Private Shared Function PortfolioWorkFolder(sData As String, sAs As String) As String
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-workbooks-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        For Each sFile As String In Directory.GetFiles(FolderHolding(Path.Combine("data", "System.txt")))
            File.Copy(sFile, Path.Combine(sWork, Path.GetFileName(sFile)))
        Next
        File.Copy(Path.Combine(FolderHolding(Path.Combine("tests", "RENLAVO.Tests", "data", sData)), sData), Path.Combine(sWork, sAs))
        Directory.SetCurrentDirectory(sWork)
        ModCustomer.psubModCustomerReadSystem()
        ModCustomer.psubModCustomerPPQ()
        moddata.FPBarForm = New FormProgressBar
        ' No cancel left pending by an earlier import (a canceled import leaves it set).
        moddata.bmCancelPBar = False
        Return sWork
    End Function

    ' The screen the calculator menu opens for the code (with the working files and record layout
    ' the menu sets, 584 taking screen 10's), shown, its calendar set to the month, and the file
    ' imported through its File menu ("Import a file"), the file chosen already.
    Private Shared Function ImportThroughScreen(sCode As String, sFile As String, dMonth As Date, Optional sLabel As String = Nothing) As Form
        ModDocVALREREL.modsetVALRERELWorkingFileNames(sCode)
        ModDocVALREREL.modsubUSCsetSamRecord(If(sCode = "584", "10", sCode))
        ModDocVALREREL.smUSCchoice = sCode
        Dim f As Form = ModRENLAVO.modTHRIFTYGetForm("VALREREL")
        f.Show()
        Application.DoEvents()
        ' The calculation thread writes its summary into RTB2; under Mono's X11 driver a box
        ' scrolled from another thread while this one waits for events can hang both, so the
        ' summary goes to a box of no window.
        f.GetType().GetProperty("RTB2", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(f, New RichTextBox)
        CType(Member(f, "DP1"), DateTimePicker).Value = dMonth
        FindField(GetType(MasterForm), "bqAskFileImportOpenQuestion").SetValue(f, False)
        CType(Member(f, "OpenFileDialog1"), OpenFileDialog).FileName = sFile
        If sLabel Is Nothing Then
            FindMethod(f.GetType(), "btnf7_Click").Invoke(f, {Nothing, EventArgs.Empty})
        Else
            FindMethod(Member(f, sLabel).GetType(), "OnMouseUp").Invoke(Member(f, sLabel), {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
        End If
        Application.DoEvents()
        Return f
    End Function

    ' Double-clicks the loan's row, as the user opens its schedule, and waits for the workbook.
    Private Shared Sub OpenSchedule(f As Form, sId As String)
        Dim lv As ListView = CType(Member(f, "ListView1"), ListView)
        Dim row As ListViewItem = lv.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(r) r.Text.Trim() = sId)
        Assert.True(row IsNot Nothing, "no row " & sId & " in: " & String.Join(" | ", lv.Items.Cast(Of ListViewItem)().Select(Function(r) r.Text)))
        row.Selected = True
        FindMethod(f.GetType(), "ListView1_DoubleClick").Invoke(f, {lv, EventArgs.Empty})
        If moddata.oThread IsNot Nothing Then moddata.oThread.Join(TimeSpan.FromMinutes(2))
        Application.DoEvents()
    End Sub

    Private Shared Function RetroWorkbookPath() As String
        Return moddata.modfungetVALRERELUserFolderpath() & "BELTERA-PopulateExcel.xlsx"
    End Function

    ' The cells of a sheet as text, row by row, for a failing assertion's message.
    Private Shared Function SheetText(ws As IXLWorksheet) As String
        Return String.Join(vbLf, ws.RowsUsed().Select(Function(r) String.Join(" | ", r.CellsUsed().Select(Function(c) c.Address.ToStringRelative() & "=" & c.GetFormattedString()))))
    End Function

    ' Screens 501 and 502 (code 10 with its retrospective flag): the loan file Loans502.txt,
    ' imported as sImport and calculated as of December 2024; the schedule of loan R502-1 (fee income
    ' 600 on 2,000,000 at 7.5% over 36 months from January 2024) from its first month is written to
    ' the workbook, which is handed to Excel.
    Private Shared Sub RetroLoanWorkbookHoldsTheSchedule(sImport As String, bRetro502 As Boolean)
        PortfolioWorkFolder("Loans502.txt", "Loans502.txt")
        If sImport.EndsWith(".xlsx") Then
            ' The worksheet: the provider takes its first row as column names, so, as the screen
            ' reads the first row it is handed as the headings, the headings stand on two rows.
            Using wbIn As New XLWorkbook
                Dim wsIn As IXLWorksheet = wbIn.AddWorksheet("Loans")
                Dim alLines As New List(Of String)(File.ReadAllLines("Loans502.txt"))
                alLines.Insert(0, alLines(0))
                For i As Integer = 0 To alLines.Count - 1
                    Dim sa() As String = alLines(i).Split(CChar(vbTab))
                    For j As Integer = 0 To sa.Length - 1
                        If sa(j) <> "" Then wsIn.Cell(i + 1, j + 1).Value = sa(j)
                    Next
                Next
                wbIn.SaveAs(sImport)
            End Using
        End If
        Dim sBook As String = RetroWorkbookPath()
        If File.Exists(sBook) Then File.Delete(sBook)
        Dim answerer As MessageAnswerer = Nothing
        Dim sOpened() As String = Nothing
        Using excel As New ExcelProgramOnPath
            RunSta(Sub()
                       moddata.bmVALREREL502Retro = bRetro502
                       moddata.bmVALREREL501Retro = Not bRetro502
                       Dim f As Form = Nothing
                       answerer = New MessageAnswerer With {.OptionRow = 0}
                       Try
                           f = ImportThroughScreen("10", Path.Combine(Directory.GetCurrentDirectory(), sImport), New Date(2024, 12, 31))
                           OpenSchedule(f, "R502-1")
                       Finally
                           answerer.Dispose()
                           moddata.bmVALREREL502Retro = False
                           moddata.bmVALREREL501Retro = False
                           If f IsNot Nothing Then f.Close() : f.Dispose()
                       End Try
                   End Sub)
            sOpened = excel.Opened(1)
        End Using
        Assert.True(File.Exists(sBook), "no workbook; messages: " & String.Join(" // ", answerer.Messages))
        Assert.Equal({sBook}, sOpened)
        Using wb As New XLWorkbook(sBook)
            Dim ws As IXLWorksheet = wb.Worksheet(1)
            Dim sSheet As String = SheetText(ws)
            Assert.True(ws.Cell("B1").GetText() = "R502-1" AndAlso ws.Cell("A48").GetText() = "Totals", sSheet)
            ' The opening row: principal, fee income and the book value they leave.
            Assert.Equal(2000000.0, ws.Cell("H11").GetDouble())
            Assert.Equal(600.0, ws.Cell("I11").GetDouble())
            Assert.Equal(1999400.0, ws.Cell("J11").GetDouble())
            ' January 2024: a month's interest at the stated 7.5%, the rest of the payment principal.
            Assert.Equal(12500.0, ws.Cell("C12").GetDouble())
            Assert.Equal(49712.44, ws.Cell("F12").GetDouble(), 2)
            ' The effective rate is the one at which the 36 payments are worth the book value.
            Dim r As Double = ws.Cell("L11").GetDouble() / 12
            Dim dWorth As Double = 0
            For k As Integer = 1 To 36
                dWorth += ws.Cell(11 + k, 2).GetDouble() / (1 + r) ^ k
            Next
            Assert.Equal(1999400.0, dWorth, 0)
            ' Over the term the whole fee is recognized and the whole principal repaid.
            Assert.Equal(600.0, ws.Cell("D48").GetDouble())
            Assert.Equal(2000000.0, ws.Cell("F48").GetDouble())
            Assert.Equal("#,##0.00_);(#,##0.00)", ws.Cell("F12").Style.NumberFormat.Format)
            Assert.Equal("0.00000%", ws.Cell("L12").Style.NumberFormat.Format)
        End Using
    End Sub

    ' 502 imports through File, "Import a Source File".
    <Fact>
    Public Sub Retro502WorkbookIsTheScheduleOfTheImportedLoan()
        RetroLoanWorkbookHoldsTheSchedule("Loans502.txt", True)
    End Sub

    ' 500: Loans500Yields.txt as of December 2026; a double click on T500-1's row (1,200,000 at 5%
    ' bought at 98) saves its worksheet with the formulas and hands it to Excel: its yield and
    ' December's recognition (row 49) are the screen's 6.02872% and 339.77.
    <Fact>
    Public Sub Retro500WorkbookIsTheScheduleOfTheDoubleClickedLoan()
        LoanPortfolioScreensTests.StartVALREREL("500", "500")
        ModFASB.bmVALREREL72BusinessVersion = True
        ModFASB.bmVALREREL72IsOmnibus = True
        Dim sBook As String = RetroWorkbookPath()
        If File.Exists(sBook) Then File.Delete(sBook)
        Dim sOpened() As String
        Using excel As New ExcelProgramOnPath
            Try
                RunSta(Sub()
                           Dim f As New FormVALREREL500RetroLoans
                           LoanPortfolioScreensTests.ImportThroughF7(f, f.DP1, f.OpenFileDialog1, "Loans500Yields.txt", New Date(2026, 12, 31))
                           Using answerer As New MessageAnswerer
                               OpenSchedule(f, "T500-1")
                           End Using
                           f.Close()
                       End Sub)
            Finally
                ModFASB.bmVALREREL72BusinessVersion = False
                ModFASB.bmVALREREL72IsOmnibus = False
            End Try
            sOpened = excel.Opened(1)
        End Using
        Assert.Equal({sBook}, sOpened)
        Using wb As New XLWorkbook(sBook)
            Dim ws As IXLWorksheet = wb.Worksheet(1)
            Assert.True(ws.Cell("B1").GetText() = "T500-1", SheetText(ws))
            Assert.Equal(0.0602872, ws.Cell("B7").GetDouble(), 7)
            Assert.Equal(339.77, ws.Cell("G49").GetDouble())
        End Using
    End Sub

    ' 501 imports through File, "Open Excel"; as a demo it offers the sample workbook
    ' RetroRecords.xlsx of the current folder, here a copy of Loans502.txt.
    <Fact>
    Public Sub Retro501WorkbookIsTheScheduleOfTheImportedLoan()
        RetroLoanWorkbookHoldsTheSchedule("RetroRecords.xlsx", False)
    End Sub

    ' 310: Loans310.txt imported by "Import a Loan File" as of December 2024: L310-1 (100,000 at
    ' 6%, fee income 720, 36 payments of 3,042.19) gets its effective rate, the loan whose rate is
    ' "five" is an error row; the Reports F8 label the import shows posts L310-1's December income.
    <Fact>
    Public Sub CurrentBalanceLoansAreImportedWithTheirErrorRows()
        PortfolioWorkFolder("Loans310.txt", "Loans310.txt")
        ' The calculator menu leaves no fee-column headings before it opens the screen.
        ReDim ModDocVALREREL.smVALREREL10GeneralLedgerColumnHeaderNames(1)
        Dim sRow As String = "", sRtb As String = "", sPosting As String = ""
        RunSta(Sub()
                   Dim answerer As New MessageAnswerer
                   Dim f As Form = ImportThroughScreen("310", Path.Combine(Directory.GetCurrentDirectory(), "Loans310.txt"), New Date(2024, 12, 31), "LabelF7")
                   answerer.Dispose()
                   Dim lv As ListView = CType(Member(f, "ListView1"), ListView)
                   sRow = String.Join("|", lv.Items.Cast(Of ListViewItem)().First(Function(r) r.Text.Trim() = "L310-1").SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))
                   sRtb = CType(Member(f, "RTB2"), RichTextBox).Text
                   sPosting = LoanPortfolioScreensTests.PostingFile(f, "LabelF_MouseUp", 1, Member(f, "LabelF8"), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                   ' Populate Excel F5 writes the list to the workbook and hands it to Excel.
                   Using excel As New ExcelProgramOnPath
                       LoanPortfolioScreensTests.CallPrivate(f, "LabelF_MouseUp", Member(f, "LabelF5"), New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                       Assert.Equal({RetroWorkbookPath()}, excel.Opened(1))
                   End Using
                   f.Close() : f.Dispose()
               End Sub)
        Using wb As New XLWorkbook(RetroWorkbookPath())
            Assert.Equal(CDbl(Split(sRow, "|")(3)), wb.Worksheet(1).RowsUsed().First(Function(r) r.Cell(1).GetString().Trim() = "L310-1").Cell(4).GetDouble())
        End Using
        Assert.StartsWith("L310-1|6.4858", sRow)
        Assert.Contains("Invalid Rate: five", sRtb)
        Assert.True(sPosting.Contains(vbTab & Split(sRow, "|")(3)), sPosting)
    End Sub

    ' 141: the pools of Pools141.txt (columns A to G a loan's, H the CPR rate, I the current pool, J
    ' an early payoff date, K to M the original pool, pool P&I and pool term to go) as the file of
    ' December 2024 (its name starts with its month), November's history on file. The import
    ' verifies the file, reads last month's history and calculates the pools: each pool with a
    ' payment date is listed and goes into December's history; November's pool the file no longer
    ' has is listed as missing.
    <Fact>
    Public Sub PoolFileIsImportedComparedWithLastMonthAndCalculated()
        Dim alRows As New List(Of String)
        Dim sMasters As String = ImportPools(Sub(f) alRows.AddRange(CType(Member(f, "ListView1"), ListView).Items.Cast(Of ListViewItem)().Select(Function(r) r.Text.Trim())))
        Assert.True(alRows.Contains("POOL-A") AndAlso alRows.Contains("POOL-B") AndAlso alRows.Contains("POOL-C"), String.Join(" | ", alRows))
        Assert.DoesNotContain("POOL-D", alRows)
        Assert.Contains("POOL-Z", alRows)
        Dim sHistory As String = File.ReadAllText(sMasters.Replace("\", "/") & "/Master202412Pools1.txt")
        Assert.True({"POOL-A", "POOL-B", "POOL-C"}.All(Function(s) sHistory.Contains(s)) AndAlso Not sHistory.Contains("POOL-Z"), sHistory)
    End Sub

    ' 141: a pool file whose PK-3 has the payment date 13/15/2026 (December 2026, November's
    ' history on file): the bad row is listed as an error and the other pools are calculated.
    <Fact>
    Public Sub PoolFileErrorRowsAreListedAndTheGoodPoolsCalculated()
        PortfolioWorkFolder("Pools141BadDate.txt", "202612Pools.txt")
        Dim alRows As New List(Of String), sRtb As String = ""
        RunSta(Sub()
                   Dim sMasters As String = ModForm.qfunGetWorkingFolder(ModRENLAVO.smProgram) & "\" & ModDocVALREREL.smVALREREL310ExcelMasterFilesFolder
                   Directory.CreateDirectory(sMasters)
                   moddata.modDatasubSaveAnyFile(sMasters & "\Master202611Pools1.txt", "Saving Posting Masters files", New ArrayList From {"PK-1" & moddata.smdot & "1000.00"}, True)
                   Dim answerer As New MessageAnswerer
                   Dim f As Form = ImportThroughScreen("141", Path.Combine(Directory.GetCurrentDirectory(), "202612Pools.txt"), New Date(2026, 12, 31))
                   answerer.Dispose()
                   alRows.AddRange(CType(Member(f, "ListView1"), ListView).Items.Cast(Of ListViewItem)().Select(Function(r) r.Text.Trim()))
                   sRtb = CType(Member(f, "RTB2"), RichTextBox).Text & String.Join(" // ", answerer.Messages)
                   f.Close() : f.Dispose()
               End Sub)
        Assert.True(alRows.Contains("PK-1") AndAlso alRows.Contains("PK-2") AndAlso Not alRows.Contains("PK-3"), String.Join(" | ", alRows) & vbLf & sRtb)
        Assert.Contains("13/15/2026", sRtb)
    End Sub

    ' The pools imported on the 141 screen as the test above has it, then the step given while the
    ' screen is open; returns the master files folder.
    Private Shared Function ImportPools(thenDo As Action(Of Form)) As String
        PortfolioWorkFolder("Pools141.txt", "202412Pools.txt")
        Dim answerer As MessageAnswerer = Nothing
        Dim sMasters As String = Nothing
        RunSta(Sub()
                   sMasters = ModForm.qfunGetWorkingFolder(ModRENLAVO.smProgram) & "\" & ModDocVALREREL.smVALREREL310ExcelMasterFilesFolder
                   Directory.CreateDirectory(sMasters)
                   moddata.modDatasubSaveAnyFile(sMasters & "\Master202411Pools1.txt", "Saving Posting Masters files", New ArrayList From {"POOL-Z" & moddata.smdot & "95000.00" & moddata.cmChar & "300.00" & moddata.cmChar & "1200.00"}, True)
                   Dim f As Form = Nothing
                   answerer = New MessageAnswerer
                   Try
                       ' The path as the file dialog gives it here; the screen reads the file's month from its name.
                       f = ImportThroughScreen("141", Path.Combine(Directory.GetCurrentDirectory(), "202412Pools.txt"), New Date(2024, 12, 31))
                       thenDo(f)
                   Finally
                       answerer.Dispose()
                       If f IsNot Nothing Then f.Close() : f.Dispose()
                   End Try
               End Sub)
        Return sMasters
    End Function

    ' 040, Populate Excel (F5) once Omnibus40.txt is calculated as of December 2026: the list goes to
    ' the workbook handed to Excel, P40-2's December 66.19 in its column D.
    <Fact>
    Public Sub OmnibusPopulateExcelKeyWritesTheList()
        Using excel As New ExcelProgramOnPath
            LoanPortfolioScreensTests.OmnibusDecemberReport("F5")
            Assert.Equal({RetroWorkbookPath()}, excel.Opened(1))
        End Using
        Using wb As New XLWorkbook(RetroWorkbookPath())
            Assert.Equal(66.19, wb.Worksheet(1).RowsUsed().First(Function(r) r.Cell(1).GetString() = "P40-2").Cell(4).GetDouble())
        End Using
    End Sub

    ' 141, Reports, "Remaining Terms + Cash Flow Report" (December 2024, the file's month): each pool
    ' but the one paid off early with its original and current pool, their difference, the pool's
    ' P&I (POOL-A's from rate, current pool and term), its term to go and the CPR balance's (60
    ' months from January less the 12 paid); the report goes to Excel.
    <Fact>
    Public Sub PoolCashFlowReportShowsThePools()
        Using excel As New ExcelProgramOnPath
            ImportPools(Sub(f)
                            ' The Reports menu's item, enabled once the pools are calculated.
                            Dim mi As ToolStripMenuItem = CType(Member(f, "menuCashFlow"), ToolStripMenuItem)
                            Assert.True(mi.Enabled, "Cash Flow Report not enabled")
                            mi.PerformClick()
                            If moddata.oThread IsNot Nothing Then moddata.oThread.Join(TimeSpan.FromMinutes(2))
                            If moddata.pThread IsNot Nothing Then moddata.pThread.Join(TimeSpan.FromMinutes(2))
                            Application.DoEvents()
                        End Sub)
            excel.Opened(1)
        End Using
        ' The work folder's.
        Dim sBook As String = RetroWorkbookPath()
        Assert.True(File.Exists(sBook), "no cash flow report")
        Using wb As New XLWorkbook(sBook)
            Dim ws As IXLWorksheet = wb.Worksheet(1)
            Dim sSheet As String = SheetText(ws)
            Dim row = Function(sId As String) ws.RowsUsed().FirstOrDefault(Function(r) r.Cell(1).GetString().Trim() = sId)
            Assert.True(row("POOL-A") IsNot Nothing AndAlso row("POOL-B") IsNot Nothing AndAlso row("POOL-C") Is Nothing, sSheet)
            Dim a As IXLRow = row("POOL-A")
            Assert.Equal({3000000.0, 2400000.0, 600000.0, Math.Round(-Pmt(0.005, 48, 2400000.0), 2), 48.0}, Enumerable.Range(3, 5).Select(Function(c) Number(a.Cell(c).GetFormattedString())))
            Assert.Equal(48.0, Number(a.Cell(9).GetFormattedString()))
            Assert.Equal(42000.0, Number(row("POOL-B").Cell(6).GetFormattedString()))
        End Using
    End Sub

    ' 141: POOL-A's schedule (double-click): a row a month of its 60, the CPR balance paying its
    ' interest at 6% and a level payment with 8% CPR prepayments, the fee income of 1,500
    ' recognized at the IRR of those payments on the book value, December 2024 marked; the list
    ' shows that IRR and December's recognition and balances.
    <Fact>
    Public Sub PoolWorkbookIsTheScheduleOfThePool()
        Dim sOpened() As String
        Dim sRow() As String = Nothing
        Using excel As New ExcelProgramOnPath
            ImportPools(Sub(f)
                            sRow = CType(Member(f, "ListView1"), ListView).Items.Cast(Of ListViewItem)().First(Function(r) r.Text.Trim() = "POOL-A").SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text.Trim()).ToArray()
                            OpenSchedule(f, "POOL-A")
                        End Sub)
            sOpened = excel.Opened(1)
        End Using
        Dim sBook As String = RetroWorkbookPath()
        Assert.Equal({sBook}, sOpened)
        Using wb As New XLWorkbook(sBook)
            Dim ws As IXLWorksheet = wb.Worksheet(1)
            Dim sSheet As String = SheetText(ws)
            Assert.True(ws.Cell("A1").GetText() = "Record: POOL-A" AndAlso ws.Cell("A66").GetText() = "Totals", sSheet)
            Assert.Equal({100000.0, 1500.0, 98500.0}, {"F5", "G5", "H5"}.Select(Function(c) ws.Cell(c).GetDouble()))
            ' January 2024: a month's interest at 6%, the level payment's principal and 8% CPR's SMM.
            Assert.Equal(500.0, ws.Cell("C6").GetDouble())
            Dim dPrincipal As Double = Math.Round(-Pmt(0.005, 60, 100000.0) - 500, 2)
            dPrincipal += Math.Round((100000.0 - dPrincipal) * (1 - 0.92 ^ (1 / 12)), 2)
            Assert.Equal(dPrincipal, ws.Cell("K6").GetDouble(), 2)
            ' The IRR makes the payments worth the book value; the whole fee is recognized.
            Dim r As Double = ws.Cell("B4").GetDouble() / 12
            Dim dWorth As Double = Enumerable.Range(6, 60).Sum(Function(k) ws.Cell(k, 2).GetDouble() / (1 + r) ^ (k - 5))
            Assert.Equal(98500.0, dWorth, 0)
            Assert.Equal(1500.0, ws.Cell("D66").GetDouble(), 2)
            Assert.Equal(100000.0, ws.Cell("K66").GetDouble(), 2)
            Assert.True(ws.Cell("A17").GetText().Contains("12   ") AndAlso ws.Cell("M17").Style.Font.Bold, sSheet)
            Assert.Equal(Math.Round(ws.Cell("B4").GetDouble() * 100, 5), Number(sRow(1)))
            Assert.Equal({ws.Cell("L17").GetDouble(), ws.Cell("G17").GetDouble(), ws.Cell("F17").GetDouble()}, {Number(sRow(3)), Number(sRow(5)), Number(sRow(6))})
        End Using
    End Sub

    ' 141: the function keys work on the screen as its labels do: with the pools listed, F4
    ' (Finished) closes the screen.
    <Fact>
    Public Sub PoolScreenClosesOnF4()
        Dim bClosed As Boolean = False
        ImportPools(Sub(f)
                        FindMethod(f.GetType(), "OnKeyDown").Invoke(f, {New KeyEventArgs(Keys.F4)})
                        Application.DoEvents()
                        bClosed = f.IsDisposed OrElse Not f.Visible
                    End Sub)
        Assert.True(bClosed, "F4 left the 141 screen open")
    End Sub

    ' 584: the deals file of March 2024 (its name starts 202403), three merchant cash advances
    ' and one (row 5) with a First Pay Date that is no date, imported through the screen's File menu and
    ' calculated as of March 2024 (the file's month). Each deal is listed with its deferral, the
    ' part recognized through March and the face value its payments leave; the fourth is reported;
    ' the journal voucher writes the posting file.
    <Fact>
    Public Sub McaDealsFileIsImportedAndCalculatedForItsMonth()
        Dim alRows As New List(Of String())
        Dim sRtb As String = ""
        Dim sPosting As String = ""
        Dim dMonth As Decimal = 0D
        ImportMcaDeals(Sub(f)
                           alRows.AddRange(CType(Member(f, "ListView1"), ListView).Items.Cast(Of ListViewItem)().Select(Function(r) r.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text.Trim()).ToArray()))
                           sPosting = LoanPortfolioScreensTests.PostingFile(f, "psubF8PrintJournal", 1)
                           ' The screen's Closed handler empties its record list, so it is read here.
                           dMonth = LoanPortfolioScreensTests.Records().Sum(Function(sa) CDec(sa(24)))
                       End Sub, sRtb)
        Dim sList As String = String.Join(vbLf, alRows.Select(Function(r) String.Join(" | ", r))) & vbLf & sRtb
        Dim deal = Function(sId As String) alRows.FirstOrDefault(Function(r) r(0) = sId)
        Assert.True(deal("M1001") IsNot Nothing AndAlso deal("M1002") IsNot Nothing AndAlso deal("M1003") IsNot Nothing AndAlso deal("M1004") Is Nothing, sList)
        Assert.Contains("Row 5  Invalid First Pay Date", sRtb)
        ' The deferral is income less expense, times the percent owned.
        Assert.Equal({5600.0, 5000.0, 1850.0}, {"M1001", "M1002", "M1003"}.Select(Function(s) Number(deal(s)(3))))
        ' M1002 pays 25,000 weekly over the 48 weeks from 5 February: 8 payments through March.
        Assert.Equal(25000.0 - 8 * Math.Round(25000.0 / 48, 2), Number(deal("M1002")(5)), 2)
        For Each r As String() In {deal("M1001"), deal("M1002"), deal("M1003")}
            ' Part recognized through March and part deferred make the deferral.
            Assert.True(Number(r(4)) > 0 AndAlso Number(r(6)) > 0, sList)
            Assert.Equal(Number(r(3)), Number(r(4)) + Number(r(6)), 2)
        Next
        ' The journal voucher of the trial balance (F8, report 1) posts March's recognition of
        ' the three deals.
        Assert.True(dMonth > 0D AndAlso sPosting.Contains(vbTab & Format(dMonth, "0.00")), sPosting)
    End Sub

    ' 584: D2001 (face 25,000, deferral 4,500, 200 a business day from 1 March 2024, the schedule
    ' paying 193.80 so that the face value is repaid by 30 August) earns each payment day its
    ' carrying balance at the listed rate over 365, in full: 1,274.86 over March's 21 payments.
    <Fact>
    Public Sub McaFullPaymentsEarnTheWholeDayOfIncome()
        PortfolioWorkFolder("Mca584Days.txt", "202403Days.txt")
        Dim sRow() As String = Nothing
        ImportMcaFile("202403Days.txt", New Date(2024, 3, 31), Sub(f) sRow = CType(Member(f, "ListView1"), ListView).Items.Cast(Of ListViewItem)().First(Function(r) r.Text.Trim() = "D2001").SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text.Trim()).ToArray())
        Dim dRate As Double = Number(sRow(1)) / 100 / 365, dCarrying As Double = 20500.0, dMarch As Double = 0
        For iDay As Integer = 1 To 21
            Dim dDay As Double = Math.Round(dCarrying * dRate, 2)
            dMarch += dDay
            dCarrying += dDay - 193.8
        Next
        Assert.Equal(Math.Round(dMarch, 2), Number(sRow(4)), 2)
    End Sub

    ' The deals file imported on the 584 screen as the test above has it, then the step given
    ' while the screen is open; sRtb gets the results text and the messages answered.
    Private Shared Sub ImportMcaDeals(thenDo As Action(Of Form), ByRef sRtb As String)
        PortfolioWorkFolder("Mca584Deals.txt", "202403Deals.txt")
        sRtb = ImportMcaFile("202403Deals.txt", New Date(2024, 3, 31), thenDo)
    End Sub

    ' A deals file of the current folder imported on the 584 screen (the screen reads the file's
    ' month from a Windows path) and calculated as of dMonth; returns the results text and the
    ' messages answered.
    Private Shared Function ImportMcaFile(sFile As String, dMonth As Date, thenDo As Action(Of Form)) As String
        Dim answerer As MessageAnswerer = Nothing
        Dim sText As String = ""
        RunSta(Sub()
                   Dim f As Form = Nothing
                   answerer = New MessageAnswerer
                   Try
                       f = ImportThroughScreen("584", Directory.GetCurrentDirectory() & "\" & sFile, dMonth)
                       If moddata.oThread IsNot Nothing Then moddata.oThread.Join(TimeSpan.FromMinutes(2))
                       Application.DoEvents()
                       sText = CType(Member(f, "RTB2"), RichTextBox).Text
                       thenDo(f)
                   Finally
                       answerer.Dispose()
                       If f IsNot Nothing Then f.Close() : f.Dispose()
                   End Try
               End Sub)
        Return sText & vbLf & String.Join(" // ", answerer.Messages)
    End Function

    ' 584: deal M1002's schedule (double-click, then the workbook handed to Excel): a row a day
    ' from its first payment, the weekly payment on each due day, the balances at the rate the
    ' screen lists, and totals that repay the face value and recognize the whole deferral.
    <Fact>
    Public Sub McaWorkbookIsTheScheduleOfTheDeal()
        Dim sBook As String = RetroWorkbookPath()
        If File.Exists(sBook) Then File.Delete(sBook)
        Dim sRtb As String = ""
        Dim sRow() As String = Nothing
        Dim sMonth As String = ""
        Dim sOpened() As String = Nothing
        Using excel As New ExcelProgramOnPath
            ImportMcaDeals(Sub(f)
                               sRow = CType(Member(f, "ListView1"), ListView).Items.Cast(Of ListViewItem)().First(Function(r) r.Text.Trim() = "M1002").SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text.Trim()).ToArray()
                               sMonth = LoanPortfolioScreensTests.Records().First(Function(sa) sa(30) = "M1002")(24)
                               OpenSchedule(f, "M1002")
                           End Sub, sRtb)
            sOpened = excel.Opened(1)
        End Using
        sBook = RetroWorkbookPath()
        Assert.True(File.Exists(sBook), "no workbook; " & sRtb)
        Assert.Equal({sBook}, sOpened)
        Using wb As New XLWorkbook(sBook)
            Dim ws As IXLWorksheet = wb.Worksheet(1)
            Dim sSheet As String = SheetText(ws)
            Assert.True(ws.Cell("A1").GetText() = "M1002" AndAlso ws.Cell("A12").GetText().Contains("05 February 2024"), sSheet)
            ' The opening row: face value, deferral and the carrying balance they leave.
            Assert.Equal({25000.0, 5000.0, 20000.0}, {ws.Cell("H11").GetDouble(), ws.Cell("I11").GetDouble(), ws.Cell("J11").GetDouble()})
            Assert.Equal(Math.Round(25000.0 / 48, 2), ws.Cell("B12").GetDouble())
            ' The effective rate is the screen's, and at it (a week a payment) the 48 payments are
            ' worth the carrying balance.
            Dim dRate As Double = ws.Cell("L11").GetDouble()
            Assert.Equal(Number(sRow(1)) / 100, dRate, 7)
            Dim rowTotal As IXLRow = ws.RowsUsed().First(Function(r) r.Cell(1).GetString().StartsWith("Total days a payment was due"))
            Dim dWorth As Double = 0
            Dim iPaid As Integer = 0
            For iRow As Integer = 12 To rowTotal.RowNumber() - 1
                Dim dPaid As Double
                If ws.Cell(iRow, 2).TryGetValue(dPaid) Then iPaid += 1 : dWorth += dPaid / (1 + dRate / 52) ^ iPaid
            Next
            Assert.Equal(48, iPaid)
            Assert.Equal(20000.0, dWorth, 0)
            ' At the end of March the schedule leaves the face value and deferral the screen lists,
            ' and shows the month's recognition the screen calculated.
            Dim rowMarch As IXLRow = ws.RowsUsed().Last(Function(r) r.Cell(1).GetString().Contains("March 2024"))
            Assert.Equal(Number(sRow(5)), rowMarch.Cell(8).GetDouble(), 2)
            Assert.Equal(Number(sRow(6)), rowMarch.Cell(9).GetDouble(), 2)
            Assert.Equal(Number(sMonth), rowMarch.Cell(13).GetDouble(), 2)
            Assert.Equal(25000.0, rowTotal.Cell(2).GetDouble())
            Assert.Equal(5000.0, rowTotal.Cell(5).GetDouble())
            Assert.Equal("#,##0.00_);(#,##0.00)", ws.Cell("B12").Style.NumberFormat.Format)
            Assert.Equal("0.00000%", ws.Cell("L12").Style.NumberFormat.Format)
        End Using
    End Sub

    ' 584 with history files (MCAparams.txt, sixth letter T): each month's import saves the
    ' deals' history in the master files folder, and the next month's import reads it: where
    ' March's history shows a recognition 100.00 off the schedule's (as booked), April's
    ' recognition of that deal catches the difference up, the other deals' stays.
    <Fact>
    Public Sub McaHistoryOfLastMonthIsReadWithTheNextFile()
        PortfolioWorkFolder("Mca584Deals.txt", "202403Deals.txt")
        File.Copy("202403Deals.txt", "202404Deals.txt")
        File.WriteAllText("MCAparams.txt", "FTTFFT" & vbCrLf)
        Dim sMasters As String = ModForm.qfunGetWorkingFolder(ModRENLAVO.smProgram).Replace("\", "/") & "/" & ModDocVALREREL.smVALREREL310ExcelMasterFilesFolder
        ' A deal's line of a month's history: key (YYYYMM and ID), balance, recognized, life to
        ' date, payments.
        Dim line = Function(sMonth As String, sId As String) As String()
                       Dim sFile As String = sMasters & "/Master" & sMonth & "Deals1.txt"
                       Assert.True(File.Exists(sFile), "no history " & sFile)
                       Dim sLine As String = File.ReadAllLines(sFile).FirstOrDefault(Function(l) l.StartsWith(sMonth & sId & "\"))
                       Assert.True(sLine IsNot Nothing, sId & " not in " & sFile)
                       Return sLine.Split("\"c)
                   End Function
        ImportMcaFile("202403Deals.txt", New Date(2024, 3, 31), Sub(f) Return)
        Assert.Equal(689.48D, CDec(line("202403", "M1002")(2)))
        ImportMcaFile("202404Deals.txt", New Date(2024, 4, 30), Sub(f) Return)
        Dim dApril As Decimal = CDec(line("202404", "M1002")(2))
        Dim dAprilOther As Decimal = CDec(line("202404", "M1001")(2))
        ' March's recognition of M1002 booked 100.00 short.
        Dim sHistory As String = sMasters & "/Master202403Deals1.txt"
        Dim alMarch As List(Of String) = File.ReadAllLines(sHistory).ToList()
        Dim iLine As Integer = alMarch.FindIndex(Function(l) l.StartsWith("202403M1002\"))
        Dim saLine() As String = alMarch(iLine).Split("\"c)
        saLine(2) = Format(CDec(saLine(2)) - 100D, "#,##0.00")
        alMarch(iLine) = String.Join("\", saLine)
        File.WriteAllLines(sHistory, alMarch)
        Dim alTexts As New List(Of String)
        ImportMcaFile("202404Deals.txt", New Date(2024, 4, 30), Sub(f) alTexts.AddRange(CType(Member(f, "ListView1"), ListView).Items.Cast(Of ListViewItem)().Select(Function(r) r.Text.Trim())))
        Assert.Equal(dApril + 100D, CDec(line("202404", "M1002")(2)))
        Assert.Equal(dAprilOther, CDec(line("202404", "M1001")(2)))
        ' The catch-up is listed as an adjustment to prior period income, with its journal voucher.
        Assert.Contains("Plus column ""Adjustments"" to prior period Income", alTexts)
        Assert.Contains("Journal Voucher for Income", alTexts)
    End Sub

    ' 584 with payments allowed (MCAparams.txt, first letter T) and no payments file read: the
    ' payments list is empty, which the import takes as a canceled payments pick; the import
    ' stops with that error and the cancel message, listing no deal, instead of hanging.
    <Fact>
    Public Sub McaImportWithPaymentsAllowedAndNoPaymentsFileIsCanceled()
        PortfolioWorkFolder("Mca584Deals.txt", "202403Deals.txt")
        File.WriteAllText("MCAparams.txt", "TTT" & vbCrLf)
        Dim iRows As Integer = -1
        Dim saErrors() As String = {}
        Dim sRtb As String = ImportMcaFile("202403Deals.txt", New Date(2024, 3, 31),
                                           Sub(f)
                                               iRows = CType(Member(f, "ListView1"), ListView).Items.Count
                                               saErrors = ModFASB.alFASBErrors.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
                                           End Sub)
        Assert.Contains("Canceled", saErrors)
        Assert.Contains("All records may not be accounted for.", sRtb)
        Assert.Equal(0, iRows)
    End Sub

#End Region

End Class
