' Excel (issue 12): the retrospective workbooks of the loan portfolio screens 501 and 502, and the
' import of screen 141. Each test imports a portfolio through the screen's File menu and lets the
' screen calculate it as of December 2024; for 501 and 502 it then opens one loan's schedule as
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
        Return sWork
    End Function

    ' The screen the calculator menu opens for the code (with the working files and record layout
    ' the menu sets, 584 taking screen 10's), shown, its calendar set to the month, and the file
    ' imported through its File menu ("Import a file"), the file chosen already.
    Private Shared Function ImportThroughScreen(sCode As String, sFile As String, dMonth As Date) As Form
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
        FindMethod(f.GetType(), "btnf7_Click").Invoke(f, {Nothing, EventArgs.Empty})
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

    ' 501 imports through File, "Open Excel"; as a demo it offers the sample workbook
    ' RetroRecords.xlsx of the current folder, here a copy of Loans502.txt.
    <Fact>
    Public Sub Retro501WorkbookIsTheScheduleOfTheImportedLoan()
        RetroLoanWorkbookHoldsTheSchedule("RetroRecords.xlsx", False)
    End Sub

    ' 141: the pools of Pools141.txt with the columns I to O the screen's files carry, as the file of
    ' December 2024 (its name starts with its month), November's history on file. The import
    ' verifies the file, reads last month's history and calculates the pools: each pool with a
    ' payment date is listed and goes into December's history; November's pool the file no longer
    ' has is listed as missing.
    <Fact>
    Public Sub PoolFileIsImportedComparedWithLastMonthAndCalculated()
        PortfolioWorkFolder("Pools141.txt", "202412Pools.txt")
        Dim alLines As New List(Of String)(File.ReadAllLines("202412Pools.txt"))
        For k As Integer = 0 To alLines.Count - 1
            alLines(k) &= If(k = 0, vbTab & "Payments Per Year" & vbTab & "J" & vbTab & "K" & vbTab & "L" & vbTab & "M" & vbTab & "N" & vbTab & "O", vbTab & "12" & New String(CChar(vbTab), 6))
        Next
        File.WriteAllLines("202412Pools.txt", alLines)
        Dim answerer As MessageAnswerer = Nothing
        Dim alRows As New List(Of String)
        Dim sMasters As String = Nothing
        RunSta(Sub()
                   sMasters = ModForm.qfunGetWorkingFolder(ModRENLAVO.smProgram) & "\" & ModDocVALREREL.smVALREREL310ExcelMasterFilesFolder
                   Directory.CreateDirectory(sMasters)
                   moddata.modDatasubSaveAnyFile(sMasters & "\Master202411Pools1.txt", "Saving Posting Masters files", New ArrayList From {"POOL-Z" & moddata.smdot & "95000.00" & moddata.cmChar & "300.00" & moddata.cmChar & "1200.00"}, True)
                   Dim f As Form = Nothing
                   answerer = New MessageAnswerer
                   Try
                       ' The screen reads the file's month from a Windows path.
                       f = ImportThroughScreen("141", Directory.GetCurrentDirectory() & "\202412Pools.txt", New Date(2024, 12, 31))
                       alRows.AddRange(CType(Member(f, "ListView1"), ListView).Items.Cast(Of ListViewItem)().Select(Function(r) r.Text.Trim()))
                   Finally
                       answerer.Dispose()
                       If f IsNot Nothing Then f.Close() : f.Dispose()
                   End Try
               End Sub)
        Dim sMessages As String = String.Join(" // ", answerer.Messages)
        Assert.True(alRows.Contains("POOL-A") AndAlso alRows.Contains("POOL-B") AndAlso alRows.Contains("POOL-C"), String.Join(" | ", alRows) & " // " & sMessages)
        Assert.DoesNotContain("POOL-D", alRows)
        Assert.Contains("POOL-Z", alRows)
        Dim sHistory As String = File.ReadAllText(sMasters.Replace("\", "/") & "/Master202412Pools1.txt")
        Assert.True({"POOL-A", "POOL-B", "POOL-C"}.All(Function(s) sHistory.Contains(s)) AndAlso Not sHistory.Contains("POOL-Z"), sHistory)
    End Sub

#End Region

End Class
