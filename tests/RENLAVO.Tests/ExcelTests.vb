' Excel: RATE and IRR worked out through Excel, "Populate Excel" (ModFormatExcel), the
' retrospective workbook of screen 500 (ModExcelFormulas), and the import of .xls/.xlsx worksheets
' (ClassOpenAFile). Excel here is the stand-in in stubs/Excel; the workbooks it writes are read back
' with ClosedXML.
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports RENLAVO

Partial Public Class ExcelTests

#Region "Set-up"

    Private Shared Function FolderHolding(sRelative As String) As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing
            If File.Exists(Path.Combine(d.FullName, sRelative)) Then Return Path.GetDirectoryName(Path.Combine(d.FullName, sRelative))
            d = d.Parent
        End While
        Throw New FileNotFoundException(sRelative)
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
        If Not t.Join(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("the step did not finish")
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
    End Sub

    ' Answers the program's message boxes, and OKs its error window (qsubQuickError's FormError,
    ' saying the saved workbook could not be opened, since no program opens it here), on whichever
    ' thread shows them.
    Private Class MessageAnswerer
        Implements IDisposable
        Private ReadOnly tmr As New System.Windows.Forms.Timer With {.Interval = 100}
        Friend ReadOnly Messages As New List(Of String)
        ' The row an option box gets picked (none when below 0).
        Friend OptionRow As Integer = -1

        Sub New()
            AddHandler tmr.Tick, AddressOf Tick
            tmr.Start()
        End Sub

        Private Sub Tick(sender As Object, e As EventArgs)
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If f.Visible AndAlso TypeOf f Is FormMessageBox AndAlso Not Equals(f.Tag, "answered") Then
                    f.Tag = "answered"
                    Messages.Add(CType(f, FormMessageBox).RTB1.Text)
                    f.BeginInvoke(Sub()
                                      moddata.smMsgBox(1) = Left(Trim(moddata.smMsgBox(3)) & "K", 1)
                                      f.GetType().GetMethod("psubclose", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
                                  End Sub)
                ElseIf f.Visible AndAlso TypeOf f Is FormError AndAlso Not Equals(f.Tag, "answered") Then
                    f.Tag = "answered"
                    Messages.Add(moddata.smHelpDescription)
                    f.BeginInvoke(Sub() CType(f, FormError).btnOK.PerformClick())
                ElseIf f.Visible AndAlso TypeOf f Is FormOptionBox AndAlso Not Equals(f.Tag, "answered") AndAlso OptionRow >= 0 Then
                    f.Tag = "answered"
                    Dim lv As ListView = CType(f, FormOptionBox).ListView1
                    Dim iRow As Integer = OptionRow
                    f.BeginInvoke(Sub()
                                      lv.Items(iRow).Selected = True
                                      f.GetType().GetMethod("ListView1_DoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {lv, EventArgs.Empty})
                                  End Sub)
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            tmr.Stop()
            tmr.Dispose()
        End Sub
    End Class

    Private Shared Function Number(s As String) As Double
        Return Double.Parse(s, Globalization.CultureInfo.CurrentCulture)
    End Function

#End Region

#Region "RATE and IRR"

    ' RATE: 36 payments of 332.14 pay off 10,000 at 1% a month.
    <Fact>
    Public Sub RateIsThePeriodRateAtWhichThePaymentsPayOffTheAmount()
        Try
            Dim r As Double = ModExcelFormulas.modExcelCalculateRate("10000", "332.14", 36)
            Dim dPresent As Double = 0
            For k As Integer = 1 To 36
                dPresent += 332.14 / (1 + r) ^ k
            Next
            Assert.Equal(10000.0, dPresent, 4)
            Assert.Equal(0.01, r, 4)
        Finally
            ModExcelFormulas.modExcelCloseVariables()
        End Try
    End Sub

    ' RATE or IRR that finds no rate (#NUM! for a term of 0, maturity on the start date, or for retro
    ' flows that never change sign) gives the failure value.
    <Fact>
    Public Sub RateOrIrrThatFindsNoRateGivesTheFailureValue()
        ReDim ModFASBUSCLoans501.dRetroArray(3, 2)
        ModFASBUSCLoans501.dRetroArray(1, 2) = 100
        ModFASBUSCLoans501.dRetroArray(2, 2) = 100
        Try
            Assert.Equal(-10000.0, ModExcelFormulas.modExcelCalculateRate("10000", "332.14", 0))
            Assert.Equal(-10000.0, ModExcelFormulas.modExcelCalculateIRR(1))
        Finally
            ModExcelFormulas.modExcelCloseVariables()
        End Try
    End Sub

    ' IRR over the retro flows of dRetroArray column 2: a zero flow is left out rather than counted
    ' as a period, and the last row is not read.
    <Fact>
    Public Sub IrrIsTheRateAtWhichTheRetroFlowsNetToZero()
        Dim flows() As Double = {0, -10000, 1300, 1300, 0, 1300, 1300, 1300, 0, 1300, 1300, 1300, 1300, 99999}
        ReDim ModFASBUSCLoans501.dRetroArray(flows.Length - 1, 2)
        For i As Integer = 0 To flows.Length - 1
            ModFASBUSCLoans501.dRetroArray(i, 2) = flows(i)
        Next
        Try
            Dim r As Double = ModExcelFormulas.modExcelCalculateIRR(1)
            Assert.True(r > 0 AndAlso r < 1, "rate " & r)
            Dim dNet As Double = 0
            Dim k As Integer = 0
            For i As Integer = 1 To flows.Length - 2
                If flows(i) = 0 Then Continue For
                dNet += flows(i) / (1 + r) ^ k
                k += 1
            Next
            Assert.Equal(0.0, dNet, 6)
        Finally
            ModExcelFormulas.modExcelCloseVariables()
        End Try
    End Sub

#End Region

#Region "Populate Excel"

    ' The distribution list of screens 141 and 310: the header row, the amounts as numbers in their
    ' money and rate formats, the coloured and boxed header rows kept in view; the saved workbook is
    ' then handed to Excel (the stand-in for the Excel program, which notes the file).
    <Fact>
    Public Sub PopulateExcelWritesTheRowsWithTheirFormats()
        Dim sName As String = "PopulateExcelTest-" & Guid.NewGuid().ToString("N") & ".xlsx"
        Dim sFile As String = moddata.modfungetVALRERELUserFolderpath() & sName
        Dim alin As New ArrayList From {
            "Loan" & vbTab & "Balance" & vbTab & "Payment" & vbTab & "Rate",
            "L1" & vbTab & "1,000.00" & vbTab & "50.00" & vbTab & "0.05000",
            "L2" & vbTab & "2,500.50" & vbTab & "(75.25)" & vbTab & "0.04250",
            "TOTALS:" & vbTab & "3,500.50" & vbTab & "-25.25" & vbTab & ""}
        Dim sError As String = Nothing
        Dim sOpened() As String
        Using excel As New ExcelProgramOnPath
            RunSta(Sub()
                       moddata.bmPDFmessageWasDisplayed = True
                       ModFormatExcel.smAlternateExcelPopulateName = sName
                       Using f As New Form, answerer As New MessageAnswerer
                           sError = ModFormatExcel.modFormatExcelCreateListviewFromArray(f, alin)
                           If moddata.oThread IsNot Nothing Then moddata.oThread.Join(TimeSpan.FromMinutes(2))
                       End Using
                   End Sub)
            sOpened = excel.Opened(1)
        End Using
        Assert.Equal("", sError)
        Try
            Assert.Equal({sFile}, sOpened)
            Using wb As New XLWorkbook(sFile)
                Dim ws As IXLWorksheet = wb.Worksheet(1)
                Assert.Equal({"Loan", "Balance", "Payment", "Rate"}, Enumerable.Range(1, 4).Select(Function(c) ws.Cell(1, c).GetText()))
                Assert.Equal(1000.0, ws.Cell(2, 2).GetDouble())
                Assert.Equal(-75.25, ws.Cell(3, 3).GetDouble())
                Assert.Equal(0.0425, ws.Cell(3, 4).GetDouble())
                Assert.Equal("TOTALS:", ws.Cell(4, 1).GetText())
                Assert.Equal(3500.5, ws.Cell(4, 2).GetDouble())
                Assert.Equal("#,##0.00_);(#,##0.00)", ws.Cell(3, 2).Style.NumberFormat.Format)
                Assert.Equal("#,##0.00000", ws.Cell(3, 4).Style.NumberFormat.Format)
                Assert.Equal(XLAlignmentHorizontalValues.Right, ws.Cell(3, 1).Style.Alignment.Horizontal)
                ' Two header rows: bold, boxed, column B on yellow, and frozen.
                Assert.True(ws.Cell(1, 1).Style.Font.Bold)
                Assert.Equal(XLBorderStyleValues.Thin, ws.Cell(2, 3).Style.Border.BottomBorder)
                Assert.Equal(System.Drawing.Color.Yellow.ToArgb(), ws.Cell(2, 2).Style.Fill.BackgroundColor.Color.ToArgb())
                Assert.Equal(2, ws.SheetView.SplitRow)
            End Using
        Finally
            File.Delete(sFile)
        End Try
    End Sub

#End Region

#Region "Retrospective workbook (500)"

    ' Screen 500's sheet: rows 1 to 13 are headers (B7 and B8 the rates), rows 14 on a month each.
    ' Every month 14 to 17 is a scheduled payment of 500, 600, 700 and 800.
    Private Shared Function Retro500Lines() As ArrayList
        Dim al As New ArrayList From {"OK"}
        For ic As Integer = 1 To 19
            Dim f As New List(Of String) From {"0"}
            For jc As Integer = 1 To 20
                If ic >= 14 Then
                    If jc = 1 Then
                        f.Add("Beginning Balance - " & (ic - 13) & "/1/2019")
                    Else
                        f.Add(CStr(ic * 100 + jc))
                    End If
                ElseIf jc = 2 AndAlso (ic = 7 OrElse ic = 8) Then
                    f.Add(If(ic = 7, "0.05", "0.01"))
                ElseIf ic >= 9 Then
                    f.Add("0")
                Else
                    f.Add("Header " & ic & "-" & jc)
                End If
            Next
            al.Add(String.Join(moddata.smdot, f))
        Next
        ReDim moddata.samRecord(80)
        moddata.samRecord(3) = "01/01/2019"
        moddata.samRecord(22) = "12/01/2030"
        moddata.samRecord(72) = "1"
        moddata.samRecord(73) = "A" & moddata.smdot & "B"
        moddata.samRecord(74) = String.Join(moddata.smdot, {"0", "500", "600", "700", "800", "0", "0", "0"})
        Return al
    End Function

    ' Column J discounts the payments still to come at the B8 rate (NPV); column H is this month's J
    ' less last month's J plus this month's payment, to cents (ROUND).
    <Fact>
    Public Sub Retro500ReadsBackTheValuesOfItsFormulas()
        Dim al As ArrayList = Nothing
        Try
            al = ModExcelFormulas.modExcelVALREREL500(Retro500Lines(), False, "01/01/2019", "12/31/2019")
        Finally
            ModExcelFormulas.modExcelCloseVariables()
        End Try
        Assert.Equal("OK", CStr(al(0)))
        Assert.Equal(6, al.Count)
        Dim d() As Double = {0, 500, 600, 700, 800, 1804} ' D of rows 13 to 18; row 18 keeps its own value
        Dim j(5) As Double
        j(0) = 0
        For i As Integer = 1 To 4
            For k As Integer = i + 1 To 5
                j(i) += d(k) / 1.01 ^ (k - i)
            Next
        Next
        For i As Integer = 1 To 4
            Dim f() As String = Split(CStr(al(i)), vbTab)
            Assert.Equal("0.05", f(0))
            Assert.Equal("0" & i & "/01/2019", f(1))
            Assert.Equal(d(i), Number(f(4)))
            Assert.Equal(j(i), Number(f(10)), 6)
            Assert.Equal(Math.Round(j(i) - j(i - 1) + d(i), 2), Number(f(8)), 6)
        Next
    End Sub

    ' Shown, the same sheet is saved as a workbook holding the formulas, their values and formats,
    ' and handed to Excel.
    <Fact>
    Public Sub Retro500WorkbookHoldsTheFormulasAndFormats()
        Dim sFile As String = moddata.modfungetVALRERELUserFolderpath() & "BELTERA-PopulateExcel.xlsx"
        If File.Exists(sFile) Then File.Delete(sFile)
        Dim al As ArrayList = Nothing
        Dim sOpened() As String
        Using excel As New ExcelProgramOnPath
            RunSta(Sub()
                       Using answerer As New MessageAnswerer
                           al = ModExcelFormulas.modExcelVALREREL500(Retro500Lines(), True, "01/01/2019", "12/31/2019")
                       End Using
                   End Sub)
            sOpened = excel.Opened(1)
        End Using
        Assert.Equal("OK", CStr(al(0)))
        Assert.Equal({sFile}, sOpened)
        Using wb As New XLWorkbook(sFile)
            Dim ws As IXLWorksheet = wb.Worksheet(1)
            Assert.Equal("NPV($B$8,D15:D18)", ws.Cell(14, 10).FormulaA1)
            Assert.Equal(600 / 1.01 + 700 / 1.01 ^ 2 + 800 / 1.01 ^ 3 + 1804 / 1.01 ^ 4, ws.Cell(14, 10).CachedValue.GetNumber(), 6)
            Assert.Equal("ROUND(J15-J14+D15,2)", ws.Cell(15, 8).FormulaA1)
            Assert.Equal(600.0, ws.Cell(15, 4).GetDouble())
            Assert.Equal("#,##0.00_);($#,##0.00)", ws.Cell(15, 2).Style.NumberFormat.Format)
            Assert.Equal("0.00000%", ws.Cell(15, 13).Style.NumberFormat.Format)
        End Using
    End Sub

#End Region

#Region "Import"

    ' An import screen reads a worksheet as it reads the worksheet's tab-separated text copy: the
    ' first row gives the column names, the others the rows.
    <Theory>
    <InlineData("excel-import.xlsx")>
    <InlineData("excel-import.xls")>
    Public Sub WorksheetImportsLikeItsTextCopy(sWorkbook As String)
        Dim sDir As String = FolderHolding(Path.Combine("tests", "RENLAVO.Tests", "data", "excel-import.txt"))
        Dim alText As ArrayList = Nothing, alSheet As ArrayList = Nothing, alNames As ArrayList = Nothing
        RunSta(Sub()
                   ' The shared progress bar form belongs to the screens' thread, here this one.
                   moddata.FPBarForm = New FormProgressBar
                   Dim o As New ClassOpenAFile()
                   alText = o.ClassOpenAFileReadAFile(Nothing, Path.Combine(sDir, "excel-import.txt"), "", "", False, False)
                   Assert.Equal(0, moddata.imError)
                   alSheet = o.ClassOpenAFileReadAFile(Nothing, Path.Combine(sDir, sWorkbook), "", "", False, False)
                   Assert.Equal(0, moddata.imError)
                   alNames = New ArrayList(ModListView.alMLVColumnNames)
               End Sub)
        Assert.Equal(CStr(alText(0)), String.Join(vbTab, alNames.Cast(Of String)()))
        Assert.Equal(alText.Cast(Of String)().Skip(1), alSheet.Cast(Of String)())
    End Sub

#End Region

End Class
